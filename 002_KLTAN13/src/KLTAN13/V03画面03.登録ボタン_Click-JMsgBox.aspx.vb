' Code-behind for a data-entry page that writes the screen's values back to table V03_01 and then
' returns to a menu. The register button checks the input, then, inside one ODBC transaction,
' updates the row, runs ClsKousin.V3更新02 and reloads the screen. It also keeps a copy of the
' gupdchk array so that a failed save can restore it. A successful save clears the back button's
' OnClientClick, and the back-button handler reads that empty value as "saved". If it is not
' empty, the handler instead deletes the row for this key when a flag lookup returns 0. Both
' handlers report to the user through JMsgBox, which registers a client-side alert.
Namespace KLTAN13
Partial Public Class V03画面03
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Builds one UPDATE statement from the page's text boxes. Numeric columns go through
    ''' Decimal.Parse, so an empty or non-numeric box throws a FormatException before any SQL is
    ''' built. The columns ending in 0 from 130 to 210 are written as quoted strings. Only the
    ''' listed columns are set; numbers left out of the sequence are not touched.
    ''' </summary>
    Private Function Sql_Update_Set_01() As String
        ' VB names are not case-sensitive, so the strSql lines below all append to this same
        ' strSQL variable.
        Dim strSQL As String = "UPDATE V03_01 SET "

        strSql += " VN3_101 =  " + Decimal.Parse(VN3_101.Text).ToString()
        strSql += ",VN3_102 =  " + Decimal.Parse(VN3_102.Text).ToString()
        strSql += ",VN3_104 =  " + Decimal.Parse(VN3_104.Text).ToString()
        strSql += ",VN3_105 =  " + Decimal.Parse(VN3_105.Text).ToString()
        strSql += ",VN3_106 =  " + Decimal.Parse(VN3_106.Text).ToString()
        strSql += ",VN3_107 =  " + Decimal.Parse(VN3_107.Text).ToString()
        strSql += ",VN3_108 =  " + Decimal.Parse(VN3_108.Text).ToString()
        strSql += ",VN3_111 =  " + Decimal.Parse(VN3_111.Text).ToString()
        strSql += ",VN3_115 =  " + Decimal.Parse(VN3_115.Text).ToString()
        strSql += ",VN3_116 =  " + Decimal.Parse(VN3_116.Text).ToString()
        strSql += ",VN3_118 =  " + Decimal.Parse(VN3_118.Text).ToString()
        strSql += ",VN3_121 =  " + Decimal.Parse(VN3_121.Text).ToString()
        strSql += ",VN3_122 =  " + Decimal.Parse(VN3_122.Text).ToString()
        strSql += ",VN3_123 =  " + Decimal.Parse(VN3_123.Text).ToString()
        strSql += ",VN3_124 =  " + Decimal.Parse(VN3_124.Text).ToString()
        strSql += ",VN3_125 =  " + Decimal.Parse(VN3_125.Text).ToString()
        strSql += ",VN3_126 =  " + Decimal.Parse(VN3_126.Text).ToString()
        strSql += ",VN3_127 =  " + Decimal.Parse(VN3_127.Text).ToString()
        strSql += ",VN3_128 =  " + Decimal.Parse(VN3_128.Text).ToString()
        strSql += ",VN3_130 = '" + cm.SanitizeSQL(VN3_130.Text) + "'"
        strSql += ",VN3_131 =  " + Decimal.Parse(VN3_131.Text).ToString()
        strSql += ",VN3_132 =  " + Decimal.Parse(VN3_132.Text).ToString()
        strSql += ",VN3_133 =  " + Decimal.Parse(VN3_133.Text).ToString()
        strSql += ",VN3_134 =  " + Decimal.Parse(VN3_134.Text).ToString()
        strSql += ",VN3_135 =  " + Decimal.Parse(VN3_135.Text).ToString()
        strSql += ",VN3_136 =  " + Decimal.Parse(VN3_136.Text).ToString()
        strSql += ",VN3_137 =  " + Decimal.Parse(VN3_137.Text).ToString()
        strSql += ",VN3_138 =  " + Decimal.Parse(VN3_138.Text).ToString()
        strSql += ",VN3_140 = '" + cm.SanitizeSQL(VN3_140.Text) + "'"
        strSql += ",VN3_141 =  " + Decimal.Parse(VN3_141.Text).ToString()
        strSql += ",VN3_142 =  " + Decimal.Parse(VN3_142.Text).ToString()
        strSql += ",VN3_143 =  " + Decimal.Parse(VN3_143.Text).ToString()
        strSql += ",VN3_144 =  " + Decimal.Parse(VN3_144.Text).ToString()
        strSql += ",VN3_145 =  " + Decimal.Parse(VN3_145.Text).ToString()
        strSql += ",VN3_146 =  " + Decimal.Parse(VN3_146.Text).ToString()
        strSql += ",VN3_147 =  " + Decimal.Parse(VN3_147.Text).ToString()
        strSql += ",VN3_148 =  " + Decimal.Parse(VN3_148.Text).ToString()
        strSql += ",VN3_150 = '" + cm.SanitizeSQL(VN3_150.Text) + "'"
        strSql += ",VN3_151 =  " + Decimal.Parse(VN3_151.Text).ToString()
        strSql += ",VN3_152 =  " + Decimal.Parse(VN3_152.Text).ToString()
        strSql += ",VN3_153 =  " + Decimal.Parse(VN3_153.Text).ToString()
        strSql += ",VN3_154 =  " + Decimal.Parse(VN3_154.Text).ToString()
        strSql += ",VN3_155 =  " + Decimal.Parse(VN3_155.Text).ToString()
        strSql += ",VN3_156 =  " + Decimal.Parse(VN3_156.Text).ToString()
        strSql += ",VN3_157 =  " + Decimal.Parse(VN3_157.Text).ToString()
        strSql += ",VN3_158 =  " + Decimal.Parse(VN3_158.Text).ToString()
        strSql += ",VN3_160 = '" + cm.SanitizeSQL(VN3_160.Text) + "'"
        strSql += ",VN3_161 =  " + Decimal.Parse(VN3_161.Text).ToString()
        strSql += ",VN3_162 =  " + Decimal.Parse(VN3_162.Text).ToString()
        strSql += ",VN3_163 =  " + Decimal.Parse(VN3_163.Text).ToString()
        strSql += ",VN3_164 =  " + Decimal.Parse(VN3_164.Text).ToString()
        strSql += ",VN3_165 =  " + Decimal.Parse(VN3_165.Text).ToString()
        strSql += ",VN3_166 =  " + Decimal.Parse(VN3_166.Text).ToString()
        strSql += ",VN3_167 =  " + Decimal.Parse(VN3_167.Text).ToString()
        strSql += ",VN3_168 =  " + Decimal.Parse(VN3_168.Text).ToString()
        strSql += ",VN3_170 = '" + cm.SanitizeSQL(VN3_170.Text) + "'"
        strSql += ",VN3_171 =  " + Decimal.Parse(VN3_171.Text).ToString()
        strSql += ",VN3_172 =  " + Decimal.Parse(VN3_172.Text).ToString()
        strSql += ",VN3_173 =  " + Decimal.Parse(VN3_173.Text).ToString()
        strSql += ",VN3_174 =  " + Decimal.Parse(VN3_174.Text).ToString()
        strSql += ",VN3_175 =  " + Decimal.Parse(VN3_175.Text).ToString()
        strSql += ",VN3_176 =  " + Decimal.Parse(VN3_176.Text).ToString()
        strSql += ",VN3_177 =  " + Decimal.Parse(VN3_177.Text).ToString()
        strSql += ",VN3_178 =  " + Decimal.Parse(VN3_178.Text).ToString()
        strSql += ",VN3_180 = '" + cm.SanitizeSQL(VN3_180.Text) + "'"
        strSql += ",VN3_181 =  " + Decimal.Parse(VN3_181.Text).ToString()
        strSql += ",VN3_182 =  " + Decimal.Parse(VN3_182.Text).ToString()
        strSql += ",VN3_183 =  " + Decimal.Parse(VN3_183.Text).ToString()
        strSql += ",VN3_184 =  " + Decimal.Parse(VN3_184.Text).ToString()
        strSql += ",VN3_185 =  " + Decimal.Parse(VN3_185.Text).ToString()
        strSql += ",VN3_186 =  " + Decimal.Parse(VN3_186.Text).ToString()
        strSql += ",VN3_187 =  " + Decimal.Parse(VN3_187.Text).ToString()
        strSql += ",VN3_188 =  " + Decimal.Parse(VN3_188.Text).ToString()
        strSql += ",VN3_190 = '" + cm.SanitizeSQL(VN3_190.Text) + "'"
        strSql += ",VN3_191 =  " + Decimal.Parse(VN3_191.Text).ToString()
        strSql += ",VN3_192 =  " + Decimal.Parse(VN3_192.Text).ToString()
        strSql += ",VN3_193 =  " + Decimal.Parse(VN3_193.Text).ToString()
        strSql += ",VN3_194 =  " + Decimal.Parse(VN3_194.Text).ToString()
        strSql += ",VN3_195 =  " + Decimal.Parse(VN3_195.Text).ToString()
        strSql += ",VN3_196 =  " + Decimal.Parse(VN3_196.Text).ToString()
        strSql += ",VN3_197 =  " + Decimal.Parse(VN3_197.Text).ToString()
        strSql += ",VN3_198 =  " + Decimal.Parse(VN3_198.Text).ToString()
        strSql += ",VN3_200 = '" + cm.SanitizeSQL(VN3_200.Text) + "'"
        strSql += ",VN3_201 =  " + Decimal.Parse(VN3_201.Text).ToString()
        strSql += ",VN3_202 =  " + Decimal.Parse(VN3_202.Text).ToString()
        strSql += ",VN3_203 =  " + Decimal.Parse(VN3_203.Text).ToString()
        strSql += ",VN3_204 =  " + Decimal.Parse(VN3_204.Text).ToString()
        strSql += ",VN3_205 =  " + Decimal.Parse(VN3_205.Text).ToString()
        strSql += ",VN3_206 =  " + Decimal.Parse(VN3_206.Text).ToString()
        strSql += ",VN3_207 =  " + Decimal.Parse(VN3_207.Text).ToString()
        strSql += ",VN3_208 =  " + Decimal.Parse(VN3_208.Text).ToString()
        strSql += ",VN3_210 = '" + cm.SanitizeSQL(VN3_210.Text) + "'"
        strSql += ",VN3_211 =  " + Decimal.Parse(VN3_211.Text).ToString()
        strSql += ",VN3_212 =  " + Decimal.Parse(VN3_212.Text).ToString()
        strSql += ",VN3_213 =  " + Decimal.Parse(VN3_213.Text).ToString()
        strSql += ",VN3_214 =  " + Decimal.Parse(VN3_214.Text).ToString()
        strSql += ",VN3_215 =  " + Decimal.Parse(VN3_215.Text).ToString()
        strSql += ",VN3_216 =  " + Decimal.Parse(VN3_216.Text).ToString()
        strSql += ",VN3_217 =  " + Decimal.Parse(VN3_217.Text).ToString()
        strSql += ",VN3_218 =  " + Decimal.Parse(VN3_218.Text).ToString()
        strSql += ",VN3_221 =  " + Decimal.Parse(VN3_221.Text).ToString()
        strSql += ",VN3_222 =  " + Decimal.Parse(VN3_222.Text).ToString()
        strSql += ",VN3_223 =  " + Decimal.Parse(VN3_223.Text).ToString()
        strSql += ",VN3_224 =  " + Decimal.Parse(VN3_224.Text).ToString()
        strSql += ",VN3_225 =  " + Decimal.Parse(VN3_225.Text).ToString()
        strSql += ",VN3_226 =  " + Decimal.Parse(VN3_226.Text).ToString()
        strSql += ",VN3_227 =  " + Decimal.Parse(VN3_227.Text).ToString()
        strSql += ",VN3_228 =  " + Decimal.Parse(VN3_228.Text).ToString()


        'Upd 2020/02/17 ↓↓↓↓↓↓↓↓↓↓

        strSql += ",UPDCHK = '" + gupdchk(0) + "'"
        ' The key is the two g-prefixed numbers, the month string, 区分 (from gikbn1) and DIV (from
        ' gdiv). These must match what the screen loaded, or no row is updated.
        strSql += "  where TCD =  " + (gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString()   '//2019/11/7 ﾊﾟﾗﾒｰﾀ変更
        strSql += "   and   HCD =  " + (gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString()    '//2019/11/7 ﾊﾟﾗﾒｰﾀ変更
        ' TUKI is compared as a quoted string, while 区分 is joined in unquoted as a number.
        strSql += "   and   TUKI =  '" & gﾈﾝｹﾞﾂ & "' " & " and   区分 =  " & gikbn1 & ""
        strSql += "  and   DIV =  " + (gdiv).ToString()

        'Upd 2019/10/15 ↑↑↑↑↑↑↑↑↑↑

        'Upd 2020/02/13 ↓↓↓↓↓↓↓↓↓↓
        strSql += " AND UPDCHK = '" & gupdchk(1) & "';"
        'Upd 2020/02/13 ↑↑↑↑↑↑↑↑↑↑

        Return strSql
    End Function

    ''' <summary>
    ''' The save path runs in this order: Gamen_Check, snapshot gupdchk, connect, begin,
    ''' Data_Update, ClsKousin.V3更新02, Data_Set, commit. Because ClsKousin is built on the same
    ''' objDB, its work falls inside the same transaction and rolls back with it.
    ''' </summary>
    Protected Sub 登録ボタン_Click(sender As Object, e As EventArgs) Handles 登録ボタン.Click

        Dim objDB As New OdbcDbIf
        ' buf1(8) gives nine elements, indexes 0 to 8, to hold the snapshot of gupdchk.
        Dim buf1(8) As String       'Add 2020/02/17
        ' This evaluates to "登録ボタン_Click". It becomes the alert title and the method field of the
        ' error log.
        Dim s As String = System.Reflection.MethodBase.GetCurrentMethod().Name

        '---[ GUI項目の入力チェック ]---------------------------------------------
        If Gamen_Check() = False Then
            ' Leaving here on failed validation happens before any connection is opened, so
            ' Finally and Disconnect are never reached.
            Exit Sub
        End If

        ' Copies the first nine entries of gupdchk so the catch block can put them back. gupdchk
        ' must hold at least nine elements, or Array.Copy throws.
        Array.Copy(gupdchk, buf1, 9)            'Add 2020/02/17
        '---[ 登録処理 ]-------------------------------------------------------
        Try
            objDB.Connect("kokuho")
            objDB.BeginTransaction()

            ' This write goes through the UPDATE built above. Its WHERE clause also matches UPDCHK
            ' against gupdchk(1), and SET writes gupdchk(0). So the row changes only if its stored
            ' check value still equals the one this page holds.
            Data_Update(objDB)

            Dim Kousin As New ClsKousin(objDB)

            ' The six key values are copied onto Kousin before V3更新02 runs, so it works on the
            ' same year, month, codes, DIV and 区分 as the UPDATE.
            Kousin.gﾈﾝﾄﾞ = Me.gﾈﾝﾄﾞ
            Kousin.gﾈﾝｹﾞﾂ = Me.gﾈﾝｹﾞﾂ
            Kousin.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = Me.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            Kousin.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = Me.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            Kousin.gdiv = Me.gdiv
            Kousin.gikbn1 = Me.gikbn1

            Call Kousin.V3更新02(gikbn1)


            ' Data_Set runs after the update and before the commit, with the same open connection.
            Data_Set(objDB)

            objDB.CommitTransaction()
            戻るボタン.OnClientClick = ""

            JMsgBox("データ登録", "入力したデータを登録しました。")

            Me.戻るボタン.Focus()
        Catch ex As Exception                       'Add 2020/02/17
            ' Puts back the values taken before the save, in case Data_Update or Data_Set changed
            ' gupdchk during the failed attempt. Element 0 is then blanked, and the array is saved
            ' to Session("UpdChk").
            Array.Copy(buf1, gupdchk, 9)            'Add 2020/02/17
            gupdchk(0) = String.Empty               'Add 2020/02/17
            Session("UpdChk") = gupdchk             'Add 2020/02/17

            ' Rolls back everything from Data_Update onward, including the work done by ClsKousin.
            objDB.RollbackTransaction()

            Dim strIPAddress As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim strBrowser As String = Request.Browser.Browser + Request.Browser.Version
            ' The log entry records client address, browser name plus version, user id, page name,
            ' method name, and the exception's source and message.
            Call cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, strIPAddress, strBrowser, guserid, "V03画面03", s, ex.Source, ex.Message))

            Call JMsgBox(s, ex.Message)
        Finally
            objDB.Disconnect()
        End Try
    End Sub

    ''' <summary>
    ''' Builds a log label from gdiv and gikbn1, either runs the post-save step or deletes the row,
    ''' logs, and then redirects.
    ''' </summary>
    Protected Sub 戻るボタン_Click(sender As Object, e As EventArgs) Handles 戻るボタン.Click

        Dim path As String = "入力処理"

        Dim int_TDiv As Integer = 0
        Dim dbFLG_DSP As String = ""

        ' gdiv picks the flag column checked before deleting. For example, gdiv 3 gives "FLG10". A
        ' value outside 1 to 4 leaves dbFLG_DSP empty.
        Select Case Me.gdiv
            Case 1                  ' V表81
                path += "　Ｖ表81"
                dbFLG_DSP = "FLG08"
            Case 2
                path += "　Ｖ表82負なし"
                dbFLG_DSP = "FLG09"
            Case 3
                path += "　Ｖ表82負あり"
                dbFLG_DSP = "FLG10"
            Case 4                  ' V表86
                path += "　Ｖ表86"
                dbFLG_DSP = "FLG11"
        End Select

        ' int_TDiv is 10 plus gikbn1 for each listed case. For example, gikbn1 4 gives 14. A value
        ' outside these cases leaves it at 0 and adds no suffix to path.
        Select Case Me.gikbn1
            Case 0
                path += "（全体）"
                int_TDiv = 10
            Case 2
                path += "（70一般）"
                int_TDiv = 12
            Case 3
                path += "（70現役）"
                int_TDiv = 13
            Case 4
                path += "（未就学）"
                int_TDiv = 14
            Case 5
                path += "（前高齢）"
                int_TDiv = 15
        End Select

        ' An empty OnClientClick means a save succeeded (see 登録ボタン_Click), so no delete is needed.
        If 戻るボタン.OnClientClick = "" Then

            'Add 2020/02/06 ↓↓↓↓↓↓↓↓↓↓↓

            Dim tan As New TanClass

            ' This runs only after a successful save, with the month and the two code values. The
            ' final argument is 0.
            Call tan.TKS画(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, 0)

            'Add 2020/02/06 ↑↑↑↑↑↑↑↑↑↑↑

            Call cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報基礎", path, "")        'Add 2018/10/24
        Else                        ' 戻るボタンが押された時
            ' This branch runs when no save has cleared the client script, and it is logged as a
            ' cancel.
            Dim objDB As New OdbcDbIf

            Dim updstr As String = "Delete From V03_01 Where TUKI ='" & gﾈﾝｹﾞﾂ & "'" _
                                    & " And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & gdiv & " And 区分 = " & gikbn1 & ";"
            Dim chk As Decimal
            ' Reads the flag column chosen above from 東単有無表 for the same month and codes. It
            ' filters DIV by int_TDiv, not by gdiv.
            chk = cm.Refer2("東単有無表", dbFLG_DSP, "TUKI ='" & gﾈﾝｹﾞﾂ & "'" _
                                    & " And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & int_TDiv, "")
            ' The V03_01 row is deleted only when this lookup returns 0. Any other value keeps the
            ' row.
            If chk = 0 Then
                Try
                    objDB.Connect("kokuho")
                    ' The delete runs on its own connection without a transaction. Finally then
                    ' disconnects and disposes the connection even if the statement throws.
                    objDB.ExecuteSql5(updstr, -1)
                Finally
                    objDB.Disconnect()
                    objDB.Dispose()
                End Try
            End If

            Call cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報基礎", path + "（キャンセル）", "")        'Add 2018/10/24
        End If

        ' An empty gmenu falls back to TKMENU.aspx. Response.Redirect ends the request here.
        If Me.gmenu = "" Then
            Response.Redirect("TKMENU.aspx")
        Else
            Response.Redirect(Me.gmenu)
        End If
    End Sub
    ''' ****************************************************************
    ''' <summary>
    ''' Ｗｉｎｄｏｗ　Ｏｐｅｎ　（乱数をキーに使用）
    ''' </summary>
    ''' <param name="pName">ページ名 (String)</param>
    ''' <param name="pTitle">ウィンドウのタイトル(String)</param>
    ''' <remarks></remarks>
    ''' *****************************************************************
    Private Sub Window_Open(pName As String, Optional ByVal pTitle As String = "印刷画面")

        Dim WNum As New System.Random
        ' Next(99999) returns 0 to 99998, and the key is padded to five digits, for example
        ' "Key00042". Startup scripts registered with a repeated type and key are ignored, so two
        ' calls with equal numbers would open only one window.
        Dim Key As Integer = WNum.Next(99999)  ' 乱数を発生させる

        ' The page name and title are inserted inside single-quoted JavaScript strings. The window
        ' opens at the top-left corner at 900 by 750, with scroll bars and resizing enabled.
        ClientScript.RegisterStartupScript(Me.GetType(), _
                                           "Key" & Key.ToString("00000"), _
                                           "<script type='text/javascript'>" & _
                                           "window.open('" & _
                                           pName & "','" & _
                                           pTitle & "','" & _
                                           "scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')" & _
                                           "</script>")
    End Sub

    ''' ****************************************************************
    ''' <summary>
    ''' ＪｍｓｇＢｏｘ表示
    ''' </summary>
    ''' <param name="pMsg1">Title (String)</param>
    ''' <param name="pMsg2">Message (String)</param>
    ''' <remarks></remarks>
    ''' *****************************************************************
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)

        ' Removing CR, LF and both quote characters keeps the text from ending the single-quoted
        ' JavaScript string or breaking the line. For example, "can't" becomes "cant".
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        ' The VB literal "\n" becomes a JavaScript newline between title and message. The fixed
        ' key "Mess1" means only the first JMsgBox call in a request is rendered.
        ClientScript.RegisterClientScriptBlock(Me.GetType(), "Mess1", "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>")
    End Sub

End Class
End Namespace
