' Handles the save and back buttons of the V02画面02 page, and builds the UPDATE text that writes
' the page's input controls back to table V02_01. Saving first validates the screen. Then, inside
' one ODBC transaction, it runs Data_Update, the ClsKousin V2更新02 step and the Data_Set redisplay,
' commits, and blanks 戻るボタン.OnClientClick. The back button reads that blank value to tell a saved
' visit from an unsaved one, and may delete the row before redirecting. Both handlers rely on the
' key fields gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gdiv and gikbn1 already being set, and the
' UPDATE also relies on the token pair in gupdchk.
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Reflection.MethodBase

Namespace KLTAN13
Partial Public Class V02画面02
    Inherits System.Web.UI.Page


#Region "更新文字列(V2_01)共通"
    ''' <summary>
    ''' Returns one complete UPDATE statement for the single V02_01 row matching the page's key
    ''' fields, with values taken from the VN2_ text boxes of the same names.
    ''' </summary>
    Private Function Sql_Update_Set_01() As String

        Dim uptbl As String
        uptbl = "UPDATE V02_01 SET "

        ' Decimal.Parse throws FormatException on empty or non-numeric text, so one bad box aborts
        ' the whole build; under a culture whose group separator is a comma, text 1,000 parses to
        ' 1000 and is written unquoted as 1000.
        uptbl += " VN2_101 =  " + Decimal.Parse(VN2_101.Text).ToString
        uptbl += ",VN2_102 =  " + Decimal.Parse(VN2_102.Text).ToString
        uptbl += ",VN2_104 =  " + Decimal.Parse(VN2_104.Text).ToString
        uptbl += ",VN2_105 =  " + Decimal.Parse(VN2_105.Text).ToString
        uptbl += ",VN2_106 =  " + Decimal.Parse(VN2_106.Text).ToString
        uptbl += ",VN2_107 =  " + Decimal.Parse(VN2_107.Text).ToString
        uptbl += ",VN2_108 =  " + Decimal.Parse(VN2_108.Text).ToString
        uptbl += ",VN2_111 =  " + Decimal.Parse(VN2_111.Text).ToString
        uptbl += ",VN2_115 =  " + Decimal.Parse(VN2_115.Text).ToString
        uptbl += ",VN2_116 =  " + Decimal.Parse(VN2_116.Text).ToString
        uptbl += ",VN2_118 =  " + Decimal.Parse(VN2_118.Text).ToString
        uptbl += ",VN2_121 =  " + Decimal.Parse(VN2_121.Text).ToString
        uptbl += ",VN2_122 =  " + Decimal.Parse(VN2_122.Text).ToString
        uptbl += ",VN2_123 =  " + Decimal.Parse(VN2_123.Text).ToString
        uptbl += ",VN2_124 =  " + Decimal.Parse(VN2_124.Text).ToString
        uptbl += ",VN2_125 =  " + Decimal.Parse(VN2_125.Text).ToString
        uptbl += ",VN2_126 =  " + Decimal.Parse(VN2_126.Text).ToString
        uptbl += ",VN2_127 =  " + Decimal.Parse(VN2_127.Text).ToString
        uptbl += ",VN2_128 =  " + Decimal.Parse(VN2_128.Text).ToString
        ' The columns 130, 140 and so on up to 210 are text, not numbers: each is passed through
        ' cm.SanitizeSQL and wrapped in single quotes instead of being parsed.
        uptbl += ",VN2_130 = '" + cm.SanitizeSQL(VN2_130.Text) + "'"
        uptbl += ",VN2_131 =  " + Decimal.Parse(VN2_131.Text).ToString
        uptbl += ",VN2_132 =  " + Decimal.Parse(VN2_132.Text).ToString
        uptbl += ",VN2_133 =  " + Decimal.Parse(VN2_133.Text).ToString
        uptbl += ",VN2_134 =  " + Decimal.Parse(VN2_134.Text).ToString
        uptbl += ",VN2_135 =  " + Decimal.Parse(VN2_135.Text).ToString
        uptbl += ",VN2_136 =  " + Decimal.Parse(VN2_136.Text).ToString
        uptbl += ",VN2_137 =  " + Decimal.Parse(VN2_137.Text).ToString
        uptbl += ",VN2_138 =  " + Decimal.Parse(VN2_138.Text).ToString
        uptbl += ",VN2_140 = '" + cm.SanitizeSQL(VN2_140.Text) + "'"
        uptbl += ",VN2_141 =  " + Decimal.Parse(VN2_141.Text).ToString
        uptbl += ",VN2_142 =  " + Decimal.Parse(VN2_142.Text).ToString
        uptbl += ",VN2_143 =  " + Decimal.Parse(VN2_143.Text).ToString
        uptbl += ",VN2_144 =  " + Decimal.Parse(VN2_144.Text).ToString
        uptbl += ",VN2_145 =  " + Decimal.Parse(VN2_145.Text).ToString
        uptbl += ",VN2_146 =  " + Decimal.Parse(VN2_146.Text).ToString
        uptbl += ",VN2_147 =  " + Decimal.Parse(VN2_147.Text).ToString
        uptbl += ",VN2_148 =  " + Decimal.Parse(VN2_148.Text).ToString
        uptbl += ",VN2_150 = '" + cm.SanitizeSQL(VN2_150.Text) + "'"
        uptbl += ",VN2_151 =  " + Decimal.Parse(VN2_151.Text).ToString
        uptbl += ",VN2_152 =  " + Decimal.Parse(VN2_152.Text).ToString
        uptbl += ",VN2_153 =  " + Decimal.Parse(VN2_153.Text).ToString
        uptbl += ",VN2_154 =  " + Decimal.Parse(VN2_154.Text).ToString
        uptbl += ",VN2_155 =  " + Decimal.Parse(VN2_155.Text).ToString
        uptbl += ",VN2_156 =  " + Decimal.Parse(VN2_156.Text).ToString
        uptbl += ",VN2_157 =  " + Decimal.Parse(VN2_157.Text).ToString
        uptbl += ",VN2_158 =  " + Decimal.Parse(VN2_158.Text).ToString
        uptbl += ",VN2_160 = '" + cm.SanitizeSQL(VN2_160.Text) + "'"
        uptbl += ",VN2_161 =  " + Decimal.Parse(VN2_161.Text).ToString
        uptbl += ",VN2_162 =  " + Decimal.Parse(VN2_162.Text).ToString
        uptbl += ",VN2_163 =  " + Decimal.Parse(VN2_163.Text).ToString
        uptbl += ",VN2_164 =  " + Decimal.Parse(VN2_164.Text).ToString
        uptbl += ",VN2_165 =  " + Decimal.Parse(VN2_165.Text).ToString
        uptbl += ",VN2_166 =  " + Decimal.Parse(VN2_166.Text).ToString
        uptbl += ",VN2_167 =  " + Decimal.Parse(VN2_167.Text).ToString
        uptbl += ",VN2_168 =  " + Decimal.Parse(VN2_168.Text).ToString
        uptbl += ",VN2_170 = '" + cm.SanitizeSQL(VN2_170.Text) + "'"
        uptbl += ",VN2_171 =  " + Decimal.Parse(VN2_171.Text).ToString
        uptbl += ",VN2_172 =  " + Decimal.Parse(VN2_172.Text).ToString
        uptbl += ",VN2_173 =  " + Decimal.Parse(VN2_173.Text).ToString
        uptbl += ",VN2_174 =  " + Decimal.Parse(VN2_174.Text).ToString
        uptbl += ",VN2_175 =  " + Decimal.Parse(VN2_175.Text).ToString
        uptbl += ",VN2_176 =  " + Decimal.Parse(VN2_176.Text).ToString
        uptbl += ",VN2_177 =  " + Decimal.Parse(VN2_177.Text).ToString
        uptbl += ",VN2_178 =  " + Decimal.Parse(VN2_178.Text).ToString
        uptbl += ",VN2_180 = '" + cm.SanitizeSQL(VN2_180.Text) + "'"
        uptbl += ",VN2_181 =  " + Decimal.Parse(VN2_181.Text).ToString
        uptbl += ",VN2_182 =  " + Decimal.Parse(VN2_182.Text).ToString
        uptbl += ",VN2_183 =  " + Decimal.Parse(VN2_183.Text).ToString
        uptbl += ",VN2_184 =  " + Decimal.Parse(VN2_184.Text).ToString
        uptbl += ",VN2_185 =  " + Decimal.Parse(VN2_185.Text).ToString
        uptbl += ",VN2_186 =  " + Decimal.Parse(VN2_186.Text).ToString
        uptbl += ",VN2_187 =  " + Decimal.Parse(VN2_187.Text).ToString
        uptbl += ",VN2_188 =  " + Decimal.Parse(VN2_188.Text).ToString
        uptbl += ",VN2_190 = '" + cm.SanitizeSQL(VN2_190.Text) + "'"
        uptbl += ",VN2_191 =  " + Decimal.Parse(VN2_191.Text).ToString
        uptbl += ",VN2_192 =  " + Decimal.Parse(VN2_192.Text).ToString
        uptbl += ",VN2_193 =  " + Decimal.Parse(VN2_193.Text).ToString
        uptbl += ",VN2_194 =  " + Decimal.Parse(VN2_194.Text).ToString
        uptbl += ",VN2_195 =  " + Decimal.Parse(VN2_195.Text).ToString
        uptbl += ",VN2_196 =  " + Decimal.Parse(VN2_196.Text).ToString
        uptbl += ",VN2_197 =  " + Decimal.Parse(VN2_197.Text).ToString
        uptbl += ",VN2_198 =  " + Decimal.Parse(VN2_198.Text).ToString
        uptbl += ",VN2_200 = '" + cm.SanitizeSQL(VN2_200.Text) + "'"
        uptbl += ",VN2_201 =  " + Decimal.Parse(VN2_201.Text).ToString
        uptbl += ",VN2_202 =  " + Decimal.Parse(VN2_202.Text).ToString
        uptbl += ",VN2_203 =  " + Decimal.Parse(VN2_203.Text).ToString
        uptbl += ",VN2_204 =  " + Decimal.Parse(VN2_204.Text).ToString
        uptbl += ",VN2_205 =  " + Decimal.Parse(VN2_205.Text).ToString
        uptbl += ",VN2_206 =  " + Decimal.Parse(VN2_206.Text).ToString
        uptbl += ",VN2_207 =  " + Decimal.Parse(VN2_207.Text).ToString
        uptbl += ",VN2_208 =  " + Decimal.Parse(VN2_208.Text).ToString
        uptbl += ",VN2_210 = '" + cm.SanitizeSQL(VN2_210.Text) + "'"
        uptbl += ",VN2_211 =  " + Decimal.Parse(VN2_211.Text).ToString
        uptbl += ",VN2_212 =  " + Decimal.Parse(VN2_212.Text).ToString
        uptbl += ",VN2_213 =  " + Decimal.Parse(VN2_213.Text).ToString
        uptbl += ",VN2_214 =  " + Decimal.Parse(VN2_214.Text).ToString
        uptbl += ",VN2_215 =  " + Decimal.Parse(VN2_215.Text).ToString
        uptbl += ",VN2_216 =  " + Decimal.Parse(VN2_216.Text).ToString
        uptbl += ",VN2_217 =  " + Decimal.Parse(VN2_217.Text).ToString
        uptbl += ",VN2_218 =  " + Decimal.Parse(VN2_218.Text).ToString
        uptbl += ",VN2_221 =  " + Decimal.Parse(VN2_221.Text).ToString
        uptbl += ",VN2_222 =  " + Decimal.Parse(VN2_222.Text).ToString
        uptbl += ",VN2_223 =  " + Decimal.Parse(VN2_223.Text).ToString
        uptbl += ",VN2_224 =  " + Decimal.Parse(VN2_224.Text).ToString
        uptbl += ",VN2_225 =  " + Decimal.Parse(VN2_225.Text).ToString
        uptbl += ",VN2_226 =  " + Decimal.Parse(VN2_226.Text).ToString
        uptbl += ",VN2_227 =  " + Decimal.Parse(VN2_227.Text).ToString
        uptbl += ",VN2_228 =  " + Decimal.Parse(VN2_228.Text).ToString

        ' Element 0 of gupdchk is stored as the row's new UPDCHK token, while element 1 is the
        ' token the WHERE clause expects to find.
        uptbl += ",UPDCHK = '" + gupdchk(0) + "'"
        ' TUKI is the only quoted key; TCD, HCD, 区分 and DIV are concatenated as bare numbers, so
        ' these fields must hold numeric values.
        uptbl += "  where TCD =  " + gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString + _
            "   and   HCD =  " + gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString + _
            "   and   TUKI =  '" & gﾈﾝｹﾞﾂ & "'" + _
            "  and   区分 =  " & gikbn1 & "" + _
            "  and   DIV =  " & gdiv & ""
        ' The row matches only while its stored UPDCHK still equals gupdchk(1); if another save
        ' has already replaced the token, the statement matches zero rows.
        uptbl += " AND UPDCHK = '" + gupdchk(1) + "';"

        Return uptbl

    End Function
