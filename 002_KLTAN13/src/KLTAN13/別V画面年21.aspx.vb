' Shows and edits a single annual record from 別表V年, chosen by the prefecture number, insurer
' number, fiscal year and category carried in the session parameter structure. Page_Load copies
' those parameters into page fields on every request. On the first request only, it sets up the
' controls, looks up the display names, loads the record through Data_Set and puts the cursor in
' the first editable text box. Both Data_Set overloads build their query with Sql_Select_Set and
' hand the first row to Gamen_Set. Data_Update writes a new update-check stamp and stores it in
' session "UpdChk", so the next update is compared against the latest stamp.
Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class 別V画面年21
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs on every request, postbacks included, so the page fields are restored from session
    ''' before any event handler uses them.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If IsNothing(Session("Param")) Then
            ' Without a parameter structure the user is sent to the login page in timeout mode.
            ' The single-argument Response.Redirect ends the response, so the copies below do not
            ' run against an empty pm.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            ' pm is the only source for the values copied below. Changing a value for this page
            ' means changing the session structure, not these fields.
            pm = CType(Session("Param"), ClsCommon.Param_Struct)   '追加 Session項目から項目を取り出す
        End If
        guserid = pm.guserid                               'ﾕｰｻﾞｰID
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

        ' Builds a fixed-width key from the fiscal year (4 digits), the year and month (6), the
        ' prefecture (padded to 2), the insurer (padded to 3) and the division (padded to 2). For
        ' example, prefecture 7, insurer 5 and division 3 add "07", "005" and "03" after the ten
        ' date digits.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") + gﾈﾝｹﾞﾂ.ToString("yyyyMM") + gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") + gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") + gdiv.ToString("d2")
        ' The session array "UpdChk" holds the update-check stamps. Element 0 is the new stamp and
        ' element 1 is the last stamp written. Data_Update fills and saves this array, so it must
        ' exist before an update runs.
        If Not (Session("UpdChk")) Is Nothing Then
            gupdchk = CType(Session("UpdChk"), String())
        End If
        ' Everything in this block is done once per page visit. Postbacks keep the attributes,
        ' texts and loaded values through view state, so they are not reloaded over the user's
        ' edits.
        If Not IsPostBack Then

            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"
            ' The six V_9xA boxes are display-only. They still receive the select-on-focus script
            ' further down, so clicking them highlights their contents.
            V_91A.ReadOnly = True
            V_92A.ReadOnly = True
            V_93A.ReadOnly = True
            V_94A.ReadOnly = True
            V_95A.ReadOnly = True
            V_96A.ReadOnly = True

            項目101.Attributes.Add("onfocus", "this.select();")
            ' Adding "this.select()" on focus selects the whole value when the box is entered, so
            ' typing replaces it instead of appending to it.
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
            項目118.Attributes.Add("onfocus", "this.select();")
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

            年度.Text = "　" & cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度"
            区分名.Text = cm.区分名表示1(gikbn1)

            ' The prefecture number is padded to two digits for display. The padded text is then
            ' used unquoted in the lookup conditions below, so it must stay numeric.
            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            ' The insurer name is looked up by both the prefecture and insurer numbers, taken from
            ' the padded label texts.
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text & " And HCD = " & HCD.Text, "")
            ' Loads the record with its own connection. If loading fails, the error is shown to
            ' the user and the page still renders, with the form left as the controls were
            ' initialised.
            Data_Set()

            ' Gives focus to the first visible, non-read-only TextBox inside each top-level
            ' control of the page. Only direct children are inspected, so boxes nested deeper are
            ' not considered.
            For Each Frm In Page.Controls
                For Each ctl In Frm.Controls
                    ' The type name is checked first. The late-bound Visible and ReadOnly
                    ' properties are only read on controls already known to be TextBoxes.
                    If ctl.GetType.ToString = "System.Web.UI.WebControls.TextBox" AndAlso (ctl.Visible = True And ctl.ReadOnly = False) Then
                        ctl.Focus()
                        ' This leaves only the inner loop. The outer loop goes on to the next
                        ' top-level container.
                        Exit For
                    End If
                Next

            Next

        End If
    End Sub

    ''' <summary>
    ''' Opens a "kokuho" connection of its own, reads the record and closes the connection in all
    ''' cases. Failures are reported through JMsgBox and come back as False instead of being thrown.
    ''' </summary>
    Private Function Data_Set() As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim sql 　　　As String = ""
        Dim db　　　 　　 As New OdbcDbIf
        Dim r As Boolean = False

        '初期処理
        sql = Sql_Select_Set()

        Try
            '都道府県ﾏｽﾀ・画面項目ﾌｧｲﾙMERGE(LEFT JOIN)読込
            db.Connect("kokuho")
            ' The query returns at most the rows matching the four keys. Only the first row is
            ' used.
            dr = db.ExecuteSql2(sql, -1)

            'データ設定
            If dr.HasRows = True Then
                ' When no row matches, Gamen_Set is skipped and the method still returns True, so
                ' a missing record is not treated as an error.
                dr.Read()
                Gamen_Set(dr)
            End If
            r = True
        Catch ex As Exception
            JMsgBox("Data_Set", ex.Message)
        Finally
            ' The connection is closed in Finally even when the query threw. The reader is
            ' disposed afterwards if it was created.
            db.Disconnect()
            If Not dr Is Nothing Then
                dr.Dispose()
            End If
        End Try
        Return r
    End Function

    ''' <summary>
    ''' Runs on a connection owned by the caller and never closes it. The caller can therefore
    ''' combine it with Data_Update on the same connection and must disconnect itself.
    ''' </summary>
    Private Function Data_Set(ByVal db As OdbcDbIf) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim sql  As String = ""
        Dim rtn As Boolean = False
        ' The method name is captured for the error log line below.
        Dim MethodName As String = System.Reflection.MethodBase.GetCurrentMethod.Name

        sql = Sql_Select_Set()   '初期処理
        Try
            dr = db.ExecuteSql2(sql, -1)   'データ読込
            If dr.HasRows = True Then  'データ設定
                dr.Read()
                Gamen_Set(dr)
            End If

            rtn = True

        Catch ex As Exception
            ' The client address, browser, user ID, page name and method are written to the log
            ' before the exception is rethrown. The return value is therefore True on success and
            ' otherwise never reached.
            Dim IpAddress As String = Web.HttpContext.Current.Request.UserHostAddress
            Dim Browser As String = Request.Browser.Browser + Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, _
                                      IpAddress,
                                      Browser,
                                      guserid,
                                      "別V画面年21",
                                      MethodName,
                                      ex.Source,
                                      ex.Message))
            Throw ex
        Finally
            If dr IsNot Nothing Then
                dr.Dispose()   'データリーダー破棄
            End If
        End Try
        Return rtn
    End Function
    'データベース更新
    Private Function Data_Update(ByVal db As OdbcDbIf) As Boolean
        ' Returns True only when the update succeeds. Any failure is logged and rethrown,
        ' including the case where no row was updated.
        Dim sql As String = ""
        Dim rtn As Boolean = False
        Dim MethodName As String = System.Reflection.MethodBase.GetCurrentMethod.Name
        Dim dtNow As DateTime = DateTime.Now    'ミリ秒まで取得

        ' The new stamp is "yyyy/MM/dd HH:mm:ss" (19 characters) followed by the milliseconds
        ' without padding.
        gupdchk(0) = dtNow.ToString("yyyy/MM/dd HH:mm:ss") & dtNow.Millisecond
        ' Cutting the stamp to 20 characters keeps one millisecond digit. For example, 457 ms
        ' gives "...:ss457", which becomes "...:ss4", and 5 ms gives "...:ss5". The stamp always
        ' has at least 20 characters, so Substring cannot run past the end.
        gupdchk(0) = gupdchk(0).Substring(0, 20)

        Try
            '画面項目ﾌｧｲﾙのUPDCHKをチェックしてUPDATE
            sql = Sql_Update_Set_01()
            ' A result of zero from ExecuteSql5 is treated as the record having been changed by
            ' another user. The user is told to return to the menu, and the session stamps are
            ' left untouched.
            If db.ExecuteSql5(sql, -1) = 0 Then
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            End If

            ' Only after a successful update is the new stamp copied to element 1 and saved to
            ' session. The next update from this page then matches the value now stored in UPDCHK.
            gupdchk(1) = gupdchk(0)
            Session("UpdChk") = gupdchk

            rtn = True

        Catch ex As Exception
            Dim IpAddress As String = Web.HttpContext.Current.Request.UserHostAddress
            Dim Browser As String = Request.Browser.Browser + Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, _
                                      IpAddress, _
                                      Browser, _
                                      guserid, _
                                      "別V画面年21", _
                                      MethodName, _
                                      ex.Source, _
                                      ex.Message))
            Throw ex
        End Try
        Return rtn
    End Function

    ''' <summary>
    ''' Builds the single-row SELECT used by both Data_Set overloads. Every column gets a "tb1_"
    ''' alias, which Gamen_Set is expected to read by name, so renaming an alias here means changing
    ''' the reader side as well.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        Dim sql As String = ""
        sql = "select "
        ' TUKI, NENDO, TCD and HCD are read back along with the screen values.
        sql = sql & " tb1.TUKI as tb1_TUKI"                             '退避
        sql = sql & ",tb1.NENDO as tb1_NENDO"                           '検索キー
        sql = sql & ",tb1.TCD as tb1_TCD"                               '検索キー
        sql = sql & ",tb1.HCD as tb1_HCD"                               '検索キー
        sql = sql & ",tb1.V_1 as tb1_V_1"
        sql = sql & ",tb1.V_3 as tb1_V_3"
        sql = sql & ",tb1.V_4 as tb1_V_4"
        sql = sql & ",tb1.V_5 as tb1_V_5"
        sql = sql & ",tb1.V_111 as tb1_V_111"
        sql = sql & ",tb1.V_6 as tb1_V_6"
        sql = sql & ",tb1.V_12 as tb1_V_12"
        sql = sql & ",tb1.V_14 as tb1_V_14"
        sql = sql & ",tb1.V_15 as tb1_V_15"
        sql = sql & ",tb1.V_16 as tb1_V_16"
        sql = sql & ",tb1.V_113 as tb1_V_113"
        sql = sql & ",tb1.V_17 as tb1_V_17"
        sql = sql & ",tb1.V_23 as tb1_V_23"
        sql = sql & ",tb1.V_25 as tb1_V_25"
        sql = sql & ",tb1.V_26 as tb1_V_26"
        sql = sql & ",tb1.V_27 as tb1_V_27"
        sql = sql & ",tb1.V_115 as tb1_V_115"
        sql = sql & ",tb1.V_28 as tb1_V_28"
        sql = sql & ",tb1.V_34 as tb1_V_34"
        sql = sql & ",tb1.V_36 as tb1_V_36"
        sql = sql & ",tb1.V_37 as tb1_V_37"
        sql = sql & ",tb1.V_38 as tb1_V_38"
        sql = sql & ",tb1.V_117 as tb1_V_117"
        sql = sql & ",tb1.V_39 as tb1_V_39"
        sql = sql & ",tb1.V_45 as tb1_V_45"
        sql = sql & ",tb1.V_47 as tb1_V_47"
        sql = sql & ",tb1.V_48 as tb1_V_48"
        sql = sql & ",tb1.V_49 as tb1_V_49"
        sql = sql & ",tb1.V_119 as tb1_V_119"
        sql = sql & ",tb1.V_50 as tb1_V_50"
        sql = sql & ",tb1.V_56 as tb1_V_56"
        sql = sql & ",tb1.V_58 as tb1_V_58"
        sql = sql & ",tb1.V_59 as tb1_V_59"
        sql = sql & ",tb1.V_60 as tb1_V_60"
        sql = sql & ",tb1.V_121 as tb1_V_121"
        sql = sql & ",tb1.V_61 as tb1_V_61"
        sql = sql & ",tb1.V_67 as tb1_V_67"
        sql = sql & ",tb1.V_69 as tb1_V_69"
        sql = sql & ",tb1.V_70 as tb1_V_70"
        sql = sql & ",tb1.V_71 as tb1_V_71"
        sql = sql & ",tb1.V_123 as tb1_V_123"
        sql = sql & ",tb1.V_72 as tb1_V_72"
        sql = sql & ",tb1.V_51A as tb1_V_51A"
        sql = sql & ",tb1.V_52A as tb1_V_52A"
        sql = sql & ",tb1.V_53A as tb1_V_53A"
        sql = sql & ",tb1.V_54A as tb1_V_54A"
        sql = sql & ",tb1.V_55A as tb1_V_55A"
        sql = sql & ",tb1.V_89 as tb1_V_89"
        sql = sql & ",tb1.V_91 as tb1_V_91"
        sql = sql & ",tb1.V_92 as tb1_V_92"
        sql = sql & ",tb1.V_93 as tb1_V_93"
        sql = sql & ",tb1.V_127 as tb1_V_127"
        sql = sql & ",tb1.V_94 as tb1_V_94"
        sql = sql & ",tb1.V_901 as tb1_V_901"
        sql = sql & ",tb1.V_902 as tb1_V_902"
        sql = sql & ",tb1.V_903 as tb1_V_903"
        sql = sql & ",tb1.V_300 as tb1_V_300"
        sql = sql & ",tb1.V_301 as tb1_V_301"
        sql = sql & ",tb1.V_302 as tb1_V_302"
        sql = sql & ",tb1.V_303 as tb1_V_303"
        sql = sql & ",tb1.V_304 as tb1_V_304"
        sql = sql & ",tb1.V_305 as tb1_V_305"
        sql = sql & ",tb1.V_97A as tb1_V_97A"
        sql = sql & ",tb1.V_98A as tb1_V_98A"
        sql = sql & ",tb1.V_60A as tb1_V_60A"
        sql = sql & ",tb1.V_59A as tb1_V_59A"
        sql = sql & ",tb1.V_58A as tb1_V_58A"
        sql = sql & ",tb1.V_57A as tb1_V_57A"
        sql = sql & ",tb1.V_56A as tb1_V_56A"
        sql = sql & ",tb1.V_61A as tb1_V_61A"
        sql = sql & ",tb1.V_62A as tb1_V_62A"
        sql = sql & ",tb1.V_63A as tb1_V_63A"
        sql = sql & ",tb1.V_64A as tb1_V_64A"
        sql = sql & ",tb1.V_118A as tb1_V_118A"
        sql = sql & ",tb1.V_65A as tb1_V_65A"
        sql = sql & ",tb1.V_900 as tb1_V_900"
        sql = sql & ",tb1.V_91A as tb1_V_91A"
        sql = sql & ",tb1.V_92A as tb1_V_92A"
        sql = sql & ",tb1.V_93A as tb1_V_93A"
        sql = sql & ",tb1.V_94A as tb1_V_94A"
        sql = sql & ",tb1.V_95A as tb1_V_95A"
        sql = sql & ",tb1.V_96A as tb1_V_96A"

        ' UPDCHK is fetched with the data. It is the stamp that Data_Update's conditional update
        ' is compared against.
        sql = sql & ",tb1.UPDCHK as tb1_UPDCHK"                     '更新チェック
        sql = sql & " from 別表V年 as tb1"
        ' The conditions are written value-first and use the raw numbers, not the padded texts.
        ' For example, prefecture 13 and insurer 5 give "13 = tb1.TCD and 5 = tb1.HCD".
        sql = sql & "  where  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString 　'検索キー
        sql = sql & " = tb1.TCD and  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString '検索キー
        ' The fiscal year is the only quoted key. It is inserted through Visual Basic's default
        ' string conversion of gﾈﾝﾄﾞ, not through the "yyyy" format used for the check key.
        sql = sql & " = tb1.HCD and  " & " '" & gﾈﾝﾄﾞ & "'"     '検索キー
        ' The category is taken from gikbn1 and inserted unquoted. The statement ends with a
        ' semicolon before it is returned.
        sql = sql & " = tb1.NENDO " & " and  " & "tb1.区分 =  " & gikbn1  '検索キー
        sql = sql & ";"
        Return sql

    End Function
End Class
End Namespace
