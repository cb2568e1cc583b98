' Shows one 別表V record as an input screen. Page_Load checks the session and copies the selection
' in the session's Param_Struct into page fields. On first display it prepares the text boxes,
' header labels and master-name lookups, then calls Data_Set, which runs the query from
' Sql_Select_Set and passes the first row to Gamen_Set. Data_Update stamps the time into gupdchk,
' runs the update and stores gupdchk back in Session("UpdChk"), which Page_Load restores on the
' next request. Both query methods read fields that only Page_Load sets, so it must run first.
Imports System.Data.Odbc
Imports System.Math


Namespace KLTAN13
Partial Public Class 別V画面11
    Inherits System.Web.UI.Page

    '### 2021.07.21 福祉事業所番号追加 START
    '### 2021.07.21 福祉事業所番号追加 END

    ''' <summary>
    ''' コード２項目の情報取得
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' セッション チェック
        If Session("Param") Is Nothing Then
            ' Without the session parameters nothing below can build its keys, so the user is sent
            ' to the login page flagged as a timeout; Response.Redirect with only a URL ends the
            ' response, so the rest of the method does not run.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            ' The stored Param_Struct is cast back here and its members are copied into page
            ' fields on every request, postbacks included, because each request gets a new page
            ' instance.
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If

        '### 2021.07.21 福祉事業所番号追加 START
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
        ' The check key joins fixed-width parts: year (4), year and month (6), TCD (2), HCD (3)
        ' and gdiv (2), 17 characters in all; for example TCD 5, HCD 12 and gdiv 1 give the part
        ' "05" & "012" & "01".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")
        ' gupdchk is only replaced when the session holds an array, and Data_Update writes to its
        ' first two slots, so it relies on this restore having happened.
        If Not Session("UpdChk") Is Nothing Then
            gupdchk = DirectCast(Session("UpdChk"), String())
        End If

        ' Control setup, header text and the data load run only on first display; on a postback
        ' the entered values are kept instead of being reloaded from the table.
        If Not IsPostBack Then
            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"

            ﾈﾝﾄﾞ.Visible = False
            ﾈﾝｹﾞﾂ.Visible = False
            診療月.Visible = False
            ' These controls are hidden but stay on the server, so code can still read or set
            ' them.
            TUKI.Visible = False

            ' These six totals can be seen but not typed into, and the focus search at the end
            ' skips them because it only picks boxes that are not read-only.
            V_91A.ReadOnly = True
            V_92A.ReadOnly = True
            V_93A.ReadOnly = True
            V_94A.ReadOnly = True
            V_95A.ReadOnly = True
            V_96A.ReadOnly = True

            項目101.Attributes.Add("onfocus", "this.select();")
            ' Selecting all text on focus lets a typed value replace the old one rather than being
            ' appended to it.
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

            '--------------2020.10 変更（追加）-----START----
            項目106.Attributes.Add("onfocus", "this.select();")
            ' This block covers the V_300 to V_305 fields, which Sql_Select_Set also reads in its
            ' own matching block.
            V_300.Attributes.Add("onfocus", "this.select();")
            V_301.Attributes.Add("onfocus", "this.select();")
            V_302.Attributes.Add("onfocus", "this.select();")
            V_303.Attributes.Add("onfocus", "this.select();")
            V_304.Attributes.Add("onfocus", "this.select();")
            V_305.Attributes.Add("onfocus", "this.select();")
            '--------------2020.10 変更（追加）-----E N D----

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

            ' V_901 to V_903 get the same select-on-focus behaviour as the other input boxes.
            V_901.Attributes.Add("onfocus", "this.select();")
            項目97.Attributes.Add("onfocus", "this.select();")
            項目98.Attributes.Add("onfocus", "this.select();")

            V_902.Attributes.Add("onfocus", "this.select();")
            V_903.Attributes.Add("onfocus", "this.select();")

            V_97A.Attributes.Add("onfocus", "this.select();")
            V_98A.Attributes.Add("onfocus", "this.select();")
            ' WK17 is the last box prepared this way; the header labels below are filled only
            ' after every box has its handler.
            WK17.Attributes.Add("onfocus", "this.select();")

            診療月.Text = gﾈﾝｹﾞﾂ.AddMonths(-3).ToString("M月") & "診療分"
            年月.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度　：　" & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & gﾈﾝｹﾞﾂ.ToString("M月") & "（" & 診療月.Text & "）"
            区分名.Text = cm.区分名表示1(gikbn1)

            ' The codes are zero-padded for display, so prefecture 5 shows as "05" and insurer 12
            ' as "012"; the padded text is also used in the lookup conditions, as in "TCD = 05".
            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            ' The prefecture name comes from 都道府県ﾏｽﾀ using the displayed code, and the insurer
            ' name on the next lookup needs both TCD and HCD.
            TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text & " And HCD = " & HCD.Text, "")

            ' The stored values are loaded only after the header fields are filled; if the load
            ' fails, the error is shown in a message box and the page still renders.
            Data_Set()

            ' Read-only settings are applied after the data is loaded, so the focus search below
            ' sees the final state of each box.
            ReadOnlySet()

            ' Only two levels are searched, the page's direct controls and their children, and
            ' focus goes to a visible TextBox that is not read-only.
            For Each ctl In Page.Controls
                For Each ctl2 In ctl.Controls
                    If ctl2.GetType().ToString() = "System.Web.UI.WebControls.TextBox" AndAlso _
                    (ctl2.Visible = True And _
                    ctl2.ReadOnly = False) Then
                        ctl2.Focus()
                        Exit For
                    End If
                Next
            Next
        End If

    End Sub

    ''' <summary>
    '''他クラスからＳＴＰ取得
    ''' </summary>
    ''' <remarks></remarks>
    Private Function Data_Set() As Boolean
        ' The reader starts as Nothing so the Finally block can tell whether the query ever ran.
        Dim dr As OdbcDataReader = Nothing
        Dim SQLstr As String = ""
        Dim db As New OdbcDbIf
        ' The function returns False unless the whole Try block completes; a query that returns no
        ' rows still counts as success and leaves the screen as it is.
        Data_Set = False

        '       検索項目設定
        SQLstr = Sql_Select_Set()

        Try
            ' This overload opens its own connection to "kokuho" and closes it in Finally, so
            ' callers must not pass a connection to it.
            db.Connect("kokuho")
            '      実行
            dr = db.ExecuteSql2(SQLstr, -1)

            '      データセット
            If dr.HasRows Then
                ' Only the first matching row is read; the WHERE clause of Sql_Select_Set selects
                ' a single key combination.
                dr.Read()
                Gamen_Set(dr)
            End If

            Data_Set = True

        Catch ex As Exception
            ' Errors are shown to the user here instead of being thrown, so the caller sees only
            ' the False result.
            JMsgBox("Data_Set", ex.Message)
        Finally
            ' Disconnecting runs on both success and error, and the reader is disposed only if the
            ' query got as far as creating it.
            db.Disconnect()
            If Not dr Is Nothing Then
                dr.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' This overload works inside a connection the caller owns; it neither connects nor
    ''' disconnects, so it can be used within the caller's wider database work.
    ''' </summary>
    Private Function Data_Set(ByVal db As OdbcDbIf) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim SQLstr As String = ""
        Data_Set = False
        Dim strFunctionName As String
        Dim ipAddress As String
        Dim browserName As String
        ' The method name is taken by reflection so the log entry records which routine failed.
        strFunctionName = System.Reflection.MethodBase.GetCurrentMethod().Name

        '       検索項目設定
        SQLstr = Sql_Select_Set()

        Try
            '      実行
            dr = db.ExecuteSql2(SQLstr, -1)

            '      データセット
            If dr.HasRows Then
                dr.Read()
                Gamen_Set(dr)
            End If
            Data_Set = True

        Catch ex As Exception
            ' The log line joins the client address, browser name and version, user id, screen
            ' name, method name and exception details through the shared message format.
            ipAddress = System.Web.HttpContext.Current.Request.UserHostAddress
            browserName = Request.Browser.Browser + Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, ipAddress, browserName, guserid, "別V画面11", strFunctionName, ex.Source, ex.Message))
            ' The exception is rethrown after logging so the caller can abandon its work; only the
            ' reader is disposed below, and the connection is left to the caller.
            Throw ex
        Finally
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
    End Function
    ''' <summary>
    ''' Add or Update データベース処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Function Data_Update(ByVal db As OdbcDbIf) As Boolean
        ' Data_Update uses the caller's connection and writes a fresh update stamp before running
        ' the statement.
        Dim strSql As String = ""
        Data_Update = False
        Dim strFunctionName As String
        Dim ipAddress As String
        Dim browserName As String
        strFunctionName = System.Reflection.MethodBase.GetCurrentMethod().Name

        Dim Nowtime As DateTime
        Nowtime = Date.Now()
        ' "yyyy/MM/dd HH:mm:ss" is 19 characters, and the milliseconds are appended without
        ' padding, so Substring(0, 20) keeps only their first digit: 45 ms and 450 ms both add
        ' "4", and 7 ms adds "7".
        gupdchk(0) = (Nowtime.ToString("yyyy/MM/dd HH:mm:ss") & Nowtime.Millisecond)
        gupdchk(0) = gupdchk(0).Substring(0, 20)

        Try
            ' The update statement is built only after gupdchk(0) holds the new stamp.
            strSql = Sql_Update_Set_01()
            ' A result of 0 is treated as another user having already processed the row; the
            ' exception message tells the user to go back to the menu, and the Catch below logs it
            ' and rethrows it.
            If db.ExecuteSql5(strSql, -1) = 0 Then
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            End If
            ' After a successful update both slots hold the same stamp, and saving the array to
            ' the session lets the next request's Page_Load restore it.
            gupdchk(1) = gupdchk(0)
            Session("UpdChk") = gupdchk
            Data_Update = True
        Catch ex As Exception
            ' Failures are logged in the same format as Data_Set and then rethrown, so the caller
            ' sees every error, the zero-row case included.
            ipAddress = System.Web.HttpContext.Current.Request.UserHostAddress
            browserName = Request.Browser.Browser + Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, ipAddress, browserName, guserid, "別V画面11", strFunctionName, ex.Source, ex.Message))
            Throw ex
        End Try
    End Function

    ''' <summary>
    '''   Selectｓｑｌ
    ''' </summary>
    ''' <remarks></remarks>
    Private Function Sql_Select_Set() As String
        ' The query reads every stored 別表V value for the current selection, each aliased with a
        ' "tb1_" prefix.
        Dim strSQL As String = ""

        'SQL文作成
        strSQL = "select "
        ' TUKI, NENDO, TCD and HCD are key columns, read along with the values.
        strSQL &= " tb1.TUKI as tb1_TUKI"      '別表Ｖテーブル
        strSQL &= ",tb1.NENDO as tb1_NENDO"      '別表Ｖテーブル
        strSQL &= ",tb1.TCD as tb1_TCD"      '別表Ｖテーブル
        strSQL &= ",tb1.HCD as tb1_HCD"      '別表Ｖテーブル　2021.07.15 追加
        strSQL &= ",tb1.V_1 as tb1_V_1"      '別表Ｖテーブル
        strSQL &= ",tb1.V_3 as tb1_V_3"      '別表Ｖテーブル
        strSQL &= ",tb1.V_4 as tb1_V_4"      '別表Ｖテーブル
        strSQL &= ",tb1.V_5 as tb1_V_5"      '別表Ｖテーブル
        strSQL &= ",tb1.V_111 as tb1_V_111"      '別表Ｖテーブル
        strSQL &= ",tb1.V_6 as tb1_V_6"      '別表Ｖテーブル
        strSQL &= ",tb1.V_12 as tb1_V_12"      '別表Ｖテーブル
        strSQL &= ",tb1.V_14 as tb1_V_14"      '別表Ｖテーブル
        strSQL &= ",tb1.V_15 as tb1_V_15"      '別表Ｖテーブル
        strSQL &= ",tb1.V_16 as tb1_V_16"      '別表Ｖテーブル
        strSQL &= ",tb1.V_113 as tb1_V_113"      '別表Ｖテーブル
        strSQL &= ",tb1.V_17 as tb1_V_17"      '別表Ｖテーブル
        strSQL &= ",tb1.V_23 as tb1_V_23"      '別表Ｖテーブル
        strSQL &= ",tb1.V_25 as tb1_V_25"      '別表Ｖテーブル
        strSQL &= ",tb1.V_26 as tb1_V_26"      '別表Ｖテーブル
        strSQL &= ",tb1.V_27 as tb1_V_27"      '別表Ｖテーブル
        strSQL &= ",tb1.V_115 as tb1_V_115"      '別表Ｖテーブル
        strSQL &= ",tb1.V_28 as tb1_V_28"      '別表Ｖテーブル
        strSQL &= ",tb1.V_34 as tb1_V_34"      '別表Ｖテーブル
        strSQL &= ",tb1.V_36 as tb1_V_36"      '別表Ｖテーブル
        strSQL &= ",tb1.V_37 as tb1_V_37"      '別表Ｖテーブル
        strSQL &= ",tb1.V_38 as tb1_V_38"      '別表Ｖテーブル
        strSQL &= ",tb1.V_117 as tb1_V_117"      '別表Ｖテーブル
        strSQL &= ",tb1.V_39 as tb1_V_39"      '別表Ｖテーブル
        strSQL &= ",tb1.V_45 as tb1_V_45"      '別表Ｖテーブル
        strSQL &= ",tb1.V_47 as tb1_V_47"      '別表Ｖテーブル
        strSQL &= ",tb1.V_48 as tb1_V_48"      '別表Ｖテーブル
        strSQL &= ",tb1.V_49 as tb1_V_49"      '別表Ｖテーブル
        strSQL &= ",tb1.V_119 as tb1_V_119"      '別表Ｖテーブル
        strSQL &= ",tb1.V_50 as tb1_V_50"      '別表Ｖテーブル
        strSQL &= ",tb1.V_56 as tb1_V_56"      '別表Ｖテーブル
        strSQL &= ",tb1.V_58 as tb1_V_58"      '別表Ｖテーブル
        strSQL &= ",tb1.V_59 as tb1_V_59"      '別表Ｖテーブル
        strSQL &= ",tb1.V_60 as tb1_V_60"      '別表Ｖテーブル
        strSQL &= ",tb1.V_121 as tb1_V_121"      '別表Ｖテーブル
        strSQL &= ",tb1.V_61 as tb1_V_61"      '別表Ｖテーブル
        strSQL &= ",tb1.V_67 as tb1_V_67"      '別表Ｖテーブル
        strSQL &= ",tb1.V_69 as tb1_V_69"      '別表Ｖテーブル
        strSQL &= ",tb1.V_70 as tb1_V_70"      '別表Ｖテーブル
        strSQL &= ",tb1.V_71 as tb1_V_71"      '別表Ｖテーブル
        strSQL &= ",tb1.V_123 as tb1_V_123"      '別表Ｖテーブル
        strSQL &= ",tb1.V_72 as tb1_V_72"      '別表Ｖテーブル
        strSQL &= ",tb1.V_51A as tb1_V_51A"      '別表Ｖテーブル
        strSQL &= ",tb1.V_52A as tb1_V_52A"      '別表Ｖテーブル
        strSQL &= ",tb1.V_53A as tb1_V_53A"      '別表Ｖテーブル
        strSQL &= ",tb1.V_54A as tb1_V_54A"      '別表Ｖテーブル
        strSQL &= ",tb1.V_55A as tb1_V_55A"      '別表Ｖテーブル
        strSQL &= ",tb1.V_89 as tb1_V_89"      '別表Ｖテーブル
        strSQL &= ",tb1.V_91 as tb1_V_91"      '別表Ｖテーブル
        strSQL &= ",tb1.V_92 as tb1_V_92"      '別表Ｖテーブル
        strSQL &= ",tb1.V_93 as tb1_V_93"      '別表Ｖテーブル
        strSQL &= ",tb1.V_127 as tb1_V_127"      '別表Ｖテーブル
        strSQL &= ",tb1.V_94 as tb1_V_94"      '別表Ｖテーブル
        strSQL &= ",tb1.V_901 as tb1_V_901"      '別表Ｖテーブル
        strSQL &= ",tb1.V_902 as tb1_V_902"      '別表Ｖテーブル　2020.02 追加
        strSQL &= ",tb1.V_903 as tb1_V_903"      '別表Ｖテーブル　2020.02 追加
        '--------------2020.10 変更（追加）-----START----
        strSQL &= ",tb1.V_300 as tb1_V_300"
        strSQL &= ",tb1.V_301 as tb1_V_301"
        strSQL &= ",tb1.V_302 as tb1_V_302"
        strSQL &= ",tb1.V_303 as tb1_V_303"
        strSQL &= ",tb1.V_304 as tb1_V_304"
        strSQL &= ",tb1.V_305 as tb1_V_305"
        '--------------2020.10 変更（追加）-----E N D----
        strSQL &= ",tb1.V_97A as tb1_V_97A"      '別表Ｖテーブル
        strSQL &= ",tb1.V_98A as tb1_V_98A"      '別表Ｖテーブル
        strSQL &= ",tb1.V_60A as tb1_V_60A"      '別表Ｖテーブル
        strSQL &= ",tb1.V_59A as tb1_V_59A"      '別表Ｖテーブル
        strSQL &= ",tb1.V_58A as tb1_V_58A"      '別表Ｖテーブル
        strSQL &= ",tb1.V_57A as tb1_V_57A"      '別表Ｖテーブル
        strSQL &= ",tb1.V_56A as tb1_V_56A"      '別表Ｖテーブル
        strSQL &= ",tb1.V_900 as tb1_V_900"      '別表Ｖテーブル
        strSQL &= ",tb1.V_91A as tb1_V_91A"      '別表Ｖテーブル
        strSQL &= ",tb1.V_92A as tb1_V_92A"      '別表Ｖテーブル
        strSQL &= ",tb1.V_93A as tb1_V_93A"      '別表Ｖテーブル
        strSQL &= ",tb1.V_94A as tb1_V_94A"      '別表Ｖテーブル
        strSQL &= ",tb1.V_95A as tb1_V_95A"      '別表Ｖテーブル
        strSQL &= ",tb1.V_96A as tb1_V_96A"      '別表Ｖテーブル

        ' UPDCHK is read together with the data.
        strSQL &= ",tb1.UPDCHK as tb1_UPDCHK"

        'FROM
        strSQL &= " from 別表V as tb1"      '別表Ｖテーブル
        'WHERE
        '### 2021.07.15 福祉事業所番号追加 START
        strSQL &= "  where  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & " = tb1.TCD and  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & " = tb1.HCD and   '" & gﾈﾝｹﾞﾂ & "' = tb1.TUKI  and   '" & gﾈﾝﾄﾞ & "' = tb1.NENDO  and  tb1.区分 =  " & gikbn1 & " And tb1.DIV = " & gdiv   '別表Ｖテーブル
        '### 2021.07.15 福祉事業所番号追加 END

        strSQL &= ";"
        ' The WHERE clause matches TCD, HCD, 区分 and DIV as unquoted values and TUKI and NENDO as
        ' quoted text; for example, prefecture 5 becomes "5 = tb1.TCD", so Page_Load must have set
        ' these fields first.
        Return strSQL
    End Function

End Class
End Namespace
