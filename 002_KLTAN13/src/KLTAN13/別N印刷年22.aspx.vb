' Builds a PDF for one prefecture, insurer, fiscal year and category and sends it as the whole
' HTTP response. Page_Load first copies the session's Param_Struct into the page fields.
' Sql_Select_Set reads those fields, so it must be called only after that copy. Its single SELECT
' string is run over ODBC, and the first result table is bound to a local RDLC report. The report
' is rendered to PDF bytes, which are written to the response. Any other failure is shown to the
' browser through JMsgBox as a JavaScript alert.
Imports KLTAN13.ClsCommon
Imports System.Web
Imports System.Web.Caching
Imports System.Web.Configuration
Namespace KLTAN13
Public Class 別N印刷年22
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' These fields are filled from the session object on every load and are then read by
    ''' Sql_Select_Set while it builds the query.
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
    Dim pm As Param_Struct = New Param_Struct

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim dbif As OdbcDbIf
        Dim dbds As DataSet
        Dim ds2 As Microsoft.Reporting.WebForms.ReportDataSource
        Dim strSQL As String

        'セッションタイムアウト確認
        If Session("Param") Is Nothing Then
            ' Response.Redirect with one argument ends the response by throwing
            ' ThreadAbortException, so nothing below runs when the session has expired.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = Session("Param")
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

        ' For example, NENDO 2022-04-01, NENGETSU 2023-03-01, TCD 5, HCD 12 and div 1 give "2022"
        ' & "202303" & "05" & "012" & "01", which is 20222023030501201.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        Dim repDir As String
        ' Server.MapPath of the application root, so the .rdlc file is looked up in the
        ' application's top folder.
        repDir = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath + "/")

        dbif = New OdbcDbIf
        dbds = New DataSet("DataSet1")
        ds2 = New Microsoft.Reporting.WebForms.ReportDataSource
        strSQL = Me.Sql_Select_Set()

        Try
            dbif.Connect("kokuho")
            dbds = dbif.ExecuteSql3(strSQL, -1)

            'ReportViewer1のレポートオブジェクト設定
            Me.ReportViewer1.Reset()
            Debug.Print(repDir)
            Me.ReportViewer1.LocalReport.ReportPath = repDir & "別N印刷年22.rdlc"

            'データセット設定
            ds2.Name = "DataSet1"
            ds2.Value = dbds.Tables(0)
            Me.ReportViewer1.LocalReport.DataSources.Add(ds2)

            Dim bytViewer As Byte()
            ' PDFに変換
            bytViewer = Me.ReportViewer1.LocalReport.Render("PDF", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(bytViewer)
            ' Response.End throws ThreadAbortException, so the two cleanup lines below are not
            ' reached on success. The empty Catch swallows that exception so it is not reported as
            ' an error, and Finally still disconnects.
            Response.End()

            dbds.Dispose()
            ds2 = Nothing
        Catch ex As System.Threading.ThreadAbortException

        Catch ex As Exception
            ' Errors from the query or the rendering become a browser alert instead of a PDF.
            Call JMsgBox("Page_Load", ex.Message)
        Finally
            ' Runs on every path, including success, a redirect abort, or a failed Connect.
            dbif.Disconnect()
        End Try
    End Sub
    '-------------------------------------------------------------------
    ' ＳＱＬ作成
    '-------------------------------------------------------------------
    Private Function Sql_Select_Set() As String
        ' Each report field is aliased with its table prefix, such as tb1_ or hm1_, and the fields
        ' in the .rdlc refer to these aliases.
        Dim w_SQL As String = ""
        Dim w_バックデータ対象年月 As Date

        w_SQL = "select "
        w_SQL = w_SQL & " tb1.TUKI as tb1_TUKI"
        w_SQL = w_SQL & ",tb1.N_2 as tb1_N_2"
        w_SQL = w_SQL & ",tb1.N_3 as tb1_N_3"
        w_SQL = w_SQL & ",tb1.N_4 as tb1_N_4"
        w_SQL = w_SQL & ",tb1.N_5 as tb1_N_5"
        w_SQL = w_SQL & ",tb1.N_12 as tb1_N_12"
        w_SQL = w_SQL & ",tb1.N_13 as tb1_N_13"
        w_SQL = w_SQL & ",tb1.N_14 as tb1_N_14"
        w_SQL = w_SQL & ",tb1.N_15 as tb1_N_15"
        w_SQL = w_SQL & ",tb1.N_22 as tb1_N_22"
        w_SQL = w_SQL & ",tb1.N_23 as tb1_N_23"
        w_SQL = w_SQL & ",tb1.N_24 as tb1_N_24"
        w_SQL = w_SQL & ",tb1.N_25 as tb1_N_25"
        w_SQL = w_SQL & ",tb1.N_32 as tb1_N_32"
        w_SQL = w_SQL & ",tb1.N_33 as tb1_N_33"
        w_SQL = w_SQL & ",tb1.N_34 as tb1_N_34"
        w_SQL = w_SQL & ",tb1.N_35 as tb1_N_35"
        w_SQL = w_SQL & ",tb1.N_42 as tb1_N_42"
        w_SQL = w_SQL & ",tb1.N_43 as tb1_N_43"
        w_SQL = w_SQL & ",tb1.N_44 as tb1_N_44"
        w_SQL = w_SQL & ",tb1.N_45 as tb1_N_45"
        w_SQL = w_SQL & ",tb1.N_52 as tb1_N_52"
        w_SQL = w_SQL & ",tb1.N_53 as tb1_N_53"
        w_SQL = w_SQL & ",tb1.N_54 as tb1_N_54"
        w_SQL = w_SQL & ",tb1.N_55 as tb1_N_55"
        w_SQL = w_SQL & ",tb1.N_62 as tb1_N_62"
        w_SQL = w_SQL & ",tb1.N_63 as tb1_N_63"
        w_SQL = w_SQL & ",tb1.N_64 as tb1_N_64"
        w_SQL = w_SQL & ",tb1.N_65 as tb1_N_65"
        w_SQL = w_SQL & ",tb1.N_41A as tb1_N_41A"
        w_SQL = w_SQL & ",tb1.N_42A as tb1_N_42A"
        w_SQL = w_SQL & ",tb1.N_43A as tb1_N_43A"
        w_SQL = w_SQL & ",tb1.N_44A as tb1_N_44A"
        '医療給付費分
        w_SQL = w_SQL & ",tb1.N_82 as tb1_N_82"
        w_SQL = w_SQL & ",tb1.N_83 as tb1_N_83"
        w_SQL = w_SQL & ",tb1.N_84 as tb1_N_84"
        w_SQL = w_SQL & ",tb1.N_85 as tb1_N_85"
        w_SQL = w_SQL & ",tb1.N_901 as tb1_N_901"
        w_SQL = w_SQL & ",tb1.N_902 as tb1_N_902"
        w_SQL = w_SQL & ",tb1.N_903 as tb1_N_903"
        w_SQL = w_SQL & ",tb1.NENDO as tb1_NENDO"
        '退職医療分再掲
        w_SQL = w_SQL & ",tb1.TCD as tb1_TCD"
        w_SQL = w_SQL & ",tb1.HCD as tb1_HCD"
        w_SQL = w_SQL & ",tb1.区分 as tb1_区分"
        w_SQL = w_SQL & ",tb1.N_102 as tb1_N_102"
        w_SQL = w_SQL & ",tb1.N_103 as tb1_N_103"
        w_SQL = w_SQL & ",tb1.N_104 as tb1_N_104"
        w_SQL = w_SQL & ",tb1.N_105 as tb1_N_105"
        '一般被保険者退職被保険者等の給付費
        w_SQL = w_SQL & ",tb1.N_111 as tb1_N_111"
        w_SQL = w_SQL & ",tb1.N_112 as tb1_N_112"
        w_SQL = w_SQL & ",tb1.N_113 as tb1_N_113"
        w_SQL = w_SQL & ",tb1.N_114 as tb1_N_114"
        w_SQL = w_SQL & ",tb1.N_115 as tb1_N_115"
        '小計
        w_SQL = w_SQL & ",tb1.N_91A as tb1_N_91A"
        w_SQL = w_SQL & ",tb1.N_92A as tb1_N_92A"
        w_SQL = w_SQL & ",tb1.N_93A as tb1_N_93A"
        w_SQL = w_SQL & ",tb1.N_94A as tb1_N_94A"
        '歯科医療給付費分
        w_SQL = w_SQL & ",tb1.N_45A as tb1_N_45A"
        w_SQL = w_SQL & ",tb1.N_46A as tb1_N_46A"
        w_SQL = w_SQL & ",tb1.N_47A as tb1_N_47A"
        w_SQL = w_SQL & ",tb1.N_48A as tb1_N_48A"
        '医療給付費分
        w_SQL = w_SQL & ",tb1.N_61A as tb1_N_61A"
        w_SQL = w_SQL & ",tb1.N_62A as tb1_N_62A"
        w_SQL = w_SQL & ",tb1.N_63A as tb1_N_63A"
        w_SQL = w_SQL & ",tb1.N_64A as tb1_N_64A"

        '和暦変換
        w_SQL = w_SQL & ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "'" & " as Wareki"
        w_SQL = w_SQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "'" & " as Wareki1"
        w_SQL = w_SQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "'" & " as Wareki2"
        w_SQL = w_SQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "'" & " as Wareki3"
        w_SQL = w_SQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "'" & " as Wareki4"
        w_SQL = w_SQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "'" & " as Wareki5"

        w_SQL = w_SQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "'" & " as Wareki01"
        w_SQL = w_SQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "'" & " as Wareki02"
        w_SQL = w_SQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "'" & " as Wareki03"
        w_SQL = w_SQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "'" & " as Wareki04"
        w_SQL = w_SQL & ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "'" & " as Wareki05"

        w_SQL = w_SQL & ", hm1.TNM as hm1_TNM"
        w_SQL = w_SQL & ", hm1.HNM as hm1_HNM"
        w_SQL = w_SQL & ", tm1.TNM as tm1_TNM"
        '保険者マスタのデータが古い場合、古いデータに書き換える
        w_SQL = w_SQL & ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        w_SQL = w_SQL & ", gm1.GENGO as gm1_GENGO"
        w_SQL = w_SQL & ", gm1.SDATE as gm1_SDATE"
        w_SQL = w_SQL & ", gm2.GENGO as gm2_GENGO"
        w_SQL = w_SQL & ", gm2.SDATE as gm2_SDATE"
        w_SQL = w_SQL & ", gm3.GENGO as gm3_GENGO"
        w_SQL = w_SQL & ", gm3.SDATE as gm3_SDATE"

        ' The category name is computed once in VB from gikbn1 and the month, then embedded as a
        ' literal column.
        w_SQL = w_SQL & ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"

        ' And binds tighter than Or, so the three-month branch applies to insurer numbers 1 to
        ' 299, 0 and 999. For example, HCD 150 with month 2023-03 gives 2022-12, while HCD 500
        ' gives 2023-01. IIf evaluates both DateAdd calls and returns an Object that is converted
        ' back to Date.
        w_バックデータ対象年月 = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' The date is inserted using Date's default string conversion, so its format follows the
        ' server culture.
        w_SQL = w_SQL & ",'" & w_バックデータ対象年月 & "' as stuki"

        w_SQL = w_SQL & " from 別表N年 as tb1"

        w_SQL = w_SQL & " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        w_SQL = w_SQL & " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        ' Each GENGO join picks the era row whose SDATE to EDATE range contains the given date,
        ' compared as yyyyMMdd strings. The three joins cover the fiscal year, the month and the
        ' back-data month.
        w_SQL = w_SQL & " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"   '和暦変換
        w_SQL = w_SQL & " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"   '和暦変換
        w_SQL = w_SQL & " left join GENGO as gm3 on gm3.SDATE <= '" & w_バックデータ対象年月.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & w_バックデータ対象年月.ToString("yyyyMMdd") & "'"   '和暦変換

        ' HCD must equal the session insurer and also lie between 1 and 887, so an insurer number
        ' of 0 or 999 yields no rows. NENDO is compared with gNENDO in its default Date string
        ' form.
        w_SQL = w_SQL & "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " " & "  and " & "  tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " " & "  and " & "  tb1.HCD between 001 and 887" & " " & "  and " & "  tb1.NENDO =  " & "'" & gﾈﾝﾄﾞ & "'" & " " & "  and " & "  tb1.区分 =  " & gikbn1.ToString()

        w_SQL = w_SQL & " ORDER BY "
        w_SQL = w_SQL & "tb1.hcd "


        w_SQL = w_SQL & ";"

        Return w_SQL
    End Function
    Private Sub JMsgBox(pMsg1 As String, pMsg2 As String)
        ' Both texts pass through JavaScriptStringEncode so that quotes or line breaks in an
        ' exception message cannot end the alert literal early. The \n stays as an escape inside
        ' the JavaScript string and splits the alert into two lines.
        Dim wMsg As String = "<script language=javascript>"
        wMsg = wMsg & "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        wMsg = wMsg & "</script>"
        Response.Write(wMsg)
    End Sub

End Class
End Namespace
