' Produces a PDF report for one prefecture, insurer, month and category, and sends it as the HTTP
' response. Page_Load copies the session's parameter struct into the page fields. Sql_Select_Set
' reads those fields to build one SELECT statement. The query result is bound to a local RDLC
' report and rendered to PDF bytes. JMsgBox reports any failure as a browser alert, so
' Sql_Select_Set must only run after Page_Load has filled the fields.
Imports Microsoft.Reporting.WebForms
Imports System.IO.Compression
Namespace KLTAN13
Public Class 別N印刷22
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' These fields are copied from the session parameter struct in Page_Load. Sql_Select_Set reads
    ''' them, so it depends on that copy having happened first.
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

    ''' <summary>
    ''' Joins the year, the month, the two-digit prefecture, the three-digit insurer and the
    ''' two-digit division into one string of fixed width.
    ''' </summary>
    Private gchkkey As String
    Private gupdchk(8) As String
    Private cm As New ClsCommon
    ''' <summary>
    ''' This default instance is replaced by the session copy whenever one exists.
    ''' </summary>
    Private pm As ClsCommon.Param_Struct = New ClsCommon.Param_Struct

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' With no session parameters the user goes back to login. Response.Redirect ends the
        ' request here, so the field copies below do not run on that path.
        If Session("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = DirectCast(Session("Param"), ClsCommon.Param_Struct)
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

        ' For example, year 2020, month May 2020, prefecture 13, insurer 5 and division 1 give
        ' "2020" & "202005" & "13" & "005" & "01" = "20202020051300501".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") _
                & gﾈﾝｹﾞﾂ.ToString("yyyyMM") _
                & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") _
                & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") _
                & gdiv.ToString("d2")

        Dim pdf_file As String

        ' This is the physical folder of the application root with a trailing separator, and the
        ' .rdlc file name is appended to it below.
        pdf_file = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath & "/")

        Dim dbif As New OdbcDbIf
        Dim dst As New DataSet("DataSet1")
        Dim rds As New ReportDataSource
        Dim strSQL As String

        strSQL = Sql_Select_Set()

        Try
            dbif.Connect("seltaria")

            'データセット取得
            dst = dbif.ExecuteSql3(strSQL, -1)

            ' Reset clears any earlier report definition and data sources, so the Add below leaves
            ' exactly one source.
            ReportViewer1.Reset()
            ReportViewer1.LocalReport.ReportPath = pdf_file & "別N印刷22.rdlc"
            ' This name has to match the dataset name that the RDLC file expects, or the report
            ' finds no data.
            rds.Name = "DataSet1"
            rds.Value = dst.Tables(0)
            ReportViewer1.LocalReport.DataSources.Add(rds)

            ' Passing Nothing for the device info and the out parameters renders the PDF with
            ' default settings.
            Dim bytes As Byte() = ReportViewer1.LocalReport.Render("PDF", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            'bytesをレスポンスとして返す
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(bytes)
            ' Response.End raises ThreadAbortException, which the first Catch silently absorbs,
            ' while Finally still closes the connection.
            Response.End()
            dst.Dispose()
            rds = Nothing
        Catch ex As System.Threading.ThreadAbortException
            '処理なし
        Catch ex As Exception
            ' Any other error, from the connection, the SQL or the rendering, reaches the browser
            ' as an alert instead of a PDF.
            JMsgBox("Page_Load", ex.Message)
            Exit Sub
        Finally
            dbif.Disconnect()
        End Try

    End Sub
    ''' <summary>
    ''' Builds the whole query as text by embedding the page fields directly as literals, and ends
    ''' it with a semicolon.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        Dim buf As String
        Sql_Select_Set = ""


        buf = "select "

        buf += " tb1.TUKI as tb1_TUKI"
        buf += ",tb1.N_2 as tb1_N_2"
        buf += ",tb1.N_3 as tb1_N_3"
        buf += ",tb1.N_4 as tb1_N_4"
        buf += ",tb1.N_5 as tb1_N_5"
        buf += ",tb1.N_12 as tb1_N_12"
        buf += ",tb1.N_13 as tb1_N_13"
        buf += ",tb1.N_14 as tb1_N_14"
        buf += ",tb1.N_15 as tb1_N_15"
        buf += ",tb1.N_22 as tb1_N_22"
        buf += ",tb1.N_23 as tb1_N_23"
        buf += ",tb1.N_24 as tb1_N_24"
        buf += ",tb1.N_25 as tb1_N_25"
        buf += ",tb1.N_32 as tb1_N_32"
        buf += ",tb1.N_33 as tb1_N_33"
        buf += ",tb1.N_34 as tb1_N_34"
        buf += ",tb1.N_35 as tb1_N_35"
        buf += ",tb1.N_42 as tb1_N_42"
        buf += ",tb1.N_43 as tb1_N_43"
        buf += ",tb1.N_44 as tb1_N_44"
        buf += ",tb1.N_45 as tb1_N_45"
        buf += ",tb1.N_52 as tb1_N_52"
        buf += ",tb1.N_53 as tb1_N_53"
        buf += ",tb1.N_54 as tb1_N_54"
        buf += ",tb1.N_55 as tb1_N_55"
        buf += ",tb1.N_62 as tb1_N_62"
        buf += ",tb1.N_63 as tb1_N_63"
        buf += ",tb1.N_64 as tb1_N_64"
        buf += ",tb1.N_65 as tb1_N_65"
        buf += ",tb1.N_41A as tb1_N_41A"
        buf += ",tb1.N_42A as tb1_N_42A"
        buf += ",tb1.N_43A as tb1_N_43A"
        buf += ",tb1.N_44A as tb1_N_44A"
        buf += ",tb1.N_82 as tb1_N_82"
        buf += ",tb1.N_83 as tb1_N_83"
        buf += ",tb1.N_84 as tb1_N_84"
        buf += ",tb1.N_85 as tb1_N_85"
        buf += ",tb1.N_900 as tb1_N_900"
        buf += ",tb1.N_901 as tb1_N_901"
        buf += ",tb1.N_902 as tb1_N_902"
        buf += ",tb1.N_903 as tb1_N_903"
        buf += ",tb1.NENDO as tb1_NENDO"
        buf += ",tb1.TUKI as tb1_TUKI"
        buf += ",tb1.TCD as tb1_TCD"
        buf += ",tb1.HCD as tb1_HCD"
        buf += ",tb1.区分 as tb1_区分"
        buf += ",tb1.N_102 as tb1_N_102"
        buf += ",tb1.N_103 as tb1_N_103"
        buf += ",tb1.N_104 as tb1_N_104"
        buf += ",tb1.N_105 as tb1_N_105"
        buf += ",tb1.N_111 as tb1_N_111"
        buf += ",tb1.N_112 as tb1_N_112"
        buf += ",tb1.N_113 as tb1_N_113"
        buf += ",tb1.N_114 as tb1_N_114"
        buf += ",tb1.N_115 as tb1_N_115"
        buf += ",tb1.N_91A as tb1_N_91A"
        buf += ",tb1.N_92A as tb1_N_92A"
        buf += ",tb1.N_93A as tb1_N_93A"
        buf += ",tb1.N_94A as tb1_N_94A"
        buf += ",tb1.N_45A as tb1_N_45A"
        buf += ",tb1.N_46A as tb1_N_46A"
        buf += ",tb1.N_47A as tb1_N_47A"
        buf += ",tb1.N_48A as tb1_N_48A"
        buf += ",tb1.N_61A as tb1_N_61A"
        buf += ",tb1.N_62A as tb1_N_62A"
        buf += ",tb1.N_63A as tb1_N_63A"
        buf += ",tb1.N_64A as tb1_N_64A"

        ' Era-year labels are computed in .NET and returned as constant columns, with all spaces
        ' stripped. Wareki covers the fiscal year itself, and the columns below cover the one to
        ' five years after and before it.
        buf += ",'" & Cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"

        buf += ",'" & Cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        buf += ",'" & Cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        buf += ",'" & Cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        buf += ",'" & Cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        buf += ",'" & Cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"

        buf += ",'" & Cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        buf += ",'" & Cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        buf += ",'" & Cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        buf += ",'" & Cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        buf += ",'" & Cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"


        buf += ", hm1.TNM as hm1_TNM"
        buf += ", hm1.HNM as hm1_HNM"
        buf += ", tm1.TNM as tm1_TNM"
        ' A positive oldhcd takes the place of hcd as the displayed code, zero-padded to three
        ' digits; for example, an oldhcd of 0 and an hcd of 7 give '007'.
        buf += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        buf += ", gm1.GENGO as gm1_GENGO"
        buf += ", gm1.SDATE as gm1_SDATE"
        buf += ", gm2.GENGO as gm2_GENGO"
        buf += ", gm2.SDATE as gm2_SDATE"
        buf += ", gm3.GENGO as gm3_GENGO"
        buf += ", gm3.SDATE as gm3_SDATE"
        buf += ",'" & Cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"

        Dim sdate As Date
        ' Insurers 0, 1 to 299 and 999 start three months before gﾈﾝｹﾞﾂ, and all others start two
        ' months before. For example, May 2020 with insurer 150 gives February 2020, while insurer
        ' 300 gives March 2020.
        sdate = IIf((gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299) Or
                    gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or
                    gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' The Date is turned into text by the default conversion, so its format follows the
        ' current culture.
        buf += ",'" & sdate & "' as stuki"

        buf += " from 別表N as tb1"
        buf += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        buf += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        ' Each GENGO join picks the era whose SDATE–EDATE range contains the year, the month or
        ' sdate, compared as yyyyMMdd text. Because these are left joins, the rows stay even when
        ' no era matches.
        buf += " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        buf += " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        buf += " left join GENGO as gm3 on gm3.SDATE <= '" & sdate.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & sdate.ToString("yyyyMMdd") & "'"

        ' Together with the equality on HCD, the between clause means only an insurer number from
        ' 1 to 887 can return rows.
        buf += "  where tb1.TCD = " & " " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "  " _
             & " and   tb1.HCD = " & " " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "  " _
             & " and   tb1.HCD between 001 and 887  " _
             & " and   tb1.TUKI = " & " '" & gﾈﾝｹﾞﾂ & "'  " _
             & " and   tb1.区分 = " & " " & gikbn1.ToString

        buf += " ORDER BY tb1.hcd "

        Sql_Select_Set = buf & ";"

    End Function
    ''' <summary>
    ''' Both messages are JavaScript-string encoded so that quotes cannot end the alert literal, and
    ''' they appear on two lines, split by \n.
    ''' </summary>
    Private Sub JMsgBox(pMsg1 As String, pMsg2 As String)
        Dim buf As String

        buf = "<script language=javascript>"
        buf += "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        buf += "<" & "/script>"

        Response.Write(buf)
    End Sub
End Class
End Namespace
