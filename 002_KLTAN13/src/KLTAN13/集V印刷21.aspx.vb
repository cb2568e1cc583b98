' On each load, the page copies the session parameters into page fields and builds one query from
' them. The query reads 別表集V, joined to 保険者マスタ, 都道府県ﾏｽﾀ and three GENGO lookups, and is filtered
' by the session's TCD, HCD and 区分. It runs over the "kokuho" ODBC connection, and its first table
' is bound to the local report 集V印刷21.rdlc, rendered as PDF and written as the whole response.
' Sql_Select_Set reads the fields Page_Load fills, so it must be called only after they are set.
' Failures other than a thread abort are shown through JMsgBox as a browser alert.
Imports System.Data.Odbc                            'Odbc追加
Imports Microsoft.Reporting.WebForms

Namespace KLTAN13
Public Class 集V印刷21
    Inherits System.Web.UI.Page

#Region "変数"
    Dim guserid As String                           'ログインユーザー
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer                    '当処理場所
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer                      '対象保険者
    Dim gﾈﾝｹﾞﾂ As Date                               '対象月
    Dim gﾈﾝﾄﾞ As Date                                '対象年度（西暦）
    Dim gdiv As Integer                               '0:情報10000000等、1:個人・世帯ｼｽﾃﾑ20000000　等
    Dim gmenu As String                               '親メニューid

    Dim gikbn1 As Integer                             '処理区分1(9：なし)
    Dim gikbn2 As Integer                             '処理区分2(9：なし)
    Dim gikbn3 As Integer                             '処理区分3(9：なし)
    Dim gskbn1 As String                              '処理区分1($ｸﾘﾃｨｶﾙﾊﾟｽ/$業務統計/$日計表)
    Dim gskbn2 As String                              '処理区分2($販売集計))
    Dim gskbn3 As String                              '処理区分3($販売集計))

    Dim g年月1 As Date                                          '契約１
    Dim g年月2 As Date                                          '契約２
    Dim g種別 As String                                         '国保組合72種別  2015/03/05 
    Dim gchkkey As String                                       '更新チェック


    '2015/02/27
    Dim gupdchk(8) As String                                    '更新された項目

    ''' <summary>
    ''' Supplies the era text (GetWareki, GetWarekiR) and the 区分 name (区分名表示2) that are embedded
    ''' into the query.
    ''' </summary>
    Private cm As New ClsCommon                                 '共通クラス 2016/03/12 

    ''' <summary>
    ''' Stays Nothing until Page_Load reads it from Session("Param"); every g field below is copied
    ''' from it.
    ''' </summary>
    Dim pm As ClsCommon.Param_Struct = Nothing                  'セッション情報構造体
