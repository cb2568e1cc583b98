' Appends to a CSV file the rows of KB_01 for one month value and one TCD/HCD code pair, each
' joined with the matching KB_02 and KB_03 rows on the same five key columns. A single SQL string
' is built and run through db.ExecuteSql2. Each returned row becomes one line: six header fields,
' then sixteen quoted Japanese labels, each followed by that label's numeric columns. The class
' fields OUTCNT and TANCNT are shared state: OUTCNT is reset and counts the lines written by this
' call, and TANCNT accumulates those counts across calls. Because the file is opened in append
' mode, several calls can add to one file, and a file this call created but left empty is deleted
' again.
Imports System.Data.SqlClient
Imports System.IO

Namespace KLTAN13
Partial Public Class FPDCLASSg
    ''' <summary>
    ''' Returns True only when the query and every write finish; on any failure inside the Try the
    ''' exception is rethrown with "CSV_KB_DT " before its message, so False is never actually
    ''' returned to the caller. Only g年月, g都道府県番号 and g保険者番号 reach the query, and pPATH names the
    ''' output file.
    ''' </summary>
    Function CSV_KB_DT(pPATH As String, g年度 As String, g年月 As String, g都道府県番号 As Integer, g保険者番号 As Integer, g保険者区分 As Integer) As Boolean

        ' Kept outside the Try so that Finally can dispose it whether the query succeeded, failed
        ' or returned no rows.
        Dim wExeDataReader As Odbc.OdbcDataReader = Nothing
        Dim wSQL As String = ""
        Dim wEXEC As String = ""                      'Excec実行データ
        Dim PrintData As String = ""    '印刷データ
        ' True from the moment the writer is open until it has been closed on the normal path.
        ' Finally reads it to close the writer only when an exception skipped that close.
        Dim bOpen As Boolean = False                  '書込ファイルオープンフラグ

        Dim wFileName As String = ""

        ' Every column is given an alias prefixed with its table alias (tb1_, tb2_, tb3_). The
        ' loop below reads fields only by these aliases, so renaming one here means changing the
        ' matching .Item key as well.
        wSQL = "select "
        wSQL &= " tb1.NENDO As tb1_NENDO"
        wSQL &= ",tb1.TUKI As tb1_TUKI"
        wSQL &= ",tb1.TCD As tb1_TCD"
        wSQL &= ",tb1.HCD As tb1_HCD"
        wSQL &= ",tb1.DIV As tb1_DIV"
        wSQL &= ",tb1.KB_101 As tb1_KB_101"
        wSQL &= ",tb1.KB_102 As tb1_KB_102"
        wSQL &= ",tb1.KB_103 As tb1_KB_103"
        wSQL &= ",tb1.KB_104 As tb1_KB_104"
        wSQL &= ",tb1.KB_105 As tb1_KB_105"
        wSQL &= ",tb1.KB_106 As tb1_KB_106"
        wSQL &= ",tb1.KB_111 As tb1_KB_111"
        wSQL &= ",tb1.KB_112 As tb1_KB_112"
        wSQL &= ",tb1.KB_113 As tb1_KB_113"
        wSQL &= ",tb1.KB_114 As tb1_KB_114"
        wSQL &= ",tb1.KB_115 As tb1_KB_115"
        wSQL &= ",tb1.KB_116 As tb1_KB_116"
        wSQL &= ",tb1.KB_121 As tb1_KB_121"
        wSQL &= ",tb1.KB_122 As tb1_KB_122"
        wSQL &= ",tb1.KB_123 As tb1_KB_123"
        wSQL &= ",tb1.KB_124 As tb1_KB_124"
        wSQL &= ",tb1.KB_125 As tb1_KB_125"
        wSQL &= ",tb1.KB_126 As tb1_KB_126"
        wSQL &= ",tb1.KB_131 As tb1_KB_131"
        wSQL &= ",tb1.KB_132 As tb1_KB_132"
        wSQL &= ",tb1.KB_133 As tb1_KB_133"
        wSQL &= ",tb1.KB_134 As tb1_KB_134"
        wSQL &= ",tb1.KB_135 As tb1_KB_135"
        wSQL &= ",tb1.KB_136 As tb1_KB_136"
        wSQL &= ",tb1.KB_141 As tb1_KB_141"
        wSQL &= ",tb1.KB_142 As tb1_KB_142"
        wSQL &= ",tb1.KB_143 As tb1_KB_143"
        wSQL &= ",tb1.KB_144 As tb1_KB_144"
        wSQL &= ",tb1.KB_145 As tb1_KB_145"
        wSQL &= ",tb1.KB_146 As tb1_KB_146"
        wSQL &= ",tb1.KB_151 As tb1_KB_151"
        wSQL &= ",tb1.KB_152 As tb1_KB_152"
        wSQL &= ",tb1.KB_153 As tb1_KB_153"
        wSQL &= ",tb1.KB_154 As tb1_KB_154"
        wSQL &= ",tb1.KB_155 As tb1_KB_155"
        wSQL &= ",tb1.KB_156 As tb1_KB_156"
        wSQL &= ",tb1.KB_161 As tb1_KB_161"
        wSQL &= ",tb1.KB_162 As tb1_KB_162"
        wSQL &= ",tb1.KB_163 As tb1_KB_163"
        wSQL &= ",tb1.KB_164 As tb1_KB_164"
        wSQL &= ",tb1.KB_165 As tb1_KB_165"
        wSQL &= ",tb1.KB_166 As tb1_KB_166"
        wSQL &= ",tb1.KB_171 As tb1_KB_171"
        wSQL &= ",tb1.KB_172 As tb1_KB_172"
        wSQL &= ",tb1.KB_173 As tb1_KB_173"
        wSQL &= ",tb1.KB_174 As tb1_KB_174"
        wSQL &= ",tb1.KB_175 As tb1_KB_175"
        wSQL &= ",tb1.KB_176 As tb1_KB_176"
        wSQL &= ",tb1.KB_181 As tb1_KB_181"
        wSQL &= ",tb1.KB_182 As tb1_KB_182"
        wSQL &= ",tb1.KB_183 As tb1_KB_183"
        wSQL &= ",tb1.KB_184 As tb1_KB_184"
        wSQL &= ",tb1.KB_185 As tb1_KB_185"
        wSQL &= ",tb1.KB_186 As tb1_KB_186"
        wSQL &= ",tb1.KB_191 As tb1_KB_191"
        wSQL &= ",tb1.KB_192 As tb1_KB_192"
        wSQL &= ",tb1.KB_193 As tb1_KB_193"
        wSQL &= ",tb1.KB_194 As tb1_KB_194"
        wSQL &= ",tb1.KB_195 As tb1_KB_195"
        wSQL &= ",tb1.KB_196 As tb1_KB_196"
        wSQL &= ",tb1.TCD  As tb1_TCD "
        wSQL &= ",tb1.HCD  As tb1_HCD "
        wSQL &= ",tb1.NENDO  As tb1_NENDO "
        wSQL &= ",tb1.TUKI  As tb1_TUKI "

        ' Four runs of six KB_02 columns (201–206, 211–216, 221–226, 231–236). Together they feed
        ' the three labelled groups that follow the KB_01 groups in each output line.
        wSQL &= ",tb2.KB_201 AS tb2_KB_201"
        wSQL &= ",tb2.KB_202 AS tb2_KB_202"
        wSQL &= ",tb2.KB_203 AS tb2_KB_203"
        wSQL &= ",tb2.KB_204 AS tb2_KB_204"
        wSQL &= ",tb2.KB_205 AS tb2_KB_205"
        wSQL &= ",tb2.KB_206 AS tb2_KB_206"

        wSQL &= ",tb2.KB_211 AS tb2_KB_211"
        wSQL &= ",tb2.KB_212 AS tb2_KB_212"
        wSQL &= ",tb2.KB_213 AS tb2_KB_213"
        wSQL &= ",tb2.KB_214 AS tb2_KB_214"
        wSQL &= ",tb2.KB_215 AS tb2_KB_215"
        wSQL &= ",tb2.KB_216 AS tb2_KB_216"

        wSQL &= ",tb2.KB_221 AS tb2_KB_221"
        wSQL &= ",tb2.KB_222 AS tb2_KB_222"
        wSQL &= ",tb2.KB_223 AS tb2_KB_223"
        wSQL &= ",tb2.KB_224 AS tb2_KB_224"
        wSQL &= ",tb2.KB_225 AS tb2_KB_225"
        wSQL &= ",tb2.KB_226 AS tb2_KB_226"

        wSQL &= ",tb2.KB_231 AS tb2_KB_231"
        wSQL &= ",tb2.KB_232 AS tb2_KB_232"
        wSQL &= ",tb2.KB_233 AS tb2_KB_233"
        wSQL &= ",tb2.KB_234 AS tb2_KB_234"
        wSQL &= ",tb2.KB_235 AS tb2_KB_235"
        wSQL &= ",tb2.KB_236 AS tb2_KB_236"

        ' Current-year KB_03 columns come in runs of nine (241–249 through 311–319, eight runs),
        ' and each pair of runs forms one eighteen-value group in the output.
        wSQL &= ",tb3.KB_241 AS tb3_KB_241"
        wSQL &= ",tb3.KB_242 AS tb3_KB_242"
        wSQL &= ",tb3.KB_243 AS tb3_KB_243"
        wSQL &= ",tb3.KB_244 AS tb3_KB_244"
        wSQL &= ",tb3.KB_245 AS tb3_KB_245"
        wSQL &= ",tb3.KB_246 AS tb3_KB_246"
        wSQL &= ",tb3.KB_247 AS tb3_KB_247"
        wSQL &= ",tb3.KB_248 AS tb3_KB_248"
        wSQL &= ",tb3.KB_249 AS tb3_KB_249"

        wSQL &= ",tb3.KB_251 AS tb3_KB_251"
        wSQL &= ",tb3.KB_252 AS tb3_KB_252"
        wSQL &= ",tb3.KB_253 AS tb3_KB_253"
        wSQL &= ",tb3.KB_254 AS tb3_KB_254"
        wSQL &= ",tb3.KB_255 AS tb3_KB_255"
        wSQL &= ",tb3.KB_256 AS tb3_KB_256"
        wSQL &= ",tb3.KB_257 AS tb3_KB_257"
        wSQL &= ",tb3.KB_258 AS tb3_KB_258"
        wSQL &= ",tb3.KB_259 AS tb3_KB_259"

        wSQL &= ",tb3.KB_261 AS tb3_KB_261"
        wSQL &= ",tb3.KB_262 AS tb3_KB_262"
        wSQL &= ",tb3.KB_263 AS tb3_KB_263"
        wSQL &= ",tb3.KB_264 AS tb3_KB_264"
        wSQL &= ",tb3.KB_265 AS tb3_KB_265"
        wSQL &= ",tb3.KB_266 AS tb3_KB_266"
        wSQL &= ",tb3.KB_267 AS tb3_KB_267"
        wSQL &= ",tb3.KB_268 AS tb3_KB_268"
        wSQL &= ",tb3.KB_269 AS tb3_KB_269"

        wSQL &= ",tb3.KB_271 AS tb3_KB_271"
        wSQL &= ",tb3.KB_272 AS tb3_KB_272"
        wSQL &= ",tb3.KB_273 AS tb3_KB_273"
        wSQL &= ",tb3.KB_274 AS tb3_KB_274"
        wSQL &= ",tb3.KB_275 AS tb3_KB_275"
        wSQL &= ",tb3.KB_276 AS tb3_KB_276"
        wSQL &= ",tb3.KB_277 AS tb3_KB_277"
        wSQL &= ",tb3.KB_278 AS tb3_KB_278"
        wSQL &= ",tb3.KB_279 AS tb3_KB_279"

        wSQL &= ",tb3.KB_281 AS tb3_KB_281"
        wSQL &= ",tb3.KB_282 AS tb3_KB_282"
        wSQL &= ",tb3.KB_283 AS tb3_KB_283"
        wSQL &= ",tb3.KB_284 AS tb3_KB_284"
        wSQL &= ",tb3.KB_285 AS tb3_KB_285"
        wSQL &= ",tb3.KB_286 AS tb3_KB_286"
        wSQL &= ",tb3.KB_287 AS tb3_KB_287"
        wSQL &= ",tb3.KB_288 AS tb3_KB_288"
        wSQL &= ",tb3.KB_289 AS tb3_KB_289"

        wSQL &= ",tb3.KB_291 AS tb3_KB_291"
        wSQL &= ",tb3.KB_292 AS tb3_KB_292"
        wSQL &= ",tb3.KB_293 AS tb3_KB_293"
        wSQL &= ",tb3.KB_294 AS tb3_KB_294"
        wSQL &= ",tb3.KB_295 AS tb3_KB_295"
        wSQL &= ",tb3.KB_296 AS tb3_KB_296"
        wSQL &= ",tb3.KB_297 AS tb3_KB_297"
        wSQL &= ",tb3.KB_298 AS tb3_KB_298"
        wSQL &= ",tb3.KB_299 AS tb3_KB_299"

        wSQL &= ",tb3.KB_301 AS tb3_KB_301"
        wSQL &= ",tb3.KB_302 AS tb3_KB_302"
        wSQL &= ",tb3.KB_303 AS tb3_KB_303"
        wSQL &= ",tb3.KB_304 AS tb3_KB_304"
        wSQL &= ",tb3.KB_305 AS tb3_KB_305"
        wSQL &= ",tb3.KB_306 AS tb3_KB_306"
        wSQL &= ",tb3.KB_307 AS tb3_KB_307"
        wSQL &= ",tb3.KB_308 AS tb3_KB_308"
        wSQL &= ",tb3.KB_309 AS tb3_KB_309"

        wSQL &= ",tb3.KB_311 AS tb3_KB_311"
        wSQL &= ",tb3.KB_312 AS tb3_KB_312"
        wSQL &= ",tb3.KB_313 AS tb3_KB_313"
        wSQL &= ",tb3.KB_314 AS tb3_KB_314"
        wSQL &= ",tb3.KB_315 AS tb3_KB_315"
        wSQL &= ",tb3.KB_316 AS tb3_KB_316"
        wSQL &= ",tb3.KB_317 AS tb3_KB_317"
        wSQL &= ",tb3.KB_318 AS tb3_KB_318"
        wSQL &= ",tb3.KB_319 AS tb3_KB_319"

        ' The carried-over KB_03 columns come in six-column runs ending in 4–9 (324–329 through
        ' 434–439, twelve runs). Each three runs make one eighteen-value group in the output.
        wSQL &= ",tb3.KB_324 AS tb3_KB_324"
        wSQL &= ",tb3.KB_325 AS tb3_KB_325"
        wSQL &= ",tb3.KB_326 AS tb3_KB_326"
        wSQL &= ",tb3.KB_327 AS tb3_KB_327"
        wSQL &= ",tb3.KB_328 AS tb3_KB_328"
        wSQL &= ",tb3.KB_329 AS tb3_KB_329"

        wSQL &= ",tb3.KB_334 AS tb3_KB_334"
        wSQL &= ",tb3.KB_335 AS tb3_KB_335"
        wSQL &= ",tb3.KB_336 AS tb3_KB_336"
        wSQL &= ",tb3.KB_337 AS tb3_KB_337"
        wSQL &= ",tb3.KB_338 AS tb3_KB_338"
        wSQL &= ",tb3.KB_339 AS tb3_KB_339"

        wSQL &= ",tb3.KB_344 AS tb3_KB_344"
        wSQL &= ",tb3.KB_345 AS tb3_KB_345"
        wSQL &= ",tb3.KB_346 AS tb3_KB_346"
        wSQL &= ",tb3.KB_347 AS tb3_KB_347"
        wSQL &= ",tb3.KB_348 AS tb3_KB_348"
        wSQL &= ",tb3.KB_349 AS tb3_KB_349"

        wSQL &= ",tb3.KB_354 AS tb3_KB_354"
        wSQL &= ",tb3.KB_355 AS tb3_KB_355"
        wSQL &= ",tb3.KB_356 AS tb3_KB_356"
        wSQL &= ",tb3.KB_357 AS tb3_KB_357"
        wSQL &= ",tb3.KB_358 AS tb3_KB_358"
        wSQL &= ",tb3.KB_359 AS tb3_KB_359"

        wSQL &= ",tb3.KB_364 AS tb3_KB_364"
        wSQL &= ",tb3.KB_365 AS tb3_KB_365"
        wSQL &= ",tb3.KB_366 AS tb3_KB_366"
        wSQL &= ",tb3.KB_367 AS tb3_KB_367"
        wSQL &= ",tb3.KB_368 AS tb3_KB_368"
        wSQL &= ",tb3.KB_369 AS tb3_KB_369"

        wSQL &= ",tb3.KB_374 AS tb3_KB_374"
        wSQL &= ",tb3.KB_375 AS tb3_KB_375"
        wSQL &= ",tb3.KB_376 AS tb3_KB_376"
        wSQL &= ",tb3.KB_377 AS tb3_KB_377"
        wSQL &= ",tb3.KB_378 AS tb3_KB_378"
        wSQL &= ",tb3.KB_379 AS tb3_KB_379"

        wSQL &= ",tb3.KB_384 AS tb3_KB_384"
        wSQL &= ",tb3.KB_385 AS tb3_KB_385"
        wSQL &= ",tb3.KB_386 AS tb3_KB_386"
        wSQL &= ",tb3.KB_387 AS tb3_KB_387"
        wSQL &= ",tb3.KB_388 AS tb3_KB_388"
        wSQL &= ",tb3.KB_389 AS tb3_KB_389"

        wSQL &= ",tb3.KB_394 AS tb3_KB_394"
        wSQL &= ",tb3.KB_395 AS tb3_KB_395"
        wSQL &= ",tb3.KB_396 AS tb3_KB_396"
        wSQL &= ",tb3.KB_397 AS tb3_KB_397"
        wSQL &= ",tb3.KB_398 AS tb3_KB_398"
        wSQL &= ",tb3.KB_399 AS tb3_KB_399"

        wSQL &= ",tb3.KB_404 AS tb3_KB_404"
        wSQL &= ",tb3.KB_405 AS tb3_KB_405"
        wSQL &= ",tb3.KB_406 AS tb3_KB_406"
        wSQL &= ",tb3.KB_407 AS tb3_KB_407"
        wSQL &= ",tb3.KB_408 AS tb3_KB_408"
        wSQL &= ",tb3.KB_409 AS tb3_KB_409"

        wSQL &= ",tb3.KB_414 AS tb3_KB_414"
        wSQL &= ",tb3.KB_415 AS tb3_KB_415"
        wSQL &= ",tb3.KB_416 AS tb3_KB_416"
        wSQL &= ",tb3.KB_417 AS tb3_KB_417"
        wSQL &= ",tb3.KB_418 AS tb3_KB_418"
        wSQL &= ",tb3.KB_419 AS tb3_KB_419"

        wSQL &= ",tb3.KB_424 AS tb3_KB_424"
        wSQL &= ",tb3.KB_425 AS tb3_KB_425"
        wSQL &= ",tb3.KB_426 AS tb3_KB_426"
        wSQL &= ",tb3.KB_427 AS tb3_KB_427"
        wSQL &= ",tb3.KB_428 AS tb3_KB_428"
        wSQL &= ",tb3.KB_429 AS tb3_KB_429"

        wSQL &= ",tb3.KB_434 AS tb3_KB_434"
        wSQL &= ",tb3.KB_435 AS tb3_KB_435"
        wSQL &= ",tb3.KB_436 AS tb3_KB_436"
        wSQL &= ",tb3.KB_437 AS tb3_KB_437"
        wSQL &= ",tb3.KB_438 AS tb3_KB_438"
        wSQL &= ",tb3.KB_439 AS tb3_KB_439"

        ' KB_01 drives the result. Its LEFT JOINs keep a tb1 row even when KB_02 or KB_03 has no
        ' row with the same NENDO, TUKI, TCD, HCD and DIV, and in that case every tb2_ or tb3_
        ' column of that row comes back NULL.
        wSQL &= " FROM KB_01 As tb1 "
        wSQL &= " LEFT JOIN KB_02 As tb2 "
        wSQL &= "        ON(tb2.NENDO=tb1.NENDO AND tb2.TUKI=tb1.TUKI AND tb2.TCD=tb1.TCD AND tb2.HCD=tb1.HCD AND tb2.DIV=tb1.DIV)"
        wSQL &= " LEFT JOIN KB_03 As tb3 "
        wSQL &= "        ON(tb3.NENDO=tb1.NENDO AND tb3.TUKI=tb1.TUKI AND tb3.TCD=tb1.TCD AND tb3.HCD=tb1.HCD AND tb3.DIV=tb1.DIV)"

        ' Any single quote in g年月 is doubled so the value stays inside its SQL literal. For
        ' example, O'B becomes 'O''B'. The two integer codes are concatenated as plain numbers, so
        ' 13 and 5 give "AND tb1.TCD=13 AND tb1.HCD=5".
        wSQL &= "  where tb1.TUKI = '" & Replace(g年月, "'", "''") & "' AND tb1.TCD=" & g都道府県番号 & " AND tb1.HCD=" & g保険者番号

        ' Lines are written in this order: by month, then NENDO, then DIV.
        wSQL &= " ORDER BY tb1.TUKI ASC , tb1.NENDO ASC , tb1.DIV ASC "

        ' Set to False first, so the function only ends up True when it reaches the final
        ' assignment.
        CSV_KB_DT = False                     '終了フラグ初期化

        ' Must be read before the StreamWriter is constructed, because opening in append mode
        ' creates a missing file. Finally uses this flag to tell whether an empty file was created
        ' by this call.
        Dim bFileExists As Boolean = File.Exists(pPATH) '更新モード

        ' 出力ファイル設定
        Dim myEncoding As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
        ' The second argument True appends to an existing file instead of overwriting it. Code
        ' page 932 sets the byte encoding of every line. The writer is opened before the Try, so a
        ' failure to open it propagates unwrapped, and Finally does not run for it.
        Dim sw As New System.IO.StreamWriter(pPATH, True, myEncoding)

        bOpen = True
        Try
            ' Reset per call, so after the loop OUTCNT holds exactly the number of lines this call
            ' wrote. Finally adds that count to TANCNT.
            OUTCNT = 0
            ' データ取得 SQL実行 
            wExeDataReader = db.ExecuteSql2(wSQL)

            If wExeDataReader.HasRows Then

                Dim row As Integer = 0
                ' One CSV line is built and written for each row the reader returns, in the ORDER
                ' BY sequence.
                Do While wExeDataReader.Read()

                    Dim fy = CDate(wExeDataReader("tb1_NENDO"))

                    ' CSV ヘッドレコード( 共通ヘッダー )
                    PrintData = ""               'データCLR
                    ' The six header fields come first. They are the converted NENDO, the
                    ' converted TUKI, the two-digit TCD, the three-digit HCD, the fixed code K00,
                    ' and DIV.
                    With wExeDataReader
                        ' Takes two characters starting at index 5 of GetWareki's result and wraps
                        ' them in double quotes. Substring throws if that result is shorter than
                        ' seven characters, and the exception then reaches the Catch.
                        PrintData &= """" & GetWareki(.Item("tb1_NENDO")).Substring(5, 2) & """"
                        ' Likewise takes four characters starting at index 5 of GetWarekiYM's
                        ' result, which needs at least nine characters.
                        PrintData &= ",""" & GetWarekiYM(.Item("tb1_TUKI")).Substring(5, 4) & """"                '審査年月
                        ' Zero-pads the codes to fixed widths. TCD 3 becomes 03, HCD 12 becomes
                        ' 012, and HCD 5 becomes 005. Values wider than the format are written in
                        ' full, so TCD 123 stays 123.
                        PrintData &= "," & Integer.Parse(.Item("tb1_TCD")).ToString("00")
                        PrintData &= "," & Integer.Parse(.Item("tb1_HCD")).ToString("000")
                        ' The literal K00 is written with its quotes, so every line from this
                        ' function carries the same third code field.
                        PrintData &= ",""K00"""
                        ' DIV and all the numeric columns below are written unquoted, as whatever
                        ' text the value concatenates to.
                        PrintData &= "," & .Item("tb1_DIV")
                        ' From here each group starts with a quoted label and is followed by its
                        ' values in a fixed order. The five KB_01 groups (up to 保険料特例減額) carry
                        ' twelve values each, taken from two six-column runs.
                        PrintData &= ",""保険料減"""
                        PrintData &= "," & .Item("tb1_KB_101")
                        PrintData &= "," & .Item("tb1_KB_102")
                        PrintData &= "," & .Item("tb1_KB_103")
                        PrintData &= "," & .Item("tb1_KB_104")
                        PrintData &= "," & .Item("tb1_KB_105")
                        PrintData &= "," & .Item("tb1_KB_106")
                        PrintData &= "," & .Item("tb1_KB_111")
                        PrintData &= "," & .Item("tb1_KB_112")
                        PrintData &= "," & .Item("tb1_KB_113")
                        PrintData &= "," & .Item("tb1_KB_114")
                        PrintData &= "," & .Item("tb1_KB_115")
                        PrintData &= "," & .Item("tb1_KB_116")
                        ' The second KB_01 group reads 121–126 then 131–136. The order of .Item
                        ' calls, not the column numbers, decides each value's position in the
                        ' line.
                        PrintData &= ",""保険料免"""
                        PrintData &= "," & .Item("tb1_KB_121")
                        PrintData &= "," & .Item("tb1_KB_122")
                        PrintData &= "," & .Item("tb1_KB_123")
                        PrintData &= "," & .Item("tb1_KB_124")
                        PrintData &= "," & .Item("tb1_KB_125")
                        PrintData &= "," & .Item("tb1_KB_126")
                        PrintData &= "," & .Item("tb1_KB_131")
                        PrintData &= "," & .Item("tb1_KB_132")
                        PrintData &= "," & .Item("tb1_KB_133")
                        PrintData &= "," & .Item("tb1_KB_134")
                        PrintData &= "," & .Item("tb1_KB_135")
                        PrintData &= "," & .Item("tb1_KB_136")
                        PrintData &= ",""保険料減額　６割"""
                        PrintData &= "," & .Item("tb1_KB_141")
                        PrintData &= "," & .Item("tb1_KB_142")
                        PrintData &= "," & .Item("tb1_KB_143")
                        PrintData &= "," & .Item("tb1_KB_144")
                        PrintData &= "," & .Item("tb1_KB_145")
                        PrintData &= "," & .Item("tb1_KB_146")
                        PrintData &= "," & .Item("tb1_KB_151")
                        PrintData &= "," & .Item("tb1_KB_152")
                        PrintData &= "," & .Item("tb1_KB_153")
                        PrintData &= "," & .Item("tb1_KB_154")
                        PrintData &= "," & .Item("tb1_KB_155")
                        PrintData &= "," & .Item("tb1_KB_156")
                        PrintData &= ",""保険料減額　４割"""
                        PrintData &= "," & .Item("tb1_KB_161")
                        PrintData &= "," & .Item("tb1_KB_162")
                        PrintData &= "," & .Item("tb1_KB_163")
                        PrintData &= "," & .Item("tb1_KB_164")
                        PrintData &= "," & .Item("tb1_KB_165")
                        PrintData &= "," & .Item("tb1_KB_166")
                        PrintData &= "," & .Item("tb1_KB_171")
                        PrintData &= "," & .Item("tb1_KB_172")
                        PrintData &= "," & .Item("tb1_KB_173")
                        PrintData &= "," & .Item("tb1_KB_174")
                        PrintData &= "," & .Item("tb1_KB_175")
                        PrintData &= "," & .Item("tb1_KB_176")
                        PrintData &= ",""保険料特例減額"""
                        PrintData &= "," & .Item("tb1_KB_181")
                        PrintData &= "," & .Item("tb1_KB_182")
                        PrintData &= "," & .Item("tb1_KB_183")
                        PrintData &= "," & .Item("tb1_KB_184")
                        PrintData &= "," & .Item("tb1_KB_185")
                        PrintData &= "," & .Item("tb1_KB_186")
                        PrintData &= "," & .Item("tb1_KB_191")
                        PrintData &= "," & .Item("tb1_KB_192")
                        PrintData &= "," & .Item("tb1_KB_193")
                        PrintData &= "," & .Item("tb1_KB_194")
                        PrintData &= "," & .Item("tb1_KB_195")
                        PrintData &= "," & .Item("tb1_KB_196")
                        ' The first KB_02 group carries twelve values (201–206, 211–216). The next
                        ' two KB_02 groups carry six each. When KB_02 had no matching row, all
                        ' twenty-four come from NULL columns.
                        PrintData &= ",""一部負担減"""
                        PrintData &= "," & .Item("tb2_KB_201")
                        PrintData &= "," & .Item("tb2_KB_202")
                        PrintData &= "," & .Item("tb2_KB_203")
                        PrintData &= "," & .Item("tb2_KB_204")
                        PrintData &= "," & .Item("tb2_KB_205")
                        PrintData &= "," & .Item("tb2_KB_206")
                        PrintData &= "," & .Item("tb2_KB_211")
                        PrintData &= "," & .Item("tb2_KB_212")
                        PrintData &= "," & .Item("tb2_KB_213")
                        PrintData &= "," & .Item("tb2_KB_214")
                        PrintData &= "," & .Item("tb2_KB_215")
                        PrintData &= "," & .Item("tb2_KB_216")
                        PrintData &= ",""一部負担免"""
                        PrintData &= "," & .Item("tb2_KB_221")
                        PrintData &= "," & .Item("tb2_KB_222")
                        PrintData &= "," & .Item("tb2_KB_223")
                        PrintData &= "," & .Item("tb2_KB_224")
                        PrintData &= "," & .Item("tb2_KB_225")
                        PrintData &= "," & .Item("tb2_KB_226")
                        PrintData &= ",""一部負担猶予"""
                        PrintData &= "," & .Item("tb2_KB_231")
                        PrintData &= "," & .Item("tb2_KB_232")
                        PrintData &= "," & .Item("tb2_KB_233")
                        PrintData &= "," & .Item("tb2_KB_234")
                        PrintData &= "," & .Item("tb2_KB_235")
                        PrintData &= "," & .Item("tb2_KB_236")

                        ' Each of the four current-year KB_03 groups carries eighteen values, nine
                        ' from each of two runs.
                        PrintData &= ",""現年分不正利得"""
                        PrintData &= "," & .Item("tb3_KB_241")
                        PrintData &= "," & .Item("tb3_KB_242")
                        PrintData &= "," & .Item("tb3_KB_243")
                        PrintData &= "," & .Item("tb3_KB_244")
                        PrintData &= "," & .Item("tb3_KB_245")
                        PrintData &= "," & .Item("tb3_KB_246")
                        PrintData &= "," & .Item("tb3_KB_247")
                        PrintData &= "," & .Item("tb3_KB_248")
                        PrintData &= "," & .Item("tb3_KB_249")
                        PrintData &= "," & .Item("tb3_KB_251")
                        PrintData &= "," & .Item("tb3_KB_252")
                        PrintData &= "," & .Item("tb3_KB_253")
                        PrintData &= "," & .Item("tb3_KB_254")
                        PrintData &= "," & .Item("tb3_KB_255")
                        PrintData &= "," & .Item("tb3_KB_256")
                        PrintData &= "," & .Item("tb3_KB_257")
                        PrintData &= "," & .Item("tb3_KB_258")
                        PrintData &= "," & .Item("tb3_KB_259")

                        PrintData &= ",""現年分不当利得"""
                        PrintData &= "," & .Item("tb3_KB_261")
                        PrintData &= "," & .Item("tb3_KB_262")
                        PrintData &= "," & .Item("tb3_KB_263")
                        PrintData &= "," & .Item("tb3_KB_264")
                        PrintData &= "," & .Item("tb3_KB_265")
                        PrintData &= "," & .Item("tb3_KB_266")
                        PrintData &= "," & .Item("tb3_KB_267")
                        PrintData &= "," & .Item("tb3_KB_268")
                        PrintData &= "," & .Item("tb3_KB_269")

                        PrintData &= "," & .Item("tb3_KB_271")
                        PrintData &= "," & .Item("tb3_KB_272")
                        PrintData &= "," & .Item("tb3_KB_273")
                        PrintData &= "," & .Item("tb3_KB_274")
                        PrintData &= "," & .Item("tb3_KB_275")
                        PrintData &= "," & .Item("tb3_KB_276")
                        PrintData &= "," & .Item("tb3_KB_277")
                        PrintData &= "," & .Item("tb3_KB_278")
                        PrintData &= "," & .Item("tb3_KB_279")

                        PrintData &= ",""現年分第三者行為"""
                        PrintData &= "," & .Item("tb3_KB_281")
                        PrintData &= "," & .Item("tb3_KB_282")
                        PrintData &= "," & .Item("tb3_KB_283")
                        PrintData &= "," & .Item("tb3_KB_284")
                        PrintData &= "," & .Item("tb3_KB_285")
                        PrintData &= "," & .Item("tb3_KB_286")
                        PrintData &= "," & .Item("tb3_KB_287")
                        PrintData &= "," & .Item("tb3_KB_288")
                        PrintData &= "," & .Item("tb3_KB_289")

                        PrintData &= "," & .Item("tb3_KB_291")
                        PrintData &= "," & .Item("tb3_KB_292")
                        PrintData &= "," & .Item("tb3_KB_293")
                        PrintData &= "," & .Item("tb3_KB_294")
                        PrintData &= "," & .Item("tb3_KB_295")
                        PrintData &= "," & .Item("tb3_KB_296")
                        PrintData &= "," & .Item("tb3_KB_297")
                        PrintData &= "," & .Item("tb3_KB_298")
                        PrintData &= "," & .Item("tb3_KB_299")
                        PrintData &= ",""現年分公害補償"""
                        PrintData &= "," & .Item("tb3_KB_301")
                        PrintData &= "," & .Item("tb3_KB_302")
                        PrintData &= "," & .Item("tb3_KB_303")
                        PrintData &= "," & .Item("tb3_KB_304")
                        PrintData &= "," & .Item("tb3_KB_305")
                        PrintData &= "," & .Item("tb3_KB_306")
                        PrintData &= "," & .Item("tb3_KB_307")
                        PrintData &= "," & .Item("tb3_KB_308")
                        PrintData &= "," & .Item("tb3_KB_309")

                        PrintData &= "," & .Item("tb3_KB_311")
                        PrintData &= "," & .Item("tb3_KB_312")
                        PrintData &= "," & .Item("tb3_KB_313")
                        PrintData &= "," & .Item("tb3_KB_314")
                        PrintData &= "," & .Item("tb3_KB_315")
                        PrintData &= "," & .Item("tb3_KB_316")
                        PrintData &= "," & .Item("tb3_KB_317")
                        PrintData &= "," & .Item("tb3_KB_318")
                        PrintData &= "," & .Item("tb3_KB_319")
                        ' Each of the four carried-over KB_03 groups also carries eighteen values,
                        ' but from three six-column runs. For this group that is 324–329, 334–339
                        ' and 344–349. Counting all of them, each line has 6 header fields, 16
                        ' labels and 228 values, 250 fields in all.
                        PrintData &= ",""繰越分不正利得"""
                        PrintData &= "," & .Item("tb3_KB_324")
                        PrintData &= "," & .Item("tb3_KB_325")
                        PrintData &= "," & .Item("tb3_KB_326")
                        PrintData &= "," & .Item("tb3_KB_327")
                        PrintData &= "," & .Item("tb3_KB_328")
                        PrintData &= "," & .Item("tb3_KB_329")

                        PrintData &= "," & .Item("tb3_KB_334")
                        PrintData &= "," & .Item("tb3_KB_335")
                        PrintData &= "," & .Item("tb3_KB_336")
                        PrintData &= "," & .Item("tb3_KB_337")
                        PrintData &= "," & .Item("tb3_KB_338")
                        PrintData &= "," & .Item("tb3_KB_339")

                        PrintData &= "," & .Item("tb3_KB_344")
                        PrintData &= "," & .Item("tb3_KB_345")
                        PrintData &= "," & .Item("tb3_KB_346")
                        PrintData &= "," & .Item("tb3_KB_347")
                        PrintData &= "," & .Item("tb3_KB_348")
                        PrintData &= "," & .Item("tb3_KB_349")
                        PrintData &= ",""繰越分不当利得"""
                        PrintData &= "," & .Item("tb3_KB_354")
                        PrintData &= "," & .Item("tb3_KB_355")
                        PrintData &= "," & .Item("tb3_KB_356")
                        PrintData &= "," & .Item("tb3_KB_357")
                        PrintData &= "," & .Item("tb3_KB_358")
                        PrintData &= "," & .Item("tb3_KB_359")

                        PrintData &= "," & .Item("tb3_KB_364")
                        PrintData &= "," & .Item("tb3_KB_365")
                        PrintData &= "," & .Item("tb3_KB_366")
                        PrintData &= "," & .Item("tb3_KB_367")
                        PrintData &= "," & .Item("tb3_KB_368")
                        PrintData &= "," & .Item("tb3_KB_369")
                        PrintData &= "," & .Item("tb3_KB_374")
                        PrintData &= "," & .Item("tb3_KB_375")
                        PrintData &= "," & .Item("tb3_KB_376")
                        PrintData &= "," & .Item("tb3_KB_377")
                        PrintData &= "," & .Item("tb3_KB_378")
                        PrintData &= "," & .Item("tb3_KB_379")
                        PrintData &= ",""繰越分第三者行為"""
                        PrintData &= "," & .Item("tb3_KB_384")
                        PrintData &= "," & .Item("tb3_KB_385")
                        PrintData &= "," & .Item("tb3_KB_386")
                        PrintData &= "," & .Item("tb3_KB_387")
                        PrintData &= "," & .Item("tb3_KB_388")
                        PrintData &= "," & .Item("tb3_KB_389")

                        PrintData &= "," & .Item("tb3_KB_394")
                        PrintData &= "," & .Item("tb3_KB_395")
                        PrintData &= "," & .Item("tb3_KB_396")
                        PrintData &= "," & .Item("tb3_KB_397")
                        PrintData &= "," & .Item("tb3_KB_398")
                        PrintData &= "," & .Item("tb3_KB_399")
                        PrintData &= "," & .Item("tb3_KB_404")
                        PrintData &= "," & .Item("tb3_KB_405")
                        PrintData &= "," & .Item("tb3_KB_406")
                        PrintData &= "," & .Item("tb3_KB_407")
                        PrintData &= "," & .Item("tb3_KB_408")
                        PrintData &= "," & .Item("tb3_KB_409")
                        PrintData &= ",""繰越分公害補償"""
                        PrintData &= "," & .Item("tb3_KB_414")
                        PrintData &= "," & .Item("tb3_KB_415")
                        PrintData &= "," & .Item("tb3_KB_416")
                        PrintData &= "," & .Item("tb3_KB_417")
                        PrintData &= "," & .Item("tb3_KB_418")
                        PrintData &= "," & .Item("tb3_KB_419")

                        PrintData &= "," & .Item("tb3_KB_424")
                        PrintData &= "," & .Item("tb3_KB_425")
                        PrintData &= "," & .Item("tb3_KB_426")
                        PrintData &= "," & .Item("tb3_KB_427")
                        PrintData &= "," & .Item("tb3_KB_428")
                        PrintData &= "," & .Item("tb3_KB_429")
                        PrintData &= "," & .Item("tb3_KB_434")
                        PrintData &= "," & .Item("tb3_KB_435")
                        PrintData &= "," & .Item("tb3_KB_436")
                        PrintData &= "," & .Item("tb3_KB_437")
                        PrintData &= "," & .Item("tb3_KB_438")
                        PrintData &= "," & .Item("tb3_KB_439")
                    End With
                    ' The whole line passes through CNM_CUT before it is written. WriteLine then
                    ' adds the line terminator, so each source row is exactly one line in the
                    ' file.
                    sw.WriteLine(CNM_CUT(PrintData))                           ' CSV出力
                    ' Counted only after a successful write. A row that fails while being built is
                    ' not counted.
                    OUTCNT = OUTCNT + 1

                Loop

            End If
            ' On the normal path the writer is closed here, which flushes the buffered lines.
            ' Clearing bOpen next stops Finally from closing the writer a second time.
            sw.Close()
            bOpen = False
        Catch ex As Exception

            ' Keeps the original exception as InnerException and puts the function name in front
            ' of its message. Lines already written before the failure remain in the file.
            Throw New Exception("CSV_KB_DT " & ex.Message, ex)
        Finally
            ' Reached only when an exception left the writer open. Closing it here flushes the
            ' lines already written and releases the file before the delete check below.
            If bOpen = True Then
                sw.Close()
            End If
            ' The file is deleted only when this call wrote nothing, the file did not exist
            ' beforehand, and it now exists. So a file that existed before is never removed, even
            ' if nothing was appended to it.
            If OUTCNT = 0 And bFileExists = False And File.Exists(pPATH) Then
                File.Delete(pPATH)
            Else
                ' In every other case the count is added to the running total, including after a
                ' failure that had already written some lines.
                TANCNT = TANCNT + OUTCNT
            End If
            ' The reader stays Nothing if ExecuteSql2 threw. This check stops Dispose from being
            ' called on Nothing.
            If wExeDataReader IsNot Nothing Then
                wExeDataReader.Dispose()
            End If
        End Try

        ' Reached only when the Try finished without an exception, so True means every selected
        ' row was written.
        CSV_KB_DT = True                      '終了フラグONセット
    End Function


End Class

End Namespace
