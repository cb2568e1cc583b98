' Produces the 集N印刷32.rdlc PDF for one prefecture, insurer and category taken from the session
' parameter block. Page_Load stores the parameters in fields, and Sql_Select_Set reads those
' fields to build one SELECT of 別表集N columns, including N_5, together with insurer, prefecture and
' era master data. The rows are bound as "DataSet1", rendered, and sent as the whole response
' body. Errors appear as a script alert, and the connection is closed in Finally.
Imports System.Data
Imports System.Data.Odbc
Imports Microsoft.Reporting.WebForms
Imports System.Web
Imports KLTAN13.OdbcDbIf

Namespace KLTAN13
Public Class 集N印刷32
    Inherits System.Web.UI.Page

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


    ''' <summary>
    ''' Concatenation of the fiscal year, month, prefecture, insurer and gdiv, each padded to a
    ''' fixed number of digits, built once per request in Page_Load.
    ''' </summary>
    Private gchkkey As String
    Private gupdchk(8) As String
    Private cm As New ClsCommon
    Private pm As New ClsCommon.Param_Struct

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Session("Param") Is Nothing Then
            ' A missing parameter block means the session has ended. Response.Redirect ends the
            ' request, so the copies below never run against a missing block.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            Me.pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If

        guserid = Me.pm.guserid
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = Me.pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = Me.pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        gﾈﾝｹﾞﾂ = Me.pm.gﾈﾝｹﾞﾂ
        gﾈﾝﾄﾞ = Me.pm.gﾈﾝﾄﾞ
        gdiv = Me.pm.gdiv
        gmenu = Me.pm.gmenu
        gikbn1 = Me.pm.gikbn1
        gikbn2 = Me.pm.gikbn2
        gikbn3 = Me.pm.gikbn3
        gskbn1 = Me.pm.gskbn1
        gskbn2 = Me.pm.gskbn2
        gskbn3 = Me.pm.gskbn3
        g年月1 = Me.pm.g年月1
        g年月2 = Me.pm.g年月2
        g種別 = Me.pm.g種別

        ' Example: fiscal year 2017, month 2017-04, prefecture 13, insurer 301 and gdiv 2 give
        ' "2017" + "201704" + "13" + "301" + "02" = "20172017041330102".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") + gﾈﾝｹﾞﾂ.ToString("yyyyMM") + gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") + gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") + gdiv.ToString("d2")


        Dim strRptPath As String = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath + "/")

        Dim buDbClass As New OdbcDbIf
        Dim p_Dst As New DataSet("DataSet1")
        Dim p_rds As New ReportDataSource
        Dim v_sql As String
        v_sql = Sql_Select_Set()


        Try
            buDbClass.Connect("kokuho")
            ' Connect must succeed before ExecuteSql3 runs the prebuilt query, and only Tables(0)
            ' of the returned DataSet is used below.
            p_Dst = buDbClass.ExecuteSql3(v_sql, -1)

            ReportViewer1.Reset()
            ReportViewer1.LocalReport.ReportPath = strRptPath + "集N印刷32.rdlc"
            ' Must match the dataset name declared in the .rdlc, otherwise the report has no data
            ' to bind.
            p_rds.Name = "DataSet1"
            p_rds.Value = p_Dst.Tables(0)
            ReportViewer1.LocalReport.DataSources.Add(p_rds)

            '2016/12/28　2196，3716
            Dim bytes As Byte() = ReportViewer1.LocalReport.Render("PDF", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(bytes)
            ' Response.End raises ThreadAbortException. The Catch below ignores it, so the PDF
            ' response is not followed by an alert script.
            Response.End()

            p_Dst.Dispose()
            p_rds = Nothing
        Catch ext As Threading.ThreadAbortException
            '何もしない
        Catch ex As Exception
            ' Other exceptions, such as connection, query or render errors, appear in the browser
            ' as an alert titled Page_Load with the exception message.
            JMsgBox("Page_Load", ex.Message)
        Finally
            buDbClass.Disconnect()
        End Try
    End Sub


    ''' <summary>
    ''' Returns the query text with all values inlined. The integer keys need no quoting, while g種別
    ''' has its single quotes doubled before going into a literal.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        Dim vl_sql As String = ""

        vl_sql = "select "
        ' Columns get a tb1_ prefix, and master columns get hm1_, tm1_ or gm1_ to gm3_, so names
        ' such as TNM from two tables stay distinct for the report.
        vl_sql = vl_sql & " tb1.TUKI as tb1_TUKI"
        vl_sql = vl_sql & ",tb1.TCD as tb1_TCD"
        vl_sql = vl_sql & ",tb1.HCD as tb1_HCD"
        vl_sql = vl_sql & ",tb1.区分 as tb1_区分"
        vl_sql = vl_sql & ",tb1.N_111 as tb1_N_111"
        vl_sql = vl_sql & ",tb1.N_112 as tb1_N_112"
        vl_sql = vl_sql & ",tb1.N_113 as tb1_N_113"
        vl_sql = vl_sql & ",tb1.N_114 as tb1_N_114"
        vl_sql = vl_sql & ",tb1.N_115 as tb1_N_115"
        vl_sql = vl_sql & ",tb1.N_2 as tb1_N_2"
        vl_sql = vl_sql & ",tb1.N_3 as tb1_N_3"
        vl_sql = vl_sql & ",tb1.N_4 as tb1_N_4"
        vl_sql = vl_sql & ",tb1.N_5 as tb1_N_5"
        vl_sql = vl_sql & ",tb1.N_12 as tb1_N_12"
        vl_sql = vl_sql & ",tb1.N_13 as tb1_N_13"
        vl_sql = vl_sql & ",tb1.N_14 as tb1_N_14"
        vl_sql = vl_sql & ",tb1.N_15 as tb1_N_15"
        vl_sql = vl_sql & ",tb1.N_22 as tb1_N_22"
        vl_sql = vl_sql & ",tb1.N_23 as tb1_N_23"
        vl_sql = vl_sql & ",tb1.N_24 as tb1_N_24"
        vl_sql = vl_sql & ",tb1.N_25 as tb1_N_25"
        vl_sql = vl_sql & ",tb1.N_32 as tb1_N_32"
        vl_sql = vl_sql & ",tb1.N_33 as tb1_N_33"
        vl_sql = vl_sql & ",tb1.N_34 as tb1_N_34"
        vl_sql = vl_sql & ",tb1.N_35 as tb1_N_35"
        vl_sql = vl_sql & ",tb1.N_42 as tb1_N_42"
        vl_sql = vl_sql & ",tb1.N_43 as tb1_N_43"
        vl_sql = vl_sql & ",tb1.N_44 as tb1_N_44"
        vl_sql = vl_sql & ",tb1.N_45 as tb1_N_45"
        vl_sql = vl_sql & ",tb1.N_52 as tb1_N_52"
        vl_sql = vl_sql & ",tb1.N_53 as tb1_N_53"
        vl_sql = vl_sql & ",tb1.N_54 as tb1_N_54"
        vl_sql = vl_sql & ",tb1.N_55 as tb1_N_55"
        vl_sql = vl_sql & ",tb1.N_62 as tb1_N_62"
        vl_sql = vl_sql & ",tb1.N_63 as tb1_N_63"
        vl_sql = vl_sql & ",tb1.N_64 as tb1_N_64"
        vl_sql = vl_sql & ",tb1.N_65 as tb1_N_65"
        vl_sql = vl_sql & ",tb1.N_41A as tb1_N_41A"
        vl_sql = vl_sql & ",tb1.N_42A as tb1_N_42A"
        vl_sql = vl_sql & ",tb1.N_43A as tb1_N_43A"
        vl_sql = vl_sql & ",tb1.N_44A as tb1_N_44A"
        vl_sql = vl_sql & ",tb1.N_82 as tb1_N_82"
        vl_sql = vl_sql & ",tb1.N_83 as tb1_N_83"
        vl_sql = vl_sql & ",tb1.N_84 as tb1_N_84"
        vl_sql = vl_sql & ",tb1.N_85 as tb1_N_85"
        vl_sql = vl_sql & ",tb1.N_102 as tb1_N_102"
        vl_sql = vl_sql & ",tb1.N_103 as tb1_N_103"
        vl_sql = vl_sql & ",tb1.N_104 as tb1_N_104"
        vl_sql = vl_sql & ",tb1.N_105 as tb1_N_105"
        vl_sql = vl_sql & ",tb1.N_91A as tb1_N_91A"
        vl_sql = vl_sql & ",tb1.N_92A as tb1_N_92A"
        vl_sql = vl_sql & ",tb1.N_93A as tb1_N_93A"
        vl_sql = vl_sql & ",tb1.N_94A as tb1_N_94A"
        vl_sql = vl_sql & ",tb1.N_45A as tb1_N_45A"
        vl_sql = vl_sql & ",tb1.N_46A as tb1_N_46A"
        vl_sql = vl_sql & ",tb1.N_47A as tb1_N_47A"
        vl_sql = vl_sql & ",tb1.N_48A as tb1_N_48A"
        vl_sql = vl_sql & ",tb1.N_61A as tb1_N_61A"
        vl_sql = vl_sql & ",tb1.N_62A as tb1_N_62A"
        vl_sql = vl_sql & ",tb1.N_63A as tb1_N_63A"
        vl_sql = vl_sql & ",tb1.N_64A as tb1_N_64A"
        '2016.10 増税関連 Start
        vl_sql = vl_sql & ",tb1.N_109A as tb1_N_109A"
        vl_sql = vl_sql & ",tb1.N_110A as tb1_N_110A"
        vl_sql = vl_sql & ",tb1.N_111A as tb1_N_111A"
        vl_sql = vl_sql & ",tb1.N_112A as tb1_N_112A"
        vl_sql = vl_sql & ",tb1.N_113A as tb1_N_113A"
        vl_sql = vl_sql & ",tb1.N_114A as tb1_N_114A"
        vl_sql = vl_sql & ",tb1.N_115A as tb1_N_115A"
        vl_sql = vl_sql & ",tb1.N_116A as tb1_N_116A"
        '2016.10 増税関連 End
        vl_sql = vl_sql & ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        ' Doubling each single quote keeps g種別 inside its SQL literal. For example, a value of O'K
        ' becomes 'O''K'.
        vl_sql = vl_sql & ",'" & Replace(g種別, "'", "''") & "' as 種別"
        vl_sql = vl_sql & ",'" & cm.GetWarekiR(g年月1).Replace(" ", "") & "年" & g年月1.ToString("M月") & "' as 年月1"
        vl_sql = vl_sql & ",'" & cm.GetWarekiR(g年月2).Replace(" ", "") & "年" & g年月2.ToString("M月") & "' as 年月2"

        '保険者マスタより読み込み
        vl_sql = vl_sql & ", hm1.TNM as hm1_TNM"
        vl_sql = vl_sql & ", hm1.HNM as hm1_HNM"

        '都道府県マスタより読み込み
        vl_sql = vl_sql & ", tm1.TNM as tm1_TNM"
        ' Uses oldhcd when it is above zero and hcd otherwise, formatted to three digits. For
        ' example, oldhcd 45 gives "045", and oldhcd 0 with hcd 301 gives "301".
        vl_sql = vl_sql & ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"

        '元号マスタより読み込み
        vl_sql = vl_sql & ", gm1.GENGO as gm1_GENGO"
        vl_sql = vl_sql & ", gm1.SDATE as gm1_SDATE"
        vl_sql = vl_sql & ", gm2.GENGO as gm2_GENGO"
        vl_sql = vl_sql & ", gm2.SDATE as gm2_SDATE"
        vl_sql = vl_sql & ", gm3.GENGO as gm3_GENGO"
        vl_sql = vl_sql & ", gm3.SDATE as gm3_SDATE"

        ''２次区分
        vl_sql = vl_sql & ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"

        ' Insurer numbers 0 to 299 and 999 move the start month back three months, and all others
        ' move it back two. Since And binds tighter than Or, the range test is evaluated first.
        ' Example: 2017-04-01 with insurer 150 gives 2017-01-01, and with insurer 301 it gives
        ' 2017-02-01.
        Dim stuki As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' The stuki column is text in the server culture's default date format, unlike the
        ' yyyyMMdd form used by the gm3 join.
        vl_sql = vl_sql & ",'" & stuki & "' as stuki"

        vl_sql = vl_sql & " from 別表集N as tb1"
        vl_sql = vl_sql & " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        vl_sql = vl_sql & " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' Each GENGO alias matches the era whose SDATE..EDATE range covers a yyyyMMdd string,
        ' which compares in date order. gm1 covers the fiscal year, gm2 the month and gm3 stuki.
        ' If no range covers a date, the gm columns are null, and overlapping ranges would repeat
        ' rows.
        vl_sql = vl_sql & " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        vl_sql = vl_sql & " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        vl_sql = vl_sql & " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"

        ' Limits the rows to one prefecture, one insurer and category gikbn1. If nothing matches,
        ' the bound table is empty.
        vl_sql = vl_sql & "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "  " &
                        " and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "  " &
                        " and   tb1.区分 =  " & gikbn1.ToString

        vl_sql = vl_sql & " ORDER BY tb1.hcd "
        vl_sql = vl_sql & ";"

        Return vl_sql
    End Function


    ''' <summary>
    ''' Builds a script tag whose alert shows the title and the message on separate lines. Both
    ''' texts are JavaScript-encoded so quotes or line breaks in an exception message keep the
    ''' literal intact.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim vl_sbuf As String = "<script language=javascript>"
        vl_sbuf = vl_sbuf & "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        vl_sbuf = vl_sbuf & "</script>"
        Response.Write(vl_sbuf)
    End Sub


End Class
End Namespace
