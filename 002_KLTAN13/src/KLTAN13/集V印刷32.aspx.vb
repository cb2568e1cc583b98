' Builds a PDF report for one prefecture, insurer and category and sends it as the page response.
' Page_Load copies the session's parameter struct into page fields, and Sql_Select_Set reads those
' fields to build the query. The query runs over ODBC, and its first table feeds the RDLC report,
' which is rendered to PDF bytes. Any error other than the thread abort raised by Response.End is
' shown to the user as a script alert.
Imports System.Data.Odbc
Imports Microsoft.Reporting.WebForms
Imports iTextSharp.text.pdf
Imports iTextSharp.text

Namespace KLTAN13
Public Class 集V印刷32
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' These fields are filled from the session parameters on every load. Sql_Select_Set reads
    ''' them, so they must be assigned before it is called.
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
    Private g年月1 As Date
    Private g年月2 As Date
    Private g種別 As String

    Private gchkkey As String

    Private gupdchk(8) As String
    ''' <summary>
    ''' Helper that supplies the era-date strings and the category name placed in the query.
    ''' </summary>
    Private cm As New ClsCommon
    Private pm As ClsCommon.Param_Struct = New ClsCommon.Param_Struct


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' With no session parameters, the user is sent to the login page in timeout mode. The
        ' one-argument Redirect ends the response, so the rest of the method does not run.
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
        g年月1 = pm.g年月1
        g年月2 = pm.g年月2
        g種別 = pm.g種別


        ' Example: year 2023-04-01, month 2023-06, prefecture 13, insurer 5, div 1 gives "2023" &
        ' "202306" & "13" & "005" & "01" = "20232023061300501".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")


        Dim svrPath As String
        ' This is the physical root folder of the application, where the .rdlc file is looked up.
        svrPath = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath & "/")


        Dim Db1 As New OdbcDbIf
        Dim DataSet1 = New DataSet("DataSet1")
        Dim rptDs As New ReportDataSource
        Dim SQLtext As String

        SQLtext = ""
        SQLtext = Sql_Select_Set()

        Try
            Db1.Connect("kokuho")
            DataSet1 = Db1.ExecuteSql3(SQLtext, -1)

            ' Reset clears any earlier report definition and data sources, so the source added
            ' below is the only one.
            ReportViewer1.Reset()

            ReportViewer1.LocalReport.ReportPath = svrPath & "集V印刷32.rdlc"
            ' This name has to match the dataset name declared inside the .rdlc, or the report
            ' finds no data.
            rptDs.Name = "DataSet1"
            rptDs.Value = DataSet1.Tables(0)

            ReportViewer1.LocalReport.DataSources.Add(rptDs)

            Dim PDFbyte As Byte()
            PDFbyte = ReportViewer1.LocalReport.Render("PDF")
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(PDFbyte)
            ' Response.End throws ThreadAbortException, so the two lines after it are not reached.
            ' The first Catch swallows that exception so it is not reported as an error, and
            ' Finally still disconnects.
            Response.End()

            DataSet1.Dispose()
            rptDs = Nothing
        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            ' Any other failure, such as a connect, query or render error, becomes a browser alert
            ' instead of a PDF.
            JMsgBox("Page_Load", ex.Message)
            Exit Sub
        Finally
            Db1.Disconnect()
        End Try


    End Sub

    ''' <summary>
    ''' Builds the query by string concatenation, with every filter value written inline as a
    ''' literal. Each tb1 column is aliased with a tb1_ prefix, and the report fields bind to those
    ''' names.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        '//SQL文　作成

        Dim pSql As String = ""

        pSql = "select "
        pSql = pSql & " tb1.TUKI as tb1_TUKI"
        pSql = pSql & ",tb1.TCD as tb1_TCD"
        pSql = pSql & ",tb1.HCD as tb1_HCD"
        pSql = pSql & ",tb1.区分 as tb1_区分"
        pSql = pSql & ",tb1.V_1 as tb1_V_1"
        pSql = pSql & ",tb1.V_3 as tb1_V_3"
        pSql = pSql & ",tb1.V_4 as tb1_V_4"
        pSql = pSql & ",tb1.V_5 as tb1_V_5"
        pSql = pSql & ",tb1.V_6 as tb1_V_6"
        pSql = pSql & ",tb1.V_12 as tb1_V_12"
        pSql = pSql & ",tb1.V_14 as tb1_V_14"
        pSql = pSql & ",tb1.V_15 as tb1_V_15"
        pSql = pSql & ",tb1.V_16 as tb1_V_16"
        pSql = pSql & ",tb1.V_17 as tb1_V_17"
        pSql = pSql & ",tb1.V_23 as tb1_V_23"
        pSql = pSql & ",tb1.V_25 as tb1_V_25"
        pSql = pSql & ",tb1.V_26 as tb1_V_26"
        pSql = pSql & ",tb1.V_27 as tb1_V_27"
        pSql = pSql & ",tb1.V_28 as tb1_V_28"
        pSql = pSql & ",tb1.V_34 as tb1_V_34"
        pSql = pSql & ",tb1.V_36 as tb1_V_36"
        pSql = pSql & ",tb1.V_37 as tb1_V_37"
        pSql = pSql & ",tb1.V_38 as tb1_V_38"
        pSql = pSql & ",tb1.V_39 as tb1_V_39"
        pSql = pSql & ",tb1.V_45 as tb1_V_45"
        pSql = pSql & ",tb1.V_47 as tb1_V_47"
        pSql = pSql & ",tb1.V_48 as tb1_V_48"
        pSql = pSql & ",tb1.V_49 as tb1_V_49"
        pSql = pSql & ",tb1.V_50 as tb1_V_50"
        pSql = pSql & ",tb1.V_56 as tb1_V_56"
        pSql = pSql & ",tb1.V_58 as tb1_V_58"
        pSql = pSql & ",tb1.V_59 as tb1_V_59"
        pSql = pSql & ",tb1.V_60 as tb1_V_60"
        pSql = pSql & ",tb1.V_61 as tb1_V_61"
        pSql = pSql & ",tb1.V_67 as tb1_V_67"
        pSql = pSql & ",tb1.V_69 as tb1_V_69"
        pSql = pSql & ",tb1.V_70 as tb1_V_70"
        pSql = pSql & ",tb1.V_71 as tb1_V_71"
        pSql = pSql & ",tb1.V_72 as tb1_V_72"
        pSql = pSql & ",tb1.V_51A as tb1_V_51A"
        pSql = pSql & ",tb1.V_52A as tb1_V_52A"
        pSql = pSql & ",tb1.V_53A as tb1_V_53A"
        pSql = pSql & ",tb1.V_54A as tb1_V_54A"
        pSql = pSql & ",tb1.V_55A as tb1_V_55A"
        pSql = pSql & ",tb1.V_89 as tb1_V_89"
        pSql = pSql & ",tb1.V_91 as tb1_V_91"
        pSql = pSql & ",tb1.V_92 as tb1_V_92"
        pSql = pSql & ",tb1.V_93 as tb1_V_93"
        pSql = pSql & ",tb1.V_94 as tb1_V_94"
        pSql = pSql & ",tb1.V_300 as tb1_V_300"
        pSql = pSql & ",tb1.V_301 as tb1_V_301"
        pSql = pSql & ",tb1.V_302 as tb1_V_302"
        pSql = pSql & ",tb1.V_303 as tb1_V_303"
        pSql = pSql & ",tb1.V_305 as tb1_V_305"

        pSql = pSql & ",tb1.V_91A as tb1_V_91A"
        pSql = pSql & ",tb1.V_92A as tb1_V_92A"
        pSql = pSql & ",tb1.V_93A as tb1_V_93A"
        pSql = pSql & ",tb1.V_94A as tb1_V_94A"
        pSql = pSql & ",tb1.V_96A as tb1_V_96A"
        pSql = pSql & ",tb1.V_56A as tb1_V_56A"
        pSql = pSql & ",tb1.V_57A as tb1_V_57A"
        pSql = pSql & ",tb1.V_58A as tb1_V_58A"
        pSql = pSql & ",tb1.V_59A as tb1_V_59A"
        pSql = pSql & ",tb1.V_60A as tb1_V_60A"
        pSql = pSql & ",tb1.V_61A as tb1_V_61A"
        pSql = pSql & ",tb1.V_62A as tb1_V_62A"
        pSql = pSql & ",tb1.V_63A as tb1_V_63A"
        pSql = pSql & ",tb1.V_64A as tb1_V_64A"
        pSql = pSql & ",tb1.V_65A as tb1_V_65A"
        pSql = pSql & ",tb1.V_121A as tb1_V_121A"
        pSql = pSql & ",tb1.V_122A as tb1_V_122A"
        pSql = pSql & ",tb1.V_123A as tb1_V_123A"
        pSql = pSql & ",tb1.V_124A as tb1_V_124A"
        pSql = pSql & ",tb1.V_125A as tb1_V_125A"
        pSql = pSql & ",tb1.V_130A as tb1_V_130A"
        pSql = pSql & ",tb1.V_129A as tb1_V_129A"
        pSql = pSql & ",tb1.V_128A as tb1_V_128A"
        pSql = pSql & ",tb1.V_127A as tb1_V_127A"
        pSql = pSql & ",tb1.V_126A as tb1_V_126A"

        ' These literal columns hold the same value on every row and give the report its heading
        ' texts. Spaces are stripped from the era strings.
        pSql = pSql & ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        ' Single quotes are doubled so the value cannot end the SQL string literal early.
        pSql = pSql & ",'" & Replace(g種別, "'", "''") & "' as 種別"
        pSql = pSql & ",'" & cm.GetWarekiR(g年月1).Replace(" ", "") & "年" & g年月1.ToString("M月") & "' as 年月1"
        pSql = pSql & ",'" & cm.GetWarekiR(g年月2).Replace(" ", "") & "年" & g年月2.ToString("M月") & "' as 年月2"

        ' These are the months before each range bound. Example: g年月1 of 2024-01 gives 2023-12,
        ' labelled with the era year and "12月" as 年月11.
        Dim gf As Date = DateAdd("M", -1, g年月1)
        Dim gF2 As Date = DateAdd("M", -1, g年月2)

        pSql = pSql & ",'" & cm.GetWarekiR(gf).Replace(" ", "") & "年" & gf.ToString("M月") & "' as 年月11"
        pSql = pSql & ",'" & cm.GetWarekiR(gF2).Replace(" ", "") & "年" & gF2.ToString("M月") & "' as 年月21"


        pSql = pSql & ", hm1.TNM as hm1_TNM"
        pSql = pSql & ", hm1.HNM as hm1_HNM"
        pSql = pSql & ", tm1.TNM as tm1_TNM"
        ' When an old insurer code is present, it is shown instead of the current one, padded to
        ' three digits. Example: oldhcd 7 gives "007"; oldhcd 0 falls back to hcd.
        pSql = pSql & ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        pSql = pSql & ", gm1.GENGO as gm1_GENGO"
        pSql = pSql & ", gm1.SDATE as gm1_SDATE"
        pSql = pSql & ", gm2.GENGO as gm2_GENGO"
        pSql = pSql & ", gm2.SDATE as gm2_SDATE"
        pSql = pSql & ", gm3.GENGO as gm3_GENGO"
        pSql = pSql & ", gm3.SDATE as gm3_SDATE"

        pSql = pSql & ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"
        Dim stuki As Date
        ' And binds tighter than Or, so the test is insurer 1–299, or 0, or 999. Those insurers
        ' get the month three months before gﾈﾝｹﾞﾂ; all others get two months before. Example:
        ' with June 2024, insurer 150 gives March 2024, and insurer 301 gives April 2024.
        stuki = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' stuki uses the default Date-to-string conversion, so its text follows the server's
        ' culture.
        pSql = pSql & ",'" & stuki & "' as stuki"
        pSql = pSql & " from 別表集V as tb1"
        ' Left joins keep every tb1 row even when no master row matches. In that case the master
        ' columns come back null.
        pSql = pSql & " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and " & " hm1.HCD = tb1.HCD"
        pSql = pSql & " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' Each GENGO join picks the era row whose SDATE–EDATE range contains, in turn, the
        ' fiscal-year date, the processing month and stuki. The dates are compared as yyyyMMdd
        ' strings.
        pSql = pSql & " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        pSql = pSql & " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        pSql = pSql & " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"


        '//帳票固有設定
        pSql = pSql & "  where tb1.TCD = " & " " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " " & "  and " & "  tb1.HCD = " & " " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " " & "  and " & "  tb1.区分 = " & " " & gikbn1.ToString

        ' Only one TCD, HCD and 区分 combination is selected, so this orders the matching rows by
        ' insurer code.
        pSql = pSql & " ORDER BY tb1.hcd "
        pSql = pSql & ";"


        Return pSql

    End Function




    ''' <summary>
    ''' Writes an inline script that shows an alert with the two messages. JavaScriptStringEncode
    ''' escapes quotes and line breaks so the text stays inside the JavaScript string, and the
    ''' literal \n puts the second message on its own line.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim pMsg As String

        pMsg = "<script language=javascript>"
        pMsg = pMsg & "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        pMsg = pMsg & "</script>"
        Response.Write(pMsg)
    End Sub



End Class
End Namespace
