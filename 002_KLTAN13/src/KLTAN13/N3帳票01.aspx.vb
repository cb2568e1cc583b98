' Builds a PDF report from one database query and sends it as the HTTP response. On load the page
' copies the session parameters into its fields, then Sql_Select_Set turns them into a single
' SELECT statement. The statement runs on the ODBC connection "kokuho", and its first result table
' is bound to the local report N3帳票01.rdlc. The report is rendered to PDF and written out as
' binary. Sql_Select_Set reads the fields assigned in Page_Load, so it must run after them.
Imports System.Web
Imports System.Data
Imports System.Data.Odbc
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports Microsoft.Reporting.WebForms


Namespace KLTAN13
Public Class N3帳票01
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each of these fields mirrors a member of the session parameter struct and is refreshed from
    ''' it on every load.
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
    Dim gupdchk(8) As String

    Dim cm As New ClsCommon
    Dim pm As New ClsCommon.Param_Struct

    Protected Sub Page_Load(ByVal sender As Object, e As System.EventArgs) Handles Me.Load
        'セッション情報が無い場合、エラーとする
        If Session("Param") Is Nothing Then
            ' Response.Redirect with one argument ends the response, so the field assignments
            ' below are not reached without a session.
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

        ' Concatenates fixed-width parts into one key. For example, year 2020, month 2021-03,
        ' prefecture 5, insurer 12 and div 1 give "2020" & "202103" & "05" & "012" & "01" =
        ' "20202021030501201". Padding only sets a minimum width, so 123 with d2 still gives
        ' "123".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")
        ' Physical folder of the application root; the .rdlc file is expected directly inside it.
        Dim rptFolder As String = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath & "/")

        Dim odbcDB As New OdbcDbIf
        Dim ds As New DataSet("DataSet1")
        Dim rds As New ReportDataSource

        Dim sSql As String

        sSql = Sql_Select_Set()


        Try

            odbcDB.Connect("kokuho")
            ds = odbcDB.ExecuteSql3(sSql, -1)

            ' Reset clears any earlier report definition and data sources before the new path and
            ' source are set.
            ReportViewer1.Reset()
            ReportViewer1.LocalReport.ReportPath = rptFolder & "N3帳票01.rdlc"

            ' The name must match the dataset name declared inside the .rdlc, or the report finds
            ' no data.
            rds.Name = "DataSet1" 'データセット名
            rds.Value = ds.Tables(0)

            ReportViewer1.LocalReport.DataSources.Add(rds)


            ' Renders the whole report in memory as a PDF byte array.
            Dim byteViewer As Byte() = ReportViewer1.LocalReport.Render("PDF")
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(byteViewer)
            ' Response.End raises ThreadAbortException, which the first Catch below absorbs, so no
            ' alert is written after the PDF.
            Response.End()

            '終了
            ds.Dispose()
            rds = Nothing

        Catch exTAE As System.Threading.ThreadAbortException
        Catch Err As Exception
            ' Any other failure, such as in the connection, SQL or rendering, is shown as a
            ' browser alert with the method name and message.
            JMsgBox("Page_Load", Err.Message)
        Finally
            ' Runs on success, on error and on the abort from Response.End.
            odbcDB.Disconnect()
        End Try
    End Sub

    ''' <summary>
    ''' Returns one SQL string with a trailing semicolon. It includes the selected N03_01 columns,
    ''' literal era-year texts, master-table names and three era rows.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        Dim w_Sql As String = ""


        w_Sql = "select "
        w_Sql = w_Sql & " tb1.TUKI as tb1_TUKI"
        w_Sql = w_Sql & ",tb1.TCD as tb1_TCD"
        w_Sql = w_Sql & ",tb1.HCD as tb1_HCD"
        w_Sql = w_Sql & ",tb1.NENDO as tb1_NENDO"
        w_Sql = w_Sql & ",tb1.DIV as tb1_DIV"
        w_Sql = w_Sql & ",tb1.区分 as tb1_区分"
        w_Sql = w_Sql & ",tb1.NN3_101 as tb1_NN3_101"
        w_Sql = w_Sql & ",tb1.NN3_102 as tb1_NN3_102"
        w_Sql = w_Sql & ",tb1.NN3_103 as tb1_NN3_103"
        w_Sql = w_Sql & ",tb1.NN3_104 as tb1_NN3_104"
        w_Sql = w_Sql & ",tb1.NN3_105 as tb1_NN3_105"
        w_Sql = w_Sql & ",tb1.NN3_110 as tb1_NN3_110"
        w_Sql = w_Sql & ",tb1.NN3_111 as tb1_NN3_111"
        w_Sql = w_Sql & ",tb1.NN3_112 as tb1_NN3_112"
        w_Sql = w_Sql & ",tb1.NN3_113 as tb1_NN3_113"
        w_Sql = w_Sql & ",tb1.NN3_114 as tb1_NN3_114"
        w_Sql = w_Sql & ",tb1.NN3_115 as tb1_NN3_115"
        w_Sql = w_Sql & ",tb1.NN3_120 as tb1_NN3_120"
        w_Sql = w_Sql & ",tb1.NN3_121 as tb1_NN3_121"
        w_Sql = w_Sql & ",tb1.NN3_122 as tb1_NN3_122"
        w_Sql = w_Sql & ",tb1.NN3_123 as tb1_NN3_123"
        w_Sql = w_Sql & ",tb1.NN3_124 as tb1_NN3_124"
        w_Sql = w_Sql & ",tb1.NN3_125 as tb1_NN3_125"
        w_Sql = w_Sql & ",tb1.NN3_130 as tb1_NN3_130"
        w_Sql = w_Sql & ",tb1.NN3_131 as tb1_NN3_131"
        w_Sql = w_Sql & ",tb1.NN3_132 as tb1_NN3_132"
        w_Sql = w_Sql & ",tb1.NN3_133 as tb1_NN3_133"
        w_Sql = w_Sql & ",tb1.NN3_134 as tb1_NN3_134"
        w_Sql = w_Sql & ",tb1.NN3_135 as tb1_NN3_135"
        w_Sql = w_Sql & ",tb1.NN3_140 as tb1_NN3_140"
        w_Sql = w_Sql & ",tb1.NN3_141 as tb1_NN3_141"
        w_Sql = w_Sql & ",tb1.NN3_142 as tb1_NN3_142"
        w_Sql = w_Sql & ",tb1.NN3_143 as tb1_NN3_143"
        w_Sql = w_Sql & ",tb1.NN3_144 as tb1_NN3_144"
        w_Sql = w_Sql & ",tb1.NN3_145 as tb1_NN3_145"
        w_Sql = w_Sql & ",tb1.NN3_150 as tb1_NN3_150"
        w_Sql = w_Sql & ",tb1.NN3_151 as tb1_NN3_151"
        w_Sql = w_Sql & ",tb1.NN3_152 as tb1_NN3_152"
        w_Sql = w_Sql & ",tb1.NN3_153 as tb1_NN3_153"
        w_Sql = w_Sql & ",tb1.NN3_154 as tb1_NN3_154"
        w_Sql = w_Sql & ",tb1.NN3_155 as tb1_NN3_155"
        w_Sql = w_Sql & ",tb1.NN3_160 as tb1_NN3_160"
        w_Sql = w_Sql & ",tb1.NN3_161 as tb1_NN3_161"
        w_Sql = w_Sql & ",tb1.NN3_162 as tb1_NN3_162"
        w_Sql = w_Sql & ",tb1.NN3_163 as tb1_NN3_163"
        w_Sql = w_Sql & ",tb1.NN3_164 as tb1_NN3_164"
        w_Sql = w_Sql & ",tb1.NN3_165 as tb1_NN3_165"
        w_Sql = w_Sql & ",tb1.NN3_170 as tb1_NN3_170"
        w_Sql = w_Sql & ",tb1.NN3_171 as tb1_NN3_171"
        w_Sql = w_Sql & ",tb1.NN3_172 as tb1_NN3_172"
        w_Sql = w_Sql & ",tb1.NN3_173 as tb1_NN3_173"
        w_Sql = w_Sql & ",tb1.NN3_174 as tb1_NN3_174"
        w_Sql = w_Sql & ",tb1.NN3_175 as tb1_NN3_175"
        w_Sql = w_Sql & ",tb1.NN3_180 as tb1_NN3_180"
        w_Sql = w_Sql & ",tb1.NN3_181 as tb1_NN3_181"
        w_Sql = w_Sql & ",tb1.NN3_182 as tb1_NN3_182"
        w_Sql = w_Sql & ",tb1.NN3_183 as tb1_NN3_183"
        w_Sql = w_Sql & ",tb1.NN3_184 as tb1_NN3_184"
        w_Sql = w_Sql & ",tb1.NN3_185 as tb1_NN3_185"

        w_Sql = w_Sql & ",tb1.NN3_191 as tb1_NN3_191"
        w_Sql = w_Sql & ",tb1.NN3_192 as tb1_NN3_192"
        w_Sql = w_Sql & ",tb1.NN3_193 as tb1_NN3_193"
        w_Sql = w_Sql & ",tb1.NN3_194 as tb1_NN3_194"
        w_Sql = w_Sql & ",tb1.NN3_195 as tb1_NN3_195"

        ' Era-year texts for the fiscal year and the five following years, with spaces removed.
        ' They are embedded as constant columns, so every row carries the same values for the
        ' report headers.
        w_Sql = w_Sql & ",'" & cm.GetWarekiR(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        w_Sql = w_Sql & ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        w_Sql = w_Sql & ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        w_Sql = w_Sql & ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        w_Sql = w_Sql & ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        w_Sql = w_Sql & ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"

        ' The same kind of text for the five years before the fiscal year.
        w_Sql = w_Sql & ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        w_Sql = w_Sql & ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        w_Sql = w_Sql & ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        w_Sql = w_Sql & ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        w_Sql = w_Sql & ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"

        w_Sql = w_Sql & ", hm1.TNM as hm1_TNM"

        w_Sql = w_Sql & ", hm1.HNM as hm1_HNM"
        w_Sql = w_Sql & ", tm1.TNM as tm1_TNM"

        ' Three-digit zero-padded insurer code, using oldhcd when it is positive and hcd
        ' otherwise. For example, oldhcd 7 gives '007'. When oldhcd is 0 or null, the comparison
        ' fails and hcd is used.
        w_Sql = w_Sql & ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"

        ' gm1, gm2 and gm3 are the GENGO rows whose date range contains the fiscal year, the
        ' target month and stuki respectively.
        w_Sql = w_Sql & ", gm1.GENGO as gm1_GENGO"
        w_Sql = w_Sql & ", gm1.SDATE as gm1_SDATE"
        w_Sql = w_Sql & ", gm2.GENGO as gm2_GENGO"
        w_Sql = w_Sql & ", gm2.SDATE as gm2_SDATE"
        w_Sql = w_Sql & ", gm3.GENGO as gm3_GENGO"
        w_Sql = w_Sql & ", gm3.SDATE as gm3_SDATE"

        ' Category name derived from gikbn1 and the target month, embedded as a literal.
        w_Sql = w_Sql & ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"

        Dim stuki As Date
        ' Insurer numbers 0, 1 to 299 and 999 step back three months; all others step back two.
        ' With a target month of 2021-03-01, insurer 12 gives 2020-12-01 and insurer 300 gives
        ' 2021-01-01.
        stuki = IIf((gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299) Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' The date is inserted using VB's default Date-to-string conversion, which follows the
        ' current culture.
        w_Sql = w_Sql & ",'" & stuki & "' as stuki"

        w_Sql = w_Sql & " from N03_01 as tb1"
        ' Left joins keep every N03_01 row even when no master row matches; the joined name
        ' columns are then null.
        w_Sql = w_Sql & " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        w_Sql = w_Sql & " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        ' SDATE and EDATE are compared with the date formatted as yyyyMMdd text, so the era row is
        ' the one whose range contains that day.
        w_Sql = w_Sql & " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        w_Sql = w_Sql & " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        w_Sql = w_Sql & " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"

        'Where句
        w_Sql = w_Sql & "  where tb1.TCD  =   " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.HCD  =   " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.TUKI  =   '" & gﾈﾝｹﾞﾂ & "'" & "  and   tb1.区分 =  " & gikbn1.ToString

        ' The WHERE clause above limits rows to one prefecture, insurer, month and category.
        ' Ordering by DIV fixes the row order the report receives.
        w_Sql = w_Sql & " ORDER BY  tb1.DIV ASC"

        w_Sql = w_Sql & ";"


        Return w_Sql
    End Function

    ''' <summary>
    ''' Writes the two texts, escaped, into a JavaScript alert, separated by a line break.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim msg As String
        'メッセージを画面に表示
        msg = "<script language=javascript>"
        ' JavaScriptStringEncode escapes quotes and line breaks in both texts, so they cannot end
        ' the alert's string literal. The "\n" is a JavaScript escape that splits the two parts.
        msg = msg & "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        msg = msg & "</script>"
        ' The script is written straight into the response stream ahead of the page's own output.
        Response.Write(msg)

    End Sub

End Class
End Namespace
