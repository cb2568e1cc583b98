' Produces a PDF report of 入所老人 rows for one prefecture, insurer, month and fiscal year taken from
' the session parameters. Page_Load copies the session's Param_Struct into the page fields, and
' Sql_Select_Set builds a single SELECT from them. That query adds era-formatted year labels,
' era-name joins and the insurer code to each row. The first result table is bound as DataSet1 to
' 入老印刷3.rdlc, rendered to PDF and written as the whole response. Any other error is shown as a
' browser alert by JMsgBox.
Imports Microsoft.Reporting.WebForms
Imports System.Web.HttpContext

Namespace KLTAN13
Public Class 入老印刷3
    Inherits System.Web.UI.Page

    Dim guserid As String
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    Dim gﾈﾝｹﾞﾂ As Date
    Dim gﾈﾝﾄﾞ As Date
    Dim gdiv As Integer               '0:保険者マスタ　1以上:法別マスタ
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
    ''' Replaced in Page_Load by the session's Param_Struct, and every g field above is copied from
    ''' it.
    ''' </summary>
    Dim pm As New ClsCommon.Param_Struct

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'セッション情報の引き継ぎ
        If Session("Param") Is Nothing Then
            ' Redirect ends the response by raising ThreadAbortException, so a request without
            ' session parameters never reaches the query below.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = DirectCast(Session("Param"), ClsCommon.Param_Struct)
        End If

        guserid = pm.guserid
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ
        gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ
        gdiv = pm.gdiv               '0:保険者マスタ　1以上:法別マスタ
        gmenu = pm.gmenu
        gikbn1 = pm.gikbn1
        gikbn2 = pm.gikbn2
        gikbn3 = pm.gikbn3
        gskbn1 = pm.gskbn1
        gskbn2 = pm.gskbn2
        gskbn3 = pm.gskbn3
        ' Fixed-width key built from the year of gﾈﾝﾄﾞ, then yyyyMM of gﾈﾝｹﾞﾂ, then the prefecture
        ' (2 digits), insurer (3) and gdiv (2). For example 2020, 2020-06, 13, 5 and 0 give
        ' "20202020061300500".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        ' The physical folder of the application root, where 入老印刷3.rdlc is looked up.
        Dim hpath As String = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath + "/")


        Dim db As New OdbcDbIf
        Dim ds As New System.Data.DataSet("DataSet1")
        Dim データセット As New ReportDataSource()
        Dim sql As String

        sql = Sql_Select_Set()                              'SQL設定

        Try
            db.Connect("kokuho")
            ds = db.ExecuteSql3(sql, -1)            'SQL文実行、テーブル作成

            ' Reset drops any earlier definition and data sources before the report path is set.
            ReportViewer1.Reset()
            ReportViewer1.LocalReport.ReportPath = hpath & "入老印刷3.rdlc"
            データセット.Name = "DataSet1"
            データセット.Value = ds.Tables(0)
            ' DataSet1 must match the dataset name inside the .rdlc, and only the first table
            ' returned by the query is bound.
            ReportViewer1.LocalReport.DataSources.Add(データセット)

            Dim bytes As Byte()
            bytes = ReportViewer1.LocalReport.Render("PDF")
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(bytes)
            ' Response.End raises ThreadAbortException. The empty Catch below absorbs it so a
            ' delivered PDF is not reported as a failure, and Finally still disconnects the
            ' database.
            Response.End()
            ds.Dispose()
            データセット = Nothing
        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            ' Reached only by real failures in connecting, querying or rendering.
            JMsgBox("Page_Load", ex.Message)
        Finally
            db.Disconnect()
        End Try

    End Sub

    ''' <summary>
    ''' Builds the report query. It takes the data columns of 入所老人, then adds era-year labels
    ''' computed in code as text constants, then master names and era rows found by date-range
    ''' joins.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        Dim sql As String = ""

        sql = "select "
        sql = sql & " tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.W901 as tb1_W901"
        sql = sql & ",tb1.W902 as tb1_W902"
        sql = sql & ",tb1.W903 as tb1_W903"
        sql = sql & ",tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.W1 as tb1_W1"
        sql = sql & ",tb1.W51 as tb1_W51"
        sql = sql & ",tb1.W4 as tb1_W4"
        sql = sql & ",tb1.W5 as tb1_W5"
        sql = sql & ",tb1.W52 as tb1_W52"
        sql = sql & ",tb1.W6 as tb1_W6"
        sql = sql & ",tb1.W97 as tb1_W97"
        sql = sql & ",tb1.W7 as tb1_W7"
        sql = sql & ",tb1.W8 as tb1_W8"
        sql = sql & ",tb1.W53 as tb1_W53"
        sql = sql & ",tb1.W54 as tb1_W54"
        sql = sql & ",tb1.W55 as tb1_W55"
        sql = sql & ",tb1.W56 as tb1_W56"
        sql = sql & ",tb1.W57 as tb1_W57"
        sql = sql & ",tb1.W59 as tb1_W59"
        sql = sql & ",tb1.W60 as tb1_W60"
        sql = sql & ",tb1.W61 as tb1_W61"
        sql = sql & ",tb1.W62 as tb1_W62"
        sql = sql & ",tb1.W63 as tb1_W63"
        sql = sql & ",tb1.W65 as tb1_W65"
        sql = sql & ",tb1.W25 as tb1_W25"
        sql = sql & ",tb1.W26 as tb1_W26"
        sql = sql & ",tb1.W27 as tb1_W27"
        sql = sql & ",tb1.W28 as tb1_W28"
        sql = sql & ",tb1.W30 as tb1_W30"
        sql = sql & ",tb1.W32 as tb1_W32"
        sql = sql & ",tb1.W33 as tb1_W33"
        sql = sql & ",tb1.W34 as tb1_W34"
        sql = sql & ",tb1.W35 as tb1_W35"
        sql = sql & ",tb1.W37 as tb1_W37"

        '和暦　補正回数
        sql = sql & ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"  '和暦年度
        ' GetWareki formats the fiscal year itself, and GetWarekiR formats the years around it.
        ' Wareki1–Wareki5 are 1 to 5 years after gﾈﾝﾄﾞ and Wareki01–Wareki05 are 1 to 5 years
        ' before, so for a 2020 fiscal year they cover 2015 to 2025. Spaces are removed from each
        ' label before it is quoted into the SQL.
        sql = sql & ",'" & cm.GetWarekiR(Microsoft.VisualBasic.DateAdd(DateInterval.Year, 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"  '和暦年度
        sql = sql & ",'" & cm.GetWarekiR(Microsoft.VisualBasic.DateAdd(DateInterval.Year, 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"  '和暦年度
        sql = sql & ",'" & cm.GetWarekiR(Microsoft.VisualBasic.DateAdd(DateInterval.Year, 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"  '和暦年度
        sql = sql & ",'" & cm.GetWarekiR(Microsoft.VisualBasic.DateAdd(DateInterval.Year, 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"  '和暦年度
        sql = sql & ",'" & cm.GetWarekiR(Microsoft.VisualBasic.DateAdd(DateInterval.Year, 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"  '和暦年度
        sql = sql & ",'" & cm.GetWarekiR(Microsoft.VisualBasic.DateAdd(DateInterval.Year, -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"  '和暦年度
        sql = sql & ",'" & cm.GetWarekiR(Microsoft.VisualBasic.DateAdd(DateInterval.Year, -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"  '和暦年度
        sql = sql & ",'" & cm.GetWarekiR(Microsoft.VisualBasic.DateAdd(DateInterval.Year, -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"  '和暦年度
        sql = sql & ",'" & cm.GetWarekiR(Microsoft.VisualBasic.DateAdd(DateInterval.Year, -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"  '和暦年度
        sql = sql & ",'" & cm.GetWarekiR(Microsoft.VisualBasic.DateAdd(DateInterval.Year, -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"  '和暦年度

        sql = sql & ", hm1.TNM as hm1_TNM"
        sql = sql & ", hm1.HNM as hm1_HNM"
        sql = sql & ", tm1.TNM as tm1_TNM"
        ' Shows the old insurer code when one above zero exists, otherwise the current one. Either
        ' is zero-padded to three digits by to_char with FM000, so oldhcd 7 becomes "007". A null
        ' or zero oldhcd falls to hcd.
        sql = sql & ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        sql = sql & ", gm1.GENGO as gm1_GENGO"
        sql = sql & ", gm1.SDATE as gm1_SDATE"
        sql = sql & ", gm2.GENGO as gm2_GENGO"
        sql = sql & ", gm2.SDATE as gm2_SDATE"
        sql = sql & ", gm3.GENGO as gm3_GENGO"
        sql = sql & ", gm3.SDATE as gm3_SDATE"
        ' And binds before Or. Insurer numbers 1–299, 0 and 999 go back 3 months from gﾈﾝｹﾞﾂ and
        ' all others go back 2. With 2020-06-01, insurer 150 gives 2020-03-01 and insurer 300
        ' gives 2020-04-01. The result feeds stuki and the gm3 join.
        Dim wdate As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        sql = sql & ",'" & wdate & "' as stuki"

        sql = sql & " from 入所老人 as tb1"
        sql = sql & " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        sql = sql & " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' Each GENGO join picks the era whose SDATE–EDATE range contains a date written as
        ' yyyyMMdd: gm1 for the fiscal year, gm2 for the month and gm3 for wdate. An era row is
        ' found independently for each of the three dates.
        sql = sql & " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        sql = sql & " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        sql = sql & " left join GENGO as gm3 on gm3.SDATE <= '" & wdate.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & wdate.ToString("yyyyMMdd") & "'"
        ' Narrows the rows to one prefecture, insurer, month and fiscal year. TUKI and NENDO are
        ' compared with the dates concatenated as text in the default Date-to-String form, not
        ' yyyyMMdd, so the stored values have to match that form.
        sql = sql & "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'   and   tb1.NENDO =  '" & gﾈﾝﾄﾞ & "'"
        ' Rows are ordered by insurer code, which matters only if the filter above returns more
        ' than one insurer.
        sql = sql & " ORDER BY tb1.hcd "
        sql = sql & ";"
        Sql_Select_Set = sql

    End Function

    ''' <summary>
    ''' Writes an inline script that pops up an alert with a caption and a message.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        'JavaScriptのAlertメッセージ表示処理
        Dim msg As String
        msg = "<script language=javascript>"
        ' JavaScriptStringEncode escapes quotes and backslashes so each text stays inside the
        ' single-quoted literal, and the VB text \n becomes a newline escape in the script.
        msg = msg & "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        msg = msg & "<" & "/script>"
        Response.Write(msg)
    End Sub

End Class
End Namespace
