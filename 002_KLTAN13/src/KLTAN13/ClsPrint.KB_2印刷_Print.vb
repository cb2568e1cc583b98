' Builds one SQL SELECT for the KB_2印刷 report and passes it to PrintExec. The query joins the
' KB_01, KB_02 and KB_03 rows that agree on NENDO, TUKI, TCD, HCD and 帳票区分. It adds names from
' 保険者マスタ and 都道府県ﾏｽﾀ, plus three GENGO rows, and appends literal columns computed in .NET before
' the query runs. All filter and date inputs come from gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝﾄﾞ and
' gﾈﾝｹﾞﾂ, which are not declared in this method and must hold the wanted values before the call.
' The Boolean from PrintExec becomes the function's result, and any exception is rethrown with the
' report name in front.
Option Explicit On

Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Microsoft.Reporting.WebForms

Namespace KLTAN13
Partial Public Class ClsPrint
    Inherits System.Web.UI.Page


    '　共通初期設定クラス

    '***************************************************************************************
    '　機能      : 基本情報加入者数の帳票イベント
    '
    '　返り値    : True  = 印刷成功
    '　　　　      False = 印刷失敗
    '
    '　機能説明  : 基本情報帳票のメイン処理
    '***************************************************************************************
    Public Function KB_2印刷_Print() As Boolean
        ' The result stays False unless PrintExec returns True. An exception never produces False,
        ' because it is rethrown and leaves the function with no return value.
        KB_2印刷_Print = False

        Dim strSQL As String = ""


        ' Every selected column is aliased with its source alias as a prefix (tb1_, tb2_, tb3_),
        ' so result names show which table each value came from. The key columns are read from tb1
        ' only, because the joins below force tb2 and tb3 to hold the same key values.
        strSQL = "select "
        strSQL += " tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.DIV as tb1_DIV"
        strSQL += ",tb1.KB_101 as tb1_KB_101"
        strSQL += ",tb1.KB_102 as tb1_KB_102"
        strSQL += ",tb1.KB_103 as tb1_KB_103"
        strSQL += ",tb1.KB_104 as tb1_KB_104"
        strSQL += ",tb1.KB_105 as tb1_KB_105"
        strSQL += ",tb1.KB_106 as tb1_KB_106"
        strSQL += ",tb1.KB_111 as tb1_KB_111"
        strSQL += ",tb1.KB_112 as tb1_KB_112"
        strSQL += ",tb1.KB_113 as tb1_KB_113"
        strSQL += ",tb1.KB_114 as tb1_KB_114"
        strSQL += ",tb1.KB_115 as tb1_KB_115"
        strSQL += ",tb1.KB_116 as tb1_KB_116"
        strSQL += ",tb1.KB_121 as tb1_KB_121"
        strSQL += ",tb1.KB_122 as tb1_KB_122"
        strSQL += ",tb1.KB_123 as tb1_KB_123"
        strSQL += ",tb1.KB_124 as tb1_KB_124"
        strSQL += ",tb1.KB_125 as tb1_KB_125"
        strSQL += ",tb1.KB_126 as tb1_KB_126"
        strSQL += ",tb1.KB_131 as tb1_KB_131"
        strSQL += ",tb1.KB_132 as tb1_KB_132"
        strSQL += ",tb1.KB_133 as tb1_KB_133"
        strSQL += ",tb1.KB_134 as tb1_KB_134"
        strSQL += ",tb1.KB_135 as tb1_KB_135"
        strSQL += ",tb1.KB_136 as tb1_KB_136"
        strSQL += ",tb1.KB_141 as tb1_KB_141"
        strSQL += ",tb1.KB_142 as tb1_KB_142"
        strSQL += ",tb1.KB_143 as tb1_KB_143"
        strSQL += ",tb1.KB_144 as tb1_KB_144"
        strSQL += ",tb1.KB_145 as tb1_KB_145"
        strSQL += ",tb1.KB_146 as tb1_KB_146"
        strSQL += ",tb1.KB_151 as tb1_KB_151"
        strSQL += ",tb1.KB_152 as tb1_KB_152"
        strSQL += ",tb1.KB_153 as tb1_KB_153"
        strSQL += ",tb1.KB_154 as tb1_KB_154"
        strSQL += ",tb1.KB_155 as tb1_KB_155"
        strSQL += ",tb1.KB_156 as tb1_KB_156"
        strSQL += ",tb1.KB_161 as tb1_KB_161"
        strSQL += ",tb1.KB_162 as tb1_KB_162"
        strSQL += ",tb1.KB_163 as tb1_KB_163"
        strSQL += ",tb1.KB_164 as tb1_KB_164"
        strSQL += ",tb1.KB_165 as tb1_KB_165"
        strSQL += ",tb1.KB_166 as tb1_KB_166"
        strSQL += ",tb1.KB_171 as tb1_KB_171"
        strSQL += ",tb1.KB_172 as tb1_KB_172"
        strSQL += ",tb1.KB_173 as tb1_KB_173"
        strSQL += ",tb1.KB_174 as tb1_KB_174"
        strSQL += ",tb1.KB_175 as tb1_KB_175"
        strSQL += ",tb1.KB_176 as tb1_KB_176"
        strSQL += ",tb1.KB_181 as tb1_KB_181"
        strSQL += ",tb1.KB_182 as tb1_KB_182"
        strSQL += ",tb1.KB_183 as tb1_KB_183"
        strSQL += ",tb1.KB_184 as tb1_KB_184"
        strSQL += ",tb1.KB_185 as tb1_KB_185"
        strSQL += ",tb1.KB_186 as tb1_KB_186"
        strSQL += ",tb1.KB_191 as tb1_KB_191"
        strSQL += ",tb1.KB_192 as tb1_KB_192"
        strSQL += ",tb1.KB_193 as tb1_KB_193"
        strSQL += ",tb1.KB_194 as tb1_KB_194"
        strSQL += ",tb1.KB_195 as tb1_KB_195"
        strSQL += ",tb1.KB_196 as tb1_KB_196"
        ' KB_02 adds the 201–236 columns in groups of six, one group per tens value, the same
        ' pattern as the tb1 list above.
        strSQL += ",tb2.KB_201 as tb2_KB_201"
        strSQL += ",tb2.KB_202 as tb2_KB_202"
        strSQL += ",tb2.KB_203 as tb2_KB_203"
        strSQL += ",tb2.KB_204 as tb2_KB_204"
        strSQL += ",tb2.KB_205 as tb2_KB_205"
        strSQL += ",tb2.KB_206 as tb2_KB_206"
        strSQL += ",tb2.KB_211 as tb2_KB_211"
        strSQL += ",tb2.KB_212 as tb2_KB_212"
        strSQL += ",tb2.KB_213 as tb2_KB_213"
        strSQL += ",tb2.KB_214 as tb2_KB_214"
        strSQL += ",tb2.KB_215 as tb2_KB_215"
        strSQL += ",tb2.KB_216 as tb2_KB_216"
        strSQL += ",tb2.KB_221 as tb2_KB_221"
        strSQL += ",tb2.KB_222 as tb2_KB_222"
        strSQL += ",tb2.KB_223 as tb2_KB_223"
        strSQL += ",tb2.KB_224 as tb2_KB_224"
        strSQL += ",tb2.KB_225 as tb2_KB_225"
        strSQL += ",tb2.KB_226 as tb2_KB_226"
        strSQL += ",tb2.KB_231 as tb2_KB_231"
        strSQL += ",tb2.KB_232 as tb2_KB_232"
        strSQL += ",tb2.KB_233 as tb2_KB_233"
        strSQL += ",tb2.KB_234 as tb2_KB_234"
        strSQL += ",tb2.KB_235 as tb2_KB_235"
        strSQL += ",tb2.KB_236 as tb2_KB_236"
        ' KB_03 columns come first in groups of nine (241–249 through 311–319), then in groups of
        ' six (324–329 through 434–439), and end with KB_901, KB_903 and KB_902 in that order.
        strSQL += ",tb3.KB_241 as tb3_KB_241"
        strSQL += ",tb3.KB_242 as tb3_KB_242"
        strSQL += ",tb3.KB_243 as tb3_KB_243"
        strSQL += ",tb3.KB_244 as tb3_KB_244"
        strSQL += ",tb3.KB_245 as tb3_KB_245"
        strSQL += ",tb3.KB_246 as tb3_KB_246"
        strSQL += ",tb3.KB_247 as tb3_KB_247"
        strSQL += ",tb3.KB_248 as tb3_KB_248"
        strSQL += ",tb3.KB_249 as tb3_KB_249"
        strSQL += ",tb3.KB_251 as tb3_KB_251"
        strSQL += ",tb3.KB_252 as tb3_KB_252"
        strSQL += ",tb3.KB_253 as tb3_KB_253"
        strSQL += ",tb3.KB_254 as tb3_KB_254"
        strSQL += ",tb3.KB_255 as tb3_KB_255"
        strSQL += ",tb3.KB_256 as tb3_KB_256"
        strSQL += ",tb3.KB_257 as tb3_KB_257"
        strSQL += ",tb3.KB_258 as tb3_KB_258"
        strSQL += ",tb3.KB_259 as tb3_KB_259"
        strSQL += ",tb3.KB_261 as tb3_KB_261"
        strSQL += ",tb3.KB_262 as tb3_KB_262"
        strSQL += ",tb3.KB_263 as tb3_KB_263"
        strSQL += ",tb3.KB_264 as tb3_KB_264"
        strSQL += ",tb3.KB_265 as tb3_KB_265"
        strSQL += ",tb3.KB_266 as tb3_KB_266"
        strSQL += ",tb3.KB_267 as tb3_KB_267"
        strSQL += ",tb3.KB_268 as tb3_KB_268"
        strSQL += ",tb3.KB_269 as tb3_KB_269"
        strSQL += ",tb3.KB_271 as tb3_KB_271"
        strSQL += ",tb3.KB_272 as tb3_KB_272"
        strSQL += ",tb3.KB_273 as tb3_KB_273"
        strSQL += ",tb3.KB_274 as tb3_KB_274"
        strSQL += ",tb3.KB_275 as tb3_KB_275"
        strSQL += ",tb3.KB_276 as tb3_KB_276"
        strSQL += ",tb3.KB_277 as tb3_KB_277"
        strSQL += ",tb3.KB_278 as tb3_KB_278"
        strSQL += ",tb3.KB_279 as tb3_KB_279"
        strSQL += ",tb3.KB_281 as tb3_KB_281"
        strSQL += ",tb3.KB_282 as tb3_KB_282"
        strSQL += ",tb3.KB_283 as tb3_KB_283"
        strSQL += ",tb3.KB_284 as tb3_KB_284"
        strSQL += ",tb3.KB_285 as tb3_KB_285"
        strSQL += ",tb3.KB_286 as tb3_KB_286"
        strSQL += ",tb3.KB_287 as tb3_KB_287"
        strSQL += ",tb3.KB_288 as tb3_KB_288"
        strSQL += ",tb3.KB_289 as tb3_KB_289"
        strSQL += ",tb3.KB_291 as tb3_KB_291"
        strSQL += ",tb3.KB_292 as tb3_KB_292"
        strSQL += ",tb3.KB_293 as tb3_KB_293"
        strSQL += ",tb3.KB_294 as tb3_KB_294"
        strSQL += ",tb3.KB_295 as tb3_KB_295"
        strSQL += ",tb3.KB_296 as tb3_KB_296"
        strSQL += ",tb3.KB_297 as tb3_KB_297"
        strSQL += ",tb3.KB_298 as tb3_KB_298"
        strSQL += ",tb3.KB_299 as tb3_KB_299"
        strSQL += ",tb3.KB_301 as tb3_KB_301"
        strSQL += ",tb3.KB_302 as tb3_KB_302"
        strSQL += ",tb3.KB_303 as tb3_KB_303"
        strSQL += ",tb3.KB_304 as tb3_KB_304"
        strSQL += ",tb3.KB_305 as tb3_KB_305"
        strSQL += ",tb3.KB_306 as tb3_KB_306"
        strSQL += ",tb3.KB_307 as tb3_KB_307"
        strSQL += ",tb3.KB_308 as tb3_KB_308"
        strSQL += ",tb3.KB_309 as tb3_KB_309"
        strSQL += ",tb3.KB_311 as tb3_KB_311"
        strSQL += ",tb3.KB_312 as tb3_KB_312"
        strSQL += ",tb3.KB_313 as tb3_KB_313"
        strSQL += ",tb3.KB_314 as tb3_KB_314"
        strSQL += ",tb3.KB_315 as tb3_KB_315"
        strSQL += ",tb3.KB_316 as tb3_KB_316"
        strSQL += ",tb3.KB_317 as tb3_KB_317"
        strSQL += ",tb3.KB_318 as tb3_KB_318"
        strSQL += ",tb3.KB_319 as tb3_KB_319"
        strSQL += ",tb3.KB_324 as tb3_KB_324"
        strSQL += ",tb3.KB_325 as tb3_KB_325"
        strSQL += ",tb3.KB_326 as tb3_KB_326"
        strSQL += ",tb3.KB_327 as tb3_KB_327"
        strSQL += ",tb3.KB_328 as tb3_KB_328"
        strSQL += ",tb3.KB_329 as tb3_KB_329"
        strSQL += ",tb3.KB_334 as tb3_KB_334"
        strSQL += ",tb3.KB_335 as tb3_KB_335"
        strSQL += ",tb3.KB_336 as tb3_KB_336"
        strSQL += ",tb3.KB_337 as tb3_KB_337"
        strSQL += ",tb3.KB_338 as tb3_KB_338"
        strSQL += ",tb3.KB_339 as tb3_KB_339"
        strSQL += ",tb3.KB_344 as tb3_KB_344"
        strSQL += ",tb3.KB_345 as tb3_KB_345"
        strSQL += ",tb3.KB_346 as tb3_KB_346"
        strSQL += ",tb3.KB_347 as tb3_KB_347"
        strSQL += ",tb3.KB_348 as tb3_KB_348"
        strSQL += ",tb3.KB_349 as tb3_KB_349"
        strSQL += ",tb3.KB_354 as tb3_KB_354"
        strSQL += ",tb3.KB_355 as tb3_KB_355"
        strSQL += ",tb3.KB_356 as tb3_KB_356"
        strSQL += ",tb3.KB_357 as tb3_KB_357"
        strSQL += ",tb3.KB_358 as tb3_KB_358"
        strSQL += ",tb3.KB_359 as tb3_KB_359"
        strSQL += ",tb3.KB_364 as tb3_KB_364"
        strSQL += ",tb3.KB_365 as tb3_KB_365"
        strSQL += ",tb3.KB_366 as tb3_KB_366"
        strSQL += ",tb3.KB_367 as tb3_KB_367"
        strSQL += ",tb3.KB_368 as tb3_KB_368"
        strSQL += ",tb3.KB_369 as tb3_KB_369"
        strSQL += ",tb3.KB_374 as tb3_KB_374"
        strSQL += ",tb3.KB_375 as tb3_KB_375"
        strSQL += ",tb3.KB_376 as tb3_KB_376"
        strSQL += ",tb3.KB_377 as tb3_KB_377"
        strSQL += ",tb3.KB_378 as tb3_KB_378"
        strSQL += ",tb3.KB_379 as tb3_KB_379"
        strSQL += ",tb3.KB_384 as tb3_KB_384"
        strSQL += ",tb3.KB_385 as tb3_KB_385"
        strSQL += ",tb3.KB_386 as tb3_KB_386"
        strSQL += ",tb3.KB_387 as tb3_KB_387"
        strSQL += ",tb3.KB_388 as tb3_KB_388"
        strSQL += ",tb3.KB_389 as tb3_KB_389"
        strSQL += ",tb3.KB_394 as tb3_KB_394"
        strSQL += ",tb3.KB_395 as tb3_KB_395"
        strSQL += ",tb3.KB_396 as tb3_KB_396"
        strSQL += ",tb3.KB_397 as tb3_KB_397"
        strSQL += ",tb3.KB_398 as tb3_KB_398"
        strSQL += ",tb3.KB_399 as tb3_KB_399"
        strSQL += ",tb3.KB_404 as tb3_KB_404"
        strSQL += ",tb3.KB_405 as tb3_KB_405"
        strSQL += ",tb3.KB_406 as tb3_KB_406"
        strSQL += ",tb3.KB_407 as tb3_KB_407"
        strSQL += ",tb3.KB_408 as tb3_KB_408"
        strSQL += ",tb3.KB_409 as tb3_KB_409"
        strSQL += ",tb3.KB_414 as tb3_KB_414"
        strSQL += ",tb3.KB_415 as tb3_KB_415"
        strSQL += ",tb3.KB_416 as tb3_KB_416"
        strSQL += ",tb3.KB_417 as tb3_KB_417"
        strSQL += ",tb3.KB_418 as tb3_KB_418"
        strSQL += ",tb3.KB_419 as tb3_KB_419"
        strSQL += ",tb3.KB_424 as tb3_KB_424"
        strSQL += ",tb3.KB_425 as tb3_KB_425"
        strSQL += ",tb3.KB_426 as tb3_KB_426"
        strSQL += ",tb3.KB_427 as tb3_KB_427"
        strSQL += ",tb3.KB_428 as tb3_KB_428"
        strSQL += ",tb3.KB_429 as tb3_KB_429"
        strSQL += ",tb3.KB_434 as tb3_KB_434"
        strSQL += ",tb3.KB_435 as tb3_KB_435"
        strSQL += ",tb3.KB_436 as tb3_KB_436"
        strSQL += ",tb3.KB_437 as tb3_KB_437"
        strSQL += ",tb3.KB_438 as tb3_KB_438"
        strSQL += ",tb3.KB_439 as tb3_KB_439"
        strSQL += ",tb3.KB_901 as tb3_KB_901"
        strSQL += ",tb3.KB_903 as tb3_KB_903"
        strSQL += ",tb3.KB_902 as tb3_KB_902"

        ' The era strings are computed in .NET, not in SQL, and embedded as quoted literals, so
        ' every result row carries the same eleven values with spaces stripped. Only Wareki uses
        ' cm.GetWareki, on gﾈﾝﾄﾞ itself; the other ten use cm.GetWarekiR.
        strSQL += ",'" & cm.GetWareki(gﾈﾝﾄﾞ).Replace(" ", "") & "' as Wareki"
        ' Wareki1 to Wareki5 use gﾈﾝﾄﾞ moved forward 1 to 5 years with DateAdd. Wareki01 to
        ' Wareki05 below use the same offsets backward, so Wareki03 is gﾈﾝﾄﾞ minus 3 years.
        strSQL += ",'" & cm.GetWarekiR(DateAdd("yyyy", 1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki1"
        strSQL += ",'" & cm.GetWarekiR(DateAdd("yyyy", 2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki2"
        strSQL += ",'" & cm.GetWarekiR(DateAdd("yyyy", 3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki3"
        strSQL += ",'" & cm.GetWarekiR(DateAdd("yyyy", 4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki4"
        strSQL += ",'" & cm.GetWarekiR(DateAdd("yyyy", 5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki5"
        strSQL += ",'" & cm.GetWarekiR(DateAdd("yyyy", -1, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki01"
        strSQL += ",'" & cm.GetWarekiR(DateAdd("yyyy", -2, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki02"
        strSQL += ",'" & cm.GetWarekiR(DateAdd("yyyy", -3, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki03"
        strSQL += ",'" & cm.GetWarekiR(DateAdd("yyyy", -4, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki04"
        strSQL += ",'" & cm.GetWarekiR(DateAdd("yyyy", -5, gﾈﾝﾄﾞ)).Replace(" ", "") & "' as Wareki05"

        strSQL += ", hm1.TNM as hm1_TNM"
        strSQL += ", hm1.HNM as hm1_HNM"
        strSQL += ", tm1.TNM as tm1_TNM"
        ' A positive oldhcd takes precedence over hcd, and to_char with 'FM000' zero-pads to three
        ' digits without a leading blank. For example, oldhcd 12 gives "012", and oldhcd 0 with
        ' hcd 7 gives "007". When the 保険者マスタ join finds no row, oldhcd is null, so the else branch
        ' yields null as well.
        strSQL += ", case when hm1.oldhcd > 0 then to_char(hm1.oldhcd,'FM000') else to_char(hm1.hcd,'FM000') end as hm1_hcd"
        ' gm1, gm2 and gm3 are the GENGO rows matched below for gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ and stuki, in that
        ' order.
        strSQL += ", gm1.GENGO as gm1_GENGO"
        strSQL += ", gm1.SDATE as gm1_SDATE"
        strSQL += ", gm2.GENGO as gm2_GENGO"
        strSQL += ", gm2.SDATE as gm2_SDATE"
        strSQL += ", gm3.GENGO as gm3_GENGO"
        strSQL += ", gm3.SDATE as gm3_SDATE"
        ' 計算 is gﾈﾝｹﾞﾂ minus two months when gﾈﾝｹﾞﾂ falls before the 2002/06/01 cutoff in this
        ' line, and minus three months otherwise. For example, a May gﾈﾝｹﾞﾂ after the cutoff gives
        ' February. The date reaches the SQL through Visual Basic's implicit Date-to-String
        ' conversion.
        strSQL += ",'" & If(gﾈﾝｹﾞﾂ < CDate("2002/06/01"), DateAdd("m", -2, gﾈﾝｹﾞﾂ), DateAdd("m", -3, gﾈﾝｹﾞﾂ)) & "' as 計算"

        ' HCD values 0, 1 through 299, and 999 step back three months; every other HCD steps back
        ' two. For example, with gﾈﾝｹﾞﾂ in April, HCD 150 gives January and HCD 300 gives
        ' February. stuki is kept as a Date because the gm3 join needs it again.
        Dim stuki As Date = IIf(((gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ >= 1 And gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <= 299) Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 0 Or gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = 999), DateAdd("m", -3, gﾈﾝｹﾞﾂ), DateAdd("m", -2, gﾈﾝｹﾞﾂ))
        ' Like 計算, this literal uses the implicit Date-to-String conversion, not the yyyyMMdd text
        ' that the GENGO joins use.
        strSQL += ",'" & stuki & "' as stuki"

        ' tb1 drives the query. The WHERE clause filters only tb1 columns, and the joins carry
        ' those keys over to the other tables.
        strSQL += " from KB_01 as tb1"
        ' The KB_02 and KB_03 joins are inner joins on all five keys. A KB_01 row without matching
        ' KB_02 and KB_03 rows is dropped, so the query can return nothing even when KB_01 has
        ' data.
        strSQL += " inner join KB_02 as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TUKI =  tb2.TUKI and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.帳票区分 =  tb2.帳票区分"
        strSQL += " inner join KB_03 as tb3 on tb1.NENDO =  tb3.NENDO and tb1.TUKI =  tb3.TUKI and tb1.TCD =  tb3.TCD and tb1.HCD =  tb3.HCD and tb1.帳票区分 =  tb3.帳票区分"
        ' The master tables use left joins, so a missing master entry keeps the row and leaves the
        ' hm1 or tm1 columns null.
        strSQL += " left join 保険者マスタ as hm1 on hm1.TCD = tb1.TCD and  hm1.HCD = tb1.HCD"
        strSQL += " left join 都道府県ﾏｽﾀ as tm1 on tm1.TCD = tb1.TCD"
        ' Each GENGO join picks the rows whose SDATE..EDATE range contains the date written as
        ' yyyyMMdd text. That format sorts as strings in date order. With no matching row the gm
        ' columns are null, and two overlapping ranges would double the result rows.
        strSQL += " left join GENGO as gm1 on gm1.SDATE <= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "' AND gm1.EDATE >= '" & gﾈﾝﾄﾞ.ToString("yyyyMMdd") & "'"
        strSQL += " left join GENGO as gm2 on gm2.SDATE <= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "' AND gm2.EDATE >= '" & gﾈﾝｹﾞﾂ.ToString("yyyyMMdd") & "'"
        ' This join uses stuki, the HCD-dependent month computed above, not gﾈﾝｹﾞﾂ. gm3 can
        ' therefore differ from gm2 when the earlier month falls in another GENGO range.
        strSQL += " left join GENGO as gm3 on gm3.SDATE <= '" & stuki.ToString("yyyyMMdd") & "' AND gm3.EDATE >= '" & stuki.ToString("yyyyMMdd") & "'"

        ' The filter narrows to one TCD/HCD/NENDO/TUKI combination with 帳票区分 2. The two codes are
        ' inlined unquoted as numbers, while NENDO and TUKI are quoted, implicitly converted
        ' dates.
        strSQL += "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "   and   tb1.NENDO =  '" & gﾈﾝﾄﾞ & "'  and   tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "' and   tb1.帳票区分 = 2"
        ' With HCD fixed by the filter, every returned row has the same hcd, so this ordering
        ' leaves the row order among them unspecified.
        strSQL += " ORDER BY tb1.hcd "
        strSQL += ";"

        Try

            ' PrintExec gets the report name together with the finished SQL. Only a True return
            ' switches the result to True.
            If PrintExec("KB_2印刷", strSQL) = True Then
                KB_2印刷_Print = True
            End If

        Catch ex As Exception
            ' The report name is joined to the message with no separator. The caught exception is
            ' kept as InnerException, so its type and stack trace stay available.
            Throw New Exception("KB_2印刷" & ex.Message, ex)
        End Try


    End Function

End Class
End Namespace
