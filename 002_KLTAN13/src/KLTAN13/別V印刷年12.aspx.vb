' Produces a PDF report for the request. Page_Load copies the session parameter structure into the
' page fields, and Sql_Select_Set reads those fields directly, so it must run after that copy. The
' query result is fetched over ODBC, and its first table is bound to a local .rdlc report. The
' rendered PDF bytes are written straight to the response. Failures other than the thread abort
' raised by ending the response reach the browser as an alert through JMsgBox, and the connection
' is closed in Finally whenever the Try block is entered.
Imports System.Web
Imports Microsoft.Reporting.WebForms

Namespace KLTAN13
Public Class 別V印刷年12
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
    Private gchkkey As String
    '排他制御用
    Private gupdchk(8) As String
    '共通クラス
    Private cm As New ClsCommon
    Dim pm As ClsCommon.Param_Struct = New ClsCommon.Param_Struct

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim sql As String
        Dim dbif As OdbcDbIf                    ' ODBCアクセスオブジェクト
        Dim ds As DataSet          'Reportに渡すデータ
        Dim RptDs As ReportDataSource
        'パスの設定
        Dim repPath As String

        ' A missing session sends the user to the login page with a timeout flag; Redirect ends
        ' the response, so the field copying below is not reached.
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

        ' Concatenates the four-digit year of gﾈﾝﾄﾞ, yyyyMM of gﾈﾝｹﾞﾂ, a 2-digit prefecture
        ' number, a 3-digit insurer number and a 2-digit gdiv; e.g. prefecture 1, insurer 5, gdiv
        ' 3 contribute "0100503" after the date parts.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        ' Physical path of the application root; the report file name is appended to it when the
        ' report path is set.
        repPath = HttpContext.Current.Server.MapPath(Request.ApplicationPath & "/")
        dbif = New OdbcDbIf
        ds = New DataSet("DataSet1")
        RptDs = New ReportDataSource()

        sql = Sql_Select_Set()
        Try
            'DBオープン
            dbif.Connect("kokuho")
            ds = dbif.ExecuteSql3(sql, -1)

            ' Reset clears any previous report definition and data sources, so only the source
            ' added below is registered.
            ReportViewer1.Reset()
            ReportViewer1.LocalReport.ReportPath = repPath & "別V印刷年12.rdlc"
            'データセット名は任意で指定します
            RptDs.Name = "DataSet1"
            ' Only the first table is bound; an empty result still renders a report with no detail
            ' rows.
            RptDs.Value = ds.Tables(0)
            ReportViewer1.LocalReport.DataSources.Add(RptDs)


            With ReportViewer1.LocalReport
                ' Nothing for device info and the out parameters gives the renderer's default PDF
                ' settings.
                Dim bytesOutput() As Byte = .Render("PDF", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                'ブラウザへ出力
                Response.ContentType = "Application/pdf"
                Response.BinaryWrite(bytesOutput)
                ' Response.End throws ThreadAbortException, so on success the cleanup lines after
                ' this block are skipped and control goes to the matching Catch.
                Response.End()
            End With

            ds.Dispose()
            RptDs = Nothing

        Catch exTh As System.Threading.ThreadAbortException
            ' The abort from Response.End is expected and swallowed here; Finally still
            ' disconnects.
            Exit Sub
        Catch ex As Exception
            ' Any other failure is reported to the browser with the procedure name as the first
            ' line.
            JMsgBox("Page_Load", ex.Message)
        Finally
            dbif.Disconnect()
        End Try

    End Sub

    ''' <summary>
    ''' Builds the whole SELECT by string concatenation, embedding the page fields as literals
    ''' rather than parameters.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        Dim sql As String
        sql = ""
        sql = "select "
        sql = sql & " tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.V_901 as tb1_V_901"
        sql = sql & ",tb1.V_902 as tb1_V_902"
        sql = sql & ",tb1.V_903 as tb1_V_903"
        sql = sql & ",tb1.V_1 as tb1_V_1"
        sql = sql & ",tb1.V_3 as tb1_V_3"
        sql = sql & ",tb1.V_4 as tb1_V_4"
        sql = sql & ",tb1.V_5 as tb1_V_5"
        sql = sql & ",tb1.V_6 as tb1_V_6"
        sql = sql & ",tb1.V_12 as tb1_V_12"
        sql = sql & ",tb1.V_14 as tb1_V_14"
        sql = sql & ",tb1.V_15 as tb1_V_15"
        sql = sql & ",tb1.V_16 as tb1_V_16"
        sql = sql & ",tb1.V_17 as tb1_V_17"
        sql = sql & ",tb1.V_23 as tb1_V_23"
        sql = sql & ",tb1.V_25 as tb1_V_25"
        sql = sql & ",tb1.V_26 as tb1_V_26"
        sql = sql & ",tb1.V_27 as tb1_V_27"
        sql = sql & ",tb1.V_28 as tb1_V_28"
        sql = sql & ",tb1.V_34 as tb1_V_34"
        sql = sql & ",tb1.V_36 as tb1_V_36"
        sql = sql & ",tb1.V_37 as tb1_V_37"
        sql = sql & ",tb1.V_38 as tb1_V_38"
        sql = sql & ",tb1.V_39 as tb1_V_39"
        sql = sql & ",tb1.V_45 as tb1_V_45"
        sql = sql & ",tb1.V_47 as tb1_V_47"
        sql = sql & ",tb1.V_48 as tb1_V_48"
        sql = sql & ",tb1.V_49 as tb1_V_49"
        sql = sql & ",tb1.V_50 as tb1_V_50"
        sql = sql & ",tb1.V_56 as tb1_V_56"
        sql = sql & ",tb1.V_58 as tb1_V_58"
        sql = sql & ",tb1.V_59 as tb1_V_59"
        sql = sql & ",tb1.V_60 as tb1_V_60"
        sql = sql & ",tb1.V_61 as tb1_V_61"
        sql = sql & ",tb1.V_67 as tb1_V_67"
        sql = sql & ",tb1.V_69 as tb1_V_69"
        sql = sql & ",tb1.V_70 as tb1_V_70"
        sql = sql & ",tb1.V_71 as tb1_V_71"
        sql = sql & ",tb1.V_72 as tb1_V_72"
        sql = sql & ",tb1.V_51A as tb1_V_51A"
        sql = sql & ",tb1.V_52A as tb1_V_52A"
        sql = sql & ",tb1.V_53A as tb1_V_53A"
        sql = sql & ",tb1.V_54A as tb1_V_54A"
        sql = sql & ",tb1.V_55A as tb1_V_55A"
        sql = sql & ",tb1.V_89 as tb1_V_89"
        sql = sql & ",tb1.V_91 as tb1_V_91"
        sql = sql & ",tb1.V_92 as tb1_V_92"
        sql = sql & ",tb1.V_93 as tb1_V_93"
        sql = sql & ",tb1.V_94 as tb1_V_94"
        sql = sql & ",tb1.V_300 as tb1_V_300"
        sql = sql & ",tb1.V_301 as tb1_V_301"
        sql = sql & ",tb1.V_302 as tb1_V_302"
        sql = sql & ",tb1.V_303 as tb1_V_303"
        sql = sql & ",tb1.V_305 as tb1_V_305"
        sql = sql & ",tb1.区分 as tb1_区分"
        sql = sql & ",tb1.V_91A as tb1_V_91A"
        sql = sql & ",tb1.V_92A as tb1_V_92A"
        sql = sql & ",tb1.V_93A as tb1_V_93A"
        sql = sql & ",tb1.V_94A as tb1_V_94A"
        sql = sql & ",tb1.V_96A as tb1_V_96A"
        sql = sql & ",tb1.V_56A as tb1_V_56A"
        sql = sql & ",tb1.V_57A as tb1_V_57A"
        sql = sql & ",tb1.V_58A as tb1_V_58A"
        sql = sql & ",tb1.V_59A as tb1_V_59A"
        sql = sql & ",tb1.V_60A as tb1_V_60A"
        sql = sql & ",tb1.NENDO as tb1_NENDO"
        ' Constant era-year labels repeated on every row: the year of gﾈﾝﾄﾞ plus GetWarekiR labels
        ' for one to five years before and after it, with spaces removed.
        sql = sql & ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        sql = sql & ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        sql = sql & ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        sql = sql & ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        sql = sql & ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        sql = sql & ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"
        sql = sql & ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        sql = sql & ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        sql = sql & ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        sql = sql & ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        sql = sql & ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"

        sql = sql & ", hm1.TNM as hm1_TNM"
        sql = sql & ", hm1.HNM as hm1_HNM"
        sql = sql & ", tm1.TNM as tm1_TNM"
        ' Uses oldhcd when it is positive, else hcd, padded to three digits; e.g. oldhcd 0 and hcd
        ' 7 give '007'. With no matching master row both are null and the result is null.
        sql = sql & ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        sql = sql & ", gm1.GENGO as gm1_GENGO"
        sql = sql & ", gm1.SDATE as gm1_SDATE"
        sql = sql & ", gm2.GENGO as gm2_GENGO"
        sql = sql & ", gm2.SDATE as gm2_SDATE"
        sql = sql & ", gm3.GENGO as gm3_GENGO"
        sql = sql & ", gm3.SDATE as gm3_SDATE"
        sql = sql & ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"
        ' And binds tighter than Or, so insurer numbers 1 to 299, 0 or 999 step three months back
        ' from gﾈﾝｹﾞﾂ, and any other number, e.g. 300, steps two months back. IIf evaluates both
        ' DateAdd calls before choosing.
        Dim stuki As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' The date is embedded through the default Date-to-String conversion, so the literal's
        ' format follows the server culture.
        sql = sql & ",'" & stuki & "' as stuki"
        sql = sql & " from 別表V年 as tb1"
        sql = sql & " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        sql = sql & " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' Each GENGO join picks the rows whose SDATE to EDATE range covers the given date,
        ' compared as yyyyMMdd strings. Being left joins, a date with no covering row yields nulls
        ' instead of dropping tb1 rows.
        sql = sql & " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        sql = sql & " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        sql = sql & " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"
        ' Besides exact TCD and HCD matches, HCD must lie within 1 to 887, so insurer numbers 0
        ' and 999 return no rows here. NENDO is compared with gﾈﾝﾄﾞ converted by default date
        ' formatting.
        sql = sql & "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString _
                     & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString _
                     & "   and   tb1.HCD between 001 and 887" _
                     & "   and   tb1.NENDO =  '" & gﾈﾝﾄﾞ & "'" _
                     & "   and   tb1.区分 =  " & gikbn1.ToString
        sql = sql & " ORDER BY tb1.hcd "
        sql = sql & ";"
        Sql_Select_Set = sql
    End Function

    ''' <summary>
    ''' Both message parts are JavaScript-string encoded, so quotes or line breaks in an exception
    ''' message cannot end the alert literal. The literal \n shows them on two lines.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim msg As String
        Dim strScript As String

        strScript = "<script language=javascript>"
        msg = HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2)
        strScript = strScript & "alert('" & msg & "');"
        strScript = strScript & "<" & "/script>"

        ' The script is written into the response body at the current output position, ahead of
        ' whatever the page renders afterward.
        Response.Write(strScript)

    End Sub
End Class
End Namespace
