' Code-behind for an entry page that saves user input and handles leaving the page. The register
' handler runs Gamen_Check first, then opens the "kokuho" connection and begins a transaction.
' Inside it, it runs Data_Update, ClsKousin.V1更新02 and Data_Set, then commits. Afterwards it
' clears 戻るボタン.OnClientClick, so the back handler takes its normal branch. On failure it restores
' gupdchk from a backup, rolls back, logs and shows an alert. The back handler either discards the
' kept data or, while OnClientClick still holds script, deletes the keyed V01_01 and V01_05 rows.
' It then writes a log entry and redirects.
Imports KLTAN13.KA_Common.KA_Common
Imports KLTAN13.Constants
Imports System.Web.UI.WebControls
Namespace KLTAN13
Partial Public Class V01画面02M
    Inherits System.Web.UI.Page
    ' 共通クラスの宣言

    ' アクセス券限チェック

    ''' <summary>
    '''    V01_01 更新用のSQLを作成する
    ''' </summary>
    Private Function Sql_Update_Set_01() As String
        ' Numeric columns go through Decimal.Parse under the current culture, so empty or
        ' non-numeric text throws before any SQL runs; input must already have passed validation.
        ' Parsing also normalises the text, e.g. "0012" becomes "12" and "1,000" becomes "1000".
        Dim sql As String = "UPDATE V01_01 SET "
        sql &= " VN1_101 =  " & Decimal.Parse(VN1_101.Text).ToString()
        sql &= ",VN1_102 =  " & Decimal.Parse(VN1_102.Text).ToString()
        sql &= ",VN1_104 =  " & Decimal.Parse(VN1_104.Text).ToString()
        sql &= ",VN1_105 =  " & Decimal.Parse(VN1_105.Text).ToString()
        sql &= ",VN1_106 =  " & Decimal.Parse(VN1_106.Text).ToString()
        sql &= ",VN1_107 =  " & Decimal.Parse(VN1_107.Text).ToString()
        sql &= ",VN1_108 =  " & Decimal.Parse(VN1_108.Text).ToString()
        sql &= ",VN1_111 =  " & Decimal.Parse(VN1_111.Text).ToString()
        sql &= ",VN1_115 =  " & Decimal.Parse(VN1_115.Text).ToString()
        sql &= ",VN1_116 =  " & Decimal.Parse(VN1_116.Text).ToString()
        sql &= ",VN1_118 =  " & Decimal.Parse(VN1_118.Text).ToString()
        sql &= ",VN1_127 =  " & Decimal.Parse(VN1_127.Text).ToString()
        sql &= ",VN1_121 =  " & Decimal.Parse(VN1_121.Text).ToString()
        sql &= ",VN1_122 =  " & Decimal.Parse(VN1_122.Text).ToString()
        sql &= ",VN1_123 =  " & Decimal.Parse(VN1_123.Text).ToString()
        sql &= ",VN1_124 =  " & Decimal.Parse(VN1_124.Text).ToString()
        sql &= ",VN1_125 =  " & Decimal.Parse(VN1_125.Text).ToString()
        sql &= ",VN1_126 =  " & Decimal.Parse(VN1_126.Text).ToString()
        sql &= ",VN1_128 =  " & Decimal.Parse(VN1_128.Text).ToString()
        ' Columns ending in 0 from 130 to 210 are the only text values; they pass through
        ' cm.SanitizeSQL and are wrapped in single quotes.
        sql &= ",VN1_130 = '" & cm.SanitizeSQL(VN1_130.Text) & "'"
        sql &= ",VN1_131 =  " & Decimal.Parse(VN1_131.Text).ToString()
        sql &= ",VN1_132 =  " & Decimal.Parse(VN1_132.Text).ToString()
        sql &= ",VN1_133 =  " & Decimal.Parse(VN1_133.Text).ToString()
        sql &= ",VN1_134 =  " & Decimal.Parse(VN1_134.Text).ToString()
        sql &= ",VN1_135 =  " & Decimal.Parse(VN1_135.Text).ToString()
        sql &= ",VN1_136 =  " & Decimal.Parse(VN1_136.Text).ToString()
        sql &= ",VN1_137 =  " & Decimal.Parse(VN1_137.Text).ToString()
        sql &= ",VN1_138 =  " & Decimal.Parse(VN1_138.Text).ToString()
        sql &= ",VN1_140 = '" & cm.SanitizeSQL(VN1_140.Text) & "'"
        sql &= ",VN1_141 =  " & Decimal.Parse(VN1_141.Text).ToString()
        sql &= ",VN1_142 =  " & Decimal.Parse(VN1_142.Text).ToString()
        sql &= ",VN1_143 =  " & Decimal.Parse(VN1_143.Text).ToString()
        sql &= ",VN1_144 =  " & Decimal.Parse(VN1_144.Text).ToString()
        sql &= ",VN1_145 =  " & Decimal.Parse(VN1_145.Text).ToString()
        sql &= ",VN1_146 =  " & Decimal.Parse(VN1_146.Text).ToString()
        sql &= ",VN1_147 =  " & Decimal.Parse(VN1_147.Text).ToString()
        sql &= ",VN1_148 =  " & Decimal.Parse(VN1_148.Text).ToString()
        sql &= ",VN1_150 = '" & cm.SanitizeSQL(VN1_150.Text) & "'"
        sql &= ",VN1_151 =  " & Decimal.Parse(VN1_151.Text).ToString()
        sql &= ",VN1_152 =  " & Decimal.Parse(VN1_152.Text).ToString()
        sql &= ",VN1_153 =  " & Decimal.Parse(VN1_153.Text).ToString()
        sql &= ",VN1_154 =  " & Decimal.Parse(VN1_154.Text).ToString()
        sql &= ",VN1_155 =  " & Decimal.Parse(VN1_155.Text).ToString()
        sql &= ",VN1_156 =  " & Decimal.Parse(VN1_156.Text).ToString()
        sql &= ",VN1_157 =  " & Decimal.Parse(VN1_157.Text).ToString()
        sql &= ",VN1_158 =  " & Decimal.Parse(VN1_158.Text).ToString()
        sql &= ",VN1_160 = '" & cm.SanitizeSQL(VN1_160.Text) & "'"
        sql &= ",VN1_161 =  " & Decimal.Parse(VN1_161.Text).ToString()
        sql &= ",VN1_162 =  " & Decimal.Parse(VN1_162.Text).ToString()
        sql &= ",VN1_163 =  " & Decimal.Parse(VN1_163.Text).ToString()
        sql &= ",VN1_164 =  " & Decimal.Parse(VN1_164.Text).ToString()
        sql &= ",VN1_165 =  " & Decimal.Parse(VN1_165.Text).ToString()
        sql &= ",VN1_166 =  " & Decimal.Parse(VN1_166.Text).ToString()
        sql &= ",VN1_167 =  " & Decimal.Parse(VN1_167.Text).ToString()
        sql &= ",VN1_168 =  " & Decimal.Parse(VN1_168.Text).ToString()
        sql &= ",VN1_170 = '" & cm.SanitizeSQL(VN1_170.Text) & "'"
        sql &= ",VN1_171 =  " & Decimal.Parse(VN1_171.Text).ToString()
        sql &= ",VN1_172 =  " & Decimal.Parse(VN1_172.Text).ToString()
        sql &= ",VN1_173 =  " & Decimal.Parse(VN1_173.Text).ToString()
        sql &= ",VN1_174 =  " & Decimal.Parse(VN1_174.Text).ToString()
        sql &= ",VN1_175 =  " & Decimal.Parse(VN1_175.Text).ToString()
        sql &= ",VN1_176 =  " & Decimal.Parse(VN1_176.Text).ToString()
        sql &= ",VN1_177 =  " & Decimal.Parse(VN1_177.Text).ToString()
        sql &= ",VN1_178 =  " & Decimal.Parse(VN1_178.Text).ToString()
        sql &= ",VN1_180 = '" & cm.SanitizeSQL(VN1_180.Text) & "'"
        sql &= ",VN1_181 =  " & Decimal.Parse(VN1_181.Text).ToString()
        sql &= ",VN1_182 =  " & Decimal.Parse(VN1_182.Text).ToString()
        sql &= ",VN1_183 =  " & Decimal.Parse(VN1_183.Text).ToString()
        sql &= ",VN1_184 =  " & Decimal.Parse(VN1_184.Text).ToString()
        sql &= ",VN1_185 =  " & Decimal.Parse(VN1_185.Text).ToString()
        sql &= ",VN1_186 =  " & Decimal.Parse(VN1_186.Text).ToString()
        sql &= ",VN1_187 =  " & Decimal.Parse(VN1_187.Text).ToString()
        sql &= ",VN1_188 =  " & Decimal.Parse(VN1_188.Text).ToString()
        sql &= ",VN1_190 = '" & cm.SanitizeSQL(VN1_190.Text) & "'"
        sql &= ",VN1_191 =  " & Decimal.Parse(VN1_191.Text).ToString()
        sql &= ",VN1_192 =  " & Decimal.Parse(VN1_192.Text).ToString()
        sql &= ",VN1_193 =  " & Decimal.Parse(VN1_193.Text).ToString()
        sql &= ",VN1_194 =  " & Decimal.Parse(VN1_194.Text).ToString()
        sql &= ",VN1_195 =  " & Decimal.Parse(VN1_195.Text).ToString()
        sql &= ",VN1_196 =  " & Decimal.Parse(VN1_196.Text).ToString()
        sql &= ",VN1_197 =  " & Decimal.Parse(VN1_197.Text).ToString()
        sql &= ",VN1_198 =  " & Decimal.Parse(VN1_198.Text).ToString()
        sql &= ",VN1_200 = '" & cm.SanitizeSQL(VN1_200.Text) & "'"
        sql &= ",VN1_201 =  " & Decimal.Parse(VN1_201.Text).ToString()
        sql &= ",VN1_202 =  " & Decimal.Parse(VN1_202.Text).ToString()
        sql &= ",VN1_203 =  " & Decimal.Parse(VN1_203.Text).ToString()
        sql &= ",VN1_204 =  " & Decimal.Parse(VN1_204.Text).ToString()
        sql &= ",VN1_205 =  " & Decimal.Parse(VN1_205.Text).ToString()
        sql &= ",VN1_206 =  " & Decimal.Parse(VN1_206.Text).ToString()
        sql &= ",VN1_207 =  " & Decimal.Parse(VN1_207.Text).ToString()
        sql &= ",VN1_208 =  " & Decimal.Parse(VN1_208.Text).ToString()
        sql &= ",VN1_210 = '" & cm.SanitizeSQL(VN1_210.Text) & "'"
        sql &= ",VN1_211 =  " & Decimal.Parse(VN1_211.Text).ToString()
        sql &= ",VN1_212 =  " & Decimal.Parse(VN1_212.Text).ToString()
        sql &= ",VN1_213 =  " & Decimal.Parse(VN1_213.Text).ToString()
        sql &= ",VN1_214 =  " & Decimal.Parse(VN1_214.Text).ToString()
        sql &= ",VN1_215 =  " & Decimal.Parse(VN1_215.Text).ToString()
        sql &= ",VN1_216 =  " & Decimal.Parse(VN1_216.Text).ToString()
        sql &= ",VN1_217 =  " & Decimal.Parse(VN1_217.Text).ToString()
        sql &= ",VN1_218 =  " & Decimal.Parse(VN1_218.Text).ToString()
        sql &= ",VN1_221 =  " & Decimal.Parse(VN1_221.Text).ToString()
        sql &= ",VN1_222 =  " & Decimal.Parse(VN1_222.Text).ToString()
        sql &= ",VN1_223 =  " & Decimal.Parse(VN1_223.Text).ToString()
        sql &= ",VN1_224 =  " & Decimal.Parse(VN1_224.Text).ToString()
        sql &= ",VN1_225 =  " & Decimal.Parse(VN1_225.Text).ToString()
        sql &= ",VN1_226 =  " & Decimal.Parse(VN1_226.Text).ToString()
        sql &= ",VN1_227 =  " & Decimal.Parse(VN1_227.Text).ToString()
        sql &= ",VN1_228 =  " & Decimal.Parse(VN1_228.Text).ToString()
        ' UPDCHK is set to gupdchk(0), while the WHERE clause below only matches a row whose
        ' UPDCHK still equals gupdchk(1); a row changed since it was read therefore matches no
        ' row.
        sql &= ",UPDCHK = '" & gupdchk(0) & "'"
        ' The row key is TCD, HCD, TUKI (quoted text), 区分 and DIV, all taken from the page's
        ' g-prefixed fields.
        sql &= "  where TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & "   and   HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & "   and   TUKI =  '" & gﾈﾝｹﾞﾂ & "'  and   区分 =  " & gikbn1 & "  and   DIV =  " & gdiv
        sql &= " AND UPDCHK = '" & gupdchk(1) & "';"
        Return sql
    End Function

#Region "登録処理"

    ''' <summary>
    '''    入力内容を登録する
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub 登録ボタン_Click(sender As Object, e As EventArgs) Handles 登録ボタン.Click

        ' Created outside the Try so the Finally block can always call Disconnect, even when
        ' Connect fails.
        Dim cn As New OdbcDbIf     ' データベース処理クラス
        ' Upper bound 8 gives nine elements, matching the nine copied into and back out of
        ' gupdchk.
        Dim temp_gupdchk(8) As String    ' 更新チェック用配列(退避)
        Dim Sub_Name As String         ' サブルーチン名
        ' ルーチン名を取得
        Sub_Name = System.Reflection.MethodBase.GetCurrentMethod().Name

        ' 入力チェック
        If Gamen_Check() = False Then
            ' Failed validation leaves the database and gupdchk untouched.
            Exit Sub
        End If

        ' 配列の値を退避
        Array.Copy(gupdchk, temp_gupdchk, 9)

        ' Every database step below shares one transaction, so a failure in any of them undoes all
        ' of them.
        Try
            ' データベースオープン
            cn.Connect("kokuho")

            ' トランザクション開始
            cn.BeginTransaction()

            ' 入力内容をテーブル[V01_11]に更新
            Data_Update(cn)

            ' 2019/09/11 キャ| >00276>
            Dim cK As New ClsKousin(cn)
            ' 更新が確定した現在の日付をセット
            cK.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
            ' cK receives the same key values used by the UPDATE, and the same open connection cn,
            ' before V1更新02 runs ahead of the commit.
            cK.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            cK.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            cK.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            cK.gdiv = gdiv
            cK.gikbn1 = gikbn1
            cK.V1更新02(gikbn1)
            ' 2019/09/11 キャ | >00276<
            ' テーブル内容をセット
            Data_Set(cn)

            ' コミット
            cn.CommitTransaction()
            戻るボタン.OnClientClick = ""

            ' Shown only after the commit succeeds.
            JMsgBox("データ登録", "入力したデータを登録しました。")

            戻るボタン.Focus()

        Catch ex As Exception
            ' 配列を戻す
            Array.Copy(temp_gupdchk, gupdchk, 9)
            ' After restoring the backup, element 0 is blanked and the array is written back to
            ' Session("UpdChk").
            gupdchk(0) = String.Empty
            Session("UpdChk") = gupdchk

            ' ロールバック
            cn.RollbackTransaction()

            ' エラーログ出力
            Dim strDataIP As String = System.Web.HttpContext.Current.Request.UserHostAddress
            ' Browser name and version are joined with no separator.
            Dim strData As String = Request.Browser.Browser & Request.Browser.Version

            ' エラーログに出力するメッセージを編集する
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, strDataIP, strData,
                                      guserid, "V01画面02M", Sub_Name, ex.Source, ex.Message))

            ' JMsgBox strips quotes and line breaks from ex.Message, so the text fits the
            ' generated alert script.
            JMsgBox(Sub_Name, ex.Message)
        Finally
            ' データベースのクローズ
            cn.Disconnect()
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Builds a log message from gdiv and gikbn1, cleans up according to whether OnClientClick
    ''' holds script, logs, and then redirects.
    ''' </summary>
    Protected Sub 戻るボタン_Click(sender As Object, e As EventArgs) Handles 戻るボタン.Click
        '-------------------------------------------------------------------
        '   功能     : 標準ログの出力
        '-------------------------------------------------------------------
        Dim i_msg As String = "入力処理"    'ログ用メッセージ
        ' Both values stay 0 and "" when gdiv or gikbn1 match no case below.
        Dim w_div As Integer = 0
        Dim w_flg As String = ""

        ' gdiv 1 to 4 picks both the message suffix and the flag column FLG01 to FLG04.
        Select Case gdiv
            Case 1
                i_msg &= "　Ｖ表10"
                w_flg = "FLG01"
            Case 2
                i_msg &= "　Ｖ表21"
                w_flg = "FLG02"
            Case 3
                i_msg &= "　Ｖ表88負あり"
                w_flg = "FLG03"
            Case 4
                i_msg &= "　Ｖ表88負なし"
                w_flg = "FLG04"
        End Select

        Select Case gikbn1
            Case 0
                i_msg &= "（全体）"
                w_div = 10
            Case 2
                i_msg &= "（70一般）"
                w_div = 12
            Case 3
                i_msg &= "（70現役）"
                w_div = 13
            Case 4
                i_msg &= "（未就学）"
                w_div = 14
            Case 5
                i_msg &= "（前高齢）"
                w_div = 15
        End Select

        ' 戻るボタン・コントロールのOnClientClickイベントにJavascriptをセットした時は確認ダイアログ表示 05/10/29
        If Me.戻るボタン.OnClientClick = "" Then

            ' 入力中止のデータ「キープデータ」を削除する
            Dim mTS As New TanClass
            ' Called with the page key and 0 when OnClientClick is empty, as after a successful
            ' registration.
            mTS.TKS画(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, 0)

            ' 標準のログを出力する
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報基礎", i_msg, "")
        Else

            ' キャンセルの場合 KEY削除
            Dim cn As New OdbcDbIf
            ' Two DELETE statements, one per table, are joined with semicolons and sent in a
            ' single ExecuteSql5 call. They filter on gdiv, while the Refer2 check uses w_div.
            Dim sql As String
            sql = "Delete From V01_01 Where TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & gdiv & " And 区分 = " & gikbn1 & ";"
            sql &= "Delete From V01_05 Where TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & gdiv & " And 区分 = " & gikbn1 & ";"
            'キャンセルの場合末入力とする
            If cm.Refer2("東単有無表", w_flg, "TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & w_div, "") = 0 Then
                ' The deletes run only when cm.Refer2 returns 0 for the selected flag column.
                Try
                    cn.Connect("kokuho")
                    cn.ExecuteSql5(sql, -1)
                Finally
                    ' Runs even if ExecuteSql5 throws. With no Catch, that exception then
                    ' propagates and skips the log and the redirect.
                    cn.Disconnect()

                    cn.Dispose()
                End Try
            End If

            ' 標準のログを出力する
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報基礎", i_msg + "（キャンセル）", "")
        End If

        ' An empty gmenu falls back to TKMENU.aspx.
        If gmenu = "" Then
            Response.Redirect("TKMENU.aspx")
        Else
            Response.Redirect(gmenu)
        End If
    End Sub

#Region "JavaScript"

    ''' <summary>
    ''' Registers a startup script that opens pName in a new window named pTitle, with a fixed size
    ''' of 900 by 750.
    ''' </summary>
    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")
        'JavaScriptを動的に作成   'Header Only 2006/01/26
        Dim strScript As String
        Dim RndNum As Integer

        Dim r As New Random()
        ' Next(99999) returns 0 to 99998, and the value is padded to five digits, e.g. 42 becomes
        ' "Key00042". The varying key lets several windows be registered in one request, because a
        ' repeated key is ignored.
        RndNum = r.Next(99999)

        strScript = "<script type='text/javascript'>window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>"

        ClientScript.RegisterStartupScript(Me.GetType(), "Key" + RndNum.ToString("00000"), strScript)

    End Sub

    ''' <summary>
    ''' Emits an alert whose first line is pMsg1 and second line is pMsg2.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        ' The block is registered under the fixed key "Mess1", so only the first message
        ' registered in a request is emitted.
        Dim strMsg As String


        '半角の"と'と改行コードの削除   'HEADER ONLY 2006/01/26
        pMsg2 = pMsg2.Replace(vbCr, "")
        ' Only pMsg2 is stripped, e.g. "a'b" followed by CR LF and "c" becomes "abc", so it cannot
        ' end the single-quoted JavaScript literal or break the line.
        pMsg2 = pMsg2.Replace(vbLf, "")
        pMsg2 = pMsg2.Replace("'", "")
        pMsg2 = pMsg2.Replace("""", "")


        'クライアントサイドスクリプトの生成   'HEADER ONLY 2006/01/26
        strMsg = "<script type='text/javascript'>alert('" + pMsg1 + "\n" + pMsg2 + "'); </script>"

        'JSを登録
        ClientScript.RegisterClientScriptBlock(Me.GetType(), "Mess1", strMsg)


    End Sub

#End Region

End Class
End Namespace