#End Region

#Region "登録ボタン"
    Protected Sub 登録ボタン_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 登録ボタン.Click

        Dim dbsql As New OdbcDbIf
        ' Nine elements, indexes 0 to 8, matching the count of 9 used by both Array.Copy calls;
        ' gupdchk must hold at least nine or Array.Copy throws.
        Dim sAryUpdChk(8) As String
        ' The handler's own name becomes the log entry's method field and the alert title on
        ' failure.
        Dim msg As String = System.Reflection.MethodBase.GetCurrentMethod().Name

        ' A failed screen check leaves the database untouched and returns before any connection is
        ' opened.
        If Gamen_Check() = False Then
            Exit Sub
        End If

        ' Keeps the tokens as they were before this attempt, so the catch block can undo any
        ' change made to gupdchk during the failed save.
        Array.Copy(gupdchk, sAryUpdChk, 9)

        Try

            'DB接続
            dbsql.Connect("kokuho")

            '---------------------------
            'トランザクション制御：開始
            '---------------------------
            dbsql.BeginTransaction()

            '---------------------------
            'データ更新処理
            '---------------------------
            Data_Update(dbsql)

            '------------------------------
            'コントロールデータ更新
            '------------------------------
            With New ClsKousin(dbsql)
                ' The key fields are copied into ClsKousin before V2更新02 runs; it receives the
                ' same dbsql, so its writes belong to the transaction opened above.
                .gﾈﾝﾄﾞ = Me.gﾈﾝﾄﾞ
                .gﾈﾝｹﾞﾂ = Me.gﾈﾝｹﾞﾂ
                .gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = Me.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
                .gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = Me.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
                .gdiv = gdiv
                .gikbn1 = gikbn1
                .V2更新02(gikbn1)
            End With

            '------------------------------
            '再表示
            '------------------------------
            Data_Set(dbsql)

            ' The commit comes after Data_Set reloads the screen, so a failure while reloading
            ' also rolls back the update; only after commit is the back button's client script
            ' blanked, which 戻るボタン_Click reads as saved.
            dbsql.CommitTransaction()
            戻るボタン.OnClientClick = ""

            '完了メッセージ
            JMsgBox("データ登録", "入力したデータを登録しました。")

            戻るボタン.Focus()

        Catch ex As Exception

            ' Puts back the token values saved before the attempt.
            Array.Copy(sAryUpdChk, gupdchk, 9)

            ' Element 0, the token written as the new UPDCHK, is blanked before the array is
            ' stored in session state under UpdChk.
            gupdchk(0) = String.Empty
            Session("UpdChk") = gupdchk

            ' Undoes Data_Update and the ClsKousin writes together, because both ran on this
            ' connection's transaction.
            dbsql.RollbackTransaction()

            Dim uAddress As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim uBname As String = Request.Browser.Browser & Request.Browser.Version
            ' The log line records the client address, browser name plus version, user id, page
            ' name, handler name, exception source and message.
            Call cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, uAddress, uBname, Me.guserid, "V02画面02", msg, ex.Source, ex.Message))

            ' The raw exception message is shown; JMsgBox strips line breaks and quotes from it
            ' first.
            JMsgBox(msg, ex.Message)

        Finally

            'DB切断
            dbsql.Disconnect()
        End Try

    End Sub
