' Edits one row of table 別表V年, chosen by the prefecture number, insurer number, fiscal year and 区分
' taken from the session Param, through a form of numeric text boxes and three free-text boxes. On
' the first request Page_Load marks derived boxes read-only, fills the heading and master names,
' loads the row through Data_Set, Sql_Select_Set and Gamen_Set, locks some inputs by 区分 in
' ReadOnlySet and focuses an editable box. 登録ボタン_Click runs Gamen_Check to normalise every input
' and recompute the five totals V_91A to V_96A. Then, inside one transaction, Data_Update writes
' the form and Data_Set(db) reads the row back. An UPDCHK token kept in gupdchk and
' Session("UpdChk") makes the UPDATE match nothing when the row changed after it was read.
' 戻るボタン_Click either records completion or, when nothing was registered, deletes the row if a flag
' read through Refer2 is 0; in both cases it logs and returns to the menu.
Imports System.Data.Odbc
Imports System.Web.UI.WebControls

Namespace KLTAN13
Public Class 別V画面年12
    Inherits System.Web.UI.Page

    ' Used by Gamen_Check in place of the runtime IsNumeric. It accepts exactly the text that
    ' Decimal.Parse reads with the current culture, so every field that passes can be formatted.
    Private Shared Function IsNumeric(ByVal value As String) As Boolean
        ' d only receives the parsed value and is discarded; just the success flag is returned.
        ' Empty or all-blank text fails, so Gamen_Check treats a cleared box as an input error and
        ' not as zero.
        Dim d As Decimal
        Return Decimal.TryParse(value, d)
    End Function

    ''' <summary>
    ''' Passed to every error-log line and to Log_Put, so failures and completions are recorded
    ''' against the signed-in user.
    ''' </summary>
    Private guserid As String            'ログインＩＤ
    ''' <summary>
    ''' Used as a plain number in every WHERE clause built here (select, update, delete and the
    ''' Refer2 check) and, formatted with two digits, as TCD.Text; for example 5 becomes "05".
    ''' </summary>
    Private gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer     '都道府県番号
    ''' <summary>
    ''' Used the same way as the prefecture number, but shown in HCD.Text with three digits; for
    ''' example 7 becomes "007".
    ''' </summary>
    Private gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer      '保険者番号
    Private gﾈﾝｹﾞﾂ As DateTime          '年月
    ''' <summary>
    ''' Concatenated as a string into the NENDO comparisons of the select, update, delete and Refer2
    ''' filters, and passed to GetWareki as yyyyMMdd, so all of them see the same conversion of one
    ''' value.
    ''' </summary>
    Private gﾈﾝﾄﾞ As DateTime           '年度
    Private gdiv As Integer
    ''' <summary>
    ''' Page to return to from 戻るボタン_Click; an empty value makes the page fall back to TNMENU.aspx.
    ''' </summary>
    Private gmenu As String            'メニュー
    ''' <summary>
    ''' Chooses the 区分 of the row that is read, written and deleted. It also sets the heading
    ''' suffix, whether ReadOnlySet locks the V_56 to V_72 group, and the div and label used by
    ''' 戻るボタン_Click.
    ''' </summary>
    Private gikbn1 As Integer           '区分１（全体・一般・退職）
    Private gikbn2 As Integer           '区分２（旧５・新８・新１０）
    Private gikbn3 As Integer           '区分３（一部負担込・一部負担別）
    Private gskbn1 As String            '算定区分１
    Private gskbn2 As String            '算定区分2
    Private gskbn3 As String            '算定区分3
    Private gchkkey As String
    ''' <summary>
    ''' Only slots 0 and 1 are used here: slot 1 is the UPDCHK value the row is expected to have,
    ''' and slot 0 is the new value being written. The nine slots must stay, because 登録ボタン_Click
    ''' copies exactly nine elements when it saves and restores the array.
    ''' </summary>
    Private gupdchk() As String = {"", "", "", "", "", "", "", "", ""}     '更新チェック（0:new、1:old）

    ''' <summary>
    ''' Helper used for master lookups (Refer, Refer2), era text, logging, StrCut and SanitizeSQL;
    ''' each request gets its own instance.
    ''' </summary>
    Private cm As New ClsCommon
    ''' <summary>
    ''' Replaced in Page_Load by the session Param, so this initial value is only used when the
    ''' redirect below has already ended the request.
    ''' </summary>
    Private pm As New ClsCommon.Param_Struct

    '   ************************************************************************************************
    '　　機能：ロードイベント
    '   ************************************************************************************************
    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        ' Without the session Param there are no key values to build SQL from, so the user is sent
        ' to the login page. Response.Redirect with one argument ends the response, so nothing
        ' below runs in that case.
        If Session("Param") Is Nothing Then            'タイムアウトしたとき
            Response.Redirect("../VELDANIA/login.aspx?mode=timeout")
        Else
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If

        '---- パラメータを分解
        guserid = pm.guserid
        ' Fields are refilled from Param on every request, postbacks included, because a page
        ' instance does not keep its fields between requests.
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
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        ' Restores the token array saved by Gamen_Set, Data_Update or the save handler on an
        ' earlier request. Without it, gupdchk would be the empty strings of its initializer, and
        ' the UPDATE's UPDCHK condition would compare against an empty string.
        If Not (Session("UpdChk") Is Nothing) Then          '更新チェックキーを取得
            gupdchk = CType(Session("UpdChk"), String())
        End If


        ' Setup, reading and locking only happen on the first request. On postbacks the boxes keep
        ' the values the browser sent, and read-only boxes keep the values the page gave them.
        If IsPostBack = False Then

            ' The confirm only runs while this script is set. 登録ボタン_Click clears it after a
            ' successful save, and 戻るボタン_Click then uses the empty value as its sign that data was
            ' registered.
            Me.戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"

            '読み取り専用項目
            Me.V_1.ReadOnly = True
            ' ASP.NET ignores posted text for read-only TextBoxes, so these always hold what
            ' Gamen_Set or Gamen_Check put in them. V_1, V_3 to V_6 and V_51A to V_60A come only
            ' from the database, while V_91A to V_96A are recomputed as totals on each save.
            Me.V_3.ReadOnly = True
            Me.V_4.ReadOnly = True
            Me.V_5.ReadOnly = True
            Me.V_6.ReadOnly = True
            Me.V_51A.ReadOnly = True
            Me.V_52A.ReadOnly = True
            Me.V_53A.ReadOnly = True
            Me.V_54A.ReadOnly = True
            Me.V_55A.ReadOnly = True
            Me.V_56A.ReadOnly = True
            Me.V_57A.ReadOnly = True
            Me.V_58A.ReadOnly = True
            Me.V_59A.ReadOnly = True
            Me.V_60A.ReadOnly = True
            Me.V_91A.ReadOnly = True
            Me.V_92A.ReadOnly = True
            Me.V_93A.ReadOnly = True
            Me.V_94A.ReadOnly = True
            Me.V_96A.ReadOnly = True

            'フォーカスセット時に全選択
            Me.V_1.Attributes.Add("onfocus", "this.select();")
            ' Every box, read-only ones included, selects its whole content on focus, so typing
            ' replaces the value and does not append to a formatted number such as "1,234".
            Me.V_3.Attributes.Add("onfocus", "this.select();")
            Me.V_4.Attributes.Add("onfocus", "this.select();")
            Me.V_5.Attributes.Add("onfocus", "this.select();")
            Me.V_6.Attributes.Add("onfocus", "this.select();")
            Me.V_12.Attributes.Add("onfocus", "this.select();")
            Me.V_14.Attributes.Add("onfocus", "this.select();")
            Me.V_15.Attributes.Add("onfocus", "this.select();")
            Me.V_16.Attributes.Add("onfocus", "this.select();")
            Me.V_17.Attributes.Add("onfocus", "this.select();")
            Me.V_23.Attributes.Add("onfocus", "this.select();")
            Me.V_25.Attributes.Add("onfocus", "this.select();")
            Me.V_26.Attributes.Add("onfocus", "this.select();")
            Me.V_27.Attributes.Add("onfocus", "this.select();")
            Me.V_28.Attributes.Add("onfocus", "this.select();")
            Me.V_34.Attributes.Add("onfocus", "this.select();")
            Me.V_36.Attributes.Add("onfocus", "this.select();")
            Me.V_37.Attributes.Add("onfocus", "this.select();")
            Me.V_38.Attributes.Add("onfocus", "this.select();")
            Me.V_39.Attributes.Add("onfocus", "this.select();")
            Me.V_45.Attributes.Add("onfocus", "this.select();")
            Me.V_47.Attributes.Add("onfocus", "this.select();")
            Me.V_48.Attributes.Add("onfocus", "this.select();")
            Me.V_49.Attributes.Add("onfocus", "this.select();")
            Me.V_50.Attributes.Add("onfocus", "this.select();")
            Me.V_300.Attributes.Add("onfocus", "this.select();")
            Me.V_301.Attributes.Add("onfocus", "this.select();")
            Me.V_302.Attributes.Add("onfocus", "this.select();")
            Me.V_303.Attributes.Add("onfocus", "this.select();")
            Me.V_305.Attributes.Add("onfocus", "this.select();")
            Me.V_56.Attributes.Add("onfocus", "this.select();")
            Me.V_58.Attributes.Add("onfocus", "this.select();")
            Me.V_59.Attributes.Add("onfocus", "this.select();")
            Me.V_60.Attributes.Add("onfocus", "this.select();")
            Me.V_61.Attributes.Add("onfocus", "this.select();")
            Me.V_67.Attributes.Add("onfocus", "this.select();")
            Me.V_69.Attributes.Add("onfocus", "this.select();")
            Me.V_70.Attributes.Add("onfocus", "this.select();")
            Me.V_71.Attributes.Add("onfocus", "this.select();")
            Me.V_72.Attributes.Add("onfocus", "this.select();")
            Me.V_51A.Attributes.Add("onfocus", "this.select();")
            Me.V_52A.Attributes.Add("onfocus", "this.select();")
            Me.V_53A.Attributes.Add("onfocus", "this.select();")
            Me.V_54A.Attributes.Add("onfocus", "this.select();")
            Me.V_55A.Attributes.Add("onfocus", "this.select();")
            Me.V_56A.Attributes.Add("onfocus", "this.select();")
            Me.V_57A.Attributes.Add("onfocus", "this.select();")
            Me.V_58A.Attributes.Add("onfocus", "this.select();")
            Me.V_59A.Attributes.Add("onfocus", "this.select();")
            Me.V_60A.Attributes.Add("onfocus", "this.select();")
            Me.V_89.Attributes.Add("onfocus", "this.select();")
            Me.V_91.Attributes.Add("onfocus", "this.select();")
            Me.V_92.Attributes.Add("onfocus", "this.select();")
            Me.V_93.Attributes.Add("onfocus", "this.select();")
            Me.V_94.Attributes.Add("onfocus", "this.select();")
            Me.V_91A.Attributes.Add("onfocus", "this.select();")
            Me.V_92A.Attributes.Add("onfocus", "this.select();")
            Me.V_93A.Attributes.Add("onfocus", "this.select();")
            Me.V_94A.Attributes.Add("onfocus", "this.select();")
            Me.V_96A.Attributes.Add("onfocus", "this.select();")
            Me.V_901.Attributes.Add("onfocus", "this.select();")
            Me.V_902.Attributes.Add("onfocus", "this.select();")
            Me.V_903.Attributes.Add("onfocus", "this.select();")

            '見出し
            Me.見出し.Text = "給付別表Ｖ表" & "　（" & If(gikbn1 = 0, "1", gikbn1) & "）"

            '年度
            Me.年度.Text = "　" & cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度"

            '区分名
            Me.区分名.Text = cm.区分名表示1(gikbn1)

            'パラメータ.都道府県名称
            Me.TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            ' The WHERE text uses the zero-padded TCD.Text, so the database sees a numeric literal
            ' such as 05 and compares it as a number.
            Me.TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
            'パラメータ.保険者番号
            Me.HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            ' This lookup uses TCD and HCD. When a row is found, Gamen_Set looks the name up again
            ' and overwrites it.
            Me.HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text & " And HCD = " & HCD.Text, "")

            '   *******************************************************************
            '   DBよりデータを取得し画面項目にセットする
            '   *******************************************************************

            Call Data_Set()

            ' Must run after Data_Set: locking only sets ReadOnly and colour, so locked boxes
            ' still show, and later save, the values read from the row.
            Call ReadOnlySet()                              '入力項目設定

            '   #####################################################################
            '   'コントロール設定（空のときフォーカスセット）
            'メインTABLE内の項目の総数だけフォーカスセットを試みる
            Dim c2, c1
            ' Walks only the page's top-level controls and their direct children. Exit For leaves
            ' just the inner loop, so each top-level container with an editable box calls Focus
            ' again, and the last such call decides where the focus lands.
            For Each c2 In Page.Controls
                For Each c1 In c2.Controls       'メインTABLE内の項目の総数だけフォーカスセットを試みる
                    ' The exact type-name test skips subclasses of TextBox. Read-only and hidden
                    ' boxes are skipped, so the locked group from ReadOnlySet is never focused.
                    If c1.GetType().ToString = "System.Web.UI.WebControls.TextBox" AndAlso (c1.Visible = True And c1.ReadOnly = False) Then
                        c1.Focus()
                        Exit For
                    End If
                Next
            Next
            '   ######################################################################
        End If
    End Sub

    '   ************************************************************************************************
    '　　機能：データ読込・画面セット
    '   ************************************************************************************************
    Private Function Data_Set() As Boolean
        ' Returns True when the query ran, whether or not a row was found; False only after an
        ' exception, which is reported by alert and not rethrown, so Page_Load still renders the
        ' page with the markup values.
        Data_Set = False

        Dim Rs As OdbcDataReader = Nothing                 'レコードセット
        Dim Sql As String = ""                              'SQL文
        ' This overload owns its connection and closes it in Finally, unlike Data_Set(db), which
        ' runs on the caller's connection and transaction.
        Dim odbc_db As OdbcDbIf = New OdbcDbIf()

        '   ****************************************
        '   データリーダー取得（レコードセット）
        '   ****************************************
        Sql = Sql_Select_Set()             'SQL生成

        Try
            odbc_db.Connect("kokuho")        'DB接続
            ' The reader is used only for the first row, and the boxes are filled from it by alias
            ' name.
            Rs = odbc_db.ExecuteSql2(Sql, -1)                'SQL実行

            ' With no matching row, Gamen_Set does not run: the boxes keep their markup text and
            ' Session("UpdChk") keeps whatever array was already there.
            If (Rs.HasRows() = True) Then                   'データ有り
                ' Only the first row is used; the four key columns in the WHERE clause are
                ' expected to pick out a single row.
                Rs.Read()                                       'レコードを確定
                Call Gamen_Set(Rs)                              '画面セット

            End If

            Data_Set = True                                 '読込完
        Catch ex As Exception
            ' The message goes into a client alert. JMsgBox strips quotes and line breaks from it
            ' so it fits inside the script literal.
            JMsgBox("Data_Set", ex.Message)                 'エラー通知

        Finally
            ' Runs on success and on failure alike, so the connection is released even when the
            ' query or Gamen_Set throws.
            odbc_db.Disconnect()                          'DB切断
            If Not Rs Is Nothing Then
                Rs.Dispose()                                'DBオブジェクト破棄
            End If
        End Try

    End Function

    '   ************************************************************************************************
    '　　機能：データ読込処理（一括更新用）
    '   ************************************************************************************************
    Private Function Data_Set(db As OdbcDbIf) As Boolean
        ' Used by 登録ボタン_Click after Data_Update, inside the same transaction, so the form and the
        ' token are refreshed from the row just written before the commit.
        Data_Set = False

        Dim Rs As OdbcDataReader = Nothing              'レコードセット
        Dim Sql As String = ""                          'SQL文
        ' The running method's name, written into the error log so the failing step can be told
        ' apart from Data_Update and the click handler.
        Dim strBaseName As String = System.Reflection.MethodBase.GetCurrentMethod().Name


        Sql = Sql_Select_Set()

        Try

            ' No Connect or Disconnect here: the caller owns the connection and its transaction.
            Rs = db.ExecuteSql2(Sql, -1)

            If (Rs.HasRows() = True) Then                   'データ有り
                Rs.Read()
                Gamen_Set(Rs)
            End If
            ' The reader is closed before returning, so the caller can issue the commit on the
            ' same connection.
            Rs.Dispose()

            Return True

        Catch ex As Exception
            ' On failure the reader is closed here, because this overload has no Finally.
            If Rs IsNot Nothing Then Rs.Dispose()

            Dim ip As String = Web.HttpContext.Current.Request.UserHostAddress
            Dim browse As String = Request.Browser.Browser & Request.Browser.Version
            ' The log line is built from cm.ErrorLogMessageFormat with client address, browser
            ' name and version, user id, page name, method name, exception source and message, in
            ' that order.
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, ip, browse, guserid, "別V画面年12", strBaseName, ex.Source, ex.Message))
            ' Rethrown so that 登録ボタン_Click reaches its Catch, rolls the transaction back and
            ' restores the token array.
            Throw ex
        End Try

    End Function
    '   ************************************************************************************************
    '　　機能：データ更新処理
    '   ************************************************************************************************
    Private Function Data_Update(db As OdbcDbIf) As Boolean
        Dim Sql As String = ""                          'SQL文
        ' Returns True only when the UPDATE matched a row; every other outcome leaves by an
        ' exception, after it is logged.
        Data_Update = False

        Dim strBaseName As String = System.Reflection.MethodBase.GetCurrentMethod().Name
        Dim wk As DateTime = DateTime.Now
        ' The token is the time to the second (19 characters) followed by the unpadded
        ' milliseconds, cut to 20 characters to fit UPDCHK VARCHAR(20). For example, 123 ms leaves
        ' only its first digit "1" after the seconds, and 5 ms gives exactly 20 characters. The
        ' milliseconds always add at least one digit, so the cut never runs past the end.
        gupdchk(0) = wk.ToString("yyyy/MM/dd HH:mm:ss") & wk.Millisecond
        gupdchk(0) = gupdchk(0).Substring(0, 20)
        Try
            '枝番ＤＢ更新
            Sql = Sql_Update_Set_01()
            ' The statement only matches while UPDCHK still equals gupdchk(1). A zero return is
            ' treated as "the row changed after it was read, or is gone", and the exception makes
            ' the caller roll back.
            If (db.ExecuteSql5(Sql, -1) = 0) Then
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            End If

            ' The token just written becomes the expected value for the next save, and it is
            ' stored in the session so the next postback can still send it after this page
            ' instance is gone.
            gupdchk(1) = gupdchk(0)
            Session("UpdChk") = gupdchk

            Data_Update = True

        Catch ex As Exception

            Dim ip As String = Web.HttpContext.Current.Request.UserHostAddress
            Dim browse As String = Request.Browser.Browser & Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, ip, browse, guserid, "別V画面年12", strBaseName, ex.Source, ex.Message))
            Throw ex
        End Try
    End Function
    'データを取得するＳＱＬを返すメソッド
    Private Function Sql_Select_Set() As String

        ' The SELECT gives each column a tb1_ alias, and Gamen_Set reads the values by those
        ' aliases, so a column added here also needs its alias used there.
        Sql_Select_Set = ""

        '   ****************************************
        '   ＳＥＬＥＣＴ句分（必要なカラムを列記）
        '   ***************************************
        Sql_Select_Set = "select "
        Sql_Select_Set &= " tb1.TUKI as tb1_TUKI"
        Sql_Select_Set &= ",tb1.NENDO as tb1_NENDO"              'VARCHAR(4)
        Sql_Select_Set &= ",tb1.区分 as tb1_区分"                'INTEGER NOT NULL
        Sql_Select_Set &= ",tb1.TCD as tb1_TCD"                  'INTEGER NOT NULL
        Sql_Select_Set &= ",tb1.HCD as tb1_HCD"                  'INTEGER NOT NULL
        Sql_Select_Set &= ",tb1.V_1 as tb1_V_1"                  'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_3 as tb1_V_3"                  'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_4 as tb1_V_4"                  'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_5 as tb1_V_5"                  'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_6 as tb1_V_6"                  'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_12 as tb1_V_12"                'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_14 as tb1_V_14"                'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_15 as tb1_V_15"                'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_16 as tb1_V_16"                'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_17 as tb1_V_17"                'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_23 as tb1_V_23"                'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_25 as tb1_V_25"                'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_26 as tb1_V_26"                'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_27 as tb1_V_27"                'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_28 as tb1_V_28"                'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_34 as tb1_V_34"                'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_36 as tb1_V_36"                'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_37 as tb1_V_37"                'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_38 as tb1_V_38"                'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_39 as tb1_V_39"                'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_45 as tb1_V_45"                'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_47 as tb1_V_47"                'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_48 as tb1_V_48"                'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_49 as tb1_V_49"                'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_50 as tb1_V_50"                'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_56 as tb1_V_56"                'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_58 as tb1_V_58"                'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_59 as tb1_V_59"                'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_60 as tb1_V_60"                'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_61 as tb1_V_61"                'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_67 as tb1_V_67"                'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_69 as tb1_V_69"                'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_70 as tb1_V_70"                'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_71 as tb1_V_71"                'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_72 as tb1_V_72"                'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_51A as tb1_V_51A"              'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_52A as tb1_V_52A"              'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_53A as tb1_V_53A"              'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_54A as tb1_V_54A"              'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_55A as tb1_V_55A"              'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_89 as tb1_V_89"                'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_91 as tb1_V_91"                'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_92 as tb1_V_92"                'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_93 as tb1_V_93"                'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_94 as tb1_V_94"                'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_901 as tb1_V_901"              'VARCHAR(8)
        Sql_Select_Set &= ",tb1.V_902 as tb1_V_902"              'VARCHAR(2)
        Sql_Select_Set &= ",tb1.V_903 as tb1_V_903"              'VARCHAR(20)
        Sql_Select_Set &= ",tb1.V_300 as tb1_V_300"              'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_301 as tb1_V_301"              'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_302 as tb1_V_302"              'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_303 as tb1_V_303"              'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_305 as tb1_V_305"              'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_60A as tb1_V_60A"              'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_59A as tb1_V_59A"              'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_58A as tb1_V_58A"              'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_57A as tb1_V_57A"              'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_56A as tb1_V_56A"              'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_900 as tb1_V_900"              'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_91A as tb1_V_91A"              'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_92A as tb1_V_92A"              'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_93A as tb1_V_93A"              'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_94A as tb1_V_94A"              'INTEGER DEFAULT 0
        Sql_Select_Set &= ",tb1.V_96A as tb1_V_96A"              'INTEGER DEFAULT 0
        ' The row's current token; Gamen_Set copies it into gupdchk(1) for the next UPDATE's WHERE
        ' clause.
        Sql_Select_Set &= ",tb1.UPDCHK as tb1_UPDCHK"            'VARCHAR(20)
        Sql_Select_Set &= " from 別表V年 as tb1"

        ' WHERE句
        Sql_Select_Set &= "  where  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " = tb1.TCD and  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " = tb1.HCD and   '" & CStr(gﾈﾝﾄﾞ) & "' = tb1.NENDO  and  tb1.区分 =  " & gikbn1
        'WHERE句終わり--------------------------------------------

        Sql_Select_Set &= ";"
    End Function
    '   ************************************************************************************************
    '　　機能：レコードセットを画面にセットするプロシージャ
    '   ************************************************************************************************
    Private Function Gamen_Set(ByVal Rd As OdbcDataReader) As Boolean

        '   *********************
        '   画面セット
        '   *********************
        Me.V_1.Text = IIf(IsDBNull(Rd("tb1_V_1")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_1")), "0")
        Me.V_3.Text = IIf(IsDBNull(Rd("tb1_V_3")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_3")), "0")
        Me.V_4.Text = IIf(IsDBNull(Rd("tb1_V_4")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_4")), "0")
        Me.V_5.Text = IIf(IsDBNull(Rd("tb1_V_5")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_5")), "0")
        Me.V_6.Text = IIf(IsDBNull(Rd("tb1_V_6")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_6")), "0")
        Me.V_12.Text = IIf(IsDBNull(Rd("tb1_V_12")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_12")), "0")
        Me.V_14.Text = IIf(IsDBNull(Rd("tb1_V_14")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_14")), "0")
        Me.V_15.Text = IIf(IsDBNull(Rd("tb1_V_15")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_15")), "0")
        Me.V_16.Text = IIf(IsDBNull(Rd("tb1_V_16")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_16")), "0")
        Me.V_17.Text = IIf(IsDBNull(Rd("tb1_V_17")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_17")), "0")
        Me.V_23.Text = IIf(IsDBNull(Rd("tb1_V_23")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_23")), "0")
        Me.V_25.Text = IIf(IsDBNull(Rd("tb1_V_25")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_25")), "0")
        Me.V_26.Text = IIf(IsDBNull(Rd("tb1_V_26")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_26")), "0")
        Me.V_27.Text = IIf(IsDBNull(Rd("tb1_V_27")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_27")), "0")
        Me.V_28.Text = IIf(IsDBNull(Rd("tb1_V_28")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_28")), "0")
        Me.V_34.Text = IIf(IsDBNull(Rd("tb1_V_34")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_34")), "0")
        Me.V_36.Text = IIf(IsDBNull(Rd("tb1_V_36")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_36")), "0")
        Me.V_37.Text = IIf(IsDBNull(Rd("tb1_V_37")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_37")), "0")
        Me.V_38.Text = IIf(IsDBNull(Rd("tb1_V_38")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_38")), "0")
        Me.V_39.Text = IIf(IsDBNull(Rd("tb1_V_39")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_39")), "0")
        Me.V_45.Text = IIf(IsDBNull(Rd("tb1_V_45")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_45")), "0")
        Me.V_47.Text = IIf(IsDBNull(Rd("tb1_V_47")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_47")), "0")
        Me.V_48.Text = IIf(IsDBNull(Rd("tb1_V_48")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_48")), "0")
        Me.V_49.Text = IIf(IsDBNull(Rd("tb1_V_49")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_49")), "0")
        Me.V_50.Text = IIf(IsDBNull(Rd("tb1_V_50")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_50")), "0")
        Me.V_300.Text = IIf(IsDBNull(Rd("tb1_V_300")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_300")), "0")
        Me.V_301.Text = IIf(IsDBNull(Rd("tb1_V_301")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_301")), "0")
        Me.V_302.Text = IIf(IsDBNull(Rd("tb1_V_302")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_302")), "0")
        Me.V_303.Text = IIf(IsDBNull(Rd("tb1_V_303")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_303")), "0")
        Me.V_305.Text = IIf(IsDBNull(Rd("tb1_V_305")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_305")), "0")
        Me.V_56.Text = IIf(IsDBNull(Rd("tb1_V_56")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_56")), "0")
        Me.V_58.Text = IIf(IsDBNull(Rd("tb1_V_58")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_58")), "0")
        Me.V_59.Text = IIf(IsDBNull(Rd("tb1_V_59")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_59")), "0")
        Me.V_60.Text = IIf(IsDBNull(Rd("tb1_V_60")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_60")), "0")
        Me.V_61.Text = IIf(IsDBNull(Rd("tb1_V_61")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_61")), "0")
        Me.V_67.Text = IIf(IsDBNull(Rd("tb1_V_67")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_67")), "0")
        Me.V_69.Text = IIf(IsDBNull(Rd("tb1_V_69")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_69")), "0")
        Me.V_70.Text = IIf(IsDBNull(Rd("tb1_V_70")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_70")), "0")
        Me.V_71.Text = IIf(IsDBNull(Rd("tb1_V_71")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_71")), "0")
        Me.V_72.Text = IIf(IsDBNull(Rd("tb1_V_72")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_72")), "0")
        Me.V_51A.Text = IIf(IsDBNull(Rd("tb1_V_51A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_51A")), "0")
        Me.V_52A.Text = IIf(IsDBNull(Rd("tb1_V_52A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_52A")), "0")
        Me.V_53A.Text = IIf(IsDBNull(Rd("tb1_V_53A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_53A")), "0")
        Me.V_54A.Text = IIf(IsDBNull(Rd("tb1_V_54A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_54A")), "0")
        Me.V_55A.Text = IIf(IsDBNull(Rd("tb1_V_55A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_55A")), "0")
        Me.V_56A.Text = IIf(IsDBNull(Rd("tb1_V_56A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_56A")), "0")
        Me.V_57A.Text = IIf(IsDBNull(Rd("tb1_V_57A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_57A")), "0")
        Me.V_58A.Text = IIf(IsDBNull(Rd("tb1_V_58A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_58A")), "0")
        Me.V_59A.Text = IIf(IsDBNull(Rd("tb1_V_59A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_59A")), "0")
        Me.V_60A.Text = IIf(IsDBNull(Rd("tb1_V_60A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_60A")), "0")
        Me.V_89.Text = IIf(IsDBNull(Rd("tb1_V_89")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_89")), "0")
        Me.V_91.Text = IIf(IsDBNull(Rd("tb1_V_91")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_91")), "0")
        Me.V_92.Text = IIf(IsDBNull(Rd("tb1_V_92")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_92")), "0")
        Me.V_93.Text = IIf(IsDBNull(Rd("tb1_V_93")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_93")), "0")
        Me.V_94.Text = IIf(IsDBNull(Rd("tb1_V_94")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_94")), "0")
        Me.V_91A.Text = IIf(IsDBNull(Rd("tb1_V_91A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_91A")), "0")
        Me.V_92A.Text = IIf(IsDBNull(Rd("tb1_V_92A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_92A")), "0")
        Me.V_93A.Text = IIf(IsDBNull(Rd("tb1_V_93A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_93A")), "0")
        Me.V_94A.Text = IIf(IsDBNull(Rd("tb1_V_94A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_94A")), "0")
        Me.V_96A.Text = IIf(IsDBNull(Rd("tb1_V_96A")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_V_96A")), "0")
        ' The three text columns are copied as they are, and NULL becomes an empty box.
        Me.V_901.Text = IIf(IsDBNull(Rd("tb1_V_901")) = False, Rd("tb1_V_901"), "")
        Me.V_902.Text = IIf(IsDBNull(Rd("tb1_V_902")) = False, Rd("tb1_V_902"), "")
        Me.V_903.Text = IIf(IsDBNull(Rd("tb1_V_903")) = False, Rd("tb1_V_903"), "")

        '   *****************************
        '   戻り値セット
        '   *****************************
        '-----------------------------------------------
        '都道府県ＣＤ、保険者ＣＤをキーに名称を取得する（名称値は返り値としない）
        Me.TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD=" & TCD.Text, "")
        Me.HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD=" & TCD.Text & " And HCD=" & HCD.Text, "")

        ' After a read, slot 0 is cleared because no new token is pending, and slot 1 takes the
        ' row's UPDCHK. The session copy is what later postbacks compare against.
        gupdchk(0) = ""
        gupdchk(1) = Rd("tb1_UPDCHK")
        Session("UpdChk") = gupdchk
        Return True
    End Function
    '   ************************************************************************************************
    '　　機能：入力チェック処理
    '   ************************************************************************************************
    Private Function Gamen_Check() As Boolean
        ' Every editable numeric box is processed in a fixed order. Full-width characters are
        ' narrowed, and unparseable text is replaced by "0" while the first failing box is
        ' remembered. Parseable text is reformatted with group separators. The three text boxes
        ' are cut, and the five totals are rebuilt. Invalid boxes are zeroed before the totals, so
        ' the sums can always be parsed, but the method still returns False so that nothing is
        ' saved.
        Dim rtn As Boolean
        ' Set by the first failing box only, so Eobj stays on the earliest error in the checking
        ' order.
        Dim EFlg As Boolean = False
        Dim Eobj As TextBox = Nothing

        ' StrConv with Narrow turns full-width input into half-width; for example "１，２３４" becomes
        ' "1,234", which the check below then accepts.
        Me.V_12.Text = StrConv(Me.V_12.Text, VbStrConv.Narrow)          '全角を半角に
        If IsNumeric(Me.V_12.Text) = False Then
            ' The integer 0 is converted to the text "0", so the wrong entry is replaced, and the
            ' totals below count this box as zero.
            Me.V_12.Text = 0
            If EFlg = False Then
                EFlg = True
                Eobj = V_12
            End If
        Else
            ' Reformatting means the box always holds text that Decimal.Parse accepts, which the
            ' totals and Sql_Update_Set_01 rely on; for example "1234.0" becomes "1,234".
            Me.V_12.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Me.V_12.Text))
        End If
        Me.V_14.Text = StrConv(Me.V_14.Text, VbStrConv.Narrow)          '全角を半角に
        If IsNumeric(Me.V_14.Text) = False Then
            Me.V_14.Text = 0
            If EFlg = False Then
                EFlg = True
                Eobj = V_14
            End If
        Else
            Me.V_14.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Me.V_14.Text))
        End If
        Me.V_15.Text = StrConv(Me.V_15.Text, VbStrConv.Narrow)          '全角を半角に
        If IsNumeric(Me.V_15.Text) = False Then
            Me.V_15.Text = 0
            If EFlg = False Then
                EFlg = True
                Eobj = V_15
            End If
        Else
            Me.V_15.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Me.V_15.Text))
        End If
        Me.V_16.Text = StrConv(Me.V_16.Text, VbStrConv.Narrow)          '全角を半角に
        If IsNumeric(Me.V_16.Text) = False Then
            Me.V_16.Text = 0
            If EFlg = False Then
                EFlg = True
                Eobj = V_16
            End If
        Else
            Me.V_16.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Me.V_16.Text))
        End If
        Me.V_17.Text = StrConv(Me.V_17.Text, VbStrConv.Narrow)          '全角を半角に
        If IsNumeric(Me.V_17.Text) = False Then
            Me.V_17.Text = 0
            If EFlg = False Then
                EFlg = True
                Eobj = V_17
            End If
        Else
            Me.V_17.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Me.V_17.Text))
        End If
        Me.V_23.Text = StrConv(Me.V_23.Text, VbStrConv.Narrow)          '全角を半角に
        If IsNumeric(Me.V_23.Text) = False Then
            Me.V_23.Text = 0
            If EFlg = False Then
                EFlg = True
                Eobj = V_23
            End If
        Else
            Me.V_23.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Me.V_23.Text))
        End If
        Me.V_25.Text = StrConv(Me.V_25.Text, VbStrConv.Narrow)          '全角を半角に
        If IsNumeric(Me.V_25.Text) = False Then
            Me.V_25.Text = 0
            If EFlg = False Then
                EFlg = True
                Eobj = V_25
            End If
        Else
            Me.V_25.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Me.V_25.Text))
        End If
        Me.V_26.Text = StrConv(Me.V_26.Text, VbStrConv.Narrow)          '全角を半角に
        If IsNumeric(Me.V_26.Text) = False Then
            Me.V_26.Text = 0
            If EFlg = False Then
                EFlg = True
                Eobj = V_26
            End If
        Else
            Me.V_26.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Me.V_26.Text))
        End If
        Me.V_27.Text = StrConv(Me.V_27.Text, VbStrConv.Narrow)          '全角を半角に
        If IsNumeric(Me.V_27.Text) = False Then
            Me.V_27.Text = 0
            If EFlg = False Then
                EFlg = True
                Eobj = V_27
            End If
        Else
            Me.V_27.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Me.V_27.Text))
        End If
        Me.V_28.Text = StrConv(Me.V_28.Text, VbStrConv.Narrow)          '全角を半角に
        If IsNumeric(Me.V_28.Text) = False Then
            Me.V_28.Text = 0
            If EFlg = False Then
                EFlg = True
                Eobj = V_28
            End If
        Else
            Me.V_28.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Me.V_28.Text))
        End If
        Me.V_34.Text = StrConv(Me.V_34.Text, VbStrConv.Narrow)          '全角を半角に
        If IsNumeric(Me.V_34.Text) = False Then
            Me.V_34.Text = 0
            If EFlg = False Then
                EFlg = True
                Eobj = V_34
            End If
        Else
            Me.V_34.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Me.V_34.Text))
        End If
        Me.V_36.Text = StrConv(Me.V_36.Text, VbStrConv.Narrow)          '全角を半角に
        If IsNumeric(Me.V_36.Text) = False Then
            Me.V_36.Text = 0
            If EFlg = False Then
                EFlg = True
                Eobj = V_36
            End If
        Else
            Me.V_36.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Me.V_36.Text))
        End If
        Me.V_37.Text = StrConv(Me.V_37.Text, VbStrConv.Narrow)          '全角を半角に
        If IsNumeric(Me.V_37.Text) = False Then
            Me.V_37.Text = 0
            If EFlg = False Then
                EFlg = True
                Eobj = V_37
            End If
        Else
            Me.V_37.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Me.V_37.Text))
        End If
        Me.V_38.Text = StrConv(Me.V_38.Text, VbStrConv.Narrow)          '全角を半角に
        If IsNumeric(Me.V_38.Text) = False Then
            Me.V_38.Text = 0
            If EFlg = False Then
                EFlg = True
                Eobj = V_38
            End If
        Else
            Me.V_38.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Me.V_38.Text))
        End If
        Me.V_39.Text = StrConv(Me.V_39.Text, VbStrConv.Narrow)          '全角を半角に
        If IsNumeric(Me.V_39.Text) = False Then
            Me.V_39.Text = 0
            If EFlg = False Then
                EFlg = True
                Eobj = V_39
            End If
        Else
            Me.V_39.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Me.V_39.Text))
        End If
        Me.V_45.Text = StrConv(Me.V_45.Text, VbStrConv.Narrow)          '全角を半角に
        If IsNumeric(Me.V_45.Text) = False Then
            Me.V_45.Text = 0
            If EFlg = False Then
                EFlg = True
                Eobj = V_45
            End If
        Else
            Me.V_45.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Me.V_45.Text))
        End If
        Me.V_47.Text = StrConv(Me.V_47.Text, VbStrConv.Narrow)          '全角を半角に
        If IsNumeric(Me.V_47.Text) = False Then
            Me.V_47.Text = 0
            If EFlg = False Then
                EFlg = True
                Eobj = V_47
            End If
        Else
            Me.V_47.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Me.V_47.Text))
        End If
        Me.V_48.Text = StrConv(Me.V_48.Text, VbStrConv.Narrow)          '全角を半角に
        If IsNumeric(Me.V_48.Text) = False Then
            Me.V_48.Text = 0
            If EFlg = False Then
                EFlg = True
                Eobj = V_48
            End If
        Else
            Me.V_48.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Me.V_48.Text))
        End If
        Me.V_49.Text = StrConv(Me.V_49.Text, VbStrConv.Narrow)          '全角を半角に
        If IsNumeric(Me.V_49.Text) = False Then
            Me.V_49.Text = 0
            If EFlg = False Then
                EFlg = True
                Eobj = V_49
            End If
        Else
            Me.V_49.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Me.V_49.Text))
        End If
        Me.V_50.Text = StrConv(Me.V_50.Text, VbStrConv.Narrow)          '全角を半角に
        If IsNumeric(Me.V_50.Text) = False Then
            Me.V_50.Text = 0
            If EFlg = False Then
                EFlg = True
                Eobj = V_50
            End If
        Else
            Me.V_50.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Me.V_50.Text))
        End If
        Me.V_300.Text = StrConv(Me.V_300.Text, VbStrConv.Narrow)          '全角を半角に
        If IsNumeric(Me.V_300.Text) = False Then
            Me.V_300.Text = 0
            If EFlg = False Then
                EFlg = True
                Eobj = V_300
            End If
        Else
            Me.V_300.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Me.V_300.Text))
        End If
        Me.V_301.Text = StrConv(Me.V_301.Text, VbStrConv.Narrow)          '全角を半角に
        If IsNumeric(Me.V_301.Text) = False Then
            Me.V_301.Text = 0
            If EFlg = False Then
                EFlg = True
                Eobj = V_301
            End If
        Else
            Me.V_301.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Me.V_301.Text))
        End If
        Me.V_302.Text = StrConv(Me.V_302.Text, VbStrConv.Narrow)          '全角を半角に
        If IsNumeric(Me.V_302.Text) = False Then
            Me.V_302.Text = 0
            If EFlg = False Then
                EFlg = True
                Eobj = V_302
            End If
        Else
            Me.V_302.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Me.V_302.Text))
        End If
        Me.V_303.Text = StrConv(Me.V_303.Text, VbStrConv.Narrow)          '全角を半角に
        If IsNumeric(Me.V_303.Text) = False Then
            Me.V_303.Text = 0
            If EFlg = False Then
                EFlg = True
                Eobj = V_303
            End If
        Else
            Me.V_303.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Me.V_303.Text))
        End If
        Me.V_305.Text = StrConv(Me.V_305.Text, VbStrConv.Narrow)          '全角を半角に
        If IsNumeric(Me.V_305.Text) = False Then
            Me.V_305.Text = 0
            If EFlg = False Then
                EFlg = True
                Eobj = V_305
            End If
        Else
            Me.V_305.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Me.V_305.Text))
        End If
        Me.V_56.Text = StrConv(Me.V_56.Text, VbStrConv.Narrow)          '全角を半角に
        If IsNumeric(Me.V_56.Text) = False Then
            Me.V_56.Text = 0
            If EFlg = False Then
                EFlg = True
                Eobj = V_56
            End If
        Else
            Me.V_56.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Me.V_56.Text))
        End If
        Me.V_58.Text = StrConv(Me.V_58.Text, VbStrConv.Narrow)          '全角を半角に
        If IsNumeric(Me.V_58.Text) = False Then
            Me.V_58.Text = 0
            If EFlg = False Then
                EFlg = True
                Eobj = V_58
            End If
        Else
            Me.V_58.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Me.V_58.Text))
        End If
        Me.V_59.Text = StrConv(Me.V_59.Text, VbStrConv.Narrow)          '全角を半角に
        If IsNumeric(Me.V_59.Text) = False Then
            Me.V_59.Text = 0
            If EFlg = False Then
                EFlg = True
                Eobj = V_59
            End If
        Else
            Me.V_59.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Me.V_59.Text))
        End If
        Me.V_60.Text = StrConv(Me.V_60.Text, VbStrConv.Narrow)          '全角を半角に
        If IsNumeric(Me.V_60.Text) = False Then
            Me.V_60.Text = 0
            If EFlg = False Then
                EFlg = True
                Eobj = V_60
            End If
        Else
            Me.V_60.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Me.V_60.Text))
        End If
        Me.V_61.Text = StrConv(Me.V_61.Text, VbStrConv.Narrow)          '全角を半角に
        If IsNumeric(Me.V_61.Text) = False Then
            Me.V_61.Text = 0
            If EFlg = False Then
                EFlg = True
                Eobj = V_61
            End If
        Else
            Me.V_61.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Me.V_61.Text))
        End If
        Me.V_67.Text = StrConv(Me.V_67.Text, VbStrConv.Narrow)          '全角を半角に
        If IsNumeric(Me.V_67.Text) = False Then
            Me.V_67.Text = 0
            If EFlg = False Then
                EFlg = True
                Eobj = V_67
            End If
        Else
            Me.V_67.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Me.V_67.Text))
        End If
        Me.V_69.Text = StrConv(Me.V_69.Text, VbStrConv.Narrow)          '全角を半角に
        If IsNumeric(Me.V_69.Text) = False Then
            Me.V_69.Text = 0
            If EFlg = False Then
                EFlg = True
                Eobj = V_69
            End If
        Else
            Me.V_69.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Me.V_69.Text))
        End If
        Me.V_70.Text = StrConv(Me.V_70.Text, VbStrConv.Narrow)          '全角を半角に
        If IsNumeric(Me.V_70.Text) = False Then
            Me.V_70.Text = 0
            If EFlg = False Then
                EFlg = True
                Eobj = V_70
            End If
        Else
            Me.V_70.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Me.V_70.Text))
        End If
        Me.V_71.Text = StrConv(Me.V_71.Text, VbStrConv.Narrow)          '全角を半角に
        If IsNumeric(Me.V_71.Text) = False Then
            Me.V_71.Text = 0
            If EFlg = False Then
                EFlg = True
                Eobj = V_71
            End If
        Else
            Me.V_71.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Me.V_71.Text))
        End If
        Me.V_72.Text = StrConv(Me.V_72.Text, VbStrConv.Narrow)          '全角を半角に
        If IsNumeric(Me.V_72.Text) = False Then
            Me.V_72.Text = 0
            If EFlg = False Then
                EFlg = True
                Eobj = V_72
            End If
        Else
            Me.V_72.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Me.V_72.Text))
        End If
        Me.V_89.Text = StrConv(Me.V_89.Text, VbStrConv.Narrow)          '全角を半角に
        If IsNumeric(Me.V_89.Text) = False Then
            Me.V_89.Text = 0
            If EFlg = False Then
                EFlg = True
                Eobj = V_89
            End If
        Else
            Me.V_89.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Me.V_89.Text))
        End If
        Me.V_91.Text = StrConv(Me.V_91.Text, VbStrConv.Narrow)          '全角を半角に
        If IsNumeric(Me.V_91.Text) = False Then
            Me.V_91.Text = 0
            If EFlg = False Then
                EFlg = True
                Eobj = V_91
            End If
        Else
            Me.V_91.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Me.V_91.Text))
        End If
        Me.V_92.Text = StrConv(Me.V_92.Text, VbStrConv.Narrow)          '全角を半角に
        If IsNumeric(Me.V_92.Text) = False Then
            Me.V_92.Text = 0
            If EFlg = False Then
                EFlg = True
                Eobj = V_92
            End If
        Else
            Me.V_92.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Me.V_92.Text))
        End If
        Me.V_93.Text = StrConv(Me.V_93.Text, VbStrConv.Narrow)          '全角を半角に
        If IsNumeric(Me.V_93.Text) = False Then
            Me.V_93.Text = 0
            If EFlg = False Then
                EFlg = True
                Eobj = V_93
            End If
        Else
            Me.V_93.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Me.V_93.Text))
        End If
        Me.V_94.Text = StrConv(Me.V_94.Text, VbStrConv.Narrow)          '全角を半角に
        If IsNumeric(Me.V_94.Text) = False Then
            Me.V_94.Text = 0
            If EFlg = False Then
                EFlg = True
                Eobj = V_94
            End If
        Else
            Me.V_94.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(Me.V_94.Text))
        End If
        ' The three text boxes are cut to each box's MaxLength, so the saved text cannot exceed
        ' the size the form allows.
        Me.V_901.Text = cm.StrCut(Me.V_901.Text, Me.V_901.MaxLength)

        Me.V_902.Text = cm.StrCut(Me.V_902.Text, Me.V_902.MaxLength)

        Me.V_903.Text = cm.StrCut(Me.V_903.Text, Me.V_903.MaxLength)


        ' Each total adds eleven boxes, one from each block of the form, including read-only ones.
        ' V_91A sums V_1, V_12, V_23, V_34, V_45, V_300, V_56, V_67, V_51A, V_56A and V_89; for
        ' example V_1 = 1,000, V_12 = 2,000 and the rest 0 gives "3,000".
        Me.V_91A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_1.Text) + Decimal.Parse(V_12.Text) + Decimal.Parse(V_23.Text) + Decimal.Parse(V_34.Text) + Decimal.Parse(V_45.Text) + Decimal.Parse(V_300.Text) + Decimal.Parse(V_56.Text) + Decimal.Parse(V_67.Text) + Decimal.Parse(V_51A.Text) + Decimal.Parse(V_56A.Text) + Decimal.Parse(V_89.Text))
        ' The other totals take the next box of each block in step: V_92A from V_3, V_14, V_25,
        ' V_36, V_47, V_301, V_58, V_69, V_52A, V_57A and V_91; V_93A from V_4, V_15, V_26 and so
        ' on, through V_92; V_94A through V_93; and V_96A through V_94.
        Me.V_92A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_3.Text) + Decimal.Parse(V_14.Text) + Decimal.Parse(V_25.Text) + Decimal.Parse(V_36.Text) + Decimal.Parse(V_47.Text) + Decimal.Parse(V_301.Text) + Decimal.Parse(V_58.Text) + Decimal.Parse(V_69.Text) + Decimal.Parse(V_52A.Text) + Decimal.Parse(V_57A.Text) + Decimal.Parse(V_91.Text))
        Me.V_93A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_4.Text) + Decimal.Parse(V_15.Text) + Decimal.Parse(V_26.Text) + Decimal.Parse(V_37.Text) + Decimal.Parse(V_48.Text) + Decimal.Parse(V_302.Text) + Decimal.Parse(V_59.Text) + Decimal.Parse(V_70.Text) + Decimal.Parse(V_53A.Text) + Decimal.Parse(V_58A.Text) + Decimal.Parse(V_92.Text))
        Me.V_94A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_5.Text) + Decimal.Parse(V_16.Text) + Decimal.Parse(V_27.Text) + Decimal.Parse(V_38.Text) + Decimal.Parse(V_49.Text) + Decimal.Parse(V_303.Text) + Decimal.Parse(V_60.Text) + Decimal.Parse(V_71.Text) + Decimal.Parse(V_54A.Text) + Decimal.Parse(V_59A.Text) + Decimal.Parse(V_93.Text))
        Me.V_96A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(V_6.Text) + Decimal.Parse(V_17.Text) + Decimal.Parse(V_28.Text) + Decimal.Parse(V_39.Text) + Decimal.Parse(V_50.Text) + Decimal.Parse(V_305.Text) + Decimal.Parse(V_61.Text) + Decimal.Parse(V_72.Text) + Decimal.Parse(V_55A.Text) + Decimal.Parse(V_60A.Text) + Decimal.Parse(V_94.Text))
        ' On any error the user gets one alert and the focus moves to the first failing box.
        ' 登録ボタン_Click then skips the database entirely.
        If EFlg = True Then
            JMsgBox("データチェック", "入力内容を確認して下さい。")
            Eobj.Focus()
            rtn = False
        Else
            rtn = True
        End If

        Gamen_Check = rtn

    End Function
    '   ************************************************************************************************
    '　　機能：枝番ＤＢ更新処理
    '   ************************************************************************************************
    Private Function Sql_Update_Set_01() As String

        ' Expects Gamen_Check to have run, because every numeric box is parsed without checking. A
        ' box that cannot be parsed throws inside Data_Update, and the transaction is rolled back.
        Sql_Update_Set_01 = "UPDATE 別表V年 SET "

        ' V_900 is always written as 0, whatever the row held.
        Sql_Update_Set_01 &= " V_900 = 0"
        ' Decimal.Parse followed by ToString removes the group separators, so "1,234,567" is
        ' written as 1234567.
        Sql_Update_Set_01 &= ",V_1 =  " & Decimal.Parse(V_1.Text).ToString()
        Sql_Update_Set_01 &= ",V_3 =  " & Decimal.Parse(V_3.Text).ToString()
        Sql_Update_Set_01 &= ",V_4 =  " & Decimal.Parse(V_4.Text).ToString()
        Sql_Update_Set_01 &= ",V_5 =  " & Decimal.Parse(V_5.Text).ToString()
        Sql_Update_Set_01 &= ",V_6 =  " & Decimal.Parse(V_6.Text).ToString()
        Sql_Update_Set_01 &= ",V_12 =  " & Decimal.Parse(V_12.Text).ToString()
        Sql_Update_Set_01 &= ",V_14 =  " & Decimal.Parse(V_14.Text).ToString()
        Sql_Update_Set_01 &= ",V_15 =  " & Decimal.Parse(V_15.Text).ToString()
        Sql_Update_Set_01 &= ",V_16 =  " & Decimal.Parse(V_16.Text).ToString()
        Sql_Update_Set_01 &= ",V_17 =  " & Decimal.Parse(V_17.Text).ToString()
        Sql_Update_Set_01 &= ",V_23 =  " & Decimal.Parse(V_23.Text).ToString()
        Sql_Update_Set_01 &= ",V_25 =  " & Decimal.Parse(V_25.Text).ToString()
        Sql_Update_Set_01 &= ",V_26 =  " & Decimal.Parse(V_26.Text).ToString()
        Sql_Update_Set_01 &= ",V_27 =  " & Decimal.Parse(V_27.Text).ToString()
        Sql_Update_Set_01 &= ",V_28 =  " & Decimal.Parse(V_28.Text).ToString()
        Sql_Update_Set_01 &= ",V_34 =  " & Decimal.Parse(V_34.Text).ToString()
        Sql_Update_Set_01 &= ",V_36 =  " & Decimal.Parse(V_36.Text).ToString()
        Sql_Update_Set_01 &= ",V_37 =  " & Decimal.Parse(V_37.Text).ToString()
        Sql_Update_Set_01 &= ",V_38 =  " & Decimal.Parse(V_38.Text).ToString()
        Sql_Update_Set_01 &= ",V_39 =  " & Decimal.Parse(V_39.Text).ToString()
        Sql_Update_Set_01 &= ",V_45 =  " & Decimal.Parse(V_45.Text).ToString()
        Sql_Update_Set_01 &= ",V_47 =  " & Decimal.Parse(V_47.Text).ToString()
        Sql_Update_Set_01 &= ",V_48 =  " & Decimal.Parse(V_48.Text).ToString()
        Sql_Update_Set_01 &= ",V_49 =  " & Decimal.Parse(V_49.Text).ToString()
        Sql_Update_Set_01 &= ",V_50 =  " & Decimal.Parse(V_50.Text).ToString()
        Sql_Update_Set_01 &= ",V_300 =  " & Decimal.Parse(V_300.Text).ToString()
        Sql_Update_Set_01 &= ",V_301 =  " & Decimal.Parse(V_301.Text).ToString()
        Sql_Update_Set_01 &= ",V_302 =  " & Decimal.Parse(V_302.Text).ToString()
        Sql_Update_Set_01 &= ",V_303 =  " & Decimal.Parse(V_303.Text).ToString()
        Sql_Update_Set_01 &= ",V_305 =  " & Decimal.Parse(V_305.Text).ToString()
        Sql_Update_Set_01 &= ",V_56 =  " & Decimal.Parse(V_56.Text).ToString()
        Sql_Update_Set_01 &= ",V_58 =  " & Decimal.Parse(V_58.Text).ToString()
        Sql_Update_Set_01 &= ",V_59 =  " & Decimal.Parse(V_59.Text).ToString()
        Sql_Update_Set_01 &= ",V_60 =  " & Decimal.Parse(V_60.Text).ToString()
        Sql_Update_Set_01 &= ",V_61 =  " & Decimal.Parse(V_61.Text).ToString()
        Sql_Update_Set_01 &= ",V_67 =  " & Decimal.Parse(V_67.Text).ToString()
        Sql_Update_Set_01 &= ",V_69 =  " & Decimal.Parse(V_69.Text).ToString()
        Sql_Update_Set_01 &= ",V_70 =  " & Decimal.Parse(V_70.Text).ToString()
        Sql_Update_Set_01 &= ",V_71 =  " & Decimal.Parse(V_71.Text).ToString()
        Sql_Update_Set_01 &= ",V_72 =  " & Decimal.Parse(V_72.Text).ToString()
        ' The read-only V_51A to V_60A values are written back unchanged from what Gamen_Set
        ' showed, so saving keeps them as read.
        Sql_Update_Set_01 &= ",V_51A =  " & Decimal.Parse(V_51A.Text).ToString()
        Sql_Update_Set_01 &= ",V_52A =  " & Decimal.Parse(V_52A.Text).ToString()
        Sql_Update_Set_01 &= ",V_53A =  " & Decimal.Parse(V_53A.Text).ToString()
        Sql_Update_Set_01 &= ",V_54A =  " & Decimal.Parse(V_54A.Text).ToString()
        Sql_Update_Set_01 &= ",V_55A =  " & Decimal.Parse(V_55A.Text).ToString()
        Sql_Update_Set_01 &= ",V_56A =  " & Decimal.Parse(V_56A.Text).ToString()
        Sql_Update_Set_01 &= ",V_57A =  " & Decimal.Parse(V_57A.Text).ToString()
        Sql_Update_Set_01 &= ",V_58A =  " & Decimal.Parse(V_58A.Text).ToString()
        Sql_Update_Set_01 &= ",V_59A =  " & Decimal.Parse(V_59A.Text).ToString()
        Sql_Update_Set_01 &= ",V_60A =  " & Decimal.Parse(V_60A.Text).ToString()
        Sql_Update_Set_01 &= ",V_89 =  " & Decimal.Parse(V_89.Text).ToString()
        Sql_Update_Set_01 &= ",V_91 =  " & Decimal.Parse(V_91.Text).ToString()
        Sql_Update_Set_01 &= ",V_92 =  " & Decimal.Parse(V_92.Text).ToString()
        Sql_Update_Set_01 &= ",V_93 =  " & Decimal.Parse(V_93.Text).ToString()
        Sql_Update_Set_01 &= ",V_94 =  " & Decimal.Parse(V_94.Text).ToString()
        ' The totals written are the ones Gamen_Check has just recomputed, not the values read
        ' from the database.
        Sql_Update_Set_01 &= ",V_91A =  " & Decimal.Parse(V_91A.Text).ToString()
        Sql_Update_Set_01 &= ",V_92A =  " & Decimal.Parse(V_92A.Text).ToString()
        Sql_Update_Set_01 &= ",V_93A =  " & Decimal.Parse(V_93A.Text).ToString()
        Sql_Update_Set_01 &= ",V_94A =  " & Decimal.Parse(V_94A.Text).ToString()
        Sql_Update_Set_01 &= ",V_96A =  " & Decimal.Parse(V_96A.Text).ToString()
        ' The free text is passed through cm.SanitizeSQL and placed between single quotes.
        Sql_Update_Set_01 &= ",V_901 = '" & cm.SanitizeSQL(V_901.Text) & "'"
        Sql_Update_Set_01 &= ",V_902 = '" & cm.SanitizeSQL(V_902.Text) & "'"
        Sql_Update_Set_01 &= ",V_903 = '" & cm.SanitizeSQL(V_903.Text) & "'"
        ' The new token is written here, and the WHERE clause below also requires UPDCHK to equal
        ' gupdchk(1), so the update matches nothing when another save has changed the token since
        ' this page read it.
        Sql_Update_Set_01 &= ",UPDCHK = '" & gupdchk(0) & "'"
        '
        ' WHERE句
        Sql_Update_Set_01 &= "  where  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " = TCD and  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " = HCD and   '" & gﾈﾝﾄﾞ & "' = NENDO  and  区分 =  " & gikbn1
        'WHERE句終わり--------------------------------------------
        Sql_Update_Set_01 &= " AND UPDCHK = '" & gupdchk(1) & "';"

    End Function

    ''   ************************************************************************************************
    '　　機能：登録ボタンをクリック時の処理
    '   ************************************************************************************************
    Protected Sub 登録ボタン_Click(sender As Object, e As EventArgs) Handles 登録ボタン.Click
        Dim db As OdbcDbIf = New OdbcDbIf
        ' Nine slots, matching gupdchk, so the whole token array can be restored when the save
        ' fails.
        Dim MotoUpd(8) As String
        Dim strBaseName As String = System.Reflection.MethodBase.GetCurrentMethod().Name

        ' Invalid input stops here: Gamen_Check has already shown the alert, and no connection is
        ' opened.
        If (Gamen_Check() = True) Then
            ' Taken before Data_Update changes slots 0 and 1 and the session, so a failed save can
            ' return to the token that still matches the database after rollback.
            Array.Copy(gupdchk, MotoUpd, 9)
            Try
                db.Connect("kokuho")         'DB接続

                ' The UPDATE and the read-back share one transaction, so a failure in either
                ' leaves the row as it was.
                db.BeginTransaction()                           'トランザクション開始
                ' Its Boolean result is not checked: failure always arrives as an exception, which
                ' the Catch below handles.
                Data_Update(db)                                 '更新処理
                ' Refreshes the boxes and resets gupdchk to ("", token just written), so the page
                ' shows exactly what was stored.
                Data_Set(db)


                ' The confirm script is cleared only after the commit, so 戻るボタン_Click counts the
                ' data as registered only when the save really succeeded.
                db.CommitTransaction()                          '正常終了
                戻るボタン.OnClientClick = ""              'チェックを解除
                ' JMsgBox uses a fixed script key, so only the first alert registered in a request
                ' is shown.
                JMsgBox("データ登録", "入力したデータを登録しました。")
                戻るボタン.Focus()
            Catch ex As Exception
                ' If Data_Update succeeded but a later step failed, gupdchk(1) and the session
                ' already hold a token that the rollback undoes. Restoring the saved copy and
                ' clearing slot 0 puts the page back in step with the database.
                Array.Copy(MotoUpd, gupdchk, 9)
                gupdchk(0) = String.Empty
                Session("UpdChk") = gupdchk
                ' Rollback runs after the session is restored. The error is then logged and shown,
                ' and the user stays on the page with their input.
                db.RollbackTransaction()                        '異常終了

                Dim ip As String = Web.HttpContext.Current.Request.UserHostAddress
                Dim browse As String = Request.Browser.Browser & Request.Browser.Version
                cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, ip, browse, guserid, "別V画面年12", strBaseName, ex.Source, ex.Message))

                ' The alert title is the handler's name and the text is the exception message, for
                ' example the "other user" message raised by Data_Update.
                JMsgBox(strBaseName, ex.Message)
            Finally
                db.Disconnect()                                 'DB切断
            End Try
        End If
    End Sub
    ''   ************************************************************************************************
    '　　機能：戻るボタンをクリック時の処理
    '   ************************************************************************************************
    Protected Sub 戻るボタン_Click(sender As Object, e As EventArgs) Handles 戻るボタン.Click
        '   #####################################################
        '   'ＴＮＳに記録
        Dim logno As String = "入力処理"
        ' div and logno depend on gikbn1; for example gikbn1 = 3 gives the label "（70現役）" and div
        ' 33. Values outside 0 to 5 add no label and leave div at 0.
        Dim div As Integer = 0
        logno &= "　別表Ｖ表"
        ' The 東単有無表 column that Refer2 reads for this 区分's div.
        Dim chkkey As String = "FLG01"

        Select Case gikbn1
            Case 0
                logno &= "（全体）"
                div = 30
            Case 1
                logno &= "（一般分）"
                div = 31
            Case 2
                logno &= "（70一般）"
                div = 32
            Case 3
                logno &= "（70現役）"
                div = 33
            Case 4
                logno &= "（未就学）"
                div = 34
            Case 5
                logno &= "（前高齢）"
                div = 35
        End Select

        ' An empty confirm script means a save succeeded on this page, either in this request or
        ' an earlier postback.
        If 戻るボタン.OnClientClick = "" Then                                   'データ更新したとき
            Dim tc As New TanClass()                                            'ｸﾗｽのインスタンス作成
            tc.TNS画(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝﾄﾞ, 0)                  'FLGを１（入力あり、済）に設定
            ' The completion log passes the fiscal year both as the period and as the date
            ' argument.
            cm.Log_Put(guserid, CStr(gﾈﾝﾄﾞ), CStr(gﾈﾝﾄﾞ), HNM.Text, "地単年報", logno, "")
        Else
            Dim odbc_db As OdbcDbIf = New OdbcDbIf()
            ' Removes this 区分's row for the key, the same key the select and update use.
            Dim strDel As String = "Delete From 別表V年 Where NENDO ='" & gﾈﾝﾄﾞ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And 区分 = " & gikbn1 & ";"

            ' The row is deleted only when Refer2 returns 0 for FLG01 of this prefecture, insurer,
            ' fiscal year and div. With any other value, the unsaved row is kept.
            If (cm.Refer2("東単有無表", chkkey, "NENDO ='" & gﾈﾝﾄﾞ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & div, "") = 0) Then
                Try
                    odbc_db.Connect("kokuho")          'DB接続
                    ' The delete runs outside any transaction, and its result is not checked.
                    ' There is no Catch, so a failure escapes the handler after Finally has closed
                    ' and disposed the connection.
                    odbc_db.ExecuteSql5(strDel, -1)
                Finally
                    odbc_db.Disconnect()                            'DB切断
                    odbc_db.Dispose()
                End Try
            End If


            '   ******************************************************************************************************
            '   ログ出力
            '   ******************************************************************************************************
            cm.Log_Put(guserid, CStr(gﾈﾝﾄﾞ), CStr(gﾈﾝｹﾞﾂ), HNM.Text, "地単年報", logno & "（キャンセル）", "")
        End If
        ' Response.Redirect ends the response, so only one of the two targets is used; an empty
        ' gmenu means the default menu.
        If gmenu = "" Then
            Response.Redirect("TNMENU.aspx")
        Else
            Response.Redirect(gmenu)
        End If
    End Sub
    '   ************************************************************************************************
    '　　機能：ウィンドウの起動処理
    '   ************************************************************************************************
    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")
        ' Opens pName in a new browser window by registering a startup script; the window's name
        ' defaults to 印刷画面.
        Dim rnd As New Random                           '乱数オブジェクト作成
        Dim RndNum As Integer
        ' Next(99999) returns 0 to 99998, padded to five digits in the key (42 gives "Key00042"),
        ' so several calls in one request are unlikely to collide, because ClientScript ignores a
        ' second script under the same key.
        RndNum = rnd.Next(99999)                        '乱数取得(キー用)
        ' pName and pTitle are placed directly inside single-quoted JavaScript strings, so neither
        ' may contain a single quote.
        ClientScript.RegisterStartupScript(Me.GetType(), "Key" & RndNum.ToString("00000"), "<script type='text/javascript'>window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>")
    End Sub

    '   ************************************************************************************************
    '　　機能：ワンボタンメッセージ表示処理
    '   ************************************************************************************************
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String) '２行表示
        ' Single and double quotes and line breaks are removed from the second line so it cannot
        ' end the JavaScript string early; "\n" in the literal becomes the break between the two
        ' lines of the alert.
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")  '改行を削除
        ' The key "Mess1" is fixed, and ClientScript registers a block only once per type and key,
        ' so only the first JMsgBox call in a request produces an alert.
        ClientScript.RegisterClientScriptBlock(Me.GetType(), "Mess1", "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>")

    End Sub

    '   **********************************************************************
    '   機能　：　入力項目背景色、ロック設定
    '   **********************************************************************
    Private Sub ReadOnlySet()

        ' Only for 区分 2, 3 and 5, which 戻るボタン_Click labels 70一般, 70現役 and 前高齢, the ten boxes V_56
        ' to V_72 become read-only. They still show, total and save the values read from the row.
        If gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5 Then
            ' The colour string is converted by ColorTranslator.FromHtml each time; the same
            ' colour marks every locked box in this group.
            Me.V_56.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")                 '背景色変更
            Me.V_56.ReadOnly = True                                                               '入力不可
            Me.V_58.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")                 '背景色変更
            Me.V_58.ReadOnly = True                                                               '入力不可
            Me.V_59.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")                 '背景色変更
            Me.V_59.ReadOnly = True                                                               '入力不可
            Me.V_60.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")                 '背景色変更
            Me.V_60.ReadOnly = True                                                               '入力不可
            Me.V_61.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")                 '背景色変更
            Me.V_61.ReadOnly = True                                                               '入力不可
            Me.V_67.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")                 '背景色変更
            Me.V_67.ReadOnly = True                                                               '入力不可
            Me.V_69.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")                 '背景色変更
            Me.V_69.ReadOnly = True                                                               '入力不可
            Me.V_70.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")                 '背景色変更
            Me.V_70.ReadOnly = True                                                               '入力不可
            Me.V_71.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")                 '背景色変更
            Me.V_71.ReadOnly = True                                                               '入力不可
            Me.V_72.BackColor = System.Drawing.ColorTranslator.FromHtml("0xFFFFC0")                 '背景色変更
            Me.V_72.ReadOnly = True                                                               '入力不可
        End If

    End Sub

End Class
End Namespace
