' Shows and saves one 別表N row. The row is keyed by the prefecture number, insurer number,
' processing month, 区分 (gikbn1) and DIV held in the session's Param structure. On the first
' request Page_Load fills the heading labels, Data_Set runs the Sql_Select_Set query, Gamen_Set
' copies the row into the boxes, and ReadOnlySet then locks boxes by 区分. Registering runs
' Gamen_Check, then runs Data_Update, ClsKousing.別N更新21 and a re-read inside one transaction. An
' UPDCHK stamp pair in gupdchk, mirrored in Session("UpdChk"), rejects stale saves, and the back
' button either logs the exit or deletes the unsaved row.
Imports System.Data.Odbc
Imports System.Web.UI.WebControls

Namespace KLTAN13
''' <summary>
''' Instance fields are rebuilt on every request. Values that must outlive a postback therefore
''' travel through Session("Param"), Session("UpdChk") and control view state, not through these
''' fields. Page_Load has to run before any handler reads them.
''' </summary>
Public Class 別N画面22
    Inherits System.Web.UI.Page

    ' Used by Gamen_Check in place of the runtime IsNumeric. It accepts exactly the text that
    ' Decimal.Parse reads with the current culture, so every field that passes can be formatted.
    Private Shared Function IsNumeric(ByVal value As String) As Boolean
        Dim d As Decimal
        ' Decimal.TryParse(String) applies NumberStyles.Number, so it accepts surrounding blanks,
        ' a sign, a decimal point and group separators. For example "1,234" and " -5 " pass, while
        ' "" and "1e3" fail. This matters because Gamen_Set and Gamen_Check both write values back
        ' with group separators, and the next check has to accept that same text.
        Return Decimal.TryParse(value, d)
    End Function

    '### 22/12/09 MOD START
    Dim guserid As String '///SQL INJECTION DAIOU
    '### 22/12/09 MOD END
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer        '//// 都道府県番号
    ''' <summary>
    ''' Like the other g fields, this is reloaded from the session Param in Page_Load on every
    ''' request. Together with the prefecture number, month, 区分 and DIV it forms the row key written
    ''' into the SELECT, UPDATE and DELETE text.
    ''' </summary>
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer            '//// 保険者番号
    ''' <summary>
    ''' Besides being part of the key, this Date is embedded in SQL text through VB's implicit
    ''' Date-to-String conversion. It also drives the month shown in N_900 and the wareki labels.
    ''' </summary>
    Dim gﾈﾝｹﾞﾂ As Date                     '//// 処理年月
    Dim gﾈﾝﾄﾞ As Date                      '//// 年度

    ''' <summary>
    ''' The SELECT and UPDATE key on this DIV value, and it is formatted into gchkkey. The DELETE in
    ''' 戻るボタン_Click uses a literal DIV of 0 instead.
    ''' </summary>
    Dim gdiv As Integer

    ''' <summary>
    ''' Redirect target for the back button; when it is empty, TGMENU.aspx is used.
    ''' </summary>
    Dim gmenu As String
    ''' <summary>
    ''' Chooses the 区分 of the row, the number in the heading (0 is shown as 1), which boxes
    ''' ReadOnlySet locks, and the label and code picked in 戻るボタン_Click, which recognises 0 to 5.
    ''' </summary>
    Dim gikbn1 As Integer
    Dim gikbn2 As Integer
    Dim gikbn3 As Integer
    Dim gskbn1 As String
    Dim gskbn2 As String
    Dim gskbn3 As String

    ''' <summary>
    ''' Concatenation of the year of gﾈﾝﾄﾞ, the yyyyMM of gﾈﾝｹﾞﾂ, a two-digit prefecture number, a
    ''' three-digit insurer number and a two-digit DIV. For example, the parts 2020, 202006, 13, 005
    ''' and 00 join into a 17-character key.
    ''' </summary>
    Dim gchkkey As String

    ''' <summary>
    ''' Stamp pair for the optimistic update. Slot 0 holds the stamp about to be written, and slot 1
    ''' holds the UPDCHK value last read from or written to the row. Only the first two slots are
    ''' used here. The array keeps nine entries because 登録ボタン_Click copies exactly nine when saving
    ''' and restoring it.
    ''' </summary>
    Dim gupdchk As String() = {"", "", "", "", "", "", "", "", ""}

    Dim cm As New ClsCommon '///2022/11/08 SQLインジェクション

    ''' <summary>
    ''' Replaced by Session("Param") in Page_Load before any of its fields are read. The empty
    ''' initial value is never used for a query, because the missing-session case redirects first.
    ''' </summary>
    Dim pm As New ClsCommon.Param_Struct '///2022/11/08 SQLインジェクション

    ''' <summary>
    ''' Runs on every request, the first one and each postback. It reloads the key values and the
    ''' stamp array from the session every time. Only on the first request does it fill labels, load
    ''' data and set read-only states, so the postback handlers get the key from here but get the
    ''' box texts from view state.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        '### 22/12/09 MOD START
        '/////////2022/11/08 SQLインジェクション対応//////////////////////////////
        If Session("Param") Is Nothing Then
            ' Response.Redirect(String) ends the response. When the session has expired, the rest
            ' of Page_Load therefore does not run against an empty Param.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = Session("Param")
        End If
        guserid = pm.guserid
        '///////////////////////////////////////////////////////////////////////////////
        '### 22/12/09 MOD END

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

        ' Example: a fiscal year of 2020, a month of 202006, prefecture 13, insurer 5 and DIV 0
        ' give "2020" & "202006" & "13" & "005" & "00". The fixed-width formats keep every part at
        ' a constant position in the key.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")
        ' Restores the stamp pair saved by Gamen_Set, Data_Update or the failure path of the
        ' register handler. Without this, a postback would start from nine empty strings, and the
        ' UPDATE's UPDCHK test would no longer compare against the stamp read when the page was
        ' shown.
        If Not Session("UpdChk") Is Nothing Then
            gupdchk = Session("UpdChk")
        End If

        ' Everything in this block runs only when the page is first shown. On postbacks, the
        ' control settings and box texts come back from view state, so Gamen_Set does not run
        ' again and the user's edits are kept.
        If Not IsPostBack Then
            '///　データ保護のため
            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"    '//// 2017/04/05 追加

            ﾈﾝﾄﾞ.Visible = False
            ﾈﾝｹﾞﾂ.Visible = False
            ' Hidden boxes still take part in saving: the month text that Gamen_Set puts into
            ' N_900 is parsed and written by the UPDATE.
            N_900.Visible = False
            TUKI.Visible = False

            '/////// 2010/01/12
            N_91A.ReadOnly = True
            ' These four boxes are displayed but cannot be edited here, and Gamen_Check skips
            ' them. Sql_Update_Set_01 still parses their text, so the formatted values Gamen_Set
            ' placed in them are written back unchanged.
            N_92A.ReadOnly = True
            N_93A.ReadOnly = True
            N_94A.ReadOnly = True
            '///////

            N_2.Attributes.Add("onfocus", "this.select();")
            ' Selecting the whole content on focus lets typing replace an amount instead of
            ' appending to it. The list covers every box Gamen_Check parses, plus N_91A–N_94A,
            ' N_901–N_903 and WK17.
            N_3.Attributes.Add("onfocus", "this.select();")
            N_4.Attributes.Add("onfocus", "this.select();")
            N_5.Attributes.Add("onfocus", "this.select();")
            N_12.Attributes.Add("onfocus", "this.select();")
            N_13.Attributes.Add("onfocus", "this.select();")
            N_14.Attributes.Add("onfocus", "this.select();")
            N_15.Attributes.Add("onfocus", "this.select();")
            '#####
            N_22.Attributes.Add("onfocus", "this.select();")
            N_23.Attributes.Add("onfocus", "this.select();")
            N_24.Attributes.Add("onfocus", "this.select();")
            N_25.Attributes.Add("onfocus", "this.select();")
            '#####
            N_32.Attributes.Add("onfocus", "this.select();")
            N_33.Attributes.Add("onfocus", "this.select();")
            N_34.Attributes.Add("onfocus", "this.select();")
            N_35.Attributes.Add("onfocus", "this.select();")
            '#####
            N_42.Attributes.Add("onfocus", "this.select();")
            N_43.Attributes.Add("onfocus", "this.select();")
            N_44.Attributes.Add("onfocus", "this.select();")
            N_45.Attributes.Add("onfocus", "this.select();")

            '//////2010/01/25　追加
            '#####
            N_61A.Attributes.Add("onfocus", "this.select();")
            N_62A.Attributes.Add("onfocus", "this.select();")
            N_63A.Attributes.Add("onfocus", "this.select();")
            N_64A.Attributes.Add("onfocus", "this.select();")
            '//////

            '#####
            N_102.Attributes.Add("onfocus", "this.select();")
            N_103.Attributes.Add("onfocus", "this.select();")
            N_104.Attributes.Add("onfocus", "this.select();")
            N_105.Attributes.Add("onfocus", "this.select();")
            '#####
            N_52.Attributes.Add("onfocus", "this.select();")
            N_53.Attributes.Add("onfocus", "this.select();")
            N_54.Attributes.Add("onfocus", "this.select();")
            N_55.Attributes.Add("onfocus", "this.select();")
            '### 20/10/20 ADD START
            '#####
            N_62.Attributes.Add("onfocus", "this.select();")
            N_63.Attributes.Add("onfocus", "this.select();")
            N_64.Attributes.Add("onfocus", "this.select();")
            N_65.Attributes.Add("onfocus", "this.select();")
            '### 20/10/20 ADD END

            N_41A.Attributes.Add("onfocus", "this.select();")
            N_42A.Attributes.Add("onfocus", "this.select();")
            N_43A.Attributes.Add("onfocus", "this.select();")
            N_44A.Attributes.Add("onfocus", "this.select();")

            N_45A.Attributes.Add("onfocus", "this.select();")
            N_46A.Attributes.Add("onfocus", "this.select();")
            N_47A.Attributes.Add("onfocus", "this.select();")
            N_48A.Attributes.Add("onfocus", "this.select();")

            '#####
            N_82.Attributes.Add("onfocus", "this.select();")
            N_83.Attributes.Add("onfocus", "this.select();")
            N_84.Attributes.Add("onfocus", "this.select();")
            N_85.Attributes.Add("onfocus", "this.select();")
            '#####
            N_91A.Attributes.Add("onfocus", "this.select();")
            N_92A.Attributes.Add("onfocus", "this.select();")
            N_93A.Attributes.Add("onfocus", "this.select();")
            N_94A.Attributes.Add("onfocus", "this.select();")

            N_111.Attributes.Add("onfocus", "this.select();")
            N_112.Attributes.Add("onfocus", "this.select();")
            N_113.Attributes.Add("onfocus", "this.select();")
            N_114.Attributes.Add("onfocus", "this.select();")
            N_115.Attributes.Add("onfocus", "this.select();")

            N_901.Attributes.Add("onfocus", "this.select();")
            N_902.Attributes.Add("onfocus", "this.select();")
            N_903.Attributes.Add("onfocus", "this.select();")

            WK17.Attributes.Add("onfocus", "this.select();")

            '///　年度月抽出
            年月.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度　：　" & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & gﾈﾝｹﾞﾂ.ToString("M月")
            '///　見出し設定

            見出し.Text = " 給付別表Ｎ表（" & IIf(gikbn1 = 0, "1", gikbn1) & "）"

            区分名.Text = cm.区分名表示1(gikbn1)

            '/// 都道府県
            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")

            ' TCD.Text is the two-digit form of the prefecture number, so 5 becomes "05". It is
            ' placed unquoted in the condition, so TCD is compared as a number.
            TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")

            '/// 保険者
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")

            ' Same pattern for the insurer: 7 becomes "007". HNM.Text is passed to cm.Log_Put by
            ' the back button on a later postback, so it relies on this first-request value
            ' surviving in view state.
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text & " And HCD = " & HCD.Text, "")

            ' Data_Set fills the boxes before ReadOnlySet locks some of them. Both run before the
            ' focus scan below, so the scan can skip boxes that have just become read-only.
            Call Data_Set()

            Call ReadOnlySet()

            'フォーカスを設定
            Dim ctl As Object
            ' The scan looks only two levels deep: the page's direct children and their direct
            ' children. The type test compares the exact type name, so controls derived from
            ' TextBox do not match, and the late-bound Object access needs Option Strict Off. Exit
            ' For stops scanning the current container after its first editable box.
            For Each ctl In Page.Controls
                Dim ctl1 As Object
                For Each ctl1 In ctl.Controls
                    If ctl1.GetType().ToString() = "System.Web.UI.WebControls.TextBox" _
                       AndAlso (ctl1.Visible = True And ctl1.ReadOnly = False) Then
                        ctl1.Focus()
                        Exit For
                    End If
                Next
            Next

        End If

    End Sub


    '/////////////////////////////////////////////////////////////////////////////////
    'プロシージャ概要：データセット
    'プロシージャインデックス：Data_Set
    'プロシージャ説明：データ読込
    '/////////////////////////////////////////////////////////////////////////////////
    Private Function Data_Set() As Boolean
        ' Standalone version used on the first request. It opens and closes its own connection,
        ' shows any error with JMsgBox instead of rethrowing, and returns False in that case. When
        ' the query returns no row it still returns True, leaving the boxes and gupdchk as they
        ' were.
        Dim dr As OdbcDataReader = Nothing
        '### 22/12/09 MOD START
        Dim sql As String = ""
        '### 22/12/09 MOD END
        Dim db As New OdbcDbIf

        Data_Set = False

        ' The SQL text is built before the Try, so an exception while building it is not caught by
        ' this method's handler.
        sql = Sql_Select_Set()

        Try
            db.Connect("kokuho")

            'データ読込
            dr = db.ExecuteSql2(sql, -1)

            ' Only the first row is read; any further rows the WHERE clause matches are ignored.
            If dr.HasRows = True Then
                dr.Read()
                Call Gamen_Set(dr)
            End If

            Data_Set = True

        Catch ex As Exception
            ' The user sees an alert and the method returns False. Page_Load ignores that result,
            ' so the page still renders with whatever was filled before the failure.
            JMsgBox("Data_Set", ex.Message)
        Finally
            ' Runs on both the success and the error path, so the connection opened above is
            ' released either way. dr is still Nothing when ExecuteSql2 itself failed, which is
            ' why it is checked before Dispose.
            db.Disconnect()
            If Not dr Is Nothing Then
                dr.Dispose()
            End If
        End Try
    End Function

    '/////////////////////////////////////////////////////////////////////////////////
    'プロシージャ概要：データセット
    'プロシージャインデックス：Data_Set
    'プロシージャ説明：データ読込
    '/////////////////////////////////////////////////////////////////////////////////
    Private Function Data_Set(ByVal db As OdbcDbIf) As Boolean
        ' Overload used by 登録ボタン_Click after the UPDATE. It runs on the caller's connection and
        ' leaves connecting, committing and disconnecting to the caller. It logs and rethrows, so
        ' a failed re-read rolls back the whole registration. On success, Gamen_Set refreshes both
        ' the boxes and gupdchk(1) from the row just written.
        Dim dr As OdbcDataReader = Nothing
        '### 22/12/09 MOD START
        Dim sql As String = ""
        '### 22/12/09 MOD END

        Data_Set = False

        '/////////2022/11/08 SQLインジェクション対応//////////////////////////////
        Dim method As String = System.Reflection.MethodBase.GetCurrentMethod().Name

        sql = Sql_Select_Set()

        Try

            'データ読込
            dr = db.ExecuteSql2(sql, -1)

            If dr.HasRows = True Then
                dr.Read()
                Call Gamen_Set(dr)
            End If

            ' The reader is closed here, so no open reader remains on the caller's connection when
            ' the caller goes on to commit.
            dr.Dispose()

            Data_Set = True

        Catch ex As Exception
            ' Disposed here as well, because the Dispose on the success path is skipped when an
            ' exception is raised earlier.
            If dr IsNot Nothing Then dr.Dispose()
            '///////////////////////////////2022/11/08 SQLインジェクション対応/////////////////////////////////////
            Dim ip As String = System.Web.HttpContext.Current.Request.UserHostAddress '///ipアドレス取得
            Dim browser As String = Request.Browser.Browser & Request.Browser.Version '///ブラウザ取得
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, ip, browser, guserid, "別N画面22", method, ex.Source, ex.Message)) '///ログを保存
            '////////////////////////////////////////////////////////////////////////////////////////////////////////////
            Throw ex
        End Try
    End Function

    '/////////////////////////////////////////////////////////////////////////////////
    'プロシージャ概要：データ更新
    'プロシージャインデックス：Data_Update
    'プロシージャ説明：データ追加更新
    '/////////////////////////////////////////////////////////////////////////////////
    Private Function Data_Update(ByVal db As OdbcDbIf) As Boolean
        '### 22/12/09 MOD START
        Dim sql As String = ""
        '### 22/12/09 MOD END

        Data_Update = False

        '/////////2022/11/08 SQLインジェクション対応//////////////////////////////
        Dim method As String = System.Reflection.MethodBase.GetCurrentMethod().Name

        ' Builds the new stamp from the current time: the 19-character "yyyy/MM/dd HH:mm:ss" text
        ' followed by the milliseconds without padding, then cut to 20 characters. Only the first
        ' millisecond digit survives, so 345 adds "3", 7 adds "7" and 0 adds "0". At least one
        ' digit is always appended, so the Substring never runs short.
        Dim nowdatetime As DateTime = DateTime.Now
        gupdchk(0) = nowdatetime.ToString("yyyy/MM/dd HH:mm:ss") & nowdatetime.Millisecond
        gupdchk(0) = gupdchk(0).Substring(0, 20)

        Try
            sql = Sql_Update_Set_01()

            ' A result of 0 is treated as "no row matched". Because the WHERE clause includes
            ' UPDCHK = gupdchk(1), that covers both a missing row and a stamp that another save
            ' changed after this page read the row. The exception makes the caller roll back.
            If db.ExecuteSql5(sql, -1) = 0 Then
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            End If

            ' After a successful write, the stamp just stored becomes the expected stamp for the
            ' next save, and it is kept in the session so the next postback sees it. The caller's
            ' later Data_Set(db) sets the same slot again from the re-read row.
            gupdchk(1) = gupdchk(0)
            Session("UpdChk") = gupdchk

            Data_Update = True

        Catch ex As Exception
            '///////////////////////////////2022/11/08 SQLインジェクション対応/////////////////////////////////////
            Dim ip As String = System.Web.HttpContext.Current.Request.UserHostAddress '///ipアドレス取得
            Dim browser As String = Request.Browser.Browser & Request.Browser.Version '///ブラウザ取得
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, ip, browser, guserid, "別N画面22", method, ex.Source, ex.Message)) '///ログを保存
            '////////////////////////////////////////////////////////////////////////////////////////////////////////////
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Every column is aliased with a tb1_ prefix, and Gamen_Set reads columns only by those
    ''' aliases. The order of columns here therefore does not matter. However, any column Gamen_Set
    ''' reads must appear here, or the reader lookup fails with an exception.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        '### 22/12/09 MOD START
        Dim strSQL As String = ""
        '### 22/12/09 MOD END

        strSQL = "select "
        strSQL = strSQL & " tb1.NENDO as tb1_NENDO"             '//// 年度
        strSQL = strSQL & ",tb1.区分 as tb1_区分"               '//// 区分
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"                 '//// 都道府県コード
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"                 '//// 保険者コード
        strSQL = strSQL & ",tb1.N_3 as tb1_N_3"                 '//// N_3
        strSQL = strSQL & ",tb1.N_4 as tb1_N_4"                 '//// N_4
        strSQL = strSQL & ",tb1.N_5 as tb1_N_5"                 '//// N_5
        strSQL = strSQL & ",tb1.N_12 as tb1_N_12"               '//// N_12
        strSQL = strSQL & ",tb1.N_14 as tb1_N_14"                 '//// N_14
        strSQL = strSQL & ",tb1.N_15 as tb1_N_15"                 '//// N_15
        '#####
        strSQL = strSQL & ",tb1.N_22 as tb1_N_22"               '//// N_22
        strSQL = strSQL & ",tb1.N_23 as tb1_N_23"                 '//// N_23
        strSQL = strSQL & ",tb1.N_25 as tb1_N_25"                 '//// N_25
        '#####
        strSQL = strSQL & ",tb1.N_32 as tb1_N_32"               '//// N_32
        strSQL = strSQL & ",tb1.N_33 as tb1_N_33"                 '//// N_33
        strSQL = strSQL & ",tb1.N_34 as tb1_N_34"                 '//// N_34
        '#####
        strSQL = strSQL & ",tb1.N_42 as tb1_N_42"               '//// N_42
        strSQL = strSQL & ",tb1.N_43 as tb1_N_43"                 '//// N_43
        strSQL = strSQL & ",tb1.N_44 as tb1_N_44"                 '//// N_44
        strSQL = strSQL & ",tb1.N_45 as tb1_N_45"                 '//// N_45
        '#####
        strSQL = strSQL & ",tb1.N_52 as tb1_N_52"               '//// N_52
        strSQL = strSQL & ",tb1.N_53 as tb1_N_53"                 '//// N_53
        strSQL = strSQL & ",tb1.N_54 as tb1_N_54"                 '//// N_54
        strSQL = strSQL & ",tb1.N_55 as tb1_N_55"                 '//// N_55

        '//////2022/11/22
        strSQL = strSQL & ",tb1.N_63 as tb1_N_63"                 '//// N_63
        '//////

        strSQL = strSQL & ",tb1.N_64 as tb1_N_64"                 '//// N_64
        strSQL = strSQL & ",tb1.N_65 as tb1_N_65"                 '//// N_65
        strSQL = strSQL & ",tb1.N_41A as tb1_N_41A"             '//// N_41A
        strSQL = strSQL & ",tb1.N_43A as tb1_N_43A"            '//// N_43A
        strSQL = strSQL & ",tb1.N_44A as tb1_N_44A"            '//// N_44A
        strSQL = strSQL & ",tb1.N_82 as tb1_N_82"               '//// N_82
        strSQL = strSQL & ",tb1.N_83 as tb1_N_83"                 '//// N_83
        strSQL = strSQL & ",tb1.N_85 as tb1_N_85"                 '//// N_85

        strSQL = strSQL & ",tb1.N_13 as tb1_N_13"               '//// N_13
        strSQL = strSQL & ",tb1.N_24 as tb1_N_24"               '//// N_24
        strSQL = strSQL & ",tb1.N_35 as tb1_N_35"               '//// N_35
        strSQL = strSQL & ",tb1.N_62 as tb1_N_62"               '//// N_62
        strSQL = strSQL & ",tb1.N_42A as tb1_N_42A"               '//// N_42A
        strSQL = strSQL & ",tb1.N_84 as tb1_N_84"               '//// N_84

        strSQL = strSQL & ",tb1.N_2 as tb1_N_2"               '//// N_2
        strSQL = strSQL & ",tb1.N_102 as tb1_N_102"               '//// N_102
        strSQL = strSQL & ",tb1.N_103 as tb1_N_103"               '//// N_103
        strSQL = strSQL & ",tb1.N_104 as tb1_N_104"               '//// N_104
        strSQL = strSQL & ",tb1.N_105 as tb1_N_105"               '//// N_105

        strSQL = strSQL & ",tb1.N_111 as tb1_N_111"               '//// N_111
        strSQL = strSQL & ",tb1.N_112 as tb1_N_112"               '//// N_112
        strSQL = strSQL & ",tb1.N_113 as tb1_N_113"               '//// N_113
        strSQL = strSQL & ",tb1.N_114 as tb1_N_114"               '//// N_114
        strSQL = strSQL & ",tb1.N_115 as tb1_N_115"               '//// N_115

        strSQL = strSQL & ",tb1.N_901 as tb1_N_901"               '//// N_901
        strSQL = strSQL & ",tb1.N_902 as tb1_N_902"               '//// N_902
        strSQL = strSQL & ",tb1.N_903 as tb1_N_903"               '//// N_903

        '//////2022/11/22
        strSQL = strSQL & ",tb1.N_45A as tb1_N_45A"               '//// N_45A
        strSQL = strSQL & ",tb1.N_46A as tb1_N_46A"               '//// N_46A
        strSQL = strSQL & ",tb1.N_47A as tb1_N_47A"               '//// N_47A
        strSQL = strSQL & ",tb1.N_48A as tb1_N_48A"               '//// N_48A
        '//////

        strSQL = strSQL & ",tb1.N_61A as tb1_N_61A"               '//// N_61A
        strSQL = strSQL & ",tb1.N_62A as tb1_N_62A"               '//// N_62A
        strSQL = strSQL & ",tb1.N_63A as tb1_N_63A"               '//// N_63A
        strSQL = strSQL & ",tb1.N_64A as tb1_N_64A"               '//// N_64A

        strSQL = strSQL & ",tb1.N_900 as tb1_N_900"               '/////// N_900

        '//////2022/11/08
        strSQL = strSQL & ",tb1.N_91A as tb1_N_91A"             '//// N_91A
        strSQL = strSQL & ",tb1.N_92A as tb1_N_92A"             '//// N_92A
        strSQL = strSQL & ",tb1.N_93A as tb1_N_93A"             '//// N_93A
        strSQL = strSQL & ",tb1.N_94A as tb1_N_94A"             '//// N_94A
        '//////

        strSQL = strSQL & ",tb1.UPDCHK as tb1_UPDCHK"           '//// updchk
        strSQL = strSQL & " from 別表N as tb1"
        ' Key values are written straight into the text. The two numbers go through
        ' Integer.ToString with no padding, gﾈﾝｹﾞﾂ is quoted, and gikbn1 and gdiv are converted
        ' implicitly. For example, insurer 5 appears as "5 = tb1.HCD", not "005".
        ' Sql_Update_Set_01 builds the same key, and the two must stay aligned so the row
        ' displayed is the row updated.
        strSQL = strSQL & "  where " & " " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " = tb1.TCD" & " and " & " " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " = tb1.HCD" & " and  " & " '" & gﾈﾝｹﾞﾂ & "' = tb1.TUKI " & " and  tb1.区分 = " & " " & gikbn1 & " And tb1.DIV = " & gdiv
        strSQL = strSQL & ";"

        Return strSQL
    End Function

    ''' <summary>
    ''' Copies one reader row into the page and records its UPDCHK as the stamp the next save must
    ''' match. A missing alias or a failed conversion raises an exception to the Data_Set overload
    ''' that called it.
    ''' </summary>
    Private Function Gamen_Set(ByVal Rd As OdbcDataReader) As Boolean
        ' N_900 holds the month two or three months before gﾈﾝｹﾞﾂ, depending on the cutoff
        ' comparison, which is done through implicit string-to-Date conversion. Characters 5–6 of
        ' the Date's default text are taken, which in a "yyyy/MM/dd" culture is the zero-padded
        ' month. For example, June after the cutoff gives "03", and January gives "10", with the
        ' year change dropped.
        N_900.Text = IIf(gﾈﾝｹﾞﾂ < "2002/06/01", DateAdd("M", -2, gﾈﾝｹﾞﾂ), DateAdd("M", -3, gﾈﾝｹﾞﾂ)).ToString.Substring(5, 2)        '/////// N_900

        ' Each amount shows with group separators and no fractional digits, so 1234567 becomes
        ' "1,234,567". 0 becomes "0" because of the final 0 placeholder, and a NULL column also
        ' shows "0". Gamen_Check and Sql_Update_Set_01 later parse this text back, so the
        ' separators must be ones Decimal.Parse accepts in the same culture.
        N_2.Text = IIf(Not IsDBNull(Rd("tb1_N_2")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_2")), "0")          '/////// N_2
        N_3.Text = IIf(Not IsDBNull(Rd("tb1_N_3")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_3")), "0")          '/////// N_3
        N_4.Text = IIf(Not IsDBNull(Rd("tb1_N_4")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_4")), "0")          '/////// N_4
        N_5.Text = IIf(Not IsDBNull(Rd("tb1_N_5")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_5")), "0")          '/////// N_5

        N_12.Text = IIf(Not IsDBNull(Rd("tb1_N_12")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_12")), "0")          '/////// N_12
        N_13.Text = IIf(Not IsDBNull(Rd("tb1_N_13")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_13")), "0")          '/////// N_13
        N_14.Text = IIf(Not IsDBNull(Rd("tb1_N_14")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_14")), "0")          '/////// N_14
        N_15.Text = IIf(Not IsDBNull(Rd("tb1_N_15")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_15")), "0")          '/////// N_15
        '#####
        N_22.Text = IIf(Not IsDBNull(Rd("tb1_N_22")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_22")), "0")          '/////// N_22
        N_23.Text = IIf(Not IsDBNull(Rd("tb1_N_23")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_23")), "0")          '/////// N_23
        N_24.Text = IIf(Not IsDBNull(Rd("tb1_N_24")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_24")), "0")          '/////// N_24
        N_25.Text = IIf(Not IsDBNull(Rd("tb1_N_25")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_25")), "0")          '/////// N_25
        '#####
        N_32.Text = IIf(Not IsDBNull(Rd("tb1_N_32")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_32")), "0")          '/////// N_32
        N_33.Text = IIf(Not IsDBNull(Rd("tb1_N_33")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_33")), "0")          '/////// N_33
        N_34.Text = IIf(Not IsDBNull(Rd("tb1_N_34")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_34")), "0")          '/////// N_34
        N_35.Text = IIf(Not IsDBNull(Rd("tb1_N_35")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_35")), "0")          '/////// N_35
        '#####
        N_42.Text = IIf(Not IsDBNull(Rd("tb1_N_42")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_42")), "0")          '/////// N_42
        N_43.Text = IIf(Not IsDBNull(Rd("tb1_N_43")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_43")), "0")          '/////// N_43
        N_44.Text = IIf(Not IsDBNull(Rd("tb1_N_44")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_44")), "0")          '/////// N_44
        N_45.Text = IIf(Not IsDBNull(Rd("tb1_N_45")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_45")), "0")          '/////// N_45

        '//////2010/01/25　追加
        '#####
        N_61A.Text = IIf(Not IsDBNull(Rd("tb1_N_61A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_61A")), "0")          '/////// N_61A
        N_62A.Text = IIf(Not IsDBNull(Rd("tb1_N_62A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_62A")), "0")          '/////// N_62A
        N_63A.Text = IIf(Not IsDBNull(Rd("tb1_N_63A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_63A")), "0")          '/////// N_63A
        N_64A.Text = IIf(Not IsDBNull(Rd("tb1_N_64A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_64A")), "0")          '/////// N_64A
        '//////

        '#####
        N_102.Text = IIf(Not IsDBNull(Rd("tb1_N_102")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_102")), "0")          '/////// N_102
        N_103.Text = IIf(Not IsDBNull(Rd("tb1_N_103")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_103")), "0")          '/////// N_103
        N_104.Text = IIf(Not IsDBNull(Rd("tb1_N_104")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_104")), "0")          '/////// N_104
        N_105.Text = IIf(Not IsDBNull(Rd("tb1_N_105")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_105")), "0")          '/////// N_105
        '#####
        N_52.Text = IIf(Not IsDBNull(Rd("tb1_N_52")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_52")), "0")          '/////// N_52
        N_53.Text = IIf(Not IsDBNull(Rd("tb1_N_53")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_53")), "0")          '/////// N_53
        N_54.Text = IIf(Not IsDBNull(Rd("tb1_N_54")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_54")), "0")          '/////// N_54
        N_55.Text = IIf(Not IsDBNull(Rd("tb1_N_55")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_55")), "0")          '/////// N_55

        '### 20/10/20 MOD START
        N_62.Text = IIf(Not IsDBNull(Rd("tb1_N_62")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_62")), "0")          '/////// N_62
        N_63.Text = IIf(Not IsDBNull(Rd("tb1_N_63")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_63")), "0")          '/////// N_63
        N_64.Text = IIf(Not IsDBNull(Rd("tb1_N_64")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_64")), "0")          '/////// N_64
        N_65.Text = IIf(Not IsDBNull(Rd("tb1_N_65")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_65")), "0")          '/////// N_65
        '### 20/10/20 MOD END

        N_41A.Text = IIf(Not IsDBNull(Rd("tb1_N_41A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_41A")), "0")          '/////// N_41A
        N_42A.Text = IIf(Not IsDBNull(Rd("tb1_N_42A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_42A")), "0")          '/////// N_42A
        N_43A.Text = IIf(Not IsDBNull(Rd("tb1_N_43A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_43A")), "0")          '/////// N_43A
        N_44A.Text = IIf(Not IsDBNull(Rd("tb1_N_44A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_44A")), "0")          '/////// N_44A

        N_45A.Text = IIf(Not IsDBNull(Rd("tb1_N_45A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_45A")), "0")          '/////// N_45A
        N_46A.Text = IIf(Not IsDBNull(Rd("tb1_N_46A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_46A")), "0")          '/////// N_46A
        N_47A.Text = IIf(Not IsDBNull(Rd("tb1_N_47A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_47A")), "0")          '/////// N_47A
        N_48A.Text = IIf(Not IsDBNull(Rd("tb1_N_48A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_48A")), "0")          '/////// N_48A

        '#####
        '//// 2009/07/09 修正
        N_82.Text = IIf(Not IsDBNull(Rd("tb1_N_82")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_82")), "0")          '/////// N_82
        N_83.Text = IIf(Not IsDBNull(Rd("tb1_N_83")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_83")), "0")          '/////// N_83
        N_84.Text = IIf(Not IsDBNull(Rd("tb1_N_84")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_84")), "0")          '/////// N_84
        N_85.Text = IIf(Not IsDBNull(Rd("tb1_N_85")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_85")), "0")          '/////// N_85
        '#####
        N_91A.Text = IIf(Not IsDBNull(Rd("tb1_N_91A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_91A")), "0")          '/////// N_91A
        N_92A.Text = IIf(Not IsDBNull(Rd("tb1_N_92A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_92A")), "0")          '/////// N_92A
        N_93A.Text = IIf(Not IsDBNull(Rd("tb1_N_93A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_93A")), "0")          '/////// N_93A
        N_94A.Text = IIf(Not IsDBNull(Rd("tb1_N_94A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_94A")), "0")          '/////// N_94A

        N_111.Text = IIf(Not IsDBNull(Rd("tb1_N_111")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_111")), "0")          '/////// N_111
        N_112.Text = IIf(Not IsDBNull(Rd("tb1_N_112")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_112")), "0")          '/////// N_112
        N_113.Text = IIf(Not IsDBNull(Rd("tb1_N_113")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_113")), "0")          '/////// N_113
        N_114.Text = IIf(Not IsDBNull(Rd("tb1_N_114")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_114")), "0")          '/////// N_114
        N_115.Text = IIf(Not IsDBNull(Rd("tb1_N_115")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_115")), "0")          '/////// N_115

        ' Free-text columns are copied without numeric formatting, and NULL becomes an empty box.
        ' Sql_Update_Set_01 writes them back quoted.
        N_901.Text = IIf(Not IsDBNull(Rd("tb1_N_901")), Rd("tb1_N_901"), "")          '/////// N_901
        N_902.Text = IIf(Not IsDBNull(Rd("tb1_N_902")), Rd("tb1_N_902"), "")          '/////// N_902
        N_903.Text = IIf(Not IsDBNull(Rd("tb1_N_903")), Rd("tb1_N_903"), "")          '/////// N_903

        '///　年度月抽出
        ﾈﾝﾄﾞ.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度"
        ﾈﾝｹﾞﾂ.Text = cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & Val(gﾈﾝｹﾞﾂ.ToString("MM")) & "月"

        年月.Text = "  " & cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度 : " & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & gﾈﾝｹﾞﾂ.ToString("M月") & " (" & Val(N_900.Text) & "月診療分)"

        ' The hidden TUKI box receives gﾈﾝｹﾞﾂ through the same implicit Date-to-String conversion
        ' used for TUKI in the SQL text.
        TUKI.Text = gﾈﾝｹﾞﾂ

        ' Slot 0 is cleared because no write is pending. Slot 1 takes the row's current stamp,
        ' which the next UPDATE must still find. Storing the array in the session lets the
        ' register postback, which is a new request, compare against the stamp read here.
        gupdchk(0) = ""
        gupdchk(1) = Rd("tb1_UPDCHK")
        Session("UpdChk") = gupdchk

        Gamen_Set = True
    End Function

    ''' <summary>
    ''' Normalises every editable amount box in place and reports whether all of them were valid.
    ''' Every box is processed even after a failure, so the user sees all rejected entries reset at
    ''' once. A False result stops 登録ボタン_Click before any database work. A True result leaves every
    ''' checked box holding text that Decimal.Parse accepts, which Sql_Update_Set_01 depends on.
    ''' </summary>
    Private Function Gamen_Check() As Boolean
        Gamen_Check = False

        Dim errFocus As Boolean = False
        Dim objFocus As TextBox = Nothing

        ' StrConv with Narrow turns full-width digits and commas into half-width ones. For
        ' example, "１，２３４" becomes "1,234", which passes the test and is reformatted as "1,234".
        ' An empty box fails the test and becomes "0".
        N_2.Text = StrConv(N_2.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_2.Text) = False Then
            ' Assigning the Integer 0 to Text stores "0" by implicit conversion. A rejected box
            ' therefore still holds parseable text in case the UPDATE ever reads it.
            N_2.Text = 0

            ' errFocus is set only once, so objFocus keeps the earliest failing box in the order
            ' the boxes are checked here.
            If errFocus = False Then
                errFocus = True
                objFocus = N_2
            End If
        Else
            ' The format has no decimal places, so entered fractions do not survive into the text
            ' that is later parsed and saved.
            N_2.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_2.Text))
        End If

        N_3.Text = StrConv(N_3.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_3.Text) = False Then
            N_3.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_3
            End If
        Else
            N_3.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_3.Text))
        End If

        N_4.Text = StrConv(N_4.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_4.Text) = False Then
            N_4.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_4
            End If
        Else
            N_4.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_4.Text))
        End If

        N_5.Text = StrConv(N_5.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_5.Text) = False Then
            N_5.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_5
            End If
        Else
            N_5.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_5.Text))
        End If

        N_12.Text = StrConv(N_12.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_12.Text) = False Then
            N_12.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_12
            End If
        Else
            N_12.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_12.Text))
        End If

        N_13.Text = StrConv(N_13.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_13.Text) = False Then
            N_13.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_13
            End If
        Else
            N_13.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_13.Text))
        End If

        N_14.Text = StrConv(N_14.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_14.Text) = False Then
            N_14.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_14
            End If
        Else
            N_14.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_14.Text))
        End If

        N_15.Text = StrConv(N_15.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_15.Text) = False Then
            N_15.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_15
            End If
        Else
            N_15.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_15.Text))
        End If

        N_22.Text = StrConv(N_22.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_22.Text) = False Then
            N_22.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_22
            End If
        Else
            N_22.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_22.Text))
        End If

        N_23.Text = StrConv(N_23.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_23.Text) = False Then
            N_23.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_23
            End If
        Else
            N_23.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_23.Text))
        End If

        N_24.Text = StrConv(N_24.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_24.Text) = False Then
            N_24.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_24
            End If
        Else
            N_24.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_24.Text))
        End If

        N_25.Text = StrConv(N_25.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_25.Text) = False Then
            N_25.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_25
            End If
        Else
            N_25.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_25.Text))
        End If

        N_32.Text = StrConv(N_32.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_32.Text) = False Then
            N_32.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_32
            End If
        Else
            N_32.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_32.Text))
        End If

        N_33.Text = StrConv(N_33.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_33.Text) = False Then
            N_33.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_33
            End If
        Else
            N_33.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_33.Text))
        End If

        N_34.Text = StrConv(N_34.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_34.Text) = False Then
            N_34.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_34
            End If
        Else
            N_34.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_34.Text))
        End If

        N_35.Text = StrConv(N_35.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_35.Text) = False Then
            N_35.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_35
            End If
        Else
            N_35.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_35.Text))
        End If

        N_42.Text = StrConv(N_42.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_42.Text) = False Then
            N_42.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_42
            End If
        Else
            N_42.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_42.Text))
        End If

        N_43.Text = StrConv(N_43.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_43.Text) = False Then
            N_43.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_43
            End If
        Else
            N_43.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_43.Text))
        End If

        N_44.Text = StrConv(N_44.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_44.Text) = False Then
            N_44.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_44
            End If
        Else
            N_44.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_44.Text))
        End If

        N_45.Text = StrConv(N_45.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_45.Text) = False Then
            N_45.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_45
            End If
        Else
            N_45.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_45.Text))
        End If

        '////////2010/01/25 追加
        N_61A.Text = StrConv(N_61A.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_61A.Text) = False Then
            N_61A.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_61A
            End If
        Else
            N_61A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_61A.Text))
        End If

        N_62A.Text = StrConv(N_62A.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_62A.Text) = False Then
            N_62A.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_62A
            End If
        Else
            N_62A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_62A.Text))
        End If

        N_63A.Text = StrConv(N_63A.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_63A.Text) = False Then
            N_63A.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_63A
            End If
        Else
            N_63A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_63A.Text))
        End If

        N_64A.Text = StrConv(N_64A.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_64A.Text) = False Then
            N_64A.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_64A
            End If
        Else
            N_64A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_64A.Text))
        End If
        '////////

        N_102.Text = StrConv(N_102.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_102.Text) = False Then
            N_102.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_102
            End If
        Else
            N_102.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_102.Text))
        End If

        N_103.Text = StrConv(N_103.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_103.Text) = False Then
            N_103.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_103
            End If
        Else
            N_103.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_103.Text))
        End If

        N_104.Text = StrConv(N_104.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_104.Text) = False Then
            N_104.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_104
            End If
        Else
            N_104.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_104.Text))
        End If

        N_105.Text = StrConv(N_105.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_105.Text) = False Then
            N_105.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_105
            End If
        Else
            N_105.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_105.Text))
        End If

        N_52.Text = StrConv(N_52.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_52.Text) = False Then
            N_52.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_52
            End If
        Else
            N_52.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_52.Text))
        End If

        N_53.Text = StrConv(N_53.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_53.Text) = False Then
            N_53.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_53
            End If
        Else
            N_53.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_53.Text))
        End If

        N_54.Text = StrConv(N_54.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_54.Text) = False Then
            N_54.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_54
            End If
        Else
            N_54.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_54.Text))
        End If

        N_55.Text = StrConv(N_55.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_55.Text) = False Then
            N_55.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_55
            End If
        Else
            N_55.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_55.Text))
        End If

        '### 20/10/20 ADD START
        N_62.Text = StrConv(N_62.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_62.Text) = False Then
            N_62.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_62
            End If
        Else
            N_62.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_62.Text))
        End If

        N_63.Text = StrConv(N_63.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_63.Text) = False Then
            N_63.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_63
            End If
        Else
            N_63.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_63.Text))
        End If

        N_64.Text = StrConv(N_64.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_64.Text) = False Then
            N_64.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_64
            End If
        Else
            N_64.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_64.Text))
        End If

        N_65.Text = StrConv(N_65.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_65.Text) = False Then
            N_65.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_65
            End If
        Else
            N_65.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_65.Text))
        End If
        '### 20/10/20 ADD END

        N_41A.Text = StrConv(N_41A.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_41A.Text) = False Then
            N_41A.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_41A
            End If
        Else
            N_41A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_41A.Text))
        End If

        N_42A.Text = StrConv(N_42A.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_42A.Text) = False Then
            N_42A.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_42A
            End If
        Else
            N_42A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_42A.Text))
        End If

        N_43A.Text = StrConv(N_43A.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_43A.Text) = False Then
            N_43A.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_43A
            End If
        Else
            N_43A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_43A.Text))
        End If

        N_44A.Text = StrConv(N_44A.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_44A.Text) = False Then
            N_44A.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_44A
            End If
        Else
            N_44A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_44A.Text))
        End If

        N_45A.Text = StrConv(N_45A.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_45A.Text) = False Then
            N_45A.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_45A
            End If
        Else
            N_45A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_45A.Text))
        End If

        N_46A.Text = StrConv(N_46A.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_46A.Text) = False Then
            N_46A.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_46A
            End If
        Else
            N_46A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_46A.Text))
        End If

        N_47A.Text = StrConv(N_47A.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_47A.Text) = False Then
            N_47A.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_47A
            End If
        Else
            N_47A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_47A.Text))
        End If

        N_48A.Text = StrConv(N_48A.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_48A.Text) = False Then
            N_48A.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_48A
            End If
        Else
            N_48A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_48A.Text))
        End If

        '//// 2009/07/09 修正
        '#####
        N_82.Text = StrConv(N_82.Text, VbStrConv.Narrow, 0)


        If IsNumeric(N_82.Text) = False Then
            N_82.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_82
            End If
        Else
            N_82.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_82.Text))
        End If

        N_83.Text = StrConv(N_83.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_83.Text) = False Then
            N_83.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_83
            End If
        Else
            N_83.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_83.Text))
        End If

        N_84.Text = StrConv(N_84.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_84.Text) = False Then
            N_84.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_84
            End If
        Else
            N_84.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_84.Text))
        End If

        N_85.Text = StrConv(N_85.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_85.Text) = False Then
            N_85.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_85
            End If
        Else
            N_85.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_85.Text))
        End If


        '#####
        N_111.Text = StrConv(N_111.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_111.Text) = False Then
            N_111.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_111
            End If
        Else
            N_111.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_111.Text))
        End If


        N_112.Text = StrConv(N_112.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_112.Text) = False Then
            N_112.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_112
            End If
        Else
            N_112.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_112.Text))
        End If

        N_113.Text = StrConv(N_113.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_113.Text) = False Then
            N_113.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_113
            End If
        Else
            N_113.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_113.Text))
        End If

        N_114.Text = StrConv(N_114.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_114.Text) = False Then
            N_114.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_114
            End If
        Else
            N_114.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_114.Text))
        End If

        N_115.Text = StrConv(N_115.Text, VbStrConv.Narrow, 0)

        If IsNumeric(N_115.Text) = False Then
            N_115.Text = 0

            If errFocus = False Then
                errFocus = True
                objFocus = N_115
            End If
        Else
            N_115.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_115.Text))
        End If

        ' N_901–N_903 are not checked as numbers. Each box's text is passed, together with that
        ' box's MaxLength, to cm.StrCut, and the result replaces the text.
        N_901.Text = cm.StrCut(N_901.Text, N_901.MaxLength)
        N_902.Text = cm.StrCut(N_902.Text, N_902.MaxLength)
        N_903.Text = cm.StrCut(N_903.Text, N_903.MaxLength)

        ' Only the first failing box receives focus. Because JMsgBox registers under a fixed key,
        ' this alert is the one shown for the request.
        If errFocus = True Then
            JMsgBox("データチェック", "入力内容を確認して下さい。")
            ' objFocus cannot be Nothing here, because errFocus and objFocus are always set
            ' together.
            objFocus.Focus()
        Else
            Gamen_Check = True
        End If
    End Function

    ''' <summary>
    ''' Builds the UPDATE from the current box texts and assumes Gamen_Check has just run.
    ''' Decimal.Parse throws on any text that check would reject. N_900 and N_91A–N_94A, which that
    ''' check skips, must still hold what Gamen_Set gave them. Decimal.ToString writes amounts
    ''' without separators, so a box showing "1,234" contributes 1234.
    ''' </summary>
    Private Function Sql_Update_Set_01() As String
        '### 22/12/09 MOD START
        Dim strSQL As String = ""
        '### 22/12/09 MOD END

        strSQL = "UPDATE 別表N SET "

        ' N_900 carries the month text from Gamen_Set, such as "03", which is written as 3.
        strSQL = strSQL & " N_900 =  " & Decimal.Parse(N_900.Text).ToString         '/////// N_900
        '#####
        strSQL = strSQL & ",N_2 =  " & Decimal.Parse(N_2.Text).ToString         '/////// N_2
        strSQL = strSQL & ",N_3 =  " & Decimal.Parse(N_3.Text).ToString         '/////// N_3
        strSQL = strSQL & ",N_4 =  " & Decimal.Parse(N_4.Text).ToString         '/////// N_4
        strSQL = strSQL & ",N_5 =  " & Decimal.Parse(N_5.Text).ToString         '/////// N_5

        strSQL = strSQL & ",N_12 =  " & Decimal.Parse(N_12.Text).ToString         '/////// N_12
        strSQL = strSQL & ",N_13 =  " & Decimal.Parse(N_13.Text).ToString         '/////// N_13
        strSQL = strSQL & ",N_14 =  " & Decimal.Parse(N_14.Text).ToString         '/////// N_14
        strSQL = strSQL & ",N_15 =  " & Decimal.Parse(N_15.Text).ToString         '/////// N_15
        '#####
        strSQL = strSQL & ",N_22 =  " & Decimal.Parse(N_22.Text).ToString         '/////// N_22
        strSQL = strSQL & ",N_23 =  " & Decimal.Parse(N_23.Text).ToString         '/////// N_23
        strSQL = strSQL & ",N_24 =  " & Decimal.Parse(N_24.Text).ToString         '/////// N_24
        strSQL = strSQL & ",N_25 =  " & Decimal.Parse(N_25.Text).ToString         '/////// N_25
        '#####
        strSQL = strSQL & ",N_32 =  " & Decimal.Parse(N_32.Text).ToString         '/////// N_32
        strSQL = strSQL & ",N_33 =  " & Decimal.Parse(N_33.Text).ToString         '/////// N_33
        strSQL = strSQL & ",N_34 =  " & Decimal.Parse(N_34.Text).ToString         '/////// N_34
        strSQL = strSQL & ",N_35 =  " & Decimal.Parse(N_35.Text).ToString         '/////// N_35
        '#####
        strSQL = strSQL & ",N_42 =  " & Decimal.Parse(N_42.Text).ToString         '/////// N_42
        strSQL = strSQL & ",N_43 =  " & Decimal.Parse(N_43.Text).ToString         '/////// N_43
        strSQL = strSQL & ",N_44 =  " & Decimal.Parse(N_44.Text).ToString         '/////// N_44
        strSQL = strSQL & ",N_45 =  " & Decimal.Parse(N_45.Text).ToString         '/////// N_45

        '//////2010/01/25　追加
        strSQL = strSQL & ",N_61A =  " & Decimal.Parse(N_61A.Text).ToString         '/////// N_61A
        strSQL = strSQL & ",N_62A =  " & Decimal.Parse(N_62A.Text).ToString         '/////// N_62A
        strSQL = strSQL & ",N_63A =  " & Decimal.Parse(N_63A.Text).ToString         '/////// N_63A
        strSQL = strSQL & ",N_64A =  " & Decimal.Parse(N_64A.Text).ToString         '/////// N_64A
        '//////

        '#####
        strSQL = strSQL & ",N_102 =  " & Decimal.Parse(N_102.Text).ToString         '/////// N_102
        strSQL = strSQL & ",N_103 =  " & Decimal.Parse(N_103.Text).ToString         '/////// N_103
        strSQL = strSQL & ",N_104 =  " & Decimal.Parse(N_104.Text).ToString         '/////// N_104
        strSQL = strSQL & ",N_105 =  " & Decimal.Parse(N_105.Text).ToString         '/////// N_105
        '#####
        strSQL = strSQL & ",N_52 =  " & Decimal.Parse(N_52.Text).ToString         '/////// N_52
        strSQL = strSQL & ",N_53 =  " & Decimal.Parse(N_53.Text).ToString         '/////// N_53
        strSQL = strSQL & ",N_54 =  " & Decimal.Parse(N_54.Text).ToString         '/////// N_54
        strSQL = strSQL & ",N_55 =  " & Decimal.Parse(N_55.Text).ToString         '/////// N_55

        '### 20/10/20 MOD START
        strSQL = strSQL & ",N_62 =  " & Decimal.Parse(N_62.Text).ToString         '/////// N_62
        strSQL = strSQL & ",N_63 =  " & Decimal.Parse(N_63.Text).ToString         '/////// N_63
        strSQL = strSQL & ",N_64 =  " & Decimal.Parse(N_64.Text).ToString         '/////// N_64
        strSQL = strSQL & ",N_65 =  " & Decimal.Parse(N_65.Text).ToString         '/////// N_65
        '### 20/10/20 MOD END

        strSQL = strSQL & ",N_41A =  " & Decimal.Parse(N_41A.Text).ToString         '/////// N_41A
        strSQL = strSQL & ",N_42A =  " & Decimal.Parse(N_42A.Text).ToString         '/////// N_42A
        strSQL = strSQL & ",N_43A =  " & Decimal.Parse(N_43A.Text).ToString         '/////// N_43A
        strSQL = strSQL & ",N_44A =  " & Decimal.Parse(N_44A.Text).ToString         '/////// N_44A

        strSQL = strSQL & ",N_45A =  " & Decimal.Parse(N_45A.Text).ToString         '/////// N_45A
        strSQL = strSQL & ",N_46A =  " & Decimal.Parse(N_46A.Text).ToString         '/////// N_46A
        strSQL = strSQL & ",N_47A =  " & Decimal.Parse(N_47A.Text).ToString         '/////// N_47A
        strSQL = strSQL & ",N_48A =  " & Decimal.Parse(N_48A.Text).ToString         '/////// N_48A

        '#####
        '//// 2009/07/09 修正
        strSQL = strSQL & ",N_82 =  " & Decimal.Parse(N_82.Text).ToString         '/////// N_82
        strSQL = strSQL & ",N_83 =  " & Decimal.Parse(N_83.Text).ToString         '/////// N_83
        strSQL = strSQL & ",N_84 =  " & Decimal.Parse(N_84.Text).ToString         '/////// N_84
        strSQL = strSQL & ",N_85 =  " & Decimal.Parse(N_85.Text).ToString         '/////// N_85
        '#####

        strSQL = strSQL & ",N_91A =  " & Decimal.Parse(N_91A.Text).ToString         '/////// N_91A
        strSQL = strSQL & ",N_92A =  " & Decimal.Parse(N_92A.Text).ToString         '/////// N_92A
        strSQL = strSQL & ",N_93A =  " & Decimal.Parse(N_93A.Text).ToString         '/////// N_93A
        strSQL = strSQL & ",N_94A =  " & Decimal.Parse(N_94A.Text).ToString         '/////// N_94A

        strSQL = strSQL & ",N_111 =  " & Decimal.Parse(N_111.Text).ToString         '/////// N_111
        strSQL = strSQL & ",N_112 =  " & Decimal.Parse(N_112.Text).ToString         '/////// N_112
        strSQL = strSQL & ",N_113 =  " & Decimal.Parse(N_113.Text).ToString         '/////// N_113
        strSQL = strSQL & ",N_114 =  " & Decimal.Parse(N_114.Text).ToString         '/////// N_114
        strSQL = strSQL & ",N_115 =  " & Decimal.Parse(N_115.Text).ToString         '/////// N_115

        ' The free-text columns are quoted after passing through cm.SanitizeSQL. The amount
        ' columns above are not quoted because they are rebuilt from parsed Decimals.
        strSQL = strSQL & ",N_901 = '" & cm.SanitizeSQL(N_901.Text) & "'"         '/////// N_901
        strSQL = strSQL & ",N_902 = '" & cm.SanitizeSQL(N_902.Text) & "'"         '/////// N_902
        strSQL = strSQL & ",N_903 = '" & cm.SanitizeSQL(N_903.Text) & "'"         '/////// N_903

        ' UPDCHK receives the new stamp that Data_Update built just before calling this function.
        strSQL = strSQL & ",UPDCHK = '" & gupdchk(0) & "'"

        ' Rows are matched on TCD, HCD, TUKI, 区分 and DIV. TUKI is compared against gﾈﾝｹﾞﾂ
        ' converted to text by the server's date-to-string conversion.
        strSQL = strSQL & "  where " & " " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " = TCD" & " and " & " " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " = HCD" & " and  " & " '" & gﾈﾝｹﾞﾂ & "' = TUKI " & " and  区分 = " & " " & gikbn1 & " And DIV = " & gdiv
        ' The old stamp gupdchk(1) is the concurrency test. If another session saved after this
        ' page read the row, the stamps differ, no row matches, and Data_Update raises its error.
        strSQL = strSQL & " AND UPDCHK = '" & gupdchk(1) & "';"

        Return strSQL
    End Function

    ''' <summary>
    ''' Validates the input, then runs the update, the ClsKousing step and a re-read on one
    ''' connection inside one transaction, so they commit or roll back together. Success clears the
    ''' back button's confirmation; failure restores the stamp state and rolls back.
    ''' </summary>
    Protected Sub 登録ボタン_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 登録ボタン.Click
        Dim db As New OdbcDbIf
        Dim updchk(8) As String
        '/////////2022/11/08 SQLインジェクション対応//////////////////////////////
        Dim method As String = System.Reflection.MethodBase.GetCurrentMethod().Name
        '//////////////////////////////////////////////////////////////////////////////

        If Gamen_Check() = False Then
            ' Returning here skips all database work. The boxes already show their normalised
            ' values, with rejected entries reset to 0.
            Return
        End If

        ' Snapshot of the stamp pair before Data_Update and Gamen_Set change it. Nine elements
        ' match gupdchk's initializer, and Array.Copy throws if the session array is shorter than
        ' that.
        Array.Copy(gupdchk, updchk, 9)

        Try
            db.Connect("kokuho")

            db.BeginTransaction()

            ' Data_Update throws on any failure, so its Boolean result is not needed. Right after
            ' the commit, 戻るボタン.OnClientClick is set to "". That value persists in view state, and
            ' 戻るボタン_Click relies on it: an empty value means the data was saved, so the draft row
            ' is kept.
            Call Data_Update(db)

            ' ClsKousing is given the same db object that holds the open transaction, and the four
            ' key values are set on it before 別N更新21 is called.
            Dim m As New ClsKousing(db)
            m.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
            m.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            m.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            m.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ

            m.別N更新21(gikbn1)

            ' Re-reading inside the transaction refreshes the boxes with the stored values and
            ' sets gupdchk(1) to the new stamp. If the re-read fails, the whole registration is
            ' rolled back.
            Call Data_Set(db)

            db.CommitTransaction()
            戻るボタン.OnClientClick = ""

            JMsgBox("データ登録", "入力したデータを登録しました。")
            戻るボタン.Focus()

        Catch ex As Exception
            ' Puts gupdchk back as it was before the attempt and clears slot 0. After the rollback
            ' the row still carries the old UPDCHK, so a retry must send that same value. The
            ' session entry is replaced to match.
            Array.Copy(updchk, gupdchk, 9)
            gupdchk(0) = String.Empty
            Session("UpdChk") = gupdchk

            ' Undoes the UPDATE and whatever 別N更新21 wrote through this connection. The stamp state
            ' was restored above so that it matches the row after rollback.
            db.RollbackTransaction()

            '/////////2022/11/08 SQLインジェクション対応//////////////////////////////
            Dim ip As String = System.Web.HttpContext.Current.Request.UserHostAddress '///ipアドレス取得
            Dim browser As String = Request.Browser.Browser & Request.Browser.Version '///ブラウザ取得
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, ip, browser, guserid, "別N画面22", method, ex.Source, ex.Message)) '///ログを保存
            '////////////////////////////////////////////////////////////////////////////////
            JMsgBox(method, ex.Message)
        Finally
            db.Disconnect()
        End Try
    End Sub


    ''' <summary>
    ''' Registers a startup script that opens pName in a new window named pTitle. The key includes a
    ''' random number from 0 to 99998, padded to five digits, because only one script per type and
    ''' key is registered. Two calls in one request usually get different keys, but a repeated
    ''' number would drop the second window.
    ''' </summary>
    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")
        Dim tWindowOpen As String = "<script type='text/javascript'>window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>"
        Dim tRan As New System.Random
        Dim tMyKey As Integer = tRan.Next(99999)
        ClientScript.RegisterStartupScript(Me.GetType, "Key" & tMyKey.ToString("00000"), tWindowOpen)
    End Sub

    ''' <summary>
    ''' Queues an alert showing pMsg1, then pMsg2 on a second line via the JavaScript \n. CR, LF and
    ''' both quote characters are removed from pMsg2 so it cannot end the single-quoted string
    ''' early; for example "It's" becomes "Its".
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        '/////20230306 XSS脆弱性対応
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        '/////
        Dim tOutput As String = "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>"
        ' The fixed key "Mess1" means only the first call in a request is registered, and later
        ' calls in the same request are dropped. RegisterClientScriptBlock emits the script near
        ' the top of the form, so the alert fires while the page is still loading.
        ClientScript.RegisterClientScriptBlock(Me.GetType, "Mess1", tOutput)
    End Sub

    ''' <summary>
    ''' Locks boxes according to gikbn1 by making them read-only and changing their background. 区分 2
    ''' to 5 lock N_2–N_5 and N_41A–N_48A (12 boxes), and 2, 3 and 5 also lock N_52–N_55 and
    ''' N_62–N_65. So 区分 4 locks 12 boxes, 2 locks 20, and 0 or 1 lock none. Locked boxes are still
    ''' parsed by Gamen_Check and saved.
    ''' </summary>
    Private Sub ReadOnlySet()
        If gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 4 Or gikbn1 = 5 Then

            N_2.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_2.ReadOnly = True
            N_3.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_3.ReadOnly = True
            N_4.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_4.ReadOnly = True
            N_5.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_5.ReadOnly = True

            N_41A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_41A.ReadOnly = True
            N_42A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_42A.ReadOnly = True
            N_43A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_43A.ReadOnly = True
            N_44A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_44A.ReadOnly = True

            N_45A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_45A.ReadOnly = True
            N_46A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_46A.ReadOnly = True
            N_47A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_47A.ReadOnly = True
            N_48A.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_48A.ReadOnly = True
        End If

        If gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 5 Then
            N_52.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_52.ReadOnly = True
            N_53.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_53.ReadOnly = True
            N_54.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_54.ReadOnly = True
            N_55.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_55.ReadOnly = True

            N_62.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_62.ReadOnly = True
            N_63.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_63.ReadOnly = True
            N_64.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_64.ReadOnly = True
            N_65.BackColor = Drawing.ColorTranslator.FromHtml("0xFFFFC0")
            N_65.ReadOnly = True
        End If


    End Sub

    ''' <summary>
    ''' Decides whether the row was saved, writes an operation log and returns to the menu. The
    ''' label and the code tNenKbn come from gikbn1; tNenKbn is 20 plus the 区分. For example, 区分 3
    ''' gives "（70現役）" and 23. A 区分 outside 0 to 5 leaves the label without a suffix and tNenKbn at
    ''' 0.
    ''' </summary>
    Protected Sub 戻るボタン_Click(sender As Object, e As EventArgs) Handles 戻るボタン.Click
        Dim tGyoumu As String = "入力処理"
        Dim tNenKbn As Integer = 0
        Dim sFlg As String = String.Empty
        tGyoumu &= "　別表Ｎ表"
        sFlg = "FLG03"
        Select Case gikbn1
            Case 0 '　全体
                tGyoumu &= "（全体）"
                tNenKbn = 20
            Case 1 '　一般
                tGyoumu &= "（一般分）"
                tNenKbn = 21
            Case 2 '　70一般
                tGyoumu &= "（70一般）"
                tNenKbn = 22
            Case 3 '　70現役
                tGyoumu &= "（70現役）"
                tNenKbn = 23
            Case 4 '　未就学
                tGyoumu &= "（未就学）"
                tNenKbn = 24
            Case 5 '　前期高齢
                tGyoumu &= "（前高齢）"
                tNenKbn = 25
        End Select
        ' Saved branch: TanClass.TTS画 receives the key values with a flag that is 1 only for 区分 4,
        ' and the exit is logged without the cancel marker.
        If 戻るボタン.OnClientClick = "" Then
            Dim dt As New TanClass
            dt.TTS画(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, If(gikbn1 = 4, 1, 0))
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報", tGyoumu, "")
        Else
            Dim db As New OdbcDbIf
            Dim sSQL As String
            ' Unsaved branch: the DELETE targets this month, prefecture, insurer and 区分, with DIV
            ' fixed at 0 regardless of gdiv.
            sSQL = "Delete From 別表N Where TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = 0 And 区分 = " & gikbn1 & ";"
            ' The delete runs only when cm.Refer2 returns 0 for the FLG03 column of the 東単有無表 row
            ' whose DIV is tNenKbn, for example DIV 23 for 区分 3.
            If cm.Refer2("東単有無表", sFlg, "TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & tNenKbn, "") = 0 Then
                ' There is no Catch here. A failing DELETE leaves the handler once the connection
                ' has been closed and disposed, so the cancel log and the redirect below are
                ' skipped.
                Try
                    db.Connect("kokuho")
                    db.ExecuteSql5(sSQL, -1)
                Finally
                    db.Disconnect()
                    db.Dispose()
                End Try
            End If
            ' The cancel log is written whether or not the DELETE ran.
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報", tGyoumu & "（キャンセル）", "")
        End If

        ' Response.Redirect ends the request, so only one of the two branches takes effect; an
        ' empty gmenu falls back to TGMENU.aspx.
        If gmenu = "" Then
            Response.Redirect("TGMENU.aspx")
        Else
            Response.Redirect(gmenu)
        End If
    End Sub
End Class
End Namespace
