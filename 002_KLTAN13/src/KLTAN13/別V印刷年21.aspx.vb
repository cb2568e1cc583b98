' Renders an annual report as a PDF and returns it as the whole response. Page_Load copies the
' session parameters into fields, then Sql_Select_Set builds the query from those fields. The
' query runs through OdbcDbIf, and its first table is bound as DataSet1 to a local RDLC report.
' ReportViewer1 renders that report to PDF bytes, which are written straight to the response.
' Sql_Select_Set reads the fields, so it must run after they are copied; the connection is closed
' in Finally whichever way the Try ends.
Imports Microsoft.Reporting.WebForms
Imports System.Data
Imports System.Data.Common
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic

Namespace KLTAN13
Public Class 別V印刷年21
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Designer-declared page controls; ReportViewer1 is used here only to render its local report
    ''' to bytes, not to display it.
    ''' </summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents ScriptManager1 As Global.System.Web.UI.ScriptManager
    Protected WithEvents ReportViewer1 As Global.Microsoft.Reporting.WebForms.ReportViewer
    Protected WithEvents ObjectDataSource1 As Global.System.Web.UI.WebControls.ObjectDataSource

    ''' <summary>
    ''' Per-request copies of the session parameter struct, assigned at the start of Page_Load and
    ''' read later by Sql_Select_Set.
    ''' </summary>
    Dim guserid As String

    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' Target month: used for the category name, for the stuki offset and for the gm2 era join.
    ''' </summary>
    Dim gﾈﾝｹﾞﾂ As Date
    ''' <summary>
    ''' Fiscal-year date: drives the NENDO filter, the eleven year-label columns and the gm1 era
    ''' join.
    ''' </summary>
    Dim gﾈﾝﾄﾞ As Date
    Dim gdiv As Integer
    Dim gmenu As String

    Dim gikbn1 As Integer
    Dim gikbn2 As Integer
    Dim gikbn3 As Integer
    Dim gskbn1 As String
    Dim gskbn2 As String
    Dim gskbn3 As String

    ''' <summary>
    ''' Concatenation of year, month, prefecture, insurer and division codes; see its assignment in
    ''' Page_Load for the layout.
    ''' </summary>
    Dim gchkkey As String
    Dim gupdchk(8) As String

    ''' <summary>
    ''' cm supplies the Japanese-era year text and the category name; pm receives the struct stored
    ''' in Session("Param").
    ''' </summary>
    Dim cm As New ClsCommon
    Dim pm As ClsCommon.Param_Struct = Nothing

    '**************************************************************
    '   処 理：ページロードイベント
    '   戻り値：
    '   思 考：
    '
    '   備 考：-
    '**************************************************************
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Response.Redirect ends the response, so the copies below run only when the session still
        ' holds the parameter struct.
        If Session("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If

        'パラメータ取得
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

        ' Fixed-width key, e.g. year 2020, month 2021-03, prefecture 5, insurer 12, division 1
        ' gives "2020"+"202103"+"05"+"012"+"01" = 17 characters.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        Const RPTID As String = "別V印刷年21.rdlc"

        ' Physical path of the application root with a trailing slash, so appending RPTID points
        ' at the .rdlc file in that folder.
        Dim RPTPATH As String = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath + "/")

        'メインクラス
        Dim db_access As OdbcDbIf = New OdbcDbIf
        ' This empty DataSet is replaced by the one ExecuteSql3 returns.
        Dim ds As New DataSet("DataSet1") 'アクセス情報を返すためのデータセット
        Dim rs As ReportDataSource = New ReportDataSource

        Dim strSQL As String = Sql_Select_Set()
        Try
            'データベース接続
            db_access.Connect("kokuho")

            ds = db_access.ExecuteSql3(strSQL, -1)

            With ReportViewer1
                ' Reset clears any report path and data sources from an earlier configuration
                ' before the new ones are set.
                .Reset()
                .LocalReport.ReportPath = RPTPATH & RPTID

                ' The name must match the dataset the report definition refers to, or the report
                ' finds no data.
                rs.Name = "DataSet1" 'Dataset名
                ' Only the first result table is bound; when no rows match, the report renders
                ' with an empty dataset.
                rs.Value = ds.Tables(0)
                .LocalReport.DataSources.Add(rs)

                Dim mimeType As String = Nothing
                Dim encoding As String = Nothing
                Dim fileNameExtension As String = Nothing
                Dim streamIds As String() = Nothing
                Dim warnings As Microsoft.Reporting.WebForms.Warning() = Nothing
                ' Renders to PDF with default device settings; the out parameters are filled by
                ' Render, but only the returned bytes are used.
                Dim bytes As Byte() = ReportViewer1.LocalReport.Render("PDF", Nothing, mimeType, encoding, fileNameExtension, streamIds, warnings)

                ' The PDF bytes replace the page output. Response.End then stops the thread, and
                ' the ThreadAbortException it raises is caught and ignored below.
                Response.ContentType = "Application/pdf"
                Response.BinaryWrite(bytes)

                'Response.End()はスレッドの作用を中断するため、ThreadAbortExceptionが発生します
                Response.End()

                ds.Dispose()
                rs = Nothing

            End With

        Catch exThreadAbort As System.Threading.ThreadAbortException
            '何もしない

        Catch ex As Exception
            ' Any other failure is reported to the browser as a JavaScript alert carrying this
            ' method's name and the exception message.
            Call JMsgBox("Page_Load", ex.Message)

        Finally
            ' Runs on every exit from the Try, including the thread abort raised by Response.End.
            db_access.Disconnect()

        End Try

    End Sub

    '**************************************************************
    '   処 理：印刷用SQL文の取得
    '   戻り値：SQL文字列
    '   思 考：
    '
    '   備 考：-
    '**************************************************************
    Private Function Sql_Select_Set() As String

        Dim strSelect As String = ""

        ' Builds one SELECT; each column is aliased with its table prefix (tb1_, hm1_, tm1_,
        ' gm1_…) so the report fields stay distinct.
        strSelect = "select "

        strSelect += " tb1.TUKI as tb1_TUKI" 'V010
        strSelect += ",tb1.TCD as tb1_TCD" 'V010
        strSelect += ",tb1.HCD as tb1_HCD" 'V010
        strSelect += ",tb1.V_901 as tb1_V_901" 'V 管内被保険者数(月)
        strSelect += ",tb1.V_902 as tb1_V_902" 'V 単一被保険者数(月)
        strSelect += ",tb1.V_903 as tb1_V_903" 'V 広域被保険者数(月)
        strSelect += ",tb1.V_1 as tb1_V_1" 'V 実被保険者総数(計)
        strSelect += ",tb1.V_3 as tb1_V_3" 'V 一般被保険者数(月)
        strSelect += ",tb1.V_4 as tb1_V_4" 'V 療養月数(月)
        strSelect += ",tb1.V_5 as tb1_V_5" 'V 療養費外月数(月)
        strSelect += ",tb1.V_111 as tb1_V_111" 'V 療養等計(計)
        strSelect += ",tb1.V_6 as tb1_V_6" 'V 三歳児以下被保険者数(月)
        strSelect += ",tb1.V_12 as tb1_V_12" 'V 一般(退職者含まず)療養費分　療養費の支給額(月
        strSelect += ",tb1.V_14 as tb1_V_14" 'V 一般(退職者含まず)食事療養標準超過額　入院時食
        strSelect += ",tb1.V_15 as tb1_V_15" 'V 一般(退職者含まず)生活療養標準期間超過額　入院
        strSelect += ",tb1.V_16 as tb1_V_16" 'V 一般(退職者含まず)保険外負担等療養費分　保険外
        strSelect += ",tb1.V_113 as tb1_V_113" 'V 一般(退職者含まず)療養等計(計)
        strSelect += ",tb1.V_17 as tb1_V_17" 'V 一般(退職者)療養費分　療養費の支給額(月)
        strSelect += ",tb1.V_23 as tb1_V_23" 'V 3歳児未満　療養費の支給額(月)
        strSelect += ",tb1.V_25 as tb1_V_25" 'V 3歳児未満　食事療養標準負担額(月)
        strSelect += ",tb1.V_26 as tb1_V_26" 'V 3歳児未満　生活療養標準負担額(月)
        strSelect += ",tb1.V_27 as tb1_V_27" 'V 3歳児未満　保険外負担等療養費分　保険外負担等(月
        strSelect += ",tb1.V_115 as tb1_V_115" 'V 3歳児未満　療養等計(計)
        strSelect += ",tb1.V_28 as tb1_V_28" 'V 国保組合　療養費の支給額(月)
        strSelect += ",tb1.V_34 as tb1_V_34" 'V 国保組合　食事療養標準負担額(月)
        strSelect += ",tb1.V_36 as tb1_V_36" 'V 国保組合　生活療養標準報酬額(月)
        strSelect += ",tb1.V_37 as tb1_V_37" 'V 国保組合　保険外負担等療養費分　保険外負担等(月
        strSelect += ",tb1.V_38 as tb1_V_38"
        strSelect += ",tb1.V_117 as tb1_V_117" 'V 国保組合　療養等計(計)
        strSelect += ",tb1.V_39 as tb1_V_39" 'V 後期高齢　療養費の支給額(月)
        strSelect += ",tb1.V_45 as tb1_V_45" 'V 後期高齢　食事療養標準負担額(月)
        strSelect += ",tb1.V_47 as tb1_V_47" 'V 後期高齢　生活療養標準負担額(月)
        strSelect += ",tb1.V_48 as tb1_V_48" 'V 後期高齢　保険外負担等療養費分　保険外負担等(月
        strSelect += ",tb1.V_49 as tb1_V_49"
        strSelect += ",tb1.V_119 as tb1_V_119" 'V 後期高齢　療養等計(計)
        strSelect += ",tb1.V_50 as tb1_V_50" 'V 退職者・本人　療養費の支給額(月)
        strSelect += ",tb1.V_56 as tb1_V_56" 'V 退職者・本人　食事療養標準負担額(月)
        strSelect += ",tb1.V_58 as tb1_V_58" 'V 退職者・本人　生活療養標準負担額(月)
        strSelect += ",tb1.V_59 as tb1_V_59" 'V 退職者・本人　保険外負担等療養費分　保険外負担等
        strSelect += ",tb1.V_60 as tb1_V_60"
        strSelect += ",tb1.V_121 as tb1_V_121" 'V 退職者・本人　療養等計(計)
        strSelect += ",tb1.V_61 as tb1_V_61" 'V 退職日・被扶養者　療養費の支給額(月)
        strSelect += ",tb1.V_67 as tb1_V_67" 'V 退職日・被扶養者　食事療養標準負担額(月)
        strSelect += ",tb1.V_69 as tb1_V_69" 'V 退職日・被扶養者　生活療養標準負担額(月)
        strSelect += ",tb1.V_70 as tb1_V_70" 'V 退職日・被扶養者　保険外負担等療養費分　保険外負
        strSelect += ",tb1.V_71 as tb1_V_71"
        strSelect += ",tb1.V_123 as tb1_V_123" 'V 退職日・被扶養者　療養等計(計)
        strSelect += ",tb1.V_72 as tb1_V_72" 'V 退職者合計　療養費の支給額(月)
        strSelect += ",tb1.V_51A as tb1_V_51A" 'V 療養給付費　再掲(一般)(月)
        strSelect += ",tb1.V_52A as tb1_V_52A" 'V 入院時食事療養標準負担額　再掲(一般)(月)
        strSelect += ",tb1.V_53A as tb1_V_53A" 'V 入院時生活療養標準負担額　再掲(一般)(月)
        strSelect += ",tb1.V_54A as tb1_V_54A" 'V 保険外負担等療養費　再掲(一般)(月)
        strSelect += ",tb1.V_55A as tb1_V_55A" 'V 療養給付費等計　再掲(一般)(月)
        strSelect += ",tb1.V_89 as tb1_V_89" 'V 訪問看護療養費(一般)　療養等の費用額(月)
        strSelect += ",tb1.V_91 as tb1_V_91" 'V 訪問看護療養費(一般)　一部負担金(月)
        strSelect += ",tb1.V_92 as tb1_V_92" 'V 移送費(一般)　療養等の費用額(月)
        strSelect += ",tb1.V_93 as tb1_V_93" 'V 移送費(一般)　一部負担金(月)
        strSelect += ",tb1.V_127 as tb1_V_127" 'V 療養給付費等　療養等の費用額(月)
        strSelect += ",tb1.V_94 as tb1_V_94" 'V 療養給付費等　一部負担金(月)
        strSelect += ",tb1.V_300 as tb1_V_300" 'V 療養費分　総給付額(月)
        strSelect += ",tb1.V_301 as tb1_V_301" 'V 食事療養標準負担額　総給付額(月)
        strSelect += ",tb1.V_302 as tb1_V_302" 'V 生活療養標準負担額　総給付額(月)
        strSelect += ",tb1.V_303 as tb1_V_303" 'V 保険外負担等　総給付額(月)
        strSelect += ",tb1.V_304 as tb1_V_304" 'V 療養費・療養等(計)　総給付額(月)
        strSelect += ",tb1.V_305 as tb1_V_305" 'V 一般分　総給付額(月)
        strSelect += ",tb1.区分 as tb1_区分" '区分
        strSelect += ",tb1.V_91A as tb1_V_91A" '出産ﾞｰぺ 支払件数
        strSelect += ",tb1.V_92A as tb1_V_92A" 'V 療養費の支給額(一般)(月)
        strSelect += ",tb1.V_93A as tb1_V_93A" 'V 療養費の支給額(3歳未満)(月)
        strSelect += ",tb1.V_94A as tb1_V_94A" 'V 療養費の支給額(国保組合)(月)
        strSelect += ",tb1.V_95A as tb1_V_95A" 'V 療養費の支給額(後期)(月)
        strSelect += ",tb1.V_96A as tb1_V_96A" 'V 療養費の支給額(退職者)(月)
        strSelect += ",tb1.V_97A as tb1_V_97A" '出産ﾞｰぺ 給付額
        strSelect += ",tb1.V_98A as tb1_V_98A" '出産ﾞｰぺ 自己負担額

        strSelect += ",tb1.V_56A as tb1_V_56A" ' 保険給付費（食事療養）（10の位以下四捨五入）
        strSelect += ",tb1.V_57A as tb1_V_57A" ' 被保険者負担額（食事療養）（10の位以下四捨五入）
        strSelect += ",tb1.V_58A as tb1_V_58A" ' 実負担額（食事療養）（10の位以下四捨五入）
        strSelect += ",tb1.V_59A as tb1_V_59A" ' 保険給付費（生活療養）（10の位以下四捨五入）
        strSelect += ",tb1.V_60A as tb1_V_60A" ' 被保険者負担額（生活療養）（10の位以下四捨五入）
        strSelect += ",tb1.NENDO as tb1_NENDO" ' 年度
        strSelect += ",tb1.V_61A as tb1_V_61A" ' 実負担額（生活療養）（10の位以下四捨五入）
        strSelect += ",tb1.V_62A as tb1_V_62A" ' 保険給付費（療養費等）（10の位以下四捨五入）
        strSelect += ",tb1.V_63A as tb1_V_63A" ' 被保険者負担額（療養費等）（10の位以下四捨五入）
        strSelect += ",tb1.V_64A as tb1_V_64A" ' 実負担額（療養費等）（10の位以下四捨五入）
        strSelect += ",tb1.V_118A as tb1_V_118A" ' 保険外負担額
        strSelect += ",tb1.V_65A as tb1_V_65A" ' 療養費等控除額

        ' Literal columns give every row the same era-year label for the fiscal year, with spaces
        ' stripped.
        strSelect += ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"

        ' Labels for the five years after the fiscal year, one year apart via DateAdd("yyyy", n,
        ' …).
        strSelect += ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        strSelect += ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        strSelect += ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        strSelect += ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        strSelect += ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"

        ' Labels for the five years before the fiscal year.
        strSelect += ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        strSelect += ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        strSelect += ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        strSelect += ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        strSelect += ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"


        ' Names come from left joins, so a missing master row yields NULL names rather than
        ' dropping the data row.
        strSelect += ", hm1.TNM as hm1_TNM"
        strSelect += ", hm1.HNM as hm1_HNM"
        strSelect += ", tm1.TNM as tm1_TNM"
        ' Three-digit insurer code, using oldhcd when it is positive: oldhcd 0 with hcd 7 gives
        ' "007", and oldhcd 12 gives "012".
        strSelect += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        ' Era name and start date for three dates: gm1 the fiscal year, gm2 the target month, gm3
        ' stuki.
        strSelect += ", gm1.GENGO as gm1_GENGO"
        strSelect += ", gm1.SDATE as gm1_SDATE"
        strSelect += ", gm2.GENGO as gm2_GENGO"
        strSelect += ", gm2.SDATE as gm2_SDATE"
        strSelect += ", gm3.GENGO as gm3_GENGO"
        strSelect += ", gm3.SDATE as gm3_SDATE"

        ' Category display name from the first category code and the target month, embedded as a
        ' literal column.
        strSelect += ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"

        ' And binds tighter than Or, so insurer codes 1–299, 0 or 999 go back three months and all
        ' others two. For 2021-05-01, code 150 gives 2021-02-01 and code 300 gives 2021-03-01.
        Dim stuki As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' The date becomes text through VB's default Date-to-String conversion, so its format
        ' follows the current culture.
        strSelect += ",'" & stuki & "' as stuki"

        strSelect += " from 別表V年 as tb1"
        strSelect += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and " &
                     " hm1.HCD = tb1.HCD"
        strSelect += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' Each GENGO join picks the era whose SDATE–EDATE range contains the date, compared as
        ' yyyyMMdd strings. If several era rows cover a date, each data row repeats once per
        ' match.
        strSelect += " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND" & _
                     " gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        strSelect += " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND" & _
                     " gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        strSelect += " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND" & _
                     " gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"

        ' Filters to one prefecture, one insurer and one category for the fiscal year. The BETWEEN
        ' also drops insurer codes outside 1–887, so 0 or 999 return no rows. NENDO is compared
        ' with the fiscal-year date converted to text.
        strSelect += "  where tb1.TCD = " & " " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & "  " &
                     " and   tb1.HCD = " & " " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & "  " &
                     " and   tb1.HCD between 001 and 887  " &
                     " and   tb1.NENDO = " & " '" & gﾈﾝﾄﾞ & "'  " &
                     " and   tb1.区分 = " & " " & gikbn1.ToString()

        strSelect += " ORDER BY tb1.hcd "

        strSelect += ";"

        Return strSelect
    End Function

    'アラートメッセージ
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        ' JavaScriptStringEncode escapes quotes and line breaks so the messages cannot end the
        ' alert string early. The "\n" is passed to JavaScript as an escape, putting the two parts
        ' on separate lines.
        Dim jscript As String = "<script language=javascript>"
        jscript += "alert('" & System.Web.HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & System.Web.HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        jscript += "</script>"
        ' Written directly into the response stream, so the script appears wherever the output
        ' stands when the error occurs.
        Response.Write(jscript)
    End Sub
End Class
End Namespace
