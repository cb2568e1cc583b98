' Produces a PDF report for one prefecture, insurer, month and category, using parameters that an
' earlier page stored in Session. Page_Load copies those parameters into the page fields and then
' calls Sql_Select_Set, which reads the fields to build a single SELECT over V03_01 and its lookup
' tables. Because of that shared state, the fields must be filled before the SQL is built. The
' query runs over ODBC, its first result table is bound to the local RDLC file, and the rendered
' PDF bytes are written straight to the response. Any other error is shown to the user as a script
' alert through JMsgBox.
Option Strict Off
Namespace KLTAN13
Public Class V3帳票02
    Inherits System.Web.UI.Page

    Dim guserid As String

#Region " 変数定義 "
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Int32                '（都道府県指定）
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Int32                    '（保険者指定）
    Dim gﾈﾝｹﾞﾂ As Date                      '（対象年月）
    Dim gﾈﾝﾄﾞ As Date                       '（対象年度）
    Dim gdiv As Integer
    Dim gmenu As String
    Dim gikbn1 As Integer
    Dim gikbn2 As Integer
    Dim gikbn3 As Integer
    Dim gskbn1 As String
    Dim gskbn2 As String
    Dim gskbn3 As String
    Dim gchkkey As String
    ''' <summary>
    ''' Array of nine elements (indexes 0 to 8), declared alongside the other parameter fields.
    ''' </summary>
    Dim gupdchk(8) As String

    ''' <summary>
    ''' Shared helper that Sql_Select_Set uses to produce the display text embedded in the query
    ''' (cm.GetWarekiR results and the 区分名 value).
    ''' </summary>
    Private cm As New ClsCommon()
    ''' <summary>
    ''' Starts as an empty structure and is replaced in Page_Load by the one stored in
    ''' Session("Param").
    ''' </summary>
    Private pm As ClsCommon.Param_Struct = New ClsCommon.Param_Struct
#End Region

    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        ' Response.Redirect ends the request by aborting the thread, so the lines below it run
        ' only when Session holds the parameter structure.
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
        ' Fixed-width key built from the parameters, for example fiscal year 2020, month 2021-03,
        ' prefecture 13, insurer 5 and div 1 give "2020" & "202103" & "13" & "005" & "01" =
        ' "20202021031300501".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        Dim RPATH As String
        ' Resolves the physical folder of the application root, where the .rdlc report file is
        ' expected to sit.
        RPATH = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath + "/")

        'ODBCﾉｿｳｻｦｵｺﾅﾂﾃﾞﾜﾀｼｸﾝ
        Dim OdbcAccess As New OdbcDbIf
        Dim ds As New DataSet("DataSet1")
        Dim rds As New Microsoft.Reporting.WebForms.ReportDataSource
        Dim strSql As String

        'SQLｻｸｾｲ
        strSql = Sql_Select_Set()
        Try
            ' The connection is opened inside Try so that the Finally block disconnects it on
            ' success, on error and on Response.End.
            OdbcAccess.Connect("kokuho")

            ds = OdbcAccess.ExecuteSql3(strSql, -1)

            '旧版の帳票をクリアして、表示に必要なデータを設定
            ReportViewer1.Reset()
            ReportViewer1.LocalReport.ReportPath = RPATH & "V3帳票02.rdlc"
            ' The RDLC report looks up its data by name, so this must match the dataset name
            ' "DataSet1" defined in the .rdlc file.
            rds.Name = "DataSet1"
            rds.Value = ds.Tables(0)
            'データ ソースを追加
            ReportViewer1.LocalReport.DataSources.Add(rds)
            'PDFを開く
            Dim b As Byte()
            Dim mimeType As String = Nothing
            Dim encoding As String = Nothing
            Dim fileNameExtension As String = Nothing
            Dim streams As String() = Nothing
            Dim warnings As Microsoft.Reporting.WebForms.Warning() = Nothing
            ' A Nothing deviceInfo uses the renderer's default PDF settings; the remaining
            ' arguments are output parameters that are filled by Render and not used afterwards.
            b = ReportViewer1.LocalReport.Render("PDF", Nothing, mimeType, encoding, fileNameExtension, streams, warnings)
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(b)
            ' Response.End raises ThreadAbortException after the PDF is sent.
            Response.End()

            ds.Dispose()
            rds = Nothing
        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            JMsgBox("Page_Load", ex.Message)
        Finally
            OdbcAccess.Disconnect()
        End Try

    End Sub

    ''' <summary>
    ''' Returns one SELECT statement. It takes its filter values and computed literal columns from
    ''' the page fields that Page_Load has already set, so it must not be called before those fields
    ''' are filled.
    ''' </summary>
    Private Function Sql_Select_Set() As String

        Dim Sql_Select As String = ""

        Sql_Select = "select "
        Sql_Select = Sql_Select & " tb1.TUKI as tb1_TUKI"
        Sql_Select = Sql_Select & ",tb1.TCD as tb1_TCD"
        Sql_Select = Sql_Select & ",tb1.HCD as tb1_HCD"
        Sql_Select = Sql_Select & ",tb1.NENDO as tb1_NENDO"
        Sql_Select = Sql_Select & ",tb1.DIV as tb1_DIV"
        Sql_Select = Sql_Select & ",tb1.区分 as tb1_区分"
        Sql_Select = Sql_Select & ",tb1.VN3_101 as tb1_VN3_101"
        Sql_Select = Sql_Select & ",tb1.VN3_102 as tb1_VN3_102"
        Sql_Select = Sql_Select & ",tb1.VN3_104 as tb1_VN3_104"
        Sql_Select = Sql_Select & ",tb1.VN3_105 as tb1_VN3_105"
        Sql_Select = Sql_Select & ",tb1.VN3_106 as tb1_VN3_106"
        Sql_Select = Sql_Select & ",tb1.VN3_107 as tb1_VN3_107"
        Sql_Select = Sql_Select & ",tb1.VN3_108 as tb1_VN3_108"
        Sql_Select = Sql_Select & ",tb1.VN3_115 as tb1_VN3_115"
        Sql_Select = Sql_Select & ",tb1.VN3_116 as tb1_VN3_116"
        Sql_Select = Sql_Select & ",tb1.VN3_118 as tb1_VN3_118"
        Sql_Select = Sql_Select & ",tb1.VN3_121 as tb1_VN3_121"
        Sql_Select = Sql_Select & ",tb1.VN3_122 as tb1_VN3_122"
        Sql_Select = Sql_Select & ",tb1.VN3_123 as tb1_VN3_123"
        Sql_Select = Sql_Select & ",tb1.VN3_124 as tb1_VN3_124"
        Sql_Select = Sql_Select & ",tb1.VN3_125 as tb1_VN3_125"
        Sql_Select = Sql_Select & ",tb1.VN3_126 as tb1_VN3_126"
        Sql_Select = Sql_Select & ",tb1.VN3_127 as tb1_VN3_127"
        Sql_Select = Sql_Select & ",tb1.VN3_128 as tb1_VN3_128"
        Sql_Select = Sql_Select & ",tb1.VN3_130 as tb1_VN3_130"
        Sql_Select = Sql_Select & ",tb1.VN3_131 as tb1_VN3_131"
        Sql_Select = Sql_Select & ",tb1.VN3_132 as tb1_VN3_132"
        Sql_Select = Sql_Select & ",tb1.VN3_133 as tb1_VN3_133"
        Sql_Select = Sql_Select & ",tb1.VN3_134 as tb1_VN3_134"
        Sql_Select = Sql_Select & ",tb1.VN3_135 as tb1_VN3_135"
        Sql_Select = Sql_Select & ",tb1.VN3_136 as tb1_VN3_136"
        Sql_Select = Sql_Select & ",tb1.VN3_137 as tb1_VN3_137"
        Sql_Select = Sql_Select & ",tb1.VN3_138 as tb1_VN3_138"
        Sql_Select = Sql_Select & ",tb1.VN3_140 as tb1_VN3_140"
        Sql_Select = Sql_Select & ",tb1.VN3_141 as tb1_VN3_141"
        Sql_Select = Sql_Select & ",tb1.VN3_142 as tb1_VN3_142"
        Sql_Select = Sql_Select & ",tb1.VN3_143 as tb1_VN3_143"
        Sql_Select = Sql_Select & ",tb1.VN3_144 as tb1_VN3_144"
        Sql_Select = Sql_Select & ",tb1.VN3_145 as tb1_VN3_145"
        Sql_Select = Sql_Select & ",tb1.VN3_146 as tb1_VN3_146"
        Sql_Select = Sql_Select & ",tb1.VN3_147 as tb1_VN3_147"
        Sql_Select = Sql_Select & ",tb1.VN3_148 as tb1_VN3_148"
        Sql_Select = Sql_Select & ",tb1.VN3_150 as tb1_VN3_150"
        Sql_Select = Sql_Select & ",tb1.VN3_151 as tb1_VN3_151"
        Sql_Select = Sql_Select & ",tb1.VN3_152 as tb1_VN3_152"
        Sql_Select = Sql_Select & ",tb1.VN3_153 as tb1_VN3_153"
        Sql_Select = Sql_Select & ",tb1.VN3_154 as tb1_VN3_154"
        Sql_Select = Sql_Select & ",tb1.VN3_155 as tb1_VN3_155"
        Sql_Select = Sql_Select & ",tb1.VN3_156 as tb1_VN3_156"
        Sql_Select = Sql_Select & ",tb1.VN3_157 as tb1_VN3_157"
        Sql_Select = Sql_Select & ",tb1.VN3_158 as tb1_VN3_158"
        Sql_Select = Sql_Select & ",tb1.VN3_160 as tb1_VN3_160"
        Sql_Select = Sql_Select & ",tb1.VN3_161 as tb1_VN3_161"
        Sql_Select = Sql_Select & ",tb1.VN3_162 as tb1_VN3_162"
        Sql_Select = Sql_Select & ",tb1.VN3_163 as tb1_VN3_163"
        Sql_Select = Sql_Select & ",tb1.VN3_164 as tb1_VN3_164"
        Sql_Select = Sql_Select & ",tb1.VN3_165 as tb1_VN3_165"
        Sql_Select = Sql_Select & ",tb1.VN3_166 as tb1_VN3_166"
        Sql_Select = Sql_Select & ",tb1.VN3_167 as tb1_VN3_167"
        Sql_Select = Sql_Select & ",tb1.VN3_168 as tb1_VN3_168"
        Sql_Select = Sql_Select & ",tb1.VN3_170 as tb1_VN3_170"
        Sql_Select = Sql_Select & ",tb1.VN3_171 as tb1_VN3_171"
        Sql_Select = Sql_Select & ",tb1.VN3_172 as tb1_VN3_172"
        Sql_Select = Sql_Select & ",tb1.VN3_173 as tb1_VN3_173"
        Sql_Select = Sql_Select & ",tb1.VN3_174 as tb1_VN3_174"
        Sql_Select = Sql_Select & ",tb1.VN3_175 as tb1_VN3_175"
        Sql_Select = Sql_Select & ",tb1.VN3_176 as tb1_VN3_176"
        Sql_Select = Sql_Select & ",tb1.VN3_177 as tb1_VN3_177"
        Sql_Select = Sql_Select & ",tb1.VN3_178 as tb1_VN3_178"
        Sql_Select = Sql_Select & ",tb1.VN3_180 as tb1_VN3_180"
        Sql_Select = Sql_Select & ",tb1.VN3_181 as tb1_VN3_181"
        Sql_Select = Sql_Select & ",tb1.VN3_182 as tb1_VN3_182"
        Sql_Select = Sql_Select & ",tb1.VN3_183 as tb1_VN3_183"
        Sql_Select = Sql_Select & ",tb1.VN3_184 as tb1_VN3_184"
        Sql_Select = Sql_Select & ",tb1.VN3_185 as tb1_VN3_185"
        Sql_Select = Sql_Select & ",tb1.VN3_186 as tb1_VN3_186"
        Sql_Select = Sql_Select & ",tb1.VN3_187 as tb1_VN3_187"
        Sql_Select = Sql_Select & ",tb1.VN3_188 as tb1_VN3_188"
        Sql_Select = Sql_Select & ",tb1.VN3_190 as tb1_VN3_190"
        Sql_Select = Sql_Select & ",tb1.VN3_191 as tb1_VN3_191"
        Sql_Select = Sql_Select & ",tb1.VN3_192 as tb1_VN3_192"
        Sql_Select = Sql_Select & ",tb1.VN3_193 as tb1_VN3_193"
        Sql_Select = Sql_Select & ",tb1.VN3_194 as tb1_VN3_194"
        Sql_Select = Sql_Select & ",tb1.VN3_195 as tb1_VN3_195"
        Sql_Select = Sql_Select & ",tb1.VN3_196 as tb1_VN3_196"
        Sql_Select = Sql_Select & ",tb1.VN3_197 as tb1_VN3_197"
        Sql_Select = Sql_Select & ",tb1.VN3_198 as tb1_VN3_198"
        Sql_Select = Sql_Select & ",tb1.VN3_200 as tb1_VN3_200"
        Sql_Select = Sql_Select & ",tb1.VN3_201 as tb1_VN3_201"
        Sql_Select = Sql_Select & ",tb1.VN3_202 as tb1_VN3_202"
        Sql_Select = Sql_Select & ",tb1.VN3_203 as tb1_VN3_203"
        Sql_Select = Sql_Select & ",tb1.VN3_204 as tb1_VN3_204"
        Sql_Select = Sql_Select & ",tb1.VN3_205 as tb1_VN3_205"
        Sql_Select = Sql_Select & ",tb1.VN3_206 as tb1_VN3_206"
        Sql_Select = Sql_Select & ",tb1.VN3_207 as tb1_VN3_207"
        Sql_Select = Sql_Select & ",tb1.VN3_208 as tb1_VN3_208"
        Sql_Select = Sql_Select & ",tb1.VN3_210 as tb1_VN3_210"
        Sql_Select = Sql_Select & ",tb1.VN3_211 as tb1_VN3_211"
        Sql_Select = Sql_Select & ",tb1.VN3_212 as tb1_VN3_212"
        Sql_Select = Sql_Select & ",tb1.VN3_213 as tb1_VN3_213"
        Sql_Select = Sql_Select & ",tb1.VN3_214 as tb1_VN3_214"
        Sql_Select = Sql_Select & ",tb1.VN3_215 as tb1_VN3_215"
        Sql_Select = Sql_Select & ",tb1.VN3_216 as tb1_VN3_216"
        Sql_Select = Sql_Select & ",tb1.VN3_217 as tb1_VN3_217"
        Sql_Select = Sql_Select & ",tb1.VN3_218 as tb1_VN3_218"
        Sql_Select = Sql_Select & ",tb1.VN3_221 as tb1_VN3_221"
        Sql_Select = Sql_Select & ",tb1.VN3_222 as tb1_VN3_222"
        Sql_Select = Sql_Select & ",tb1.VN3_223 as tb1_VN3_223"
        Sql_Select = Sql_Select & ",tb1.VN3_224 as tb1_VN3_224"
        Sql_Select = Sql_Select & ",tb1.VN3_225 as tb1_VN3_225"
        Sql_Select = Sql_Select & ",tb1.VN3_226 as tb1_VN3_226"
        Sql_Select = Sql_Select & ",tb1.VN3_227 as tb1_VN3_227"
        Sql_Select = Sql_Select & ",tb1.VN3_228 as tb1_VN3_228"
        Sql_Select = Sql_Select & ",tb1.VN3_111 as tb1_VN3_111"

        ' Eleven literal columns hold the cm.GetWarekiR text, with spaces removed, for the fiscal
        ' year and for each year from five before to five after it. DateAdd("yyyy", n, gﾈﾝﾄﾞ)
        ' shifts only the year, so the report receives a fixed row of year labels alongside every
        ' data row.
        Sql_Select = Sql_Select & ",'" & cm.GetWarekiR(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        Sql_Select = Sql_Select & ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        Sql_Select = Sql_Select & ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        Sql_Select = Sql_Select & ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        Sql_Select = Sql_Select & ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        Sql_Select = Sql_Select & ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"
        Sql_Select = Sql_Select & ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        Sql_Select = Sql_Select & ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        Sql_Select = Sql_Select & ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        Sql_Select = Sql_Select & ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        Sql_Select = Sql_Select & ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"

        Sql_Select = Sql_Select & ", hm1.TNM as hm1_TNM"
        Sql_Select = Sql_Select & ", hm1.HNM as hm1_HNM"
        Sql_Select = Sql_Select & ", tm1.TNM as tm1_TNM"
        ' Shows the old insurer code when one is present (greater than 0) and the current code
        ' otherwise. 'FM000' pads to three digits without a leading sign space, so code 5 becomes
        ' "005".
        Sql_Select = Sql_Select & ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        Sql_Select = Sql_Select & ", gm1.GENGO as gm1_GENGO"
        Sql_Select = Sql_Select & ", gm1.SDATE as gm1_SDATE"
        Sql_Select = Sql_Select & ", gm2.GENGO as gm2_GENGO"
        Sql_Select = Sql_Select & ", gm2.SDATE as gm2_SDATE"
        Sql_Select = Sql_Select & ", gm3.GENGO as gm3_GENGO"
        Sql_Select = Sql_Select & ", gm3.SDATE as gm3_SDATE"

        ' The same gikbn1 that filters tb1.区分 in the WHERE clause is turned here into the display
        ' name column, together with the target month.
        Sql_Select = Sql_Select & ",'" & cm.区分名表示2(gikbn1, gﾈﾝｹﾞﾂ) & "' as 区分名"

        ' In VB, And binds tighter than Or, so insurer codes 1 to 299, 0 and 999 go back three
        ' months and every other code goes back two. For example, month 2021-03-01 gives
        ' 2020-12-01 for insurer 100 and 2021-01-01 for insurer 300. IIf evaluates both DateAdd
        ' calls before choosing one.
        Dim stuki As Date = CDate(IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ)))
        ' The date is embedded through its default string conversion, which follows the current
        ' culture, while the GENGO join below uses yyyyMMdd for the same value.
        Sql_Select = Sql_Select & ",'" & stuki & "' as stuki"

        Sql_Select = Sql_Select & " from V03_01 as tb1"
        Sql_Select = Sql_Select & " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        Sql_Select = Sql_Select & " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' Each GENGO alias picks the row whose SDATE to EDATE range contains one date: the fiscal
        ' year, the target month, or stuki. Fixed-width yyyyMMdd strings compare in date order, so
        ' these text comparisons work. Because these are left joins, no match yields null columns,
        ' while overlapping ranges would repeat each tb1 row.
        Sql_Select = Sql_Select & " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        Sql_Select = Sql_Select & " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        Sql_Select = Sql_Select & " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"

        ' Rows must match prefecture, insurer, month and category. TUKI is compared with the
        ' month's default date string, so its format must match how TUKI is stored for rows to be
        ' found.
        Sql_Select = Sql_Select & "  where tb1.TCD  =   " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.HCD  =   " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.TUKI  =   '" & gﾈﾝｹﾞﾂ & "'   and   tb1.区分 =  " & gikbn1.ToString

        ' Rows reach the report ordered by DIV, which fixes their printed order.
        Sql_Select = Sql_Select & " ORDER BY  tb1.DIV ASC"

        Sql_Select = Sql_Select & ";"

        Return Sql_Select
    End Function

    ' ﾒｯｾｰｼﾞﾎﾞｯｸｽ表示

    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        ' Builds an inline script that pops up an alert with the two messages on separate lines.
        ' JavaScriptStringEncode escapes quotes and line breaks in each part so that they cannot
        ' end the JavaScript string early. The "\n" between the parts is a literal escape that the
        ' browser reads as a newline.
        Dim msg As String
        msg = "<script language=javascript>"
        msg = msg & "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        msg = msg & "</script>"

        ' The script is written into the response body at its current position, so it is only
        ' useful when the response has not already been ended.
        Response.Write(msg)
    End Sub
End Class
End Namespace
