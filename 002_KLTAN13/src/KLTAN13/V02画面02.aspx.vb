' Code-behind for an ASP.NET entry page that shows one detail record for the fiscal year, month,
' prefecture, insurer and division held in the session parameter structure. Page_Load copies that
' structure into page fields. On the first request it locks and hides certain boxes, writes the
' header labels, then calls Data_Set to fill the boxes from the database. The two Data_Set
' overloads differ in who owns the connection: one opens and closes its own, the other runs on a
' caller's connection and rethrows errors. Data_Update stamps the session's update-check array,
' runs the update, and treats zero affected rows as another user's change.
Option Explicit On
Imports System.Data.Odbc
Imports System.Reflection


Namespace KLTAN13
Partial Public Class V02画面02
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Without the session parameter structure the user is sent to the login page in timeout
        ' mode. Every page field below is read from that structure, so it must be in place before
        ' any of them is used.
        If Session("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If
        ' Each g field is a page-level copy of one structure member, and the rest of the page
        ' reads these fields rather than the session.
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
        ' Builds a fixed-width key of 17 characters: the four-digit year of the fiscal year, the
        ' six-digit year-month, the two-digit prefecture number, the three-digit insurer number
        ' and the two-digit division. For example, prefecture 5, insurer 7 and division 1
        ' contribute "05", "007" and "01".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")
        ' The update-check array is optional at this point; when present, it is the array
        ' Data_Update later stamps and writes back to the session.
        If Session("UpdChk") IsNot Nothing Then
            gupdchk = CType(Session("UpdChk"), String())
        End If

        ' Setup runs only on the first request; on postbacks the controls keep their posted state
        ' and are not reloaded from the database here.
        If Not IsPostBack Then
            '始めて呼出された時
            '画面項目を使用不可に
            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"
            ﾈﾝﾄﾞ.Visible = False
            ﾈﾝｹﾞﾂ.Visible = False
            DIV.ReadOnly = True
            DIV.Visible = False
            ' These boxes are made read-only so the user cannot type into them; Data_Set fills
            ' them, and the focus search at the end of this block skips them.
            VN2_121.ReadOnly = True
            VN2_122.ReadOnly = True
            VN2_123.ReadOnly = True
            VN2_124.ReadOnly = True
            VN2_125.ReadOnly = True
            VN2_126.ReadOnly = True
            VN2_127.ReadOnly = True
            VN2_128.ReadOnly = True
            VN2_133.ReadOnly = True
            VN2_143.ReadOnly = True
            VN2_153.ReadOnly = True
            VN2_163.ReadOnly = True
            VN2_173.ReadOnly = True
            VN2_183.ReadOnly = True
            VN2_193.ReadOnly = True
            VN2_203.ReadOnly = True
            VN2_213.ReadOnly = True
            VN2_221.ReadOnly = True
            VN2_222.ReadOnly = True
            VN2_223.ReadOnly = True
            VN2_224.ReadOnly = True
            VN2_225.ReadOnly = True
            VN2_226.ReadOnly = True
            VN2_227.ReadOnly = True
            VN2_228.ReadOnly = True

            '//被用者
            If gikbn1 <> 0 Then
                ' When gikbn1 is non-zero, every box whose number ends in 4, from VN2_104 through
                ' VN2_224, is hidden, which also keeps those boxes out of the focus search.
                VN2_104.Visible = False
                VN2_124.Visible = False
                VN2_134.Visible = False
                VN2_144.Visible = False
                VN2_154.Visible = False
                VN2_164.Visible = False
                VN2_174.Visible = False
                VN2_184.Visible = False
                VN2_194.Visible = False
                VN2_204.Visible = False
                VN2_214.Visible = False
                VN2_224.Visible = False
            End If

            ' Each box selects its whole text when it gains focus, so typing replaces the current
            ' value instead of adding to it.
            DIV.Attributes.Add("onfocus", "this.select();")
            VN2_101.Attributes.Add("onfocus", "this.select();")
            VN2_102.Attributes.Add("onfocus", "this.select();")
            VN2_104.Attributes.Add("onfocus", "this.select();")
            VN2_105.Attributes.Add("onfocus", "this.select();")
            VN2_106.Attributes.Add("onfocus", "this.select();")
            VN2_107.Attributes.Add("onfocus", "this.select();")
            VN2_108.Attributes.Add("onfocus", "this.select();")
            VN2_111.Attributes.Add("onfocus", "this.select();")
            VN2_115.Attributes.Add("onfocus", "this.select();")
            VN2_116.Attributes.Add("onfocus", "this.select();")
            VN2_118.Attributes.Add("onfocus", "this.select();")
            VN2_121.Attributes.Add("onfocus", "this.select();")
            VN2_122.Attributes.Add("onfocus", "this.select();")
            VN2_123.Attributes.Add("onfocus", "this.select();")
            VN2_124.Attributes.Add("onfocus", "this.select();")
            VN2_125.Attributes.Add("onfocus", "this.select();")
            VN2_126.Attributes.Add("onfocus", "this.select();")
            VN2_127.Attributes.Add("onfocus", "this.select();")
            VN2_128.Attributes.Add("onfocus", "this.select();")
            VN2_130.Attributes.Add("onfocus", "this.select();")
            VN2_131.Attributes.Add("onfocus", "this.select();")
            VN2_132.Attributes.Add("onfocus", "this.select();")
            VN2_133.Attributes.Add("onfocus", "this.select();")
            VN2_134.Attributes.Add("onfocus", "this.select();")
            VN2_135.Attributes.Add("onfocus", "this.select();")
            VN2_136.Attributes.Add("onfocus", "this.select();")
            VN2_137.Attributes.Add("onfocus", "this.select();")
            VN2_138.Attributes.Add("onfocus", "this.select();")
            VN2_140.Attributes.Add("onfocus", "this.select();")
            VN2_141.Attributes.Add("onfocus", "this.select();")
            VN2_142.Attributes.Add("onfocus", "this.select();")
            VN2_143.Attributes.Add("onfocus", "this.select();")
            VN2_144.Attributes.Add("onfocus", "this.select();")
            VN2_145.Attributes.Add("onfocus", "this.select();")
            VN2_146.Attributes.Add("onfocus", "this.select();")
            VN2_147.Attributes.Add("onfocus", "this.select();")
            VN2_148.Attributes.Add("onfocus", "this.select();")
            VN2_150.Attributes.Add("onfocus", "this.select();")
            VN2_151.Attributes.Add("onfocus", "this.select();")
            VN2_152.Attributes.Add("onfocus", "this.select();")
            VN2_153.Attributes.Add("onfocus", "this.select();")
            VN2_154.Attributes.Add("onfocus", "this.select();")
            VN2_155.Attributes.Add("onfocus", "this.select();")
            VN2_156.Attributes.Add("onfocus", "this.select();")
            VN2_157.Attributes.Add("onfocus", "this.select();")
            VN2_158.Attributes.Add("onfocus", "this.select();")
            VN2_160.Attributes.Add("onfocus", "this.select();")
            VN2_161.Attributes.Add("onfocus", "this.select();")
            VN2_162.Attributes.Add("onfocus", "this.select();")
            VN2_163.Attributes.Add("onfocus", "this.select();")
            VN2_164.Attributes.Add("onfocus", "this.select();")
            VN2_165.Attributes.Add("onfocus", "this.select();")
            VN2_166.Attributes.Add("onfocus", "this.select();")
            VN2_167.Attributes.Add("onfocus", "this.select();")
            VN2_168.Attributes.Add("onfocus", "this.select();")
            VN2_170.Attributes.Add("onfocus", "this.select();")
            VN2_171.Attributes.Add("onfocus", "this.select();")
            VN2_172.Attributes.Add("onfocus", "this.select();")
            VN2_173.Attributes.Add("onfocus", "this.select();")
            VN2_174.Attributes.Add("onfocus", "this.select();")
            VN2_175.Attributes.Add("onfocus", "this.select();")
            VN2_176.Attributes.Add("onfocus", "this.select();")
            VN2_177.Attributes.Add("onfocus", "this.select();")
            VN2_178.Attributes.Add("onfocus", "this.select();")
            VN2_180.Attributes.Add("onfocus", "this.select();")
            VN2_181.Attributes.Add("onfocus", "this.select();")
            VN2_182.Attributes.Add("onfocus", "this.select();")
            VN2_183.Attributes.Add("onfocus", "this.select();")
            VN2_184.Attributes.Add("onfocus", "this.select();")
            VN2_185.Attributes.Add("onfocus", "this.select();")
            VN2_186.Attributes.Add("onfocus", "this.select();")
            VN2_187.Attributes.Add("onfocus", "this.select();")
            VN2_188.Attributes.Add("onfocus", "this.select();")
            VN2_190.Attributes.Add("onfocus", "this.select();")
            VN2_191.Attributes.Add("onfocus", "this.select();")
            VN2_192.Attributes.Add("onfocus", "this.select();")
            VN2_193.Attributes.Add("onfocus", "this.select();")
            VN2_194.Attributes.Add("onfocus", "this.select();")
            VN2_195.Attributes.Add("onfocus", "this.select();")
            VN2_196.Attributes.Add("onfocus", "this.select();")
            VN2_197.Attributes.Add("onfocus", "this.select();")
            VN2_198.Attributes.Add("onfocus", "this.select();")
            VN2_200.Attributes.Add("onfocus", "this.select();")
            VN2_201.Attributes.Add("onfocus", "this.select();")
            VN2_202.Attributes.Add("onfocus", "this.select();")
            VN2_203.Attributes.Add("onfocus", "this.select();")
            VN2_204.Attributes.Add("onfocus", "this.select();")
            VN2_205.Attributes.Add("onfocus", "this.select();")
            VN2_206.Attributes.Add("onfocus", "this.select();")
            VN2_207.Attributes.Add("onfocus", "this.select();")
            VN2_208.Attributes.Add("onfocus", "this.select();")
            VN2_210.Attributes.Add("onfocus", "this.select();")
            VN2_211.Attributes.Add("onfocus", "this.select();")
            VN2_212.Attributes.Add("onfocus", "this.select();")
            VN2_213.Attributes.Add("onfocus", "this.select();")
            VN2_214.Attributes.Add("onfocus", "this.select();")
            VN2_215.Attributes.Add("onfocus", "this.select();")
            VN2_216.Attributes.Add("onfocus", "this.select();")
            VN2_217.Attributes.Add("onfocus", "this.select();")
            VN2_218.Attributes.Add("onfocus", "this.select();")
            VN2_221.Attributes.Add("onfocus", "this.select();")
            VN2_222.Attributes.Add("onfocus", "this.select();")
            VN2_223.Attributes.Add("onfocus", "this.select();")
            VN2_224.Attributes.Add("onfocus", "this.select();")
            VN2_225.Attributes.Add("onfocus", "this.select();")
            VN2_226.Attributes.Add("onfocus", "this.select();")
            VN2_227.Attributes.Add("onfocus", "this.select();")
            VN2_228.Attributes.Add("onfocus", "this.select();")

            年月.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度　：　" & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & gﾈﾝｹﾞﾂ.ToString("M月")
            区分名.Text = cm.区分名表示1(gikbn1)
            明細表題区分.Text = If(gdiv = 1, "老人医療 （法制番号４１）", If(gdiv = 2, "特殊疾病 （法制番号５１・８３）", If(gdiv = 3, "心障医療 （法制番号８０）", " ")))
            ' Prefecture and insurer codes are shown zero-padded to two and three digits, so 5
            ' becomes "05" and 7 becomes "007". The same padded text is then placed into the
            ' master-name lookup conditions.
            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            ' The insurer name lookup matches on both the prefecture code and the insurer code,
            ' because the insurer code alone is paired with a prefecture in that condition.
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text & " And HCD = " & HCD.Text, "")
            ' Loads the stored values into the boxes. Errors are reported through JMsgBox inside
            ' Data_Set and do not stop the page from rendering.
            Call Data_Set()

            ' Gives initial focus to a visible, editable TextBox, looking only at top-level page
            ' controls and their direct children. Exit For leaves only the inner loop, so the
            ' search goes on with the next top-level control.
            For Each ctl As Object In Me.Page.Controls
                For Each ctlc As Object In ctl.Controls
                    ' The type check comes first with AndAlso, so Visible and ReadOnly, which are
                    ' read late-bound through Object, are touched only on a TextBox. The inner And
                    ' evaluates both of them.
                    If ctlc.GetType().ToString() = "System.Web.UI.WebControls.TextBox" AndAlso
                        (ctlc.Visible = True And ctlc.ReadOnly = False) Then

                        ctlc.Focus()

                        Exit For
                    End If
                Next
            Next

        End If

    End Sub

    '!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!
    '!!!!!!データセット
    Private Function Data_Set() As Boolean

        ' Self-contained load: it opens its own connection to kokuho, runs the select from
        ' Sql_Select_Set and hands only the first row to Gamen_Set. It returns True when the query
        ' ran, even if no row was found, and False after an error has been shown through JMsgBox.
        Dim dcmd As OdbcDataReader = Nothing
        Dim sqlstr As String = ""
        Dim odbc As New OdbcDbIf
        Data_Set = False

        sqlstr = Sql_Select_Set()

        Try
            '明細表示
            odbc.Connect("kokuho")
            dcmd = odbc.ExecuteSql2(sqlstr, -1)

            ' With no matching row, Gamen_Set is not called and the boxes keep whatever the
            ' first-load setup left in them.
            If dcmd.HasRows Then
                dcmd.Read()

                Call Gamen_Set(dcmd)

            End If

            Data_Set = True

        Catch ex As Exception
            JMsgBox("Data_Set", ex.Message)
        Finally
            ' The connection is closed and the reader disposed on both the success and the error
            ' path, so this overload leaves nothing open for its caller.
            odbc.Disconnect()
            If dcmd IsNot Nothing Then
                dcmd.Dispose()
            End If
        End Try

        Return Data_Set

    End Function

    ''' <summary>
    ''' Same load as the overload above, but on a connection the caller opened and must close. A
    ''' failure is logged with the client address, browser, user and method name and then rethrown,
    ''' so the caller decides how to report it.
    ''' </summary>
    Private Function Data_Set(db As OdbcDbIf) As Boolean

        Dim dcmd As OdbcDataReader = Nothing
        Dim sqlstr As String = ""
        Data_Set = False
        Dim msg As String = MethodBase.GetCurrentMethod().Name

        sqlstr = Sql_Select_Set()

        Try
            '明細表示
            dcmd = db.ExecuteSql2(sqlstr, -1)

            If dcmd.HasRows Then
                dcmd.Read()

                Call Gamen_Set(dcmd)

            End If

            ' With no Finally block, the reader is disposed here on success, and the catch block
            ' disposes it on the error path.
            dcmd.Dispose()

            Data_Set = True

        Catch ex As Exception
            If dcmd IsNot Nothing Then dcmd.Dispose()
            Dim ipaddr As String = Web.HttpContext.Current.Request.UserHostAddress
            Dim browserInfo As String = Request.Browser.Browser + Request.Browser.Version

            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, ipaddr, browserInfo, guserid, "V02画面02", msg, ex.Source, ex.Message))

            '例外の再スロー
            Throw ex
        End Try

    End Function

    '!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!
    '!!!!!!更新
    Private Function Data_Update(db As OdbcDbIf) As Boolean

        ' Writes the page's values with the statement from Sql_Update_Set_01 on the caller's
        ' connection. Success needs at least one affected row, and gupdchk must already hold the
        ' array read from the session in Page_Load.
        Dim sqlstr As String = ""
        Dim cnt As Integer = 0
        Data_Update = False
        Dim msg As String = MethodBase.GetCurrentMethod().Name

        '更新チェック用に更新時間セット
        Dim dtnow As DateTime = DateTime.Now
        ' The stamp is a 19-character date-time followed by the unpadded milliseconds, cut to 20
        ' characters, so only the first millisecond digit remains: 45 ms leaves a trailing "4",
        ' and 7 ms leaves "7".
        gupdchk(0) = dtnow.ToString("yyyy/MM/dd HH:mm:ss") & dtnow.Millisecond
        gupdchk(0) = gupdchk(0).Substring(0, 20)
        Try
            sqlstr = Sql_Update_Set_01()
            cnt = db.ExecuteSql5(sqlstr, -1)
            ' Zero affected rows is treated as the work having already been done by another user.
            ' It becomes an exception whose message tells the user to return to the menu.
            If cnt = 0 Then
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            End If
            ' The new stamp is copied to slot 1 and the array saved to the session only after a
            ' successful update, so a failed update never assigns slot 1.
            gupdchk(1) = gupdchk(0)
            Session("UpdChk") = gupdchk
            Data_Update = True

        Catch ex As Exception
            ' Errors are logged in the same format as Data_Set's errors, then rethrown so the
            ' caller's handling decides what the user sees.
            Dim ipaddr As String = Web.HttpContext.Current.Request.UserHostAddress
            Dim browserInfo As String = Request.Browser.Browser + Request.Browser.Version

            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, ipaddr, browserInfo, guserid, "V02画面02", msg, ex.Source, ex.Message))

            '例外の再スロー
            Throw ex
        End Try

    End Function

End Class
End Namespace
