Namespace KLTAN13
''' <summary>
''' Edits one row of 別表N. The row is chosen by prefecture, insurer, processing month, category
''' gikbn1 and DIV gdiv, all copied from the session parameter structure on each request. The first
''' request loads the row into text boxes, locks some boxes by category and focuses the first
''' editable one. 登録ボタン normalises the boxes in Gamen_Check, then in one transaction writes them
''' under an UPDCHK stamp guard, runs the ClsKousing recalculation and reloads. 戻るボタン either starts
''' the transfer after a save or may delete the DIV 0 row, then redirects to the calling menu.
''' </summary>
Public Class 別N画面32
    Inherits System.Web.UI.Page

    ' Used by Gamen_Check in place of the runtime IsNumeric. It accepts exactly the text that
    ' Decimal.Parse reads with the current culture, so every field that passes can be formatted.
    Private Shared Function IsNumeric(ByVal value As String) As Boolean
        ' d receives the parsed value but is thrown away. Only the success flag matters, and
        ' Gamen_Check parses the same text again once it passes.
        Dim d As Decimal
        ' TryParse with no style argument reads the text with the current culture. It allows
        ' surrounding spaces, a leading or trailing sign, a decimal point and group separators,
        ' but no exponent or parentheses. An empty or blank box returns False, and Gamen_Check
        ' turns that into 0.
        Return Decimal.TryParse(value, d)
    End Function

