' Edits one row of the 別表N年 table as a grid of numeric amounts plus three free-text fields. The
' row is chosen by prefecture number, insurer number, fiscal-year date and section number, all
' taken from the session parameter structure. On first display Page_Load fills the header, loads
' the row through Data_Set and Gamen_Set, locks cells by section in ReadOnlySet and focuses an
' editable box. Registering runs Gamen_Check to normalise the inputs and recompute the four
' read-only totals, then updates and rereads the row in one transaction; the UPDCHK stamp kept in
' the session array gupdchk is used to detect a concurrent change. Leaving through the back button
' either logs the registration or, if nothing was registered, may delete the row before returning
' to the menu.
Option Explicit On
Imports System.Data.SqlTypes
Imports System.Data.Odbc
Imports System.Web.HttpContext
Imports System.Reflection

Namespace KLTAN13
''' <summary>
''' The page instance is rebuilt on every request, so every g-prefixed field is reloaded in
''' Page_Load. Only the session entries Param and UpdChk and the controls' view state carry over
''' from one postback to the next.
''' </summary>
Public Class 別N画面年22
    Inherits System.Web.UI.Page

    ' Used by Gamen_Check in place of the runtime IsNumeric. It accepts exactly the text that
    ' Decimal.Parse reads with the current culture, so every field that passes can be formatted.
    Private Shared Function IsNumeric(ByVal value As String) As Boolean
        Dim d As Decimal
        ' With the default Number style and the current culture, "1,234" and " -5 " pass while ""
        ' and "1e3" fail, so an empty box counts as an input error in Gamen_Check.
        Return Decimal.TryParse(value, d)
    End Function

    ''' <summary>
    ''' These copies of the session parameters feed every SQL filter built on this page; the two
    ''' dates are put into SQL text through VB's default Date-to-String conversion, not through a
    ''' fixed format.
    ''' </summary>
    Dim guserid As String
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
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
    ''' Slot 0 holds the new stamp for the next update and slot 1 the stamp last read from the
    ''' database; only these two slots are written in this class, but all nine are copied in
    ''' 登録ボタン_Click. Page_Load replaces this array with the session copy when one exists.
    ''' </summary>
    Dim gupdchk() As String = {"", "", "", "", "", "", "", "", ""}

    ''' <summary>
    ''' cm supplies the lookups, logging and string helpers used below; pm is overwritten with the
    ''' session copy whenever one exists.
    ''' </summary>
    Dim cm As New ClsCommon
    Dim pm As New ClsCommon.Param_Struct

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A missing Param entry sends the user to the login page; Response.Redirect with one
        ' argument ends the response, so the field copies below are not reached in that case.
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

        ' The key joins the fiscal year as four digits, the year and month as six, the prefecture
        ' as two, the insurer as three and the division as two, 17 characters in all; a prefecture
        ' of 5 and an insurer of 12 contribute "05" and "012".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") &
            gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")
        ' Reloads the stamps saved by the previous request, so Data_Update compares against the
        ' UPDCHK value actually read rather than the empty initial array.
        If Not (Session("UpdChk") Is Nothing) Then
            gupdchk = CType(Session("UpdChk"), String())
        End If

        ' Everything below runs only on the first request; settings made here, such as ReadOnly,
        ' colours and the back button's confirm script, persist through postbacks in view state.
        If Not IsPostBack Then
            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"

            ' The four total boxes are filled by Gamen_Check and are never typed into.
            N_91A.ReadOnly = True
            N_92A.ReadOnly = True
            N_93A.ReadOnly = True
            N_94A.ReadOnly = True

            ' Selecting the whole content on focus lets a user overwrite an amount without first
            ' deleting the formatted digits and commas.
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
            N_901.Attributes.Add("onfocus", "this.select();")
            N_902.Attributes.Add("onfocus", "this.select();")
            N_903.Attributes.Add("onfocus", "this.select();")

            '画面初期表示
            見出し.Text = "給付別表Ｎ表（" & If(gikbn1 = 0, "1", gikbn1) & "）"
            年度.Text = "　" & cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度"
            区分名.Text = cm.区分名表示1(gikbn1)

            ' TCD and HCD are zero-padded for display and then placed unquoted in the master
            ' lookups, so a prefecture of 5 shows as "05" and filters as TCD = 05.
            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text & " And HCD = " & HCD.Text, "")

            ' Loads the row and, through Gamen_Set, stores its UPDCHK stamp in the session; if no
            ' row matches, the boxes keep their markup values and gupdchk keeps whatever the
            ' session held.
            Data_Set()

            ' ReadOnlySet changes only ReadOnly and colour, not values, so the loaded amounts stay
            ' visible in locked cells.
            ReadOnlySet()

            ' Only top-level page controls and their direct children are searched, and Exit For
            ' leaves only the inner loop, so each top-level container can focus its own first
            ' visible, editable text box. The match is on the exact type name, so subclasses of
            ' TextBox are skipped, and the property checks are late-bound on Object.
            For Each ctl In Page.Controls
                For Each c As Object In ctl.Controls
                    If c.GetType.ToString = "System.Web.UI.WebControls.TextBox" Then
                        If c.Visible = True And c.ReadOnly = False Then
                            c.Focus()
                            Exit For
                        End If
                    End If
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Variant used on first display: it opens its own connection, shows any failure as an alert
    ''' instead of throwing, and returns False in that case.
    ''' </summary>
    Private Function Data_Set() As Boolean
        Dim myReader As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim db_private As New OdbcDbIf

        Data_Set = False

        strSQL = Sql_Select_Set()
        Try
            db_private.Connect("kokuho")
            myReader = db_private.ExecuteSql2(strSQL, -1)

            ' Only the first matching row is read; with no row Gamen_Set is not called and the
            ' boxes keep their markup values.
            If myReader.HasRows Then
                myReader.Read()
                Gamen_Set(myReader)
            End If

            ' True means the query ran, not that a row was found.
            Data_Set = True

        Catch ex As Exception
            JMsgBox("Data_Set", ex.Message)
        Finally
            ' The Finally block runs on success and on failure, so the connection is closed even
            ' when the query throws.
            db_private.Disconnect()
            If Not myReader Is Nothing Then
                myReader.Dispose()
            End If
        End Try
        Return Data_Set

    End Function

    ''' <summary>
    ''' Variant used by 登録ボタン_Click: it runs on the caller's open connection, so it sees the
    ''' uncommitted update, and it rethrows after logging so the caller rolls back.
    ''' </summary>
    Private Function Data_Set(db As OdbcDbIf) As Boolean
        Dim myReader As OdbcDataReader = Nothing
        Dim strSQL As String = ""

        Data_Set = False
        Dim MethodName As String = MethodBase.GetCurrentMethod.Name

        strSQL = Sql_Select_Set()
        Try
            myReader = db.ExecuteSql2(strSQL, -1)
            If myReader.HasRows Then
                myReader.Read()
                Gamen_Set(myReader)
            End If
            myReader.Dispose()
            Data_Set = True
        Catch ex As Exception
            ' The reader is disposed on this path as well as after a successful read, so it is not
            ' left open on the shared connection when the caller rolls back.
            If myReader IsNot Nothing Then myReader.Dispose()
            Dim clientIP As String = System.Web.HttpContext.Current.Request.UserHostAddress        'IPアドレス
            Dim clientBr As String = Request.Browser.Browser + Request.Browser.Version        'ブラウザ名,バージョン
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, clientIP, clientBr, guserid, "別N画面年22", MethodName, ex.Source, ex.Message))
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Performs the optimistic-concurrency update: it writes a fresh stamp into UPDCHK only where
    ''' UPDCHK still equals the stamp read earlier, and treats zero affected rows as a change made
    ''' by another user.
    ''' </summary>
    Private Function Data_Update(db As OdbcDbIf) As Boolean
        Dim strSQL As String = ""
        Data_Update = False
        Dim MethodName As String = MethodBase.GetCurrentMethod.Name
        Dim dtNow As Date = Date.Now
        ' The format gives 19 characters and the millisecond count is appended without padding,
        ' then cut to 20, so only its first digit survives: at 457 ms the stamp ends in "4", and
        ' at 7 ms or 700 ms it ends in "7".
        gupdchk(0) = dtNow.ToString("yyyy/MM/dd HH:mm:ss") & dtNow.Millisecond
        gupdchk(0) = gupdchk(0).Substring(0, 20)

        Try
            strSQL = Sql_Update_Set_01()

            ' The result of ExecuteSql5 is compared with 0 as an affected-row count; a zero result
            ' becomes the message shown to the user, and the exception skips the session update
            ' below.
            If db.ExecuteSql5(strSQL, -1) = 0 Then
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            End If
            ' After success the new stamp becomes the expected stamp, so a second registration
            ' from the same screen matches the row just written. The session is updated before
            ' commit, which is why 登録ボタン_Click keeps a copy to restore on failure.
            gupdchk(1) = gupdchk(0)
            Session("UpdChk") = gupdchk

            Data_Update = True

        Catch ex As Exception
            Dim clientIP As String = System.Web.HttpContext.Current.Request.UserHostAddress        'IPアドレス
            Dim clientBr As String = Request.Browser.Browser + Request.Browser.Version        'ブラウザ名,バージョン
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, clientIP, clientBr, guserid, "別N画面年22", MethodName, ex.Source, ex.Message))
            Throw ex
        End Try

        Return Data_Update
    End Function

    ''' <summary>
    ''' Builds the single-row query. Columns are aliased with a tb1_ prefix and Gamen_Set reads them
    ''' by those aliases, so the order of the select list does not matter, but each alias must match
    ''' a name read there.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        Dim strSQL As String = ""

        strSQL = "select "
        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.区分 as tb1_区分"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.N_3 as tb1_N_3"
        strSQL += ",tb1.N_4 as tb1_N_4"
        strSQL += ",tb1.N_5 as tb1_N_5"
        strSQL += ",tb1.N_12 as tb1_N_12"
        strSQL += ",tb1.N_14 as tb1_N_14"
        strSQL += ",tb1.N_15 as tb1_N_15"
        strSQL += ",tb1.N_22 as tb1_N_22"
        strSQL += ",tb1.N_23 as tb1_N_23"
        strSQL += ",tb1.N_25 as tb1_N_25"
        strSQL += ",tb1.N_32 as tb1_N_32"
        strSQL += ",tb1.N_33 as tb1_N_33"
        strSQL += ",tb1.N_34 as tb1_N_34"
        strSQL += ",tb1.N_42 as tb1_N_42"
        strSQL += ",tb1.N_43 as tb1_N_43"
        strSQL += ",tb1.N_44 as tb1_N_44"
        strSQL += ",tb1.N_45 as tb1_N_45"
        strSQL += ",tb1.N_52 as tb1_N_52"
        strSQL += ",tb1.N_53 as tb1_N_53"
        strSQL += ",tb1.N_54 as tb1_N_54"
        strSQL += ",tb1.N_55 as tb1_N_55"
        strSQL += ",tb1.N_63 as tb1_N_63"
        strSQL += ",tb1.N_64 as tb1_N_64"
        strSQL += ",tb1.N_65 as tb1_N_65"
        strSQL += ",tb1.N_41A as tb1_N_41A"
        strSQL += ",tb1.N_43A as tb1_N_43A"
        strSQL += ",tb1.N_44A as tb1_N_44A"
        strSQL += ",tb1.N_82 as tb1_N_82"
        strSQL += ",tb1.N_83 as tb1_N_83"
        strSQL += ",tb1.N_85 as tb1_N_85"
        strSQL += ",tb1.N_13 as tb1_N_13"
        strSQL += ",tb1.N_24 as tb1_N_24"
        strSQL += ",tb1.N_35 as tb1_N_35"
        strSQL += ",tb1.N_62 as tb1_N_62"
        strSQL += ",tb1.N_42A as tb1_N_42A"
        strSQL += ",tb1.N_84 as tb1_N_84"
        strSQL += ",tb1.N_2 as tb1_N_2"
        strSQL += ",tb1.N_102 as tb1_N_102"
        strSQL += ",tb1.N_103 as tb1_N_103"
        strSQL += ",tb1.N_104 as tb1_N_104"
        strSQL += ",tb1.N_105 as tb1_N_105"
        strSQL += ",tb1.N_111 as tb1_N_111"
        strSQL += ",tb1.N_112 as tb1_N_112"
        strSQL += ",tb1.N_113 as tb1_N_113"
        strSQL += ",tb1.N_114 as tb1_N_114"
        strSQL += ",tb1.N_115 as tb1_N_115"
        strSQL += ",tb1.N_901 as tb1_N_901"
        strSQL += ",tb1.N_902 as tb1_N_902"
        strSQL += ",tb1.N_903 as tb1_N_903"
        strSQL += ",tb1.N_45A as tb1_N_45A"
        strSQL += ",tb1.N_46A as tb1_N_46A"
        strSQL += ",tb1.N_47A as tb1_N_47A"
        strSQL += ",tb1.N_48A as tb1_N_48A"
        strSQL += ",tb1.N_61A as tb1_N_61A"
        strSQL += ",tb1.N_62A as tb1_N_62A"
        strSQL += ",tb1.N_63A as tb1_N_63A"
        strSQL += ",tb1.N_64A as tb1_N_64A"
        strSQL += ",tb1.N_91A as tb1_N_91A"
        strSQL += ",tb1.N_92A as tb1_N_92A"
        strSQL += ",tb1.N_93A as tb1_N_93A"
        strSQL += ",tb1.N_94A as tb1_N_94A"
        strSQL += ",tb1.UPDCHK as tb1_UPDCHK"
        strSQL += " from 別表N年 as tb1"
        ' The same four-part key is used by the update and by the cancel-time delete; gﾈﾝﾄﾞ is
        ' quoted as text while the numbers and the section are unquoted.
        strSQL += "  where  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " = tb1.TCD and  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " = tb1.HCD and " _
                  & "  '" & gﾈﾝﾄﾞ & "' = tb1.NENDO  and  tb1.区分 =  " & gikbn1
        strSQL += ";"
        Return strSQL
    End Function

    ''' <summary>
    ''' Copies one reader row into the boxes and records its UPDCHK stamp; the caller must already
    ''' have called Read on the reader.
    ''' </summary>
    Private Function Gamen_Set(ByVal Rd As OdbcDataReader) As Boolean

        '取得したデータを画面にセット
        N_2.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_2")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_2")), "0"))        'N_2
        ' This and each following amount line use group separators and no decimals, rounding any
        ' fraction: 1234567 shows as "1,234,567", 1234.5 as "1,235", and NULL as "0", which
        ' Gamen_Check later parses back to a number.
        N_3.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_3")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_3")), "0"))        'N_3
        N_4.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_4")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_4")), "0"))        'N_4
        N_5.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_5")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_5")), "0"))        'N_5
        N_12.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_12")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_12")), "0"))        'N_12
        N_13.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_13")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_13")), "0"))        'N_13
        N_14.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_14")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_14")), "0"))        'N_14
        N_15.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_15")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_15")), "0"))        'N_15
        N_22.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_22")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_22")), "0"))        'N_22
        N_23.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_23")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_23")), "0"))        'N_23
        N_24.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_24")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_24")), "0"))        'N_24
        N_25.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_25")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_25")), "0"))        'N_25
        N_32.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_32")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_32")), "0"))        'N_32
        N_33.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_33")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_33")), "0"))        'N_33
        N_34.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_34")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_34")), "0"))        'N_34
        N_35.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_35")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_35")), "0"))        'N_35
        N_42.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_42")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_42")), "0"))        'N_42
        N_43.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_43")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_43")), "0"))        'N_43
        N_44.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_44")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_44")), "0"))        'N_44
        N_45.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_45")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_45")), "0"))        'N_45
        N_61A.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_61A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_61A")), "0"))        'N_61A
        N_62A.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_62A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_62A")), "0"))        'N_62A
        N_63A.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_63A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_63A")), "0"))        'N_63A
        N_64A.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_64A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_64A")), "0"))        'N_64A
        N_102.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_102")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_102")), "0"))        'N_102
        N_103.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_103")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_103")), "0"))        'N_103
        N_104.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_104")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_104")), "0"))        'N_104
        N_105.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_105")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_105")), "0"))        'N_105
        N_52.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_52")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_52")), "0"))        'N_52
        N_53.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_53")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_53")), "0"))        'N_53
        N_54.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_54")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_54")), "0"))        'N_54
        N_55.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_55")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_55")), "0"))        'N_55
        N_62.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_62")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_62")), "0"))        'N_62
        N_63.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_63")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_63")), "0"))        'N_63
        N_64.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_64")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_64")), "0"))        'N_64
        N_65.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_65")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_65")), "0"))        'N_65
        N_41A.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_41A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_41A")), "0"))        'N_41A
        N_42A.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_42A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_42A")), "0"))        'N_42A
        N_43A.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_43A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_43A")), "0"))        'N_43A
        N_44A.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_44A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_44A")), "0"))        'N_44A
        N_45A.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_45A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_45A")), "0"))        'N_45A
        N_46A.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_46A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_46A")), "0"))        'N_46A
        N_47A.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_47A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_47A")), "0"))        'N_47A
        N_48A.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_48A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_48A")), "0"))        'N_48A
        N_82.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_82")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_82")), "0"))        'N_82
        N_83.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_83")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_83")), "0"))        'N_83
        N_84.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_84")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_84")), "0"))        'N_84
        N_85.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_85")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_85")), "0"))        'N_85
        N_91A.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_91A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_91A")), "0"))        'N_91A
        N_92A.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_92A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_92A")), "0"))        'N_92A
        N_93A.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_93A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_93A")), "0"))        'N_93A
        N_94A.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_94A")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_94A")), "0"))        'N_94A
        N_111.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_111")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_111")), "0"))        'N_111
        N_112.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_112")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_112")), "0"))        'N_112
        N_113.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_113")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_113")), "0"))        'N_113
        N_114.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_114")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_114")), "0"))        'N_114
        N_115.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_115")), String.Format("{0:###,###,###,##0}", Rd("tb1_N_115")), "0"))        'N_115
        ' The three text fields are copied as stored, with NULL shown as an empty box rather than
        ' "0".
        N_901.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_901")), Rd("tb1_N_901"), ""))                  'N_901
        N_902.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_902")), Rd("tb1_N_902"), ""))                  'N_902
        N_903.Text = CStr(IIf(Not IsDBNull(Rd("tb1_N_903")), Rd("tb1_N_903"), ""))                  'N_903

        ' This refreshes the names. The insurer name is looked up by TCD and HCD together, as in
        ' Page_Load.
        TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD=" & TCD.Text, "")
        HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD=" & TCD.Text & " And HCD=" & HCD.Text, "")

        ' Clearing slot 0 drops any stamp left from a failed update, and slot 1 takes the row's
        ' current UPDCHK; a NULL UPDCHK makes CStr throw, which the calling Data_Set reports or
        ' rethrows.
        gupdchk(0) = ""
        gupdchk(1) = CStr(Rd("tb1_UPDCHK"))
        Session("UpdChk") = gupdchk

        Return True
    End Function

    ''' <summary>
    ''' Normalises every editable amount in place, recomputes the four totals and returns False if
    ''' any amount was not a number. Each block follows one pattern: convert full-width characters
    ''' to half-width, test, then either reset to "0" and remember the box, or rewrite the value in
    ''' grouped form. Only the first failing box is kept in objErr, so focus goes to the earliest
    ''' bad field in this code's order, not screen order.
    ''' </summary>
    Private Function Gamen_Check() As Boolean
        Dim blnChk As Boolean = False
        Dim objErr As Web.UI.WebControls.TextBox = Nothing     '入力チェックのエラーコントロール

        ' StrConv with Narrow turns full-width input such as "１，２３４" into "1,234", which parses to
        ' 1234 and is shown as "1,234"; "1234.6" becomes "1,235" because the format keeps no
        ' decimals.
        N_2.Text = StrConv(N_2.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_2.Text) = False Then
            ' An invalid entry is replaced by "0" even though the check fails, which lets the
            ' totals below parse every box without error.
            N_2.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_2
            End If
        Else
            N_2.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_2.Text))
        End If
        N_3.Text = StrConv(N_3.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_3.Text) = False Then
            N_3.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_3
            End If
        Else
            N_3.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_3.Text))
        End If
        N_4.Text = StrConv(N_4.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_4.Text) = False Then
            N_4.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_4
            End If
        Else
            N_4.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_4.Text))
        End If
        N_5.Text = StrConv(N_5.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_5.Text) = False Then
            N_5.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_5
            End If
        Else
            N_5.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_5.Text))
        End If
        N_12.Text = StrConv(N_12.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_12.Text) = False Then
            N_12.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_12
            End If
        Else
            N_12.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_12.Text))
        End If
        N_13.Text = StrConv(N_13.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_13.Text) = False Then
            N_13.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_13
            End If
        Else
            N_13.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_13.Text))
        End If
        N_14.Text = StrConv(N_14.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_14.Text) = False Then
            N_14.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_14
            End If
        Else
            N_14.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_14.Text))
        End If
        N_15.Text = StrConv(N_15.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_15.Text) = False Then
            N_15.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_15
            End If
        Else
            N_15.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_15.Text))
        End If
        N_22.Text = StrConv(N_22.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_22.Text) = False Then
            N_22.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_22
            End If
        Else
            N_22.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_22.Text))
        End If
        N_23.Text = StrConv(N_23.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_23.Text) = False Then
            N_23.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_23
            End If
        Else
            N_23.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_23.Text))
        End If
        N_24.Text = StrConv(N_24.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_24.Text) = False Then
            N_24.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_24
            End If
        Else
            N_24.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_24.Text))
        End If
        N_25.Text = StrConv(N_25.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_25.Text) = False Then
            N_25.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_25
            End If
        Else
            N_25.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_25.Text))
        End If
        N_32.Text = StrConv(N_32.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_32.Text) = False Then
            N_32.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_32
            End If
        Else
            N_32.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_32.Text))
        End If
        N_33.Text = StrConv(N_33.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_33.Text) = False Then
            N_33.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_33
            End If
        Else
            N_33.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_33.Text))
        End If
        N_34.Text = StrConv(N_34.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_34.Text) = False Then
            N_34.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_34
            End If
        Else
            N_34.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_34.Text))
        End If
        N_35.Text = StrConv(N_35.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_35.Text) = False Then
            N_35.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_35
            End If
        Else
            N_35.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_35.Text))
        End If
        N_42.Text = StrConv(N_42.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_42.Text) = False Then
            N_42.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_42
            End If
        Else
            N_42.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_42.Text))
        End If
        N_43.Text = StrConv(N_43.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_43.Text) = False Then
            N_43.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_43
            End If
        Else
            N_43.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_43.Text))
        End If
        N_44.Text = StrConv(N_44.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_44.Text) = False Then
            N_44.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_44
            End If
        Else
            N_44.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_44.Text))
        End If
        N_45.Text = StrConv(N_45.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_45.Text) = False Then
            N_45.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_45
            End If
        Else
            N_45.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_45.Text))
        End If
        N_61A.Text = StrConv(N_61A.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_61A.Text) = False Then
            N_61A.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_61A
            End If
        Else
            N_61A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_61A.Text))
        End If
        N_62A.Text = StrConv(N_62A.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_62A.Text) = False Then
            N_62A.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_62A
            End If
        Else
            N_62A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_62A.Text))
        End If
        N_63A.Text = StrConv(N_63A.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_63A.Text) = False Then
            N_63A.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_63A
            End If
        Else
            N_63A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_63A.Text))
        End If
        N_64A.Text = StrConv(N_64A.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_64A.Text) = False Then
            N_64A.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_64A
            End If
        Else
            N_64A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_64A.Text))
        End If
        N_102.Text = StrConv(N_102.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_102.Text) = False Then
            N_102.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_102
            End If
        Else
            N_102.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_102.Text))
        End If
        N_103.Text = StrConv(N_103.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_103.Text) = False Then
            N_103.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_103
            End If
        Else
            N_103.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_103.Text))
        End If
        N_104.Text = StrConv(N_104.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_104.Text) = False Then
            N_104.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_104
            End If
        Else
            N_104.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_104.Text))
        End If
        N_105.Text = StrConv(N_105.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_105.Text) = False Then
            N_105.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_105
            End If
        Else
            N_105.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_105.Text))
        End If
        N_52.Text = StrConv(N_52.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_52.Text) = False Then
            N_52.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_52
            End If
        Else
            N_52.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_52.Text))
        End If
        N_53.Text = StrConv(N_53.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_53.Text) = False Then
            N_53.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_53
            End If
        Else
            N_53.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_53.Text))
        End If
        N_54.Text = StrConv(N_54.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_54.Text) = False Then
            N_54.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_54
            End If
        Else
            N_54.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_54.Text))
        End If
        N_55.Text = StrConv(N_55.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_55.Text) = False Then
            N_55.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_55
            End If
        Else
            N_55.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_55.Text))
        End If
        N_62.Text = StrConv(N_62.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_62.Text) = False Then
            N_62.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_62
            End If
        Else
            N_62.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_62.Text))
        End If
        N_63.Text = StrConv(N_63.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_63.Text) = False Then
            N_63.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_63
            End If
        Else
            N_63.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_63.Text))
        End If
        N_64.Text = StrConv(N_64.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_64.Text) = False Then
            N_64.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_64
            End If
        Else
            N_64.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_64.Text))
        End If
        N_65.Text = StrConv(N_65.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_65.Text) = False Then
            N_65.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_65
            End If
        Else
            N_65.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_65.Text))
        End If
        N_41A.Text = StrConv(N_41A.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_41A.Text) = False Then
            N_41A.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_41A
            End If
        Else
            N_41A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_41A.Text))
        End If
        N_42A.Text = StrConv(N_42A.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_42A.Text) = False Then
            N_42A.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_42A
            End If
        Else
            N_42A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_42A.Text))
        End If
        N_43A.Text = StrConv(N_43A.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_43A.Text) = False Then
            N_43A.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_43A
            End If
        Else
            N_43A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_43A.Text))
        End If
        N_44A.Text = StrConv(N_44A.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_44A.Text) = False Then
            N_44A.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_44A
            End If
        Else
            N_44A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_44A.Text))
        End If
        N_45A.Text = StrConv(N_45A.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_45A.Text) = False Then
            N_45A.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_45A
            End If
        Else
            N_45A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_45A.Text))
        End If
        N_46A.Text = StrConv(N_46A.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_46A.Text) = False Then
            N_46A.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_46A
            End If
        Else
            N_46A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_46A.Text))
        End If
        N_47A.Text = StrConv(N_47A.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_47A.Text) = False Then
            N_47A.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_47A
            End If
        Else
            N_47A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_47A.Text))
        End If
        N_48A.Text = StrConv(N_48A.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_48A.Text) = False Then
            N_48A.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_48A
            End If
        Else
            N_48A.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_48A.Text))
        End If
        N_82.Text = StrConv(N_82.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_82.Text) = False Then
            N_82.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_82
            End If
        Else
            N_82.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_82.Text))
        End If
        N_83.Text = StrConv(N_83.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_83.Text) = False Then
            N_83.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_83
            End If
        Else
            N_83.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_83.Text))
        End If
        N_84.Text = StrConv(N_84.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_84.Text) = False Then
            N_84.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_84
            End If
        Else
            N_84.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_84.Text))
        End If
        N_85.Text = StrConv(N_85.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_85.Text) = False Then
            N_85.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_85
            End If
        Else
            N_85.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_85.Text))
        End If
        N_111.Text = StrConv(N_111.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_111.Text) = False Then
            N_111.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_111
            End If
        Else
            N_111.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_111.Text))
        End If
        N_112.Text = StrConv(N_112.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_112.Text) = False Then
            N_112.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_112
            End If
        Else
            N_112.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_112.Text))
        End If
        N_113.Text = StrConv(N_113.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_113.Text) = False Then
            N_113.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_113
            End If
        Else
            N_113.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_113.Text))
        End If
        N_114.Text = StrConv(N_114.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_114.Text) = False Then
            N_114.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_114
            End If
        Else
            N_114.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_114.Text))
        End If
        N_115.Text = StrConv(N_115.Text, VbStrConv.Narrow, 0)
        If IsNumeric(N_115.Text) = False Then
            N_115.Text = CStr(0)
            If blnChk = False Then
                blnChk = True
                objErr = N_115
            End If
        Else
            N_115.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(N_115.Text))
        End If

        ' The free-text fields are not checked as numbers; each is passed to cm.StrCut with that
        ' box's MaxLength.
        N_901.Text = cm.StrCut(N_901.Text, N_901.MaxLength)
        N_902.Text = cm.StrCut(N_902.Text, N_902.MaxLength)
        N_903.Text = cm.StrCut(N_903.Text, N_903.MaxLength)

        ' Total of the first amount column over twelve boxes. It runs even when blnChk is set,
        ' because failed boxes already read "0". With N_2 = "1,000", N_12 = "2,500" and the other
        ' ten at "0", it shows "3,500".
        N_91A.Text = String.Format("{0:###,###,###,##0}", decimal.parse(N_2.Text) _
            + Decimal.Parse(N_12.Text) _
            + decimal.parse(N_22.Text) _
            + decimal.parse(N_32.Text) _
            + decimal.parse(N_42.Text) _
            + decimal.parse(N_61A.Text) _
            + decimal.parse(N_102.Text) _
            + decimal.parse(N_52.Text) _
            + decimal.parse(N_62.Text) _
            + decimal.parse(N_41A.Text) _
            + decimal.parse(N_45A.Text) _
            + decimal.parse(N_82.Text))
        ' Second column total, over the boxes that sit one place to the right of those in N_91A,
        ' from N_3 through N_83.
        N_92A.Text = String.Format("{0:###,###,###,##0}", decimal.parse(N_3.Text) _
            + Decimal.Parse(N_13.Text) _
            + decimal.parse(N_23.Text) _
            + decimal.parse(N_33.Text) _
            + decimal.parse(N_43.Text) _
            + decimal.parse(N_62A.Text) _
            + decimal.parse(N_103.Text) _
            + decimal.parse(N_53.Text) _
            + decimal.parse(N_63.Text) _
            + decimal.parse(N_42A.Text) _
            + decimal.parse(N_46A.Text) _
            + decimal.parse(N_83.Text))
        ' Third column total, from N_4 through N_84.
        N_93A.Text = String.Format("{0:###,###,###,##0}", decimal.parse(N_4.Text) _
            + Decimal.Parse(N_14.Text) _
            + decimal.parse(N_24.Text) _
            + decimal.parse(N_34.Text) _
            + decimal.parse(N_44.Text) _
            + decimal.parse(N_63A.Text) _
            + decimal.parse(N_104.Text) _
            + decimal.parse(N_54.Text) _
            + decimal.parse(N_64.Text) _
            + decimal.parse(N_43A.Text) _
            + decimal.parse(N_47A.Text) _
            + decimal.parse(N_84.Text))
        ' Fourth column total, from N_5 through N_85.
        N_94A.Text = String.Format("{0:###,###,###,##0}", decimal.parse(N_5.Text) _
            + Decimal.Parse(N_15.Text) _
            + decimal.parse(N_25.Text) _
            + decimal.parse(N_35.Text) _
            + decimal.parse(N_45.Text) _
            + decimal.parse(N_64A.Text) _
            + decimal.parse(N_105.Text) _
            + decimal.parse(N_55.Text) _
            + decimal.parse(N_65.Text) _
            + decimal.parse(N_44A.Text) _
            + decimal.parse(N_48A.Text) _
            + decimal.parse(N_85.Text))

        ' The boxes have already been rewritten, so after the alert the user sees each bad entry
        ' replaced by "0" with focus on the first one, and nothing is saved.
        If blnChk = True Then
            JMsgBox("データチェック", "入力内容を確認して下さい。")
            objErr.Focus()
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Builds the update from the screen, so Gamen_Check must run first: every numeric box goes
    ''' through Decimal.Parse and would throw on text that was not normalised. Decimal.ToString
    ''' writes the value without group separators, so "1,234" is sent as 1234.
    ''' </summary>
    Private Function Sql_Update_Set_01() As String
        Dim strSQL As String = "UPDATE 別表N年 SET "

        strSQL += " N_2 =  " & decimal.parse(N_2.Text).ToString        'N_2
        strSQL += ",N_3 =  " & decimal.parse(N_3.Text).ToString        'N_3
        strSQL += ",N_4 =  " & decimal.parse(N_4.Text).ToString        'N_4
        strSQL += ",N_5 =  " & decimal.parse(N_5.Text).ToString        'N_5
        strSQL += ",N_12 =  " & decimal.parse(N_12.Text).ToString        'N_12
        strSQL += ",N_13 =  " & decimal.parse(N_13.Text).ToString        'N_13
        strSQL += ",N_14 =  " & decimal.parse(N_14.Text).ToString        'N_14
        strSQL += ",N_15 =  " & decimal.parse(N_15.Text).ToString        'N_15
        strSQL += ",N_22 =  " & decimal.parse(N_22.Text).ToString        'N_22
        strSQL += ",N_23 =  " & decimal.parse(N_23.Text).ToString        'N_23
        strSQL += ",N_24 =  " & decimal.parse(N_24.Text).ToString        'N_24
        strSQL += ",N_25 =  " & decimal.parse(N_25.Text).ToString        'N_25
        strSQL += ",N_32 =  " & decimal.parse(N_32.Text).ToString        'N_32
        strSQL += ",N_33 =  " & decimal.parse(N_33.Text).ToString        'N_33
        strSQL += ",N_34 =  " & decimal.parse(N_34.Text).ToString        'N_34
        strSQL += ",N_35 =  " & decimal.parse(N_35.Text).ToString        'N_35
        strSQL += ",N_42 =  " & decimal.parse(N_42.Text).ToString        'N_42
        strSQL += ",N_43 =  " & decimal.parse(N_43.Text).ToString        'N_43
        strSQL += ",N_44 =  " & decimal.parse(N_44.Text).ToString        'N_44
        strSQL += ",N_45 =  " & decimal.parse(N_45.Text).ToString        'N_45
        strSQL += ",N_61A =  " & decimal.parse(N_61A.Text).ToString        'N_61A
        strSQL += ",N_62A =  " & decimal.parse(N_62A.Text).ToString        'N_62A
        strSQL += ",N_63A =  " & decimal.parse(N_63A.Text).ToString        'N_63A
        strSQL += ",N_64A =  " & decimal.parse(N_64A.Text).ToString        'N_64A
        strSQL += ",N_102 =  " & decimal.parse(N_102.Text).ToString        'N_102
        strSQL += ",N_103 =  " & decimal.parse(N_103.Text).ToString        'N_103
        strSQL += ",N_104 =  " & decimal.parse(N_104.Text).ToString        'N_104
        strSQL += ",N_105 =  " & decimal.parse(N_105.Text).ToString        'N_105
        strSQL += ",N_52 =  " & decimal.parse(N_52.Text).ToString        'N_52
        strSQL += ",N_53 =  " & decimal.parse(N_53.Text).ToString        'N_53
        strSQL += ",N_54 =  " & decimal.parse(N_54.Text).ToString        'N_54
        strSQL += ",N_55 =  " & decimal.parse(N_55.Text).ToString        'N_55
        strSQL += ",N_62 =  " & decimal.parse(N_62.Text).ToString        'N_62
        strSQL += ",N_63 =  " & decimal.parse(N_63.Text).ToString        'N_63
        strSQL += ",N_64 =  " & decimal.parse(N_64.Text).ToString        'N_64
        strSQL += ",N_65 =  " & decimal.parse(N_65.Text).ToString        'N_65
        strSQL += ",N_41A =  " & decimal.parse(N_41A.Text).ToString        'N_41A
        strSQL += ",N_42A =  " & decimal.parse(N_42A.Text).ToString        'N_42A
        strSQL += ",N_43A =  " & decimal.parse(N_43A.Text).ToString        'N_43A
        strSQL += ",N_44A =  " & decimal.parse(N_44A.Text).ToString        'N_44A
        strSQL += ",N_45A =  " & decimal.parse(N_45A.Text).ToString        'N_45A
        strSQL += ",N_46A =  " & decimal.parse(N_46A.Text).ToString        'N_46A
        strSQL += ",N_47A =  " & decimal.parse(N_47A.Text).ToString        'N_47A
        strSQL += ",N_48A =  " & decimal.parse(N_48A.Text).ToString        'N_48A
        strSQL += ",N_82 =  " & decimal.parse(N_82.Text).ToString        'N_82
        strSQL += ",N_83 =  " & decimal.parse(N_83.Text).ToString        'N_83
        strSQL += ",N_84 =  " & decimal.parse(N_84.Text).ToString        'N_84
        strSQL += ",N_85 =  " & decimal.parse(N_85.Text).ToString        'N_85
        ' The totals are stored along with their parts, using the values Gamen_Check just
        ' recomputed.
        strSQL += ",N_91A =  " & decimal.parse(N_91A.Text).ToString        'N_91A
        strSQL += ",N_92A =  " & decimal.parse(N_92A.Text).ToString        'N_92A
        strSQL += ",N_93A =  " & decimal.parse(N_93A.Text).ToString        'N_93A
        strSQL += ",N_94A =  " & decimal.parse(N_94A.Text).ToString        'N_94A
        strSQL += ",N_111 =  " & decimal.parse(N_111.Text).ToString        'N_111
        strSQL += ",N_112 =  " & decimal.parse(N_112.Text).ToString        'N_112
        strSQL += ",N_113 =  " & decimal.parse(N_113.Text).ToString        'N_113
        strSQL += ",N_114 =  " & decimal.parse(N_114.Text).ToString        'N_114
        strSQL += ",N_115 =  " & decimal.parse(N_115.Text).ToString        'N_115
        ' Text values go through cm.SanitizeSQL and are wrapped in single quotes.
        strSQL += ",N_901 = '" & cm.SanitizeSQL(N_901.Text) & "'"        'N_901
        strSQL += ",N_902 = '" & cm.SanitizeSQL(N_902.Text) & "'"        'N_902
        strSQL += ",N_903 = '" & cm.SanitizeSQL(N_903.Text) & "'"        'N_903
        ' Data_Update sets gupdchk(0) just before calling this, so the new stamp is written here
        ' while the old stamp in slot 1 is required by the WHERE clause.
        strSQL += ",UPDCHK = '" & gupdchk(0) & "'"
        strSQL += "  where  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " = TCD and  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " = HCD and   '" & gﾈﾝﾄﾞ & "' = NENDO  and  区分 =  " & gikbn1
        ' If another session has written the row since it was read, UPDCHK no longer matches and
        ' no row is updated, which Data_Update reports as a concurrent change.
        strSQL += " AND UPDCHK = '" & gupdchk(1) & "';"

        Return strSQL
    End Function

    ''' <summary>
    ''' Register button: validates, updates and rereads in one transaction, then marks the visit as
    ''' registered by clearing the back button's confirm script.
    ''' </summary>
    Protected Sub 登録ボタン_Click(sender As Object, e As EventArgs) Handles 登録ボタン.Click
        Dim db_private As New OdbcDbIf
        ' Nine slots, matching gupdchk, so the whole stamp array can be put back if anything in
        ' the transaction fails.
        Dim updchk_tmp(8) As String
        Dim MethodName As String = MethodBase.GetCurrentMethod.Name

        If Gamen_Check() = True Then        '入力チェック

            ' The copy is taken after Gamen_Check but before Data_Update changes slots 0 and 1 and
            ' the session entry.
            Array.Copy(gupdchk, updchk_tmp, 9)        'チェック用に更新前のタイムスタンプを入れておく

            Try
                db_private.Connect("kokuho")
                ' The update and the reread share this connection and transaction.
                db_private.BeginTransaction()
                Data_Update(db_private)                'データの更新
                ' Rereading inside the transaction shows the saved values and, through Gamen_Set,
                ' moves the new UPDCHK stamp into slot 1, so a later registration from this screen
                ' matches.
                Data_Set(db_private)      '再表示
                ' Commit comes after the reread, so an error in either step rolls both back.
                db_private.CommitTransaction()
                戻るボタン.OnClientClick = ""        '更新時に戻るボタンチェック関数の呼び出しを無効にする
                ' The empty OnClientClick set just above persists in view state and is what
                ' 戻るボタン_Click checks to tell a registered visit from an abandoned one.
                JMsgBox("データ登録", "入力したデータを登録しました。")
                戻るボタン.Focus()
            Catch ex As Exception
                ' Restoring the stamps from before the update and clearing slot 0 returns the
                ' session to its state before the click, so a retry still compares against the
                ' stamp the row had when it was read.
                Array.Copy(updchk_tmp, gupdchk, 9)              'データ更新時のエラー発生時は直前の更新用タイムスタンプに戻す
                gupdchk(0) = String.Empty
                Session("UpdChk") = gupdchk
                db_private.RollbackTransaction()
                ' The full exception message is logged with the page and method names before the
                ' alert, whose text loses its quotes and line breaks in JMsgBox.
                Dim clientIP As String = System.Web.HttpContext.Current.Request.UserHostAddress        'IPアドレス
                Dim clientBr As String = Request.Browser.Browser + Request.Browser.Version        'ブラウザ名,バージョン
                cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, clientIP, clientBr, guserid, "別N画面年22", MethodName, ex.Source, ex.Message))
                JMsgBox(MethodName, ex.Message)
            Finally
                db_private.Disconnect()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Back button. When the confirm script is still set, the user has already accepted the dialog,
    ''' since cancelling it stops the postback; the branch below therefore separates a registered
    ''' visit from one left without saving.
    ''' </summary>
    Protected Sub 戻るボタン_Click(sender As Object, e As EventArgs) Handles 戻るボタン.Click
        Dim pw As String = "入力処理"
        Dim div As Integer = 0
        Dim fname As String = ""

        pw += "　別表Ｎ表"
        fname = "FLG02"

        ' Maps the section number to a label for the log text and to the DIV value used in the
        ' 東単有無表 lookup: 0 gives 30, 3 gives 33 and 5 gives 35. Any other section leaves div at 0
        ' and the label without a suffix.
        Select Case gikbn1
            Case 0
                pw += "（全体）"
                div = 30
            Case 1
                pw += "（一般分）"
                div = 31
            Case 2
                pw += "（70一般）"
                div = 32
            Case 3
                pw += "（70現役）"
                div = 33
            Case 4
                pw += "（未就学）"
                div = 34
            Case 5
                pw += "（前高齢）"
                div = 35
        End Select

        If 戻るボタン.OnClientClick = "" Then
            Dim tanc As New TanClass
            ' Only section 4 passes 1 as the last argument; every other section passes 0.
            tanc.TNS画(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝﾄﾞ, If(gikbn1 = 4, 1, 0))     '最大使用年月日を年度の年月日に更新する
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝﾄﾞ, HNM.Text, "地単年報", pw, "")
        Else
            Dim db_private As New OdbcDbIf
            ' Deletes only this section's row for the same year, prefecture and insurer; the
            ' statement is built here but runs only when the check below returns 0.
            Dim strSQL1 As String = "Delete From 別表N年 Where NENDO ='" & gﾈﾝﾄﾞ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And 区分 = " & gikbn1 & ";"

            ' cm.Refer2 reads column FLG02 of 東単有無表 for the year, prefecture, insurer and the DIV
            ' derived above. Only a result of 0 lets the delete run, and the cancel is logged in
            ' both cases.
            If cm.Refer2("東単有無表", fname, "NENDO ='" & gﾈﾝﾄﾞ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & div, "") = 0 Then
                Try
                    ' The single delete runs without a transaction; Disconnect and Dispose run in
                    ' Finally even if it fails, and the failure then leaves the click handler.
                    db_private.Connect("kokuho")
                    db_private.ExecuteSql5(strSQL1, -1)
                Finally
                    db_private.Disconnect()
                    db_private.Dispose()
                End Try
            End If
            ' The cancel log passes gﾈﾝｹﾞﾂ as its third argument where the registered path passes
            ' gﾈﾝﾄﾞ, and adds （キャンセル） to the label.
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単年報", pw & "（キャンセル）", "")

        End If
        'メニュー画面に戻る
        If gmenu = "" Then
            ' An empty gmenu means the session parameters named no return page, so the default
            ' menu is used.
            Response.Redirect("TNMENU.aspx")
        Else
            Response.Redirect(gmenu)
        End If
    End Sub

    ''' <summary>
    ''' Opens a new browser window through a startup script; the random number makes the script key
    ''' differ between calls in one request, so a second call is not dropped as a duplicate.
    ''' </summary>
    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")
        Dim r As New Random
        ' Random.Next(99999) yields 0 to 99998, formatted to five digits such as "00042".
        Dim rKey As Integer = r.Next(99999)
        ClientScript.RegisterStartupScript(Me.GetType(), "Key" & rKey.ToString("00000"),
            "<script type='text/javascript'>window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>")
    End Sub
    ''' <summary>
    ''' Shows an alert by registering a script block under the fixed key "Mess1". A second call in
    ''' the same request with that key is ignored, so only the first message of a request is shown.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        ' Removing line breaks and both quote characters keeps pMsg2 inside the single-quoted
        ' script string; pMsg1 is inserted unchanged, and every call here passes a fixed title or
        ' a method name for it.
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        ClientScript.RegisterClientScriptBlock(Me.GetType(), "Mess1",
            "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>")
    End Sub
    ''' <summary>
    ''' Locks cells by section. Sections 2 to 5 lock N_2 to N_5 and N_41A to N_48A, and sections 2,
    ''' 3 and 5, but not 4, also lock N_52 to N_55 and N_62 to N_65. Sections 0 and 1 leave all of
    ''' them editable. Locked cells still count in the totals with whatever value was loaded.
    ''' </summary>
    Private Sub ReadOnlySet()
        If gikbn1 = 2 Or gikbn1 = 3 Or gikbn1 = 4 Or gikbn1 = 5 Then
            ' Each locked box gets the same tint, which sets it apart from the editable boxes.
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
        ' Section 4 is left out here, so those eight cells stay editable for it while the cells
        ' locked in the block above stay locked.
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

End Class
End Namespace
