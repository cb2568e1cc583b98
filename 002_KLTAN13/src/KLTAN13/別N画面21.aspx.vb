Imports System.Data.Odbc
Imports System.Web
Imports System.Reflection

Namespace KLTAN13
''' <summary>
''' Entry screen for one 別表N row chosen by the session parameters. It loads the row, checks the
''' figures and saves them under an UPDCHK stamp check, and recalculates through ClsKousing in the
''' same transaction. Leaving without a save deletes the DIV = 0 draft row unless 東単有無表 flags it.
''' </summary>
Public Class 別N画面21
    Inherits System.Web.UI.Page

    ' Used by Gamen_Check in place of the runtime IsNumeric. It accepts exactly the text that
    ' Decimal.Parse reads with the current culture, so every field that passes can be formatted.
    Private Shared Function IsNumeric(ByVal value As String) As Boolean
        ' Decimal.TryParse runs with its default number style and the current culture. It accepts
        ' surrounding spaces, a leading sign, thousands separators and a decimal point. It rejects
        ' an empty string, an exponent such as "1e3", and any value outside the Decimal range. The
        ' parsed value in d is thrown away, and only the Boolean result is returned. For example,
        ' "1,234" gives True, "" gives False and "12a" gives False.
        Dim d As Decimal
        Return Decimal.TryParse(value, d)
    End Function

    ''' <summary>
    ''' The user id from the session parameters. It is written into every error log line and into
    ''' both cm.Log_Put calls in 戻るボタン_Click.
    ''' </summary>
    Dim guserid As String
    ''' <summary>
    ''' Integer code compared with the TCD column in the select, update and delete statements. It is
    ''' padded to two digits for the TCD box and for gchkkey, and it is also handed to ClsKousing
    ''' and TanClass.
    ''' </summary>
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' Integer code compared with the HCD column in every statement on this page. It is padded to
    ''' three digits for the HCD box and for gchkkey.
    ''' </summary>
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' Date that picks the row through the TUKI column. It is joined into the SQL text as a Date,
    ''' so its default string form in the current culture is what the database compares. It also
    ''' feeds the header labels, gchkkey, the N_900 month and ClsKousing.
    ''' </summary>
    Dim gﾈﾝｹﾞﾂ As Date
    ''' <summary>
    ''' Date of which only the year part reaches gchkkey. It is otherwise used for the wareki
    ''' labels, the log calls and ClsKousing, and it takes no part in the 別表N row filter.
    ''' </summary>
    Dim gﾈﾝﾄﾞ As Date
    ''' <summary>
    ''' Matched against the DIV column by both the select and the update. It appears in gchkkey as
    ''' two digits, so 0 becomes "00".
    ''' </summary>
    Dim gdiv As Integer
    ''' <summary>
    ''' Redirect target when leaving the screen. If it is empty, 戻るボタン_Click falls back to
    ''' TGMENU.aspx.
    ''' </summary>
    Dim gmenu As String             'セッションパラメータ
    ''' <summary>
    ''' Matched against the 区分 column, passed to 別N更新21 and used by 戻るボタン_Click to pick the log
    ''' label and DIV. The code handles the values 0 to 5. In the heading, 0 is shown as "1".
    ''' </summary>
    Dim gikbn1 As Integer          '1:10月〜7月入力 2:8月〜3月入力
    Dim gikbn2 As Integer
    Dim gikbn3 As Integer
    Dim gskbn1 As String
    Dim gskbn2 As String
    Dim gskbn3 As String
    Dim gchkkey As String
    ''' <summary>
    ''' Nine-slot stamp array carried between requests in Session("UpdChk"). Slot 0 holds the stamp
    ''' being written and slot 1 holds the stamp last read from 別表N. Only slots 0 and 1 are used on
    ''' this page. 登録ボタン_Click copies exactly nine elements, so the length must stay nine.
    ''' </summary>
    Dim gupdchk() As String = {"", "", "", "", "", "", "", "", ""}
    ''' <summary>
    ''' Shared helper for master lookups (Refer, Refer2), wareki text, string cutting, SQL text
    ''' escaping and both kinds of logging. One instance is created for each page object, so for
    ''' each request.
    ''' </summary>
    Dim cm As New ClsCommon
    ''' <summary>
    ''' Replaced on every request by the copy in Session("Param"). The default created here is used
    ''' only until Page_Load overwrites it.
    ''' </summary>
    Dim pm As New ClsCommon.Param_Struct

    '**************************************
    '*     ページロード処理　　　　　     *
    '**************************************
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        '******
        'セッションタイムアウト確認
        '******
        Dim foundControl As Object   '.NETのバージョンを変更時に追加（2015/08/20）
        ' Without session parameters the page sends the user to the login page. Response.Redirect
        ' ends the request, so the assignments below never run with an empty pm.
        If Session("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            ' CType throws InvalidCastException if the session holds an object of another type
            ' under "Param". That exception would escape Page_Load, because nothing here catches
            ' it.
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If
        ' Page fields do not survive postbacks, so every request copies the selection again from
        ' the session parameters.
        guserid = pm.guserid
        ' Together with gikbn1 and gdiv, the two codes and gﾈﾝｹﾞﾂ pick the single 別表N row that
        ' Sql_Select_Set reads and Sql_Update_Set_01 writes. A change to any of them in the
        ' session parameters moves the page to a different row.
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ
        gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ
        ' The session value is copied as it is. No range check is made here, so an unexpected
        ' value simply matches no row and the boxes keep their markup text.
        gdiv = pm.gdiv
        gmenu = pm.gmenu
        gikbn1 = pm.gikbn1
        gikbn2 = pm.gikbn2
        gikbn3 = pm.gikbn3
        gskbn1 = pm.gskbn1
        gskbn2 = pm.gskbn2
        gskbn3 = pm.gskbn3

        ' Composite key of fiscal year (4 digits), month as yyyyMM (6), gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ (2, zero
        ' padded), gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ (3) and gdiv (2). Example: fiscal year 2023, ninth month of 2023,
        ' codes 13 and 5, div 0 gives "20232023091300500".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        ' Page fields are rebuilt on every request, so the stamps from the last load or save are
        ' restored from the session here. Without this, slot 1 would be empty on every postback.
        If Not (Session("UpdChk")) Is Nothing Then
            ' The key "UpdChk" is also written by 別M画面年2. The pair restored here is whatever the
            ' last screen in this session stored, and Gamen_Set overwrites it each time this page
            ' loads its row.
            gupdchk = Session("UpdChk")
        End If

        ' Runs on the first request only. Read-only flags, client attributes and the confirm text
        ' are kept in view state, so they need not be set again on postback.
        If Not Page.IsPostBack Then
            ' This confirm script also serves as a flag. 戻るボタン_Click checks whether OnClientClick
            ' is empty to choose between the saved path and the cancel path that deletes the draft
            ' row.
            Me.戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"

            ﾈﾝﾄﾞ.Visible = False
            ﾈﾝｹﾞﾂ.Visible = False
            ' N_900 is hidden but still filled by Gamen_Set from gﾈﾝｹﾞﾂ. Sql_Update_Set_01 parses
            ' it and writes it, so it must always hold digits.
            N_900.Visible = False
            ' TUKI is hidden. Gamen_Set fills it with gﾈﾝｹﾞﾂ in the same default text form that
            ' the SQL filter uses.
            TUKI.Visible = False
            ' N_5 is hidden and read only but is still written by the update, so it carries its
            ' loaded value back unchanged.
            N_5.ReadOnly = True
            N_5.Visible = False             '２行目３列目削除

            ' These four are read only and are not checked by Gamen_Check. The update still parses
            ' and writes them, so they round-trip the loaded figures. The first-focus search also
            ' skips them.
            N_91A.ReadOnly = True
            N_92A.ReadOnly = True
            N_93A.ReadOnly = True
            N_94A.ReadOnly = True


            'TextBoxにフォーカスが来たときに、すべてを選択状態にする
            N_2.Attributes.Add("onfocus", "this.select();")
            ' In the browser, this.select() highlights the whole figure when the box gets focus,
            ' so typing replaces a shown "0" or "1,234" instead of adding to it.
            N_3.Attributes.Add("onfocus", "this.select();")
            N_4.Attributes.Add("onfocus", "this.select();")
            N_5.Attributes.Add("onfocus", "this.select();")
            N_12.Attributes.Add("onfocus", "this.select();")
            N_13.Attributes.Add("onfocus", "this.select();")
            N_14.Attributes.Add("onfocus", "this.select();")
            N_15.Attributes.Add("onfocus", "this.select();")
            N_22.Attributes.Add("onfocus", "this.select();")
            N_23.Attributes.Add("onfocus", "this.select();")
            N_24.Attributes.Add("onfocus", "this.select();")
            N_25.Attributes.Add("onfocus", "this.select();")
            N_32.Attributes.Add("onfocus", "this.select();")
            N_33.Attributes.Add("onfocus", "this.select();")
            N_34.Attributes.Add("onfocus", "this.select();")
            N_35.Attributes.Add("onfocus", "this.select();")
            N_42.Attributes.Add("onfocus", "this.select();")
            N_43.Attributes.Add("onfocus", "this.select();")
            N_44.Attributes.Add("onfocus", "this.select();")
            N_45.Attributes.Add("onfocus", "this.select();")
            N_61A.Attributes.Add("onfocus", "this.select();")
            N_62A.Attributes.Add("onfocus", "this.select();")
            N_63A.Attributes.Add("onfocus", "this.select();")
            N_64A.Attributes.Add("onfocus", "this.select();")
            N_102.Attributes.Add("onfocus", "this.select();")
            N_103.Attributes.Add("onfocus", "this.select();")
            N_104.Attributes.Add("onfocus", "this.select();")
            N_105.Attributes.Add("onfocus", "this.select();")
            N_52.Attributes.Add("onfocus", "this.select();")
            N_53.Attributes.Add("onfocus", "this.select();")
            N_54.Attributes.Add("onfocus", "this.select();")
            N_55.Attributes.Add("onfocus", "this.select();")
            N_62.Attributes.Add("onfocus", "this.select();")
            N_63.Attributes.Add("onfocus", "this.select();")
            N_64.Attributes.Add("onfocus", "this.select();")
            N_65.Attributes.Add("onfocus", "this.select();")
            N_41A.Attributes.Add("onfocus", "this.select();")
            N_42A.Attributes.Add("onfocus", "this.select();")
            N_43A.Attributes.Add("onfocus", "this.select();")
            N_44A.Attributes.Add("onfocus", "this.select();")

            N_45A.Attributes.Add("onfocus", "this.select();")
            N_46A.Attributes.Add("onfocus", "this.select();")
            N_47A.Attributes.Add("onfocus", "this.select();")
            N_48A.Attributes.Add("onfocus", "this.select();")

            N_82.Attributes.Add("onfocus", "this.select();")
            N_83.Attributes.Add("onfocus", "this.select();")
            N_84.Attributes.Add("onfocus", "this.select();")
            N_85.Attributes.Add("onfocus", "this.select();")

            N_91A.Attributes.Add("onfocus", "this.select();")
            N_92A.Attributes.Add("onfocus", "this.select();")
            N_93A.Attributes.Add("onfocus", "this.select();")
            N_94A.Attributes.Add("onfocus", "this.select();")

            N_111.Attributes.Add("onfocus", "this.select();")
            N_112.Attributes.Add("onfocus", "this.select();")
            N_113.Attributes.Add("onfocus", "this.select();")
            N_114.Attributes.Add("onfocus", "this.select();")
            N_115.Attributes.Add("onfocus", "this.select();")

            N_101A.Attributes.Add("onfocus", "this.select();")
            N_102A.Attributes.Add("onfocus", "this.select();")
            N_103A.Attributes.Add("onfocus", "this.select();")
            N_104A.Attributes.Add("onfocus", "this.select();")
            N_105A.Attributes.Add("onfocus", "this.select();")
            N_106A.Attributes.Add("onfocus", "this.select();")
            N_107A.Attributes.Add("onfocus", "this.select();")

            ' The three free-text boxes get the same handler, so focusing one selects any existing
            ' note for overwriting.
            N_901.Attributes.Add("onfocus", "this.select();")
            N_902.Attributes.Add("onfocus", "this.select();")
            N_903.Attributes.Add("onfocus", "this.select();")

            WK17.Attributes.Add("onfocus", "this.select();")


            年月.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度　：　" & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & gﾈﾝｹﾞﾂ.ToString("M月")
            見出し.Text = "給付別表Ｎ表（" & If(gikbn1 = 0, "1", gikbn1) & "）"
            区分名.Text = cm.区分名表示1(gikbn1)

            ' The codes are padded to 2 and 3 digits for display and are also used as the master
            ' lookup conditions.
            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            ' The condition is built from the padded text, for example "TCD = 05", rather than
            ' from the Integer. TNM shows whatever cm.Refer returns for it.
            TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            ' HNM.Text set here is the name that 戻るボタン_Click later passes to both cm.Log_Put
            ' calls. It therefore has to be filled on the first request for the logs to carry it.
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text & " And HCD = " & HCD.Text, "")

            'データセット
            Call Data_Set()

            '最初のフォーカス
            For Each foundControl In Me.Page.Controls
                ' Searches only two levels of controls for the first visible, editable TextBox.
                ' Exit For ends only the inner loop, so the outer loop moves on to the next
                ' top-level control. This runs after the read-only flags are set and the data is
                ' loaded.
                For Each tbox As Object In foundControl.Controls
                    ' The type is compared by its exact full name, so a control derived from
                    ' TextBox does not match. Visible and ReadOnly are then read through late
                    ' binding on the Object variable.
                    If tbox.GetType.ToString = "System.Web.UI.WebControls.TextBox" Then
                        If tbox.Visible = True And tbox.ReadOnly = False Then
                            ' Each Focus call replaces the page's pending focus target. When
                            ' several top-level containers hold an editable box, the one found in
                            ' the last container is the one focused.
                            tbox.Focus()
                            Exit For
                        End If
                    End If
                Next
            Next
        End If

    End Sub

    '****************************************************
    'データセット（接続なし）
    '****************************************************
    Private Function Data_Set() As Boolean
        ' Overload with its own connection, used on the first load. If no row matches, the boxes
        ' keep their markup values and the session stamps are not refreshed. Errors are shown as
        ' an alert and the function returns False.
        Dim Rd As OdbcDataReader = Nothing
        Dim strSQL As String = ""          'SQL文格納

        ' This overload opens its own connection without a transaction. Only the first page load
        ' uses it.
        Dim db1 As New OdbcDbIf     'ＤＢ接続

        ' The result stays False when the Catch branch runs. Page_Load calls this overload with
        ' Call and ignores the result.
        Data_Set = False

        strSQL = Sql_Select_Set()

        Try
            db1.Connect("kokuho")
            ' The reader comes from ExecuteSql2 on this connection and is disposed in Finally on
            ' every path, including a failure before any row is read.
            Rd = db1.ExecuteSql2(strSQL, -1)

            ' Only the first row is read. If the filter matches more than one row, the others are
            ' ignored and the stamp in slot 1 comes from the first one.
            If Rd.HasRows = True Then
                Rd.Read()
                Gamen_Set(Rd)
            End If

            ' True is returned whether or not a row was found. When no row is found, Gamen_Set
            ' does not run, so the boxes and the session stamps stay as they were.
            Data_Set = True

        Catch ex As Exception
            ' The error becomes an alert and the page still renders. Nothing is logged on this
            ' path, unlike the transactional overload.
            JMsgBox("Data_Set", ex.Message)
        Finally
            db1.Disconnect()
            If Not Rd Is Nothing Then
                Rd.Dispose()
            End If
        End Try

    End Function


    '****************************************************
    'データセット（トランザクション用）
    '****************************************************
    Private Function Data_Set(db As OdbcDbIf) As Boolean
        ' Overload for the save transaction. It uses the caller's connection, so it sees the
        ' update that has not yet been committed. Errors are logged and rethrown so the caller
        ' rolls back.
        Dim Rd As OdbcDataReader = Nothing
        Dim strSQL As String = ""          'SQL文格納

        Data_Set = False
        Dim sFncName As String = MethodBase.GetCurrentMethod.Name

        '文字設定処理
        strSQL = Sql_Select_Set()

        Try
            ' This runs after Data_Update on the same connection and inside the same open
            ' transaction. Example: Data_Update writes stamp S and sets both slots to S. Gamen_Set
            ' then reads UPDCHK = S back, so slot 0 becomes "" and slot 1 stays S. The session
            ' ends up holding the stamp a second save must match.
            Rd = db.ExecuteSql2(strSQL, -1)

            If Rd.HasRows = True Then
                Rd.Read()
                ' The boxes are refilled from the stored values, so after a save the screen shows
                ' the figures as the database holds them within this transaction.
                Gamen_Set(Rd)
            End If

            ' The reader is closed here on success before returning, so the caller can go on to
            ' commit on the same connection. The Catch branch closes it on failure.
            Rd.Dispose()
            Data_Set = True

        Catch ex As Exception
            If Rd IsNot Nothing Then Rd.Dispose()
            Dim hostAddr As String = HttpContext.Current.Request.UserHostAddress
            Dim brow As String = Request.Browser.Browser & Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, hostAddr, brow, guserid, "別N画面21", sFncName, ex.Source, ex.Message))
            ' The same exception object is passed on to 登録ボタン_Click, whose Catch writes its own
            ' log line. A failure here is therefore logged twice, once under each method name.
            Throw ex
        End Try

    End Function

    '********************************************************
    '更新処理（Tangingaku2A_kara)
    '********************************************************
    Private Function Data_Update(db As OdbcDbIf) As Boolean
        Dim strSQL As String = ""          'SQL文格納

        ' The result stays False if anything throws, but the exception is always rethrown, so
        ' callers see the failure as an exception rather than as a return value.
        Data_Update = False
        Dim sFncName As String = MethodBase.GetCurrentMethod.Name

        Dim JDate As Date = Date.Now()
        ' Builds the new stamp from 19 characters of "yyyy/MM/dd HH:mm:ss" plus the millisecond
        ' count without zero padding, then keeps 20 characters. Only the first millisecond digit
        ' survives: 456 leaves "4", and 7 and 70 both leave "7". The cut cannot run short because
        ' at least one digit is always appended.
        gupdchk(0) = JDate.ToString("yyyy/MM/dd HH:mm:ss") & JDate.Millisecond
        gupdchk(0) = gupdchk(0).Substring(0, 20)

        '文字設定処理
        Try
            ' The SQL is built only after slot 0 holds the new stamp, because Sql_Update_Set_01
            ' writes gupdchk(0) as the new UPDCHK value. Building it earlier would write the old
            ' slot 0 value.
            strSQL = Sql_Update_Set_01()
            ' A zero result is taken to mean the stamp no longer matched. The exception reaches
            ' 登録ボタン_Click, which rolls back the whole save.
            If db.ExecuteSql5(strSQL, -1) = 0 Then
                ' This exception is caught by the Catch of this same method, logged there and
                ' rethrown. A stamp mismatch therefore reaches the log twice, here and in
                ' 登録ボタン_Click.
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            Else
                ' On success slot 1 takes the new stamp, so a second save from the same screen
                ' matches the row it has just written.
                gupdchk(1) = gupdchk(0)
                ' The session copy is updated before the transaction commits. If a later step
                ' fails, 登録ボタン_Click puts the pre-save snapshot back into the session.
                Session("UpdChk") = gupdchk
            End If
            ' Reached only when the update touched at least one row. 登録ボタン_Click does not read the
            ' return value.
            Data_Update = True

        Catch ex As Exception
            Dim hostAddr As String = HttpContext.Current.Request.UserHostAddress
            Dim brow As String = Request.Browser.Browser & Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, hostAddr, brow, guserid, "別N画面21", sFncName, ex.Source, ex.Message))
            Throw ex
        End Try

    End Function

    '****************************************************
    'セレクト文の生成
    '****************************************************
    Private Function Sql_Select_Set() As String
        ' The function name doubles as the result variable, and the statement is built by repeated
        ' concatenation.
        Sql_Select_Set = ""

        Sql_Select_Set = "select "
        ' Every column is given a tb1_ alias, and Gamen_Set reads the values only by these alias
        ' names. A column added here needs a matching Rd("tb1_...") read there, and a column read
        ' there must be listed here or the reader throws.
        Sql_Select_Set = Sql_Select_Set & " tb1.NENDO as tb1_NENDO"
        Sql_Select_Set = Sql_Select_Set & ",tb1.区分 as tb1_区分"
        Sql_Select_Set = Sql_Select_Set & ",tb1.TCD as tb1_TCD"
        Sql_Select_Set = Sql_Select_Set & ",tb1.HCD as tb1_HCD"
        ' The order of the select list does not matter, because every read in Gamen_Set is by
        ' alias and not by position.
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_3 as tb1_N_3"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_4 as tb1_N_4"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_12 as tb1_N_12"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_14 as tb1_N_14"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_15 as tb1_N_15"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_22 as tb1_N_22"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_23 as tb1_N_23"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_25 as tb1_N_25"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_32 as tb1_N_32"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_33 as tb1_N_33"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_34 as tb1_N_34"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_42 as tb1_N_42"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_43 as tb1_N_43"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_44 as tb1_N_44"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_45 as tb1_N_45"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_52 as tb1_N_52"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_53 as tb1_N_53"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_54 as tb1_N_54"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_55 as tb1_N_55"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_63 as tb1_N_63"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_64 as tb1_N_64"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_65 as tb1_N_65"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_41A as tb1_N_41A"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_43A as tb1_N_43A"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_44A as tb1_N_44A"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_82 as tb1_N_82"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_83 as tb1_N_83"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_85 as tb1_N_85"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_13 as tb1_N_13"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_24 as tb1_N_24"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_35 as tb1_N_35"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_62 as tb1_N_62"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_42A as tb1_N_42A"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_84 as tb1_N_84"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_2 as tb1_N_2"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_102 as tb1_N_102"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_103 as tb1_N_103"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_104 as tb1_N_104"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_105 as tb1_N_105"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_111 as tb1_N_111"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_112 as tb1_N_112"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_113 as tb1_N_113"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_114 as tb1_N_114"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_115 as tb1_N_115"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_901 as tb1_N_901"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_902 as tb1_N_902"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_903 as tb1_N_903"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_45A as tb1_N_45A"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_46A as tb1_N_46A"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_47A as tb1_N_47A"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_48A as tb1_N_48A"

        Sql_Select_Set = Sql_Select_Set & ",tb1.N_103A as tb1_N_103A"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_104A as tb1_N_104A"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_105A as tb1_N_105A"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_106A as tb1_N_106A"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_107A as tb1_N_107A"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_102A as tb1_N_102A"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_101A as tb1_N_101A"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_61A as tb1_N_61A"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_62A as tb1_N_62A"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_63A as tb1_N_63A"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_64A as tb1_N_64A"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_900 as tb1_N_900"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_5 as tb1_N_5"

        Sql_Select_Set = Sql_Select_Set & ",tb1.N_91A as tb1_N_91A"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_92A as tb1_N_92A"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_93A as tb1_N_93A"
        Sql_Select_Set = Sql_Select_Set & ",tb1.N_94A as tb1_N_94A"

        ' The row's current stamp. Gamen_Set keeps it in slot 1, and the update later matches
        ' UPDCHK against it.
        Sql_Select_Set = Sql_Select_Set & ",tb1.UPDCHK as tb1_UPDCHK"

        Sql_Select_Set = Sql_Select_Set & " from 別表N as tb1"
        ' gﾈﾝｹﾞﾂ is joined in as a Date, so TUKI is compared with its default text in the current
        ' culture. This select and the update filter on DIV = gdiv, and the cancel delete uses
        ' DIV = 0.
        Sql_Select_Set = Sql_Select_Set & "  where " & _
                                              " " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " = tb1.TCD" & _
                                              " and " & _
                                              " " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " = tb1.HCD" & _
                                              " and  " & _
                                              " '" & gﾈﾝｹﾞﾂ & "' = tb1.TUKI " & _
                                              " and " & _
                                              " tb1.区分 =  " & gikbn1 & _
                                              " And tb1.DIV = " & gdiv

        ' The statement ends with a semicolon, in the same style as the update and delete
        ' statements on this page.
        Sql_Select_Set = Sql_Select_Set & ";"
    End Function

    '****************************************************
    '画面への転送
    '****************************************************
    Private Function Gamen_Set(ByVal Rd As OdbcDataReader) As Boolean
        'MM
        N_900.Text = IIf(gﾈﾝｹﾞﾂ < CDate("2002/06/01"), DateAdd("M", -2, gﾈﾝｹﾞﾂ), DateAdd("M", -3, gﾈﾝｹﾞﾂ)).ToString.Substring(5, 2)
        ' Figures come back with thousands separators and no decimals, so 1234567 becomes
        ' "1,234,567"; NULL shows "0". Decimal.Parse in Sql_Update_Set_01 accepts the separators,
        ' so an unedited box saves back the same number.
        N_2.Text = IIf(IsDBNull(Rd("tb1_N_2")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_2")), "0")
        ' IIf evaluates both branches before choosing, so the formatting also runs for a NULL
        ' column. Only the "0" branch is kept in that case. A negative value shows with a minus
        ' sign, for example -1234 becomes "-1,234", and zero shows as "0" because the last
        ' placeholder is a 0.
        N_3.Text = IIf(IsDBNull(Rd("tb1_N_3")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_3")), "0")
        N_4.Text = IIf(IsDBNull(Rd("tb1_N_4")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_4")), "0")
        ' N_5 is filled even though it is hidden, so the update can write its loaded value back.
        N_5.Text = IIf(IsDBNull(Rd("tb1_N_5")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_5")), "0")
        N_12.Text = IIf(IsDBNull(Rd("tb1_N_12")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_12")), "0")
        N_13.Text = IIf(IsDBNull(Rd("tb1_N_13")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_13")), "0")
        N_14.Text = IIf(IsDBNull(Rd("tb1_N_14")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_14")), "0")
        N_15.Text = IIf(IsDBNull(Rd("tb1_N_15")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_15")), "0")
        N_22.Text = IIf(IsDBNull(Rd("tb1_N_22")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_22")), "0")
        N_23.Text = IIf(IsDBNull(Rd("tb1_N_23")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_23")), "0")
        N_24.Text = IIf(IsDBNull(Rd("tb1_N_24")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_24")), "0")
        N_25.Text = IIf(IsDBNull(Rd("tb1_N_25")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_25")), "0")
        N_32.Text = IIf(IsDBNull(Rd("tb1_N_32")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_32")), "0")
        N_33.Text = IIf(IsDBNull(Rd("tb1_N_33")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_33")), "0")
        N_34.Text = IIf(IsDBNull(Rd("tb1_N_34")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_34")), "0")
        N_35.Text = IIf(IsDBNull(Rd("tb1_N_35")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_35")), "0")
        N_42.Text = IIf(IsDBNull(Rd("tb1_N_42")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_42")), "0")
        N_43.Text = IIf(IsDBNull(Rd("tb1_N_43")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_43")), "0")
        N_44.Text = IIf(IsDBNull(Rd("tb1_N_44")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_44")), "0")
        N_45.Text = IIf(IsDBNull(Rd("tb1_N_45")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_45")), "0")
        ' The A-suffixed columns follow the same NULL-to-"0" rule and the same separator format as
        ' the plain numbered ones.
        N_61A.Text = IIf(IsDBNull(Rd("tb1_N_61A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_61A")), "0")
        N_62A.Text = IIf(IsDBNull(Rd("tb1_N_62A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_62A")), "0")
        N_63A.Text = IIf(IsDBNull(Rd("tb1_N_63A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_63A")), "0")
        N_64A.Text = IIf(IsDBNull(Rd("tb1_N_64A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_64A")), "0")
        N_102.Text = IIf(IsDBNull(Rd("tb1_N_102")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_102")), "0")
        N_103.Text = IIf(IsDBNull(Rd("tb1_N_103")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_103")), "0")
        N_104.Text = IIf(IsDBNull(Rd("tb1_N_104")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_104")), "0")
        N_105.Text = IIf(IsDBNull(Rd("tb1_N_105")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_105")), "0")
        N_52.Text = IIf(IsDBNull(Rd("tb1_N_52")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_52")), "0")
        N_53.Text = IIf(IsDBNull(Rd("tb1_N_53")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_53")), "0")
        N_54.Text = IIf(IsDBNull(Rd("tb1_N_54")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_54")), "0")
        N_55.Text = IIf(IsDBNull(Rd("tb1_N_55")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_55")), "0")
        N_62.Text = IIf(IsDBNull(Rd("tb1_N_62")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_62")), "0")
        N_63.Text = IIf(IsDBNull(Rd("tb1_N_63")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_63")), "0")
        N_64.Text = IIf(IsDBNull(Rd("tb1_N_64")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_64")), "0")
        N_65.Text = IIf(IsDBNull(Rd("tb1_N_65")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_65")), "0")
        N_41A.Text = IIf(IsDBNull(Rd("tb1_N_41A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_41A")), "0")
        N_42A.Text = IIf(IsDBNull(Rd("tb1_N_42A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_42A")), "0")
        N_43A.Text = IIf(IsDBNull(Rd("tb1_N_43A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_43A")), "0")
        N_44A.Text = IIf(IsDBNull(Rd("tb1_N_44A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_44A")), "0")
        N_45A.Text = IIf(IsDBNull(Rd("tb1_N_45A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_45A")), "0")
        N_46A.Text = IIf(IsDBNull(Rd("tb1_N_46A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_46A")), "0")
        N_47A.Text = IIf(IsDBNull(Rd("tb1_N_47A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_47A")), "0")
        N_48A.Text = IIf(IsDBNull(Rd("tb1_N_48A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_48A")), "0")
        N_82.Text = IIf(IsDBNull(Rd("tb1_N_82")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_82")), "0")
        N_83.Text = IIf(IsDBNull(Rd("tb1_N_83")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_83")), "0")
        N_84.Text = IIf(IsDBNull(Rd("tb1_N_84")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_84")), "0")
        N_85.Text = IIf(IsDBNull(Rd("tb1_N_85")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_85")), "0")
        ' These four read-only boxes are loaded here and never edited. Their text reaches the
        ' update only through this load.
        N_91A.Text = IIf(IsDBNull(Rd("tb1_N_91A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_91A")), "0")
        N_92A.Text = IIf(IsDBNull(Rd("tb1_N_92A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_92A")), "0")
        N_93A.Text = IIf(IsDBNull(Rd("tb1_N_93A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_93A")), "0")
        N_94A.Text = IIf(IsDBNull(Rd("tb1_N_94A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_94A")), "0")
        N_111.Text = IIf(IsDBNull(Rd("tb1_N_111")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_111")), "0")
        N_112.Text = IIf(IsDBNull(Rd("tb1_N_112")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_112")), "0")
        N_113.Text = IIf(IsDBNull(Rd("tb1_N_113")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_113")), "0")
        N_114.Text = IIf(IsDBNull(Rd("tb1_N_114")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_114")), "0")
        N_115.Text = IIf(IsDBNull(Rd("tb1_N_115")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_115")), "0")
        N_101A.Text = IIf(IsDBNull(Rd("tb1_N_101A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_101A")), "0")
        N_102A.Text = IIf(IsDBNull(Rd("tb1_N_102A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_102A")), "0")
        N_103A.Text = IIf(IsDBNull(Rd("tb1_N_103A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_103A")), "0")
        N_104A.Text = IIf(IsDBNull(Rd("tb1_N_104A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_104A")), "0")
        N_105A.Text = IIf(IsDBNull(Rd("tb1_N_105A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_105A")), "0")
        N_106A.Text = IIf(IsDBNull(Rd("tb1_N_106A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_106A")), "0")
        N_107A.Text = IIf(IsDBNull(Rd("tb1_N_107A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_N_107A")), "0")

        ' The text columns show an empty box instead of "0" when NULL.
        N_901.Text = IIf(IsDBNull(Rd("tb1_N_901")) = False, Rd("tb1_N_901"), "")
        N_902.Text = IIf(IsDBNull(Rd("tb1_N_902")) = False, Rd("tb1_N_902"), "")
        N_903.Text = IIf(IsDBNull(Rd("tb1_N_903")) = False, Rd("tb1_N_903"), "")

        ﾈﾝﾄﾞ.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度"
        ﾈﾝｹﾞﾂ.Text = cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & Val(gﾈﾝｹﾞﾂ.ToString("MM")) & "月"
        年月.Text = "  " & cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度 : " & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & gﾈﾝｹﾞﾂ.ToString("M月") & " (" & Val(N_900.Text) & "月診療分)"
        ' Assigning the Date to Text uses its default string conversion in the current culture,
        ' the same form the SQL filter joins in for TUKI.
        TUKI.Text = gﾈﾝｹﾞﾂ
        ' Precondition: UPDCHK must not be NULL, because converting DBNull to the String slot
        ' throws. Slot 0 is cleared so no earlier unsaved stamp is carried forward.
        gupdchk(0) = ""
        gupdchk(1) = Rd("tb1_UPDCHK")
        ' The session now holds "" in slot 0 and the row's stamp in slot 1. Page_Load restores
        ' this pair on each postback until the next save or load.
        Session("UpdChk") = gupdchk

        ' The result is always True when no exception occurs. Neither Data_Set overload reads it.
        Return True
    End Function
    '******************************************************************************
    '   画面入力データチェック
    '******************************************************************************
    Private Function Gamen_Check() As Boolean
        ' Every editable numeric box gets the same treatment. Full-width characters are narrowed.
        ' A non-numeric or empty entry is replaced by "0", and the first such box is remembered
        ' for focus. A valid entry is reformatted with separators. Checking continues after the
        ' first error, so every bad entry is reset before the alert. Example: "１２３４" becomes
        ' "1234", then "1,234".
        Dim ctlErrFlg As Boolean = False
        ' WC is set together with ctlErrFlg, so the Focus call below runs only when a control was
        ' recorded.
        Dim WC As System.Web.UI.WebControls.TextBox = Nothing

        ' Full-width digits, commas and signs are narrowed first, so an entry typed with a wide
        ' input method can pass the check. Example: "１，２３４" becomes "1,234".
        N_2.Text = StrConv(N_2.Text, VbStrConv.Narrow)
        ' IsNumeric here resolves to the Shared function of this class, so the test matches
        ' exactly what Decimal.Parse accepts a few statements later.
        If IsNumeric(N_2.Text) = False Then
            ' A box that fails is overwritten with "0", so the value the user typed is gone when
            ' the alert appears.
            N_2.Text = CStr(0)
            ' Only the first failing box, in the order the checks run, is remembered. Later
            ' failures are reset to "0" but do not move the focus.
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_2
            End If
        Else
            ' The value is reformatted as a whole number with separators. A fraction is rounded,
            ' so "12.6" becomes "13", and that rounded text is what Sql_Update_Set_01 later parses
            ' and saves. A leading sign is kept, so "-5" stays "-5".
            N_2.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_2.Text))
        End If
        N_3.Text = StrConv(N_3.Text, VbStrConv.Narrow)
        If IsNumeric(N_3.Text) = False Then
            N_3.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_3
            End If
        Else
            N_3.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_3.Text))
        End If
        N_4.Text = StrConv(N_4.Text, VbStrConv.Narrow)
        If IsNumeric(N_4.Text) = False Then
            N_4.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_4
            End If
        Else
            N_4.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_4.Text))
        End If
        N_12.Text = StrConv(N_12.Text, VbStrConv.Narrow)
        If IsNumeric(N_12.Text) = False Then
            N_12.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_12
            End If
        Else
            N_12.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_12.Text))
        End If
        N_13.Text = StrConv(N_13.Text, VbStrConv.Narrow)
        If IsNumeric(N_13.Text) = False Then
            N_13.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_13
            End If
        Else
            N_13.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_13.Text))
        End If
        N_14.Text = StrConv(N_14.Text, VbStrConv.Narrow)
        If IsNumeric(N_14.Text) = False Then
            N_14.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_14
            End If
        Else
            N_14.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_14.Text))
        End If
        N_15.Text = StrConv(N_15.Text, VbStrConv.Narrow)
        If IsNumeric(N_15.Text) = False Then
            N_15.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_15
            End If
        Else
            N_15.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_15.Text))
        End If
        N_22.Text = StrConv(N_22.Text, VbStrConv.Narrow)
        If IsNumeric(N_22.Text) = False Then
            N_22.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_22
            End If
        Else
            N_22.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_22.Text))
        End If
        N_23.Text = StrConv(N_23.Text, VbStrConv.Narrow)
        If IsNumeric(N_23.Text) = False Then
            N_23.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_23
            End If
        Else
            N_23.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_23.Text))
        End If
        N_24.Text = StrConv(N_24.Text, VbStrConv.Narrow)
        If IsNumeric(N_24.Text) = False Then
            N_24.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_24
            End If
        Else
            N_24.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_24.Text))
        End If
        N_25.Text = StrConv(N_25.Text, VbStrConv.Narrow)
        If IsNumeric(N_25.Text) = False Then
            N_25.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_25
            End If
        Else
            N_25.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_25.Text))
        End If
        N_32.Text = StrConv(N_32.Text, VbStrConv.Narrow)
        If IsNumeric(N_32.Text) = False Then
            N_32.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_32
            End If
        Else
            N_32.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_32.Text))
        End If
        N_33.Text = StrConv(N_33.Text, VbStrConv.Narrow)
        If IsNumeric(N_33.Text) = False Then
            N_33.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_33
            End If
        Else
            N_33.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_33.Text))
        End If
        N_34.Text = StrConv(N_34.Text, VbStrConv.Narrow)
        If IsNumeric(N_34.Text) = False Then
            N_34.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_34
            End If
        Else
            N_34.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_34.Text))
        End If
        N_35.Text = StrConv(N_35.Text, VbStrConv.Narrow)
        If IsNumeric(N_35.Text) = False Then
            N_35.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_35
            End If
        Else
            N_35.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_35.Text))
        End If
        N_42.Text = StrConv(N_42.Text, VbStrConv.Narrow)
        If IsNumeric(N_42.Text) = False Then
            N_42.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_42
            End If
        Else
            N_42.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_42.Text))
        End If
        N_43.Text = StrConv(N_43.Text, VbStrConv.Narrow)
        If IsNumeric(N_43.Text) = False Then
            N_43.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_43
            End If
        Else
            N_43.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_43.Text))
        End If
        N_44.Text = StrConv(N_44.Text, VbStrConv.Narrow)
        If IsNumeric(N_44.Text) = False Then
            N_44.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_44
            End If
        Else
            N_44.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_44.Text))
        End If
        N_45.Text = StrConv(N_45.Text, VbStrConv.Narrow)
        If IsNumeric(N_45.Text) = False Then
            N_45.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_45
            End If
        Else
            N_45.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_45.Text))
        End If
        ' The A-suffixed boxes are checked in the same way. Their place in this order decides
        ' whether one of them gets focus when an earlier box has also failed.
        N_61A.Text = StrConv(N_61A.Text, VbStrConv.Narrow)
        If IsNumeric(N_61A.Text) = False Then
            N_61A.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_61A
            End If
        Else
            N_61A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_61A.Text))
        End If
        N_62A.Text = StrConv(N_62A.Text, VbStrConv.Narrow)
        If IsNumeric(N_62A.Text) = False Then
            N_62A.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_62A
            End If
        Else
            N_62A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_62A.Text))
        End If
        N_63A.Text = StrConv(N_63A.Text, VbStrConv.Narrow)
        If IsNumeric(N_63A.Text) = False Then
            N_63A.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_63A
            End If
        Else
            N_63A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_63A.Text))
        End If
        N_64A.Text = StrConv(N_64A.Text, VbStrConv.Narrow)
        If IsNumeric(N_64A.Text) = False Then
            N_64A.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_64A
            End If
        Else
            N_64A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_64A.Text))
        End If
        N_102.Text = StrConv(N_102.Text, VbStrConv.Narrow)
        If IsNumeric(N_102.Text) = False Then
            N_102.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_102
            End If
        Else
            N_102.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_102.Text))
        End If
        N_103.Text = StrConv(N_103.Text, VbStrConv.Narrow)
        If IsNumeric(N_103.Text) = False Then
            N_103.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_103
            End If
        Else
            N_103.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_103.Text))
        End If
        N_104.Text = StrConv(N_104.Text, VbStrConv.Narrow)
        If IsNumeric(N_104.Text) = False Then
            N_104.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_104
            End If
        Else
            N_104.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_104.Text))
        End If
        N_105.Text = StrConv(N_105.Text, VbStrConv.Narrow)
        If IsNumeric(N_105.Text) = False Then
            N_105.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_105
            End If
        Else
            N_105.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_105.Text))
        End If
        N_52.Text = StrConv(N_52.Text, VbStrConv.Narrow)
        If IsNumeric(N_52.Text) = False Then
            N_52.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_52
            End If
        Else
            N_52.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_52.Text))
        End If
        N_53.Text = StrConv(N_53.Text, VbStrConv.Narrow)
        If IsNumeric(N_53.Text) = False Then
            N_53.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_53
            End If
        Else
            N_53.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_53.Text))
        End If
        N_54.Text = StrConv(N_54.Text, VbStrConv.Narrow)
        If IsNumeric(N_54.Text) = False Then
            N_54.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_54
            End If
        Else
            N_54.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_54.Text))
        End If
        N_55.Text = StrConv(N_55.Text, VbStrConv.Narrow)
        If IsNumeric(N_55.Text) = False Then
            N_55.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_55
            End If
        Else
            N_55.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_55.Text))
        End If
        N_62.Text = StrConv(N_62.Text, VbStrConv.Narrow)
        If IsNumeric(N_62.Text) = False Then
            N_62.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_62
            End If
        Else
            N_62.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_62.Text))
        End If
        N_63.Text = StrConv(N_63.Text, VbStrConv.Narrow)
        If IsNumeric(N_63.Text) = False Then
            N_63.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_63
            End If
        Else
            N_63.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_63.Text))
        End If
        N_64.Text = StrConv(N_64.Text, VbStrConv.Narrow)
        If IsNumeric(N_64.Text) = False Then
            N_64.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_64
            End If
        Else
            N_64.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_64.Text))
        End If
        N_65.Text = StrConv(N_65.Text, VbStrConv.Narrow)
        If IsNumeric(N_65.Text) = False Then
            N_65.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_65
            End If
        Else
            N_65.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_65.Text))
        End If
        N_41A.Text = StrConv(N_41A.Text, VbStrConv.Narrow)
        If IsNumeric(N_41A.Text) = False Then
            N_41A.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_41A
            End If
        Else
            N_41A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_41A.Text))
        End If
        N_42A.Text = StrConv(N_42A.Text, VbStrConv.Narrow)
        If IsNumeric(N_42A.Text) = False Then
            N_42A.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_42A
            End If
        Else
            N_42A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_42A.Text))
        End If
        N_43A.Text = StrConv(N_43A.Text, VbStrConv.Narrow)
        If IsNumeric(N_43A.Text) = False Then
            N_43A.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_43A
            End If
        Else
            N_43A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_43A.Text))
        End If
        N_44A.Text = StrConv(N_44A.Text, VbStrConv.Narrow)
        If IsNumeric(N_44A.Text) = False Then
            N_44A.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_44A
            End If
        Else
            N_44A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_44A.Text))
        End If

        ' N_45A to N_48A follow, with the same narrow, check, reset and reformat steps as every
        ' box above.
        N_45A.Text = StrConv(N_45A.Text, VbStrConv.Narrow)
        If IsNumeric(N_45A.Text) = False Then
            N_45A.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_45A
            End If
        Else
            N_45A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_45A.Text))
        End If
        N_46A.Text = StrConv(N_46A.Text, VbStrConv.Narrow)
        If IsNumeric(N_46A.Text) = False Then
            N_46A.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_46A
            End If
        Else
            N_46A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_46A.Text))
        End If
        N_47A.Text = StrConv(N_47A.Text, VbStrConv.Narrow)
        If IsNumeric(N_47A.Text) = False Then
            N_47A.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_47A
            End If
        Else
            N_47A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_47A.Text))
        End If
        N_48A.Text = StrConv(N_48A.Text, VbStrConv.Narrow)
        If IsNumeric(N_48A.Text) = False Then
            N_48A.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_48A
            End If
        Else
            N_48A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_48A.Text))
        End If

        ' The 80-series boxes come after the A group. The 90-series A boxes are left out, because
        ' they are read only.
        N_82.Text = StrConv(N_82.Text, VbStrConv.Narrow)
        If IsNumeric(N_82.Text) = False Then
            N_82.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_82
            End If
        Else
            N_82.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_82.Text))
        End If
        N_83.Text = StrConv(N_83.Text, VbStrConv.Narrow)
        If IsNumeric(N_83.Text) = False Then
            N_83.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_83
            End If
        Else
            N_83.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_83.Text))
        End If
        N_84.Text = StrConv(N_84.Text, VbStrConv.Narrow)
        If IsNumeric(N_84.Text) = False Then
            N_84.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_84
            End If
        Else
            N_84.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_84.Text))
        End If
        N_85.Text = StrConv(N_85.Text, VbStrConv.Narrow)
        If IsNumeric(N_85.Text) = False Then
            N_85.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_85
            End If
        Else
            N_85.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_85.Text))
        End If

        ' The 110-series and the 101A to 107A group end the numeric checks. N_107A is the last box
        ' that can receive the error focus.
        N_111.Text = StrConv(N_111.Text, VbStrConv.Narrow)
        If IsNumeric(N_111.Text) = False Then
            N_111.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_111
            End If
        Else
            N_111.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_111.Text))
        End If
        N_112.Text = StrConv(N_112.Text, VbStrConv.Narrow)
        If IsNumeric(N_112.Text) = False Then
            N_112.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_112
            End If
        Else
            N_112.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_112.Text))
        End If
        N_113.Text = StrConv(N_113.Text, VbStrConv.Narrow)
        If IsNumeric(N_113.Text) = False Then
            N_113.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_113
            End If
        Else
            N_113.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_113.Text))
        End If
        N_114.Text = StrConv(N_114.Text, VbStrConv.Narrow)
        If IsNumeric(N_114.Text) = False Then
            N_114.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_114
            End If
        Else
            N_114.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_114.Text))
        End If
        N_115.Text = StrConv(N_115.Text, VbStrConv.Narrow)
        If IsNumeric(N_115.Text) = False Then
            N_115.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_115
            End If
        Else
            N_115.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_115.Text))
        End If
        N_101A.Text = StrConv(N_101A.Text, VbStrConv.Narrow)
        If IsNumeric(N_101A.Text) = False Then
            N_101A.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_101A
            End If
        Else
            N_101A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_101A.Text))
        End If
        N_102A.Text = StrConv(N_102A.Text, VbStrConv.Narrow)
        If IsNumeric(N_102A.Text) = False Then
            N_102A.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_102A
            End If
        Else
            N_102A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_102A.Text))
        End If
        N_103A.Text = StrConv(N_103A.Text, VbStrConv.Narrow)
        If IsNumeric(N_103A.Text) = False Then
            N_103A.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_103A
            End If
        Else
            N_103A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_103A.Text))
        End If
        N_104A.Text = StrConv(N_104A.Text, VbStrConv.Narrow)
        If IsNumeric(N_104A.Text) = False Then
            N_104A.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_104A
            End If
        Else
            N_104A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_104A.Text))
        End If
        N_105A.Text = StrConv(N_105A.Text, VbStrConv.Narrow)
        If IsNumeric(N_105A.Text) = False Then
            N_105A.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_105A
            End If
        Else
            N_105A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_105A.Text))
        End If
        N_106A.Text = StrConv(N_106A.Text, VbStrConv.Narrow)
        If IsNumeric(N_106A.Text) = False Then
            N_106A.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_106A
            End If
        Else
            N_106A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_106A.Text))
        End If
        N_107A.Text = StrConv(N_107A.Text, VbStrConv.Narrow)
        If IsNumeric(N_107A.Text) = False Then
            N_107A.Text = CStr(0)
            If ctlErrFlg = False Then
                ctlErrFlg = True
                WC = N_107A
            End If
        Else
            N_107A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_107A.Text))
        End If

        ' The three text fields pass through cm.StrCut with each box's MaxLength before the update
        ' builds quoted strings from them.
        N_901.Text = cm.StrCut(N_901.Text, N_901.MaxLength)
        ' The cut uses each box's own MaxLength, so changing that property in the markup changes
        ' how much text reaches the update.
        N_902.Text = cm.StrCut(N_902.Text, N_902.MaxLength)
        N_903.Text = cm.StrCut(N_903.Text, N_903.MaxLength)

        ' A failing check ends the save before any connection is opened. The boxes keep their
        ' reset "0" values on screen.
        If ctlErrFlg = True Then
            ' The alert uses the fixed JMsgBox key, so this is the only message this click shows.
            JMsgBox("データチェック", "入力内容を確認して下さい。")
            ' WC is never Nothing here, because it is set at the same moment ctlErrFlg first
            ' becomes True.
            WC.Focus()
            ' Returning False makes 登録ボタン_Click exit before it takes the stamp snapshot or opens a
            ' connection.
            Gamen_Check = False
        Else
            ' True means every checked box now holds separator-formatted digits that Decimal.Parse
            ' can read.
            Gamen_Check = True
        End If

    End Function

    '****************************************************
    '更新文の生成（ＴａｎｇｉｎＧＡＫＵ２Ａ＿ｋａｒａ）
    '****************************************************
    Private Function Sql_Update_Set_01() As String
        ' Every numeric box is read with Decimal.Parse, so Gamen_Check must run first. Text that
        ' does not parse throws here, and the save is rolled back.
        Sql_Update_Set_01 = "UPDATE 別表N SET "

        '更新項目
        Sql_Update_Set_01 = Sql_Update_Set_01 & " N_900 =  " & Decimal.Parse(N_900.Text).ToString
        ' Parsing removes the separators that Gamen_Set and Gamen_Check added, so the box text
        ' "1,234" is written into the SQL as the bare number 1234.
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_2 =  " & Decimal.Parse(N_2.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_3 =  " & Decimal.Parse(N_3.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_4 =  " & Decimal.Parse(N_4.Text).ToString
        ' N_5 is hidden and not checked, so whatever Gamen_Set loaded, or "0" for NULL, is written
        ' back unchanged.
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_5 =  " & Decimal.Parse(N_5.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_12 =  " & Decimal.Parse(N_12.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_13 =  " & Decimal.Parse(N_13.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_14 =  " & Decimal.Parse(N_14.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_15 =  " & Decimal.Parse(N_15.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_22 =  " & Decimal.Parse(N_22.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_23 =  " & Decimal.Parse(N_23.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_24 =  " & Decimal.Parse(N_24.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_25 =  " & Decimal.Parse(N_25.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_32 =  " & Decimal.Parse(N_32.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_33 =  " & Decimal.Parse(N_33.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_34 =  " & Decimal.Parse(N_34.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_35 =  " & Decimal.Parse(N_35.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_42 =  " & Decimal.Parse(N_42.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_43 =  " & Decimal.Parse(N_43.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_44 =  " & Decimal.Parse(N_44.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_45 =  " & Decimal.Parse(N_45.Text).ToString
        ' The column names in SET match the box names one for one. Adding a box means adding it
        ' here, in Sql_Select_Set and in Gamen_Set.
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_61A =  " & Decimal.Parse(N_61A.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_62A =  " & Decimal.Parse(N_62A.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_63A =  " & Decimal.Parse(N_63A.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_64A =  " & Decimal.Parse(N_64A.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_102 =  " & Decimal.Parse(N_102.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_103 =  " & Decimal.Parse(N_103.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_104 =  " & Decimal.Parse(N_104.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_105 =  " & Decimal.Parse(N_105.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_52 =  " & Decimal.Parse(N_52.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_53 =  " & Decimal.Parse(N_53.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_54 =  " & Decimal.Parse(N_54.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_55 =  " & Decimal.Parse(N_55.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_62 =  " & Decimal.Parse(N_62.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_63 =  " & Decimal.Parse(N_63.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_64 =  " & Decimal.Parse(N_64.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_65 =  " & Decimal.Parse(N_65.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_41A =  " & Decimal.Parse(N_41A.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_42A =  " & Decimal.Parse(N_42A.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_43A =  " & Decimal.Parse(N_43A.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_44A =  " & Decimal.Parse(N_44A.Text).ToString

        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_45A =  " & Decimal.Parse(N_45A.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_46A =  " & Decimal.Parse(N_46A.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_47A =  " & Decimal.Parse(N_47A.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_48A =  " & Decimal.Parse(N_48A.Text).ToString

        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_82 =  " & Decimal.Parse(N_82.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_83 =  " & Decimal.Parse(N_83.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_84 =  " & Decimal.Parse(N_84.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_85 =  " & Decimal.Parse(N_85.Text).ToString

        ' These four read-only boxes are written back with their loaded values, so the update
        ' leaves those columns as they were.
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_91A =  " & Decimal.Parse(N_91A.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_92A =  " & Decimal.Parse(N_92A.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_93A =  " & Decimal.Parse(N_93A.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_94A =  " & Decimal.Parse(N_94A.Text).ToString

        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_111 =  " & Decimal.Parse(N_111.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_112 =  " & Decimal.Parse(N_112.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_113 =  " & Decimal.Parse(N_113.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_114 =  " & Decimal.Parse(N_114.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_115 =  " & Decimal.Parse(N_115.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_101A =  " & Decimal.Parse(N_101A.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_102A =  " & Decimal.Parse(N_102A.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_103A =  " & Decimal.Parse(N_103A.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_104A =  " & Decimal.Parse(N_104A.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_105A =  " & Decimal.Parse(N_105A.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_106A =  " & Decimal.Parse(N_106A.Text).ToString
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_107A =  " & Decimal.Parse(N_107A.Text).ToString

        ' The free-text columns are the only quoted values in SET. Each one goes through
        ' cm.SanitizeSQL before it is placed between the quotes.
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_901 = '" & cm.SanitizeSQL(N_901.Text) & "'"
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_902 = '" & cm.SanitizeSQL(N_902.Text) & "'"
        Sql_Update_Set_01 = Sql_Update_Set_01 & ",N_903 = '" & cm.SanitizeSQL(N_903.Text) & "'"

        Sql_Update_Set_01 = Sql_Update_Set_01 & ",UPDCHK = '" & gupdchk(0) & "'"
        Sql_Update_Set_01 = Sql_Update_Set_01 & "  where " & _
                                                " " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " = TCD" & _
                                                " and " & _
                                                " " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " = HCD" & _
                                                " and  " & _
                                                " '" & gﾈﾝｹﾞﾂ & "' = TUKI " & _
                                                " and " & _
                                                " 区分 =  " & gikbn1 & _
                                                " And DIV = " & gdiv
        ' The update writes the new stamp from slot 0 but matches only a row whose UPDCHK still
        ' equals slot 1, the stamp read when the screen was loaded. If another session saved in
        ' between, no row matches.
        Sql_Update_Set_01 = Sql_Update_Set_01 & " AND UPDCHK = '" & gupdchk(1) & "';"

    End Function
    '***************************************************************************
    '   更新処理（本体）
    '***************************************************************************
    Protected Sub 登録ボタン_Click(sender As Object, e As EventArgs) Handles 登録ボタン.Click
        ' Each click creates its own OdbcDbIf. It is connected inside the Try and disconnected in
        ' Finally.
        Dim db As New OdbcDbIf
        ' chkary(8) has nine elements, the same as gupdchk.
        Dim chkary(8) As String
        ' The method name is used both as the alert title on failure and as the method field of
        ' the log line.
        Dim sFncName As String = MethodBase.GetCurrentMethod.Name

        ' Gamen_Check must run first. It reformats every checked box so that Decimal.Parse in
        ' Sql_Update_Set_01 cannot fail on them.
        If Gamen_Check() = False Then
            Exit Sub
        Else

            ' Snapshot taken before Data_Update overwrites slots 0 and 1 and the session copy, so
            ' a failed save can put them back.
            Array.Copy(gupdchk, chkary, 9)
            '別N別表Nデータ更新
            Try
                ' The connection is opened inside the Try, so a failure to connect still reaches
                ' the Catch, the session restore and the alert.
                db.Connect("kokuho")
                ' One transaction covers the 別表N update, the recalculation and the reread, so all
                ' three commit or roll back together.
                db.BeginTransaction()
                'データ更新
                Data_Update(db)

                ' The recalculation gets the same connection, so it runs inside the open
                ' transaction. If it throws, the 別表N update is rolled back with it.
                Dim cst As New ClsKousing(db)
                ' The same codes and dates that select the 別表N row are set on the ClsKousing
                ' object before 別N更新21 runs. 区分 is passed as the argument.
                cst.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
                cst.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
                cst.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
                cst.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
                ' This runs after Data_Update, so the recalculation sees the newly written 別表N
                ' figures within the transaction.
                cst.別N更新21(gikbn1)

                'データセット
                Data_Set(db)

                ' The commit comes after the reread, so the boxes and the session stamp already
                ' reflect the stored row when the commit succeeds.
                db.CommitTransaction()
                ' An empty OnClientClick is what 戻るボタン_Click reads as "saved on this screen": the
                ' confirm prompt disappears and leaving no longer deletes the row. The property is
                ' kept in view state, so the change lasts for later postbacks.
                Me.戻るボタン.OnClientClick = ""
                ' This success message is registered only after the commit. The failure path
                ' registers its own message in the Catch branch instead.
                JMsgBox("データ登録", "入力したデータを登録しました。")
                ' Focus moves to the return button, whose confirm prompt has just been removed.
                Me.戻るボタン.Focus()
            Catch ex As Exception
                ' Restores the stamps from before this attempt, clears slot 0 and stores the
                ' result in the session. A retry after the rollback is then compared against the
                ' row as it was before this attempt.
                Array.Copy(chkary, gupdchk, 9)
                ' Trace: before the click the slots hold "" and S1. Data_Update changes both to
                ' S2, and the failure then restores "" and S1. After the rollback the row is back
                ' at S1, so a retry matches again.
                gupdchk(0) = String.Empty
                Session("UpdChk") = gupdchk
                ' The rollback comes after the session restore. Because the same snapshot is
                ' restored whichever step failed, the database row and the session stamp end up in
                ' step with each other.
                db.RollbackTransaction()
                Dim hostAddr As String = HttpContext.Current.Request.UserHostAddress
                Dim brow As String = Request.Browser.Browser & Request.Browser.Version
                ' This log line follows the same field order as the ones in Data_Set and
                ' Data_Update. A failure that started there shows up in the log twice.
                cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, hostAddr, brow, guserid, "別N画面21", sFncName, ex.Source, ex.Message))
                ' The alert shows the exception message. For a stamp mismatch, that is the
                ' "他のユーザが処理しました" text thrown in Data_Update.
                JMsgBox(sFncName, ex.Message)
            Finally
                ' The connection is closed on both the success and the failure path.
                db.Disconnect()
            End Try
        End If
    End Sub
    '***************************************************************************
    '   戻る処理（10-12行目背景に黄色セットのため）
    '***************************************************************************
    Protected Sub 戻るボタン_Click(sender As Object, e As EventArgs) Handles 戻るボタン.Click

        Dim logmsg As String = "入力処理"  '取り消し時のログメッセージ 
        ' wDiv stays 0 unless gikbn1 is 0 to 5. Each case maps gikbn1 to 20 plus its value, for
        ' example 3 gives 23 and the label "（70現役）".
        Dim wDiv As Integer = 0
        Dim gFlgKbn As String = ""

        logmsg = logmsg & "　別表Ｎ表"
        ' FLG03 is the column name passed to cm.Refer2 for the 東単有無表 lookup below.
        gFlgKbn = "FLG03"
        Select Case gikbn1
            Case 0
                logmsg = logmsg & "（全体）"
                wDiv = 20
            Case 1
                logmsg = logmsg & "（一般分）"
                wDiv = 21
            Case 2
                logmsg = logmsg & "（70一般）"
                wDiv = 22
            Case 3
                logmsg = logmsg & "（70現役）"
                wDiv = 23
            Case 4
                logmsg = logmsg & "（未就学）"
                wDiv = 24
            Case 5
                logmsg = logmsg & "（前高齢）"
                wDiv = 25
        End Select

        ' Empty only after 登録ボタン_Click has cleared it on this screen.
        If 戻るボタン.OnClientClick = "" Then
            ' TanClass.TTS画 is called only on the saved path, with the two codes, gﾈﾝｹﾞﾂ and 0.
            Dim tan As New TanClass
            tan.TTS画(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, 0)
            ' The saved path logs the label without a suffix. The cancel path below logs the same
            ' label with "（キャンセル）" added.
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報", logmsg, "")      '２）取り消し時の処理を追加
        Else
            ' This connection is opened only if the delete branch is taken. Its Finally both
            ' disconnects and disposes it.
            Dim dbObj As New OdbcDbIf

            ' The draft row is the one with DIV = 0 for this month, the two codes and 区分.
            Dim TukiSelect As String = "Delete From 別表N Where TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = 0 And 区分 = " & gikbn1 & ";"

            ' The draft row is deleted only when cm.Refer2 returns 0 for column FLG03 of 東単有無表 at
            ' the DIV chosen above. Any other result keeps the row; the empty Then branch is how
            ' "keep" is expressed.
            If cm.Refer2("東単有無表", gFlgKbn, "TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & wDiv, "") <> 0 Then
            Else
                Try
                    dbObj.Connect("kokuho")
                    dbObj.ExecuteSql5(TukiSelect, -1)
                Finally
                    dbObj.Disconnect()
                    dbObj.Dispose()
                End Try
            End If

            ' The cancel entry is written whether or not the draft row was deleted.
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報", logmsg & "（キャンセル）", "")  '２）取り消し時の処理を追加
        End If

        ' gmenu comes from the session parameters; an empty value falls back to TGMENU.aspx.
        ' Redirect ends the response, so nothing after it runs.
        If gmenu <> "" Then
            ' Response.Redirect ends the request, so the Else branch is reached only when gmenu is
            ' empty.
            Response.Redirect(gmenu)
        Else
            Response.Redirect("TGMENU.aspx")
        End If
    End Sub

    '********************************************************
    '印刷画面処理
    '********************************************************
    Private Sub Window_Open(pName As String, Optional pTitle As String = "印刷画面")
        ' A new Random is created on each call, and only its first number is used, for the script
        ' key.
        Dim wrnd As New Random
        Dim wURL As String
        Dim wWinName As String
        ' Next(99999) gives 0 to 99998, padded to five digits for the script key. A different key
        ' per call lets several windows be registered in one request.
        Dim wNum As Integer = wrnd.Next(99999)
        Dim wkey As String = "Key" & wNum.ToString("00000")

        ' The title becomes the window name in window.open. A second call with the same title
        ' targets the window already opened under that name instead of opening another.
        wWinName = pTitle
        wURL = pName

        ' A startup script is emitted near the end of the form, so the window opens after the
        ' page's elements have been written out.
        ClientScript.RegisterStartupScript(Me.GetType(), wkey, _
                        "<script type='text/javascript'>" _
                      & "window.open('" & wURL & "','" & wWinName _
                      & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')" _
                      & "</script>")
    End Sub


    '********************************************************
    '   aleat表示URL
    '********************************************************
    Private Sub JMsgBox(pMsg1 As String, pMsg2 As String)
        ' CR, LF and both quote characters are removed so the message cannot end the alert('...')
        ' literal or break the line. The "\n" in the script puts the title and the message on
        ' separate lines of the alert.
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        ' The fixed key "Mess1" means only the first message registered in a request is sent to
        ' the browser. ASP.NET ignores a second block with the same type and key.
        ClientScript.RegisterClientScriptBlock(Me.GetType(), "Mess1", "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>")

    End Sub
End Class
End Namespace
