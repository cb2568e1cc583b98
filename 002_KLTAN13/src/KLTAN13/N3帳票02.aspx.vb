' Streams one report as a PDF. Page_Load copies the session's Param_Struct into the page fields,
' and Sql_Select_Set turns those fields into a single SELECT, so the fields must be filled before
' the query is built. The query's result is bound as "DataSet1" to the local report N3帳票02.rdlc.
' The report is rendered to PDF bytes and written straight to the response. Errors are reported to
' the browser through JMsgBox as a script alert.
Imports System.Web.UI.WebControls
Imports Microsoft.Reporting.WebForms
Imports Microsoft.VisualBasic.Interaction
Imports System.Data
Imports System.Web
Imports System.Data.SqlClient

Namespace KLTAN13
Public Class N3帳票02
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Per-request copies of the session Param_Struct values, set at the start of Page_Load and
    ''' read by Sql_Select_Set when it builds the query text.
    ''' </summary>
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
    Private gupdchk(8) As String

    Dim cm As New ClsCommon
    Dim pm As ClsCommon.Param_Struct = Nothing

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load


        ' Response.Redirect with only a URL also ends the response, so a missing session never
        ' reaches the field copies below.
        If Session("Param") Is Nothing Then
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

        ' Joins fixed-width pieces into one key, for example gﾈﾝﾄﾞ 2020-04-01, gﾈﾝｹﾞﾂ 2020-06-01,
        ' prefecture 5, insurer 12 and gdiv 1 give "2020"+"202006"+"05"+"012"+"01" =
        ' "20202020060501201".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        ' Physical path of the application root with a trailing slash; the .rdlc file is looked up
        ' directly under it.
        Dim reppath As String = HttpContext.Current.Server.MapPath(Request.ApplicationPath + "/")

        'データベース処理インスタンス生成
        Dim dbaccess As New OdbcDbIf

        'データセット生成
        Dim ds As New DataSet("DataSet1")

        'レポート作成用データソース生成
        Dim rds As New ReportDataSource

        '----------------------------------------------------------
        'データテーブル作成（フォーマットのみ）
        '----------------------------------------------------------

        'SQL文生成
        Dim strsql As String = Sql_Select_Set()

        ' Response.End inside this block raises ThreadAbortException, and the empty catch keeps
        ' that normal ending from being shown as an error; Finally closes the connection on every
        ' path.
        Try
            'データベースに接続する
            dbaccess.Connect("kokuho")

            'データセット作成
            ds = dbaccess.ExecuteSql3(strsql, -1)

            '作成したデータセットを設定する
            ReportViewer1.Reset()
            ' Reset is called first so the viewer carries no report path or data sources from an
            ' earlier state before the new ones are set.
            ReportViewer1.LocalReport.ReportPath = reppath & "N3帳票02.rdlc"


            ' The name must equal the dataset name used inside the report definition; only the
            ' first table of the result is bound.
            rds.Name = "DataSet1"
            rds.Value = ds.Tables(0)
            ReportViewer1.LocalReport.DataSources.Add(rds)

            'PDFファイルで出力する
            Dim warnings() As Microsoft.Reporting.WebForms.Warning = Nothing
            Dim mimeType As String = Nothing
            Dim encoding As String = Nothing
            Dim extension As String = Nothing
            ' Renders with no device info; encoding, mimeType and extension come back as ByRef
            ' outputs but are not used, because the content type is set by hand below.
            Dim bytes As Byte() = ReportViewer1.LocalReport.Render("PDF", Nothing, _
            encoding, mimeType, extension, Nothing, warnings)

            'Invokeが終わったらオブジェクトを解放
            ds.Dispose()
            rds = Nothing

            ' The raw PDF bytes are the whole body; Response.End right after stops any page markup
            ' from being appended.
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(bytes)

            ' クライアントへの送信を終了する
            Response.End()


        Catch ex2 As System.Threading.ThreadAbortException

        Catch ex As Exception
            ' Any other failure, including connection or render errors, is shown to the user as an
            ' alert with the procedure name and the exception message.
            JMsgBox("Page_Load", ex.Message)

        Finally
            'データベース接続の解除
            dbaccess.Disconnect()
        End Try

    End Sub

    ''' <summary>
    ''' Builds one SELECT over N03_01 limited to the session's prefecture code, insurer number,
    ''' month and first 区分 value, ordered by DIV. Left joins keep table rows even when a master or
    ''' GENGO row is missing.
    ''' </summary>
    Private Function Sql_Select_Set() As String

        Dim wkstring As String = ""

        '------------------------------------------------------------------------------------------------
        wkstring = ""
        wkstring = "select "

        '表の値をそのまま出力
        wkstring += " tb1.TUKI as tb1_TUKI"
        wkstring += ",tb1.TCD as tb1_TCD"
        wkstring += ",tb1.HCD as tb1_HCD"
        wkstring += ",tb1.NENDO as tb1_NENDO"
        wkstring += ",tb1.DIV as tb1_DIV"
        wkstring += ",tb1.区分 as tb1_区分"
        wkstring += ",tb1.NN3_101 as tb1_NN3_101"
        wkstring += ",tb1.NN3_102 as tb1_NN3_102"
        wkstring += ",tb1.NN3_103 as tb1_NN3_103"
        wkstring += ",tb1.NN3_104 as tb1_NN3_104"
        wkstring += ",tb1.NN3_105 as tb1_NN3_105"

        ' The NN3 columns come in groups of six numbered x0 to x5 per tens, except the last group,
        ' which runs 191 to 195.
        wkstring += ",tb1.NN3_110 as tb1_NN3_110"
        wkstring += ",tb1.NN3_111 as tb1_NN3_111"
        wkstring += ",tb1.NN3_112 as tb1_NN3_112"
        wkstring += ",tb1.NN3_113 as tb1_NN3_113"
        wkstring += ",tb1.NN3_114 as tb1_NN3_114"
        wkstring += ",tb1.NN3_115 as tb1_NN3_115"

        wkstring += ",tb1.NN3_120 as tb1_NN3_120"
        wkstring += ",tb1.NN3_121 as tb1_NN3_121"
        wkstring += ",tb1.NN3_122 as tb1_NN3_122"
        wkstring += ",tb1.NN3_123 as tb1_NN3_123"
        wkstring += ",tb1.NN3_124 as tb1_NN3_124"
        wkstring += ",tb1.NN3_125 as tb1_NN3_125"

        wkstring += ",tb1.NN3_130 as tb1_NN3_130"
        wkstring += ",tb1.NN3_131 as tb1_NN3_131"
        wkstring += ",tb1.NN3_132 as tb1_NN3_132"
        wkstring += ",tb1.NN3_133 as tb1_NN3_133"
        wkstring += ",tb1.NN3_134 as tb1_NN3_134"
        wkstring += ",tb1.NN3_135 as tb1_NN3_135"

        wkstring += ",tb1.NN3_140 as tb1_NN3_140"
        wkstring += ",tb1.NN3_141 as tb1_NN3_141"
        wkstring += ",tb1.NN3_142 as tb1_NN3_142"
        wkstring += ",tb1.NN3_143 as tb1_NN3_143"
        wkstring += ",tb1.NN3_144 as tb1_NN3_144"
        wkstring += ",tb1.NN3_145 as tb1_NN3_145"

        wkstring += ",tb1.NN3_150 as tb1_NN3_150"
        wkstring += ",tb1.NN3_151 as tb1_NN3_151"
        wkstring += ",tb1.NN3_152 as tb1_NN3_152"
        wkstring += ",tb1.NN3_153 as tb1_NN3_153"
        wkstring += ",tb1.NN3_154 as tb1_NN3_154"
        wkstring += ",tb1.NN3_155 as tb1_NN3_155"

        wkstring += ",tb1.NN3_160 as tb1_NN3_160"
        wkstring += ",tb1.NN3_161 as tb1_NN3_161"
        wkstring += ",tb1.NN3_162 as tb1_NN3_162"
        wkstring += ",tb1.NN3_163 as tb1_NN3_163"
        wkstring += ",tb1.NN3_164 as tb1_NN3_164"
        wkstring += ",tb1.NN3_165 as tb1_NN3_165"

        wkstring += ",tb1.NN3_170 as tb1_NN3_170"
        wkstring += ",tb1.NN3_171 as tb1_NN3_171"
        wkstring += ",tb1.NN3_172 as tb1_NN3_172"
        wkstring += ",tb1.NN3_173 as tb1_NN3_173"
        wkstring += ",tb1.NN3_174 as tb1_NN3_174"
        wkstring += ",tb1.NN3_175 as tb1_NN3_175"

        wkstring += ",tb1.NN3_180 as tb1_NN3_180"
        wkstring += ",tb1.NN3_181 as tb1_NN3_181"
        wkstring += ",tb1.NN3_182 as tb1_NN3_182"
        wkstring += ",tb1.NN3_183 as tb1_NN3_183"
        wkstring += ",tb1.NN3_184 as tb1_NN3_184"
        wkstring += ",tb1.NN3_185 as tb1_NN3_185"

        wkstring += ",tb1.NN3_191 as tb1_NN3_191"
        wkstring += ",tb1.NN3_192 as tb1_NN3_192"
        wkstring += ",tb1.NN3_193 as tb1_NN3_193"
        wkstring += ",tb1.NN3_194 as tb1_NN3_194"
        wkstring += ",tb1.NN3_195 as tb1_NN3_195"


        ' Each era label is a quoted constant, the same on every row, from GetWarekiR with spaces
        ' removed; offsets run +1..+5 and -1..-5 years, so gﾈﾝﾄﾞ 2020-04-01 gives Wareki1 from
        ' 2021-04-01 and Wareki05 from 2015-04-01.
        wkstring += ",'" & cm.GetWarekiR(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        wkstring += ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        wkstring += ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        wkstring += ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        wkstring += ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        wkstring += ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"
        wkstring += ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        wkstring += ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        wkstring += ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        wkstring += ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        wkstring += ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"

        wkstring += ", hm1.TNM as hm1_TNM"
        wkstring += ", hm1.HNM as hm1_HNM"
        wkstring += ", tm1.TNM as tm1_TNM"

        ' Uses oldhcd when it is positive, else hcd, zero-padded to three digits, so oldhcd 0 with
        ' hcd 7 gives "007" and oldhcd 45 gives "045".
        wkstring += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"


        ' Three GENGO rows matched on different dates: gm1 on the fiscal-year date, gm2 on the
        ' report month and gm3 on stuki.
        wkstring += ", gm1.GENGO as gm1_GENGO"
        wkstring += ", gm1.SDATE as gm1_SDATE"
        wkstring += ", gm2.GENGO as gm2_GENGO"
        wkstring += ", gm2.SDATE as gm2_SDATE"
        wkstring += ", gm3.GENGO as gm3_GENGO"
        wkstring += ", gm3.SDATE as gm3_SDATE"

        wkstring += ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"

        ' VB's And binds tighter than Or, so this tests 1 to 299, 0 or 999; those go back three
        ' months, and every other insurer goes back two, e.g. month 2020-06-01 gives 2020-03-01
        ' for insurer 150 and 2020-04-01 for insurer 300.
        Dim stuki As Date = CDate(IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ)))
        ' Inserted with VB's default Date-to-String conversion, unlike the yyyyMMdd text used in
        ' the joins.
        wkstring += ",'" & stuki & "' as stuki"

        '---- From ------------------------------------
        wkstring += " from N03_01 as tb1"

        wkstring += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and " & " hm1.HCD = tb1.HCD"
        wkstring += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' The era match compares yyyyMMdd text against SDATE and EDATE, so the date must fall
        ' inside a row's inclusive range for gm1 columns to be non-null.
        wkstring += " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        wkstring += " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        wkstring += " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"
        '---- Where -----------------------------------
        wkstring += "  where tb1.TCD " & " = " & "  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "  " & " and " & "  tb1.HCD " & " = " & "  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "  " & " and " & "  tb1.TUKI " & " = " & "  '" & gﾈﾝｹﾞﾂ & "' " & " and " & "  tb1.区分" & " = " & " " & gikbn1.ToString
        '一般　会社　退職

        '---- Order by --------------------------------
        wkstring += " ORDER BY " & " tb1.DIV ASC"

        ' The statement ends with a semicolon before being handed to ExecuteSql3.
        wkstring += ";"

        Return (wkstring)
    End Function

    ''' <summary>
    ''' Writes an alert script into the current response; both messages are escaped for the script
    ''' string.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)

        Dim msg As String
        msg = "<script language=javascript>"
        ' The "\n" inside the script string splits the alert into two lines, the procedure name
        ' above the message.
        msg += "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        msg += "<" & "/script>"
        ' Written into the current response, so it appears only when the PDF output did not end
        ' the response first.
        Response.Write(msg)

    End Sub




End Class
End Namespace
