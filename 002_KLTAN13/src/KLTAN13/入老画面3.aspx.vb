' Edits one 入所老人 row, picked by the session's prefecture code, insurer code, month, fiscal year
' and DIV, shown as thirty numeric text boxes and three free-text boxes W901–W903. On first load
' Page_Load copies the session Param into fields, and Data_Set reads the row through
' Sql_Select_Set and Gamen_Set. On Register, Gamen_Check normalises the input first; then
' Data_Update, ClsKousing.入老更新3 and a re-read run inside one ODBC transaction. Concurrency rests
' on the UPDCHK column: the value read is kept in gupdchk(1) and a fresh stamp in gupdchk(0), and
' the UPDATE only matches a row whose UPDCHK still equals the value read. The Back button either
' finishes through TanClass or, when nothing was registered, may delete the row before
' redirecting.
Imports System.Data.Odbc
Imports System.Reflection
Imports System.Web.HttpContext
Imports System.Web.UI.WebControls

Namespace KLTAN13
Public Class 入老画面3
    Inherits System.Web.UI.Page

    ' Used by Gamen_Check in place of the runtime IsNumeric. It accepts exactly the text that
    ' Decimal.Parse reads with the current culture, so every field that passes can be formatted.
    Private Shared Function IsNumeric(ByVal value As String) As Boolean
        Dim d As Decimal
        Return Decimal.TryParse(value, d)
    End Function

    ''' <summary>
    ''' Page fields are rebuilt on every request, because each postback creates a new page instance;
    ''' Page_Load refills them from the session Param before any handler runs.
    ''' </summary>
    Private guserid As String                'ログインUSER
    ''' <summary>
    ''' Integer codes that are written straight into the WHERE clauses of the select, update and
    ''' delete statements, so all three address the same row.
    ''' </summary>
    Private gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Private gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' Month and fiscal year of the row; they are embedded in SQL as quoted text and shown in
    ''' Japanese era form through cm.GetWareki.
    ''' </summary>
    Private gﾈﾝｹﾞﾂ As Date
    Private gﾈﾝﾄﾞ As Date
    Private gdiv As Integer
    Private gmenu As String
    ''' <summary>
    ''' Only gikbn1 is read in the shown code, by 戻るボタン_Click, where it picks the log suffix and the
    ''' DIV of the 東単有無表 lookup.
    ''' </summary>
    Private gikbn1 As Integer
    Private gikbn2 As Integer
    Private gikbn3 As Integer
    Private gskbn1 As String
    Private gskbn2 As String
    Private gskbn3 As String
    ''' <summary>
    ''' Built in Page_Load from the fiscal year's four-digit year, the month as yyyyMM, TCD to two
    ''' digits, HCD to three digits and gdiv to two digits; for example TCD 5, HCD 12 and gdiv 3 add
    ''' "05", "012" and "03".
    ''' </summary>
    Private gchkkey As String
    ''' <summary>
    ''' Nine slots that are copied whole by Array.Copy; slot 0 holds the stamp about to be written
    ''' and slot 1 holds the UPDCHK value last read or written, and the whole array round-trips
    ''' through Session("UpdChk").
    ''' </summary>
    Private gupdchk(8) As String '更新チェックキー

    Private cm As New ClsCommon
    ''' <summary>
    ''' Replaced by the session copy on every request; this initial instance only survives if the
    ''' redirect below does not end the response.
    ''' </summary>
    Private pm As ClsCommon.Param_Struct = New ClsCommon.Param_Struct         'パラメータ構造体

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Response.Redirect(url) ends the response, so a missing session sends the user to the
        ' login page and nothing below runs.
        If Session("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = Session("Param")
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
        ' The field is assembled here on every request, including postbacks, from the values just
        ' copied.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & _
            gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        ' Restores the concurrency keys saved by Gamen_Set or Data_Update on an earlier request;
        ' without this, the UPDATE's UPDCHK condition would compare against Nothing.
        If Session("UpdChk") IsNot Nothing Then
            gupdchk = Session("UpdChk")
        End If

        ' First-load setup. OnClientClick is kept in view state, so the confirm prompt stays on
        ' the Back button until a successful registration clears it; 戻るボタン_Click later tests that
        ' emptiness to tell a registered visit from a cancelled one.
        If IsPostBack = False Then
            '戻るボタンの設定
            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"
            'ML対策1
            ﾈﾝﾄﾞ.Visible = False
            ﾈﾝｹﾞﾂ.Visible = False
            'フォーカス処理
            W5.ReadOnly = True
            ' W5 and the boxes on these lines are display-only, and Gamen_Check does not touch
            ' them. Sql_Update_Set_01 still parses them, and this relies on the "#,##0" text
            ' written by Gamen_Set, which Decimal.Parse accepts because its default number style
            ' allows thousands separators.
            W57.ReadOnly = True
            W63.ReadOnly = True
            W28.ReadOnly = True
            W35.ReadOnly = True
            'フォーカス処理をスクリプトにより制御
            W1.Attributes.Add("onfocus", "this.select();")
            ' Each editable or displayed box selects its whole content on focus, so typing
            ' replaces the value instead of appending to it.
            W51.Attributes.Add("onfocus", "this.select();")
            W4.Attributes.Add("onfocus", "this.select();")
            W5.Attributes.Add("onfocus", "this.select();")
            W52.Attributes.Add("onfocus", "this.select();")
            W6.Attributes.Add("onfocus", "this.select();")
            W97.Attributes.Add("onfocus", "this.select();")
            W7.Attributes.Add("onfocus", "this.select();")
            W8.Attributes.Add("onfocus", "this.select();")
            W53.Attributes.Add("onfocus", "this.select();")
            W54.Attributes.Add("onfocus", "this.select();")
            W55.Attributes.Add("onfocus", "this.select();")
            W56.Attributes.Add("onfocus", "this.select();")
            W57.Attributes.Add("onfocus", "this.select();")
            W59.Attributes.Add("onfocus", "this.select();")
            W60.Attributes.Add("onfocus", "this.select();")
            W61.Attributes.Add("onfocus", "this.select();")
            W62.Attributes.Add("onfocus", "this.select();")
            W63.Attributes.Add("onfocus", "this.select();")
            W65.Attributes.Add("onfocus", "this.select();")
            W25.Attributes.Add("onfocus", "this.select();")
            W26.Attributes.Add("onfocus", "this.select();")
            W27.Attributes.Add("onfocus", "this.select();")
            W28.Attributes.Add("onfocus", "this.select();")
            W30.Attributes.Add("onfocus", "this.select();")
            W32.Attributes.Add("onfocus", "this.select();")
            W33.Attributes.Add("onfocus", "this.select();")
            W34.Attributes.Add("onfocus", "this.select();")
            W35.Attributes.Add("onfocus", "this.select();")
            W37.Attributes.Add("onfocus", "this.select();")
            W901.Attributes.Add("onfocus", "this.select();")
            W902.Attributes.Add("onfocus", "this.select();")
            W903.Attributes.Add("onfocus", "this.select();")

            '年月表示（SLCCM01で入力された年月）
            年月.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度　：　" _
                & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & gﾈﾝｹﾞﾂ.ToString("M月")
            ' Codes are zero-padded for display; for example 5 becomes "05". The padded text is
            ' then placed unquoted in the lookup conditions, where it reads as a number.
            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            ' The insurer name needs both codes, so TCD.Text must be set before this lookup.
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text & " And HCD = " & HCD.Text, "")

            ' When no row matches, the boxes keep their markup values and gupdchk is not reset
            ' from the database.
            Data_Set()

            ' Looks one level below each top-level page control for a visible, non-read-only
            ' TextBox and gives it focus. c and d are Object, so Controls, Visible and ReadOnly
            ' are resolved late-bound at run time.
            For Each c In Page.Controls
                For Each d In c.Controls
                    If d.GetType().ToString() = "System.Web.UI.WebControls.TextBox" Then
                        If d.Visible = True And d.ReadOnly = False Then
                            d.Focus()
                            Exit For
                        End If
                    End If
                Next
            Next
        End If

    End Sub
    'DB更新処理用表示
    Private Function Data_Set() As Boolean
        ' Display overload: it opens and closes its own connection, and on any error it shows an
        ' alert and returns False instead of throwing.
        Data_Set = False

        Dim Rd As OdbcDataReader = Nothing
        Dim sCn As String = ""
        Dim db As OdbcDbIf = New OdbcDbIf
        sCn = Sql_Select_Set()
        Try

            db.Connect("kokuho")
            ' Only the first row is read; Gamen_Set fills the boxes and refreshes the concurrency
            ' keys from it.
            Rd = db.ExecuteSql2(sCn, -1)

            If Rd.HasRows Then
                Rd.Read()
                Call Gamen_Set(Rd)
            End If
            Data_Set = True
        Catch ex As Exception
            JMsgBox("Data_Set", ex.Message)
        Finally
            ' The Finally block disconnects whether or not the read succeeded, and the reader is
            ' disposed only if ExecuteSql2 returned one.
            db.Disconnect()
            If Rd IsNot Nothing Then
                Rd.Dispose()
            End If
        End Try
    End Function
    '更新処理用
    Private Function Data_Set(ByVal db As OdbcDbIf) As Boolean
        ' Transaction overload: it reuses the caller's open connection, so after an update it sees
        ' that update's uncommitted values, including the new UPDCHK.
        Dim Rd As OdbcDataReader = Nothing
        Dim strsql As String = ""
        Data_Set = False
        Dim strErrmsg As String = MethodBase.GetCurrentMethod.Name
        strsql = Sql_Select_Set()
        Try
            Rd = db.ExecuteSql2(strsql, -1)

            If Rd.HasRows Then
                Rd.Read()
                Call Gamen_Set(Rd)
            End If

            Rd.Dispose()
            Data_Set = True
        Catch ex As Exception
            If Rd IsNot Nothing Then Rd.Dispose()
            Dim ipaddress As String = Web.HttpContext.Current.Request.UserHostAddress
            Dim hosturl As String = Request.Browser.Browser & Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, ipaddress, hosturl, guserid, "入老画面3", strErrmsg, ex.Source, ex.Message))
            ' Rethrows after logging, so 登録ボタン_Click takes its Catch path and rolls back.
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Writes the edited values with an optimistic check: the statement only matches while UPDCHK
    ''' still holds gupdchk(1), the value this session last saw.
    ''' </summary>
    Private Function Data_Update(ByVal db As OdbcDbIf) As Boolean
        Data_Update = False
        Dim sCn As String = ""
        Dim rCnt As Integer = 0
        Dim strErrmsg As String = MethodBase.GetCurrentMethod.Name
        '更新チェックキーのセット
        Dim sTime As Date = Date.Now
        ' Builds the new stamp from the date and time (19 characters) followed by the millisecond
        ' count. Substring(0, 20) keeps only the first digit of that count; for example 457 ms
        ' contributes "4" and 7 ms contributes "7".
        gupdchk(0) = sTime.ToString("yyyy/MM/dd HH:mm:ss") & sTime.Millisecond
        gupdchk(0) = gupdchk(0).Substring(0, 20)
        Try
            sCn = Sql_Update_Set_01()
            ' rCnt is treated as the affected-row count. Zero means another session changed
            ' UPDCHK, or the row no longer exists, so the method throws the "other user" message.
            rCnt = db.ExecuteSql5(sCn, -1)
            If rCnt = 0 Then
                Throw New System.Exception("他のユーザが処理しました。メニューに戻ってください。")
            End If
            ' From now on the stored stamp is the one just written, so a further Register click on
            ' the same page matches the row again.
            gupdchk(1) = gupdchk(0) 'で指定したキー情報を変数に代入

            Session("UpdChk") = gupdchk              'セッション変数にも更新チェックキーをセット

            Data_Update = True

        Catch ex As Exception
            Dim ipaddress As String = Web.HttpContext.Current.Request.UserHostAddress
            Dim hosturl As String = Request.Browser.Browser & Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, ipaddress, hosturl, guserid, "入老画面3", strErrmsg, ex.Source, ex.Message))
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Selects every column the page shows plus UPDCHK. Aliases carry a tb1_ prefix, which is how
    ''' Gamen_Set addresses the reader.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        Sql_Select_Set = ""

        Dim sCn As String = ""

        sCn = "select "
        sCn += " tb1.TUKI as tb1_TUKI"
        sCn += ",tb1.NENDO as tb1_NENDO"
        sCn += ",tb1.W1 as tb1_W1"
        sCn += ",tb1.W51 as tb1_W51"
        sCn += ",tb1.W4 as tb1_W4"
        sCn += ",tb1.W6 as tb1_W6"
        sCn += ",tb1.W97 as tb1_W97"
        sCn += ",tb1.W7 as tb1_W7"
        sCn += ",tb1.W8 as tb1_W8"
        sCn += ",tb1.W53 as tb1_W53"
        sCn += ",tb1.W54 as tb1_W54"
        sCn += ",tb1.W55 as tb1_W55"
        sCn += ",tb1.W56 as tb1_W56"
        sCn += ",tb1.W59 as tb1_W59"
        sCn += ",tb1.W60 as tb1_W60"
        sCn += ",tb1.W61 as tb1_W61"
        sCn += ",tb1.W62 as tb1_W62"
        sCn += ",tb1.W65 as tb1_W65"
        sCn += ",tb1.W25 as tb1_W25"
        sCn += ",tb1.W26 as tb1_W26"
        sCn += ",tb1.W27 as tb1_W27"
        sCn += ",tb1.W30 as tb1_W30"
        sCn += ",tb1.W32 as tb1_W32"
        sCn += ",tb1.W33 as tb1_W33"
        sCn += ",tb1.W34 as tb1_W34"
        sCn += ",tb1.W37 as tb1_W37"
        sCn += ",tb1.W902 as tb1_W902"
        sCn += ",tb1.W903 as tb1_W903"
        sCn += ",tb1.W901 as tb1_W901"
        sCn += ",tb1.TCD as tb1_TCD"
        sCn += ",tb1.HCD as tb1_HCD"
        sCn += ",tb1.W5 as tb1_W5"
        sCn += ",tb1.W52 as tb1_W52"
        sCn += ",tb1.W57 as tb1_W57"
        sCn += ",tb1.W63 as tb1_W63"
        sCn += ",tb1.W28 as tb1_W28"
        sCn += ",tb1.W35 as tb1_W35"
        sCn += ",tb1.UPDCHK as tb1_UPDCHK"
        sCn += " from 入所老人 as tb1"
        ' Numeric codes go in bare; month and fiscal year go in quoted, through VB's default
        ' Date-to-String conversion. The UPDATE and the Back-button DELETE build their keys the
        ' same way.
        sCn += "  where " & " " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " = tb1.TCD and " & " " _
            & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " = tb1.HCD and " & "  '" & gﾈﾝｹﾞﾂ & "' = tb1.TUKI " _
            & " and   '" & gﾈﾝﾄﾞ & "'= tb1.NENDO " & " and  tb1.DIV = 1 And tb1.DIV = " & gdiv
        sCn += ";"
        Sql_Select_Set = sCn

    End Function

    ''' <summary>
    ''' Null numeric columns display as "0" and null text columns as an empty string, so Gamen_Check
    ''' and Sql_Update_Set_01 always receive some text.
    ''' </summary>
    Private Function Gamen_Set(ByVal Rd As OdbcDataReader) As Boolean

        ' The "###,###,###,##0" pattern groups thousands and always shows at least one digit; for
        ' example 1234567 becomes "1,234,567" and 0 becomes "0".
        W1.Text = IIf(Not IsDBNull(Rd("tb1_W1")), String.Format("{0:###,###,###,##0}", Rd("tb1_W1")), "0")
        W51.Text = IIf(Not IsDBNull(Rd("tb1_W51")), String.Format("{0:###,###,###,##0}", Rd("tb1_W51")), "0")
        W4.Text = IIf(Not IsDBNull(Rd("tb1_W4")), String.Format("{0:###,###,###,##0}", Rd("tb1_W4")), "0")
        W5.Text = IIf(Not IsDBNull(Rd("tb1_W5")), String.Format("{0:###,###,###,##0}", Rd("tb1_W5")), "0")
        W52.Text = IIf(Not IsDBNull(Rd("tb1_W52")), String.Format("{0:###,###,###,##0}", Rd("tb1_W52")), "0")
        W6.Text = IIf(Not IsDBNull(Rd("tb1_W6")), String.Format("{0:###,###,###,##0}", Rd("tb1_W6")), "0")
        W97.Text = IIf(Not IsDBNull(Rd("tb1_W97")), String.Format("{0:###,###,###,##0}", Rd("tb1_W97")), "0")
        W7.Text = IIf(Not IsDBNull(Rd("tb1_W7")), String.Format("{0:###,###,###,##0}", Rd("tb1_W7")), "0")
        W8.Text = IIf(Not IsDBNull(Rd("tb1_W8")), String.Format("{0:###,###,###,##0}", Rd("tb1_W8")), "0")
        W53.Text = IIf(Not IsDBNull(Rd("tb1_W53")), String.Format("{0:###,###,###,##0}", Rd("tb1_W53")), "0")
        W54.Text = IIf(Not IsDBNull(Rd("tb1_W54")), String.Format("{0:###,###,###,##0}", Rd("tb1_W54")), "0")
        W55.Text = IIf(Not IsDBNull(Rd("tb1_W55")), String.Format("{0:###,###,###,##0}", Rd("tb1_W55")), "0")
        W56.Text = IIf(Not IsDBNull(Rd("tb1_W56")), String.Format("{0:###,###,###,##0}", Rd("tb1_W56")), "0")
        W57.Text = IIf(Not IsDBNull(Rd("tb1_W57")), String.Format("{0:###,###,###,##0}", Rd("tb1_W57")), "0")
        W59.Text = IIf(Not IsDBNull(Rd("tb1_W59")), String.Format("{0:###,###,###,##0}", Rd("tb1_W59")), "0")
        W60.Text = IIf(Not IsDBNull(Rd("tb1_W60")), String.Format("{0:###,###,###,##0}", Rd("tb1_W60")), "0")
        W61.Text = IIf(Not IsDBNull(Rd("tb1_W61")), String.Format("{0:###,###,###,##0}", Rd("tb1_W61")), "0")
        W62.Text = IIf(Not IsDBNull(Rd("tb1_W62")), String.Format("{0:###,###,###,##0}", Rd("tb1_W62")), "0")
        W63.Text = IIf(Not IsDBNull(Rd("tb1_W63")), String.Format("{0:###,###,###,##0}", Rd("tb1_W63")), "0")
        W65.Text = IIf(Not IsDBNull(Rd("tb1_W65")), String.Format("{0:###,###,###,##0}", Rd("tb1_W65")), "0")
        W25.Text = IIf(Not IsDBNull(Rd("tb1_W25")), String.Format("{0:###,###,###,##0}", Rd("tb1_W25")), "0")
        W26.Text = IIf(Not IsDBNull(Rd("tb1_W26")), String.Format("{0:###,###,###,##0}", Rd("tb1_W26")), "0")
        W27.Text = IIf(Not IsDBNull(Rd("tb1_W27")), String.Format("{0:###,###,###,##0}", Rd("tb1_W27")), "0")
        W28.Text = IIf(Not IsDBNull(Rd("tb1_W28")), String.Format("{0:###,###,###,##0}", Rd("tb1_W28")), "0")
        W30.Text = IIf(Not IsDBNull(Rd("tb1_W30")), String.Format("{0:###,###,###,##0}", Rd("tb1_W30")), "0")
        W32.Text = IIf(Not IsDBNull(Rd("tb1_W32")), String.Format("{0:###,###,###,##0}", Rd("tb1_W32")), "0")
        W33.Text = IIf(Not IsDBNull(Rd("tb1_W33")), String.Format("{0:###,###,###,##0}", Rd("tb1_W33")), "0")
        W34.Text = IIf(Not IsDBNull(Rd("tb1_W34")), String.Format("{0:###,###,###,##0}", Rd("tb1_W34")), "0")
        W35.Text = IIf(Not IsDBNull(Rd("tb1_W35")), String.Format("{0:###,###,###,##0}", Rd("tb1_W35")), "0")
        W37.Text = IIf(Not IsDBNull(Rd("tb1_W37")), String.Format("{0:###,###,###,##0}", Rd("tb1_W37")), "0")
        W901.Text = IIf(Not IsDBNull(Rd("tb1_W901")), Rd("tb1_W901"), "")
        W902.Text = IIf(Not IsDBNull(Rd("tb1_W902")), Rd("tb1_W902"), "")
        W903.Text = IIf(Not IsDBNull(Rd("tb1_W903")), Rd("tb1_W903"), "")


        年月.Text = "  " & cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度 : " _
            & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & Val(gﾈﾝｹﾞﾂ.ToString("MM")) & "月"

        ' Resets the pending stamp and records the row's current UPDCHK; the UPDATE's WHERE clause
        ' will require this exact value.
        gupdchk(0) = ""
        gupdchk(1) = Rd("tb1_UPDCHK") 'で指定したキー情報を変数に代入

        Session("UpdChk") = gupdchk              'セッション変数にもセット

        Return True

    End Function

    ''' <summary>
    ''' Checks every numeric box, not just up to the first bad one. Each box is narrowed, then
    ''' reformatted when valid or reset to "0" when not, and only the first failing box is
    ''' remembered for focus.
    ''' </summary>
    Private Function Gamen_Check() As Boolean
        Gamen_Check = False
        Dim er As Boolean = False
        Dim errfocus As TextBox = Nothing

        '全角→半角変換
        W1.Text = StrConv(W1.Text, VbStrConv.Narrow)
        ' Example: full-width "１２３４５" is narrowed to "12345", passes, and is rewritten as
        ' "12,345". Text such as "12a" fails, becomes "0", and the whole check returns False.
        If Not IsNumeric(W1.Text) Then
            W1.Text = 0
            If er = False Then
                er = True
                errfocus = W1
            End If
        Else
            ' Formatting with no decimal places rounds, so an input of 12.6 is stored back as
            ' "13"; the UPDATE then parses this rounded text.
            W1.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(W1.Text))
        End If
        '全角→半角変換
        W51.Text = StrConv(W51.Text, VbStrConv.Narrow)
        If Not IsNumeric(W51.Text) Then
            W51.Text = 0
            If er = False Then
                er = True
                errfocus = W51
            End If
        Else
            W51.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(W51.Text))
        End If
        '全角→半角変換
        W4.Text = StrConv(W4.Text, VbStrConv.Narrow)
        If Not IsNumeric(W4.Text) Then
            W4.Text = 0
            If er = False Then
                er = True
                errfocus = W4
            End If
        Else
            W4.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(W4.Text))
        End If
        '全角→半角変換
        W52.Text = StrConv(W52.Text, VbStrConv.Narrow)
        If Not IsNumeric(W52.Text) Then
            W52.Text = 0
            If er = False Then
                er = True
                errfocus = W52
            End If
        Else
            W52.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(W52.Text))
        End If
        '全角→半角変換
        W6.Text = StrConv(W6.Text, VbStrConv.Narrow)
        If Not IsNumeric(W6.Text) Then
            W6.Text = 0
            If er = False Then
                er = True
                errfocus = W6
            End If
        Else
            W6.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(W6.Text))
        End If
        '全角→半角変換
        W97.Text = StrConv(W97.Text, VbStrConv.Narrow)
        If Not IsNumeric(W97.Text) Then
            W97.Text = 0
            If er = False Then
                er = True
                errfocus = W97
            End If
        Else
            W97.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(W97.Text))
        End If

        '全角→半角変換
        W7.Text = StrConv(W7.Text, VbStrConv.Narrow)
        If Not IsNumeric(W7.Text) Then
            W7.Text = 0
            If er = False Then
                er = True
                errfocus = W7
            End If
        Else
            W7.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(W7.Text))
        End If
        '全角→半角変換
        W8.Text = StrConv(W8.Text, VbStrConv.Narrow)
        If Not IsNumeric(W8.Text) Then
            W8.Text = 0
            If er = False Then
                er = True
                errfocus = W8
            End If
        Else
            W8.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(W8.Text))
        End If
        '全角→半角変換
        W53.Text = StrConv(W53.Text, VbStrConv.Narrow)
        If Not IsNumeric(W53.Text) Then
            W53.Text = 0
            If er = False Then
                er = True
                errfocus = W53
            End If
        Else
            W53.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(W53.Text))
        End If
        '全角→半角変換
        W54.Text = StrConv(W54.Text, VbStrConv.Narrow)
        If Not IsNumeric(W54.Text) Then
            W54.Text = 0
            If er = False Then
                er = True
                errfocus = W54
            End If
        Else
            W54.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(W54.Text))
        End If
        '全角→半角変換
        W55.Text = StrConv(W55.Text, VbStrConv.Narrow)
        If Not IsNumeric(W55.Text) Then
            W55.Text = 0
            If er = False Then
                er = True
                errfocus = W55
            End If
        Else
            W55.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(W55.Text))
        End If
        '全角→半角変換
        W56.Text = StrConv(W56.Text, VbStrConv.Narrow)
        If Not IsNumeric(W56.Text) Then
            W56.Text = 0
            If er = False Then
                er = True
                errfocus = W56
            End If
        Else
            W56.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(W56.Text))
        End If
        '全角→半角変換
        W59.Text = StrConv(W59.Text, VbStrConv.Narrow)
        If Not IsNumeric(W59.Text) Then
            W59.Text = 0
            If er = False Then
                er = True
                errfocus = W59
            End If
        Else
            W59.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(W59.Text))
        End If
        '全角→半角変換
        W60.Text = StrConv(W60.Text, VbStrConv.Narrow)
        If Not IsNumeric(W60.Text) Then
            W60.Text = 0
            If er = False Then
                er = True
                errfocus = W60
            End If
        Else
            W60.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(W60.Text))
        End If
        '全角→半角変換
        W61.Text = StrConv(W61.Text, VbStrConv.Narrow)
        If Not IsNumeric(W61.Text) Then
            W61.Text = 0
            If er = False Then
                er = True
                errfocus = W61
            End If
        Else
            W61.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(W61.Text))
        End If
        '全角→半角変換
        W62.Text = StrConv(W62.Text, VbStrConv.Narrow)
        If Not IsNumeric(W62.Text) Then
            W62.Text = 0
            If er = False Then
                er = True
                errfocus = W62
            End If
        Else
            W62.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(W62.Text))
        End If
        '全角→半角変換
        W65.Text = StrConv(W65.Text, VbStrConv.Narrow)
        If Not IsNumeric(W65.Text) Then
            W65.Text = 0
            If er = False Then
                er = True
                errfocus = W65
            End If
        Else
            W65.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(W65.Text))
        End If
        '全角→半角変換
        W25.Text = StrConv(W25.Text, VbStrConv.Narrow)
        If Not IsNumeric(W25.Text) Then
            W25.Text = 0
            If er = False Then
                er = True
                errfocus = W25
            End If
        Else
            W25.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(W25.Text))
        End If
        '全角→半角変換
        W26.Text = StrConv(W26.Text, VbStrConv.Narrow)
        If Not IsNumeric(W26.Text) Then
            W26.Text = 0
            If er = False Then
                er = True
                errfocus = W26
            End If
        Else
            W26.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(W26.Text))
        End If
        '全角→半角変換
        W27.Text = StrConv(W27.Text, VbStrConv.Narrow)
        If Not IsNumeric(W27.Text) Then
            W27.Text = 0
            If er = False Then
                er = True
                errfocus = W27
            End If
        Else
            W27.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(W27.Text))
        End If
        '全角→半角変換
        W30.Text = StrConv(W30.Text, VbStrConv.Narrow)
        If Not IsNumeric(W30.Text) Then
            W30.Text = 0
            If er = False Then
                er = True
                errfocus = W30
            End If
        Else
            W30.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(W30.Text))
        End If
        '全角→半角変換
        W32.Text = StrConv(W32.Text, VbStrConv.Narrow)
        If Not IsNumeric(W32.Text) Then
            W32.Text = 0
            If er = False Then
                er = True
                errfocus = W32
            End If
        Else
            W32.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(W32.Text))
        End If
        '全角→半角変換
        W33.Text = StrConv(W33.Text, VbStrConv.Narrow)
        If Not IsNumeric(W33.Text) Then
            W33.Text = 0
            If er = False Then
                er = True
                errfocus = W33
            End If
        Else
            W33.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(W33.Text))
        End If
        '全角→半角変換
        W34.Text = StrConv(W34.Text, VbStrConv.Narrow)
        If Not IsNumeric(W34.Text) Then
            W34.Text = 0
            If er = False Then
                er = True
                errfocus = W34
            End If
        Else
            W34.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(W34.Text))
        End If
        '全角→半角変換
        W37.Text = StrConv(W37.Text, VbStrConv.Narrow)
        If Not IsNumeric(W37.Text) Then
            W37.Text = 0
            If er = False Then
                er = True
                errfocus = W37
            End If
        Else
            W37.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(W37.Text))
        End If

        ' The three free-text boxes are passed with their MaxLength to cm.StrCut before the
        ' update, and are not checked for numbers.
        W901.Text = cm.StrCut(W901.Text, W901.MaxLength)
        W902.Text = cm.StrCut(W902.Text, W902.MaxLength)
        W903.Text = cm.StrCut(W903.Text, W903.MaxLength)

        ' The error alert and the focus move happen once, after all boxes have been normalised;
        ' errfocus is set whenever er is True.
        If er = True Then
            Call JMsgBox("データチェック", "入力内容を確認して下さい。")
            errfocus.Focus()
            Return False
        End If
        Gamen_Check = True
    End Function

    ''' <summary>
    ''' Every numeric box is re-parsed from its formatted text, so this must run after Gamen_Check
    ''' has replaced invalid entries with "0". Decimal.ToString drops the grouping commas; for
    ''' example "12,345" is written as 12345.
    ''' </summary>
    Private Function Sql_Update_Set_01() As String
        Dim Sql As String = "UPDATE 入所老人 SET "
        Sql += " W1 = " & " " & Decimal.Parse(W1.Text).ToString() & ""
        Sql += ",W51 = " & " " & Decimal.Parse(W51.Text).ToString() & ""
        Sql += ",W4 = " & " " & Decimal.Parse(W4.Text).ToString() & ""
        Sql += ",W5 = " & " " & Decimal.Parse(W5.Text).ToString() & ""
        Sql += ",W52 = " & " " & Decimal.Parse(W52.Text).ToString() & ""
        Sql += ",W6 = " & " " & Decimal.Parse(W6.Text).ToString() & ""
        Sql += ",W97 = " & " " & Decimal.Parse(W97.Text).ToString() & ""
        Sql += ",W7 = " & " " & Decimal.Parse(W7.Text).ToString() & ""
        Sql += ",W8 = " & " " & Decimal.Parse(W8.Text).ToString() & ""
        Sql += ",W53 = " & " " & Decimal.Parse(W53.Text).ToString() & ""
        Sql += ",W54 = " & " " & Decimal.Parse(W54.Text).ToString() & ""
        Sql += ",W55 = " & " " & Decimal.Parse(W55.Text).ToString() & ""
        Sql += ",W56 = " & " " & Decimal.Parse(W56.Text).ToString() & ""
        Sql += ",W57 = " & " " & Decimal.Parse(W57.Text).ToString() & ""
        Sql += ",W59 = " & " " & Decimal.Parse(W59.Text).ToString() & ""
        Sql += ",W60 = " & " " & Decimal.Parse(W60.Text).ToString() & ""
        Sql += ",W61 = " & " " & Decimal.Parse(W61.Text).ToString() & ""
        Sql += ",W62 = " & " " & Decimal.Parse(W62.Text).ToString() & ""
        Sql += ",W63 = " & " " & Decimal.Parse(W63.Text).ToString() & ""
        Sql += ",W65 = " & " " & Decimal.Parse(W65.Text).ToString() & ""
        Sql += ",W25 = " & " " & Decimal.Parse(W25.Text).ToString() & ""
        Sql += ",W26 = " & " " & Decimal.Parse(W26.Text).ToString() & ""
        Sql += ",W27 = " & " " & Decimal.Parse(W27.Text).ToString() & ""
        Sql += ",W28 = " & " " & Decimal.Parse(W28.Text).ToString() & ""
        Sql += ",W30 = " & " " & Decimal.Parse(W30.Text).ToString() & ""
        Sql += ",W32 = " & " " & Decimal.Parse(W32.Text).ToString() & ""
        Sql += ",W33 = " & " " & Decimal.Parse(W33.Text).ToString() & ""
        Sql += ",W34 = " & " " & Decimal.Parse(W34.Text).ToString() & ""
        Sql += ",W35 = " & " " & Decimal.Parse(W35.Text).ToString() & ""
        Sql += ",W37 = " & " " & Decimal.Parse(W37.Text).ToString() & ""
        ' Only the free-text values are quoted, after passing through cm.SanitizeSQL.
        Sql += ",W901 = '" & cm.SanitizeSQL(W901.Text) & "'"
        Sql += ",W902 = '" & cm.SanitizeSQL(W902.Text) & "'"
        Sql += ",W903 = '" & cm.SanitizeSQL(W903.Text) & "'"
        ' Sets the new stamp from gupdchk(0), which Data_Update fills just before calling this
        ' builder.
        Sql += ",UPDCHK = " & "'" & gupdchk(0) & "'"
        Sql += "  where " & " " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " = TCD and " & " " _
            & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " = HCD and " & "  '" & gﾈﾝｹﾞﾂ & "' = TUKI " _
            & " and   '" & gﾈﾝﾄﾞ & "'= NENDO " & " and  DIV = 1"
        ' Optimistic-lock condition: the row is updated only if its UPDCHK is still the value read
        ' by Gamen_Set or written by the previous update.
        Sql += " AND UPDCHK = '" & gupdchk(1) & "';"
        Return Sql

    End Function

    Protected Sub 登録ボタン_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 登録ボタン.Click

        Dim db As New OdbcDbIf
        ' Nine slots, the same size as gupdchk, so the Array.Copy calls move the whole array.
        Dim BackupUpdchk(8) As String ''キャンセルして戻ってきた時用に更新前の更新チェックキーを取っておく
        Dim strErrmsg As String = MethodBase.GetCurrentMethod.Name

        '入力ﾁｪｯｸ
        If Gamen_Check() = False Then
            Exit Sub
        End If

        ' Snapshots the keys before Data_Update changes them, so a failure can restore the value
        ' that still matches the database row.
        Array.Copy(gupdchk, BackupUpdchk, 9)
        Try
            ' The update, the ClsKousing processing and the re-read all run on this one connection
            ' inside one transaction.
            db.Connect("kokuho")
            db.BeginTransaction()

            Call Data_Update(db)

            ' ClsKousing receives the same db object plus the row's key values from this page.
            Dim c As New ClsKousing(db) With {.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ, .gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ, _
                .gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, _
                .gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ}

            'Ｔeble：入所計の作成
            c.入老更新3()

            'ﾄﾗﾝｻﾞｸｼｮﾝ中ではあるが内容を表示
            Call Data_Set(db)

            ' The commit comes only after the re-read, so the boxes and gupdchk already show the
            ' stored state when the alert appears.
            db.CommitTransaction()
            '戻るボタンの設定
            戻るボタン.OnClientClick = ""
            ' Clearing OnClientClick above removes the confirm prompt and marks the visit as
            ' registered for 戻るボタン_Click.
            Call JMsgBox("データ登録", "入力したデータを登録しました。")

            戻るボタン.Focus()
        Catch ex As Exception
            ' Restores the pre-update keys and empties the pending stamp. The session then again
            ' holds the UPDCHK value the database still has after the rollback, so the user can
            ' retry.
            Array.Copy(BackupUpdchk, gupdchk, 9)
            gupdchk(0) = String.Empty
            Session("UpdChk") = gupdchk              'セッション変数にもセット

            ' Discards the update and any ClsKousing writes made on this connection.
            db.RollbackTransaction()
            Dim ipaddress As String = Web.HttpContext.Current.Request.UserHostAddress
            Dim hosturl As String = Request.Browser.Browser & Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, ipaddress, hosturl, guserid, "入老画面3", strErrmsg, ex.Source, ex.Message))
            Call JMsgBox(strErrmsg, ex.Message)
        Finally
            ' Runs on success and failure alike.
            db.Disconnect()
        End Try
    End Sub

    ''' <summary>
    ''' Builds a log message and a flag column name, then either completes the entry or treats the
    ''' visit as cancelled, and finally redirects to the menu.
    ''' </summary>
    Protected Sub 戻るボタン_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 戻るボタン.Click
        Dim strMsg As String = "入力処理"
        Dim iDiv As Integer = 0
        Dim 入所計Flg As String = ""
        ' Chooses the previous-year flag FLG05 only for April or May when the first four
        ' characters of the fiscal-year and month values differ; every other case uses FLG06.
        If (gﾈﾝｹﾞﾂ.ToString("MM") = "04" Or gﾈﾝｹﾞﾂ.ToString("MM") = "05") And Left(gﾈﾝﾄﾞ, 4) <> Left(gﾈﾝｹﾞﾂ, 4) Then
            strMsg += "　入所老人（前年）"
            入所計Flg = "FLG05"
        Else
            strMsg += "　入所老人"
            入所計Flg = "FLG06"
        End If
        ' Maps gikbn1 values 0 to 5 to DIV values 20 to 25 for the 東単有無表 lookup; for example 3
        ' gives "（70現役）" and 23. Any other value adds no suffix and leaves iDiv at 0.
        Select Case gikbn1
            Case 0
                strMsg += "（全体）"
                iDiv = 20
            Case 1
                strMsg += "（一般分）"
                iDiv = 21
            Case 2
                strMsg += "（70一般）"
                iDiv = 22
            Case 3
                strMsg += "（70現役）"
                iDiv = 23
            Case 4
                strMsg += "（未就学）"
                iDiv = 24
            Case 5
                strMsg += "（前高齢）"
                iDiv = 25
        End Select
        ' An empty OnClientClick means a registration succeeded during this visit, since only
        ' 登録ボタン_Click's success path clears it.
        If 戻るボタン.OnClientClick = "" Then
            Dim clsTBL As New TanClass
            ' TanClass.TTS画 receives the codes and month with a final 0; the visit is then logged
            ' as normal input.
            clsTBL.TTS画(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, 0)
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報", strMsg, "")
        Else
            Dim db As New OdbcDbIf
            ' Cancel path: deletes the DIV 1 row for this key, but only when the matching 東単有無表
            ' flag column reads 0.
            Dim strsql2 As String = "Delete From 入所老人 Where NENDO ='" & gﾈﾝﾄﾞ & "' And TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = 1;"
            ' The lookup uses TUKI, TCD, HCD and the DIV chosen from gikbn1, without NENDO.
            If cm.Refer2("東単有無表", 入所計Flg, "TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & CStr(iDiv), "") = 0 Then
                Try
                    db.Connect("kokuho")

                    db.ExecuteSql5(strsql2, -1)

                Finally
                    ' The connection is closed and disposed even if the delete throws. An
                    ' exception is not caught here, so it skips the log line and the redirect.
                    db.Disconnect()
                    db.Dispose()
                End Try
            End If
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報", strMsg & "（キャンセル）", "")
        End If

        ' An empty gmenu falls back to TGMENU.aspx; otherwise the user returns to the page stored
        ' in the session Param.
        If gmenu = "" Then
            Response.Redirect("TGMENU.aspx")
        Else
            Response.Redirect(gmenu)
        End If
    End Sub
    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")
        Dim rnd As New Random
        ' Next(99999) yields 0 to 99998, formatted to five digits, so separate calls register
        ' under different script keys unless the same number repeats.
        Dim r1 As Integer = rnd.Next(99999)
        ClientScript.RegisterStartupScript(Me.GetType(), "Key" & r1.ToString("00000"), "<script type='text/javascript'>window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>")
    End Sub
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        ' Strips line breaks and both quote characters from the detail text, because it is placed
        ' inside a single-quoted JavaScript string.
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        ' The key "Mess1" is fixed, and ClientScript keeps only the first block registered under a
        ' key, so at most one alert is emitted per request.
        ClientScript.RegisterClientScriptBlock(Me.GetType(), "Mess1", "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>")
    End Sub
End Class
End Namespace
