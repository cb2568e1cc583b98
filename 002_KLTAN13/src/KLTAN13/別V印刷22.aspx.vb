' Builds a PDF of one 別表V report for the prefecture, insurer, month, fiscal year and category held
' in the session parameter block, and sends it straight to the browser. Page_Load copies the
' session values into fields, and Sql_Select_Set reads them to build one SELECT. The query runs
' over ODBC, and its first table feeds the local RDLC report, which is rendered to PDF bytes. An
' error other than the thread abort from Response.End is shown through JMsgBox, and the connection
' is closed in Finally on every path through the Try.
Imports System.Data.Odbc
Imports Microsoft.Reporting.WebForms

Namespace KLTAN13
Public Class 別V印刷22
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' These fields are copied from the session Param_Struct at the start of each load, so they
    ''' only hold values for the current request.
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
    Private gupdchk(8) As String

    ''' <summary>
    ''' cm supplies the era-year strings and the category name used in the query; pm receives the
    ''' session parameter block.
    ''' </summary>
    Dim cm As New ClsCommon()
    Dim pm As New ClsCommon.Param_Struct

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' With no session block the user is sent to the login page in timeout mode;
        ' Response.Redirect ends the response, so the copying below does not run against an empty
        ' structure.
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
        ' Key layout is the 4-digit fiscal year, the yyyyMM target month, the prefecture as 2
        ' digits, the insurer as 3 digits and gdiv as 2 digits, 17 characters in all; prefecture
        ' 5, insurer 12 and gdiv 1 give the code part "05" "012" "01".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        Dim rpt_path As String
        Dim Sql1 As String
        Dim db1 As OdbcDbIf
        Dim ds As DataSet
        Dim rds As ReportDataSource

        ' Physical path of the application root; the .rdlc layout file is expected to sit directly
        ' in it.
        rpt_path = HttpContext.Current.Server.MapPath(Request.ApplicationPath + "/")

        db1 = New OdbcDbIf
        ds = New DataSet("DataSet1")
        rds = New ReportDataSource
        Sql1 = Sql_Select_Set()

        Try
            db1.Connect("kokuho")
            ' Only the first table of the returned DataSet is bound to the report.
            ds = db1.ExecuteSql3(Sql1, -1)

            ' Reset clears any earlier report definition and data sources before the path and data
            ' are set again.
            ReportViewer1.Reset()
            ReportViewer1.LocalReport.ReportPath = rpt_path + "別V印刷22.rdlc" '作成したレポートレイアウトの格納場所を設定
            ' This name must match the data set name defined inside the .rdlc, or rendering fails
            ' because the report cannot find its data.
            rds.Name = "DataSet1"
            rds.Value = ds.Tables(0)
            ReportViewer1.LocalReport.DataSources.Add(rds)

            ' Renders with default device info and no page-range options, returning the whole PDF
            ' as one byte array.
            Dim bytes As Byte() = ReportViewer1.LocalReport.Render(
            "PDF", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

            ds.Dispose()
            rds = Nothing

            '「PDF」で画面に表示（エクスポート）
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(bytes)
            ' Response.End raises ThreadAbortException, which the empty handler below absorbs so a
            ' successful download is not reported as an error.
            Response.End()

        Catch ex As Threading.ThreadAbortException

        Catch ex As Exception
            ' Any other failure appears as a browser alert; Finally still disconnects.
            JMsgBox("Page_Load", ex.Message)
            Exit Sub
        Finally
            db1.Disconnect()
        End Try
    End Sub

    ''' <summary>
    ''' Returns the full SELECT as one string, with every filter value and computed label embedded
    ''' as a literal. Every row therefore carries the same era-year labels, category name and stuki.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        Dim strResult As String = ""
        strResult = "select "

        strResult = strResult + " tb1.TUKI as tb1_TUKI"
        strResult = strResult + ",tb1.NENDO as tb1_NENDO"
        strResult = strResult + ",tb1.TUKI as tb1_TUKI"
        strResult = strResult + ",tb1.TCD as tb1_TCD"
        strResult = strResult + ",tb1.HCD as tb1_HCD"
        strResult = strResult + ",tb1.V_900 as tb1_V_900"
        strResult = strResult + ",tb1.V_901 as tb1_V_901"
        strResult = strResult + ",tb1.V_902 as tb1_V_902"
        strResult = strResult + ",tb1.V_903 as tb1_V_903"
        strResult = strResult + ",tb1.V_1 as tb1_V_1"
        strResult = strResult + ",tb1.V_3 as tb1_V_3"
        strResult = strResult + ",tb1.V_4 as tb1_V_4"
        strResult = strResult + ",tb1.V_5 as tb1_V_5"
        strResult = strResult + ",tb1.V_6 as tb1_V_6"
        strResult = strResult + ",tb1.V_12 as tb1_V_12"
        strResult = strResult + ",tb1.V_14 as tb1_V_14"
        strResult = strResult + ",tb1.V_15 as tb1_V_15"
        strResult = strResult + ",tb1.V_16 as tb1_V_16"
        strResult = strResult + ",tb1.V_17 as tb1_V_17"
        strResult = strResult + ",tb1.V_23 as tb1_V_23"
        strResult = strResult + ",tb1.V_25 as tb1_V_25"
        strResult = strResult + ",tb1.V_26 as tb1_V_26"
        strResult = strResult + ",tb1.V_27 as tb1_V_27"
        strResult = strResult + ",tb1.V_28 as tb1_V_28"
        strResult = strResult + ",tb1.V_34 as tb1_V_34"
        strResult = strResult + ",tb1.V_36 as tb1_V_36"
        strResult = strResult + ",tb1.V_37 as tb1_V_37"
        strResult = strResult + ",tb1.V_38 as tb1_V_38"
        strResult = strResult + ",tb1.V_39 as tb1_V_39"
        strResult = strResult + ",tb1.V_45 as tb1_V_45"
        strResult = strResult + ",tb1.V_47 as tb1_V_47"
        strResult = strResult + ",tb1.V_48 as tb1_V_48"
        strResult = strResult + ",tb1.V_49 as tb1_V_49"
        strResult = strResult + ",tb1.V_50 as tb1_V_50"
        strResult = strResult + ",tb1.V_56 as tb1_V_56"
        strResult = strResult + ",tb1.V_58 as tb1_V_58"
        strResult = strResult + ",tb1.V_59 as tb1_V_59"
        strResult = strResult + ",tb1.V_60 as tb1_V_60"
        strResult = strResult + ",tb1.V_61 as tb1_V_61"
        strResult = strResult + ",tb1.V_67 as tb1_V_67"
        strResult = strResult + ",tb1.V_69 as tb1_V_69"
        strResult = strResult + ",tb1.V_70 as tb1_V_70"
        strResult = strResult + ",tb1.V_71 as tb1_V_71"
        strResult = strResult + ",tb1.V_72 as tb1_V_72"
        strResult = strResult + ",tb1.V_51A as tb1_V_51A"
        strResult = strResult + ",tb1.V_52A as tb1_V_52A"
        strResult = strResult + ",tb1.V_53A as tb1_V_53A"
        strResult = strResult + ",tb1.V_54A as tb1_V_54A"
        strResult = strResult + ",tb1.V_55A as tb1_V_55A"
        strResult = strResult + ",tb1.V_89 as tb1_V_89"
        strResult = strResult + ",tb1.V_91 as tb1_V_91"
        strResult = strResult + ",tb1.V_92 as tb1_V_92"
        strResult = strResult + ",tb1.V_93 as tb1_V_93"
        strResult = strResult + ",tb1.V_94 as tb1_V_94"

        strResult = strResult + ",tb1.V_300 as tb1_V_300"
        strResult = strResult + ",tb1.V_301 as tb1_V_301"
        strResult = strResult + ",tb1.V_302 as tb1_V_302"
        strResult = strResult + ",tb1.V_303 as tb1_V_303"
        strResult = strResult + ",tb1.V_305 as tb1_V_305"
        strResult = strResult + ",tb1.区分 as tb1_区分"
        strResult = strResult + ",tb1.V_91A as tb1_V_91A"
        strResult = strResult + ",tb1.V_92A as tb1_V_92A"
        strResult = strResult + ",tb1.V_93A as tb1_V_93A"
        strResult = strResult + ",tb1.V_94A as tb1_V_94A"
        strResult = strResult + ",tb1.V_96A as tb1_V_96A"
        strResult = strResult + ",tb1.V_56A as tb1_V_56A"
        strResult = strResult + ",tb1.V_57A as tb1_V_57A"
        strResult = strResult + ",tb1.V_58A as tb1_V_58A"
        strResult = strResult + ",tb1.V_59A as tb1_V_59A"
        strResult = strResult + ",tb1.V_60A as tb1_V_60A"
        strResult = strResult + ",tb1.V_61A as tb1_V_61A"
        strResult = strResult + ",tb1.V_62A as tb1_V_62A"
        strResult = strResult + ",tb1.V_63A as tb1_V_63A"
        strResult = strResult + ",tb1.V_64A as tb1_V_64A"
        strResult = strResult + ",tb1.V_65A as tb1_V_65A"

        ' Era year of the fiscal year itself, followed by era labels for one to five years after
        ' it and one to five years before it, each with spaces removed.
        strResult = strResult + ",'" + cm.GetWareki(CStr(gﾈﾝﾄﾞ)).Replace(" ", "") + "' as Wareki"

        strResult = strResult + ",'" + cm.GetWarekiR(CStr(DateAdd("yyyy", 1, gﾈﾝﾄﾞ))).Replace(" ", "") + "' as Wareki1"
        strResult = strResult + ",'" + cm.GetWarekiR(CStr(DateAdd("yyyy", 2, gﾈﾝﾄﾞ))).Replace(" ", "") + "' as Wareki2"
        strResult = strResult + ",'" + cm.GetWarekiR(CStr(DateAdd("yyyy", 3, gﾈﾝﾄﾞ))).Replace(" ", "") + "' as Wareki3"
        strResult = strResult + ",'" + cm.GetWarekiR(CStr(DateAdd("yyyy", 4, gﾈﾝﾄﾞ))).Replace(" ", "") + "' as Wareki4"
        strResult = strResult + ",'" + cm.GetWarekiR(CStr(DateAdd("yyyy", 5, gﾈﾝﾄﾞ))).Replace(" ", "") + "' as Wareki5"

        strResult = strResult + ",'" + cm.GetWarekiR(CStr(DateAdd("yyyy", -1, gﾈﾝﾄﾞ))).Replace(" ", "") + "' as Wareki01"
        strResult = strResult + ",'" + cm.GetWarekiR(CStr(DateAdd("yyyy", -2, gﾈﾝﾄﾞ))).Replace(" ", "") + "' as Wareki02"
        strResult = strResult + ",'" + cm.GetWarekiR(CStr(DateAdd("yyyy", -3, gﾈﾝﾄﾞ))).Replace(" ", "") + "' as Wareki03"
        strResult = strResult + ",'" + cm.GetWarekiR(CStr(DateAdd("yyyy", -4, gﾈﾝﾄﾞ))).Replace(" ", "") + "' as Wareki04"
        strResult = strResult + ",'" + cm.GetWarekiR(CStr(DateAdd("yyyy", -5, gﾈﾝﾄﾞ))).Replace(" ", "") + "' as Wareki05"

        strResult = strResult + ", hm1.TNM as hm1_TNM"
        strResult = strResult + ", hm1.HNM as hm1_HNM"
        strResult = strResult + ", tm1.TNM as tm1_TNM"
        ' Three-digit insurer code that prefers oldhcd when it is positive: oldhcd 7 gives "007",
        ' while oldhcd 0 or null falls back to hcd.
        strResult = strResult + ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"

        ' gm1, gm2 and gm3 are the era rows whose SDATE–EDATE span contains the fiscal-year date,
        ' the target month and dmtuki, compared as yyyyMMdd strings.
        strResult = strResult + ", gm1.GENGO as gm1_GENGO"
        strResult = strResult + ", gm1.SDATE as gm1_SDATE"
        strResult = strResult + ", gm2.GENGO as gm2_GENGO"
        strResult = strResult + ", gm2.SDATE as gm2_SDATE"
        strResult = strResult + ", gm3.GENGO as gm3_GENGO"
        strResult = strResult + ", gm3.SDATE as gm3_SDATE"

        ' Category label worked out in VB from gikbn1 and the target month.
        strResult = strResult + ",'" + cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) + "' as 区分名"


        Dim dmtuki As Date
        ' Insurer number 0, 1–299 or 999 steps back three months from the target month, and any
        ' other number steps back two; insurer 150 gives target minus 3 months, insurer 300 gives
        ' minus 2. IIf evaluates both DateAdd calls before choosing one.
        dmtuki = IIf((gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299) Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' dmtuki becomes text through the default Date-to-String conversion, so its format follows
        ' the current culture.
        strResult = strResult + ",'" + dmtuki + "' as stuki"

        ' Left joins keep every matching 別表V row even without master data; the master columns are
        ' then null.
        strResult = strResult + " from 別表V as tb1"
        strResult = strResult + " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        strResult = strResult + " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        strResult = strResult + " left join GENGO as gm1 on gm1.SDATE <= '" + gﾈﾝﾄﾞ.ToString("yyyyMMdd") + "' AND gm1.EDATE >= '" + gﾈﾝﾄﾞ.ToString("yyyyMMdd") + "'"
        strResult = strResult + " left join GENGO as gm2 on gm2.SDATE <= '" + gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") + "' AND gm2.EDATE >= '" + gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") + "'"
        strResult = strResult + " left join GENGO as gm3 on gm3.SDATE <= '" + dmtuki.ToString("yyyyMMdd") + "' AND gm3.EDATE >= '" + dmtuki.ToString("yyyyMMdd") + "'"

        ' Rows must match both the session prefecture and insurer, and HCD must also fall between
        ' 1 and 887, so an insurer outside that range yields no rows and an empty report. TUKI and
        ' NENDO are compared with the dates turned to text by concatenation.
        strResult = strResult + "  where tb1.TCD =  " + gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() + "   and   tb1.HCD =  " + gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() _
            + "   and   tb1.HCD between 001 and 887" _
            + "   and   tb1.TUKI =  '" + gﾈﾝｹﾞﾂ + "'   and   tb1.NENDO =  '" + gﾈﾝﾄﾞ + "'   and   tb1.区分 =  " + gikbn1.ToString()
        strResult = strResult + " ORDER BY tb1.hcd "
        strResult = strResult + ";"

        Return strResult

    End Function

    ''' <summary>
    ''' Writes an inline script that shows an alert with the two messages on separate lines;
    ''' JavaScriptStringEncode escapes quotes and line breaks so exception text cannot end the
    ''' string literal early.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim sbMsg As String
        sbMsg = "<script language=javascript>"
        sbMsg = sbMsg + "alert('" + HttpUtility.JavaScriptStringEncode(pMsg1) + "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        sbMsg = sbMsg & "</script>"
        Response.Write(sbMsg)
    End Sub


End Class
End Namespace
