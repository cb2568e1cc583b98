' Shows and edits one row of the 別表V table, keyed by prefecture number, insurer number, month,
' fiscal year, 区分 and DIV, all taken from the session's Param_Struct. On the first load, Data_Set
' reads the row (query built by Sql_Select_Set, fields filled by Gamen_Set), ReadOnlySet locks
' fields by month and 区分, and focus moves to the first editable box. 登録ボタン_Click runs Gamen_Check,
' then in one transaction runs Data_Update, the ClsKousing update and a re-read through
' Data_Set(db1). Data_Update guards against concurrent edits with an UPDCHK token kept in the
' session array "UpdChk". 戻るボタン_Click logs the exit, may delete a DIV = 0 row when nothing was
' registered, and redirects to the menu.
Namespace KLTAN13
''' <summary>
''' A new page instance is built for every request, so the g-prefixed fields below hold nothing
''' between postbacks; Page_Load fills them again from the session Param on each request before any
''' event handler runs.
''' </summary>
Public Class 別V画面12
    Inherits System.Web.UI.Page

    ' Used by Gamen_Check in place of the runtime IsNumeric. It accepts exactly the text that
    ' Decimal.Parse reads with the current culture, so every field that passes can be formatted.
    Private Shared Function IsNumeric(ByVal value As String) As Boolean
        Dim d As Decimal
        ' TryParse uses the default Number style and the current culture. It accepts surrounding
        ' spaces, a leading sign, group separators and a decimal point, so "1,234" and " 12.5 "
        ' pass, while an empty box, "1e3" or "12円" fail.
        Return Decimal.TryParse(value, d)
    End Function

    ''' <summary>
    ''' Login ID copied from the session; within this page it only appears as the user column of the
    ''' error log lines.
    ''' </summary>
    Dim guserid As String                    'ユーザーID
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer           '共通変数  都道府県番号
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer               '共通変数  保険者番号
    ''' <summary>
    ''' The month and fiscal-year dates become text in two ways: through ToString with explicit
    ''' formats for display and keys, and through Visual Basic's default Date-to-String conversion
    ''' wherever they are concatenated into SQL or passed to Left().
    ''' </summary>
    Dim gﾈﾝｹﾞﾂ As Date                      '共通変数  年度月
    Dim gﾈﾝﾄﾞ As Date                       '共通変数  年度
    ''' <summary>
    ''' Selects the row in both the SELECT and the UPDATE. The DELETE in 戻るボタン_Click targets DIV = 0
    ''' instead.
    ''' </summary>
    Dim gdiv As Integer
    Dim gmenu As String                     'メニュー戻り先
    ''' <summary>
    ''' gikbn1 is the 区分 value. It filters the row in every SQL statement here, sets the heading and
    ''' label, picks the extra locks in ReadOnlySet, and picks the DIV and log label in 戻るボタン_Click.
    ''' </summary>
    Dim gikbn1 As Integer
    Dim gikbn2 As Integer
    Dim gikbn3 As Integer
    Dim gskbn1 As String
    Dim gskbn2 As String
    Dim gskbn3 As String
    ''' <summary>
    ''' Key text of fixed width built in Page_Load from the fiscal year, month, prefecture, insurer
    ''' and DIV.
    ''' </summary>
    Dim gchkkey As String
    ''' <summary>
    ''' Optimistic-lock tokens shared with the session under "UpdChk". Index 1 holds the UPDCHK
    ''' value last read or written for this row, and index 0 holds the new value being written. It
    ''' has nine slots because 登録ボタン_Click copies exactly nine elements.
    ''' </summary>
    Dim gupdchk() As String = {"", "", "", "", "", "", "", "", ""}

    Dim cm As New ClsCommon
    ''' <summary>
    ''' Page_Load replaces this with the session copy. The New instance is only left in place when
    ''' the session has no Param, and then the redirect ends the request.
    ''' </summary>
    Dim pm As ClsCommon.Param_Struct = New ClsCommon.Param_Struct
    '****************************************
    '*       Page_Load                      *
    '****************************************
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' A missing Param means the session has expired or was never set up. Response.Redirect
        ' with one argument ends the response, so none of the assignments below run with the empty
        ' structure.
        If Session.Item("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = CType(Session.Item("Param"), ClsCommon.Param_Struct)

        End If


        guserid = pm.guserid                        'ログインＩＤの設定
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ        '共通変数  都道府県番号
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ            '共通変数  保険者番号
        gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ                         '共通変数  年度月
        gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ                           '共通変数  年度
        gdiv = pm.gdiv
        gmenu = pm.gmenu                        'メニュー戻り先
        gikbn1 = pm.gikbn1
        gikbn2 = pm.gikbn2
        gikbn3 = pm.gikbn3
        gskbn1 = pm.gskbn1
        gskbn2 = pm.gskbn2
        gskbn3 = pm.gskbn3

        ' Fixed-width fields concatenated: four-digit fiscal year, six-digit year-month, two-digit
        ' prefecture, three-digit insurer and two-digit DIV. For example, prefecture 7, insurer 5
        ' and DIV 0 add "07", "005" and "00" after the date parts, giving 19 characters in total.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        ' A token saved by an earlier request overrides the nine empty strings, so Data_Update's
        ' WHERE clause can compare against the UPDCHK value this user last saw.
        If Session("UpdChk") IsNot Nothing Then
            gupdchk = Session.Item("UpdChk")
        End If

        '代理の場合 都と保の名前等を設定
        If IsPostBack = False Then

            'Cancel時に確認メッセージを表示します
            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"

            ﾈﾝﾄﾞ.Visible = False
            ﾈﾝｹﾞﾂ.Visible = False
            診療月.Visible = False
            TUKI.Visible = False

            ' These boxes are always read-only and Gamen_Check never re-checks them.
            ' Sql_Update_Set_01 still parses their text, which Gamen_Set formatted with group
            ' separators; Decimal.Parse reads that text back, so "1,234" is written as 1234.
            V_1.ReadOnly = True
            V_3.ReadOnly = True
            V_4.ReadOnly = True
            V_5.ReadOnly = True
            V_6.ReadOnly = True


            V_51A.ReadOnly = True
            V_52A.ReadOnly = True
            V_53A.ReadOnly = True
            V_54A.ReadOnly = True
            V_55A.ReadOnly = True
            V_56A.ReadOnly = True
            V_57A.ReadOnly = True
            V_58A.ReadOnly = True
            V_59A.ReadOnly = True
            V_60A.ReadOnly = True

            V_91A.ReadOnly = True
            V_92A.ReadOnly = True
            V_93A.ReadOnly = True
            V_94A.ReadOnly = True
            V_96A.ReadOnly = True

            ' Selecting the whole value on focus lets the user overwrite a number with a single
            ' keystroke instead of editing the formatted text around the separators.
            V_1.Attributes.Add("onfocus", "this.select();")
            V_3.Attributes.Add("onfocus", "this.select();")
            V_4.Attributes.Add("onfocus", "this.select();")
            V_5.Attributes.Add("onfocus", "this.select();")
            V_6.Attributes.Add("onfocus", "this.select();")

            V_12.Attributes.Add("onfocus", "this.select();")
            V_14.Attributes.Add("onfocus", "this.select();")
            V_15.Attributes.Add("onfocus", "this.select();")
            V_16.Attributes.Add("onfocus", "this.select();")
            V_17.Attributes.Add("onfocus", "this.select();")
            V_23.Attributes.Add("onfocus", "this.select();")
            V_25.Attributes.Add("onfocus", "this.select();")
            V_26.Attributes.Add("onfocus", "this.select();")
            V_27.Attributes.Add("onfocus", "this.select();")
            V_28.Attributes.Add("onfocus", "this.select();")

            V_34.Attributes.Add("onfocus", "this.select();")
            V_36.Attributes.Add("onfocus", "this.select();")
            V_37.Attributes.Add("onfocus", "this.select();")
            V_38.Attributes.Add("onfocus", "this.select();")
            V_39.Attributes.Add("onfocus", "this.select();")
            V_45.Attributes.Add("onfocus", "this.select();")
            V_47.Attributes.Add("onfocus", "this.select();")
            V_48.Attributes.Add("onfocus", "this.select();")
            V_49.Attributes.Add("onfocus", "this.select();")
            V_50.Attributes.Add("onfocus", "this.select();")

            V_300.Attributes.Add("onfocus", "this.select();")
            V_301.Attributes.Add("onfocus", "this.select();")
            V_302.Attributes.Add("onfocus", "this.select();")
            V_303.Attributes.Add("onfocus", "this.select();")
            V_305.Attributes.Add("onfocus", "this.select();")


            V_56.Attributes.Add("onfocus", "this.select();")
            V_58.Attributes.Add("onfocus", "this.select();")
            V_59.Attributes.Add("onfocus", "this.select();")
            V_60.Attributes.Add("onfocus", "this.select();")
            V_61.Attributes.Add("onfocus", "this.select();")

            V_67.Attributes.Add("onfocus", "this.select();")
            V_69.Attributes.Add("onfocus", "this.select();")
            V_70.Attributes.Add("onfocus", "this.select();")
            V_71.Attributes.Add("onfocus", "this.select();")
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

            V_89.Attributes.Add("onfocus", "this.select();")
            V_91.Attributes.Add("onfocus", "this.select();")
            V_92.Attributes.Add("onfocus", "this.select();")
            V_93.Attributes.Add("onfocus", "this.select();")
            V_94.Attributes.Add("onfocus", "this.select();")

            V_91A.Attributes.Add("onfocus", "this.select();")
            V_92A.Attributes.Add("onfocus", "this.select();")
            V_93A.Attributes.Add("onfocus", "this.select();")
            V_94A.Attributes.Add("onfocus", "this.select();")
            V_96A.Attributes.Add("onfocus", "this.select();")

            V_901.Attributes.Add("onfocus", "this.select();")
            V_902.Attributes.Add("onfocus", "this.select();")
            V_903.Attributes.Add("onfocus", "this.select();")

            WK17.Attributes.Add("onfocus", "this.select();")

            診療月.Text = gﾈﾝｹﾞﾂ.AddMonths(-3).ToString("M月") & ("診療分")
            年月.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度　：　" & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & gﾈﾝｹﾞﾂ.ToString("M月") & "（" & 診療月.Text & "）"
            見出し.Text = "給付別表Ｖ表　（" & If(gikbn1 = 0, "1", gikbn1) & "）"
            区分名.Text = cm.区分名表示1(gikbn1)

            ' Two-digit form, so prefecture 7 is shown as "07". The same text goes unquoted into
            ' the lookup condition "TCD = 07", which the database compares as a number.
            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            ' Insurer name looked up by both codes, because an insurer number is only unique
            ' within its prefecture. HNM.Text is also used later as the name written by
            ' cm.Log_Put.
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text & " And HCD = " & HCD.Text, "")

            ' Fills the boxes before ReadOnlySet and the focus search run, and stores the row's
            ' UPDCHK in session for the first registration. If no row exists, the boxes keep their
            ' markup defaults and no token is refreshed.
            Data_Set()

            ' Runs after Data_Set, so locked boxes still show the values from the database. The
            ' ReadOnly and colour settings go into view state and so persist across postbacks
            ' without being applied again.
            ReadOnlySet()

            ' Searches two levels of the control tree, the page's direct children and their
            ' children, which covers the boxes placed directly in the form. Exit For leaves only
            ' the inner loop, so each top-level container can focus its first editable box, and
            ' the last Focus call stands.
            For Each ctl In Page.Controls
                For Each ChildCtl In ctl.Controls
                    ' Compares the exact type name, so subclasses of TextBox are skipped. ReadOnly
                    ' is read through late binding on an Object variable.
                    If ChildCtl.GetType.ToString = "System.Web.UI.WebControls.TextBox" Then
                        If ChildCtl.Visible = True And ChildCtl.ReadOnly = False Then
                            ChildCtl.Focus()
                            Exit For
                        End If
                    End If
                Next
            Next

        End If

    End Sub

    '****************************************
    '*       データセット関数               *
    '****************************************
    Private Function Data_Set() As Boolean
        ' Standalone read used on first load. It opens its own "kokuho" connection, reads at most
        ' one row and hands it to Gamen_Set. It returns True on success; on any failure it shows
        ' an alert and returns False instead of throwing.
        Dim Rs As Odbc.OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim db1 As New OdbcDbIf
        Data_Set = False

        ' The SQL is built before the Try, so its text depends only on the g-fields already loaded
        ' from session.
        sql = Sql_Select_Set()

        Try

            'データベースに接続
            db1.Connect("kokuho")
            '抽出ＳＱＬ実行()
            Rs = db1.ExecuteSql2(sql, -1)
            'データ有れば取得
            If Rs.HasRows = True Then
                ' Only the first row is used; the key columns in the WHERE clause are expected to
                ' match at most one row.
                Rs.Read()

                Call Gamen_Set(Rs)

            End If

            Data_Set = True
        Catch oExcept As Exception
            'エラー時
            JMsgBox("Data_Set", oExcept.Message)

            ' Exit Function still runs the Finally block, so the connection is closed and the
            ' reader disposed even after an error.
            Exit Function

        Finally
            ' Disconnect runs whether or not Connect succeeded. The reader is disposed only if
            ' ExecuteSql2 returned one.
            db1.Disconnect()
            If Rs IsNot Nothing Then
                Rs.Dispose()
            End If
        End Try


    End Function

    '****************************************
    '*       データセット関数               *
    '****************************************
    Private Function Data_Set(ByVal db1 As OdbcDbIf) As Boolean
        ' Overload used inside 登録ボタン_Click's transaction. It runs on the caller's connection,
        ' never disconnects it, and rethrows after logging so the caller rolls back. Reading
        ' inside the transaction shows values that include the ClsKousing update and picks up the
        ' UPDCHK just written.
        Dim Rs As Odbc.OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim method As String = ""
        Data_Set = False

        method = System.Reflection.MethodBase.GetCurrentMethod().Name

        sql = Sql_Select_Set()

        Try

            '抽出ＳＱＬ実行()
            Rs = db1.ExecuteSql2(sql, -1)
            'データ有れば取得
            If Rs.HasRows = True Then
                ' Gamen_Set also overwrites gupdchk and session "UpdChk", so after a successful
                ' registration the session holds the token that the database now has.
                Rs.Read()

                Call Gamen_Set(Rs)

            End If


            Data_Set = True
        Catch ex As Exception
            ' The log line records the client address, browser name and version, user, page name,
            ' method, exception source and message, filled into cm.ErrorLogMessageFormat.
            Dim ipaddress As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim browser As String = Me.Request.Browser.Browser + Me.Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, ipaddress, browser, guserid, "別V画面12", method, ex.Source, ex.Message))
            ' Rethrowing is what makes 登録ボタン_Click roll back the update and restore its saved
            ' token copy.
            Throw ex
        Finally
            If Rs IsNot Nothing Then
                Rs.Dispose()
            End If
        End Try


    End Function

    '****************************************
    '*       データ更新関数                 *
    '****************************************
    Private Function Data_Update(ByVal db1 As OdbcDbIf) As Boolean
        ' Writes the screen values with an optimistic-lock check. A new token is made first,
        ' Sql_Update_Set_01 sets UPDCHK to it and only matches the row whose UPDCHK still equals
        ' the token read earlier. It returns True or throws; it never returns False.
        Dim UpCnt As Integer
        Dim sql As String = ""
        Dim method As String = ""
        Data_Update = False

        method = System.Reflection.MethodBase.GetCurrentMethod().Name

        Dim nowDate As DateTime = DateTime.Now
        ' The token is the current time as "yyyy/MM/dd HH:mm:ss" (19 characters) followed by the
        ' millisecond count. It must be set before Sql_Update_Set_01 runs, because that SQL embeds
        ' gupdchk(0).
        gupdchk(0) = nowDate.ToString("yyyy/MM/dd HH:mm:ss") & nowDate.Millisecond
        ' Millisecond adds one to three digits, so the text always has at least 20 characters and
        ' the cut never fails. With millisecond 457 the 22-character string is cut back to the 19
        ' time characters plus "4".
        gupdchk(0) = gupdchk(0).Substring(0, 20)

        Try

            sql = Sql_Update_Set_01()

            ' ExecuteSql5's return value is treated as the number of rows the UPDATE changed.
            UpCnt = db1.ExecuteSql5(sql, -1)

            ' Zero rows means no row matched the key and the old UPDCHK. Either another session
            ' changed the row after it was read, or the row does not exist. Throwing aborts the
            ' whole transaction in the caller.
            If UpCnt = 0 Then
                'データ追加時は、データが既に登録されていないか確認する為、更新件数０は更新処理を中止する
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            Else
                ' After a successful write, the new token becomes the expected value for the next
                ' registration, so a second click on 登録 in the same screen matches the row it just
                ' wrote.
                gupdchk(1) = gupdchk(0)
                Session("UpdChk") = gupdchk
            End If

            Data_Update = True
        Catch ex As Exception
            Dim ipaddress As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim browser As String = Me.Request.Browser.Browser + Me.Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, ipaddress, browser, guserid, "別V画面12", method, ex.Source, ex.Message))
            Throw ex
        End Try

    End Function


    '****************************************
    '*       抽出ＳＱＬ作成                 *
    '****************************************
    Private Function Sql_Select_Set() As String

        ' Builds the SELECT for the current key. Each column is aliased with a tb1_ prefix, and
        ' Gamen_Set reads the values by exactly those aliases. Renaming one here without changing
        ' Gamen_Set makes Rd.Item throw.
        Dim sql As String = ""


        sql = "select "
        sql = sql & " tb1.TUKI as tb1_TUKI"                          '月
        sql = sql & ",tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.区分 as tb1_区分"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.V_1 as tb1_V_1"
        sql = sql & ",tb1.V_3 as tb1_V_3"
        sql = sql & ",tb1.V_4 as tb1_V_4"
        sql = sql & ",tb1.V_5 as tb1_V_5"
        sql = sql & ",tb1.V_6 as tb1_V_6"
        sql = sql & ",tb1.V_12 as tb1_V_12"
        sql = sql & ",tb1.V_14 as tb1_V_14"
        sql = sql & ",tb1.V_15 as tb1_V_15"
        sql = sql & ",tb1.V_16 as tb1_V_16"
        sql = sql & ",tb1.V_17 as tb1_V_17"
        sql = sql & ",tb1.V_23 as tb1_V_23"
        sql = sql & ",tb1.V_25 as tb1_V_25"
        sql = sql & ",tb1.V_26 as tb1_V_26"
        sql = sql & ",tb1.V_27 as tb1_V_27"
        sql = sql & ",tb1.V_28 as tb1_V_28"
        sql = sql & ",tb1.V_34 as tb1_V_34"
        sql = sql & ",tb1.V_36 as tb1_V_36"
        sql = sql & ",tb1.V_37 as tb1_V_37"
        sql = sql & ",tb1.V_38 as tb1_V_38"
        sql = sql & ",tb1.V_39 as tb1_V_39"

        sql = sql & ",tb1.V_45 as tb1_V_45"
        sql = sql & ",tb1.V_47 as tb1_V_47"
        sql = sql & ",tb1.V_48 as tb1_V_48"
        sql = sql & ",tb1.V_49 as tb1_V_49"
        sql = sql & ",tb1.V_50 as tb1_V_50"

        sql = sql & ",tb1.V_56 as tb1_V_56"
        sql = sql & ",tb1.V_58 as tb1_V_58"
        sql = sql & ",tb1.V_59 as tb1_V_59"
        sql = sql & ",tb1.V_60 as tb1_V_60"
        sql = sql & ",tb1.V_61 as tb1_V_61"

        sql = sql & ",tb1.V_67 as tb1_V_67"
        sql = sql & ",tb1.V_69 as tb1_V_69"
        sql = sql & ",tb1.V_70 as tb1_V_70"
        sql = sql & ",tb1.V_71 as tb1_V_71"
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
        sql = sql & ",tb1.V_94 as tb1_V_94"

        sql = sql & ",tb1.V_901 as tb1_V_901"
        sql = sql & ",tb1.V_902 as tb1_V_902"
        sql = sql & ",tb1.V_903 as tb1_V_903"

        sql = sql & ",tb1.V_300 as tb1_V_300"
        sql = sql & ",tb1.V_301 as tb1_V_301"
        sql = sql & ",tb1.V_302 as tb1_V_302"
        sql = sql & ",tb1.V_303 as tb1_V_303"
        sql = sql & ",tb1.V_305 as tb1_V_305"

        sql = sql & ",tb1.V_60A as tb1_V_60A"
        sql = sql & ",tb1.V_59A as tb1_V_59A"
        sql = sql & ",tb1.V_58A as tb1_V_58A"
        sql = sql & ",tb1.V_57A as tb1_V_57A"
        sql = sql & ",tb1.V_56A as tb1_V_56A"
        sql = sql & ",tb1.V_900 as tb1_V_900"
        sql = sql & ",tb1.V_91A as tb1_V_91A"
        sql = sql & ",tb1.V_92A as tb1_V_92A"
        sql = sql & ",tb1.V_93A as tb1_V_93A"
        sql = sql & ",tb1.V_94A as tb1_V_94A"
        sql = sql & ",tb1.V_96A as tb1_V_96A"

        ' UPDCHK is read with the data so Gamen_Set can keep it as the expected value for
        ' Data_Update's WHERE clause.
        sql = sql & ",tb1.UPDCHK as tb1_UPDCHK"

        sql = sql & " from 別表V as tb1"
        ' The numeric keys are inserted unquoted. The two dates are quoted and use Visual Basic's
        ' default Date-to-String conversion, so matching TUKI and NENDO depends on that text form
        ' being one the database compares correctly with those columns.
        sql = sql & "  where  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString _
                  & " = tb1.TCD and  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString _
                  & " = tb1.HCD and   '" & gﾈﾝｹﾞﾂ _
                  & "' = tb1.TUKI " _
                  & " and   '" & gﾈﾝﾄﾞ _
                  & "' = tb1.NENDO " _
                  & " and  tb1.区分 =  " & gikbn1 _
                  & " And tb1.DIV = " & gdiv
        ' The trailing semicolon ends the single statement passed to ExecuteSql2.
        sql = sql & ";"

        Return sql

    End Function

    '****************************************
    '*       画面項目セット                 *
    '****************************************
    Private Function Gamen_Set(ByVal Rd As Odbc.OdbcDataReader) As Boolean


        ' A NULL column shows as "0". Other values use the "###,###,###,##0" pattern, which groups
        ' thousands, always prints at least one digit and drops decimals by rounding. For example
        ' 1234567 shows as "1,234,567" and 12.6 as "13".
        V_1.Text = IIf(IsDBNull(Rd.Item("tb1_V_1")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_1")), "0")
        V_3.Text = IIf(IsDBNull(Rd.Item("tb1_V_3")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_3")), "0")
        V_4.Text = IIf(IsDBNull(Rd.Item("tb1_V_4")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_4")), "0")
        V_5.Text = IIf(IsDBNull(Rd.Item("tb1_V_5")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_5")), "0")
        V_6.Text = IIf(IsDBNull(Rd.Item("tb1_V_6")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_6")), "0")

        V_12.Text = IIf(IsDBNull(Rd.Item("tb1_V_12")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_12")), "0")
        V_14.Text = IIf(IsDBNull(Rd.Item("tb1_V_14")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_14")), "0")
        V_15.Text = IIf(IsDBNull(Rd.Item("tb1_V_15")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_15")), "0")
        V_16.Text = IIf(IsDBNull(Rd.Item("tb1_V_16")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_16")), "0")
        V_17.Text = IIf(IsDBNull(Rd.Item("tb1_V_17")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_17")), "0")

        V_23.Text = IIf(IsDBNull(Rd.Item("tb1_V_23")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_23")), "0")
        V_25.Text = IIf(IsDBNull(Rd.Item("tb1_V_25")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_25")), "0")
        V_26.Text = IIf(IsDBNull(Rd.Item("tb1_V_26")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_26")), "0")
        V_27.Text = IIf(IsDBNull(Rd.Item("tb1_V_27")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_27")), "0")
        V_28.Text = IIf(IsDBNull(Rd.Item("tb1_V_28")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_28")), "0")

        V_34.Text = IIf(IsDBNull(Rd.Item("tb1_V_34")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_34")), "0")
        V_36.Text = IIf(IsDBNull(Rd.Item("tb1_V_36")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_36")), "0")
        V_37.Text = IIf(IsDBNull(Rd.Item("tb1_V_37")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_37")), "0")
        V_38.Text = IIf(IsDBNull(Rd.Item("tb1_V_38")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_38")), "0")
        V_39.Text = IIf(IsDBNull(Rd.Item("tb1_V_39")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_39")), "0")

        V_45.Text = IIf(IsDBNull(Rd.Item("tb1_V_45")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_45")), "0")
        V_47.Text = IIf(IsDBNull(Rd.Item("tb1_V_47")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_47")), "0")
        V_48.Text = IIf(IsDBNull(Rd.Item("tb1_V_48")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_48")), "0")
        V_49.Text = IIf(IsDBNull(Rd.Item("tb1_V_49")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_49")), "0")
        V_50.Text = IIf(IsDBNull(Rd.Item("tb1_V_50")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_50")), "0")

        V_300.Text = IIf(IsDBNull(Rd.Item("tb1_V_300")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_300")), "0")
        V_301.Text = IIf(IsDBNull(Rd.Item("tb1_V_301")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_301")), "0")
        V_302.Text = IIf(IsDBNull(Rd.Item("tb1_V_302")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_302")), "0")
        V_303.Text = IIf(IsDBNull(Rd.Item("tb1_V_303")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_303")), "0")
        V_305.Text = IIf(IsDBNull(Rd.Item("tb1_V_305")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_305")), "0")


        V_56.Text = IIf(IsDBNull(Rd.Item("tb1_V_56")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_56")), "0")
        V_58.Text = IIf(IsDBNull(Rd.Item("tb1_V_58")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_58")), "0")
        V_59.Text = IIf(IsDBNull(Rd.Item("tb1_V_59")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_59")), "0")
        V_60.Text = IIf(IsDBNull(Rd.Item("tb1_V_60")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_60")), "0")
        V_61.Text = IIf(IsDBNull(Rd.Item("tb1_V_61")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_61")), "0")

        V_67.Text = IIf(IsDBNull(Rd.Item("tb1_V_67")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_67")), "0")
        V_69.Text = IIf(IsDBNull(Rd.Item("tb1_V_69")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_69")), "0")
        V_70.Text = IIf(IsDBNull(Rd.Item("tb1_V_70")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_70")), "0")
        V_71.Text = IIf(IsDBNull(Rd.Item("tb1_V_71")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_71")), "0")
        V_72.Text = IIf(IsDBNull(Rd.Item("tb1_V_72")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_72")), "0")

        V_51A.Text = IIf(IsDBNull(Rd.Item("tb1_V_51A")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_51A")), "0")
        V_52A.Text = IIf(IsDBNull(Rd.Item("tb1_V_52A")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_52A")), "0")
        V_53A.Text = IIf(IsDBNull(Rd.Item("tb1_V_53A")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_53A")), "0")
        V_54A.Text = IIf(IsDBNull(Rd.Item("tb1_V_54A")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_54A")), "0")
        V_55A.Text = IIf(IsDBNull(Rd.Item("tb1_V_55A")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_55A")), "0")

        V_56A.Text = IIf(IsDBNull(Rd.Item("tb1_V_56A")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_56A")), "0")
        V_57A.Text = IIf(IsDBNull(Rd.Item("tb1_V_57A")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_57A")), "0")
        V_58A.Text = IIf(IsDBNull(Rd.Item("tb1_V_58A")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_58A")), "0")
        V_59A.Text = IIf(IsDBNull(Rd.Item("tb1_V_59A")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_59A")), "0")
        V_60A.Text = IIf(IsDBNull(Rd.Item("tb1_V_60A")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_60A")), "0")

        V_89.Text = IIf(IsDBNull(Rd.Item("tb1_V_89")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_89")), "0")
        V_91.Text = IIf(IsDBNull(Rd.Item("tb1_V_91")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_91")), "0")
        V_92.Text = IIf(IsDBNull(Rd.Item("tb1_V_92")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_92")), "0")
        V_93.Text = IIf(IsDBNull(Rd.Item("tb1_V_93")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_93")), "0")
        V_94.Text = IIf(IsDBNull(Rd.Item("tb1_V_94")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_94")), "0")

        V_91A.Text = IIf(IsDBNull(Rd.Item("tb1_V_91A")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_91A")), "0")
        V_92A.Text = IIf(IsDBNull(Rd.Item("tb1_V_92A")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_92A")), "0")
        V_93A.Text = IIf(IsDBNull(Rd.Item("tb1_V_93A")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_93A")), "0")
        V_94A.Text = IIf(IsDBNull(Rd.Item("tb1_V_94A")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_94A")), "0")
        V_96A.Text = IIf(IsDBNull(Rd.Item("tb1_V_96A")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_V_96A")), "0")

        ' Text columns: NULL becomes an empty string, and other values are shown as stored,
        ' without formatting.
        V_901.Text = IIf(IsDBNull(Rd.Item("tb1_V_901")) = False, Rd.Item("tb1_V_901"), "")
        V_902.Text = IIf(IsDBNull(Rd.Item("tb1_V_902")) = False, Rd.Item("tb1_V_902"), "")
        V_903.Text = IIf(IsDBNull(Rd.Item("tb1_V_903")) = False, Rd.Item("tb1_V_903"), "")

        ﾈﾝﾄﾞ.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度"
        診療月.Text = DateAdd("M", -3, gﾈﾝｹﾞﾂ).ToString.Substring(5, 2)
        年月.Text = "  " & cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度 : " & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & gﾈﾝｹﾞﾂ.ToString("M月") & " (" & Val(診療月.Text) & "月診療分)"
        ' The line above turns 診療月 into two digits taken from characters 5 and 6 of the default
        ' date text of the month three months earlier. With a yyyy/MM/dd culture that is the
        ' month, for example "02". Sql_Update_Set_01 parses this hidden label as V_900. TUKI keeps
        ' the stored month text in a hidden label.
        TUKI.Text = Rd.Item("tb1_TUKI")

        ' Resetting index 0 marks that no write is pending. Index 1 receives the row's current
        ' token, and both go to session so the next request's Data_Update compares against this
        ' value.
        gupdchk(0) = ""
        gupdchk(1) = Rd.Item("tb1_UPDCHK")
        Session("UpdChk") = gupdchk

        Return True


    End Function

    '****************************************
    '*       入力チェック                   *
    '****************************************
    Private Function Gamen_Check() As Boolean
        ' Normalises and validates the editable numeric boxes in place. Full-width digits are
        ' narrowed, text that is not a number is replaced by "0", valid input is re-formatted with
        ' separators, and the three text fields are cut to their MaxLength. Returns False, with an
        ' alert and focus on the first bad box, if any box failed.
        Gamen_Check = False

        ' chkFlg records that some box failed, and targetTextBox keeps only the first failing box
        ' in screen order, which later receives focus.
        Dim chkFlg As Boolean = False       '項目ﾁｪｯｸOKﾌﾗｸﾞ
        Dim targetTextBox As TextBox = Nothing

        '全角トリム等
        V_12.Text = StrConv(V_12.Text, VbStrConv.Narrow)
        ' StrConv Narrow on the line above turns full-width input such as "１，２３４" into "1,234",
        ' which then passes this test.
        If (IsNumeric(V_12.Text) = False) Then
            ' The bad text is replaced by 0 (shown as "0"), so after the alert the user sees a
            ' zero in every rejected box, not the original input.
            V_12.Text = 0
            If chkFlg = False Then
                chkFlg = True
                targetTextBox = V_12
            End If
        Else
            ' Parsing and formatting again makes the shown text canonical. For example " 1234.5"
            ' becomes "1,235", and Sql_Update_Set_01 later writes 1235.
            V_12.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_12.Text))
        End If
        V_14.Text = StrConv(V_14.Text, VbStrConv.Narrow)
        If (IsNumeric(V_14.Text) = False) Then
            V_14.Text = 0
            If chkFlg = False Then
                chkFlg = True
                targetTextBox = V_14
            End If
        Else
            V_14.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_14.Text))
        End If
        V_15.Text = StrConv(V_15.Text, VbStrConv.Narrow)
        If (IsNumeric(V_15.Text) = False) Then
            V_15.Text = 0
            If chkFlg = False Then
                chkFlg = True
                targetTextBox = V_15
            End If
        Else
            V_15.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_15.Text))
        End If
        V_16.Text = StrConv(V_16.Text, VbStrConv.Narrow)
        If (IsNumeric(V_16.Text) = False) Then
            V_16.Text = 0
            If chkFlg = False Then
                chkFlg = True
                targetTextBox = V_16
            End If
        Else
            V_16.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_16.Text))
        End If
        V_17.Text = StrConv(V_17.Text, VbStrConv.Narrow)
        If (IsNumeric(V_17.Text) = False) Then
            V_17.Text = 0
            If chkFlg = False Then
                chkFlg = True
                targetTextBox = V_17
            End If
        Else
            V_17.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_17.Text))
        End If

        V_23.Text = StrConv(V_23.Text, VbStrConv.Narrow)
        If (IsNumeric(V_23.Text) = False) Then
            V_23.Text = 0
            If chkFlg = False Then
                chkFlg = True
                targetTextBox = V_23
            End If
        Else
            V_23.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_23.Text))
        End If
        V_25.Text = StrConv(V_25.Text, VbStrConv.Narrow)
        If (IsNumeric(V_25.Text) = False) Then
            V_25.Text = 0
            If chkFlg = False Then
                chkFlg = True
                targetTextBox = V_25
            End If
        Else
            V_25.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_25.Text))
        End If
        V_26.Text = StrConv(V_26.Text, VbStrConv.Narrow)
        If (IsNumeric(V_26.Text) = False) Then
            V_26.Text = 0
            If chkFlg = False Then
                chkFlg = True
                targetTextBox = V_26
            End If
        Else
            V_26.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_26.Text))
        End If
        V_27.Text = StrConv(V_27.Text, VbStrConv.Narrow)
        If (IsNumeric(V_27.Text) = False) Then
            V_27.Text = 0
            If chkFlg = False Then
                chkFlg = True
                targetTextBox = V_27
            End If
        Else
            V_27.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_27.Text))
        End If
        V_28.Text = StrConv(V_28.Text, VbStrConv.Narrow)
        If (IsNumeric(V_28.Text) = False) Then
            V_28.Text = 0
            If chkFlg = False Then
                chkFlg = True
                targetTextBox = V_28
            End If
        Else
            V_28.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_28.Text))
        End If


        V_34.Text = StrConv(V_34.Text, VbStrConv.Narrow)
        If (IsNumeric(V_34.Text) = False) Then
            V_34.Text = 0
            If chkFlg = False Then
                chkFlg = True
                targetTextBox = V_34
            End If
        Else
            V_34.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_34.Text))
        End If
        V_36.Text = StrConv(V_36.Text, VbStrConv.Narrow)
        If (IsNumeric(V_36.Text) = False) Then
            V_36.Text = 0
            If chkFlg = False Then
                chkFlg = True
                targetTextBox = V_36
            End If
        Else
            V_36.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_36.Text))
        End If
        V_37.Text = StrConv(V_37.Text, VbStrConv.Narrow)
        If (IsNumeric(V_37.Text) = False) Then
            V_37.Text = 0
            If chkFlg = False Then
                chkFlg = True
                targetTextBox = V_37
            End If
        Else
            V_37.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_37.Text))
        End If
        V_38.Text = StrConv(V_38.Text, VbStrConv.Narrow)
        If (IsNumeric(V_38.Text) = False) Then
            V_38.Text = 0
            If chkFlg = False Then
                chkFlg = True
                targetTextBox = V_38
            End If
        Else
            V_38.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_38.Text))
        End If
        V_39.Text = StrConv(V_39.Text, VbStrConv.Narrow)
        If (IsNumeric(V_39.Text) = False) Then
            V_39.Text = 0
            If chkFlg = False Then
                chkFlg = True
                targetTextBox = V_39
            End If
        Else
            V_39.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_39.Text))
        End If

        V_45.Text = StrConv(V_45.Text, VbStrConv.Narrow)
        If (IsNumeric(V_45.Text) = False) Then
            V_45.Text = 0
            If chkFlg = False Then
                chkFlg = True
                targetTextBox = V_45
            End If
        Else
            V_45.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_45.Text))
        End If
        V_47.Text = StrConv(V_47.Text, VbStrConv.Narrow)
        If (IsNumeric(V_47.Text) = False) Then
            V_47.Text = 0
            If chkFlg = False Then
                chkFlg = True
                targetTextBox = V_47
            End If
        Else
            V_47.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_47.Text))
        End If
        V_48.Text = StrConv(V_48.Text, VbStrConv.Narrow)
        If (IsNumeric(V_48.Text) = False) Then
            V_48.Text = 0
            If chkFlg = False Then
                chkFlg = True
                targetTextBox = V_48
            End If
        Else
            V_48.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_48.Text))
        End If
        V_49.Text = StrConv(V_49.Text, VbStrConv.Narrow)
        If (IsNumeric(V_49.Text) = False) Then
            V_49.Text = 0
            If chkFlg = False Then
                chkFlg = True
                targetTextBox = V_49
            End If
        Else
            V_49.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_49.Text))
        End If
        V_50.Text = StrConv(V_50.Text, VbStrConv.Narrow)
        If (IsNumeric(V_50.Text) = False) Then
            V_50.Text = 0
            If chkFlg = False Then
                chkFlg = True
                targetTextBox = V_50
            End If
        Else
            V_50.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_50.Text))
        End If



        V_300.Text = StrConv(V_300.Text, VbStrConv.Narrow)
        If (IsNumeric(V_300.Text) = False) Then
            V_300.Text = 0
            If chkFlg = False Then
                chkFlg = True
                targetTextBox = V_300
            End If
        Else
            V_300.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_300.Text))
        End If

        V_301.Text = StrConv(V_301.Text, VbStrConv.Narrow)
        If (IsNumeric(V_301.Text) = False) Then
            V_301.Text = 0
            If chkFlg = False Then
                chkFlg = True
                targetTextBox = V_301
            End If
        Else
            V_301.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_301.Text))
        End If
        V_302.Text = StrConv(V_302.Text, VbStrConv.Narrow)
        If (IsNumeric(V_302.Text) = False) Then
            V_302.Text = 0
            If chkFlg = False Then
                chkFlg = True
                targetTextBox = V_302
            End If
        Else
            V_302.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_302.Text))
        End If
        V_303.Text = StrConv(V_303.Text, VbStrConv.Narrow)
        If (IsNumeric(V_303.Text) = False) Then
            V_303.Text = 0
            If chkFlg = False Then
                chkFlg = True
                targetTextBox = V_303
            End If
        Else
            V_303.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_303.Text))
        End If
        V_305.Text = StrConv(V_305.Text, VbStrConv.Narrow)
        If (IsNumeric(V_305.Text) = False) Then
            V_305.Text = 0
            If chkFlg = False Then
                chkFlg = True
                targetTextBox = V_305
            End If
        Else
            V_305.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_305.Text))
        End If

        V_56.Text = StrConv(V_56.Text, VbStrConv.Narrow)
        If (IsNumeric(V_56.Text) = False) Then
            V_56.Text = 0
            If chkFlg = False Then
                chkFlg = True
                targetTextBox = V_56
            End If
        Else
            V_56.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_56.Text))
        End If
        V_58.Text = StrConv(V_58.Text, VbStrConv.Narrow)
        If (IsNumeric(V_58.Text) = False) Then
            V_58.Text = 0
            If chkFlg = False Then
                chkFlg = True
                targetTextBox = V_58
            End If
        Else
            V_58.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_58.Text))
        End If
        V_59.Text = StrConv(V_59.Text, VbStrConv.Narrow)
        If (IsNumeric(V_59.Text) = False) Then
            V_59.Text = 0
            If chkFlg = False Then
                chkFlg = True
                targetTextBox = V_59
            End If
        Else
            V_59.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_59.Text))
        End If
        V_60.Text = StrConv(V_60.Text, VbStrConv.Narrow)
        If (IsNumeric(V_60.Text) = False) Then
            V_60.Text = 0
            If chkFlg = False Then
                chkFlg = True
                targetTextBox = V_60
            End If
        Else
            V_60.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_60.Text))
        End If
        V_61.Text = StrConv(V_61.Text, VbStrConv.Narrow)
        If (IsNumeric(V_61.Text) = False) Then
            V_61.Text = 0
            If chkFlg = False Then
                chkFlg = True
                targetTextBox = V_61
            End If
        Else
            V_61.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_61.Text))
        End If


        V_67.Text = StrConv(V_67.Text, VbStrConv.Narrow)
        If (IsNumeric(V_67.Text) = False) Then
            V_67.Text = 0
            If chkFlg = False Then
                chkFlg = True
                targetTextBox = V_67
            End If
        Else
            V_67.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_67.Text))
        End If
        V_69.Text = StrConv(V_69.Text, VbStrConv.Narrow)
        If (IsNumeric(V_69.Text) = False) Then
            V_69.Text = 0
            If chkFlg = False Then
                chkFlg = True
                targetTextBox = V_69
            End If
        Else
            V_69.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_69.Text))
        End If
        V_70.Text = StrConv(V_70.Text, VbStrConv.Narrow)
        If (IsNumeric(V_70.Text) = False) Then
            V_70.Text = 0
            If chkFlg = False Then
                chkFlg = True
                targetTextBox = V_70
            End If
        Else
            V_70.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_70.Text))
        End If
        V_71.Text = StrConv(V_71.Text, VbStrConv.Narrow)
        If (IsNumeric(V_71.Text) = False) Then
            V_71.Text = 0
            If chkFlg = False Then
                chkFlg = True
                targetTextBox = V_71
            End If
        Else
            V_71.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_71.Text))
        End If
        V_72.Text = StrConv(V_72.Text, VbStrConv.Narrow)
        If (IsNumeric(V_72.Text) = False) Then
            V_72.Text = 0
            If chkFlg = False Then
                chkFlg = True
                targetTextBox = V_72
            End If
        Else
            V_72.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_72.Text))
        End If

        V_89.Text = StrConv(V_89.Text, VbStrConv.Narrow)
        If (IsNumeric(V_89.Text) = False) Then
            V_89.Text = 0
            If chkFlg = False Then
                chkFlg = True
                targetTextBox = V_89
            End If
        Else
            V_89.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_89.Text))
        End If
        V_91.Text = StrConv(V_91.Text, VbStrConv.Narrow)
        If (IsNumeric(V_91.Text) = False) Then
            V_91.Text = 0
            If chkFlg = False Then
                chkFlg = True
                targetTextBox = V_91
            End If
        Else
            V_91.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_91.Text))
        End If
        V_92.Text = StrConv(V_92.Text, VbStrConv.Narrow)
        If (IsNumeric(V_92.Text) = False) Then
            V_92.Text = 0
            If chkFlg = False Then
                chkFlg = True
                targetTextBox = V_92
            End If
        Else
            V_92.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_92.Text))
        End If
        V_93.Text = StrConv(V_93.Text, VbStrConv.Narrow)
        If (IsNumeric(V_93.Text) = False) Then
            V_93.Text = 0
            If chkFlg = False Then
                chkFlg = True
                targetTextBox = V_93
            End If
        Else
            V_93.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_93.Text))
        End If
        V_94.Text = StrConv(V_94.Text, VbStrConv.Narrow)
        If (IsNumeric(V_94.Text) = False) Then
            V_94.Text = 0
            If chkFlg = False Then
                chkFlg = True
                targetTextBox = V_94
            End If
        Else
            V_94.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_94.Text))
        End If

        ' The comment fields are limited by their own MaxLength before the update, so the quoted
        ' text in the SQL stays within the box's length.
        V_901.Text = cm.StrCut(V_901.Text, V_901.MaxLength)
        V_902.Text = cm.StrCut(V_902.Text, V_902.MaxLength)
        V_903.Text = cm.StrCut(V_903.Text, V_903.MaxLength)

        ' The check does not stop at the first error. Every box is normalised first, and only then
        ' does the method alert once and focus the earliest failing box.
        If chkFlg = True Then
            JMsgBox("データチェック", "入力内容を確認して下さい。")
            targetTextBox.Focus()
            Return False
        End If

        ' Reaching this point means every numeric box holds text that Decimal.Parse accepts, which
        ' Sql_Update_Set_01 relies on.
        Return True
    End Function

    '****************************************
    '*       UPDATE SQL 作成                *
    '****************************************
    Private Function Sql_Update_Set_01() As String
        ' Builds the UPDATE for the current key. Each numeric box is parsed and written without
        ' separators, the text fields are passed through cm.SanitizeSQL and quoted, and the
        ' statement sets the new UPDCHK while requiring the old one. It needs gupdchk(0) to be set
        ' by Data_Update first.
        Dim sql As String = ""

        sql = "UPDATE 別表V SET "

        ' V_900 comes from the hidden 診療月 label that Gamen_Set rewrote to a two-digit month, so
        ' "02" is written as 2.
        sql = sql & " V_900 =  " & Decimal.Parse(診療月.Text).ToString
        ' Decimal.Parse accepts the group separators added by Gamen_Set or Gamen_Check, and
        ' ToString drops them: "1,234" is written as 1234. The values are already whole numbers,
        ' so no decimal separator appears.
        sql = sql & ",V_1 =  " & Decimal.Parse(V_1.Text).ToString
        sql = sql & ",V_3 =  " & Decimal.Parse(V_3.Text).ToString
        sql = sql & ",V_4 =  " & Decimal.Parse(V_4.Text).ToString
        sql = sql & ",V_5 =  " & Decimal.Parse(V_5.Text).ToString
        sql = sql & ",V_6 =  " & Decimal.Parse(V_6.Text).ToString

        sql = sql & ",V_12 =  " & Decimal.Parse(V_12.Text).ToString
        sql = sql & ",V_14 =  " & Decimal.Parse(V_14.Text).ToString
        sql = sql & ",V_15 =  " & Decimal.Parse(V_15.Text).ToString
        sql = sql & ",V_16 =  " & Decimal.Parse(V_16.Text).ToString
        sql = sql & ",V_17 =  " & Decimal.Parse(V_17.Text).ToString
        sql = sql & ",V_23 =  " & Decimal.Parse(V_23.Text).ToString
        sql = sql & ",V_25 =  " & Decimal.Parse(V_25.Text).ToString
        sql = sql & ",V_26 =  " & Decimal.Parse(V_26.Text).ToString
        sql = sql & ",V_27 =  " & Decimal.Parse(V_27.Text).ToString
        sql = sql & ",V_28 =  " & Decimal.Parse(V_28.Text).ToString
        sql = sql & ",V_34 =  " & Decimal.Parse(V_34.Text).ToString

        sql = sql & ",V_36 =  " & Decimal.Parse(V_36.Text).ToString
        sql = sql & ",V_37 =  " & Decimal.Parse(V_37.Text).ToString
        sql = sql & ",V_38 =  " & Decimal.Parse(V_38.Text).ToString
        sql = sql & ",V_39 =  " & Decimal.Parse(V_39.Text).ToString
        sql = sql & ",V_45 =  " & Decimal.Parse(V_45.Text).ToString
        sql = sql & ",V_47 =  " & Decimal.Parse(V_47.Text).ToString
        sql = sql & ",V_48 =  " & Decimal.Parse(V_48.Text).ToString
        sql = sql & ",V_49 =  " & Decimal.Parse(V_49.Text).ToString
        sql = sql & ",V_50 =  " & Decimal.Parse(V_50.Text).ToString


        sql = sql & ",V_300 =  " & Decimal.Parse(V_300.Text).ToString
        sql = sql & ",V_301 =  " & Decimal.Parse(V_301.Text).ToString
        sql = sql & ",V_302 =  " & Decimal.Parse(V_302.Text).ToString
        sql = sql & ",V_303 =  " & Decimal.Parse(V_303.Text).ToString
        sql = sql & ",V_305 =  " & Decimal.Parse(V_305.Text).ToString


        sql = sql & ",V_56 =  " & Decimal.Parse(V_56.Text).ToString
        sql = sql & ",V_58 =  " & Decimal.Parse(V_58.Text).ToString
        sql = sql & ",V_59 =  " & Decimal.Parse(V_59.Text).ToString
        sql = sql & ",V_60 =  " & Decimal.Parse(V_60.Text).ToString
        sql = sql & ",V_61 =  " & Decimal.Parse(V_61.Text).ToString


        sql = sql & ",V_67 =  " & Decimal.Parse(V_67.Text).ToString
        sql = sql & ",V_69 =  " & Decimal.Parse(V_69.Text).ToString
        sql = sql & ",V_70 =  " & Decimal.Parse(V_70.Text).ToString
        sql = sql & ",V_71 =  " & Decimal.Parse(V_71.Text).ToString
        sql = sql & ",V_72 =  " & Decimal.Parse(V_72.Text).ToString

        sql = sql & ",V_51A =  " & Decimal.Parse(V_51A.Text).ToString
        sql = sql & ",V_52A =  " & Decimal.Parse(V_52A.Text).ToString
        sql = sql & ",V_53A =  " & Decimal.Parse(V_53A.Text).ToString
        sql = sql & ",V_54A =  " & Decimal.Parse(V_54A.Text).ToString
        sql = sql & ",V_55A =  " & Decimal.Parse(V_55A.Text).ToString

        sql = sql & ",V_56A =  " & Decimal.Parse(V_56A.Text).ToString
        sql = sql & ",V_57A =  " & Decimal.Parse(V_57A.Text).ToString
        sql = sql & ",V_58A =  " & Decimal.Parse(V_58A.Text).ToString
        sql = sql & ",V_59A =  " & Decimal.Parse(V_59A.Text).ToString
        sql = sql & ",V_60A =  " & Decimal.Parse(V_60A.Text).ToString

        sql = sql & ",V_89 =  " & Decimal.Parse(V_89.Text).ToString
        sql = sql & ",V_91 =  " & Decimal.Parse(V_91.Text).ToString
        sql = sql & ",V_92 =  " & Decimal.Parse(V_92.Text).ToString
        sql = sql & ",V_93 =  " & Decimal.Parse(V_93.Text).ToString
        sql = sql & ",V_94 =  " & Decimal.Parse(V_94.Text).ToString

        sql = sql & ",V_91A =  " & Decimal.Parse(V_91A.Text).ToString
        sql = sql & ",V_92A =  " & Decimal.Parse(V_92A.Text).ToString
        sql = sql & ",V_93A =  " & Decimal.Parse(V_93A.Text).ToString
        sql = sql & ",V_94A =  " & Decimal.Parse(V_94A.Text).ToString
        sql = sql & ",V_96A =  " & Decimal.Parse(V_96A.Text).ToString


        ' The comment fields are the only quoted user text in the statement.
        sql = sql & ",V_901 = '" & cm.SanitizeSQL(V_901.Text) & "'"
        sql = sql & ",V_902 = '" & cm.SanitizeSQL(V_902.Text) & "'"
        sql = sql & ",V_903 = '" & cm.SanitizeSQL(V_903.Text) & "'"

        ' The new token is written together with the data, so any other screen still holding the
        ' old token will update zero rows.
        sql = sql & ",UPDCHK = '" & gupdchk(0) & "'"

        sql = sql & "  where  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString _
                & " = TCD and  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString _
                & " = HCD and   '" & gﾈﾝｹﾞﾂ _
                & "' = TUKI " _
                & " and   '" & gﾈﾝﾄﾞ _
                & "' = NENDO " _
                & " and  区分 =  " & gikbn1 _
                & " And DIV = " & gdiv
        ' Optimistic-lock condition: the row must still carry the token this user last read or
        ' wrote. Without it, two users could silently overwrite each other's values.
        sql = sql & " AND UPDCHK = '" & gupdchk(1) & "';"

        Return sql

    End Function

    ''' <summary>
    ''' Registers the screen. Validation runs first, then one transaction covers the update, the
    ''' ClsKousing update and the re-read. On success the back button's confirm is cleared. On any
    ''' failure the transaction is rolled back, the session token is restored, and the error is
    ''' logged and shown.
    ''' </summary>
    Protected Sub 登録ボタン_Click(sender As Object, e As EventArgs) Handles 登録ボタン.Click

        Dim db1 As New OdbcDbIf
        Dim upchk(0 To 8) As String
        Dim method As String = System.Reflection.MethodBase.GetCurrentMethod().Name

        ' Bad input stops here, before any connection is opened; the boxes already show the zeros
        ' Gamen_Check wrote.
        If Gamen_Check() = False Then       '入力チェック
            Exit Sub
        End If

        ' Saves the tokens before Data_Update changes gupdchk and session "UpdChk". The catch
        ' block copies them back, so a failed attempt leaves the expected token as it was.
        Array.Copy(gupdchk, upchk, 9)

        Try

            'データベースに接続
            db1.Connect("kokuho")

            'トランザクション開始
            db1.BeginTransaction()

            'データのアップデート
            Data_Update(db1)

            ' The update class receives the same connection, so its work runs inside this
            ' transaction and rolls back with it. Only the fiscal year, month, prefecture and
            ' insurer are passed; 区分 goes as the argument.
            Dim Kousin As New ClsKousing(db1)
            Kousin.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ               '年度
            Kousin.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ             '年月
            Kousin.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ       '都道府県番号
            Kousin.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            ' Runs after Data_Update, so it works on the values just written to 別表V within the
            ' same transaction.
            Kousin.別V更新11(gikbn1)       '別表Vの更新処理

            ' Reloads the screen from the database inside the transaction, so the boxes show the
            ' values after ClsKousing's update and the session token matches the stored UPDCHK.
            Call Data_Set(db1)

            'コミット
            db1.CommitTransaction()
            'OnClientClickの禁止事項とセミコロンは使えない
            戻るボタン.OnClientClick = ""


            ' Clearing OnClientClick on the line above is also the flag that 戻るボタン_Click uses to
            ' tell that this screen was registered. The property is kept in view state, so the
            ' flag survives later postbacks.
            JMsgBox("データ登録", "入力したデータを登録しました。")
            戻るボタン.Focus()

        Catch ex As Exception
            ' Restoring the saved copy and blanking index 0 returns the session to the pre-click
            ' state. The user can then retry against the same expected token.
            Array.Copy(upchk, gupdchk, 9)
            gupdchk(0) = String.Empty
            Session("UpdChk") = gupdchk

            ' Undoes the update and any ClsKousing changes from this attempt.
            db1.RollbackTransaction()
            Dim ipaddress As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim browser As String = Me.Request.Browser.Browser + Me.Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, ipaddress, browser, guserid, "別V画面12", method, ex.Source, ex.Message))

            JMsgBox(method, ex.Message)

        Finally
            ' Runs after success and after failure, so the connection is closed in every case.
            db1.Disconnect()
        End Try


    End Sub

    ''' <summary>
    ''' Back-button handler. It builds the log text and the DIV from the month and 区分, then either
    ''' runs the post-registration step or, when nothing was registered, may delete this 区分's DIV =
    ''' 0 row. It always logs and redirects. The browser confirm stops the postback if the user
    ''' declines, so this only runs after confirmation or after a successful registration.
    ''' </summary>
    Protected Sub 戻るボタン_Click(sender As Object, e As EventArgs) Handles 戻るボタン.Click

        Dim IDINFO As String = "入力処理"
        Dim DIV As Integer = 0
        Dim CLM As String = ""

        ' Left takes four characters of each date's default string form, which is the year in a
        ' culture that starts dates with it. A month of 04 or 05 whose year differs from the
        ' fiscal year's year selects the "前年" label and column FLG01; all other cases use FLG02.
        If (gﾈﾝｹﾞﾂ.ToString("MM") = "04" Or gﾈﾝｹﾞﾂ.ToString("MM") = "05") And
            Left(gﾈﾝﾄﾞ, 4) <> Left(gﾈﾝｹﾞﾂ, 4) Then
            IDINFO = IDINFO & "　別表Ｖ表（前年）"
            CLM = "FLG01"
        Else
            IDINFO = IDINFO & "　別表Ｖ表"
            CLM = "FLG02"
        End If

        ' Maps 区分 0 to 5 to DIV 20 to 25 and a label suffix, for example 区分 3 gives "（70現役）" and
        ' DIV 23. Any other value keeps DIV 0 and adds no suffix.
        Select Case gikbn1
            Case 0
                IDINFO = IDINFO & "（全体）"
                DIV = 20
            Case 1
                IDINFO = IDINFO & "（一般分）"
                DIV = 21
            Case 2
                IDINFO = IDINFO & "（70一般）"
                DIV = 22
            Case 3
                IDINFO = IDINFO & "（70現役）"
                DIV = 23
            Case 4
                IDINFO = IDINFO & "（未就学）"
                DIV = 24
            Case 5
                IDINFO = IDINFO & "（前高齢）"
                DIV = 25
        End Select

        ' An empty OnClientClick means 登録ボタン_Click succeeded earlier on this screen. Otherwise the
        ' confirm script set on first load is still there and the exit counts as a cancel.
        If 戻るボタン.OnClientClick = "" Then


            '試行中
            Dim cl_clear As New TanClass
            ' Called with the prefecture, insurer and month, plus 0 as the last argument, only on
            ' the registered path.
            cl_clear.TTS画(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, 0)

            'ログを残す
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報", IDINFO, "")

        Else


            Dim db As New OdbcDbIf
            ' The DELETE targets DIV = 0 for this key and 区分, not gdiv.
            Dim sql As String = "Delete From 別表V Where NENDO ='" & gﾈﾝﾄﾞ & "' And TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = 0 And 区分 = " & gikbn1 & ";"

            ' The delete runs only when cm.Refer2 returns 0 for the chosen FLG column of 東単有無表,
            ' matched by month, prefecture, insurer and the DIV from the 区分 mapping. The Try has
            ' no Catch, so a database error propagates out of this handler.
            If cm.Refer2("東単有無表", CLM, "TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & DIV, "") = 0 Then
                Try
                    db.Connect("kokuho")
                    db.ExecuteSql5(sql, -1)
                Finally
                    db.Disconnect()
                    db.Dispose()
                End Try
            End If

            'ログを残す
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報", IDINFO & "（キャンセル）", "")


        End If

        ' An empty return target falls back to TGMENU.aspx; otherwise the page stored in the
        ' session Param is used.
        If gmenu = "" Then
            Response.Redirect("TGMENU.aspx")       'メニュー画面に戻る

        Else
            Response.Redirect(gmenu)               'メニュー画面に戻る

        End If
    End Sub

    '****************************************
    '*       Window_Open関数                *
    '****************************************
    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")
        ' Registers a startup script that opens pName in a resizable 900×750 window named pTitle.
        ' Random.Next(99999) gives 0 to 99998, formatted to five digits (42 becomes "Key00042"),
        ' so two calls in one response rarely share a key and both scripts are emitted.
        Dim rno As New System.Random()
        Dim tno As Integer
        tno = rno.Next(99999)
        ' pName and pTitle are placed inside single-quoted JavaScript strings as they are, so they
        ' must not contain quotes or line breaks.
        ClientScript.RegisterStartupScript(Me.GetType(), "Key" & tno.ToString("00000"), "<script type='text/javascript'>window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>")
    End Sub

    '****************************************
    '*       JMsgBox関数                   *
    '****************************************
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        ' Only the second text is cleaned. Removing CR, LF and both quote kinds keeps it inside
        ' the single-quoted alert string below. pMsg1 is inserted unchanged, so callers pass fixed
        ' text.
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        ' The fixed key "Mess1" means only the first alert registered in a response is sent;
        ' ASP.NET ignores later blocks with the same type and key.
        ClientScript.RegisterClientScriptBlock(Me.GetType(), "Mess1", "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>")
    End Sub

    '****************************************
    '*       ReadOnlySet　関数               *
    '****************************************
    Private Sub ReadOnlySet()

        ' Locks fields by year and month on first load. In month 05, a month year equal to the
        ' fiscal year's year locks one group of fields, a month year later than it locks another,
        ' and 区分 2, 3 or 5 always locks V_56 to V_61 and V_67 to V_72. Locked boxes get the same
        ' background colour.
        Dim WK_NEN As String = gﾈﾝﾄﾞ.ToString("yyyy")
        Dim WK_GETU As String = gﾈﾝｹﾞﾂ.ToString("yyyy")
        Dim WK_M As String = gﾈﾝｹﾞﾂ.ToString("MM")

        Dim GAKU As Integer = 0
        Dim GAKU2 As Integer = 0

        'ReadOnly 制御
        If WK_M = "05" And WK_NEN = WK_GETU Then
            ' The years are compared as four-digit strings, which orders the same way as numbers.
            ' Only month 05 of the same year sets GAKU.
            GAKU = 1
        Else
            GAKU = 0
        End If

        ' GAKU and GAKU2 cannot both be 1, because the years cannot be equal and ordered at once.
        ' Any month other than 05 sets neither flag.
        If WK_M = "05" And WK_NEN < WK_GETU Then
            GAKU2 = 1
        Else
            GAKU2 = 0
        End If

        ' With GAKU set, four boxes in each group are locked (for example V_14 to V_17), while the
        ' group's lead box (V_12 and the like) stays editable.
        If GAKU = 1 Then

            V_14.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_14.ReadOnly = True
            V_15.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_15.ReadOnly = True
            V_16.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_16.ReadOnly = True
            V_17.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_17.ReadOnly = True

            V_25.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_25.ReadOnly = True
            V_26.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_26.ReadOnly = True
            V_27.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_27.ReadOnly = True
            V_28.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_28.ReadOnly = True

            V_36.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_36.ReadOnly = True
            V_37.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_37.ReadOnly = True
            V_38.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_38.ReadOnly = True
            V_39.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_39.ReadOnly = True


            V_47.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_47.ReadOnly = True
            V_48.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_48.ReadOnly = True
            V_49.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_49.ReadOnly = True
            V_50.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_50.ReadOnly = True

            V_301.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_301.ReadOnly = True
            V_302.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_302.ReadOnly = True
            V_303.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_303.ReadOnly = True
            V_305.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_305.ReadOnly = True


            V_58.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_58.ReadOnly = True
            V_59.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_59.ReadOnly = True
            V_60.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_60.ReadOnly = True
            V_61.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_61.ReadOnly = True

            V_69.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_69.ReadOnly = True
            V_70.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_70.ReadOnly = True
            V_71.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_71.ReadOnly = True
            V_72.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_72.ReadOnly = True


            V_91.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_91.ReadOnly = True
            V_92.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_92.ReadOnly = True
            V_93.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_93.ReadOnly = True
            V_94.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_94.ReadOnly = True


        End If

        ' With GAKU2 set, the reverse happens: only the lead box of each group is locked (V_12,
        ' V_23, V_34, V_45, V_300, V_56, V_67, V_89), and the other four stay editable.
        If GAKU2 = 1 Then

            V_12.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_12.ReadOnly = True

            V_23.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_23.ReadOnly = True

            V_34.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_34.ReadOnly = True

            V_45.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_45.ReadOnly = True

            V_300.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_300.ReadOnly = True

            V_56.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_56.ReadOnly = True

            V_67.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_67.ReadOnly = True

            V_89.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_89.ReadOnly = True

        End If

        ' Applied after the month rules and independent of them, so for these 区分 values both
        ' groups stay locked whatever the month flags left open.
        If gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5 Then
            V_56.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_56.ReadOnly = True
            V_58.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_58.ReadOnly = True
            V_59.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_59.ReadOnly = True
            V_60.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_60.ReadOnly = True
            V_61.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_61.ReadOnly = True

            V_67.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_67.ReadOnly = True
            V_69.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_69.ReadOnly = True
            V_70.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_70.ReadOnly = True
            V_71.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_71.ReadOnly = True
            V_72.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_72.ReadOnly = True

        End If


    End Sub

End Class
End Namespace
