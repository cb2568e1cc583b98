' Drives one data-entry screen. On first load it checks the session, copies the shared parameter
' structure into page fields, sets which text boxes are read-only or hidden, fills the header
' labels, and loads one joined record from V04_01 and V04_02 into the boxes. Sql_Select_Set builds
' its query from the page fields that Page_Load fills, so Page_Load must run before either
' Data_Set overload. The parameterless Data_Set opens and closes its own connection and shows
' errors on screen. The overload that takes a db object, and Data_Update, use a connection the
' caller owns, log failures and rethrow. Data_Update writes both tables in turn and, on success,
' stores a fresh update stamp in Session("UpdChk"), which Page_Load reads back on the next
' request.
Imports System.Data.Odbc
Imports System.Reflection

Namespace KLTAN13
Partial Public Class V04画面02
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs on every request, first render and postbacks alike. The session parameters and update
    ''' stamp are reloaded each time, but the control layout and data load happen only on the first
    ''' render.
    ''' </summary>
    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Response.Redirect with a single argument ends the response, so when Param is missing
        ' nothing below runs and pm is never read.
        If Session("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If

        ' These page fields feed gchkkey, the header labels and the WHERE clause in
        ' Sql_Select_Set, so they must be set before Data_Set is called.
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
        ' The key joins a four-digit year, a six-digit year-month, the prefecture code padded to 2
        ' digits, the insurer code padded to 3 and gdiv padded to 2. For example, prefecture 13,
        ' insurer 5 and div 2 contribute "13", "005" and "02", giving a 17-character key.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") + gﾈﾝｹﾞﾂ.ToString("yyyyMM") + gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") +
                  gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") + gdiv.ToString("d2")

        ' gupdchk keeps its previous value when the session holds no stamp. Data_Update writes
        ' indexes 0 to 2, so it needs this array to be loaded here first.
        If Session("UpdChk") IsNot Nothing Then
            Me.gupdchk = CType(Session("UpdChk"), String())
        End If

        ' ReadOnly, Visible and added attributes are kept in ViewState, so setting them once on
        ' the first render carries them through later postbacks.
        If Not IsPostBack Then
            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"

            ﾈﾝﾄﾞ.Visible = False
            ﾈﾝｹﾞﾂ.Visible = False
            DIV.ReadOnly = True
            DIV.Visible = False
            区分.Visible = False
            ' These boxes stay display-only. The user can still focus and select them, but any
            ' edits made there are discarded on postback.
            VN4_121.ReadOnly = True
            VN4_122.ReadOnly = True
            VN4_123.ReadOnly = True
            VN4_124.ReadOnly = True
            VN4_125.ReadOnly = True
            VN4_126.ReadOnly = True
            VN4_127.ReadOnly = True
            VN4_128.ReadOnly = True
            VN4_133.ReadOnly = True
            VN4_143.ReadOnly = True
            VN4_153.ReadOnly = True
            VN4_163.ReadOnly = True
            VN4_173.ReadOnly = True
            VN4_183.ReadOnly = True
            VN4_193.ReadOnly = True
            VN4_203.ReadOnly = True
            VN4_213.ReadOnly = True
            VN4_221.ReadOnly = True
            VN4_222.ReadOnly = True
            VN4_223.ReadOnly = True
            VN4_224.ReadOnly = True
            VN4_225.ReadOnly = True
            VN4_226.ReadOnly = True
            VN4_227.ReadOnly = True
            VN4_228.ReadOnly = True
            VN4_631.ReadOnly = True
            VN4_632.ReadOnly = True
            VN4_633.ReadOnly = True
            VN4_634.ReadOnly = True
            VN4_635.ReadOnly = True
            VN4_636.ReadOnly = True
            VN4_637.ReadOnly = True
            VN4_638.ReadOnly = True
            VN4_641.ReadOnly = True
            VN4_642.ReadOnly = True
            VN4_643.ReadOnly = True
            VN4_644.ReadOnly = True
            VN4_645.ReadOnly = True
            VN4_646.ReadOnly = True
            VN4_647.ReadOnly = True
            VN4_648.ReadOnly = True

            ' Any nonzero gikbn1 hides the fourth column of each row group, from 104 through 644.
            ' When gikbn1 is 0, all columns stay visible.
            If gikbn1 <> 0 Then
                VN4_104.Visible = False
                VN4_124.Visible = False
                VN4_134.Visible = False
                VN4_144.Visible = False
                VN4_154.Visible = False
                VN4_164.Visible = False
                VN4_174.Visible = False
                VN4_184.Visible = False
                VN4_194.Visible = False
                VN4_204.Visible = False
                VN4_214.Visible = False
                VN4_224.Visible = False
                VN4_634.Visible = False
                VN4_644.Visible = False
            End If

            ' Selecting the whole value on focus lets the user type over a number without deleting
            ' it first.
            DIV.Attributes.Add("onfocus", "this.select();")
            VN4_101.Attributes.Add("onfocus", "this.select();")
            VN4_102.Attributes.Add("onfocus", "this.select();")
            VN4_104.Attributes.Add("onfocus", "this.select();")
            VN4_105.Attributes.Add("onfocus", "this.select();")
            VN4_106.Attributes.Add("onfocus", "this.select();")
            VN4_107.Attributes.Add("onfocus", "this.select();")
            VN4_108.Attributes.Add("onfocus", "this.select();")
            VN4_111.Attributes.Add("onfocus", "this.select();")
            VN4_115.Attributes.Add("onfocus", "this.select();")
            VN4_116.Attributes.Add("onfocus", "this.select();")
            VN4_118.Attributes.Add("onfocus", "this.select();")
            VN4_121.Attributes.Add("onfocus", "this.select();")
            VN4_122.Attributes.Add("onfocus", "this.select();")
            VN4_123.Attributes.Add("onfocus", "this.select();")
            VN4_124.Attributes.Add("onfocus", "this.select();")
            VN4_125.Attributes.Add("onfocus", "this.select();")
            VN4_126.Attributes.Add("onfocus", "this.select();")
            VN4_127.Attributes.Add("onfocus", "this.select();")
            VN4_128.Attributes.Add("onfocus", "this.select();")
            VN4_130.Attributes.Add("onfocus", "this.select();")
            VN4_131.Attributes.Add("onfocus", "this.select();")
            VN4_132.Attributes.Add("onfocus", "this.select();")
            VN4_133.Attributes.Add("onfocus", "this.select();")
            VN4_134.Attributes.Add("onfocus", "this.select();")
            VN4_135.Attributes.Add("onfocus", "this.select();")
            VN4_136.Attributes.Add("onfocus", "this.select();")
            VN4_137.Attributes.Add("onfocus", "this.select();")
            VN4_138.Attributes.Add("onfocus", "this.select();")
            VN4_140.Attributes.Add("onfocus", "this.select();")
            VN4_141.Attributes.Add("onfocus", "this.select();")
            VN4_142.Attributes.Add("onfocus", "this.select();")
            VN4_143.Attributes.Add("onfocus", "this.select();")
            VN4_144.Attributes.Add("onfocus", "this.select();")
            VN4_145.Attributes.Add("onfocus", "this.select();")
            VN4_146.Attributes.Add("onfocus", "this.select();")
            VN4_147.Attributes.Add("onfocus", "this.select();")
            VN4_148.Attributes.Add("onfocus", "this.select();")
            VN4_150.Attributes.Add("onfocus", "this.select();")
            VN4_151.Attributes.Add("onfocus", "this.select();")
            VN4_152.Attributes.Add("onfocus", "this.select();")
            VN4_153.Attributes.Add("onfocus", "this.select();")
            VN4_154.Attributes.Add("onfocus", "this.select();")
            VN4_155.Attributes.Add("onfocus", "this.select();")
            VN4_156.Attributes.Add("onfocus", "this.select();")
            VN4_157.Attributes.Add("onfocus", "this.select();")
            VN4_158.Attributes.Add("onfocus", "this.select();")
            VN4_160.Attributes.Add("onfocus", "this.select();")
            VN4_161.Attributes.Add("onfocus", "this.select();")
            VN4_162.Attributes.Add("onfocus", "this.select();")
            VN4_163.Attributes.Add("onfocus", "this.select();")
            VN4_164.Attributes.Add("onfocus", "this.select();")
            VN4_165.Attributes.Add("onfocus", "this.select();")
            VN4_166.Attributes.Add("onfocus", "this.select();")
            VN4_167.Attributes.Add("onfocus", "this.select();")
            VN4_168.Attributes.Add("onfocus", "this.select();")
            VN4_170.Attributes.Add("onfocus", "this.select();")
            VN4_171.Attributes.Add("onfocus", "this.select();")
            VN4_172.Attributes.Add("onfocus", "this.select();")
            VN4_173.Attributes.Add("onfocus", "this.select();")
            VN4_174.Attributes.Add("onfocus", "this.select();")
            VN4_175.Attributes.Add("onfocus", "this.select();")
            VN4_176.Attributes.Add("onfocus", "this.select();")
            VN4_177.Attributes.Add("onfocus", "this.select();")
            VN4_178.Attributes.Add("onfocus", "this.select();")
            VN4_180.Attributes.Add("onfocus", "this.select();")
            VN4_181.Attributes.Add("onfocus", "this.select();")
            VN4_182.Attributes.Add("onfocus", "this.select();")
            VN4_183.Attributes.Add("onfocus", "this.select();")
            VN4_184.Attributes.Add("onfocus", "this.select();")
            VN4_185.Attributes.Add("onfocus", "this.select();")
            VN4_186.Attributes.Add("onfocus", "this.select();")
            VN4_187.Attributes.Add("onfocus", "this.select();")
            VN4_188.Attributes.Add("onfocus", "this.select();")
            VN4_190.Attributes.Add("onfocus", "this.select();")
            VN4_191.Attributes.Add("onfocus", "this.select();")
            VN4_192.Attributes.Add("onfocus", "this.select();")
            VN4_193.Attributes.Add("onfocus", "this.select();")
            VN4_194.Attributes.Add("onfocus", "this.select();")
            VN4_195.Attributes.Add("onfocus", "this.select();")
            VN4_196.Attributes.Add("onfocus", "this.select();")
            VN4_197.Attributes.Add("onfocus", "this.select();")
            VN4_198.Attributes.Add("onfocus", "this.select();")
            VN4_200.Attributes.Add("onfocus", "this.select();")
            VN4_201.Attributes.Add("onfocus", "this.select();")
            VN4_202.Attributes.Add("onfocus", "this.select();")
            VN4_203.Attributes.Add("onfocus", "this.select();")
            VN4_204.Attributes.Add("onfocus", "this.select();")
            VN4_205.Attributes.Add("onfocus", "this.select();")
            VN4_206.Attributes.Add("onfocus", "this.select();")
            VN4_207.Attributes.Add("onfocus", "this.select();")
            VN4_208.Attributes.Add("onfocus", "this.select();")
            VN4_210.Attributes.Add("onfocus", "this.select();")
            VN4_211.Attributes.Add("onfocus", "this.select();")
            VN4_212.Attributes.Add("onfocus", "this.select();")
            VN4_213.Attributes.Add("onfocus", "this.select();")
            VN4_214.Attributes.Add("onfocus", "this.select();")
            VN4_215.Attributes.Add("onfocus", "this.select();")
            VN4_216.Attributes.Add("onfocus", "this.select();")
            VN4_217.Attributes.Add("onfocus", "this.select();")
            VN4_218.Attributes.Add("onfocus", "this.select();")
            VN4_221.Attributes.Add("onfocus", "this.select();")
            VN4_222.Attributes.Add("onfocus", "this.select();")
            VN4_223.Attributes.Add("onfocus", "this.select();")
            VN4_224.Attributes.Add("onfocus", "this.select();")
            VN4_225.Attributes.Add("onfocus", "this.select();")
            VN4_226.Attributes.Add("onfocus", "this.select();")
            VN4_227.Attributes.Add("onfocus", "this.select();")
            VN4_228.Attributes.Add("onfocus", "this.select();")
            リターン１.Attributes.Add("onfocus", "this.select();")
            VN4_631.Attributes.Add("onfocus", "this.select();")
            VN4_632.Attributes.Add("onfocus", "this.select();")
            VN4_633.Attributes.Add("onfocus", "this.select();")
            VN4_634.Attributes.Add("onfocus", "this.select();")
            VN4_635.Attributes.Add("onfocus", "this.select();")
            VN4_636.Attributes.Add("onfocus", "this.select();")
            VN4_637.Attributes.Add("onfocus", "this.select();")
            VN4_638.Attributes.Add("onfocus", "this.select();")
            VN4_641.Attributes.Add("onfocus", "this.select();")
            VN4_642.Attributes.Add("onfocus", "this.select();")
            VN4_643.Attributes.Add("onfocus", "this.select();")
            VN4_644.Attributes.Add("onfocus", "this.select();")
            VN4_645.Attributes.Add("onfocus", "this.select();")
            VN4_646.Attributes.Add("onfocus", "this.select();")
            VN4_647.Attributes.Add("onfocus", "this.select();")
            VN4_648.Attributes.Add("onfocus", "this.select();")

            年月.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) + "年度　：　" + cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) +
                    "年" + gﾈﾝｹﾞﾂ.ToString("M月")
            明細表題区分１.Text = If(gdiv = 1, "妊娠中毒症（法制番号８７）",
                         If(gdiv = 2, "乳幼児医療（都補助及び区市町村単独）（法制番号８８）",
                         If(gdiv = 3, "高校生等医療（法制番号８９　自己負担あり）",
                         If(gdiv = 4, "高校生等医療（法制番号８９　自己負担なし）", " "))))
            区分名.Text = cm.区分名表示1(gikbn1)
            区分.Text = ""
            ' Both codes are zero-padded for display. For example, prefecture 7 shows as "07" and
            ' insurer 12 shows as "012". The padded text is then placed into the lookup filter.
            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            ' cm.Refer is given the master table, the column to return, a filter and a fallback of
            ' "" for the name lookup.
            TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " + TCD.Text, "")
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            ' The insurer name lookup is filtered on both prefecture and insurer codes, because
            ' insurer codes are only looked up within a prefecture.
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " + TCD.Text + " And HCD = " + HCD.Text, "")
            ' The Boolean result is discarded. On failure Data_Set has already shown the message,
            ' and the boxes keep their empty design-time values.
            Call Data_Set()

            ' Searches only the page's top-level controls and their direct children. Deeper text
            ' boxes are never considered for initial focus.
            For Each ctl As Object In Me.Page.Controls
                For Each inner As Object In ctl.Controls
                    ' The exact type-name match skips subclasses of TextBox. AndAlso ensures that
                    ' the late-bound Visible and ReadOnly checks run only on real TextBox objects.
                    If inner.GetType().ToString() = "System.Web.UI.WebControls.TextBox" AndAlso
                        (inner.Visible = True And inner.ReadOnly = False) Then
                        inner.Focus()
                        ' Exit For leaves only the inner loop, so the search stops at the first
                        ' match within each top-level container and then moves on to the next
                        ' container.
                        Exit For
                    End If
                Next
            Next
        End If

    End Sub

    ''' <summary>
    ''' Loads the screen's record on a connection it opens and closes itself. It returns True when
    ''' the query runs, even if no row matches, and False only when an exception was caught and
    ''' shown.
    ''' </summary>
    Private Function Data_Set() As Boolean

        Dim odbReader As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim db As New OdbcDbIf
        Dim blnReturn As Boolean = False

        ' The SQL is built before the Try block. Sql_Select_Set depends on the page fields set in
        ' Page_Load.
        strSQL = Sql_Select_Set()

        Try
            ' データベースに接続する
            db.Connect("kokuho")

            ' SELECT処理実行
            odbReader = db.ExecuteSql2(strSQL, -1)

            ' Only the first row is read. If more than one row matched the keys, the rest are
            ' ignored, and with no rows the boxes are left untouched.
            If odbReader.HasRows Then
                odbReader.Read()
                ' テキストボックスへのセット
                Call Gamen_Set(odbReader)

            End If

            blnReturn = True

        Catch ex As Exception
            ' Errors are reported to the user here rather than rethrown, so Page_Load continues
            ' and still sets focus.
            Call JMsgBox("Data_Set", ex.Message)
        Finally
            ' データベースから切断する
            db.Disconnect()
            ' The Finally block runs on both success and failure. The reader stays Nothing if
            ' ExecuteSql2 threw before returning, hence the null check.
            If odbReader IsNot Nothing Then
                odbReader.Dispose()
            End If
        End Try

        Return blnReturn

    End Function
    ''' <summary>
    ''' Same load as the parameterless overload, but on a connection the caller owns, so it neither
    ''' connects nor disconnects. It returns True whenever it returns at all, because every error is
    ''' rethrown.
    ''' </summary>
    Private Function Data_Set(ByVal db As OdbcDbIf) As Boolean
        Dim Reader As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim blnReturn As Boolean = False
        ' GetCurrentMethod returns "Data_Set" for both overloads, so log lines from them carry the
        ' same method name.
        Dim MethodName As String = MethodBase.GetCurrentMethod.Name

        strSQL = Sql_Select_Set()

        Try
            ' SELECT処理実行
            Reader = db.ExecuteSql2(strSQL, -1)

            If Reader.HasRows Then
                Reader.Read()
                ' テキストボックスへのセット
                Call Gamen_Set(Reader)
            End If

            ' The reader is disposed here on success and in the Catch block on failure, because
            ' this overload has no Finally block.
            Reader.Dispose()

            blnReturn = True

        Catch ex As Exception
            ' Reader is still Nothing if ExecuteSql2 itself threw.
            If Reader IsNot Nothing Then Reader.Dispose()
            Dim iﾘﾓｰﾄIP As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim uerAgent As String = Request.Browser.Browser + Request.Browser.Version
            cm.LogWrite(
                String.Format(cm.ErrorLogMessageFormat, iﾘﾓｰﾄIP, uerAgent, guserid, "V04画面02", MethodName, ex.Source,
                              ex.Message))
            ' The error is logged with client address, browser, user id, page and method, then
            ' rethrown so the caller that owns db decides what happens next.
            Throw ex
        End Try

        Return blnReturn

    End Function
    ''' <summary>
    ''' Writes both tables in order on the caller's connection and refreshes the session update
    ''' stamps once both writes succeed. It returns True or throws.
    ''' </summary>
    Private Function Data_Update(ByVal db As OdbcDbIf) As Boolean
        Dim strSQL As String = ""
        Dim blnReturn As Boolean = False
        Dim MethodName As String = MethodBase.GetCurrentMethod.Name

        '更新チェック用更新年月日時分秒ミリ秒（実際はDB側で更新）
        Dim ANSdate As Date = DateTime.Now
        ' The stamp is "yyyy/MM/dd HH:mm:ss", which is 19 characters, followed by the milliseconds
        ' without padding. That gives 20 to 22 characters before trimming.
        gupdchk(0) = ANSdate.ToString("yyyy/MM/dd HH:mm:ss") & ANSdate.Millisecond
        ' Trimming to 20 characters keeps only the first digit of the milliseconds. For example,
        ' 345 ms leaves "…:ss3" and 7 ms leaves "…:ss7". The stamp always has at least 20
        ' characters, so Substring cannot overflow.
        gupdchk(0) = gupdchk(0).Substring(0, 20)
        Try
            '更新(TB1)
            strSQL = Sql_Update_Set_01()
            ' A result of 0 from ExecuteSql5 is treated as another user having changed the record.
            ' The exception stops the method before the second table is touched.
            If db.ExecuteSql5(strSQL, -1) = 0 Then Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            '更新(TB2)
            strSQL = Sql_Update_Set_02()
            ' The second table is checked separately. If this check fails after the first update
            ' succeeded, the exception reaches the caller, who holds db and the first write.
            If db.ExecuteSql5(strSQL, -1) = 0 Then Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")

            ' The other two slots get the same stamp as slot 0, so all three match after a
            ' successful save.
            gupdchk(1) = gupdchk(0)
            gupdchk(2) = gupdchk(0)
            ' Saving the array back to Session makes Page_Load on the next request pick up these
            ' stamps. They are stored only after both updates succeeded.
            Session("UpdChk") = gupdchk
            blnReturn = True

        Catch ex As Exception
            Dim iﾘﾓｰﾄIP As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim uerAgent As String = Request.Browser.Browser + Request.Browser.Version
            cm.LogWrite(
                String.Format(cm.ErrorLogMessageFormat, iﾘﾓｰﾄIP, uerAgent, guserid, "V04画面02", MethodName, ex.Source,
                              ex.Message))
            Throw ex
        End Try

        Return blnReturn

    End Function

    ''' <summary>
    ''' Builds one SELECT that joins the two tables on TCD, HCD, TUKI and 区分 and filters on the page
    ''' fields. It returns the SQL text without running it.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        Dim wrk As String = ""

        wrk = "select "
        ' Every column is aliased with a tb1_ or tb2_ prefix, so same-named columns from both
        ' tables stay distinct in the reader.
        wrk = wrk & " tb1.NENDO as tb1_NENDO"
        wrk = wrk & ",tb1.DIV as tb1_DIV"
        wrk = wrk & ",tb1.区分 as tb1_区分"
        wrk = wrk & ",tb1.TCD as tb1_TCD"
        wrk = wrk & ",tb1.HCD as tb1_HCD"
        wrk = wrk & ",tb1.VN4_101 as tb1_VN4_101"
        wrk = wrk & ",tb1.VN4_102 as tb1_VN4_102"
        wrk = wrk & ",tb1.VN4_104 as tb1_VN4_104"
        wrk = wrk & ",tb1.VN4_105 as tb1_VN4_105"
        wrk = wrk & ",tb1.VN4_106 as tb1_VN4_106"
        wrk = wrk & ",tb1.VN4_107 as tb1_VN4_107"
        wrk = wrk & ",tb1.VN4_108 as tb1_VN4_108"
        wrk = wrk & ",tb1.VN4_115 as tb1_VN4_115"
        wrk = wrk & ",tb1.VN4_116 as tb1_VN4_116"
        wrk = wrk & ",tb1.VN4_118 as tb1_VN4_118"
        wrk = wrk & ",tb1.VN4_131 as tb1_VN4_131"
        wrk = wrk & ",tb1.VN4_132 as tb1_VN4_132"
        wrk = wrk & ",tb1.VN4_134 as tb1_VN4_134"
        wrk = wrk & ",tb1.VN4_135 as tb1_VN4_135"
        wrk = wrk & ",tb1.VN4_136 as tb1_VN4_136"
        wrk = wrk & ",tb1.VN4_137 as tb1_VN4_137"
        wrk = wrk & ",tb1.VN4_138 as tb1_VN4_138"
        wrk = wrk & ",tb1.VN4_141 as tb1_VN4_141"
        wrk = wrk & ",tb1.VN4_142 as tb1_VN4_142"
        wrk = wrk & ",tb1.VN4_144 as tb1_VN4_144"
        wrk = wrk & ",tb1.VN4_145 as tb1_VN4_145"
        wrk = wrk & ",tb1.VN4_146 as tb1_VN4_146"
        wrk = wrk & ",tb1.VN4_147 as tb1_VN4_147"
        wrk = wrk & ",tb1.VN4_148 as tb1_VN4_148"
        wrk = wrk & ",tb1.VN4_151 as tb1_VN4_151"
        wrk = wrk & ",tb1.VN4_152 as tb1_VN4_152"
        wrk = wrk & ",tb1.VN4_154 as tb1_VN4_154"
        wrk = wrk & ",tb1.VN4_155 as tb1_VN4_155"
        wrk = wrk & ",tb1.VN4_156 as tb1_VN4_156"
        wrk = wrk & ",tb1.VN4_157 as tb1_VN4_157"
        wrk = wrk & ",tb1.VN4_158 as tb1_VN4_158"
        wrk = wrk & ",tb1.VN4_161 as tb1_VN4_161"
        wrk = wrk & ",tb1.VN4_162 as tb1_VN4_162"
        wrk = wrk & ",tb1.VN4_164 as tb1_VN4_164"
        wrk = wrk & ",tb1.VN4_166 as tb1_VN4_166"
        wrk = wrk & ",tb1.VN4_167 as tb1_VN4_167"
        wrk = wrk & ",tb1.VN4_168 as tb1_VN4_168"
        wrk = wrk & ",tb1.VN4_171 as tb1_VN4_171"
        wrk = wrk & ",tb1.VN4_172 as tb1_VN4_172"
        wrk = wrk & ",tb1.VN4_174 as tb1_VN4_174"
        wrk = wrk & ",tb1.VN4_175 as tb1_VN4_175"
        wrk = wrk & ",tb1.VN4_176 as tb1_VN4_176"
        wrk = wrk & ",tb1.VN4_177 as tb1_VN4_177"
        wrk = wrk & ",tb1.VN4_178 as tb1_VN4_178"
        wrk = wrk & ",tb1.VN4_181 as tb1_VN4_181"
        wrk = wrk & ",tb1.VN4_182 as tb1_VN4_182"
        wrk = wrk & ",tb1.VN4_184 as tb1_VN4_184"
        wrk = wrk & ",tb1.VN4_185 as tb1_VN4_185"
        wrk = wrk & ",tb1.VN4_186 as tb1_VN4_186"
        wrk = wrk & ",tb1.VN4_187 as tb1_VN4_187"
        wrk = wrk & ",tb1.VN4_188 as tb1_VN4_188"
        wrk = wrk & ",tb1.VN4_191 as tb1_VN4_191"
        wrk = wrk & ",tb1.VN4_192 as tb1_VN4_192"
        wrk = wrk & ",tb1.VN4_194 as tb1_VN4_194"
        wrk = wrk & ",tb1.VN4_195 as tb1_VN4_195"
        wrk = wrk & ",tb1.VN4_196 as tb1_VN4_196"
        wrk = wrk & ",tb1.VN4_197 as tb1_VN4_197"
        wrk = wrk & ",tb1.VN4_198 as tb1_VN4_198"
        wrk = wrk & ",tb1.VN4_201 as tb1_VN4_201"
        wrk = wrk & ",tb1.VN4_202 as tb1_VN4_202"
        wrk = wrk & ",tb1.VN4_204 as tb1_VN4_204"
        wrk = wrk & ",tb1.VN4_205 as tb1_VN4_205"
        wrk = wrk & ",tb1.VN4_206 as tb1_VN4_206"
        wrk = wrk & ",tb1.VN4_207 as tb1_VN4_207"
        wrk = wrk & ",tb1.VN4_208 as tb1_VN4_208"
        wrk = wrk & ",tb1.VN4_211 as tb1_VN4_211"
        wrk = wrk & ",tb1.VN4_212 as tb1_VN4_212"
        wrk = wrk & ",tb1.VN4_214 as tb1_VN4_214"
        wrk = wrk & ",tb1.VN4_215 as tb1_VN4_215"
        wrk = wrk & ",tb1.VN4_216 as tb1_VN4_216"
        wrk = wrk & ",tb1.VN4_217 as tb1_VN4_217"
        wrk = wrk & ",tb1.VN4_218 as tb1_VN4_218"
        wrk = wrk & ",tb1.VN4_130 as tb1_VN4_130"
        wrk = wrk & ",tb1.VN4_140 as tb1_VN4_140"
        wrk = wrk & ",tb1.VN4_150 as tb1_VN4_150"
        wrk = wrk & ",tb1.VN4_160 as tb1_VN4_160"
        wrk = wrk & ",tb1.VN4_170 as tb1_VN4_170"
        wrk = wrk & ",tb1.VN4_180 as tb1_VN4_180"
        wrk = wrk & ",tb1.VN4_190 as tb1_VN4_190"
        wrk = wrk & ",tb1.VN4_200 as tb1_VN4_200"
        wrk = wrk & ",tb1.VN4_210 as tb1_VN4_210"
        wrk = wrk & ",tb1.VN4_165 as tb1_VN4_165"
        wrk = wrk & ",tb1.VN4_111 as tb1_VN4_111"
        wrk = wrk & ",tb1.VN4_121 as tb1_VN4_121"
        wrk = wrk & ",tb1.VN4_122 as tb1_VN4_122"
        wrk = wrk & ",tb1.VN4_123 as tb1_VN4_123"
        wrk = wrk & ",tb1.VN4_124 as tb1_VN4_124"
        wrk = wrk & ",tb1.VN4_125 as tb1_VN4_125"
        wrk = wrk & ",tb1.VN4_126 as tb1_VN4_126"
        wrk = wrk & ",tb1.VN4_127 as tb1_VN4_127"
        wrk = wrk & ",tb1.VN4_128 as tb1_VN4_128"
        wrk = wrk & ",tb1.VN4_133 as tb1_VN4_133"
        wrk = wrk & ",tb1.VN4_143 as tb1_VN4_143"
        wrk = wrk & ",tb1.VN4_153 as tb1_VN4_153"
        wrk = wrk & ",tb1.VN4_163 as tb1_VN4_163"
        wrk = wrk & ",tb1.VN4_173 as tb1_VN4_173"
        wrk = wrk & ",tb1.VN4_183 as tb1_VN4_183"
        wrk = wrk & ",tb1.VN4_193 as tb1_VN4_193"
        wrk = wrk & ",tb1.VN4_203 as tb1_VN4_203"
        wrk = wrk & ",tb1.VN4_213 as tb1_VN4_213"
        wrk = wrk & ",tb1.VN4_221 as tb1_VN4_221"
        wrk = wrk & ",tb1.VN4_222 as tb1_VN4_222"
        wrk = wrk & ",tb1.VN4_223 as tb1_VN4_223"
        wrk = wrk & ",tb1.VN4_224 as tb1_VN4_224"
        wrk = wrk & ",tb1.VN4_225 as tb1_VN4_225"
        wrk = wrk & ",tb1.VN4_226 as tb1_VN4_226"
        wrk = wrk & ",tb1.VN4_227 as tb1_VN4_227"
        wrk = wrk & ",tb1.VN4_228 as tb1_VN4_228"
        wrk = wrk & ",tb2.VN4_631 as tb2_VN4_631"
        wrk = wrk & ",tb2.VN4_632 as tb2_VN4_632"
        wrk = wrk & ",tb2.VN4_633 as tb2_VN4_633"
        wrk = wrk & ",tb2.VN4_634 as tb2_VN4_634"
        wrk = wrk & ",tb2.VN4_635 as tb2_VN4_635"
        wrk = wrk & ",tb2.VN4_636 as tb2_VN4_636"
        wrk = wrk & ",tb2.VN4_637 as tb2_VN4_637"
        wrk = wrk & ",tb2.VN4_638 as tb2_VN4_638"
        wrk = wrk & ",tb2.VN4_641 as tb2_VN4_641"
        wrk = wrk & ",tb2.VN4_642 as tb2_VN4_642"
        wrk = wrk & ",tb2.VN4_643 as tb2_VN4_643"
        wrk = wrk & ",tb2.VN4_644 as tb2_VN4_644"
        wrk = wrk & ",tb2.VN4_645 as tb2_VN4_645"
        wrk = wrk & ",tb2.VN4_646 as tb2_VN4_646"
        wrk = wrk & ",tb2.VN4_647 as tb2_VN4_647"
        wrk = wrk & ",tb2.VN4_648 as tb2_VN4_648"
        ' Both tables' UPDCHK values come back as separate columns, tb1_UPDCHK and tb2_UPDCHK.
        wrk = wrk & ",tb1.UPDCHK as tb1_UPDCHK"
        wrk = wrk & ",tb2.UPDCHK as tb2_UPDCHK"
        wrk = wrk & " from V04_01 as tb1"
        ' An inner join returns no row unless both tables have a matching record. In that case
        ' HasRows is False and the screen stays empty.
        wrk = wrk & " inner join V04_02 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.TUKI =  tb2.TUKI and tb1.区分 =  tb2.区分"
        ' Values are concatenated straight into the SQL text. TCD, HCD, 区分 and DIV go in unquoted,
        ' while TUKI is wrapped in single quotes. 区分 is taken from gikbn1 and DIV from gdiv.
        wrk = wrk & "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() &
              "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() &
              "   and   tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "' " &
              " and   tb1.区分 =  " & gikbn1 & " And tb1.DIV = " & gdiv
        ' The statement ends with a semicolon and is returned as one string for ExecuteSql2.
        wrk = wrk & ";"

        Return wrk
    End Function

End Class
End Namespace