#Region " 変数宣言 "
    '
    '   変数設定
    '
    Dim guserid As String               'ユーザＩＤ
    ''' <summary>
    ''' Shown as two digits in TCD but written bare into every WHERE clause, so prefecture 5 appears
    ''' in the SQL as 5, not "05".
    ''' </summary>
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer      '都道府県
    ''' <summary>
    ''' Shown as three digits in HCD. Like the prefecture, it is written unpadded into the SELECT,
    ''' UPDATE and DELETE conditions and into the 東単有無表 check.
    ''' </summary>
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer          '保険者
    ''' <summary>
    ''' gﾈﾝｹﾞﾂ is the processing month and gﾈﾝﾄﾞ the fiscal year, both taken from the session
    ''' parameters.
    ''' </summary>
    Dim gﾈﾝｹﾞﾂ As Date, gﾈﾝﾄﾞ As Date    '処理年月
    ''' <summary>
    ''' Selects the DIV column in the SELECT and UPDATE. The DELETE in 戻るボタン_Click does not use it
    ''' and always targets DIV 0, while its 東単有無表 check uses iDiv instead.
    ''' </summary>
    Dim gdiv As Integer                 '入力区分
    ''' <summary>
    ''' Page that 戻るボタン_Click redirects to after its work. Page_Load copies it from the session on
    ''' every request.
    ''' </summary>
    Dim gmenu As String                 '呼出し元メニュー
    ''' <summary>
    ''' Drives most of the category-specific behaviour. It sets the heading number (0 is shown as
    ''' 1), the 区分 condition in every query, which boxes ReadOnlySet locks, the log label and iDiv
    ''' in 戻るボタン_Click, and the 1-or-0 flag passed to TTS画 (1 only for category 4).
    ''' </summary>
    Dim gikbn1 As Integer               '１入力区分表示
    Dim gikbn2 As Integer               '２入力区分表示
    Dim gikbn3 As Integer               '３入力区分表示
    Dim gskbn1 As String                '１送信区分表示
    Dim gskbn2 As String                '２送信区分表示
    Dim gskbn3 As String                '３送信区分表示
    ''' <summary>
    ''' Built on every load from five parts: the four-digit fiscal year, the six-digit year and
    ''' month, the two-digit prefecture, the three-digit insurer and the two-digit input division.
    ''' That gives 17 digits. For example, prefecture 5, insurer 7 and division 1 contribute "05",
    ''' "007" and "01".
    ''' </summary>
    Dim gchkkey As String               '排他制御用キー
    ''' <summary>
    ''' Slot 0 holds the stamp about to be written and slot 1 the stamp expected in UPDCHK. The
    ''' other slots are not used on this screen, but all nine are copied.
    ''' </summary>
    Dim gupdchk() As String = {"", "", "", "", "", "", "", "", ""}  'Updateチェック用（０：更新時、１：参照時）

    ''' <summary>
    ''' The page calls GetWareki, Refer, Refer2, 区分名表示1, StrCut, SanitizeSQL, LogWrite, Log_Put and
    ''' ErrorLogMessageFormat on this object.
    ''' </summary>
    Dim cm As New ClsCommon             '共通処理クラス
    ''' <summary>
    ''' Overwritten in Page_Load from Session("Param") on every request that has a session. Every
    ''' g-prefixed field below is then copied from it.
    ''' </summary>
    Dim pm As ClsCommon.Param_Struct = New ClsCommon.Param_Struct
    '
#End Region

#Region " フォームロード"
    '
    ' フォームロード時処理
    '
    ' NOTE:	ページを初めて読込む時処理します
    '
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        '
        ''セッション情報を変数に設定
        '
        'Sessionタイムアウト時
        If Session("Param") Is Nothing Then
            'ログイン画面に遷移
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            '変数値をセット
            Me.pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If
        ' Reached only when a session exists, because Response.Redirect above ends the request.
        guserid = pm.guserid
        ' The fields are copied afresh on each request, postbacks included. A change made to
        ' Session("Param") between requests therefore takes effect on this page's next postback.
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
        '
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")
        ' The stamp pair travels between requests in the session, not in view state. With no
        ' entry, the nine empty strings from the field initialiser stay in place, and an UPDATE
        ' would then compare UPDCHK against an empty string.
        If Not Session("UpdChk") Is Nothing Then
            ' The session entry must hold a String array, or CType raises an InvalidCastException
            ' and the load fails.
            gupdchk = CType(Session("UpdChk"), String())
        End If

        ' Runs on the first request only. Later postbacks keep these settings through view state.
        If Not IsPostBack Then
            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"
            'データチェック用コード
            ﾈﾝﾄﾞ.Visible = False : ﾈﾝｹﾞﾂ.Visible = False : N_900.Visible = False : TUKI.Visible = False
            ' N_91A to N_94A are display-only and skipped by Gamen_Check, yet Sql_Update_Set_01
            ' still writes them back.
            N_91A.ReadOnly = True : N_92A.ReadOnly = True : N_93A.ReadOnly = True : N_94A.ReadOnly = True
            ' Selecting the contents on focus lets typed digits replace the old figure.
            N_2.Attributes.Add("onfocus", "this.select();")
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
            N_109A.Attributes.Add("onfocus", "this.select();")
            N_110A.Attributes.Add("onfocus", "this.select();")
            N_111A.Attributes.Add("onfocus", "this.select();")
            N_112A.Attributes.Add("onfocus", "this.select();")
            N_113A.Attributes.Add("onfocus", "this.select();")
            N_114A.Attributes.Add("onfocus", "this.select();")
            N_115A.Attributes.Add("onfocus", "this.select();")
            N_116A.Attributes.Add("onfocus", "this.select();")
            N_82.Attributes.Add("onfocus", "this.select();")
            N_83.Attributes.Add("onfocus", "this.select();")
            N_84.Attributes.Add("onfocus", "this.select();")
            N_85.Attributes.Add("onfocus", "this.select();")
            ' N_91A to N_94A get the same handler even though they were made read-only just above.
            ' For them, focusing only highlights the figure.
            N_91A.Attributes.Add("onfocus", "this.select();")
            N_92A.Attributes.Add("onfocus", "this.select();")
            N_93A.Attributes.Add("onfocus", "this.select();")
            N_94A.Attributes.Add("onfocus", "this.select();")
            N_111.Attributes.Add("onfocus", "this.select();")
            N_112.Attributes.Add("onfocus", "this.select();")
            N_113.Attributes.Add("onfocus", "this.select();")
            N_114.Attributes.Add("onfocus", "this.select();")
            N_115.Attributes.Add("onfocus", "this.select();")
            ' The three free-text note boxes also select their whole contents on focus, so typing
            ' replaces the existing note.
            N_901.Attributes.Add("onfocus", "this.select();")
            N_902.Attributes.Add("onfocus", "this.select();")
            N_903.Attributes.Add("onfocus", "this.select();")
            WK17.Attributes.Add("onfocus", "this.select();")
            '
            年月.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度　：　" &
                             cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & gﾈﾝｹﾞﾂ.ToString("M月")
            見出し.Text = " 給付別表Ｎ表（" & If(gikbn1 = 0, "1", gikbn1) & "）"
            区分名.Text = cm.区分名表示1(gikbn1)
            ' Codes are zero-padded for display. In the Refer conditions they are numeric
            ' literals, so "05" still compares as 5.
            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            ' Refer receives the master table, the column to fetch and a WHERE fragment built from
            ' TCD.Text. That is why TCD must be filled on the line above before this lookup.
            TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            ' The insurer lookup filters on both codes, so both TCD and HCD must already hold
            ' their padded values when this fragment is built.
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text & " And HCD = " & HCD.Text, "")
            ' Data_Set must come before ReadOnlySet, and ReadOnlySet before the focus search, so
            ' that locked boxes are not picked.
            Data_Set()
            ' ReadOnlySet changes only colours and ReadOnly flags. It runs on the first request
            ' only, and both settings then persist through view state on postbacks.
            ReadOnlySet()
            '入力可能な最初のテキストボックスにフォーカス
            For Each controlWk In Page.Controls
                ' Only the page's children and their direct children are searched.
                For Each Ctrl As Object In controlWk.Controls
                    ' The type name must match exactly, so a control derived from TextBox is not
                    ' considered. Ctrl is Object, so Visible and ReadOnly are read late-bound, and
                    ' the plain And evaluates both of them.
                    If Ctrl.GetType().ToString() = "System.Web.UI.WebControls.TextBox" AndAlso (Ctrl.Visible = True And Ctrl.ReadOnly = False) Then
                        Ctrl.Focus()
                        ' Exit For leaves only the inner loop. The outer loop moves on, so each
                        ' later container that holds an editable box also calls Focus.
                        Exit For
                    End If
                Next
            Next
        End If
    End Sub
#End Region

#Region "データセット"
    '
    'データのセット処理
    '
    Private Function Data_Set() As Boolean
        ' With no row, the boxes and the session stamp stay as they were and the function still
        ' returns True. An exception shows a message and returns False.
        Dim Rd As System.Data.Odbc.OdbcDataReader = Nothing
        Dim strSQL As String = ""
        ' Unlike the overload that takes db, this one opens and closes its own connection to
        ' "kokuho". It therefore runs outside any transaction.
        Dim db As New OdbcDbIf
        ' Assigning the function name sets the result. It stays False when the Catch path exits
        ' early.
        Data_Set = False

        'データ取得用SQL文作成
        strSQL = Sql_Select_Set()
        ' The statement is built before Try. Sql_Select_Set only joins text and field values, so
        ' that step does not touch the database.
        Try
            '対象レコードの取得
            db.Connect("kokuho")
            ' Only the first row is read. If more than one row matched the key, the rest would be
            ' ignored.
            Rd = db.ExecuteSql2(strSQL, -1)

            '取得成功（データあり）の場合
            If Rd.HasRows = True Then
                'データの読込
                Rd.Read()
                '画面表示
                Call Gamen_Set(Rd)
            End If
            Data_Set = True

        Catch ex As Exception
            ' The exception text reaches the user through JMsgBox, which strips quotes and line
            ' breaks. Page_Load calls this method as a statement and ignores the Boolean it
            ' returns.
            Call JMsgBox("Data_Set", ex.Message)
            ' Exit Function still runs the Finally block, so the connection is closed and the
            ' reader disposed on failure too.
            Exit Function

        Finally
            'データベース切断
            db.Disconnect()
            ' Rd is still Nothing when Connect or ExecuteSql2 throws, so this check guards the
            ' Dispose. The connection is closed before the reader is disposed.
            If Not Rd Is Nothing Then
                Rd.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Uses the caller's connection and transaction so it sees the uncommitted update. It logs and
    ''' rethrows so the caller rolls back.
    ''' </summary>
    Private Function Data_Set(ByVal db As OdbcDbIf) As Boolean
        Dim Rd As System.Data.Odbc.OdbcDataReader = Nothing
        Dim strSQL As String = ""
        ' Because the Catch block rethrows, False is never actually returned. The caller sees
        ' either True or an exception.
        Data_Set = False
        '
        'メソッド名取得
        Dim strSrcName As String
        ' GetCurrentMethod().Name gives "Data_Set" for both overloads, so the log line does not
        ' say which overload failed.
        strSrcName = System.Reflection.MethodBase.GetCurrentMethod().Name
        '
        'データ取得用SQL文作成
        strSQL = Sql_Select_Set()
        ' As in the other overload, a missing row is not an error. The boxes keep the values just
        ' written, and gupdchk keeps the stamp Data_Update stored.
        Try
            '対象レコードの取得
            Rd = db.ExecuteSql2(strSQL, -1)

            '取得成功（データあり）の場合
            If Rd.HasRows = True Then
                'データの読込
                Rd.Read()
                '画面表示
                Call Gamen_Set(Rd)
            End If
            ' The reader is disposed here, not in a Finally block. Both this success path and the
            ' Catch path release it before control returns to the caller, which still holds the
            ' connection.
            Rd.Dispose()
            Data_Set = True
        Catch oExcept As Exception
            ' Disposing before logging means the reader is already closed while the exception
            ' travels up to the rollback in 登録ボタン_Click.
            If Rd IsNot Nothing Then Rd.Dispose()
            'エラーログ出力
            Dim UserHostAddress As String = System.Web.HttpContext.Current.Request.UserHostAddress
            ' This reads the same request as the line above, once through the page's Request
            ' property and once through HttpContext.Current.
            Dim BrowserInfo As String = Request.Browser.Browser & Request.Browser.Version
            ' ErrorLogMessageFormat is filled with seven values in a fixed order: host address,
            ' browser, user, screen name, method, exception source and message.
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, UserHostAddress, BrowserInfo, guserid, "別N画面32", strSrcName, oExcept.Source, oExcept.Message))
            ' Rethrowing after logging lets 登録ボタン_Click roll back and show the message.
            Throw oExcept

        End Try
    End Function
#End Region

#Region "UPDATE　Function"
    '
    'データのＵＰＤＡＴＥ処理
    '
    Private Function Data_Update(ByVal db As OdbcDbIf) As Boolean
        Dim strSQL As String = ""
        ' As in Data_Set(db), failures are rethrown, so this False never reaches 登録ボタン_Click. That
        ' caller ignores the return value anyway.
        Data_Update = False
        '
        'メソッド名取得
        Dim strSrcName As String
        ' The name "Data_Update" becomes the method field of the log line written in the Catch
        ' below.
        strSrcName = System.Reflection.MethodBase.GetCurrentMethod().Name
        '
        'UPDCHK設定
        Dim jnow As DateTime = DateTime.Now
        ' The new stamp is the 19-character "yyyy/MM/dd HH:mm:ss" text followed by the millisecond
        ' count, cut to 20 characters. Only the first digit of the milliseconds survives, so 7 ms
        ' and 734 ms both add "7".
        gupdchk(0) = jnow.ToString("yyyy/MM/dd HH:mm:ss") & jnow.Millisecond
        ' Millisecond adds at least one digit to the formatted date, so the text is long enough
        ' for a 20-character cut. The stamp is set before Try, so it already sits in slot 0 when
        ' the UPDATE text is built.
        gupdchk(0) = gupdchk(0).Substring(0, 20)
        'データ更新用SQL文作成
        Try
            '対象レコードの更新
            strSQL = Sql_Update_Set_01()
            ' A zero result means the stamp no longer matches or the row is absent. The exception
            ' sends 登録ボタン_Click to its rollback path and shows this text to the user.
            If db.ExecuteSql5(strSQL, -1) = 0 Then
                '排他エラー
                ' 例外を発生させる
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            End If
            ' The new stamp becomes the expected one only after a successful write, so the next
            ' save from this page compares against what was just written.
            gupdchk(1) = gupdchk(0)
            ' From here on the session holds the new stamp as the expected one. If a later step in
            ' the same transaction fails, 登録ボタン_Click copies the previous pair back into the
            ' session.
            Session("UpdChk") = gupdchk
            Data_Update = True
        Catch oExcept As Exception
            'エラーログ出力
            Dim UserHostAddress As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim BrowserInfo As String = Request.Browser.Browser & Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, UserHostAddress, BrowserInfo, guserid, "別N画面32", strSrcName, oExcept.Source, oExcept.Message))
            ' 登録ボタン_Click logs the same exception again under its own method name. A failed update
            ' is therefore written to the log twice, once from here and once from the handler.
            Throw oExcept
        End Try
    End Function
#End Region

#Region "データ取得用SQL文作成"
    '
    'データ取得用SQL文作成
    '
    Private Function Sql_Select_Set() As String
        ' Builds the same statement each time it is called, from fields Page_Load copied. Both
        ' Data_Set overloads use it, so the first load and the re-read after saving address the
        ' same row.
        Dim strSQL As String = ""

        'データ取得用SQL文（SELECT)
        strSQL = "select "
        ' Each column is given a tb1_ alias, and Gamen_Set reads columns by those alias names. A
        ' column added here must be read there under exactly the same alias.
        strSQL &= " tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.区分 as tb1_区分"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        ' The order of the columns does not matter, because Gamen_Set looks every value up by name
        ' rather than by position.
        strSQL &= ",tb1.N_3 as tb1_N_3"
        strSQL &= ",tb1.N_4 as tb1_N_4"
        strSQL &= ",tb1.N_5 as tb1_N_5"
        strSQL &= ",tb1.N_12 as tb1_N_12"
        strSQL &= ",tb1.N_14 as tb1_N_14"
        strSQL &= ",tb1.N_15 as tb1_N_15"
        strSQL &= ",tb1.N_22 as tb1_N_22"
        strSQL &= ",tb1.N_23 as tb1_N_23"
        strSQL &= ",tb1.N_25 as tb1_N_25"
        strSQL &= ",tb1.N_32 as tb1_N_32"
        strSQL &= ",tb1.N_33 as tb1_N_33"
        strSQL &= ",tb1.N_34 as tb1_N_34"
        strSQL &= ",tb1.N_42 as tb1_N_42"
        strSQL &= ",tb1.N_43 as tb1_N_43"
        strSQL &= ",tb1.N_44 as tb1_N_44"
        strSQL &= ",tb1.N_45 as tb1_N_45"
        strSQL &= ",tb1.N_52 as tb1_N_52"
        strSQL &= ",tb1.N_53 as tb1_N_53"
        strSQL &= ",tb1.N_54 as tb1_N_54"
        strSQL &= ",tb1.N_55 as tb1_N_55"
        strSQL &= ",tb1.N_63 as tb1_N_63"
        strSQL &= ",tb1.N_64 as tb1_N_64"
        strSQL &= ",tb1.N_65 as tb1_N_65"
        strSQL &= ",tb1.N_41A as tb1_N_41A"
        strSQL &= ",tb1.N_43A as tb1_N_43A"
        strSQL &= ",tb1.N_44A as tb1_N_44A"
        strSQL &= ",tb1.N_82 as tb1_N_82"
        strSQL &= ",tb1.N_83 as tb1_N_83"
        strSQL &= ",tb1.N_85 as tb1_N_85"
        strSQL &= ",tb1.N_13 as tb1_N_13"
        strSQL &= ",tb1.N_24 as tb1_N_24"
        strSQL &= ",tb1.N_35 as tb1_N_35"
        strSQL &= ",tb1.N_62 as tb1_N_62"
        strSQL &= ",tb1.N_42A as tb1_N_42A"
        strSQL &= ",tb1.N_84 as tb1_N_84"
        strSQL &= ",tb1.N_2 as tb1_N_2"
        strSQL &= ",tb1.N_102 as tb1_N_102"
        strSQL &= ",tb1.N_103 as tb1_N_103"
        strSQL &= ",tb1.N_104 as tb1_N_104"
        strSQL &= ",tb1.N_105 as tb1_N_105"
        strSQL &= ",tb1.N_111 as tb1_N_111"
        strSQL &= ",tb1.N_112 as tb1_N_112"
        strSQL &= ",tb1.N_113 as tb1_N_113"
        strSQL &= ",tb1.N_114 as tb1_N_114"
        strSQL &= ",tb1.N_115 as tb1_N_115"
        strSQL &= ",tb1.N_901 as tb1_N_901"
        strSQL &= ",tb1.N_902 as tb1_N_902"
        strSQL &= ",tb1.N_903 as tb1_N_903"
        strSQL &= ",tb1.N_45A as tb1_N_45A"
        strSQL &= ",tb1.N_46A as tb1_N_46A"
        strSQL &= ",tb1.N_47A as tb1_N_47A"
        strSQL &= ",tb1.N_48A as tb1_N_48A"
        strSQL &= ",tb1.N_61A as tb1_N_61A"
        strSQL &= ",tb1.N_62A as tb1_N_62A"
        strSQL &= ",tb1.N_63A as tb1_N_63A"
        strSQL &= ",tb1.N_64A as tb1_N_64A"
        ' N_900 is selected, but Gamen_Set fills that box by computing a month from gﾈﾝｹﾞﾂ rather
        ' than from this column.
        strSQL &= ",tb1.N_900 as tb1_N_900"
        strSQL &= ",tb1.N_91A as tb1_N_91A"
        strSQL &= ",tb1.N_92A as tb1_N_92A"
        strSQL &= ",tb1.N_93A as tb1_N_93A"
        strSQL &= ",tb1.N_94A as tb1_N_94A"
        strSQL &= ",tb1.N_109A as tb1_N_109A"
        strSQL &= ",tb1.N_110A as tb1_N_110A"
        strSQL &= ",tb1.N_111A as tb1_N_111A"
        strSQL &= ",tb1.N_112A as tb1_N_112A"
        strSQL &= ",tb1.N_113A as tb1_N_113A"
        strSQL &= ",tb1.N_114A as tb1_N_114A"
        strSQL &= ",tb1.N_115A as tb1_N_115A"
        strSQL &= ",tb1.N_116A as tb1_N_116A"
        ' Gamen_Set copies this stamp into gupdchk(1). The next UPDATE must find that value still
        ' in the row.
        strSQL &= ",tb1.UPDCHK as tb1_UPDCHK"

        ' 別表N is the only table read. The WHERE clause uses the same five key values as the
        ' UPDATE, which adds only the stamp condition.
        strSQL &= " from 別表N as tb1"
        ' The WHERE values are concatenated into the text. gﾈﾝｹﾞﾂ is converted by the current
        ' culture and compared with TUKI, so that text must match how TUKI is stored.
        strSQL &= "  where " & " " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " = tb1.TCD" &
                         " and " & " " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " = tb1.HCD" &
                         " and  " & " '" & gﾈﾝｹﾞﾂ & "' = tb1.TUKI " &
                         " and  tb1.区分 = " & " " & gikbn1 &
                         " And tb1.DIV = " & gdiv
        ' The trailing semicolon is sent to the driver as part of the statement text.
        strSQL &= ";"
        '
        Return strSQL
    End Function
#End Region

#Region "画面表示処理"
    '
    '画面表示処理
    '
    Private Function Gamen_Set(ByVal Rd As System.Data.Odbc.OdbcDataReader) As Boolean

        'データ表示
        N_900.Text = IIf(gﾈﾝｹﾞﾂ < CDate("2002/06/01"), DateAdd("M", -2, gﾈﾝｹﾞﾂ), DateAdd("M", -3, gﾈﾝｹﾞﾂ)).ToString.Substring(5, 2)
        ' The N_900 line above stores a month number. It is the processing month minus two before
        ' the cut-over date in the expression, and minus three from that date on. It is taken as
        ' characters 6 and 7 of the date's text, so it depends on a yyyy/MM/dd culture format; a
        ' May month after the cut-over gives "02". Each amount below is shown grouped with no
        ' decimals, and NULL shows as "0"; for example 1234567 shows as "1,234,567".
        N_2.Text = IIf(Not IsDBNull(Rd("tb1_N_2")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_2")), "0")
        ' Rd(name) looks the alias up by name, so a misspelt alias throws and the load ends in
        ' Data_Set's Catch. IIf evaluates both branches, so String.Format also runs on NULL; it
        ' formats DBNull as empty text, and the "0" branch is then chosen.
        N_3.Text = IIf(Not IsDBNull(Rd("tb1_N_3")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_3")), "0")
        N_4.Text = IIf(Not IsDBNull(Rd("tb1_N_4")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_4")), "0")
        N_5.Text = IIf(Not IsDBNull(Rd("tb1_N_5")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_5")), "0")
        N_12.Text = IIf(Not IsDBNull(Rd("tb1_N_12")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_12")), "0")
        N_13.Text = IIf(Not IsDBNull(Rd("tb1_N_13")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_13")), "0")
        N_14.Text = IIf(Not IsDBNull(Rd("tb1_N_14")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_14")), "0")
        N_15.Text = IIf(Not IsDBNull(Rd("tb1_N_15")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_15")), "0")
        N_22.Text = IIf(Not IsDBNull(Rd("tb1_N_22")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_22")), "0")
        N_23.Text = IIf(Not IsDBNull(Rd("tb1_N_23")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_23")), "0")
        N_24.Text = IIf(Not IsDBNull(Rd("tb1_N_24")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_24")), "0")
        N_25.Text = IIf(Not IsDBNull(Rd("tb1_N_25")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_25")), "0")
        N_32.Text = IIf(Not IsDBNull(Rd("tb1_N_32")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_32")), "0")
        N_33.Text = IIf(Not IsDBNull(Rd("tb1_N_33")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_33")), "0")
        N_34.Text = IIf(Not IsDBNull(Rd("tb1_N_34")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_34")), "0")
        N_35.Text = IIf(Not IsDBNull(Rd("tb1_N_35")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_35")), "0")
        N_42.Text = IIf(Not IsDBNull(Rd("tb1_N_42")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_42")), "0")
        N_43.Text = IIf(Not IsDBNull(Rd("tb1_N_43")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_43")), "0")
        N_44.Text = IIf(Not IsDBNull(Rd("tb1_N_44")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_44")), "0")
        N_45.Text = IIf(Not IsDBNull(Rd("tb1_N_45")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_45")), "0")
        ' An untouched whole-number value saves back unchanged, because Gamen_Check and
        ' Sql_Update_Set_01 both read the grouped form. A stored fraction such as 12.4 is shown as
        ' "12", and that rounded figure is what gets saved.
        N_61A.Text = IIf(Not IsDBNull(Rd("tb1_N_61A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_61A")), "0")
        N_62A.Text = IIf(Not IsDBNull(Rd("tb1_N_62A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_62A")), "0")
        N_63A.Text = IIf(Not IsDBNull(Rd("tb1_N_63A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_63A")), "0")
        N_64A.Text = IIf(Not IsDBNull(Rd("tb1_N_64A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_64A")), "0")
        N_102.Text = IIf(Not IsDBNull(Rd("tb1_N_102")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_102")), "0")
        N_103.Text = IIf(Not IsDBNull(Rd("tb1_N_103")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_103")), "0")
        N_104.Text = IIf(Not IsDBNull(Rd("tb1_N_104")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_104")), "0")
        N_105.Text = IIf(Not IsDBNull(Rd("tb1_N_105")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_105")), "0")
        N_52.Text = IIf(Not IsDBNull(Rd("tb1_N_52")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_52")), "0")
        N_53.Text = IIf(Not IsDBNull(Rd("tb1_N_53")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_53")), "0")
        N_54.Text = IIf(Not IsDBNull(Rd("tb1_N_54")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_54")), "0")
        N_55.Text = IIf(Not IsDBNull(Rd("tb1_N_55")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_55")), "0")
        N_62.Text = IIf(Not IsDBNull(Rd("tb1_N_62")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_62")), "0")
        N_63.Text = IIf(Not IsDBNull(Rd("tb1_N_63")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_63")), "0")
        N_64.Text = IIf(Not IsDBNull(Rd("tb1_N_64")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_64")), "0")
        N_65.Text = IIf(Not IsDBNull(Rd("tb1_N_65")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_65")), "0")
        ' The A-suffixed amounts are loaded here even for categories 2 to 5. ReadOnlySet locks
        ' them only after this method has returned.
        N_41A.Text = IIf(Not IsDBNull(Rd("tb1_N_41A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_41A")), "0")
        N_42A.Text = IIf(Not IsDBNull(Rd("tb1_N_42A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_42A")), "0")
        N_43A.Text = IIf(Not IsDBNull(Rd("tb1_N_43A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_43A")), "0")
        N_44A.Text = IIf(Not IsDBNull(Rd("tb1_N_44A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_44A")), "0")
        N_45A.Text = IIf(Not IsDBNull(Rd("tb1_N_45A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_45A")), "0")
        N_46A.Text = IIf(Not IsDBNull(Rd("tb1_N_46A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_46A")), "0")
        N_47A.Text = IIf(Not IsDBNull(Rd("tb1_N_47A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_47A")), "0")
        N_48A.Text = IIf(Not IsDBNull(Rd("tb1_N_48A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_48A")), "0")
        N_109A.Text = IIf(Not IsDBNull(Rd("tb1_N_109A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_109A")), "0")
        N_110A.Text = IIf(Not IsDBNull(Rd("tb1_N_110A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_110A")), "0")
        N_111A.Text = IIf(Not IsDBNull(Rd("tb1_N_111A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_111A")), "0")
        N_112A.Text = IIf(Not IsDBNull(Rd("tb1_N_112A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_112A")), "0")
        N_113A.Text = IIf(Not IsDBNull(Rd("tb1_N_113A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_113A")), "0")
        N_114A.Text = IIf(Not IsDBNull(Rd("tb1_N_114A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_114A")), "0")
        N_115A.Text = IIf(Not IsDBNull(Rd("tb1_N_115A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_115A")), "0")
        N_116A.Text = IIf(Not IsDBNull(Rd("tb1_N_116A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_116A")), "0")
        ' N_82 to N_85 are never locked by ReadOnlySet, so every category can edit them.
        N_82.Text = IIf(Not IsDBNull(Rd("tb1_N_82")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_82")), "0")
        N_83.Text = IIf(Not IsDBNull(Rd("tb1_N_83")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_83")), "0")
        N_84.Text = IIf(Not IsDBNull(Rd("tb1_N_84")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_84")), "0")
        N_85.Text = IIf(Not IsDBNull(Rd("tb1_N_85")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_85")), "0")
        ' N_91A to N_94A are filled like the other amounts. They are read-only from Page_Load, so
        ' these loaded figures are what Sql_Update_Set_01 writes back.
        N_91A.Text = IIf(Not IsDBNull(Rd("tb1_N_91A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_91A")), "0")
        N_92A.Text = IIf(Not IsDBNull(Rd("tb1_N_92A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_92A")), "0")
        N_93A.Text = IIf(Not IsDBNull(Rd("tb1_N_93A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_93A")), "0")
        N_94A.Text = IIf(Not IsDBNull(Rd("tb1_N_94A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_94A")), "0")
        ' N_111 to N_115 are separate boxes from N_111A to N_115A. The plain ones stay editable in
        ' every category, while the A-suffixed ones are locked for categories 2 to 5.
        N_111.Text = IIf(Not IsDBNull(Rd("tb1_N_111")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_111")), "0")
        N_112.Text = IIf(Not IsDBNull(Rd("tb1_N_112")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_112")), "0")
        N_113.Text = IIf(Not IsDBNull(Rd("tb1_N_113")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_113")), "0")
        N_114.Text = IIf(Not IsDBNull(Rd("tb1_N_114")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_114")), "0")
        N_115.Text = IIf(Not IsDBNull(Rd("tb1_N_115")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_115")), "0")
        ' Free-text columns are copied as they are and shown empty when NULL.
        N_901.Text = IIf(Not IsDBNull(Rd("tb1_N_901")), Rd("tb1_N_901"), "")
        ' IIf returns Object here, so the column value is converted to a string implicitly when it
        ' is assigned to Text.
        N_902.Text = IIf(Not IsDBNull(Rd("tb1_N_902")), Rd("tb1_N_902"), "")
        N_903.Text = IIf(Not IsDBNull(Rd("tb1_N_903")), Rd("tb1_N_903"), "")
        ﾈﾝﾄﾞ.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度"
        ﾈﾝｹﾞﾂ.Text = cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & Val(gﾈﾝｹﾞﾂ.ToString("MM")) & "月"
        年月.Text = "  " & cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度 : " & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & gﾈﾝｹﾞﾂ.ToString("M月") & " (" & Val(N_900.Text) & "月診療分)"
        ' TUKI holds the month in the same culture-dependent text form that the queries compare
        ' with tb1.TUKI. Page_Load hides the box.
        TUKI.Text = gﾈﾝｹﾞﾂ
        'UPDCHK設定
        gupdchk(0) = ""
        ' Takes the stamp the row carries now; the next save must present it. A NULL UPDCHK cannot
        ' be converted to String and raises an exception here.
        gupdchk(1) = Rd("tb1_UPDCHK")
        ' The stamp is kept in the user's session rather than in this page instance. Two tabs open
        ' in the same session therefore share one expected stamp.
        Session("UpdChk") = gupdchk
        ' Always returns True. Failures reach the Data_Set that called this method as exceptions.
        Return True
    End Function
#End Region

#Region "入力チェック"
    '
    '   入力チェック処理
    '
    Private Function Gamen_Check() As Boolean

        ' Every numeric box goes through the same steps. It is narrowed from full width to half
        ' width, then checked. A bad or empty value is replaced by 0, and the first bad box
        ' receives focus. All boxes are processed even after an error, so every bad one is reset.
        ' Valid values are rewritten in grouped form with fractions rounded: "１２．５" becomes "12.5"
        ' and then "13".
        Gamen_Check = False
        'エラー時フォーカスセットコントロール
        Dim fc As System.Web.UI.WebControls.TextBox = Nothing
        '***** ｴﾗｰﾌﾗｸﾞ "TRUE"（ｴﾗｰあり） *****
        Dim flag As Boolean = False

        '項目数分チェックを行う
        N_2.Text = StrConv(N_2.Text, VbStrConv.Narrow, 0)
        ' IsNumeric accepts grouped input such as "1,234", so values shown with separators pass
        ' unchanged.
        If Not IsNumeric(N_2.Text) Then '数値チェック
            ' Assigning the integer 0 to Text stores the string "0", which parses cleanly later in
            ' Sql_Update_Set_01.
            N_2.Text = 0
            ' The colon places both statements inside the single-line If. fc is therefore set only
            ' on the first failure, and focus goes to the earliest bad box.
            If Not flag Then flag = True : fc = N_2
        Else
            ' Decimal.Parse cannot fail here, because IsNumeric has just accepted the same text
            ' under the same culture. A negative such as "-1234" is rewritten as "-1,234".
            N_2.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_2.Text))
        End If
        '
        N_3.Text = StrConv(N_3.Text, VbStrConv.Narrow, 0)
        ' A box holding only spaces fails, because TryParse finds no digits, and it becomes "0".
        If Not IsNumeric(N_3.Text) Then '数値チェック
            N_3.Text = 0
            If Not flag Then flag = True : fc = N_3
        Else
            N_3.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_3.Text))
        End If
        '
        N_4.Text = StrConv(N_4.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_4.Text) Then '数値チェック
            N_4.Text = 0
            If Not flag Then flag = True : fc = N_4
        Else
            N_4.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_4.Text))
        End If
        '
        N_5.Text = StrConv(N_5.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_5.Text) Then '数値チェック
            N_5.Text = 0
            If Not flag Then flag = True : fc = N_5
        Else
            N_5.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_5.Text))
        End If
        '
        N_12.Text = StrConv(N_12.Text, VbStrConv.Narrow, 0)
        ' Text too large for Decimal, such as thirty nines, makes TryParse return False. It is
        ' reset to 0 like any other non-numeric input, without raising an overflow.
        If Not IsNumeric(N_12.Text) Then '数値チェック
            N_12.Text = 0
            If Not flag Then flag = True : fc = N_12
        Else
            N_12.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_12.Text))
        End If
        '
        N_13.Text = StrConv(N_13.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_13.Text) Then '数値チェック
            N_13.Text = 0
            If Not flag Then flag = True : fc = N_13
        Else
            N_13.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_13.Text))
        End If
        '
        N_14.Text = StrConv(N_14.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_14.Text) Then '数値チェック
            N_14.Text = 0
            If Not flag Then flag = True : fc = N_14
        Else
            N_14.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_14.Text))
        End If
        '
        N_15.Text = StrConv(N_15.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_15.Text) Then '数値チェック
            N_15.Text = 0
            If Not flag Then flag = True : fc = N_15
        Else
            N_15.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_15.Text))
        End If
        '
        N_22.Text = StrConv(N_22.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_22.Text) Then '数値チェック
            N_22.Text = 0
            If Not flag Then flag = True : fc = N_22
        Else
            N_22.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_22.Text))
        End If
        '
        N_23.Text = StrConv(N_23.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_23.Text) Then '数値チェック
            N_23.Text = 0
            If Not flag Then flag = True : fc = N_23
        Else
            N_23.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_23.Text))
        End If
        '
        N_24.Text = StrConv(N_24.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_24.Text) Then '数値チェック
            N_24.Text = 0
            If Not flag Then flag = True : fc = N_24
        Else
            N_24.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_24.Text))
        End If
        '
        N_25.Text = StrConv(N_25.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_25.Text) Then '数値チェック
            N_25.Text = 0
            If Not flag Then flag = True : fc = N_25
        Else
            N_25.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_25.Text))
        End If
        '
        N_32.Text = StrConv(N_32.Text, VbStrConv.Narrow, 0)
        ' A trailing sign is allowed by the parse style, so "5-" passes and is rewritten as "-5".
        If Not IsNumeric(N_32.Text) Then '数値チェック
            N_32.Text = 0
            If Not flag Then flag = True : fc = N_32
        Else
            N_32.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_32.Text))
        End If
        '
        N_33.Text = StrConv(N_33.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_33.Text) Then '数値チェック
            N_33.Text = 0
            If Not flag Then flag = True : fc = N_33
        Else
            N_33.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_33.Text))
        End If
        '
        N_34.Text = StrConv(N_34.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_34.Text) Then '数値チェック
            N_34.Text = 0
            If Not flag Then flag = True : fc = N_34
        Else
            N_34.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_34.Text))
        End If
        '
        N_35.Text = StrConv(N_35.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_35.Text) Then '数値チェック
            N_35.Text = 0
            If Not flag Then flag = True : fc = N_35
        Else
            N_35.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_35.Text))
        End If
        '
        N_42.Text = StrConv(N_42.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_42.Text) Then '数値チェック
            N_42.Text = 0
            If Not flag Then flag = True : fc = N_42
        Else
            N_42.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_42.Text))
        End If
        '
        N_43.Text = StrConv(N_43.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_43.Text) Then '数値チェック
            N_43.Text = 0
            If Not flag Then flag = True : fc = N_43
        Else
            N_43.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_43.Text))
        End If
        '
        N_44.Text = StrConv(N_44.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_44.Text) Then '数値チェック
            N_44.Text = 0
            If Not flag Then flag = True : fc = N_44
        Else
            N_44.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_44.Text))
        End If
        '
        N_45.Text = StrConv(N_45.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_45.Text) Then '数値チェック
            N_45.Text = 0
            If Not flag Then flag = True : fc = N_45
        Else
            N_45.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_45.Text))
        End If
        '
        N_61A.Text = StrConv(N_61A.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_61A.Text) Then '数値チェック
            N_61A.Text = 0
            If Not flag Then flag = True : fc = N_61A
        Else
            N_61A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_61A.Text))
        End If
        '
        N_62A.Text = StrConv(N_62A.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_62A.Text) Then '数値チェック
            N_62A.Text = 0
            If Not flag Then flag = True : fc = N_62A
        Else
            N_62A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_62A.Text))
        End If
        '
        N_63A.Text = StrConv(N_63A.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_63A.Text) Then '数値チェック
            N_63A.Text = 0
            If Not flag Then flag = True : fc = N_63A
        Else
            N_63A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_63A.Text))
        End If
        '
        N_64A.Text = StrConv(N_64A.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_64A.Text) Then '数値チェック
            N_64A.Text = 0
            If Not flag Then flag = True : fc = N_64A
        Else
            N_64A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_64A.Text))
        End If
        '
        N_102.Text = StrConv(N_102.Text, VbStrConv.Narrow, 0)
        ' Parentheses are not part of the accepted style, so "(100)" fails and becomes "0" rather
        ' than -100.
        If Not IsNumeric(N_102.Text) Then '数値チェック
            N_102.Text = 0
            If Not flag Then flag = True : fc = N_102
        Else
            N_102.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_102.Text))
        End If
        '
        N_103.Text = StrConv(N_103.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_103.Text) Then '数値チェック
            N_103.Text = 0
            If Not flag Then flag = True : fc = N_103
        Else
            N_103.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_103.Text))
        End If
        '
        N_104.Text = StrConv(N_104.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_104.Text) Then '数値チェック
            N_104.Text = 0
            If Not flag Then flag = True : fc = N_104
        Else
            N_104.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_104.Text))
        End If
        '
        N_105.Text = StrConv(N_105.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_105.Text) Then '数値チェック
            N_105.Text = 0
            If Not flag Then flag = True : fc = N_105
        Else
            N_105.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_105.Text))
        End If
        '
        N_52.Text = StrConv(N_52.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_52.Text) Then '数値チェック
            N_52.Text = 0
            If Not flag Then flag = True : fc = N_52
        Else
            N_52.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_52.Text))
        End If
        '
        N_53.Text = StrConv(N_53.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_53.Text) Then '数値チェック
            N_53.Text = 0
            If Not flag Then flag = True : fc = N_53
        Else
            N_53.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_53.Text))
        End If
        '
        N_54.Text = StrConv(N_54.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_54.Text) Then '数値チェック
            N_54.Text = 0
            If Not flag Then flag = True : fc = N_54
        Else
            N_54.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_54.Text))
        End If
        '
        N_55.Text = StrConv(N_55.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_55.Text) Then '数値チェック
            N_55.Text = 0
            If Not flag Then flag = True : fc = N_55
        Else
            N_55.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_55.Text))
        End If
        '
        N_62.Text = StrConv(N_62.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_62.Text) Then '数値チェック
            N_62.Text = 0
            If Not flag Then flag = True : fc = N_62
        Else
            N_62.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_62.Text))
        End If
        '
        N_63.Text = StrConv(N_63.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_63.Text) Then '数値チェック
            N_63.Text = 0
            If Not flag Then flag = True : fc = N_63
        Else
            N_63.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_63.Text))
        End If
        '
        N_64.Text = StrConv(N_64.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_64.Text) Then '数値チェック
            N_64.Text = 0
            If Not flag Then flag = True : fc = N_64
        Else
            N_64.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_64.Text))
        End If
        '
        N_65.Text = StrConv(N_65.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_65.Text) Then '数値チェック
            N_65.Text = 0
            If Not flag Then flag = True : fc = N_65
        Else
            N_65.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_65.Text))
        End If
        '
        N_41A.Text = StrConv(N_41A.Text, VbStrConv.Narrow, 0)
        ' Boxes locked by ReadOnlySet go through the same check. A locked box that loaded a NULL
        ' shows "0", which still passes.
        If Not IsNumeric(N_41A.Text) Then '数値チェック
            N_41A.Text = 0
            If Not flag Then flag = True : fc = N_41A
        Else
            N_41A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_41A.Text))
        End If
        '
        N_42A.Text = StrConv(N_42A.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_42A.Text) Then '数値チェック
            N_42A.Text = 0
            If Not flag Then flag = True : fc = N_42A
        Else
            N_42A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_42A.Text))
        End If
        '
        N_43A.Text = StrConv(N_43A.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_43A.Text) Then '数値チェック
            N_43A.Text = 0
            If Not flag Then flag = True : fc = N_43A
        Else
            N_43A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_43A.Text))
        End If
        '
        N_44A.Text = StrConv(N_44A.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_44A.Text) Then '数値チェック
            N_44A.Text = 0
            If Not flag Then flag = True : fc = N_44A
        Else
            N_44A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_44A.Text))
        End If
        '
        N_45A.Text = StrConv(N_45A.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_45A.Text) Then '数値チェック
            N_45A.Text = 0
            If Not flag Then flag = True : fc = N_45A
        Else
            N_45A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_45A.Text))
        End If
        '
        N_46A.Text = StrConv(N_46A.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_46A.Text) Then '数値チェック
            N_46A.Text = 0
            If Not flag Then flag = True : fc = N_46A
        Else
            N_46A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_46A.Text))
        End If
        '
        N_47A.Text = StrConv(N_47A.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_47A.Text) Then '数値チェック
            N_47A.Text = 0
            If Not flag Then flag = True : fc = N_47A
        Else
            N_47A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_47A.Text))
        End If
        '
        N_48A.Text = StrConv(N_48A.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_48A.Text) Then '数値チェック
            N_48A.Text = 0
            If Not flag Then flag = True : fc = N_48A
        Else
            N_48A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_48A.Text))
        End If
        '
        N_109A.Text = StrConv(N_109A.Text, VbStrConv.Narrow, 0)
        ' Fractions are rounded when the value is rewritten, so "0.6" is saved as 1 and a value
        ' stored with decimals loses them on the first save.
        If Not IsNumeric(N_109A.Text) Then '数値チェック
            N_109A.Text = 0
            If Not flag Then flag = True : fc = N_109A
        Else
            N_109A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_109A.Text))
        End If
        '
        N_110A.Text = StrConv(N_110A.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_110A.Text) Then '数値チェック
            N_110A.Text = 0
            If Not flag Then flag = True : fc = N_110A
        Else
            N_110A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_110A.Text))
        End If
        '
        N_111A.Text = StrConv(N_111A.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_111A.Text) Then '数値チェック
            N_111A.Text = 0
            If Not flag Then flag = True : fc = N_111A
        Else
            N_111A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_111A.Text))
        End If
        '
        N_112A.Text = StrConv(N_112A.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_112A.Text) Then '数値チェック
            N_112A.Text = 0
            If Not flag Then flag = True : fc = N_112A
        Else
            N_112A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_112A.Text))
        End If
        '
        N_113A.Text = StrConv(N_113A.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_113A.Text) Then '数値チェック
            N_113A.Text = 0
            If Not flag Then flag = True : fc = N_113A
        Else
            N_113A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_113A.Text))
        End If
        '
        N_114A.Text = StrConv(N_114A.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_114A.Text) Then '数値チェック
            N_114A.Text = 0
            If Not flag Then flag = True : fc = N_114A
        Else
            N_114A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_114A.Text))
        End If
        '
        N_115A.Text = StrConv(N_115A.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_115A.Text) Then '数値チェック
            N_115A.Text = 0
            If Not flag Then flag = True : fc = N_115A
        Else
            N_115A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_115A.Text))
        End If
        '
        N_116A.Text = StrConv(N_116A.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_116A.Text) Then '数値チェック
            N_116A.Text = 0
            If Not flag Then flag = True : fc = N_116A
        Else
            N_116A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_116A.Text))
        End If
        '
        N_82.Text = StrConv(N_82.Text, VbStrConv.Narrow, 0)
        ' Leading and trailing half-width spaces are allowed by TryParse and dropped by the
        ' rewrite, so " 500 " becomes "500".
        If Not IsNumeric(N_82.Text) Then '数値チェック
            N_82.Text = 0
            If Not flag Then flag = True : fc = N_82
        Else
            N_82.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_82.Text))
        End If
        '
        N_83.Text = StrConv(N_83.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_83.Text) Then '数値チェック
            N_83.Text = 0
            If Not flag Then flag = True : fc = N_83
        Else
            N_83.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_83.Text))
        End If
        '
        N_84.Text = StrConv(N_84.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_84.Text) Then '数値チェック
            N_84.Text = 0
            If Not flag Then flag = True : fc = N_84
        Else
            N_84.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_84.Text))
        End If
        '
        N_85.Text = StrConv(N_85.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_85.Text) Then '数値チェック
            N_85.Text = 0
            If Not flag Then flag = True : fc = N_85
        Else
            N_85.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_85.Text))
        End If
        '
        N_111.Text = StrConv(N_111.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_111.Text) Then '数値チェック
            N_111.Text = 0
            If Not flag Then flag = True : fc = N_111
        Else
            N_111.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_111.Text))
        End If
        '
        N_112.Text = StrConv(N_112.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_112.Text) Then '数値チェック
            N_112.Text = 0
            If Not flag Then flag = True : fc = N_112
        Else
            N_112.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_112.Text))
        End If
        '
        N_113.Text = StrConv(N_113.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_113.Text) Then '数値チェック
            N_113.Text = 0
            If Not flag Then flag = True : fc = N_113
        Else
            N_113.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_113.Text))
        End If
        '
        N_114.Text = StrConv(N_114.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_114.Text) Then '数値チェック
            N_114.Text = 0
            If Not flag Then flag = True : fc = N_114
        Else
            N_114.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_114.Text))
        End If
        '
        N_115.Text = StrConv(N_115.Text, VbStrConv.Narrow, 0)
        If Not IsNumeric(N_115.Text) Then '数値チェック
            N_115.Text = 0
            If Not flag Then flag = True : fc = N_115
        Else
            N_115.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_115.Text))
        End If
        '
        N_901.Text = cm.StrCut(N_901.Text, N_901.MaxLength)
        N_902.Text = cm.StrCut(N_902.Text, N_902.MaxLength)
        N_903.Text = cm.StrCut(N_903.Text, N_903.MaxLength)
        '
        If flag Then        '戻り値　＝　エラー有り
            ' One alert is shown. The reset boxes stay on screen showing "0", so the user can see
            ' which values were replaced.
            Call JMsgBox("データチェック", "入力内容を確認して下さい。")
            ' fc is never Nothing at this point, because it is assigned in the same statement that
            ' first sets flag.
            fc.Focus()  'フォーカスセット
            Gamen_Check = False
        Else                '戻り値　＝　エラー無し
            ' The caller goes on to the database only when this is True. On False nothing is
            ' written, yet every box already holds its normalised text.
            Gamen_Check = True
        End If
    End Function
#End Region

#Region "UPDATE用 SQL文作成"
    '
    'SQL文（Update)の作成
    'すべてのデータ項目を設定する
    Private Function Sql_Update_Set_01() As String
        'データ更新用SQL文
        Dim strSQL As String = "UPDATE 別表N SET "
        '
        strSQL &= " N_900 =  " & decimal.Parse(N_900.Text).ToString
        ' Decimal.Parse accepts the thousands separators that Gamen_Check put back, so "1,234,567"
        ' is written as 1234567. It relies on that check having run, because text it did not
        ' normalise would throw here. N_91A to N_94A are not checked there and are written back as
        ' loaded.
        strSQL &= ",N_2 =  " & decimal.Parse(N_2.Text).ToString
        ' N_900 on the line above is not user input. It holds the two-digit month text that
        ' Gamen_Set computed, so "05" is written as 5.
        strSQL &= ",N_3 =  " & decimal.Parse(N_3.Text).ToString
        strSQL &= ",N_4 =  " & decimal.Parse(N_4.Text).ToString
        strSQL &= ",N_5 =  " & decimal.Parse(N_5.Text).ToString
        ' Each item adds to one growing string. If any Decimal.Parse throws, the statement is
        ' never finished and nothing is sent.
        strSQL &= ",N_12 =  " & decimal.Parse(N_12.Text).ToString
        strSQL &= ",N_13 =  " & decimal.Parse(N_13.Text).ToString
        strSQL &= ",N_14 =  " & decimal.Parse(N_14.Text).ToString
        strSQL &= ",N_15 =  " & decimal.Parse(N_15.Text).ToString
        strSQL &= ",N_22 =  " & decimal.Parse(N_22.Text).ToString
        strSQL &= ",N_23 =  " & decimal.Parse(N_23.Text).ToString
        strSQL &= ",N_24 =  " & decimal.Parse(N_24.Text).ToString
        strSQL &= ",N_25 =  " & decimal.Parse(N_25.Text).ToString
        strSQL &= ",N_32 =  " & decimal.Parse(N_32.Text).ToString
        strSQL &= ",N_33 =  " & decimal.Parse(N_33.Text).ToString
        strSQL &= ",N_34 =  " & decimal.Parse(N_34.Text).ToString
        strSQL &= ",N_35 =  " & decimal.Parse(N_35.Text).ToString
        strSQL &= ",N_42 =  " & decimal.Parse(N_42.Text).ToString
        strSQL &= ",N_43 =  " & decimal.Parse(N_43.Text).ToString
        strSQL &= ",N_44 =  " & decimal.Parse(N_44.Text).ToString
        strSQL &= ",N_45 =  " & decimal.Parse(N_45.Text).ToString
        ' Locked boxes are written too. Their text is the loaded value normalised by Gamen_Check,
        ' so a locked column keeps its figure apart from any rounded fraction.
        strSQL &= ",N_61A =  " & decimal.Parse(N_61A.Text).ToString
        strSQL &= ",N_62A =  " & decimal.Parse(N_62A.Text).ToString
        strSQL &= ",N_63A =  " & decimal.Parse(N_63A.Text).ToString
        strSQL &= ",N_64A =  " & decimal.Parse(N_64A.Text).ToString
        strSQL &= ",N_102 =  " & decimal.Parse(N_102.Text).ToString
        strSQL &= ",N_103 =  " & decimal.Parse(N_103.Text).ToString
        strSQL &= ",N_104 =  " & decimal.Parse(N_104.Text).ToString
        strSQL &= ",N_105 =  " & decimal.Parse(N_105.Text).ToString
        strSQL &= ",N_52 =  " & decimal.Parse(N_52.Text).ToString
        strSQL &= ",N_53 =  " & decimal.Parse(N_53.Text).ToString
        strSQL &= ",N_54 =  " & decimal.Parse(N_54.Text).ToString
        strSQL &= ",N_55 =  " & decimal.Parse(N_55.Text).ToString
        strSQL &= ",N_62 =  " & decimal.Parse(N_62.Text).ToString
        strSQL &= ",N_63 =  " & decimal.Parse(N_63.Text).ToString
        strSQL &= ",N_64 =  " & decimal.Parse(N_64.Text).ToString
        strSQL &= ",N_65 =  " & decimal.Parse(N_65.Text).ToString
        strSQL &= ",N_41A =  " & decimal.Parse(N_41A.Text).ToString
        strSQL &= ",N_42A =  " & decimal.Parse(N_42A.Text).ToString
        strSQL &= ",N_43A =  " & decimal.Parse(N_43A.Text).ToString
        strSQL &= ",N_44A =  " & decimal.Parse(N_44A.Text).ToString
        strSQL &= ",N_45A =  " & decimal.Parse(N_45A.Text).ToString
        strSQL &= ",N_46A =  " & decimal.Parse(N_46A.Text).ToString
        strSQL &= ",N_47A =  " & decimal.Parse(N_47A.Text).ToString
        strSQL &= ",N_48A =  " & decimal.Parse(N_48A.Text).ToString
        strSQL &= ",N_109A =  " & decimal.Parse(N_109A.Text).ToString
        strSQL &= ",N_110A =  " & decimal.Parse(N_110A.Text).ToString
        strSQL &= ",N_111A =  " & decimal.Parse(N_111A.Text).ToString
        strSQL &= ",N_112A =  " & decimal.Parse(N_112A.Text).ToString
        strSQL &= ",N_113A =  " & decimal.Parse(N_113A.Text).ToString
        strSQL &= ",N_114A =  " & decimal.Parse(N_114A.Text).ToString
        strSQL &= ",N_115A =  " & decimal.Parse(N_115A.Text).ToString
        strSQL &= ",N_116A =  " & decimal.Parse(N_116A.Text).ToString
        strSQL &= ",N_82 =  " & decimal.Parse(N_82.Text).ToString
        strSQL &= ",N_83 =  " & decimal.Parse(N_83.Text).ToString
        strSQL &= ",N_84 =  " & decimal.Parse(N_84.Text).ToString
        strSQL &= ",N_85 =  " & decimal.Parse(N_85.Text).ToString
        strSQL &= ",N_91A =  " & decimal.Parse(N_91A.Text).ToString
        strSQL &= ",N_92A =  " & decimal.Parse(N_92A.Text).ToString
        strSQL &= ",N_93A =  " & decimal.Parse(N_93A.Text).ToString
        strSQL &= ",N_94A =  " & decimal.Parse(N_94A.Text).ToString
        strSQL &= ",N_111 =  " & decimal.Parse(N_111.Text).ToString
        strSQL &= ",N_112 =  " & decimal.Parse(N_112.Text).ToString
        strSQL &= ",N_113 =  " & decimal.Parse(N_113.Text).ToString
        strSQL &= ",N_114 =  " & decimal.Parse(N_114.Text).ToString
        strSQL &= ",N_115 =  " & decimal.Parse(N_115.Text).ToString
        ' The three notes are the only text values in the SET list. Each one passes through
        ' cm.SanitizeSQL and is then placed between single quotes.
        strSQL &= ",N_901 = '" & cm.SanitizeSQL(N_901.Text) & "'"
        strSQL &= ",N_902 = '" & cm.SanitizeSQL(N_902.Text) & "'"
        strSQL &= ",N_903 = '" & cm.SanitizeSQL(N_903.Text) & "'"
        ' Data_Update set gupdchk(0) just before building this statement. The row receives the new
        ' stamp in the same statement that checks the old one.
        strSQL &= ",UPDCHK = '" & gupdchk(0) & "'"

        ' The key matches Sql_Select_Set's WHERE clause value for value, so the update targets the
        ' row the screen loaded. The month again goes in as culture-formatted text in quotes.
        strSQL &= "  where " & " " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " = TCD" &
                         " and " & " " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " = HCD" &
                         " and  " & " '" & gﾈﾝｹﾞﾂ & "' = TUKI " &
                         " and  区分 = " & " " & gikbn1 &
                         " And DIV = " & gdiv
        ' This is the concurrent-edit guard. The row changes only while UPDCHK still holds the
        ' stamp this session read or last wrote (gupdchk(1)). Any other save in between has
        ' replaced that stamp, so this UPDATE then matches no row.
        strSQL &= " AND UPDCHK = '" & gupdchk(1) & "';"
        '
        Return strSQL
    End Function
#End Region

#Region " 登録ボタン押下処理 "
    '
    '登録ボタン押下時処理
    '
    Protected Sub 登録ボタン_Click(sender As Object, e As EventArgs) Handles 登録ボタン.Click

        ' This one OdbcDbIf instance carries the connection and the transaction through
        ' Data_Update, the ClsKousing recalculation and Data_Set.
        Dim db As New OdbcDbIf  'データベース制御クラス
        ' An upper bound of 8 gives nine slots, the same length as gupdchk, which both Array.Copy
        ' calls rely on.
        Dim tmpUpdChk(8) As String 'Updateチェック保持用
        Dim strSrcName As String 'メソッド名取得用

        '###03.08.02 汎用エラーログ作成
        'メソッド名を取得
        strSrcName = Reflection.MethodBase.GetCurrentMethod().Name

        '入力チェック
        If Gamen_Check() = False Then
            'チェックエラー時、入力へ戻る
            Exit Sub
        End If

        'Updateチェック用に並列データコピー
        System.Array.Copy(gupdchk, tmpUpdChk, 9)

        'トランザクション開始
        Try
            ' Connect sits inside Try, so a failure to connect is logged and shown like any other
            ' error in this handler.
            db.Connect("kokuho")
            ' The update, the recalculation and the re-read share one transaction, so a failure in
            ' any of them rolls back all three.
            db.BeginTransaction()
            'データ更新処理
            Data_Update(db)
            'データ更新後、画面表示
            Dim obj As New ClsKousing(db) With {
                .gﾈﾝﾄﾞ = gﾈﾝﾄﾞ,
                .gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ,
                .gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ,
                .gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            }
            ' Receives the same db object inside the open transaction, after the entered figures
            ' have been written.
            obj.別N更新31(gikbn1)

            ' Re-reading on the same connection before commit does two things. It shows the
            ' figures after recalculation, and it stores the UPDCHK just written as the new
            ' expected stamp.
            Data_Set(db)

            ' Commit comes only after every step has succeeded. A failing commit takes the same
            ' restore-and-rollback path.
            db.CommitTransaction()
            'キャンセルボタン押下にて登録をやり直したときのため無効化
            戻るボタン.OnClientClick = ""
            ' Clearing OnClientClick just above does two things. It removes the confirm prompt,
            ' and it tells 戻るボタン_Click on a later postback that a save has succeeded. The cleared
            ' value persists through view state.
            Call JMsgBox("データ登録", "入力したデータを登録しました。")
            戻るボタン.Focus()
        Catch ex As Exception
            'Updateチェックのために保持していたデータ状態をもどす
            System.Array.Copy(tmpUpdChk, gupdchk, 9)
            ' Slot 1 returns to the stamp held before this attempt, and the slot for the stamp to
            ' be written is emptied. A retry then compares against the value the row still carries
            ' after the rollback.
            gupdchk(0) = String.Empty
            ' Data_Update may already have stored the new stamp in the session. This assignment
            ' replaces it with the restored pair.
            Session("UpdChk") = gupdchk
            ' The session is restored before the rollback. The boxes keep whatever Gamen_Check or
            ' a partly finished Data_Set put in them.
            db.RollbackTransaction()
            'エラーログ出力
            Dim UserHostAddress As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim BrowserInfo As String = Request.Browser.Browser & Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, UserHostAddress, BrowserInfo, guserid, "別N画面32", strSrcName, ex.Source, ex.Message))
            ' strSrcName, which is "登録ボタン_Click", becomes the first line of the alert. The
            ' exception text, including the concurrent-edit message thrown by Data_Update, becomes
            ' the second.
            Call JMsgBox(strSrcName, ex.Message)
            Exit Sub
        Finally
            'データベース切断
            db.Disconnect()
        End Try

    End Sub
#End Region

#Region " 戻るボタン押下処理 "
    '
    '戻るボタン押下時処理
    '
    Protected Sub 戻るボタン_Click(sender As Object, e As EventArgs) Handles 戻るボタン.Click
        Dim strMsg As String = "入力処理"
        ' For a category outside 0 to 5, iDiv keeps this 0, and the 東単有無表 condition then reads DIV
        ' = 0.
        Dim iDiv As Integer = 0
        Dim mode As String = ""
        '
        strMsg = strMsg & "　別表Ｎ表"
        ' mode is fixed before the Select and does not vary by category. It is passed to Refer2 as
        ' the second argument, after the 東単有無表 table name.
        mode = "FLG03"
        ' iDiv is 20 plus the category, from 0 giving 20 up to 5 giving 25, and it picks the 東単有無表
        ' row. Any other category leaves it at 0. The text part only labels the log entry.
        Select Case gikbn1
            Case 0 : strMsg = strMsg & "（全体）" : iDiv = 20
            Case 1 : strMsg = strMsg & "（一般分）" : iDiv = 21
            Case 2 : strMsg = strMsg & "（70一般）" : iDiv = 22
            Case 3 : strMsg = strMsg & "（70現役）" : iDiv = 23
            Case 4 : strMsg = strMsg & "（未就学）" : iDiv = 24
            Case 5 : strMsg = strMsg & "（前高齢）" : iDiv = 25
        End Select

        ' This is empty only after 登録ボタン_Click cleared it. In that case the transfer is started
        ' and the exit is logged. Otherwise the row is deleted, unless the 東単有無表 check below
        ' returns a non-zero value.
        If 戻るボタン.OnClientClick = "" Then
            ''ファイル転送起動
            Call New TanClass().TTS画(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, If(gikbn1 = 4, 1, 0))
            'ログ
            Call cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報", strMsg, "")
        Else
            'データの削除
            Dim db As New OdbcDbIf
            Dim strSQL As String
            ' Deletes only the DIV 0 row for this month, prefecture, insurer and category. The
            ' month is turned into text the same way as in the SELECT and UPDATE, so all three
            ' rely on one format.
            strSQL = "Delete From 別表N Where TUKI ='" & gﾈﾝｹﾞﾂ & "'" &
                            " And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ &
                            " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ &
                            " And DIV = 0" &
                            " And 区分 = " & gikbn1 & ";"

            'チェック用SQL
            If cm.Refer2("東単有無表", mode, "TUKI ='" & gﾈﾝｹﾞﾂ & "'" &
                                            " And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ &
                                            " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ &
                                            " And DIV = " & iDiv, "") = 0 Then
                ' The delete runs only when Refer2 returns 0 for the matching 東単有無表 row. That row
                ' is keyed by iDiv, not by gdiv.
                Try
                    ' The Try has no Catch. If Connect or the delete throws, Finally still
                    ' disconnects and disposes, but the exception leaves the handler before the
                    ' log entry and the redirect.
                    db.Connect("kokuho")
                    ' The row count returned by ExecuteSql5 is ignored, so a delete that matches
                    ' nothing carries on just like one that removes a row.
                    db.ExecuteSql5(strSQL, -1)
                Finally
                    'データベース切断
                    db.Disconnect()
                    ' This delete runs outside any transaction and takes effect at once.
                    db.Dispose()
                End Try
            End If

            'ログ
            Call cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報", strMsg & "（キャンセル）", "")
        End If
        ' Without a calling menu, the page returns to the default menu.
        If gmenu = "" Then
            Response.Redirect("TGMENU.aspx")
        Else
            Response.Redirect(gmenu)
        End If
    End Sub
#End Region

#Region "印刷画面起動関数"
    '
    '印刷画面起動関数　ＰＤＦ
    '
    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")
        ' Random.Next(99999) gives 0 to 99998, padded to five digits, so each call usually
        ' registers under its own startup-script key. Two calls that draw the same number in one
        ' response register only one script.
        Dim myKey As Integer = New System.Random().Next(99999)
        Dim sckString As String = ""
        '
        sckString = "<script type='text/javascript'>" _
                   & "window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')" _
                   & "</script>"
        ' pTitle becomes window.open's window name, so two opens with the same title reuse one
        ' browser window.
        ClientScript.RegisterStartupScript(Me.GetType(), "Key" & myKey.ToString("00000"), sckString)
    End Sub
#End Region

#Region "メッセージＢＯＸ表示関数"
    '
    'メッセージＢＯＸ表示関数
    '
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        ' Quotes and line breaks are stripped so the message cannot close the JavaScript string
        ' literal. pMsg1 is inserted unchanged.
        Dim sMsg As String = ""
        'メッセージの改行コードを取り除く
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        '関数起動Script
        sMsg = "<script type='text/javascript'>" _
                   & "alert('" & pMsg1 & "\n" & pMsg2 & "'); " _
                   & "</script>"
        ' With the fixed key "Mess1", ClientScript ignores a second call in the same response, so
        ' only the first message appears.
        ClientScript.RegisterClientScriptBlock(Me.GetType(), "Mess1", sMsg)
    End Sub
#End Region

#Region "入力項目の制御"
    '
    '入力区分に応じて入力不可の項目を設定する
    '
    Private Sub ReadOnlySet()

        ' Categories 2 to 5 lock N_2 to N_5 and the A-suffixed boxes. Locked boxes keep their
        ' loaded values, which are still checked and saved.
        If gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 4 Or gikbn1 = 5 Then
            ' Every locked box gets the same background colour, which marks the boxes this
            ' category cannot edit.
            N_2.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0") : N_2.ReadOnly = True
            N_3.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0") : N_3.ReadOnly = True
            N_4.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0") : N_4.ReadOnly = True
            N_5.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0") : N_5.ReadOnly = True
            ' The A-suffixed boxes locked here are N_41A to N_48A and N_109A to N_116A. N_61A to
            ' N_64A stay editable, and N_91A to N_94A are locked for every category in Page_Load.
            N_41A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0") : N_41A.ReadOnly = True
            N_42A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0") : N_42A.ReadOnly = True
            N_43A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0") : N_43A.ReadOnly = True
            N_44A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0") : N_44A.ReadOnly = True
            N_45A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0") : N_45A.ReadOnly = True
            N_46A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0") : N_46A.ReadOnly = True
            N_47A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0") : N_47A.ReadOnly = True
            N_48A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0") : N_48A.ReadOnly = True
            N_109A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0") : N_109A.ReadOnly = True
            N_110A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0") : N_110A.ReadOnly = True
            N_111A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0") : N_111A.ReadOnly = True
            N_112A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0") : N_112A.ReadOnly = True
            N_113A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0") : N_113A.ReadOnly = True
            N_114A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0") : N_114A.ReadOnly = True
            N_115A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0") : N_115A.ReadOnly = True
            ' ASP.NET ignores posted text for a read-only TextBox, so these boxes keep their
            ' values from view state. Gamen_Check still processes them on every save.
            N_116A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0") : N_116A.ReadOnly = True
        End If

        ' Category 4 is absent here, so among the categories locked above, only category 4 can
        ' still edit N_52 to N_65.
        If gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5 Then
            ' Categories 0 and 1 pass neither test. For them, every numeric box except N_91A to
            ' N_94A stays editable.
            N_52.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0") : N_52.ReadOnly = True
            N_53.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0") : N_53.ReadOnly = True
            N_54.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0") : N_54.ReadOnly = True
            N_55.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0") : N_55.ReadOnly = True
            N_62.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0") : N_62.ReadOnly = True
            N_63.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0") : N_63.ReadOnly = True
            N_64.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0") : N_64.ReadOnly = True
            N_65.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0") : N_65.ReadOnly = True
        End If

    End Sub
#End Region

End Class
End Namespace
