' Backs the entry screen for one row of table 別表V, keyed by TCD, HCD, TUKI, NENDO, 区分 and DIV, all
' taken from the session parameter. On the first request, Page_Load fills the labels and calls
' Data_Set, which reads the row through Sql_Select_Set and Gamen_Set; ReadOnlySet then locks
' fields according to the month and 区分. On save, Gamen_Check normalises the input, and one
' transaction runs Data_Update, the ClsKousing step and a re-read through Data_Set(db).
' Concurrency rests on the UPDCHK stamp kept in gupdchk and Session("UpdChk"): the update matches
' the row only if its stamp still equals the one last read.
Namespace KLTAN13
Public Class 別V画面22
    Inherits System.Web.UI.Page

    ' Used by Gamen_Check in place of the runtime IsNumeric. It accepts exactly the text that
    ' Decimal.Parse reads with the current culture, so every field that passes can be formatted.
    Private Shared Function IsNumeric(ByVal value As String) As Boolean
        Dim d As Decimal
        ' With no style argument, TryParse uses the Number style. Surrounding blanks, a leading
        ' sign, group separators and one decimal point are accepted. An empty string, a currency
        ' symbol or an exponent makes it return False, so a box left blank counts as an error in
        ' Gamen_Check and is reset to 0.
        Return Decimal.TryParse(value, d)
    End Function

    ''' <summary>
    ''' User id copied from the session parameter. It goes into each error log line this page writes
    ''' and into the Log_Put entries written when the user leaves the screen.
    ''' </summary>
    Dim guserid As String
    ''' <summary>
    ''' Numeric key for column TCD. It is shown padded to two digits, padded to two digits in
    ''' gchkkey, and written unquoted into the conditions of the select, the update and the delete.
    ''' </summary>
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' Numeric key for column HCD. It is padded to three digits on screen and in gchkkey, and
    ''' inserted unquoted into SQL like the key above.
    ''' </summary>
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' Key for column TUKI, compared as quoted text in SQL. The date three months before it gives
    ''' the month shown in 診療月 and saved as V_900, and its month part decides which boxes
    ''' ReadOnlySet locks.
    ''' </summary>
    Dim gﾈﾝｹﾞﾂ As Date
    ''' <summary>
    ''' Key for column NENDO, also compared as quoted text. ReadOnlySet and the back button compare
    ''' its year with the year of gﾈﾝｹﾞﾂ.
    ''' </summary>
    Dim gﾈﾝﾄﾞ As Date
    ''' <summary>
    ''' Matched against DIV in the select and the update, and formatted to two digits at the end of
    ''' gchkkey.
    ''' </summary>
    Dim gdiv As Integer
    ''' <summary>
    ''' Page the back button redirects to; when it is empty the redirect goes to TGMENU.aspx
    ''' instead.
    ''' </summary>
    Dim gmenu As String
    ''' <summary>
    ''' Matched against column 区分 in the select, the update and the delete. It also picks the
    ''' heading number, the log label and code tc, and the values 2, 3 or 5 lock an extra group of
    ''' boxes in ReadOnlySet.
    ''' </summary>
    Dim gikbn1 As Integer
    Dim gikbn2 As Integer
    Dim gikbn3 As Integer
    Dim gskbn1 As String
    Dim gskbn2 As String
    Dim gskbn3 As String
    Dim gchkkey As String
    ''' <summary>
    ''' Index 0 holds the stamp about to be written to UPDCHK. Index 1 holds the stamp last read
    ''' from, or last written to, the row. The array is carried between requests in
    ''' Session("UpdChk"); only these two slots are assigned in this page.
    ''' </summary>
    Dim gupdchk() As String = {"", "", "", "", "", "", "", "", ""}    '更新チェック（排他制御）
    Dim cm As New ClsCommon                     '共通クラス
    ''' <summary>
    ''' Replaced on every request by the structure stored in Session("Param"); the g fields above
    ''' are copied out of it in Page_Load.
    ''' </summary>
    Dim pm As New ClsCommon.Param_Struct
    '******************************************************************************
    '　処理概要：　初期処理
    '******************************************************************************

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Declared as Object so the focus loop can late-bind Controls, Visible, ReadOnly and Focus
        ' on whatever control types it meets.
        Dim ctlControl As Object
        Dim ctlChildControl As Object

        'ｾｯｼｮﾝ情報存在チェック
        If Session("Param") Is Nothing Then
            ' Response.Redirect with a single argument ends the response, so nothing below runs
            ' when the session has lost its parameters.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            ' Every request, postbacks included, rebuilds the page fields from this structure,
            ' because a new page instance is created per request.
            pm = DirectCast(Session("Param"), ClsCommon.Param_Struct)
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
        ' Joins the year of gﾈﾝﾄﾞ, the year and month of gﾈﾝｹﾞﾂ, TCD padded to two digits, HCD
        ' padded to three and gdiv padded to two. For example, gﾈﾝｹﾞﾂ in month 07, TCD 13, HCD 5
        ' and gdiv 0 end the key with 07, 13, 005 and 00 after the two year parts.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")
        ' Postbacks reload the stamps, so the save compares against what Gamen_Set or the last
        ' successful save recorded. Without this step, gupdchk would still hold empty strings and
        ' the update would match no row.
        If Not Session("UpdChk") Is Nothing Then gupdchk = Session("UpdChk")

        '初期表示の場合
        If IsPostBack = False Then

            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"
            'キーのラベル
            ﾈﾝﾄﾞ.Visible = False
            ﾈﾝｹﾞﾂ.Visible = False
            診療月.Visible = False
            TUKI.Visible = False
            ' These boxes are display-only. Gamen_Check does not validate them, and
            ' Sql_Update_Set_01 parses their text exactly as Gamen_Set formatted it.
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

            ' Selecting the whole content on focus lets a typed value replace the old figure
            ' instead of being inserted into it.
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

            V_61A.Attributes.Add("onfocus", "this.select();")
            V_62A.Attributes.Add("onfocus", "this.select();")
            V_63A.Attributes.Add("onfocus", "this.select();")
            V_64A.Attributes.Add("onfocus", "this.select();")
            V_65A.Attributes.Add("onfocus", "this.select();")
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

            ' V_901 to V_903 are free-text boxes. Gamen_Set fills them without number formatting,
            ' and the update writes them as quoted strings.
            V_901.Attributes.Add("onfocus", "this.select();")               '他_2015/09/30
            V_902.Attributes.Add("onfocus", "this.select();")               '他_2015/09/30
            V_903.Attributes.Add("onfocus", "this.select();")               '他_2015/09/30
            WK17.Attributes.Add("onfocus", "this.select();")


            診療月.Text = gﾈﾝｹﾞﾂ.AddMonths(-3).ToString("M月") & "診療分"
            年月.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度　：　" & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & gﾈﾝｹﾞﾂ.ToString("M月") & "（" & 診療月.Text & "）"


            見出し.Text = "給付別表Ｖ表　（" & If(gikbn1 = 0, "1", gikbn1) & "）"
            区分名.Text = cm.区分名表示1(gikbn1)

            'コード入力
            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            ' The padded code is inserted without quotes into the condition passed to cm.Refer,
            ' and the result becomes the label text. HNM below uses the same pattern with the
            ' three-digit HCD added.
            TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text & " And HCD = " & HCD.Text, "")


            'データセット
            Data_Set()
            '画面項目制御
            ReadOnlySet()
            'フォーカス設定
            For Each ctlControl In Page.Controls
                ' Only the direct children of each top-level page control are examined, and the
                ' exact type name is compared. Boxes nested deeper, or of a TextBox subclass, are
                ' therefore passed over.
                For Each ctlChildControl In ctlControl.Controls
                    If ctlChildControl.GetType().ToString() = "System.Web.UI.WebControls.TextBox" Then
                        If ctlChildControl.Visible = True And ctlChildControl.ReadOnly = False Then
                            ctlChildControl.Focus()
                            ' Exit For leaves only the inner loop; the outer loop still moves on
                            ' to the next top-level control.
                            Exit For
                        End If
                    End If
                Next
            Next
        End If
    End Sub
    '******************************************************************************
    '　処理概要：　画面データセット
    '******************************************************************************
    Private Function Data_Set() As Boolean
        ' Declared outside the Try so the Finally block can dispose the reader even when the query
        ' throws.
        Dim rs As Odbc.OdbcDataReader = Nothing     'DBから取得したデータセットを格納
        Dim SQLStr As String = ""
        Dim cn As New OdbcDbIf

        Data_Set = False
        SQLStr = Sql_Select_Set()

        Try
            ' This overload opens and closes its own connection. It serves the first display,
            ' which runs outside any transaction.
            cn.Connect("kokuho")
            rs = cn.ExecuteSql2(SQLStr, -1)
            ' Only the first row is read. With no matching row the boxes are left as they are and
            ' gupdchk keeps the values from Page_Load.
            If (rs.HasRows) Then
                'データ取得
                rs.Read()
                ' Gamen_Set is what puts UPDCHK into gupdchk(1), so the first display is also
                ' where the concurrency stamp is first taken.
                Gamen_Set(rs)
            End If
            ' Returns True whether or not a row was found; only an exception gives False.
            Return True

        Catch ex As Exception
            ' Errors here are shown as a browser alert rather than logged. Page_Load ignores the
            ' return value, so the page still renders afterwards.
            JMsgBox("Data_Set", ex.Message)
            Return False
        Finally
            ' DBの切断
            cn.Disconnect()
            ' Disconnect runs first and the reader is disposed after it, on both the success path
            ' and the error path.
            If Not rs Is Nothing Then
                rs.Dispose()
            End If
        End Try

    End Function

    '******************************************************************************
    '　処理概要：　画面データセット（トランザクション内）
    '******************************************************************************
    Private Function Data_Set(ByVal db As OdbcDbIf) As Boolean
        ' Transaction variant, used by 登録ボタン_Click after the update. It uses the caller's
        ' connection and never connects or disconnects itself.
        Dim rs As Odbc.OdbcDataReader = Nothing     'DBから取得したデータセットを格納
        Dim SQLStr As String = ""

        Data_Set = False
        ' Method name written into the error log entry.
        Dim strApname As String = System.Reflection.MethodBase.GetCurrentMethod().Name
        SQLStr = Sql_Select_Set()
        Try

            ' Runs on the connection and transaction the caller opened, so it sees the row as
            ' changed earlier in that transaction, before the commit.
            rs = db.ExecuteSql2(SQLStr, -1)
            If (rs.HasRows) Then
                'データ取得
                rs.Read()
                ' Re-reading here refreshes the screen with the row's current values and resets
                ' gupdchk: index 0 becomes empty and index 1 the stamp now in UPDCHK.
                Gamen_Set(rs)
            End If

            Return True
        Catch ex As Exception
            ' Logs the client address, the browser name with its version, the user and the method
            ' before rethrowing.
            Dim ipaddress As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim appVersion As String = Request.Browser.Browser & Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, ipaddress, appVersion, guserid, "別V画面22", strApname, ex.Source, ex.Message))

            ' Rethrown so that 登録ボタン_Click rolls back the whole transaction and restores the saved
            ' stamps.
            Throw ex
        Finally
            If rs IsNot Nothing Then
                rs.Dispose()
            End If
        End Try

    End Function

    'データ排他制御
    Private Function Data_Update(ByVal db As OdbcDbIf) As Boolean
        Dim SQLStr As String = ""

        ' The method either returns True or throws; it never returns False.
        Data_Update = False

        ' Method name used in the error log line.
        Dim strApname As String = System.Reflection.MethodBase.GetCurrentMethod().Name

        Dim dt = DateTime.Now
        ' Builds the new stamp. The date and time string is 19 characters with single-character
        ' separators, the milliseconds follow unpadded, and the result is cut to 20 characters, so
        ' only the first millisecond digit survives. For example, 10:20:30.457 ends as 10:20:304,
        ' and 10:20:30.007 ends as 10:20:307.
        gupdchk(0) = dt.ToString("yyyy/MM/dd HH:mm:ss") & CStr(dt.Millisecond)
        gupdchk(0) = gupdchk(0).Substring(0, 20)
        Try
            SQLStr = Sql_Update_Set_01()
            ' The update's WHERE clause also requires UPDCHK to equal gupdchk(1). A result of 0 is
            ' treated as another user's change, and the exception aborts the save.
            If db.ExecuteSql5(SQLStr, -1) = 0 Then
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            End If
            ' Once the update succeeds, the stamp just written becomes the expected one, so a
            ' later save matches the row even before any re-read.
            gupdchk(1) = gupdchk(0)
            ' Stored in the session before the commit. If a later step fails, 登録ボタン_Click puts the
            ' earlier values back.
            Session("UpdChk") = gupdchk

            Return True
        Catch ex As Exception
            Dim ipaddress As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim appVersion As String = Request.Browser.Browser & Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, ipaddress, appVersion, guserid, "別V画面22", strApname, ex.Source, ex.Message))

            ' Logged here and rethrown so the caller rolls back.
            Throw ex
        End Try
    End Function
    '******************************************************************************
    '　処理概要：　SELECT文字列を返す（テーブル項目特定条件設定)
    '　　　　　　　
    '　引数　　　：　なし
    '　戻り値　　：　SELECT文字列
    '******************************************************************************
    Private Function Sql_Select_Set() As String
        Dim strWhere As String = ""

        ' Each column is aliased with a tb1_ prefix, and Gamen_Set reads the columns by these
        ' aliases. A column added here needs the same alias there.
        Sql_Select_Set = "select "
        Sql_Select_Set &= " tb1.TUKI as tb1_TUKI"
        Sql_Select_Set &= ",tb1.NENDO as tb1_NENDO"
        Sql_Select_Set &= ",tb1.区分 as tb1_区分"
        Sql_Select_Set &= ",tb1.TCD as tb1_TCD"
        Sql_Select_Set &= ",tb1.HCD as tb1_HCD"
        Sql_Select_Set &= ",tb1.V_1 as tb1_V_1"
        Sql_Select_Set &= ",tb1.V_3 as tb1_V_3"
        Sql_Select_Set &= ",tb1.V_4 as tb1_V_4"
        Sql_Select_Set &= ",tb1.V_5 as tb1_V_5"
        Sql_Select_Set &= ",tb1.V_6 as tb1_V_6"
        Sql_Select_Set &= ",tb1.V_12 as tb1_V_12"
        Sql_Select_Set &= ",tb1.V_14 as tb1_V_14"
        Sql_Select_Set &= ",tb1.V_15 as tb1_V_15"
        Sql_Select_Set &= ",tb1.V_16 as tb1_V_16"
        Sql_Select_Set &= ",tb1.V_17 as tb1_V_17"
        Sql_Select_Set &= ",tb1.V_23 as tb1_V_23"
        Sql_Select_Set &= ",tb1.V_25 as tb1_V_25"
        Sql_Select_Set &= ",tb1.V_26 as tb1_V_26"
        Sql_Select_Set &= ",tb1.V_27 as tb1_V_27"
        Sql_Select_Set &= ",tb1.V_28 as tb1_V_28"
        Sql_Select_Set &= ",tb1.V_34 as tb1_V_34"
        Sql_Select_Set &= ",tb1.V_36 as tb1_V_36"
        Sql_Select_Set &= ",tb1.V_37 as tb1_V_37"
        Sql_Select_Set &= ",tb1.V_38 as tb1_V_38"
        Sql_Select_Set &= ",tb1.V_39 as tb1_V_39"
        Sql_Select_Set &= ",tb1.V_45 as tb1_V_45"
        Sql_Select_Set &= ",tb1.V_47 as tb1_V_47"
        Sql_Select_Set &= ",tb1.V_48 as tb1_V_48"
        Sql_Select_Set &= ",tb1.V_49 as tb1_V_49"
        Sql_Select_Set &= ",tb1.V_50 as tb1_V_50"
        Sql_Select_Set &= ",tb1.V_56 as tb1_V_56"
        Sql_Select_Set &= ",tb1.V_58 as tb1_V_58"
        Sql_Select_Set &= ",tb1.V_59 as tb1_V_59"
        Sql_Select_Set &= ",tb1.V_60 as tb1_V_60"
        Sql_Select_Set &= ",tb1.V_61 as tb1_V_61"
        Sql_Select_Set &= ",tb1.V_67 as tb1_V_67"
        Sql_Select_Set &= ",tb1.V_69 as tb1_V_69"
        Sql_Select_Set &= ",tb1.V_70 as tb1_V_70"
        Sql_Select_Set &= ",tb1.V_71 as tb1_V_71"
        Sql_Select_Set &= ",tb1.V_72 as tb1_V_72"
        Sql_Select_Set &= ",tb1.V_51A as tb1_V_51A"
        Sql_Select_Set &= ",tb1.V_52A as tb1_V_52A"
        Sql_Select_Set &= ",tb1.V_53A as tb1_V_53A"
        Sql_Select_Set &= ",tb1.V_54A as tb1_V_54A"
        Sql_Select_Set &= ",tb1.V_55A as tb1_V_55A"
        Sql_Select_Set &= ",tb1.V_89 as tb1_V_89"
        Sql_Select_Set &= ",tb1.V_91 as tb1_V_91"
        Sql_Select_Set &= ",tb1.V_92 as tb1_V_92"
        Sql_Select_Set &= ",tb1.V_93 as tb1_V_93"
        Sql_Select_Set &= ",tb1.V_94 as tb1_V_94"

        Sql_Select_Set &= ",tb1.V_901 as tb1_V_901"                 '他_2015/09/30
        Sql_Select_Set &= ",tb1.V_902 as tb1_V_902"                 '他_2015/09/30
        Sql_Select_Set &= ",tb1.V_903 as tb1_V_903"                 '他_2015/09/30

        Sql_Select_Set &= ",tb1.V_300 as tb1_V_300"                  '他_2017/05/18
        Sql_Select_Set &= ",tb1.V_301 as tb1_V_301"                  '他_2017/05/18
        Sql_Select_Set &= ",tb1.V_302 as tb1_V_302"                  '他_2017/05/18
        Sql_Select_Set &= ",tb1.V_303 as tb1_V_303"                  '他_2017/05/18
        Sql_Select_Set &= ",tb1.V_305 as tb1_V_305"                  '他_2017/05/18


        Sql_Select_Set &= ",tb1.V_60A as tb1_V_60A"
        Sql_Select_Set &= ",tb1.V_59A as tb1_V_59A"
        Sql_Select_Set &= ",tb1.V_58A as tb1_V_58A"
        Sql_Select_Set &= ",tb1.V_57A as tb1_V_57A"
        Sql_Select_Set &= ",tb1.V_56A as tb1_V_56A"

        Sql_Select_Set &= ",tb1.V_61A as tb1_V_61A"                  '他_2017/05/18
        Sql_Select_Set &= ",tb1.V_62A as tb1_V_62A"                  '他_2017/05/18
        Sql_Select_Set &= ",tb1.V_63A as tb1_V_63A"                  '他_2017/05/18
        Sql_Select_Set &= ",tb1.V_64A as tb1_V_64A"                  '他_2017/05/18
        Sql_Select_Set &= ",tb1.V_65A as tb1_V_65A"                  '他_2017/05/18
        Sql_Select_Set &= ",tb1.V_900 as tb1_V_900"                  '再掲診療月

        Sql_Select_Set &= ",tb1.V_91A as tb1_V_91A"
        Sql_Select_Set &= ",tb1.V_92A as tb1_V_92A"
        Sql_Select_Set &= ",tb1.V_93A as tb1_V_93A"
        Sql_Select_Set &= ",tb1.V_94A as tb1_V_94A"
        Sql_Select_Set &= ",tb1.V_96A as tb1_V_96A"
        ' UPDCHK is the concurrency stamp that Gamen_Set copies into gupdchk(1).
        Sql_Select_Set &= ",tb1.UPDCHK as tb1_UPDCHK"
        Sql_Select_Set &= " from 別表V as tb1"

        ' Dates are joined through Visual Basic's string conversion. It follows the current
        ' culture and drops a midnight time part, so TUKI and NENDO only match when they hold text
        ' in that same form. The numeric keys go in unquoted.
        strWhere = "  where  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " = tb1.TCD and  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " = tb1.HCD and   '" & gﾈﾝｹﾞﾂ & "' = tb1.TUKI  and   '" & gﾈﾝﾄﾞ & "' = tb1.NENDO  and  tb1.区分 =  " & gikbn1 & " And tb1.DIV = " & gdiv

        Sql_Select_Set &= strWhere
        Sql_Select_Set &= ";"

    End Function
    '******************************************************************************
    '　処理概要：　画面データセット
    '　引数　　　：　Rd  データリーダー
    '　戻り値　　：　True:終了   False:エラー終了
    '******************************************************************************
    Private Function Gamen_Set(ByVal Rd As Odbc.OdbcDataReader) As Boolean
        '基本情報
        V_1.Text = IIf(Not IsDBNull(Rd("tb1_V_1")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_1")), "0")
        ' Each numeric column is shown with group separators and no decimals. For example, 1234567
        ' becomes 1,234,567, -1500 becomes -1,500, and NULL becomes 0; a fraction is rounded by
        ' the format.
        V_3.Text = IIf(Not IsDBNull(Rd("tb1_V_3")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_3")), "0")
        V_4.Text = IIf(Not IsDBNull(Rd("tb1_V_4")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_4")), "0")
        V_5.Text = IIf(Not IsDBNull(Rd("tb1_V_5")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_5")), "0")
        V_6.Text = IIf(Not IsDBNull(Rd("tb1_V_6")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_6")), "0")
        V_12.Text = IIf(Not IsDBNull(Rd("tb1_V_12")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_12")), "0")
        V_14.Text = IIf(Not IsDBNull(Rd("tb1_V_14")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_14")), "0")
        V_15.Text = IIf(Not IsDBNull(Rd("tb1_V_15")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_15")), "0")
        V_16.Text = IIf(Not IsDBNull(Rd("tb1_V_16")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_16")), "0")
        V_17.Text = IIf(Not IsDBNull(Rd("tb1_V_17")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_17")), "0")
        V_23.Text = IIf(Not IsDBNull(Rd("tb1_V_23")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_23")), "0")
        V_25.Text = IIf(Not IsDBNull(Rd("tb1_V_25")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_25")), "0")
        V_26.Text = IIf(Not IsDBNull(Rd("tb1_V_26")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_26")), "0")
        V_27.Text = IIf(Not IsDBNull(Rd("tb1_V_27")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_27")), "0")
        V_28.Text = IIf(Not IsDBNull(Rd("tb1_V_28")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_28")), "0")
        V_34.Text = IIf(Not IsDBNull(Rd("tb1_V_34")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_34")), "0")
        V_36.Text = IIf(Not IsDBNull(Rd("tb1_V_36")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_36")), "0")
        V_37.Text = IIf(Not IsDBNull(Rd("tb1_V_37")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_37")), "0")
        V_38.Text = IIf(Not IsDBNull(Rd("tb1_V_38")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_38")), "0")
        V_39.Text = IIf(Not IsDBNull(Rd("tb1_V_39")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_39")), "0")
        V_45.Text = IIf(Not IsDBNull(Rd("tb1_V_45")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_45")), "0")
        V_47.Text = IIf(Not IsDBNull(Rd("tb1_V_47")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_47")), "0")
        V_48.Text = IIf(Not IsDBNull(Rd("tb1_V_48")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_48")), "0")
        V_49.Text = IIf(Not IsDBNull(Rd("tb1_V_49")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_49")), "0")
        V_50.Text = IIf(Not IsDBNull(Rd("tb1_V_50")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_50")), "0")


        ' The same conversion applies to the editable boxes, so their text always starts in a form
        ' that the checks and Decimal.Parse accept.
        V_61A.Text = IIf(Not IsDBNull(Rd("tb1_V_61A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_61A")), "0")
        V_62A.Text = IIf(Not IsDBNull(Rd("tb1_V_62A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_62A")), "0")
        V_63A.Text = IIf(Not IsDBNull(Rd("tb1_V_63A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_63A")), "0")
        V_64A.Text = IIf(Not IsDBNull(Rd("tb1_V_64A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_64A")), "0")
        V_65A.Text = IIf(Not IsDBNull(Rd("tb1_V_65A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_65A")), "0")
        V_300.Text = IIf(Not IsDBNull(Rd("tb1_V_300")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_300")), "0")
        V_301.Text = IIf(Not IsDBNull(Rd("tb1_V_301")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_301")), "0")
        V_302.Text = IIf(Not IsDBNull(Rd("tb1_V_302")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_302")), "0")
        V_303.Text = IIf(Not IsDBNull(Rd("tb1_V_303")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_303")), "0")
        V_305.Text = IIf(Not IsDBNull(Rd("tb1_V_305")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_305")), "0")


        V_56.Text = IIf(Not IsDBNull(Rd("tb1_V_56")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_56")), "0")
        V_58.Text = IIf(Not IsDBNull(Rd("tb1_V_58")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_58")), "0")
        V_59.Text = IIf(Not IsDBNull(Rd("tb1_V_59")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_59")), "0")
        V_60.Text = IIf(Not IsDBNull(Rd("tb1_V_60")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_60")), "0")
        V_61.Text = IIf(Not IsDBNull(Rd("tb1_V_61")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_61")), "0")
        V_67.Text = IIf(Not IsDBNull(Rd("tb1_V_67")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_67")), "0")
        V_69.Text = IIf(Not IsDBNull(Rd("tb1_V_69")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_69")), "0")
        V_70.Text = IIf(Not IsDBNull(Rd("tb1_V_70")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_70")), "0")
        V_71.Text = IIf(Not IsDBNull(Rd("tb1_V_71")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_71")), "0")
        V_72.Text = IIf(Not IsDBNull(Rd("tb1_V_72")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_72")), "0")

        ' The display-only boxes get their text only here. The update later writes back whatever
        ' this step put in them.
        V_51A.Text = IIf(Not IsDBNull(Rd("tb1_V_51A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_51A")), "0")
        V_52A.Text = IIf(Not IsDBNull(Rd("tb1_V_52A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_52A")), "0")
        V_53A.Text = IIf(Not IsDBNull(Rd("tb1_V_53A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_53A")), "0")
        V_54A.Text = IIf(Not IsDBNull(Rd("tb1_V_54A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_54A")), "0")
        V_55A.Text = IIf(Not IsDBNull(Rd("tb1_V_55A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_55A")), "0")

        V_56A.Text = IIf(Not IsDBNull(Rd("tb1_V_56A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_56A")), "0")
        V_57A.Text = IIf(Not IsDBNull(Rd("tb1_V_57A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_57A")), "0")
        V_58A.Text = IIf(Not IsDBNull(Rd("tb1_V_58A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_58A")), "0")
        V_59A.Text = IIf(Not IsDBNull(Rd("tb1_V_59A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_59A")), "0")
        V_60A.Text = IIf(Not IsDBNull(Rd("tb1_V_60A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_60A")), "0")

        V_89.Text = IIf(Not IsDBNull(Rd("tb1_V_89")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_89")), "0")
        V_91.Text = IIf(Not IsDBNull(Rd("tb1_V_91")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_91")), "0")
        V_92.Text = IIf(Not IsDBNull(Rd("tb1_V_92")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_92")), "0")
        V_93.Text = IIf(Not IsDBNull(Rd("tb1_V_93")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_93")), "0")
        V_94.Text = IIf(Not IsDBNull(Rd("tb1_V_94")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_94")), "0")
        V_91A.Text = IIf(Not IsDBNull(Rd("tb1_V_91A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_91A")), "0")
        V_92A.Text = IIf(Not IsDBNull(Rd("tb1_V_92A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_92A")), "0")
        V_93A.Text = IIf(Not IsDBNull(Rd("tb1_V_93A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_93A")), "0")
        V_94A.Text = IIf(Not IsDBNull(Rd("tb1_V_94A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_94A")), "0")
        V_96A.Text = IIf(Not IsDBNull(Rd("tb1_V_96A")), String.Format("{0:###,###,###,##0}", Rd("tb1_V_96A")), "0")

        ' Free text is copied unchanged; NULL becomes an empty string.
        V_901.Text = IIf(Not IsDBNull(Rd("tb1_V_901")), Rd("tb1_V_901"), "")              '他_2015/09/30
        V_902.Text = IIf(Not IsDBNull(Rd("tb1_V_902")), Rd("tb1_V_902"), "")              '他_2015/09/30
        V_903.Text = IIf(Not IsDBNull(Rd("tb1_V_903")), Rd("tb1_V_903"), "")              '他_2015/09/30

        ﾈﾝﾄﾞ.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度"
        診療月.Text = DateAdd("M", -3, gﾈﾝｹﾞﾂ).ToString().Substring(5, 2)
        年月.Text = "  " & cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度 : " & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & gﾈﾝｹﾞﾂ.ToString("M月") & " (" & Val(診療月.Text) & "月診療分)"
        'キー項目
        TUKI.Text = CStr(Rd("tb1_TUKI"))
        '排他制御
        gupdchk(0) = ""
        ' The update must find this value in UPDCHK. Index 0 stays empty until Data_Update creates
        ' a new stamp.
        gupdchk(1) = CStr(Rd("tb1_UPDCHK"))
        ' Saved to the session so that the postback carrying the save can compare against it.
        Session("UpdChk") = gupdchk
        Return True

    End Function
    '******************************************************************************
    '　処理概要：　データチェック処理
    '　引数　　　：　なし
    '　戻り値　　：　True:データOK   False:エラー終了
    '******************************************************************************
    Private Function Gamen_Check() As Boolean
        ' fcs turns True at the first invalid box, and kcs remembers that box. Focus therefore
        ' lands on the first error even though checking continues through all the remaining boxes.
        Dim fcs As Boolean = False
        Dim kcs As System.Web.UI.WebControls.TextBox = Nothing

        '基本情報

        V_12.Text = StrConv(V_12.Text, VbStrConv.Narrow)
        ' StrConv with Narrow, on the line above, turns full-width digits and commas into ASCII,
        ' so １，２３４ is checked as 1,234.
        If IsNumeric(V_12.Text) = False Then
            ' An invalid entry is replaced by 0, which the Integer converts to the text 0. After a
            ' failed check the box shows 0 instead of what was typed, and every invalid box is
            ' reset the same way.
            V_12.Text = 0
            If fcs = False Then
                fcs = True
                kcs = V_12
            End If
        Else
            ' Valid input is shown again in the display format. For example, 1234 becomes 1,234,
            ' and 12.6 becomes 13; the rounded figure is what Sql_Update_Set_01 saves.
            V_12.Text = CStr(String.Format("{0:###,###,###,##0}", Decimal.Parse(V_12.Text)))

        End If
        V_14.Text = StrConv(V_14.Text, VbStrConv.Narrow)
        If IsNumeric(V_14.Text) = False Then
            V_14.Text = 0
            If fcs = False Then
                fcs = True
                kcs = V_14
            End If
        Else
            V_14.Text = CStr(String.Format("{0:###,###,###,##0}", Decimal.Parse(V_14.Text)))

        End If
        V_15.Text = StrConv(V_15.Text, VbStrConv.Narrow)
        If IsNumeric(V_15.Text) = False Then
            V_15.Text = 0
            If fcs = False Then
                fcs = True
                kcs = V_15
            End If
        Else
            V_15.Text = CStr(String.Format("{0:###,###,###,##0}", Decimal.Parse(V_15.Text)))

        End If
        V_16.Text = StrConv(V_16.Text, VbStrConv.Narrow)
        If IsNumeric(V_16.Text) = False Then
            V_16.Text = 0
            If fcs = False Then
                fcs = True
                kcs = V_16
            End If
        Else
            V_16.Text = CStr(String.Format("{0:###,###,###,##0}", Decimal.Parse(V_16.Text)))

        End If
        V_17.Text = StrConv(V_17.Text, VbStrConv.Narrow)
        If IsNumeric(V_17.Text) = False Then
            V_17.Text = 0
            If fcs = False Then
                fcs = True
                kcs = V_17
            End If
        Else
            V_17.Text = CStr(String.Format("{0:###,###,###,##0}", Decimal.Parse(V_17.Text)))

        End If
        V_23.Text = StrConv(V_23.Text, VbStrConv.Narrow)
        If IsNumeric(V_23.Text) = False Then
            V_23.Text = 0
            If fcs = False Then
                fcs = True
                kcs = V_23
            End If
        Else
            V_23.Text = CStr(String.Format("{0:###,###,###,##0}", Decimal.Parse(V_23.Text)))

        End If
        V_25.Text = StrConv(V_25.Text, VbStrConv.Narrow)
        If IsNumeric(V_25.Text) = False Then
            V_25.Text = 0
            If fcs = False Then
                fcs = True
                kcs = V_25
            End If
        Else
            V_25.Text = CStr(String.Format("{0:###,###,###,##0}", Decimal.Parse(V_25.Text)))

        End If
        V_26.Text = StrConv(V_26.Text, VbStrConv.Narrow)
        If IsNumeric(V_26.Text) = False Then
            V_26.Text = 0
            If fcs = False Then
                fcs = True
                kcs = V_26
            End If
        Else
            V_26.Text = CStr(String.Format("{0:###,###,###,##0}", Decimal.Parse(V_26.Text)))

        End If
        V_27.Text = StrConv(V_27.Text, VbStrConv.Narrow)
        If IsNumeric(V_27.Text) = False Then
            V_27.Text = 0
            If fcs = False Then
                fcs = True
                kcs = V_27
            End If
        Else
            V_27.Text = CStr(String.Format("{0:###,###,###,##0}", Decimal.Parse(V_27.Text)))

        End If
        V_28.Text = StrConv(V_28.Text, VbStrConv.Narrow)
        If IsNumeric(V_28.Text) = False Then
            V_28.Text = 0
            If fcs = False Then
                fcs = True
                kcs = V_28
            End If
        Else
            V_28.Text = CStr(String.Format("{0:###,###,###,##0}", Decimal.Parse(V_28.Text)))

        End If
        V_34.Text = StrConv(V_34.Text, VbStrConv.Narrow)
        If IsNumeric(V_34.Text) = False Then
            V_34.Text = 0
            If fcs = False Then
                fcs = True
                kcs = V_34
            End If
        Else
            V_34.Text = CStr(String.Format("{0:###,###,###,##0}", Decimal.Parse(V_34.Text)))

        End If
        V_36.Text = StrConv(V_36.Text, VbStrConv.Narrow)
        If IsNumeric(V_36.Text) = False Then
            V_36.Text = 0
            If fcs = False Then
                fcs = True
                kcs = V_36
            End If
        Else
            V_36.Text = CStr(String.Format("{0:###,###,###,##0}", Decimal.Parse(V_36.Text)))

        End If
        V_37.Text = StrConv(V_37.Text, VbStrConv.Narrow)
        If IsNumeric(V_37.Text) = False Then
            V_37.Text = 0
            If fcs = False Then
                fcs = True
                kcs = V_37
            End If
        Else
            V_37.Text = CStr(String.Format("{0:###,###,###,##0}", Decimal.Parse(V_37.Text)))

        End If
        V_38.Text = StrConv(V_38.Text, VbStrConv.Narrow)
        If IsNumeric(V_38.Text) = False Then
            V_38.Text = 0
            If fcs = False Then
                fcs = True
                kcs = V_38
            End If
        Else
            V_38.Text = CStr(String.Format("{0:###,###,###,##0}", Decimal.Parse(V_38.Text)))

        End If
        V_39.Text = StrConv(V_39.Text, VbStrConv.Narrow)
        If IsNumeric(V_39.Text) = False Then
            V_39.Text = 0
            If fcs = False Then
                fcs = True
                kcs = V_39
            End If
        Else
            V_39.Text = CStr(String.Format("{0:###,###,###,##0}", Decimal.Parse(V_39.Text)))

        End If
        V_45.Text = StrConv(V_45.Text, VbStrConv.Narrow)
        If IsNumeric(V_45.Text) = False Then
            V_45.Text = 0
            If fcs = False Then
                fcs = True
                kcs = V_45
            End If
        Else
            V_45.Text = CStr(String.Format("{0:###,###,###,##0}", Decimal.Parse(V_45.Text)))

        End If
        V_47.Text = StrConv(V_47.Text, VbStrConv.Narrow)
        If IsNumeric(V_47.Text) = False Then
            V_47.Text = 0
            If fcs = False Then
                fcs = True
                kcs = V_47
            End If
        Else
            V_47.Text = CStr(String.Format("{0:###,###,###,##0}", Decimal.Parse(V_47.Text)))

        End If
        V_48.Text = StrConv(V_48.Text, VbStrConv.Narrow)
        If IsNumeric(V_48.Text) = False Then
            V_48.Text = 0
            If fcs = False Then
                fcs = True
                kcs = V_48
            End If
        Else
            V_48.Text = CStr(String.Format("{0:###,###,###,##0}", Decimal.Parse(V_48.Text)))

        End If
        V_49.Text = StrConv(V_49.Text, VbStrConv.Narrow)
        If IsNumeric(V_49.Text) = False Then
            V_49.Text = 0
            If fcs = False Then
                fcs = True
                kcs = V_49
            End If
        Else
            V_49.Text = CStr(String.Format("{0:###,###,###,##0}", Decimal.Parse(V_49.Text)))

        End If
        V_50.Text = StrConv(V_50.Text, VbStrConv.Narrow)
        If IsNumeric(V_50.Text) = False Then
            V_50.Text = 0
            If fcs = False Then
                fcs = True
                kcs = V_50
            End If
        Else
            V_50.Text = CStr(String.Format("{0:###,###,###,##0}", Decimal.Parse(V_50.Text)))

        End If


        ' The same steps follow for each box below. Boxes locked by ReadOnlySet are checked too
        ' and pass, since they keep the formatted text Gamen_Set gave them.
        V_61A.Text = StrConv(V_61A.Text, VbStrConv.Narrow)
        If IsNumeric(V_61A.Text) = False Then
            V_61A.Text = 0
            If fcs = False Then
                fcs = True
                kcs = V_61A
            End If
        Else
            V_61A.Text = CStr(String.Format("{0:###,###,###,##0}", Decimal.Parse(V_61A.Text)))

        End If
        V_62A.Text = StrConv(V_62A.Text, VbStrConv.Narrow)
        If IsNumeric(V_62A.Text) = False Then
            V_62A.Text = 0
            If fcs = False Then
                fcs = True
                kcs = V_62A
            End If
        Else
            V_62A.Text = CStr(String.Format("{0:###,###,###,##0}", Decimal.Parse(V_62A.Text)))

        End If
        V_63A.Text = StrConv(V_63A.Text, VbStrConv.Narrow)
        If IsNumeric(V_63A.Text) = False Then
            V_63A.Text = 0
            If fcs = False Then
                fcs = True
                kcs = V_63A
            End If
        Else
            V_63A.Text = CStr(String.Format("{0:###,###,###,##0}", Decimal.Parse(V_63A.Text)))

        End If
        V_64A.Text = StrConv(V_64A.Text, VbStrConv.Narrow)
        If IsNumeric(V_64A.Text) = False Then
            V_64A.Text = 0
            If fcs = False Then
                fcs = True
                kcs = V_64A
            End If
        Else
            V_64A.Text = CStr(String.Format("{0:###,###,###,##0}", Decimal.Parse(V_64A.Text)))

        End If
        V_65A.Text = StrConv(V_65A.Text, VbStrConv.Narrow)
        If IsNumeric(V_65A.Text) = False Then
            V_65A.Text = 0
            If fcs = False Then
                fcs = True
                kcs = V_65A
            End If
        Else
            V_65A.Text = CStr(String.Format("{0:###,###,###,##0}", Decimal.Parse(V_65A.Text)))

        End If
        V_300.Text = StrConv(V_300.Text, VbStrConv.Narrow)
        If IsNumeric(V_300.Text) = False Then
            V_300.Text = 0
            If fcs = False Then
                fcs = True
                kcs = V_300
            End If
        Else
            V_300.Text = CStr(String.Format("{0:###,###,###,##0}", Decimal.Parse(V_300.Text)))

        End If
        V_301.Text = StrConv(V_301.Text, VbStrConv.Narrow)
        If IsNumeric(V_301.Text) = False Then
            V_301.Text = 0
            If fcs = False Then
                fcs = True
                kcs = V_301
            End If
        Else
            V_301.Text = CStr(String.Format("{0:###,###,###,##0}", Decimal.Parse(V_301.Text)))

        End If
        V_302.Text = StrConv(V_302.Text, VbStrConv.Narrow)
        If IsNumeric(V_302.Text) = False Then
            V_302.Text = 0
            If fcs = False Then
                fcs = True
                kcs = V_302
            End If
        Else
            V_302.Text = CStr(String.Format("{0:###,###,###,##0}", Decimal.Parse(V_302.Text)))

        End If
        V_303.Text = StrConv(V_303.Text, VbStrConv.Narrow)
        If IsNumeric(V_303.Text) = False Then
            V_303.Text = 0
            If fcs = False Then
                fcs = True
                kcs = V_303
            End If
        Else
            V_303.Text = CStr(String.Format("{0:###,###,###,##0}", Decimal.Parse(V_303.Text)))

        End If
        V_305.Text = StrConv(V_305.Text, VbStrConv.Narrow)
        If IsNumeric(V_305.Text) = False Then
            V_305.Text = 0
            If fcs = False Then
                fcs = True
                kcs = V_305
            End If
        Else
            V_305.Text = CStr(String.Format("{0:###,###,###,##0}", Decimal.Parse(V_305.Text)))

        End If

        V_56.Text = StrConv(V_56.Text, VbStrConv.Narrow)
        If IsNumeric(V_56.Text) = False Then
            V_56.Text = 0
            If fcs = False Then
                fcs = True
                kcs = V_56
            End If
        Else
            V_56.Text = CStr(String.Format("{0:###,###,###,##0}", Decimal.Parse(V_56.Text)))

        End If
        V_58.Text = StrConv(V_58.Text, VbStrConv.Narrow)
        If IsNumeric(V_58.Text) = False Then
            V_58.Text = 0
            If fcs = False Then
                fcs = True
                kcs = V_58
            End If
        Else
            V_58.Text = CStr(String.Format("{0:###,###,###,##0}", Decimal.Parse(V_58.Text)))

        End If
        V_59.Text = StrConv(V_59.Text, VbStrConv.Narrow)
        If IsNumeric(V_59.Text) = False Then
            V_59.Text = 0
            If fcs = False Then
                fcs = True
                kcs = V_59
            End If
        Else
            V_59.Text = CStr(String.Format("{0:###,###,###,##0}", Decimal.Parse(V_59.Text)))

        End If
        V_60.Text = StrConv(V_60.Text, VbStrConv.Narrow)
        If IsNumeric(V_60.Text) = False Then
            V_60.Text = 0
            If fcs = False Then
                fcs = True
                kcs = V_60
            End If
        Else
            V_60.Text = CStr(String.Format("{0:###,###,###,##0}", Decimal.Parse(V_60.Text)))

        End If
        V_61.Text = StrConv(V_61.Text, VbStrConv.Narrow)
        If IsNumeric(V_61.Text) = False Then
            V_61.Text = 0
            If fcs = False Then
                fcs = True
                kcs = V_61
            End If
        Else
            V_61.Text = CStr(String.Format("{0:###,###,###,##0}", Decimal.Parse(V_61.Text)))

        End If
        V_67.Text = StrConv(V_67.Text, VbStrConv.Narrow)
        If IsNumeric(V_67.Text) = False Then
            V_67.Text = 0
            If fcs = False Then
                fcs = True
                kcs = V_67
            End If
        Else
            V_67.Text = CStr(String.Format("{0:###,###,###,##0}", Decimal.Parse(V_67.Text)))

        End If
        V_69.Text = StrConv(V_69.Text, VbStrConv.Narrow)
        If IsNumeric(V_69.Text) = False Then
            V_69.Text = 0
            If fcs = False Then
                fcs = True
                kcs = V_69
            End If
        Else
            V_69.Text = CStr(String.Format("{0:###,###,###,##0}", Decimal.Parse(V_69.Text)))

        End If
        V_70.Text = StrConv(V_70.Text, VbStrConv.Narrow)
        If IsNumeric(V_70.Text) = False Then
            V_70.Text = 0
            If fcs = False Then
                fcs = True
                kcs = V_70
            End If
        Else
            V_70.Text = CStr(String.Format("{0:###,###,###,##0}", Decimal.Parse(V_70.Text)))

        End If
        V_71.Text = StrConv(V_71.Text, VbStrConv.Narrow)
        If IsNumeric(V_71.Text) = False Then
            V_71.Text = 0
            If fcs = False Then
                fcs = True
                kcs = V_71
            End If
        Else
            V_71.Text = CStr(String.Format("{0:###,###,###,##0}", Decimal.Parse(V_71.Text)))

        End If
        V_72.Text = StrConv(V_72.Text, VbStrConv.Narrow)
        If IsNumeric(V_72.Text) = False Then
            V_72.Text = 0
            If fcs = False Then
                fcs = True
                kcs = V_72
            End If
        Else
            V_72.Text = CStr(String.Format("{0:###,###,###,##0}", Decimal.Parse(V_72.Text)))

        End If

        V_89.Text = StrConv(V_89.Text, VbStrConv.Narrow)
        If IsNumeric(V_89.Text) = False Then
            V_89.Text = 0
            If fcs = False Then
                fcs = True
                kcs = V_89
            End If
        Else
            V_89.Text = CStr(String.Format("{0:###,###,###,##0}", Decimal.Parse(V_89.Text)))

        End If
        V_91.Text = StrConv(V_91.Text, VbStrConv.Narrow)
        If IsNumeric(V_91.Text) = False Then
            V_91.Text = 0
            If fcs = False Then
                fcs = True
                kcs = V_91
            End If
        Else
            V_91.Text = CStr(String.Format("{0:###,###,###,##0}", Decimal.Parse(V_91.Text)))

        End If
        V_92.Text = StrConv(V_92.Text, VbStrConv.Narrow)
        If IsNumeric(V_92.Text) = False Then
            V_92.Text = 0
            If fcs = False Then
                fcs = True
                kcs = V_92
            End If
        Else
            V_92.Text = CStr(String.Format("{0:###,###,###,##0}", Decimal.Parse(V_92.Text)))

        End If
        V_93.Text = StrConv(V_93.Text, VbStrConv.Narrow)
        If IsNumeric(V_93.Text) = False Then
            V_93.Text = 0
            If fcs = False Then
                fcs = True
                kcs = V_93
            End If
        Else
            V_93.Text = CStr(String.Format("{0:###,###,###,##0}", Decimal.Parse(V_93.Text)))

        End If
        V_94.Text = StrConv(V_94.Text, VbStrConv.Narrow)
        If IsNumeric(V_94.Text) = False Then
            V_94.Text = 0
            If fcs = False Then
                fcs = True
                kcs = V_94
            End If
        Else
            V_94.Text = CStr(String.Format("{0:###,###,###,##0}", Decimal.Parse(V_94.Text)))

        End If

        'テキストフォーマット
        V_901.Text = cm.StrCut(V_901.Text, V_901.MaxLength)            '他_2015/09/30
        ' Each text and its box's MaxLength are passed to cm.StrCut, and the result replaces the
        ' text before the update quotes it.
        V_902.Text = cm.StrCut(V_902.Text, V_902.MaxLength)            '他_2015/09/30
        V_903.Text = cm.StrCut(V_903.Text, V_903.MaxLength)            '他_2015/09/30

        Gamen_Check = True
        ' The save goes ahead only when no box was reset.
        If fcs = True Then
            JMsgBox("データチェック", "入力内容を確認して下さい。")
            ' Only the first invalid box gets focus, and the message is the same whichever boxes
            ' failed.
            kcs.Focus()
            Return False
        End If
        Return True
    End Function
    '******************************************************************************
    '　処理概要：　UPDATE文字列を返す（テーブル項目特定条件設定)
    '　　　　　　　
    '　引数　　　：　なし
    '　戻り値　　：　UPDATE文字列
    '******************************************************************************
    Private Function Sql_Update_Set_01() As String

        ' Writes the screen back as one UPDATE with the same key conditions as Sql_Select_Set,
        ' plus a condition that UPDCHK still equals gupdchk(1). Its SET list stores gupdchk(0) as
        ' the new stamp, so Data_Update must fill gupdchk(0) before calling this.
        Sql_Update_Set_01 = "UPDATE 別表V SET "

        ' 診療月.Text holds the two-digit month set by Gamen_Set, so 04 is stored as 4.
        Sql_Update_Set_01 &= " V_900 =  " & Decimal.Parse(診療月.Text).ToString()
        'ﾃｷｽﾄﾎﾞｯｸｽ
        Sql_Update_Set_01 &= ",V_1 =  " & Decimal.Parse(V_1.Text).ToString()
        ' Decimal.Parse accepts the group separators that Gamen_Check or Gamen_Set added, and
        ' ToString writes the plain number, so 1,234 enters the SQL as 1234. Text that does not
        ' parse throws, and the save stops inside the transaction.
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


        Sql_Update_Set_01 &= ",V_61A =  " & Decimal.Parse(V_61A.Text).ToString()
        Sql_Update_Set_01 &= ",V_62A =  " & Decimal.Parse(V_62A.Text).ToString()
        Sql_Update_Set_01 &= ",V_63A =  " & Decimal.Parse(V_63A.Text).ToString()
        Sql_Update_Set_01 &= ",V_64A =  " & Decimal.Parse(V_64A.Text).ToString()
        Sql_Update_Set_01 &= ",V_65A =  " & Decimal.Parse(V_65A.Text).ToString()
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


        ' The display-only boxes are written back as well, from the text Gamen_Set placed in them.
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
        Sql_Update_Set_01 &= ",V_91A =  " & Decimal.Parse(V_91A.Text).ToString()
        Sql_Update_Set_01 &= ",V_92A =  " & Decimal.Parse(V_92A.Text).ToString()
        Sql_Update_Set_01 &= ",V_93A =  " & Decimal.Parse(V_93A.Text).ToString()
        Sql_Update_Set_01 &= ",V_94A =  " & Decimal.Parse(V_94A.Text).ToString()
        Sql_Update_Set_01 &= ",V_96A =  " & Decimal.Parse(V_96A.Text).ToString()
        'テキストエリア                  '他_2015/09/30
        Sql_Update_Set_01 &= ",V_901 = '" & cm.SanitizeSQL(V_901.Text) & "'"       '他_2015/09/30
        ' Text values pass through cm.SanitizeSQL and are wrapped in single quotes, unlike the
        ' numbers above.
        Sql_Update_Set_01 &= ",V_902 = '" & cm.SanitizeSQL(V_902.Text) & "'"       '他_2015/09/30
        Sql_Update_Set_01 &= ",V_903 = '" & cm.SanitizeSQL(V_903.Text) & "'"       '他_2015/09/30


        '更新情報チェック
        Sql_Update_Set_01 &= ",UPDCHK = '" & gupdchk(0) & "'"
        'キー項目の設定
        Sql_Update_Set_01 &= "  where  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " = TCD and  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " = HCD and   '" & gﾈﾝｹﾞﾂ & "' = TUKI  and   '" & gﾈﾝﾄﾞ & "' = NENDO  and  区分 =  " & gikbn1 & " And DIV = " & gdiv
        '更新出来るのは、自分が読み込んだ時点の情報とDBが同じ場合
        Sql_Update_Set_01 &= " AND UPDCHK = '" & gupdchk(1) & "';"

    End Function

    '******************************************************************************
    '　処理概要：　登録ボタン選択時処理
    '******************************************************************************
    Protected Sub 登録ボタン_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 登録ボタン.Click
        Dim cn As OdbcDbIf = New OdbcDbIf
        ' Nine slots, matching gupdchk, used to put the stamps back if any step fails.
        Dim tmp_updchk(8) As String                       'パラメータ更新チェック（排他制御）

        '関数名取得
        Dim strApname As String = System.Reflection.MethodBase.GetCurrentMethod().Name

        ' Nothing reaches the database when validation fails; Gamen_Check has already shown the
        ' message and set focus.
        If Gamen_Check() = False Then
            Exit Sub
        End If
        ' Snapshot taken before Data_Update and Data_Set(cn) overwrite gupdchk and the session.
        Array.Copy(gupdchk, tmp_updchk, 9)

        Try
            cn.Connect("kokuho")

            ' The update, the ClsKousing step and the re-read share this transaction, so a failure
            ' in any of them rolls back all of them.
            cn.BeginTransaction()

            ' Throws on a stamp mismatch, which jumps straight to the restore and rollback below.
            Data_Update(cn)

            ' ClsKousing receives the open connection, so its work joins the same transaction. It
            ' also gets the four key values before 別V更新21 runs with the current 区分.
            Dim obj As New ClsKousing(cn)
            obj.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
            obj.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            obj.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            obj.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ

            obj.別V更新21(gikbn1)

            ' Re-read inside the transaction so the screen and gupdchk show the row as it will be
            ' committed.
            Data_Set(cn)

            ' After the commit, clearing the back button's OnClientClick removes the
            ' leave-without-saving prompt. It also tells 戻るボタン_Click that data was saved, so that
            ' handler skips the delete.
            cn.CommitTransaction()
            戻るボタン.OnClientClick = ""

            JMsgBox("データ登録", "入力したデータを登録しました。")
            戻るボタン.Focus()
        Catch ex As Exception
            ' Put back the stamps from before the attempt. Otherwise the session would hold a
            ' stamp that was rolled back, and the next save would match no row.
            Array.Copy(tmp_updchk, gupdchk, 9)
            ' Index 0 is cleared, and index 1 again holds the stamp that is actually in the row.
            gupdchk(0) = String.Empty
            Session("UpdChk") = gupdchk

            ' Rollback comes after the session restore; the error is then logged and shown.
            cn.RollbackTransaction()
            Dim ipaddress As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim appVersion As String = Request.Browser.Browser & Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, ipaddress, appVersion, guserid, "別V画面22", strApname, ex.Source, ex.Message))
            ' The alert title is the method name and the body is the exception text, for example
            ' the concurrency message from Data_Update.
            JMsgBox(strApname, ex.Message)
        Finally
            '切断
            cn.Disconnect()

        End Try
    End Sub
    '******************************************************************************
    '　処理概要：　戻るボタン選択時処理
    '******************************************************************************
    Protected Sub 戻るボタン_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 戻るボタン.Click
        ' Collects the description written to the operation log on both branches.
        Dim Wmeisai As String = "入力処理"
        ' Set below to 20–25 according to gikbn1 and used as the DIV condition on 東単有無表; any other
        ' 区分 leaves it at 0.
        Dim tc As Integer = 0       '処理済区分 1:保存  0:未登録
        ' Names the 東単有無表 column checked before deleting. It is FLG01 when gﾈﾝｹﾞﾂ falls in April
        ' or May and its year differs from the year of gﾈﾝﾄﾞ, and FLG02 otherwise. Left reads the
        ' year from the Date's string form, which holds only when that form starts with the year.
        Dim strFLG As String = ""

        ''★ログインデータ記録
        If (gﾈﾝｹﾞﾂ.ToString("MM") = "04" Or gﾈﾝｹﾞﾂ.ToString("MM") = "05") And Left(gﾈﾝﾄﾞ, 4) <> Left(gﾈﾝｹﾞﾂ, 4) Then
            Wmeisai &= "　別表Ｖ表（前年）"
            strFLG = "FLG01"
        Else
            Wmeisai &= "　別表Ｖ表"
            strFLG = "FLG02"
        End If

        ' Values outside 0–5 add no label and leave tc at 0.
        Select Case gikbn1
            Case 0
                Wmeisai &= "（全体）"
                tc = 20
            Case 1
                Wmeisai &= "（一般分）"
                tc = 21
            Case 2
                Wmeisai &= "（70一般）"
                tc = 22
            Case 3
                Wmeisai &= "（70現役）"
                tc = 23
            Case 4
                Wmeisai &= "（未就学）"
                tc = 24
            Case 5
                Wmeisai &= "（前高齢）"
                tc = 25
        End Select

        '戻るボタン
        '別V画面22
        '選択都道府県、保険者番号、年度、メニューへの選択パラメーター表示
        If 戻るボタン.OnClientClick = "" Then
            ' An empty OnClientClick means a save succeeded during this visit. Page_Load sets the
            ' prompt on the first request, view state keeps it, and only a successful save clears
            ' it.
            Dim obj As New TanClass
            obj.TTS画(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, 0)
            ' Logged without the cancellation suffix used on the other branch.
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報", Wmeisai, "")
        Else
            Dim cn As New OdbcDbIf
            ' Deletes the 別表V row for the page's keys, with DIV fixed at 0 rather than taken from
            ' gdiv.
            Dim WSet As String = "Delete From 別表V Where NENDO ='" & gﾈﾝﾄﾞ & "' And TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = 0 And 区分 = " & gikbn1 & ";"

            ' The delete runs only when cm.Refer2 returns 0 for the chosen flag column of 東単有無表 at
            ' the same TUKI, TCD and HCD with DIV = tc.
            If cm.Refer2("東単有無表", strFLG, "TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & tc, "") = 0 Then
                Try
                    cn.Connect("kokuho")
                    ' Runs outside any transaction. Errors are not caught here, but the Finally
                    ' still disconnects and disposes the connection.
                    cn.ExecuteSql5(WSet, -1)
                Finally
                    cn.Disconnect()
                    cn.Dispose()
                End Try
            End If
            ' The cancellation is logged whether or not the delete ran.
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報", Wmeisai & "（キャンセル）", "")
        End If

        ' Both branches end in this redirect, which ends the response.
        If gmenu = "" Then
            Response.Redirect("TGMENU.aspx")
        Else
            Response.Redirect(gmenu)
        End If

    End Sub

    '******************************************************************************
    '　処理概要：　別ウィンドウ表示処理
    '　引数　　　：　pName:表示する画面名    pTitle:別ウィンドウのタイトル
    '******************************************************************************
    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")  '呼び出す画面名を引数に設定
        Dim rnd As System.Random
        Dim flagKey As Integer

        rnd = New System.Random()
        ' Random.Next(99999) returns 0 to 99998. The value is padded into the script key so that
        ' windows opened in one response usually get distinct keys, because RegisterStartupScript
        ' ignores a repeat of the same type and key.
        flagKey = rnd.Next(99999)

        '画面表示処理
        ClientScript.RegisterStartupScript(Me.GetType, "Key" & flagKey.ToString("00000"), "<script type='text/javascript'>window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>")

    End Sub

    '******************************************************************************
    '　処理概要：　メッセージボックス表示処理
    '　引数　　　：　pMsg1:表示するメッセージ   pMsg2:表示するメッセージ
    '******************************************************************************
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)

        ' pMsg2 loses CR, LF and both quote characters so it cannot end the single-quoted
        ' JavaScript string early; pMsg1 is inserted unchanged. The block key is always Mess1, and
        ' ClientScript keeps only the first block per type and key, so each response shows only
        ' the first message registered.
        pMsg2 = pMsg2.Replace(Chr(13), "")
        pMsg2 = pMsg2.Replace(Chr(10), "")                              '2014/07/25
        pMsg2 = pMsg2.Replace("'", "")                                  '2016/06/22
        pMsg2 = pMsg2.Replace("""", "")                                 '2016/06/22

        'メッセージ表示
        ClientScript.RegisterClientScriptBlock(Me.GetType, "Mess1", "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>")

    End Sub
    '******************************************************************************
    '　処理概要：　画面項目制御
    '　引数　　　：　なし
    '******************************************************************************
    Private Sub ReadOnlySet()
        ' Years and month as strings. Four-digit year strings compare in the same order as the
        ' numbers.
        Dim strNenYear As String = gﾈﾝﾄﾞ.ToString("yyyy")                '2014/03/04
        Dim strGetuYear As String = gﾈﾝｹﾞﾂ.ToString("yyyy")              '2014/03/04
        Dim StrGetu As String = gﾈﾝｹﾞﾂ.ToString("MM")                    '2014/03/04
        Dim i5gatu As Integer = 0                                       '2014/03/04
        Dim i5gatu_wareki As Integer = 0                                '2014/03/04
        '*************************ADD　2014/03/04****************************
        If StrGetu = "05" And strNenYear = strGetuYear Then
            ' May in the same year as gﾈﾝﾄﾞ.
            i5gatu = 1
        Else
            i5gatu = 0
        End If
        ' May in a later year than gﾈﾝﾄﾞ, for example gﾈﾝﾄﾞ in year Y and gﾈﾝｹﾞﾂ in May of Y+1.
        ' Both flags need month 05, but the year test makes them exclusive, so at most one of the
        ' two blocks below runs.
        If StrGetu = "05" And strNenYear < strGetuYear Then
            i5gatu_wareki = 1
        Else
            i5gatu_wareki = 0
        End If
        '*************************ADD　2014/03/04****************************

        '**********条件****START***************************************************************
        '       ＊１＊具体的には、平成25年度5月が入力された時点で、4/5月には、
        '           74条該当する入院を行っていないことが分かっているから、V08～V20（一部
        '           の項目を除く）はグレーアウト。
        '       ＊２＊平成24年度以前についても同様。
        '**********条件****END*****************************************************************
        If i5gatu = 1 Then
            ' Each locked box gets the same background value and becomes read-only. ReadOnlySet
            ' only runs on the first request, and both properties are kept in view state across
            ' postbacks.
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
            V_62A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_62A.ReadOnly = True
            V_63A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_63A.ReadOnly = True
            V_64A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_64A.ReadOnly = True
            V_65A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_65A.ReadOnly = True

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
        '*************************ADD　2014/03/04****************************
        If i5gatu_wareki = 1 Then
            ' A different set from the one above, locked when the May belongs to a year after
            ' gﾈﾝﾄﾞ's year.
            V_12.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_12.ReadOnly = True
            V_23.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_23.ReadOnly = True
            V_34.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_34.ReadOnly = True
            V_45.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_45.ReadOnly = True
            V_61A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_61A.ReadOnly = True
            V_300.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_300.ReadOnly = True

            V_56.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_56.ReadOnly = True
            V_67.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_67.ReadOnly = True
            V_89.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            V_89.ReadOnly = True

        End If
        '*************************ADD　2014/03/04****************************


        '*************************ADD　2015/02/10****************************
        If gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5 Then

            ' Applies in any month, so with 区分 2, 3 or 5 these boxes are locked even when neither
            ' May rule applies. This method only ever adds locks and never removes them.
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
