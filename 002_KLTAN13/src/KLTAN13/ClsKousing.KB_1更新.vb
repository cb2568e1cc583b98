Option Explicit On

Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class ClsKousing

    ''' <summary>
    ''' Recalculates one month of KB_01, KB_02 and KB_03 for the TCD in gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, the HCD in
    ''' gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, and gﾈﾝﾄﾞ / gﾈﾝｹﾞﾂ. The figures come in triples: opening, the month's amount,
    ''' and closing (KB_101, KB_102, KB_103). The opening is either kept or replaced by the previous
    ''' month's closing. The closing is always rewritten as opening plus amount. Returns True when
    ''' the loop finishes, including when nothing matches. Any failure is rethrown, so a caller
    ''' never receives False.
    ''' </summary>
    Public Function KB_1更新() As Boolean
        ' Declared outside the Try and set to Nothing so the Finally block can still see it. A
        ' variable declared inside the Try would be out of scope there.
        Dim OdbcRd As OdbcDataReader = Nothing
        ' In VB the function name is also its result variable, and assigning to it does not
        ' return. It holds False while rows are processed and becomes True only after the End If
        ' that closes the row loop.
        KB_1更新 = False

        ' Every column is aliased with a tb1_, tb2_ or tb3_ prefix because the three tables share
        ' names such as PKSEQ and NENDO. The reads below use these aliases, so renaming one here
        ' means renaming it there too.
        Dim SQL As String = "select "

        ' The three PKSEQ values are the only columns the UPDATE statements use to find their
        ' target rows: tb1_PKSEQ addresses KB_01, tb2_PKSEQ addresses KB_02 and tb3_PKSEQ
        ' addresses KB_03. If one is dropped from this list, that table's UPDATE raises when the
        ' reader is asked for the missing alias.
        SQL &= " tb1.PKSEQ as tb1_PKSEQ"
        SQL &= ",tb2.PKSEQ as tb2_PKSEQ"
        SQL &= ",tb3.PKSEQ as tb3_PKSEQ"
        ' NENDO and TUKI are used in two ways. The Date values go into the lookup filters, and the
        ' first four characters of their string forms decide DIV.
        SQL &= ",tb1.NENDO as tb1_NENDO"
        ' The WHERE clause restricts tb1.TUKI to gﾈﾝｹﾞﾂ, so every row of the result shares the
        ' same target month.
        SQL &= ",tb1.TUKI as tb1_TUKI"
        ' The WHERE clause already fixes TCD and HCD to gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ and gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ. Within
        ' one call every row carries the same pair, and every lookup filter repeats it without
        ' quotes.
        SQL &= ",tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"
        ' Only KB_01's DIV is selected, and KB_02's and KB_03's own DIV columns are never read.
        ' Their previous-month filters still compare DIV, so last month's KB_02 and KB_03 rows
        ' match only when they carry the same DIV as this KB_01 row.
        SQL &= ",tb1.DIV as tb1_DIV"
        SQL &= ",tb1.CHKKEY as tb1_CHKKEY"
        ' 帳票区分 is the fifth join key. It is not part of the previous-month lookup filters, which
        ' use only TCD, HCD, NENDO, TUKI and DIV, so those lookups do not tell last month's rows
        ' for different 帳票区分 values apart.
        SQL &= ",tb1.帳票区分 as tb1_帳票区分"
        ' KB_01's figures run over tens 10 to 19, with two triples per ten: x1 to x3 and x4 to x6.
        ' That gives 20 triples and 60 columns, one triple for each of the 20 KB_01 lookups in the
        ' loop.
        SQL &= ",tb1.KB_101 as tb1_KB_101"
        SQL &= ",tb1.KB_102 as tb1_KB_102"
        SQL &= ",tb1.KB_103 as tb1_KB_103"
        ' KB_104 to KB_106 is the second triple of ten 10. Each triple is read, looked up and
        ' written as a unit, so its three columns must stay together in every list.
        SQL &= ",tb1.KB_104 as tb1_KB_104"
        SQL &= ",tb1.KB_105 as tb1_KB_105"
        SQL &= ",tb1.KB_106 as tb1_KB_106"
        ' The second ten of KB_01 starts here. Columns x7 to x9 and x0 are not selected for KB_01,
        ' so the list jumps from KB_116 to KB_121.
        SQL &= ",tb1.KB_111 as tb1_KB_111"
        SQL &= ",tb1.KB_112 as tb1_KB_112"
        SQL &= ",tb1.KB_113 as tb1_KB_113"
        SQL &= ",tb1.KB_114 as tb1_KB_114"
        SQL &= ",tb1.KB_115 as tb1_KB_115"
        SQL &= ",tb1.KB_116 as tb1_KB_116"
        SQL &= ",tb1.KB_121 as tb1_KB_121"
        SQL &= ",tb1.KB_122 as tb1_KB_122"
        SQL &= ",tb1.KB_123 as tb1_KB_123"
        SQL &= ",tb1.KB_124 as tb1_KB_124"
        SQL &= ",tb1.KB_125 as tb1_KB_125"
        SQL &= ",tb1.KB_126 as tb1_KB_126"
        SQL &= ",tb1.KB_131 as tb1_KB_131"
        SQL &= ",tb1.KB_132 as tb1_KB_132"
        SQL &= ",tb1.KB_133 as tb1_KB_133"
        SQL &= ",tb1.KB_134 as tb1_KB_134"
        SQL &= ",tb1.KB_135 as tb1_KB_135"
        SQL &= ",tb1.KB_136 as tb1_KB_136"
        SQL &= ",tb1.KB_141 as tb1_KB_141"
        SQL &= ",tb1.KB_142 as tb1_KB_142"
        SQL &= ",tb1.KB_143 as tb1_KB_143"
        SQL &= ",tb1.KB_144 as tb1_KB_144"
        SQL &= ",tb1.KB_145 as tb1_KB_145"
        SQL &= ",tb1.KB_146 as tb1_KB_146"
        SQL &= ",tb1.KB_151 as tb1_KB_151"
        SQL &= ",tb1.KB_152 as tb1_KB_152"
        SQL &= ",tb1.KB_153 as tb1_KB_153"
        SQL &= ",tb1.KB_154 as tb1_KB_154"
        SQL &= ",tb1.KB_155 as tb1_KB_155"
        SQL &= ",tb1.KB_156 as tb1_KB_156"
        SQL &= ",tb1.KB_161 as tb1_KB_161"
        SQL &= ",tb1.KB_162 as tb1_KB_162"
        SQL &= ",tb1.KB_163 as tb1_KB_163"
        SQL &= ",tb1.KB_164 as tb1_KB_164"
        SQL &= ",tb1.KB_165 as tb1_KB_165"
        SQL &= ",tb1.KB_166 as tb1_KB_166"
        SQL &= ",tb1.KB_171 as tb1_KB_171"
        SQL &= ",tb1.KB_172 as tb1_KB_172"
        SQL &= ",tb1.KB_173 as tb1_KB_173"
        SQL &= ",tb1.KB_174 as tb1_KB_174"
        SQL &= ",tb1.KB_175 as tb1_KB_175"
        SQL &= ",tb1.KB_176 as tb1_KB_176"
        SQL &= ",tb1.KB_181 as tb1_KB_181"
        SQL &= ",tb1.KB_182 as tb1_KB_182"
        SQL &= ",tb1.KB_183 as tb1_KB_183"
        SQL &= ",tb1.KB_184 as tb1_KB_184"
        SQL &= ",tb1.KB_185 as tb1_KB_185"
        SQL &= ",tb1.KB_186 as tb1_KB_186"
        ' Ten 19 closes the KB_01 list. KB_194 to KB_196 is the 20th and last KB_01 triple the
        ' loop recomputes.
        SQL &= ",tb1.KB_191 as tb1_KB_191"
        SQL &= ",tb1.KB_192 as tb1_KB_192"
        SQL &= ",tb1.KB_193 as tb1_KB_193"
        SQL &= ",tb1.KB_194 as tb1_KB_194"
        SQL &= ",tb1.KB_195 as tb1_KB_195"
        SQL &= ",tb1.KB_196 as tb1_KB_196"

        ' KB_02's figures occupy tens 20 to 23 with the same two-triples-per-ten layout as KB_01,
        ' giving 8 triples and 24 columns.
        SQL &= ",tb2.KB_201 as tb2_KB_201"
        SQL &= ",tb2.KB_202 as tb2_KB_202"
        SQL &= ",tb2.KB_203 as tb2_KB_203"
        SQL &= ",tb2.KB_204 as tb2_KB_204"
        SQL &= ",tb2.KB_205 as tb2_KB_205"
        SQL &= ",tb2.KB_206 as tb2_KB_206"
        SQL &= ",tb2.KB_211 as tb2_KB_211"
        SQL &= ",tb2.KB_212 as tb2_KB_212"
        SQL &= ",tb2.KB_213 as tb2_KB_213"
        SQL &= ",tb2.KB_214 as tb2_KB_214"
        SQL &= ",tb2.KB_215 as tb2_KB_215"
        SQL &= ",tb2.KB_216 as tb2_KB_216"
        SQL &= ",tb2.KB_221 as tb2_KB_221"
        SQL &= ",tb2.KB_222 as tb2_KB_222"
        SQL &= ",tb2.KB_223 as tb2_KB_223"
        SQL &= ",tb2.KB_224 as tb2_KB_224"
        SQL &= ",tb2.KB_225 as tb2_KB_225"
        SQL &= ",tb2.KB_226 as tb2_KB_226"
        SQL &= ",tb2.KB_231 as tb2_KB_231"
        SQL &= ",tb2.KB_232 as tb2_KB_232"
        SQL &= ",tb2.KB_233 as tb2_KB_233"
        SQL &= ",tb2.KB_234 as tb2_KB_234"
        SQL &= ",tb2.KB_235 as tb2_KB_235"
        SQL &= ",tb2.KB_236 as tb2_KB_236"

        ' KB_03 starts at ten 24 with three triples per ten (x1–x3, x4–x6, x7–x9) and keeps that
        ' layout through ten 31, which makes 24 triples.
        SQL &= ",tb3.KB_241 as tb3_KB_241"
        SQL &= ",tb3.KB_242 as tb3_KB_242"
        SQL &= ",tb3.KB_243 as tb3_KB_243"
        SQL &= ",tb3.KB_244 as tb3_KB_244"
        SQL &= ",tb3.KB_245 as tb3_KB_245"
        SQL &= ",tb3.KB_246 as tb3_KB_246"
        SQL &= ",tb3.KB_247 as tb3_KB_247"
        SQL &= ",tb3.KB_248 as tb3_KB_248"
        SQL &= ",tb3.KB_249 as tb3_KB_249"
        SQL &= ",tb3.KB_251 as tb3_KB_251"
        SQL &= ",tb3.KB_252 as tb3_KB_252"
        SQL &= ",tb3.KB_253 as tb3_KB_253"
        SQL &= ",tb3.KB_254 as tb3_KB_254"
        SQL &= ",tb3.KB_255 as tb3_KB_255"
        SQL &= ",tb3.KB_256 as tb3_KB_256"
        SQL &= ",tb3.KB_257 as tb3_KB_257"
        SQL &= ",tb3.KB_258 as tb3_KB_258"
        SQL &= ",tb3.KB_259 as tb3_KB_259"
        SQL &= ",tb3.KB_261 as tb3_KB_261"
        SQL &= ",tb3.KB_262 as tb3_KB_262"
        SQL &= ",tb3.KB_263 as tb3_KB_263"
        SQL &= ",tb3.KB_264 as tb3_KB_264"
        SQL &= ",tb3.KB_265 as tb3_KB_265"
        SQL &= ",tb3.KB_266 as tb3_KB_266"
        SQL &= ",tb3.KB_267 as tb3_KB_267"
        SQL &= ",tb3.KB_268 as tb3_KB_268"
        SQL &= ",tb3.KB_269 as tb3_KB_269"
        SQL &= ",tb3.KB_271 as tb3_KB_271"
        SQL &= ",tb3.KB_272 as tb3_KB_272"
        SQL &= ",tb3.KB_273 as tb3_KB_273"
        SQL &= ",tb3.KB_274 as tb3_KB_274"
        SQL &= ",tb3.KB_275 as tb3_KB_275"
        SQL &= ",tb3.KB_276 as tb3_KB_276"
        SQL &= ",tb3.KB_277 as tb3_KB_277"
        SQL &= ",tb3.KB_278 as tb3_KB_278"
        SQL &= ",tb3.KB_279 as tb3_KB_279"
        SQL &= ",tb3.KB_281 as tb3_KB_281"
        SQL &= ",tb3.KB_282 as tb3_KB_282"
        SQL &= ",tb3.KB_283 as tb3_KB_283"
        SQL &= ",tb3.KB_284 as tb3_KB_284"
        SQL &= ",tb3.KB_285 as tb3_KB_285"
        SQL &= ",tb3.KB_286 as tb3_KB_286"
        SQL &= ",tb3.KB_287 as tb3_KB_287"
        SQL &= ",tb3.KB_288 as tb3_KB_288"
        SQL &= ",tb3.KB_289 as tb3_KB_289"
        SQL &= ",tb3.KB_291 as tb3_KB_291"
        SQL &= ",tb3.KB_292 as tb3_KB_292"
        SQL &= ",tb3.KB_293 as tb3_KB_293"
        SQL &= ",tb3.KB_294 as tb3_KB_294"
        SQL &= ",tb3.KB_295 as tb3_KB_295"
        SQL &= ",tb3.KB_296 as tb3_KB_296"
        SQL &= ",tb3.KB_297 as tb3_KB_297"
        SQL &= ",tb3.KB_298 as tb3_KB_298"
        SQL &= ",tb3.KB_299 as tb3_KB_299"
        SQL &= ",tb3.KB_301 as tb3_KB_301"
        SQL &= ",tb3.KB_302 as tb3_KB_302"
        SQL &= ",tb3.KB_303 as tb3_KB_303"
        SQL &= ",tb3.KB_304 as tb3_KB_304"
        SQL &= ",tb3.KB_305 as tb3_KB_305"
        SQL &= ",tb3.KB_306 as tb3_KB_306"
        SQL &= ",tb3.KB_307 as tb3_KB_307"
        SQL &= ",tb3.KB_308 as tb3_KB_308"
        SQL &= ",tb3.KB_309 as tb3_KB_309"
        SQL &= ",tb3.KB_311 as tb3_KB_311"
        SQL &= ",tb3.KB_312 as tb3_KB_312"
        SQL &= ",tb3.KB_313 as tb3_KB_313"
        SQL &= ",tb3.KB_314 as tb3_KB_314"
        SQL &= ",tb3.KB_315 as tb3_KB_315"
        SQL &= ",tb3.KB_316 as tb3_KB_316"
        SQL &= ",tb3.KB_317 as tb3_KB_317"
        SQL &= ",tb3.KB_318 as tb3_KB_318"
        SQL &= ",tb3.KB_319 as tb3_KB_319"
        ' From here KB_03 has two triples per ten, x4–x6 and x7–x9, through ten 43. That adds 24
        ' triples for 48 in all. Columns such as KB_321 to KB_323 are not in this list, so this
        ' method neither reads nor writes them.
        SQL &= ",tb3.KB_324 as tb3_KB_324"
        SQL &= ",tb3.KB_325 as tb3_KB_325"
        SQL &= ",tb3.KB_326 as tb3_KB_326"
        SQL &= ",tb3.KB_327 as tb3_KB_327"
        SQL &= ",tb3.KB_328 as tb3_KB_328"
        SQL &= ",tb3.KB_329 as tb3_KB_329"
        SQL &= ",tb3.KB_334 as tb3_KB_334"
        SQL &= ",tb3.KB_335 as tb3_KB_335"
        SQL &= ",tb3.KB_336 as tb3_KB_336"
        SQL &= ",tb3.KB_337 as tb3_KB_337"
        SQL &= ",tb3.KB_338 as tb3_KB_338"
        SQL &= ",tb3.KB_339 as tb3_KB_339"
        SQL &= ",tb3.KB_344 as tb3_KB_344"
        SQL &= ",tb3.KB_345 as tb3_KB_345"
        SQL &= ",tb3.KB_346 as tb3_KB_346"
        SQL &= ",tb3.KB_347 as tb3_KB_347"
        SQL &= ",tb3.KB_348 as tb3_KB_348"
        SQL &= ",tb3.KB_349 as tb3_KB_349"
        SQL &= ",tb3.KB_354 as tb3_KB_354"
        SQL &= ",tb3.KB_355 as tb3_KB_355"
        SQL &= ",tb3.KB_356 as tb3_KB_356"
        SQL &= ",tb3.KB_357 as tb3_KB_357"
        SQL &= ",tb3.KB_358 as tb3_KB_358"
        SQL &= ",tb3.KB_359 as tb3_KB_359"
        SQL &= ",tb3.KB_364 as tb3_KB_364"
        SQL &= ",tb3.KB_365 as tb3_KB_365"
        SQL &= ",tb3.KB_366 as tb3_KB_366"
        SQL &= ",tb3.KB_367 as tb3_KB_367"
        SQL &= ",tb3.KB_368 as tb3_KB_368"
        SQL &= ",tb3.KB_369 as tb3_KB_369"
        SQL &= ",tb3.KB_374 as tb3_KB_374"
        SQL &= ",tb3.KB_375 as tb3_KB_375"
        SQL &= ",tb3.KB_376 as tb3_KB_376"
        SQL &= ",tb3.KB_377 as tb3_KB_377"
        SQL &= ",tb3.KB_378 as tb3_KB_378"
        SQL &= ",tb3.KB_379 as tb3_KB_379"
        SQL &= ",tb3.KB_384 as tb3_KB_384"
        SQL &= ",tb3.KB_385 as tb3_KB_385"
        SQL &= ",tb3.KB_386 as tb3_KB_386"
        SQL &= ",tb3.KB_387 as tb3_KB_387"
        SQL &= ",tb3.KB_388 as tb3_KB_388"
        SQL &= ",tb3.KB_389 as tb3_KB_389"
        SQL &= ",tb3.KB_394 as tb3_KB_394"
        SQL &= ",tb3.KB_395 as tb3_KB_395"
        SQL &= ",tb3.KB_396 as tb3_KB_396"
        SQL &= ",tb3.KB_397 as tb3_KB_397"
        SQL &= ",tb3.KB_398 as tb3_KB_398"
        SQL &= ",tb3.KB_399 as tb3_KB_399"
        SQL &= ",tb3.KB_404 as tb3_KB_404"
        SQL &= ",tb3.KB_405 as tb3_KB_405"
        SQL &= ",tb3.KB_406 as tb3_KB_406"
        SQL &= ",tb3.KB_407 as tb3_KB_407"
        SQL &= ",tb3.KB_408 as tb3_KB_408"
        SQL &= ",tb3.KB_409 as tb3_KB_409"
        SQL &= ",tb3.KB_414 as tb3_KB_414"
        SQL &= ",tb3.KB_415 as tb3_KB_415"
        SQL &= ",tb3.KB_416 as tb3_KB_416"
        SQL &= ",tb3.KB_417 as tb3_KB_417"
        SQL &= ",tb3.KB_418 as tb3_KB_418"
        SQL &= ",tb3.KB_419 as tb3_KB_419"
        SQL &= ",tb3.KB_424 as tb3_KB_424"
        SQL &= ",tb3.KB_425 as tb3_KB_425"
        SQL &= ",tb3.KB_426 as tb3_KB_426"
        SQL &= ",tb3.KB_427 as tb3_KB_427"
        SQL &= ",tb3.KB_428 as tb3_KB_428"
        SQL &= ",tb3.KB_429 as tb3_KB_429"
        SQL &= ",tb3.KB_434 as tb3_KB_434"
        SQL &= ",tb3.KB_435 as tb3_KB_435"
        SQL &= ",tb3.KB_436 as tb3_KB_436"
        SQL &= ",tb3.KB_437 as tb3_KB_437"
        SQL &= ",tb3.KB_438 as tb3_KB_438"
        SQL &= ",tb3.KB_439 as tb3_KB_439"
        ' KB_901 to KB_903, SEL and CDATE are fetched with the row, but none of them appears in
        ' the KB_03 SET list, so the UPDATE leaves them as stored.
        SQL &= ",tb3.KB_901 as tb3_KB_901"
        SQL &= ",tb3.KB_902 as tb3_KB_902"
        SQL &= ",tb3.KB_903 as tb3_KB_903"
        SQL &= ",tb3.SEL as tb3_SEL"
        SQL &= ",tb3.CDATE as tb3_CDATE"

        ' These are inner joins. A KB_01 row with no partner in KB_02 or KB_03 for the same NENDO,
        ' TUKI, TCD, HCD and 帳票区分 is not recalculated, and neither are its partners.
        SQL &= " from KB_01 as tb1"
        ' DIV is not a join key. If several KB_01 rows share the other five keys, each pairing
        ' becomes its own result row. The same KB_02 and KB_03 rows are then updated once per
        ' pairing, and the last write wins.
        SQL &= " inner join KB_02 as tb2 on tb1.NENDO =  tb2.NENDO and tb1.TUKI =  tb2.TUKI and tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.帳票区分 =  tb2.帳票区分"
        ' All three joins hang off tb1. A KB_01 row matched by two KB_02 rows and three KB_03 rows
        ' yields 1 × 2 × 3 = 6 result rows, and its KB_01 UPDATE runs six times. The values are
        ' the same each time, because its openings and amounts come only from tb1 and the previous
        ' month.
        SQL &= " inner join KB_03 as tb3 on tb1.NENDO =  tb3.NENDO and tb1.TUKI =  tb3.TUKI and tb1.TCD =  tb3.TCD and tb1.HCD =  tb3.HCD and tb1.帳票区分 =  tb3.帳票区分"

        ' TCD and HCD are compared as numbers without quotes. NENDO and TUKI are compared against
        ' quoted literals built from the string forms of gﾈﾝﾄﾞ and gﾈﾝｹﾞﾂ, so the database must
        ' accept that format. The repeated key equalities restate the join conditions and don't
        ' change the result.
        SQL &= "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString &
            "  and  tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString &
            "  and  tb1.NENDO =  '" & gﾈﾝﾄﾞ & "'" &
            " and  tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'" &
            " and  tb1.NENDO = tb2.NENDO" &
            " and  tb1.NENDO = tb3.NENDO" &
            " and  tb1.TUKI = tb2.TUKI" &
            " and  tb1.TUKI = tb3.TUKI" &
            " and  tb1.TCD = tb2.TCD" &
            " and  tb1.TCD = tb3.TCD" &
            " and  tb1.HCD = tb2.HCD" &
            " and  tb1.HCD = tb3.HCD" &
            " and  tb1.帳票区分 = tb2.帳票区分" &
            " and  tb1.帳票区分 = tb3.帳票区分"

        ' One Try covers running the query, reading each row and sending each UPDATE. A failure at
        ' any of those steps reaches the same Catch and stops the run at that point.
        Try

            ' The reader stays open for the whole loop while the UPDATEs go through db.ExecuteSql.
            ' The Finally block disposes it on every exit path.
            OdbcRd = db.ExecuteSql2(SQL)

            ' This one variable holds all three statements for a row. Each table's statement
            ' starts with a plain assignment, which discards the previous text before the next
            ' statement is built.
            Dim UpdSQL As String

            ' With no matching rows, nothing is written and the method still returns True.
            If OdbcRd.HasRows Then

                ' Each Read moves to the next joined row and returns False after the last one,
                ' which ends the loop. Rows are handled one at a time: all lookups first, then the
                ' three writes.
                Do While OdbcRd.Read

                    ' This is the target month's number: a gﾈﾝｹﾞﾂ in April formats as "04" and
                    ' gives 4. It and ZENTUKI depend only on gﾈﾝｹﾞﾂ, so they are the same for
                    ' every row.
                    Dim lngwk As Decimal = CDec(gﾈﾝｹﾞﾂ.ToString("MM"))
                    ' This is the previous month used by the carry-forward lookups. A January
                    ' gﾈﾝｹﾞﾂ gives December of the previous calendar year. A 31st is clamped to
                    ' the last day of the shorter month, so 31 March becomes 28 or 29 February.
                    ' Only TUKI moves back; the lookups keep this row's NENDO.
                    Dim ZENTUKI As Date = DateAdd("m", -1, gﾈﾝｹﾞﾂ)
                    ' Converting to Date raises on NULL or on a non-date value. The exception goes
                    ' to the Catch and stops the whole run, including rows not yet reached.
                    Dim NENDO As Date = OdbcRd("tb1_NENDO")
                    Dim TUKI As Date = OdbcRd("tb1_TUKI")
                    ' DIV = 0 only when the target month is 4 and the first four characters of
                    ' NENDO's and TUKI's string forms are equal. In that case the stored openings
                    ' are kept. In every other case DIV = 1, and each opening is replaced by last
                    ' month's closing; for example, any target month of 5 gives DIV = 1. Both
                    ' string forms need at least four characters, or Substring raises. The test
                    ' only means "same year" if those strings start with the year.
                    Dim DIV As Decimal = If(OdbcRd("tb1_NENDO").ToString.Substring(0, 4) = OdbcRd("tb1_TUKI").ToString.Substring(0, 4) And lngwk = 4, 0, 1)
                    ' TCD and HCD are converted to Decimal here and turned back into text for the
                    ' lookup filters. Like the Date columns above, the conversion raises on NULL.
                    Dim TCD As Decimal = OdbcRd("tb1_TCD")
                    Dim HCD As Decimal = OdbcRd("tb1_HCD")
                    ' This is the row's stored DIV from KB_01, separate from the computed DIV
                    ' above. It filters the previous-month lookups in all three tables, so the
                    ' KB_02 and KB_03 lookups also use this KB_01 value.
                    Dim DIV2 As Decimal = OdbcRd("tb1_DIV")

                    ' Each opening is either last month's closing or the stored value. Last
                    ' month's closing is the column two higher in the same triple (KB_103 for
                    ' KB_101), read through Refer2. The If operator evaluates only the chosen
                    ' branch, so no lookup runs when DIV = 0. When DIV = 1, one row costs 76
                    ' lookups: 20 in KB_01, 8 in KB_02 and 48 in KB_03. The looked-up value is
                    ' converted to Decimal, and a value that doesn't convert raises and ends the
                    ' run through the Catch.
                    Dim KB_101 As Decimal = If(DIV = 1, Refer2("KB_01", "KB_103", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb1_KB_101"))
                    ' The month's amount is always taken from the stored value and never looked
                    ' up. A NULL here cannot convert to Decimal and aborts the whole run.
                    Dim KB_102 As Decimal = OdbcRd("tb1_KB_102")
                    ' NENDO and ZENTUKI enter each filter through VB's Date-to-String conversion.
                    ' It follows the current culture's short date format and adds the time only
                    ' when it is not midnight, so the lookup matches last month's row only if the
                    ' database reads that text as the stored value. If DIV = 1 and Refer2 yields
                    ' last month's KB_106 = 200, KB_104 becomes 200 whatever was stored.
                    Dim KB_104 As Decimal = If(DIV = 1, Refer2("KB_01", "KB_106", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb1_KB_104"))
                    ' Amounts are copied from this month's row and never overwritten. The UPDATE
                    ' below has no KB_102, KB_105 or other amount in its SET list.
                    Dim KB_105 As Decimal = OdbcRd("tb1_KB_105")
                    ' Within a triple the opening and its lookup source differ by two. KB_111
                    ' takes last month's KB_113, not KB_112, which is last month's amount rather
                    ' than its closing.
                    Dim KB_111 As Decimal = If(DIV = 1, Refer2("KB_01", "KB_113", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb1_KB_111"))
                    Dim KB_112 As Decimal = OdbcRd("tb1_KB_112")
                    ' KB_114 reads last month's KB_116. If that lookup yields 0 when DIV = 1, the
                    ' row opens at 0 and the closing written below equals this month's amount
                    ' alone.
                    Dim KB_114 As Decimal = If(DIV = 1, Refer2("KB_01", "KB_116", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb1_KB_114"))
                    Dim KB_115 As Decimal = OdbcRd("tb1_KB_115")
                    Dim KB_121 As Decimal = If(DIV = 1, Refer2("KB_01", "KB_123", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb1_KB_121"))
                    Dim KB_122 As Decimal = OdbcRd("tb1_KB_122")
                    Dim KB_124 As Decimal = If(DIV = 1, Refer2("KB_01", "KB_126", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb1_KB_124"))
                    Dim KB_125 As Decimal = OdbcRd("tb1_KB_125")
                    Dim KB_131 As Decimal = If(DIV = 1, Refer2("KB_01", "KB_133", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb1_KB_131"))
                    Dim KB_132 As Decimal = OdbcRd("tb1_KB_132")
                    Dim KB_134 As Decimal = If(DIV = 1, Refer2("KB_01", "KB_136", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb1_KB_134"))
                    Dim KB_135 As Decimal = OdbcRd("tb1_KB_135")
                    Dim KB_141 As Decimal = If(DIV = 1, Refer2("KB_01", "KB_143", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb1_KB_141"))
                    Dim KB_142 As Decimal = OdbcRd("tb1_KB_142")
                    Dim KB_144 As Decimal = If(DIV = 1, Refer2("KB_01", "KB_146", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb1_KB_144"))
                    Dim KB_145 As Decimal = OdbcRd("tb1_KB_145")
                    ' In ten 15, KB_151 and KB_154 read KB_153 and KB_156 with an identical
                    ' filter. Each lookup fetches a different column under the same previous-month
                    ' conditions.
                    Dim KB_151 As Decimal = If(DIV = 1, Refer2("KB_01", "KB_153", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb1_KB_151"))
                    Dim KB_152 As Decimal = OdbcRd("tb1_KB_152")
                    Dim KB_154 As Decimal = If(DIV = 1, Refer2("KB_01", "KB_156", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb1_KB_154"))
                    Dim KB_155 As Decimal = OdbcRd("tb1_KB_155")
                    Dim KB_161 As Decimal = If(DIV = 1, Refer2("KB_01", "KB_163", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb1_KB_161"))
                    Dim KB_162 As Decimal = OdbcRd("tb1_KB_162")
                    Dim KB_164 As Decimal = If(DIV = 1, Refer2("KB_01", "KB_166", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb1_KB_164"))
                    Dim KB_165 As Decimal = OdbcRd("tb1_KB_165")
                    Dim KB_171 As Decimal = If(DIV = 1, Refer2("KB_01", "KB_173", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb1_KB_171"))
                    Dim KB_172 As Decimal = OdbcRd("tb1_KB_172")
                    Dim KB_174 As Decimal = If(DIV = 1, Refer2("KB_01", "KB_176", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb1_KB_174"))
                    Dim KB_175 As Decimal = OdbcRd("tb1_KB_175")
                    Dim KB_181 As Decimal = If(DIV = 1, Refer2("KB_01", "KB_183", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb1_KB_181"))
                    Dim KB_182 As Decimal = OdbcRd("tb1_KB_182")
                    Dim KB_184 As Decimal = If(DIV = 1, Refer2("KB_01", "KB_186", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb1_KB_184"))
                    Dim KB_185 As Decimal = OdbcRd("tb1_KB_185")
                    Dim KB_191 As Decimal = If(DIV = 1, Refer2("KB_01", "KB_193", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb1_KB_191"))
                    Dim KB_192 As Decimal = OdbcRd("tb1_KB_192")
                    ' KB_194 takes last month's KB_196. This is the final KB_01 opening, and after
                    ' it the KB_01 figures for the row are complete.
                    Dim KB_194 As Decimal = If(DIV = 1, Refer2("KB_01", "KB_196", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb1_KB_194"))
                    Dim KB_195 As Decimal = OdbcRd("tb1_KB_195")

                    ' KB_02 follows the same triple pattern as KB_01: opening 201, amount 202,
                    ' closing 203, and so on up to 234–236. Its lookups read KB_02's own closing
                    ' columns.
                    Dim KB_201 As Decimal = If(DIV = 1, Refer2("KB_02", "KB_203", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb2_KB_201"))
                    ' KB_02's amounts come from the tb2 aliases. Its openings still depend on DIV
                    ' and DIV2, which both come from the KB_01 side of the join.
                    Dim KB_202 As Decimal = OdbcRd("tb2_KB_202")
                    Dim KB_204 As Decimal = If(DIV = 1, Refer2("KB_02", "KB_206", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb2_KB_204"))
                    Dim KB_205 As Decimal = OdbcRd("tb2_KB_205")
                    ' In ten 21 of KB_02, KB_211 and KB_214 read last month's KB_213 and KB_216.
                    ' The filter is the same as for the KB_01 lookups; only the table name
                    ' changes.
                    Dim KB_211 As Decimal = If(DIV = 1, Refer2("KB_02", "KB_213", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb2_KB_211"))
                    Dim KB_212 As Decimal = OdbcRd("tb2_KB_212")
                    Dim KB_214 As Decimal = If(DIV = 1, Refer2("KB_02", "KB_216", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb2_KB_214"))
                    Dim KB_215 As Decimal = OdbcRd("tb2_KB_215")
                    Dim KB_221 As Decimal = If(DIV = 1, Refer2("KB_02", "KB_223", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb2_KB_221"))
                    Dim KB_222 As Decimal = OdbcRd("tb2_KB_222")
                    Dim KB_224 As Decimal = If(DIV = 1, Refer2("KB_02", "KB_226", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb2_KB_224"))
                    Dim KB_225 As Decimal = OdbcRd("tb2_KB_225")
                    Dim KB_231 As Decimal = If(DIV = 1, Refer2("KB_02", "KB_233", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb2_KB_231"))
                    Dim KB_232 As Decimal = OdbcRd("tb2_KB_232")
                    ' KB_234 from last month's KB_236 is the eighth and last KB_02 opening.
                    Dim KB_234 As Decimal = If(DIV = 1, Refer2("KB_02", "KB_236", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb2_KB_234"))
                    Dim KB_235 As Decimal = OdbcRd("tb2_KB_235")

                    ' KB_03 triples step by three within each ten (241–243, 244–246, 247–249) up
                    ' to 317–319. From 324 on, each ten holds only two triples: x4–x6 and x7–x9. A
                    ' triple added to the SELECT must also be added here and in the UPDATE, with
                    ' matching numbers.
                    Dim KB_241 As Decimal = If(DIV = 1, Refer2("KB_03", "KB_243", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb3_KB_241"))
                    ' KB_242 is read directly, like every middle member of a triple. With last
                    ' month's KB_243 = 500 and KB_242 = −40, the row ends with KB_241 = 500 and
                    ' KB_243 = 460.
                    Dim KB_242 As Decimal = OdbcRd("tb3_KB_242")
                    Dim KB_244 As Decimal = If(DIV = 1, Refer2("KB_03", "KB_246", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb3_KB_244"))
                    Dim KB_245 As Decimal = OdbcRd("tb3_KB_245")
                    ' KB_247 to KB_249 is the x7–x9 triple that KB_01 and KB_02 do not have. Its
                    ' opening reads last month's KB_249.
                    Dim KB_247 As Decimal = If(DIV = 1, Refer2("KB_03", "KB_249", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb3_KB_247"))
                    Dim KB_248 As Decimal = OdbcRd("tb3_KB_248")
                    ' Ten 25 starts again at x1, so KB_251 reads KB_253. The third triple of a ten
                    ' ends at x9, so no x0 column such as KB_250 appears between tens.
                    Dim KB_251 As Decimal = If(DIV = 1, Refer2("KB_03", "KB_253", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb3_KB_251"))
                    Dim KB_252 As Decimal = OdbcRd("tb3_KB_252")
                    Dim KB_254 As Decimal = If(DIV = 1, Refer2("KB_03", "KB_256", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb3_KB_254"))
                    Dim KB_255 As Decimal = OdbcRd("tb3_KB_255")
                    Dim KB_257 As Decimal = If(DIV = 1, Refer2("KB_03", "KB_259", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb3_KB_257"))
                    Dim KB_258 As Decimal = OdbcRd("tb3_KB_258")
                    Dim KB_261 As Decimal = If(DIV = 1, Refer2("KB_03", "KB_263", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb3_KB_261"))
                    Dim KB_262 As Decimal = OdbcRd("tb3_KB_262")
                    ' In ten 26, the three openings KB_261, KB_264 and KB_267 read last month's
                    ' KB_263, KB_266 and KB_269.
                    Dim KB_264 As Decimal = If(DIV = 1, Refer2("KB_03", "KB_266", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb3_KB_264"))
                    Dim KB_265 As Decimal = OdbcRd("tb3_KB_265")
                    Dim KB_267 As Decimal = If(DIV = 1, Refer2("KB_03", "KB_269", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb3_KB_267"))
                    Dim KB_268 As Decimal = OdbcRd("tb3_KB_268")
                    Dim KB_271 As Decimal = If(DIV = 1, Refer2("KB_03", "KB_273", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb3_KB_271"))
                    Dim KB_272 As Decimal = OdbcRd("tb3_KB_272")
                    Dim KB_274 As Decimal = If(DIV = 1, Refer2("KB_03", "KB_276", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb3_KB_274"))
                    Dim KB_275 As Decimal = OdbcRd("tb3_KB_275")
                    Dim KB_277 As Decimal = If(DIV = 1, Refer2("KB_03", "KB_279", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb3_KB_277"))
                    Dim KB_278 As Decimal = OdbcRd("tb3_KB_278")
                    Dim KB_281 As Decimal = If(DIV = 1, Refer2("KB_03", "KB_283", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb3_KB_281"))
                    Dim KB_282 As Decimal = OdbcRd("tb3_KB_282")
                    Dim KB_284 As Decimal = If(DIV = 1, Refer2("KB_03", "KB_286", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb3_KB_284"))
                    Dim KB_285 As Decimal = OdbcRd("tb3_KB_285")
                    Dim KB_287 As Decimal = If(DIV = 1, Refer2("KB_03", "KB_289", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb3_KB_287"))
                    Dim KB_288 As Decimal = OdbcRd("tb3_KB_288")
                    Dim KB_291 As Decimal = If(DIV = 1, Refer2("KB_03", "KB_293", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb3_KB_291"))
                    Dim KB_292 As Decimal = OdbcRd("tb3_KB_292")
                    Dim KB_294 As Decimal = If(DIV = 1, Refer2("KB_03", "KB_296", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb3_KB_294"))
                    Dim KB_295 As Decimal = OdbcRd("tb3_KB_295")
                    Dim KB_297 As Decimal = If(DIV = 1, Refer2("KB_03", "KB_299", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb3_KB_297"))
                    Dim KB_298 As Decimal = OdbcRd("tb3_KB_298")
                    Dim KB_301 As Decimal = If(DIV = 1, Refer2("KB_03", "KB_303", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb3_KB_301"))
                    Dim KB_302 As Decimal = OdbcRd("tb3_KB_302")
                    Dim KB_304 As Decimal = If(DIV = 1, Refer2("KB_03", "KB_306", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb3_KB_304"))
                    Dim KB_305 As Decimal = OdbcRd("tb3_KB_305")
                    Dim KB_307 As Decimal = If(DIV = 1, Refer2("KB_03", "KB_309", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb3_KB_307"))
                    Dim KB_308 As Decimal = OdbcRd("tb3_KB_308")
                    Dim KB_311 As Decimal = If(DIV = 1, Refer2("KB_03", "KB_313", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb3_KB_311"))
                    Dim KB_312 As Decimal = OdbcRd("tb3_KB_312")
                    Dim KB_314 As Decimal = If(DIV = 1, Refer2("KB_03", "KB_316", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb3_KB_314"))
                    Dim KB_315 As Decimal = OdbcRd("tb3_KB_315")
                    ' KB_317 to KB_319 is the last three-per-ten triple of KB_03. The next opening
                    ' jumps to KB_324.
                    Dim KB_317 As Decimal = If(DIV = 1, Refer2("KB_03", "KB_319", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb3_KB_317"))
                    Dim KB_318 As Decimal = OdbcRd("tb3_KB_318")
                    ' From ten 32 on, only the x4 and x7 openings exist: KB_324 reads last month's
                    ' KB_326, and KB_327 reads KB_329.
                    Dim KB_324 As Decimal = If(DIV = 1, Refer2("KB_03", "KB_326", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb3_KB_324"))
                    Dim KB_325 As Decimal = OdbcRd("tb3_KB_325")
                    Dim KB_327 As Decimal = If(DIV = 1, Refer2("KB_03", "KB_329", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb3_KB_327"))
                    Dim KB_328 As Decimal = OdbcRd("tb3_KB_328")
                    Dim KB_334 As Decimal = If(DIV = 1, Refer2("KB_03", "KB_336", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb3_KB_334"))
                    Dim KB_335 As Decimal = OdbcRd("tb3_KB_335")
                    Dim KB_337 As Decimal = If(DIV = 1, Refer2("KB_03", "KB_339", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb3_KB_337"))
                    Dim KB_338 As Decimal = OdbcRd("tb3_KB_338")
                    ' Ten 34 holds only KB_344–346 and KB_347–349. No KB_341 is read or written.
                    Dim KB_344 As Decimal = If(DIV = 1, Refer2("KB_03", "KB_346", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb3_KB_344"))
                    Dim KB_345 As Decimal = OdbcRd("tb3_KB_345")
                    Dim KB_347 As Decimal = If(DIV = 1, Refer2("KB_03", "KB_349", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb3_KB_347"))
                    Dim KB_348 As Decimal = OdbcRd("tb3_KB_348")
                    Dim KB_354 As Decimal = If(DIV = 1, Refer2("KB_03", "KB_356", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb3_KB_354"))
                    Dim KB_355 As Decimal = OdbcRd("tb3_KB_355")
                    Dim KB_357 As Decimal = If(DIV = 1, Refer2("KB_03", "KB_359", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb3_KB_357"))
                    Dim KB_358 As Decimal = OdbcRd("tb3_KB_358")
                    Dim KB_364 As Decimal = If(DIV = 1, Refer2("KB_03", "KB_366", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb3_KB_364"))
                    Dim KB_365 As Decimal = OdbcRd("tb3_KB_365")
                    Dim KB_367 As Decimal = If(DIV = 1, Refer2("KB_03", "KB_369", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb3_KB_367"))
                    Dim KB_368 As Decimal = OdbcRd("tb3_KB_368")
                    Dim KB_374 As Decimal = If(DIV = 1, Refer2("KB_03", "KB_376", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb3_KB_374"))
                    Dim KB_375 As Decimal = OdbcRd("tb3_KB_375")
                    Dim KB_377 As Decimal = If(DIV = 1, Refer2("KB_03", "KB_379", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb3_KB_377"))
                    Dim KB_378 As Decimal = OdbcRd("tb3_KB_378")
                    Dim KB_384 As Decimal = If(DIV = 1, Refer2("KB_03", "KB_386", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb3_KB_384"))
                    Dim KB_385 As Decimal = OdbcRd("tb3_KB_385")
                    Dim KB_387 As Decimal = If(DIV = 1, Refer2("KB_03", "KB_389", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb3_KB_387"))
                    Dim KB_388 As Decimal = OdbcRd("tb3_KB_388")
                    Dim KB_394 As Decimal = If(DIV = 1, Refer2("KB_03", "KB_396", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb3_KB_394"))
                    Dim KB_395 As Decimal = OdbcRd("tb3_KB_395")
                    Dim KB_397 As Decimal = If(DIV = 1, Refer2("KB_03", "KB_399", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb3_KB_397"))
                    Dim KB_398 As Decimal = OdbcRd("tb3_KB_398")
                    ' Ten 40 follows the same two-triple rule. The filter text is rebuilt for
                    ' every lookup, although within one row it is the same text each time.
                    Dim KB_404 As Decimal = If(DIV = 1, Refer2("KB_03", "KB_406", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb3_KB_404"))
                    Dim KB_405 As Decimal = OdbcRd("tb3_KB_405")
                    Dim KB_407 As Decimal = If(DIV = 1, Refer2("KB_03", "KB_409", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb3_KB_407"))
                    Dim KB_408 As Decimal = OdbcRd("tb3_KB_408")
                    Dim KB_414 As Decimal = If(DIV = 1, Refer2("KB_03", "KB_416", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb3_KB_414"))
                    Dim KB_415 As Decimal = OdbcRd("tb3_KB_415")
                    Dim KB_417 As Decimal = If(DIV = 1, Refer2("KB_03", "KB_419", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb3_KB_417"))
                    Dim KB_418 As Decimal = OdbcRd("tb3_KB_418")
                    Dim KB_424 As Decimal = If(DIV = 1, Refer2("KB_03", "KB_426", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb3_KB_424"))
                    Dim KB_425 As Decimal = OdbcRd("tb3_KB_425")
                    Dim KB_427 As Decimal = If(DIV = 1, Refer2("KB_03", "KB_429", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb3_KB_427"))
                    Dim KB_428 As Decimal = OdbcRd("tb3_KB_428")
                    Dim KB_434 As Decimal = If(DIV = 1, Refer2("KB_03", "KB_436", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb3_KB_434"))
                    Dim KB_435 As Decimal = OdbcRd("tb3_KB_435")
                    ' KB_437 from last month's KB_439 is the final lookup. Every lookup finishes
                    ' before the first UPDATE for this row is built, so a lookup that raises
                    ' leaves this row's three tables as they were.
                    Dim KB_437 As Decimal = If(DIV = 1, Refer2("KB_03", "KB_439", "TCD = " & TCD & " And HCD = " & HCD & " And NENDO = '" & NENDO & "' And TUKI = '" & ZENTUKI & "' And DIV = " & DIV2, ""), OdbcRd("tb3_KB_437"))
                    ' This is the last amount. All values the three UPDATEs need are now held in
                    ' locals, so the statements below only format and add.
                    Dim KB_438 As Decimal = OdbcRd("tb3_KB_438")

                    ' Each closing is written in the same statement as its opening: the opening
                    ' computed in this pass plus the stored amount. After the update the two
                    ' cannot disagree. Example: last month's KB_103 = 120 and KB_102 = 30 give
                    ' KB_101 = 120 and KB_103 = 150. Next month's openings come from these
                    ' closings, so months must be recalculated in order. Rerunning a month gives
                    ' the same numbers as long as the month before has not changed in between.
                    UpdSQL = "UPDATE KB_01 SET "
                    ' KB_101 is written even when DIV = 0. In that case it rewrites the stored
                    ' value, for example 80 stays 80, and KB_103 becomes 80 plus KB_102.
                    UpdSQL &= " KB_101 =  " & KB_101
                    ' Decimals are joined into the statement using the current culture's number
                    ' format, so the statement relies on "." as the decimal separator. A sum
                    ' beyond Decimal's range (about 7.9×10^28) raises OverflowException, which the
                    ' Catch wraps.
                    UpdSQL &= ",KB_103 =  " & KB_101 + KB_102
                    ' With a negative amount, opening KB_104 = 50 and amount KB_105 = −70 give
                    ' KB_106 = −20. Nothing here holds a closing at zero or above.
                    UpdSQL &= ",KB_104 =  " & KB_104
                    UpdSQL &= ",KB_106 =  " & KB_104 + KB_105
                    ' In ten 11 of KB_01, KB_113 becomes KB_111 + KB_112. It is the same column
                    ' that next month's KB_111 lookup will read.
                    UpdSQL &= ",KB_111 =  " & KB_111
                    UpdSQL &= ",KB_113 =  " & KB_111 + KB_112
                    UpdSQL &= ",KB_114 =  " & KB_114
                    UpdSQL &= ",KB_116 =  " & KB_114 + KB_115
                    ' A DIV = 0 row with a stored KB_121 of 0 and a KB_122 of 0 writes 0 to both
                    ' KB_121 and KB_123.
                    UpdSQL &= ",KB_121 =  " & KB_121
                    UpdSQL &= ",KB_123 =  " & KB_121 + KB_122
                    UpdSQL &= ",KB_124 =  " & KB_124
                    UpdSQL &= ",KB_126 =  " & KB_124 + KB_125
                    UpdSQL &= ",KB_131 =  " & KB_131
                    UpdSQL &= ",KB_133 =  " & KB_131 + KB_132
                    UpdSQL &= ",KB_134 =  " & KB_134
                    UpdSQL &= ",KB_136 =  " & KB_134 + KB_135
                    UpdSQL &= ",KB_141 =  " & KB_141
                    UpdSQL &= ",KB_143 =  " & KB_141 + KB_142
                    UpdSQL &= ",KB_144 =  " & KB_144
                    UpdSQL &= ",KB_146 =  " & KB_144 + KB_145
                    UpdSQL &= ",KB_151 =  " & KB_151
                    UpdSQL &= ",KB_153 =  " & KB_151 + KB_152
                    ' With DIV = 1, last month's KB_156 = 75 becomes KB_154 = 75. With KB_155 = 25
                    ' the new KB_156 is 100, which next month's KB_154 lookup will read.
                    UpdSQL &= ",KB_154 =  " & KB_154
                    UpdSQL &= ",KB_156 =  " & KB_154 + KB_155
                    UpdSQL &= ",KB_161 =  " & KB_161
                    UpdSQL &= ",KB_163 =  " & KB_161 + KB_162
                    UpdSQL &= ",KB_164 =  " & KB_164
                    UpdSQL &= ",KB_166 =  " & KB_164 + KB_165
                    UpdSQL &= ",KB_171 =  " & KB_171
                    UpdSQL &= ",KB_173 =  " & KB_171 + KB_172
                    UpdSQL &= ",KB_174 =  " & KB_174
                    UpdSQL &= ",KB_176 =  " & KB_174 + KB_175
                    UpdSQL &= ",KB_181 =  " & KB_181
                    UpdSQL &= ",KB_183 =  " & KB_181 + KB_182
                    UpdSQL &= ",KB_184 =  " & KB_184
                    UpdSQL &= ",KB_186 =  " & KB_184 + KB_185
                    UpdSQL &= ",KB_191 =  " & KB_191
                    UpdSQL &= ",KB_193 =  " & KB_191 + KB_192
                    UpdSQL &= ",KB_194 =  " & KB_194
                    ' After the last KB_01 pair the SET list holds 40 assignments, one opening and
                    ' one closing for each of the 20 triples.
                    UpdSQL &= ",KB_196 =  " & KB_194 + KB_195
                    ' Each row is addressed by its own PKSEQ from the join, not by the key
                    ' columns, so only the paired row changes.
                    UpdSQL += " where PKSEQ = " & OdbcRd("tb1_PKSEQ") & ";"
                    ' The KB_02 and KB_03 sums are computed only while their statements are built,
                    ' after this one is sent. An overflow in KB_203 = KB_201 + KB_202 therefore
                    ' happens after KB_01's row already carries its new figures.
                    db.ExecuteSql(UpdSQL)

                    ' KB_02 and KB_03 are written by separate statements after KB_01. If one of
                    ' them raises, the loop ends, and the earlier statements for this row have
                    ' already been sent.
                    UpdSQL = "UPDATE KB_02 SET "
                    ' KB_02's SET list follows the same order as KB_01's and ends with 16
                    ' assignments, two for each of its 8 triples.
                    UpdSQL &= " KB_201 =  " & KB_201
                    ' A DIV = 0 row with stored KB_201 = 10 and KB_202 = 5 writes KB_201 = 10 and
                    ' KB_203 = 15.
                    UpdSQL &= ",KB_203 =  " & KB_201 + KB_202
                    UpdSQL &= ",KB_204 =  " & KB_204
                    UpdSQL &= ",KB_206 =  " & KB_204 + KB_205
                    ' KB_213 is the new KB_211 plus KB_212. It is computed here and never copied
                    ' from last month.
                    UpdSQL &= ",KB_211 =  " & KB_211
                    UpdSQL &= ",KB_213 =  " & KB_211 + KB_212
                    UpdSQL &= ",KB_214 =  " & KB_214
                    UpdSQL &= ",KB_216 =  " & KB_214 + KB_215
                    UpdSQL &= ",KB_221 =  " & KB_221
                    UpdSQL &= ",KB_223 =  " & KB_221 + KB_222
                    UpdSQL &= ",KB_224 =  " & KB_224
                    UpdSQL &= ",KB_226 =  " & KB_224 + KB_225
                    UpdSQL &= ",KB_231 =  " & KB_231
                    UpdSQL &= ",KB_233 =  " & KB_231 + KB_232
                    UpdSQL &= ",KB_234 =  " & KB_234
                    UpdSQL &= ",KB_236 =  " & KB_234 + KB_235
                    ' This targets the current month's KB_02 partner found by the join, not the
                    ' previous-month row the lookups read.
                    UpdSQL += " where PKSEQ = " & OdbcRd("tb2_PKSEQ") & ";"
                    db.ExecuteSql(UpdSQL)

                    ' KB_03's statement is the largest. Its 48 triples give 96 assignments, and
                    ' its length grows with the number of digits in each formatted figure.
                    UpdSQL = "UPDATE KB_03 SET "
                    UpdSQL &= " KB_241 =  " & KB_241
                    ' With a fractional amount, 100 + 12.5 gives a KB_243 of 112.5, and it appears
                    ' in the text as 112.5 when the culture uses a period.
                    UpdSQL &= ",KB_243 =  " & KB_241 + KB_242
                    UpdSQL &= ",KB_244 =  " & KB_244
                    UpdSQL &= ",KB_246 =  " & KB_244 + KB_245
                    UpdSQL &= ",KB_247 =  " & KB_247
                    ' In the x7–x9 triple, KB_249 is KB_247 plus KB_248, and next month's KB_247
                    ' lookup will read it.
                    UpdSQL &= ",KB_249 =  " & KB_247 + KB_248
                    UpdSQL &= ",KB_251 =  " & KB_251
                    UpdSQL &= ",KB_253 =  " & KB_251 + KB_252
                    UpdSQL &= ",KB_254 =  " & KB_254
                    UpdSQL &= ",KB_256 =  " & KB_254 + KB_255
                    UpdSQL &= ",KB_257 =  " & KB_257
                    UpdSQL &= ",KB_259 =  " & KB_257 + KB_258
                    UpdSQL &= ",KB_261 =  " & KB_261
                    UpdSQL &= ",KB_263 =  " & KB_261 + KB_262
                    UpdSQL &= ",KB_264 =  " & KB_264
                    UpdSQL &= ",KB_266 =  " & KB_264 + KB_265
                    UpdSQL &= ",KB_267 =  " & KB_267
                    UpdSQL &= ",KB_269 =  " & KB_267 + KB_268
                    UpdSQL &= ",KB_271 =  " & KB_271
                    UpdSQL &= ",KB_273 =  " & KB_271 + KB_272
                    UpdSQL &= ",KB_274 =  " & KB_274
                    UpdSQL &= ",KB_276 =  " & KB_274 + KB_275
                    UpdSQL &= ",KB_277 =  " & KB_277
                    UpdSQL &= ",KB_279 =  " & KB_277 + KB_278
                    UpdSQL &= ",KB_281 =  " & KB_281
                    UpdSQL &= ",KB_283 =  " & KB_281 + KB_282
                    UpdSQL &= ",KB_284 =  " & KB_284
                    UpdSQL &= ",KB_286 =  " & KB_284 + KB_285
                    UpdSQL &= ",KB_287 =  " & KB_287
                    ' KB_289 closes ten 28's third triple. For example, 1000 + 250 is written as
                    ' 1250, because Decimal's default text has no group separators.
                    UpdSQL &= ",KB_289 =  " & KB_287 + KB_288
                    UpdSQL &= ",KB_291 =  " & KB_291
                    UpdSQL &= ",KB_293 =  " & KB_291 + KB_292
                    UpdSQL &= ",KB_294 =  " & KB_294
                    UpdSQL &= ",KB_296 =  " & KB_294 + KB_295
                    UpdSQL &= ",KB_297 =  " & KB_297
                    UpdSQL &= ",KB_299 =  " & KB_297 + KB_298
                    UpdSQL &= ",KB_301 =  " & KB_301
                    UpdSQL &= ",KB_303 =  " & KB_301 + KB_302
                    UpdSQL &= ",KB_304 =  " & KB_304
                    UpdSQL &= ",KB_306 =  " & KB_304 + KB_305
                    UpdSQL &= ",KB_307 =  " & KB_307
                    UpdSQL &= ",KB_309 =  " & KB_307 + KB_308
                    UpdSQL &= ",KB_311 =  " & KB_311
                    UpdSQL &= ",KB_313 =  " & KB_311 + KB_312
                    UpdSQL &= ",KB_314 =  " & KB_314
                    UpdSQL &= ",KB_316 =  " & KB_314 + KB_315
                    UpdSQL &= ",KB_317 =  " & KB_317
                    ' KB_319 = KB_317 + KB_318 ends the three-per-ten block, and the list
                    ' continues at KB_324.
                    UpdSQL &= ",KB_319 =  " & KB_317 + KB_318
                    UpdSQL &= ",KB_324 =  " & KB_324
                    ' KB_326 = KB_324 + KB_325 begins the two-per-ten block, matching the KB_324
                    ' opening's lookup of KB_326.
                    UpdSQL &= ",KB_326 =  " & KB_324 + KB_325
                    UpdSQL &= ",KB_327 =  " & KB_327
                    UpdSQL &= ",KB_329 =  " & KB_327 + KB_328
                    UpdSQL &= ",KB_334 =  " & KB_334
                    UpdSQL &= ",KB_336 =  " & KB_334 + KB_335
                    UpdSQL &= ",KB_337 =  " & KB_337
                    UpdSQL &= ",KB_339 =  " & KB_337 + KB_338
                    UpdSQL &= ",KB_344 =  " & KB_344
                    UpdSQL &= ",KB_346 =  " & KB_344 + KB_345
                    UpdSQL &= ",KB_347 =  " & KB_347
                    UpdSQL &= ",KB_349 =  " & KB_347 + KB_348
                    UpdSQL &= ",KB_354 =  " & KB_354
                    UpdSQL &= ",KB_356 =  " & KB_354 + KB_355
                    UpdSQL &= ",KB_357 =  " & KB_357
                    UpdSQL &= ",KB_359 =  " & KB_357 + KB_358
                    UpdSQL &= ",KB_364 =  " & KB_364
                    UpdSQL &= ",KB_366 =  " & KB_364 + KB_365
                    UpdSQL &= ",KB_367 =  " & KB_367
                    UpdSQL &= ",KB_369 =  " & KB_367 + KB_368
                    UpdSQL &= ",KB_374 =  " & KB_374
                    UpdSQL &= ",KB_376 =  " & KB_374 + KB_375
                    UpdSQL &= ",KB_377 =  " & KB_377
                    UpdSQL &= ",KB_379 =  " & KB_377 + KB_378
                    UpdSQL &= ",KB_384 =  " & KB_384
                    UpdSQL &= ",KB_386 =  " & KB_384 + KB_385
                    UpdSQL &= ",KB_387 =  " & KB_387
                    UpdSQL &= ",KB_389 =  " & KB_387 + KB_388
                    UpdSQL &= ",KB_394 =  " & KB_394
                    UpdSQL &= ",KB_396 =  " & KB_394 + KB_395
                    UpdSQL &= ",KB_397 =  " & KB_397
                    UpdSQL &= ",KB_399 =  " & KB_397 + KB_398
                    UpdSQL &= ",KB_404 =  " & KB_404
                    UpdSQL &= ",KB_406 =  " & KB_404 + KB_405
                    UpdSQL &= ",KB_407 =  " & KB_407
                    UpdSQL &= ",KB_409 =  " & KB_407 + KB_408
                    UpdSQL &= ",KB_414 =  " & KB_414
                    UpdSQL &= ",KB_416 =  " & KB_414 + KB_415
                    UpdSQL &= ",KB_417 =  " & KB_417
                    UpdSQL &= ",KB_419 =  " & KB_417 + KB_418
                    UpdSQL &= ",KB_424 =  " & KB_424
                    UpdSQL &= ",KB_426 =  " & KB_424 + KB_425
                    UpdSQL &= ",KB_427 =  " & KB_427
                    UpdSQL &= ",KB_429 =  " & KB_427 + KB_428
                    UpdSQL &= ",KB_434 =  " & KB_434
                    UpdSQL &= ",KB_436 =  " & KB_434 + KB_435
                    UpdSQL &= ",KB_437 =  " & KB_437
                    ' KB_439 = KB_437 + KB_438 is the last figure written. It is also the column
                    ' next month's KB_437 lookup reads.
                    UpdSQL &= ",KB_439 =  " & KB_437 + KB_438
                    ' tb3_PKSEQ picks this result row's KB_03 partner. Like the KB_02 target, it
                    ' is the current month's row, not the previous-month row the lookups read.
                    UpdSQL += " where PKSEQ = " & OdbcRd("tb3_PKSEQ") & ";"
                    ' This is the third and last statement for the row. A call over N result rows
                    ' sends 3 × N UPDATEs, so 4 rows give 12 statements, plus the lookups made for
                    ' each row when DIV = 1.
                    db.ExecuteSql(UpdSQL)

                Loop

            End If

            ' Reached only after every row has been written. This is the only normal return path,
            ' because every failure is rethrown.
            KB_1更新 = True

        Catch ex As Exception
            ' The method name is put in front of the message and the original exception is kept as
            ' InnerException, so the caller sees both the step and the underlying cause.
            Throw New Exception("KB_1更新 " & ex.Message, ex)
        Finally
            ' The reader is Nothing if ExecuteSql2 itself raised. Otherwise it is released here
            ' even when the loop or an update failed.
            If OdbcRd IsNot Nothing Then OdbcRd.Dispose()
        End Try

    End Function

End Class

End Namespace
