' Renders a PDF report from one ODBC query and streams it to the browser as the page's whole
' response. Page_Load reads the request parameters from the session object "Param" into page
' fields, then Sql_Select_Set builds the query from those fields. The query's rows are bound as
' "DataSet1" to the local report 集V印刷22.rdlc and rendered to PDF. The fields must be filled before
' Sql_Select_Set runs, because it reads them directly.
Imports System.Data.Odbc
Imports Microsoft.Reporting.WebForms

Namespace KLTAN13
Public Class 集V印刷22
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Per-request copies of the session parameters. They are filled on each load and not kept
    ''' between requests.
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
    Dim g年月1 As Date
    Dim g年月2 As Date
    Dim g種別 As String
    Dim gchkkey As String
    Dim gupdchk(8) As String


    Dim cm As New ClsCommon()
    ''' <summary>
    ''' Replaced by the session's Param object in Page_Load; the new instance only exists until
    ''' then.
    ''' </summary>
    Dim pm As New ClsCommon.Param_Struct() ''# 引数渡し用

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Session("Param") Is Nothing Then
            ' Redirect ends the response with a ThreadAbortException by default, so the field
            ' copies below are not reached on timeout.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            Me.pm = Session("Param")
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
        ' Concatenates fixed-width parts: the fiscal year's "yyyy", the month's "yyyyMM", the
        ' prefecture number padded to 2 digits (5 → "05"), the insurer number padded to 3 (12 →
        ' "012") and gdiv padded to 2 (3 → "03").
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        Dim Server_Path As String
        ' Physical path of the application root; the .rdlc file is expected directly under it.
        Server_Path = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath & "/")

        Dim da As OdbcDbIf = New OdbcDbIf()
        Dim ds As New DataSet("DataSet1")
        Dim rds As New ReportDataSource

        Dim strsql As String

        strsql = Sql_Select_Set()

        Try
            '接続
            da.Connect("kokuho")

            'SQL文実行
            ds = da.ExecuteSql3(strsql, -1)

            ' Reset clears any earlier report definition and data sources before the new path and
            ' source are set.
            ReportViewer1.Reset()
            ReportViewer1.LocalReport.ReportPath = Server_Path & "集V印刷22.rdlc"
            ' This name has to match the dataset name defined inside the .rdlc, or the report
            ' finds no data.
            rds.Name = "DataSet1"
            rds.Value = ds.Tables(0)
            ReportViewer1.LocalReport.DataSources.Add(rds)

            ' Render returns the PDF as a byte array. The six Nothing arguments skip the device
            ' info and the optional output values.
            Dim bytes = ReportViewer1.LocalReport.Render(
                "PDF",
                Nothing,
                Nothing,
                Nothing,
                Nothing,
                Nothing,
                Nothing)

            Response.ContentType = "Application/pdf"

            Response.BinaryWrite(bytes)

            ' End stops the page with a ThreadAbortException, so nothing after the binary PDF is
            ' added to the response. The empty Catch below swallows that exception so it does not
            ' reach the general handler.
            Response.End()

            ds.Dispose()
            rds = Nothing

        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            ' Any other failure is shown to the user as a browser alert instead of the PDF.
            JMsgBox("Page_Load", ex.Message)
            Exit Sub
        Finally
            ' Runs on success, on the abort from Response.End and on error, so the connection is
            ' always released.
            da.Disconnect()
        End Try

    End Sub

    ''' <summary>
    ''' Builds one SELECT over 別表集V for the current prefecture, insurer and 区分. The aliases it
    ''' gives, tb1_*, hm1_*, tm1_*, gm1_* to gm3_* and the constant columns, are the field names the
    ''' report binds to.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        Dim strsql As String = ""

        ' SQL文の設定
        strsql = "select "
        strsql = strsql & " tb1.TUKI as tb1_TUKI"           ' 月
        strsql = strsql & ",tb1.TCD as tb1_TCD"             ' 都道府県番号
        strsql = strsql & ",tb1.HCD as tb1_HCD"             ' 保険者番号
        strsql = strsql & ",tb1.V_1 as tb1_V_1"             ' V表１
        strsql = strsql & ",tb1.V_3 as tb1_V_3"             ' V表３
        strsql = strsql & ",tb1.V_4 as tb1_V_4"             ' V表4
        strsql = strsql & ",tb1.V_5 as tb1_V_5"             ' V表5
        strsql = strsql & ",tb1.V_6 as tb1_V_6"             ' V表6
        strsql = strsql & ",tb1.V_12 as tb1_V_12"           ' V表12
        strsql = strsql & ",tb1.V_14 as tb1_V_14"           ' V表14
        strsql = strsql & ",tb1.V_15 as tb1_V_15"           ' V表15
        strsql = strsql & ",tb1.V_16 as tb1_V_16"           ' V表16
        strsql = strsql & ",tb1.V_17 as tb1_V_17"           ' V表17
        strsql = strsql & ",tb1.V_23 as tb1_V_23"           ' V表23
        strsql = strsql & ",tb1.V_25 as tb1_V_25"           ' V表25
        strsql = strsql & ",tb1.V_26 as tb1_V_26"           ' V表26
        strsql = strsql & ",tb1.V_27 as tb1_V_27"           ' V表27
        strsql = strsql & ",tb1.V_28 as tb1_V_28"           ' V表28
        strsql = strsql & ",tb1.V_34 as tb1_V_34"           ' V表34
        strsql = strsql & ",tb1.V_36 as tb1_V_36"           ' V表36
        strsql = strsql & ",tb1.V_37 as tb1_V_37"           ' V表37
        strsql = strsql & ",tb1.V_38 as tb1_V_38"           ' V表38
        strsql = strsql & ",tb1.V_39 as tb1_V_39"           ' V表39
        strsql = strsql & ",tb1.V_45 as tb1_V_45"           ' V表45
        strsql = strsql & ",tb1.V_47 as tb1_V_47"           ' V表47
        strsql = strsql & ",tb1.V_48 as tb1_V_48"           ' V表48
        strsql = strsql & ",tb1.V_49 as tb1_V_49"           ' V表49
        strsql = strsql & ",tb1.V_50 as tb1_V_50"           ' V表50
        strsql = strsql & ",tb1.V_56 as tb1_V_56"           ' V表56
        strsql = strsql & ",tb1.V_58 as tb1_V_58"           ' V表58
        strsql = strsql & ",tb1.V_59 as tb1_V_59"           ' V表59
        strsql = strsql & ",tb1.V_60 as tb1_V_60"           ' V表60
        strsql = strsql & ",tb1.V_61 as tb1_V_61"           ' V表61
        strsql = strsql & ",tb1.V_67 as tb1_V_67"           ' V表67
        strsql = strsql & ",tb1.V_69 as tb1_V_69"           ' V表69
        strsql = strsql & ",tb1.V_70 as tb1_V_70"           ' V表70
        strsql = strsql & ",tb1.V_71 as tb1_V_71"           ' V表71
        strsql = strsql & ",tb1.V_72 as tb1_V_72"           ' V表72
        strsql = strsql & ",tb1.V_51A as tb1_V_51A"         ' V表51A
        strsql = strsql & ",tb1.V_52A as tb1_V_52A"         ' V表52A
        strsql = strsql & ",tb1.V_53A as tb1_V_53A"         ' V表53A
        strsql = strsql & ",tb1.V_54A as tb1_V_54A"         ' V表54A
        strsql = strsql & ",tb1.V_55A as tb1_V_55A"         ' V表55A
        strsql = strsql & ",tb1.V_89 as tb1_V_89"           ' V表89
        strsql = strsql & ",tb1.V_91 as tb1_V_91"           ' V表91
        strsql = strsql & ",tb1.V_92 as tb1_V_92"           ' V表92
        strsql = strsql & ",tb1.V_93 as tb1_V_93"           ' V表93
        strsql = strsql & ",tb1.V_94 as tb1_V_94"           ' V表94
        strsql = strsql & ",tb1.V_300 as tb1_V_300"         ' V表300
        strsql = strsql & ",tb1.V_301 as tb1_V_301"         ' V表301
        strsql = strsql & ",tb1.V_302 as tb1_V_302"         ' V表302
        strsql = strsql & ",tb1.V_303 as tb1_V_303"         ' V表303
        strsql = strsql & ",tb1.V_305 as tb1_V_305"         ' V表305
        strsql = strsql & ",tb1.区分 as tb1_区分"           ' 区分
        strsql = strsql & ",tb1.V_91A as tb1_V_91A"         ' V表91A
        strsql = strsql & ",tb1.V_92A as tb1_V_92A"         ' V表92A
        strsql = strsql & ",tb1.V_93A as tb1_V_93A"         ' V表93A
        strsql = strsql & ",tb1.V_94A as tb1_V_94A"         ' V表94A
        strsql = strsql & ",tb1.V_96A as tb1_V_96A"         ' V表96A
        strsql = strsql & ",tb1.V_56A as tb1_V_56A"         ' V表56A
        strsql = strsql & ",tb1.V_57A as tb1_V_57A"         ' V表57A
        strsql = strsql & ",tb1.V_58A as tb1_V_58A"         ' V表58A
        strsql = strsql & ",tb1.V_59A as tb1_V_59A"         ' V表59A
        strsql = strsql & ",tb1.V_60A as tb1_V_60A"         ' V表60A
        strsql = strsql & ",tb1.V_61A as tb1_V_61A"         ' V表61A
        strsql = strsql & ",tb1.V_62A as tb1_V_62A"         ' V表62A
        strsql = strsql & ",tb1.V_63A as tb1_V_63A"         ' V表63A
        strsql = strsql & ",tb1.V_64A as tb1_V_64A"         ' V表64A
        strsql = strsql & ",tb1.V_65A as tb1_V_65A"         ' V表65A
        ' Values computed here are embedded as string literals, so every result row carries the
        ' same header text for the report.
        strsql = strsql & ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"    ' 和暦年度
        ' Doubling single quotes keeps the text a single SQL string literal.
        strsql = strsql & ",'" & Replace(g種別, "'", "''") & "' as 種別"                      ' 種別
        strsql = strsql & ",'" & cm.GetWarekiR(g年月1).Replace(" ", "") & "年" & g年月1.ToString("M月") & "' as 年月1"      ' 和暦年月1
        strsql = strsql & ",'" & cm.GetWarekiR(g年月2).Replace(" ", "") & "年" & g年月2.ToString("M月") & "' as 年月2"      ' 和暦年月2
        ' One month before each chosen month, so the report can label the preceding month next to
        ' it.
        Dim s_nengetsu As Date = DateAdd("M", -1, g年月1)
        Dim s_nengetsu2 As Date = DateAdd("M", -1, g年月2)
        strsql = strsql & ",'" & cm.GetWarekiR(s_nengetsu).Replace(" ", "") & "年" & s_nengetsu.ToString("M月") & "' as 年月11"      ' 和暦年月1-1
        strsql = strsql & ",'" & cm.GetWarekiR(s_nengetsu2).Replace(" ", "") & "年" & s_nengetsu2.ToString("M月") & "' as 年月21"      ' 和暦年月2-1

        strsql = strsql & ", hm1.TNM as hm1_TNM"
        strsql = strsql & ", hm1.HNM as hm1_HNM"
        strsql = strsql & ", tm1.TNM as tm1_TNM"
        ' Shows the old insurer code when one is set (> 0), otherwise the current code,
        ' zero-padded to three digits (7 → "007").
        strsql = strsql & ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"

        strsql = strsql & ", gm1.GENGO as gm1_GENGO"
        strsql = strsql & ", gm1.SDATE as gm1_SDATE"

        strsql = strsql & ", gm2.GENGO as gm2_GENGO"
        strsql = strsql & ", gm2.SDATE as gm2_SDATE"

        strsql = strsql & ", gm3.GENGO as gm3_GENGO"
        strsql = strsql & ", gm3.SDATE as gm3_SDATE"
        ' The 区分名 text is quote-escaped the same way as 種別 before being embedded.
        strsql = strsql & ",'" & CStr(cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ)).Replace("'", "''") & "' as 区分名"
        ' VB's And binds tighter than Or, so the test is (1 ≤ HCD ≤ 299) Or HCD = 0 Or HCD = 999.
        ' Those insurers get a start month three months before gﾈﾝｹﾞﾂ, and all others get two
        ' months before. For example, HCD 150 goes back 3 months and HCD 300 goes back 2.
        Dim sdate As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        strsql = strsql & ",'" & CStr(sdate) & "' as stuki"
        strsql = strsql & " from 別表集V as tb1"
        strsql = strsql & " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        strsql = strsql & " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        ' Each GENGO join picks the era row whose SDATE..EDATE range contains the date. yyyyMMdd
        ' strings sort in date order, so the string comparison works. gm1 uses the fiscal year,
        ' gm2 the month and gm3 the start month from above. If no row matches, the columns are
        ' null, and overlapping rows would multiply the result rows.
        strsql = strsql & " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        strsql = strsql & " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        strsql = strsql & " left join GENGO as gm3 on gm3.SDATE <= '" & sdate.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & sdate.ToString("yyyyMMdd") & "'"

        ' The numeric parameters are appended unquoted as integer comparisons.
        strsql = strsql & "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString
        strsql = strsql & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString
        strsql = strsql & "   and   tb1.区分 =  " & gikbn1.ToString
        strsql = strsql & " ORDER BY tb1.hcd "


        strsql = strsql & ";"

        Sql_Select_Set = strsql
    End Function
    ''' <summary>
    ''' Writes an alert script into the response. JavaScriptStringEncode escapes quotes and line
    ''' breaks in both messages, so they stay inside the single-quoted string, and the \n puts them
    ''' on separate lines of the alert.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim strScr As String
        strScr = "<script language=javascript>"
        strScr = strScr & "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        strScr = strScr & "</script>"

        Call Response.Write(strScr)
    End Sub
End Class
End Namespace