#End Region

#Region "戻るボタン"
    ''' <summary>
    ''' Builds a label for the log from gdiv and gikbn1, either keeps or conditionally deletes the
    ''' current row depending on whether a save happened, logs the exit, then redirects to the
    ''' calling menu.
    ''' </summary>
    Protected Sub 戻るボタン_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 戻るボタン.Click

        Dim db As OdbcDbIf
        Dim StrSql As String
        Dim strGamen As String = "入力処理"
        Dim iDiv As Integer = 0
        Dim sFlg As String = ""

        ' gdiv 1, 2 or 3 picks the label and the flag column; for any other value the label gets
        ' no suffix and sFlg stays empty.
        Select Case gdiv
            Case 1
                strGamen = strGamen + "　Ｖ表41"
                sFlg = "FLG05"
            Case 2
                strGamen = strGamen + "　Ｖ表51"
                sFlg = "FLG06"
            Case 3
                strGamen = strGamen + "　Ｖ表80"
                sFlg = "FLG07"
        End Select

        Select Case gikbn1
            Case 0
                strGamen += "（全体）"
                iDiv = 10
            Case 2
                strGamen += "（70一般）"
                iDiv = 12
            Case 3
                strGamen += "（70現役）"
                iDiv = 13
            Case 4
                strGamen += "（未就学）"
                iDiv = 14
            Case 5
                strGamen += "（前高齢）"
                iDiv = 15
        End Select


        ' Empty means 登録ボタン_Click committed a save on this page, so the row is kept. This
        ' branch is logged as a normal exit, not a cancel.
        If 戻るボタン.OnClientClick = "" Then

            'データ不作成
            With New TanClass
                ' The saved path calls TanClass.TKS画 with the three key fields and 0, then logs
                ' the plain label.
                .TKS画(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, 0)

                Call cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報基礎", strGamen, "")
            End With
        Else

            '初期作成
            db = New OdbcDbIf

            ' Targets exactly the row the UPDATE addresses: same month, TCD, HCD, DIV and 区分.
            StrSql = "Delete From V02_01 Where TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & _
                     " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & gdiv & " And 区分 = " & gikbn1 & ";"

            ' The delete runs only when cm.Refer2 returns 0 for column sFlg of 東単有無表. That lookup
            ' uses iDiv rather than gdiv as DIV and does not filter on 区分.
            If cm.Refer2("東単有無表", sFlg, "TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & _
                         " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & iDiv, "") = 0 Then
                Try
                    ' Uses its own connection with no transaction, so the delete takes effect at
                    ' once; Finally disconnects and disposes it even if the delete throws.
                    db.Connect("kokuho")
                    db.ExecuteSql5(StrSql, -1)
                Finally
                    db.Disconnect()
                    db.Dispose()
                End Try

            End If

            ' This path always logs the label with the キャンセル suffix, whether or not the delete
            ' ran.
            Call cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報基礎", strGamen & "（キャンセル）", "")
        End If

        ' An empty gmenu falls back to TKMENU.aspx; otherwise the stored return address is used.
        If gmenu = "" Then
            Response.Redirect("TKMENU.aspx")
        Else
            Response.Redirect(gmenu)
        End If

    End Sub
#End Region

    '新しいタブ（ウィンドウ）で指定されたURLを開く
    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")

        Dim csname1 As String
        Dim cstype As Type
        Dim cl As ClientScriptManager

        ' A random number from 0 to 99998 makes the script key, so several windows opened in one
        ' response usually get distinct keys; a repeated type and key pair is ignored by
        ' ClientScriptManager.
        Dim r As New Random()

        Dim ikey As Integer = r.Next(99999)

        cstype = Me.GetType()
        cl = ClientScript

        ' Formatting to five digits gives keys such as Key00042 for 42.
        csname1 = "Key" & ikey.ToString("00000")

        ' The startup script runs when the page loads in the browser; pName and pTitle are placed
        ' inside single-quoted JavaScript strings as they stand.
        cl.RegisterStartupScript(cstype, csname1,
                                "<script type='text/javascript'>window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>")

    End Sub

    '第２引数に入った文字列を第１引数のタイトルでメッセージボックス表示
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        ' The message text has carriage returns, line feeds, single quotes and double quotes
        ' removed, so it cannot end the JavaScript string literal it is placed in.
        Dim msg As String
        Dim csname1 As String
        Dim cstype As Type
        Dim cl As ClientScriptManager

        'メッセージテキストのサニタイジング
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace(Chr(34), "")

        cstype = Me.GetType()
        cl = ClientScript

        ' The key is fixed, so in one response only the first JMsgBox call is emitted;
        ' ClientScriptManager ignores later registrations with the same type and key.
        csname1 = "Mess1"

        ' The VB string holds a literal backslash-n, which JavaScript reads as a line break, so
        ' the title appears on the first line of the alert and the message on the second.
        msg = "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>"

        cl.RegisterClientScriptBlock(cstype, csname1, msg)

    End Sub


End Class
End Namespace
