' Serves an ASP.NET entry form for one row of table 別表N年, chosen by the prefecture code, insurer
' code, year and 区分 value held in the session's Param structure. On first load Page_Load fills the
' heading labels and calls Data_Set, which runs the SELECT from Sql_Select_Set and lets Gamen_Set
' copy each column into a text box and record the row's UPDCHK token. On the register button,
' Gamen_Check normalises and totals the inputs. Data_Update then writes them with
' Sql_Update_Set_01 inside a transaction, and Data_Set reloads the row on the same connection. The
' gupdchk array, kept in Session("UpdChk") between requests, carries the token that was read (slot
' 1) and the token being written (slot 0), so an UPDATE only matches a row whose token is
' unchanged since it was read. The return button either hands off to TanClass after a save or,
' when nothing was saved, may delete the row before redirecting to the menu.
Imports System.Data.Odbc
Imports System.Transactions
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Security.Principal
Imports System.Data.SqlClient

Namespace KLTAN13
''' <summary>
''' A new page instance is built for every request, so all fields below are reloaded from the
''' session in Page_Load rather than kept between postbacks.
''' </summary>
Public Class 別N画面年21
    Inherits System.Web.UI.Page

    ' Used by Gamen_Check in place of the runtime IsNumeric. It accepts exactly the text that
    ' Decimal.Parse reads with the current culture, so every field that passes can be formatted.
    Private Shared Function IsNumeric(ByVal value As String) As Boolean
        Dim d As Decimal
        ' Blank text fails TryParse, so Gamen_Check resets an empty box to 0. Grouped text such as
        ' "1,200" passes, because the single-argument TryParse accepts thousands separators.
        Return Decimal.TryParse(value, d)
    End Function

    ''' <summary>
    ''' Login id from the session; it is written into every error log line and into the Log_Put
    ''' calls of the return button.
    ''' </summary>
    Dim guserid As String

    ''' <summary>
    ''' Numeric codes for the row's TCD and HCD columns. They are spliced into each WHERE clause as
    ''' bare numbers and shown padded to two and three digits.
    ''' </summary>
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' gﾈﾝｹﾞﾂ feeds only gchkkey and the cancel log entry. gﾈﾝﾄﾞ is the year used for the NENDO
    ''' condition, the Wareki heading and the save log.
    ''' </summary>
    Dim gﾈﾝｹﾞﾂ As Date
    Dim gﾈﾝﾄﾞ As Date
    ''' <summary>
    ''' Read only when forming gchkkey.
    ''' </summary>
    Dim gdiv As Integer
    ''' <summary>
    ''' Page to return to after leaving this form; an empty value sends the user to TNMENU.aspx.
    ''' </summary>
    Dim gmenu As String

    ''' <summary>
    ''' gikbn1 picks the 区分 row in every query here, the number in the heading and the DIV code used
    ''' on return.
    ''' </summary>
    Dim gikbn1, gikbn2, gikbn3 As Integer
    Dim gskbn1, gskbn2, gskbn3 As String

    ''' <summary>
    ''' Built on each load from the year, the year-month and zero-padded codes. With prefecture 5,
    ''' insurer 7 and gdiv 3, its tail reads "05", "007", "03".
    ''' </summary>
    Dim gchkkey As String

    ''' <summary>
    ''' Nine slots shared with Session("UpdChk"). This page uses slots 0 and 1, and the Array.Copy
    ''' calls in 登録ボタン_Click rely on the length of nine.
    ''' </summary>
    Dim gupdchk() As String = {"", "", "", "", "", "", "", "", ""}
    ''' <summary>
    ''' Helper used for master lookups, log writing, text trimming and the Wareki year. pm is
    ''' replaced by the session copy on every load.
    ''' </summary>
    Dim cm As ClsCommon = New ClsCommon()
    Dim pm As ClsCommon.Param_Struct = New ClsCommon.Param_Struct()


    ''' <summary>
    ''' Page_Load
    ''' </summary>

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' A missing Param entry means the session was never set up or has expired, so the user is
        ' sent back to login before any field is read.
        If Session("Param") Is Nothing Then
            ' Redirect with only a URL ends the response, so the copies below run only when the
            ' session holds Param.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If

        ' These copies run on postbacks too, because the handlers of both buttons read the fields
        ' in the same request.
        guserid = pm.guserid

        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ
        gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ
        gdiv = pm.gdiv

        gmenu = pm.gmenu

        ''2017/05/26 引数の変更に伴う　固定値追加
        gikbn1 = pm.gikbn1
        gikbn2 = pm.gikbn2
        gikbn3 = pm.gikbn3

        gskbn1 = pm.gskbn1
        gskbn2 = pm.gskbn2
        gskbn3 = pm.gskbn3

        ''排他チェック用キー生成
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & _
                gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")
        ' Restores the token array from the previous request. 登録ボタン_Click then compares against
        ' the UPDCHK value that Gamen_Set stored when the row was shown.
        If Not Session("UpdChk") Is Nothing Then
            gupdchk = CType(Session("UpdChk"), String())
        End If

        ' The setup below runs on the first request only. Button script, attributes and label
        ' texts survive postbacks in view state. The confirm prompt on the return button stays
        ' until a successful save clears it, and 戻るボタン_Click treats an empty prompt as the sign
        ' that data was saved.
        If Not IsPostBack Then
            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"

            ' N_5 is hidden and read-only because Gamen_Check overwrites it with 0 before the
            ' totals are computed.
            N_5.ReadOnly = True '②　その他"
            N_5.Visible = False

            ' The four totals are read-only because Gamen_Check recomputes them from the column
            ' boxes on every save.
            N_91A.ReadOnly = True '①　現年分
            N_92A.ReadOnly = True '①　現年分
            N_93A.ReadOnly = True '①　現年分
            N_94A.ReadOnly = True '①　現年分

            ''Ｋ_1
            N_2.Attributes.Add("onfocus", "this.select();")
            ' Selecting the whole text on focus lets a typed figure replace a formatted value such
            ' as "1,200" instead of being appended to it. The same handler is attached to every
            ' box below.
            N_3.Attributes.Add("onfocus", "this.select();")
            N_4.Attributes.Add("onfocus", "this.select();")
            N_5.Attributes.Add("onfocus", "this.select();")

            ''Ｋ_2
            N_12.Attributes.Add("onfocus", "this.select();")
            N_13.Attributes.Add("onfocus", "this.select();")
            N_14.Attributes.Add("onfocus", "this.select();")
            N_15.Attributes.Add("onfocus", "this.select();")

            ''Ｋ_3
            N_22.Attributes.Add("onfocus", "this.select();")
            N_23.Attributes.Add("onfocus", "this.select();")
            N_24.Attributes.Add("onfocus", "this.select();")
            N_25.Attributes.Add("onfocus", "this.select();")

            ''Ｋ_4
            N_32.Attributes.Add("onfocus", "this.select();")
            N_33.Attributes.Add("onfocus", "this.select();")
            N_34.Attributes.Add("onfocus", "this.select();")
            N_35.Attributes.Add("onfocus", "this.select();")
            ''Ｋ_5
            N_42.Attributes.Add("onfocus", "this.select();")
            N_43.Attributes.Add("onfocus", "this.select();")
            N_44.Attributes.Add("onfocus", "this.select();")
            N_45.Attributes.Add("onfocus", "this.select();")
            ''Ｋ_6
            N_61A.Attributes.Add("onfocus", "this.select();")
            N_62A.Attributes.Add("onfocus", "this.select();")
            N_63A.Attributes.Add("onfocus", "this.select();")
            N_64A.Attributes.Add("onfocus", "this.select();")
            ''Ｋ_8
            N_102.Attributes.Add("onfocus", "this.select();")
            N_103.Attributes.Add("onfocus", "this.select();")
            N_104.Attributes.Add("onfocus", "this.select();")
            N_105.Attributes.Add("onfocus", "this.select();")
            ''Ｋ_4A
            N_52.Attributes.Add("onfocus", "this.select();")
            N_53.Attributes.Add("onfocus", "this.select();")
            N_54.Attributes.Add("onfocus", "this.select();")
            N_55.Attributes.Add("onfocus", "this.select();")
            ''Ｋ_6A
            N_62.Attributes.Add("onfocus", "this.select();")
            N_63.Attributes.Add("onfocus", "this.select();")
            N_64.Attributes.Add("onfocus", "this.select();")
            N_65.Attributes.Add("onfocus", "this.select();")
            ''Ｋ_4B
            N_41A.Attributes.Add("onfocus", "this.select();")
            N_42A.Attributes.Add("onfocus", "this.select();")
            N_43A.Attributes.Add("onfocus", "this.select();")
            N_44A.Attributes.Add("onfocus", "this.select();")
            ''Ｋ_5A
            N_45A.Attributes.Add("onfocus", "this.select();")
            N_46A.Attributes.Add("onfocus", "this.select();")
            N_47A.Attributes.Add("onfocus", "this.select();")
            N_48A.Attributes.Add("onfocus", "this.select();")
            ''Ｋ_8A
            N_82.Attributes.Add("onfocus", "this.select();")
            N_83.Attributes.Add("onfocus", "this.select();")
            N_84.Attributes.Add("onfocus", "this.select();")
            N_85.Attributes.Add("onfocus", "this.select();")

            ''①　現年分
            N_91A.Attributes.Add("onfocus", "this.select();")
            N_92A.Attributes.Add("onfocus", "this.select();")
            N_93A.Attributes.Add("onfocus", "this.select();")
            N_94A.Attributes.Add("onfocus", "this.select();")
            ''Ｋ_11
            N_111.Attributes.Add("onfocus", "this.select();")
            N_112.Attributes.Add("onfocus", "this.select();")
            N_113.Attributes.Add("onfocus", "this.select();")
            N_114.Attributes.Add("onfocus", "this.select();")
            N_115.Attributes.Add("onfocus", "this.select();")
            ''Ｋ_10A
            N_101A.Attributes.Add("onfocus", "this.select();")
            N_102A.Attributes.Add("onfocus", "this.select();")
            N_103A.Attributes.Add("onfocus", "this.select();")
            N_104A.Attributes.Add("onfocus", "this.select();")
            N_105A.Attributes.Add("onfocus", "this.select();")
            N_106A.Attributes.Add("onfocus", "this.select();")
            N_107A.Attributes.Add("onfocus", "this.select();")

            ''備　考
            N_901.Attributes.Add("onfocus", "this.select();")
            N_902.Attributes.Add("onfocus", "this.select();")
            N_903.Attributes.Add("onfocus", "this.select();")

            見出し.Text = "給付別表Ｎ表（" + If(gikbn1 = 0, "1", CStr(gikbn1)) + "）"

            年度.Text = "　" + cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) + "年度"

            区分名.Text = cm.区分名表示1(gikbn1)

            ' Padded to two digits, so prefecture 5 shows "05". That same text is reused in both
            ' master lookup conditions below.
            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            ' Names come from the master tables here, and again in Gamen_Set when a row is found.
            TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text & " And HCD = " & HCD.Text, "")


            ' Data_Set opens its own connection. When no row matches, the boxes keep their markup
            ' values and Gamen_Set never stores a token in the session.
            Call Data_Set()

            ' Looks two levels deep for a visible, editable TextBox, using late binding on Object
            ' for Visible and ReadOnly. Exit For leaves only the inner loop, so the outer loop
            ' goes on to the next top-level control and may call Focus again.
            For Each ctl As Object In Me.Page.Controls
                For Each c1 As Object In ctl.Controls
                    If c1.GetType().ToString() = "System.Web.UI.WebControls.TextBox" AndAlso
                        (c1.Visible = True And
                        c1.ReadOnly = False) Then
                        c1.Focus()
                        Exit For
                    End If
                Next
            Next

        End If
    End Sub


    '=====================================================================
    ' Data_Set(データセット)
    '---------------------------------------------------------------------
    ' 機能：データベースからデータを読み込む
    ' 引数：なし
    '  戻値：なし
    '---------------------------------------------------------------------
    Private Function Data_Set() As Boolean
        ' First-load reader. It opens and closes its own "kokuho" connection and reports errors as
        ' an alert instead of throwing, so Page_Load still renders the page when the read fails.
        Dim RecData As OdbcDataReader = Nothing
        Dim Sql As String = ""
        Dim db As OdbcDbIf = New OdbcDbIf()
        Dim strReturnValue As Boolean = False

        '▽画面表示に必要な項目を取得する(SELECT)
        Sql = Sql_Select_Set()

        '▽データベース接続(Connect)
        Try
            db.Connect("kokuho")

            '   ▽データベースからデータを取得する(SELECT)
            RecData = db.ExecuteSql2(Sql, -1)

            '▽データが存在していればデータ項目をコントロールへセットする
            If RecData.HasRows = True Then
                ' Only the first row is read; the WHERE clause fixes TCD, HCD, NENDO and 区分.
                RecData.Read()

                '   ▽各コントロールにデータをセットする
                Gamen_Set(RecData)
            End If


            ' True also when no row matched; only an exception leaves it False.
            strReturnValue = True
        Catch ex As Exception
            ' Page_Load ignores the return value, so this alert is the user's only sign of a
            ' failed read.
            JMsgBox("Data_Set", ex.Message)
        Finally
            '   ▽データベースから切断する(Disconnect)
            db.Disconnect()
            ' The reader is disposed only if ExecuteSql2 returned one before any error.
            If Not RecData Is Nothing Then
                RecData.Dispose()
            End If
        End Try

        Return strReturnValue
    End Function

    ''' <summary>
    ''' Overload used inside the registration transaction. It runs on the caller's connection and
    ''' neither connects nor disconnects. On error it logs and rethrows, so 登録ボタン_Click also rolls
    ''' back the update.
    ''' </summary>
    Private Function Data_Set(db As OdbcDbIf) As Boolean
        Dim RecData As OdbcDataReader = Nothing
        Dim Sql As String = ""
        Dim strReturnValue As Boolean = False
        ' Holds the method name, "Data_Set", for the log line.
        Dim ClassName As String = System.Reflection.MethodBase.GetCurrentMethod().Name

        '▽画面表示に必要な項目を取得する(SELECT)
        Sql = Sql_Select_Set()

        Try
            '   ▽データベースからデータを取得する(SELECT)
            RecData = db.ExecuteSql2(Sql, -1)
            '▽データが存在していればデータ項目をコントロールへセットする
            If RecData.HasRows = True Then
                RecData.Read()
                '   ▽各コントロールにデータをセットする
                Gamen_Set(RecData)
            End If
            ' Disposed here on success and in the Catch on failure, before control returns to the
            ' caller that still owns the connection.
            RecData.Dispose()
            strReturnValue = True

        Catch ex As Exception
            If RecData IsNot Nothing Then RecData.Dispose()
            Dim IPAddress As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim br As String = Request.Browser.Browser & Request.Browser.Version
            ' The log entry carries the client address, browser name and version, user id, page
            ' name, method name, and the exception's source and message.
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, IPAddress, br, guserid, "別N画面年21", ClassName, ex.Source, ex.Message))
            ' Rethrowing hands the error to 登録ボタン_Click, which rolls back and shows it.
            Throw (ex)
        End Try

        Return strReturnValue
    End Function

    ''' <summary>
    ''' Writes the screen values over the stored row. It must run after Gamen_Check, whose
    ''' formatting Sql_Update_Set_01 parses back. It must also run on a connection whose transaction
    ''' is owned by the caller.
    ''' </summary>
    Private Function Data_Update(db As OdbcDbIf) As Boolean
        Dim Sql As String = ""
        Dim strReturnValue As Boolean = False
        Dim ClassName As String = System.Reflection.MethodBase.GetCurrentMethod().Name

        Dim dtkstnow As DateTime = DateTime.Now
        ' The new token is the time to the second plus the unpadded millisecond. The 19-character
        ' time text plus at least one millisecond digit always reaches 20 characters, so the
        ' Substring below cannot fail.
        gupdchk(0) = dtkstnow.ToString("yyyy/MM/dd HH:mm:ss") & dtkstnow.Millisecond
        ' Example: a time ending 12:34:56 with millisecond 457 gives 22 characters, which are cut
        ' back to text ending "12:34:564". Millisecond 7 gives exactly 20 characters, ending
        ' "12:34:567".
        gupdchk(0) = gupdchk(0).Substring(0, 20)

        Try
            ' Sql_Update_Set_01 reads gupdchk(0) as the new value and gupdchk(1) as the expected
            ' old value, so slot 0 must be set above before this call.
            Sql = Sql_Update_Set_01()

            ' The WHERE clause requires UPDCHK to equal the token read earlier. A zero count means
            ' the row was changed since then or no longer exists, and the thrown message reaches
            ' the user through the caller.
            If db.ExecuteSql5(Sql, -1) = 0 Then
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            End If

            ' After a successful update, the written token becomes the expected one, so a second
            ' save in the same session matches the row again. Data_Set then reloads the same value
            ' through Gamen_Set.
            gupdchk(1) = gupdchk(0)
            Session("UpdChk") = gupdchk

            strReturnValue = True
        Catch ex As Exception
            Dim IPAddress As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim br As String = Request.Browser.Browser & Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, IPAddress, br, guserid, "別N画面年21", ClassName, ex.Source, ex.Message))
            ' Rethrown so that the caller rolls the transaction back.
            Throw (ex)
        End Try

        Return strReturnValue
    End Function

    '=====================================================================
    ' Sql_Select_Set(検索SQL作成)
    '---------------------------------------------------------------------
    ' 機能：画面表示用のSELECT文を作成する
    ' 引数：なし
    '  戻値：SQL文字列
    '=====================================================================
    Private Function Sql_Select_Set() As String
        ' Builds the single-row SELECT. Each column is aliased with a tb1_ prefix and Gamen_Set
        ' reads by those aliases, so a column added here needs its alias read there, and the
        ' reverse.
        Dim strSQL As String = ""

        strSQL = "select "
        '①　現年分
        strSQL = strSQL & " tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.区分 as tb1_区分"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        ''Ｋ_1
        strSQL = strSQL & ",tb1.N_3 as tb1_N_3"
        strSQL = strSQL & ",tb1.N_4 as tb1_N_4"
        ''Ｋ_2
        strSQL = strSQL & ",tb1.N_12 as tb1_N_12"
        strSQL = strSQL & ",tb1.N_14 as tb1_N_14"
        strSQL = strSQL & ",tb1.N_15 as tb1_N_15"
        ''Ｋ_3
        strSQL = strSQL & ",tb1.N_22 as tb1_N_22"
        strSQL = strSQL & ",tb1.N_23 as tb1_N_23"
        strSQL = strSQL & ",tb1.N_25 as tb1_N_25"
        ''Ｋ_4
        strSQL = strSQL & ",tb1.N_32 as tb1_N_32"
        strSQL = strSQL & ",tb1.N_33 as tb1_N_33"
        strSQL = strSQL & ",tb1.N_34 as tb1_N_34"
        ''Ｋ_5
        strSQL = strSQL & ",tb1.N_42 as tb1_N_42"
        strSQL = strSQL & ",tb1.N_43 as tb1_N_43"
        strSQL = strSQL & ",tb1.N_44 as tb1_N_44"
        strSQL = strSQL & ",tb1.N_45 as tb1_N_45"
        ''Ｋ_4A
        strSQL = strSQL & ",tb1.N_52 as tb1_N_52"
        strSQL = strSQL & ",tb1.N_53 as tb1_N_53"
        strSQL = strSQL & ",tb1.N_54 as tb1_N_54"
        strSQL = strSQL & ",tb1.N_55 as tb1_N_55"
        ''Ｋ_6A
        strSQL = strSQL & ",tb1.N_63 as tb1_N_63"
        strSQL = strSQL & ",tb1.N_64 as tb1_N_64"
        strSQL = strSQL & ",tb1.N_65 as tb1_N_65"
        ''Ｋ_4B
        strSQL = strSQL & ",tb1.N_41A as tb1_N_41A"
        strSQL = strSQL & ",tb1.N_43A as tb1_N_43A"
        strSQL = strSQL & ",tb1.N_44A as tb1_N_44A"
        ''Ｋ_8A
        strSQL = strSQL & ",tb1.N_82 as tb1_N_82"
        strSQL = strSQL & ",tb1.N_83 as tb1_N_83"
        strSQL = strSQL & ",tb1.N_85 as tb1_N_85"

        ' Column order in the list does not matter, because the reader is accessed by alias name,
        ' not by position.
        strSQL = strSQL & ",tb1.N_13 as tb1_N_13"
        strSQL = strSQL & ",tb1.N_24 as tb1_N_24"
        strSQL = strSQL & ",tb1.N_35 as tb1_N_35"
        strSQL = strSQL & ",tb1.N_62 as tb1_N_62"
        strSQL = strSQL & ",tb1.N_42A as tb1_N_42A"
        strSQL = strSQL & ",tb1.N_84 as tb1_N_84"
        strSQL = strSQL & ",tb1.N_2 as tb1_N_2"
        'Ｋ_8
        strSQL = strSQL & ",tb1.N_102 as tb1_N_102"
        strSQL = strSQL & ",tb1.N_103 as tb1_N_103"
        strSQL = strSQL & ",tb1.N_104 as tb1_N_104"
        strSQL = strSQL & ",tb1.N_105 as tb1_N_105"
        '②　その他"
        strSQL = strSQL & ",tb1.N_111 as tb1_N_111"
        strSQL = strSQL & ",tb1.N_112 as tb1_N_112"
        strSQL = strSQL & ",tb1.N_113 as tb1_N_113"
        strSQL = strSQL & ",tb1.N_114 as tb1_N_114"
        strSQL = strSQL & ",tb1.N_115 as tb1_N_115"
        '備考項目
        strSQL = strSQL & ",tb1.N_901 as tb1_N_901"
        strSQL = strSQL & ",tb1.N_902 as tb1_N_902"
        strSQL = strSQL & ",tb1.N_903 as tb1_N_903"

        'Ｋ_5A
        strSQL = strSQL & ",tb1.N_45A as tb1_N_45A"
        strSQL = strSQL & ",tb1.N_46A as tb1_N_46A"
        strSQL = strSQL & ",tb1.N_47A as tb1_N_47A"
        strSQL = strSQL & ",tb1.N_48A as tb1_N_48A"
        'Ｋ_10A
        strSQL = strSQL & ",tb1.N_103A as tb1_N_103A"
        strSQL = strSQL & ",tb1.N_104A as tb1_N_104A"
        strSQL = strSQL & ",tb1.N_105A as tb1_N_105A"
        strSQL = strSQL & ",tb1.N_106A as tb1_N_106A"
        strSQL = strSQL & ",tb1.N_107A as tb1_N_107A"
        'Ｋ_6
        strSQL = strSQL & ",tb1.N_102A as tb1_N_102A"
        strSQL = strSQL & ",tb1.N_101A as tb1_N_101A"
        strSQL = strSQL & ",tb1.N_61A as tb1_N_61A"
        strSQL = strSQL & ",tb1.N_62A as tb1_N_62A"
        strSQL = strSQL & ",tb1.N_63A as tb1_N_63A"
        strSQL = strSQL & ",tb1.N_64A as tb1_N_64A"

        strSQL = strSQL & ",tb1.N_5 as tb1_N_5"
        '①　現年分
        strSQL = strSQL & ",tb1.N_91A as tb1_N_91A"
        strSQL = strSQL & ",tb1.N_92A as tb1_N_92A"
        strSQL = strSQL & ",tb1.N_93A as tb1_N_93A"
        strSQL = strSQL & ",tb1.N_94A as tb1_N_94A"

        ' The row's token, which Gamen_Set stores in gupdchk(1) for the next UPDATE.
        strSQL = strSQL & ",tb1.UPDCHK as tb1_UPDCHK"
        ' The WHERE below puts the codes and gikbn1 in as bare numbers, and gﾈﾝﾄﾞ as quoted text
        ' made by VB string concatenation. Sql_Update_Set_01 and the delete in 戻るボタン_Click build
        ' the same condition, so all three must stay in step to address one row.
        strSQL = strSQL & " from 別表N年 as tb1"

        ''2017/06/04 変数名の変更
        strSQL = strSQL & "  where  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString &
                        " = tb1.TCD and  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString &
                        " = tb1.HCD and   '" & gﾈﾝﾄﾞ & "' = tb1.NENDO  and  tb1.区分 =  " & gikbn1

        strSQL = strSQL & ";"

        Return strSQL
    End Function


    '=====================================================================
    ' Gamen_Set(データコントロールセット)
    '---------------------------------------------------------------------
    ' 機能：データベースから取得したデータを各コントロールへセットする
    ' 引数：Rd     : DBから取得したデータセットオブジェクト
    '  戻値：なし
    '=====================================================================
    Private Function Gamen_Set(ByVal Rd As OdbcDataReader) As Boolean
        '返還決定額、その他
        'Ｋ_1
        N_2.Text = IIf(IsDBNull(Rd.Item("tb1_N_2")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_2")), "0")
        ' Null numeric columns show as "0". Other values pass through the pattern
        ' "###,###,###,##0", which groups thousands and drops decimals: 1234567.6 shows as
        ' "1,234,568", and 0 still shows as "0".
        N_3.Text = IIf(IsDBNull(Rd.Item("tb1_N_3")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_3")), "0")
        N_4.Text = IIf(IsDBNull(Rd.Item("tb1_N_4")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_4")), "0")
        ' N_5 is loaded although hidden; Gamen_Check replaces it with 0 before any save.
        N_5.Text = IIf(IsDBNull(Rd.Item("tb1_N_5")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_5")), "0")
        'Ｋ_2
        N_12.Text = IIf(IsDBNull(Rd.Item("tb1_N_12")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_12")), "0")
        N_13.Text = IIf(IsDBNull(Rd.Item("tb1_N_13")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_13")), "0")
        N_14.Text = IIf(IsDBNull(Rd.Item("tb1_N_14")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_14")), "0")
        N_15.Text = IIf(IsDBNull(Rd.Item("tb1_N_15")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_15")), "0")
        'Ｋ_3
        N_22.Text = IIf(IsDBNull(Rd.Item("tb1_N_22")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_22")), "0")
        N_23.Text = IIf(IsDBNull(Rd.Item("tb1_N_23")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_23")), "0")
        N_24.Text = IIf(IsDBNull(Rd.Item("tb1_N_24")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_24")), "0")
        N_25.Text = IIf(IsDBNull(Rd.Item("tb1_N_25")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_25")), "0")
        'Ｋ_4
        N_32.Text = IIf(IsDBNull(Rd.Item("tb1_N_32")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_32")), "0")
        N_33.Text = IIf(IsDBNull(Rd.Item("tb1_N_33")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_33")), "0")
        N_34.Text = IIf(IsDBNull(Rd.Item("tb1_N_34")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_34")), "0")
        N_35.Text = IIf(IsDBNull(Rd.Item("tb1_N_35")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_35")), "0")
        'Ｋ_5
        N_42.Text = IIf(IsDBNull(Rd.Item("tb1_N_42")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_42")), "0")
        N_43.Text = IIf(IsDBNull(Rd.Item("tb1_N_43")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_43")), "0")
        N_44.Text = IIf(IsDBNull(Rd.Item("tb1_N_44")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_44")), "0")
        N_45.Text = IIf(IsDBNull(Rd.Item("tb1_N_45")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_45")), "0")
        'Ｋ_6
        N_61A.Text = IIf(IsDBNull(Rd.Item("tb1_N_61A")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_61A")), "0")
        N_62A.Text = IIf(IsDBNull(Rd.Item("tb1_N_62A")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_62A")), "0")
        N_63A.Text = IIf(IsDBNull(Rd.Item("tb1_N_63A")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_63A")), "0")
        N_64A.Text = IIf(IsDBNull(Rd.Item("tb1_N_64A")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_64A")), "0")
        'Ｋ_8
        N_102.Text = IIf(IsDBNull(Rd.Item("tb1_N_102")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_102")), "0")
        N_103.Text = IIf(IsDBNull(Rd.Item("tb1_N_103")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_103")), "0")
        N_104.Text = IIf(IsDBNull(Rd.Item("tb1_N_104")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_104")), "0")
        N_105.Text = IIf(IsDBNull(Rd.Item("tb1_N_105")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_105")), "0")

        'Ｋ_4A
        N_52.Text = IIf(IsDBNull(Rd.Item("tb1_N_52")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_52")), "0")
        N_53.Text = IIf(IsDBNull(Rd.Item("tb1_N_53")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_53")), "0")
        N_54.Text = IIf(IsDBNull(Rd.Item("tb1_N_54")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_54")), "0")
        N_55.Text = IIf(IsDBNull(Rd.Item("tb1_N_55")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_55")), "0")
        'Ｋ_6A
        N_62.Text = IIf(IsDBNull(Rd.Item("tb1_N_62")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_62")), "0")
        N_63.Text = IIf(IsDBNull(Rd.Item("tb1_N_63")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_63")), "0")
        N_64.Text = IIf(IsDBNull(Rd.Item("tb1_N_64")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_64")), "0")
        N_65.Text = IIf(IsDBNull(Rd.Item("tb1_N_65")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_65")), "0")
        'Ｋ_4B
        N_41A.Text = IIf(IsDBNull(Rd.Item("tb1_N_41A")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_41A")), "0")
        N_42A.Text = IIf(IsDBNull(Rd.Item("tb1_N_42A")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_42A")), "0")
        N_43A.Text = IIf(IsDBNull(Rd.Item("tb1_N_43A")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_43A")), "0")
        N_44A.Text = IIf(IsDBNull(Rd.Item("tb1_N_44A")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_44A")), "0")
        'Ｋ_5A
        N_45A.Text = IIf(IsDBNull(Rd.Item("tb1_N_45A")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_45A")), "0")
        N_46A.Text = IIf(IsDBNull(Rd.Item("tb1_N_46A")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_46A")), "0")
        N_47A.Text = IIf(IsDBNull(Rd.Item("tb1_N_47A")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_47A")), "0")
        N_48A.Text = IIf(IsDBNull(Rd.Item("tb1_N_48A")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_48A")), "0")
        'Ｋ_8A
        N_82.Text = IIf(IsDBNull(Rd.Item("tb1_N_82")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_82")), "0")
        N_83.Text = IIf(IsDBNull(Rd.Item("tb1_N_83")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_83")), "0")
        N_84.Text = IIf(IsDBNull(Rd.Item("tb1_N_84")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_84")), "0")
        N_85.Text = IIf(IsDBNull(Rd.Item("tb1_N_85")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_85")), "0")
        ''①　現年分
        N_91A.Text = IIf(IsDBNull(Rd.Item("tb1_N_91A")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_91A")), "0")
        N_92A.Text = IIf(IsDBNull(Rd.Item("tb1_N_92A")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_92A")), "0")
        N_93A.Text = IIf(IsDBNull(Rd.Item("tb1_N_93A")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_93A")), "0")
        N_94A.Text = IIf(IsDBNull(Rd.Item("tb1_N_94A")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_94A")), "0")

        'Ｋ_11
        N_111.Text = IIf(IsDBNull(Rd.Item("tb1_N_111")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_111")), "0")
        N_112.Text = IIf(IsDBNull(Rd.Item("tb1_N_112")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_112")), "0")
        N_113.Text = IIf(IsDBNull(Rd.Item("tb1_N_113")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_113")), "0")
        N_114.Text = IIf(IsDBNull(Rd.Item("tb1_N_114")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_114")), "0")
        N_115.Text = IIf(IsDBNull(Rd.Item("tb1_N_115")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_115")), "0")
        'Ｋ_10A
        N_101A.Text = IIf(IsDBNull(Rd.Item("tb1_N_101A")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_101A")), "0")
        N_102A.Text = IIf(IsDBNull(Rd.Item("tb1_N_102A")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_102A")), "0")
        N_103A.Text = IIf(IsDBNull(Rd.Item("tb1_N_103A")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_103A")), "0")
        N_104A.Text = IIf(IsDBNull(Rd.Item("tb1_N_104A")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_104A")), "0")
        N_105A.Text = IIf(IsDBNull(Rd.Item("tb1_N_105A")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_105A")), "0")
        N_106A.Text = IIf(IsDBNull(Rd.Item("tb1_N_106A")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_106A")), "0")
        N_107A.Text = IIf(IsDBNull(Rd.Item("tb1_N_107A")) = False, String.Format("{0:###,###,###,##0}", Rd.Item("tb1_N_107A")), "0")

        '割当額
        '返還決済充当額（①現年分）
        N_901.Text = IIf(IsDBNull(Rd.Item("tb1_N_901")) = False, Rd.Item("tb1_N_901"), "")
        '返還決済充当額（②その他）
        N_902.Text = IIf(IsDBNull(Rd.Item("tb1_N_902")) = False, Rd.Item("tb1_N_902"), "")

        '減額分（②その他）
        N_903.Text = IIf(IsDBNull(Rd.Item("tb1_N_903")) = False, Rd.Item("tb1_N_903"), "")


        ' Repeats the master lookups from Page_Load, here written without spaces around the equals
        ' signs.
        TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD=" & TCD.Text, "")
        HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD=" & TCD.Text & " And HCD=" & HCD.Text, "")

        ' An empty slot 0 means no write is pending. Slot 1 takes the row's UPDCHK, which is
        ' assigned without a null check, so the column is expected to hold a value.
        gupdchk(0) = ""
        gupdchk(1) = Rd.Item("tb1_UPDCHK")
        ' Stored in the session so that the register button's postback restores this token in
        ' Page_Load.
        Session("UpdChk") = gupdchk
        Return True
    End Function

    '=====================================================================
    ' Gamen_Check(データチェック)
    '---------------------------------------------------------------------
    ' 機能：データチェックを行う
    ' 引数：なし
    '  戻値：true: 処理成功, false: 処理失敗
    '=====================================================================
    Private Function Gamen_Check() As Boolean
        ' Every numeric box is handled the same way. Full-width characters become half-width, text
        ' that does not parse becomes "0" with the first such box remembered, and parseable text
        ' is reformatted with grouping. All boxes are processed even after an error. Then the
        ' remarks are trimmed, N_5 is zeroed and the four totals are recomputed, so the screen is
        ' consistent whether or not the check passes.
        Dim blnReturnValue As Boolean
        ' Becomes True at the first invalid box and stays True, so focusTxt names the earliest
        ' failing box in this method's order.
        Dim focusFlg As Boolean = False
        Dim focusTxt As TextBox = Nothing
        '全角を半角へ
        'Ｋ_1
        N_2.Text = StrConv(N_2.Text, VbStrConv.Narrow, 0)
        ' Example: "１２ａ" narrows to "12a", fails to parse and becomes "0"; "１２００" narrows to
        ' "1200" and is shown as "1,200".
        If IsNumeric(N_2.Text) = False Then
            ' The Integer 0 is converted to the text "0", which parses cleanly later, both in the
            ' totals and in Sql_Update_Set_01.
            N_2.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_2
            End If
        Else
            ' The pattern rounds away any fraction, so "1234.7" shows as "1,235", and the UPDATE
            ' later stores 1235.
            N_2.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_2.Text))
        End If

        N_3.Text = StrConv(N_3.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_3.Text) = False Then
            N_3.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_3
            End If
        Else
            N_3.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_3.Text))
        End If

        N_4.Text = StrConv(N_4.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_4.Text) = False Then
            N_4.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_4
            End If
        Else
            N_4.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_4.Text))
        End If
        'Ｋ_2
        N_12.Text = StrConv(N_12.Text, VbStrConv.Narrow, 0)
        ' N_12 to N_15 feed the totals N_91A, N_92A, N_93A and N_94A, one box each, in that order.
        If IsNumeric(N_12.Text) = False Then
            N_12.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_12
            End If
        Else
            N_12.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_12.Text))
        End If

        N_13.Text = StrConv(N_13.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_13.Text) = False Then
            N_13.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_13
            End If
        Else
            N_13.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_13.Text))
        End If


        N_14.Text = StrConv(N_14.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_14.Text) = False Then
            N_14.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_14
            End If
        Else
            N_14.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_14.Text))
        End If

        N_15.Text = StrConv(N_15.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_15.Text) = False Then
            N_15.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_15
            End If
        Else
            N_15.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_15.Text))
        End If

        'Ｋ_3
        N_22.Text = StrConv(N_22.Text, VbStrConv.Narrow, 0)
        ' N_22 to N_25 feed the four totals in the same column order.
        If IsNumeric(N_22.Text) = False Then
            N_22.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_22
            End If
        Else
            N_22.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_22.Text))
        End If

        N_23.Text = StrConv(N_23.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_23.Text) = False Then
            N_23.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_23
            End If
        Else
            N_23.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_23.Text))
        End If


        N_24.Text = StrConv(N_24.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_24.Text) = False Then
            N_24.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_24
            End If
        Else
            N_24.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_24.Text))
        End If


        N_25.Text = StrConv(N_25.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_25.Text) = False Then
            N_25.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_25
            End If
        Else
            N_25.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_25.Text))
        End If

        'Ｋ_4
        N_32.Text = StrConv(N_32.Text, VbStrConv.Narrow, 0)
        ' N_32 to N_35 likewise give one addend to each total.
        If IsNumeric(N_32.Text) = False Then
            N_32.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_32
            End If
        Else
            N_32.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_32.Text))
        End If


        N_33.Text = StrConv(N_33.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_33.Text) = False Then
            N_33.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_33
            End If
        Else
            N_33.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_33.Text))
        End If

        N_34.Text = StrConv(N_34.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_34.Text) = False Then
            N_34.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_34
            End If
        Else
            N_34.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_34.Text))
        End If


        N_35.Text = StrConv(N_35.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_35.Text) = False Then
            N_35.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_35
            End If
        Else
            N_35.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_35.Text))
        End If
        'Ｋ_5
        N_42.Text = StrConv(N_42.Text, VbStrConv.Narrow, 0)
        ' N_42 to N_45 likewise give one addend to each total.
        If IsNumeric(N_42.Text) = False Then
            N_42.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_42
            End If
        Else
            N_42.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_42.Text))
        End If

        N_43.Text = StrConv(N_43.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_43.Text) = False Then
            N_43.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_43
            End If
        Else
            N_43.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_43.Text))
        End If


        N_44.Text = StrConv(N_44.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_44.Text) = False Then
            N_44.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_44
            End If
        Else
            N_44.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_44.Text))
        End If


        N_45.Text = StrConv(N_45.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_45.Text) = False Then
            N_45.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_45
            End If
        Else
            N_45.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_45.Text))
        End If
        'Ｋ_6
        N_61A.Text = StrConv(N_61A.Text, VbStrConv.Narrow, 0)
        ' This group uses N_61A to N_64A, not N_62 to N_65; those belong to the Ｋ_6A group further
        ' down.
        If IsNumeric(N_61A.Text) = False Then
            N_61A.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_61A
            End If
        Else
            N_61A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_61A.Text))
        End If

        N_62A.Text = StrConv(N_62A.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_62A.Text) = False Then
            N_62A.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_62A
            End If
        Else
            N_62A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_62A.Text))
        End If

        N_63A.Text = StrConv(N_63A.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_63A.Text) = False Then
            N_63A.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_63A
            End If
        Else
            N_63A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_63A.Text))
        End If


        N_64A.Text = StrConv(N_64A.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_64A.Text) = False Then
            N_64A.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_64A
            End If
        Else
            N_64A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_64A.Text))
        End If

        'Ｋ_8
        N_102.Text = StrConv(N_102.Text, VbStrConv.Narrow, 0)
        ' N_102 to N_105 feed the four totals; N_102A to N_105A in the Ｋ_10A group are separate
        ' boxes.
        If IsNumeric(N_102.Text) = False Then
            N_102.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_102
            End If
        Else
            N_102.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_102.Text))
        End If

        N_103.Text = StrConv(N_103.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_103.Text) = False Then
            N_103.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_103
            End If
        Else
            N_103.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_103.Text))
        End If


        N_104.Text = StrConv(N_104.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_104.Text) = False Then
            N_104.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_104
            End If
        Else
            N_104.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_104.Text))
        End If


        N_105.Text = StrConv(N_105.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_105.Text) = False Then
            N_105.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_105
            End If
        Else
            N_105.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_105.Text))
        End If


        'Ｋ_4A
        N_52.Text = StrConv(N_52.Text, VbStrConv.Narrow, 0)
        ' N_52 to N_55 feed the four totals.
        If IsNumeric(N_52.Text) = False Then
            N_52.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_52
            End If
        Else
            N_52.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_52.Text))
        End If

        N_53.Text = StrConv(N_53.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_53.Text) = False Then
            N_53.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_53
            End If
        Else
            N_53.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_53.Text))
        End If


        N_54.Text = StrConv(N_54.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_54.Text) = False Then
            N_54.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_54
            End If
        Else
            N_54.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_54.Text))
        End If


        N_55.Text = StrConv(N_55.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_55.Text) = False Then
            N_55.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_55
            End If
        Else
            N_55.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_55.Text))
        End If
        'Ｋ_6A
        N_62.Text = StrConv(N_62.Text, VbStrConv.Narrow, 0)
        ' N_62 to N_65 feed the four totals.
        If IsNumeric(N_62.Text) = False Then
            N_62.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_62
            End If
        Else
            N_62.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_62.Text))
        End If


        N_63.Text = StrConv(N_63.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_63.Text) = False Then
            N_63.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_63
            End If
        Else
            N_63.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_63.Text))
        End If


        N_64.Text = StrConv(N_64.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_64.Text) = False Then
            N_64.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_64
            End If
        Else
            N_64.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_64.Text))
        End If


        N_65.Text = StrConv(N_65.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_65.Text) = False Then
            N_65.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_65
            End If
        Else
            N_65.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_65.Text))
        End If
        'Ｋ_4B
        N_41A.Text = StrConv(N_41A.Text, VbStrConv.Narrow, 0)
        ' N_41A to N_44A feed the four totals.
        If IsNumeric(N_41A.Text) = False Then
            N_41A.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_41A
            End If
        Else
            N_41A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_41A.Text))
        End If


        N_42A.Text = StrConv(N_42A.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_42A.Text) = False Then
            N_42A.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_42A
            End If
        Else
            N_42A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_42A.Text))
        End If


        N_43A.Text = StrConv(N_43A.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_43A.Text) = False Then
            N_43A.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_43A
            End If
        Else
            N_43A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_43A.Text))
        End If

        N_44A.Text = StrConv(N_44A.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_44A.Text) = False Then
            N_44A.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_44A
            End If
        Else
            N_44A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_44A.Text))
        End If
        'Ｋ_5A
        N_45A.Text = StrConv(N_45A.Text, VbStrConv.Narrow, 0)
        ' N_45A to N_48A feed the four totals.
        If IsNumeric(N_45A.Text) = False Then
            N_45A.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_45A
            End If
        Else
            N_45A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_45A.Text))
        End If

        N_46A.Text = StrConv(N_46A.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_46A.Text) = False Then
            N_46A.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_46A
            End If
        Else
            N_46A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_46A.Text))
        End If

        N_47A.Text = StrConv(N_47A.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_47A.Text) = False Then
            N_47A.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_47A
            End If
        Else
            N_47A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_47A.Text))
        End If

        N_48A.Text = StrConv(N_48A.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_48A.Text) = False Then
            N_48A.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_48A
            End If
        Else
            N_48A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_48A.Text))
        End If
        'Ｋ_8A
        N_82.Text = StrConv(N_82.Text, VbStrConv.Narrow, 0)
        ' N_82 to N_85 are the last addends of each total.
        If IsNumeric(N_82.Text) = False Then
            N_82.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_82
            End If
        Else
            N_82.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_82.Text))
        End If

        N_83.Text = StrConv(N_83.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_83.Text) = False Then
            N_83.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_83
            End If
        Else
            N_83.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_83.Text))
        End If


        N_84.Text = StrConv(N_84.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_84.Text) = False Then
            N_84.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_84
            End If
        Else
            N_84.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_84.Text))
        End If


        N_85.Text = StrConv(N_85.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_85.Text) = False Then
            N_85.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_85
            End If
        Else
            N_85.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_85.Text))
        End If

        'Ｋ_11
        N_111.Text = StrConv(N_111.Text, VbStrConv.Narrow, 0)
        ' N_111 to N_115 are validated and saved, but they are not part of any total.
        If IsNumeric(N_111.Text) = False Then
            N_111.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_111
            End If
        Else
            N_111.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_111.Text))
        End If


        N_112.Text = StrConv(N_112.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_112.Text) = False Then
            N_112.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_112
            End If
        Else
            N_112.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_112.Text))
        End If

        N_113.Text = StrConv(N_113.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_113.Text) = False Then
            N_113.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_113
            End If
        Else
            N_113.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_113.Text))
        End If

        N_114.Text = StrConv(N_114.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_114.Text) = False Then
            N_114.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_114
            End If
        Else
            N_114.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_114.Text))
        End If

        N_115.Text = StrConv(N_115.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_115.Text) = False Then
            N_115.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_115
            End If
        Else
            N_115.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_115.Text))
        End If

        'Ｋ_10A
        N_101A.Text = StrConv(N_101A.Text, VbStrConv.Narrow, 0)
        ' N_101A to N_107A are likewise validated and saved without entering the totals.
        If IsNumeric(N_101A.Text) = False Then
            N_101A.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_101A
            End If
        Else
            N_101A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_101A.Text))
        End If

        N_102A.Text = StrConv(N_102A.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_102A.Text) = False Then
            N_102A.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_102A
            End If
        Else
            N_102A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_102A.Text))
        End If

        N_103A.Text = StrConv(N_103A.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_103A.Text) = False Then
            N_103A.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_103A
            End If
        Else
            N_103A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_103A.Text))
        End If

        N_104A.Text = StrConv(N_104A.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_104A.Text) = False Then
            N_104A.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_104A
            End If
        Else
            N_104A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_104A.Text))
        End If

        N_105A.Text = StrConv(N_105A.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_105A.Text) = False Then
            N_105A.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_105A
            End If
        Else
            N_105A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_105A.Text))
        End If

        N_106A.Text = StrConv(N_106A.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_106A.Text) = False Then
            N_106A.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_106A
            End If
        Else
            N_106A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_106A.Text))
        End If

        N_107A.Text = StrConv(N_107A.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_107A.Text) = False Then
            N_107A.Text = 0
            If focusFlg = False Then
                focusFlg = True
                focusTxt = N_107A
            End If
        Else
            N_107A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_107A.Text))
        End If
        'Ｋ_10A終了
        '備考
        '返還未済額（①現年分）
        N_901.Text = cm.StrCut(N_901.Text, N_901.MaxLength)
        '返還決済充当額（②その他）
        N_902.Text = cm.StrCut(N_902.Text, N_902.MaxLength)
        '減額分（②その他）
        N_903.Text = cm.StrCut(N_903.Text, N_903.MaxLength)

        ' The hidden N_5 is forced to 0, so whatever it held adds nothing to N_94A and is saved as
        ' 0.
        N_5.Text = String.Format("{0:###,###,###,##0}", 0)

        ' Every addend is now either "0" or grouped digits, which Decimal.Parse reads back, so
        ' these sums cannot fail. For instance, N_2 "1,000" plus N_12 "250", with the rest 0,
        ' gives "1,250".
        N_91A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_2.Text) + Decimal.Parse(N_12.Text) +
                                   Decimal.Parse(N_22.Text) + Decimal.Parse(N_32.Text) +
                                   Decimal.Parse(N_42.Text) + Decimal.Parse(N_61A.Text) +
                                   Decimal.Parse(N_102.Text) + Decimal.Parse(N_52.Text) +
                                   Decimal.Parse(N_62.Text) + Decimal.Parse(N_41A.Text) +
                                   Decimal.Parse(N_45A.Text) + Decimal.Parse(N_82.Text))
        ' Sums the third box of each group.
        N_92A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_3.Text) + Decimal.Parse(N_13.Text) +
                                   Decimal.Parse(N_23.Text) + Decimal.Parse(N_33.Text) +
                                   Decimal.Parse(N_43.Text) + Decimal.Parse(N_62A.Text) +
                                   Decimal.Parse(N_103.Text) + Decimal.Parse(N_53.Text) +
                                   Decimal.Parse(N_63.Text) + Decimal.Parse(N_42A.Text) +
                                   Decimal.Parse(N_46A.Text) + Decimal.Parse(N_83.Text))
        ' Sums the fourth box of each group.
        N_93A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_4.Text) + Decimal.Parse(N_14.Text) +
                                   Decimal.Parse(N_24.Text) + Decimal.Parse(N_34.Text) +
                                   Decimal.Parse(N_44.Text) + Decimal.Parse(N_63A.Text) +
                                   Decimal.Parse(N_104.Text) + Decimal.Parse(N_54.Text) +
                                   Decimal.Parse(N_64.Text) + Decimal.Parse(N_43A.Text) +
                                   Decimal.Parse(N_47A.Text) + Decimal.Parse(N_84.Text))
        ' Sums the fifth box of each group, starting with the zeroed N_5.
        N_94A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_5.Text) + Decimal.Parse(N_15.Text) +
                                   Decimal.Parse(N_25.Text) + Decimal.Parse(N_35.Text) +
                                   Decimal.Parse(N_45.Text) + Decimal.Parse(N_64A.Text) +
                                   Decimal.Parse(N_105.Text) + Decimal.Parse(N_55.Text) +
                                   Decimal.Parse(N_65.Text) + Decimal.Parse(N_44A.Text) +
                                   Decimal.Parse(N_48A.Text) + Decimal.Parse(N_85.Text))

        ' One alert covers all invalid boxes. Those boxes already show 0, and focus goes to the
        ' first of them.
        If focusFlg = True Then
            JMsgBox("データチェック", "入力内容を確認して下さい。")
            focusTxt.Focus()
            ' False stops 登録ボタン_Click before any database work.
            blnReturnValue = False
        Else
            blnReturnValue = True
        End If

        Return blnReturnValue
    End Function

    Private Function Sql_Update_Set_01() As String
        ' Each numeric box is parsed back from its grouped text and written as a plain number, so
        ' "1,235" becomes 1235. The method relies on Gamen_Check having run and on Data_Update
        ' having set gupdchk(0).
        Dim strSQL As String = ""

        strSQL = "UPDATE 別表N年 SET "
        'Ｋ_1
        strSQL = strSQL & " N_2 =  " & Decimal.Parse(N_2.Text).ToString
        strSQL = strSQL & ",N_3 =  " & Decimal.Parse(N_3.Text).ToString
        strSQL = strSQL & ",N_4 =  " & Decimal.Parse(N_4.Text).ToString
        ' Always 0 here, because Gamen_Check set N_5 so.
        strSQL = strSQL & ",N_5 =  " & Decimal.Parse(N_5.Text).ToString
        'Ｋ_2
        strSQL = strSQL & ",N_12 =  " & Decimal.Parse(N_12.Text).ToString
        strSQL = strSQL & ",N_13 =  " & Decimal.Parse(N_13.Text).ToString
        strSQL = strSQL & ",N_14 =  " & Decimal.Parse(N_14.Text).ToString
        strSQL = strSQL & ",N_15 =  " & Decimal.Parse(N_15.Text).ToString
        'Ｋ_3
        strSQL = strSQL & ",N_22 =  " & Decimal.Parse(N_22.Text).ToString
        strSQL = strSQL & ",N_23 =  " & Decimal.Parse(N_23.Text).ToString
        strSQL = strSQL & ",N_24 =  " & Decimal.Parse(N_24.Text).ToString
        strSQL = strSQL & ",N_25 =  " & Decimal.Parse(N_25.Text).ToString
        'Ｋ_4
        strSQL = strSQL & ",N_32 =  " & Decimal.Parse(N_32.Text).ToString
        strSQL = strSQL & ",N_33 =  " & Decimal.Parse(N_33.Text).ToString
        strSQL = strSQL & ",N_34 =  " & Decimal.Parse(N_34.Text).ToString
        strSQL = strSQL & ",N_35 =  " & Decimal.Parse(N_35.Text).ToString
        'Ｋ_5
        strSQL = strSQL & ",N_42 =  " & Decimal.Parse(N_42.Text).ToString
        strSQL = strSQL & ",N_43 =  " & Decimal.Parse(N_43.Text).ToString
        strSQL = strSQL & ",N_44 =  " & Decimal.Parse(N_44.Text).ToString
        strSQL = strSQL & ",N_45 =  " & Decimal.Parse(N_45.Text).ToString
        'Ｋ_6
        strSQL = strSQL & ",N_61A =  " & Decimal.Parse(N_61A.Text).ToString
        strSQL = strSQL & ",N_62A =  " & Decimal.Parse(N_62A.Text).ToString
        strSQL = strSQL & ",N_63A =  " & Decimal.Parse(N_63A.Text).ToString
        strSQL = strSQL & ",N_64A =  " & Decimal.Parse(N_64A.Text).ToString
        'Ｋ_8
        strSQL = strSQL & ",N_102 =  " & Decimal.Parse(N_102.Text).ToString
        strSQL = strSQL & ",N_103 =  " & Decimal.Parse(N_103.Text).ToString
        strSQL = strSQL & ",N_104 =  " & Decimal.Parse(N_104.Text).ToString
        strSQL = strSQL & ",N_105 =  " & Decimal.Parse(N_105.Text).ToString
        'Ｋ_4A
        strSQL = strSQL & ",N_52 =  " & Decimal.Parse(N_52.Text).ToString
        strSQL = strSQL & ",N_53 =  " & Decimal.Parse(N_53.Text).ToString
        strSQL = strSQL & ",N_54 =  " & Decimal.Parse(N_54.Text).ToString
        strSQL = strSQL & ",N_55 =  " & Decimal.Parse(N_55.Text).ToString
        'Ｋ_6A
        strSQL = strSQL & ",N_62 =  " & Decimal.Parse(N_62.Text).ToString
        strSQL = strSQL & ",N_63 =  " & Decimal.Parse(N_63.Text).ToString
        strSQL = strSQL & ",N_64 =  " & Decimal.Parse(N_64.Text).ToString
        strSQL = strSQL & ",N_65 =  " & Decimal.Parse(N_65.Text).ToString
        'Ｋ_4B
        strSQL = strSQL & ",N_41A =  " & Decimal.Parse(N_41A.Text).ToString
        strSQL = strSQL & ",N_42A =  " & Decimal.Parse(N_42A.Text).ToString
        strSQL = strSQL & ",N_43A =  " & Decimal.Parse(N_43A.Text).ToString
        strSQL = strSQL & ",N_44A =  " & Decimal.Parse(N_44A.Text).ToString
        'Ｋ_5A
        strSQL = strSQL & ",N_45A =  " & Decimal.Parse(N_45A.Text).ToString
        strSQL = strSQL & ",N_46A =  " & Decimal.Parse(N_46A.Text).ToString
        strSQL = strSQL & ",N_47A =  " & Decimal.Parse(N_47A.Text).ToString
        strSQL = strSQL & ",N_48A =  " & Decimal.Parse(N_48A.Text).ToString
        'Ｋ_8A
        strSQL = strSQL & ",N_82 =  " & Decimal.Parse(N_82.Text).ToString
        strSQL = strSQL & ",N_83 =  " & Decimal.Parse(N_83.Text).ToString
        strSQL = strSQL & ",N_84 =  " & Decimal.Parse(N_84.Text).ToString
        strSQL = strSQL & ",N_85 =  " & Decimal.Parse(N_85.Text).ToString
        '①　現年分
        strSQL = strSQL & ",N_91A =  " & Decimal.Parse(N_91A.Text).ToString
        strSQL = strSQL & ",N_92A =  " & Decimal.Parse(N_92A.Text).ToString
        strSQL = strSQL & ",N_93A =  " & Decimal.Parse(N_93A.Text).ToString
        strSQL = strSQL & ",N_94A =  " & Decimal.Parse(N_94A.Text).ToString
        'Ａ　決定済額（②その他）
        'Ｋ_11
        strSQL = strSQL & ",N_111 =  " & Decimal.Parse(N_111.Text).ToString
        strSQL = strSQL & ",N_112 =  " & Decimal.Parse(N_112.Text).ToString
        strSQL = strSQL & ",N_113 =  " & Decimal.Parse(N_113.Text).ToString
        strSQL = strSQL & ",N_114 =  " & Decimal.Parse(N_114.Text).ToString
        strSQL = strSQL & ",N_115 =  " & Decimal.Parse(N_115.Text).ToString
        'Ｋ_10A
        strSQL = strSQL & ",N_101A =  " & Decimal.Parse(N_101A.Text).ToString
        strSQL = strSQL & ",N_102A =  " & Decimal.Parse(N_102A.Text).ToString
        strSQL = strSQL & ",N_103A =  " & Decimal.Parse(N_103A.Text).ToString
        strSQL = strSQL & ",N_104A =  " & Decimal.Parse(N_104A.Text).ToString
        strSQL = strSQL & ",N_105A =  " & Decimal.Parse(N_105A.Text).ToString
        strSQL = strSQL & ",N_106A =  " & Decimal.Parse(N_106A.Text).ToString
        strSQL = strSQL & ",N_107A =  " & Decimal.Parse(N_107A.Text).ToString
        '備考項目
        strSQL = strSQL & ",N_901 = '" & cm.SanitizeSQL(N_901.Text) & "'"
        strSQL = strSQL & ",N_902 = '" & cm.SanitizeSQL(N_902.Text) & "'"
        strSQL = strSQL & ",N_903 = '" & cm.SanitizeSQL(N_903.Text) & "'"

        ' Stores the new token that Data_Update built.
        strSQL = strSQL & ",UPDCHK = '" & gupdchk(0) & "'"

        '2017/06/04 変数名の変更
        strSQL = strSQL & "  where  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString &
                 " = TCD and  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString &
                 " = HCD and   '" & gﾈﾝﾄﾞ & "' = NENDO  and  区分 =  " & gikbn1

        ' Matches only while the row still carries the token read when it was shown. Otherwise no
        ' row is updated and Data_Update raises its message.
        strSQL = strSQL & " AND UPDCHK = '" & gupdchk(1) & "';"

        Return strSQL
    End Function


    ''' <summary>
    ''' 登録ボタン_Click
    ''' </summary>

    Protected Sub 登録ボタン_Click(sender As Object, e As EventArgs) Handles 登録ボタン.Click
        ' One connection is shared by Data_Update and the Data_Set overload, so both run in one
        ' transaction.
        Dim db As OdbcDbIf = New OdbcDbIf()
        ' bakupd(8) has nine slots, matching gupdchk.
        Dim bakupd(8) As String
        Dim ClassName As String = System.Reflection.MethodBase.GetCurrentMethod().Name


        ' When the check fails nothing else happens here; Gamen_Check has already registered the
        ' alert and set focus.
        If Gamen_Check() = False Then
        Else

            ' Snapshot taken before Data_Update changes slots 0 and 1, so a failed attempt can
            ' restore the expected token.
            Array.Copy(gupdchk, bakupd, 9)
            Try
                db.Connect("kokuho")
                ' The transaction spans the UPDATE and the reload: both are committed below, or
                ' the Catch rolls them back.
                db.BeginTransaction()

                ' The steps run in this order: update under the lock, reload the row on the same
                ' connection, commit, then clear the return prompt. The reload therefore shows
                ' the saved figures and takes the new UPDCHK before the transaction ends.
                Call Data_Update(db)

                'データ取得
                Call Data_Set(db)

                ' Reached only when both steps succeeded. Clearing the prompt below tells
                ' 戻るボタン_Click that a save took place.
                db.CommitTransaction()
                ''2016/05/26
                ''htmlタグの排他処理
                ''キャンセル時処理
                戻るボタン.OnClientClick = ""

                ' With the return prompt now empty, leaving the page calls TanClass instead of
                ' deleting the row.
                JMsgBox("データ登録", "入力したデータを登録しました。")

                戻るボタン.Focus()

            Catch ex As Exception
                ' Slot 1 again holds the token from before the attempt and slot 0 is emptied, so a
                ' retry is checked against the same stored row.
                Array.Copy(bakupd, gupdchk, 9)
                gupdchk(0) = String.Empty
                Session("UpdChk") = gupdchk

                ' Undoes the UPDATE, so the row keeps its old values and token.
                db.RollbackTransaction()

                Dim IPAddress As String = System.Web.HttpContext.Current.Request.UserHostAddress
                Dim br As String = Request.Browser.Browser & Request.Browser.Version
                ' Uses the same format as Data_Update, so a token mismatch is logged twice, once
                ' there and once here.
                cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, IPAddress, br, guserid, "別N画面年21", ClassName, ex.Source, ex.Message))

                ' Shows the error text, such as Data_Update's message when the token did not
                ' match.
                JMsgBox(ClassName, ex.Message)
            Finally
                ' Runs on success and failure alike.
                db.Disconnect()
            End Try
        End If
    End Sub


    ''' <summary>
    ''' 戻るボタン_Click
    ''' </summary>

    Protected Sub 戻るボタン_Click(sender As Object, e As EventArgs) Handles 戻るボタン.Click
        ' Builds the log text and DIV code from gikbn1, then either completes or cancels,
        ' depending on whether a save happened on this page.
        Dim buntai As String = "入力処理"
        Dim DIV As Integer = 0
        Dim LogNM As String = ""

        buntai += "　別表Ｎ表"
        ' Names the 東単有無表 column read in the cancel path.
        LogNM = "FLG02"

        ' Values 0 to 5 map to DIV 30 to 35 with a matching suffix. Any other value leaves DIV at
        ' 0 and adds no suffix.
        Select Case gikbn1
            Case 0
                buntai = buntai + "（全体）"
                DIV = 30
            Case 1
                buntai = buntai + "（一般分）"
                DIV = 31
            Case 2
                buntai = buntai + "（70一般）"
                DIV = 32
            Case 3
                buntai = buntai + "（70現役）"
                DIV = 33
            Case 4
                buntai = buntai + "（未就学）"
                DIV = 34
            Case 5
                buntai = buntai + "（前高齢）"
                DIV = 35
        End Select

        ' The prompt is set on first load and kept in view state. Only a successful save empties
        ' it, so this branch means the data was registered.
        If 戻るボタン.OnClientClick = "" Then

            Dim tanc As New TanClass()
            ' The last argument is 1 only when gikbn1 is 4.
            tanc.TNS画(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝﾄﾞ, If(gikbn1 = 4, 1, 0))

            ' Records the completed entry, passing gﾈﾝﾄﾞ in both date slots.
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝﾄﾞ, HNM.Text, "地単年報", buntai, "")

        Else

            '東単有無表削除条件
            Dim tougouno As Decimal
            Dim SQLString As String = ""
            Dim DB As OdbcDbIf = New OdbcDbIf
            ' Deletes this page's row in the cancel path, keyed the same way as the SELECT and
            ' UPDATE.
            SQLString = "Delete From 別表N年 Where NENDO ='" & gﾈﾝﾄﾞ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And 区分 = " & gikbn1 & ";"
            ' Reads the FLG02 column of the 東単有無表 row for the same year, codes and DIV.
            tougouno = cm.Refer2("東単有無表", LogNM, "NENDO ='" & gﾈﾝﾄﾞ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & DIV, "")

            ' The row is deleted only when that value is 0; any other value keeps it.
            If tougouno = 0 Then
                Try
                    ' Uses a separate connection without a transaction. The Finally closes and
                    ' disposes it even if the delete throws, and the exception then leaves the
                    ' handler before the log and redirect.
                    DB.Connect("kokuho")
                    DB.ExecuteSql5(SQLString, -1)
                Finally
                    DB.Disconnect()
                    DB.Dispose()
                End Try
            End If

            ' The cancel log passes gﾈﾝｹﾞﾂ where the save log passes gﾈﾝﾄﾞ.
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単年報", buntai & "（キャンセル）", "")

        End If
        ' An empty gmenu falls back to TNMENU.aspx, and the redirect ends the response.
        If gmenu = "" Then
            Response.Redirect("TNMENU.aspx")
        Else
            Response.Redirect(gmenu)
        End If


    End Sub

    ''' <summary>
    ''' Opens pName in a new 900 by 750 browser window through a startup script. Random.Next(99999)
    ''' gives 0 to 99998, padded to five digits, so separate calls register under different keys
    ''' unless the numbers repeat.
    ''' </summary>
    Private Sub Window_Open(ByVal pName As String, Optional pTitle As String = "印刷画面")
        Dim ranGen1 As New Random()
        Dim TeisuType1 As Integer = ranGen1.Next(99999)
        ''window.openは↓の様にひらく
        ''window.open('url','ウインドウ名','左からの表示位置をPixelで指定','上からの表示位置をPixelで指定',
        ''            '幅をPixel数で指定','高さをPixel数で指定','ツールバーの表示'(yes,no,1,0),'メニューバーの表示'(yes,no,1,0),
        ''            'ステータスバーの表示'(yes,no,1,0),'リサイズの可否'(yes,no,1,0))
        ClientScript.RegisterStartupScript(Me.GetType(), "Key" & TeisuType1.ToString("00000"), "<script type='text/javascript'>window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>")
    End Sub
    ''' <summary>
    ''' Shows a browser alert with the title and the message on two lines.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        ' Removes CR, LF and both quote characters so the message cannot end the single-quoted
        ' JavaScript string; "can't" shows as "cant". pMsg1 is inserted unchanged, and callers
        ' pass fixed titles or method names.
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace(Chr(34), "")

        ' The key "Mess1" is fixed, and ClientScriptManager ignores a second block with the same
        ' type and key, so only the first JMsgBox call in a request reaches the browser.
        ClientScript.RegisterClientScriptBlock(Me.GetType(), "Mess1", "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>")
    End Sub

End Class
End Namespace
