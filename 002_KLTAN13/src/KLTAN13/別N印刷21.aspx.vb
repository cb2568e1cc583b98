' Renders a PDF report for one prefecture, insurer, month and category. Page_Load copies the
' session parameters into page fields and builds a SELECT with Sql_Select_Set. It runs the query
' over the ODBC connection "kokuho" and binds the first result table as "DataSet1" to a local RDLC
' report. The report is rendered to PDF and written straight into the response. Sql_Select_Set
' reads the page fields, so it must run only after Page_Load has filled them.
Imports System.Data
Imports Microsoft.Reporting.WebForms

Namespace KLTAN13
Public Class 別N印刷21
    Inherits System.Web.UI.Page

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
    Dim gupdchk(8) As String

    ''' <summary>
    ''' Supplies the era-year conversions and the category name that Sql_Select_Set embeds in the
    ''' query as literal columns.
    ''' </summary>
    Dim cm As New ClsCommon
    Dim pm As ClsCommon.Param_Struct = Nothing

    ''' <summary>
    ''' Each request renders and sends the whole PDF at once. Any exception other than a thread
    ''' abort is reported through JMsgBox instead.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' With no session parameters the user is sent to the login page in timeout mode.
        ' Response.Redirect ends the request, so the field copies below are not reached.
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

        ' Key layout: fiscal year, year-month, two-digit prefecture, three-digit insurer,
        ' two-digit div. For example, 2020-04-01, 2020-06-01, 13, 5 and 1 give
        ' "20202020061300501".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        ' Physical path of the application root. The .rdlc file is expected to sit directly in it.
        Dim wPath As String = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath + "/")

        Dim Odbc As New OdbcDbIf
        Dim Ds1 As New DataSet("DataSet1")
        Dim Rd1 As New ReportDataSource
        Dim strSql As String

        strSql = Sql_Select_Set()
        Try
            '接続確立  DB1に接続します
            Odbc.Connect("kokuho")
            ' Only Tables(0) of the returned DataSet is bound to the report.
            Ds1 = Odbc.ExecuteSql3(strSql, -1)

            'LocalReportをリセット
            ReportViewer1.Reset()
            '帳票パス、（帳票オブジェクト）、データセット指定

            ReportViewer1.LocalReport.ReportPath = wPath + "別N印刷21.rdlc"
            ' This name must match the dataset name declared in the .rdlc definition, or rendering
            ' fails.
            Rd1.Name = "DataSet1"               'データセット名
            Rd1.Value = Ds1.Tables(0)           '取得DB

            ReportViewer1.LocalReport.DataSources.Add(Rd1)
            'PDFのデータを作成する
            Dim deviceInfo As String
            Dim mimeType As String
            Dim encoding As String
            Dim warnings() As Warning = Nothing
            Dim streamid() As String = Nothing

            Dim btData As Byte()

            ' Render fills mimeType, encoding, streamid and warnings as output parameters and
            ' returns the whole PDF as one byte array.
            btData = ReportViewer1.LocalReport.Render("PDF", deviceInfo, mimeType, encoding, Nothing, streamid, warnings)

            'PDFの出力
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(btData)

            ' Response.End throws a ThreadAbortException. The empty handler for that type keeps
            ' the alert from firing after a successful render.
            Response.End()

            Ds1.Dispose()
            Rd1 = Nothing

        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            ' Writes an alert script into the response instead of rethrowing.
            JMsgBox("Page_Load", ex.Message)
        Finally
            ' Runs on success, on error and on the thread abort from Response.End, so the
            ' connection is closed each time.
            Odbc.Disconnect()
        End Try
    End Sub

    ''' <summary>
    ''' Builds the report query by string concatenation from the page fields. Each tb1 column gets a
    ''' "tb1_" alias, the joined master columns get hm1_, tm1_ and gmN_ prefixes, and values
    ''' computed in .NET are added as quoted literal columns repeated on every row.
    ''' </summary>
    Private Function Sql_Select_Set() As String

        Dim rtn As String = ""

        rtn = "select "

        rtn &= " tb1.TUKI as tb1_TUKI" 'key
        rtn &= ",tb1.N_2 as tb1_N_2"
        rtn &= ",tb1.N_3 as tb1_N_3"
        rtn &= ",tb1.N_4 as tb1_N_4"
        rtn &= ",tb1.N_5 as tb1_N_5"
        rtn &= ",tb1.N_12 as tb1_N_12"
        rtn &= ",tb1.N_13 as tb1_N_13"
        rtn &= ",tb1.N_14 as tb1_N_14"
        rtn &= ",tb1.N_15 as tb1_N_15"
        rtn &= ",tb1.N_22 as tb1_N_22"
        rtn &= ",tb1.N_23 as tb1_N_23"
        rtn &= ",tb1.N_24 as tb1_N_24"
        rtn &= ",tb1.N_25 as tb1_N_25"
        rtn &= ",tb1.N_32 as tb1_N_32"
        rtn &= ",tb1.N_33 as tb1_N_33"
        rtn &= ",tb1.N_34 as tb1_N_34"
        rtn &= ",tb1.N_35 as tb1_N_35"
        rtn &= ",tb1.N_42 as tb1_N_42"
        rtn &= ",tb1.N_43 as tb1_N_43"
        rtn &= ",tb1.N_44 as tb1_N_44"
        rtn &= ",tb1.N_45 as tb1_N_45"
        rtn &= ",tb1.N_52 as tb1_N_52"
        rtn &= ",tb1.N_53 as tb1_N_53"
        rtn &= ",tb1.N_54 as tb1_N_54"
        rtn &= ",tb1.N_55 as tb1_N_55"
        rtn &= ",tb1.N_62 as tb1_N_62"
        rtn &= ",tb1.N_63 as tb1_N_63"
        rtn &= ",tb1.N_64 as tb1_N_64"
        rtn &= ",tb1.N_65 as tb1_N_65"

        rtn &= ",tb1.N_41A as tb1_N_41A"
        rtn &= ",tb1.N_42A as tb1_N_42A"
        rtn &= ",tb1.N_43A as tb1_N_43A"
        rtn &= ",tb1.N_44A as tb1_N_44A"

        rtn &= ",tb1.N_82 as tb1_N_82"
        rtn &= ",tb1.N_83 as tb1_N_83"
        rtn &= ",tb1.N_84 as tb1_N_84"
        rtn &= ",tb1.N_85 as tb1_N_85"

        rtn &= ",tb1.N_900 as tb1_N_900"
        rtn &= ",tb1.N_901 as tb1_N_901"
        rtn &= ",tb1.N_902 as tb1_N_902"
        rtn &= ",tb1.N_903 as tb1_N_903"

        rtn &= ",tb1.NENDO as tb1_NENDO"
        rtn &= ",tb1.TUKI as tb1_TUKI"
        rtn &= ",tb1.TCD as tb1_TCD"
        rtn &= ",tb1.HCD as tb1_HCD"
        rtn &= ",tb1.区分 as tb1_区分"

        rtn &= ",tb1.N_102 as tb1_N_102"
        rtn &= ",tb1.N_103 as tb1_N_103"
        rtn &= ",tb1.N_104 as tb1_N_104"
        rtn &= ",tb1.N_105 as tb1_N_105"

        rtn &= ",tb1.N_111 as tb1_N_111"
        rtn &= ",tb1.N_112 as tb1_N_112"
        rtn &= ",tb1.N_113 as tb1_N_113"
        rtn &= ",tb1.N_114 as tb1_N_114"
        rtn &= ",tb1.N_115 as tb1_N_115"

        rtn &= ",tb1.N_91A as tb1_N_91A"
        rtn &= ",tb1.N_92A as tb1_N_92A"
        rtn &= ",tb1.N_93A as tb1_N_93A"
        rtn &= ",tb1.N_94A as tb1_N_94A"

        rtn &= ",tb1.N_45A as tb1_N_45A"
        rtn &= ",tb1.N_46A as tb1_N_46A"
        rtn &= ",tb1.N_47A as tb1_N_47A"
        rtn &= ",tb1.N_48A as tb1_N_48A"

        rtn &= ",tb1.N_101A as tb1_N_101A"
        rtn &= ",tb1.N_102A as tb1_N_102A"
        rtn &= ",tb1.N_103A as tb1_N_103A"
        rtn &= ",tb1.N_104A as tb1_N_104A"
        rtn &= ",tb1.N_105A as tb1_N_105A"
        rtn &= ",tb1.N_106A as tb1_N_106A"
        rtn &= ",tb1.N_107A as tb1_N_107A"

        rtn &= ",tb1.N_61A as tb1_N_61A"
        rtn &= ",tb1.N_62A as tb1_N_62A"
        rtn &= ",tb1.N_63A as tb1_N_63A"
        rtn &= ",tb1.N_64A as tb1_N_64A"

        ' The era-year text is computed in .NET with spaces removed and embedded as a constant
        ' string.
        rtn &= ",'" & cm.GetWareki(CStr(gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki"

        ' Wareki1 to Wareki5 cover the five following fiscal years and Wareki01 to Wareki05 the
        ' five preceding ones. With gﾈﾝﾄﾞ 2020-04-01, Wareki1 comes from 2021-04-01 and Wareki05
        ' from 2015-04-01.
        rtn &= ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", 1, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki1"
        rtn &= ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", 2, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki2"
        rtn &= ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", 3, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki3"
        rtn &= ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", 4, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki4"
        rtn &= ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", 5, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki5"

        rtn &= ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -1, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki01"
        rtn &= ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -2, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki02"
        rtn &= ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -3, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki03"
        rtn &= ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -4, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki04"
        rtn &= ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -5, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki05"

        rtn &= ", hm1.TNM as hm1_TNM"
        rtn &= ", hm1.HNM as hm1_HNM"
        rtn &= ", tm1.TNM as tm1_TNM"
        ' Shows oldhcd when it is positive, otherwise hcd, zero-padded to three digits; for
        ' example, 5 becomes "005".
        rtn &= ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"

        ' Each of the three GENGO joins picks the era row whose SDATE to EDATE range covers a
        ' date: the fiscal year start, the target month, and stuki. The dates are compared as
        ' yyyyMMdd strings.
        rtn &= ", gm1.GENGO as gm1_GENGO"
        rtn &= ", gm1.SDATE as gm1_SDATE"
        rtn &= ", gm2.GENGO as gm2_GENGO"
        rtn &= ", gm2.SDATE as gm2_SDATE"
        rtn &= ", gm3.GENGO as gm3_GENGO"
        rtn &= ", gm3.SDATE as gm3_SDATE"

        rtn &= ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"

        ' And binds tighter than Or, so three months back applies for insurers 1 to 299, 0 or 999,
        ' and two months back for all others. With gﾈﾝｹﾞﾂ 2020-06-01, insurer 150 gives 2020-03-01
        ' and insurer 300 gives 2020-04-01.
        Dim wstuki As Date = CDate(IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ)))
        ' CStr formats the date in the current culture, so the text the report receives follows
        ' the server's regional settings.
        rtn &= ",'" & CStr(wstuki) & "' as stuki"

        rtn &= " from 別表N as tb1"

        rtn &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"

        rtn &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        rtn &= " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        rtn &= " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        rtn &= " left join GENGO as gm3 on gm3.SDATE <= '" & wstuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & wstuki.ToString("yyyyMMdd") & "'"
        ' Keeps rows for one prefecture, one insurer, the target month and category gikbn1.
        ' Because HCD must also lie between 1 and 887, an insurer number of 0 or above 887 returns
        ' no rows.
        rtn &= "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "  " & " and  " & " tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "  " & " and  " & " tb1.HCD between 001 and 887  " & " and  " & " tb1.TUKI =  '" & CStr(gﾈﾝｹﾞﾂ) & "'  " & " and  " & " tb1.区分 =  " & gikbn1.ToString

        rtn &= " ORDER BY tb1.hcd "

        rtn &= ";"

        Return rtn
    End Function

    ''' <summary>
    ''' Both texts are JavaScript-string-encoded so quotes or line breaks in an exception message
    ''' cannot break the alert literal. They are shown on two lines of a single alert.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim wScript As String = "<script language=javascript>"
        wScript &= "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) + "\n" + HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        wScript &= "</script>"
        Response.Write(wScript)
    End Sub

End Class
End Namespace