#End Region

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'ログインチェック
        If Session("Param") Is Nothing Then
            ' Response.Redirect with one argument ends the response by raising
            ' ThreadAbortException, so the field copies below do not run on a timed-out session.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If

        'セッション情報から変数に設定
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

        g年月1 = pm.g年月1
        g年月2 = pm.g年月2
        g種別 = pm.g種別                                              '国保組合72種別  2015/03/05 

        ' Fixed-width key from year, month, place, insurer and div, e.g. 2014-04, 2015-02, TCD 7,
        ' HCD 5, gdiv 1 give "2014" & "201502" & "07" & "005" & "01" = "20142015020700501". Values
        ' wider than the padding are printed in full, which changes the length.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")  '更新チェック 2015/02/20

        ' Physical path of the application root, ending in a separator, so the .rdlc file name can
        ' be appended directly.
        Dim rep As String = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath & "/")
        Dim odbc As New OdbcDbIf
        Dim ds10 As New DataSet("DataSet1")
        Dim rds As New ReportDataSource             'レポートデータセット 
        Dim strsql As String

        strsql = Sql_Select_Set()

        Try
            '接続 
            odbc.Connect("kokuho")

            'データセット取得（Readerで読み込む)
            ds10 = odbc.ExecuteSql3(strsql, -1)

            ' Reset clears any earlier report definition and data sources before the path is set.
            ' The source name "DataSet1" must match the data set name the report definition refers
            ' to.
            ReportViewer1.Reset()
            ReportViewer1.LocalReport.ReportPath = rep & "集V印刷21.rdlc"

            rds.Name = "DataSet1"
            rds.Value = ds10.Tables(0)
            ReportViewer1.LocalReport.DataSources.Add(rds)
            '----ここまでデータまわり----

            'ここからPDFで出力----------
            Dim mimeType As String = Nothing
            Dim encoding As String = Nothing
            Dim extension As String = Nothing
            Dim streamids As String() = Nothing
            Dim warnings As Warning() = Nothing
            ' The out arguments are required by Render's signature; only the returned bytes are
            ' used.
            Dim bytes As Byte() = ReportViewer1.LocalReport.Render("PDF", Nothing, mimeType, encoding, extension, streamids, warnings)
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(bytes)
            ' Response.End raises ThreadAbortException. The first Catch swallows it silently, so
            ' no alert script is appended after the PDF bytes.
            Response.End()
            '----ここまでPDFで出力----------

            '開放
            ds10.Dispose()
            rds = Nothing
        Catch ee As Threading.ThreadAbortException
        Catch ex As Exception
            ' Any other error is written to the page as a JavaScript alert headed "Page_Load".
            JMsgBox("Page_Load", ex.Message)
        Finally
            ' Runs after success, abort or error alike, so the connection opened above is always
            ' released.
            odbc.Disconnect()
        End Try

    End Sub

    ''' <summary>
    ''' Builds the full statement text. Every tb1 column gets a tb1_ alias, and the computed columns
    ''' follow.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        Dim strWrk As String = ""

        '新フォーマット /*保険者が2つある国保組合は、コンボで選択した値で取り込む！2015/02/23*/
        strWrk = "select "
        strWrk += " tb1.TUKI as tb1_TUKI"
        strWrk += ",tb1.TCD as tb1_TCD"
        strWrk += ",tb1.HCD as tb1_HCD"
        strWrk += ",tb1.V_1 as tb1_V_1"
        strWrk += ",tb1.V_3 as tb1_V_3"
        strWrk += ",tb1.V_4 as tb1_V_4"
        strWrk += ",tb1.V_5 as tb1_V_5"
        strWrk += ",tb1.V_111 as tb1_V_111"
        strWrk += ",tb1.V_6 as tb1_V_6"
        strWrk += ",tb1.V_12 as tb1_V_12"
        strWrk += ",tb1.V_14 as tb1_V_14"
        strWrk += ",tb1.V_15 as tb1_V_15"
        strWrk += ",tb1.V_16 as tb1_V_16"
        strWrk += ",tb1.V_113 as tb1_V_113"
        strWrk += ",tb1.V_17 as tb1_V_17"
        strWrk += ",tb1.V_23 as tb1_V_23"
        strWrk += ",tb1.V_25 as tb1_V_25"
        strWrk += ",tb1.V_26 as tb1_V_26"
        strWrk += ",tb1.V_27 as tb1_V_27"
        strWrk += ",tb1.V_115 as tb1_V_115"
        strWrk += ",tb1.V_28 as tb1_V_28"
        strWrk += ",tb1.V_34 as tb1_V_34"
        strWrk += ",tb1.V_36 as tb1_V_36"
        strWrk += ",tb1.V_37 as tb1_V_37"
        strWrk += ",tb1.V_38 as tb1_V_38"
        strWrk += ",tb1.V_117 as tb1_V_117"
        strWrk += ",tb1.V_39 as tb1_V_39"
        strWrk += ",tb1.V_45 as tb1_V_45"
        strWrk += ",tb1.V_47 as tb1_V_47"
        strWrk += ",tb1.V_48 as tb1_V_48"
        strWrk += ",tb1.V_49 as tb1_V_49"
        strWrk += ",tb1.V_119 as tb1_V_119"
        strWrk += ",tb1.V_50 as tb1_V_50"
        strWrk += ",tb1.V_56 as tb1_V_56"
        strWrk += ",tb1.V_58 as tb1_V_58"
        strWrk += ",tb1.V_59 as tb1_V_59"
        strWrk += ",tb1.V_60 as tb1_V_60"
        strWrk += ",tb1.V_121 as tb1_V_121"
        strWrk += ",tb1.V_61 as tb1_V_61"
        strWrk += ",tb1.V_67 as tb1_V_67"
        strWrk += ",tb1.V_69 as tb1_V_69"
        strWrk += ",tb1.V_70 as tb1_V_70"
        strWrk += ",tb1.V_71 as tb1_V_71"
        strWrk += ",tb1.V_123 as tb1_V_123"
        strWrk += ",tb1.V_72 as tb1_V_72"
        strWrk += ",tb1.V_51A as tb1_V_51A"
        strWrk += ",tb1.V_52A as tb1_V_52A"
        strWrk += ",tb1.V_53A as tb1_V_53A"
        strWrk += ",tb1.V_54A as tb1_V_54A"
        strWrk += ",tb1.V_55A as tb1_V_55A"
        strWrk += ",tb1.V_89 as tb1_V_89"
        strWrk += ",tb1.V_91 as tb1_V_91"
        strWrk += ",tb1.V_92 as tb1_V_92"
        strWrk += ",tb1.V_93 as tb1_V_93"
        strWrk += ",tb1.V_127 as tb1_V_127"
        strWrk += ",tb1.V_94 as tb1_V_94"
        strWrk += ",tb1.V_300 as tb1_V_300"
        strWrk += ",tb1.V_301 as tb1_V_301"
        strWrk += ",tb1.V_302 as tb1_V_302"
        strWrk += ",tb1.V_303 as tb1_V_303"
        strWrk += ",tb1.V_304 as tb1_V_304"
        strWrk += ",tb1.V_305 as tb1_V_305"
        strWrk += ",tb1.区分 as tb1_区分"
        strWrk += ",tb1.V_91A as tb1_V_91A"
        strWrk += ",tb1.V_92A as tb1_V_92A"
        strWrk += ",tb1.V_93A as tb1_V_93A"
        strWrk += ",tb1.V_94A as tb1_V_94A"
        strWrk += ",tb1.V_95A as tb1_V_95A"
        strWrk += ",tb1.V_96A as tb1_V_96A"
        strWrk += ",tb1.V_97A as tb1_V_97A"
        strWrk += ",tb1.V_98A as tb1_V_98A"
        strWrk += ",tb1.V_56A as tb1_V_56A"
        strWrk += ",tb1.V_57A as tb1_V_57A"
        strWrk += ",tb1.V_58A as tb1_V_58A"
        strWrk += ",tb1.V_59A as tb1_V_59A"
        strWrk += ",tb1.V_60A as tb1_V_60A"
        strWrk += ",tb1.V_61A as tb1_V_61A"
        strWrk += ",tb1.V_62A as tb1_V_62A"
        strWrk += ",tb1.V_63A as tb1_V_63A"
        strWrk += ",tb1.V_64A as tb1_V_64A"
        strWrk += ",tb1.V_118A as tb1_V_118A"
        strWrk += ",tb1.V_65A as tb1_V_65A"

        ' Values computed in VB are inlined as constant literal columns, so each result row
        ' carries the same text; spaces are stripped from the era strings.
        strWrk += ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        ' A Nothing 種別 becomes an empty string, and single quotes are doubled so the SQL literal
        ' stays closed.
        strWrk += ",'" & If(g種別, "").Replace("'", "''") & "' as 種別"
        strWrk += ",'" & cm.GetWarekiR(g年月1).Replace(" ", "") & "年" & (g年月1.ToString("M月")) & "' as 年月1"
        strWrk += ",'" & cm.GetWarekiR(g年月2).Replace(" ", "") & "年" & (g年月2.ToString("M月")) & "' as 年月2"

        ' One month earlier than each contract month. DateAdd clamps to the month end, e.g.
        ' 2015-03-31 gives 2015-02-28.
        Dim g年月11 As Date = DateAdd("M", -1, g年月1)
        Dim g年月21 As Date = DateAdd("M", -1, g年月2)
        strWrk += ",'" & cm.GetWarekiR(g年月11).Replace(" ", "") & "年" & (g年月11.ToString("M月")) & "' as 年月11"
        strWrk += ",'" & cm.GetWarekiR(g年月21).Replace(" ", "") & "年" & (g年月21.ToString("M月")) & "' as 年月21"

        '2019/06/05 付け足し
        strWrk += ", hm1.TNM as hm1_TNM"
        strWrk += ", hm1.HNM as hm1_HNM"
        strWrk += ", tm1.TNM as tm1_TNM"

        ' Three-digit code that prefers oldhcd when it is positive and otherwise uses hcd, e.g.
        ' oldhcd 0 and hcd 5 give "005". A null oldhcd also falls to hcd, because the comparison
        ' is not true.
        strWrk += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"

        strWrk += ", gm1.GENGO as gm1_GENGO"
        strWrk += ", gm1.SDATE as gm1_SDATE"
        strWrk += ", gm2.GENGO as gm2_GENGO"
        strWrk += ", gm2.SDATE as gm2_SDATE"
        strWrk += ", gm3.GENGO as gm3_GENGO"
        strWrk += ", gm3.SDATE as gm3_SDATE"
        '仮
        strWrk += ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"


        'stuki追加
        Dim w_stuki As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' Uses VB's default date-to-string conversion, unlike the yyyyMMdd strings used in the
        ' GENGO joins.
        strWrk += ",'" & w_stuki & "' as stuki"

        strWrk += " from 別表集V as tb1"
        ' Left joins keep tb1 rows that have no master row; the hm1 and tm1 columns are then null.
        strWrk += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        strWrk += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        ' The GENGO joins do not reference tb1. Each matches era rows whose SDATE–EDATE range
        ' contains the date, compared as yyyyMMdd strings, and every matching combination of era
        ' rows produces its own result row.
        strWrk += " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        strWrk += " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        strWrk += " left join GENGO as gm3 on gm3.SDATE <= '" & w_stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & w_stuki.ToString("yyyyMMdd") & "'"

        ' Filters by the session's place, insurer and 処理区分1, using their integer text.
        strWrk += "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.区分 =  " & gikbn1.ToString
        strWrk += " ORDER BY tb1.hcd "
        strWrk += ";"

        Return strWrk

    End Function
    'MsgBox表示
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        ' Both message parts are JavaScript-string encoded and joined by a \n escape, so quotes or
        ' line breaks in an exception message stay inside the alert string.
        Dim strWrk As String = "<script language=javascript>"
        strWrk += "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        strWrk += "<" & "/script>"
        Response.Write(strWrk)
    End Sub

End Class
End Namespace
