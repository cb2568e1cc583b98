' Loads, edits and saves one row of table 別表N年, picked by TCD, HCD, NENDO and 区分 from the
' Param_Struct held in session. On the first request Page_Load fills the header and calls
' Data_Set, which runs the query from Sql_Select_Set and hands the reader to Gamen_Set to fill the
' text boxes. Saving runs Gamen_Check, which normalises the inputs and recomputes four totals,
' then runs Data_Update and a reread inside one transaction. The array gupdchk, mirrored in
' Session("UpdChk"), carries the UPDCHK stamp between requests for an optimistic update check. The
' back button either leaves directly or, when nothing was saved, may delete the row first.
Imports System.Data.Odbc
Imports KLTAN13.ClsCommon

Namespace KLTAN13
Public Class 別N画面年11
    Inherits System.Web.UI.Page

    ' Used by Gamen_Check in place of the runtime IsNumeric. It accepts exactly the text that
    ' Decimal.Parse reads with the current culture, so every field that passes can be formatted.
    Private Shared Function IsNumeric(ByVal value As String) As Boolean
        ' The parsed value is thrown away and only TryParse's success flag is returned. Under the
        ' default NumberStyles.Number, text such as "1,234" (with a comma group separator), " 12 "
        ' or "-5" passes, while "", "¥100" (currency symbol) and "1e3" (exponent) fail. So the
        ' grouped text that Gamen_Set and Gamen_Check put back into the boxes passes again on the
        ' next save.
        Dim d As Decimal
        Return Decimal.TryParse(value, d)
    End Function

    ''' <summary>
    ''' User id from the session. It only appears in error-log lines and in the cm.Log_Put calls of
    ''' the back button.
    ''' </summary>
    Private guserid As String
    ''' <summary>
    ''' This field and the next are integer key parts of the row. They go unquoted into every SQL
    ''' condition, and zero-padded into TCD, HCD and gchkkey.
    ''' </summary>
    Private gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Private gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' Read only for gchkkey and for the cancel log entry in 戻るボタン_Click.
    ''' </summary>
    Private gﾈﾝｹﾞﾂ As Date
    ''' <summary>
    ''' Used for the year heading, and concatenated into SQL as quoted text compared with NENDO.
    ''' That text comes from VB's implicit Date-to-String conversion, so its shape follows the
    ''' current culture and whether the value carries a time part.
    ''' </summary>
    Private gﾈﾝﾄﾞ As Date
    ''' <summary>
    ''' Read only when gchkkey is built in Page_Load.
    ''' </summary>
    Private gdiv As Integer
    ''' <summary>
    ''' Redirect target of the back button. An empty string sends the user to TNMENU.aspx instead.
    ''' </summary>
    Private gmenu As String
    ''' <summary>
    ''' Selects the 区分 of the row in every SQL statement here. It also sets the number in the
    ''' heading (0 is shown as 1), the label from 区分名表示1, and the log suffix and DIV value in
    ''' 戻るボタン_Click.
    ''' </summary>
    Private gikbn1 As Integer
    Private gikbn2 As Integer
    Private gikbn3 As Integer
    Private gskbn1 As String
    Private gskbn2 As String
    Private gskbn3 As String
    Private gchkkey As String
    ''' <summary>
    ''' Nine slots, of which this page reads and writes only index 0 (the stamp about to be written)
    ''' and index 1 (the stamp last read from UPDCHK). The other slots are carried along.
    ''' 登録ボタン_Click copies exactly nine elements when it snapshots and restores the array, so the
    ''' length must stay nine.
    ''' </summary>
    Private gupdchk() As String = {"", "", "", "", "", "", "", "", ""}

    Private cm As New ClsCommon

    ''' <summary>
    ''' Replaced from Session("Param") at the start of every request. The New value only lives until
    ''' then.
    ''' </summary>
    Private pm As ClsCommon.Param_Struct = New ClsCommon.Param_Struct


    ''' <summary>
    ''' Runs on every request, postbacks included. The page object is new each time, so all fields
    ''' are refilled from session here before any click handler reads them.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        'セッションタイムアウト時
        If Session("Param") Is Nothing Then
            ' Response.Redirect with one argument ends the response, so nothing below runs once
            ' the session has expired.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            ' CType throws InvalidCastException if the session holds a different type under
            ' "Param".
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If

        '引数を変数に格納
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

        ' Concatenates the four-digit year of gﾈﾝﾄﾞ, the year and month of gﾈﾝｹﾞﾂ, TCD in two
        ' digits, HCD in three and gdiv in two. For example, TCD 7, HCD 45 and gdiv 3 give the
        ' tail "0704503" after the ten date digits. d2 and d3 only pad, so TCD 123 would still
        ' give three digits.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        ' On a postback this brings back the stamps stored by Gamen_Set or Data_Update, so
        ' Sql_Update_Set_01 can compare against the UPDCHK value this page read. Without a session
        ' entry, the array keeps its nine empty strings.
        If Not Session("UpdChk") Is Nothing Then
            gupdchk = Session("UpdChk")
        End If

        ' Setup and the data load happen only on the first request. On postbacks the boxes keep
        ' the user's posted values, and reloading here would overwrite that input before
        ' 登録ボタン_Click sees it. OnClientClick, ReadOnly and the added attributes are kept in view
        ' state, so they only need setting once.
        If Not IsPostBack Then
            ' 戻るボタン押下時のチェック処理（メッセージボックスのYesが押された時のみ有効）
            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"

            '****************************************
            '読取専用項目設定
            '****************************************
            N_91A.ReadOnly = True
            ' These boxes and N_91A hold the four totals, which Gamen_Check recomputes from the
            ' other boxes. ASP.NET does not take a posted value into a ReadOnly TextBox, so edits
            ' made in the browser never reach the sums.
            N_92A.ReadOnly = True
            N_93A.ReadOnly = True
            N_94A.ReadOnly = True
            '****************************************

            N_2.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            ' The select-all handler goes on each numeric box, on the read-only totals and on the
            ' three free-text boxes N_901 to N_903. A typed entry therefore replaces the whole old
            ' value.
            N_3.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_4.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_12.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_13.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_14.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_15.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_22.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_23.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_24.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_25.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_32.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_33.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_34.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_35.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_42.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_43.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_44.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_45.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_102.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_103.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_104.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_105.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_52.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_53.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_54.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_55.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_62.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_63.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_64.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_65.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_41A.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_42A.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_43A.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_44A.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_45A.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_46A.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_47A.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_48A.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_82.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_83.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_84.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_85.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_91A.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_92A.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_93A.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_94A.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_111.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_112.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_113.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_114.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_115.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_101A.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_102A.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_103A.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_104A.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_105A.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_106A.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_107A.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_901.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_902.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択
            N_903.Attributes.Add("onfocus", "this.select();")     ' フォーカスが来た時にテキストの全選択


            '見出し
            見出し.Text = "給付別表Ｎ表（" & IIf(gikbn1 = 0, "1", gikbn1) & "）"

            '年度
            年度.Text = "　" & cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度"
            区分名.Text = cm.区分名表示1(gikbn1)
            ' ToString("00") pads to at least two digits, so 7 becomes "07", and HCD 45 becomes
            ' "045" below. These padded strings go unquoted into the Refer conditions, so the
            ' condition reads as a number, for example "TCD = 07".
            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            ' Reads TNM using a condition on TCD. The fourth argument is an empty string here and
            ' in every other Refer and Refer2 call on this page.
            TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            ' This lookup filters by TCD and HCD, and Gamen_Set repeats it whenever a row is
            ' loaded.
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text & " And HCD = " & HCD.Text, "")

            'データセット
            Call Data_Set()

            ' Gives the initial focus to the first visible, editable TextBox. The scan reaches
            ' only the page's direct child controls and their direct children, so boxes nested
            ' deeper are not visited. Exit For ends the scan of the current container only, and
            ' the outer loop goes on with the next one.
            For Each childAspControl As Object In Me.Page.Controls
                Dim aspControl As Object
                ' Members are called late-bound through Object, which requires Option Strict Off.
                ' Every Control has Controls, so the inner loop works for any child, and ReadOnly
                ' is only touched after the type test.
                For Each aspControl In childAspControl.Controls

                    ' Compares the full type name as a string, so a class derived from TextBox
                    ' does not match and is skipped.
                    If aspControl.GetType().ToString = "System.Web.UI.WebControls.TextBox" Then

                        'TextBoxであった場合、Focusをセットする。
                        If aspControl.Visible = True And aspControl.ReadOnly = False Then
                            aspControl.Focus()
                            Exit For
                        End If
                    End If
                Next

            Next

        End If

    End Sub

    ''' <summary>
    ''' Loads the row over a connection of its own and is used by Page_Load on first display. Errors
    ''' are shown with JMsgBox and turned into a False return instead of an exception. When the
    ''' query finds no row, the boxes keep their markup values, gupdchk is left as it was, and the
    ''' result is still True.
    ''' </summary>
    Private Function Data_Set() As Boolean

        Dim sdr As OdbcDataReader = Nothing
        Dim strsql As String = ""
        Dim db_edit As New OdbcDbIf
        Data_Set = False

        strsql = Sql_Select_Set()

        Try

            ' "kokuho" is the same connection name that 登録ボタン_Click and 戻るボタン_Click open.
            db_edit.Connect("kokuho")
            sdr = db_edit.ExecuteSql2(strsql, -1)

            ' Only the first row is read. Any further rows the key condition might return are
            ' never read.
            If sdr.HasRows = True Then
                sdr.Read()
                Gamen_Set(sdr)
            End If

            Data_Set = True

        Catch ex As Exception
            ' The exception is not rethrown. The user sees an alert with its message, and the page
            ' renders with whatever the boxes held.
            JMsgBox("Data_Set", ex.Message)
        Finally
            ' Finally runs on success and on failure, so the connection and the reader are
            ' released either way. Dispose is skipped when ExecuteSql2 never returned a reader.
            db_edit.Disconnect()
            If Not sdr Is Nothing Then
                sdr.Dispose()
            End If
        End Try

    End Function
    ''' <summary>
    ''' Overload used inside the save transaction. It takes the caller's open OdbcDbIf and neither
    ''' connects nor disconnects, so the reread sees the row as the UPDATE left it, on the same
    ''' connection. Unlike the parameterless version, it logs and rethrows, so 登録ボタン_Click can roll
    ''' back.
    ''' </summary>
    Private Function Data_Set(ByVal db As OdbcDbIf) As Boolean

        Dim sdr As OdbcDataReader = Nothing
        Dim strsql As String = ""
        Data_Set = False

        ' GetCurrentMethod supplies this method's name, "Data_Set", for the error-log line.
        Dim currentMethod = System.Reflection.MethodBase.GetCurrentMethod()
        Dim currentMethodName As String = currentMethod.Name

        strsql = Sql_Select_Set()

        Try

            sdr = db.ExecuteSql2(strsql, -1)

            If sdr.HasRows = True Then
                sdr.Read()
                Gamen_Set(sdr)
            End If
            ' The reader is disposed here on success and in the Catch on failure, before control
            ' returns to the caller that commits or rolls back.
            sdr.Dispose()

            Data_Set = True

        Catch ex As Exception
            If sdr IsNot Nothing Then sdr.Dispose()
            ' IP and browser go into the same ErrorLogMessageFormat used by Data_Update and
            ' 登録ボタン_Click. The user id, the page name, the method name, and the exception's Source
            ' and Message go in with them.
            Dim strIP As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim strBrowser As String = Request.Browser.Browser + Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, strIP, strBrowser, guserid,
                                      "別N画面年11", currentMethodName, ex.Source, ex.Message))
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' Writes the form values to the row with an optimistic check: the UPDATE only matches while
    ''' UPDCHK still equals the stamp this page read. The new stamp is created first, because
    ''' Sql_Update_Set_01 embeds gupdchk(0) as the new value and gupdchk(1) as the condition. It
    ''' must run on the caller's open transaction.
    ''' </summary>
    Private Function Data_Update(ByVal db As OdbcDbIf) As Boolean

        Data_Update = False
        Dim strsql As String = ""

        Dim currentMethod = System.Reflection.MethodBase.GetCurrentMethod()
        Dim currentMethodName As String = currentMethod.Name

        Dim nowTime As Date = Date.Now
        ' The stamp is the 19-character "yyyy/MM/dd HH:mm:ss" text plus the unpadded millisecond
        ' count, cut to 20 characters. Millisecond 456 appends "456" and keeps only "4", 45 keeps
        ' "4", and 7 fits exactly. The twentieth character is therefore the first digit of the
        ' millisecond value. The "/" and ":" in the pattern are the current culture's separators.
        gupdchk(0) = nowTime.ToString("yyyy/MM/dd HH:mm:ss") & nowTime.Millisecond
        gupdchk(0) = gupdchk(0).Substring(0, 20)

        Try
            strsql = Sql_Update_Set_01()
            ' A zero result from ExecuteSql5 is taken to mean no row matched. That happens when
            ' UPDCHK changed after this page loaded, or when the row is absent. The thrown message
            ' goes through the Catch below to the caller's rollback and alert.
            If db.ExecuteSql5(strsql, -1) = 0 Then
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            End If

            ' After a matched update, the new stamp is what the row now holds. It becomes the
            ' expected value for the next save, and the session copy is refreshed for later
            ' postbacks. The reread in 登録ボタン_Click then sets the same value again through
            ' Gamen_Set.
            gupdchk(1) = gupdchk(0)
            Session("UpdChk") = gupdchk

            Data_Update = True

        Catch ex As Exception
            Dim strIP As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim strBrowser As String = Request.Browser.Browser + Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, strIP, strBrowser, guserid,
                                      "別N画面年11", currentMethodName, ex.Source, ex.Message))

            ' Rethrown after logging so the transaction in 登録ボタン_Click is rolled back. The caller
            ' then logs the failure a second time.
            Throw ex

        End Try

    End Function
    ''' <summary>
    ''' Builds the SELECT for the row of 別表N年 that matches the page's key. Every column is aliased
    ''' with a "tb1_" prefix, and Gamen_Set reads values only by those aliases. A new box therefore
    ''' needs its column added both here and in Gamen_Set. UPDCHK is read from here as the
    ''' concurrency stamp.
    ''' </summary>
    Private Function Sql_Select_Set() As String

        Sql_Select_Set = ""
        Dim strsql As String = ""

        '**************************************************
        '　内容：データ読込文字列生成
        '　引数：なし
        '　戻値：SQL文字列
        '**************************************************
        strsql = "select "
        strsql = strsql & " tb1.NENDO as tb1_NENDO"
        strsql = strsql & ",tb1.区分 as tb1_区分"
        strsql = strsql & ",tb1.TCD as tb1_TCD"
        strsql = strsql & ",tb1.HCD as tb1_HCD"
        strsql = strsql & ",tb1.N_3 as tb1_N_3"
        strsql = strsql & ",tb1.N_4 as tb1_N_4"
        strsql = strsql & ",tb1.N_12 as tb1_N_12"
        strsql = strsql & ",tb1.N_14 as tb1_N_14"
        strsql = strsql & ",tb1.N_15 as tb1_N_15"
        strsql = strsql & ",tb1.N_22 as tb1_N_22"
        strsql = strsql & ",tb1.N_23 as tb1_N_23"
        strsql = strsql & ",tb1.N_25 as tb1_N_25"
        strsql = strsql & ",tb1.N_32 as tb1_N_32"
        strsql = strsql & ",tb1.N_33 as tb1_N_33"
        strsql = strsql & ",tb1.N_34 as tb1_N_34"
        strsql = strsql & ",tb1.N_42 as tb1_N_42"
        strsql = strsql & ",tb1.N_43 as tb1_N_43"
        strsql = strsql & ",tb1.N_44 as tb1_N_44"
        strsql = strsql & ",tb1.N_45 as tb1_N_45"
        strsql = strsql & ",tb1.N_52 as tb1_N_52"
        strsql = strsql & ",tb1.N_53 as tb1_N_53"
        strsql = strsql & ",tb1.N_54 as tb1_N_54"
        strsql = strsql & ",tb1.N_55 as tb1_N_55"
        strsql = strsql & ",tb1.N_63 as tb1_N_63"
        strsql = strsql & ",tb1.N_64 as tb1_N_64"
        strsql = strsql & ",tb1.N_65 as tb1_N_65"
        strsql = strsql & ",tb1.N_41A as tb1_N_41A"
        strsql = strsql & ",tb1.N_43A as tb1_N_43A"
        strsql = strsql & ",tb1.N_44A as tb1_N_44A"
        strsql = strsql & ",tb1.N_82 as tb1_N_82"
        strsql = strsql & ",tb1.N_83 as tb1_N_83"
        strsql = strsql & ",tb1.N_85 as tb1_N_85"
        strsql = strsql & ",tb1.N_13 as tb1_N_13"
        strsql = strsql & ",tb1.N_24 as tb1_N_24"
        strsql = strsql & ",tb1.N_35 as tb1_N_35"
        strsql = strsql & ",tb1.N_62 as tb1_N_62"
        strsql = strsql & ",tb1.N_42A as tb1_N_42A"
        strsql = strsql & ",tb1.N_84 as tb1_N_84"
        strsql = strsql & ",tb1.N_2 as tb1_N_2"
        strsql = strsql & ",tb1.N_102 as tb1_N_102"
        strsql = strsql & ",tb1.N_103 as tb1_N_103"
        strsql = strsql & ",tb1.N_104 as tb1_N_104"
        strsql = strsql & ",tb1.N_105 as tb1_N_105"
        strsql = strsql & ",tb1.N_111 as tb1_N_111"
        strsql = strsql & ",tb1.N_112 as tb1_N_112"
        strsql = strsql & ",tb1.N_113 as tb1_N_113"
        strsql = strsql & ",tb1.N_114 as tb1_N_114"
        strsql = strsql & ",tb1.N_115 as tb1_N_115"
        strsql = strsql & ",tb1.N_901 as tb1_N_901"
        strsql = strsql & ",tb1.N_902 as tb1_N_902"
        strsql = strsql & ",tb1.N_903 as tb1_N_903"
        strsql = strsql & ",tb1.N_45A as tb1_N_45A"
        strsql = strsql & ",tb1.N_46A as tb1_N_46A"
        strsql = strsql & ",tb1.N_47A as tb1_N_47A"
        strsql = strsql & ",tb1.N_48A as tb1_N_48A"
        strsql = strsql & ",tb1.N_103A as tb1_N_103A"
        strsql = strsql & ",tb1.N_104A as tb1_N_104A"
        strsql = strsql & ",tb1.N_105A as tb1_N_105A"
        strsql = strsql & ",tb1.N_106A as tb1_N_106A"
        strsql = strsql & ",tb1.N_107A as tb1_N_107A"
        strsql = strsql & ",tb1.N_102A as tb1_N_102A"
        strsql = strsql & ",tb1.N_101A as tb1_N_101A"
        strsql = strsql & ",tb1.N_5 as tb1_N_5"
        strsql = strsql & ",tb1.N_91A as tb1_N_91A"
        strsql = strsql & ",tb1.N_92A as tb1_N_92A"
        strsql = strsql & ",tb1.N_93A as tb1_N_93A"
        strsql = strsql & ",tb1.N_94A as tb1_N_94A"
        strsql = strsql & ",tb1.UPDCHK as tb1_UPDCHK"
        strsql = strsql & " from 別表N年 as tb1"
        ' Numbers go in unquoted and NENDO as quoted text. With TCD 7, HCD 45 and gikbn1 2, the
        ' condition reads "where 7 = tb1.TCD and 45 = tb1.HCD and 'gﾈﾝﾄﾞ as text' = tb1.NENDO and
        ' tb1.区分 = 2".
        strsql = strsql & "  where  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & " = tb1.TCD and " _
                                      & " " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & " = tb1.HCD and " _
                                      & "  '" & gﾈﾝﾄﾞ & "' = tb1.NENDO" _
                                      & "  and " _
                                      & " tb1.区分 =  " & gikbn1
        ' Sql_Update_Set_01 and the delete in 戻るボタン_Click build the same four-part condition, so
        ' the select, update and delete all address the same row.
        strsql = strsql & ";"

        Return strsql

    End Function
    ''' <summary>
    ''' Copies one reader row into the boxes and takes the row's UPDCHK as the stamp for the next
    ''' save. Numeric columns use the pattern "###,###,###,##0": culture group separators and no
    ''' decimals. So 1234567 shows as "1,234,567", 0 shows as "0" because the last 0 forces a digit,
    ''' and NULL shows as "0". It always returns True and leaves exceptions to the caller.
    ''' </summary>
    Private Function Gamen_Set(ByVal Rd As OdbcDataReader) As Boolean
        'データロード時の値をテキストボックスに設定

        N_2.Text = IIf(Not IsDBNull(Rd("tb1_N_2")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_2")), "0")
        N_3.Text = IIf(Not IsDBNull(Rd("tb1_N_3")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_3")), "0")
        N_4.Text = IIf(Not IsDBNull(Rd("tb1_N_4")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_4")), "0")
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
        N_41A.Text = IIf(Not IsDBNull(Rd("tb1_N_41A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_41A")), "0")
        N_42A.Text = IIf(Not IsDBNull(Rd("tb1_N_42A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_42A")), "0")
        N_43A.Text = IIf(Not IsDBNull(Rd("tb1_N_43A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_43A")), "0")
        N_44A.Text = IIf(Not IsDBNull(Rd("tb1_N_44A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_44A")), "0")
        N_45A.Text = IIf(Not IsDBNull(Rd("tb1_N_45A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_45A")), "0")
        N_46A.Text = IIf(Not IsDBNull(Rd("tb1_N_46A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_46A")), "0")
        N_47A.Text = IIf(Not IsDBNull(Rd("tb1_N_47A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_47A")), "0")
        N_48A.Text = IIf(Not IsDBNull(Rd("tb1_N_48A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_48A")), "0")
        N_82.Text = IIf(Not IsDBNull(Rd("tb1_N_82")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_82")), "0")
        N_83.Text = IIf(Not IsDBNull(Rd("tb1_N_83")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_83")), "0")
        N_84.Text = IIf(Not IsDBNull(Rd("tb1_N_84")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_84")), "0")
        N_85.Text = IIf(Not IsDBNull(Rd("tb1_N_85")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_85")), "0")
        ' The stored totals are shown as read. They are only recomputed when Gamen_Check runs
        ' during a save.
        N_91A.Text = IIf(Not IsDBNull(Rd("tb1_N_91A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_91A")), "0")
        N_92A.Text = IIf(Not IsDBNull(Rd("tb1_N_92A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_92A")), "0")
        N_93A.Text = IIf(Not IsDBNull(Rd("tb1_N_93A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_93A")), "0")
        N_94A.Text = IIf(Not IsDBNull(Rd("tb1_N_94A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_94A")), "0")
        N_111.Text = IIf(Not IsDBNull(Rd("tb1_N_111")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_111")), "0")
        N_112.Text = IIf(Not IsDBNull(Rd("tb1_N_112")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_112")), "0")
        N_113.Text = IIf(Not IsDBNull(Rd("tb1_N_113")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_113")), "0")
        N_114.Text = IIf(Not IsDBNull(Rd("tb1_N_114")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_114")), "0")
        N_115.Text = IIf(Not IsDBNull(Rd("tb1_N_115")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_115")), "0")
        N_101A.Text = IIf(Not IsDBNull(Rd("tb1_N_101A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_101A")), "0")
        N_102A.Text = IIf(Not IsDBNull(Rd("tb1_N_102A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_102A")), "0")
        N_103A.Text = IIf(Not IsDBNull(Rd("tb1_N_103A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_103A")), "0")
        N_104A.Text = IIf(Not IsDBNull(Rd("tb1_N_104A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_104A")), "0")
        N_105A.Text = IIf(Not IsDBNull(Rd("tb1_N_105A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_105A")), "0")
        N_106A.Text = IIf(Not IsDBNull(Rd("tb1_N_106A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_106A")), "0")
        N_107A.Text = IIf(Not IsDBNull(Rd("tb1_N_107A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_107A")), "0")
        ' The three text columns are copied unformatted, and NULL becomes an empty string rather
        ' than "0". IIf returns Object, and assigning it to Text converts it to a string.
        N_901.Text = IIf(Not IsDBNull(Rd("tb1_N_901")), Rd("tb1_N_901"), "")
        N_902.Text = IIf(Not IsDBNull(Rd("tb1_N_902")), Rd("tb1_N_902"), "")
        N_903.Text = IIf(Not IsDBNull(Rd("tb1_N_903")), Rd("tb1_N_903"), "")

        ' The same name lookups as in Page_Load, written without spaces around "=". They refresh
        ' TNM and HNM after each reread.
        TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD=" & TCD.Text, "")
        HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD=" & TCD.Text & " And HCD=" & HCD.Text, "")

        ' Index 0 is cleared because no new stamp is pending after a load. Index 1 becomes the
        ' row's UPDCHK, which the next Sql_Update_Set_01 requires in its WHERE clause. Storing the
        ' array in session carries that value to the postback.
        gupdchk(0) = ""
        gupdchk(1) = Rd("tb1_UPDCHK")
        Session("UpdChk") = gupdchk
        Return True
    End Function
    ''' <summary>
    ''' Normalises and validates each numeric input box, then recomputes the four read-only totals.
    ''' StrConv with vbNarrow turns full-width text into half-width, so "１２３４" becomes "1234". Text
    ''' that parses is rewritten in grouped form, so "1234" becomes "1,234". Text that does not
    ''' parse is replaced with 0, and the first such box is remembered. It returns False, with an
    ''' alert and focus on that box, when any box failed.
    ''' </summary>
    Private Function Gamen_Check() As Boolean
        Gamen_Check = True
        ' RtnChk stays False until the first failing box. After that FocusCtl is left unchanged,
        ' so focus goes to the earliest failing box in this checking order.
        Dim RtnChk As Boolean = False
        Dim FocusCtl As TextBox = Nothing
        N_2.Text = StrConv(N_2.Text, vbNarrow, 0)
        If (Not IsNumeric(N_2.Text)) Then
            ' Integer 0 converts to "0", which parses later. The totals below therefore still
            ' compute, counting a rejected box as zero, and the user sees 0 in place of the
            ' rejected entry.
            N_2.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_2
            End If
        Else
            ' Decimal.Parse reads the same text IsNumeric just approved. Reformatting rounds away
            ' any fraction, so "12.6" becomes "13", and that rounded text is what gets saved.
            N_2.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_2.Text))
        End If

        N_3.Text = StrConv(N_3.Text, vbNarrow, 0)
        If (Not IsNumeric(N_3.Text)) Then
            N_3.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_3
            End If
        Else
            N_3.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_3.Text))
        End If

        N_4.Text = StrConv(N_4.Text, vbNarrow, 0)
        If (Not IsNumeric(N_4.Text)) Then
            N_4.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_4
            End If
        Else
            N_4.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_4.Text))
        End If

        N_12.Text = StrConv(N_12.Text, vbNarrow, 0)
        If (Not IsNumeric(N_12.Text)) Then
            N_12.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_12
            End If
        Else
            N_12.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_12.Text))
        End If

        N_13.Text = StrConv(N_13.Text, vbNarrow, 0)
        If (Not IsNumeric(N_13.Text)) Then
            N_13.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_13
            End If
        Else
            N_13.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_13.Text))
        End If

        N_14.Text = StrConv(N_14.Text, vbNarrow, 0)
        If (Not IsNumeric(N_14.Text)) Then
            N_14.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_14
            End If
        Else
            N_14.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_14.Text))
        End If

        N_15.Text = StrConv(N_15.Text, vbNarrow, 0)
        If (Not IsNumeric(N_15.Text)) Then
            N_15.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_15
            End If
        Else
            N_15.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_15.Text))
        End If

        N_22.Text = StrConv(N_22.Text, vbNarrow, 0)
        If (Not IsNumeric(N_22.Text)) Then
            N_22.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_22
            End If
        Else
            N_22.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_22.Text))
        End If

        N_23.Text = StrConv(N_23.Text, vbNarrow, 0)
        If (Not IsNumeric(N_23.Text)) Then
            N_23.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_23
            End If
        Else
            N_23.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_23.Text))
        End If

        N_24.Text = StrConv(N_24.Text, vbNarrow, 0)
        If (Not IsNumeric(N_24.Text)) Then
            N_24.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_24
            End If
        Else
            N_24.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_24.Text))
        End If

        N_25.Text = StrConv(N_25.Text, vbNarrow, 0)
        If (Not IsNumeric(N_25.Text)) Then
            N_25.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_25
            End If
        Else
            N_25.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_25.Text))
        End If

        N_32.Text = StrConv(N_32.Text, vbNarrow, 0)
        If (Not IsNumeric(N_32.Text)) Then
            N_32.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_32
            End If
        Else
            N_32.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_32.Text))
        End If

        N_33.Text = StrConv(N_33.Text, vbNarrow, 0)
        If (Not IsNumeric(N_33.Text)) Then
            N_33.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_33
            End If
        Else
            N_33.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_33.Text))
        End If

        N_34.Text = StrConv(N_34.Text, vbNarrow, 0)
        If (Not IsNumeric(N_34.Text)) Then
            N_34.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_34
            End If
        Else
            N_34.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_34.Text))
        End If

        N_35.Text = StrConv(N_35.Text, vbNarrow, 0)
        If (Not IsNumeric(N_35.Text)) Then
            N_35.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_35
            End If
        Else
            N_35.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_35.Text))
        End If

        N_42.Text = StrConv(N_42.Text, vbNarrow, 0)
        If (Not IsNumeric(N_42.Text)) Then
            N_42.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_42
            End If
        Else
            N_42.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_42.Text))
        End If

        N_43.Text = StrConv(N_43.Text, vbNarrow, 0)
        If (Not IsNumeric(N_43.Text)) Then
            N_43.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_43
            End If
        Else
            N_43.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_43.Text))
        End If

        N_44.Text = StrConv(N_44.Text, vbNarrow, 0)
        If (Not IsNumeric(N_44.Text)) Then
            N_44.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_44
            End If
        Else
            N_44.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_44.Text))
        End If

        N_45.Text = StrConv(N_45.Text, vbNarrow, 0)
        If (Not IsNumeric(N_45.Text)) Then
            N_45.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_45
            End If
        Else
            N_45.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_45.Text))
        End If

        N_102.Text = StrConv(N_102.Text, vbNarrow, 0)
        If (Not IsNumeric(N_102.Text)) Then
            N_102.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_102
            End If
        Else
            N_102.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_102.Text))
        End If

        N_103.Text = StrConv(N_103.Text, vbNarrow, 0)
        If (Not IsNumeric(N_103.Text)) Then
            N_103.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_103
            End If
        Else
            N_103.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_103.Text))
        End If

        N_104.Text = StrConv(N_104.Text, vbNarrow, 0)
        If (Not IsNumeric(N_104.Text)) Then
            N_104.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_104
            End If
        Else
            N_104.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_104.Text))
        End If

        N_105.Text = StrConv(N_105.Text, vbNarrow, 0)
        If (Not IsNumeric(N_105.Text)) Then
            N_105.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_105
            End If
        Else
            N_105.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_105.Text))
        End If

        N_52.Text = StrConv(N_52.Text, vbNarrow, 0)
        If (Not IsNumeric(N_52.Text)) Then
            N_52.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_52
            End If
        Else
            N_52.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_52.Text))
        End If

        N_53.Text = StrConv(N_53.Text, vbNarrow, 0)
        If (Not IsNumeric(N_53.Text)) Then
            N_53.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_53
            End If
        Else
            N_53.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_53.Text))
        End If

        N_54.Text = StrConv(N_54.Text, vbNarrow, 0)
        If (Not IsNumeric(N_54.Text)) Then
            N_54.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_54
            End If
        Else
            N_54.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_54.Text))
        End If

        N_55.Text = StrConv(N_55.Text, vbNarrow, 0)
        If (Not IsNumeric(N_55.Text)) Then
            N_55.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_55
            End If
        Else
            N_55.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_55.Text))
        End If

        N_62.Text = StrConv(N_62.Text, vbNarrow, 0)
        If (Not IsNumeric(N_62.Text)) Then
            N_62.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_62
            End If
        Else
            N_62.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_62.Text))
        End If

        N_63.Text = StrConv(N_63.Text, vbNarrow, 0)
        If (Not IsNumeric(N_63.Text)) Then
            N_63.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_63
            End If
        Else
            N_63.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_63.Text))
        End If

        N_64.Text = StrConv(N_64.Text, vbNarrow, 0)
        If (Not IsNumeric(N_64.Text)) Then
            N_64.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_64
            End If
        Else
            N_64.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_64.Text))
        End If

        N_65.Text = StrConv(N_65.Text, vbNarrow, 0)
        If (Not IsNumeric(N_65.Text)) Then
            N_65.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_65
            End If
        Else
            N_65.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_65.Text))
        End If

        N_41A.Text = StrConv(N_41A.Text, vbNarrow, 0)
        If (Not IsNumeric(N_41A.Text)) Then
            N_41A.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_41A
            End If
        Else
            N_41A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_41A.Text))
        End If

        N_42A.Text = StrConv(N_42A.Text, vbNarrow, 0)
        If (Not IsNumeric(N_42A.Text)) Then
            N_42A.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_42A
            End If
        Else
            N_42A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_42A.Text))
        End If

        N_43A.Text = StrConv(N_43A.Text, vbNarrow, 0)
        If (Not IsNumeric(N_43A.Text)) Then
            N_43A.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_43A
            End If
        Else
            N_43A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_43A.Text))
        End If

        N_44A.Text = StrConv(N_44A.Text, vbNarrow, 0)
        If (Not IsNumeric(N_44A.Text)) Then
            N_44A.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_44A
            End If
        Else
            N_44A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_44A.Text))
        End If

        N_45A.Text = StrConv(N_45A.Text, vbNarrow, 0)
        If (Not IsNumeric(N_45A.Text)) Then
            N_45A.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_45A
            End If
        Else
            N_45A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_45A.Text))
        End If

        N_46A.Text = StrConv(N_46A.Text, vbNarrow, 0)
        If (Not IsNumeric(N_46A.Text)) Then
            N_46A.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_46A
            End If
        Else
            N_46A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_46A.Text))
        End If

        N_47A.Text = StrConv(N_47A.Text, vbNarrow, 0)
        If (Not IsNumeric(N_47A.Text)) Then
            N_47A.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_47A
            End If
        Else
            N_47A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_47A.Text))
        End If

        N_48A.Text = StrConv(N_48A.Text, vbNarrow, 0)
        If (Not IsNumeric(N_48A.Text)) Then
            N_48A.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_48A
            End If
        Else
            N_48A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_48A.Text))
        End If

        N_82.Text = StrConv(N_82.Text, vbNarrow, 0)
        If (Not IsNumeric(N_82.Text)) Then
            N_82.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_82
            End If
        Else
            N_82.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_82.Text))
        End If

        N_83.Text = StrConv(N_83.Text, vbNarrow, 0)
        If (Not IsNumeric(N_83.Text)) Then
            N_83.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_83
            End If
        Else
            N_83.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_83.Text))
        End If

        N_84.Text = StrConv(N_84.Text, vbNarrow, 0)
        If (Not IsNumeric(N_84.Text)) Then
            N_84.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_84
            End If
        Else
            N_84.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_84.Text))
        End If

        N_85.Text = StrConv(N_85.Text, vbNarrow, 0)
        If (Not IsNumeric(N_85.Text)) Then
            N_85.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_85
            End If
        Else
            N_85.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_85.Text))
        End If

        ' N_111 to N_115 and N_101A to N_107A are checked and reformatted like the boxes above,
        ' but none of them feeds the four totals below.
        N_111.Text = StrConv(N_111.Text, vbNarrow, 0)
        If (Not IsNumeric(N_111.Text)) Then
            N_111.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_111
            End If
        Else
            N_111.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_111.Text))
        End If

        N_112.Text = StrConv(N_112.Text, vbNarrow, 0)
        If (Not IsNumeric(N_112.Text)) Then
            N_112.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_112
            End If
        Else
            N_112.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_112.Text))
        End If

        N_113.Text = StrConv(N_113.Text, vbNarrow, 0)
        If (Not IsNumeric(N_113.Text)) Then
            N_113.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_113
            End If
        Else
            N_113.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_113.Text))
        End If

        N_114.Text = StrConv(N_114.Text, vbNarrow, 0)
        If (Not IsNumeric(N_114.Text)) Then
            N_114.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_114
            End If
        Else
            N_114.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_114.Text))
        End If

        N_115.Text = StrConv(N_115.Text, vbNarrow, 0)
        If (Not IsNumeric(N_115.Text)) Then
            N_115.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_115
            End If
        Else
            N_115.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_115.Text))
        End If

        N_101A.Text = StrConv(N_101A.Text, vbNarrow, 0)
        If (Not IsNumeric(N_101A.Text)) Then
            N_101A.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_101A
            End If
        Else
            N_101A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_101A.Text))
        End If

        N_102A.Text = StrConv(N_102A.Text, vbNarrow, 0)
        If (Not IsNumeric(N_102A.Text)) Then
            N_102A.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_102A
            End If
        Else
            N_102A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_102A.Text))
        End If

        N_103A.Text = StrConv(N_103A.Text, vbNarrow, 0)
        If (Not IsNumeric(N_103A.Text)) Then
            N_103A.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_103A
            End If
        Else
            N_103A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_103A.Text))
        End If

        N_104A.Text = StrConv(N_104A.Text, vbNarrow, 0)
        If (Not IsNumeric(N_104A.Text)) Then
            N_104A.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_104A
            End If
        Else
            N_104A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_104A.Text))
        End If

        N_105A.Text = StrConv(N_105A.Text, vbNarrow, 0)
        If (Not IsNumeric(N_105A.Text)) Then
            N_105A.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_105A
            End If
        Else
            N_105A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_105A.Text))
        End If

        N_106A.Text = StrConv(N_106A.Text, vbNarrow, 0)
        If (Not IsNumeric(N_106A.Text)) Then
            N_106A.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_106A
            End If
        Else
            N_106A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_106A.Text))
        End If

        N_107A.Text = StrConv(N_107A.Text, vbNarrow, 0)
        If (Not IsNumeric(N_107A.Text)) Then
            N_107A.Text = 0
            If RtnChk = False Then
                RtnChk = True
                FocusCtl = N_107A
            End If
        Else
            N_107A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_107A.Text))
        End If

        ' The free-text fields are not number-checked. cm.StrCut receives each text together with
        ' the box's MaxLength from the markup, which is 0 when the markup sets none.
        N_901.Text = cm.StrCut(N_901.Text, N_901.MaxLength)
        N_902.Text = cm.StrCut(N_902.Text, N_902.MaxLength)
        N_903.Text = cm.StrCut(N_903.Text, N_903.MaxLength)

        ' Each total adds one column across the row groups. Every box was rewritten above to
        ' grouped digits or "0", so each Decimal.Parse here reads valid text. For example, N_2
        ' "1,000", N_12 "2,500" and the other nine parts "0" give N_91A "3,500". The sums run even
        ' when a box failed.
        N_91A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_2.Text) _
                                    + Decimal.Parse(N_12.Text) _
                                    + Decimal.Parse(N_22.Text) _
                                    + Decimal.Parse(N_32.Text) _
                                    + Decimal.Parse(N_42.Text) _
                                    + Decimal.Parse(N_102.Text) _
                                    + Decimal.Parse(N_52.Text) _
                                    + Decimal.Parse(N_62.Text) _
                                    + Decimal.Parse(N_41A.Text) _
                                    + Decimal.Parse(N_45A.Text) _
                                    + Decimal.Parse(N_82.Text))
        N_92A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_3.Text) _
                                    + Decimal.Parse(N_13.Text) _
                                    + Decimal.Parse(N_23.Text) _
                                    + Decimal.Parse(N_33.Text) _
                                    + Decimal.Parse(N_43.Text) _
                                    + Decimal.Parse(N_103.Text) _
                                    + Decimal.Parse(N_53.Text) _
                                    + Decimal.Parse(N_63.Text) _
                                    + Decimal.Parse(N_42A.Text) _
                                    + Decimal.Parse(N_46A.Text) _
                                    + Decimal.Parse(N_83.Text))
        N_93A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_4.Text) _
                                    + Decimal.Parse(N_14.Text) _
                                    + Decimal.Parse(N_24.Text) _
                                    + Decimal.Parse(N_34.Text) _
                                    + Decimal.Parse(N_44.Text) _
                                    + Decimal.Parse(N_104.Text) _
                                    + Decimal.Parse(N_54.Text) _
                                    + Decimal.Parse(N_64.Text) _
                                    + Decimal.Parse(N_43A.Text) _
                                    + Decimal.Parse(N_47A.Text) _
                                    + Decimal.Parse(N_84.Text))
        ' N_94A adds ten parts, starting at N_15. There is no box for N_5, which Sql_Update_Set_01
        ' writes as 0.
        N_94A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_15.Text) _
                                    + Decimal.Parse(N_25.Text) _
                                    + Decimal.Parse(N_35.Text) _
                                    + Decimal.Parse(N_45.Text) _
                                    + Decimal.Parse(N_105.Text) _
                                    + Decimal.Parse(N_55.Text) _
                                    + Decimal.Parse(N_65.Text) _
                                    + Decimal.Parse(N_44A.Text) _
                                    + Decimal.Parse(N_48A.Text) _
                                    + Decimal.Parse(N_85.Text))

        ' FocusCtl is set whenever RtnChk is True, so Focus has a target here. Returning False
        ' makes 登録ボタン_Click skip the database entirely, while the corrected and recomputed text
        ' stays on the page.
        If (RtnChk = True) Then
            JMsgBox("データチェック", "入力内容を確認して下さい。")
            FocusCtl.Focus()
            Gamen_Check = False
        Else
            Gamen_Check = True
        End If
    End Function
    ''' <summary>
    ''' Builds the UPDATE that writes the boxes back to the row. Decimal.Parse(...).ToString()
    ''' strips the grouping, so "1,234,567" is written as 1234567. Gamen_Check has already left only
    ''' grouped integer text or "0" in each numeric box. The text fields are passed through
    ''' cm.SanitizeSQL and quoted.
    ''' </summary>
    Private Function Sql_Update_Set_01() As String
        Sql_Update_Set_01 = ""
        Dim strsql As String = ""

        '**************************************************
        '　内容：データ更新文字列生成
        '　引数：なし
        '　戻値：SQL文字列
        '**************************************************
        '更新処理
        strsql = "UPDATE 別表N年 SET "

        strsql = strsql & " N_2 =  " & Decimal.Parse(N_2.Text).ToString()
        strsql = strsql & ",N_3 =  " & Decimal.Parse(N_3.Text).ToString()
        strsql = strsql & ",N_4 =  " & Decimal.Parse(N_4.Text).ToString()
        ' N_5 has no box on this form and is set to 0 on each save.
        strsql = strsql & ",N_5 = 0"
        strsql = strsql & ",N_12 =  " & Decimal.Parse(N_12.Text).ToString()
        strsql = strsql & ",N_13 =  " & Decimal.Parse(N_13.Text).ToString()
        strsql = strsql & ",N_14 =  " & Decimal.Parse(N_14.Text).ToString()
        strsql = strsql & ",N_15 =  " & Decimal.Parse(N_15.Text).ToString()
        strsql = strsql & ",N_22 =  " & Decimal.Parse(N_22.Text).ToString()
        strsql = strsql & ",N_23 =  " & Decimal.Parse(N_23.Text).ToString()
        strsql = strsql & ",N_24 =  " & Decimal.Parse(N_24.Text).ToString()
        strsql = strsql & ",N_25 =  " & Decimal.Parse(N_25.Text).ToString()
        strsql = strsql & ",N_32 =  " & Decimal.Parse(N_32.Text).ToString()
        strsql = strsql & ",N_33 =  " & Decimal.Parse(N_33.Text).ToString()
        strsql = strsql & ",N_34 =  " & Decimal.Parse(N_34.Text).ToString()
        strsql = strsql & ",N_35 =  " & Decimal.Parse(N_35.Text).ToString()
        strsql = strsql & ",N_42 =  " & Decimal.Parse(N_42.Text).ToString()
        strsql = strsql & ",N_43 =  " & Decimal.Parse(N_43.Text).ToString()
        strsql = strsql & ",N_44 =  " & Decimal.Parse(N_44.Text).ToString()
        strsql = strsql & ",N_45 =  " & Decimal.Parse(N_45.Text).ToString()
        strsql = strsql & ",N_102 =  " & Decimal.Parse(N_102.Text).ToString()
        strsql = strsql & ",N_103 =  " & Decimal.Parse(N_103.Text).ToString()
        strsql = strsql & ",N_104 =  " & Decimal.Parse(N_104.Text).ToString()
        strsql = strsql & ",N_105 =  " & Decimal.Parse(N_105.Text).ToString()
        strsql = strsql & ",N_52 =  " & Decimal.Parse(N_52.Text).ToString()
        strsql = strsql & ",N_53 =  " & Decimal.Parse(N_53.Text).ToString()
        strsql = strsql & ",N_54 =  " & Decimal.Parse(N_54.Text).ToString()
        strsql = strsql & ",N_55 =  " & Decimal.Parse(N_55.Text).ToString()
        strsql = strsql & ",N_62 =  " & Decimal.Parse(N_62.Text).ToString()
        strsql = strsql & ",N_63 =  " & Decimal.Parse(N_63.Text).ToString()
        strsql = strsql & ",N_64 =  " & Decimal.Parse(N_64.Text).ToString()
        strsql = strsql & ",N_65 =  " & Decimal.Parse(N_65.Text).ToString()
        strsql = strsql & ",N_41A =  " & Decimal.Parse(N_41A.Text).ToString()
        strsql = strsql & ",N_42A =  " & Decimal.Parse(N_42A.Text).ToString()
        strsql = strsql & ",N_43A =  " & Decimal.Parse(N_43A.Text).ToString()
        strsql = strsql & ",N_44A =  " & Decimal.Parse(N_44A.Text).ToString()
        strsql = strsql & ",N_45A =  " & Decimal.Parse(N_45A.Text).ToString()
        strsql = strsql & ",N_46A =  " & Decimal.Parse(N_46A.Text).ToString()
        strsql = strsql & ",N_47A =  " & Decimal.Parse(N_47A.Text).ToString()
        strsql = strsql & ",N_48A =  " & Decimal.Parse(N_48A.Text).ToString()
        strsql = strsql & ",N_82 =  " & Decimal.Parse(N_82.Text).ToString()
        strsql = strsql & ",N_83 =  " & Decimal.Parse(N_83.Text).ToString()
        strsql = strsql & ",N_84 =  " & Decimal.Parse(N_84.Text).ToString()
        strsql = strsql & ",N_85 =  " & Decimal.Parse(N_85.Text).ToString()
        ' The totals written here are the ones Gamen_Check just computed, not values typed in the
        ' browser.
        strsql = strsql & ",N_91A =  " & Decimal.Parse(N_91A.Text).ToString()
        strsql = strsql & ",N_92A =  " & Decimal.Parse(N_92A.Text).ToString()
        strsql = strsql & ",N_93A =  " & Decimal.Parse(N_93A.Text).ToString()
        strsql = strsql & ",N_94A =  " & Decimal.Parse(N_94A.Text).ToString()
        strsql = strsql & ",N_111 =  " & Decimal.Parse(N_111.Text).ToString()
        strsql = strsql & ",N_112 =  " & Decimal.Parse(N_112.Text).ToString()
        strsql = strsql & ",N_113 =  " & Decimal.Parse(N_113.Text).ToString()
        strsql = strsql & ",N_114 =  " & Decimal.Parse(N_114.Text).ToString()
        strsql = strsql & ",N_115 =  " & Decimal.Parse(N_115.Text).ToString()
        strsql = strsql & ",N_101A =  " & Decimal.Parse(N_101A.Text).ToString()
        strsql = strsql & ",N_102A =  " & Decimal.Parse(N_102A.Text).ToString()
        strsql = strsql & ",N_103A =  " & Decimal.Parse(N_103A.Text).ToString()
        strsql = strsql & ",N_104A =  " & Decimal.Parse(N_104A.Text).ToString()
        strsql = strsql & ",N_105A =  " & Decimal.Parse(N_105A.Text).ToString()
        strsql = strsql & ",N_106A =  " & Decimal.Parse(N_106A.Text).ToString()
        strsql = strsql & ",N_107A =  " & Decimal.Parse(N_107A.Text).ToString()
        strsql = strsql & ",N_901 = '" & cm.SanitizeSQL(N_901.Text) & "'"
        strsql = strsql & ",N_902 = '" & cm.SanitizeSQL(N_902.Text) & "'"
        strsql = strsql & ",N_903 = '" & cm.SanitizeSQL(N_903.Text) & "'"
        ' The new stamp made in Data_Update. The row takes it only if the WHERE clause below
        ' matches.
        strsql = strsql & ",UPDCHK = '" & gupdchk(0) & "'"

        ' Same key as Sql_Select_Set, without the tb1 alias. The UPDCHK condition appended below
        ' holds the stamp this page last read. If another save has since written a different
        ' stamp, no row matches, ExecuteSql5 returns 0 and Data_Update throws.
        strsql = strsql & "  where  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & " = TCD" & _
                            " and  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & " = HCD" & _
                            " and " & "  '" & gﾈﾝﾄﾞ & "' = NENDO " & _
                            " and  区分 =  " & gikbn1
        '2016.09.23
        '排他制御用
        strsql = strsql & " AND UPDCHK = '" & gupdchk(1) & "'"

        strsql = strsql & ";"

        Return strsql

    End Function

    ''' <summary>
    ''' Save handler. The order is check, snapshot stamps, UPDATE, reread, commit, then mark saved;
    ''' any exception restores the stamps and rolls back.
    ''' </summary>
    Protected Sub 登録ボタン_Click(sender As Object, e As EventArgs) Handles 登録ボタン.Click

        ' A fresh OdbcDbIf for each click. The transaction and both calls below use it, and
        ' Finally disconnects it.
        Dim objDb As New OdbcDbIf

        ' New String(8) has indices 0 to 8, so nine elements. That matches gupdchk and the count
        ' of 9 passed to both Array.Copy calls.
        Dim updchktemp As String() = New String(8) {}

        Dim currentMethod = System.Reflection.MethodBase.GetCurrentMethod()
        Dim currentMethodName As String = currentMethod.Name

        '入力チェック
        If Gamen_Check() Then
            ' Data_Update overwrites index 0 before its UPDATE and index 1 after it, and the
            ' reread overwrites both again. This copy is the only record of the stamps as they
            ' stood when the click arrived.
            Array.Copy(gupdchk, updchktemp, 9)

            Try

                objDb.Connect("kokuho")
                ' The UPDATE and the reread both go through objDb between BeginTransaction and
                ' CommitTransaction, so a failure in either rolls back both. Clearing
                ' 戻るボタン.OnClientClick after the commit marks the page as saved. This removes the confirm
                ' prompt and switches the back button to its non-deleting path.
                objDb.BeginTransaction()

                'データ更新
                Call Data_Update(objDb)

                'データロードして画面に表示
                Call Data_Set(objDb)

                'コミット
                objDb.CommitTransaction()
                ' 戻るボタン押下時のチェック処理（メッセージボックスのYesが押された時のみ有効）
                戻るボタン.OnClientClick = ""

                ' Shown only after the commit succeeded. Focus then moves to the back button,
                ' whose confirm prompt has just been removed.
                JMsgBox("データ登録", "入力したデータを登録しました。")
                戻るボタン.Focus()

            Catch ex As Exception

                ' Restores index 1 to the stamp the page read, so another attempt compares against
                ' that value again. Index 0 is cleared because the stamp from this attempt is
                ' rolled back below, and the session copy is refreshed to match.
                Array.Copy(updchktemp, gupdchk, 9)
                gupdchk(0) = String.Empty
                Session("UpdChk") = gupdchk

                'ロールバック
                objDb.RollbackTransaction()

                Dim strIP As String = System.Web.HttpContext.Current.Request.UserHostAddress
                Dim strBrowser As String = Request.Browser.Browser + Request.Browser.Version
                cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, strIP, strBrowser, guserid,
                                          "別N画面年11",
                                          currentMethodName, ex.Source, ex.Message))

                ' The user sees ex.Message after JMsgBox removes quotes and line breaks from it.
                ' For a lost concurrency check, this is the message thrown in Data_Update.
                JMsgBox(currentMethodName, ex.Message)

            Finally

                ' Disconnects on both the commit path and the rollback path.
                objDb.Disconnect()

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Leaves the form. If a save succeeded on this page, it calls TanClass.TNS画 and logs.
    ''' Otherwise the user already confirmed leaving, and the row is deleted when the Refer2 value
    ''' is 0. Either way it then redirects.
    ''' </summary>
    Protected Sub 戻るボタン_Click(sender As Object, e As EventArgs) Handles 戻るボタン.Click
        Dim strMsg As String = "入力処理"
        Dim intDiv As Integer = 0
        Dim FLG02 As String = ""

        strMsg = strMsg & "　別表Ｎ表"

        ' FLG02 names the column passed to Refer2 below.
        FLG02 = "FLG02"
        ' Maps gikbn1 to a log suffix and to intDiv, which equals 30 plus gikbn1 for each of the
        ' six listed values. For example, 2 gives "（70一般）" and 32. Any other value leaves no
        ' suffix and intDiv 0.
        Select Case gikbn1
            Case 0
                strMsg &= "（全体）"
                intDiv = 30
            Case 1
                strMsg &= "（一般分）"
                intDiv = 31
            Case 2
                strMsg &= "（70一般）"
                intDiv = 32
            Case 3
                strMsg &= "（70現役）"
                intDiv = 33
            Case 4
                strMsg &= "（未就学）"
                intDiv = 34
            Case 5
                strMsg &= "（前高齢）"
                intDiv = 35
        End Select

        ' OnClientClick is kept in view state. Page_Load sets the confirm script on first display,
        ' and 登録ボタン_Click clears it after a commit, so an empty value means a save succeeded since
        ' the page opened. A non-empty value means the confirm was answered OK, because Cancel
        ' returns false in the browser and no postback happens.
        If 戻るボタン.OnClientClick = "" Then
            Dim Tan As New TanClass
            ' The last argument is 1 only when gikbn1 is 4, and 0 for every other value.
            Tan.TNS画(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝﾄﾞ, If(gikbn1 = 4, 1, 0))
            'ログ出力
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝﾄﾞ, HNM.Text, "地単年報", strMsg, "")

        Else
            Dim db_ As New OdbcDbIf
            ' Deletes by the same four key parts as Sql_Select_Set, with no UPDCHK condition, so
            ' the row goes whatever stamp it holds. It runs only when Refer2 returns 0 for FLG02
            ' at this NENDO, TCD, HCD and DIV = intDiv.
            Dim strSql As String = "Delete From 別表N年 Where NENDO ='" & gﾈﾝﾄﾞ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And 区分 = " & gikbn1 & ";"

            ' 確定ﾌﾗｸﾞが0の場合のみDELETE実行
            If cm.Refer2("東単有無表", FLG02, "NENDO ='" & gﾈﾝﾄﾞ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & intDiv, "") = 0 Then
                ' There is no Catch. A failing delete still disconnects and disposes in Finally,
                ' then the exception leaves the handler before the log entry and the redirect.
                Try
                    db_.Connect("kokuho")
                    db_.ExecuteSql5(strSql, -1)
                Finally
                    db_.Disconnect()
                    db_.Dispose()
                End Try
            End If

            'ログ出力
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単年報", strMsg & "（キャンセル）", "")

        End If

        ' Response.Redirect ends the request, so nothing after the chosen branch runs.
        If gmenu = "" Then
            'Menuに戻る
            Response.Redirect("TNMENU.aspx")

        Else

            Response.Redirect(gmenu)

        End If

    End Sub

    ''' <summary>
    ''' 帳票プレビュー
    ''' </summary>
    ''' <param name="pName">呼出し先jsp名</param>
    ''' <param name="pTitle">呼出し先Title</param>
    ''' <remarks></remarks>
    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")
        ' The random number varies the script key, because RegisterStartupScript keeps only the
        ' first script for a given type and key in a request. Next(99999) gives 0 to 99998, and
        ' "00000" pads it, so 42 becomes "Key00042".
        Dim Key As New System.Random
        Dim wk_Key As Integer = Key.Next(99999)
        ' pName and pTitle are placed inside single-quoted JavaScript strings as given. The
        ' feature string opens a 900 by 750 window at the top-left corner, with scroll bars and
        ' resizing.
        ClientScript.RegisterStartupScript(Me.GetType(), "Key" & wk_Key.ToString("00000"), "<script type='text/javascript'>window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>")
    End Sub

    ''' <summary>
    ''' メッセージボックス表示処理
    ''' </summary>
    ''' <param name="pMsg1">メッセージ１</param>
    ''' <param name="pMsg2">メッセージ２</param>
    ''' <remarks></remarks>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        ' Removes CR, LF, single quotes and double quotes from the second message so it stays
        ' inside the single-quoted alert string. The "\n" between the two parts is a JavaScript
        ' escape that puts them on separate lines.
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        ' The key "Mess1" is fixed, and RegisterClientScriptBlock ignores a second registration
        ' with the same type and key in one request. So only the first JMsgBox call of a request
        ' shows an alert.
        ClientScript.RegisterClientScriptBlock(Me.GetType(), "Mess1", "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>")
    End Sub

End Class
End Namespace
