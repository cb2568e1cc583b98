' Produces a PDF report and sends it to the browser on the first page load. The load handler
' copies the search conditions from the "Param" object in Session into the page fields.
' Sql_Select_Set turns those fields into one SELECT that joins KB_01, KB_02 and KB_03 with the
' master tables. The result is bound to the ReportViewer's local report "KB_2印刷.rdlc" and rendered
' as PDF bytes. Those bytes replace the normal page output. Sql_Select_Set reads the fields, so
' the fields must be set before the query is built.
Imports Microsoft.Reporting.WebForms
Imports System.Data.Odbc
Imports System.Threading
Namespace KLTAN13
Partial Public Class KB_2印刷
    Inherits System.Web.UI.Page

    Dim guserid As String
    ''' <summary>
    ''' Emitted as a bare number in the WHERE clause and as two digits in gchkkey.
    ''' </summary>
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer   '都道府県番号
    ''' <summary>
    ''' Chooses the month offset used for stuki, and is formatted as three digits in gchkkey.
    ''' </summary>
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer     '保険者番号
    ''' <summary>
    ''' Drives the tb1.TUKI filter, the gm2 era lookup and the 計算 column.
    ''' </summary>
    Dim gﾈﾝｹﾞﾂ As Date          '処理年月
    ''' <summary>
    ''' Its year is the base for the Wareki columns, and it is the tb1.NENDO filter and the gm1 era
    ''' lookup.
    ''' </summary>
    Dim gﾈﾝﾄﾞ As Date             '年度
    Dim gdiv As Integer
    Dim gmenu As String
    Dim gikbn1 As Integer
    Dim gikbn2 As Integer
    Dim gikbn3 As Integer
    Dim gskbn1 As String            '4/15追加
    Dim gskbn2 As String
    Dim gskbn3 As String
    Dim gchkkey As String
    ''' <summary>
    ''' Declared with bound 8, so it holds nine elements (0 to 8).
    ''' </summary>
    Dim gupdchk(8) As String 'チェック済

    ''' <summary>
    ''' Supplies the GetWareki and GetWarekiR conversions used in the SQL text.
    ''' </summary>
    Dim cm As New ClsCommon
    ''' <summary>
    ''' Replaced by the session object in Page_Load, so this initial value is only a placeholder
    ''' until then.
    ''' </summary>
    Dim pm As New ClsCommon.Param_Struct
    ''' <summary>
    ''' There is no postback branch, so every request renders the report again and returns it as a
    ''' PDF.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Without the session parameters no query can be built, so the user is sent to the login
        ' page with mode=timeout; Response.Redirect ends the response, so the lines below do not
        ' run in that case.
        If Session("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = Session("Param")
        End If

        '引数のセット
        guserid = pm.guserid
        ' Each condition is copied into its own field because Sql_Select_Set reads the fields, not
        ' pm.
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ
        gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ
        gdiv = pm.gdiv
        gmenu = pm.gmenu

        gikbn1 = pm.gikbn1
        gikbn2 = pm.gikbn2
        gikbn3 = pm.gikbn3

        gskbn1 = pm.gskbn1   '4/15変更
        gskbn2 = pm.gskbn2
        gskbn3 = pm.gskbn3
        ' Builds a fixed-width key from the year, the month, the prefecture (2 digits), the
        ' insurer (3 digits) and gdiv (2 digits); for example NENDO 2020/04/01, TUKI 2020/06/01,
        ' TCD 13, HCD 5 and div 1 give "20202020061300501".
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")
        ' The application's physical root folder; the .rdlc file is expected directly under it.
        Dim serverPath As String = System.Web.HttpContext.Current.Server.MapPath(Request.ApplicationPath & "/")

        '最初のアクセス時
        Dim cn As OdbcDbIf = New OdbcDbIf      'DBインターフェースの生成　
        ' The name "DataSet1" matches the data source name set below.
        Dim ds As New System.Data.DataSet("DataSet1")
        Dim MyDataSource As New Microsoft.Reporting.WebForms.ReportDataSource()


        'SQL文の設定

        Dim MySQL As String = Sql_Select_Set()
        ' The connection is opened inside Try so that the Finally block always disconnects it,
        ' even when the query or the rendering fails.
        Try


            cn.Connect("kokuho")
            ' Only the first table of the returned DataSet is handed to the report.
            ds = cn.ExecuteSql3(MySQL, -1)


            ' Reset clears any previously loaded report definition and data sources before the
            ' path and data are set.
            ReportViewer1.Reset()
            ReportViewer1.LocalReport.ReportPath = serverPath & "KB_2印刷.rdlc"


            ' LocalReport matches data sources by name, so this must equal the dataset name
            ' defined inside KB_2印刷.rdlc.
            MyDataSource.Name = "DataSet1"
            MyDataSource.Value = ds.Tables(0)
            ReportViewer1.LocalReport.DataSources.Add(MyDataSource)

            ' Renders the whole report to PDF in memory with default device info; the output
            ' arguments are not kept.
            Dim bytes As Byte() = ReportViewer1.LocalReport.Render("PDF", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Response.ContentType = "Application/pdf"
            Response.BinaryWrite(bytes)
            ' Response.End stops the request by raising ThreadAbortException, so nothing else is
            ' appended to the PDF; the cleanup lines after it are skipped on success.
            Response.End()

            ds.Dispose()

            MyDataSource = Nothing
        Catch ex As ThreadAbortException '---↓2017/10/20

        Catch ex As Exception
            ' Any other error from connecting, querying or rendering is shown as a browser alert
            ' titled with the method name.
            JMsgBox("Page_Load", ex.Message)
        Finally
            '切断
            cn.Disconnect()
        End Try

    End Sub


    'SQL作成★★★（KB_1と同一）
    Private Function Sql_Select_Set() As String
        ' Builds the statement by concatenation, with the filter values written straight into the
        ' text, so it takes no parameters.
        Dim MySQL As String = ""

        ' Columns are aliased with a table prefix (tb1_, tb2_, tb3_) so that the report fields can
        ' tell apart same-named columns from different tables.
        MySQL = "select "
        MySQL &= " tb1.TUKI as tb1_TUKI"
        MySQL &= ",tb1.TCD as tb1_TCD"
        MySQL &= ",tb1.HCD as tb1_HCD"
        MySQL &= ",tb1.NENDO as tb1_NENDO"
        MySQL &= ",tb1.DIV as tb1_DIV"
        MySQL &= ",tb1.KB_101 as tb1_KB_101"
        MySQL &= ",tb1.KB_102 as tb1_KB_102"
        MySQL &= ",tb1.KB_103 as tb1_KB_103"
        MySQL &= ",tb1.KB_104 as tb1_KB_104"
        MySQL &= ",tb1.KB_105 as tb1_KB_105"
        MySQL &= ",tb1.KB_106 as tb1_KB_106"
        MySQL &= ",tb1.KB_111 as tb1_KB_111"
        MySQL &= ",tb1.KB_112 as tb1_KB_112"
        MySQL &= ",tb1.KB_113 as tb1_KB_113"
        MySQL &= ",tb1.KB_114 as tb1_KB_114"
        MySQL &= ",tb1.KB_115 as tb1_KB_115"
        MySQL &= ",tb1.KB_116 as tb1_KB_116"
        MySQL &= ",tb1.KB_121 as tb1_KB_121"
        MySQL &= ",tb1.KB_122 as tb1_KB_122"
        MySQL &= ",tb1.KB_123 as tb1_KB_123"
        MySQL &= ",tb1.KB_124 as tb1_KB_124"
        MySQL &= ",tb1.KB_125 as tb1_KB_125"
        MySQL &= ",tb1.KB_126 as tb1_KB_126"
        MySQL &= ",tb1.KB_131 as tb1_KB_131"
        MySQL &= ",tb1.KB_132 as tb1_KB_132"
        MySQL &= ",tb1.KB_133 as tb1_KB_133"
        MySQL &= ",tb1.KB_134 as tb1_KB_134"
        MySQL &= ",tb1.KB_135 as tb1_KB_135"
        MySQL &= ",tb1.KB_136 as tb1_KB_136"
        MySQL &= ",tb1.KB_141 as tb1_KB_141"
        MySQL &= ",tb1.KB_142 as tb1_KB_142"
        MySQL &= ",tb1.KB_143 as tb1_KB_143"
        MySQL &= ",tb1.KB_144 as tb1_KB_144"
        MySQL &= ",tb1.KB_145 as tb1_KB_145"
        MySQL &= ",tb1.KB_146 as tb1_KB_146"
        MySQL &= ",tb1.KB_151 as tb1_KB_151"
        MySQL &= ",tb1.KB_152 as tb1_KB_152"
        MySQL &= ",tb1.KB_153 as tb1_KB_153"
        MySQL &= ",tb1.KB_154 as tb1_KB_154"
        MySQL &= ",tb1.KB_155 as tb1_KB_155"
        MySQL &= ",tb1.KB_156 as tb1_KB_156"
        MySQL &= ",tb1.KB_161 as tb1_KB_161"
        MySQL &= ",tb1.KB_162 as tb1_KB_162"
        MySQL &= ",tb1.KB_163 as tb1_KB_163"
        MySQL &= ",tb1.KB_164 as tb1_KB_164"
        MySQL &= ",tb1.KB_165 as tb1_KB_165"
        MySQL &= ",tb1.KB_166 as tb1_KB_166"
        MySQL &= ",tb1.KB_171 as tb1_KB_171"
        MySQL &= ",tb1.KB_172 as tb1_KB_172"
        MySQL &= ",tb1.KB_173 as tb1_KB_173"
        MySQL &= ",tb1.KB_174 as tb1_KB_174"
        MySQL &= ",tb1.KB_175 as tb1_KB_175"
        MySQL &= ",tb1.KB_176 as tb1_KB_176"
        MySQL &= ",tb1.KB_181 as tb1_KB_181"
        MySQL &= ",tb1.KB_182 as tb1_KB_182"
        MySQL &= ",tb1.KB_183 as tb1_KB_183"
        MySQL &= ",tb1.KB_184 as tb1_KB_184"
        MySQL &= ",tb1.KB_185 as tb1_KB_185"
        MySQL &= ",tb1.KB_186 as tb1_KB_186"
        MySQL &= ",tb1.KB_191 as tb1_KB_191"
        MySQL &= ",tb1.KB_192 as tb1_KB_192"
        MySQL &= ",tb1.KB_193 as tb1_KB_193"
        MySQL &= ",tb1.KB_194 as tb1_KB_194"
        MySQL &= ",tb1.KB_195 as tb1_KB_195"
        MySQL &= ",tb1.KB_196 as tb1_KB_196"
        MySQL &= ",tb2.KB_201 as tb2_KB_201"
        MySQL &= ",tb2.KB_202 as tb2_KB_202"
        MySQL &= ",tb2.KB_203 as tb2_KB_203"
        MySQL &= ",tb2.KB_204 as tb2_KB_204"
        MySQL &= ",tb2.KB_205 as tb2_KB_205"
        MySQL &= ",tb2.KB_206 as tb2_KB_206"
        MySQL &= ",tb2.KB_211 as tb2_KB_211"
        MySQL &= ",tb2.KB_212 as tb2_KB_212"
        MySQL &= ",tb2.KB_213 as tb2_KB_213"
        MySQL &= ",tb2.KB_214 as tb2_KB_214"
        MySQL &= ",tb2.KB_215 as tb2_KB_215"
        MySQL &= ",tb2.KB_216 as tb2_KB_216"
        MySQL &= ",tb2.KB_221 as tb2_KB_221"
        MySQL &= ",tb2.KB_222 as tb2_KB_222"
        MySQL &= ",tb2.KB_223 as tb2_KB_223"
        MySQL &= ",tb2.KB_224 as tb2_KB_224"
        MySQL &= ",tb2.KB_225 as tb2_KB_225"
        MySQL &= ",tb2.KB_226 as tb2_KB_226"
        MySQL &= ",tb2.KB_231 as tb2_KB_231"
        MySQL &= ",tb2.KB_232 as tb2_KB_232"
        MySQL &= ",tb2.KB_233 as tb2_KB_233"
        MySQL &= ",tb2.KB_234 as tb2_KB_234"
        MySQL &= ",tb2.KB_235 as tb2_KB_235"
        MySQL &= ",tb2.KB_236 as tb2_KB_236"
        MySQL &= ",tb3.KB_241 as tb3_KB_241"
        MySQL &= ",tb3.KB_242 as tb3_KB_242"
        MySQL &= ",tb3.KB_243 as tb3_KB_243"
        MySQL &= ",tb3.KB_244 as tb3_KB_244"
        MySQL &= ",tb3.KB_245 as tb3_KB_245"
        MySQL &= ",tb3.KB_246 as tb3_KB_246"
        MySQL &= ",tb3.KB_247 as tb3_KB_247"
        MySQL &= ",tb3.KB_248 as tb3_KB_248"
        MySQL &= ",tb3.KB_249 as tb3_KB_249"
        MySQL &= ",tb3.KB_251 as tb3_KB_251"
        MySQL &= ",tb3.KB_252 as tb3_KB_252"
        MySQL &= ",tb3.KB_253 as tb3_KB_253"
        MySQL &= ",tb3.KB_254 as tb3_KB_254"
        MySQL &= ",tb3.KB_255 as tb3_KB_255"
        MySQL &= ",tb3.KB_256 as tb3_KB_256"
        MySQL &= ",tb3.KB_257 as tb3_KB_257"
        MySQL &= ",tb3.KB_258 as tb3_KB_258"
        MySQL &= ",tb3.KB_259 as tb3_KB_259"
        MySQL &= ",tb3.KB_261 as tb3_KB_261"
        MySQL &= ",tb3.KB_262 as tb3_KB_262"
        MySQL &= ",tb3.KB_263 as tb3_KB_263"
        MySQL &= ",tb3.KB_264 as tb3_KB_264"
        MySQL &= ",tb3.KB_265 as tb3_KB_265"
        MySQL &= ",tb3.KB_266 as tb3_KB_266"
        MySQL &= ",tb3.KB_267 as tb3_KB_267"
        MySQL &= ",tb3.KB_268 as tb3_KB_268"
        MySQL &= ",tb3.KB_269 as tb3_KB_269"
        MySQL &= ",tb3.KB_271 as tb3_KB_271"
        MySQL &= ",tb3.KB_272 as tb3_KB_272"
        MySQL &= ",tb3.KB_273 as tb3_KB_273"
        MySQL &= ",tb3.KB_274 as tb3_KB_274"
        MySQL &= ",tb3.KB_275 as tb3_KB_275"
        MySQL &= ",tb3.KB_276 as tb3_KB_276"
        MySQL &= ",tb3.KB_277 as tb3_KB_277"
        MySQL &= ",tb3.KB_278 as tb3_KB_278"
        MySQL &= ",tb3.KB_279 as tb3_KB_279"
        MySQL &= ",tb3.KB_281 as tb3_KB_281"
        MySQL &= ",tb3.KB_282 as tb3_KB_282"
        MySQL &= ",tb3.KB_283 as tb3_KB_283"
        MySQL &= ",tb3.KB_284 as tb3_KB_284"
        MySQL &= ",tb3.KB_285 as tb3_KB_285"
        MySQL &= ",tb3.KB_286 as tb3_KB_286"
        MySQL &= ",tb3.KB_287 as tb3_KB_287"
        MySQL &= ",tb3.KB_288 as tb3_KB_288"
        MySQL &= ",tb3.KB_289 as tb3_KB_289"
        MySQL &= ",tb3.KB_291 as tb3_KB_291"
        MySQL &= ",tb3.KB_292 as tb3_KB_292"
        MySQL &= ",tb3.KB_293 as tb3_KB_293"
        MySQL &= ",tb3.KB_294 as tb3_KB_294"
        MySQL &= ",tb3.KB_295 as tb3_KB_295"
        MySQL &= ",tb3.KB_296 as tb3_KB_296"
        MySQL &= ",tb3.KB_297 as tb3_KB_297"
        MySQL &= ",tb3.KB_298 as tb3_KB_298"
        MySQL &= ",tb3.KB_299 as tb3_KB_299"
        MySQL &= ",tb3.KB_301 as tb3_KB_301"
        MySQL &= ",tb3.KB_302 as tb3_KB_302"
        MySQL &= ",tb3.KB_303 as tb3_KB_303"
        MySQL &= ",tb3.KB_304 as tb3_KB_304"
        MySQL &= ",tb3.KB_305 as tb3_KB_305"
        MySQL &= ",tb3.KB_306 as tb3_KB_306"
        MySQL &= ",tb3.KB_307 as tb3_KB_307"
        MySQL &= ",tb3.KB_308 as tb3_KB_308"
        MySQL &= ",tb3.KB_309 as tb3_KB_309"
        MySQL &= ",tb3.KB_311 as tb3_KB_311"
        MySQL &= ",tb3.KB_312 as tb3_KB_312"
        MySQL &= ",tb3.KB_313 as tb3_KB_313"
        MySQL &= ",tb3.KB_314 as tb3_KB_314"
        MySQL &= ",tb3.KB_315 as tb3_KB_315"
        MySQL &= ",tb3.KB_316 as tb3_KB_316"
        MySQL &= ",tb3.KB_317 as tb3_KB_317"
        MySQL &= ",tb3.KB_318 as tb3_KB_318"
        MySQL &= ",tb3.KB_319 as tb3_KB_319"
        MySQL &= ",tb3.KB_324 as tb3_KB_324"
        MySQL &= ",tb3.KB_325 as tb3_KB_325"
        MySQL &= ",tb3.KB_326 as tb3_KB_326"
        MySQL &= ",tb3.KB_327 as tb3_KB_327"
        MySQL &= ",tb3.KB_328 as tb3_KB_328"
        MySQL &= ",tb3.KB_329 as tb3_KB_329"
        MySQL &= ",tb3.KB_334 as tb3_KB_334"
        MySQL &= ",tb3.KB_335 as tb3_KB_335"
        MySQL &= ",tb3.KB_336 as tb3_KB_336"
        MySQL &= ",tb3.KB_337 as tb3_KB_337"
        MySQL &= ",tb3.KB_338 as tb3_KB_338"
        MySQL &= ",tb3.KB_339 as tb3_KB_339"
        MySQL &= ",tb3.KB_344 as tb3_KB_344"
        MySQL &= ",tb3.KB_345 as tb3_KB_345"
        MySQL &= ",tb3.KB_346 as tb3_KB_346"
        MySQL &= ",tb3.KB_347 as tb3_KB_347"
        MySQL &= ",tb3.KB_348 as tb3_KB_348"
        MySQL &= ",tb3.KB_349 as tb3_KB_349"
        MySQL &= ",tb3.KB_354 as tb3_KB_354"
        MySQL &= ",tb3.KB_355 as tb3_KB_355"
        MySQL &= ",tb3.KB_356 as tb3_KB_356"
        MySQL &= ",tb3.KB_357 as tb3_KB_357"
        MySQL &= ",tb3.KB_358 as tb3_KB_358"
        MySQL &= ",tb3.KB_359 as tb3_KB_359"
        MySQL &= ",tb3.KB_364 as tb3_KB_364"
        MySQL &= ",tb3.KB_365 as tb3_KB_365"
        MySQL &= ",tb3.KB_366 as tb3_KB_366"
        MySQL &= ",tb3.KB_367 as tb3_KB_367"
        MySQL &= ",tb3.KB_368 as tb3_KB_368"
        MySQL &= ",tb3.KB_369 as tb3_KB_369"
        MySQL &= ",tb3.KB_374 as tb3_KB_374"
        MySQL &= ",tb3.KB_375 as tb3_KB_375"
        MySQL &= ",tb3.KB_376 as tb3_KB_376"
        MySQL &= ",tb3.KB_377 as tb3_KB_377"
        MySQL &= ",tb3.KB_378 as tb3_KB_378"
        MySQL &= ",tb3.KB_379 as tb3_KB_379"
        MySQL &= ",tb3.KB_384 as tb3_KB_384"
        MySQL &= ",tb3.KB_385 as tb3_KB_385"
        MySQL &= ",tb3.KB_386 as tb3_KB_386"
        MySQL &= ",tb3.KB_387 as tb3_KB_387"
        MySQL &= ",tb3.KB_388 as tb3_KB_388"
        MySQL &= ",tb3.KB_389 as tb3_KB_389"
        MySQL &= ",tb3.KB_394 as tb3_KB_394"
        MySQL &= ",tb3.KB_395 as tb3_KB_395"
        MySQL &= ",tb3.KB_396 as tb3_KB_396"
        MySQL &= ",tb3.KB_397 as tb3_KB_397"
        MySQL &= ",tb3.KB_398 as tb3_KB_398"
        MySQL &= ",tb3.KB_399 as tb3_KB_399"
        MySQL &= ",tb3.KB_404 as tb3_KB_404"
        MySQL &= ",tb3.KB_405 as tb3_KB_405"
        MySQL &= ",tb3.KB_406 as tb3_KB_406"
        MySQL &= ",tb3.KB_407 as tb3_KB_407"
        MySQL &= ",tb3.KB_408 as tb3_KB_408"
        MySQL &= ",tb3.KB_409 as tb3_KB_409"
        MySQL &= ",tb3.KB_414 as tb3_KB_414"
        MySQL &= ",tb3.KB_415 as tb3_KB_415"
        MySQL &= ",tb3.KB_416 as tb3_KB_416"
        MySQL &= ",tb3.KB_417 as tb3_KB_417"
        MySQL &= ",tb3.KB_418 as tb3_KB_418"
        MySQL &= ",tb3.KB_419 as tb3_KB_419"
        MySQL &= ",tb3.KB_424 as tb3_KB_424"
        MySQL &= ",tb3.KB_425 as tb3_KB_425"
        MySQL &= ",tb3.KB_426 as tb3_KB_426"
        MySQL &= ",tb3.KB_427 as tb3_KB_427"
        MySQL &= ",tb3.KB_428 as tb3_KB_428"
        MySQL &= ",tb3.KB_429 as tb3_KB_429"
        MySQL &= ",tb3.KB_434 as tb3_KB_434"
        MySQL &= ",tb3.KB_435 as tb3_KB_435"
        MySQL &= ",tb3.KB_436 as tb3_KB_436"
        MySQL &= ",tb3.KB_437 as tb3_KB_437"
        MySQL &= ",tb3.KB_438 as tb3_KB_438"
        MySQL &= ",tb3.KB_439 as tb3_KB_439"
        MySQL &= ",tb3.KB_901 as tb3_KB_901"
        MySQL &= ",tb3.KB_903 as tb3_KB_903"
        MySQL &= ",tb3.KB_902 as tb3_KB_902"

        ' The era strings are computed in VB and placed in the SELECT as quoted constants, so the
        ' same text appears on every row; spaces are removed first.
        MySQL &= ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        ' The suffix is the year offset from gﾈﾝﾄﾞ: Wareki1 to Wareki5 go forward and Wareki01 to
        ' Wareki05 go back, and all of them use GetWarekiR instead of GetWareki.
        MySQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        MySQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        MySQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        MySQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        MySQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"
        MySQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        MySQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        MySQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        MySQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        MySQL &= ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"

        MySQL &= ", hm1.TNM as hm1_TNM"
        MySQL &= ", hm1.HNM as hm1_HNM"
        MySQL &= ", tm1.TNM as tm1_TNM"
        ' Prefers the old insurer code when it is positive, zero-padded to three digits; for
        ' example oldhcd 7 gives "007", and oldhcd 0 falls back to hcd.
        MySQL &= ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"

        MySQL &= ", gm1.GENGO as gm1_GENGO"
        MySQL &= ", gm1.SDATE as gm1_SDATE"
        MySQL &= ", gm2.GENGO as gm2_GENGO"
        MySQL &= ", gm2.SDATE as gm2_SDATE"
        MySQL &= ", gm3.GENGO as gm3_GENGO"
        MySQL &= ", gm3.SDATE as gm3_SDATE"

        ' Processing months before 2002/06/01 go back two months and later ones go back three; for
        ' example 2001/05/01 gives 2001/03/01 and 2020/06/01 gives 2020/03/01.
        MySQL &= ",'" & If(gﾈﾝｹﾞﾂ < CDate("2002/06/01"), DateAdd("m", -2, gﾈﾝｹﾞﾂ), DateAdd("m", -3, gﾈﾝｹﾞﾂ)) & "' as 計算"
        Dim stuki As Date
        ' And binds tighter than Or, so insurer numbers 1–299, 0 and 999 go back three months and
        ' all others go back two; for example TUKI 2020/06/01 gives 2020/03/01 for HCD 150 and
        ' 2020/04/01 for HCD 300.
        stuki = IIf(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999, DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' stuki is written into the SQL as text in the current culture's date format, while the
        ' gm3 join below uses yyyyMMdd.
        MySQL &= ",'" & stuki & "' as stuki"

        MySQL &= " from KB_01 as tb1"
        ' Both inner joins use the same five key columns, so a KB_01 row with no matching KB_02
        ' and KB_03 row is left out of the report.
        MySQL &= " inner join KB_02 as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TUKI =  tb2.TUKI and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.帳票区分 =  tb2.帳票区分"
        MySQL &= " inner join KB_03 as tb3 on tb1.NENDO =  tb3.NENDO and tb1.TUKI =  tb3.TUKI and tb1.TCD =  tb3.TCD and tb1.HCD =  tb3.HCD and tb1.帳票区分 =  tb3.帳票区分"
        ' The master tables are left-joined so that a missing insurer or prefecture name leaves
        ' the column null instead of dropping the row.
        MySQL &= " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        MySQL &= " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"

        ' Each GENGO alias picks the era whose SDATE–EDATE range contains its date, compared as
        ' yyyyMMdd strings: gm1 for the year, gm2 for the processing month, gm3 for stuki.
        MySQL &= " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        MySQL &= " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        MySQL &= " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"

        ' Restricts the result to one prefecture, one insurer, one year and one month with 帳票区分 =
        ' 2.
        MySQL &= "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.NENDO =  '" & gﾈﾝﾄﾞ & "'  and   tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "' and   tb1.帳票区分 = 2"
        ' The filter fixes a single HCD, so this ordering only matters if more than one row
        ' qualifies.
        MySQL &= " ORDER BY tb1.hcd "

        MySQL &= ";"

        Return MySQL
    End Function

    ''' <summary>
    ''' Unlike a registered script, this writes the alert directly into the response stream; both
    ''' parts are JavaScript-string-encoded so quotes and line breaks in the exception text keep the
    ''' literal intact.
    ''' </summary>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        Dim msg As String

        msg = "<script language=javascript>"
        msg += "alert('" & HttpUtility.JavaScriptStringEncode(pMsg1) & "\n" & HttpUtility.JavaScriptStringEncode(pMsg2) & "');"
        ' The closing tag is split into two strings and joined here.
        msg += "<" & "/script>"
        Response.Write(msg)

    End Sub
End Class
End Namespace
