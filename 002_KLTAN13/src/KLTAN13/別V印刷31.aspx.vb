' Builds one PDF report of 別表V figures for the prefecture, insurer, month, fiscal year and
' division carried in the session, and streams it straight to the browser. Page_Load copies the
' session parameters into page fields, Sql_Select_Set turns those fields into one SELECT
' statement, and the result table is bound to a local RDLC report and rendered. The fields must be
' filled before Sql_Select_Set runs, because it reads them directly. Errors other than the end of
' the response are shown to the user through JMsgBox as a script alert.
Imports System.Data.Odbc
Imports Microsoft.Reporting.WebForms

Namespace KLTAN13
Partial Public Class 別V印刷31
    Inherits System.Web.UI.Page

    Dim guserid As String                            'ユーザーID
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer               '都道府県番号
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer                  '保健者番号
    Dim gﾈﾝｹﾞﾂ As Date                           '.月
    Dim gﾈﾝﾄﾞ As Date                           '.年度
    Dim gdiv As Integer                          '.データ区分
    Dim gmenu As String                          'メニュー表示用
    Dim gikbn1 As Integer                        '.審査支払区分(1:0健保組合・電算処理分・2:0健保組合・本部補正分・2:0健保組合・本部補正分)
    Dim gikbn2 As Integer                        '.審査支払区分(1:0健保組合・電算処理分・2:0健保組合・本部補正分・2:0健保組合・本部補正分)
    Dim gikbn3 As Integer                        '.審査支払区分(1:0健保組合・電算処理分・2:0健保組合・本部補正分・2:0健保組合・本部補正分)
    Dim gskbn1 As String                         '.作表区分(1:単月分)
    Dim gskbn2 As String                         '.作表区分(1:単月分)
    Dim gskbn3 As String                         '.作表区分(1:単月分)
    Dim gchkkey As String                        '.チェックキー
    ''' <summary>
    ''' Holds nine slots, indices 0 to 8.
    ''' </summary>
    Dim gupdchk(8) As String                     '.更新チェック

    Private cm As New ClsCommon
    Private pm As ClsCommon.Param_Struct = New ClsCommon.Param_Struct

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim reportPath As String
        Dim objDB As OdbcDbIf
        Dim ds As DataSet
        Dim rds As ReportDataSource

        ' Every later step reads values from the session parameter block, so when it is absent the
        ' user is sent to the login page with a timeout mode instead.
        If (Session("Param") Is Nothing) Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            Me.pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If

        '初期処理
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
        ' Concatenates a four-digit year, a six-digit year and month, and zero-padded codes; for
        ' example, prefecture 5, insurer 12 and division 1 contribute "05", "012" and "01".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        'ローカル環境-レポート定義フォルダパス取得
        reportPath = HttpContext.Current.Server.MapPath(Request.ApplicationPath & "/")

        ' The empty DataSet created here is replaced by the one ExecuteSql3 returns.
        objDB = New OdbcDbIf
        ds = New DataSet("DataSet1")
        rds = New ReportDataSource()

        ' The SQL text is built before connecting, from the fields just copied out of the session.
        Dim strSQL As String = Sql_Select_Set()

        Try
            ''コネクション作成
            objDB.Connect("kokuho")

            ''データセット取得
            ds = objDB.ExecuteSql3(strSQL, -1)

            ' Reset clears any earlier report definition and data sources, so the path and data
            ' source below start from a clean viewer.
            ReportViewer1.Reset()
            ReportViewer1.LocalReport.ReportPath = reportPath & "別V印刷31.rdlc"

            ' The data source name must match the dataset name in the RDLC definition, or
            ' rendering finds no data for the report.
            rds.Name = "DataSet1"
            rds.Value = ds.Tables(0)
            ReportViewer1.LocalReport.DataSources.Add(rds)

            'PDF作成～出力
            Dim content As Byte()
            ' Renders in memory to PDF bytes; the optional device settings and the output
            ' arguments are all passed as Nothing.
            content = ReportViewer1.LocalReport.Render("PDF", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(content)
            ' Response.End stops page processing by raising ThreadAbortException, which the first
            ' Catch absorbs so a finished download is not reported as an error.
            Response.End()

            ''disposeする
            ds.Dispose()

            rds = Nothing

        Catch ex As System.Threading.ThreadAbortException
            'do nothing
        Catch ex As Exception
            ' Any other failure, from the connection, query or rendering, is written to the page
            ' as a two-line alert.
            JMsgBox("Page_Load", ex.Message)
        Finally
            ' Runs on every path, including the thread abort from Response.End, so the connection
            ' opened above is always released.
            objDB.Disconnect()
        End Try

    End Sub

    ''' <summary>
    ''' Returns the full query text. Values computed in VB are inlined as constant columns, so each
    ''' row hands the report the era name, category name and start month beside the table data.
    ''' </summary>
    Private Function Sql_Select_Set() As String

        Dim wS_id As String = ""

        wS_id = "select "
        wS_id = wS_id + " tb1.TUKI as tb1_TUKI"
        wS_id = wS_id + ",tb1.NENDO as tb1_NENDO"
        wS_id = wS_id + ",tb1.TUKI as tb1_TUKI"
        wS_id = wS_id + ",tb1.TCD as tb1_TCD"
        wS_id = wS_id + ",tb1.HCD as tb1_HCD"
        wS_id = wS_id + ",tb1.V_900 as tb1_V_900"
        wS_id = wS_id + ",tb1.V_901 as tb1_V_901"
        wS_id = wS_id + ",tb1.V_902 as tb1_V_902"
        wS_id = wS_id + ",tb1.V_903 as tb1_V_903"
        wS_id = wS_id + ",tb1.V_1 as tb1_V_1"
        wS_id = wS_id + ",tb1.V_3 as tb1_V_3"
        wS_id = wS_id + ",tb1.V_4 as tb1_V_4"
        wS_id = wS_id + ",tb1.V_5 as tb1_V_5"
        wS_id = wS_id + ",tb1.V_111 as tb1_V_111"
        wS_id = wS_id + ",tb1.V_6 as tb1_V_6"
        wS_id = wS_id + ",tb1.V_12 as tb1_V_12"
        wS_id = wS_id + ",tb1.V_14 as tb1_V_14"
        wS_id = wS_id + ",tb1.V_15 as tb1_V_15"
        wS_id = wS_id + ",tb1.V_16 as tb1_V_16"
        wS_id = wS_id + ",tb1.V_113 as tb1_V_113"
        wS_id = wS_id + ",tb1.V_17 as tb1_V_17"
        wS_id = wS_id + ",tb1.V_23 as tb1_V_23"
        wS_id = wS_id + ",tb1.V_25 as tb1_V_25"
        wS_id = wS_id + ",tb1.V_26 as tb1_V_26"
        wS_id = wS_id + ",tb1.V_27 as tb1_V_27"
        wS_id = wS_id + ",tb1.V_115 as tb1_V_115"
        wS_id = wS_id + ",tb1.V_28 as tb1_V_28"
        wS_id = wS_id + ",tb1.V_34 as tb1_V_34"
        wS_id = wS_id + ",tb1.V_36 as tb1_V_36"
        wS_id = wS_id + ",tb1.V_37 as tb1_V_37"
        wS_id = wS_id + ",tb1.V_38 as tb1_V_38"
        wS_id = wS_id + ",tb1.V_117 as tb1_V_117"
        wS_id = wS_id + ",tb1.V_39 as tb1_V_39"
        wS_id = wS_id + ",tb1.V_45 as tb1_V_45"
        wS_id = wS_id + ",tb1.V_47 as tb1_V_47"
        wS_id = wS_id + ",tb1.V_48 as tb1_V_48"
        wS_id = wS_id + ",tb1.V_49 as tb1_V_49"
        wS_id = wS_id + ",tb1.V_119 as tb1_V_119"
        wS_id = wS_id + ",tb1.V_50 as tb1_V_50"
        wS_id = wS_id + ",tb1.V_56 as tb1_V_56"
        wS_id = wS_id + ",tb1.V_58 as tb1_V_58"
        wS_id = wS_id + ",tb1.V_59 as tb1_V_59"
        wS_id = wS_id + ",tb1.V_60 as tb1_V_60"
        wS_id = wS_id + ",tb1.V_121 as tb1_V_121"
        wS_id = wS_id + ",tb1.V_61 as tb1_V_61"
        wS_id = wS_id + ",tb1.V_67 as tb1_V_67"
        wS_id = wS_id + ",tb1.V_69 as tb1_V_69"
        wS_id = wS_id + ",tb1.V_70 as tb1_V_70"
        wS_id = wS_id + ",tb1.V_71 as tb1_V_71"
        wS_id = wS_id + ",tb1.V_123 as tb1_V_123"
        wS_id = wS_id + ",tb1.V_72 as tb1_V_72"
        wS_id = wS_id + ",tb1.V_51A as tb1_V_51A"
        wS_id = wS_id + ",tb1.V_52A as tb1_V_52A"
        wS_id = wS_id + ",tb1.V_53A as tb1_V_53A"
        wS_id = wS_id + ",tb1.V_54A as tb1_V_54A"
        wS_id = wS_id + ",tb1.V_55A as tb1_V_55A"
        wS_id = wS_id + ",tb1.V_89 as tb1_V_89"
        wS_id = wS_id + ",tb1.V_91 as tb1_V_91"
        wS_id = wS_id + ",tb1.V_92 as tb1_V_92"
        wS_id = wS_id + ",tb1.V_93 as tb1_V_93"
        wS_id = wS_id + ",tb1.V_127 as tb1_V_127"
        wS_id = wS_id + ",tb1.V_94 as tb1_V_94"
        wS_id = wS_id + ",tb1.V_300 as tb1_V_300"
        wS_id = wS_id + ",tb1.V_301 as tb1_V_301"
        wS_id = wS_id + ",tb1.V_302 as tb1_V_302"
        wS_id = wS_id + ",tb1.V_303 as tb1_V_303"
        wS_id = wS_id + ",tb1.V_304 as tb1_V_304"
        wS_id = wS_id + ",tb1.V_305 as tb1_V_305"
        wS_id = wS_id + ",tb1.区分 as tb1_区分"
        wS_id = wS_id + ",tb1.V_91A as tb1_V_91A"
        wS_id = wS_id + ",tb1.V_92A as tb1_V_92A"
        wS_id = wS_id + ",tb1.V_93A as tb1_V_93A"
        wS_id = wS_id + ",tb1.V_94A as tb1_V_94A"
        wS_id = wS_id + ",tb1.V_95A as tb1_V_95A"
        wS_id = wS_id + ",tb1.V_96A as tb1_V_96A"
        wS_id = wS_id + ",tb1.V_97A as tb1_V_97A"
        wS_id = wS_id + ",tb1.V_98A as tb1_V_98A"
        wS_id = wS_id + ",tb1.V_56A as tb1_V_56A"
        wS_id = wS_id + ",tb1.V_57A as tb1_V_57A"
        wS_id = wS_id + ",tb1.V_58A as tb1_V_58A"
        wS_id = wS_id + ",tb1.V_59A as tb1_V_59A"
        wS_id = wS_id + ",tb1.V_60A as tb1_V_60A"
        wS_id = wS_id + ",tb1.V_61A as tb1_V_61A"
        wS_id = wS_id + ",tb1.V_62A as tb1_V_62A"
        wS_id = wS_id + ",tb1.V_63A as tb1_V_63A"
        wS_id = wS_id + ",tb1.V_64A as tb1_V_64A"
        wS_id = wS_id + ",tb1.V_118A as tb1_V_118A"
        wS_id = wS_id + ",tb1.V_65A as tb1_V_65A"
        wS_id = wS_id + ",tb1.V_121A as tb1_V_121A"
        wS_id = wS_id + ",tb1.V_122A as tb1_V_122A"
        wS_id = wS_id + ",tb1.V_123A as tb1_V_123A"
        wS_id = wS_id + ",tb1.V_124A as tb1_V_124A"
        wS_id = wS_id + ",tb1.V_125A as tb1_V_125A"
        wS_id = wS_id + ",tb1.V_130A as tb1_V_130A"
        wS_id = wS_id + ",tb1.V_129A as tb1_V_129A"
        wS_id = wS_id + ",tb1.V_128A as tb1_V_128A"
        wS_id = wS_id + ",tb1.V_127A as tb1_V_127A"
        wS_id = wS_id + ",tb1.V_126A as tb1_V_126A"
        ' The era-style year text comes from cm.GetWareki applied to the fiscal year date's string
        ' form, with all spaces removed.
        wS_id = wS_id + ",'" & cm.GetWareki(CStr(gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki"
        wS_id = wS_id + ", hm1.TNM as hm1_TNM"
        wS_id = wS_id + ", hm1.HNM as hm1_HNM"
        wS_id = wS_id + ", tm1.TNM as tm1_TNM"
        ' Uses the old insurer code when it is greater than zero and the current code otherwise,
        ' padded to three digits, so 7 becomes "007".
        wS_id = wS_id + ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        wS_id = wS_id + ", gm1.GENGO as gm1_GENGO"
        wS_id = wS_id + ", gm1.SDATE as gm1_SDATE"
        wS_id = wS_id + ", gm2.GENGO as gm2_GENGO"
        wS_id = wS_id + ", gm2.SDATE as gm2_SDATE"
        wS_id = wS_id + ", gm3.GENGO as gm3_GENGO"
        wS_id = wS_id + ", gm3.SDATE as gm3_SDATE"
        ' The category name depends on both the first screening division and the report month.
        wS_id = wS_id + ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"
        '枚数計算中
        Dim stuki As Date
        ' And binds tighter than Or, so the test is insurer 1 to 299, or 0, or 999. Those go back
        ' three months from the report month and all others go back two, so June gives March or
        ' April. IIf evaluates both DateAdd calls either way.
        stuki = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' The date is inlined through VB's default Date-to-string conversion, so its text follows
        ' the server's culture settings.
        wS_id = wS_id & ",'" & stuki & "' as stuki"

        wS_id = wS_id & " from 別表V as tb1"
        wS_id = wS_id + " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        wS_id = wS_id + " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' Each GENGO join picks the era row whose SDATE to EDATE range covers a date, compared as
        ' yyyyMMdd strings: gm1 for the fiscal year, gm2 for the report month and gm3 for the
        ' start month computed above.
        wS_id = wS_id & " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        wS_id = wS_id & " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        wS_id = wS_id & " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"

        ' Filters to the single prefecture and insurer from the session, and the between clause
        ' adds a range check, so an insurer number outside 1 to 887, such as 0 or 999, yields an
        ' empty table.
        wS_id = wS_id & "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & "  "
        wS_id = wS_id & " and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & "  "
        wS_id = wS_id & " and   tb1.HCD between 001 and 887  "
        ' Month and year are compared using the default string form of the Date values, so the
        ' stored text must use the same format for rows to match.
        wS_id = wS_id & " and   tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'  "
        wS_id = wS_id & " and   tb1.NENDO =  '" & gﾈﾝﾄﾞ & "'  "
        ' Only the first screening division is used here; the second and third copied in Page_Load
        ' do not enter the query.
        wS_id = wS_id & " and   tb1.区分 =  " & gikbn1.ToString()
        wS_id = wS_id & " ORDER BY tb1.hcd "
        wS_id = wS_id & ";"

        Return wS_id

    End Function

    ''' <summary>
    ''' Writes an alert script into the response. JavaScriptStringEncode escapes quotes and line
    ''' breaks in both messages, so text such as an exception message cannot end the script's string
    ''' literal early.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)

        Dim rScript As String

        rScript = "<script language=javascript>"
        rScript = rScript + "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        rScript = rScript + "</script>"

        Response.Write(rScript)

    End Sub

End Class
End Namespace
