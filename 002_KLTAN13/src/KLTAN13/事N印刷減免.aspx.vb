' Produces the reduction-list PDF for the session's period and 中区分 and writes it directly to the
' response. Page_Load loads the session's Param_Struct into page fields before calling
' Sql_Select_Set, which builds its SQL from them. The query's first table becomes the data for
' 事N印刷減免.rdlc, and the rendered bytes become the whole reply. Errors other than the stop raised by
' Response.End are shown as an alert by JMsgBox.
Imports KLTAN13.ClsCommon

Namespace KLTAN13
Public Class 事N印刷減免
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
    Dim gupdchk(8) As String

    Dim cm As New ClsCommon
    Private pm As New Param_Struct

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim RepDir As String      'レポートファイルのパス
        Dim Db As New OdbcDbIf
        Dim ds As New DataSet("DataSet1")
        Dim rds As New Microsoft.Reporting.WebForms.ReportDataSource
        Dim sqlstr As String

        If Session("Param") Is Nothing Then
            ' The parameterless Redirect also ends the response, so an expired session never
            ' reaches the report code.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = CType(Session("Param"), Param_Struct)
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

        ' Each part has a fixed width, for example fiscal year "2024", month "202405", "01", "120"
        ' and "03" concatenated.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        RepDir = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath & "/") 'ReportアプリケーションのPATH

        'データセット取得処理
        sqlstr = Sql_Select_Set()

        Try
            Db.Connect("kokuho")
            ds = Db.ExecuteSql3(sqlstr)

            'reportタグへ設定するため
            ReportViewer1.Reset()
            ReportViewer1.LocalReport.ReportPath = RepDir & "事N印刷減免.rdlc"        'rdlcファイルを設定

            ' The report looks up its data by this name, so it has to equal the dataset name
            ' inside the rdlc.
            rds.Name = "DataSet1"             'rdlcで設定のデータセット
            rds.Value = ds.Tables(0)
            ReportViewer1.LocalReport.DataSources.Add(rds)

            'pdf作成
            Dim bytes As Byte() = ReportViewer1.LocalReport.Render("PDF", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(bytes)

            ' Response.End ends the request by throwing ThreadAbortException, which the first
            ' Catch below deliberately swallows.
            Response.End()

            ds.Dispose()
            rds = Nothing

        Catch exThred As System.Threading.ThreadAbortException           'response.endでとまる
        Catch ex As Exception
            JMsgBox("Page_Load", ex.Message)
            Exit Sub
        Finally
            ' Disconnect is in Finally so the connection is closed whether rendering succeeded,
            ' was stopped by Response.End or failed.
            Db.Disconnect()
        End Try

    End Sub

    ''' <summary>
    ''' Builds the query over X1一覧表 with insurer, category and era lookups; unlike the 区分-filtered
    ''' list, it filters only on 中区分 and sorts by 大区分, 中区分 and month.
    ''' </summary>
    Private Function Sql_Select_Set() As String

        Dim sql As String = ""

        sql = "select "
        sql &= " tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.中区分 as tb1_中区分"
        sql &= ",tb1.大区分 as tb1_大区分"
        sql &= ",tb1.年月 as tb1_年月"
        sql &= ",tb1.X3312 as tb1_X3312"
        sql &= ",tb1.X3313 as tb1_X3313"
        sql &= ",tb1.X3314 as tb1_X3314"
        sql &= ",tb1.X3315 as tb1_X3315"
        sql &= ",tb1.X3316 as tb1_X3316"
        sql &= ",tb1.X3317 as tb1_X3317"
        sql &= ",tb1.X3322 as tb1_X3322"


        sql &= ", hm1.TNM as hm1_TNM"
        sql &= ", hm1.HNM as hm1_HNM"
        sql &= ", dkb.名称 as 大区分名"
        sql &= ", ckb.名称 as 中区分名"
        sql &= ", gm2.GENGO as gm2_GENGO"
        sql &= ", gm2.SDATE as gm2_SDATE"

        ' The 区分 name is calculated once in code and placed in the SELECT as a literal, so all
        ' rows share it.
        sql &= ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"

        ' With And taking precedence over Or, codes 0, 999 and 1–299 use three months back, and
        ' others use two; for example 999 with 2024-01-01 yields 2023-10-01, and 450 yields
        ' 2023-11-01.
        Dim htuki As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))

        ' The date is converted to text in the current culture's default format before being
        ' quoted into the SQL.
        sql &= ",'" & htuki & "' as stuki"

        sql &= " from X1一覧表 as tb1"
        sql &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        sql &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' The era join tests only whether gﾈﾝｹﾞﾂ as yyyyMMdd lies between SDATE and EDATE, so the
        ' era columns are identical on every row.
        sql &= " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        sql &= " left join 大区分M as dkb on dkb.大区分=tb1.大区分"
        sql &= " left join 中区分M as ckb on ckb.大区分=tb1.大区分 and ckb.中区分=tb1.中区分"
        sql &= " where tb1.中区分 = " & gikbn2

        sql &= " ORDER BY " _
            & "tb1.大区分 ASC,tb1.中区分 ASC,tb1.年月 ASC"
        sql &= ";"

        Return sql

    End Function

    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim msg As String

        msg = "<script language=javascript>"
        ' JavaScriptStringEncode escapes quotes and newlines so the messages stay inside the alert
        ' string, and \n splits the two messages onto separate lines.
        msg += "alert('" + HttpUtility.JavaScriptStringEncode(pMsg1) + "\n" + HttpUtility.JavaScriptStringEncode(pMsg2) + "');"
        msg += "<" & "/script>"
        Response.Write(msg)


    End Sub
End Class
End Namespace
