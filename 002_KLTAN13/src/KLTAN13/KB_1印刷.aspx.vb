' Builds a PDF report for one prefecture, insurer, fiscal year and month, and streams it to the
' browser instead of rendering an HTML page. Page_Load copies the session parameter structure into
' page fields, then calls Sql_Select_Set, which reads those same fields to assemble one SELECT
' string. That string runs over an ODBC connection, and the first returned table is bound to a
' local RDLC report under the dataset name "DataSet1". The report is rendered to PDF bytes,
' written to the response, and the response is ended. Errors other than the thread abort from
' ending the response are shown through JMsgBox as a browser alert.
Imports Microsoft.VisualBasic
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports Microsoft.Reporting.WebForms
Imports System.Drawing.Printing

Imports System.Data
Imports System.Data.OleDb
Imports System.Data.Odbc
Namespace KLTAN13
Public Class KB_1印刷
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Filled from the session structure on every load; Sql_Select_Set reads these, so they must be
    ''' assigned before that call.
    ''' </summary>
    Dim guserid As String
    ''' <summary>
    ''' Emitted unquoted as a numeric literal in the WHERE clause of Sql_Select_Set, and formatted
    ''' to two digits in the check key.
    ''' </summary>
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' Filtered in the WHERE clause and used by Sql_Select_Set to pick a two- or three-month offset
    ''' for the stuki date.
    ''' </summary>
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' Target month; matched against tb1.TUKI, used to pick the gm2 era row, and shifted back by
    ''' months for the 計算 and stuki columns.
    ''' </summary>
    Dim gﾈﾝｹﾞﾂ As Date
    ''' <summary>
    ''' Fiscal year date; matched against tb1.NENDO, used to pick the gm1 era row, and offset by
    ''' whole years for the era-name columns.
    ''' </summary>
    Dim gﾈﾝﾄﾞ As Date
    Dim gdiv As Integer
    Dim gmenu As String
    Dim gikbn1, gikbn2, gikbn3 As Integer
    Dim gskbn1, gskbn2, gskbn3 As String
    Dim gchkkey As String
    Dim gupdchk(8) As String
    ''' <summary>
    ''' Helper instance used only by Sql_Select_Set, for the era-name conversions.
    ''' </summary>
    Dim cm As New ClsCommon
    ''' <summary>
    ''' This default instance is replaced by the session value in Page_Load; it is only read after
    ''' that assignment.
    ''' </summary>
    Dim pm As ClsCommon.Param_Struct = New ClsCommon.Param_Struct
    ''' <summary>
    ''' Page_Load
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Physical application root folder; the RDLC file is loaded from here.
        Dim mspath As String
        Dim db_handle As OdbcDbIf
        Dim ds_ReportDataSource As DataSet

        Dim rpds As ReportDataSource

        Dim sSelect As String


        'パラメータの受け渡し
        If Session("Param") Is Nothing Then
            '再ログイン時、強制検診履歴レコードを消去しているため処理できない

            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            ' DirectCast succeeds only if the session value really is a Param_Struct; any other
            ' type throws here, outside the Try below.
            pm = DirectCast(Session("Param"), ClsCommon.Param_Struct)
        End If
        ' Every later step reads these fields rather than pm, so this copy must finish before
        ' Sql_Select_Set is called.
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

        ' Concatenates year, year-month, two-digit prefecture, three-digit insurer and two-digit
        ' division; e.g. NENDO 2020-04-01, month 2020-06-01, prefecture 13, insurer 5, div 1 gives
        ' "2020" "202006" "13" "005" "01" = "20202020061300501".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        ' MapPath of the application path plus "/" gives the app's root folder on disk, ending in
        ' a separator, so the file name can be appended directly.
        mspath = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath & "/")


        db_handle = New OdbcDbIf
        ds_ReportDataSource = New DataSet("DataSet1")

        rpds = New ReportDataSource
        ' The SQL is built before the Try, so an exception while building it is not caught by the
        ' handlers below and no connection has been opened yet.
        sSelect = Sql_Select_Set()

        Try
            ' Once connected, the Finally block disconnects whether rendering succeeds, fails, or
            ' ends the response.
            Call db_handle.Connect("kokuho")
            'DataSet
            ds_ReportDataSource = db_handle.ExecuteSql3(sSelect, -1)

            '印刷フォームの生成

            Me.ReportViewer1.Reset()
            ' Reset clears any report definition and data sources left on the viewer, so the path
            ' and the single data source set next are the only ones in use.
            Me.ReportViewer1.LocalReport.ReportPath = mspath & "KB_1印刷.rdlc"




            ' This name must equal the dataset name the RDLC file expects, or rendering fails for
            ' lack of data.
            rpds.Name = "DataSet1"
            ' Only the first table of the result is bound; the query produces exactly one result
            ' set.
            rpds.Value = ds_ReportDataSource.Tables(0)
            Me.ReportViewer1.LocalReport.DataSources.Add(rpds)

            Dim mimeType As String = Nothing
            Dim encoding As String = Nothing
            Dim fileNameExtension As String = Nothing
            Dim streams As String() = Nothing
            Dim warnings As Warning() = Nothing
            ' Renders server-side to PDF with default device settings; the ByRef variables above
            ' receive the MIME type, encoding, extension, stream ids and warnings from the
            ' renderer.
            Dim b As Byte() = Me.ReportViewer1.LocalReport.Render("PDF", Nothing, mimeType, encoding, fileNameExtension, streams, warnings)

            ' The bytes are sent raw with a PDF content type, so the browser receives a PDF
            ' document instead of the page markup.
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(b)
            ' Response.End raises ThreadAbortException in ASP.NET; the empty handler below catches
            ' it so it is not reported as an error, and Finally still runs.
            Response.End()

            ds_ReportDataSource.Dispose()


            rpds = Nothing

        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            ' Writes an alert script into the response, so a failure shows as a browser message
            ' instead of an error page.
            JMsgBox("Page_Load", ex.Message)
        Finally
            ' Runs on success, failure and the thread abort from Response.End alike.
            db_handle.Disconnect()
        End Try
    End Sub

    ''' <summary>
    ''' select文設定
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Sql_Select_Set() As String
        ' The function name is the accumulator: each line appends to it, and its final value is
        ' what Page_Load executes.
        Sql_Select_Set = ""

        Sql_Select_Set = "select "

        ' Every column gets a table-prefixed alias (tb1_, tb2_, tb3_) so fields sharing a name
        ' across the joined tables stay distinct in the report dataset.
        Sql_Select_Set += " tb1.TUKI as tb1_TUKI"                     'tb1_TUKI
        Sql_Select_Set += ",tb1.SEL as tb1_SEL"                       'tb1_SEL
        Sql_Select_Set += ",tb1.CDATE as tb1_CDATE"                   'tb1_CDATE
        Sql_Select_Set += ",tb1.TCD as tb1_TCD"                       'tb1_TCD
        Sql_Select_Set += ",tb1.HCD as tb1_HCD"                       'tb1_HCD
        Sql_Select_Set += ",tb1.NENDO as tb1_NENDO"                   'tb1_NENDO
        Sql_Select_Set += ",tb1.DIV as tb1_DIV"                       'tb1_DIV
        ' tb1 value columns come in groups of six per tens step: 101 to 106, 111 to 116, and so on
        ' up to 191 to 196.
        Sql_Select_Set += ",tb1.KB_101 as tb1_KB_101"                 'tb1_KB_101
        Sql_Select_Set += ",tb1.KB_102 as tb1_KB_102"                 'tb1_KB_102
        Sql_Select_Set += ",tb1.KB_103 as tb1_KB_103"                 'tb1_KB_103
        Sql_Select_Set += ",tb1.KB_104 as tb1_KB_104"                 'tb1_KB_104
        Sql_Select_Set += ",tb1.KB_105 as tb1_KB_105"                 'tb1_KB_105
        Sql_Select_Set += ",tb1.KB_106 as tb1_KB_106"                 'tb1_KB_106
        Sql_Select_Set += ",tb1.KB_111 as tb1_KB_111"                 'tb1_KB_111
        Sql_Select_Set += ",tb1.KB_112 as tb1_KB_112"                 'tb1_KB_112
        Sql_Select_Set += ",tb1.KB_113 as tb1_KB_113"                 'tb1_KB_113
        Sql_Select_Set += ",tb1.KB_114 as tb1_KB_114"                 'tb1_KB_114
        Sql_Select_Set += ",tb1.KB_115 as tb1_KB_115"                 'tb1_KB_115
        Sql_Select_Set += ",tb1.KB_116 as tb1_KB_116"                 'tb1_KB_116
        Sql_Select_Set += ",tb1.KB_121 as tb1_KB_121"                 'tb1_KB_121
        Sql_Select_Set += ",tb1.KB_122 as tb1_KB_122"                 'tb1_KB_122
        Sql_Select_Set += ",tb1.KB_123 as tb1_KB_123"                 'tb1_KB_123
        Sql_Select_Set += ",tb1.KB_124 as tb1_KB_124"                 'tb1_KB_124
        Sql_Select_Set += ",tb1.KB_125 as tb1_KB_125"                 'tb1_KB_125
        Sql_Select_Set += ",tb1.KB_126 as tb1_KB_126"                 'tb1_KB_126
        Sql_Select_Set += ",tb1.KB_131 as tb1_KB_131"                 'tb1_KB_131
        Sql_Select_Set += ",tb1.KB_132 as tb1_KB_132"                 'tb1_KB_132
        Sql_Select_Set += ",tb1.KB_133 as tb1_KB_133"                 'tb1_KB_133
        Sql_Select_Set += ",tb1.KB_134 as tb1_KB_134"                 'tb1_KB_134
        Sql_Select_Set += ",tb1.KB_135 as tb1_KB_135"                 'tb1_KB_135
        Sql_Select_Set += ",tb1.KB_136 as tb1_KB_136"                 'tb1_KB_136
        Sql_Select_Set += ",tb1.KB_141 as tb1_KB_141"                 'tb1_KB_141
        Sql_Select_Set += ",tb1.KB_142 as tb1_KB_142"                 'tb1_KB_142
        Sql_Select_Set += ",tb1.KB_143 as tb1_KB_143"                 'tb1_KB_143
        Sql_Select_Set += ",tb1.KB_144 as tb1_KB_144"                 'tb1_KB_144
        Sql_Select_Set += ",tb1.KB_145 as tb1_KB_145"                 'tb1_KB_145
        Sql_Select_Set += ",tb1.KB_146 as tb1_KB_146"                 'tb1_KB_146
        Sql_Select_Set += ",tb1.KB_151 as tb1_KB_151"                 'tb1_KB_151
        Sql_Select_Set += ",tb1.KB_152 as tb1_KB_152"                 'tb1_KB_152
        Sql_Select_Set += ",tb1.KB_153 as tb1_KB_153"                 'tb1_KB_153
        Sql_Select_Set += ",tb1.KB_154 as tb1_KB_154"                 'tb1_KB_154
        Sql_Select_Set += ",tb1.KB_155 as tb1_KB_155"                 'tb1_KB_155
        Sql_Select_Set += ",tb1.KB_156 as tb1_KB_156"                 'tb1_KB_156
        Sql_Select_Set += ",tb1.KB_161 as tb1_KB_161"                 'tb1_KB_161
        Sql_Select_Set += ",tb1.KB_162 as tb1_KB_162"                 'tb1_KB_162
        Sql_Select_Set += ",tb1.KB_163 as tb1_KB_163"                 'tb1_KB_163
        Sql_Select_Set += ",tb1.KB_164 as tb1_KB_164"                 'tb1_KB_164
        Sql_Select_Set += ",tb1.KB_165 as tb1_KB_165"                 'tb1_KB_165
        Sql_Select_Set += ",tb1.KB_166 as tb1_KB_166"                 'tb1_KB_166
        Sql_Select_Set += ",tb1.KB_171 as tb1_KB_171"                 'tb1_KB_171
        Sql_Select_Set += ",tb1.KB_172 as tb1_KB_172"                 'tb1_KB_172
        Sql_Select_Set += ",tb1.KB_173 as tb1_KB_173"                 'tb1_KB_173
        Sql_Select_Set += ",tb1.KB_174 as tb1_KB_174"                 'tb1_KB_174
        Sql_Select_Set += ",tb1.KB_175 as tb1_KB_175"                 'tb1_KB_175
        Sql_Select_Set += ",tb1.KB_176 as tb1_KB_176"                 'tb1_KB_176
        Sql_Select_Set += ",tb1.KB_181 as tb1_KB_181"                 'tb1_KB_181
        Sql_Select_Set += ",tb1.KB_182 as tb1_KB_182"                 'tb1_KB_182
        Sql_Select_Set += ",tb1.KB_183 as tb1_KB_183"                 'tb1_KB_183
        Sql_Select_Set += ",tb1.KB_184 as tb1_KB_184"                 'tb1_KB_184
        Sql_Select_Set += ",tb1.KB_185 as tb1_KB_185"                 'tb1_KB_185
        Sql_Select_Set += ",tb1.KB_186 as tb1_KB_186"                 'tb1_KB_186
        Sql_Select_Set += ",tb1.KB_191 as tb1_KB_191"                 'tb1_KB_191
        Sql_Select_Set += ",tb1.KB_192 as tb1_KB_192"                 'tb1_KB_192
        Sql_Select_Set += ",tb1.KB_193 as tb1_KB_193"                 'tb1_KB_193
        Sql_Select_Set += ",tb1.KB_194 as tb1_KB_194"                 'tb1_KB_194
        Sql_Select_Set += ",tb1.KB_195 as tb1_KB_195"                 'tb1_KB_195
        Sql_Select_Set += ",tb1.KB_196 as tb1_KB_196"                 'tb1_KB_196

        ' tb2 supplies the 201 to 236 columns, again six per tens step.
        Sql_Select_Set += ",tb2.KB_201 as tb2_KB_201"                 'tb2_KB_201
        Sql_Select_Set += ",tb2.KB_202 as tb2_KB_202"                 'tb2_KB_202
        Sql_Select_Set += ",tb2.KB_203 as tb2_KB_203"                 'tb2_KB_203
        Sql_Select_Set += ",tb2.KB_204 as tb2_KB_204"                 'tb2_KB_204
        Sql_Select_Set += ",tb2.KB_205 as tb2_KB_205"                 'tb2_KB_205
        Sql_Select_Set += ",tb2.KB_206 as tb2_KB_206"                 'tb2_KB_206
        Sql_Select_Set += ",tb2.KB_211 as tb2_KB_211"                 'tb2_KB_211
        Sql_Select_Set += ",tb2.KB_212 as tb2_KB_212"                 'tb2_KB_212
        Sql_Select_Set += ",tb2.KB_213 as tb2_KB_213"                 'tb2_KB_213
        Sql_Select_Set += ",tb2.KB_214 as tb2_KB_214"                 'tb2_KB_214
        Sql_Select_Set += ",tb2.KB_215 as tb2_KB_215"                 'tb2_KB_215
        Sql_Select_Set += ",tb2.KB_216 as tb2_KB_216"                 'tb2_KB_216

        Sql_Select_Set += ",tb2.KB_221 as tb2_KB_221"                 'tb2_KB_221
        Sql_Select_Set += ",tb2.KB_222 as tb2_KB_222"                 'tb2_KB_222
        Sql_Select_Set += ",tb2.KB_223 as tb2_KB_223"                 'tb2_KB_223
        Sql_Select_Set += ",tb2.KB_224 as tb2_KB_224"                 'tb2_KB_224
        Sql_Select_Set += ",tb2.KB_225 as tb2_KB_225"                 'tb2_KB_225
        Sql_Select_Set += ",tb2.KB_226 as tb2_KB_226"                 'tb2_KB_226

        Sql_Select_Set += ",tb2.KB_231 as tb2_KB_231"                 'tb2_KB_231
        Sql_Select_Set += ",tb2.KB_232 as tb2_KB_232"                 'tb2_KB_232
        Sql_Select_Set += ",tb2.KB_233 as tb2_KB_233"                 'tb2_KB_233
        Sql_Select_Set += ",tb2.KB_234 as tb2_KB_234"                 'tb2_KB_234
        Sql_Select_Set += ",tb2.KB_235 as tb2_KB_235"                 'tb2_KB_235
        Sql_Select_Set += ",tb2.KB_236 as tb2_KB_236"                 'tb2_KB_236

        ' tb3 columns from here are grouped in threes; the report expects exactly these aliases.
        Sql_Select_Set += ",tb3.KB_241 as tb3_KB_241"
        Sql_Select_Set += ",tb3.KB_242 as tb3_KB_242"
        Sql_Select_Set += ",tb3.KB_243 as tb3_KB_243"
        Sql_Select_Set += ",tb3.KB_244 as tb3_KB_244"
        Sql_Select_Set += ",tb3.KB_245 as tb3_KB_245"
        Sql_Select_Set += ",tb3.KB_246 as tb3_KB_246"

        Sql_Select_Set += ",tb3.KB_247 as tb3_KB_247"
        Sql_Select_Set += ",tb3.KB_248 as tb3_KB_248"
        Sql_Select_Set += ",tb3.KB_249 as tb3_KB_249"
        Sql_Select_Set += ",tb3.KB_251 as tb3_KB_251"
        Sql_Select_Set += ",tb3.KB_252 as tb3_KB_252"
        Sql_Select_Set += ",tb3.KB_253 as tb3_KB_253"

        Sql_Select_Set += ",tb3.KB_254 as tb3_KB_254"
        Sql_Select_Set += ",tb3.KB_255 as tb3_KB_255"
        Sql_Select_Set += ",tb3.KB_256 as tb3_KB_256"
        Sql_Select_Set += ",tb3.KB_257 as tb3_KB_257"
        Sql_Select_Set += ",tb3.KB_258 as tb3_KB_258"
        Sql_Select_Set += ",tb3.KB_259 as tb3_KB_259"

        Sql_Select_Set += ",tb3.KB_261 as tb3_KB_261"
        Sql_Select_Set += ",tb3.KB_262 as tb3_KB_262"
        Sql_Select_Set += ",tb3.KB_263 as tb3_KB_263"
        Sql_Select_Set += ",tb3.KB_264 as tb3_KB_264"
        Sql_Select_Set += ",tb3.KB_265 as tb3_KB_265"
        Sql_Select_Set += ",tb3.KB_266 as tb3_KB_266"

        Sql_Select_Set += ",tb3.KB_267 as tb3_KB_267"
        Sql_Select_Set += ",tb3.KB_268 as tb3_KB_268"
        Sql_Select_Set += ",tb3.KB_269 as tb3_KB_269"

        Sql_Select_Set += ",tb3.KB_271 as tb3_KB_271"
        Sql_Select_Set += ",tb3.KB_272 as tb3_KB_272"
        Sql_Select_Set += ",tb3.KB_273 as tb3_KB_273"

        Sql_Select_Set += ",tb3.KB_274 as tb3_KB_274"
        Sql_Select_Set += ",tb3.KB_275 as tb3_KB_275"
        Sql_Select_Set += ",tb3.KB_276 as tb3_KB_276"

        Sql_Select_Set += ",tb3.KB_277 as tb3_KB_277"
        Sql_Select_Set += ",tb3.KB_278 as tb3_KB_278"
        Sql_Select_Set += ",tb3.KB_279 as tb3_KB_279"

        Sql_Select_Set += ",tb3.KB_281 as tb3_KB_281"
        Sql_Select_Set += ",tb3.KB_282 as tb3_KB_282"
        Sql_Select_Set += ",tb3.KB_283 as tb3_KB_283"

        Sql_Select_Set += ",tb3.KB_284 as tb3_KB_284"
        Sql_Select_Set += ",tb3.KB_285 as tb3_KB_285"
        Sql_Select_Set += ",tb3.KB_286 as tb3_KB_286"

        Sql_Select_Set += ",tb3.KB_287 as tb3_KB_287"
        Sql_Select_Set += ",tb3.KB_288 as tb3_KB_288"
        Sql_Select_Set += ",tb3.KB_289 as tb3_KB_289"

        Sql_Select_Set += ",tb3.KB_291 as tb3_KB_291"
        Sql_Select_Set += ",tb3.KB_292 as tb3_KB_292"
        Sql_Select_Set += ",tb3.KB_293 as tb3_KB_293"


        Sql_Select_Set += ",tb3.KB_294 as tb3_KB_294"
        Sql_Select_Set += ",tb3.KB_295 as tb3_KB_295"
        Sql_Select_Set += ",tb3.KB_296 as tb3_KB_296"

        Sql_Select_Set += ",tb3.KB_297 as tb3_KB_297"
        Sql_Select_Set += ",tb3.KB_298 as tb3_KB_298"
        Sql_Select_Set += ",tb3.KB_299 as tb3_KB_299"

        Sql_Select_Set += ",tb3.KB_301 as tb3_KB_301"
        Sql_Select_Set += ",tb3.KB_302 as tb3_KB_302"
        Sql_Select_Set += ",tb3.KB_303 as tb3_KB_303"

        Sql_Select_Set += ",tb3.KB_304 as tb3_KB_304"
        Sql_Select_Set += ",tb3.KB_305 as tb3_KB_305"
        Sql_Select_Set += ",tb3.KB_306 as tb3_KB_306"

        Sql_Select_Set += ",tb3.KB_307 as tb3_KB_307"
        Sql_Select_Set += ",tb3.KB_308 as tb3_KB_308"
        Sql_Select_Set += ",tb3.KB_309 as tb3_KB_309"

        Sql_Select_Set += ",tb3.KB_311 as tb3_KB_311"
        Sql_Select_Set += ",tb3.KB_312 as tb3_KB_312"
        Sql_Select_Set += ",tb3.KB_313 as tb3_KB_313"

        Sql_Select_Set += ",tb3.KB_314 as tb3_KB_314"
        Sql_Select_Set += ",tb3.KB_315 as tb3_KB_315"
        Sql_Select_Set += ",tb3.KB_316 as tb3_KB_316"

        Sql_Select_Set += ",tb3.KB_317 as tb3_KB_317"
        Sql_Select_Set += ",tb3.KB_318 as tb3_KB_318"
        Sql_Select_Set += ",tb3.KB_319 as tb3_KB_319"

        Sql_Select_Set += ",tb3.KB_324 as tb3_KB_324"
        Sql_Select_Set += ",tb3.KB_325 as tb3_KB_325"
        Sql_Select_Set += ",tb3.KB_326 as tb3_KB_326"

        Sql_Select_Set += ",tb3.KB_327 as tb3_KB_327"
        Sql_Select_Set += ",tb3.KB_328 as tb3_KB_328"
        Sql_Select_Set += ",tb3.KB_329 as tb3_KB_329"

        Sql_Select_Set += ",tb3.KB_334 as tb3_KB_334"
        Sql_Select_Set += ",tb3.KB_335 as tb3_KB_335"
        Sql_Select_Set += ",tb3.KB_336 as tb3_KB_336"

        Sql_Select_Set += ",tb3.KB_337 as tb3_KB_337"
        Sql_Select_Set += ",tb3.KB_338 as tb3_KB_338"
        Sql_Select_Set += ",tb3.KB_339 as tb3_KB_339"

        Sql_Select_Set += ",tb3.KB_344 as tb3_KB_344"
        Sql_Select_Set += ",tb3.KB_345 as tb3_KB_345"
        Sql_Select_Set += ",tb3.KB_346 as tb3_KB_346"

        Sql_Select_Set += ",tb3.KB_347 as tb3_KB_347"
        Sql_Select_Set += ",tb3.KB_348 as tb3_KB_348"
        Sql_Select_Set += ",tb3.KB_349 as tb3_KB_349"

        Sql_Select_Set += ",tb3.KB_354 as tb3_KB_354"
        Sql_Select_Set += ",tb3.KB_355 as tb3_KB_355"
        Sql_Select_Set += ",tb3.KB_356 as tb3_KB_356"

        Sql_Select_Set += ",tb3.KB_357 as tb3_KB_357"
        Sql_Select_Set += ",tb3.KB_358 as tb3_KB_358"
        Sql_Select_Set += ",tb3.KB_359 as tb3_KB_359"

        Sql_Select_Set += ",tb3.KB_364 as tb3_KB_364"
        Sql_Select_Set += ",tb3.KB_365 as tb3_KB_365"
        Sql_Select_Set += ",tb3.KB_366 as tb3_KB_366"

        Sql_Select_Set += ",tb3.KB_367 as tb3_KB_367"
        Sql_Select_Set += ",tb3.KB_368 as tb3_KB_368"
        Sql_Select_Set += ",tb3.KB_369 as tb3_KB_369"

        Sql_Select_Set += ",tb3.KB_374 as tb3_KB_374"
        Sql_Select_Set += ",tb3.KB_375 as tb3_KB_375"
        Sql_Select_Set += ",tb3.KB_376 as tb3_KB_376"

        Sql_Select_Set += ",tb3.KB_377 as tb3_KB_377"
        Sql_Select_Set += ",tb3.KB_378 as tb3_KB_378"
        Sql_Select_Set += ",tb3.KB_379 as tb3_KB_379"

        Sql_Select_Set += ",tb3.KB_384 as tb3_KB_384"
        Sql_Select_Set += ",tb3.KB_385 as tb3_KB_385"
        Sql_Select_Set += ",tb3.KB_386 as tb3_KB_386"

        Sql_Select_Set += ",tb3.KB_387 as tb3_KB_387"
        Sql_Select_Set += ",tb3.KB_388 as tb3_KB_388"
        Sql_Select_Set += ",tb3.KB_389 as tb3_KB_389"


        Sql_Select_Set += ",tb3.KB_394 as tb3_KB_394"
        Sql_Select_Set += ",tb3.KB_395 as tb3_KB_395"
        Sql_Select_Set += ",tb3.KB_396 as tb3_KB_396"

        Sql_Select_Set += ",tb3.KB_397 as tb3_KB_397"
        Sql_Select_Set += ",tb3.KB_398 as tb3_KB_398"
        Sql_Select_Set += ",tb3.KB_399 as tb3_KB_399"

        Sql_Select_Set += ",tb3.KB_404 as tb3_KB_404"
        Sql_Select_Set += ",tb3.KB_405 as tb3_KB_405"
        Sql_Select_Set += ",tb3.KB_406 as tb3_KB_406"

        Sql_Select_Set += ",tb3.KB_407 as tb3_KB_407"
        Sql_Select_Set += ",tb3.KB_408 as tb3_KB_408"
        Sql_Select_Set += ",tb3.KB_409 as tb3_KB_409"

        Sql_Select_Set += ",tb3.KB_414 as tb3_KB_414"
        Sql_Select_Set += ",tb3.KB_415 as tb3_KB_415"
        Sql_Select_Set += ",tb3.KB_416 as tb3_KB_416"

        Sql_Select_Set += ",tb3.KB_417 as tb3_KB_417"
        Sql_Select_Set += ",tb3.KB_418 as tb3_KB_418"
        Sql_Select_Set += ",tb3.KB_419 as tb3_KB_419"

        Sql_Select_Set += ",tb3.KB_424 as tb3_KB_424"
        Sql_Select_Set += ",tb3.KB_425 as tb3_KB_425"
        Sql_Select_Set += ",tb3.KB_426 as tb3_KB_426"

        Sql_Select_Set += ",tb3.KB_427 as tb3_KB_427"
        Sql_Select_Set += ",tb3.KB_428 as tb3_KB_428"
        Sql_Select_Set += ",tb3.KB_429 as tb3_KB_429"

        Sql_Select_Set += ",tb3.KB_434 as tb3_KB_434"
        Sql_Select_Set += ",tb3.KB_435 as tb3_KB_435"
        Sql_Select_Set += ",tb3.KB_436 as tb3_KB_436"

        Sql_Select_Set += ",tb3.KB_437 as tb3_KB_437"
        Sql_Select_Set += ",tb3.KB_438 as tb3_KB_438"
        Sql_Select_Set += ",tb3.KB_439 as tb3_KB_439"

        ' These three are selected in the order 901, 903, 902; the report binds by alias, so the
        ' column order does not matter.
        Sql_Select_Set += ",tb3.KB_901 as tb3_KB_901"
        Sql_Select_Set += ",tb3.KB_903 as tb3_KB_903"
        Sql_Select_Set += ",tb3.KB_902 as tb3_KB_902"

        '和暦計算
        Sql_Select_Set &= ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        '和暦計算
        Sql_Select_Set &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        '和暦計算
        Sql_Select_Set &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        '和暦計算
        Sql_Select_Set &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        '和暦計算
        Sql_Select_Set &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        '和暦計算
        Sql_Select_Set &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"


        '和暦計算
        Sql_Select_Set &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        '和暦計算
        Sql_Select_Set &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        '和暦計算
        Sql_Select_Set &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        '和暦計算
        Sql_Select_Set &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        '和暦計算
        Sql_Select_Set &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"

        'hc_namem
        Sql_Select_Set += ", hm1.TNM as hm1_TNM"
        ' hm1 and tm1 come from left joins, so these names are NULL when no master row matches.
        Sql_Select_Set += ", hm1.HNM as hm1_HNM"
        Sql_Select_Set += ", tm1.TNM as tm1_TNM"

        ' Shows oldhcd when it is positive, otherwise hcd, zero-padded to three digits by to_char
        ' with FM000; e.g. oldhcd 0 and hcd 7 give "007", and oldhcd 12 gives "012".
        Sql_Select_Set += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"


        '元号マスタ
        Sql_Select_Set &= ", gm1.GENGO as gm1_GENGO"
        ' gm1, gm2 and gm3 are the era rows whose date range contains the fiscal year date, the
        ' target month and stuki respectively; each is NULL when no row covers that date.
        Sql_Select_Set &= ", gm1.SDATE as gm1_SDATE"

        Sql_Select_Set &= ", gm2.GENGO as gm2_GENGO"
        Sql_Select_Set &= ", gm2.SDATE as gm2_SDATE"

        Sql_Select_Set += ", gm3.GENGO as gm3_GENGO"
        Sql_Select_Set += ", gm3.SDATE as gm3_SDATE"

        ' VB converts the string to a Date for the comparison; a month before 2002-06-01 goes back
        ' two months, any later one three. E.g. 2002-05-01 gives 2002-03-01 and 2002-07-01 gives
        ' 2002-04-01. The result is embedded as text using the default Date-to-String conversion.
        Sql_Select_Set += ",'" & If(gﾈﾝｹﾞﾂ < "2002/06/01", DateAdd("m", -2, gﾈﾝｹﾞﾂ), DateAdd("m", -3, gﾈﾝｹﾞﾂ)) & "' as 計算"
        ' And binds tighter than Or, so insurer numbers 1 to 299, 0 or 999 go back three months
        ' and all others two. E.g. with month 2021-06-01, insurer 150 gives 2021-03-01 and insurer
        ' 300 gives 2021-04-01.
        Dim stuki As Date = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' Emitted as a quoted literal so the report receives stuki as a column; the same date also
        ' selects the gm3 era row below.
        Sql_Select_Set += ",'" & stuki & "' as stuki"

        ' tb1 is the driving table; every filter in the WHERE clause applies to it.
        Sql_Select_Set += " from KB_01 as tb1"

        ' Inner joins on all five keys: a tb1 row with no matching KB_02 row is dropped from the
        ' report rather than printed with blanks.
        Sql_Select_Set += " inner join KB_02 as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TUKI =  tb2.TUKI and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.帳票区分 =  tb2.帳票区分"

        ' The same five-key inner join applies to KB_03, so all three tables must hold a row for
        ' the same key.
        Sql_Select_Set += " inner join KB_03 as tb3 on tb1.NENDO =  tb3.NENDO and tb1.TUKI =  tb3.TUKI and tb1.TCD =  tb3.TCD and tb1.HCD =  tb3.HCD and tb1.帳票区分 =  tb3.帳票区分"

        ' Left joins keep the tb1 row even when the insurer or prefecture master has no matching
        ' entry.
        Sql_Select_Set += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"

        Sql_Select_Set += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        '元号取得
        Sql_Select_Set += " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        ' The era joins have no condition tying them to tb1, and dates are compared as yyyyMMdd
        ' text. If more than one era row covers a date, each report row is repeated once per
        ' match.
        Sql_Select_Set += " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        ' stuki is computed before this line, so the gm3 era lookup uses the same date the stuki
        ' column shows.
        Sql_Select_Set += " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"


        ' Prefecture and insurer are embedded as bare numbers; NENDO and TUKI are embedded as
        ' quoted Date text. 帳票区分 is fixed at 1, and because the joins also match on 帳票区分, tb2 and
        ' tb3 rows are limited to 1 as well.
        Sql_Select_Set += "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "" _
                               & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "" _
                               & "   and   tb1.NENDO =  '" & gﾈﾝﾄﾞ & "' " _
                               & " and   tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'" _
                               & " and   tb1.帳票区分 = 1"

        ' The WHERE clause pins tb1.HCD to a single value, so every returned row has the same hcd.
        Sql_Select_Set += " ORDER BY tb1.hcd "

        ' The statement is passed to ExecuteSql3 with its trailing semicolon.
        Sql_Select_Set += ";"



    End Function

    ''' <summary>
    ''' JavaScriptのAlertを表示
    ''' </summary>
    ''' <param name="pMsg1">見出し</param>
    ''' <param name="pMsg2">表示する文字列</param>
    ''' <remarks></remarks>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        '見出用
        Dim buf As String
        'JavaScript出力
        buf = "<script language=javascript>"
        ' JavaScriptStringEncode escapes quotes and line breaks in both texts so they stay inside
        ' the single-quoted literal; the literal \n makes the alert show the heading and the
        ' message on separate lines.
        buf += "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        buf += "</script>"
        ' The script is written wherever the response output currently stands, so it runs when the
        ' browser parses the page.
        Response.Write(buf)
    End Sub
    End Class
End Namespace
