' Data-entry page for one row of the 別表U table. The row is keyed by a month, a prefecture number,
' an insurer number and a DIV value, all taken from a parameter struct held in the session. On the
' first request it looks up the master names, reads the row through a built SELECT and fills the
' numeric text boxes with comma formatting. On 登録 it narrows and validates the inputs, then writes
' them back inside a transaction, guarded by an UPDCHK stamp pair that gupdchk carries between
' postbacks in Session("UpdChk"). The back button either finishes after a successful registration
' or, on cancel, may delete rows before redirecting to the menu.
Imports System.Data.Odbc
Imports KLcm
Namespace KLTAN13
Partial Class 別U画面
    Inherits System.Web.UI.Page

    ' Used by Gamen_Check in place of the runtime IsNumeric. It accepts exactly the text that
    ' Decimal.Parse reads with the current culture, so every field that passes can be formatted.
    Private Shared Function IsNumeric(ByVal value As String) As Boolean
        Dim d As Decimal
        ' TryParse without a style argument uses NumberStyles.Number, so thousands separators, a
        ' sign and surrounding spaces are accepted, while an empty or blank box returns False and
        ' is treated as an error.
        Return Decimal.TryParse(value, d)
    End Function

    ''' <summary>
    ''' Page-instance copies of the session parameters. Page_Load refills them on every request,
    ''' postbacks included, because each request gets a new page object and these fields are not
    ''' kept in ViewState.
    ''' </summary>
    Private guserid As String
    Private gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Private gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    Private gﾈﾝｹﾞﾂ As Date
    Private gﾈﾝﾄﾞ As Date
    Private gdiv As Integer
    Private gmenu As String
    Private gikbn1 As Integer
    Private gikbn2 As Integer
    Private gikbn3 As Integer
    Private gskbn1 As String
    Private gskbn2 As String
    Private gskbn3 As String
    Private gchkkey As String
    ''' <summary>
    ''' Nine-slot stamp array shared through Session("UpdChk"). Slot 1 holds the UPDCHK value the
    ''' row had when last read or written, and slot 0 holds the fresh stamp of an update in progress
    ''' (empty otherwise). Only slots 0 and 1 are used here, but 登録ボタン_Click backs up and restores
    ''' all nine slots, so the array must keep at least nine elements.
    ''' </summary>
    Private gupdchk() As String = {"", "", "", "", "", "", "", "", ""}
    Dim cm As New ClsCommon
    ''' <summary>
    ''' Starts as an empty struct; Page_Load replaces it with the one stored in Session("Param")
    ''' before any field is read.
    ''' </summary>
    Dim pm As New ClsCommon.Param_Struct    'パラメータ取得構造体

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Without the session struct the page cannot tell which row to edit, so it redirects to
        ' the login page in timeout mode. Response.Redirect with its default arguments ends the
        ' response, so the copying below runs only when a struct exists.
        If Session("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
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
        ' Concatenates fixed-width key parts: the fiscal year's four-digit year, the month as
        ' yyyyMM, the prefecture as two digits, the insurer as three and DIV as two. For example,
        ' prefecture 13, insurer 5 and DIV 1 end the key with "1300501".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        ' Reloads the stamp pair saved by the previous request (by Gamen_Set, Data_Update or the
        ' 登録 rollback). On the very first request nothing is stored yet, so the nine empty strings
        ' stay until Data_Set fills the first two slots.
        If Not Session("UpdChk") Is Nothing Then
            gupdchk = CType(Session("UpdChk"), String())
        End If

        ' This block runs only on the first request. Visibility, ReadOnly, attributes and the
        ' confirm script survive postbacks through ViewState, and re-reading the row here on a
        ' postback would overwrite what the user typed.
        If Not IsPostBack Then

            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"

            ﾈﾝﾄﾞ.Visible = False
            ﾈﾝｹﾞﾂ.Visible = False
            ' U_900 holds the derived payment month; it is hidden but still written by
            ' Sql_Update_Set_01. The confirm prompt set on the back button stays until a
            ' successful 登録 clears it, and 戻るボタン_Click reads the empty value as the sign that the
            ' data was saved.
            U_900.Visible = False

            ' The U_91 to U_95 totals cannot be typed into. Gamen_Check skips them, and because a
            ' read-only TextBox ignores posted changes, Sql_Update_Set_01 writes back the text
            ' Gamen_Set displayed.
            U_91.ReadOnly = True
            U_92.ReadOnly = True
            U_93.ReadOnly = True
            U_94.ReadOnly = True
            U_95.ReadOnly = True

            ' Selecting the whole content on focus lets the user replace a formatted value such as
            ' "1,234" simply by typing over it.
            U_1.Attributes.Add("onfocus", "this.select();")
            U_2.Attributes.Add("onfocus", "this.select();")
            U_3.Attributes.Add("onfocus", "this.select();")
            U_4.Attributes.Add("onfocus", "this.select();")
            U_5.Attributes.Add("onfocus", "this.select();")
            U_21.Attributes.Add("onfocus", "this.select();")
            U_26.Attributes.Add("onfocus", "this.select();")
            U_27.Attributes.Add("onfocus", "this.select();")
            U_28.Attributes.Add("onfocus", "this.select();")
            U_29.Attributes.Add("onfocus", "this.select();")
            U_30.Attributes.Add("onfocus", "this.select();")
            U_31.Attributes.Add("onfocus", "this.select();")
            U_32.Attributes.Add("onfocus", "this.select();")
            U_33.Attributes.Add("onfocus", "this.select();")
            U_34.Attributes.Add("onfocus", "this.select();")
            U_35.Attributes.Add("onfocus", "this.select();")
            U_36.Attributes.Add("onfocus", "this.select();")
            U_37.Attributes.Add("onfocus", "this.select();")
            U_38.Attributes.Add("onfocus", "this.select();")
            U_39.Attributes.Add("onfocus", "this.select();")
            U_40.Attributes.Add("onfocus", "this.select();")
            U_41.Attributes.Add("onfocus", "this.select();")
            U_42.Attributes.Add("onfocus", "this.select();")
            U_43.Attributes.Add("onfocus", "this.select();")
            U_44.Attributes.Add("onfocus", "this.select();")
            U_45.Attributes.Add("onfocus", "this.select();")
            U_46.Attributes.Add("onfocus", "this.select();")
            U_47.Attributes.Add("onfocus", "this.select();")
            U_48.Attributes.Add("onfocus", "this.select();")
            U_49.Attributes.Add("onfocus", "this.select();")
            U_50.Attributes.Add("onfocus", "this.select();")
            U_51.Attributes.Add("onfocus", "this.select();")
            U_55.Attributes.Add("onfocus", "this.select();")
            U_56.Attributes.Add("onfocus", "this.select();")
            U_60.Attributes.Add("onfocus", "this.select();")
            U_61.Attributes.Add("onfocus", "this.select();")
            U_66.Attributes.Add("onfocus", "this.select();")
            U_71.Attributes.Add("onfocus", "this.select();")
            U_72.Attributes.Add("onfocus", "this.select();")
            U_73.Attributes.Add("onfocus", "this.select();")
            U_74.Attributes.Add("onfocus", "this.select();")
            U_75.Attributes.Add("onfocus", "this.select();")
            U_91.Attributes.Add("onfocus", "this.select();")
            U_92.Attributes.Add("onfocus", "this.select();")
            U_93.Attributes.Add("onfocus", "this.select();")
            U_94.Attributes.Add("onfocus", "this.select();")
            U_95.Attributes.Add("onfocus", "this.select();")
            U_901.Attributes.Add("onfocus", "this.select();")
            U_902.Attributes.Add("onfocus", "this.select();")
            U_903.Attributes.Add("onfocus", "this.select();")
            WK1.Attributes.Add("onfocus", "this.select();")

            年月.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度　：　" & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & gﾈﾝｹﾞﾂ.ToString("M月")

            見出し.Text = "給付別表Ｕ表"

            ' The codes are zero-padded for display (prefecture 7 shows as "07", insurer 5 as
            ' "005"), and the same text is spliced unquoted into the conditions passed to cm.Refer
            ' for the master-table names.
            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text & " And HCD = " & HCD.Text, "")

            ' Reads the row on its own connection. On failure an alert is shown and the boxes keep
            ' their markup values.
            Call Data_Set()

            '入力可能な最初のテキストボックスにフォーカスを移す
            Dim obA As Object
            Dim obB As Object
            ' Walks only the page's direct children and their children, late-bound through Object,
            ' looking for a text box that is visible and not read-only to receive the initial
            ' focus. Text boxes nested deeper are not considered.
            For Each obA In Me.Page.Controls
                For Each obB In obA.Controls
                    ' The comparison is on the full type name string, so only exact TextBox
                    ' instances match; a control of a derived type is skipped.
                    If obB.GetType.ToString = "System.Web.UI.WebControls.TextBox" Then
                        If obB.Visible = True And obB.ReadOnly = False Then
                            obB.Focus()
                            Exit For
                        End If
                    End If
                Next
            Next

        End If

    End Sub
    'DB接続　データ表示処理（単体）-------------------------------------------------------------------------------------
    Private Function Data_Set() As Boolean
        ' Standalone read used on first load. It opens its own "kokuho" connection, runs the
        ' SELECT from Sql_Select_Set and returns True once the Try completes. Any exception is
        ' turned into an alert and the method returns False, so nothing propagates to Page_Load.
        Dim dbReader As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim db As New OdbcDbIf
        Data_Set = False

        'ＳＱＬ文の設定
        strSQL = Sql_Select_Set()

        Try
            '接続
            Call db.Connect("kokuho")

            'ＳＱＬ発行
            dbReader = db.ExecuteSql2(strSQL, -1)

            ' Only the first row is used. When no row matches, Gamen_Set is skipped, so the boxes
            ' keep their markup values and gupdchk keeps whatever the session held, yet the method
            ' still returns True.
            If dbReader.HasRows = True Then
                dbReader.Read()
                Call Gamen_Set(dbReader)
            End If

            Data_Set = True
        Catch ex As Exception
            Call JMsgBox("Data_Set", ex.Message)
        Finally
            '切断
            Call db.Disconnect()
            ' The reader is Nothing when ExecuteSql2 threw before returning, hence the check
            ' before Dispose.
            If Not dbReader Is Nothing Then
                dbReader.Dispose()
            End If
        End Try
    End Function

    'DB接続　データ表示処理(db使いまわし)------------------------------------------------------------------------------
    Private Function Data_Set(ByVal db As OdbcDbIf) As Boolean
        ' Overload for use inside 登録ボタン_Click's transaction. It reads through the caller's
        ' connection and leaves connecting, committing and disconnecting to the caller. Unlike the
        ' first overload, it logs a failure and rethrows it, so the caller's rollback path runs.
        Dim dbReader As Odbc.OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Data_Set = False

        ' The method name becomes the location text in the error log entry.
        Dim msg As String = System.Reflection.MethodInfo.GetCurrentMethod().Name

        'ＳＱＬ文の設定
        strSQL = Sql_Select_Set()

        Try
            'ＳＱＬ発行
            dbReader = db.ExecuteSql2(strSQL, -1)

            ' Re-reading after the update refreshes the boxes with the stored values, including
            ' any change made by ClsKousing in the same transaction. Through Gamen_Set, it also
            ' makes gupdchk(1) the stamp just written.
            If dbReader.HasRows = True Then
                dbReader.Read()
                Call Gamen_Set(dbReader)
            End If

            Data_Set = True
        Catch ex As Exception
            Dim userhost As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim brow As String = Request.Browser.Browser & Request.Browser.Version
            '例外が発生した時の処理
            Call cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, userhost, brow, Me.guserid, "別U画面", msg, ex.Source, ex.Message))
            Throw ex

        Finally
            If dbReader IsNot Nothing Then
                dbReader.Dispose()
            End If
        End Try
    End Function

    'DB接続　データ更新処理---------------------------------------------------------------------------------------------
    Private Function Data_Update(ByVal db As OdbcDbIf) As Boolean
        ' Writes the edited values to 別表U through the caller's connection, with an optimistic
        ' check. The UPDATE matches only while the row's UPDCHK still equals gupdchk(1), and it
        ' stores the new stamp held in gupdchk(0).
        Dim strSQL As String = ""
        Data_Update = False
        Dim msg As String = System.Reflection.MethodInfo.GetCurrentMethod().Name

        Dim dtNow As System.DateTime = System.DateTime.Now
        ' The stamp is the 19-character seconds text followed by the unpadded millisecond count,
        ' cut to 20 characters, so only the first millisecond digit survives. For example, 345 ms
        ' appends "345" and keeps "3", and 7 ms keeps "7". The millisecond part always has at
        ' least one digit, so Substring(0, 20) always has enough characters.
        gupdchk(0) = dtNow.ToString("yyyy/MM/dd HH:mm:ss") & dtNow.Millisecond
        gupdchk(0) = gupdchk(0).Substring(0, 20)

        Try
            'ＳＱＬ文の設定
            strSQL = Sql_Update_Set_01()

            '更新
            If db.ExecuteSql5(strSQL, -1) = 0 Then
                ' A result of 0 from ExecuteSql5 is treated as no row matching, meaning another
                ' session has changed UPDCHK since this page read it. The exception carries the
                ' message the user sees, asking them to go back to the menu.
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            Else
                ' After a successful write, the new stamp becomes the expected one and is saved to
                ' the session, so a second 登録 in the same page session matches the row again.
                gupdchk(1) = gupdchk(0)
                Session("UpdChk") = gupdchk
            End If

            Data_Update = True
        Catch ex As Exception
            Dim userhost As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim brow As String = Request.Browser.Browser & Request.Browser.Version
            '例外が発生した時の処理
            Call cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, userhost, brow, Me.guserid, "別U画面", msg, ex.Source, ex.Message))
            ' Rethrown after logging so that 登録ボタン_Click rolls back the transaction and restores
            ' the stamps.
            Throw ex

        End Try
    End Function

    'Select文設定
    Private Function Sql_Select_Set() As String
        ' Builds the SELECT for the page's single row. Every column gets a tb1_ alias, and
        ' Gamen_Set reads values only by these aliases. A new field therefore has to be added
        ' here, in Gamen_Set, in Gamen_Check and in Sql_Update_Set_01.
        Dim strSQL As String = ""

        strSQL = "select "
        strSQL = strSQL & " tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"

        strSQL = strSQL & ",tb1.U_26 as tb1_U_26"
        strSQL = strSQL & ",tb1.U_27 as tb1_U_27"
        strSQL = strSQL & ",tb1.U_29 as tb1_U_29"
        strSQL = strSQL & ",tb1.U_30 as tb1_U_30"
        strSQL = strSQL & ",tb1.U_31 as tb1_U_31"
        strSQL = strSQL & ",tb1.U_32 as tb1_U_32"
        strSQL = strSQL & ",tb1.U_34 as tb1_U_34"
        strSQL = strSQL & ",tb1.U_35 as tb1_U_35"
        strSQL = strSQL & ",tb1.U_36 as tb1_U_36"
        strSQL = strSQL & ",tb1.U_37 as tb1_U_37"
        strSQL = strSQL & ",tb1.U_39 as tb1_U_39"
        strSQL = strSQL & ",tb1.U_40 as tb1_U_40"
        strSQL = strSQL & ",tb1.U_41 as tb1_U_41"
        strSQL = strSQL & ",tb1.U_42 as tb1_U_42"
        strSQL = strSQL & ",tb1.U_47 as tb1_U_47"
        strSQL = strSQL & ",tb1.U_48 as tb1_U_48"
        strSQL = strSQL & ",tb1.U_49 as tb1_U_49"
        strSQL = strSQL & ",tb1.U_50 as tb1_U_50"
        strSQL = strSQL & ",tb1.U_55 as tb1_U_55"
        strSQL = strSQL & ",tb1.U_56 as tb1_U_56"
        strSQL = strSQL & ",tb1.U_60 as tb1_U_60"
        strSQL = strSQL & ",tb1.U_61 as tb1_U_61"
        strSQL = strSQL & ",tb1.U_71 as tb1_U_71"
        strSQL = strSQL & ",tb1.U_72 as tb1_U_72"

        strSQL = strSQL & ",tb1.U_28 as tb1_U_28"
        strSQL = strSQL & ",tb1.U_33 as tb1_U_33"
        strSQL = strSQL & ",tb1.U_38 as tb1_U_38"
        strSQL = strSQL & ",tb1.U_51 as tb1_U_51"
        strSQL = strSQL & ",tb1.U_66 as tb1_U_66"
        strSQL = strSQL & ",tb1.U_21 as tb1_U_21"
        strSQL = strSQL & ",tb1.U_43 as tb1_U_43"
        strSQL = strSQL & ",tb1.U_44 as tb1_U_44"
        strSQL = strSQL & ",tb1.U_45 as tb1_U_45"
        strSQL = strSQL & ",tb1.U_46 as tb1_U_46"

        strSQL = strSQL & ",tb1.U_1 as tb1_U_1"
        strSQL = strSQL & ",tb1.U_2 as tb1_U_2"
        strSQL = strSQL & ",tb1.U_3 as tb1_U_3"
        strSQL = strSQL & ",tb1.U_4 as tb1_U_4"
        strSQL = strSQL & ",tb1.U_5 as tb1_U_5"

        strSQL = strSQL & ",tb1.U_901 as tb1_U_901"
        strSQL = strSQL & ",tb1.U_902 as tb1_U_902"
        strSQL = strSQL & ",tb1.U_903 as tb1_U_903"

        strSQL = strSQL & ",tb1.U_73 as tb1_U_73"
        strSQL = strSQL & ",tb1.U_74 as tb1_U_74"
        strSQL = strSQL & ",tb1.U_75 as tb1_U_75"

        strSQL = strSQL & ",tb1.U_900 as tb1_U_900"
        strSQL = strSQL & ",tb1.U_91 as tb1_U_91"
        strSQL = strSQL & ",tb1.U_92 as tb1_U_92"
        strSQL = strSQL & ",tb1.U_93 as tb1_U_93"
        strSQL = strSQL & ",tb1.U_94 as tb1_U_94"
        strSQL = strSQL & ",tb1.U_95 as tb1_U_95"

        strSQL = strSQL & ",tb1.UPDCHK as tb1_UPDCHK"
        strSQL = strSQL & " from 別表U as tb1"

        ' Key values are spliced in as literals. The month Date goes through VB's implicit
        ' Date-to-String conversion, so the quoted literal compared with TUKI follows the current
        ' culture's date format. The numeric parts are written unquoted.
        strSQL = strSQL & "  where " & _
                            " '" & gﾈﾝｹﾞﾂ & "' = tb1.TUKI " & _
                            " and " & _
                            "  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " = tb1.TCD " & _
                            " and " & _
                            "  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "= tb1.HCD" & _
                            " And tb1.DIV = " & gdiv

        strSQL = strSQL & ";"

        Return strSQL
    End Function

    '画面表示-------------------------------------------------------------------------------------------------------------
    Private Function Gamen_Set(ByVal Rd As OdbcDataReader) As Boolean
        ' U_900 is the month two months before gﾈﾝｹﾞﾂ. Substring(5, 2) assumes the culture's
        ' default date text starts with a four-digit year and one separator, as in yyyy/MM/dd. For
        ' month 5 the result is "03"; for January it is "11", taken from the previous year's
        ' November.
        U_900.Text = DateAdd("M", -2, gﾈﾝｹﾞﾂ).ToString.Substring(5, 2)

        ' Numbers are shown with thousands separators and no decimals: 1234567 becomes "1,234,567"
        ' and 0 stays "0". A NULL column shows "0". IIf evaluates both arguments before choosing,
        ' so the Format call also runs for NULL values.
        U_1.Text = IIf(Not IsDBNull(Rd.Item("tb1_U_1")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_U_1")), "0")
        U_2.Text = IIf(Not IsDBNull(Rd.Item("tb1_U_2")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_U_2")), "0")
        U_3.Text = IIf(Not IsDBNull(Rd.Item("tb1_U_3")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_U_3")), "0")
        U_4.Text = IIf(Not IsDBNull(Rd.Item("tb1_U_4")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_U_4")), "0")
        U_5.Text = IIf(Not IsDBNull(Rd.Item("tb1_U_5")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_U_5")), "0")

        U_21.Text = IIf(Not IsDBNull(Rd.Item("tb1_U_21")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_U_21")), "0")
        U_26.Text = IIf(Not IsDBNull(Rd.Item("tb1_U_26")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_U_26")), "0")
        U_27.Text = IIf(Not IsDBNull(Rd.Item("tb1_U_27")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_U_27")), "0")
        U_28.Text = IIf(Not IsDBNull(Rd.Item("tb1_U_28")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_U_28")), "0")
        U_29.Text = IIf(Not IsDBNull(Rd.Item("tb1_U_29")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_U_29")), "0")
        U_30.Text = IIf(Not IsDBNull(Rd.Item("tb1_U_30")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_U_30")), "0")

        U_31.Text = IIf(Not IsDBNull(Rd.Item("tb1_U_31")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_U_31")), "0")
        U_32.Text = IIf(Not IsDBNull(Rd.Item("tb1_U_32")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_U_32")), "0")
        U_33.Text = IIf(Not IsDBNull(Rd.Item("tb1_U_33")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_U_33")), "0")
        U_34.Text = IIf(Not IsDBNull(Rd.Item("tb1_U_34")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_U_34")), "0")
        U_35.Text = IIf(Not IsDBNull(Rd.Item("tb1_U_35")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_U_35")), "0")
        U_36.Text = IIf(Not IsDBNull(Rd.Item("tb1_U_36")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_U_36")), "0")
        U_37.Text = IIf(Not IsDBNull(Rd.Item("tb1_U_37")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_U_37")), "0")
        U_38.Text = IIf(Not IsDBNull(Rd.Item("tb1_U_38")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_U_38")), "0")
        U_39.Text = IIf(Not IsDBNull(Rd.Item("tb1_U_39")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_U_39")), "0")
        U_40.Text = IIf(Not IsDBNull(Rd.Item("tb1_U_40")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_U_40")), "0")

        U_41.Text = IIf(Not IsDBNull(Rd.Item("tb1_U_41")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_U_41")), "0")
        U_42.Text = IIf(Not IsDBNull(Rd.Item("tb1_U_42")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_U_42")), "0")
        U_43.Text = IIf(Not IsDBNull(Rd.Item("tb1_U_43")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_U_43")), "0")
        U_44.Text = IIf(Not IsDBNull(Rd.Item("tb1_U_44")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_U_44")), "0")
        U_45.Text = IIf(Not IsDBNull(Rd.Item("tb1_U_45")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_U_45")), "0")
        U_46.Text = IIf(Not IsDBNull(Rd.Item("tb1_U_46")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_U_46")), "0")
        U_47.Text = IIf(Not IsDBNull(Rd.Item("tb1_U_47")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_U_47")), "0")
        U_48.Text = IIf(Not IsDBNull(Rd.Item("tb1_U_48")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_U_48")), "0")
        U_49.Text = IIf(Not IsDBNull(Rd.Item("tb1_U_49")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_U_49")), "0")
        U_50.Text = IIf(Not IsDBNull(Rd.Item("tb1_U_50")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_U_50")), "0")
        U_51.Text = IIf(Not IsDBNull(Rd.Item("tb1_U_51")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_U_51")), "0")

        U_55.Text = IIf(Not IsDBNull(Rd.Item("tb1_U_55")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_U_55")), "0")
        U_56.Text = IIf(Not IsDBNull(Rd.Item("tb1_U_56")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_U_56")), "0")
        U_60.Text = IIf(Not IsDBNull(Rd.Item("tb1_U_60")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_U_60")), "0")
        U_61.Text = IIf(Not IsDBNull(Rd.Item("tb1_U_61")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_U_61")), "0")
        U_66.Text = IIf(Not IsDBNull(Rd.Item("tb1_U_66")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_U_66")), "0")

        U_71.Text = IIf(Not IsDBNull(Rd.Item("tb1_U_71")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_U_71")), "0")
        U_72.Text = IIf(Not IsDBNull(Rd.Item("tb1_U_72")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_U_72")), "0")
        U_73.Text = IIf(Not IsDBNull(Rd.Item("tb1_U_73")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_U_73")), "0")
        U_74.Text = IIf(Not IsDBNull(Rd.Item("tb1_U_74")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_U_74")), "0")
        U_75.Text = IIf(Not IsDBNull(Rd.Item("tb1_U_75")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_U_75")), "0")

        ' The read-only totals get the same formatting; Sql_Update_Set_01 parses this
        ' comma-formatted text back unchanged.
        U_91.Text = IIf(Not IsDBNull(Rd.Item("tb1_U_91")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_U_91")), "0")
        U_92.Text = IIf(Not IsDBNull(Rd.Item("tb1_U_92")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_U_92")), "0")
        U_93.Text = IIf(Not IsDBNull(Rd.Item("tb1_U_93")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_U_93")), "0")
        U_94.Text = IIf(Not IsDBNull(Rd.Item("tb1_U_94")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_U_94")), "0")
        U_95.Text = IIf(Not IsDBNull(Rd.Item("tb1_U_95")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_U_95")), "0")

        ' Free-text columns are copied as they are, with NULL becoming an empty string.
        U_901.Text = IIf(Not IsDBNull(Rd.Item("tb1_U_901")), Rd.Item("tb1_U_901"), "")
        U_902.Text = IIf(Not IsDBNull(Rd.Item("tb1_U_902")), Rd.Item("tb1_U_902"), "")
        U_903.Text = IIf(Not IsDBNull(Rd.Item("tb1_U_903")), Rd.Item("tb1_U_903"), "")

        ﾈﾝﾄﾞ.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度"
        ﾈﾝｹﾞﾂ.Text = cm.GetWareki(Date.Parse(Rd.Item("tb1_TUKI")).ToString("yyyyMMdd")) & Date.Parse(Rd.Item("tb1_TUKI")).ToString("年M月")

        年月.Text = "  " & cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度 : " & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & gﾈﾝｹﾞﾂ.ToString("M月") & " (" & Val(U_900.Text) & "月支給決定分)"

        ' Marks that no update is in progress and records the row's current UPDCHK as the value
        ' the next UPDATE must match. Saving the array to the session carries it to the 登録
        ' postback.
        gupdchk(0) = ""
        gupdchk(1) = Rd.Item("tb1_UPDCHK")
        Session("UpdChk") = gupdchk

        Return True
    End Function
    'データチェック-------------------------------------------------------------------------------------------------------
    Private Function Gamen_Check() As Boolean
        ' Normalizes and validates every editable numeric box in place. Full-width characters are
        ' narrowed first. A box that IsNumeric (this class's Decimal.TryParse version) rejects is
        ' reset to "0", and the first such box is remembered for focus; an accepted box is
        ' reformatted with separators. Every box is processed even after an error, so all invalid
        ' ones are zeroed in one pass.
        Dim ErrFlg As Boolean = False
        Dim focusCtrl As TextBox = Nothing

        '全角→半角
        '数字チェック

        U_1.Text = StrConv(U_1.Text, vbNarrow)
        ' For example, "１，２３４" narrows to "1,234", passes, and is rewritten as "1,234". "12.6"
        ' passes, but the whole-number format shows it as "13", and that rounded value is what
        ' gets saved. An empty box fails and becomes "0".
        If Not IsNumeric(U_1.Text) Then
            ' Assigning the Integer 0 sets the text to "0", so every editable box holds parseable
            ' text whether the check passes or fails.
            U_1.Text = 0
            ' Only the first failing box is kept, because the focus at the end goes to the
            ' earliest error in this order.
            If ErrFlg = False Then
                ErrFlg = True
                focusCtrl = U_1
            End If
        Else
            U_1.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_1.Text))
        End If
        U_2.Text = StrConv(U_2.Text, vbNarrow)
        If Not IsNumeric(U_2.Text) Then
            U_2.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                focusCtrl = U_2
            End If
        Else
            U_2.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_2.Text))
        End If
        U_3.Text = StrConv(U_3.Text, vbNarrow)
        If Not IsNumeric(U_3.Text) Then
            U_3.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                focusCtrl = U_3
            End If
        Else
            U_3.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_3.Text))
        End If
        U_4.Text = StrConv(U_4.Text, vbNarrow)
        If Not IsNumeric(U_4.Text) Then
            U_4.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                focusCtrl = U_4
            End If
        Else
            U_4.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_4.Text))
        End If
        U_5.Text = StrConv(U_5.Text, vbNarrow)
        If Not IsNumeric(U_5.Text) Then
            U_5.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                focusCtrl = U_5
            End If
        Else
            U_5.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_5.Text))
        End If

        U_21.Text = StrConv(U_21.Text, vbNarrow)
        If Not IsNumeric(U_21.Text) Then
            U_21.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                focusCtrl = U_21
            End If
        Else
            U_21.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_21.Text))
        End If

        U_26.Text = StrConv(U_26.Text, vbNarrow)
        If Not IsNumeric(U_26.Text) Then
            U_26.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                focusCtrl = U_26
            End If
        Else
            U_26.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_26.Text))
        End If
        U_27.Text = StrConv(U_27.Text, vbNarrow)
        If Not IsNumeric(U_27.Text) Then
            U_27.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                focusCtrl = U_27
            End If
        Else
            U_27.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_27.Text))
        End If
        U_28.Text = StrConv(U_28.Text, vbNarrow)
        If Not IsNumeric(U_28.Text) Then
            U_28.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                focusCtrl = U_28
            End If
        Else
            U_28.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_28.Text))
        End If
        U_29.Text = StrConv(U_29.Text, vbNarrow)
        If Not IsNumeric(U_29.Text) Then
            U_29.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                focusCtrl = U_29
            End If
        Else
            U_29.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_29.Text))
        End If
        U_30.Text = StrConv(U_30.Text, vbNarrow)
        If Not IsNumeric(U_30.Text) Then
            U_30.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                focusCtrl = U_30
            End If
        Else
            U_30.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_30.Text))
        End If

        U_31.Text = StrConv(U_31.Text, vbNarrow)
        If Not IsNumeric(U_31.Text) Then
            U_31.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                focusCtrl = U_31
            End If
        Else
            U_31.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_31.Text))
        End If
        U_32.Text = StrConv(U_32.Text, vbNarrow)
        If Not IsNumeric(U_32.Text) Then
            U_32.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                focusCtrl = U_32
            End If
        Else
            U_32.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_32.Text))
        End If
        U_33.Text = StrConv(U_33.Text, vbNarrow)
        If Not IsNumeric(U_33.Text) Then
            U_33.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                focusCtrl = U_33
            End If
        Else
            U_33.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_33.Text))
        End If
        U_34.Text = StrConv(U_34.Text, vbNarrow)
        If Not IsNumeric(U_34.Text) Then
            U_34.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                focusCtrl = U_34
            End If
        Else
            U_34.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_34.Text))
        End If
        U_35.Text = StrConv(U_35.Text, vbNarrow)
        If Not IsNumeric(U_35.Text) Then
            U_35.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                focusCtrl = U_35
            End If
        Else
            U_35.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_35.Text))
        End If
        U_36.Text = StrConv(U_36.Text, vbNarrow)
        If Not IsNumeric(U_36.Text) Then
            U_36.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                focusCtrl = U_36
            End If
        Else
            U_36.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_36.Text))
        End If
        U_37.Text = StrConv(U_37.Text, vbNarrow)
        If Not IsNumeric(U_37.Text) Then
            U_37.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                focusCtrl = U_37
            End If
        Else
            U_37.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_37.Text))
        End If
        U_38.Text = StrConv(U_38.Text, vbNarrow)
        If Not IsNumeric(U_38.Text) Then
            U_38.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                focusCtrl = U_38
            End If
        Else
            U_38.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_38.Text))
        End If
        U_39.Text = StrConv(U_39.Text, vbNarrow)
        If Not IsNumeric(U_39.Text) Then
            U_39.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                focusCtrl = U_39
            End If
        Else
            U_39.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_39.Text))
        End If
        U_40.Text = StrConv(U_40.Text, vbNarrow)
        If Not IsNumeric(U_40.Text) Then
            U_40.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                focusCtrl = U_40
            End If
        Else
            U_40.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_40.Text))
        End If

        U_41.Text = StrConv(U_41.Text, vbNarrow)
        If Not IsNumeric(U_41.Text) Then
            U_41.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                focusCtrl = U_41
            End If
        Else
            U_41.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_41.Text))
        End If
        U_42.Text = StrConv(U_42.Text, vbNarrow)
        If Not IsNumeric(U_42.Text) Then
            U_42.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                focusCtrl = U_42
            End If
        Else
            U_42.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_42.Text))
        End If
        U_43.Text = StrConv(U_43.Text, vbNarrow)
        If Not IsNumeric(U_43.Text) Then
            U_43.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                focusCtrl = U_43
            End If
        Else
            U_43.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_43.Text))
        End If
        U_44.Text = StrConv(U_44.Text, vbNarrow)
        If Not IsNumeric(U_44.Text) Then
            U_44.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                focusCtrl = U_44
            End If
        Else
            U_44.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_44.Text))
        End If
        U_45.Text = StrConv(U_45.Text, vbNarrow)
        If Not IsNumeric(U_45.Text) Then
            U_45.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                focusCtrl = U_45
            End If
        Else
            U_45.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_45.Text))
        End If
        U_46.Text = StrConv(U_46.Text, vbNarrow)
        If Not IsNumeric(U_46.Text) Then
            U_46.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                focusCtrl = U_46
            End If
        Else
            U_46.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_46.Text))
        End If
        U_47.Text = StrConv(U_47.Text, vbNarrow)
        If Not IsNumeric(U_47.Text) Then
            U_47.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                focusCtrl = U_47
            End If
        Else
            U_47.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_47.Text))
        End If
        U_48.Text = StrConv(U_48.Text, vbNarrow)
        If Not IsNumeric(U_48.Text) Then
            U_48.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                focusCtrl = U_48
            End If
        Else
            U_48.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_48.Text))
        End If
        U_49.Text = StrConv(U_49.Text, vbNarrow)
        If Not IsNumeric(U_49.Text) Then
            U_49.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                focusCtrl = U_49
            End If
        Else
            U_49.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_49.Text))
        End If
        U_50.Text = StrConv(U_50.Text, vbNarrow)
        If Not IsNumeric(U_50.Text) Then
            U_50.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                focusCtrl = U_50
            End If
        Else
            U_50.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_50.Text))
        End If

        U_51.Text = StrConv(U_51.Text, vbNarrow)
        If Not IsNumeric(U_51.Text) Then
            U_51.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                focusCtrl = U_51
            End If
        Else
            U_51.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_51.Text))
        End If

        U_55.Text = StrConv(U_55.Text, vbNarrow)
        If Not IsNumeric(U_55.Text) Then
            U_55.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                focusCtrl = U_55
            End If
        Else
            U_55.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_55.Text))
        End If
        U_56.Text = StrConv(U_56.Text, vbNarrow)
        If Not IsNumeric(U_56.Text) Then
            U_56.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                focusCtrl = U_56
            End If
        Else
            U_56.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_56.Text))
        End If

        U_60.Text = StrConv(U_60.Text, vbNarrow)
        If Not IsNumeric(U_60.Text) Then
            U_60.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                focusCtrl = U_60
            End If
        Else
            U_60.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_60.Text))
        End If
        U_61.Text = StrConv(U_61.Text, vbNarrow)
        If Not IsNumeric(U_61.Text) Then
            U_61.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                focusCtrl = U_61
            End If
        Else
            U_61.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_61.Text))
        End If

        U_66.Text = StrConv(U_66.Text, vbNarrow)
        If Not IsNumeric(U_66.Text) Then
            U_66.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                focusCtrl = U_66
            End If
        Else
            U_66.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_66.Text))
        End If


        ' This order follows the screen groups; U_900 and U_91 to U_95 are not checked here
        ' because they are derived or read-only.
        U_71.Text = StrConv(U_71.Text, vbNarrow)
        If Not IsNumeric(U_71.Text) Then
            U_71.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                focusCtrl = U_71
            End If
        Else
            U_71.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_71.Text))
        End If
        U_72.Text = StrConv(U_72.Text, vbNarrow)
        If Not IsNumeric(U_72.Text) Then
            U_72.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                focusCtrl = U_72
            End If
        Else
            U_72.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_72.Text))
        End If
        U_73.Text = StrConv(U_73.Text, vbNarrow)
        If Not IsNumeric(U_73.Text) Then
            U_73.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                focusCtrl = U_73
            End If
        Else
            U_73.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_73.Text))
        End If
        U_74.Text = StrConv(U_74.Text, vbNarrow)
        If Not IsNumeric(U_74.Text) Then
            U_74.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                focusCtrl = U_74
            End If
        Else
            U_74.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_74.Text))
        End If
        U_75.Text = StrConv(U_75.Text, vbNarrow)
        If Not IsNumeric(U_75.Text) Then
            U_75.Text = 0
            If ErrFlg = False Then
                ErrFlg = True
                focusCtrl = U_75
            End If
        Else
            U_75.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_75.Text))
        End If

        ' The three free-text boxes are not validated, only passed with each box's MaxLength to
        ' cm.StrCut before being quoted into the UPDATE.
        U_901.Text = cm.StrCut(U_901.Text, U_901.MaxLength)
        U_902.Text = cm.StrCut(U_902.Text, U_902.MaxLength)
        U_903.Text = cm.StrCut(U_903.Text, U_903.MaxLength)


        ' One alert, then focus on the first invalid box. Returning False stops 登録ボタン_Click before
        ' any connection is opened.
        If ErrFlg = True Then
            Call JMsgBox("データチェック", "入力内容を確認して下さい。")
            focusCtrl.Focus()
            Return False
        End If

        Return True
    End Function
    Private Function Sql_Update_Set_01() As String
        ' Builds the UPDATE from the texts Gamen_Check has just normalized. Decimal.Parse reads
        ' the separator-formatted text in the current culture, and ToString writes it without
        ' separators, so "1,234" is stored as 1234. It relies on Gamen_Check having left parseable
        ' text in every editable box.
        Dim strSQL As String = ""

        strSQL = "UPDATE 別表U SET "

        ' The hidden derived month is saved as a number, so "03" is written as 3.
        strSQL = strSQL & " U_900 =  " & Decimal.Parse(U_900.Text).ToString

        strSQL = strSQL & ",U_1 =  " & Decimal.Parse(U_1.Text).ToString
        strSQL = strSQL & ",U_2 =  " & Decimal.Parse(U_2.Text).ToString
        strSQL = strSQL & ",U_3 =  " & Decimal.Parse(U_3.Text).ToString
        strSQL = strSQL & ",U_4 =  " & Decimal.Parse(U_4.Text).ToString
        strSQL = strSQL & ",U_5 =  " & Decimal.Parse(U_5.Text).ToString

        strSQL = strSQL & ",U_21 =  " & Decimal.Parse(U_21.Text).ToString
        strSQL = strSQL & ",U_26 =  " & Decimal.Parse(U_26.Text).ToString
        strSQL = strSQL & ",U_27 =  " & Decimal.Parse(U_27.Text).ToString
        strSQL = strSQL & ",U_28 =  " & Decimal.Parse(U_28.Text).ToString
        strSQL = strSQL & ",U_29 =  " & Decimal.Parse(U_29.Text).ToString
        strSQL = strSQL & ",U_30 =  " & Decimal.Parse(U_30.Text).ToString

        strSQL = strSQL & ",U_31 =  " & Decimal.Parse(U_31.Text).ToString
        strSQL = strSQL & ",U_32 =  " & Decimal.Parse(U_32.Text).ToString
        strSQL = strSQL & ",U_33 =  " & Decimal.Parse(U_33.Text).ToString
        strSQL = strSQL & ",U_34 =  " & Decimal.Parse(U_34.Text).ToString
        strSQL = strSQL & ",U_35 =  " & Decimal.Parse(U_35.Text).ToString
        strSQL = strSQL & ",U_36 =  " & Decimal.Parse(U_36.Text).ToString
        strSQL = strSQL & ",U_37 =  " & Decimal.Parse(U_37.Text).ToString
        strSQL = strSQL & ",U_38 =  " & Decimal.Parse(U_38.Text).ToString
        strSQL = strSQL & ",U_39 =  " & Decimal.Parse(U_39.Text).ToString
        strSQL = strSQL & ",U_40 =  " & Decimal.Parse(U_40.Text).ToString

        strSQL = strSQL & ",U_41 =  " & Decimal.Parse(U_41.Text).ToString
        strSQL = strSQL & ",U_42 =  " & Decimal.Parse(U_42.Text).ToString
        strSQL = strSQL & ",U_43 =  " & Decimal.Parse(U_43.Text).ToString
        strSQL = strSQL & ",U_44 =  " & Decimal.Parse(U_44.Text).ToString
        strSQL = strSQL & ",U_45 =  " & Decimal.Parse(U_45.Text).ToString
        strSQL = strSQL & ",U_46 =  " & Decimal.Parse(U_46.Text).ToString
        strSQL = strSQL & ",U_47 =  " & Decimal.Parse(U_47.Text).ToString
        strSQL = strSQL & ",U_48 =  " & Decimal.Parse(U_48.Text).ToString
        strSQL = strSQL & ",U_49 =  " & Decimal.Parse(U_49.Text).ToString
        strSQL = strSQL & ",U_50 =  " & Decimal.Parse(U_50.Text).ToString

        strSQL = strSQL & ",U_51 =  " & Decimal.Parse(U_51.Text).ToString

        strSQL = strSQL & ",U_55 =  " & Decimal.Parse(U_55.Text).ToString
        strSQL = strSQL & ",U_56 =  " & Decimal.Parse(U_56.Text).ToString
        strSQL = strSQL & ",U_60 =  " & Decimal.Parse(U_60.Text).ToString
        strSQL = strSQL & ",U_61 =  " & Decimal.Parse(U_61.Text).ToString
        strSQL = strSQL & ",U_66 =  " & Decimal.Parse(U_66.Text).ToString

        strSQL = strSQL & ",U_71 =  " & Decimal.Parse(U_71.Text).ToString
        strSQL = strSQL & ",U_72 =  " & Decimal.Parse(U_72.Text).ToString
        strSQL = strSQL & ",U_73 =  " & Decimal.Parse(U_73.Text).ToString
        strSQL = strSQL & ",U_74 =  " & Decimal.Parse(U_74.Text).ToString
        strSQL = strSQL & ",U_75 =  " & Decimal.Parse(U_75.Text).ToString

        strSQL = strSQL & ",U_91 =  " & Decimal.Parse(U_91.Text).ToString
        strSQL = strSQL & ",U_92 =  " & Decimal.Parse(U_92.Text).ToString
        strSQL = strSQL & ",U_93 =  " & Decimal.Parse(U_93.Text).ToString
        strSQL = strSQL & ",U_94 =  " & Decimal.Parse(U_94.Text).ToString
        strSQL = strSQL & ",U_95 =  " & Decimal.Parse(U_95.Text).ToString

        ' Text columns are written as quoted literals after passing through cm.SanitizeSQL.
        strSQL = strSQL & ",U_901 = '" & cm.SanitizeSQL(U_901.Text) & "'"
        strSQL = strSQL & ",U_902 = '" & cm.SanitizeSQL(U_902.Text) & "'"
        strSQL = strSQL & ",U_903 = '" & cm.SanitizeSQL(U_903.Text) & "'"

        ' UPDCHK is set to the new stamp, while the WHERE clause below still requires the stamp
        ' read earlier.
        strSQL = strSQL & ",UPDCHK = '" & gupdchk(0) & "'"

        strSQL = strSQL & "  where " & _
                            " '" & gﾈﾝｹﾞﾂ & "' = TUKI " & _
                            " and " & _
                            "  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " = TCD " & _
                            " and " & _
                            "  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "= HCD" & _
                            " And DIV = " & gdiv

        ' If another session wrote the row after this page read it, UPDCHK no longer equals
        ' gupdchk(1), nothing matches, and Data_Update raises its concurrency message.
        strSQL = strSQL & " AND UPDCHK = '" & gupdchk(1) & "';"

        Return strSQL

    End Function

    Protected Sub 登録ボタン_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 登録ボタン.Click
        ' Saves the form. Validation runs first; then one transaction on a single "kokuho"
        ' connection updates the row, runs ClsKousing's 別U更新 with the same connection object, and
        ' re-reads the row before committing.
        Dim db As New OdbcDbIf
        Dim backupUPDCHK(8) As String
        Dim msg As String = System.Reflection.MethodInfo.GetCurrentMethod().Name

        'チェック処理
        If Gamen_Check() = False Then Exit Sub

        ' The stamp array is copied before Data_Update changes slots 0 and 1, so a failure
        ' anywhere in the transaction can put back the stamp that still matches the unchanged row.
        Array.Copy(gupdchk, backupUPDCHK, 9)

        Try
            '接続
            db.Connect("kokuho")
            db.BeginTransaction()
            'データ更新
            Call Data_Update(db)

            ' ClsKousing is constructed with this same connection object and given the page key
            ' before 別U更新 is called.
            Dim ClsKousing As New ClsKousing(db)
            ClsKousing.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
            ClsKousing.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            ClsKousing.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            ClsKousing.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            ClsKousing.別U更新()

            ' The re-read happens before commit. Through Gamen_Set it clears gupdchk(0) and sets
            ' gupdchk(1) to the stamp just written, ready for another 登録.
            Call Data_Set(db)
            db.CommitTransaction()
            ' Clearing the confirm script stops the unsaved-data prompt and also tells 戻るボタン_Click
            ' that this page was registered. Button keeps OnClientClick in ViewState, so the empty
            ' value survives the next postback.
            Me.戻るボタン.OnClientClick = ""
            '完了メッセージ-----------------------------------------------------------------------------
            Call JMsgBox("データ登録", "入力したデータを登録しました。")
            戻るボタン.Focus()
        Catch ex As Exception
            ' Restores the stamps from before the attempt and clears slot 0, so the next try
            ' compares against the UPDCHK the row still has after rollback.
            Array.Copy(backupUPDCHK, gupdchk, 9)
            gupdchk(0) = String.Empty
            Session("UpdChk") = gupdchk
            db.RollbackTransaction()
            Dim userhost As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim brow As String = Request.Browser.Browser & Request.Browser.Version
            '例外が発生した時の処理
            Call cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, userhost, brow, Me.guserid, "別U画面", msg, ex.Source, ex.Message))
            ' The alert shows the handler's name as the first line and the exception message (for
            ' example, the concurrency message) as the second.
            Call JMsgBox(msg, ex.Message)
        Finally
            db.Disconnect()
        End Try

    End Sub

    Protected Sub 戻るボタン_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 戻るボタン.Click
        ' Runs only after the client-side confirm, when one is set, returns true. It builds the
        ' log label from gikbn1 and picks the matching div for the 東単有無表 lookup: values 0 to 5 map
        ' to 20 to 25, so 3 gives "（70現役）" with div 23. Any other value leaves div at 0 and adds
        ' no suffix.
        Dim strDisp As String = "入力処理"
        Dim div As Integer = 0
        Dim wFLG As String = ""

        strDisp = strDisp & "　別表Ｕ表"

        wFLG = "FLG04"
        Select Case gikbn1
            Case 0
                strDisp = strDisp & "（全体）"
                div = 20
            Case 1
                strDisp = strDisp & "（一般分）"
                div = 21
            Case 2
                strDisp = strDisp & "（70一般）"
                div = 22
            Case 3
                strDisp = strDisp & "（70現役）"
                div = 23
            Case 4
                strDisp = strDisp & "（未就学）"
                div = 24
            Case 5
                strDisp = strDisp & "（前高齢）"
                div = 25
        End Select

        ' An empty OnClientClick means 登録 succeeded during this page session; otherwise the exit
        ' counts as a cancel.
        If 戻るボタン.OnClientClick = "" Then
            Dim tmpTTS As New TanClass
            tmpTTS.TTS画(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, 0)
            'ログ出力
            Call cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, Me.HNM.Text, "地単月報", strDisp, "")
        Else
            Dim db As New OdbcDbIf
            ' On cancel, the DELETE targets rows with DIV = 0 and 区分 equal to gikbn1, not the
            ' page's own gdiv row.
            Dim sql As String = "Delete From 別表U Where TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = 0 And 区分 = " & gikbn1 & ";"
            ' The DELETE runs only when cm.Refer2 returns 0 for the FLG04 column of 東単有無表 at this
            ' month, prefecture, insurer and the div chosen above.
            If cm.Refer2("東単有無表", wFLG, "TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & div, "") = 0 Then
                ' A short-lived connection of its own, outside any transaction. Finally
                ' disconnects and disposes it even when the delete throws, but the exception
                ' itself is not caught here.
                Try
                    Call db.Connect("kokuho")
                    Call db.ExecuteSql5(sql, -1)
                Finally
                    Call db.Disconnect()
                    db.Dispose()
                End Try
            End If

            'ログ出力
            Call cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, Me.HNM.Text, "地単月報", strDisp & "（キャンセル）", "")
        End If

        ' An empty menu path in the session struct falls back to TGMENU.aspx; otherwise the stored
        ' path is used.
        If gmenu = "" Then
            Response.Redirect("TGMENU.aspx")
            Exit Sub
        End If
        Response.Redirect(gmenu)
    End Sub

    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")
        ' Registers a startup script that opens pName in a 900×750 scrollable, resizable window
        ' named pTitle. Random.Next(99999) gives 0 to 99998, padded to five digits, so several
        ' calls in one request usually get distinct script keys; a repeated key would be ignored.
        Dim myRandom As New System.Random()
        Dim r As Integer
        r = myRandom.Next(99999)
        ClientScript.RegisterStartupScript(Me.GetType, "Key" & r.ToString("00000"), "<script type='text/javascript'>window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>")
    End Sub

    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        ' Removes line breaks and both quote characters from the second message so it cannot end
        ' the JavaScript string literal; pMsg1 is inserted as given. The VB text "\n" is a literal
        ' backslash-n, which JavaScript reads as a newline between the two parts.
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace(Chr(34), "")
        ' The key "Mess1" is fixed, and a second registration with the same type and key is
        ' ignored, so only the first message in a request is shown.
        ClientScript.RegisterClientScriptBlock(Me.GetType, "Mess1", "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>")
    End Sub

End Class
End Namespace
