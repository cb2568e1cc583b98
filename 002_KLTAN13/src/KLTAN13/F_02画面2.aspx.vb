' Loads one row of the FC_02 table into a page of text boxes, selected by the prefecture number,
' insurer number, month, category and DIV carried in the session parameter. Page_Load copies those
' parameters into fields on every request. On the first request it also fills the headings, the
' master-table names and the month caption, then calls Data_Set, which builds the query with
' Sql_Select_Set and passes the first row to Gamen_Set. Data_Update stamps the shared gupdchk
' array, runs the update and stores the array back in the session as UpdChk. The overloads that
' take a caller's connection log and rethrow errors.
Namespace KLTAN13
Partial Public Class F_02画面2
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Copied from the session Param_Struct at the start of every request, postbacks included, so
    ''' these fields always match the session and never carry values across requests on their own.
    ''' </summary>
    Private guserid As String
    Private gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Private gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    Private gﾈﾝｹﾞﾂ As Date
    Private gﾈﾝﾄﾞ As Date
    ''' <summary>
    ''' Picks the detail heading, the (1)/(2) title and the DIV filter of the query. Values 1 to 7
    ''' have their own heading, and any other value falls to the last one.
    ''' </summary>
    Private gdiv As Integer
    Private gmenu As String
    ''' <summary>
    ''' Only gikbn1 is read in this file: it feeds the category-name label and the 区分 filter of the
    ''' query.
    ''' </summary>
    Private gikbn1 As Integer
    Private gikbn2 As Integer
    Private gikbn3 As Integer
    Private gskbn1 As String
    Private gskbn2 As String
    Private gskbn3 As String

    ''' <summary>
    ''' Fixed-width key rebuilt on each load from the year, the year-month, the prefecture number,
    ''' the insurer number and DIV.
    ''' </summary>
    Private gchkkey As String

    ''' <summary>
    ''' Page controls bound from the markup. The FC2_ boxes follow a repeating order of suffixes x1,
    ''' x2, x3, x9, x8, x4, x5, x6 in each group of ten, and the onfocus registrations below keep
    ''' that same order.
    ''' </summary>
    Protected WithEvents 表題区分 As System.Web.UI.WebControls.Label
    Protected WithEvents ﾈﾝﾄﾞ As System.Web.UI.WebControls.Label
    Protected WithEvents ﾈﾝｹﾞﾂ As System.Web.UI.WebControls.Label
    Protected WithEvents 明細表題区分 As System.Web.UI.WebControls.Label
    Protected WithEvents DIV As System.Web.UI.WebControls.TextBox
    Protected WithEvents 区分 As System.Web.UI.WebControls.Label
    Protected WithEvents 診療月 As System.Web.UI.WebControls.TextBox
    Protected WithEvents 計算 As System.Web.UI.WebControls.Label
    Protected WithEvents 年月 As System.Web.UI.WebControls.Label
    Protected WithEvents 区分名 As System.Web.UI.WebControls.Label
    Protected WithEvents FC2_011 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_012 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_013 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_019 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_018 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_014 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_015 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_016 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_020 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_021 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_022 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_023 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_029 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_028 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_024 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_025 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_026 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_030 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_031 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_032 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_033 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_039 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_038 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_034 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_035 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_036 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_040 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_041 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_042 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_043 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_049 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_048 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_044 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_045 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_046 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_050 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_051 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_052 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_053 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_059 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_058 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_054 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_055 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_056 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_060 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_061 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_062 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_063 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_069 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_068 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_064 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_065 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_066 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_070 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_071 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_072 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_073 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_079 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_078 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_074 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_075 As System.Web.UI.WebControls.TextBox
    Protected WithEvents FC2_076 As System.Web.UI.WebControls.TextBox

    ''' <summary>
    ''' Runs on every request. Session checks and field copies happen each time, while all screen
    ''' set-up, the data load and the initial focus happen only on the first, non-postback request.
    ''' </summary>
    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        ' A missing Param means the session has expired or was never set up, so the user is sent
        ' back to login with a timeout flag.
        If Session("Param") Is Nothing Then
            ' Response.Redirect with only a URL ends the response, so nothing below this line runs
            ' for a timed-out session.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            ' The session parameter holds the keys for this screen. Every field below and the
            ' query's WHERE clause depend on it.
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

        ' Each part has a fixed width: 4 digits of year, 6 of year-month, then d2, d3 and d2. For
        ' example, prefecture 5, insurer 12 and DIV 3 add "05", "012" and "03", for 17 characters
        ' in all. A number wider than its format widens the key.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        ' gupdchk is only replaced when the session holds an array. Data_Update writes the updated
        ' array back under the same key.
        If Not Session("UpdChk") Is Nothing Then
            gupdchk = CType(Session("UpdChk"), String())
        End If

        ' Postbacks keep the control values and attributes through view state, so this set-up is
        ' done once per visit.
        If Not IsPostBack Then
            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"

            ﾈﾝﾄﾞ.Visible = False
            ﾈﾝｹﾞﾂ.Visible = False

            ' The hidden DIV, 区分, 診療月 and 計算 controls still hold values on the page, but the user
            ' cannot see or edit them.
            DIV.ReadOnly = True
            DIV.Visible = False
            区分.Visible = False
            診療月.ReadOnly = True
            診療月.Visible = False
            計算.Visible = False

            ' FC2_014 and the 100-series boxes are display-only. Being read-only also keeps them
            ' out of the focus search at the end of this method.
            FC2_014.ReadOnly = True
            FC2_101.ReadOnly = True
            FC2_102.ReadOnly = True
            FC2_103.ReadOnly = True
            FC2_109.ReadOnly = True
            FC2_108.ReadOnly = True
            FC2_104.ReadOnly = True
            FC2_105.ReadOnly = True
            FC2_106.ReadOnly = True

            表題区分.Attributes.Add("onfocus", "this.select();")
            ' Selecting the whole value on focus lets typing overwrite a field instead of adding
            ' to it. The same attribute is added to each entry box in declaration order.
            DIV.Attributes.Add("onfocus", "this.select();")
            診療月.Attributes.Add("onfocus", "this.select();")
            FC2_011.Attributes.Add("onfocus", "this.select();")
            FC2_012.Attributes.Add("onfocus", "this.select();")
            FC2_013.Attributes.Add("onfocus", "this.select();")
            FC2_019.Attributes.Add("onfocus", "this.select();")
            FC2_018.Attributes.Add("onfocus", "this.select();")
            FC2_014.Attributes.Add("onfocus", "this.select();")
            FC2_015.Attributes.Add("onfocus", "this.select();")
            FC2_016.Attributes.Add("onfocus", "this.select();")
            FC2_020.Attributes.Add("onfocus", "this.select();")
            FC2_021.Attributes.Add("onfocus", "this.select();")
            FC2_022.Attributes.Add("onfocus", "this.select();")
            FC2_023.Attributes.Add("onfocus", "this.select();")
            FC2_029.Attributes.Add("onfocus", "this.select();")
            FC2_028.Attributes.Add("onfocus", "this.select();")
            FC2_024.Attributes.Add("onfocus", "this.select();")
            FC2_025.Attributes.Add("onfocus", "this.select();")
            FC2_026.Attributes.Add("onfocus", "this.select();")
            FC2_030.Attributes.Add("onfocus", "this.select();")
            FC2_031.Attributes.Add("onfocus", "this.select();")
            FC2_032.Attributes.Add("onfocus", "this.select();")
            FC2_033.Attributes.Add("onfocus", "this.select();")
            FC2_039.Attributes.Add("onfocus", "this.select();")
            FC2_038.Attributes.Add("onfocus", "this.select();")
            FC2_034.Attributes.Add("onfocus", "this.select();")
            FC2_035.Attributes.Add("onfocus", "this.select();")
            FC2_036.Attributes.Add("onfocus", "this.select();")
            FC2_040.Attributes.Add("onfocus", "this.select();")
            FC2_041.Attributes.Add("onfocus", "this.select();")
            FC2_042.Attributes.Add("onfocus", "this.select();")
            FC2_043.Attributes.Add("onfocus", "this.select();")
            FC2_049.Attributes.Add("onfocus", "this.select();")
            FC2_048.Attributes.Add("onfocus", "this.select();")
            FC2_044.Attributes.Add("onfocus", "this.select();")
            FC2_045.Attributes.Add("onfocus", "this.select();")
            FC2_046.Attributes.Add("onfocus", "this.select();")
            FC2_050.Attributes.Add("onfocus", "this.select();")
            FC2_051.Attributes.Add("onfocus", "this.select();")
            FC2_052.Attributes.Add("onfocus", "this.select();")
            FC2_053.Attributes.Add("onfocus", "this.select();")
            FC2_059.Attributes.Add("onfocus", "this.select();")
            FC2_058.Attributes.Add("onfocus", "this.select();")
            FC2_054.Attributes.Add("onfocus", "this.select();")
            FC2_055.Attributes.Add("onfocus", "this.select();")
            FC2_056.Attributes.Add("onfocus", "this.select();")
            FC2_060.Attributes.Add("onfocus", "this.select();")
            FC2_061.Attributes.Add("onfocus", "this.select();")
            FC2_062.Attributes.Add("onfocus", "this.select();")
            FC2_063.Attributes.Add("onfocus", "this.select();")
            FC2_069.Attributes.Add("onfocus", "this.select();")
            FC2_068.Attributes.Add("onfocus", "this.select();")
            FC2_064.Attributes.Add("onfocus", "this.select();")
            FC2_065.Attributes.Add("onfocus", "this.select();")
            FC2_066.Attributes.Add("onfocus", "this.select();")
            FC2_070.Attributes.Add("onfocus", "this.select();")
            FC2_071.Attributes.Add("onfocus", "this.select();")
            FC2_072.Attributes.Add("onfocus", "this.select();")
            FC2_073.Attributes.Add("onfocus", "this.select();")
            FC2_079.Attributes.Add("onfocus", "this.select();")
            FC2_078.Attributes.Add("onfocus", "this.select();")
            FC2_074.Attributes.Add("onfocus", "this.select();")
            FC2_075.Attributes.Add("onfocus", "this.select();")
            FC2_076.Attributes.Add("onfocus", "this.select();")
            FC2_080.Attributes.Add("onfocus", "this.select();")
            FC2_081.Attributes.Add("onfocus", "this.select();")
            FC2_082.Attributes.Add("onfocus", "this.select();")
            FC2_083.Attributes.Add("onfocus", "this.select();")
            FC2_089.Attributes.Add("onfocus", "this.select();")
            FC2_088.Attributes.Add("onfocus", "this.select();")
            FC2_084.Attributes.Add("onfocus", "this.select();")
            FC2_085.Attributes.Add("onfocus", "this.select();")
            FC2_086.Attributes.Add("onfocus", "this.select();")
            FC2_090.Attributes.Add("onfocus", "this.select();")
            FC2_091.Attributes.Add("onfocus", "this.select();")
            FC2_092.Attributes.Add("onfocus", "this.select();")
            FC2_093.Attributes.Add("onfocus", "this.select();")
            FC2_099.Attributes.Add("onfocus", "this.select();")
            FC2_098.Attributes.Add("onfocus", "this.select();")
            FC2_094.Attributes.Add("onfocus", "this.select();")
            FC2_095.Attributes.Add("onfocus", "this.select();")
            FC2_096.Attributes.Add("onfocus", "this.select();")
            FC2_101.Attributes.Add("onfocus", "this.select();")
            FC2_102.Attributes.Add("onfocus", "this.select();")
            FC2_103.Attributes.Add("onfocus", "this.select();")
            FC2_109.Attributes.Add("onfocus", "this.select();")
            FC2_108.Attributes.Add("onfocus", "this.select();")
            FC2_104.Attributes.Add("onfocus", "this.select();")
            FC2_105.Attributes.Add("onfocus", "this.select();")
            FC2_106.Attributes.Add("onfocus", "this.select();")
            ' Insurer numbers 1 to 299, 999 and 0 step back three months and all others step back
            ' two. For example, with gﾈﾝｹﾞﾂ in month 5, insurer 150 gives "2月診療分" and insurer 300
            ' gives "3月診療分". Visual Basic's And/Or evaluate both sides, which is harmless here
            ' because they only compare integers.
            If (gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299) Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Then
                診療月.Text = gﾈﾝｹﾞﾂ.AddMonths(-3).ToString("M月") & "診療分"
            Else
                診療月.Text = gﾈﾝｹﾞﾂ.AddMonths(-2).ToString("M月") & "診療分"
            End If
            年月.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度　：　" & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & gﾈﾝｹﾞﾂ.ToString("M月") & "（" & 診療月.Text & "）"

            区分.Text = ""
            区分名.Text = cm.区分名表示1(gikbn1)
            表題区分.Text = If(gdiv < 5, "Ｆ表（家族）・診療報酬等・調整表（１）", "Ｆ表（家族）・診療報酬等・調整表（２）")
            明細表題区分.Text = If(gdiv = 1, "１．医科・入院", If(gdiv = 2, "２．医科・入院外", If(gdiv = 3, "３．歯科・入院", If(gdiv = 4, "４．歯科・入院外", If(gdiv = 5, "５．調剤", If(gdiv = 6, "６．訪問看護", If(gdiv = 7, "７．医科・食事療養費", "８．歯科・食事療養費")))))))
            ' TCD and HCD are shown zero-padded to 2 and 3 digits. Their text is then put into the
            ' lookup conditions that fetch the prefecture and insurer names.
            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text & " And HCD = " & HCD.Text, "")

            ' Loads the record into the controls before ReadOnlySet runs. The Boolean result is
            ' not checked, because that overload already shows its own message on failure.
            Data_Set()

            ReadOnlySet()

            ' Searches only the page's direct children and their children. The type test is
            ' matched against the full type name as a string.
            For Each c In Page.Controls 'フォーカスセット
                For Each d In c.Controls
                    ' AndAlso makes sure the late-bound ReadOnly property is read only on TextBox
                    ' objects. Other controls lack that property and would throw at run time.
                    If (d.GetType().ToString() = "System.Web.UI.WebControls.TextBox" AndAlso (d.Visible = True And d.ReadOnly = False)) Then
                        d.Focus()
                        Exit For
                    End If
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Opens and closes its own "kokuho" connection. Errors are reported on screen through JMsgBox
    ''' instead of being thrown, and the method returns False in that case.
    ''' </summary>
    Private Function Data_Set() As Boolean
        Dim dbDataReader As System.Data.Odbc.OdbcDataReader = Nothing
        Dim strSQLCmd As String = ""
        Dim db As New OdbcDbIf
        Dim blnRtn As Boolean = False

        strSQLCmd = Sql_Select_Set()

        Try
            db.Connect("kokuho")
            dbDataReader = db.ExecuteSql2(strSQLCmd, -1)

            ' Only the first row is used. With no rows, Gamen_Set is not called and the controls
            ' keep whatever values they already had, yet the result is still True.
            If (dbDataReader.HasRows = True) Then
                dbDataReader.Read()
                Gamen_Set(dbDataReader)
            End If

            blnRtn = True
        Catch ex As Exception
            JMsgBox("Data_Set", ex.Message)
        Finally
            ' Runs on success and on failure alike, so the connection is always released. The
            ' reader is disposed only if ExecuteSql2 returned one.
            db.Disconnect()
            If Not dbDataReader Is Nothing Then
                dbDataReader.Dispose()
            End If
        End Try

        Return blnRtn
    End Function

    ''' <summary>
    ''' Works on a connection the caller opened and still owns, so it neither connects nor
    ''' disconnects. Failures are logged and then rethrown for the caller to handle.
    ''' </summary>
    Private Function Data_Set(ByVal db As OdbcDbIf) As Boolean
        Dim dbDataReader As System.Data.Odbc.OdbcDataReader = Nothing
        Dim strSQLCmd As String = ""
        Dim blnRtn As Boolean = False
        ' The method's own name goes into the error log entry to show where the failure occurred.
        Dim strMsg As String = System.Reflection.MethodBase.GetCurrentMethod.Name

        strSQLCmd = Sql_Select_Set()

        Try
            dbDataReader = db.ExecuteSql2(strSQLCmd, -1)

            If dbDataReader.HasRows Then
                dbDataReader.Read()
                Gamen_Set(dbDataReader)
            End If

            ' The reader is closed before returning so the shared connection can take its next
            ' command.
            dbDataReader.Dispose()

            Return True

        Catch ex As Exception
            ' On error the reader may never have been created, so it is disposed only when
            ' present.
            If dbDataReader IsNot Nothing Then dbDataReader.Dispose()

            Dim ipaddress As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim browser As String = Request.Browser.Browser & Request.Browser.Version

            ' The log line records the client IP, the browser name and version, the user id, the
            ' screen name, the method name, and the exception source and message.
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, ipaddress, browser, guserid, "F_02画面2", strMsg, ex.Source, ex.Message))

            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' Uses the caller's connection, like the other overload. It returns True only when the update
    ''' changed at least one row, and throws in every other case.
    ''' </summary>
    Private Function Data_Update(ByVal db As OdbcDbIf) As Boolean
        Dim strSQLCmd As String = ""
        Dim blnRtn As Boolean = False
        Dim strMsg As String = System.Reflection.MethodBase.GetCurrentMethod.Name

        Dim dtToday As Date = System.DateTime.Now
        ' A 19-character timestamp followed by the milliseconds, with no zero-padding. Cutting it
        ' to 20 characters keeps just the first millisecond digit: 457 ms adds "4", and 7 ms adds
        ' "7". At least one digit always follows, so Substring never runs past the end.
        gupdchk(0) = dtToday.ToString("yyyy/MM/dd HH:mm:ss") & dtToday.Millisecond
        gupdchk(0) = gupdchk(0).Substring(0, 20)

        Try
            strSQLCmd = Sql_Update_Set_01()
            ' The SQL comes from Sql_Update_Set_01 and is built after gupdchk(0) has its new
            ' stamp. A count of zero changed rows is reported as another user having handled the
            ' record, and the user is told to return to the menu.
            If db.ExecuteSql5(strSQLCmd, -1) = 0 Then
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            End If

            ' The session copy changes only after the update succeeds. A failed update leaves the
            ' session's UpdChk array as it was.
            gupdchk(1) = gupdchk(0)
            Session("UpdChk") = gupdchk

            Return True

        Catch ex As Exception

            Dim ipaddress As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim browser As String = Request.Browser.Browser & Request.Browser.Version

            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, ipaddress, browser, guserid, "F_02画面2", strMsg, ex.Source, ex.Message))

            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' Builds the SELECT for a single FC_02 row. Every column is aliased with a tb1_ prefix, the
    ''' names the reader is read by, and UPDCHK is included among the FC2_ values.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        Dim strSQL As String = ""

        strSQL = "select "
        strSQL = strSQL & " tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.DIV as tb1_DIV"
        strSQL = strSQL & ",tb1.FC2_020 as tb1_FC2_020"
        strSQL = strSQL & ",tb1.FC2_030 as tb1_FC2_030"
        strSQL = strSQL & ",tb1.FC2_040 as tb1_FC2_040"
        strSQL = strSQL & ",tb1.FC2_050 as tb1_FC2_050"
        strSQL = strSQL & ",tb1.FC2_060 as tb1_FC2_060"
        strSQL = strSQL & ",tb1.FC2_070 as tb1_FC2_070"
        strSQL = strSQL & ",tb1.FC2_080 as tb1_FC2_080"
        strSQL = strSQL & ",tb1.FC2_090 as tb1_FC2_090"
        strSQL = strSQL & ",tb1.区分 as tb1_区分"
        strSQL = strSQL & ",tb1.FC2_091 as tb1_FC2_091"
        strSQL = strSQL & ",tb1.FC2_081 as tb1_FC2_081"
        strSQL = strSQL & ",tb1.FC2_071 as tb1_FC2_071"
        strSQL = strSQL & ",tb1.FC2_061 as tb1_FC2_061"
        strSQL = strSQL & ",tb1.FC2_051 as tb1_FC2_051"
        strSQL = strSQL & ",tb1.FC2_011 as tb1_FC2_011"
        strSQL = strSQL & ",tb1.FC2_021 as tb1_FC2_021"
        strSQL = strSQL & ",tb1.FC2_031 as tb1_FC2_031"
        strSQL = strSQL & ",tb1.FC2_041 as tb1_FC2_041"
        strSQL = strSQL & ",tb1.FC2_092 as tb1_FC2_092"
        strSQL = strSQL & ",tb1.FC2_082 as tb1_FC2_082"
        strSQL = strSQL & ",tb1.FC2_072 as tb1_FC2_072"
        strSQL = strSQL & ",tb1.FC2_062 as tb1_FC2_062"
        strSQL = strSQL & ",tb1.FC2_052 as tb1_FC2_052"
        strSQL = strSQL & ",tb1.FC2_042 as tb1_FC2_042"
        strSQL = strSQL & ",tb1.FC2_032 as tb1_FC2_032"
        strSQL = strSQL & ",tb1.FC2_022 as tb1_FC2_022"
        strSQL = strSQL & ",tb1.FC2_012 as tb1_FC2_012"
        strSQL = strSQL & ",tb1.FC2_013 as tb1_FC2_013"
        strSQL = strSQL & ",tb1.FC2_023 as tb1_FC2_023"
        strSQL = strSQL & ",tb1.FC2_033 as tb1_FC2_033"
        strSQL = strSQL & ",tb1.FC2_043 as tb1_FC2_043"
        strSQL = strSQL & ",tb1.FC2_053 as tb1_FC2_053"
        strSQL = strSQL & ",tb1.FC2_063 as tb1_FC2_063"
        strSQL = strSQL & ",tb1.FC2_073 as tb1_FC2_073"
        strSQL = strSQL & ",tb1.FC2_083 as tb1_FC2_083"
        strSQL = strSQL & ",tb1.FC2_093 as tb1_FC2_093"
        strSQL = strSQL & ",tb1.FC2_094 as tb1_FC2_094"
        strSQL = strSQL & ",tb1.FC2_084 as tb1_FC2_084"
        strSQL = strSQL & ",tb1.FC2_074 as tb1_FC2_074"
        strSQL = strSQL & ",tb1.FC2_064 as tb1_FC2_064"
        strSQL = strSQL & ",tb1.FC2_054 as tb1_FC2_054"
        strSQL = strSQL & ",tb1.FC2_044 as tb1_FC2_044"
        strSQL = strSQL & ",tb1.FC2_034 as tb1_FC2_034"
        strSQL = strSQL & ",tb1.FC2_024 as tb1_FC2_024"
        strSQL = strSQL & ",tb1.FC2_018 as tb1_FC2_018"
        strSQL = strSQL & ",tb1.FC2_028 as tb1_FC2_028"
        strSQL = strSQL & ",tb1.FC2_038 as tb1_FC2_038"
        strSQL = strSQL & ",tb1.FC2_048 as tb1_FC2_048"
        strSQL = strSQL & ",tb1.FC2_058 as tb1_FC2_058"
        strSQL = strSQL & ",tb1.FC2_068 as tb1_FC2_068"
        strSQL = strSQL & ",tb1.FC2_078 as tb1_FC2_078"
        strSQL = strSQL & ",tb1.FC2_088 as tb1_FC2_088"
        strSQL = strSQL & ",tb1.FC2_098 as tb1_FC2_098"
        strSQL = strSQL & ",tb1.FC2_016 as tb1_FC2_016"
        strSQL = strSQL & ",tb1.FC2_026 as tb1_FC2_026"
        strSQL = strSQL & ",tb1.FC2_036 as tb1_FC2_036"
        strSQL = strSQL & ",tb1.FC2_046 as tb1_FC2_046"
        strSQL = strSQL & ",tb1.FC2_056 as tb1_FC2_056"
        strSQL = strSQL & ",tb1.FC2_066 as tb1_FC2_066"
        strSQL = strSQL & ",tb1.FC2_076 as tb1_FC2_076"
        strSQL = strSQL & ",tb1.FC2_086 as tb1_FC2_086"
        strSQL = strSQL & ",tb1.FC2_096 as tb1_FC2_096"
        strSQL = strSQL & ",tb1.FC2_015 as tb1_FC2_015"
        strSQL = strSQL & ",tb1.FC2_025 as tb1_FC2_025"
        strSQL = strSQL & ",tb1.FC2_035 as tb1_FC2_035"
        strSQL = strSQL & ",tb1.FC2_045 as tb1_FC2_045"
        strSQL = strSQL & ",tb1.FC2_055 as tb1_FC2_055"
        strSQL = strSQL & ",tb1.FC2_065 as tb1_FC2_065"
        strSQL = strSQL & ",tb1.FC2_085 as tb1_FC2_085"
        strSQL = strSQL & ",tb1.FC2_095 as tb1_FC2_095"
        strSQL = strSQL & ",tb1.FC2_019 as tb1_FC2_019"
        strSQL = strSQL & ",tb1.FC2_029 as tb1_FC2_029"
        strSQL = strSQL & ",tb1.FC2_039 as tb1_FC2_039"
        strSQL = strSQL & ",tb1.FC2_049 as tb1_FC2_049"
        strSQL = strSQL & ",tb1.FC2_059 as tb1_FC2_059"
        strSQL = strSQL & ",tb1.FC2_069 as tb1_FC2_069"
        strSQL = strSQL & ",tb1.FC2_079 as tb1_FC2_079"
        strSQL = strSQL & ",tb1.FC2_089 as tb1_FC2_089"
        strSQL = strSQL & ",tb1.FC2_099 as tb1_FC2_099"
        strSQL = strSQL & ",tb1.FC2_075 as tb1_FC2_075"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.FC2_014 as tb1_FC2_014"
        strSQL = strSQL & ",tb1.FC2_101 as tb1_FC2_101"
        strSQL = strSQL & ",tb1.FC2_102 as tb1_FC2_102"
        strSQL = strSQL & ",tb1.FC2_103 as tb1_FC2_103"
        strSQL = strSQL & ",tb1.FC2_109 as tb1_FC2_109"
        strSQL = strSQL & ",tb1.FC2_108 as tb1_FC2_108"
        strSQL = strSQL & ",tb1.FC2_104 as tb1_FC2_104"
        strSQL = strSQL & ",tb1.FC2_105 as tb1_FC2_105"
        strSQL = strSQL & ",tb1.FC2_106 as tb1_FC2_106"
        strSQL = strSQL & ",tb1.UPDCHK as tb1_UPDCHK"
        strSQL = strSQL & " from FC_02 as tb1"
        ' TCD, HCD, 区分 and DIV are added as bare numbers. gﾈﾝｹﾞﾂ is added in quotes, using the
        ' text form that Visual Basic gives a Date when it is concatenated.
        strSQL = strSQL & "  where tb1.TCD = " & " " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " " & " and  tb1.HCD = " & " " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " " & " and  tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "' " & " and  tb1.区分 =  " & gikbn1 & " And tb1.DIV = " & gdiv
        strSQL = strSQL & ";"

        Return strSQL

    End Function

End Class
End Namespace
