' Builds the text of UPDATE statements for tables KB_01, KB_02 and KB_03 from the page's text
' boxes, and handles the register and back buttons of KB_1画面. Every UPDATE and every DELETE here
' picks its row by the same page-level values: gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ and
' gdiv. Each UPDATE also requires a per-table key from gupdchk and writes gupdchk(0) as the new
' key. The register handler runs Data_Update, KB_1更新 and Data_Set inside one transaction, and
' after the commit it clears 戻るボタン.OnClientClick. The back handler reads that property to choose
' between only logging the exit and deleting the month's rows as a cancellation, then it
' redirects.
Imports modJikkou

Namespace KLTAN13
Partial Public Class KB_1画面
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Returns the UPDATE text for KB_01: each column from KB_101 to KB_196 takes the number in the
    ''' text box of the same name, so boxes and columns must stay paired. Because every value is a
    ''' literal, the order of the SET list has no effect, and KB_133 appearing after KB_136 changes
    ''' nothing.
    ''' </summary>
    Private Function Sql_Update_Set_01() As String
        Dim strSQL As String
        strSQL = "UPDATE KB_01 SET "
        ' Decimal.Parse uses the current culture and throws FormatException on empty or
        ' non-numeric text, so one bad box stops the whole statement. It accepts surrounding
        ' spaces and group separators, so " 1,234 " becomes 1234. A decimal keeps its scale, so
        ' "1.50" is written as 1.50. ToString also follows the culture, so its decimal separator
        ' is what lands in the SQL text.
        strSQL = strSQL & " KB_101 =  " & Decimal.Parse(KB_101.Text).ToString
        strSQL = strSQL & ",KB_102 =  " & Decimal.Parse(KB_102.Text).ToString
        strSQL = strSQL & ",KB_103 =  " & Decimal.Parse(KB_103.Text).ToString
        strSQL = strSQL & ",KB_104 =  " & Decimal.Parse(KB_104.Text).ToString
        strSQL = strSQL & ",KB_105 =  " & Decimal.Parse(KB_105.Text).ToString
        strSQL = strSQL & ",KB_106 =  " & Decimal.Parse(KB_106.Text).ToString
        strSQL = strSQL & ",KB_111 =  " & Decimal.Parse(KB_111.Text).ToString
        strSQL = strSQL & ",KB_112 =  " & Decimal.Parse(KB_112.Text).ToString
        strSQL = strSQL & ",KB_113 =  " & Decimal.Parse(KB_113.Text).ToString
        strSQL = strSQL & ",KB_114 =  " & Decimal.Parse(KB_114.Text).ToString
        strSQL = strSQL & ",KB_115 =  " & Decimal.Parse(KB_115.Text).ToString
        strSQL = strSQL & ",KB_116 =  " & Decimal.Parse(KB_116.Text).ToString
        strSQL = strSQL & ",KB_121 =  " & Decimal.Parse(KB_121.Text).ToString
        strSQL = strSQL & ",KB_122 =  " & Decimal.Parse(KB_122.Text).ToString
        strSQL = strSQL & ",KB_123 =  " & Decimal.Parse(KB_123.Text).ToString
        strSQL = strSQL & ",KB_124 =  " & Decimal.Parse(KB_124.Text).ToString
        strSQL = strSQL & ",KB_125 =  " & Decimal.Parse(KB_125.Text).ToString
        strSQL = strSQL & ",KB_126 =  " & Decimal.Parse(KB_126.Text).ToString
        strSQL = strSQL & ",KB_131 =  " & Decimal.Parse(KB_131.Text).ToString
        strSQL = strSQL & ",KB_132 =  " & Decimal.Parse(KB_132.Text).ToString
        strSQL = strSQL & ",KB_134 =  " & Decimal.Parse(KB_134.Text).ToString
        strSQL = strSQL & ",KB_135 =  " & Decimal.Parse(KB_135.Text).ToString
        strSQL = strSQL & ",KB_136 =  " & Decimal.Parse(KB_136.Text).ToString
        strSQL = strSQL & ",KB_133 =  " & Decimal.Parse(KB_133.Text).ToString
        strSQL = strSQL & ",KB_141 =  " & Decimal.Parse(KB_141.Text).ToString
        strSQL = strSQL & ",KB_142 =  " & Decimal.Parse(KB_142.Text).ToString
        strSQL = strSQL & ",KB_143 =  " & Decimal.Parse(KB_143.Text).ToString
        strSQL = strSQL & ",KB_144 =  " & Decimal.Parse(KB_144.Text).ToString
        strSQL = strSQL & ",KB_145 =  " & Decimal.Parse(KB_145.Text).ToString
        strSQL = strSQL & ",KB_146 =  " & Decimal.Parse(KB_146.Text).ToString
        strSQL = strSQL & ",KB_151 =  " & Decimal.Parse(KB_151.Text).ToString
        strSQL = strSQL & ",KB_152 =  " & Decimal.Parse(KB_152.Text).ToString
        strSQL = strSQL & ",KB_153 =  " & Decimal.Parse(KB_153.Text).ToString
        strSQL = strSQL & ",KB_154 =  " & Decimal.Parse(KB_154.Text).ToString
        strSQL = strSQL & ",KB_155 =  " & Decimal.Parse(KB_155.Text).ToString
        strSQL = strSQL & ",KB_156 =  " & Decimal.Parse(KB_156.Text).ToString
        strSQL = strSQL & ",KB_161 =  " & Decimal.Parse(KB_161.Text).ToString
        strSQL = strSQL & ",KB_162 =  " & Decimal.Parse(KB_162.Text).ToString
        strSQL = strSQL & ",KB_163 =  " & Decimal.Parse(KB_163.Text).ToString
        strSQL = strSQL & ",KB_164 =  " & Decimal.Parse(KB_164.Text).ToString
        strSQL = strSQL & ",KB_165 =  " & Decimal.Parse(KB_165.Text).ToString
        strSQL = strSQL & ",KB_166 =  " & Decimal.Parse(KB_166.Text).ToString
        strSQL = strSQL & ",KB_171 =  " & Decimal.Parse(KB_171.Text).ToString
        strSQL = strSQL & ",KB_172 =  " & Decimal.Parse(KB_172.Text).ToString
        strSQL = strSQL & ",KB_173 =  " & Decimal.Parse(KB_173.Text).ToString
        strSQL = strSQL & ",KB_174 =  " & Decimal.Parse(KB_174.Text).ToString
        strSQL = strSQL & ",KB_175 =  " & Decimal.Parse(KB_175.Text).ToString
        strSQL = strSQL & ",KB_176 =  " & Decimal.Parse(KB_176.Text).ToString
        strSQL = strSQL & ",KB_181 =  " & Decimal.Parse(KB_181.Text).ToString
        strSQL = strSQL & ",KB_182 =  " & Decimal.Parse(KB_182.Text).ToString
        strSQL = strSQL & ",KB_183 =  " & Decimal.Parse(KB_183.Text).ToString
        strSQL = strSQL & ",KB_184 =  " & Decimal.Parse(KB_184.Text).ToString
        strSQL = strSQL & ",KB_185 =  " & Decimal.Parse(KB_185.Text).ToString
        strSQL = strSQL & ",KB_186 =  " & Decimal.Parse(KB_186.Text).ToString
        strSQL = strSQL & ",KB_191 =  " & Decimal.Parse(KB_191.Text).ToString
        strSQL = strSQL & ",KB_192 =  " & Decimal.Parse(KB_192.Text).ToString
        strSQL = strSQL & ",KB_193 =  " & Decimal.Parse(KB_193.Text).ToString
        strSQL = strSQL & ",KB_194 =  " & Decimal.Parse(KB_194.Text).ToString
        strSQL = strSQL & ",KB_195 =  " & Decimal.Parse(KB_195.Text).ToString
        strSQL = strSQL & ",KB_196 =  " & Decimal.Parse(KB_196.Text).ToString
        ' Writes gupdchk(0) as the row's new UPDCHK; all three statements use this same element,
        ' so after a save the three tables share one key value.
        strSQL = strSQL & ",UPDCHK = '" & gupdchk(0) & "'"
        ' TCD, HCD and DIV are inserted unquoted as numbers, while NENDO and TUKI are quoted.
        ' gﾈﾝﾄﾞ and gﾈﾝｹﾞﾂ enter through VB's string conversion, so their text form must match how
        ' those columns store them.
        strSQL = strSQL & "  where TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString _
                        & "   and   HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString _
                        & "   and   NENDO =  '" & gﾈﾝﾄﾞ & "'" _
                        & "   and   TUKI =  '" & gﾈﾝｹﾞﾂ & "' and DIV = " & gdiv
        ' Requires the stored UPDCHK to still equal gupdchk(1). If another save has already
        ' changed it, the UPDATE matches zero rows instead of overwriting that save. The trailing
        ' semicolon ends the statement.
        strSQL = strSQL & " AND UPDCHK = '" & gupdchk(1) & "';"
        Return strSQL
    End Function

    ''' <summary>
    ''' Same pattern as KB_01, applied to KB_02: columns KB_201 to KB_236 are filled from their
    ''' boxes, and the row check uses gupdchk(2).
    ''' </summary>
    Private Function Sql_Update_Set_02() As String
        Dim strSQL As String
        strSQL = "UPDATE KB_02 SET "
        ' Listing KB_206 before KB_201 does not change the result, because every assigned value is
        ' a literal.
        strSQL = strSQL & " KB_206 =  " & Decimal.Parse(KB_206.Text).ToString
        strSQL = strSQL & ",KB_201 =  " & Decimal.Parse(KB_201.Text).ToString
        strSQL = strSQL & ",KB_202 =  " & Decimal.Parse(KB_202.Text).ToString
        strSQL = strSQL & ",KB_203 =  " & Decimal.Parse(KB_203.Text).ToString
        strSQL = strSQL & ",KB_204 =  " & Decimal.Parse(KB_204.Text).ToString
        strSQL = strSQL & ",KB_205 =  " & Decimal.Parse(KB_205.Text).ToString
        strSQL = strSQL & ",KB_211 =  " & Decimal.Parse(KB_211.Text).ToString
        strSQL = strSQL & ",KB_212 =  " & Decimal.Parse(KB_212.Text).ToString
        strSQL = strSQL & ",KB_213 =  " & Decimal.Parse(KB_213.Text).ToString
        strSQL = strSQL & ",KB_214 =  " & Decimal.Parse(KB_214.Text).ToString
        strSQL = strSQL & ",KB_215 =  " & Decimal.Parse(KB_215.Text).ToString
        strSQL = strSQL & ",KB_216 =  " & Decimal.Parse(KB_216.Text).ToString
        strSQL = strSQL & ",KB_221 =  " & Decimal.Parse(KB_221.Text).ToString
        strSQL = strSQL & ",KB_222 =  " & Decimal.Parse(KB_222.Text).ToString
        strSQL = strSQL & ",KB_223 =  " & Decimal.Parse(KB_223.Text).ToString
        strSQL = strSQL & ",KB_224 =  " & Decimal.Parse(KB_224.Text).ToString
        strSQL = strSQL & ",KB_225 =  " & Decimal.Parse(KB_225.Text).ToString
        strSQL = strSQL & ",KB_226 =  " & Decimal.Parse(KB_226.Text).ToString
        strSQL = strSQL & ",KB_231 =  " & Decimal.Parse(KB_231.Text).ToString
        strSQL = strSQL & ",KB_232 =  " & Decimal.Parse(KB_232.Text).ToString
        strSQL = strSQL & ",KB_233 =  " & Decimal.Parse(KB_233.Text).ToString
        strSQL = strSQL & ",KB_234 =  " & Decimal.Parse(KB_234.Text).ToString
        strSQL = strSQL & ",KB_235 =  " & Decimal.Parse(KB_235.Text).ToString
        strSQL = strSQL & ",KB_236 =  " & Decimal.Parse(KB_236.Text).ToString
        strSQL = strSQL & ",UPDCHK = '" & gupdchk(0) & "'"
        strSQL = strSQL & "  where TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString _
                        & "   and   HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString _
                        & "   and   NENDO =  '" & gﾈﾝﾄﾞ & "'" _
                        & "   and   TUKI =  '" & gﾈﾝｹﾞﾂ & "' and DIV = " & gdiv
        ' KB_02 is checked against its own slot, gupdchk(2), while it shares gupdchk(0) as the new
        ' value with the other tables.
        strSQL = strSQL & " AND UPDCHK = '" & gupdchk(2) & "';"
        Return strSQL
    End Function

    ''' <summary>
    ''' Builds the KB_03 statement: numeric columns KB_241 through KB_439, three text columns KB_901
    ''' to KB_903, and a row check against gupdchk(3). Any KB_03 column not named in the SET list
    ''' keeps its stored value.
    ''' </summary>
    Private Function Sql_Update_Set_03() As String
        Dim strSQL As String
        strSQL = "UPDATE KB_03 SET "
        ' The same parse rule as in KB_01 applies to each of these boxes: a single empty or
        ' non-numeric entry throws before any text is returned.
        strSQL = strSQL & " KB_241 =  " & Decimal.Parse(KB_241.Text).ToString
        strSQL = strSQL & ",KB_242 =  " & Decimal.Parse(KB_242.Text).ToString
        strSQL = strSQL & ",KB_243 =  " & Decimal.Parse(KB_243.Text).ToString
        strSQL = strSQL & ",KB_244 =  " & Decimal.Parse(KB_244.Text).ToString
        strSQL = strSQL & ",KB_245 =  " & Decimal.Parse(KB_245.Text).ToString
        strSQL = strSQL & ",KB_246 =  " & Decimal.Parse(KB_246.Text).ToString
        strSQL = strSQL & ",KB_247 =  " & Decimal.Parse(KB_247.Text).ToString
        strSQL = strSQL & ",KB_248 =  " & Decimal.Parse(KB_248.Text).ToString
        strSQL = strSQL & ",KB_249 =  " & Decimal.Parse(KB_249.Text).ToString
        strSQL = strSQL & ",KB_251 =  " & Decimal.Parse(KB_251.Text).ToString
        strSQL = strSQL & ",KB_252 =  " & Decimal.Parse(KB_252.Text).ToString
        strSQL = strSQL & ",KB_253 =  " & Decimal.Parse(KB_253.Text).ToString
        strSQL = strSQL & ",KB_254 =  " & Decimal.Parse(KB_254.Text).ToString
        strSQL = strSQL & ",KB_255 =  " & Decimal.Parse(KB_255.Text).ToString
        strSQL = strSQL & ",KB_256 =  " & Decimal.Parse(KB_256.Text).ToString
        strSQL = strSQL & ",KB_257 =  " & Decimal.Parse(KB_257.Text).ToString
        strSQL = strSQL & ",KB_258 =  " & Decimal.Parse(KB_258.Text).ToString
        strSQL = strSQL & ",KB_259 =  " & Decimal.Parse(KB_259.Text).ToString
        strSQL = strSQL & ",KB_261 =  " & Decimal.Parse(KB_261.Text).ToString
        strSQL = strSQL & ",KB_262 =  " & Decimal.Parse(KB_262.Text).ToString
        strSQL = strSQL & ",KB_263 =  " & Decimal.Parse(KB_263.Text).ToString
        strSQL = strSQL & ",KB_264 =  " & Decimal.Parse(KB_264.Text).ToString
        strSQL = strSQL & ",KB_265 =  " & Decimal.Parse(KB_265.Text).ToString
        strSQL = strSQL & ",KB_266 =  " & Decimal.Parse(KB_266.Text).ToString
        strSQL = strSQL & ",KB_267 =  " & Decimal.Parse(KB_267.Text).ToString
        strSQL = strSQL & ",KB_268 =  " & Decimal.Parse(KB_268.Text).ToString
        strSQL = strSQL & ",KB_269 =  " & Decimal.Parse(KB_269.Text).ToString
        strSQL = strSQL & ",KB_271 =  " & Decimal.Parse(KB_271.Text).ToString
        strSQL = strSQL & ",KB_272 =  " & Decimal.Parse(KB_272.Text).ToString
        strSQL = strSQL & ",KB_273 =  " & Decimal.Parse(KB_273.Text).ToString
        strSQL = strSQL & ",KB_274 =  " & Decimal.Parse(KB_274.Text).ToString
        strSQL = strSQL & ",KB_275 =  " & Decimal.Parse(KB_275.Text).ToString
        strSQL = strSQL & ",KB_276 =  " & Decimal.Parse(KB_276.Text).ToString
        strSQL = strSQL & ",KB_277 =  " & Decimal.Parse(KB_277.Text).ToString
        strSQL = strSQL & ",KB_278 =  " & Decimal.Parse(KB_278.Text).ToString
        strSQL = strSQL & ",KB_279 =  " & Decimal.Parse(KB_279.Text).ToString
        strSQL = strSQL & ",KB_281 =  " & Decimal.Parse(KB_281.Text).ToString
        strSQL = strSQL & ",KB_282 =  " & Decimal.Parse(KB_282.Text).ToString
        strSQL = strSQL & ",KB_283 =  " & Decimal.Parse(KB_283.Text).ToString
        strSQL = strSQL & ",KB_284 =  " & Decimal.Parse(KB_284.Text).ToString
        strSQL = strSQL & ",KB_285 =  " & Decimal.Parse(KB_285.Text).ToString
        strSQL = strSQL & ",KB_286 =  " & Decimal.Parse(KB_286.Text).ToString
        strSQL = strSQL & ",KB_287 =  " & Decimal.Parse(KB_287.Text).ToString
        strSQL = strSQL & ",KB_288 =  " & Decimal.Parse(KB_288.Text).ToString
        strSQL = strSQL & ",KB_289 =  " & Decimal.Parse(KB_289.Text).ToString
        strSQL = strSQL & ",KB_291 =  " & Decimal.Parse(KB_291.Text).ToString
        strSQL = strSQL & ",KB_292 =  " & Decimal.Parse(KB_292.Text).ToString
        strSQL = strSQL & ",KB_293 =  " & Decimal.Parse(KB_293.Text).ToString
        strSQL = strSQL & ",KB_294 =  " & Decimal.Parse(KB_294.Text).ToString
        strSQL = strSQL & ",KB_295 =  " & Decimal.Parse(KB_295.Text).ToString
        strSQL = strSQL & ",KB_296 =  " & Decimal.Parse(KB_296.Text).ToString
        strSQL = strSQL & ",KB_297 =  " & Decimal.Parse(KB_297.Text).ToString
        strSQL = strSQL & ",KB_298 =  " & Decimal.Parse(KB_298.Text).ToString
        strSQL = strSQL & ",KB_299 =  " & Decimal.Parse(KB_299.Text).ToString
        strSQL = strSQL & ",KB_301 =  " & Decimal.Parse(KB_301.Text).ToString
        strSQL = strSQL & ",KB_302 =  " & Decimal.Parse(KB_302.Text).ToString
        strSQL = strSQL & ",KB_303 =  " & Decimal.Parse(KB_303.Text).ToString
        strSQL = strSQL & ",KB_304 =  " & Decimal.Parse(KB_304.Text).ToString
        strSQL = strSQL & ",KB_305 =  " & Decimal.Parse(KB_305.Text).ToString
        strSQL = strSQL & ",KB_306 =  " & Decimal.Parse(KB_306.Text).ToString
        strSQL = strSQL & ",KB_307 =  " & Decimal.Parse(KB_307.Text).ToString
        strSQL = strSQL & ",KB_308 =  " & Decimal.Parse(KB_308.Text).ToString
        strSQL = strSQL & ",KB_309 =  " & Decimal.Parse(KB_309.Text).ToString
        strSQL = strSQL & ",KB_311 =  " & Decimal.Parse(KB_311.Text).ToString
        strSQL = strSQL & ",KB_312 =  " & Decimal.Parse(KB_312.Text).ToString
        strSQL = strSQL & ",KB_313 =  " & Decimal.Parse(KB_313.Text).ToString
        strSQL = strSQL & ",KB_314 =  " & Decimal.Parse(KB_314.Text).ToString
        strSQL = strSQL & ",KB_315 =  " & Decimal.Parse(KB_315.Text).ToString
        strSQL = strSQL & ",KB_316 =  " & Decimal.Parse(KB_316.Text).ToString
        strSQL = strSQL & ",KB_317 =  " & Decimal.Parse(KB_317.Text).ToString
        strSQL = strSQL & ",KB_318 =  " & Decimal.Parse(KB_318.Text).ToString
        strSQL = strSQL & ",KB_319 =  " & Decimal.Parse(KB_319.Text).ToString
        strSQL = strSQL & ",KB_324 =  " & Decimal.Parse(KB_324.Text).ToString
        strSQL = strSQL & ",KB_325 =  " & Decimal.Parse(KB_325.Text).ToString
        strSQL = strSQL & ",KB_326 =  " & Decimal.Parse(KB_326.Text).ToString
        strSQL = strSQL & ",KB_327 =  " & Decimal.Parse(KB_327.Text).ToString
        strSQL = strSQL & ",KB_328 =  " & Decimal.Parse(KB_328.Text).ToString
        strSQL = strSQL & ",KB_329 =  " & Decimal.Parse(KB_329.Text).ToString
        strSQL = strSQL & ",KB_334 =  " & Decimal.Parse(KB_334.Text).ToString
        strSQL = strSQL & ",KB_335 =  " & Decimal.Parse(KB_335.Text).ToString
        strSQL = strSQL & ",KB_336 =  " & Decimal.Parse(KB_336.Text).ToString
        strSQL = strSQL & ",KB_337 =  " & Decimal.Parse(KB_337.Text).ToString
        strSQL = strSQL & ",KB_338 =  " & Decimal.Parse(KB_338.Text).ToString
        strSQL = strSQL & ",KB_339 =  " & Decimal.Parse(KB_339.Text).ToString
        strSQL = strSQL & ",KB_344 =  " & Decimal.Parse(KB_344.Text).ToString
        strSQL = strSQL & ",KB_345 =  " & Decimal.Parse(KB_345.Text).ToString
        strSQL = strSQL & ",KB_346 =  " & Decimal.Parse(KB_346.Text).ToString
        strSQL = strSQL & ",KB_347 =  " & Decimal.Parse(KB_347.Text).ToString
        strSQL = strSQL & ",KB_348 =  " & Decimal.Parse(KB_348.Text).ToString
        strSQL = strSQL & ",KB_349 =  " & Decimal.Parse(KB_349.Text).ToString
        strSQL = strSQL & ",KB_354 =  " & Decimal.Parse(KB_354.Text).ToString
        strSQL = strSQL & ",KB_355 =  " & Decimal.Parse(KB_355.Text).ToString
        strSQL = strSQL & ",KB_356 =  " & Decimal.Parse(KB_356.Text).ToString
        strSQL = strSQL & ",KB_357 =  " & Decimal.Parse(KB_357.Text).ToString
        strSQL = strSQL & ",KB_358 =  " & Decimal.Parse(KB_358.Text).ToString
        strSQL = strSQL & ",KB_359 =  " & Decimal.Parse(KB_359.Text).ToString
        strSQL = strSQL & ",KB_364 =  " & Decimal.Parse(KB_364.Text).ToString
        strSQL = strSQL & ",KB_365 =  " & Decimal.Parse(KB_365.Text).ToString
        strSQL = strSQL & ",KB_366 =  " & Decimal.Parse(KB_366.Text).ToString
        strSQL = strSQL & ",KB_367 =  " & Decimal.Parse(KB_367.Text).ToString
        strSQL = strSQL & ",KB_368 =  " & Decimal.Parse(KB_368.Text).ToString
        strSQL = strSQL & ",KB_369 =  " & Decimal.Parse(KB_369.Text).ToString
        strSQL = strSQL & ",KB_374 =  " & Decimal.Parse(KB_374.Text).ToString
        strSQL = strSQL & ",KB_375 =  " & Decimal.Parse(KB_375.Text).ToString
        strSQL = strSQL & ",KB_376 =  " & Decimal.Parse(KB_376.Text).ToString
        strSQL = strSQL & ",KB_377 =  " & Decimal.Parse(KB_377.Text).ToString
        strSQL = strSQL & ",KB_378 =  " & Decimal.Parse(KB_378.Text).ToString
        strSQL = strSQL & ",KB_379 =  " & Decimal.Parse(KB_379.Text).ToString
        strSQL = strSQL & ",KB_384 =  " & Decimal.Parse(KB_384.Text).ToString
        strSQL = strSQL & ",KB_385 =  " & Decimal.Parse(KB_385.Text).ToString
        strSQL = strSQL & ",KB_386 =  " & Decimal.Parse(KB_386.Text).ToString
        strSQL = strSQL & ",KB_387 =  " & Decimal.Parse(KB_387.Text).ToString
        strSQL = strSQL & ",KB_388 =  " & Decimal.Parse(KB_388.Text).ToString
        strSQL = strSQL & ",KB_389 =  " & Decimal.Parse(KB_389.Text).ToString
        strSQL = strSQL & ",KB_394 =  " & Decimal.Parse(KB_394.Text).ToString
        strSQL = strSQL & ",KB_395 =  " & Decimal.Parse(KB_395.Text).ToString
        strSQL = strSQL & ",KB_396 =  " & Decimal.Parse(KB_396.Text).ToString
        strSQL = strSQL & ",KB_397 =  " & Decimal.Parse(KB_397.Text).ToString
        strSQL = strSQL & ",KB_398 =  " & Decimal.Parse(KB_398.Text).ToString
        strSQL = strSQL & ",KB_399 =  " & Decimal.Parse(KB_399.Text).ToString
        strSQL = strSQL & ",KB_404 =  " & Decimal.Parse(KB_404.Text).ToString
        strSQL = strSQL & ",KB_405 =  " & Decimal.Parse(KB_405.Text).ToString
        strSQL = strSQL & ",KB_406 =  " & Decimal.Parse(KB_406.Text).ToString
        strSQL = strSQL & ",KB_407 =  " & Decimal.Parse(KB_407.Text).ToString
        strSQL = strSQL & ",KB_408 =  " & Decimal.Parse(KB_408.Text).ToString
        strSQL = strSQL & ",KB_409 =  " & Decimal.Parse(KB_409.Text).ToString
        strSQL = strSQL & ",KB_414 =  " & Decimal.Parse(KB_414.Text).ToString
        strSQL = strSQL & ",KB_415 =  " & Decimal.Parse(KB_415.Text).ToString
        strSQL = strSQL & ",KB_416 =  " & Decimal.Parse(KB_416.Text).ToString
        strSQL = strSQL & ",KB_417 =  " & Decimal.Parse(KB_417.Text).ToString
        strSQL = strSQL & ",KB_418 =  " & Decimal.Parse(KB_418.Text).ToString
        strSQL = strSQL & ",KB_419 =  " & Decimal.Parse(KB_419.Text).ToString
        strSQL = strSQL & ",KB_424 =  " & Decimal.Parse(KB_424.Text).ToString
        strSQL = strSQL & ",KB_425 =  " & Decimal.Parse(KB_425.Text).ToString
        strSQL = strSQL & ",KB_426 =  " & Decimal.Parse(KB_426.Text).ToString
        strSQL = strSQL & ",KB_427 =  " & Decimal.Parse(KB_427.Text).ToString
        strSQL = strSQL & ",KB_428 =  " & Decimal.Parse(KB_428.Text).ToString
        strSQL = strSQL & ",KB_429 =  " & Decimal.Parse(KB_429.Text).ToString
        strSQL = strSQL & ",KB_434 =  " & Decimal.Parse(KB_434.Text).ToString
        strSQL = strSQL & ",KB_435 =  " & Decimal.Parse(KB_435.Text).ToString
        strSQL = strSQL & ",KB_436 =  " & Decimal.Parse(KB_436.Text).ToString
        strSQL = strSQL & ",KB_437 =  " & Decimal.Parse(KB_437.Text).ToString
        strSQL = strSQL & ",KB_438 =  " & Decimal.Parse(KB_438.Text).ToString
        strSQL = strSQL & ",KB_439 =  " & Decimal.Parse(KB_439.Text).ToString
        ' Unlike the numeric columns, these three are written as quoted text. Each box's content
        ' is passed through cm.SanitizeSQL and then wrapped in single quotes.
        strSQL = strSQL & ",KB_901 = '" & cm.SanitizeSQL(KB_901.Text) & "'"
        strSQL = strSQL & ",KB_902 = '" & cm.SanitizeSQL(KB_902.Text) & "'"
        strSQL = strSQL & ",KB_903 = '" & cm.SanitizeSQL(KB_903.Text) & "'"
        ' This is the same new key as in the other two statements, so all three rows end up
        ' carrying gupdchk(0).
        strSQL = strSQL & ",UPDCHK = '" & gupdchk(0) & "'"
        strSQL = strSQL & "  where TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString _
                        & "   and   HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString _
                        & "   and   NENDO =  '" & gﾈﾝﾄﾞ & "'" _
                        & "   and   TUKI =  '" & gﾈﾝｹﾞﾂ & "' and DIV = " & gdiv
        ' In this file, slots 1, 2 and 3 of gupdchk hold the expected keys of KB_01, KB_02 and
        ' KB_03 respectively.
        strSQL = strSQL & " AND UPDCHK = '" & gupdchk(3) & "';"
        Return strSQL
    End Function

    ''' <summary>
    ''' If Gamen_Check returns False, the handler exits before touching the database. Array.Copy
    ''' with a count of 9 needs gupdchk to have at least nine elements. With fewer,
    ''' ArgumentException is raised outside the Try, so neither the rollback nor the error logging
    ''' runs.
    ''' </summary>
    Protected Sub 登録ボタン_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 登録ボタン.Click

        ' db_ is declared before the Try so that the Finally block can reach it and disconnect it
        ' on every path.
        Dim db_ As New OdbcDbIf

        ' An upper bound of 8 gives indexes 0 to 8, which is exactly the nine elements copied out
        ' before the attempt and back in on failure.
        Dim strGupdchk(8) As String
        ' Evaluates to this handler's own name, which becomes the message box title and the method
        ' field of the error log.
        Dim strMethod As String = System.Reflection.MethodBase.GetCurrentMethod.Name

        '入力チェック
        If Not Gamen_Check() Then Return

        'データ登録後にいきなり戻るボタンを押すと排他制御される不具合の対応、
        '入力前の排他制御キーをメモリ上に保持することにより対応
        Array.Copy(gupdchk, strGupdchk, 9)
        ' The steps run in a fixed order: Data_Update, then KB_1更新, then Data_Set, then the
        ' commit. An exception at any step skips the remaining steps, including the commit, and
        ' jumps to the Catch.
        Try

            'データベース接続
            db_.Connect()

            '排他制御の開始
            db_.BeginTransaction()

            '更新処理
            Call Data_Update(db_)

            ' The object initializer copies the four current g-values into the instance at this
            ' moment, and the instance is handed db_ while the transaction is open.
            Dim ff_Kousin As New ClsKousing(db_) With {.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ, .gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ, .gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, .gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ}

            '更新前パラメータで作成している実績情報を削除する
            ff_Kousin.KB_1更新()

            '読み込み
            Call Data_Set(db_)

            '排他制御の終了
            db_.CommitTransaction()
            '戻るボタンOnClientClick解除（更新処理が走ったら、戻るボタンはキャンセル処理不可）
            戻るボタン.OnClientClick = ""

            ' Reached only after the commit. Since OnClientClick was just cleared, a later click
            ' on 戻るボタン takes the branch that logs and redirects without deleting.
            ' Button.OnClientClick is kept in view state, so the cleared value survives later
            ' postbacks.
            Call JMsgBox("データ登録", "入力したデータを登録しました。")
            戻るボタン.Focus()

        Catch ex As Exception
            '入力前の排他制御キーを戻す
            Array.Copy(strGupdchk, gupdchk, 9)

            '排他制御更新キーを初期化
            gupdchk(0) = String.Empty
            ' Stores the restored array, with slot 0 emptied, in Session("UpdChk"). The session
            ' then holds the keys that were in place before this failed attempt rather than any
            ' partly updated ones.
            Session("UpdChk") = gupdchk

            ' Undoes the writes made through db_ since BeginTransaction.
            db_.RollbackTransaction()
            'エラーログ処理
            Dim userHostAddress As String = System.Web.HttpContext.Current.Request.UserHostAddress
            Dim browser As String = Request.Browser.Browser & Request.Browser.Version
            ' Seven values fill cm.ErrorLogMessageFormat in this order: client host address,
            ' browser name joined with its version, guserid, the fixed text "KB_1画面", the handler
            ' name, ex.Source and ex.Message.
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, userHostAddress, browser, guserid, "KB_1画面", strMethod, ex.Source, ex.Message))
            Call JMsgBox(strMethod, ex.Message)
        Finally
            ' Runs after either the commit or the rollback, and also when the exception came from
            ' Connect itself.
            db_.Disconnect()

        End Try

    End Sub

    ''' <summary>
    ''' Builds a log label from gﾈﾝｹﾞﾂ, gﾈﾝﾄﾞ, gdiv and gikbn1. If OnClientClick is empty, which is
    ''' the state the register handler leaves after a commit, it only logs. Otherwise it may delete
    ''' the current key's rows from KB_01, KB_02 and KB_03 and logs a cancellation. Either way it
    ''' ends with a redirect.
    ''' </summary>
    Protected Sub 戻るボタン_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 戻るボタン.Click
        Dim strkhykn As String
        Dim intDataDiv As Integer
        Dim strKksh As String = ""

        strkhykn = "入力処理"

        '経理別表（一般）or経理別表（退職）
        If ((gﾈﾝｹﾞﾂ.ToString("MM") = "04" Or gﾈﾝｹﾞﾂ.ToString("MM") = "05")) And Left(gﾈﾝﾄﾞ, 4) <> Left(gﾈﾝｹﾞﾂ, 4) Then
            ' This is the previous-year branch. It is taken when the month text of gﾈﾝｹﾞﾂ is 04 or
            ' 05 and the first four characters of gﾈﾝﾄﾞ and gﾈﾝｹﾞﾂ differ. Here gdiv 1 gives FLG07
            ' and any other gdiv gives FLG08. VB's Or and And evaluate both of their operands.
            If gdiv = 1 Then
                strkhykn = strkhykn & "　経理別表（一般）（前年）"
                strKksh = "FLG07"
            Else
                strkhykn = strkhykn & "　経理別表（退職）（前年）"
                strKksh = "FLG08"
            End If
        Else
            ' Outside that case, gdiv 1 gives FLG09 and any other gdiv gives FLG10. strKksh is
            ' later passed as the second argument of cm.Refer2.
            If gdiv = 1 Then
                strkhykn = strkhykn & "　経理別表（一般）"
                strKksh = "FLG09"
            Else
                strkhykn = strkhykn & "　経理別表（退職）"
                strKksh = "FLG10"
            End If
        End If

        '保険者区分1で分岐する
        Select Case gikbn1
            ' gikbn1 values 0 through 5 map in order to intDataDiv 20 through 25. Any other value
            ' adds no suffix and leaves intDataDiv at its default of 0, which then goes into the
            ' existence check.
            Case 0
                strkhykn = strkhykn & "（全体）"
                intDataDiv = 20
            Case 1
                strkhykn = strkhykn & "（一般分）"
                intDataDiv = 21
            Case 2
                strkhykn = strkhykn & "（70一般）"
                intDataDiv = 22
            Case 3
                strkhykn = strkhykn & "（70現役）"
                intDataDiv = 23
            Case 4
                strkhykn = strkhykn & "（未就学）"
                intDataDiv = 24
            Case 5
                strkhykn = strkhykn & "（前高齢）"
                intDataDiv = 25
        End Select

        ' When this is empty, nothing is deleted and the exit is logged without the cancellation
        ' suffix.
        If 戻るボタン.OnClientClick = "" Then

            Dim TTS As New TanClass
            TTS.TTS画(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, 0)

            ' Logs the label built above, together with HNM.Text and the current gﾈﾝﾄﾞ and gﾈﾝｹﾞﾂ.
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報", strkhykn, "")

        Else

            Dim db_ As New OdbcDbIf

            Dim StrSQL As String
            ' The three DELETEs are joined into one text, separated by semicolons, and sent in a
            ' single ExecuteSql5 call. They filter on DIV = gdiv, whereas the existence check
            ' filters on DIV = intDataDiv. No BeginTransaction is called on this path.
            StrSQL = "Delete From KB_01 Where NENDO ='" & gﾈﾝﾄﾞ & "' And TUKI ='" & gﾈﾝｹﾞﾂ & "' And " & "TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & gdiv & ";"
            StrSQL = StrSQL & "Delete From KB_02 Where NENDO ='" & gﾈﾝﾄﾞ & "' And TUKI ='" & gﾈﾝｹﾞﾂ & "' And " & "TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & gdiv & ";"
            StrSQL = StrSQL & "Delete From KB_03 Where NENDO ='" & gﾈﾝﾄﾞ & "' And TUKI ='" & gﾈﾝｹﾞﾂ & "' And " & "TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & gdiv & ";"

            '有無チェック
            If cm.Refer2("東単有無表", strKksh, "TUKI ='" & gﾈﾝｹﾞﾂ & "' And " & "TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & intDataDiv, "") = 0 Then

                'データベース接続
                Try
                    ' Reached only when cm.Refer2 returns 0 for 東単有無表, strKksh and a condition on
                    ' TUKI, TCD, HCD and DIV = intDataDiv; that condition has no NENDO term. If
                    ' ExecuteSql5 throws, the Finally still disconnects, but the exception then
                    ' leaves the handler, skipping both the log entry and the redirect.
                    db_.Connect()

                    'データベースの削除
                    db_.ExecuteSql5(StrSQL, -1)

                Finally
                    '切断
                    db_.Disconnect()
                    ' Disconnect and Dispose happen only on the delete path.
                    db_.Dispose()
                End Try

            End If

            ' Logged whether or not the delete ran, with "（キャンセル）" appended to the label.
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報", strkhykn & "（キャンセル）", "")

        End If

        'gmenuの値が""の場合入力メニューに遷移
        If gmenu = "" Then
            ' An empty gmenu falls back to TGMENU.aspx; otherwise gmenu itself is the target.
            ' Response.Redirect(String) ends the current response, so no code after it in this
            ' handler runs.
            Response.Redirect("TGMENU.aspx")
        Else
            Response.Redirect(gmenu)
        End If

    End Sub

End Class
End Namespace
