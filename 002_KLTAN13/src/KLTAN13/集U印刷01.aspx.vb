' Produces a PDF of one prefecture and insurer's 別表集U figures. It reads the filter and header
' values from the session's Param_Struct and queries the kokuho ODBC connection. The rows are laid
' out through 集U印刷01.rdlc and written as the response body. Page_Load must copy the session values
' into the page fields before Sql_Select_Set runs, since the query reads only those fields.
' Ordinary failures are reported by a JavaScript alert from JMsgBox, and the connection is
' released once the Try has been entered, whatever the outcome.
Imports Microsoft.Reporting.WebForms
Imports System.Web

Namespace KLTAN13
Partial Public Class 集U印刷01
    Inherits System.Web.UI.Page

    Dim guserid As String

    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer           '   ﾄﾄﾞｳﾌｹﾝ
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer            '   保険者
    Dim gﾈﾝｹﾞﾂ As Date           '   年月度
    Dim gﾈﾝﾄﾞ As Date           '   年月度
    Dim gdiv As Integer
    Dim gmenu As String           '   メニュー
    Dim gikbn1 As Integer           '   委任区分
    Dim gikbn2 As Integer           '   委任区分
    Dim gikbn3 As Integer           '   委任区分
    Dim gskbn1 As String           '   出力順
    Dim gskbn2 As String           '   出力順
    Dim gskbn3 As String           '   出力順
    Dim g年月1 As Date           '   計算年月
    Dim g年月2 As Date           '   計算年月
    Dim g種別 As String           '   計算年月
    Dim gchkkey As String           '   更新関連
    Dim gupdchk(8) As String           '   更新関連
    ''' <summary>
    ''' Used only for the era text embedded as header literals in the SELECT list.
    ''' </summary>
    Dim cm As New ClsCommon

    ''' <summary>
    ''' Overwritten by the session's Param_Struct on each load; the SQL builder reads only the
    ''' g-fields copied from it.
    ''' </summary>
    Dim pm As ClsCommon.Param_Struct = New ClsCommon.Param_Struct

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim Wpath As String
        Dim objDbIf As OdbcDbIf     'DB宣言
        Dim ds As DataSet
        Dim reportDS As ReportDataSource
        Dim prmCount As Integer     'パラメータカウント
        Dim selectSql As String     'パラメータカウント


        ' No Param means the session is gone. The default Response.Redirect ends the response
        ' through a thread abort, so execution stops here, before any field copy, query or
        ' connection.
        If Session("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If

        '前画面からの情報を設定
        guserid = pm.guserid
        ' These copies feed the WHERE clause, the GENGO joins and the header columns, so they must
        ' be in place before the query text is built.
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

        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        ' Physical folder of the application root; 集U印刷01.rdlc is loaded from there.
        Wpath = HttpContext.Current.Server.MapPath(Request.ApplicationPath & "/")

        objDbIf = New OdbcDbIf
        ds = New DataSet("DataSet1")
        reportDS = New ReportDataSource

        Dim mySql As String
        ' Built before the Try, so a failure in the era formatting leaves Page_Load as an
        ' unhandled exception, with no alert.
        mySql = Sql_Select_Set()

        Try

            objDbIf.Connect("kokuho")
            ' The empty DataSet made above is replaced by the result; the report is bound to its
            ' first table only.
            ds = objDbIf.ExecuteSql3(mySql, -1)

            ' Reset puts the viewer back to its defaults so no earlier definition or data source
            ' is still attached when the path and source are set.
            ReportViewer1.Reset()

            ReportViewer1.LocalReport.ReportPath = Wpath & "集U印刷01.rdlc"

            ' Must equal the dataset name declared in 集U印刷01.rdlc, otherwise the report has
            ' nothing bound to its fields.
            reportDS.Name = "DataSet1"
            reportDS.Value = ds.Tables(0)

            ReportViewer1.LocalReport.DataSources.Add(reportDS)

            Dim bytView() As Byte
            bytView = ReportViewer1.LocalReport.Render("PDF")

            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(bytView)

            ' Ending the response raises ThreadAbortException, which the empty handler below
            ' absorbs so it is not reported as an error through JMsgBox.
            Response.End()

            ds.Dispose()
            reportDS = Nothing

        Catch ex As System.Threading.ThreadAbortException
        Catch oExcept As Exception
            ' Shows Page_Load and the exception message as two lines of one alert.
            JMsgBox("Page_Load", oExcept.Message)
        Finally
            ' Closes the connection after success, the absorbed abort or any other exception
            ' alike.
            objDbIf.Disconnect()
        End Try

    End Sub
    ''' <summary>
    ''' Assembles the SELECT text as one string with every value written inline. The aliases it
    ''' produces are the fields available to the report, so any alias change here must be matched in
    ''' 集U印刷01.rdlc.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        Dim mySql As String = ""

        mySql = "select "
        'tb1:別表集U
        mySql = mySql & " tb1.TUKI as tb1_TUKI" '"調整年月
        mySql = mySql & ",tb1.U_21 as tb1_U_21" '"①療養の給付　　　件数
        mySql = mySql & ",tb1.U_26 as tb1_U_26" '"①療養の給付　　　日数
        mySql = mySql & ",tb1.U_27 as tb1_U_27" '"①療養の給付　食事療養件数
        mySql = mySql & ",tb1.U_28 as tb1_U_28" '"①療養の給付　　　日数
        mySql = mySql & ",tb1.U_29 as tb1_U_29" '"②入院時食事療養費　件数
        mySql = mySql & ",tb1.U_30 as tb1_U_30" '"②入院時食事療養費　日数
        mySql = mySql & ",tb1.U_31 as tb1_U_31" '"③入院時生活療養費　件数
        mySql = mySql & ",tb1.U_32 as tb1_U_32" '"③入院時生活療養費　日数
        mySql = mySql & ",tb1.U_33 as tb1_U_33" '"①～④の小計　件数
        mySql = mySql & ",tb1.U_34 as tb1_U_34" '"①～④の小計　点数
        mySql = mySql & ",tb1.U_35 as tb1_U_35" '"④療養費　件数
        mySql = mySql & ",tb1.U_36 as tb1_U_36" '"④療養費　日数
        mySql = mySql & ",tb1.U_37 as tb1_U_37" '"⑤訪問看護療養費・家族訪問看護療養費　件数
        mySql = mySql & ",tb1.U_38 as tb1_U_38" '"⑤訪問看護療養費・家族訪問看護療養費　日数
        mySql = mySql & ",tb1.U_39 as tb1_U_39" '"⑥移送費　件数
        mySql = mySql & ",tb1.U_40 as tb1_U_40" '"⑥移送費　件数
        mySql = mySql & ",tb1.U_41 as tb1_U_41" '"⑥移送費　人員
        mySql = mySql & ",tb1.U_42 as tb1_U_42" '"①～⑥の合計　件数
        mySql = mySql & ",tb1.U_43 as tb1_U_43" '"①～⑥の合計　点数
        mySql = mySql & ",tb1.U_48 as tb1_U_48" '"食事療養費　（③を除く)　日数（表章単位日数）
        mySql = mySql & ",tb1.U_49 as tb1_U_49" '"生活療養費（③を除く)　　日数（表章単位日数）
        mySql = mySql & ",tb1.U_50 as tb1_U_50" '"食事療養費　　（再掲）　日数（表章単位日数）
        mySql = mySql & ",tb1.U_51 as tb1_U_51" '"生活療養費　　（再掲）　日数（表章単位日数）
        mySql = mySql & ",tb1.U_55 as tb1_U_55" '"入院の包括評価を再掲　日数（表章単位日数）
        mySql = mySql & ",tb1.U_56 as tb1_U_56" '"看護の包括評価を再掲　日数（表章単位日数）
        mySql = mySql & ",tb1.U_60 as tb1_U_60" '"退院時共同指導料を再掲　件数
        mySql = mySql & ",tb1.U_61 as tb1_U_61" '"入院時食事（生活）療養費の負担額を再掲　件数
        mySql = mySql & ",tb1.U_66 as tb1_U_66" '"地域加算を再掲　入院　日数（表章単位日数）
        mySql = mySql & ",tb1.U_75 as tb1_U_75" '"一般病棟入院基本料の減額対象及び特定入院料の加算を再掲　件数
        mySql = mySql & ",tb1.U_91 as tb1_U_91" '"①～⑥の合計　日数（表章単位日数）
        mySql = mySql & ",tb1.TCD as tb1_TCD" '"都道府県コード
        mySql = mySql & ",tb1.HCD as tb1_HCD" '"保険者コード
        mySql = mySql & ",tb1.U_44 as tb1_U_44" '"日数算定の対象となる日数　計
        mySql = mySql & ",tb1.U_45 as tb1_U_45" '"日数算定の対象となる日数　　　　うち医科入院
        mySql = mySql & ",tb1.U_46 as tb1_U_46" '"日数算定の対象となる日数　　　　うち医科外来
        mySql = mySql & ",tb1.U_47 as tb1_U_47" '"日数算定の対象となる日数　　　　うち歯科
        mySql = mySql & ",tb1.U_1 as tb1_U_1" '"療養費（費用額）　　件数
        mySql = mySql & ",tb1.U_2 as tb1_U_2" '"療養費（費用額）　　日数
        mySql = mySql & ",tb1.U_3 as tb1_U_3" '"療養費（決定額）　　治療用装具
        mySql = mySql & ",tb1.U_4 as tb1_U_4" '"療養費（決定額）　　治療用装具以外
        mySql = mySql & ",tb1.U_5 as tb1_U_5" '"療養費（決定額）　　小計
        mySql = mySql & ",tb1.U_92 as tb1_U_92" '"現金給付額　　第１欄　医療
        mySql = mySql & ",tb1.U_93 as tb1_U_93" '"現金給付額　　第１欄　治験
        mySql = mySql & ",tb1.U_94 as tb1_U_94" '"現金給付額　　第１欄　料金差額
        mySql = mySql & ",tb1.U_95 as tb1_U_95" '"現金給付額　　第１欄　入院時食事
        mySql = mySql & ",tb1.U_71 as tb1_U_71" '"現金給付額　　第２欄　療養収容
        mySql = mySql & ",tb1.U_72 as tb1_U_72" '"現金給付額　　第２欄　高額療養費
        mySql = mySql & ",tb1.U_73 as tb1_U_73" '"現金給付額　　第２欄　その他の療養費（含む治験）
        mySql = mySql & ",tb1.U_74 as tb1_U_74" '"現金給付額　　第２欄　＜うち入院時食事（生活）療養費＞
        ' Columns U_81 to U_85 of the third cash-benefit group are fetched too, under the same
        ' tb1_ aliasing.
        mySql = mySql & ",tb1.U_81 as tb1_U_81" '"現金給付額　　第３欄　改正後健保法の規定による家族療養費
        mySql = mySql & ",tb1.U_82 as tb1_U_82" '"現金給付額　　第３欄　高額療養附加金品
        mySql = mySql & ",tb1.U_83 as tb1_U_83" '"現金給付額　　第３欄　その他家族療養附加金品
        mySql = mySql & ",tb1.U_84 as tb1_U_84" '"現金給付額　　第３欄　療養費付加金
        mySql = mySql & ",tb1.U_85 as tb1_U_85" '"現金給付額　　第３欄　<内　高額療養費現物給付分>

        'ヘッダー用その他
        mySql = mySql & ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        ' Doubling each single quote keeps g種別 inside its SQL literal, e.g. it's becomes 'it''s'.
        mySql = mySql & ",'" & Replace(g種別, "'", "''") & "' as 種別"
        ' GetWarekiR text with spaces removed, 年, then the month from M月 with no zero padding,
        ' e.g. November gives 11月.
        mySql = mySql & ",'" & cm.GetWarekiR(g年月1).Replace(" ", "") & "年" & g年月1.ToString("M月") & "' as 年月1"
        mySql = mySql & ",'" & cm.GetWarekiR(g年月2).Replace(" ", "") & "年" & g年月2.ToString("M月") & "' as 年月2"

        mySql = mySql & ", hm1.TNM as hm1_TNM"
        mySql = mySql & ", hm1.HNM as hm1_HNM"
        mySql = mySql & ", tm1.TNM as tm1_TNM"
        ' A positive old code wins over the current one; FM000 formats it to three digits without
        ' the leading blank, so 5 becomes '005'.
        mySql = mySql & ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"

        mySql = mySql & ", gm1.GENGO as gm1_GENGO"
        mySql = mySql & ", gm1.SDATE as gm1_SDATE"
        mySql = mySql & ", gm2.GENGO as gm2_GENGO"
        mySql = mySql & ", gm2.SDATE as gm2_SDATE"
        mySql = mySql & ", gm3.GENGO as gm3_GENGO"
        mySql = mySql & ", gm3.SDATE as gm3_SDATE"

        '調整年月を求める
        Dim tgtDate As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))      '国保０２

        ' The date's default string conversion is used here, so its text depends on the server
        ' culture.
        mySql = mySql & ",'" & tgtDate & "' as stuki"

        mySql = mySql & " from 別表集U as tb1"

        mySql = mySql & " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        mySql = mySql & " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        ' The three GENGO rows are the eras covering gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ and tgtDate, compared as
        ' yyyyMMdd text. A date outside every range leaves that alias's columns null, while the
        ' 別表集U row is still returned.
        mySql = mySql & " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        mySql = mySql & " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        mySql = mySql & " left join GENGO as gm3 on gm3.SDATE <= '" & tgtDate.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & tgtDate.ToString("yyyyMMdd") & "'"

        ' Numeric match on one prefecture and one insurer; with no match, the table handed to the
        ' report is empty.
        mySql = mySql & "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString

        mySql = mySql & " ORDER BY tb1.hcd "
        mySql = mySql & ";"

        Sql_Select_Set = mySql

    End Function
    ''' <summary>
    ''' Emits an alert script into the page output. Both arguments pass through
    ''' JavaScriptStringEncode so a quote in the exception text cannot close the literal, and the VB
    ''' string \n becomes a JavaScript line break between them.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim myScript As String      'メッセージ出力スクリプト

        myScript = "<script language=javascript>"
        myScript = myScript & "alert('" + HttpUtility.JavaScriptStringEncode(pMsg1) + "\n" + HttpUtility.JavaScriptStringEncode(pMsg2) + "');"
        myScript = myScript & "</script>"

        Response.Write(myScript)

    End Sub

End Class
End Namespace
