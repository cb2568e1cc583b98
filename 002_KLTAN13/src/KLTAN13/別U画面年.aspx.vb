' Shows and saves one yearly record of the 別表U年 table, chosen by the prefecture code, insurer code
' and fiscal year held in the session parameter, as a page of numeric and free-text boxes. On
' first load Page_Load fills the screen through Data_Set, Sql_Select_Set and Gamen_Set. On save,
' 登録ボタン_Click runs Gamen_Check to normalise the inputs and recompute the five read-only totals,
' then runs Data_Update and Data_Set inside one transaction. Concurrent edits are caught by the
' UPDCHK token in the gupdchk array, which lives in Session("UpdChk") between requests because
' page fields are rebuilt on every request. 戻るボタン_Click leaves the page, and may delete the row
' when no save succeeded on this page.
Imports System.Data.Odbc
Imports System.Reflection
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace KLTAN13
Public Class 別U画面年
    Inherits System.Web.UI.Page

    ' Used by Gamen_Check in place of the runtime IsNumeric. It accepts exactly the text that
    ' Decimal.Parse reads with the current culture, so every field that passes can be formatted.
    Private Shared Function IsNumeric(ByVal value As String) As Boolean
        ' TryParse leaves d at zero on failure and only its Boolean result is used, so blank text,
        ' letters or a value beyond the Decimal range all report False.
        Dim d As Decimal
        Return Decimal.TryParse(value, d)
    End Function

    ''' <summary>
    ''' Copies of the session parameter fields, refreshed at the start of every request by
    ''' Page_Load. The page object is new on each request, so nothing in these fields survives a
    ''' postback on its own.
    ''' </summary>
    Dim guserid As String
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' gﾈﾝﾄﾞ is used for display through GetWareki and also, through the default Date-to-String
    ''' conversion, as the quoted NENDO literal in every WHERE clause. The select, update and delete
    ''' texts must therefore keep building it the same way.
    ''' </summary>
    Dim gﾈﾝｹﾞﾂ As Date
    Dim gﾈﾝﾄﾞ As Date
    Dim gdiv As Integer
    Dim gmenu As String
    Dim gikbn1 As Integer
    Dim gikbn2 As Integer
    Dim gikbn3 As Integer
    Dim gskbn1 As String
    Dim gskbn2 As String
    Dim gskbn3 As String
    Dim gchkkey As String
    ''' <summary>
    ''' Concurrency token slots: index 0 holds the new UPDCHK value being written, and index 1 holds
    ''' the value last read from the row, which the update's WHERE must match. Only these two
    ''' indexes are read or written in this file, but all nine are backed up and restored as a
    ''' block. The array is reloaded from Session("UpdChk") on each request.
    ''' </summary>
    Dim gupdchk() As String = {"", "", "", "", "", "", "", "", ""}

    ''' <summary>
    ''' Helper used for master lookups, wareki conversion, string trimming, SQL text escaping and
    ''' logging. pm receives the parameter structure read from Session("Param").
    ''' </summary>
    Dim cm As New ClsCommon
    Dim pm As ClsCommon.Param_Struct

    ''' <summary>
    ''' Runs on every request. It first rebuilds the field copies and the token from session,
    ''' because every other handler depends on them. Only on the first GET does it also set up the
    ''' controls and load the record.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A missing session parameter is treated as a timeout. Response.Redirect with one argument
        ' ends the response, so in that case the copies below are not reached.
        If (Session("Param") Is Nothing) Then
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
        ' Concatenates the year of gﾈﾝﾄﾞ (4 characters), the year and month of gﾈﾝｹﾞﾂ (6), TCD
        ' padded to 2, HCD padded to 3 and gdiv padded to 2, which gives 17 characters. For TCD 5,
        ' HCD 12 and gdiv 3 the last seven characters read 0501203.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") + gﾈﾝｹﾞﾂ.ToString("yyyyMM") + gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") + gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") + gdiv.ToString("d2")

        ' On postbacks this replaces the blank initial array with the token stored by Gamen_Set or
        ' Data_Update. On the first GET, Gamen_Set resets it again when Data_Set finds a row.
        If Not (Session("UpdChk") Is Nothing) Then
            gupdchk = Session("UpdChk")
        End If


        ' One-time setup. The confirm prompt on the back button stays until a save succeeds, and
        ' 戻るボタン_Click treats a non-empty prompt as "not saved". Button properties are kept in view
        ' state, so the values set here persist across postbacks.
        If Not (IsPostBack) Then
            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"
            ﾈﾝﾄﾞ.Visible = False
            ﾈﾝｹﾞﾂ.Visible = False
            ' The five total boxes are filled by Gamen_Check from the other boxes, so they are
            ' closed to typing.
            U_91.ReadOnly = True
            U_92.ReadOnly = True
            U_93.ReadOnly = True
            U_94.ReadOnly = True
            U_95.ReadOnly = True
            ' Selecting the whole content on focus means a typed value replaces the formatted
            ' number, such as "1,234", instead of being inserted into it.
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

            見出し.Text = "給付別表Ｕ表"
            年度.Text = "　" + cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) + "年度"
            ' The codes are padded to two and three digits, so 5 becomes "05" and 12 becomes
            ' "012". The lookup conditions place the padded text unquoted, as a number.
            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            ' Names come from the prefecture and insurer masters. Gamen_Set repeats these lookups
            ' when a row is read.
            TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text & " And HCD = " & HCD.Text, "")


            ' Uses Data_Set's own connection. On failure it shows an alert, and the boxes keep
            ' whatever the markup gave them.
            Data_Set()
            ' Focuses the first visible, editable TextBox found among the page's top-level
            ' controls or their direct children; deeper nesting is not searched. ct and ctl are
            ' untyped, so ReadOnly is resolved at run time, and it is only read after the
            ' type-name check has passed.
            For Each ct In Me.Page.Controls
                For Each ctl In ct.Controls
                    If ctl.GetType.ToString = "System.Web.UI.WebControls.TextBox" Then
                        If ctl.Visible = True And ctl.ReadOnly = False Then
                            ctl.Focus()
                            Exit For
                        End If
                    End If
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Stand-alone load used on first display. It opens and closes its own connection, reads at
    ''' most the first row of the select and hands that row to Gamen_Set. It returns True once the
    ''' query has run, even when no row matched. Any error is shown as an alert titled Data_Set, and
    ''' the method returns False instead of throwing.
    ''' </summary>
    Private Function Data_Set() As Boolean
        Dim objReader As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim db As New OdbcDbIf
        Dim up As Boolean = False

        strSQL = Sql_Select_Set()

        Try
            db.Connect("kokuho")
            objReader = db.ExecuteSql2(strSQL, -1)

            ' With no matching row, the boxes and the token are left as they are.
            If (objReader.HasRows) Then
                objReader.Read()
                Gamen_Set(objReader)
            End If

            up = True

        Catch ex As Exception
            JMsgBox("Data_Set", ex.Message)
        Finally
            ' Disconnect runs before the reader is disposed, and both run whether or not the query
            ' failed.
            db.Disconnect()
            If Not objReader Is Nothing Then
                objReader.Dispose()
            End If
        End Try
        Return up
    End Function

    ''' <summary>
    ''' Transactional variant called by 登録ボタン_Click after Data_Update. It uses the caller's open
    ''' connection and transaction, so the reread sees the row just written and brings the new
    ''' UPDCHK value back into gupdchk through Gamen_Set. Errors are logged and rethrown so the
    ''' caller rolls back.
    ''' </summary>
    Private Function Data_Set(ByVal db As OdbcDbIf) As Boolean
        Dim objReader As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim up As Boolean = False
        ' The method name is recorded in the error log entry.
        Dim strMethodName As String = MethodBase.GetCurrentMethod().Name

        strSQL = Sql_Select_Set()

        Try
            objReader = db.ExecuteSql2(strSQL, -1)
            If (objReader.HasRows) Then
                objReader.Read()
                Gamen_Set(objReader)
            End If

            ' The reader is disposed explicitly on both the success and the error path, because
            ' this overload has no Finally block.
            objReader.Dispose()
            up = True

        Catch ex As Exception
            If objReader IsNot Nothing Then objReader.Dispose()
            ' The client address and the browser name plus version go into the shared error log
            ' format, together with the user, the page name and the method name.
            Dim USER_IP As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim USER_BRO As String = Request.Browser.Browser + Request.Browser.Version

            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, USER_IP, USER_BRO, guserid, "別U画面年", strMethodName, ex.Source, ex.Message))
            Throw ex
        End Try
        Return up
    End Function

    ''' <summary>
    ''' Writes the screen values under optimistic locking. A fresh token goes into gupdchk(0), and
    ''' Sql_Update_Set_01 matches the row only while its UPDCHK still equals gupdchk(1), the value
    ''' read earlier. If another user saved in between, nothing is updated and the thrown message
    ''' tells this user to return to the menu. The caller then rolls back.
    ''' </summary>
    Private Function Data_Update(ByVal db As OdbcDbIf) As Boolean
        Dim strSQL As String = ""
        Dim up As Boolean = False
        Dim strMethodName As String = MethodBase.GetCurrentMethod().Name
        Dim CurDate As DateTime = DateTime.Now

        ' The timestamp text is 19 characters long. The millisecond count is appended without
        ' padding, and the cut to 20 keeps only its first digit, so both 457 ms and 4 ms add "4".
        gupdchk(0) = CurDate.ToString("yyyy/MM/dd HH:mm:ss") & CurDate.Millisecond
        gupdchk(0) = gupdchk(0).Substring(0, 20)

        Try
            strSQL = Sql_Update_Set_01()
            ' A result of 0 is taken to mean the row changed, or no longer matches, since it was
            ' read, and it aborts the save.
            If db.ExecuteSql5(strSQL, -1) = 0 Then
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            End If
            ' The token just written becomes the expected one for the next save. Data_Set then
            ' overwrites slot 1 with the value reread from the row.
            gupdchk(1) = gupdchk(0)
            Session("UpdChk") = gupdchk
            up = True

        Catch ex As Exception
            Dim USER_IP As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim USER_BRO As String = Request.Browser.Browser + Request.Browser.Version

            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, USER_IP, USER_BRO, guserid, "別U画面年", strMethodName, ex.Source, ex.Message))
            Throw ex
        End Try
        Return up
    End Function

    ''' <summary>
    ''' Builds the select for the single 別表U年 row keyed by TCD, HCD and NENDO. Every column gets a
    ''' tb1_ alias, and Gamen_Set reads columns by that alias, so a column added here needs the same
    ''' alias there. Column order does not matter because the reads are by name.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        Dim Sql_Str As String = ""

        Sql_Str = "select "
        Sql_Str += " tb1.TUKI as tb1_TUKI"
        Sql_Str += ",tb1.NENDO as tb1_NENDO"
        Sql_Str += ",tb1.TCD as tb1_TCD"
        Sql_Str += ",tb1.HCD as tb1_HCD"
        Sql_Str += ",tb1.U_26 as tb1_U_26"
        Sql_Str += ",tb1.U_27 as tb1_U_27"
        Sql_Str += ",tb1.U_29 as tb1_U_29"
        Sql_Str += ",tb1.U_30 as tb1_U_30"
        Sql_Str += ",tb1.U_31 as tb1_U_31"
        Sql_Str += ",tb1.U_32 as tb1_U_32"
        Sql_Str += ",tb1.U_34 as tb1_U_34"
        Sql_Str += ",tb1.U_35 as tb1_U_35"
        Sql_Str += ",tb1.U_36 as tb1_U_36"
        Sql_Str += ",tb1.U_37 as tb1_U_37"
        Sql_Str += ",tb1.U_39 as tb1_U_39"
        Sql_Str += ",tb1.U_40 as tb1_U_40"
        Sql_Str += ",tb1.U_41 as tb1_U_41"
        Sql_Str += ",tb1.U_42 as tb1_U_42"
        Sql_Str += ",tb1.U_47 as tb1_U_47"
        Sql_Str += ",tb1.U_48 as tb1_U_48"
        Sql_Str += ",tb1.U_49 as tb1_U_49"
        Sql_Str += ",tb1.U_50 as tb1_U_50"
        Sql_Str += ",tb1.U_55 as tb1_U_55"
        Sql_Str += ",tb1.U_56 as tb1_U_56"
        Sql_Str += ",tb1.U_60 as tb1_U_60"
        Sql_Str += ",tb1.U_61 as tb1_U_61"
        Sql_Str += ",tb1.U_71 as tb1_U_71"
        Sql_Str += ",tb1.U_72 as tb1_U_72"
        Sql_Str += ",tb1.U_28 as tb1_U_28"
        Sql_Str += ",tb1.U_33 as tb1_U_33"
        Sql_Str += ",tb1.U_38 as tb1_U_38"
        Sql_Str += ",tb1.U_51 as tb1_U_51"
        Sql_Str += ",tb1.U_66 as tb1_U_66"
        Sql_Str += ",tb1.U_21 as tb1_U_21"
        Sql_Str += ",tb1.U_43 as tb1_U_43"
        Sql_Str += ",tb1.U_44 as tb1_U_44"
        Sql_Str += ",tb1.U_45 as tb1_U_45"
        Sql_Str += ",tb1.U_46 as tb1_U_46"
        Sql_Str += ",tb1.U_1 as tb1_U_1"
        Sql_Str += ",tb1.U_2 as tb1_U_2"
        Sql_Str += ",tb1.U_3 as tb1_U_3"
        Sql_Str += ",tb1.U_4 as tb1_U_4"
        Sql_Str += ",tb1.U_5 as tb1_U_5"
        Sql_Str += ",tb1.U_901 as tb1_U_901"
        Sql_Str += ",tb1.U_902 as tb1_U_902"
        Sql_Str += ",tb1.U_903 as tb1_U_903"
        Sql_Str += ",tb1.U_73 as tb1_U_73"
        Sql_Str += ",tb1.U_74 as tb1_U_74"
        Sql_Str += ",tb1.U_75 as tb1_U_75"
        Sql_Str += ",tb1.U_91 as tb1_U_91"
        Sql_Str += ",tb1.U_92 as tb1_U_92"
        Sql_Str += ",tb1.U_93 as tb1_U_93"
        Sql_Str += ",tb1.U_94 as tb1_U_94"
        Sql_Str += ",tb1.U_95 as tb1_U_95"
        Sql_Str += ",tb1.UPDCHK as tb1_UPDCHK"
        Sql_Str += " from 別表U年 as tb1"

        ' Only NENDO is quoted; the two codes go in as plain integers without padding. With TCD 13
        ' and HCD 5 the clause begins "where 13 = tb1.TCD and 5 = tb1.HCD".
        Sql_Str &= "  where  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " = tb1.TCD and  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " = tb1.HCD and   '" & gﾈﾝﾄﾞ & "'= tb1.NENDO"

        Sql_Str += ";"

        Sql_Select_Set = Sql_Str
    End Function

    ''' <summary>
    ''' Copies one row into the screen. Numeric columns become grouped whole numbers, and a database
    ''' null shows as "0". It also resets the token pair: slot 0 is cleared, slot 1 takes the row's
    ''' UPDCHK, and both are saved to session.
    ''' </summary>
    Private Function Gamen_Set(ByVal Rd As OdbcDataReader) As Boolean
        ' With the ###,###,###,##0 pattern, 1234567 displays as "1,234,567" and 0 as "0". The
        ' grouping separator follows the current culture.
        U_1.Text = IIf(Not IsDBNull(Rd("tb1_U_1")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_1")), "0")
        U_2.Text = IIf(Not IsDBNull(Rd("tb1_U_2")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_2")), "0")
        U_3.Text = IIf(Not IsDBNull(Rd("tb1_U_3")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_3")), "0")
        U_4.Text = IIf(Not IsDBNull(Rd("tb1_U_4")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_4")), "0")
        U_5.Text = IIf(Not IsDBNull(Rd("tb1_U_5")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_5")), "0")
        U_21.Text = IIf(Not IsDBNull(Rd("tb1_U_21")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_21")), "0")
        U_26.Text = IIf(Not IsDBNull(Rd("tb1_U_26")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_26")), "0")
        U_27.Text = IIf(Not IsDBNull(Rd("tb1_U_27")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_27")), "0")
        U_28.Text = IIf(Not IsDBNull(Rd("tb1_U_28")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_28")), "0")
        U_29.Text = IIf(Not IsDBNull(Rd("tb1_U_29")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_29")), "0")
        U_30.Text = IIf(Not IsDBNull(Rd("tb1_U_30")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_30")), "0")
        U_31.Text = IIf(Not IsDBNull(Rd("tb1_U_31")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_31")), "0")
        U_32.Text = IIf(Not IsDBNull(Rd("tb1_U_32")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_32")), "0")
        U_33.Text = IIf(Not IsDBNull(Rd("tb1_U_33")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_33")), "0")
        U_34.Text = IIf(Not IsDBNull(Rd("tb1_U_34")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_34")), "0")
        U_35.Text = IIf(Not IsDBNull(Rd("tb1_U_35")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_35")), "0")
        U_36.Text = IIf(Not IsDBNull(Rd("tb1_U_36")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_36")), "0")
        U_37.Text = IIf(Not IsDBNull(Rd("tb1_U_37")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_37")), "0")
        U_38.Text = IIf(Not IsDBNull(Rd("tb1_U_38")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_38")), "0")
        U_39.Text = IIf(Not IsDBNull(Rd("tb1_U_39")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_39")), "0")
        U_40.Text = IIf(Not IsDBNull(Rd("tb1_U_40")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_40")), "0")
        U_41.Text = IIf(Not IsDBNull(Rd("tb1_U_41")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_41")), "0")
        U_42.Text = IIf(Not IsDBNull(Rd("tb1_U_42")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_42")), "0")
        U_43.Text = IIf(Not IsDBNull(Rd("tb1_U_43")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_43")), "0")
        U_44.Text = IIf(Not IsDBNull(Rd("tb1_U_44")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_44")), "0")
        U_45.Text = IIf(Not IsDBNull(Rd("tb1_U_45")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_45")), "0")
        U_46.Text = IIf(Not IsDBNull(Rd("tb1_U_46")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_46")), "0")
        U_47.Text = IIf(Not IsDBNull(Rd("tb1_U_47")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_47")), "0")
        U_48.Text = IIf(Not IsDBNull(Rd("tb1_U_48")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_48")), "0")
        U_49.Text = IIf(Not IsDBNull(Rd("tb1_U_49")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_49")), "0")
        U_50.Text = IIf(Not IsDBNull(Rd("tb1_U_50")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_50")), "0")
        U_51.Text = IIf(Not IsDBNull(Rd("tb1_U_51")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_51")), "0")
        U_55.Text = IIf(Not IsDBNull(Rd("tb1_U_55")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_55")), "0")
        U_56.Text = IIf(Not IsDBNull(Rd("tb1_U_56")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_56")), "0")
        U_60.Text = IIf(Not IsDBNull(Rd("tb1_U_60")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_60")), "0")
        U_61.Text = IIf(Not IsDBNull(Rd("tb1_U_61")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_61")), "0")
        U_66.Text = IIf(Not IsDBNull(Rd("tb1_U_66")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_66")), "0")
        U_71.Text = IIf(Not IsDBNull(Rd("tb1_U_71")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_71")), "0")
        U_72.Text = IIf(Not IsDBNull(Rd("tb1_U_72")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_72")), "0")
        U_73.Text = IIf(Not IsDBNull(Rd("tb1_U_73")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_73")), "0")
        U_74.Text = IIf(Not IsDBNull(Rd("tb1_U_74")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_74")), "0")
        U_75.Text = IIf(Not IsDBNull(Rd("tb1_U_75")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_75")), "0")
        U_91.Text = IIf(Not IsDBNull(Rd("tb1_U_91")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_91")), "0")
        U_92.Text = IIf(Not IsDBNull(Rd("tb1_U_92")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_92")), "0")
        U_93.Text = IIf(Not IsDBNull(Rd("tb1_U_93")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_93")), "0")
        U_94.Text = IIf(Not IsDBNull(Rd("tb1_U_94")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_94")), "0")
        U_95.Text = IIf(Not IsDBNull(Rd("tb1_U_95")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_95")), "0")

        ' Free-text columns are shown without formatting, and a null becomes an empty box.
        U_901.Text = IIf(Not IsDBNull(Rd("tb1_U_901")), Rd("tb1_U_901"), "")
        U_902.Text = IIf(Not IsDBNull(Rd("tb1_U_902")), Rd("tb1_U_902"), "")
        U_903.Text = IIf(Not IsDBNull(Rd("tb1_U_903")), Rd("tb1_U_903"), "")

        ﾈﾝﾄﾞ.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) + "年度"
        TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD=" & TCD.Text, "")
        HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD=" & TCD.Text & " And HCD=" & HCD.Text, "")

        gupdchk(0) = ""
        ' Slot 1 keeps the UPDCHK value as read, and Sql_Update_Set_01 requires this value in its
        ' WHERE clause.
        gupdchk(1) = Rd("tb1_UPDCHK")
        Session("UpdChk") = gupdchk

        Return True
    End Function

    ''' <summary>
    ''' Validates and normalises every numeric box in place, then recomputes the five totals. Each
    ''' box is first narrowed from full-width to half-width characters, so "１２３" becomes "123". Text
    ''' that Decimal.TryParse rejects, including an empty box, is replaced by "0", and the first
    ''' such box is remembered for focus. Accepted text is rewritten in grouped form. When any box
    ''' was rejected it returns False after an alert, which stops 登録ボタン_Click from saving.
    ''' </summary>
    Private Function Gamen_Check() As Boolean
        Dim bCk As Boolean = False
        Dim objFocusObject As TextBox = Nothing

        U_1.Text = StrConv(U_1.Text, vbNarrow)
        If IsNumeric(U_1.Text) = False Then
            ' The literal 0 is converted to the text "0", so the totals below can still parse this
            ' box after a rejection.
            U_1.Text = 0
            ' Only the first rejected box, in the order checked here, receives focus.
            If bCk = False Then
                bCk = True
                objFocusObject = U_1
            End If
        Else
            ' Reformatting to the whole-number pattern rounds away any fraction, so "12.4" is
            ' shown and later saved as 12, and "1234" becomes "1,234". The grouped text still
            ' passes Decimal.Parse later, because that method's default style accepts thousands
            ' separators.
            U_1.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_1.Text))
        End If
        U_2.Text = StrConv(U_2.Text, vbNarrow)
        If IsNumeric(U_2.Text) = False Then
            U_2.Text = 0
            If bCk = False Then
                bCk = True
                objFocusObject = U_2
            End If
        Else
            U_2.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_2.Text))
        End If
        U_3.Text = StrConv(U_3.Text, vbNarrow)
        If IsNumeric(U_3.Text) = False Then
            U_3.Text = 0
            If bCk = False Then
                bCk = True
                objFocusObject = U_3
            End If
        Else
            U_3.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_3.Text))
        End If
        U_4.Text = StrConv(U_4.Text, vbNarrow)
        If IsNumeric(U_4.Text) = False Then
            U_4.Text = 0
            If bCk = False Then
                bCk = True
                objFocusObject = U_4
            End If
        Else
            U_4.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_4.Text))
        End If
        U_5.Text = StrConv(U_5.Text, vbNarrow)
        If IsNumeric(U_5.Text) = False Then
            U_5.Text = 0
            If bCk = False Then
                bCk = True
                objFocusObject = U_5
            End If
        Else
            U_5.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_5.Text))
        End If
        U_21.Text = StrConv(U_21.Text, vbNarrow)
        If IsNumeric(U_21.Text) = False Then
            U_21.Text = 0
            If bCk = False Then
                bCk = True
                objFocusObject = U_21
            End If
        Else
            U_21.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_21.Text))
        End If
        U_26.Text = StrConv(U_26.Text, vbNarrow)
        If IsNumeric(U_26.Text) = False Then
            U_26.Text = 0
            If bCk = False Then
                bCk = True
                objFocusObject = U_26
            End If
        Else
            U_26.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_26.Text))
        End If
        U_27.Text = StrConv(U_27.Text, vbNarrow)
        If IsNumeric(U_27.Text) = False Then
            U_27.Text = 0
            If bCk = False Then
                bCk = True
                objFocusObject = U_27
            End If
        Else
            U_27.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_27.Text))
        End If
        U_28.Text = StrConv(U_28.Text, vbNarrow)
        If IsNumeric(U_28.Text) = False Then
            U_28.Text = 0
            If bCk = False Then
                bCk = True
                objFocusObject = U_28
            End If
        Else
            U_28.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_28.Text))
        End If
        U_29.Text = StrConv(U_29.Text, vbNarrow)
        If IsNumeric(U_29.Text) = False Then
            U_29.Text = 0
            If bCk = False Then
                bCk = True
                objFocusObject = U_29
            End If
        Else
            U_29.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_29.Text))
        End If
        U_30.Text = StrConv(U_30.Text, vbNarrow)
        If IsNumeric(U_30.Text) = False Then
            U_30.Text = 0
            If bCk = False Then
                bCk = True
                objFocusObject = U_30
            End If
        Else
            U_30.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_30.Text))
        End If
        U_31.Text = StrConv(U_31.Text, vbNarrow)
        If IsNumeric(U_31.Text) = False Then
            U_31.Text = 0
            If bCk = False Then
                bCk = True
                objFocusObject = U_31
            End If
        Else
            U_31.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_31.Text))
        End If
        U_32.Text = StrConv(U_32.Text, vbNarrow)
        If IsNumeric(U_32.Text) = False Then
            U_32.Text = 0
            If bCk = False Then
                bCk = True
                objFocusObject = U_32
            End If
        Else
            U_32.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_32.Text))
        End If
        U_33.Text = StrConv(U_33.Text, vbNarrow)
        If IsNumeric(U_33.Text) = False Then
            U_33.Text = 0
            If bCk = False Then
                bCk = True
                objFocusObject = U_33
            End If
        Else
            U_33.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_33.Text))
        End If
        U_34.Text = StrConv(U_34.Text, vbNarrow)
        If IsNumeric(U_34.Text) = False Then
            U_34.Text = 0
            If bCk = False Then
                bCk = True
                objFocusObject = U_34
            End If
        Else
            U_34.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_34.Text))
        End If
        U_35.Text = StrConv(U_35.Text, vbNarrow)
        If IsNumeric(U_35.Text) = False Then
            U_35.Text = 0
            If bCk = False Then
                bCk = True
                objFocusObject = U_35
            End If
        Else
            U_35.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_35.Text))
        End If
        U_36.Text = StrConv(U_36.Text, vbNarrow)
        If IsNumeric(U_36.Text) = False Then
            U_36.Text = 0
            If bCk = False Then
                bCk = True
                objFocusObject = U_36
            End If
        Else
            U_36.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_36.Text))
        End If
        U_37.Text = StrConv(U_37.Text, vbNarrow)
        If IsNumeric(U_37.Text) = False Then
            U_37.Text = 0
            If bCk = False Then
                bCk = True
                objFocusObject = U_37
            End If
        Else
            U_37.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_37.Text))
        End If
        U_38.Text = StrConv(U_38.Text, vbNarrow)
        If IsNumeric(U_38.Text) = False Then
            U_38.Text = 0
            If bCk = False Then
                bCk = True
                objFocusObject = U_38
            End If
        Else
            U_38.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_38.Text))
        End If
        U_39.Text = StrConv(U_39.Text, vbNarrow)
        If IsNumeric(U_39.Text) = False Then
            U_39.Text = 0
            If bCk = False Then
                bCk = True
                objFocusObject = U_39
            End If
        Else
            U_39.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_39.Text))
        End If
        U_40.Text = StrConv(U_40.Text, vbNarrow)
        If IsNumeric(U_40.Text) = False Then
            U_40.Text = 0
            If bCk = False Then
                bCk = True
                objFocusObject = U_40
            End If
        Else
            U_40.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_40.Text))
        End If
        U_41.Text = StrConv(U_41.Text, vbNarrow)
        If IsNumeric(U_41.Text) = False Then
            U_41.Text = 0
            If bCk = False Then
                bCk = True
                objFocusObject = U_41
            End If
        Else
            U_41.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_41.Text))
        End If
        U_42.Text = StrConv(U_42.Text, vbNarrow)
        If IsNumeric(U_42.Text) = False Then
            U_42.Text = 0
            If bCk = False Then
                bCk = True
                objFocusObject = U_42
            End If
        Else
            U_42.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_42.Text))
        End If
        U_43.Text = StrConv(U_43.Text, vbNarrow)
        If IsNumeric(U_43.Text) = False Then
            U_43.Text = 0
            If bCk = False Then
                bCk = True
                objFocusObject = U_43
            End If
        Else
            U_43.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_43.Text))
        End If
        U_44.Text = StrConv(U_44.Text, vbNarrow)
        If IsNumeric(U_44.Text) = False Then
            U_44.Text = 0
            If bCk = False Then
                bCk = True
                objFocusObject = U_44
            End If
        Else
            U_44.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_44.Text))
        End If
        U_45.Text = StrConv(U_45.Text, vbNarrow)
        If IsNumeric(U_45.Text) = False Then
            U_45.Text = 0
            If bCk = False Then
                bCk = True
                objFocusObject = U_45
            End If
        Else
            U_45.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_45.Text))
        End If
        U_46.Text = StrConv(U_46.Text, vbNarrow)
        If IsNumeric(U_46.Text) = False Then
            U_46.Text = 0
            If bCk = False Then
                bCk = True
                objFocusObject = U_46
            End If
        Else
            U_46.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_46.Text))
        End If
        U_47.Text = StrConv(U_47.Text, vbNarrow)
        If IsNumeric(U_47.Text) = False Then
            U_47.Text = 0
            If bCk = False Then
                bCk = True
                objFocusObject = U_47
            End If
        Else
            U_47.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_47.Text))
        End If
        U_48.Text = StrConv(U_48.Text, vbNarrow)
        If IsNumeric(U_48.Text) = False Then
            U_48.Text = 0
            If bCk = False Then
                bCk = True
                objFocusObject = U_48
            End If
        Else
            U_48.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_48.Text))
        End If
        U_49.Text = StrConv(U_49.Text, vbNarrow)
        If IsNumeric(U_49.Text) = False Then
            U_49.Text = 0
            If bCk = False Then
                bCk = True
                objFocusObject = U_49
            End If
        Else
            U_49.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_49.Text))
        End If
        U_50.Text = StrConv(U_50.Text, vbNarrow)
        If IsNumeric(U_50.Text) = False Then
            U_50.Text = 0
            If bCk = False Then
                bCk = True
                objFocusObject = U_50
            End If
        Else
            U_50.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_50.Text))
        End If
        U_51.Text = StrConv(U_51.Text, vbNarrow)
        If IsNumeric(U_51.Text) = False Then
            U_51.Text = 0
            If bCk = False Then
                bCk = True
                objFocusObject = U_51
            End If
        Else
            U_51.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_51.Text))
        End If

        U_55.Text = StrConv(U_55.Text, vbNarrow)
        If IsNumeric(U_55.Text) = False Then
            U_55.Text = 0
            If bCk = False Then
                bCk = True
                objFocusObject = U_55
            End If
        Else
            U_55.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_55.Text))
        End If

        U_56.Text = StrConv(U_56.Text, vbNarrow)
        If IsNumeric(U_56.Text) = False Then
            U_56.Text = 0
            If bCk = False Then
                bCk = True
                objFocusObject = U_56
            End If
        Else
            U_56.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_56.Text))
        End If

        U_60.Text = StrConv(U_60.Text, vbNarrow)
        If IsNumeric(U_60.Text) = False Then
            U_60.Text = 0
            If bCk = False Then
                bCk = True
                objFocusObject = U_60
            End If
        Else
            U_60.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_60.Text))
        End If

        U_61.Text = StrConv(U_61.Text, vbNarrow)
        If IsNumeric(U_61.Text) = False Then
            U_61.Text = 0
            If bCk = False Then
                bCk = True
                objFocusObject = U_61
            End If
        Else
            U_61.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_61.Text))
        End If

        U_66.Text = StrConv(U_66.Text, vbNarrow)
        If IsNumeric(U_66.Text) = False Then
            U_66.Text = 0
            If bCk = False Then
                bCk = True
                objFocusObject = U_66
            End If
        Else
            U_66.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_66.Text))
        End If

        U_71.Text = StrConv(U_71.Text, vbNarrow)
        If IsNumeric(U_71.Text) = False Then
            U_71.Text = 0
            If bCk = False Then
                bCk = True
                objFocusObject = U_71
            End If
        Else
            U_71.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_71.Text))
        End If

        U_72.Text = StrConv(U_72.Text, vbNarrow)
        If IsNumeric(U_72.Text) = False Then
            U_72.Text = 0
            If bCk = False Then
                bCk = True
                objFocusObject = U_72
            End If
        Else
            U_72.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_72.Text))
        End If

        U_73.Text = StrConv(U_73.Text, vbNarrow)
        If IsNumeric(U_73.Text) = False Then
            U_73.Text = 0
            If bCk = False Then
                bCk = True
                objFocusObject = U_73
            End If
        Else
            U_73.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_73.Text))
        End If

        U_74.Text = StrConv(U_74.Text, vbNarrow)
        If IsNumeric(U_74.Text) = False Then
            U_74.Text = 0
            If bCk = False Then
                bCk = True
                objFocusObject = U_74
            End If
        Else
            U_74.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_74.Text))
        End If

        U_75.Text = StrConv(U_75.Text, vbNarrow)
        If IsNumeric(U_75.Text) = False Then
            U_75.Text = 0
            If bCk = False Then
                bCk = True
                objFocusObject = U_75
            End If
        Else
            U_75.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_75.Text))
        End If

        ' The free-text boxes are not validated; cm.StrCut only cuts them to their MaxLength
        ' before saving.
        U_901.Text = cm.StrCut(U_901.Text, U_901.MaxLength)
        U_902.Text = cm.StrCut(U_902.Text, U_902.MaxLength)
        U_903.Text = cm.StrCut(U_903.Text, U_903.MaxLength)

        ' U_91 is the sum of U_21, U_26, U_31 and so on in steps of five up to U_71. Every input
        ' box holds parseable text at this point, because rejected ones were set to "0". With U_21
        ' = "1,000", U_26 = "250" and the rest zero, U_91 shows "1,250".
        U_91.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_21.Text) + Decimal.Parse(U_26.Text) _
                                                                         + Decimal.Parse(U_31.Text) + Decimal.Parse(U_36.Text) _
                                                                         + Decimal.Parse(U_41.Text) + Decimal.Parse(U_46.Text) _
                                                                         + Decimal.Parse(U_51.Text) + Decimal.Parse(U_56.Text) _
                                                                         + Decimal.Parse(U_61.Text) + Decimal.Parse(U_66.Text) _
                                                                         + Decimal.Parse(U_71.Text))

        ' U_92, U_93 and U_94 each add six boxes. Each takes a column in steps of five starting at
        ' U_27, U_28 or U_29 up to U_47, U_48 or U_49, plus U_72, U_73 or U_74 respectively.
        U_92.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_27.Text) + Decimal.Parse(U_32.Text) _
                                                                         + Decimal.Parse(U_37.Text) + Decimal.Parse(U_42.Text) _
                                                                         + Decimal.Parse(U_47.Text) + Decimal.Parse(U_72.Text))

        U_93.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_28.Text) + Decimal.Parse(U_33.Text) _
                                                                         + Decimal.Parse(U_38.Text) + Decimal.Parse(U_43.Text) _
                                                                         + Decimal.Parse(U_48.Text) + Decimal.Parse(U_73.Text))

        U_94.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_29.Text) + Decimal.Parse(U_34.Text) _
                                                                         + Decimal.Parse(U_39.Text) + Decimal.Parse(U_44.Text) _
                                                                         + Decimal.Parse(U_49.Text) + Decimal.Parse(U_74.Text))

        ' U_95 adds eight boxes: U_30 to U_50 in steps of five, then U_55, U_60 and U_75.
        U_95.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_30.Text) + Decimal.Parse(U_35.Text) _
                                                                         + Decimal.Parse(U_40.Text) + Decimal.Parse(U_45.Text) _
                                                                         + Decimal.Parse(U_50.Text) + Decimal.Parse(U_55.Text) _
                                                                         + Decimal.Parse(U_60.Text) + Decimal.Parse(U_75.Text))

        ' ''ﾁｪｯｸ有りの場合にﾌｫｰｶｽ
        If bCk Then
            ' The alert and the focus are both registered for this response. The rejected boxes
            ' already show "0", so the user sees which input was replaced.
            JMsgBox("データチェック", "入力内容を確認して下さい。")

            objFocusObject.Focus()
            Gamen_Check = False
        Else
            Gamen_Check = True
        End If
    End Function

    ''' <summary>
    ''' Builds the update for the same key as Sql_Select_Set, plus the UPDCHK match. Decimal.Parse
    ''' followed by ToString drops the grouping, so "1,234" is written as 1234, and the totals are
    ''' written as Gamen_Check recomputed them. Gamen_Check must run first, because Decimal.Parse
    ''' throws here on a box that was never normalised.
    ''' </summary>
    Private Function Sql_Update_Set_01() As String
        Dim sql_Str As String = "UPDATE 別表U年 SET "
        sql_Str += " U_1 =  " + Decimal.Parse(U_1.Text).ToString
        sql_Str += ",U_2 =  " + Decimal.Parse(U_2.Text).ToString
        sql_Str += ",U_3 =  " + Decimal.Parse(U_3.Text).ToString
        sql_Str += ",U_4 =  " + Decimal.Parse(U_4.Text).ToString
        sql_Str += ",U_5 =  " + Decimal.Parse(U_5.Text).ToString
        sql_Str += ",U_21 =  " + Decimal.Parse(U_21.Text).ToString
        sql_Str += ",U_26 =  " + Decimal.Parse(U_26.Text).ToString
        sql_Str += ",U_27 =  " + Decimal.Parse(U_27.Text).ToString
        sql_Str += ",U_28 =  " + Decimal.Parse(U_28.Text).ToString
        sql_Str += ",U_29 =  " + Decimal.Parse(U_29.Text).ToString
        sql_Str += ",U_30 =  " + Decimal.Parse(U_30.Text).ToString
        sql_Str += ",U_31 =  " + Decimal.Parse(U_31.Text).ToString
        sql_Str += ",U_32 =  " + Decimal.Parse(U_32.Text).ToString
        sql_Str += ",U_33 =  " + Decimal.Parse(U_33.Text).ToString
        sql_Str += ",U_34 =  " + Decimal.Parse(U_34.Text).ToString
        sql_Str += ",U_35 =  " + Decimal.Parse(U_35.Text).ToString
        sql_Str += ",U_36 =  " + Decimal.Parse(U_36.Text).ToString
        sql_Str += ",U_37 =  " + Decimal.Parse(U_37.Text).ToString
        sql_Str += ",U_38 =  " + Decimal.Parse(U_38.Text).ToString
        sql_Str += ",U_39 =  " + Decimal.Parse(U_39.Text).ToString
        sql_Str += ",U_40 =  " + Decimal.Parse(U_40.Text).ToString
        sql_Str += ",U_41 =  " + Decimal.Parse(U_41.Text).ToString
        sql_Str += ",U_42 =  " + Decimal.Parse(U_42.Text).ToString
        sql_Str += ",U_43 =  " + Decimal.Parse(U_43.Text).ToString
        sql_Str += ",U_44 =  " + Decimal.Parse(U_44.Text).ToString
        sql_Str += ",U_45 =  " + Decimal.Parse(U_45.Text).ToString
        sql_Str += ",U_46 =  " + Decimal.Parse(U_46.Text).ToString
        sql_Str += ",U_47 =  " + Decimal.Parse(U_47.Text).ToString
        sql_Str += ",U_48 =  " + Decimal.Parse(U_48.Text).ToString
        sql_Str += ",U_49 =  " + Decimal.Parse(U_49.Text).ToString
        sql_Str += ",U_50 =  " + Decimal.Parse(U_50.Text).ToString
        sql_Str += ",U_51 =  " + Decimal.Parse(U_51.Text).ToString
        sql_Str += ",U_55 =  " + Decimal.Parse(U_55.Text).ToString
        sql_Str += ",U_56 =  " + Decimal.Parse(U_56.Text).ToString
        sql_Str += ",U_60 =  " + Decimal.Parse(U_60.Text).ToString
        sql_Str += ",U_61 =  " + Decimal.Parse(U_61.Text).ToString
        sql_Str += ",U_66 =  " + Decimal.Parse(U_66.Text).ToString
        sql_Str += ",U_71 =  " + Decimal.Parse(U_71.Text).ToString
        sql_Str += ",U_72 =  " + Decimal.Parse(U_72.Text).ToString
        sql_Str += ",U_73 =  " + Decimal.Parse(U_73.Text).ToString
        sql_Str += ",U_74 =  " + Decimal.Parse(U_74.Text).ToString
        sql_Str += ",U_75 =  " + Decimal.Parse(U_75.Text).ToString
        sql_Str += ",U_91 =  " + Decimal.Parse(U_91.Text).ToString
        sql_Str += ",U_92 =  " + Decimal.Parse(U_92.Text).ToString
        sql_Str += ",U_93 =  " + Decimal.Parse(U_93.Text).ToString
        sql_Str += ",U_94 =  " + Decimal.Parse(U_94.Text).ToString
        sql_Str += ",U_95 =  " + Decimal.Parse(U_95.Text).ToString

        ' Text columns pass through cm.SanitizeSQL before they are placed inside the quotes.
        sql_Str += ",U_901 = '" + cm.SanitizeSQL(U_901.Text) + "'"
        sql_Str += ",U_902 = '" + cm.SanitizeSQL(U_902.Text) + "'"
        sql_Str += ",U_903 = '" + cm.SanitizeSQL(U_903.Text) + "'"

        ' UPDCHK is set to the new token while the WHERE below requires the old one. A second
        ' writer holding the same old token therefore updates zero rows.
        sql_Str += ",UPDCHK = '" + gupdchk(0) + "'"

        sql_Str &= "  where  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " = TCD and  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " = HCD and   '" & gﾈﾝﾄﾞ & "'= NENDO"

        sql_Str += " AND UPDCHK = '" + gupdchk(1) + "';"

        Sql_Update_Set_01 = sql_Str
    End Function

    ''' <summary>
    ''' Save handler. Validation runs before any connection is opened, so a rejected input leaves
    ''' the database untouched. The token array is backed up first, so that after a failed save the
    ''' user retries against the token they originally read.
    ''' </summary>
    Protected Sub 登録ボタン_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 登録ボタン.Click
        '=== INIT ===
        Dim db As New OdbcDbIf
        ' Has nine slots to match gupdchk, so Array.Copy of 9 elements fits in both directions.
        Dim gupdchk_bu(8) As String
        Dim strMethodName As String = MethodBase.GetCurrentMethod().Name

        If Gamen_Check() = True Then
            Array.Copy(gupdchk, gupdchk_bu, 9)

            Try
                '=== データベースの接続 ===
                'トランザクション開始
                db.Connect("kokuho")
                ' The update and the reread share this transaction, so the rollback below undoes
                ' both if either fails.
                db.BeginTransaction()

                ''-------------------------------------------------------------------
                ''データベース更新処理
                ''-------------------------------------------------------------------
                Data_Update(db)
                ' Rereading after the update refreshes the screen and stores the row's new UPDCHK
                ' in slot 1 for the next save.
                Data_Set(db)

                'コミット
                db.CommitTransaction()
                戻るボタン.OnClientClick = ""
                ' With OnClientClick now empty, the back button no longer asks for confirmation,
                ' and 戻るボタン_Click takes that as the sign that data was saved.
                JMsgBox("データ登録", "入力したデータを登録しました。")
                戻るボタン.Focus()

            Catch ex As Exception
                ' Restores the token pair from before the attempt, clears slot 0 and stores the
                ' array in session. The next save then again expects the UPDCHK value read before
                ' this failure.
                Array.Copy(gupdchk_bu, gupdchk, 9)
                gupdchk(0) = String.Empty
                Session("UpdChk") = gupdchk

                'ロールバック
                db.RollbackTransaction()

                Dim USER_IP As String = System.Web.HttpContext.Current.Request.UserHostAddress
                Dim USER_BRO As String = Request.Browser.Browser + Request.Browser.Version

                cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, USER_IP, USER_BRO, guserid, "別U画面年", strMethodName, ex.Source, ex.Message))
                ' The exception text is shown to the user, including the concurrency message
                ' thrown by Data_Update. JMsgBox strips quotes and line breaks from it.
                JMsgBox(strMethodName, ex.Message)

            Finally
                'データベース切断
                db.Disconnect()
            End Try
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Back handler. It builds a log title from gikbn1 and returns to a menu page. When a save
    ''' succeeded on this page it calls TanClass.TNS画 and writes a normal log entry. Otherwise it
    ''' may delete the record and logs a cancellation.
    ''' </summary>
    Protected Sub 戻るボタン_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 戻るボタン.Click
        Dim strTitle As String = "入力処理"
        Dim intDiv As Integer = 0
        Dim strChkList As String = ""

        strTitle += "　別表Ｕ表"
        strChkList = "FLG03"

        ' Values 0 to 5 of gikbn1 select both the title suffix and the DIV value, 30 to 35,
        ' checked in the flag table. Any other value leaves the title without a suffix and intDiv
        ' at 0. For example, gikbn1 = 2 gives the suffix "（70一般）" and DIV 32.
        Select Case gikbn1
            Case 0
                strTitle += "（全体）"
                intDiv = 30
            Case 1
                strTitle += "（一般分）"
                intDiv = 31
            Case 2
                strTitle += "（70一般）"
                intDiv = 32
            Case 3
                strTitle += "（70現役）"
                intDiv = 33
            Case 4
                strTitle += "（未就学）"
                intDiv = 34
            Case 5
                strTitle += "（前高齢）"
                intDiv = 35
        End Select

        ' An empty OnClientClick means 登録ボタン_Click succeeded earlier on this page. It is cleared
        ' only there, and view state carries the value across postbacks.
        If 戻るボタン.OnClientClick = "" Then
            Dim yt As New TanClass
            yt.TNS画(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝﾄﾞ, 0)

            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝﾄﾞ, HNM.Text, "地単年報", strTitle, "")
        Else
            Dim db As New OdbcDbIf
            ' The delete is keyed by year, TCD, HCD and 区分 = gikbn1; 区分 is not part of the
            ' select's or the update's key.
            Dim strDelSQL As String = "Delete From 別表U年 Where NENDO ='" & gﾈﾝﾄﾞ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And 区分 = " & gikbn1 & ";"

            ' The row is deleted only when the FLG03 lookup in 東単有無表 for this year, TCD, HCD and
            ' DIV returns 0. Any other result keeps the row.
            If cm.Refer2("東単有無表", strChkList, "NENDO ='" & gﾈﾝﾄﾞ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & intDiv, "") = 0 Then
                ' There is no Catch here: a failed delete still disconnects and disposes the
                ' connection, and the exception then propagates out of the handler.
                Try
                    db.Connect("kokuho")
                    db.ExecuteSql5(strDelSQL, -1)
                Finally
                    db.Disconnect()
                    db.Dispose()
                End Try
            End If

            ' The cancellation is logged with the title plus "（キャンセル）", whether or not the delete
            ' ran.
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単年報", strTitle + "（キャンセル）", "")
        End If

        ' gmenu comes from the session parameter and names the page to return to. When it is
        ' empty, TNMENU.aspx is used.
        If gmenu = "" Then
            Response.Redirect("TNMENU.aspx")
        Else
            Response.Redirect(gmenu)
        End If
    End Sub
    ''' <summary>
    ''' Opens pName in a new fixed-size browser window by registering a startup script. The key is
    ''' "Key" plus a random number from 0 to 99998 padded to five digits; 42, for example, gives
    ''' "Key00042". Several calls in one request therefore usually register separate scripts instead
    ''' of being dropped as duplicates.
    ''' </summary>
    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")
        Dim s As String
        Dim rnd As New Random()
        Dim key As Integer
        Dim cs As ClientScriptManager

        key = rnd.Next(99999)
        cs = ClientScript

        s = "<script type='text/javascript'>"
        s = s + "window.open('" + pName + "','" + pTitle + "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')"
        s = s + "</script>"
        cs.RegisterStartupScript(Me.GetType(), "Key" + key.ToString("00000"), s)

    End Sub
    ''' <summary>
    ''' Shows pMsg1 and pMsg2 as a browser alert when the page next renders. Carriage returns, line
    ''' feeds and both quote characters are removed from pMsg2 so it cannot end the single-quoted
    ''' JavaScript string; pMsg1 is used as given. Because the key "Mess1" is fixed, only the first
    ''' message registered in a request is sent, and later calls with the same key are ignored.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim s As String
        Dim cs As ClientScriptManager

        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")

        cs = ClientScript

        s = "<script type='text/javascript'>"
        ' The VB text "\n" passes through unchanged and becomes a line break inside the JavaScript
        ' string, so the two messages appear on separate lines of the alert.
        s = s + "alert('" + pMsg1 + "\n" + pMsg2 + "'); "
        s = s + "</script>"
        cs.RegisterClientScriptBlock(Me.GetType(), "Mess1", s)

    End Sub
End Class
End Namespace
