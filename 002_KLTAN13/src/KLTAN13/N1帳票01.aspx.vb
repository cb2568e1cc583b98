' Produces a PDF report from data held in the session. Page_Load copies the login parameters from
' Session("Param") into page fields. Sql_Select_Set reads those fields to build one select
' statement, which Page_Load runs over ODBC on the "kokuho" connection. The first result table is
' bound to the local report N1帳票01.rdlc, rendered to PDF and written as the whole response.
' Because the query builder reads the fields, they must be loaded before it is called. Failures
' other than the abort raised by Response.End are shown as a browser alert through JMsgBox, and
' the connection is closed in every case.
Namespace KLTAN13
Partial Public Class N1帳票01
    Inherits System.Web.UI.Page

    Dim guserid As String   'ユーザーＩＤ
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer   '都道府県番号
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer       '保険者番号
    Dim gﾈﾝｹﾞﾂ As Date        '処理年月
    Dim gﾈﾝﾄﾞ As Date        '年度
    Dim gdiv As Integer       '事業区分
    Dim gmenu As String          'メニュー制御

    Dim gikbn1 As Integer    '入力区分
    Dim gikbn2 As Integer    '入力区分
    Dim gikbn3 As Integer    '入力区分

    Dim gskbn1 As String   '総括表
    Dim gskbn2 As String   '総括表
    Dim gskbn3 As String   '総括表

    Dim gchkkey As String       '選択画面キー
    Dim gupdchk(8) As String    '更新済
    ''' <summary>
    ''' Supplies the era-year strings (GetWarekiR) and the category label (区分名表示2) that
    ''' Sql_Select_Set embeds in the query.
    ''' </summary>
    Dim cm As New ClsCommon 'クラス

    ''' <summary>
    ''' Starts as an empty structure and is replaced in Page_Load by the instance stored in the
    ''' session.
    ''' </summary>
    Dim pm As ClsCommon.Param_Struct = New ClsCommon.Param_Struct

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Response.Redirect with a single argument ends the response, so the code below does not
        ' run once the session has expired. This check sits outside the Try block.
        If Session("Param") Is Nothing Then ' データなしならログイン画面に戻す
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")

        Else
            ' If the session holds some other type under "Param", this cast throws outside the Try
            ' block, so JMsgBox does not report it.
            pm = CType(Session("Param"), ClsCommon.Param_Struct)
        End If

        ' Copied into page fields because Sql_Select_Set takes no arguments and reads these values
        ' directly.
        guserid = pm.guserid                            '職員番号
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ          '都道府県番号
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ              '保険者番号
        gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ                              '処理年月
        gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ                                '年度
        gdiv = pm.gdiv                                  '事業区分管理
        gmenu = pm.gmenu                                '選択画面パラメータ

        ' Of the three input categories, only gikbn1 feeds the query: it is the 区分 filter and the
        ' argument to 区分名表示2.
        gikbn1 = pm.gikbn1                              '資格得喪
        gikbn2 = pm.gikbn2                              '資格得喪
        gikbn3 = pm.gikbn3                              '資格得喪


        gskbn1 = pm.gskbn1                              '資格得喪
        gskbn2 = pm.gskbn2                              '資格得喪
        gskbn3 = pm.gskbn3                              '資格得喪


        ' Builds a fixed-width key: a 4-digit year, a 6-digit year and month, a 2-digit
        ' prefecture, a 3-digit insurer and a 2-digit division, 17 characters in all. For example,
        ' prefecture 1 becomes "01" and insurer 5 becomes "005".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")
        Dim ReportPath As String
        ' Maps the application root to a physical folder, so the .rdlc file is expected directly
        ' in the application root.
        ReportPath = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath + "/")
        '****************************************
        '本処理
        '****************************************
        Dim dbc As New OdbcDbIf          '主テーブルデータＤＢのオブジェクトの設定

        ' This empty dataset is replaced by whatever ExecuteSql3 returns.
        Dim dtds As New DataSet("DataSet1")
        Dim ds As New Microsoft.Reporting.WebForms.ReportDataSource
        Dim str As String

        '主テーブル抽出
        str = Sql_Select_Set()
        Try
            dbc.Connect("kokuho")

            dtds = dbc.ExecuteSql3(str, -1)

            ' Reset clears any earlier report definition and data sources before the path and data
            ' source are set.
            ReportViewer1.Reset()
            ReportViewer1.LocalReport.ReportPath = ReportPath & "N1帳票01.rdlc"
            ' This name must match the dataset name used inside N1帳票01.rdlc, or the report finds
            ' no data.
            ds.Name = "DataSet1"
            ' Only the first table is bound. If ExecuteSql3 returns no table, the index fails and
            ' the error reaches JMsgBox.
            ds.Value = dtds.Tables(0)
            ReportViewer1.LocalReport.DataSources.Add(ds)
            ' Renders with no device info, so the report's own page settings decide the PDF
            ' layout.
            Dim pdfBytes As Byte() = ReportViewer1.LocalReport.Render("PDF", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(pdfBytes)
            ' Response.End stops the request by throwing ThreadAbortException. The first Catch
            ' takes it as the normal outcome, and Finally still closes the connection.
            Response.End()
            '成功

            dtds.Dispose()
            ds = Nothing

        Catch exThred As System.Threading.ThreadAbortException
            '正常処理

        Catch ex As Exception
            ' Sends the method name and the exception message to the browser as an alert.
            JMsgBox("Page_Load", ex.Message)

        Finally
            ' Runs on success, on the thread abort and on error alike, so the ODBC connection is
            ' always released.
            dbc.Disconnect()                'ＤＢのクローズ
        End Try

    End Sub
    ''' <summary>
    ''' Builds the report query as one string. N01_01 is joined to itself three times on TCD, HCD,
    ''' TUKI and 区分: tb1 supplies the rows with DIV 1 or 2, tb3 the DIV 3 row and tb4 the DIV 4 row.
    ''' Each result row therefore carries all three sets of figures side by side. Because these are
    ''' inner joins, the result is empty when the DIV 3 row, the DIV 4 row or the N01_05 row is
    ''' missing.
    ''' </summary>
    Private Function Sql_Select_Set() As String

        Dim str As String
        str = ""

        str = "select "
        ' Each column is aliased with its table prefix so that the same NN1 columns from tb1, tb3
        ' and tb4 stay distinct in the report's field list.
        str = str & " tb1.TUKI as tb1_TUKI"
        str = str & ",tb1.TCD as tb1_TCD"
        str = str & ",tb1.HCD as tb1_HCD"
        str = str & ",tb1.NENDO as tb1_NENDO"

        str = str & ",tb1.DIV as tb1_DIV"
        str = str & ",tb1.区分 as tb1_区分"
        str = str & ",tb1.NN1_101 as tb1_NN1_101"
        str = str & ",tb1.NN1_102 as tb1_NN1_102"
        str = str & ",tb1.NN1_103 as tb1_NN1_103"
        str = str & ",tb1.NN1_104 as tb1_NN1_104"
        str = str & ",tb1.NN1_105 as tb1_NN1_105"
        str = str & ",tb1.NN1_110 as tb1_NN1_110"
        str = str & ",tb1.NN1_111 as tb1_NN1_111"
        str = str & ",tb1.NN1_112 as tb1_NN1_112"
        str = str & ",tb1.NN1_113 as tb1_NN1_113"
        str = str & ",tb1.NN1_114 as tb1_NN1_114"
        str = str & ",tb1.NN1_115 as tb1_NN1_115"
        str = str & ",tb1.NN1_120 as tb1_NN1_120"
        str = str & ",tb1.NN1_121 as tb1_NN1_121"
        str = str & ",tb1.NN1_122 as tb1_NN1_122"
        str = str & ",tb1.NN1_123 as tb1_NN1_123"
        str = str & ",tb1.NN1_124 as tb1_NN1_124"
        str = str & ",tb1.NN1_125 as tb1_NN1_125"
        str = str & ",tb1.NN1_130 as tb1_NN1_130"
        str = str & ",tb1.NN1_131 as tb1_NN1_131"
        str = str & ",tb1.NN1_132 as tb1_NN1_132"
        str = str & ",tb1.NN1_133 as tb1_NN1_133"
        str = str & ",tb1.NN1_134 as tb1_NN1_134"
        str = str & ",tb1.NN1_135 as tb1_NN1_135"
        str = str & ",tb1.NN1_140 as tb1_NN1_140"
        str = str & ",tb1.NN1_141 as tb1_NN1_141"
        str = str & ",tb1.NN1_142 as tb1_NN1_142"
        str = str & ",tb1.NN1_143 as tb1_NN1_143"
        str = str & ",tb1.NN1_144 as tb1_NN1_144"
        str = str & ",tb1.NN1_145 as tb1_NN1_145"
        str = str & ",tb1.NN1_150 as tb1_NN1_150"
        str = str & ",tb1.NN1_151 as tb1_NN1_151"
        str = str & ",tb1.NN1_152 as tb1_NN1_152"
        str = str & ",tb1.NN1_153 as tb1_NN1_153"
        str = str & ",tb1.NN1_154 as tb1_NN1_154"
        str = str & ",tb1.NN1_155 as tb1_NN1_155"
        str = str & ",tb1.NN1_160 as tb1_NN1_160"
        str = str & ",tb1.NN1_161 as tb1_NN1_161"
        str = str & ",tb1.NN1_162 as tb1_NN1_162"
        str = str & ",tb1.NN1_163 as tb1_NN1_163"
        str = str & ",tb1.NN1_164 as tb1_NN1_164"
        str = str & ",tb1.NN1_165 as tb1_NN1_165"
        str = str & ",tb1.NN1_170 as tb1_NN1_170"
        str = str & ",tb1.NN1_171 as tb1_NN1_171"
        str = str & ",tb1.NN1_172 as tb1_NN1_172"
        str = str & ",tb1.NN1_173 as tb1_NN1_173"
        str = str & ",tb1.NN1_174 as tb1_NN1_174"
        str = str & ",tb1.NN1_175 as tb1_NN1_175"
        str = str & ",tb1.NN1_180 as tb1_NN1_180"
        str = str & ",tb1.NN1_181 as tb1_NN1_181"
        str = str & ",tb1.NN1_182 as tb1_NN1_182"
        str = str & ",tb1.NN1_183 as tb1_NN1_183"
        str = str & ",tb1.NN1_184 as tb1_NN1_184"
        str = str & ",tb1.NN1_185 as tb1_NN1_185"
        str = str & ",tb1.NN1_191 as tb1_NN1_191"
        str = str & ",tb1.NN1_192 as tb1_NN1_192"
        str = str & ",tb1.NN1_193 as tb1_NN1_193"
        str = str & ",tb1.NN1_194 as tb1_NN1_194"
        str = str & ",tb1.NN1_195 as tb1_NN1_195"

        ' N01_05, joined on the same four keys, adds five columns to each row.
        str = str & ",tb2.NN1_501 as tb2_NN1_501"
        str = str & ",tb2.NN1_502 as tb2_NN1_502"
        str = str & ",tb2.NN1_503 as tb2_NN1_503"
        str = str & ",tb2.NN1_504 as tb2_NN1_504"
        str = str & ",tb2.NN1_505 as tb2_NN1_505"

        str = str & ",tb3.NN1_101 as tb3_NN1_101"
        str = str & ",tb3.NN1_102 as tb3_NN1_102"
        str = str & ",tb3.NN1_103 as tb3_NN1_103"
        str = str & ",tb3.NN1_104 as tb3_NN1_104"
        str = str & ",tb3.NN1_105 as tb3_NN1_105"
        str = str & ",tb3.NN1_110 as tb3_NN1_110"
        str = str & ",tb3.NN1_111 as tb3_NN1_111"
        str = str & ",tb3.NN1_112 as tb3_NN1_112"
        str = str & ",tb3.NN1_113 as tb3_NN1_113"
        str = str & ",tb3.NN1_114 as tb3_NN1_114"
        str = str & ",tb3.NN1_115 as tb3_NN1_115"
        str = str & ",tb3.NN1_120 as tb3_NN1_120"
        str = str & ",tb3.NN1_121 as tb3_NN1_121"
        str = str & ",tb3.NN1_122 as tb3_NN1_122"
        str = str & ",tb3.NN1_123 as tb3_NN1_123"
        str = str & ",tb3.NN1_124 as tb3_NN1_124"
        str = str & ",tb3.NN1_125 as tb3_NN1_125"

        str = str & ",tb3.NN1_130 as tb3_NN1_130"
        str = str & ",tb3.NN1_131 as tb3_NN1_131"
        str = str & ",tb3.NN1_132 as tb3_NN1_132"
        str = str & ",tb3.NN1_133 as tb3_NN1_133"
        str = str & ",tb3.NN1_134 as tb3_NN1_134"
        str = str & ",tb3.NN1_135 as tb3_NN1_135"
        str = str & ",tb3.NN1_140 as tb3_NN1_140"
        str = str & ",tb3.NN1_141 as tb3_NN1_141"
        str = str & ",tb3.NN1_142 as tb3_NN1_142"
        str = str & ",tb3.NN1_143 as tb3_NN1_143"
        str = str & ",tb3.NN1_144 as tb3_NN1_144"
        str = str & ",tb3.NN1_145 as tb3_NN1_145"

        str = str & ",tb3.NN1_150 as tb3_NN1_150"
        str = str & ",tb3.NN1_151 as tb3_NN1_151"
        str = str & ",tb3.NN1_152 as tb3_NN1_152"
        str = str & ",tb3.NN1_153 as tb3_NN1_153"
        str = str & ",tb3.NN1_154 as tb3_NN1_154"
        str = str & ",tb3.NN1_155 as tb3_NN1_155"
        str = str & ",tb3.NN1_160 as tb3_NN1_160"
        str = str & ",tb3.NN1_161 as tb3_NN1_161"
        str = str & ",tb3.NN1_162 as tb3_NN1_162"
        str = str & ",tb3.NN1_163 as tb3_NN1_163"
        str = str & ",tb3.NN1_164 as tb3_NN1_164"
        str = str & ",tb3.NN1_165 as tb3_NN1_165"
        str = str & ",tb3.NN1_170 as tb3_NN1_170"
        str = str & ",tb3.NN1_171 as tb3_NN1_171"
        str = str & ",tb3.NN1_172 as tb3_NN1_172"
        str = str & ",tb3.NN1_173 as tb3_NN1_173"
        str = str & ",tb3.NN1_174 as tb3_NN1_174"
        str = str & ",tb3.NN1_175 as tb3_NN1_175"
        str = str & ",tb3.NN1_180 as tb3_NN1_180"
        str = str & ",tb3.NN1_181 as tb3_NN1_181"
        str = str & ",tb3.NN1_182 as tb3_NN1_182"
        str = str & ",tb3.NN1_183 as tb3_NN1_183"
        str = str & ",tb3.NN1_184 as tb3_NN1_184"
        str = str & ",tb3.NN1_185 as tb3_NN1_185"
        str = str & ",tb3.NN1_191 as tb3_NN1_191"
        str = str & ",tb3.NN1_192 as tb3_NN1_192"
        str = str & ",tb3.NN1_193 as tb3_NN1_193"
        str = str & ",tb3.NN1_194 as tb3_NN1_194"
        str = str & ",tb3.NN1_195 as tb3_NN1_195"

        str = str & ",tb4.NN1_101 as tb4_NN1_101"
        str = str & ",tb4.NN1_102 as tb4_NN1_102"
        str = str & ",tb4.NN1_103 as tb4_NN1_103"
        str = str & ",tb4.NN1_104 as tb4_NN1_104"
        str = str & ",tb4.NN1_105 as tb4_NN1_105"
        str = str & ",tb4.NN1_110 as tb4_NN1_110"
        str = str & ",tb4.NN1_111 as tb4_NN1_111"
        str = str & ",tb4.NN1_112 as tb4_NN1_112"
        str = str & ",tb4.NN1_113 as tb4_NN1_113"
        str = str & ",tb4.NN1_114 as tb4_NN1_114"
        str = str & ",tb4.NN1_115 as tb4_NN1_115"
        str = str & ",tb4.NN1_120 as tb4_NN1_120"
        str = str & ",tb4.NN1_121 as tb4_NN1_121"
        str = str & ",tb4.NN1_122 as tb4_NN1_122"
        str = str & ",tb4.NN1_123 as tb4_NN1_123"
        str = str & ",tb4.NN1_124 as tb4_NN1_124"
        str = str & ",tb4.NN1_125 as tb4_NN1_125"
        str = str & ",tb4.NN1_130 as tb4_NN1_130"
        str = str & ",tb4.NN1_131 as tb4_NN1_131"
        str = str & ",tb4.NN1_132 as tb4_NN1_132"
        str = str & ",tb4.NN1_133 as tb4_NN1_133"
        str = str & ",tb4.NN1_134 as tb4_NN1_134"
        str = str & ",tb4.NN1_135 as tb4_NN1_135"

        str = str & ",tb4.NN1_140 as tb4_NN1_140"
        str = str & ",tb4.NN1_141 as tb4_NN1_141"
        str = str & ",tb4.NN1_142 as tb4_NN1_142"
        str = str & ",tb4.NN1_143 as tb4_NN1_143"
        str = str & ",tb4.NN1_144 as tb4_NN1_144"
        str = str & ",tb4.NN1_145 as tb4_NN1_145"
        str = str & ",tb4.NN1_150 as tb4_NN1_150"
        str = str & ",tb4.NN1_151 as tb4_NN1_151"
        str = str & ",tb4.NN1_152 as tb4_NN1_152"
        str = str & ",tb4.NN1_153 as tb4_NN1_153"
        str = str & ",tb4.NN1_154 as tb4_NN1_154"
        str = str & ",tb4.NN1_155 as tb4_NN1_155"
        str = str & ",tb4.NN1_160 as tb4_NN1_160"
        str = str & ",tb4.NN1_161 as tb4_NN1_161"
        str = str & ",tb4.NN1_162 as tb4_NN1_162"
        str = str & ",tb4.NN1_163 as tb4_NN1_163"
        str = str & ",tb4.NN1_164 as tb4_NN1_164"
        str = str & ",tb4.NN1_165 as tb4_NN1_165"
        str = str & ",tb4.NN1_170 as tb4_NN1_170"
        str = str & ",tb4.NN1_171 as tb4_NN1_171"
        str = str & ",tb4.NN1_172 as tb4_NN1_172"
        str = str & ",tb4.NN1_173 as tb4_NN1_173"
        str = str & ",tb4.NN1_174 as tb4_NN1_174"
        str = str & ",tb4.NN1_175 as tb4_NN1_175"
        str = str & ",tb4.NN1_180 as tb4_NN1_180"
        str = str & ",tb4.NN1_181 as tb4_NN1_181"
        str = str & ",tb4.NN1_182 as tb4_NN1_182"
        str = str & ",tb4.NN1_183 as tb4_NN1_183"
        str = str & ",tb4.NN1_184 as tb4_NN1_184"
        str = str & ",tb4.NN1_185 as tb4_NN1_185"
        str = str & ",tb4.NN1_191 as tb4_NN1_191"
        str = str & ",tb4.NN1_192 as tb4_NN1_192"
        str = str & ",tb4.NN1_193 as tb4_NN1_193"
        str = str & ",tb4.NN1_194 as tb4_NN1_194"
        str = str & ",tb4.NN1_195 as tb4_NN1_195"

        ' The era-year labels are computed in VB, not in SQL, and embedded as string literals with
        ' the spaces removed. Wareki is the fiscal year, Wareki1 to Wareki5 are the following
        ' years, and Wareki01 to Wareki05 are the preceding years.
        str = str & ",'" & cm.GetWarekiR(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        str = str & ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        str = str & ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        str = str & ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        str = str & ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        str = str & ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"
        str = str & ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        str = str & ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        str = str & ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        str = str & ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        str = str & ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"
        str = str & ", hm1.TNM as hm1_TNM"
        str = str & ", hm1.HNM as hm1_HNM"
        str = str & ", tm1.TNM as tm1_TNM"
        ' Shows the old insurer code when it is above zero, otherwise the current code, formatted
        ' with 'FM000' as three digits. For example, oldhcd 0 with hcd 7 gives "007", and oldhcd
        ' 12 gives "012".
        str = str & ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        ' gm1, gm2 and gm3 are the GENGO rows whose date ranges contain the fiscal year, the
        ' processing month and stuki, in that order.
        str = str & ", gm1.GENGO as gm1_GENGO"
        str = str & ", gm1.SDATE as gm1_SDATE"
        str = str & ", gm2.GENGO as gm2_GENGO"
        str = str & ", gm2.SDATE as gm2_SDATE"
        str = str & ", gm3.GENGO as gm3_GENGO"
        str = str & ", gm3.SDATE as gm3_SDATE"

        ' The category label is computed from gikbn1 and the processing month, then inlined as a
        ' literal column.
        str = str & ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"     '2015/06/10　総括表注記対応
        ' And binds tighter than Or, so the test reads (1..299) Or 0 Or 999. Those insurer numbers
        ' move three months back from the processing month and all others move two. For example,
        ' insurer 150 gets the month minus 3, and insurer 300 gets the month minus 2. IIf
        ' evaluates both DateAdd calls before choosing.
        Dim stuki As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' Concatenating the Date uses VB's default Date-to-string conversion, not the fixed
        ' yyyyMMdd format used in the GENGO joins below.
        str = str & ",'" & stuki & "' as stuki"
        str = str & " from N01_01 as tb1"
        str = str & " inner join N01_05 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.TUKI =  tb2.TUKI and tb1.区分 =  tb2.区分"
        str = str & " inner join N01_01 as tb3 on tb1.TCD =  tb3.TCD and tb1.HCD =  tb3.HCD and tb1.TUKI =  tb3.TUKI and tb1.区分 =  tb3.区分"
        str = str & " inner join N01_01 as tb4 on tb1.TCD =  tb4.TCD and tb1.HCD =  tb4.HCD and tb1.TUKI =  tb4.TUKI and tb1.区分 =  tb4.区分"
        ' These are left joins, so a missing master or GENGO row yields nulls instead of dropping
        ' the report rows.
        str = str & " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and " & " hm1.HCD = tb1.HCD"
        str = str & " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' Dates are compared as 8-digit yyyyMMdd strings. Because the width is fixed, string order
        ' matches date order.
        str = str & " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'" 'H22.10.29
        str = str & " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        str = str & " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"

        ' tb1 is limited to the session's prefecture, insurer, processing month and gikbn1
        ' category, and to DIV 1 or 2. tb3 must be DIV 3 and tb4 must be DIV 4. TUKI is matched
        ' against the default string form of the processing month.
        str = str & "  where tb1.TCD  =   " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.HCD  =   " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.TUKI  =   '" & gﾈﾝｹﾞﾂ & "'  and   tb1.区分 =  " & gikbn1.ToString & "  and   tb1.DIV between 1 and 2   and   tb1.TCD = tb3.TCD   and   tb1.HCD  =  tb3.HCD   and   tb1.TUKI  =  tb3.TUKI   and   tb1.区分  =  tb3.区分   and   tb3.DIV  =  3   and   tb1.TCD = tb4.TCD   and   tb1.HCD  =  tb4.HCD   and   tb1.TUKI  =  tb4.TUKI   and   tb1.区分  =  tb4.区分   and   tb4.DIV  =  4"
        ' Puts the DIV 1 row before the DIV 2 row, giving the report a fixed row order.
        str = str & " ORDER BY  tb1.DIV ASC"

        str = str & ";"

        Return str

    End Function

    ''' <summary>
    ''' Reports an error by writing an inline alert script straight into the response, with the two
    ''' messages separated by a JavaScript newline escape.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)

        Dim SCRIPT As String

        SCRIPT = "<script language=javascript>"
        ' JavaScriptStringEncode escapes quotes and line breaks in both parts, so the message
        ' cannot end the single-quoted literal early.
        SCRIPT = SCRIPT & "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        SCRIPT = SCRIPT & "</script>"

        ' The script is written directly into the response, so it appears wherever the output
        ' stands when the error occurs.
        Response.Write(SCRIPT)


    End Sub

End Class
End Namespace
