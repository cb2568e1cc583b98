' Turns one insurer's data for the selected month into a PDF report when the page loads. Page_Load
' copies the session's parameter structure into page fields. Sql_Select_Set builds one SELECT from
' those fields, so it must run after them. The query's result table is bound as "DataSet1" to a
' local RDLC report, and the rendered PDF bytes are written straight to the response. Errors reach
' the browser as an alert script through JMsgBox, and the ODBC connection is closed in Finally on
' every path.
Imports System
Imports System.Data
Imports System.Data.Odbc
Imports Microsoft.Reporting.WebForms
Imports System.Web
Imports iTextSharp.text
Imports iTextSharp.text.pdf

Namespace KLTAN13
''' <summary>
''' Serves the report page itself, with no postback handling, so each request reruns the query and
''' the render.
''' </summary>
Public Class N2帳票01
    Inherits System.Web.UI.Page

    '共通情報Class呼び出し
    Private guserid As String       ' ログインＩＤ
    ''' <summary>
    ''' Prefecture number, used as TCD in the WHERE clause and zero-padded to two digits in gchkkey.
    ''' </summary>
    Private gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer    ' ﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
    ''' <summary>
    ''' Insurer number, used as HCD in the WHERE clause, and also chooses how many months back stuki
    ''' lies.
    ''' </summary>
    Private gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer        ' 保険者番号
    ''' <summary>
    ''' Processing month, matched against tb1.TUKI and used to pick the gm2 era row.
    ''' </summary>
    Private gﾈﾝｹﾞﾂ As DateTime      ' 処理年月
    Private gﾈﾝﾄﾞ As DateTime       ' 年度
    Private gdiv As Integer         ' DIV
    Private gmenu As String         ' MENU
    Private gikbn1 As Integer        ' 医療分
    ''' <summary>
    ''' Of the three category values, only gikbn1 reaches the query and the category name column.
    ''' </summary>
    Private gikbn2 As Integer        ' 支援分
    Private gikbn3 As Integer        ' 介護分
    Private gskbn1 As String        ' 処理区分
    Private gskbn2 As String        ' 処理区分
    Private gskbn3 As String        ' 処理区分
    Private gchkkey As String       ' データ存在チェック
    Private gupdchk(8) As String    ' 更新チェック(更新日)

    Private cm As New ClsCommon             ' 共通クラス
    Private pm As ClsCommon.Param_Struct = New ClsCommon.Param_Struct        ' 情報クラス
    '******************************************************************************
    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load

        'Sessionが空=ログインに飛ばす
        If Session("Param") Is Nothing Then
            ' Redirect ends the response, so on timeout the copying below does not run.
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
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

        ' Example: year 2020, month 2020-06, TCD 5, HCD 12, DIV 1 give
        ' "2020"+"202006"+"05"+"012"+"01" = "20202020060501201".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        Dim temp As String
        ' Physical application root with a trailing separator; the RDLC file is looked up there by
        ' file name.
        temp = HttpContext.Current.Server.MapPath(Request.ApplicationPath & "/")

        'SQL作成
        Dim odbc As New OdbcDbIf         '接続用

        Dim ds As DataSet = New DataSet("DataSet1")

        Dim rd As ReportDataSource = New ReportDataSource
        Dim sql As String

        '対象データ選択用SQL作成
        sql = Sql_Select_Set()

        Try
            '接続処理
            odbc.Connect("kokuho")

            ' Only the first table of the returned DataSet is bound to the report.
            ds = odbc.ExecuteSql3(sql, -1)

            ' Reset clears any earlier report definition and data sources, so the Add below leaves
            ' exactly one source.
            ReportViewer1.Reset()
            ReportViewer1.LocalReport.ReportPath = temp & "N2帳票01.rdlc"

            ' This name must match the dataset name declared inside the RDLC, or rendering fails.
            rd.Name = "DataSet1"
            rd.Value = ds.Tables(0)

            ReportViewer1.LocalReport.DataSources.Add(rd)

            ' The whole PDF is rendered into memory before anything is written.
            Dim output As Byte() = ReportViewer1.LocalReport.Render("PDF")
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(output)
            ' Response.End raises ThreadAbortException, so the two cleanup lines below never run;
            ' that exception is caught and ignored, and Finally still disconnects.
            Response.End()

            ds.Dispose()
            rd = Nothing

        Catch resp As Threading.ThreadAbortException
        Catch ex As Exception
            ' Any other failure is shown as a browser alert headed with the method name.
            Call JMsgBox("Page_Load", ex.Message)
        Finally
            Call odbc.Disconnect()
        End Try
    End Sub
    '*****************************************************************************************
    '*    Sql_Select_Set   
    '*
    '*    名称            : Sql_Select_Set
    '*    機能            : データの取得を行なう
    '*    返り値          : 
    '*    機能説明        : 
    '*    備考            : 
    '*****************************************************************************************
    Private Function Sql_Select_Set() As String
        ' Builds the whole statement as one string with every value inlined as a literal, reading
        ' fields that Page_Load has already set.
        Dim sql As String = ""

        sql = "select "
        ' Every source column gets a tb1_ prefix alias, and the report fields bind by these alias
        ' names.
        sql = sql & " tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.DIV as tb1_DIV"
        sql = sql & ",tb1.区分 as tb1_区分"
        sql = sql & ",tb1.NN2_101 as tb1_NN2_101"
        sql = sql & ",tb1.NN2_102 as tb1_NN2_102"
        sql = sql & ",tb1.NN2_103 as tb1_NN2_103"
        sql = sql & ",tb1.NN2_104 as tb1_NN2_104"
        sql = sql & ",tb1.NN2_105 as tb1_NN2_105"
        sql = sql & ",tb1.NN2_110 as tb1_NN2_110"
        sql = sql & ",tb1.NN2_111 as tb1_NN2_111"
        sql = sql & ",tb1.NN2_112 as tb1_NN2_112"
        sql = sql & ",tb1.NN2_113 as tb1_NN2_113"
        sql = sql & ",tb1.NN2_114 as tb1_NN2_114"
        sql = sql & ",tb1.NN2_115 as tb1_NN2_115"
        sql = sql & ",tb1.NN2_120 as tb1_NN2_120"
        sql = sql & ",tb1.NN2_121 as tb1_NN2_121"
        sql = sql & ",tb1.NN2_122 as tb1_NN2_122"
        sql = sql & ",tb1.NN2_123 as tb1_NN2_123"
        sql = sql & ",tb1.NN2_124 as tb1_NN2_124"
        sql = sql & ",tb1.NN2_125 as tb1_NN2_125"
        sql = sql & ",tb1.NN2_130 as tb1_NN2_130"
        sql = sql & ",tb1.NN2_131 as tb1_NN2_131"
        sql = sql & ",tb1.NN2_132 as tb1_NN2_132"
        sql = sql & ",tb1.NN2_133 as tb1_NN2_133"
        sql = sql & ",tb1.NN2_134 as tb1_NN2_134"
        sql = sql & ",tb1.NN2_135 as tb1_NN2_135"
        sql = sql & ",tb1.NN2_140 as tb1_NN2_140"
        sql = sql & ",tb1.NN2_141 as tb1_NN2_141"
        sql = sql & ",tb1.NN2_142 as tb1_NN2_142"
        sql = sql & ",tb1.NN2_143 as tb1_NN2_143"
        sql = sql & ",tb1.NN2_144 as tb1_NN2_144"
        sql = sql & ",tb1.NN2_145 as tb1_NN2_145"
        sql = sql & ",tb1.NN2_150 as tb1_NN2_150"
        sql = sql & ",tb1.NN2_151 as tb1_NN2_151"
        sql = sql & ",tb1.NN2_152 as tb1_NN2_152"
        sql = sql & ",tb1.NN2_153 as tb1_NN2_153"
        sql = sql & ",tb1.NN2_154 as tb1_NN2_154"
        sql = sql & ",tb1.NN2_155 as tb1_NN2_155"
        sql = sql & ",tb1.NN2_160 as tb1_NN2_160"
        sql = sql & ",tb1.NN2_161 as tb1_NN2_161"
        sql = sql & ",tb1.NN2_162 as tb1_NN2_162"
        sql = sql & ",tb1.NN2_163 as tb1_NN2_163"
        sql = sql & ",tb1.NN2_164 as tb1_NN2_164"
        sql = sql & ",tb1.NN2_165 as tb1_NN2_165"
        sql = sql & ",tb1.NN2_170 as tb1_NN2_170"
        sql = sql & ",tb1.NN2_171 as tb1_NN2_171"
        sql = sql & ",tb1.NN2_172 as tb1_NN2_172"
        sql = sql & ",tb1.NN2_173 as tb1_NN2_173"
        sql = sql & ",tb1.NN2_174 as tb1_NN2_174"
        sql = sql & ",tb1.NN2_175 as tb1_NN2_175"
        sql = sql & ",tb1.NN2_180 as tb1_NN2_180"
        sql = sql & ",tb1.NN2_181 as tb1_NN2_181"
        sql = sql & ",tb1.NN2_182 as tb1_NN2_182"
        sql = sql & ",tb1.NN2_183 as tb1_NN2_183"
        sql = sql & ",tb1.NN2_184 as tb1_NN2_184"
        sql = sql & ",tb1.NN2_185 as tb1_NN2_185"
        sql = sql & ",tb1.NN2_191 as tb1_NN2_191"
        sql = sql & ",tb1.NN2_192 as tb1_NN2_192"
        sql = sql & ",tb1.NN2_193 as tb1_NN2_193"
        sql = sql & ",tb1.NN2_194 as tb1_NN2_194"
        sql = sql & ",tb1.NN2_195 as tb1_NN2_195"
        ' Era-year labels for the fiscal year and for five years on each side are computed here
        ' and sent as constant columns with spaces removed; Wareki3 is three years after, Wareki03
        ' three years before.
        sql = sql & ",'" & cm.GetWarekiR(CStr(gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki"
        sql = sql & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", 1, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki1"
        sql = sql & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", 2, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki2"
        sql = sql & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", 3, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki3"
        sql = sql & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", 4, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki4"
        sql = sql & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", 5, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki5"
        sql = sql & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -1, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki01"
        sql = sql & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -2, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki02"
        sql = sql & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -3, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki03"
        sql = sql & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -4, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki04"
        sql = sql & ",'" & cm.GetWarekiR(CStr(DateAdd("yyyy", -5, gﾈﾝﾄﾞ))).Replace(" ", "") & "' as Wareki05"

        sql = sql & ", hm1.TNM as hm1_TNM"
        sql = sql & ", hm1.HNM as hm1_HNM"
        sql = sql & ", tm1.TNM as tm1_TNM"
        ' Uses the old insurer code when it is positive, else the current one, as three
        ' zero-padded digits: 7 becomes '007'.
        sql = sql & ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        ' The gm1 to gm3 era rows give the era name and start date for the fiscal year, the
        ' processing month and stuki.
        sql = sql & ", gm1.GENGO as gm1_GENGO"
        sql = sql & ", gm1.SDATE as gm1_SDATE"     '開始日付
        sql = sql & ", gm2.GENGO as gm2_GENGO"
        sql = sql & ", gm2.SDATE as gm2_SDATE"     '開始日付
        sql = sql & ", gm3.GENGO as gm3_GENGO"
        sql = sql & ", gm3.SDATE as gm3_SDATE"     '開始日付

        ' Category name text comes from gikbn1 and the processing month and is inlined as a
        ' constant.
        sql = sql & ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"

        ' And binds tighter than Or, so insurer numbers 1 to 299, 0 or 999 go back three months
        ' and the rest two: month 2021-06-01 with HCD 150 gives 2021-03-01, and with HCD 300 gives
        ' 2021-04-01.
        Dim stuki As Date = CDate(IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ)))
        ' CStr of a Date follows the server culture, so the text form of stuki depends on that
        ' setting.
        sql = sql & ",'" & CStr(stuki) & "' as stuki"  '協会活用

        sql = sql & " from N02_01 as tb1"
        ' Left joins keep every tb1 row even when no master row matches; the master columns are
        ' then null.
        sql = sql & " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        sql = sql & " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' The era joins do not reference tb1; fixed-width yyyyMMdd strings compare correctly as
        ' text, and each tb1 row repeats once for every era row whose range covers the date.
        sql = sql & " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"              '元号マスタ 年度一致
        sql = sql & " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"          '元号マスタ 年月一致
        sql = sql & " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"          '元号マスタ 年月一致

        ' TCD, HCD and category are compared as numbers, while TUKI is compared with the
        ' culture-dependent CStr text of the month; DIV is not filtered, so every DIV row for the
        ' key is returned.
        sql = sql & "  where tb1.TCD  =   " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & "   and   tb1.HCD  =   " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & "   and   tb1.TUKI  =   '" & CStr(gﾈﾝｹﾞﾂ) & "'   and   tb1.区分 =  " & gikbn1.ToString()
        sql = sql & " ORDER BY  tb1.DIV ASC"
        sql = sql & ";"

        ' The function returns its result by assigning to its own name.
        Sql_Select_Set = sql

    End Function

    '*****************************************************************************************
    '*    JMsgBox   
    '*
    '*    名称            : JMsgBox
    '*    機能            : メッセージBOXを表示
    '*    返り値          : 
    '*    機能説明        : 
    '*    備考            : 
    '*****************************************************************************************
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        ' Writes a script block into the response, so the alert appears when the browser parses
        ' the page.
        Dim msg As String

        msg = "<script language=javascript>"
        ' JavaScriptStringEncode escapes quotes and line breaks so the text stays inside the
        ' single-quoted string, and \n puts the method name and the message on separate lines.
        msg = msg & "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        msg = msg & "<" & "/script>"
        Response.Write(msg)

    End Sub

End Class
End Namespace
