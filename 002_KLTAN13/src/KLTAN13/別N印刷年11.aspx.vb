' Produces a PDF report for one period and one key combination taken from the logged-in session.
' Page_Load copies the session Param_Struct into page fields, then Sql_Select_Set reads those
' fields to build one SELECT statement, so the copy must happen first. The query runs over the
' "kokuho" ODBC connection, and its first result table feeds the local report 別N印刷年11.rdlc. The
' rendered PDF bytes are written straight to the response. Any other error is shown through
' JMsgBox as a browser alert.
Option Explicit On

Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Microsoft.Reporting.WebForms
Imports KLTAN13.ClsCommon

Namespace KLTAN13
Public Class 別N印刷年11
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Page-level copies of the session parameters; they are filled in Page_Load and read by
    ''' Sql_Select_Set when it builds the query text.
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
    ''' <summary>
    ''' Starts as an empty structure and is replaced by the session's "Param" object, so every field
    ''' below comes from the login session.
    ''' </summary>
    Dim pm As New ClsCommon.Param_Struct
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Without a session parameter object the user is sent back to the login page with the
        ' timeout mode.
        If Session("Param") IsNot Nothing Then
            pm = Session("Param")
        Else
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        End If
        '変数にセッション内容を代入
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
        ' Key built from fixed-width parts, e.g. gﾈﾝﾄﾞ in 2020, gﾈﾝｹﾞﾂ June 2020, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        ' 5, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ 12 and gdiv 1 give "2020"+"202006"+"05"+"012"+"01" =
        ' "20202020060501201"; values wider than the pad width simply add digits.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        ' Physical path of the application root with a trailing slash, so the .rdlc file name can
        ' be appended directly.
        Dim RptPath As String = HttpContext.Current.Server.MapPath(Request.ApplicationPath & "/")
        Dim odbDB As New OdbcDbIf
        Dim ds As New DataSet("DataSet1")
        Dim rds As New ReportDataSource
        Dim sqlSELECT As String

        'SQL作成
        sqlSELECT = Sql_Select_Set()

        Try
            odbDB.Connect("kokuho")
            ds = odbDB.ExecuteSql3(sqlSELECT, -1)

            ' Clears any earlier report definition and data sources before the report path and the
            ' single data source are set.
            Me.ReportViewer1.Reset()
            Me.ReportViewer1.LocalReport.ReportPath = RptPath & "別N印刷年11.rdlc"

            ' The data source name must match the dataset name defined inside the .rdlc, or the
            ' report cannot bind the rows.
            rds.Name = "DataSet1"
            rds.Value = ds.Tables(0)
            ReportViewer1.LocalReport.DataSources.Add(rds)
            ' Renders with default device settings; the mime type, encoding, extension, stream and
            ' warning outputs are not kept.
            Dim MyBytes As Byte() = ReportViewer1.LocalReport.Render("PDF", Nothing,
                                                                   Nothing, Nothing, Nothing, Nothing, Nothing)
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(MyBytes)
            Response.End()

            ds.Dispose()
            rds = Nothing

        Catch ex As Threading.ThreadAbortException
            Exit Sub
        Catch ex As Exception
            JMsgBox("Page_Load", ex.Message)
            Exit Sub
        Finally
            ' Runs on success, on error and after Response.End's abort, so the ODBC connection is
            ' released in every case.
            odbDB.Disconnect()
        End Try

    End Sub

    ''' <summary>
    ''' Builds the full SQL text from the page fields, with every filter value inlined as a literal,
    ''' and it returns one row per matching 別表N年 record, ordered by HCD.
    ''' </summary>
    Private Function Sql_Select_Set() As String

        Dim sqlSELECT As String = ""

        sqlSELECT = "select "
        sqlSELECT += " tb1.TUKI as tb1_TUKI"
        sqlSELECT += ",tb1.N_2 as tb1_N_2"
        sqlSELECT += ",tb1.N_3 as tb1_N_3"
        sqlSELECT += ",tb1.N_4 as tb1_N_4"
        sqlSELECT += ",tb1.N_12 as tb1_N_12"
        sqlSELECT += ",tb1.N_13 as tb1_N_13"
        sqlSELECT += ",tb1.N_14 as tb1_N_14"
        sqlSELECT += ",tb1.N_15 as tb1_N_15"
        sqlSELECT += ",tb1.N_22 as tb1_N_22"
        sqlSELECT += ",tb1.N_23 as tb1_N_23"
        sqlSELECT += ",tb1.N_24 as tb1_N_24"
        sqlSELECT += ",tb1.N_25 as tb1_N_25"
        sqlSELECT += ",tb1.N_32 as tb1_N_32"
        sqlSELECT += ",tb1.N_33 as tb1_N_33"
        sqlSELECT += ",tb1.N_34 as tb1_N_34"
        sqlSELECT += ",tb1.N_35 as tb1_N_35"
        sqlSELECT += ",tb1.N_42 as tb1_N_42"
        sqlSELECT += ",tb1.N_43 as tb1_N_43"
        sqlSELECT += ",tb1.N_44 as tb1_N_44"
        sqlSELECT += ",tb1.N_45 as tb1_N_45"
        sqlSELECT += ",tb1.N_52 as tb1_N_52"
        sqlSELECT += ",tb1.N_53 as tb1_N_53"
        sqlSELECT += ",tb1.N_54 as tb1_N_54"
        sqlSELECT += ",tb1.N_55 as tb1_N_55"
        sqlSELECT += ",tb1.N_62 as tb1_N_62"
        sqlSELECT += ",tb1.N_63 as tb1_N_63"
        sqlSELECT += ",tb1.N_64 as tb1_N_64"
        sqlSELECT += ",tb1.N_65 as tb1_N_65"
        sqlSELECT += ",tb1.N_41A as tb1_N_41A"
        sqlSELECT += ",tb1.N_42A as tb1_N_42A"
        sqlSELECT += ",tb1.N_43A as tb1_N_43A"
        sqlSELECT += ",tb1.N_44A as tb1_N_44A"
        sqlSELECT += ",tb1.N_82 as tb1_N_82"
        sqlSELECT += ",tb1.N_83 as tb1_N_83"
        sqlSELECT += ",tb1.N_84 as tb1_N_84"
        sqlSELECT += ",tb1.N_85 as tb1_N_85"
        sqlSELECT += ",tb1.N_901 as tb1_N_901"
        sqlSELECT += ",tb1.N_902 as tb1_N_902"
        sqlSELECT += ",tb1.N_903 as tb1_N_903"
        sqlSELECT += ",tb1.NENDO as tb1_NENDO"
        sqlSELECT += ",tb1.TCD as tb1_TCD"
        sqlSELECT += ",tb1.HCD as tb1_HCD"
        sqlSELECT += ",tb1.区分 as tb1_区分"
        'H23.7追加
        sqlSELECT += ",tb1.N_102 as tb1_N_102"
        sqlSELECT += ",tb1.N_103 as tb1_N_103"
        sqlSELECT += ",tb1.N_104 as tb1_N_104"
        sqlSELECT += ",tb1.N_105 as tb1_N_105"
        sqlSELECT += ",tb1.N_111 as tb1_N_111"
        sqlSELECT += ",tb1.N_112 as tb1_N_112"
        sqlSELECT += ",tb1.N_113 as tb1_N_113"
        sqlSELECT += ",tb1.N_114 as tb1_N_114"
        sqlSELECT += ",tb1.N_115 as tb1_N_115"
        sqlSELECT += ",tb1.N_91A as tb1_N_91A" 'H23.12追加
        sqlSELECT += ",tb1.N_92A as tb1_N_92A" 'H23.12追加
        sqlSELECT += ",tb1.N_93A as tb1_N_93A" 'H23.12追加
        sqlSELECT += ",tb1.N_94A as tb1_N_94A" 'H23.12追加
        sqlSELECT += ",tb1.N_45A as tb1_N_45A" 'H24.08追加
        sqlSELECT += ",tb1.N_46A as tb1_N_46A" 'H24.08追加
        sqlSELECT += ",tb1.N_47A as tb1_N_47A" 'H24.08追加
        sqlSELECT += ",tb1.N_48A as tb1_N_48A" 'H24.08追加
        sqlSELECT += ",tb1.N_101A as tb1_N_101A" 'H30.08追加
        sqlSELECT += ",tb1.N_102A as tb1_N_102A" 'R3.03追加
        sqlSELECT += ",tb1.N_103A as tb1_N_103A" 'R3.03追加
        sqlSELECT += ",tb1.N_104A as tb1_N_104A" 'R3.03追加
        sqlSELECT += ",tb1.N_105A as tb1_N_105A" 'R3.03追加
        sqlSELECT += ",tb1.N_106A as tb1_N_106A" 'R3.03追加
        sqlSELECT += ",tb1.N_107A as tb1_N_107A" 'R3.03追加

        ' Era labels are added as constant columns, so every row carries the same text: GetWareki
        ' for the year itself, and GetWarekiR for one to five years after and before it, with
        ' spaces removed.
        sqlSELECT += ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        sqlSELECT += ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        sqlSELECT += ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        sqlSELECT += ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        sqlSELECT += ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        sqlSELECT += ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"
        sqlSELECT += ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        sqlSELECT += ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        sqlSELECT += ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        sqlSELECT += ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        sqlSELECT += ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"

        sqlSELECT += ", hm1.TNM as hm1_TNM"
        sqlSELECT += ", hm1.HNM as hm1_HNM"
        sqlSELECT += ", tm1.TNM as tm1_TNM"
        ' Shows the old number when oldhcd is positive, otherwise hcd, zero-padded to three digits
        ' with 'FM000', e.g. 7 becomes "007".
        sqlSELECT += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd" 'R3.02.22
        sqlSELECT += ", gm1.GENGO as gm1_GENGO"
        sqlSELECT += ", gm1.SDATE as gm1_SDATE"
        sqlSELECT += ", gm2.GENGO as gm2_GENGO"
        sqlSELECT += ", gm2.SDATE as gm2_SDATE"
        sqlSELECT += ", gm3.GENGO as gm3_GENGO"
        sqlSELECT += ", gm3.SDATE as gm3_SDATE"

        sqlSELECT += ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"
        Dim wk_date As Date
        ' Because And binds tighter than Or, the test is (1 to 299) or 0 or 999. For gﾈﾝｹﾞﾂ of 1
        ' June 2020, number 150 gives 1 March 2020 and number 300 gives 1 April 2020.
        wk_date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' The date is inlined by VB's implicit Date-to-String conversion, so its text follows the
        ' server's current culture.
        sqlSELECT += ",'" & wk_date & "' as stuki"

        'FROM
        sqlSELECT += " from 別表N年 as tb1"
        sqlSELECT += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        sqlSELECT += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' Each GENGO join picks the row whose SDATE to EDATE range covers a date given as a
        ' yyyyMMdd string. The fixed-width form lets the text comparison order like a date, and
        ' the left join keeps the tb1 rows when no range matches.
        sqlSELECT += " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        sqlSELECT += " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        sqlSELECT += " left join GENGO as gm3 on gm3.SDATE <= '" & wk_date.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & wk_date.ToString("yyyyMMdd") & "'"
        'ＷＨＥＲＥ
        sqlSELECT += "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "  " _
                          & " and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "  " _
                          & " and   tb1.HCD between 001 and 887  " _
                          & " and   tb1.NENDO =  '" & gﾈﾝﾄﾞ & "'  " _
                          & " and   tb1.区分 =  " & gikbn1.ToString

        'ORDER BY句の作成
        sqlSELECT += " ORDER BY tb1.hcd "

        'SQL文の完成
        sqlSELECT += ";"

        Return sqlSELECT

    End Function

    ''' <summary>
    ''' Both texts are JavaScript-string encoded, so quotes or line breaks in an exception message
    ''' cannot end the alert literal. The "\n" escape shows them on two lines.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)

        Dim sWkMsg As String
        sWkMsg = "<script language=javascript>"
        sWkMsg += "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        sWkMsg += "</script>"
        Response.Write(sWkMsg)

    End Sub

End Class
End Namespace
