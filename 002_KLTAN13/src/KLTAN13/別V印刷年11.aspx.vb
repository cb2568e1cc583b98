' Builds a PDF report when the page loads: it copies the session parameter struct into page
' fields, builds a SELECT over 別表V年 from those fields, runs it through OdbcDbIf and streams the
' rendered local RDLC report to the browser. Sql_Select_Set reads the page fields, so it can run
' only after Page_Load has filled them. A missing session sends the user to the login page. Errors
' are shown as a browser alert through JMsgBox, and the database connection is closed in every
' path that reaches the Try.
Imports System
Imports System.Data
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Microsoft.Reporting.WebForms
Imports System.Threading

Namespace KLTAN13
Public Class 別V印刷年11
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Page-level copies of the session parameters, filled at the top of Page_Load and read by
    ''' Sql_Select_Set.
    ''' </summary>
    Dim guserid As String
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    Dim gﾈﾝｹﾞﾂ, gﾈﾝﾄﾞ As Date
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

    ''' <summary>
    ''' cm supplies the era-name conversions and the 区分 name text embedded in the query; pm is
    ''' replaced by the session copy on each load.
    ''' </summary>
    Dim cm As New ClsCommon
    Dim pm As New ClsCommon.Param_Struct       'パラメータ

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        'パラメータのチェック
        If Session("Param") Is Nothing Then
            ' Redirect with the default end-response behaviour stops the request here, so the
            ' field copying below runs only when Param exists.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            ' CType throws if the session holds some other type under "Param"; this line is
            ' outside the Try, so that error is not turned into an alert.
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If
        'ユーザID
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

        ' Key format is 4-digit fiscal year, yyyyMM of the month, then prefecture, insurer and div
        ' zero-padded to 2, 3 and 2 digits; e.g. prefecture 7, insurer 45, div 3 end the key with
        ' "07", "045", "03", for 17 characters in all.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        '----- サーバーのパスを取得 -----
        Dim sPath As String = HttpContext.Current.Server.MapPath(Request.ApplicationPath & "/")

        ' Created before the Try so that Finally can call Disconnect on it.
        Dim mdb As New OdbcDbIf                  'データベースクラス
        Dim ds As New DataSet("DataSet1")      'データセットインスタンス
        Dim rptds As New ReportDataSource       'レポート用データセット
        Dim ssql As String

        '----- データ取得・印刷 -----
        ssql = Sql_Select_Set()
        Try
            'データベース接続
            mdb.Connect("kokuho")
            'メインデータ取得
            ds = mdb.ExecuteSql3(ssql, -1)

            'レポート初期設定
            Me.ReportViewer1.Reset()
            ' Reset clears any earlier report state, so the path and the single data source are
            ' set fresh on each request.
            Me.ReportViewer1.LocalReport.ReportPath = sPath & "別V印刷年11.rdlc"

            '印刷データセット設定
            rptds.Name = "DataSet1"
            ' Only the first table of the result is bound, under the name "DataSet1".
            rptds.Value = ds.Tables(0)

            '印刷データの読み込み
            ReportViewer1.LocalReport.DataSources.Add(rptds)

            '----- PDFに出力 -----
            'Output PDF
            Dim renderBytes() As Byte = ReportViewer1.LocalReport.Render("PDF")
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(renderBytes)
            ' Response.End raises ThreadAbortException to finish the request; the first Catch
            ' absorbs it and Finally still disconnects.
            Response.End()

            '終了処理
            ds.Dispose()
            rptds = Nothing
        Catch ex As System.Threading.ThreadAbortException
            '正常終了の場合返却されるエラーをキャッチし処理を行わない
        Catch ex As Exception
            ' Any other failure, including a failed connect or SQL error, is written to the page
            ' as an alert naming this procedure.
            JMsgBox("Page_Load", ex.Message)
        Finally
            mdb.Disconnect()
        End Try
    End Sub

    '********************************************************************************
    'Procedure Name : Sql_Select_Set
    '********************************************************************************
    Private Function Sql_Select_Set() As String
        ' Assembles the report query as one string; every filter value is taken from the page
        ' fields set in Page_Load.
        Dim ssql As String = ""

        'メイン表示 SQL文作成
        ssql = "select "
        ' Each column is aliased with its table prefix, so same-named columns from joined tables
        ' (TNM on hm1 and tm1) stay distinct in the result.
        ssql &= " tb1.TUKI as tb1_TUKI"
        ssql &= ",tb1.TCD as tb1_TCD"
        ssql &= ",tb1.HCD as tb1_HCD"
        ssql &= ",tb1.V_901 as tb1_V_901"
        ssql &= ",tb1.V_902 as tb1_V_902"
        ssql &= ",tb1.V_903 as tb1_V_903"
        ssql &= ",tb1.V_1 as tb1_V_1"
        ssql &= ",tb1.V_3 as tb1_V_3"
        ssql &= ",tb1.V_4 as tb1_V_4"
        ssql &= ",tb1.V_5 as tb1_V_5"
        ssql &= ",tb1.V_111 as tb1_V_111"
        ssql &= ",tb1.V_6 as tb1_V_6"
        ssql &= ",tb1.V_12 as tb1_V_12"
        ssql &= ",tb1.V_14 as tb1_V_14"
        ssql &= ",tb1.V_15 as tb1_V_15"
        ssql &= ",tb1.V_16 as tb1_V_16"
        ssql &= ",tb1.V_113 as tb1_V_113"
        ssql &= ",tb1.V_17 as tb1_V_17"
        ssql &= ",tb1.V_23 as tb1_V_23"
        ssql &= ",tb1.V_25 as tb1_V_25"
        ssql &= ",tb1.V_26 as tb1_V_26"
        ssql &= ",tb1.V_27 as tb1_V_27"
        ssql &= ",tb1.V_115 as tb1_V_115"
        ssql &= ",tb1.V_28 as tb1_V_28"
        ssql &= ",tb1.V_34 as tb1_V_34"
        ssql &= ",tb1.V_36 as tb1_V_36"
        ssql &= ",tb1.V_37 as tb1_V_37"
        ssql &= ",tb1.V_38 as tb1_V_38"
        ssql &= ",tb1.V_117 as tb1_V_117"
        ssql &= ",tb1.V_39 as tb1_V_39"
        ssql &= ",tb1.V_45 as tb1_V_45"
        ssql &= ",tb1.V_47 as tb1_V_47"
        ssql &= ",tb1.V_48 as tb1_V_48"
        ssql &= ",tb1.V_49 as tb1_V_49"
        ssql &= ",tb1.V_119 as tb1_V_119"
        ssql &= ",tb1.V_50 as tb1_V_50"
        ssql &= ",tb1.V_56 as tb1_V_56"
        ssql &= ",tb1.V_58 as tb1_V_58"
        ssql &= ",tb1.V_59 as tb1_V_59"
        ssql &= ",tb1.V_60 as tb1_V_60"
        ssql &= ",tb1.V_121 as tb1_V_121"
        ssql &= ",tb1.V_61 as tb1_V_61"
        ssql &= ",tb1.V_67 as tb1_V_67"
        ssql &= ",tb1.V_69 as tb1_V_69"
        ssql &= ",tb1.V_70 as tb1_V_70"
        ssql &= ",tb1.V_71 as tb1_V_71"
        ssql &= ",tb1.V_123 as tb1_V_123"
        ssql &= ",tb1.V_72 as tb1_V_72"
        ssql &= ",tb1.V_51A as tb1_V_51A"
        ssql &= ",tb1.V_52A as tb1_V_52A"
        ssql &= ",tb1.V_53A as tb1_V_53A"
        ssql &= ",tb1.V_54A as tb1_V_54A"
        ssql &= ",tb1.V_55A as tb1_V_55A"
        ssql &= ",tb1.V_89 as tb1_V_89"
        ssql &= ",tb1.V_91 as tb1_V_91"
        ssql &= ",tb1.V_92 as tb1_V_92"
        ssql &= ",tb1.V_93 as tb1_V_93"
        ssql &= ",tb1.V_127 as tb1_V_127"
        ssql &= ",tb1.V_94 as tb1_V_94"
        ssql &= ",tb1.V_300 as tb1_V_300"
        ssql &= ",tb1.V_301 as tb1_V_301"
        ssql &= ",tb1.V_302 as tb1_V_302"
        ssql &= ",tb1.V_303 as tb1_V_303"
        ssql &= ",tb1.V_304 as tb1_V_304"
        ssql &= ",tb1.V_305 as tb1_V_305"
        ssql &= ",tb1.区分 as tb1_区分"
        ssql &= ",tb1.V_91A as tb1_V_91A"
        ssql &= ",tb1.V_92A as tb1_V_92A"
        ssql &= ",tb1.V_93A as tb1_V_93A"
        ssql &= ",tb1.V_94A as tb1_V_94A"
        ssql &= ",tb1.V_95A as tb1_V_95A"
        ssql &= ",tb1.V_96A as tb1_V_96A"
        ssql &= ",tb1.V_97A as tb1_V_97A"
        ssql &= ",tb1.V_98A as tb1_V_98A"
        ssql &= ",tb1.V_56A as tb1_V_56A"
        ssql &= ",tb1.V_57A as tb1_V_57A"
        ssql &= ",tb1.V_58A as tb1_V_58A"
        ssql &= ",tb1.V_59A as tb1_V_59A"
        ssql &= ",tb1.V_60A as tb1_V_60A"
        ssql &= ",tb1.NENDO as tb1_NENDO"

        ' Era-year labels are computed in VB and embedded as constant columns, so every row
        ' carries the same text with spaces stripped.
        ssql &= ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        ' Wareki1..5 are one to five years after the fiscal year and Wareki01..05 one to five
        ' years before, all through GetWarekiR.
        ssql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        ssql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        ssql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        ssql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        ssql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"
        ssql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        ssql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        ssql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        ssql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        ssql &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"

        ssql &= ", hm1.TNM as hm1_TNM"
        ssql &= ", hm1.HNM as hm1_HNM"
        ssql &= ", tm1.TNM as tm1_TNM"
        ' Shows the old insurer code when it is positive, otherwise the current one, zero-padded
        ' to three digits by 'FM000'; e.g. oldhcd 0 and hcd 7 give "007".
        ssql &= ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"

        ' gm1, gm2 and gm3 are the GENGO rows whose SDATE..EDATE span contains the fiscal year
        ' date, the month date and stuki respectively.
        ssql &= ", gm1.GENGO as gm1_GENGO"
        ssql &= ", gm1.SDATE as gm1_SDATE"
        ssql &= ", gm2.GENGO as gm2_GENGO"
        ssql &= ", gm2.SDATE as gm2_SDATE"
        ssql &= ", gm3.GENGO as gm3_GENGO"
        ssql &= ", gm3.SDATE as gm3_SDATE"

        ssql &= ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"

        ' And binds tighter than Or, so the test is (1 to 299) or 0 or 999; those insurers get
        ' three months before the month, e.g. insurer 300 gets two months before.
        Dim stuki As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' The date is turned into text with the default Date conversion, so its format follows the
        ' server culture.
        ssql &= ",'" & stuki & "' as stuki"

        'FROM句
        ssql &= " from 別表V年 as tb1"
        ' Left joins keep every 別表V年 row; a missing master or era row only leaves its columns
        ' null.
        ssql &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        ssql &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ssql &= " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        ssql &= " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        ssql &= " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"

        ' The range check on HCD makes insurer numbers outside 1..887, such as 0 or 999, return no
        ' rows and so an empty report.
        ssql &= "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "  " _
            & " and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "  " _
            & " and   tb1.HCD between 001 and 887  " _
            & " and   tb1.NENDO =  " & "'" & gﾈﾝﾄﾞ & "'  " _
            & " and   tb1.区分 =  " & gikbn1.ToString

        ' Rows come out ordered by insurer code.
        ssql &= " ORDER BY tb1.hcd "
        ssql &= ";"

        Return ssql
    End Function

    '--------------------------------------------------------------------------
    'Procedure Name : Msgbox関数代替
    '
    'Parameter      : +pMsg1, pMsg2 - (I)
    'Return         : なし
    '--------------------------------------------------------------------------
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)

        Dim msg As String

        ' JavaScriptStringEncode escapes quotes and line breaks in both parts, so the message
        ' cannot end the alert string early; "\n" splits the two parts onto separate lines.
        msg = "<script language=javascript>"
        msg = msg & "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        msg = msg & "<" & "/script>"

        ' The script is written into the response output, so the alert shows when the browser
        ' renders the page.
        Response.Write(msg)
    End Sub


End Class
End Namespace
