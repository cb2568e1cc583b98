Option Explicit On

Imports System.Data
Imports System.Web
Imports System.Data.Odbc
Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace KLTAN13
Partial Public Class F_01画面2
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs on every request, and each time it copies the session parameters into the page fields.
    ''' Labels, focus handling, the data load and the locks are set up only on the first,
    ''' non-postback load. After that the controls carry their state through view state and the
    ''' posted form.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' A missing Param entry is treated as a timed-out session, and the user is sent to the
        ' login page with mode=timeout.
        If Session.Item("Param") Is Nothing Then
            ' Redirect with a single argument ends the response, so the copies from pm below do
            ' not run when there is no session data.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            ' The session entry must hold a ClsCommon.Param_Struct, or CType throws
            ' InvalidCastException.
            pm = CType(Session.Item("Param"), ClsCommon.Param_Struct)
        End If

        ' These fields are refreshed from the session on postbacks too. Event handlers that run
        ' after Load, and the SQL built from gdiv, gikbn1 and the key codes, therefore use the
        ' current values.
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

        ' The key joins the year (4 characters), the processing year and month (6), the prefecture
        ' padded to 2, the insurer padded to 3 and the screen padded to 2, 17 characters in all.
        ' For example, prefecture 5, insurer 12 and screen 3 end the key with "0501203". A code
        ' wider than its pad, such as insurer 1000, makes the key longer.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")
        ' Restoring the array lets Data_Update, on a later postback, work from the stamp that
        ' Gamen_Set stored when the row was shown.
        If Not Session("UpdChk") Is Nothing Then
            gupdchk = CType(Session("UpdChk"), String())
        End If

        If Page.IsPostBack = False Then
            'Visible
            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"
            ﾈﾝﾄﾞ.Visible = False
            ﾈﾝｹﾞﾂ.Visible = False
            ' DIV, 区分 and 診療月 are hidden but still filled, so their Text stays available on the
            ' server. 年月 shows 診療月's text in its place.
            DIV.ReadOnly = True
            DIV.Visible = False
            区分.Visible = False
            診療月.ReadOnly = True
            診療月.Visible = False
            計算.Visible = False

            'ReadOnly
            FC1_014.ReadOnly = True
            ' FC1_014 and the eight FC1_10x fields are locked on every first load, whatever gikbn1
            ' and gdiv are. ReadOnlySet adds its own locks only when gikbn1 is 0.
            FC1_101.ReadOnly = True
            FC1_102.ReadOnly = True
            FC1_103.ReadOnly = True
            FC1_109.ReadOnly = True
            FC1_108.ReadOnly = True
            FC1_104.ReadOnly = True
            FC1_105.ReadOnly = True
            FC1_106.ReadOnly = True

            'フォーカス時に全選択
            表題区分.Attributes.Add("onfocus", "this.select();")
            ' Selecting the whole value on focus makes typing replace it. The attributes are added
            ' only on the first load because WebControl attributes are kept in view state across
            ' postbacks.
            DIV.Attributes.Add("onfocus", "this.select();")
            診療月.Attributes.Add("onfocus", "this.select();")
            FC1_011.Attributes.Add("onfocus", "this.select();")
            FC1_012.Attributes.Add("onfocus", "this.select();")
            FC1_013.Attributes.Add("onfocus", "this.select();")
            FC1_019.Attributes.Add("onfocus", "this.select();")
            FC1_018.Attributes.Add("onfocus", "this.select();")
            FC1_014.Attributes.Add("onfocus", "this.select();")
            FC1_015.Attributes.Add("onfocus", "this.select();")
            FC1_016.Attributes.Add("onfocus", "this.select();")
            FC1_020.Attributes.Add("onfocus", "this.select();")
            FC1_021.Attributes.Add("onfocus", "this.select();")
            FC1_022.Attributes.Add("onfocus", "this.select();")
            FC1_023.Attributes.Add("onfocus", "this.select();")
            FC1_029.Attributes.Add("onfocus", "this.select();")
            FC1_028.Attributes.Add("onfocus", "this.select();")
            FC1_024.Attributes.Add("onfocus", "this.select();")
            FC1_025.Attributes.Add("onfocus", "this.select();")
            FC1_026.Attributes.Add("onfocus", "this.select();")
            FC1_030.Attributes.Add("onfocus", "this.select();")
            FC1_031.Attributes.Add("onfocus", "this.select();")
            FC1_032.Attributes.Add("onfocus", "this.select();")
            FC1_033.Attributes.Add("onfocus", "this.select();")
            FC1_039.Attributes.Add("onfocus", "this.select();")
            FC1_038.Attributes.Add("onfocus", "this.select();")
            FC1_034.Attributes.Add("onfocus", "this.select();")
            FC1_035.Attributes.Add("onfocus", "this.select();")
            FC1_036.Attributes.Add("onfocus", "this.select();")
            FC1_040.Attributes.Add("onfocus", "this.select();")
            FC1_041.Attributes.Add("onfocus", "this.select();")
            FC1_042.Attributes.Add("onfocus", "this.select();")
            FC1_043.Attributes.Add("onfocus", "this.select();")
            FC1_049.Attributes.Add("onfocus", "this.select();")
            FC1_048.Attributes.Add("onfocus", "this.select();")
            FC1_044.Attributes.Add("onfocus", "this.select();")
            FC1_045.Attributes.Add("onfocus", "this.select();")
            FC1_046.Attributes.Add("onfocus", "this.select();")
            FC1_050.Attributes.Add("onfocus", "this.select();")
            FC1_051.Attributes.Add("onfocus", "this.select();")
            FC1_052.Attributes.Add("onfocus", "this.select();")
            FC1_053.Attributes.Add("onfocus", "this.select();")
            FC1_059.Attributes.Add("onfocus", "this.select();")
            FC1_058.Attributes.Add("onfocus", "this.select();")
            FC1_054.Attributes.Add("onfocus", "this.select();")
            FC1_055.Attributes.Add("onfocus", "this.select();")
            FC1_056.Attributes.Add("onfocus", "this.select();")
            FC1_060.Attributes.Add("onfocus", "this.select();")
            FC1_061.Attributes.Add("onfocus", "this.select();")
            FC1_062.Attributes.Add("onfocus", "this.select();")
            FC1_063.Attributes.Add("onfocus", "this.select();")
            FC1_069.Attributes.Add("onfocus", "this.select();")
            FC1_068.Attributes.Add("onfocus", "this.select();")
            FC1_064.Attributes.Add("onfocus", "this.select();")
            FC1_065.Attributes.Add("onfocus", "this.select();")
            FC1_066.Attributes.Add("onfocus", "this.select();")
            FC1_070.Attributes.Add("onfocus", "this.select();")
            FC1_071.Attributes.Add("onfocus", "this.select();")
            FC1_072.Attributes.Add("onfocus", "this.select();")
            FC1_073.Attributes.Add("onfocus", "this.select();")
            FC1_079.Attributes.Add("onfocus", "this.select();")
            FC1_078.Attributes.Add("onfocus", "this.select();")
            FC1_074.Attributes.Add("onfocus", "this.select();")
            FC1_075.Attributes.Add("onfocus", "this.select();")
            FC1_076.Attributes.Add("onfocus", "this.select();")
            FC1_080.Attributes.Add("onfocus", "this.select();")
            FC1_081.Attributes.Add("onfocus", "this.select();")
            FC1_082.Attributes.Add("onfocus", "this.select();")
            FC1_083.Attributes.Add("onfocus", "this.select();")
            FC1_089.Attributes.Add("onfocus", "this.select();")
            FC1_088.Attributes.Add("onfocus", "this.select();")
            FC1_084.Attributes.Add("onfocus", "this.select();")
            FC1_085.Attributes.Add("onfocus", "this.select();")
            FC1_086.Attributes.Add("onfocus", "this.select();")
            FC1_090.Attributes.Add("onfocus", "this.select();")
            FC1_091.Attributes.Add("onfocus", "this.select();")
            FC1_092.Attributes.Add("onfocus", "this.select();")
            FC1_093.Attributes.Add("onfocus", "this.select();")
            FC1_099.Attributes.Add("onfocus", "this.select();")
            FC1_098.Attributes.Add("onfocus", "this.select();")
            FC1_094.Attributes.Add("onfocus", "this.select();")
            FC1_095.Attributes.Add("onfocus", "this.select();")
            FC1_096.Attributes.Add("onfocus", "this.select();")
            FC1_101.Attributes.Add("onfocus", "this.select();")
            FC1_102.Attributes.Add("onfocus", "this.select();")
            FC1_103.Attributes.Add("onfocus", "this.select();")
            FC1_109.Attributes.Add("onfocus", "this.select();")
            FC1_108.Attributes.Add("onfocus", "this.select();")
            FC1_104.Attributes.Add("onfocus", "this.select();")
            FC1_105.Attributes.Add("onfocus", "this.select();")
            FC1_106.Attributes.Add("onfocus", "this.select();")

            ' VB's And binds tighter than Or, so the test reads as 1 to 299, or 999, or 0. Those
            ' insurer numbers take the service month three months before gﾈﾝｹﾞﾂ, and all others
            ' two months. For example, a processing month of June gives "3月診療分" for insurer 12 and
            ' "4月診療分" for insurer 300.
            If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 _
                    Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Then '保険者番号が国保、老健、後期、公費単独の場合
                診療月.Text = gﾈﾝｹﾞﾂ.AddMonths(-3).ToString("M月") & "診療分"
            Else '社保の場合
                診療月.Text = gﾈﾝｹﾞﾂ.AddMonths(-2).ToString("M月") & "診療分"
            End If
            年月.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度　：　" & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & gﾈﾝｹﾞﾂ.ToString("M月") & "（" & 診療月.Text & "）"
            区分.Text = ""
            区分名.Text = cm.区分名表示1(gikbn1)

            '表題区分設定
            表題区分.Text = (If(gdiv < 5, "Ｆ表（本人）・診療報酬等・調整表（１）", "Ｆ表（本人）・診療報酬等・調整表（２）"))

            '-----------------------------------------------------------------------------------------
            '明細表題区分　1:医科・入院、2:医科・入院外、3:歯科・入院、4:歯科・入院外、5:調剤
            '            6:訪問看護、7:医科・食事療養費、8:歯科・食事療養費
            '-----------------------------------------------------------------------------------------
            明細表題区分.Text = (If(gdiv = 1, "１．医科・入院",
                                    If(gdiv = 2, "２．医科・入院外",
                                       If(gdiv = 3, "３．歯科・入院",
                                          If(gdiv = 4, "４．歯科・入院外",
                                             If(gdiv = 5, "５．調剤",
                                                If(gdiv = 6, "６．訪問看護",
                                                   If(gdiv = 7, "７．医科・食事療養費", "８．歯科・食事療養費"))))))))

            '画面上の都道府県名、保険者名の表示
            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            ' TCD.Text and HCD.Text must be set before these lookups, because the conditions are
            ' built from their padded text. For example, prefecture 5 gives "TCD = 05".
            TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text & " And HCD = " & HCD.Text, "")

            ' The overload without arguments opens and closes its own connection. If no row
            ' matches, Gamen_Set is skipped, so the controls keep their markup text and this load
            ' does not refresh the UpdChk session entry.
            Data_Set()

            ' ReadOnlySet must run after Data_Set and before the focus loop, because the loop
            ' picks a box by the Visible and ReadOnly values that ReadOnlySet leaves.
            ReadOnlySet()
            ' Only the children of the page's top-level controls are searched. Exit For leaves
            ' just the inner loop, so a later container can call Focus again. The page keeps only
            ' the last Focus call, so the last match wins.
            For Each c As Object In Me.Page.Controls
                For Each d As Object In c.Controls
                    ' The type is compared by its full name, so a control derived from TextBox
                    ' does not match.
                    If d.GetType.ToString = "System.Web.UI.WebControls.TextBox" Then
                        ' d is Object, so Visible and ReadOnly are read late-bound. That is why
                        ' the type test must come first: many other controls have no ReadOnly
                        ' member.
                        If d.Visible = True And d.ReadOnly = False Then
                            d.Focus()
                            Exit For
                        End If
                    End If
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Loads the screen's row on its own "kokuho" connection. An error is shown with JMsgBox and
    ''' the function returns False, while a query that finds no row still returns True.
    ''' </summary>
    Private Function Data_Set() As Boolean
        Dim targetReader As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim db As OdbcDbIf = New OdbcDbIf
        Data_Set = False

        '全体SQL
        strSQL = Sql_Select_Set()

        Try
            db.Connect("kokuho")
            targetReader = db.ExecuteSql2(strSQL, -1)
            ' Only the first row is shown, even if the key matches several.
            If targetReader.HasRows = True Then
                targetReader.Read()
                Call Gamen_Set(targetReader)
            End If
            ' Returning inside Try still runs the Finally block, so the connection is closed on
            ' every path.
            Return True
        Catch ex As Exception
            JMsgBox("Data_Set", ex.Message)
            Exit Function
        Finally
            ' Disconnect runs before the reader is disposed. targetReader is still Nothing when
            ' the failure came before ExecuteSql2 returned, which is why it is checked.
            db.Disconnect()
            If Not targetReader Is Nothing Then
                targetReader.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Works on a connection the caller opened and leaves it open. An error is logged with the
    ''' host, browser, user and method name and then rethrown, so the caller decides what the user
    ''' sees.
    ''' </summary>
    Private Function Data_Set(ByVal db As OdbcDbIf) As Boolean
        Dim targetReader As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim msg As String
        Data_Set = False
        ' GetCurrentMethod gives this method's name, Data_Set, for the log line.
        Dim thismethod As System.Reflection.MethodBase = System.Reflection.MethodBase.GetCurrentMethod

        '全体SQL
        strSQL = Sql_Select_Set()

        Try
            targetReader = db.ExecuteSql2(strSQL, -1)
            If targetReader.HasRows = True Then
                targetReader.Read()
                Call Gamen_Set(targetReader)
            End If
            ' The reader is disposed here on success and again in the Catch, since this Try has no
            ' Finally.
            targetReader.Dispose()
            Return True
        Catch ex As Exception
            If targetReader IsNot Nothing Then targetReader.Dispose()
            Dim Host = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim browser = Request.Browser.Browser + Request.Browser.Version
            msg = String.Format(cm.ErrorLogMessageFormat, Host, browser, guserid, "F_01画面2", thismethod.Name, ex.Source, ex.Message)
            cm.LogWrite(msg)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Writes the screen back with a new change stamp, on a connection the caller owns. If the
    ''' update changes no row, the result becomes an error telling the user that another user has
    ''' processed the record, and that error is logged and rethrown.
    ''' </summary>
    Private Function Data_Update(ByVal db As OdbcDbIf) As Boolean
        Dim strSQL As String = ""
        Dim msg As String
        Dim rtn As Integer
        Data_Update = False
        Dim thismethod As System.Reflection.MethodBase = System.Reflection.MethodBase.GetCurrentMethod
        Dim dtNow As Date = System.DateTime.Now

        ' The stamp is the 19-character date and time plus the millisecond digits, which always
        ' makes at least 20 characters. Cutting to 20 keeps only the first millisecond digit, so 7
        ' ms adds "7" and 456 ms adds "4".
        gupdchk(0) = dtNow.ToString("yyyy/MM/dd HH:mm:ss") & CStr(dtNow.Millisecond)
        gupdchk(0) = gupdchk(0).Substring(0, 20)

        Try
            strSQL = Sql_Update_Set_01()
            ' Sql_Update_Set_01 builds the statement. A result of 0 is taken to mean no row was
            ' updated, the case raised just below.
            rtn = db.ExecuteSql5(strSQL, -1)
            If rtn = 0 Then
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            End If
            ' Element 1 takes the new stamp only once the update has changed a row. The array then
            ' goes back to session, so the next save in this visit starts from that stamp.
            gupdchk(1) = gupdchk(0)
            Session("UpdChk") = gupdchk
            Return True
        Catch ex As Exception
            Dim Host = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim browser = Request.Browser.Browser + Request.Browser.Version
            msg = String.Format(cm.ErrorLogMessageFormat, Host, browser, guserid, "F_01画面2", thismethod.Name, ex.Source, ex.Message)
            cm.LogWrite(msg)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Builds the select for the FC_01 row of this screen, matched on prefecture TCD, insurer HCD,
    ''' month TUKI, change type 区分 and screen DIV. Each column gets a tb1_ alias, which is the name
    ''' Gamen_Set looks up.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        Dim strsql As String = ""

        strsql = "select "
        ' Columns are fetched by alias, not by position, so the order of this list does not
        ' matter.
        strsql &= " tb1.NENDO as tb1_NENDO"
        strsql &= ",tb1.DIV as tb1_DIV"
        strsql &= ",tb1.FC1_020 as tb1_FC1_020"
        strsql &= ",tb1.FC1_030 as tb1_FC1_030"
        strsql &= ",tb1.FC1_040 as tb1_FC1_040"
        strsql &= ",tb1.FC1_050 as tb1_FC1_050"
        strsql &= ",tb1.FC1_060 as tb1_FC1_060"
        strsql &= ",tb1.FC1_070 as tb1_FC1_070"
        strsql &= ",tb1.FC1_080 as tb1_FC1_080"
        strsql &= ",tb1.FC1_090 as tb1_FC1_090"
        strsql &= ",tb1.区分 as tb1_区分"
        strsql &= ",tb1.FC1_091 as tb1_FC1_091"
        strsql &= ",tb1.FC1_081 as tb1_FC1_081"
        strsql &= ",tb1.FC1_071 as tb1_FC1_071"
        strsql &= ",tb1.FC1_061 as tb1_FC1_061"
        strsql &= ",tb1.FC1_051 as tb1_FC1_051"
        strsql &= ",tb1.FC1_011 as tb1_FC1_011"
        strsql &= ",tb1.FC1_021 as tb1_FC1_021"
        strsql &= ",tb1.FC1_031 as tb1_FC1_031"
        strsql &= ",tb1.FC1_041 as tb1_FC1_041"
        strsql &= ",tb1.FC1_092 as tb1_FC1_092"
        strsql &= ",tb1.FC1_082 as tb1_FC1_082"
        strsql &= ",tb1.FC1_072 as tb1_FC1_072"
        strsql &= ",tb1.FC1_062 as tb1_FC1_062"
        strsql &= ",tb1.FC1_052 as tb1_FC1_052"
        strsql &= ",tb1.FC1_042 as tb1_FC1_042"
        strsql &= ",tb1.FC1_032 as tb1_FC1_032"
        strsql &= ",tb1.FC1_022 as tb1_FC1_022"
        strsql &= ",tb1.FC1_012 as tb1_FC1_012"
        strsql &= ",tb1.FC1_013 as tb1_FC1_013"
        strsql &= ",tb1.FC1_023 as tb1_FC1_023"
        strsql &= ",tb1.FC1_033 as tb1_FC1_033"
        strsql &= ",tb1.FC1_043 as tb1_FC1_043"
        strsql &= ",tb1.FC1_053 as tb1_FC1_053"
        strsql &= ",tb1.FC1_063 as tb1_FC1_063"
        strsql &= ",tb1.FC1_073 as tb1_FC1_073"
        strsql &= ",tb1.FC1_083 as tb1_FC1_083"
        strsql &= ",tb1.FC1_093 as tb1_FC1_093"
        strsql &= ",tb1.FC1_094 as tb1_FC1_094"
        strsql &= ",tb1.FC1_084 as tb1_FC1_084"
        strsql &= ",tb1.FC1_074 as tb1_FC1_074"
        strsql &= ",tb1.FC1_064 as tb1_FC1_064"
        strsql &= ",tb1.FC1_054 as tb1_FC1_054"
        strsql &= ",tb1.FC1_044 as tb1_FC1_044"
        strsql &= ",tb1.FC1_034 as tb1_FC1_034"
        strsql &= ",tb1.FC1_024 as tb1_FC1_024"
        strsql &= ",tb1.FC1_018 as tb1_FC1_018"
        strsql &= ",tb1.FC1_028 as tb1_FC1_028"
        strsql &= ",tb1.FC1_038 as tb1_FC1_038"
        strsql &= ",tb1.FC1_048 as tb1_FC1_048"
        strsql &= ",tb1.FC1_058 as tb1_FC1_058"
        strsql &= ",tb1.FC1_068 as tb1_FC1_068"
        strsql &= ",tb1.FC1_078 as tb1_FC1_078"
        strsql &= ",tb1.FC1_088 as tb1_FC1_088"
        strsql &= ",tb1.FC1_098 as tb1_FC1_098"
        strsql &= ",tb1.FC1_016 as tb1_FC1_016"
        strsql &= ",tb1.FC1_026 as tb1_FC1_026"
        strsql &= ",tb1.FC1_036 as tb1_FC1_036"
        strsql &= ",tb1.FC1_046 as tb1_FC1_046"
        strsql &= ",tb1.FC1_056 as tb1_FC1_056"
        strsql &= ",tb1.FC1_066 as tb1_FC1_066"
        strsql &= ",tb1.FC1_076 as tb1_FC1_076"
        strsql &= ",tb1.FC1_086 as tb1_FC1_086"
        strsql &= ",tb1.FC1_096 as tb1_FC1_096"
        strsql &= ",tb1.FC1_015 as tb1_FC1_015"
        strsql &= ",tb1.FC1_025 as tb1_FC1_025"
        strsql &= ",tb1.FC1_035 as tb1_FC1_035"
        strsql &= ",tb1.FC1_045 as tb1_FC1_045"
        strsql &= ",tb1.FC1_055 as tb1_FC1_055"
        strsql &= ",tb1.FC1_065 as tb1_FC1_065"
        strsql &= ",tb1.FC1_075 as tb1_FC1_075"
        strsql &= ",tb1.FC1_085 as tb1_FC1_085"
        strsql &= ",tb1.FC1_095 as tb1_FC1_095"
        strsql &= ",tb1.FC1_019 as tb1_FC1_019"
        strsql &= ",tb1.FC1_029 as tb1_FC1_029"
        strsql &= ",tb1.FC1_039 as tb1_FC1_039"
        strsql &= ",tb1.FC1_049 as tb1_FC1_049"
        strsql &= ",tb1.FC1_059 as tb1_FC1_059"
        strsql &= ",tb1.FC1_069 as tb1_FC1_069"
        strsql &= ",tb1.FC1_079 as tb1_FC1_079"
        strsql &= ",tb1.FC1_089 as tb1_FC1_089"
        strsql &= ",tb1.FC1_099 as tb1_FC1_099"
        strsql &= ",tb1.TCD as tb1_TCD"
        strsql &= ",tb1.HCD as tb1_HCD"
        strsql &= ",tb1.FC1_014 as tb1_FC1_014"
        strsql &= ",tb1.FC1_101 as tb1_FC1_101"
        strsql &= ",tb1.FC1_102 as tb1_FC1_102"
        strsql &= ",tb1.FC1_103 as tb1_FC1_103"
        strsql &= ",tb1.FC1_109 as tb1_FC1_109"
        strsql &= ",tb1.FC1_108 as tb1_FC1_108"
        strsql &= ",tb1.FC1_104 as tb1_FC1_104"
        strsql &= ",tb1.FC1_105 as tb1_FC1_105"
        strsql &= ",tb1.FC1_106 as tb1_FC1_106"
        strsql &= ",tb1.UPDCHK as tb1_UPDCHK"
        strsql &= " from FC_01 as tb1"
        ' TCD, HCD, 区分 and DIV are joined into the text unquoted. gﾈﾝｹﾞﾂ is quoted and joined with
        ' &, so the literal is its default string conversion rather than a set format.
        strsql &= "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString _
            & "  and  tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString _
            & "  and  tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'" _
            & "  and  tb1.区分 =  " & gikbn1 _
            & " And tb1.DIV = " & gdiv
        strsql &= ";"

        ' The result is returned through the function name.
        Sql_Select_Set = strsql
    End Function

End Class
End Namespace
