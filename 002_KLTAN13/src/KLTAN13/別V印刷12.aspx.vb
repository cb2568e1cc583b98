' Produces a PDF report for one prefecture, insurer, entry month, fiscal year and class, read from
' the 別表V table. Page_Load copies the shared session parameters into page fields and asks
' Sql_Select_Set for a query built from those fields. The query joins the insurer, prefecture and
' era masters and adds constant era-label columns. Page_Load runs it over ODBC and binds the first
' result table to a local RDLC report. The report is rendered as PDF and written as the whole
' response; other errors reach the browser through JMsgBox as a script alert.
Imports Microsoft.VisualBasic
Imports System.Data.Odbc
Imports System.Data
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Microsoft.Reporting.WebForms

Namespace KLTAN13
Partial Public Class 別V印刷12
    Inherits System.Web.UI.Page
#Region "共通初期処理"
    Private guserid As String           'ﾕｰｻﾞｰID

    ''' <summary>
    ''' Filled from the session parameter in Page_Load before Sql_Select_Set runs; the prefecture
    ''' and insurer numbers go straight into the WHERE clause as numbers.
    ''' </summary>
    Private gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer        '都道府県番号
    Private gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer          '保険者番号
    ''' <summary>
    ''' Both dates are used as the SQL date literals and as the reference points for the era lookups
    ''' and labels.
    ''' </summary>
    Private gﾈﾝｹﾞﾂ As Date              '入力年月
    Private gﾈﾝﾄﾞ As Date              '年度

    ''' <summary>
    ''' In the code shown, only used as the last two digits of gchkkey.
    ''' </summary>
    Private gdiv As Integer             '処理タイプ
    Private gmenu As String             '呼出元メニュー名

    '/*----抽出条件----*/
    Private gikbn1 As Integer          '抽出区分１
    ''' <summary>
    ''' Only gikbn1 takes part in the query and the class name shown here.
    ''' </summary>
    Private gikbn2 As Integer          '抽出区分２
    Private gikbn3 As Integer          '抽出区分３

    Private gskbn1 As String           '出力順１
    Private gskbn2 As String           '出力順２
    Private gskbn3 As String           '出力順３

    '↓画面間のパスワードの引継ぎを追加
    Private gchkkey As String

    Private gupdchk(8) As String
    ''' <summary>
    ''' Supplies the era-label and class-name conversions embedded in the query text.
    ''' </summary>
    Private cm As New ClsCommon
    ''' <summary>
    ''' Replaced as a whole by the session object in Page_Load, so its initial instance is not what
    ''' later code reads.
    ''' </summary>
    Private pm As New ClsCommon.Param_Struct                    ' パラメータ用

#End Region

    ''' <summary>
    ''' Handles every request in one pass: check the session, build the SQL, fetch the data, render
    ''' the PDF and end the response.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        'ｾｯｼｮﾝ情報が既にｸﾘｱされている場合、ログイン画面に遷移
        If Session("Param") Is Nothing Then
            ' Redirect with a single argument ends the response by raising ThreadAbortException,
            ' so the field copies below are not reached when the session has timed out.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            ''共通モジュールへ値を渡す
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

        '↓画面間のパスワードの引継ぎを追加
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        ' Physical root folder of the application; the .rdlc file is expected directly inside it.
        Dim rptfil As String = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath & "/")
        Dim MyDB As OdbcDbIf = New OdbcDbIf
        Dim ds As DataSet = New DataSet("DataSet1")
        Dim dSource As ReportDataSource = New ReportDataSource()
        Dim strSQL As String

        strSQL = Sql_Select_Set()

        Try
            ' Opened inside the Try so the Finally block disconnects on success, on error and when
            ' the response is ended.
            MyDB.Connect("kokuho")
            ds = MyDB.ExecuteSql3(strSQL, -1)

            '帳票用ReportViewerコントロール指定
            ReportViewer1.Reset()

            'レポート定義（.rdlc）ファイルパス
            ReportViewer1.LocalReport.ReportPath = rptfil & "別V印刷12.rdlc"

            'レポートに渡すデータセットを指定(レポート定義ファイル内　<DataSets><DataSet Name = "DataSet1">)
            dSource.Name = "DataSet1"      'レポート内のデータセット名
            ' Only the first result table is bound; an empty table still renders the report, just
            ' with no detail rows.
            dSource.Value = ds.Tables(0)
            'レポートに渡すデータセットを指定
            '　　複数のデータテーブルを渡せる
            ReportViewer1.LocalReport.DataSources.Add(dSource)
            Dim byteViewer As Byte()
            ' Passing Nothing for device info and every out parameter accepts the renderer's PDF
            ' defaults.
            byteViewer = ReportViewer1.LocalReport.Render("PDF", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(byteViewer)
            ' End raises ThreadAbortException, which the empty handler below absorbs so a normal
            ' finish is not shown as an error; the Finally block still runs.
            Response.End()

            ds.Dispose()
            dSource = Nothing
        Catch ex As System.Threading.ThreadAbortException

        Catch ex As Exception
            ' The alert script is written into the response instead of a PDF, so the browser
            ' receives HTML.
            Call JMsgBox("Page_Load", ex.Message)
            Exit Sub
        Finally
            MyDB.Disconnect()
        End Try

    End Sub
    ''' <summary>
    ''' Reads the page fields, so it must run after Page_Load has copied them from the session. Each
    ''' selected constant, such as the era labels and the class name, is repeated on every row so
    ''' the report can print it in headers.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        Sql_Select_Set = ""
        Sql_Select_Set = "select "
        Sql_Select_Set = Sql_Select_Set & " tb1.TUKI as tb1_TUKI"

        Sql_Select_Set = Sql_Select_Set & ",tb1.NENDO as tb1_NENDO"
        Sql_Select_Set = Sql_Select_Set & ",tb1.TUKI as tb1_TUKI"
        Sql_Select_Set = Sql_Select_Set & ",tb1.TCD as tb1_TCD"
        Sql_Select_Set = Sql_Select_Set & ",tb1.HCD as tb1_HCD"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_900 as tb1_V_900"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_901 as tb1_V_901"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_902 as tb1_V_902"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_903 as tb1_V_903"

        Sql_Select_Set = Sql_Select_Set & ",tb1.V_1 as tb1_V_1"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_3 as tb1_V_3"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_4 as tb1_V_4"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_5 as tb1_V_5"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_6 as tb1_V_6"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_12 as tb1_V_12"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_14 as tb1_V_14"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_15 as tb1_V_15"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_16 as tb1_V_16"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_17 as tb1_V_17"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_23 as tb1_V_23"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_25 as tb1_V_25"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_26 as tb1_V_26"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_27 as tb1_V_27"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_28 as tb1_V_28"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_34 as tb1_V_34"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_36 as tb1_V_36"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_37 as tb1_V_37"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_38 as tb1_V_38"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_39 as tb1_V_39"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_45 as tb1_V_45"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_47 as tb1_V_47"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_48 as tb1_V_48"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_49 as tb1_V_49"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_50 as tb1_V_50"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_56 as tb1_V_56"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_58 as tb1_V_58"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_59 as tb1_V_59"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_60 as tb1_V_60"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_61 as tb1_V_61"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_67 as tb1_V_67"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_69 as tb1_V_69"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_70 as tb1_V_70"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_71 as tb1_V_71"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_72 as tb1_V_72"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_51A as tb1_V_51A"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_52A as tb1_V_52A"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_53A as tb1_V_53A"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_54A as tb1_V_54A"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_55A as tb1_V_55A"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_89 as tb1_V_89"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_91 as tb1_V_91"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_92 as tb1_V_92"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_93 as tb1_V_93"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_94 as tb1_V_94"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_300 as tb1_V_300"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_301 as tb1_V_301"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_302 as tb1_V_302"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_303 as tb1_V_303"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_305 as tb1_V_305"
        Sql_Select_Set = Sql_Select_Set & ",tb1.区分 as tb1_区分"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_91A as tb1_V_91A"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_92A as tb1_V_92A"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_93A as tb1_V_93A"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_94A as tb1_V_94A"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_96A as tb1_V_96A"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_56A as tb1_V_56A"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_57A as tb1_V_57A"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_58A as tb1_V_58A"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_59A as tb1_V_59A"
        Sql_Select_Set = Sql_Select_Set & ",tb1.V_60A as tb1_V_60A"

        ' Era label for the fiscal year itself, followed by labels for one to five years after and
        ' before it, all with spaces removed.
        Sql_Select_Set = Sql_Select_Set & ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        Sql_Select_Set = Sql_Select_Set & ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        Sql_Select_Set = Sql_Select_Set & ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        Sql_Select_Set = Sql_Select_Set & ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        Sql_Select_Set = Sql_Select_Set & ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        Sql_Select_Set = Sql_Select_Set & ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"
        Sql_Select_Set = Sql_Select_Set & ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        Sql_Select_Set = Sql_Select_Set & ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        Sql_Select_Set = Sql_Select_Set & ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        Sql_Select_Set = Sql_Select_Set & ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        Sql_Select_Set = Sql_Select_Set & ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"

        Sql_Select_Set = Sql_Select_Set & ", hm1.TNM as hm1_TNM"
        Sql_Select_Set = Sql_Select_Set & ", hm1.HNM as hm1_HNM"
        Sql_Select_Set = Sql_Select_Set & ", tm1.TNM as tm1_TNM"
        ' Prints the old insurer code when it is positive, otherwise the current one, as three
        ' zero-padded digits. For example, oldhcd 0 and hcd 12 give "012".
        Sql_Select_Set = Sql_Select_Set & ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        Sql_Select_Set = Sql_Select_Set & ", gm1.GENGO as gm1_GENGO"
        Sql_Select_Set = Sql_Select_Set & ", gm1.SDATE as gm1_SDATE"
        Sql_Select_Set = Sql_Select_Set & ", gm2.GENGO as gm2_GENGO"
        Sql_Select_Set = Sql_Select_Set & ", gm2.SDATE as gm2_SDATE"
        Sql_Select_Set = Sql_Select_Set & ", gm3.GENGO as gm3_GENGO"
        Sql_Select_Set = Sql_Select_Set & ", gm3.SDATE as gm3_SDATE"

        ' Class label for gikbn1 as of the entry month, returned by the shared helper.
        Sql_Select_Set = Sql_Select_Set & ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"
        ' And binds tighter than Or, so insurers 1–299, 0 and 999 start three months before the
        ' entry month and all others start two months before it. For example, entry month 6 gives
        ' 3 for insurer 150 and 4 for insurer 500.
        Dim st As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' Placed in the SQL as the Date's default string form, so its text follows the current
        ' culture's date format.
        Sql_Select_Set = Sql_Select_Set & ",'" & st & "' as stuki"


        '   ------------------------from----------------------
        Sql_Select_Set = Sql_Select_Set & " from 別表V as tb1"
        ' Left joins keep every 別表V row even when a master row is missing; the master columns then
        ' come back null.
        Sql_Select_Set = Sql_Select_Set & " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        Sql_Select_Set = Sql_Select_Set & " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' Each GENGO join picks the era whose SDATE–EDATE range contains the fiscal year date, the
        ' entry month or the start month. yyyyMMdd text sorts chronologically, so string
        ' comparison works; no matching era leaves those columns null.
        Sql_Select_Set = Sql_Select_Set & " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        Sql_Select_Set = Sql_Select_Set & " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        Sql_Select_Set = Sql_Select_Set & " left join GENGO as gm3 on gm3.SDATE <= '" & st.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & st.ToString("yyyyMMdd") & "'"

        '   ------------------------where----------------------
        Sql_Select_Set = Sql_Select_Set & "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "  " _
            & " and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "  " _
            & " and   tb1.HCD between 001 and 887  " _
            & " and   tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'  " & " and   tb1.NENDO =  '" & gﾈﾝﾄﾞ & "'  " & " and   tb1.区分 =  " & gikbn1.ToString

        '  ------------------------ORDER BY----------------------
        Sql_Select_Set = Sql_Select_Set & " ORDER BY tb1.hcd "

        ' The finished WHERE clause also requires HCD between 1 and 887, so insurer 0 or 999
        ' returns no rows even though the start-month rule handles them. The month and fiscal-year
        ' literals use the dates' default string form, which must match how those columns are
        ' stored.
        Sql_Select_Set = Sql_Select_Set & ";"
    End Function

    ''' <summary>
    ''' Writes an inline script that alerts the two messages on separate lines;
    ''' JavaScriptStringEncode escapes quotes and line breaks so the text cannot end the JavaScript
    ''' string literal early.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim tmpstr As String
        tmpstr = "<script language=javascript>"
        ' The \n is left as text in the VB string and becomes a line break only when the
        ' JavaScript runs.
        tmpstr = tmpstr & "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        tmpstr = tmpstr & "</script>"
        Response.Write(tmpstr)
    End Sub

End Class
End Namespace
