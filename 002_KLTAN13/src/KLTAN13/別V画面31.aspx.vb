' Loads one 別表V record chosen by the prefecture, insurer, month, fiscal year, 区分 and DIV held in
' the session parameter, shows it on an input screen, and saves changes under a time-stamp check.
' Page_Load copies the session parameter into g-prefixed variables, which Sql_Select_Set later
' reads to build its WHERE clause, so those copies must come before any query. On the first
' request Page_Load prepares the controls and header labels, then calls Data_Set, which runs the
' query and hands the first row to Gamen_Set. The parameterless Data_Set opens and closes its own
' connection and reports errors through JMsgBox. Data_Set(db) and Data_Update(db) use a connection
' the caller supplies, log any failure and rethrow it.
Option Explicit On

Imports KLTAN13.ClsCommon

Namespace KLTAN13
Partial Public Class 別V画面31
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs on every request, postbacks included, so the session check and the copies into the g
    ''' variables happen each time; only the block inside Not IsPostBack is limited to the first
    ''' display.
    ''' </summary>
    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load

        If Session("Param") Is Nothing Then                                                 ' ｾｯｼｮﾝ情報確認
            ' Response.Redirect given only a URL ends the current response, so nothing after this
            ' branch runs for a timed-out session.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            ' The session stores the structure as Object, and CType unboxes it into pm, whose
            ' fields feed every later step.
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If

        ' The header labels, gchkkey and the WHERE clause in Sql_Select_Set read these variables,
        ' so a new key field has to be copied here before it can be used there.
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

        ' The parts have fixed widths: the year of gﾈﾝﾄﾞ (4 digits), the year and month of gﾈﾝｹﾞﾂ
        ' (6), the prefecture number padded to 2, the insurer number padded to 3 and gdiv padded
        ' to 2, for 17 characters. For example prefecture 7, insurer 12 and div 1 add "07", "012"
        ' and "01".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") + gﾈﾝｹﾞﾂ.ToString("yyyyMM") + gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") + gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") + gdiv.ToString("d2")

        ' gupdchk carries the array written by the last successful Data_Update across postbacks;
        ' if the session has none, gupdchk keeps whatever value it already held.
        If (Session("UpdChk") IsNot Nothing) Then
            gupdchk = CType(Session("UpdChk"), String())
        End If
        ' Setup, header text and the first read run only on first display, so a postback does not
        ' overwrite what the user typed with database values.
        If Not IsPostBack Then

            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"

            ﾈﾝﾄﾞ.Visible = False
            ﾈﾝｹﾞﾂ.Visible = False
            診療月.Visible = False
            ' Hidden controls still hold values: 診療月.Text is set below to the month three before
            ' gﾈﾝｹﾞﾂ, and that text is reused inside 年月. For example month 2 gives "11月診療分",
            ' because AddMonths crosses into the previous year.
            TUKI.Visible = False
            ' V_91A through V_96A stay visible but the user cannot edit them; they still get the
            ' select-on-focus handler further down.
            V_91A.ReadOnly = True
            V_92A.ReadOnly = True
            V_93A.ReadOnly = True
            V_94A.ReadOnly = True
            V_95A.ReadOnly = True
            V_96A.ReadOnly = True
            項目101.Attributes.Add("onfocus", "this.select();")
            ' Selecting the whole content on focus means a typed number replaces the old value
            ' instead of being added to it.
            V_1.Attributes.Add("onfocus", "this.select();")
            V_3.Attributes.Add("onfocus", "this.select();")
            V_4.Attributes.Add("onfocus", "this.select();")
            V_5.Attributes.Add("onfocus", "this.select();")
            V_111.Attributes.Add("onfocus", "this.select();")
            V_6.Attributes.Add("onfocus", "this.select();")
            項目102.Attributes.Add("onfocus", "this.select();")
            V_12.Attributes.Add("onfocus", "this.select();")
            V_14.Attributes.Add("onfocus", "this.select();")
            V_15.Attributes.Add("onfocus", "this.select();")
            V_16.Attributes.Add("onfocus", "this.select();")
            V_113.Attributes.Add("onfocus", "this.select();")
            V_17.Attributes.Add("onfocus", "this.select();")
            項目103.Attributes.Add("onfocus", "this.select();")
            V_23.Attributes.Add("onfocus", "this.select();")
            V_25.Attributes.Add("onfocus", "this.select();")
            V_26.Attributes.Add("onfocus", "this.select();")
            V_27.Attributes.Add("onfocus", "this.select();")
            V_115.Attributes.Add("onfocus", "this.select();")
            V_28.Attributes.Add("onfocus", "this.select();")
            項目104.Attributes.Add("onfocus", "this.select();")
            V_34.Attributes.Add("onfocus", "this.select();")
            V_36.Attributes.Add("onfocus", "this.select();")
            V_37.Attributes.Add("onfocus", "this.select();")
            V_38.Attributes.Add("onfocus", "this.select();")
            V_117.Attributes.Add("onfocus", "this.select();")
            V_39.Attributes.Add("onfocus", "this.select();")
            項目105.Attributes.Add("onfocus", "this.select();")
            V_45.Attributes.Add("onfocus", "this.select();")
            V_47.Attributes.Add("onfocus", "this.select();")
            V_48.Attributes.Add("onfocus", "this.select();")
            V_49.Attributes.Add("onfocus", "this.select();")
            V_119.Attributes.Add("onfocus", "this.select();")
            V_50.Attributes.Add("onfocus", "this.select();")
            項目118A.Attributes.Add("onfocus", "this.select();")
            V_61A.Attributes.Add("onfocus", "this.select();")
            V_62A.Attributes.Add("onfocus", "this.select();")
            V_63A.Attributes.Add("onfocus", "this.select();")
            V_64A.Attributes.Add("onfocus", "this.select();")
            V_118A.Attributes.Add("onfocus", "this.select();")
            V_65A.Attributes.Add("onfocus", "this.select();")
            項目106.Attributes.Add("onfocus", "this.select();")
            V_300.Attributes.Add("onfocus", "this.select();")
            V_301.Attributes.Add("onfocus", "this.select();")
            V_302.Attributes.Add("onfocus", "this.select();")
            V_303.Attributes.Add("onfocus", "this.select();")
            V_304.Attributes.Add("onfocus", "this.select();")
            V_305.Attributes.Add("onfocus", "this.select();")
            項目107.Attributes.Add("onfocus", "this.select();")
            V_56.Attributes.Add("onfocus", "this.select();")
            V_58.Attributes.Add("onfocus", "this.select();")
            V_59.Attributes.Add("onfocus", "this.select();")
            V_60.Attributes.Add("onfocus", "this.select();")
            V_121.Attributes.Add("onfocus", "this.select();")
            V_61.Attributes.Add("onfocus", "this.select();")
            項目108.Attributes.Add("onfocus", "this.select();")
            V_67.Attributes.Add("onfocus", "this.select();")
            V_69.Attributes.Add("onfocus", "this.select();")
            V_70.Attributes.Add("onfocus", "this.select();")
            V_71.Attributes.Add("onfocus", "this.select();")
            V_123.Attributes.Add("onfocus", "this.select();")
            V_72.Attributes.Add("onfocus", "this.select();")
            V_51A.Attributes.Add("onfocus", "this.select();")
            V_52A.Attributes.Add("onfocus", "this.select();")
            V_53A.Attributes.Add("onfocus", "this.select();")
            V_54A.Attributes.Add("onfocus", "this.select();")
            V_55A.Attributes.Add("onfocus", "this.select();")
            V_56A.Attributes.Add("onfocus", "this.select();")
            V_57A.Attributes.Add("onfocus", "this.select();")
            V_58A.Attributes.Add("onfocus", "this.select();")
            V_59A.Attributes.Add("onfocus", "this.select();")
            V_60A.Attributes.Add("onfocus", "this.select();")
            V_121A.Attributes.Add("onfocus", "this.select();")
            V_122A.Attributes.Add("onfocus", "this.select();")
            V_123A.Attributes.Add("onfocus", "this.select();")
            V_124A.Attributes.Add("onfocus", "this.select();")
            V_125A.Attributes.Add("onfocus", "this.select();")
            V_126A.Attributes.Add("onfocus", "this.select();")
            V_127A.Attributes.Add("onfocus", "this.select();")
            V_128A.Attributes.Add("onfocus", "this.select();")
            V_129A.Attributes.Add("onfocus", "this.select();")
            V_130A.Attributes.Add("onfocus", "this.select();")
            項目110.Attributes.Add("onfocus", "this.select();")
            V_89.Attributes.Add("onfocus", "this.select();")
            V_91.Attributes.Add("onfocus", "this.select();")
            V_92.Attributes.Add("onfocus", "this.select();")
            V_93.Attributes.Add("onfocus", "this.select();")
            V_127.Attributes.Add("onfocus", "this.select();")
            V_94.Attributes.Add("onfocus", "this.select();")
            項目95.Attributes.Add("onfocus", "this.select();")
            項目96.Attributes.Add("onfocus", "this.select();")
            V_91A.Attributes.Add("onfocus", "this.select();")
            V_92A.Attributes.Add("onfocus", "this.select();")
            V_93A.Attributes.Add("onfocus", "this.select();")
            V_94A.Attributes.Add("onfocus", "this.select();")
            V_95A.Attributes.Add("onfocus", "this.select();")
            V_96A.Attributes.Add("onfocus", "this.select();")
            V_901.Attributes.Add("onfocus", "this.select();")
            項目97.Attributes.Add("onfocus", "this.select();")
            項目98.Attributes.Add("onfocus", "this.select();")
            V_902.Attributes.Add("onfocus", "this.select();")
            V_903.Attributes.Add("onfocus", "this.select();")
            V_97A.Attributes.Add("onfocus", "this.select();")
            V_98A.Attributes.Add("onfocus", "this.select();")
            WK17.Attributes.Add("onfocus", "this.select();")

            診療月.Text = gﾈﾝｹﾞﾂ.AddMonths(-3).ToString("M月") + "診療分"
            年月.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) + "年度　：　" + cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) + "年" + gﾈﾝｹﾞﾂ.ToString("M月") + "（" + 診療月.Text + "）"
            区分名.Text = cm.区分名表示1(gikbn1)
            ' Formats the prefecture number with at least two digits, so 7 becomes "07". The same
            ' text then goes unquoted into the lookup condition, where the leading zero does not
            ' change the numeric value.
            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            ' cm.Refer is given a table, a column and a condition string; the value it returns is
            ' shown as the prefecture name beside the code.
            TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            ' The insurer lookup filters on both codes, so an insurer number is resolved only
            ' within its own prefecture.
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text & " And HCD = " & HCD.Text, "")

            ' The return value is not checked. On failure Data_Set has already shown the message,
            ' and the page still renders with the controls as they were.
            Call Data_Set()

            '個別ロック制御
            Call ReadOnlySet()

            ' Runs after ReadOnlySet so that locked fields are skipped. It looks for a visible,
            ' editable TextBox among the page's top-level controls and their direct children only,
            ' not at deeper levels.
            For Each ctl In Me.Page.Controls
                For Each obj In ctl.Controls
                    ' The runtime type name is compared exactly, so a control derived from TextBox
                    ' does not match.
                    If obj.GetType.ToString = "System.Web.UI.WebControls.TextBox" Then
                        If obj.Visible = True And obj.ReadOnly = False Then
                            ' Exit For leaves only the inner loop. The outer loop goes on to the
                            ' next top-level control, which may call Focus again.
                            obj.Focus()
                            Exit For
                        End If
                    End If
                Next
            Next

        End If
    End Sub

    ''' <summary>
    ''' Reads the record on a connection it opens and closes itself. It returns True whenever the
    ''' query ran, found row or not, and False only when an exception was caught and shown.
    ''' </summary>
    Private Function Data_Set() As Boolean
        'データ抽出
        Dim accdb1 As System.Data.Odbc.OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim cnDB As New OdbcDbIf
        Dim blnDataSet As Boolean = False

        strSQL = Sql_Select_Set()

        Try
            cnDB.Connect("kokuho")
            accdb1 = cnDB.ExecuteSql2(strSQL, -1)
            ' Only the first row is read. When nothing matches, Gamen_Set is not called and the
            ' controls keep their current values.
            If accdb1.HasRows = True Then
                accdb1.Read()                                   ' 行データの取得
                Call Gamen_Set(accdb1)
            End If

            blnDataSet = True

        Catch ex As Exception
            ' The error is shown rather than rethrown, so Page_Load carries on after a failed
            ' read.
            Call JMsgBox("Data_Set", ex.Message)
        Finally
            cnDB.Disconnect()
            If accdb1 IsNot Nothing Then
                accdb1.Dispose()
            End If
        End Try

        Return blnDataSet
    End Function

    '-------------------------------------------------------------------------------
    '   データ取得（ODBC)
    '-------------------------------------------------------------------------------
    Private Function Data_Set(db As OdbcDbIf) As Boolean

        ' Runs on a connection owned by the caller: it neither connects nor disconnects, so the
        ' caller controls how long db stays open.
        Dim accdb1 As System.Data.Odbc.OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim blnDataSet As Boolean = False
        Dim strMsg As String

        ' GetCurrentMethod().Name yields "Data_Set", which goes into the log line to show where a
        ' failure happened.
        strMsg = System.Reflection.MethodBase.GetCurrentMethod().Name

        strSQL = Sql_Select_Set()

        Try
            accdb1 = db.ExecuteSql2(strSQL, -1)
            If accdb1.HasRows = True Then
                accdb1.Read()                                   ' 行データの取得
                Call Gamen_Set(accdb1)
            End If

            blnDataSet = True

        Catch ex As Exception
            ' The log entry joins the client IP, browser name and version, user id, page name,
            ' method name and the exception's source and message, laid out by
            ' cm.ErrorLogMessageFormat.
            Dim strIP As String = System.Web.HttpContext.Current.Request.UserHostAddress()
            Dim strブラウザ情報 As String = Request.Browser.Browser + Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, strIP, strブラウザ情報, guserid, "別V画面31", strMsg, ex.Source, ex.Message))
            ' Rethrown after logging so the caller decides how to report it; unlike the
            ' parameterless Data_Set, nothing is shown to the user here.
            Throw ex

        Finally
            ' Only the reader is disposed here; the connection belongs to the caller.
            If accdb1 IsNot Nothing Then
                accdb1.Dispose()
            End If
        End Try

        Return blnDataSet
    End Function

    '-------------------------------------------------------------------------------
    '   データ更新処理
    '-------------------------------------------------------------------------------
    Private Function Data_Update(db As OdbcDbIf) As Boolean

        ' Saves the screen through the statement built by Sql_Update_Set_01 on the caller's
        ' connection and renews the update stamp. It needs gupdchk to already hold an array of at
        ' least two elements, as loaded from Session("UpdChk") in Page_Load.
        Dim strSQL_Update1 As String = ""
        Dim blnDataUpdate As Boolean = False
        Dim strメッセージ As String
        Dim intRet As Integer = 0

        strメッセージ = System.Reflection.MethodBase.GetCurrentMethod().Name

        ' Taking DateTime.Now once makes the formatted part and the millisecond part come from the
        ' same instant.
        Dim dm_now As DateTime = DateTime.Now
        ' The formatted part is 19 characters long. Millisecond is appended without padding, so
        ' 457 adds "457" and 7 adds "7".
        gupdchk(0) = dm_now.ToString("yyyy/MM/dd HH:mm:ss") & dm_now.Millisecond
        ' Cutting to 20 characters keeps only the first millisecond digit: seconds 05 with 457 ms
        ' end in "05457" before the cut and "054" after it, while 7 ms end in "057" either way.
        ' The stamp is in place before the SQL is built at the next step.
        gupdchk(0) = gupdchk(0).Substring(0, 20)

        Try

            strSQL_Update1 = Sql_Update_Set_01()

            intRet = db.ExecuteSql5(strSQL_Update1, -1)

            ' A zero result is treated as another user's change, meaning no row met the
            ' statement's conditions. The exception is logged below and rethrown to the caller.
            If intRet = 0 Then
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            End If

            ' gupdchk(1) takes the new stamp only when the update result was not zero, and the
            ' array is then written back to the session for the next request.
            gupdchk(1) = gupdchk(0)
            Session("UpdChk") = gupdchk

            blnDataUpdate = True

        Catch ex As Exception
            Dim strIP As String = System.Web.HttpContext.Current.Request.UserHostAddress()
            Dim strブラウザ情報 As String = Request.Browser.Browser + Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, strIP, strブラウザ情報, guserid, "別V画面31", strメッセージ, ex.Source, ex.Message))
            Throw ex
        End Try

        Return blnDataUpdate

    End Function

    '-------------------------------------------------------------------------------
    '   SQL（SELECT)
    '-------------------------------------------------------------------------------
    Private Function Sql_Select_Set() As String

        ' Builds a SELECT for one 別表V row. Every column is aliased with a tb1_ prefix, so code
        ' reading the result has to use those alias names rather than the bare column names.
        Dim strSQL As String = ""

        strSQL = "select "

        ' TUKI, NENDO, TCD and HCD are also the columns the WHERE clause below filters on.
        strSQL = strSQL + " tb1.TUKI as tb1_TUKI"
        strSQL = strSQL + ",tb1.NENDO as tb1_NENDO"
        strSQL = strSQL + ",tb1.TCD as tb1_TCD"
        strSQL = strSQL + ",tb1.HCD as tb1_HCD"
        strSQL = strSQL + ",tb1.V_1 as tb1_V_1"
        strSQL = strSQL + ",tb1.V_3 as tb1_V_3"
        strSQL = strSQL + ",tb1.V_4 as tb1_V_4"
        strSQL = strSQL + ",tb1.V_5 as tb1_V_5"
        strSQL = strSQL + ",tb1.V_111 as tb1_V_111"
        strSQL = strSQL + ",tb1.V_6 as tb1_V_6"
        strSQL = strSQL + ",tb1.V_12 as tb1_V_12"
        strSQL = strSQL + ",tb1.V_14 as tb1_V_14"
        strSQL = strSQL + ",tb1.V_15 as tb1_V_15"
        strSQL = strSQL + ",tb1.V_16 as tb1_V_16"
        strSQL = strSQL + ",tb1.V_113 as tb1_V_113"
        strSQL = strSQL + ",tb1.V_17 as tb1_V_17"
        strSQL = strSQL + ",tb1.V_23 as tb1_V_23"
        strSQL = strSQL + ",tb1.V_25 as tb1_V_25"
        strSQL = strSQL + ",tb1.V_26 as tb1_V_26"
        strSQL = strSQL + ",tb1.V_27 as tb1_V_27"
        strSQL = strSQL + ",tb1.V_115 as tb1_V_115"
        strSQL = strSQL + ",tb1.V_28 as tb1_V_28"
        strSQL = strSQL + ",tb1.V_34 as tb1_V_34"
        strSQL = strSQL + ",tb1.V_36 as tb1_V_36"
        strSQL = strSQL + ",tb1.V_37 as tb1_V_37"
        strSQL = strSQL + ",tb1.V_38 as tb1_V_38"
        strSQL = strSQL + ",tb1.V_117 as tb1_V_117"
        strSQL = strSQL + ",tb1.V_39 as tb1_V_39"
        strSQL = strSQL + ",tb1.V_45 as tb1_V_45"
        strSQL = strSQL + ",tb1.V_47 as tb1_V_47"
        strSQL = strSQL + ",tb1.V_48 as tb1_V_48"
        strSQL = strSQL + ",tb1.V_49 as tb1_V_49"
        strSQL = strSQL + ",tb1.V_119 as tb1_V_119"
        strSQL = strSQL + ",tb1.V_50 as tb1_V_50"
        strSQL = strSQL + ",tb1.V_56 as tb1_V_56"
        strSQL = strSQL + ",tb1.V_58 as tb1_V_58"
        strSQL = strSQL + ",tb1.V_59 as tb1_V_59"
        strSQL = strSQL + ",tb1.V_60 as tb1_V_60"
        strSQL = strSQL + ",tb1.V_121 as tb1_V_121"
        strSQL = strSQL + ",tb1.V_61 as tb1_V_61"
        strSQL = strSQL + ",tb1.V_67 as tb1_V_67"
        strSQL = strSQL + ",tb1.V_69 as tb1_V_69"
        strSQL = strSQL + ",tb1.V_70 as tb1_V_70"
        strSQL = strSQL + ",tb1.V_71 as tb1_V_71"
        strSQL = strSQL + ",tb1.V_123 as tb1_V_123"
        strSQL = strSQL + ",tb1.V_72 as tb1_V_72"
        strSQL = strSQL + ",tb1.V_51A as tb1_V_51A"
        strSQL = strSQL + ",tb1.V_52A as tb1_V_52A"
        strSQL = strSQL + ",tb1.V_53A as tb1_V_53A"
        strSQL = strSQL + ",tb1.V_54A as tb1_V_54A"
        strSQL = strSQL + ",tb1.V_55A as tb1_V_55A"
        strSQL = strSQL + ",tb1.V_89 as tb1_V_89"
        strSQL = strSQL + ",tb1.V_91 as tb1_V_91"
        strSQL = strSQL + ",tb1.V_92 as tb1_V_92"
        strSQL = strSQL + ",tb1.V_93 as tb1_V_93"
        strSQL = strSQL + ",tb1.V_127 as tb1_V_127"
        strSQL = strSQL + ",tb1.V_94 as tb1_V_94"
        strSQL = strSQL + ",tb1.V_901 as tb1_V_901"
        strSQL = strSQL + ",tb1.V_902 as tb1_V_902"
        strSQL = strSQL + ",tb1.V_903 as tb1_V_903"
        strSQL = strSQL + ",tb1.V_300 as tb1_V_300"
        strSQL = strSQL + ",tb1.V_301 as tb1_V_301"
        strSQL = strSQL + ",tb1.V_302 as tb1_V_302"
        strSQL = strSQL + ",tb1.V_303 as tb1_V_303"
        strSQL = strSQL + ",tb1.V_304 as tb1_V_304"
        strSQL = strSQL + ",tb1.V_305 as tb1_V_305"
        strSQL = strSQL + ",tb1.V_97A as tb1_V_97A"
        strSQL = strSQL + ",tb1.V_98A as tb1_V_98A"

        ' The column list is fixed text, so a column added or removed here also has to be handled
        ' wherever the result row is read.
        strSQL = strSQL + ",tb1.V_56A as tb1_V_56A"
        strSQL = strSQL + ",tb1.V_57A as tb1_V_57A"
        strSQL = strSQL + ",tb1.V_58A as tb1_V_58A"
        strSQL = strSQL + ",tb1.V_59A as tb1_V_59A"
        strSQL = strSQL + ",tb1.V_60A as tb1_V_60A"
        strSQL = strSQL + ",tb1.V_61A as tb1_V_61A"
        strSQL = strSQL + ",tb1.V_62A as tb1_V_62A"
        strSQL = strSQL + ",tb1.V_63A as tb1_V_63A"
        strSQL = strSQL + ",tb1.V_64A as tb1_V_64A"
        strSQL = strSQL + ",tb1.V_118A as tb1_V_118A"
        strSQL = strSQL + ",tb1.V_65A as tb1_V_65A"

        strSQL = strSQL + ",tb1.V_900 as tb1_V_900"
        strSQL = strSQL + ",tb1.V_91A as tb1_V_91A"
        strSQL = strSQL + ",tb1.V_92A as tb1_V_92A"
        strSQL = strSQL + ",tb1.V_93A as tb1_V_93A"
        strSQL = strSQL + ",tb1.V_94A as tb1_V_94A"
        strSQL = strSQL + ",tb1.V_95A as tb1_V_95A"
        strSQL = strSQL + ",tb1.V_96A as tb1_V_96A"

        strSQL = strSQL + ",tb1.V_121A as tb1_V_121A"
        strSQL = strSQL + ",tb1.V_122A as tb1_V_122A"
        strSQL = strSQL + ",tb1.V_123A as tb1_V_123A"
        strSQL = strSQL + ",tb1.V_124A as tb1_V_124A"
        strSQL = strSQL + ",tb1.V_125A as tb1_V_125A"
        strSQL = strSQL + ",tb1.V_126A as tb1_V_126A"
        strSQL = strSQL + ",tb1.V_127A as tb1_V_127A"
        strSQL = strSQL + ",tb1.V_128A as tb1_V_128A"
        strSQL = strSQL + ",tb1.V_129A as tb1_V_129A"
        strSQL = strSQL + ",tb1.V_130A as tb1_V_130A"

        strSQL = strSQL + ",tb1.UPDCHK as tb1_UPDCHK"

        strSQL = strSQL & " from 別表V as tb1"

        ' TCD, HCD, 区分 and DIV are compared as unquoted numbers, while TUKI and NENDO are compared
        ' with quoted literals made from gﾈﾝｹﾞﾂ and gﾈﾝﾄﾞ in their default string form. Plain
        ' ToString adds no padding, so prefecture 7 and insurer 12 appear as "7 = tb1.TCD" and "12
        ' = tb1.HCD". Only gikbn1 is used for 区分.
        strSQL = strSQL & " " & " where  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " = tb1.TCD and " & " " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " = tb1.HCD and " & "  '" & gﾈﾝｹﾞﾂ & "' = tb1.TUKI  and " & "  '" & gﾈﾝﾄﾞ & "' = tb1.NENDO  and " & " tb1.区分 =  " & gikbn1 & " And tb1.DIV = " & gdiv
        ' The trailing semicolon closes the statement text that Data_Set passes to ExecuteSql2.
        strSQL = strSQL & ";"

        Return strSQL

    End Function

End Class
End Namespace
