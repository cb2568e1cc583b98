' Produces a PDF report from V一覧表 for the 中区分 held in the session parameters. Page_Load copies the
' session's Param_Struct into the page fields, and Sql_Select_Set builds one SELECT from those
' fields. The first result table is bound as DataSet1 to 事V印刷4.rdlc, rendered to PDF and written
' as the whole response. Any other error is shown in the browser through JMsgBox.
Imports Microsoft.Reporting.WebForms
Imports System.Web.HttpContext

Namespace KLTAN13
Public Class 事V印刷4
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
    ''' Replaced in Page_Load by the Param_Struct kept in the session, and every g field above is
    ''' copied from it before the query is built.
    ''' </summary>
    Dim pm As New ClsCommon.Param_Struct

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'セッション情報の引き継ぎ
        If Session("Param") Is Nothing Then
            ' Redirect ends the response by raising ThreadAbortException, so a request without
            ' session parameters never reaches the query. The mode=timeout flag tells the login
            ' page why it was sent there.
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
        ' The key is made of fixed-width parts: the year of gﾈﾝﾄﾞ, then yyyyMM of gﾈﾝｹﾞﾂ, then
        ' 2-digit prefecture, 3-digit insurer and 2-digit gdiv. For example 2020, 2020-06, 13, 5
        ' and 0 give "20202020061300500".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        ' The physical folder of the application root, where the .rdlc file is expected.
        Dim hpath As String = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath + "/")


        Dim db As New OdbcDbIf
        Dim ds As New System.Data.DataSet("DataSet1")
        Dim データセット As New ReportDataSource()
        Dim sql As String

        sql = Sql_Select_Set()                              'SQL設定

        Try
            db.Connect("kokuho")
            ds = db.ExecuteSql3(sql, -1)            'SQL文実行、テーブル作成

            ' Reset clears any earlier report definition and data sources before the new path and
            ' source are set.
            ReportViewer1.Reset()
            ReportViewer1.LocalReport.ReportPath = hpath & "事V印刷4.rdlc"
            データセット.Name = "DataSet1"
            データセット.Value = ds.Tables(0)
            ' The name DataSet1 must match the dataset name declared inside the .rdlc, and only
            ' Tables(0) of the query result is bound.
            ReportViewer1.LocalReport.DataSources.Add(データセット)

            Dim bytes As Byte()
            bytes = ReportViewer1.LocalReport.Render("PDF")
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(bytes)
            ' Response.End raises ThreadAbortException. The empty Catch below absorbs it, so a
            ' finished PDF is not reported as an error, and Finally still disconnects.
            Response.End()
            ds.Dispose()
            データセット = Nothing
        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception
            ' Only non-abort failures reach here, such as a connection, SQL or render error.
            JMsgBox("Page_Load", ex.Message)
        Finally
            db.Disconnect()
        End Try

    End Sub

    ''' <summary>
    ''' Builds the report query, which joins the master names onto V一覧表 rows and adds constant
    ''' columns worked out in code.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        Dim sql As String = ""

        sql = "select "
        sql = sql & " tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.大区分 as tb1_大区分"
        sql = sql & ",tb1.中区分 as tb1_中区分"
        sql = sql & ",tb1.区分 as tb1_区分"
        sql = sql & ",tb1.年月 as tb1_年月"
        sql = sql & ",tb1.V1312 as tb1_V1312"
        sql = sql & ",tb1.V1313 as tb1_V1313"

        sql = sql & ", hm1.TNM as hm1_TNM"
        sql = sql & ", hm1.HNM as hm1_HNM"
        sql = sql & ", gm2.GENGO as gm2_GENGO"
        sql = sql & ", gm2.SDATE as gm2_SDATE"
        sql = sql & ", dkb.名称 as 大区分名"
        sql = sql & ", ckb.名称 as 中区分名"
        ' 区分名 is the same literal on every row, taken from gikbn1 and gﾈﾝｹﾞﾂ.
        sql = sql & ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"
        ' And binds before Or. Insurer numbers 1–299, 0 and 999 go back 3 months, and all others
        ' go back 2. With gﾈﾝｹﾞﾂ 2020-06-01, insurer 150 gives 2020-03-01 and insurer 300 gives
        ' 2020-04-01.
        Dim wdate As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        sql = sql & ",'" & wdate & "' as stuki"

        sql = sql & " from V一覧表 as tb1"
        sql = sql & " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        sql = sql & " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' Picks the GENGO row whose SDATE–EDATE range contains gﾈﾝｹﾞﾂ, written as an 8-digit
        ' yyyyMMdd literal.
        sql = sql & " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        sql = sql & " left join 大区分M as dkb on dkb.大区分=tb1.大区分"
        sql = sql & " left join 中区分M as ckb on ckb.大区分=tb1.大区分 and ckb.中区分=tb1.中区分"

        ' gikbn2 is the only filter, so the rows are not limited by prefecture, insurer or month.
        sql = sql & "  where tb1.中区分 =  " & gikbn2

        sql = sql & " ORDER BY  tb1.区分 ASC,tb1.大区分 ASC,tb1.中区分 ASC,tb1.年月 ASC"

        sql = sql & ";"
        Sql_Select_Set = sql

    End Function

    ''' <summary>
    ''' Writes an inline script that pops up an alert.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        'JavaScriptのAlertメッセージ表示処理
        Dim msg As String
        msg = "<script language=javascript>"
        ' JavaScriptStringEncode escapes quotes and backslashes so both texts stay inside the
        ' single-quoted literal. The VB text \n reaches the script as a newline escape between
        ' them.
        msg = msg & "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        msg = msg & "<" & "/script>"
        Response.Write(msg)
    End Sub

End Class
End Namespace
