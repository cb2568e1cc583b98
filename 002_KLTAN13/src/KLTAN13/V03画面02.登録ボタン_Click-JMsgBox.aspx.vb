' Saves and leaves an entry page that edits one V03_01 row, identified by TCD, HCD, TUKI, 区分 and
' DIV, through an ODBC connection named "kokuho". On register, the page is checked, and then
' Data_Update, ClsKousin.V3更新02 and Data_Set run on one connection inside one transaction, so they
' commit or roll back together. The gupdchk array carries the UPDCHK token that the UPDATE both
' writes and matches, and it is restored if any step fails. A successful register clears
' 戻るボタン.OnClientClick, and the return handler reads that as its flag: it either runs the follow-up
' step or deletes the unsaved row before redirecting.
Imports System.Web.UI
Imports System.Web.UI.WebControls  'Webコントロール操作に必要
Imports System.Drawing.Color

Imports System.Transactions
Imports System.Data.Odbc


Namespace KLTAN13
Partial Public Class V03画面02
    Inherits System.Web.UI.Page

    ' ログインID
    Private guserid As String

    '#############################################################################
    ' 機能：SQL作成 [ V03_01 UPDATE SET句編集 ]
    '
    ' 返り：SQL文
    '
    ' 機能：V03_01テーブル更新する為UPDATE SET句のSQL文を返す
    '
    ' 備考：
    '#############################################################################
    Private Function Sql_Update_Set_01() As String

        ' The function name doubles as the result variable, so each following line appends to the
        ' same SQL string. Columns not listed here keep their stored values.
        Sql_Update_Set_01 = "UPDATE V03_01 SET "
        ' Decimal.Parse throws on empty or non-numeric text, so one bad box stops the whole
        ' statement from being built. Parsing also normalises the text; under a culture with comma
        ' grouping, "1,234" is written into the SQL as 1234.
        Sql_Update_Set_01 &= " VN3_101 =  " & Decimal.Parse(VN3_101.Text).ToString
        Sql_Update_Set_01 &= ",VN3_102 =  " & Decimal.Parse(VN3_102.Text).ToString
        Sql_Update_Set_01 &= ",VN3_104 =  " & Decimal.Parse(VN3_104.Text).ToString
        Sql_Update_Set_01 &= ",VN3_105 =  " & Decimal.Parse(VN3_105.Text).ToString
        Sql_Update_Set_01 &= ",VN3_106 =  " & Decimal.Parse(VN3_106.Text).ToString
        Sql_Update_Set_01 &= ",VN3_107 =  " & Decimal.Parse(VN3_107.Text).ToString
        Sql_Update_Set_01 &= ",VN3_108 =  " & Decimal.Parse(VN3_108.Text).ToString
        Sql_Update_Set_01 &= ",VN3_111 =  " & Decimal.Parse(VN3_111.Text).ToString
        Sql_Update_Set_01 &= ",VN3_115 =  " & Decimal.Parse(VN3_115.Text).ToString
        Sql_Update_Set_01 &= ",VN3_116 =  " & Decimal.Parse(VN3_116.Text).ToString
        Sql_Update_Set_01 &= ",VN3_118 =  " & Decimal.Parse(VN3_118.Text).ToString
        Sql_Update_Set_01 &= ",VN3_121 =  " & Decimal.Parse(VN3_121.Text).ToString
        Sql_Update_Set_01 &= ",VN3_122 =  " & Decimal.Parse(VN3_122.Text).ToString
        Sql_Update_Set_01 &= ",VN3_123 =  " & Decimal.Parse(VN3_123.Text).ToString
        Sql_Update_Set_01 &= ",VN3_124 =  " & Decimal.Parse(VN3_124.Text).ToString
        Sql_Update_Set_01 &= ",VN3_125 =  " & Decimal.Parse(VN3_125.Text).ToString
        Sql_Update_Set_01 &= ",VN3_126 =  " & Decimal.Parse(VN3_126.Text).ToString
        Sql_Update_Set_01 &= ",VN3_127 =  " & Decimal.Parse(VN3_127.Text).ToString
        Sql_Update_Set_01 &= ",VN3_128 =  " & Decimal.Parse(VN3_128.Text).ToString
        ' Columns numbered in tens from 130 to 210 are text. They go through cm.SanitizeSQL and
        ' are wrapped in single quotes, while every other column is written as a bare number.
        Sql_Update_Set_01 &= ",VN3_130 = '" & cm.SanitizeSQL(VN3_130.Text) & "'"
        Sql_Update_Set_01 &= ",VN3_131 =  " & Decimal.Parse(VN3_131.Text).ToString
        Sql_Update_Set_01 &= ",VN3_132 =  " & Decimal.Parse(VN3_132.Text).ToString
        Sql_Update_Set_01 &= ",VN3_133 =  " & Decimal.Parse(VN3_133.Text).ToString
        Sql_Update_Set_01 &= ",VN3_134 =  " & Decimal.Parse(VN3_134.Text).ToString
        Sql_Update_Set_01 &= ",VN3_135 =  " & Decimal.Parse(VN3_135.Text).ToString
        Sql_Update_Set_01 &= ",VN3_136 =  " & Decimal.Parse(VN3_136.Text).ToString
        Sql_Update_Set_01 &= ",VN3_137 =  " & Decimal.Parse(VN3_137.Text).ToString
        Sql_Update_Set_01 &= ",VN3_138 =  " & Decimal.Parse(VN3_138.Text).ToString
        Sql_Update_Set_01 &= ",VN3_140 = '" & cm.SanitizeSQL(VN3_140.Text) & "'"
        Sql_Update_Set_01 &= ",VN3_141 =  " & Decimal.Parse(VN3_141.Text).ToString
        Sql_Update_Set_01 &= ",VN3_142 =  " & Decimal.Parse(VN3_142.Text).ToString
        Sql_Update_Set_01 &= ",VN3_143 =  " & Decimal.Parse(VN3_143.Text).ToString
        Sql_Update_Set_01 &= ",VN3_144 =  " & Decimal.Parse(VN3_144.Text).ToString
        Sql_Update_Set_01 &= ",VN3_145 =  " & Decimal.Parse(VN3_145.Text).ToString
        Sql_Update_Set_01 &= ",VN3_146 =  " & Decimal.Parse(VN3_146.Text).ToString
        Sql_Update_Set_01 &= ",VN3_147 =  " & Decimal.Parse(VN3_147.Text).ToString
        Sql_Update_Set_01 &= ",VN3_148 =  " & Decimal.Parse(VN3_148.Text).ToString
        Sql_Update_Set_01 &= ",VN3_150 = '" & cm.SanitizeSQL(VN3_150.Text) & "'"
        Sql_Update_Set_01 &= ",VN3_151 =  " & Decimal.Parse(VN3_151.Text).ToString
        Sql_Update_Set_01 &= ",VN3_152 =  " & Decimal.Parse(VN3_152.Text).ToString
        Sql_Update_Set_01 &= ",VN3_153 =  " & Decimal.Parse(VN3_153.Text).ToString
        Sql_Update_Set_01 &= ",VN3_154 =  " & Decimal.Parse(VN3_154.Text).ToString
        Sql_Update_Set_01 &= ",VN3_155 =  " & Decimal.Parse(VN3_155.Text).ToString
        Sql_Update_Set_01 &= ",VN3_156 =  " & Decimal.Parse(VN3_156.Text).ToString
        Sql_Update_Set_01 &= ",VN3_157 =  " & Decimal.Parse(VN3_157.Text).ToString
        Sql_Update_Set_01 &= ",VN3_158 =  " & Decimal.Parse(VN3_158.Text).ToString
        Sql_Update_Set_01 &= ",VN3_160 = '" & cm.SanitizeSQL(VN3_160.Text) & "'"
        Sql_Update_Set_01 &= ",VN3_161 =  " & Decimal.Parse(VN3_161.Text).ToString
        Sql_Update_Set_01 &= ",VN3_162 =  " & Decimal.Parse(VN3_162.Text).ToString
        Sql_Update_Set_01 &= ",VN3_163 =  " & Decimal.Parse(VN3_163.Text).ToString
        Sql_Update_Set_01 &= ",VN3_164 =  " & Decimal.Parse(VN3_164.Text).ToString
        Sql_Update_Set_01 &= ",VN3_165 =  " & Decimal.Parse(VN3_165.Text).ToString
        Sql_Update_Set_01 &= ",VN3_166 =  " & Decimal.Parse(VN3_166.Text).ToString
        Sql_Update_Set_01 &= ",VN3_167 =  " & Decimal.Parse(VN3_167.Text).ToString
        Sql_Update_Set_01 &= ",VN3_168 =  " & Decimal.Parse(VN3_168.Text).ToString
        Sql_Update_Set_01 &= ",VN3_170 = '" & cm.SanitizeSQL(VN3_170.Text) & "'"
        Sql_Update_Set_01 &= ",VN3_171 =  " & Decimal.Parse(VN3_171.Text).ToString
        Sql_Update_Set_01 &= ",VN3_172 =  " & Decimal.Parse(VN3_172.Text).ToString
        Sql_Update_Set_01 &= ",VN3_173 =  " & Decimal.Parse(VN3_173.Text).ToString
        Sql_Update_Set_01 &= ",VN3_174 =  " & Decimal.Parse(VN3_174.Text).ToString
        Sql_Update_Set_01 &= ",VN3_175 =  " & Decimal.Parse(VN3_175.Text).ToString
        Sql_Update_Set_01 &= ",VN3_176 =  " & Decimal.Parse(VN3_176.Text).ToString
        Sql_Update_Set_01 &= ",VN3_177 =  " & Decimal.Parse(VN3_177.Text).ToString
        Sql_Update_Set_01 &= ",VN3_178 =  " & Decimal.Parse(VN3_178.Text).ToString
        Sql_Update_Set_01 &= ",VN3_180 = '" & cm.SanitizeSQL(VN3_180.Text) & "'"
        Sql_Update_Set_01 &= ",VN3_181 =  " & Decimal.Parse(VN3_181.Text).ToString
        Sql_Update_Set_01 &= ",VN3_182 =  " & Decimal.Parse(VN3_182.Text).ToString
        Sql_Update_Set_01 &= ",VN3_183 =  " & Decimal.Parse(VN3_183.Text).ToString
        Sql_Update_Set_01 &= ",VN3_184 =  " & Decimal.Parse(VN3_184.Text).ToString
        Sql_Update_Set_01 &= ",VN3_185 =  " & Decimal.Parse(VN3_185.Text).ToString
        Sql_Update_Set_01 &= ",VN3_186 =  " & Decimal.Parse(VN3_186.Text).ToString
        Sql_Update_Set_01 &= ",VN3_187 =  " & Decimal.Parse(VN3_187.Text).ToString
        Sql_Update_Set_01 &= ",VN3_188 =  " & Decimal.Parse(VN3_188.Text).ToString
        Sql_Update_Set_01 &= ",VN3_190 = '" & cm.SanitizeSQL(VN3_190.Text) & "'"
        Sql_Update_Set_01 &= ",VN3_191 =  " & Decimal.Parse(VN3_191.Text).ToString
        Sql_Update_Set_01 &= ",VN3_192 =  " & Decimal.Parse(VN3_192.Text).ToString
        Sql_Update_Set_01 &= ",VN3_193 =  " & Decimal.Parse(VN3_193.Text).ToString
        Sql_Update_Set_01 &= ",VN3_194 =  " & Decimal.Parse(VN3_194.Text).ToString
        Sql_Update_Set_01 &= ",VN3_195 =  " & Decimal.Parse(VN3_195.Text).ToString
        Sql_Update_Set_01 &= ",VN3_196 =  " & Decimal.Parse(VN3_196.Text).ToString
        Sql_Update_Set_01 &= ",VN3_197 =  " & Decimal.Parse(VN3_197.Text).ToString
        Sql_Update_Set_01 &= ",VN3_198 =  " & Decimal.Parse(VN3_198.Text).ToString
        Sql_Update_Set_01 &= ",VN3_200 = '" & cm.SanitizeSQL(VN3_200.Text) & "'"
        Sql_Update_Set_01 &= ",VN3_201 =  " & Decimal.Parse(VN3_201.Text).ToString
        Sql_Update_Set_01 &= ",VN3_202 =  " & Decimal.Parse(VN3_202.Text).ToString
        Sql_Update_Set_01 &= ",VN3_203 =  " & Decimal.Parse(VN3_203.Text).ToString
        Sql_Update_Set_01 &= ",VN3_204 =  " & Decimal.Parse(VN3_204.Text).ToString
        Sql_Update_Set_01 &= ",VN3_205 =  " & Decimal.Parse(VN3_205.Text).ToString
        Sql_Update_Set_01 &= ",VN3_206 =  " & Decimal.Parse(VN3_206.Text).ToString
        Sql_Update_Set_01 &= ",VN3_207 =  " & Decimal.Parse(VN3_207.Text).ToString
        Sql_Update_Set_01 &= ",VN3_208 =  " & Decimal.Parse(VN3_208.Text).ToString
        Sql_Update_Set_01 &= ",VN3_210 = '" & cm.SanitizeSQL(VN3_210.Text) & "'"
        Sql_Update_Set_01 &= ",VN3_211 =  " & Decimal.Parse(VN3_211.Text).ToString
        Sql_Update_Set_01 &= ",VN3_212 =  " & Decimal.Parse(VN3_212.Text).ToString
        Sql_Update_Set_01 &= ",VN3_213 =  " & Decimal.Parse(VN3_213.Text).ToString
        Sql_Update_Set_01 &= ",VN3_214 =  " & Decimal.Parse(VN3_214.Text).ToString
        Sql_Update_Set_01 &= ",VN3_215 =  " & Decimal.Parse(VN3_215.Text).ToString
        Sql_Update_Set_01 &= ",VN3_216 =  " & Decimal.Parse(VN3_216.Text).ToString
        Sql_Update_Set_01 &= ",VN3_217 =  " & Decimal.Parse(VN3_217.Text).ToString
        Sql_Update_Set_01 &= ",VN3_218 =  " & Decimal.Parse(VN3_218.Text).ToString
        Sql_Update_Set_01 &= ",VN3_221 =  " & Decimal.Parse(VN3_221.Text).ToString
        Sql_Update_Set_01 &= ",VN3_222 =  " & Decimal.Parse(VN3_222.Text).ToString
        Sql_Update_Set_01 &= ",VN3_223 =  " & Decimal.Parse(VN3_223.Text).ToString
        Sql_Update_Set_01 &= ",VN3_224 =  " & Decimal.Parse(VN3_224.Text).ToString
        Sql_Update_Set_01 &= ",VN3_225 =  " & Decimal.Parse(VN3_225.Text).ToString
        Sql_Update_Set_01 &= ",VN3_226 =  " & Decimal.Parse(VN3_226.Text).ToString
        Sql_Update_Set_01 &= ",VN3_227 =  " & Decimal.Parse(VN3_227.Text).ToString
        Sql_Update_Set_01 &= ",VN3_228 =  " & Decimal.Parse(VN3_228.Text).ToString

        ' gupdchk(0) is stored as the row's new UPDCHK value.
        Sql_Update_Set_01 &= ",UPDCHK = '" & gupdchk(0) & "'"
        ' The key values are concatenated straight into the WHERE clause. TUKI is quoted as text,
        ' while TCD, HCD, 区分 and DIV are written as bare values.
        Sql_Update_Set_01 &= "  where TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   and   HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "   and   TUKI =  '" & gﾈﾝｹﾞﾂ & "'" &
                        "  and   区分 =  " & gikbn1 & "  and   DIV =  " & gdiv
        ' The row matches only while its stored UPDCHK still equals gupdchk(1). If the row has
        ' been written since that token was read, the statement matches no row.
        Sql_Update_Set_01 &= " AND UPDCHK = '" & gupdchk(1) & "';"

    End Function

    ''' <summary>
    ''' Passed to ClsKousin before V3更新02 and to every cm.Log_Put call in the return handler.
    ''' </summary>
    Private gﾈﾝﾄﾞ As Date

    ''' <summary>
    ''' When this is empty, the return handler falls back to TKMENU.aspx.
    ''' </summary>
    Private gmenu As String



    '#############################################################################
    ' 機能：「登録ボタン」押下時の処理
    '
    ' 備考：
    '#############################################################################
    Protected Sub 登録ボタン_Click(sender As Object, e As EventArgs) Handles 登録ボタン.Click
        ' Created outside the Try so that the Finally block can reach it. An early exit after
        ' Gamen_Check happens before any connection is opened.
        Dim odb As New OdbcDbIf
        ' The current method's name is used both as the log entry's function field and as the
        ' alert title on failure.
        Dim GetFuncName As String = System.Reflection.MethodBase.GetCurrentMethod().Name
        ' A bound of 8 gives nine slots, matching the nine elements copied in and out below.
        Dim tmpupdchk(8) As String
        'ページ入力チェック処理
        If Gamen_Check() = False Then
            Exit Sub
        End If

        ' Snapshot taken before any database work, so the catch block can put the token array back
        ' exactly as it was.
        Array.Copy(gupdchk, tmpupdchk, 9)

        Try

            odb.Connect("kokuho")
            ' Everything up to CommitTransaction shares this transaction on odb. A failure in any
            ' step rolls back the earlier steps too.
            odb.BeginTransaction()

            'データ更新処理
            Data_Update(odb)

            'データ表示処理
            Dim koDb As New ClsKousin(odb)
            ' The page's key fields are copied into ClsKousin before V3更新02 runs, so that call
            ' works on the same TCD/HCD/TUKI/DIV/区分 set as the UPDATE.
            koDb.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
            koDb.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            koDb.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            koDb.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            koDb.gdiv = gdiv
            koDb.gikbn1 = gikbn1
            koDb.V3更新02(gikbn1)

            ' Runs after V3更新02 and before the commit, so it still sees that call's uncommitted
            ' changes on the same connection.
            Data_Set(odb)

            odb.CommitTransaction()
            'ボタン制御
            Me.戻るボタン.OnClientClick = ""

            ' The empty OnClientClick set just above is kept in view state. 戻るボタン_Click later
            ' tests it to tell a registered row from an abandoned one.
            Call JMsgBox("データ登録", "入力したデータを登録しました。")

            戻るボタン.Focus()

        Catch ex As Exception       '例外が発生した時の処理

            ' Restores the pre-attempt tokens, blanks the new-value slot and republishes the array
            ' under Session("UpdChk"), so a retry starts from a known state.
            Array.Copy(tmpupdchk, gupdchk, 9)
            gupdchk(0) = String.Empty
            Session("UpdChk") = gupdchk

            ' Undoes Data_Update, V3更新02 and Data_Set together, since all three ran inside the
            ' transaction.
            odb.RollbackTransaction()

            Dim GetIPadress As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim GetBrowserDetails As String = Request.Browser.Browser & Request.Browser.Version
            ' The log line holds client address, browser name plus version, user ID, screen name,
            ' method name, exception source and message, in the order that
            ' cm.ErrorLogMessageFormat expects.
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, GetIPadress, GetBrowserDetails, guserid, "V03画面02", GetFuncName, ex.Source, ex.Message))
            ' The exception message is the second argument, so JMsgBox strips its quotes and line
            ' breaks before placing it in the alert.
            Call JMsgBox(GetFuncName, ex.Message)

        Finally
            ' Runs on success, failure and rollback alike, so the connection is released on every
            ' path once the Try has been entered.
            odb.Disconnect()
        End Try


    End Sub

    ''' <summary>
    ''' Builds a screen label and lookup keys from gdiv and gikbn1, then either finalises or
    ''' discards the row depending on whether registration happened, and always redirects.
    ''' </summary>
    Protected Sub 戻るボタン_Click(sender As Object, e As EventArgs) Handles 戻るボタン.Click
        Dim GetSiteName As String = "入力処理"       ' サイト名
        ' Stays 0 when gikbn1 matches none of the cases below, including 1. Stays 0 for any value
        ' outside 0 and 2 to 5.
        Dim GetDiv As Integer = 0                     '更新確認用Div

        ' Stays empty when gdiv is outside 1 to 4.
        Dim GetTableKbn As String = ""        '更新確認用対象テーブル区分

        'サイト名取得
        '対象テーブル,Div 変更
        Select Case gdiv
            Case = 1
                GetSiteName = GetSiteName & "　Ｖ表81"
                GetTableKbn = "FLG08"
            Case = 2
                GetSiteName = GetSiteName & "　Ｖ表82負なし"
                GetTableKbn = "FLG09"
            Case = 3
                GetSiteName = GetSiteName & "　Ｖ表82負あり"
                GetTableKbn = "FLG10"
            Case = 4
                GetSiteName = GetSiteName & "　Ｖ表86"
                GetTableKbn = "FLG11"
        End Select

        Select Case gikbn1
            Case = 0
                GetSiteName = GetSiteName & "（全体）"
                GetDiv = 10
            Case = 2
                GetSiteName = GetSiteName & "（70一般）"
                GetDiv = 12
            Case = 3
                GetSiteName = GetSiteName & "（70現役）"
                GetDiv = 13
            Case = 4
                GetSiteName = GetSiteName & "（未就学）"
                GetDiv = 14
            Case = 5
                GetSiteName = GetSiteName & "（前高齢）"
                GetDiv = 15
        End Select

        ' An empty OnClientClick means a registration succeeded earlier on this page. Any other
        ' value means the user is leaving without having registered.
        If Me.戻るボタン.OnClientClick = "" Then
            '今回追加した処理

            Dim TKDb As New TanClass
            ' Called with the page's TCD, HCD and TUKI keys and a literal 0, only after a
            ' successful registration.
            TKDb.TKS画(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, 0)
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報基礎", GetSiteName, "")

        Else
            Dim odb As New OdbcDbIf
            Dim sql As String
            Dim Ret As Decimal                  '戻り値

            'Sql文 作成
            sql = "Delete From V03_01 Where TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & gdiv & " And 区分 = " & gikbn1 & ";"

            'データ存在チェック
            Ret = cm.Refer2("東単有無表", GetTableKbn, "TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & GetDiv, "")
            ' The delete runs only when cm.Refer2 returns 0 for the chosen flag column. That
            ' lookup filters by GetDiv, while the delete itself filters by gdiv and 区分.
            If Ret = 0 Then
                'SQL文実行
                Try
                    odb.Connect("kokuho")
                    ' There is no Catch here, so a failure propagates out of the handler after the
                    ' Finally runs. The cancel log line and the redirect are then skipped.
                    odb.ExecuteSql5(sql, -1)
                Finally
                    odb.Disconnect()
                    ' Both are called because this connection is opened outside any transaction
                    ' and is not reused afterwards.
                    odb.Dispose()
                End Try
            End If

            ' Written whether or not the delete ran. The label gets "（キャンセル）" appended to separate
            ' it from a completed registration.
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報基礎", GetSiteName & "（キャンセル）", "")

        End If

        If gmenu = "" Then
            ' Response.Redirect(url) ends the response by aborting the request thread, so neither
            ' branch returns to the Exit Sub below.
            Response.Redirect("TKMENU.aspx")
        Else
            Response.Redirect(gmenu)
        End If
        Exit Sub

    End Sub

    '#############################################################################
    ' 機能：ウインドウ控えおきバージョン
    '
    ' 返り：なし
    '
    ' 機能：ウインドウを開く
    '       開きたいファイル名と、ウインドウのタイトルを引数で渡す
    '       ウインドウのタイトルを指定しないと、「印刷画面」というタイトルがつく
    '       呼び出す時は必ずファイル名を拡張子ごと指定すること
    '
    ' 備考：
    '#############################################################################
    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")
        ' The random suffix gives each call its own script key, so several windows can open from
        ' one response. ClientScriptManager keeps only the first script registered under a given
        ' type and key.
        Dim r As New Random()
        ' Next(99999) yields 0 to 99998, padded to five digits; for example 42 becomes the key
        ' "Key00042".
        Dim n As Integer = r.Next(99999)
        ClientScript.RegisterStartupScript(Me.GetType(), "Key" & n.ToString("00000"), "<script type='text/javascript'>window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>")
    End Sub

    '---------------------------------------------------------------------------------------------------------------
    ' JavaScript に渡す文字列から、「'」「"」「改行」を削除する
    '---------------------------------------------------------------------------------------------------------------
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        ' Only the second message is stripped. Removing quotes and CR/LF keeps it from ending the
        ' JavaScript string literal early or splitting it across lines.
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace(Chr(34), "")

        ' The VB literal "\n" reaches JavaScript as an escape, which becomes a line break between
        ' the title and the message. The fixed key "Mess1" means a second call in the same
        ' response would register nothing.
        ClientScript.RegisterClientScriptBlock(Me.GetType(), "Mess1", "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>")
    End Sub
End Class
End Namespace
