' Shows one data row for the fiscal year, month, prefecture code, insurer code and division held
' in the session parameter, on a screen whose fields are mostly read-only. Page_Load copies the
' session Param_Struct into page-level variables and builds a check key on every request. On the
' first request it also sets up controls, headings and master-table names, then calls Data_Set,
' which reads the row over ODBC and passes it to Gamen_Set. The overloads that take an OdbcDbIf
' run on a connection the caller opens, log failures and rethrow them. Data_Update stamps gupdchk
' with the current time, runs the update and treats zero affected rows as a conflict, so the
' session "UpdChk" array must be loaded before it runs.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class V03画面02
    Inherits System.Web.UI.Page

    Protected WithEvents Label228 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label229 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label230 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label231 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label232 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Page_Load makes these eight boxes read-only and selects their text on focus, and it hides
    ''' VN3_224 when gikbn1 is non-zero.
    ''' </summary>
    Protected WithEvents VN3_221 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_222 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_223 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_224 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_225 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_226 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_227 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_228 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 登録ボタン As Global.System.Web.UI.WebControls.Button
    Protected WithEvents 戻るボタン As Global.System.Web.UI.WebControls.Button
    ''' <summary>
    ''' TCD and HCD hold the zero-padded codes, and Page_Load reuses their Text inside the lookup
    ''' conditions for the TNM and HNM names.
    ''' </summary>
    Protected WithEvents TCD As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TNM As Global.System.Web.UI.WebControls.Label
    Protected WithEvents HCD As Global.System.Web.UI.WebControls.Label
    Protected WithEvents HNM As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label249 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label250 As Global.System.Web.UI.WebControls.Label


    ''' <summary>
    ''' The session copy and the key building run on postbacks too, while control setup, headings,
    ''' data loading and focus run only when IsPostBack is False.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Response.Redirect with only a URL ends the response, so the lines below never run with
        ' an unset pm after the session has expired.
        If Session("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If

        guserid = pm.guserid
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ
        gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ
        gdiv = pm.gdiv
        gmenu = pm.gmenu
        gikbn1 = pm.gikbn1
        gikbn2 = pm.gikbn2
        gikbn3 = pm.gikbn3
        gskbn1 = pm.gskbn1
        gskbn2 = pm.gskbn2
        gskbn3 = pm.gskbn3

        ' The key is built from fixed-width parts: fiscal year 2023, month 2023/05, prefecture 13,
        ' insurer 5 and division 2 give "2023" & "202305" & "13" & "005" & "02".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")
        ' If "UpdChk" is missing, gupdchk keeps whatever value it already had, and Data_Update
        ' writes gupdchk(0) and gupdchk(1), so it needs this array to exist.
        If Session("UpdChk") IsNot Nothing Then
            gupdchk = CType(Session("UpdChk"), String())
        End If

        If Not IsPostBack Then

            '遷移ボタンの制御
            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"

            ﾈﾝﾄﾞ.Visible = False
            ﾈﾝｹﾞﾂ.Visible = False
            明細表題区分１.Visible = False

            '編集不可コントロールを設定
            DIV.ReadOnly = True
            ' A control with Visible set to False is not rendered at all, so its ReadOnly setting
            ' and the onfocus attribute added below only take effect if it is shown again.
            DIV.Visible = False
            明細表題区分２.Visible = False
            ' An ASP.NET TextBox with ReadOnly set ignores posted values, so these boxes keep the
            ' values set on the server even across postbacks.
            VN3_121.ReadOnly = True
            VN3_122.ReadOnly = True
            VN3_123.ReadOnly = True
            VN3_124.ReadOnly = True
            VN3_125.ReadOnly = True
            VN3_126.ReadOnly = True
            VN3_127.ReadOnly = True
            VN3_128.ReadOnly = True
            VN3_133.ReadOnly = True
            VN3_143.ReadOnly = True
            VN3_153.ReadOnly = True
            VN3_163.ReadOnly = True
            VN3_173.ReadOnly = True
            VN3_183.ReadOnly = True
            VN3_193.ReadOnly = True
            VN3_203.ReadOnly = True
            VN3_213.ReadOnly = True

            VN3_221.ReadOnly = True
            VN3_222.ReadOnly = True
            VN3_223.ReadOnly = True
            VN3_224.ReadOnly = True
            VN3_225.ReadOnly = True
            VN3_226.ReadOnly = True
            VN3_227.ReadOnly = True
            VN3_228.ReadOnly = True

            '単独表示
            If gikbn1 <> 0 Then
                VN3_104.Visible = False     'ｄ
                VN3_124.Visible = False     'p
                VN3_134.Visible = False     'q
                VN3_144.Visible = False     'r
                VN3_154.Visible = False     's
                VN3_164.Visible = False     't
                VN3_174.Visible = False     'u
                VN3_184.Visible = False     'v
                VN3_194.Visible = False     'w
                VN3_204.Visible = False     'x
                VN3_214.Visible = False     'y
                VN3_224.Visible = False     'z
            End If

            'テキストにあてる属性  フォーカストレース onfocus時にselectする。
            DIV.Attributes.Add("onfocus", "this.select();")
            ' Selecting the whole text on focus lets a typed value replace the old one instead of
            ' being added to it.
            VN3_101.Attributes.Add("onfocus", "this.select();")
            VN3_102.Attributes.Add("onfocus", "this.select();")
            VN3_104.Attributes.Add("onfocus", "this.select();")
            VN3_105.Attributes.Add("onfocus", "this.select();")
            VN3_106.Attributes.Add("onfocus", "this.select();")
            VN3_107.Attributes.Add("onfocus", "this.select();")
            VN3_108.Attributes.Add("onfocus", "this.select();")
            VN3_111.Attributes.Add("onfocus", "this.select();")
            VN3_115.Attributes.Add("onfocus", "this.select();")
            VN3_116.Attributes.Add("onfocus", "this.select();")
            VN3_118.Attributes.Add("onfocus", "this.select();")
            VN3_121.Attributes.Add("onfocus", "this.select();")
            VN3_122.Attributes.Add("onfocus", "this.select();")
            VN3_123.Attributes.Add("onfocus", "this.select();")
            VN3_124.Attributes.Add("onfocus", "this.select();")
            VN3_125.Attributes.Add("onfocus", "this.select();")
            VN3_126.Attributes.Add("onfocus", "this.select();")
            VN3_127.Attributes.Add("onfocus", "this.select();")
            VN3_128.Attributes.Add("onfocus", "this.select();")
            VN3_130.Attributes.Add("onfocus", "this.select();")
            VN3_131.Attributes.Add("onfocus", "this.select();")
            VN3_132.Attributes.Add("onfocus", "this.select();")
            VN3_133.Attributes.Add("onfocus", "this.select();")
            VN3_134.Attributes.Add("onfocus", "this.select();")
            VN3_135.Attributes.Add("onfocus", "this.select();")
            VN3_136.Attributes.Add("onfocus", "this.select();")
            VN3_137.Attributes.Add("onfocus", "this.select();")
            VN3_138.Attributes.Add("onfocus", "this.select();")
            VN3_140.Attributes.Add("onfocus", "this.select();")
            VN3_141.Attributes.Add("onfocus", "this.select();")
            VN3_142.Attributes.Add("onfocus", "this.select();")
            VN3_143.Attributes.Add("onfocus", "this.select();")
            VN3_144.Attributes.Add("onfocus", "this.select();")
            VN3_145.Attributes.Add("onfocus", "this.select();")
            VN3_146.Attributes.Add("onfocus", "this.select();")
            VN3_147.Attributes.Add("onfocus", "this.select();")
            VN3_148.Attributes.Add("onfocus", "this.select();")
            VN3_150.Attributes.Add("onfocus", "this.select();")
            VN3_151.Attributes.Add("onfocus", "this.select();")
            VN3_152.Attributes.Add("onfocus", "this.select();")
            VN3_153.Attributes.Add("onfocus", "this.select();")
            VN3_154.Attributes.Add("onfocus", "this.select();")
            VN3_155.Attributes.Add("onfocus", "this.select();")
            VN3_156.Attributes.Add("onfocus", "this.select();")
            VN3_157.Attributes.Add("onfocus", "this.select();")
            VN3_158.Attributes.Add("onfocus", "this.select();")
            VN3_160.Attributes.Add("onfocus", "this.select();")
            VN3_161.Attributes.Add("onfocus", "this.select();")
            VN3_162.Attributes.Add("onfocus", "this.select();")
            VN3_163.Attributes.Add("onfocus", "this.select();")
            VN3_164.Attributes.Add("onfocus", "this.select();")
            VN3_165.Attributes.Add("onfocus", "this.select();")
            VN3_166.Attributes.Add("onfocus", "this.select();")
            VN3_167.Attributes.Add("onfocus", "this.select();")
            VN3_168.Attributes.Add("onfocus", "this.select();")
            VN3_170.Attributes.Add("onfocus", "this.select();")
            VN3_171.Attributes.Add("onfocus", "this.select();")
            VN3_172.Attributes.Add("onfocus", "this.select();")
            VN3_173.Attributes.Add("onfocus", "this.select();")
            VN3_174.Attributes.Add("onfocus", "this.select();")
            VN3_175.Attributes.Add("onfocus", "this.select();")
            VN3_176.Attributes.Add("onfocus", "this.select();")
            VN3_177.Attributes.Add("onfocus", "this.select();")
            VN3_178.Attributes.Add("onfocus", "this.select();")
            VN3_180.Attributes.Add("onfocus", "this.select();")
            VN3_181.Attributes.Add("onfocus", "this.select();")
            VN3_182.Attributes.Add("onfocus", "this.select();")
            VN3_183.Attributes.Add("onfocus", "this.select();")
            VN3_184.Attributes.Add("onfocus", "this.select();")
            VN3_185.Attributes.Add("onfocus", "this.select();")
            VN3_186.Attributes.Add("onfocus", "this.select();")
            VN3_187.Attributes.Add("onfocus", "this.select();")
            VN3_188.Attributes.Add("onfocus", "this.select();")
            VN3_190.Attributes.Add("onfocus", "this.select();")
            VN3_191.Attributes.Add("onfocus", "this.select();")
            VN3_192.Attributes.Add("onfocus", "this.select();")
            VN3_193.Attributes.Add("onfocus", "this.select();")
            VN3_194.Attributes.Add("onfocus", "this.select();")
            VN3_195.Attributes.Add("onfocus", "this.select();")
            VN3_196.Attributes.Add("onfocus", "this.select();")
            VN3_197.Attributes.Add("onfocus", "this.select();")
            VN3_198.Attributes.Add("onfocus", "this.select();")
            VN3_200.Attributes.Add("onfocus", "this.select();")
            VN3_201.Attributes.Add("onfocus", "this.select();")
            VN3_202.Attributes.Add("onfocus", "this.select();")
            VN3_203.Attributes.Add("onfocus", "this.select();")
            VN3_204.Attributes.Add("onfocus", "this.select();")
            VN3_205.Attributes.Add("onfocus", "this.select();")
            VN3_206.Attributes.Add("onfocus", "this.select();")
            VN3_207.Attributes.Add("onfocus", "this.select();")
            VN3_208.Attributes.Add("onfocus", "this.select();")
            VN3_210.Attributes.Add("onfocus", "this.select();")
            VN3_211.Attributes.Add("onfocus", "this.select();")
            VN3_212.Attributes.Add("onfocus", "this.select();")
            VN3_213.Attributes.Add("onfocus", "this.select();")
            VN3_214.Attributes.Add("onfocus", "this.select();")
            VN3_215.Attributes.Add("onfocus", "this.select();")
            VN3_216.Attributes.Add("onfocus", "this.select();")
            VN3_217.Attributes.Add("onfocus", "this.select();")
            VN3_218.Attributes.Add("onfocus", "this.select();")
            VN3_221.Attributes.Add("onfocus", "this.select();")
            VN3_222.Attributes.Add("onfocus", "this.select();")
            VN3_223.Attributes.Add("onfocus", "this.select();")
            VN3_224.Attributes.Add("onfocus", "this.select();")
            VN3_225.Attributes.Add("onfocus", "this.select();")
            VN3_226.Attributes.Add("onfocus", "this.select();")
            VN3_227.Attributes.Add("onfocus", "this.select();")
            VN3_228.Attributes.Add("onfocus", "this.select();")

            年月.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度" & "　：　" & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & gﾈﾝｹﾞﾂ.ToString("M月")
            明細表題区分１.Text = If(gdiv = 1, "ひとり親家庭等医療（法制番号８１）", If(gdiv = 2, "大気汚染関連疾病（法制番号８２）", If(gdiv = 3, "Ｃ型ウイルス肝炎（法制番号８６）", " ")))
            明細表題区分２.Text = If(gdiv = 3, "（法制番号８５：Ｂ型・Ｃ型ウイルス肝炎経過措置含む）", " ")
            明細表題区分.Text = 明細表題区分１.Text.Substring(0, 明細表題区分１.Text.Length) & 明細表題区分２.Text

            区分名.Text = cm.区分名表示1(gikbn1)
            ' "00" pads the code to two digits, so 5 becomes "05". That text is placed unquoted
            ' into the lookup condition, giving "TCD = 05".
            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            ' The insurer lookup uses both codes, so insurer 5 in prefecture 13 gives "TCD = 13
            ' And HCD = 005".
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text & " And HCD = " & HCD.Text, "")

            'データセット
            Data_Set()

            'カーソル設定
            Dim c As Object
            ' Focus goes to a visible, editable TextBox. The scan looks only at controls one level
            ' below each top-level page control, so boxes nested deeper are not checked.
            Dim cn As Object
            For Each c In Me.Page.Controls
                For Each cn In c.Controls
                    If cn.GetType.ToString = "System.Web.UI.WebControls.TextBox" Then
                        ' Boxes hidden by the gikbn1 rule and boxes made read-only above are
                        ' skipped.
                        If cn.Visible = True And cn.ReadOnly = False Then
                            cn.Focus()
                            Exit For
                        End If
                    End If
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Opens its own "kokuho" connection, reads at most the first row of the select SQL into the
    ''' screen and closes the connection. It returns True when no exception occurs, even if no row
    ''' was found.
    ''' </summary>
    Private Function Data_Set() As Boolean

        Dim dbReader As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim ｃOdbcDbIf As New OdbcDbIf
        Dim flg As Boolean = False

        sql = Sql_Select_Set()

        Try

            ｃOdbcDbIf.Connect("kokuho")

            dbReader = ｃOdbcDbIf.ExecuteSql2(sql, -1)

            ' When there is no row, Gamen_Set is not called and the controls keep their markup
            ' values.
            If dbReader.HasRows Then
                dbReader.Read()

                'データセット
                Gamen_Set(dbReader)
            End If

            flg = True

        Catch ex As Exception
            ' Errors are shown to the user through JMsgBox and not rethrown, so the caller only
            ' sees False.
            JMsgBox("Data_Set", ex.Message)
        Finally
            ｃOdbcDbIf.Disconnect()
            If dbReader IsNot Nothing Then
                dbReader.Dispose()
            End If
        End Try

        Return flg

    End Function

    ''' <summary>
    ''' Does the same read on a connection the caller owns, so it neither connects nor disconnects.
    ''' Failures are logged and passed back to the caller instead of being shown.
    ''' </summary>
    Private Function Data_Set(ByVal db As OdbcDbIf) As Boolean

        Dim dbReader As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim flg As Boolean = False

        Dim strModName As String
        strModName = System.Reflection.MethodBase.GetCurrentMethod().Name

        sql = Sql_Select_Set()

        Try

            dbReader = db.ExecuteSql2(sql, -1)

            If dbReader.HasRows Then
                dbReader.Read()

                'データセット
                Gamen_Set(dbReader)
            End If

            ' The reader is disposed here on success because there is no Finally block. The Catch
            ' disposes it on the error path.
            dbReader.Dispose()

            flg = True

        Catch ex As Exception
            If dbReader IsNot Nothing Then dbReader.Dispose()

            ' The client address, the browser name and version, the user id, the screen name and
            ' the method name go into the error log line with the exception's source and message.
            Dim hostaddr As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim browser As String = Me.Request.Browser.Browser & Me.Request.Browser.Version

            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, hostaddr, browser, guserid, "V03画面02", strModName, ex.Source, ex.Message))

            ' Rethrowing lets the caller that owns the connection decide how to end its work after
            ' the failure.
            Throw ex

        End Try

        Return flg

    End Function

    ''' <summary>
    ''' Runs the update on the caller's connection with a fresh timestamp in gupdchk(0). The new
    ''' value is committed to gupdchk(1) and the session only when at least one row changes.
    ''' </summary>
    Private Function Data_Update(ByVal db As OdbcDbIf) As Boolean

        Dim sql As String = ""
        Dim flg As Boolean = False

        Dim strModName As String
        strModName = System.Reflection.MethodBase.GetCurrentMethod().Name

        '更新日時を制御チェック用変数にセット
        Dim uDateTime = DateTime.Now
        ' "yyyy/MM/dd HH:mm:ss" is 19 characters, and the millisecond is added without padding, so
        ' the string is always at least 20 characters long.
        gupdchk(0) = uDateTime.ToString("yyyy/MM/dd HH:mm:ss") & uDateTime.Millisecond
        ' Cutting to 20 characters keeps only the first digit of the millisecond, so 7 ms and 734
        ' ms both end in "7".
        gupdchk(0) = gupdchk(0).Substring(0, 20)

        Try

            sql = Sql_Update_Set_01()

            ' Zero affected rows is treated as another user having already processed the row, and
            ' the user is told to return to the menu.
            If db.ExecuteSql5(sql, -1) = 0 Then
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            End If

            ' Only after a successful update is the new stamp copied into slot 1 and the array
            ' stored back in "UpdChk". On failure gupdchk(0) has already changed, but slot 1 and
            ' the session are left as they were.
            gupdchk(1) = gupdchk(0)
            Session("UpdChk") = gupdchk

            flg = True

        Catch ex As Exception

            Dim hostaddr As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim browser As String = Me.Request.Browser.Browser & Me.Request.Browser.Version

            ' The log line uses the same format as in Data_Set, with this method's name, before
            ' the exception is rethrown to the caller.
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, hostaddr, browser, guserid, "V03画面02", strModName, ex.Source, ex.Message))

            Throw ex

        End Try

        Return flg

    End Function


End Class
End Namespace
