' Shows and stores one 別表M年 record for the prefecture, insurer and fiscal year held in the session
' parameters. Page_Load copies those parameters into page fields and builds the gchkkey string. On
' the first request it also prepares the text boxes and header and fills the screen through
' Data_Set, which runs the query from Sql_Select_Set and passes the first row to Gamen_Set.
' Data_Set(db) and Data_Update work on a connection opened by the caller, and they log failures
' with client and user details and rethrow. Data_Update stamps gupdchk(0) before its update runs,
' and on success copies the stamp to gupdchk(1) and stores the array back in the session.
Imports System.Data.Odbc
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace KLTAN13
Partial Public Class 別M画面年2
    Inherits System.Web.UI.Page

    '共通仕様

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        '最初に必ず通る
        If (Session("Param")) Is Nothing Then
            ' Without the session parameters the user is sent to the login page; Response.Redirect
            ' with one argument ends the response, so pm is never read in that case.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If

        ' These copies become page fields that the rest of the page reads: the codes, fiscal year
        ' and gikbn1 feed the where clause in Sql_Select_Set, and guserid goes into every error
        ' log entry.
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

        ' Concatenates fixed-width parts: the four-digit fiscal year, the year and month as six
        ' digits, then the prefecture as two digits, the insurer as three and gdiv as two. For
        ' example prefecture 7, insurer 12 and gdiv 3 contribute "07", "012" and "03" after the
        ' ten date digits.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") _
                & gﾈﾝｹﾞﾂ.ToString("yyyyMM") _
                & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") _
                & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") _
                & gdiv.ToString("d2")
        ' gupdchk carries the update stamps between requests; Data_Update writes indexes 0 and 1,
        ' so the array must hold at least two elements before an update runs.
        If Not (Session("UpdChk")) Is Nothing Then
            gupdchk = CType(Session("UpdChk"), String())
        End If

        ' Setup runs only on the first request; on postbacks the controls keep their attributes,
        ' read-only state and values through view state.
        If Not IsPostBack Then

            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"

            ' These sixteen boxes (M_39 to M_46 and M_99 to M_106) are displayed but cannot be
            ' typed into; they still receive the select-on-focus handler below.
            M_39.ReadOnly = True
            M_40.ReadOnly = True
            M_41.ReadOnly = True
            M_42.ReadOnly = True
            M_43.ReadOnly = True
            M_44.ReadOnly = True
            M_45.ReadOnly = True
            M_46.ReadOnly = True
            M_99.ReadOnly = True
            M_100.ReadOnly = True
            M_101.ReadOnly = True
            M_102.ReadOnly = True
            M_103.ReadOnly = True
            M_104.ReadOnly = True
            M_105.ReadOnly = True
            M_106.ReadOnly = True

            ' Selecting the whole content on focus lets a typed value replace the old one instead
            ' of being added to it.
            M_1.Attributes.Add("onfocus", "this.select();")
            M_2.Attributes.Add("onfocus", "this.select();")
            M_3.Attributes.Add("onfocus", "this.select();")
            M_4.Attributes.Add("onfocus", "this.select();")
            M_5.Attributes.Add("onfocus", "this.select();")
            M_6.Attributes.Add("onfocus", "this.select();")
            M_7.Attributes.Add("onfocus", "this.select();")
            M_8.Attributes.Add("onfocus", "this.select();")
            M_9.Attributes.Add("onfocus", "this.select();")
            M_10.Attributes.Add("onfocus", "this.select();")
            M_11.Attributes.Add("onfocus", "this.select();")
            M_12.Attributes.Add("onfocus", "this.select();")
            M_13.Attributes.Add("onfocus", "this.select();")
            M_14.Attributes.Add("onfocus", "this.select();")
            M_15.Attributes.Add("onfocus", "this.select();")
            M_16.Attributes.Add("onfocus", "this.select();")
            M_17.Attributes.Add("onfocus", "this.select();")
            M_18.Attributes.Add("onfocus", "this.select();")
            M_19.Attributes.Add("onfocus", "this.select();")
            M_20.Attributes.Add("onfocus", "this.select();")
            M_21.Attributes.Add("onfocus", "this.select();")
            M_22.Attributes.Add("onfocus", "this.select();")
            M_23.Attributes.Add("onfocus", "this.select();")
            M_24.Attributes.Add("onfocus", "this.select();")
            M_25.Attributes.Add("onfocus", "this.select();")
            M_26.Attributes.Add("onfocus", "this.select();")
            M_27.Attributes.Add("onfocus", "this.select();")
            M_28.Attributes.Add("onfocus", "this.select();")
            M_29.Attributes.Add("onfocus", "this.select();")
            M_30.Attributes.Add("onfocus", "this.select();")
            M_31.Attributes.Add("onfocus", "this.select();")
            M_32.Attributes.Add("onfocus", "this.select();")
            M_33.Attributes.Add("onfocus", "this.select();")
            M_34.Attributes.Add("onfocus", "this.select();")
            M_35.Attributes.Add("onfocus", "this.select();")
            M_36.Attributes.Add("onfocus", "this.select();")
            M_37.Attributes.Add("onfocus", "this.select();")
            M_38.Attributes.Add("onfocus", "this.select();")
            M_39.Attributes.Add("onfocus", "this.select();")
            M_40.Attributes.Add("onfocus", "this.select();")
            M_41.Attributes.Add("onfocus", "this.select();")
            M_42.Attributes.Add("onfocus", "this.select();")
            M_43.Attributes.Add("onfocus", "this.select();")
            M_44.Attributes.Add("onfocus", "this.select();")
            M_45.Attributes.Add("onfocus", "this.select();")
            M_46.Attributes.Add("onfocus", "this.select();")
            M_61.Attributes.Add("onfocus", "this.select();")
            M_62.Attributes.Add("onfocus", "this.select();")
            M_63.Attributes.Add("onfocus", "this.select();")
            M_64.Attributes.Add("onfocus", "this.select();")
            M_65.Attributes.Add("onfocus", "this.select();")
            M_66.Attributes.Add("onfocus", "this.select();")
            M_67.Attributes.Add("onfocus", "this.select();")
            M_68.Attributes.Add("onfocus", "this.select();")
            M_69.Attributes.Add("onfocus", "this.select();")
            M_70.Attributes.Add("onfocus", "this.select();")
            M_71.Attributes.Add("onfocus", "this.select();")
            M_72.Attributes.Add("onfocus", "this.select();")
            M_73.Attributes.Add("onfocus", "this.select();")
            M_74.Attributes.Add("onfocus", "this.select();")
            M_75.Attributes.Add("onfocus", "this.select();")
            M_76.Attributes.Add("onfocus", "this.select();")
            M_77.Attributes.Add("onfocus", "this.select();")
            M_78.Attributes.Add("onfocus", "this.select();")
            M_79.Attributes.Add("onfocus", "this.select();")
            M_80.Attributes.Add("onfocus", "this.select();")
            M_81.Attributes.Add("onfocus", "this.select();")
            M_82.Attributes.Add("onfocus", "this.select();")
            M_83.Attributes.Add("onfocus", "this.select();")
            M_84.Attributes.Add("onfocus", "this.select();")
            M_85.Attributes.Add("onfocus", "this.select();")
            M_86.Attributes.Add("onfocus", "this.select();")
            M_87.Attributes.Add("onfocus", "this.select();")
            M_88.Attributes.Add("onfocus", "this.select();")
            M_89.Attributes.Add("onfocus", "this.select();")
            M_90.Attributes.Add("onfocus", "this.select();")
            M_91.Attributes.Add("onfocus", "this.select();")
            M_92.Attributes.Add("onfocus", "this.select();")
            M_93.Attributes.Add("onfocus", "this.select();")
            M_94.Attributes.Add("onfocus", "this.select();")
            M_95.Attributes.Add("onfocus", "this.select();")
            M_96.Attributes.Add("onfocus", "this.select();")
            M_97.Attributes.Add("onfocus", "this.select();")
            M_98.Attributes.Add("onfocus", "this.select();")
            M_99.Attributes.Add("onfocus", "this.select();")
            M_100.Attributes.Add("onfocus", "this.select();")
            M_101.Attributes.Add("onfocus", "this.select();")
            M_102.Attributes.Add("onfocus", "this.select();")
            M_103.Attributes.Add("onfocus", "this.select();")
            M_104.Attributes.Add("onfocus", "this.select();")
            M_105.Attributes.Add("onfocus", "this.select();")
            M_106.Attributes.Add("onfocus", "this.select();")
            M_901.Attributes.Add("onfocus", "this.select();")
            M_902.Attributes.Add("onfocus", "this.select();")
            M_903.Attributes.Add("onfocus", "this.select();")
            WK3.Attributes.Add("onfocus", "this.select();")

            見出し.Text = "年    報    別    表    Ｍ    表"

            年度.Text = "　" + cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) + "年度"

            ' The padded text is reused unquoted in the lookup condition, so prefecture 7 is shown
            ' as "07" and the condition becomes "TCD = 07".
            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " + TCD.Text, "")
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            ' The insurer name lookup filters on both padded codes, so prefecture 7 and insurer 12
            ' give "TCD = 07 And HCD = 012".
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " + TCD.Text + " And HCD = " + HCD.Text, "")

            ' Uses the overload that opens and closes its own connection; its Boolean result is
            ' not checked because that overload reports its own errors to the user.
            Call Data_Set()

            'フォーカスセット
            For Each ct In Me.Page.Controls
                ' Only the page's top-level controls and their direct children are scanned, so a
                ' text box nested deeper is never considered; Exit For leaves only the inner loop.
                For Each tb In ct.Controls
                    ' The type is compared by exact name, so controls derived from TextBox do not
                    ' match; AndAlso makes the late-bound ReadOnly check run only on text boxes,
                    ' since other controls may not have that property.
                    If tb.GetType().ToString() = "System.Web.UI.WebControls.TextBox" _
                        AndAlso (tb.Visible = True And tb.ReadOnly = False) Then
                        tb.Focus()
                        Exit For
                    End If
                Next
            Next

        End If

    End Sub
    ''' <summary>
    ''' Loads the record over its own connection to the kokuho data source and shows it. A missing
    ''' row leaves the boxes unchanged and still returns True, while any exception is shown by
    ''' JMsgBox and yields False.
    ''' </summary>
    Private Function Data_Set() As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim Sql As String = ""

        'DBオープン
        Dim db1 As New OdbcDbIf

        Dim rtn As Boolean = False


        Sql = Sql_Select_Set()

        Try

            Call db1.Connect("kokuho")

            dr = db1.ExecuteSql2(Sql, -1)

            ' Only the first returned row reaches Gamen_Set; any further rows are ignored.
            If dr.HasRows Then
                dr.Read()

                Call Gamen_Set(dr)
            End If

            rtn = True

        Catch ex As Exception
            JMsgBox("Data_Set", ex.Message)
        Finally
            ' The connection is closed before the reader is disposed, on success and on error
            ' alike.
            db1.Disconnect()
            If Not dr Is Nothing Then
                dr.Dispose()
            End If
        End Try

        Return rtn

    End Function

    ''' <summary>
    ''' Does the same load on a connection owned by the caller, which it neither opens nor closes,
    ''' so the caller controls the connection's lifetime; an error is logged and rethrown rather
    ''' than shown.
    ''' </summary>
    Private Function Data_Set(ByVal db As OdbcDbIf) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim Sql As String = ""
        Dim rtn As Boolean = False
        ' The method name, here "Data_Set", goes into the log entry to mark where the failure
        ' happened.
        Dim sSuffix As String = System.Reflection.MethodBase.GetCurrentMethod().Name
        Sql = Sql_Select_Set()

        Try

            dr = db.ExecuteSql2(Sql, -1)

            If dr.HasRows Then
                dr.Read()

                Call Gamen_Set(dr)
            End If

            ' The reader is disposed here on success and in the Catch block on failure, so it is
            ' released on both paths.
            dr.Dispose()

            rtn = True

        Catch ex As Exception
            If dr IsNot Nothing Then dr.Dispose()
            ' The log line combines the client address, browser name and version, user id, screen
            ' name, method name, and the exception's source and message through the shared format
            ' in cm.
            Dim remoteAddr As String = HttpContext.Current.Request.UserHostAddress
            Dim browserInfo As String = Me.Request.Browser.Browser + Me.Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, _
                                      remoteAddr, _
                                      browserInfo, _
                                      guserid, _
                                      "別M画面年2", _
                                      sSuffix, _
                                      ex.Source, _
                                      ex.Message))
            ' Rethrowing leaves the caller to handle the failure after it has been logged.
            Throw ex
        End Try

        Return rtn

    End Function

    ''' <summary>
    ''' Writes the screen's record under a stamp check. A fresh stamp is put into gupdchk(0) before
    ''' Sql_Update_Set_01 is called, and gupdchk(1) is replaced only if the update succeeds.
    ''' </summary>
    Private Function Data_Update(ByVal db As OdbcDbIf) As Boolean
        Dim Sql As String = ""

        Dim rtn As Boolean = False
        Dim sSuffix As String = System.Reflection.MethodBase.GetCurrentMethod().Name
        Dim wkstamp As Date

        wkstamp = Date.Now
        ' Joins the date and time to the millisecond count without padding, so 457 ms is appended
        ' as "457" but 4 ms as "4".
        gupdchk(0) = wkstamp.ToString("yyyy/MM/dd HH:mm:ss") & CStr(wkstamp.Millisecond)

        ' The formatted date and time take 19 characters and the millisecond adds one to three
        ' digits, so the cut to 20 always succeeds and keeps only the first millisecond digit: 457
        ' ms and 4 ms both end in "4".
        gupdchk(0) = gupdchk(0).Substring(0, 20)

        Try

            Sql = Sql_Update_Set_01()

            ' A result of 0 is treated as the record having already been changed by another user,
            ' and the message tells the user to go back to the menu.
            If db.ExecuteSql5(Sql, -1) = 0 Then
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            End If

            ' Only after the update succeeds does the new stamp become the current value in
            ' gupdchk(1) and get written back to the session for the next request.
            gupdchk(1) = gupdchk(0)
            Session("UpdChk") = gupdchk

            rtn = True

        Catch ex As Exception
            Dim remoteAddr As String = HttpContext.Current.Request.UserHostAddress
            Dim browserInfo As String = Me.Request.Browser.Browser + Me.Request.Browser.Version
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, _
                                      remoteAddr, _
                                      browserInfo, _
                                      guserid, _
                                      "別M画面年2", _
                                      sSuffix, _
                                      ex.Source, _
                                      ex.Message))
            ' On failure gupdchk(1) keeps its earlier value and the session is not reassigned
            ' here.
            Throw ex
        End Try

        Return rtn

    End Function
    ''' <summary>
    ''' Builds the select for the row of 別表M年 matching prefecture, insurer, fiscal year and 区分.
    ''' UPDCHK is read along with the entered figures and the computed totals.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        Dim Sql As String = ""

        Sql = "select "

        ' Each column gets a tb1_ prefixed alias. The key columns come first, then M_1 and M_901
        ' to M_903, then M_2 to M_38 and M_61 to M_98, then the sixteen read-only fields, and
        ' UPDCHK last.
        Sql += " tb1.NENDO as tb1_NENDO"
        Sql += ",tb1.TCD as tb1_TCD"
        Sql += ",tb1.HCD as tb1_HCD"
        Sql += ",tb1.M_1 as tb1_M_1"
        Sql += ",tb1.M_901 as tb1_M_901"
        Sql += ",tb1.M_902 as tb1_M_902"
        Sql += ",tb1.M_903 as tb1_M_903"
        Sql += ",tb1.M_2 as tb1_M_2"
        Sql += ",tb1.M_3 as tb1_M_3"
        Sql += ",tb1.M_4 as tb1_M_4"
        Sql += ",tb1.M_5 as tb1_M_5"
        Sql += ",tb1.M_6 as tb1_M_6"
        Sql += ",tb1.M_7 as tb1_M_7"
        Sql += ",tb1.M_8 as tb1_M_8"
        Sql += ",tb1.M_9 as tb1_M_9"
        Sql += ",tb1.M_10 as tb1_M_10"
        Sql += ",tb1.M_11 as tb1_M_11"
        Sql += ",tb1.M_12 as tb1_M_12"
        Sql += ",tb1.M_13 as tb1_M_13"
        Sql += ",tb1.M_14 as tb1_M_14"
        Sql += ",tb1.M_15 as tb1_M_15"
        Sql += ",tb1.M_16 as tb1_M_16"
        Sql += ",tb1.M_17 as tb1_M_17"
        Sql += ",tb1.M_18 as tb1_M_18"
        Sql += ",tb1.M_19 as tb1_M_19"
        Sql += ",tb1.M_20 as tb1_M_20"
        Sql += ",tb1.M_21 as tb1_M_21"
        Sql += ",tb1.M_22 as tb1_M_22"
        Sql += ",tb1.M_23 as tb1_M_23"
        Sql += ",tb1.M_24 as tb1_M_24"
        Sql += ",tb1.M_25 as tb1_M_25"
        Sql += ",tb1.M_26 as tb1_M_26"
        Sql += ",tb1.M_27 as tb1_M_27"
        Sql += ",tb1.M_28 as tb1_M_28"
        Sql += ",tb1.M_29 as tb1_M_29"
        Sql += ",tb1.M_30 as tb1_M_30"
        Sql += ",tb1.M_31 as tb1_M_31"
        Sql += ",tb1.M_32 as tb1_M_32"
        Sql += ",tb1.M_33 as tb1_M_33"
        Sql += ",tb1.M_34 as tb1_M_34"
        Sql += ",tb1.M_35 as tb1_M_35"
        Sql += ",tb1.M_36 as tb1_M_36"
        Sql += ",tb1.M_37 as tb1_M_37"
        Sql += ",tb1.M_38 as tb1_M_38"
        Sql += ",tb1.M_61 as tb1_M_61"
        Sql += ",tb1.M_62 as tb1_M_62"
        Sql += ",tb1.M_63 as tb1_M_63"
        Sql += ",tb1.M_64 as tb1_M_64"
        Sql += ",tb1.M_65 as tb1_M_65"
        Sql += ",tb1.M_66 as tb1_M_66"
        Sql += ",tb1.M_67 as tb1_M_67"
        Sql += ",tb1.M_68 as tb1_M_68"
        Sql += ",tb1.M_69 as tb1_M_69"
        Sql += ",tb1.M_70 as tb1_M_70"
        Sql += ",tb1.M_71 as tb1_M_71"
        Sql += ",tb1.M_72 as tb1_M_72"
        Sql += ",tb1.M_73 as tb1_M_73"
        Sql += ",tb1.M_74 as tb1_M_74"
        Sql += ",tb1.M_75 as tb1_M_75"
        Sql += ",tb1.M_76 as tb1_M_76"
        Sql += ",tb1.M_77 as tb1_M_77"
        Sql += ",tb1.M_78 as tb1_M_78"
        Sql += ",tb1.M_79 as tb1_M_79"
        Sql += ",tb1.M_80 as tb1_M_80"
        Sql += ",tb1.M_81 as tb1_M_81"
        Sql += ",tb1.M_82 as tb1_M_82"
        Sql += ",tb1.M_83 as tb1_M_83"
        Sql += ",tb1.M_84 as tb1_M_84"
        Sql += ",tb1.M_85 as tb1_M_85"
        Sql += ",tb1.M_86 as tb1_M_86"
        Sql += ",tb1.M_87 as tb1_M_87"
        Sql += ",tb1.M_88 as tb1_M_88"
        Sql += ",tb1.M_89 as tb1_M_89"
        Sql += ",tb1.M_90 as tb1_M_90"
        Sql += ",tb1.M_91 as tb1_M_91"
        Sql += ",tb1.M_92 as tb1_M_92"
        Sql += ",tb1.M_93 as tb1_M_93"
        Sql += ",tb1.M_94 as tb1_M_94"
        Sql += ",tb1.M_95 as tb1_M_95"
        Sql += ",tb1.M_96 as tb1_M_96"
        Sql += ",tb1.M_97 as tb1_M_97"
        Sql += ",tb1.M_98 as tb1_M_98"
        Sql += ",tb1.M_39 as tb1_M_39"
        Sql += ",tb1.M_40 as tb1_M_40"
        Sql += ",tb1.M_41 as tb1_M_41"
        Sql += ",tb1.M_42 as tb1_M_42"
        Sql += ",tb1.M_43 as tb1_M_43"
        Sql += ",tb1.M_44 as tb1_M_44"
        Sql += ",tb1.M_45 as tb1_M_45"
        Sql += ",tb1.M_46 as tb1_M_46"
        Sql += ",tb1.M_99 as tb1_M_99"
        Sql += ",tb1.M_100 as tb1_M_100"
        Sql += ",tb1.M_101 as tb1_M_101"
        Sql += ",tb1.M_102 as tb1_M_102"
        Sql += ",tb1.M_103 as tb1_M_103"
        Sql += ",tb1.M_104 as tb1_M_104"
        Sql += ",tb1.M_105 as tb1_M_105"
        Sql += ",tb1.M_106 as tb1_M_106"
        Sql += ",tb1.UPDCHK as tb1_UPDCHK"

        Sql += " from 別表M年 as tb1"

        ' Values are concatenated straight into the text. The prefecture and insurer numbers and
        ' gikbn1 go in unquoted and unpadded, and the fiscal year is quoted using VB's default
        ' string conversion of gﾈﾝﾄﾞ. So prefecture 7, insurer 12 and gikbn1 1 give " 7 =
        ' tb1.TCD", " 12 = tb1.HCD" and "tb1.区分 = 1".
        Sql += "  where " _
            & " " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString _
            & " = tb1.TCD" _
            & " and " _
            & " " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString _
            & " = tb1.HCD" _
            & " and " _
            & "  '" & gﾈﾝﾄﾞ & "'" _
            & "= tb1.NENDO" _
            & " and  tb1.区分 = " & gikbn1

        ' The statement ends with a semicolon and is passed unchanged to ExecuteSql2 by both
        ' Data_Set overloads.
        Sql += ";"

        Return Sql

    End Function

End Class
End Namespace
