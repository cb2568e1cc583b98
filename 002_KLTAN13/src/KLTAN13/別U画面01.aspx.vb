' Shows one 別表U row as formatted text boxes and saves the user's edits back to it. The row is
' picked by the month, the two codes and the division held in the session's
' ClsCommon.Param_Struct. On every request Page_Load copies those session values into fields. On
' the first request only, it prepares the boxes and calls Data_Set, which runs Sql_Select_Set and
' hands the row to Gamen_Set. Saving runs 登録ボタン_Click → Gamen_Check → Data_Update (using
' Sql_Update_Set_01) → ClsKousing.別U更新01 → Data_Set(db) on one connection inside one transaction,
' guarded by the UPDCHK value kept in Session("UpdChk"). 戻るボタン_Click either logs a finished entry
' or, when nothing was saved, may delete the row before redirecting to a menu.
Option Explicit On

Imports System.Data
Imports System.Data.Odbc

Namespace KLTAN13
''' <summary>
''' A new page instance serves each request, so the g fields below start empty on every postback.
''' Anything that must survive between requests is kept in Session or in control view state instead.
''' </summary>
Public Class 別U画面01
    Inherits System.Web.UI.Page

    ' Used by Gamen_Check in place of the runtime IsNumeric. It accepts exactly the text that
    ' Decimal.Parse reads with the current culture, so every field that passes can be formatted.
    Private Shared Function IsNumeric(ByVal value As String) As Boolean
        ' Decimal.TryParse with no style argument uses NumberStyles.Number. So "1,234", "12.5",
        ' "-3", "3-" and padded text pass, while an empty string, "1e3" and currency symbols fail.
        Dim d As Decimal
        Return Decimal.TryParse(value, d)
    End Function

    ''' <summary>
    ''' Copied from the session parameter on every request and written into the error log lines and
    ''' the cm.Log_Put entries.
    ''' </summary>
    Dim guserid As String
    ''' <summary>
    ''' gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ and gdiv together form the row key used by the SELECT
    ''' and the UPDATE. gﾈﾝﾄﾞ feeds the labels, gchkkey, the ClsKousing call and the log entries.
    ''' </summary>
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    Dim gﾈﾝｹﾞﾂ As Date
    Dim gﾈﾝﾄﾞ As Date
    Dim gdiv As Integer
    ''' <summary>
    ''' Redirect target for 戻るボタン_Click. An empty value falls back to TGMENU.aspx.
    ''' </summary>
    Dim gmenu As String
    ''' <summary>
    ''' gikbn1 picks the label suffix and the lookup DIV in 戻るボタン_Click, and it is also the 区分 value
    ''' in that method's DELETE.
    ''' </summary>
    Dim gikbn1 As Integer
    Dim gikbn2 As Integer
    Dim gikbn3 As Integer
    Dim gskbn1 As String
    Dim gskbn2 As String
    Dim gskbn3 As String
    ''' <summary>
    ''' Built in Page_Load from the key values as fixed-width digits.
    ''' </summary>
    Dim gchkkey As String
    ''' <summary>
    ''' Holds nine slots that travel together through Session("UpdChk"). Slot 0 is the new UPDCHK
    ''' stamp to write, and slot 1 is the stamp the row is expected to hold now. 登録ボタン_Click copies
    ''' all nine slots as one snapshot.
    ''' </summary>
    Dim gupdchk() As String = {"", "", "", "", "", "", "", "", ""}
    ''' <summary>
    ''' Shared helper used for lookups, era formatting, text trimming, quoting and logging.
    ''' </summary>
    Dim cm As New ClsCommon
    ''' <summary>
    ''' Replaced by the session copy in Page_Load; the New value only stands until then.
    ''' </summary>
    Dim pm As New ClsCommon.Param_Struct

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Response.Redirect with one argument ends the response, so nothing below runs when the
        ' session has no parameter.
        If Session("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If

        ' Runs on every request, postbacks included, because the fields do not keep their values
        ' between requests.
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

        ' Concatenates a 4-digit year, a 6-digit year-month, a 2-digit code, a 3-digit code and a
        ' 2-digit division, always 17 characters. For example, codes 7 and 12 with division 0 give
        ' "07", "012" and "00" as the last seven digits.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        ' Restores the stamps stored by Gamen_Set or Data_Update on an earlier request. Without
        ' this, a postback would compare against the empty initial array.
        If Not Session("UpdChk") Is Nothing Then
            gupdchk = CType(Session("UpdChk"), String())
        End If


        ' Runs only on the first request. Later postbacks keep box contents through view state, so
        ' the user's edits are not overwritten by a reload.
        If Not IsPostBack Then
            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"
            ﾈﾝﾄﾞ.Visible = False
            ﾈﾝｹﾞﾂ.Visible = False
            U_900.Visible = False

            ' U_91 to U_95 are read-only, and Gamen_Check skips them. Sql_Update_Set_01 still
            ' parses and writes their text, so they must hold the numbers Gamen_Set put there.
            U_91.ReadOnly = True
            U_92.ReadOnly = True
            U_93.ReadOnly = True
            U_94.ReadOnly = True
            U_95.ReadOnly = True

            'Format指定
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
            U_81.Attributes.Add("onfocus", "this.select();")
            U_82.Attributes.Add("onfocus", "this.select();")
            U_83.Attributes.Add("onfocus", "this.select();")
            U_84.Attributes.Add("onfocus", "this.select();")
            U_85.Attributes.Add("onfocus", "this.select();")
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

            ' Formats the code as two digits (7 becomes "07"), and that text goes unquoted into
            ' the Refer condition, so the master's TCD is compared as a number.
            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            ' The name lookup needs both codes, and HCD is padded to three digits the same way (12
            ' becomes "012").
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text & " And HCD = " & HCD.Text, "")

            ' The Boolean result is ignored because a failure has already been reported through
            ' JMsgBox.
            Data_Set()

            'Textにフォーカス制御文字列
            For Each con As Object In Me.Page.Controls
                ' Scans only the direct children of each top-level page control and matches the
                ' exact type name, so TextBox subclasses are skipped. Visible and ReadOnly are
                ' read late-bound through Object.
                For Each cix As Object In con.Controls
                    If cix.GetType().ToString = "System.Web.UI.WebControls.TextBox" Then
                        If cix.Visible = True And cix.ReadOnly = False Then
                            cix.Focus()
                            ' Leaves the inner loop after the first editable box in this
                            ' container, so Focus is called at most once per top-level control.
                            GoTo nextCtl
                        End If
                    End If
                Next cix
nextCtl:
            Next con
        End If

    End Sub
    ''' <summary>
    ''' Opens its own connection for the first display and reports errors as an alert instead of
    ''' throwing. 登録ボタン_Click uses the overload below, which runs inside the save's transaction.
    ''' </summary>
    Private Function Data_Set() As Boolean
        Dim Rd As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim db As New OdbcDbIf
        Dim ret As Boolean = False

        strSQL = Sql_Select_Set()

        Try
            db.Connect("kokuho")
            Rd = db.ExecuteSql2(strSQL, -1)
            ' Only the first row is read. When none matches, the boxes keep their markup values,
            ' gupdchk is left as restored from the session, and the method still returns True.
            If Rd.HasRows() Then
                Rd.Read()
                Gamen_Set(Rd)
            End If
            ret = True
        Catch autoEx As Exception
            ' Any failure in connecting, querying or in Gamen_Set ends here, so the result stays
            ' False.
            JMsgBox("Data_Set", autoEx.Message)
        Finally
            ' Runs whether or not the query succeeded. The Nothing check covers a failure before
            ' ExecuteSql2 returned a reader.
            db.Disconnect()
            If Not Rd Is Nothing Then
                Rd.Dispose()
            End If
        End Try

        Return ret

    End Function

    ''' <summary>
    ''' Re-reads the row on the caller's connection so the screen and gupdchk reflect what the
    ''' transaction just wrote. It neither connects nor disconnects; the caller owns db.
    ''' </summary>
    Private Function Data_Set(ByVal db As OdbcDbIf) As Boolean
        Dim Rd As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim ret As Boolean = False
        ' The method name is written into the log line.
        Dim msgHd As String = System.Reflection.MethodBase.GetCurrentMethod.Name

        strSQL = Sql_Select_Set()

        Try
            Rd = db.ExecuteSql2(strSQL, -1)
            If Rd.HasRows() Then
                Rd.Read()
                Gamen_Set(Rd)
            End If

            ret = True
        Catch autoEx As Exception
            Dim sip As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim sbw As String = Request.Browser.Browser & Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, _
                                      New Object() {sip,
                                                    sbw,
                                                    guserid,
                                                    "別U画面01",
                                                    msgHd,
                                                    autoEx.Source,
                                                    autoEx.Message}))
            ' Rethrown so that 登録ボタン_Click rolls back the whole save.
            Throw autoEx
        Finally
            If Rd IsNot Nothing Then
                Rd.Dispose()
            End If
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Writes the edited row with a fresh UPDCHK stamp. It throws when the row no longer carries
    ''' the stamp read at load time, which is how a concurrent save by someone else is detected.
    ''' </summary>
    Private Function Data_Update(ByVal db As OdbcDbIf) As Boolean
        Dim strSQL As String = ""
        Dim ret As Boolean = False
        Dim msgHd As String = System.Reflection.MethodBase.GetCurrentMethod.Name

        Dim wsysdt As Date = Date.Now
        ' The 19-character date-time text is followed by the milliseconds without padding. Keeping
        ' 20 characters leaves only the first millisecond digit: 7 ms adds "7", and 456 ms adds
        ' "4".
        gupdchk(0) = wsysdt.ToString("yyyy/MM/dd HH:mm:ss") & wsysdt.Millisecond
        gupdchk(0) = gupdchk(0).Substring(0, 20)

        Try

            strSQL = Sql_Update_Set_01()
            ' A zero from ExecuteSql5 is taken to mean that no row matched both the key and the
            ' old stamp. The thrown message reaches the user through 登録ボタン_Click.
            If db.ExecuteSql5(strSQL, -1) = 0 Then
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            End If
            '更新チェック用キー項目更新
            gupdchk(1) = gupdchk(0)
            Session("UpdChk") = gupdchk

            ret = True

        Catch autoEx As Exception
            Dim sip As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim sbw As String = Request.Browser.Browser & Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, _
                                      New Object() {sip,
                                                    sbw,
                                                    guserid,
                                                    "別U画面01",
                                                    msgHd,
                                                    autoEx.Source,
                                                    autoEx.Message}))
            Throw autoEx
        End Try

        Return ret
    End Function


    ''' <summary>
    ''' Every column is aliased with a tb1_ prefix, and Gamen_Set reads the columns by those
    ''' aliases. A new column needs both an alias here and a read there.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        Dim strSQL As String = ""

        strSQL = "select "
        strSQL &= " tb1.TUKI as tb1_TUKI"
        strSQL &= ",tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.U_26 as tb1_U_26"
        strSQL &= ",tb1.U_27 as tb1_U_27"
        strSQL &= ",tb1.U_29 as tb1_U_29"
        strSQL &= ",tb1.U_30 as tb1_U_30"
        strSQL &= ",tb1.U_31 as tb1_U_31"
        strSQL &= ",tb1.U_32 as tb1_U_32"
        strSQL &= ",tb1.U_34 as tb1_U_34"
        strSQL &= ",tb1.U_35 as tb1_U_35"
        strSQL &= ",tb1.U_36 as tb1_U_36"
        strSQL &= ",tb1.U_37 as tb1_U_37"
        strSQL &= ",tb1.U_39 as tb1_U_39"
        strSQL &= ",tb1.U_40 as tb1_U_40"
        strSQL &= ",tb1.U_41 as tb1_U_41"
        strSQL &= ",tb1.U_42 as tb1_U_42"
        strSQL &= ",tb1.U_47 as tb1_U_47"
        strSQL &= ",tb1.U_48 as tb1_U_48"
        strSQL &= ",tb1.U_49 as tb1_U_49"
        strSQL &= ",tb1.U_50 as tb1_U_50"
        strSQL &= ",tb1.U_55 as tb1_U_55"
        strSQL &= ",tb1.U_56 as tb1_U_56"
        strSQL &= ",tb1.U_60 as tb1_U_60"
        strSQL &= ",tb1.U_61 as tb1_U_61"
        strSQL &= ",tb1.U_71 as tb1_U_71"
        strSQL &= ",tb1.U_72 as tb1_U_72"
        strSQL &= ",tb1.U_28 as tb1_U_28"
        strSQL &= ",tb1.U_33 as tb1_U_33"
        strSQL &= ",tb1.U_38 as tb1_U_38"
        strSQL &= ",tb1.U_51 as tb1_U_51"
        strSQL &= ",tb1.U_66 as tb1_U_66"
        strSQL &= ",tb1.U_21 as tb1_U_21"
        strSQL &= ",tb1.U_43 as tb1_U_43"
        strSQL &= ",tb1.U_44 as tb1_U_44"
        strSQL &= ",tb1.U_45 as tb1_U_45"
        strSQL &= ",tb1.U_46 as tb1_U_46"
        strSQL &= ",tb1.U_1 as tb1_U_1"
        strSQL &= ",tb1.U_2 as tb1_U_2"
        strSQL &= ",tb1.U_3 as tb1_U_3"
        strSQL &= ",tb1.U_4 as tb1_U_4"
        strSQL &= ",tb1.U_5 as tb1_U_5"
        strSQL &= ",tb1.U_901 as tb1_U_901"
        strSQL &= ",tb1.U_902 as tb1_U_902"
        strSQL &= ",tb1.U_903 as tb1_U_903"
        strSQL &= ",tb1.U_73 as tb1_U_73"
        strSQL &= ",tb1.U_74 as tb1_U_74"
        strSQL &= ",tb1.U_75 as tb1_U_75"
        strSQL &= ",tb1.U_81 as tb1_U_81"
        strSQL &= ",tb1.U_82 as tb1_U_82"
        strSQL &= ",tb1.U_83 as tb1_U_83"
        strSQL &= ",tb1.U_84 as tb1_U_84"
        strSQL &= ",tb1.U_85 as tb1_U_85"
        strSQL &= ",tb1.U_900 as tb1_U_900"
        strSQL &= ",tb1.U_91 as tb1_U_91"
        strSQL &= ",tb1.U_92 as tb1_U_92"
        strSQL &= ",tb1.U_93 as tb1_U_93"
        strSQL &= ",tb1.U_94 as tb1_U_94"
        strSQL &= ",tb1.U_95 as tb1_U_95"
        ' UPDCHK is read so that Gamen_Set can seed gupdchk(1) for the optimistic check.
        strSQL &= ",tb1.UPDCHK as tb1_UPDCHK"

        strSQL &= " from 別表U as tb1"
        ' gﾈﾝｹﾞﾂ is concatenated using Visual Basic's default Date-to-String conversion. The
        ' UPDATE and the DELETE in this class build TUKI the same way, so all three statements
        ' compare against the same text.
        strSQL &= "  where  '" & gﾈﾝｹﾞﾂ & "' = tb1.TUKI " & _
                  " and   " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & " = tb1.TCD " & _
                  " and   " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & "= tb1.HCD" & _
                  " And tb1.DIV = " & gdiv

        strSQL &= ";"

        Sql_Select_Set = strSQL
    End Function
    Private Function Gamen_Set(ByVal Rd As OdbcDataReader) As Boolean

        ' Derived from the month two months before gﾈﾝｹﾞﾂ, not from the stored column, by taking
        ' characters 5 and 6 of the default date text. A month of 6 gives "04", and a month of 1
        ' gives "11" of the year before.
        U_900.Text = DateAdd("M", -2, gﾈﾝｹﾞﾂ).ToString().Substring(5, 2)

        ' DB nulls show as "0". Otherwise the value is grouped with no decimals, so 1234567 shows
        ' as "1,234,567" and 0 as "0".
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
        U_81.Text = IIf(Not IsDBNull(Rd("tb1_U_81")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_81")), "0")
        U_82.Text = IIf(Not IsDBNull(Rd("tb1_U_82")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_82")), "0")
        U_83.Text = IIf(Not IsDBNull(Rd("tb1_U_83")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_83")), "0")
        U_84.Text = IIf(Not IsDBNull(Rd("tb1_U_84")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_84")), "0")
        U_85.Text = IIf(Not IsDBNull(Rd("tb1_U_85")), String.Format("{0:###,###,###,##0}", Rd("tb1_U_85")), "0")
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
        ' The three free-text columns show as empty text when they are null.
        U_901.Text = IIf(Not IsDBNull(Rd("tb1_U_901")), Rd("tb1_U_901"), "")
        U_902.Text = IIf(Not IsDBNull(Rd("tb1_U_902")), Rd("tb1_U_902"), "")
        U_903.Text = IIf(Not IsDBNull(Rd("tb1_U_903")), Rd("tb1_U_903"), "")

        ﾈﾝﾄﾞ.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度"
        年月.Text = "  " & cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度 : " & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & gﾈﾝｹﾞﾂ.ToString("M月") & " (" & (Val(U_900.Text)) & "月支給決定分)"

        ' Slot 0 is cleared because a new stamp is only made during Data_Update.
        gupdchk(0) = ""                                     '更新チェック用キー項目
        ' The cast needs a non-null UPDCHK. A null there raises an exception, which Data_Set()
        ' reports and Data_Set(db) rethrows.
        gupdchk(1) = CType(Rd("tb1_UPDCHK"), String)
        ' Stored so that the next postback's Page_Load can restore the stamp for the UPDATE's
        ' WHERE clause.
        Session("UpdChk") = gupdchk

        Return True

    End Function
    ''' <summary>
    ''' Normalises each editable numeric box in place and reports the first invalid one. The UPDATE
    ''' only runs when every checked box parses, so Decimal.Parse in Sql_Update_Set_01 succeeds for
    ''' these boxes.
    ''' </summary>
    Private Function Gamen_Check() As Boolean
        Dim bret As Boolean
        Dim bNG As Boolean = False
        Dim objNext As TextBox = Nothing

        ' StrConv with Narrow turns full-width input into half-width, so "１２３４" becomes "1234"
        ' before it is parsed.
        U_1.Text = StrConv(U_1.Text, VbStrConv.Narrow)
        ' Invalid or empty text is replaced with 0, and only the first failing box is remembered
        ' for focus. The save is still blocked, so the zero is never written.
        If Not IsNumeric(U_1.Text) Then
            U_1.Text = CStr(0)
            If Not bNG Then
                bNG = True
                objNext = U_1
            End If
        Else
            ' Reformatting rounds to a whole number, and the saved value is parsed from this text.
            ' So "12.6" becomes "13" and "1234" becomes "1,234".
            U_1.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_1.Text))
        End If

        U_2.Text = StrConv(U_2.Text, VbStrConv.Narrow)
        If Not IsNumeric(U_2.Text) Then
            U_2.Text = CStr(0)
            If Not bNG Then
                bNG = True
                objNext = U_2
            End If
        Else
            U_2.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_2.Text))
        End If

        U_3.Text = StrConv(U_3.Text, VbStrConv.Narrow)
        If Not IsNumeric(U_3.Text) Then
            U_3.Text = CStr(0)
            If Not bNG Then
                bNG = True
                objNext = U_3
            End If
        Else
            U_3.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_3.Text))
        End If

        U_4.Text = StrConv(U_4.Text, VbStrConv.Narrow)
        If Not IsNumeric(U_4.Text) Then
            U_4.Text = CStr(0)
            If Not bNG Then
                bNG = True
                objNext = U_4
            End If
        Else
            U_4.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_4.Text))
        End If

        U_5.Text = StrConv(U_5.Text, VbStrConv.Narrow)
        If Not IsNumeric(U_5.Text) Then
            U_5.Text = CStr(0)
            If Not bNG Then
                bNG = True
                objNext = U_5
            End If
        Else
            U_5.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_5.Text))
        End If

        U_21.Text = StrConv(U_21.Text, VbStrConv.Narrow)
        If Not IsNumeric(U_21.Text) Then
            U_21.Text = CStr(0)
            If Not bNG Then
                bNG = True
                objNext = U_21
            End If
        Else
            U_21.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_21.Text))
        End If

        U_26.Text = StrConv(U_26.Text, VbStrConv.Narrow)
        If Not IsNumeric(U_26.Text) Then
            U_26.Text = CStr(0)
            If Not bNG Then
                bNG = True
                objNext = U_26
            End If
        Else
            U_26.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_26.Text))
        End If

        U_27.Text = StrConv(U_27.Text, VbStrConv.Narrow)
        If Not IsNumeric(U_27.Text) Then
            U_27.Text = CStr(0)
            If Not bNG Then
                bNG = True
                objNext = U_27
            End If
        Else
            U_27.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_27.Text))
        End If

        U_28.Text = StrConv(U_28.Text, VbStrConv.Narrow)
        If Not IsNumeric(U_28.Text) Then
            U_28.Text = CStr(0)
            If Not bNG Then
                bNG = True
                objNext = U_28
            End If
        Else
            U_28.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_28.Text))
        End If

        U_29.Text = StrConv(U_29.Text, VbStrConv.Narrow)
        If Not IsNumeric(U_29.Text) Then
            U_29.Text = CStr(0)
            If Not bNG Then
                bNG = True
                objNext = U_29
            End If
        Else
            U_29.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_29.Text))
        End If

        U_30.Text = StrConv(U_30.Text, VbStrConv.Narrow)
        If Not IsNumeric(U_30.Text) Then
            U_30.Text = CStr(0)
            If Not bNG Then
                bNG = True
                objNext = U_30
            End If
        Else
            U_30.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_30.Text))
        End If

        U_31.Text = StrConv(U_31.Text, VbStrConv.Narrow)
        If Not IsNumeric(U_31.Text) Then
            U_31.Text = CStr(0)
            If Not bNG Then
                bNG = True
                objNext = U_31
            End If
        Else
            U_31.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_31.Text))
        End If

        U_32.Text = StrConv(U_32.Text, VbStrConv.Narrow)
        If Not IsNumeric(U_32.Text) Then
            U_32.Text = CStr(0)
            If Not bNG Then
                bNG = True
                objNext = U_32
            End If
        Else
            U_32.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_32.Text))
        End If

        U_33.Text = StrConv(U_33.Text, VbStrConv.Narrow)
        If Not IsNumeric(U_33.Text) Then
            U_33.Text = CStr(0)
            If Not bNG Then
                bNG = True
                objNext = U_33
            End If
        Else
            U_33.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_33.Text))
        End If

        U_34.Text = StrConv(U_34.Text, VbStrConv.Narrow)
        If Not IsNumeric(U_34.Text) Then
            U_34.Text = CStr(0)
            If Not bNG Then
                bNG = True
                objNext = U_34
            End If
        Else
            U_34.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_34.Text))
        End If

        U_35.Text = StrConv(U_35.Text, VbStrConv.Narrow)
        If Not IsNumeric(U_35.Text) Then
            U_35.Text = CStr(0)
            If Not bNG Then
                bNG = True
                objNext = U_35
            End If
        Else
            U_35.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_35.Text))
        End If

        U_36.Text = StrConv(U_36.Text, VbStrConv.Narrow)
        If Not IsNumeric(U_36.Text) Then
            U_36.Text = CStr(0)
            If Not bNG Then
                bNG = True
                objNext = U_36
            End If
        Else
            U_36.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_36.Text))
        End If

        U_37.Text = StrConv(U_37.Text, VbStrConv.Narrow)
        If Not IsNumeric(U_37.Text) Then
            U_37.Text = CStr(0)
            If Not bNG Then
                bNG = True
                objNext = U_37
            End If
        Else
            U_37.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_37.Text))
        End If

        U_38.Text = StrConv(U_38.Text, VbStrConv.Narrow)
        If Not IsNumeric(U_38.Text) Then
            U_38.Text = CStr(0)
            If Not bNG Then
                bNG = True
                objNext = U_38
            End If
        Else
            U_38.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_38.Text))
        End If

        U_39.Text = StrConv(U_39.Text, VbStrConv.Narrow)
        If Not IsNumeric(U_39.Text) Then
            U_39.Text = CStr(0)
            If Not bNG Then
                bNG = True
                objNext = U_39
            End If
        Else
            U_39.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_39.Text))
        End If

        U_40.Text = StrConv(U_40.Text, VbStrConv.Narrow)
        If Not IsNumeric(U_40.Text) Then
            U_40.Text = CStr(0)
            If Not bNG Then
                bNG = True
                objNext = U_40
            End If
        Else
            U_40.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_40.Text))
        End If

        U_41.Text = StrConv(U_41.Text, VbStrConv.Narrow)
        If Not IsNumeric(U_41.Text) Then
            U_41.Text = CStr(0)
            If Not bNG Then
                bNG = True
                objNext = U_41
            End If
        Else
            U_41.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_41.Text))
        End If

        U_42.Text = StrConv(U_42.Text, VbStrConv.Narrow)
        If Not IsNumeric(U_42.Text) Then
            U_42.Text = CStr(0)
            If Not bNG Then
                bNG = True
                objNext = U_42
            End If
        Else
            U_42.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_42.Text))
        End If

        U_43.Text = StrConv(U_43.Text, VbStrConv.Narrow)
        If Not IsNumeric(U_43.Text) Then
            U_43.Text = CStr(0)
            If Not bNG Then
                bNG = True
                objNext = U_43
            End If
        Else
            U_43.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_43.Text))
        End If

        U_44.Text = StrConv(U_44.Text, VbStrConv.Narrow)
        If Not IsNumeric(U_44.Text) Then
            U_44.Text = CStr(0)
            If Not bNG Then
                bNG = True
                objNext = U_44
            End If
        Else
            U_44.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_44.Text))
        End If

        U_45.Text = StrConv(U_45.Text, VbStrConv.Narrow)
        If Not IsNumeric(U_45.Text) Then
            U_45.Text = CStr(0)
            If Not bNG Then
                bNG = True
                objNext = U_45
            End If
        Else
            U_45.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_45.Text))
        End If

        U_81.Text = StrConv(U_81.Text, VbStrConv.Narrow)
        If Not IsNumeric(U_81.Text) Then
            U_81.Text = CStr(0)
            If Not bNG Then
                bNG = True
                objNext = U_81
            End If
        Else
            U_81.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_81.Text))
        End If

        U_82.Text = StrConv(U_82.Text, VbStrConv.Narrow)
        If Not IsNumeric(U_82.Text) Then
            U_82.Text = CStr(0)
            If Not bNG Then
                bNG = True
                objNext = U_82
            End If
        Else
            U_82.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_82.Text))
        End If

        U_83.Text = StrConv(U_83.Text, VbStrConv.Narrow)
        If Not IsNumeric(U_83.Text) Then
            U_83.Text = CStr(0)
            If Not bNG Then
                bNG = True
                objNext = U_83
            End If
        Else
            U_83.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_83.Text))
        End If

        U_84.Text = StrConv(U_84.Text, VbStrConv.Narrow)
        If Not IsNumeric(U_84.Text) Then
            U_84.Text = CStr(0)
            If Not bNG Then
                bNG = True
                objNext = U_84
            End If
        Else
            U_84.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_84.Text))
        End If

        U_85.Text = StrConv(U_85.Text, VbStrConv.Narrow)
        If Not IsNumeric(U_85.Text) Then
            U_85.Text = CStr(0)
            If Not bNG Then
                bNG = True
                objNext = U_85
            End If
        Else
            U_85.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_85.Text))
        End If

        U_46.Text = StrConv(U_46.Text, VbStrConv.Narrow)
        If Not IsNumeric(U_46.Text) Then
            U_46.Text = CStr(0)
            If Not bNG Then
                bNG = True
                objNext = U_46
            End If
        Else
            U_46.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_46.Text))
        End If

        U_47.Text = StrConv(U_47.Text, VbStrConv.Narrow)
        If Not IsNumeric(U_47.Text) Then
            U_47.Text = CStr(0)
            If Not bNG Then
                bNG = True
                objNext = U_47
            End If
        Else
            U_47.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_47.Text))
        End If

        U_48.Text = StrConv(U_48.Text, VbStrConv.Narrow)
        If Not IsNumeric(U_48.Text) Then
            U_48.Text = CStr(0)
            If Not bNG Then
                bNG = True
                objNext = U_48
            End If
        Else
            U_48.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_48.Text))
        End If

        U_49.Text = StrConv(U_49.Text, VbStrConv.Narrow)
        If Not IsNumeric(U_49.Text) Then
            U_49.Text = CStr(0)
            If Not bNG Then
                bNG = True
                objNext = U_49
            End If
        Else
            U_49.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_49.Text))
        End If

        U_50.Text = StrConv(U_50.Text, VbStrConv.Narrow)
        If Not IsNumeric(U_50.Text) Then
            U_50.Text = CStr(0)
            If Not bNG Then
                bNG = True
                objNext = U_50
            End If
        Else
            U_50.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_50.Text))
        End If

        U_51.Text = StrConv(U_51.Text, VbStrConv.Narrow)
        If Not IsNumeric(U_51.Text) Then
            U_51.Text = CStr(0)
            If Not bNG Then
                bNG = True
                objNext = U_51
            End If
        Else
            U_51.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_51.Text))
        End If

        U_55.Text = StrConv(U_55.Text, VbStrConv.Narrow)
        If Not IsNumeric(U_55.Text) Then
            U_55.Text = CStr(0)
            If Not bNG Then
                bNG = True
                objNext = U_55
            End If
        Else
            U_55.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_55.Text))
        End If

        U_56.Text = StrConv(U_56.Text, VbStrConv.Narrow)
        If Not IsNumeric(U_56.Text) Then
            U_56.Text = CStr(0)
            If Not bNG Then
                bNG = True
                objNext = U_56
            End If
        Else
            U_56.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_56.Text))
        End If

        U_60.Text = StrConv(U_60.Text, VbStrConv.Narrow)
        If Not IsNumeric(U_60.Text) Then
            U_60.Text = CStr(0)
            If Not bNG Then
                bNG = True
                objNext = U_60
            End If
        Else
            U_60.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_60.Text))
        End If

        U_61.Text = StrConv(U_61.Text, VbStrConv.Narrow)
        If Not IsNumeric(U_61.Text) Then
            U_61.Text = CStr(0)
            If Not bNG Then
                bNG = True
                objNext = U_61
            End If
        Else
            U_61.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_61.Text))
        End If

        U_66.Text = StrConv(U_66.Text, VbStrConv.Narrow)
        If Not IsNumeric(U_66.Text) Then
            U_66.Text = CStr(0)
            If Not bNG Then
                bNG = True
                objNext = U_66
            End If
        Else
            U_66.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_66.Text))
        End If

        U_71.Text = StrConv(U_71.Text, VbStrConv.Narrow)
        If Not IsNumeric(U_71.Text) Then
            U_71.Text = CStr(0)
            If Not bNG Then
                bNG = True
                objNext = U_71
            End If
        Else
            U_71.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_71.Text))
        End If

        U_72.Text = StrConv(U_72.Text, VbStrConv.Narrow)
        If Not IsNumeric(U_72.Text) Then
            U_72.Text = CStr(0)
            If Not bNG Then
                bNG = True
                objNext = U_72
            End If
        Else
            U_72.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_72.Text))
        End If

        U_73.Text = StrConv(U_73.Text, VbStrConv.Narrow)
        If Not IsNumeric(U_73.Text) Then
            U_73.Text = CStr(0)
            If Not bNG Then
                bNG = True
                objNext = U_73
            End If
        Else
            U_73.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_73.Text))
        End If

        U_74.Text = StrConv(U_74.Text, VbStrConv.Narrow)
        If Not IsNumeric(U_74.Text) Then
            U_74.Text = CStr(0)
            If Not bNG Then
                bNG = True
                objNext = U_74
            End If
        Else
            U_74.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_74.Text))
        End If

        U_75.Text = StrConv(U_75.Text, VbStrConv.Narrow)
        If Not IsNumeric(U_75.Text) Then
            U_75.Text = CStr(0)
            If Not bNG Then
                bNG = True
                objNext = U_75
            End If
        Else
            U_75.Text = String.Format("{0:###,###,###,##0}", Decimal.Parse(U_75.Text))
        End If


        ' The free-text boxes are not validated. They are only passed through cm.StrCut with each
        ' box's MaxLength.
        U_901.Text = cm.StrCut(U_901.Text, U_901.MaxLength)
        U_902.Text = cm.StrCut(U_902.Text, U_902.MaxLength)
        U_903.Text = cm.StrCut(U_903.Text, U_903.MaxLength)

        ' objNext is always set when bNG is True, because the first failure sets both.
        If bNG Then
            JMsgBox("データチェック", "入力内容を確認して下さい。")
            objNext.Focus()
            bret = False
        Else
            bret = True
        End If

        Return bret
    End Function

    ''' <summary>
    ''' Builds the UPDATE from the current box text. Decimal.Parse drops the grouping commas, so
    ''' "1,234" is written as 1234.
    ''' </summary>
    Private Function Sql_Update_Set_01() As String
        Dim strSQL As String = "UPDATE 別表U SET "

        ' U_900 is not checked by Gamen_Check, so its text must still be the two-digit month that
        ' Gamen_Set produced.
        strSQL &= " U_900 =  " & (Decimal.Parse(U_900.Text)).ToString()
        strSQL &= ",U_1 =  " & (Decimal.Parse(U_1.Text)).ToString()
        strSQL &= ",U_2 =  " & (Decimal.Parse(U_2.Text)).ToString()
        strSQL &= ",U_3 =  " & (Decimal.Parse(U_3.Text)).ToString()
        strSQL &= ",U_4 =  " & (Decimal.Parse(U_4.Text)).ToString()
        strSQL &= ",U_5 =  " & (Decimal.Parse(U_5.Text)).ToString()
        strSQL &= ",U_21 =  " & (Decimal.Parse(U_21.Text)).ToString()
        strSQL &= ",U_26 =  " & (Decimal.Parse(U_26.Text)).ToString()
        strSQL &= ",U_27 =  " & (Decimal.Parse(U_27.Text)).ToString()
        strSQL &= ",U_28 =  " & (Decimal.Parse(U_28.Text)).ToString()
        strSQL &= ",U_29 =  " & (Decimal.Parse(U_29.Text)).ToString()
        strSQL &= ",U_30 =  " & (Decimal.Parse(U_30.Text)).ToString()
        strSQL &= ",U_31 =  " & (Decimal.Parse(U_31.Text)).ToString()
        strSQL &= ",U_32 =  " & (Decimal.Parse(U_32.Text)).ToString()
        strSQL &= ",U_33 =  " & (Decimal.Parse(U_33.Text)).ToString()
        strSQL &= ",U_34 =  " & (Decimal.Parse(U_34.Text)).ToString()
        strSQL &= ",U_35 =  " & (Decimal.Parse(U_35.Text)).ToString()
        strSQL &= ",U_36 =  " & (Decimal.Parse(U_36.Text)).ToString()
        strSQL &= ",U_37 =  " & (Decimal.Parse(U_37.Text)).ToString()
        strSQL &= ",U_38 =  " & (Decimal.Parse(U_38.Text)).ToString()
        strSQL &= ",U_39 =  " & (Decimal.Parse(U_39.Text)).ToString()
        strSQL &= ",U_40 =  " & (Decimal.Parse(U_40.Text)).ToString()
        strSQL &= ",U_41 =  " & (Decimal.Parse(U_41.Text)).ToString()
        strSQL &= ",U_42 =  " & (Decimal.Parse(U_42.Text)).ToString()
        strSQL &= ",U_43 =  " & (Decimal.Parse(U_43.Text)).ToString()
        strSQL &= ",U_44 =  " & (Decimal.Parse(U_44.Text)).ToString()
        strSQL &= ",U_45 =  " & (Decimal.Parse(U_45.Text)).ToString()
        strSQL &= ",U_81 =  " & (Decimal.Parse(U_81.Text)).ToString()
        strSQL &= ",U_82 =  " & (Decimal.Parse(U_82.Text)).ToString()
        strSQL &= ",U_83 =  " & (Decimal.Parse(U_83.Text)).ToString()
        strSQL &= ",U_84 =  " & (Decimal.Parse(U_84.Text)).ToString()
        strSQL &= ",U_85 =  " & (Decimal.Parse(U_85.Text)).ToString()
        strSQL &= ",U_46 =  " & (Decimal.Parse(U_46.Text)).ToString()
        strSQL &= ",U_47 =  " & (Decimal.Parse(U_47.Text)).ToString()
        strSQL &= ",U_48 =  " & (Decimal.Parse(U_48.Text)).ToString()
        strSQL &= ",U_49 =  " & (Decimal.Parse(U_49.Text)).ToString()
        strSQL &= ",U_50 =  " & (Decimal.Parse(U_50.Text)).ToString()
        strSQL &= ",U_51 =  " & (Decimal.Parse(U_51.Text)).ToString()
        strSQL &= ",U_55 =  " & (Decimal.Parse(U_55.Text)).ToString()
        strSQL &= ",U_56 =  " & (Decimal.Parse(U_56.Text)).ToString()
        strSQL &= ",U_60 =  " & (Decimal.Parse(U_60.Text)).ToString()
        strSQL &= ",U_61 =  " & (Decimal.Parse(U_61.Text)).ToString()
        strSQL &= ",U_66 =  " & (Decimal.Parse(U_66.Text)).ToString()
        strSQL &= ",U_71 =  " & (Decimal.Parse(U_71.Text)).ToString()
        strSQL &= ",U_72 =  " & (Decimal.Parse(U_72.Text)).ToString()
        strSQL &= ",U_73 =  " & (Decimal.Parse(U_73.Text)).ToString()
        strSQL &= ",U_74 =  " & (Decimal.Parse(U_74.Text)).ToString()
        strSQL &= ",U_75 =  " & (Decimal.Parse(U_75.Text)).ToString()
        ' These read-only boxes hold the text Gamen_Set wrote. A value that does not parse throws
        ' here, and 登録ボタン_Click rolls back.
        strSQL &= ",U_91 =  " & (Decimal.Parse(U_91.Text)).ToString()
        strSQL &= ",U_92 =  " & (Decimal.Parse(U_92.Text)).ToString()
        strSQL &= ",U_93 =  " & (Decimal.Parse(U_93.Text)).ToString()
        strSQL &= ",U_94 =  " & (Decimal.Parse(U_94.Text)).ToString()
        strSQL &= ",U_95 =  " & (Decimal.Parse(U_95.Text)).ToString()
        ' Each free-text value goes through cm.SanitizeSQL and is wrapped in single quotes.
        strSQL &= ",U_901 = '" & cm.SanitizeSQL(U_901.Text) & "'"
        strSQL &= ",U_902 = '" & cm.SanitizeSQL(U_902.Text) & "'"
        strSQL &= ",U_903 = '" & cm.SanitizeSQL(U_903.Text) & "'"

        ' Writes the stamp that Data_Update made just before building this statement.
        strSQL &= ",UPDCHK = '" & gupdchk(0) & "'"
        strSQL &= "  where  '" & gﾈﾝｹﾞﾂ & "' = TUKI " & _
                  " and   " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & " = TCD " & _
                  " and   " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & "= HCD" & _
                  " And DIV = " & gdiv
        ' The row must still hold the stamp read at load time. Otherwise no row is updated and
        ' Data_Update throws.
        strSQL &= " AND UPDCHK = '" & gupdchk(1) & "';"

        Sql_Update_Set_01 = strSQL
    End Function

    Protected Sub 登録ボタン_Click(sender As Object, e As EventArgs) Handles 登録ボタン.Click
        Dim db As New OdbcDbIf
        Dim wGupdchk(8) As String
        Dim msgHd As String = System.Reflection.MethodBase.GetCurrentMethod.Name

        ' On a failed check nothing is written, and Gamen_Check has already registered its alert.
        If Gamen_Check() = False Then

        Else
            ' Snapshots all nine slots so a failure after Data_Update can restore the pre-save
            ' stamps.
            Array.Copy(gupdchk, wGupdchk, 9)
            Try
                db.Connect("kokuho")
                db.BeginTransaction()

                ' Data_Update throws when the concurrency match fails. After the commit, the
                ' confirm on 戻るボタン is cleared. OnClientClick lives in view state, so that empty
                ' value is what 戻るボタン_Click later reads as saved.
                Data_Update(db)                             '更新

                ' ClsKousing gets the same db object and the key values, and its call sits between
                ' the UPDATE and the commit.
                Dim cCDO As New ClsKousing(db)
                cCDO.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
                cCDO.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
                cCDO.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
                cCDO.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
                cCDO.別U更新01()

                ' Reloads the boxes and resets gupdchk from the row as written, before the commit.
                Data_Set(db)

                ' Commits only after the update, the ClsKousing call and the reload have all
                ' succeeded.
                db.CommitTransaction()
                戻るボタン.OnClientClick = ""
                JMsgBox("データ登録", "入力したデータを登録しました。")
                戻るボタン.Focus()

            Catch autoEx As Exception
                ' Puts back the stamps from before the save, so slot 1 again matches the
                ' rolled-back row and the user can retry.
                Array.Copy(wGupdchk, gupdchk, 9)
                gupdchk(0) = String.Empty
                Session("UpdChk") = gupdchk
                ' Undoes the UPDATE and anything ClsKousing did on this db.
                db.RollbackTransaction()
                Dim sip As String = System.Web.HttpContext.Current.Request.UserHostAddress
                Dim sbw As String = Request.Browser.Browser & Request.Browser.Version
                cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, _
                                          New Object() {sip,
                                                        sbw,
                                                        guserid,
                                                        "別U画面01",
                                                        msgHd,
                                                        autoEx.Source,
                                                        autoEx.Message}))

                ' Shows the exception text, including the message thrown when the stamp check
                ' fails.
                JMsgBox(msgHd, autoEx.Message)
            Finally
                ' The connection is released on success and on failure.
                db.Disconnect()
            End Try


        End If

    End Sub

    ''' <summary>
    ''' Handles leaving the page, in two cases. An empty OnClientClick means a save succeeded
    ''' earlier on this page. Otherwise the browser confirm ran, and this handler only runs when the
    ''' user accepted it.
    ''' </summary>
    Protected Sub 戻るボタン_Click(sender As Object, e As EventArgs) Handles 戻るボタン.Click
        Dim processMode As String = "入力処理"
        Dim ibuf As Integer = 0
        Dim skbn As String = ""
        processMode = processMode & "　別表Ｕ表"
        skbn = "FLG04"

        ' ibuf is 20 plus gikbn1 for values 0 to 5. For example, 2 adds "（70一般）" and gives 22. Any
        ' other value leaves ibuf at 0 and adds no suffix.
        Select Case gikbn1
            Case 0
                processMode = processMode & "（全体）"
                ibuf = 20
            Case 1
                processMode = processMode & "（一般分）"
                ibuf = 21
            Case 2
                processMode = processMode & "（70一般）"
                ibuf = 22
            Case 3
                processMode = processMode & "（70現役）"
                ibuf = 23
            Case 4
                processMode = processMode & "（未就学）"
                ibuf = 24
            Case 5
                processMode = processMode & "（前高齢）"
                ibuf = 25
        End Select

        ' This test works because the cleared OnClientClick persists in view state after a
        ' successful save.
        If Me.戻るボタン.OnClientClick = "" Then

            Dim clsTanS As New TanClass
            ' Runs for the saved case, with the key values and a literal 0.
            clsTanS.TTS画(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, 0)

            Call cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報", processMode, "")
        Else

            Dim db As New OdbcDbIf
            Dim sSQL As String
            ' Unlike the SELECT and UPDATE, this statement fixes DIV at 0 and also filters on 区分 =
            ' gikbn1.
            sSQL = "Delete From 別表U " & _
                   "Where TUKI ='" & gﾈﾝｹﾞﾂ & "'" & _
                   " And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & _
                   " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & _
                   " And DIV = 0 And 区分 = " & gikbn1 & ";"
            '東単月報の有無を調べる
            If cm.Refer2("東単有無表", skbn, "TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & ibuf, "") = 0 Then
                ' Reached only when Refer2 on 東単有無表 returns 0 for column FLG04 at DIV = ibuf with
                ' the same month and codes. Otherwise the row is kept.
                Try
                    db.Connect("kokuho")
                    ' The row count is not checked, so deleting nothing is accepted.
                    db.ExecuteSql5(sSQL, -1)
                Finally
                    ' There is no Catch, so a failed delete propagates and the redirect below is
                    ' skipped.
                    db.Disconnect()
                    db.Dispose()
                End Try
            End If

            ' Logged with the cancel suffix whether or not the delete ran.
            Call cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報", processMode & "（キャンセル）", "")
        End If

        ' Both branches end the response through Response.Redirect.
        If gmenu = "" Then
            Response.Redirect("TGMENU.aspx")
        Else
            Response.Redirect(gmenu)
        End If

    End Sub

    ''' <summary>
    ''' Registers a startup script that opens pName in a new window named pTitle.
    ''' </summary>
    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")
        Dim libName As String
        Dim rnd As Random = New Random
        ' Random.Next(99999) returns 0 to 99998, padded to five digits, so several calls in one
        ' response usually register under different keys.
        Dim iRndp As Integer = rnd.Next(99999)
        libName = "Key" + iRndp.ToString("00000")
        Dim sWinds As String =
            "<script type='text/javascript'>" +
             "window.open('" + pName + "','" + pTitle + "','" +
             "scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>"
        ClientScript.RegisterStartupScript(Me.GetType, libName, sWinds)
    End Sub

    ''' <summary>
    ''' Queues a browser alert with pMsg1 and pMsg2 on two lines. All shown callers pass fixed text
    ''' or a method name as pMsg1, which is inserted unchanged.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim sMsg As String
        Dim libName As String
        Dim scriptString As String

        ' Removes line breaks and quotes from pMsg2 so an exception message cannot end the
        ' script's single-quoted string.
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        sMsg = "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>"

        ' The key is fixed, and ClientScript registers one script per type and key. Only the first
        ' JMsgBox call in a response produces an alert.
        libName = "Mess1"

        scriptString = sMsg

        ClientScript.RegisterClientScriptBlock(Me.GetType(), libName, scriptString)
    End Sub
End Class
End Namespace
