' Code-behind for an ASP.NET Web Forms page that shows and saves the 国民健康保険事業状況報告書（経理別表） screen
' for the prefecture, insurer, fiscal year, month and division held in the session parameter
' object. Page_Load copies the session values into page-level fields on every request. On the
' first request only, it also locks the read-only KB_ boxes, adds select-on-focus script, fills
' the header labels, loads the saved row through Data_Set and focuses an editable text box. Both
' Data_Set overloads run the Sql_Select_Set query and hand the first row to Gamen_Set; one opens
' its own connection and reports errors by JMsgBox, while the other uses the caller's connection,
' logs the error and rethrows. Data_Update runs three update statements on the caller's
' connection, treats a zero-row update as a conflict with another user, and on success stores a
' new timestamp set under the session key UpdChk, which Page_Load reads back on later requests.
Imports System.Data.Odbc
Imports System.Math
Imports System.Web.UI
Namespace KLTAN13
Partial Public Class KB_1画面
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs on every request: the session copy and the key building below happen each time, but
    ''' control setup and the database load happen only on the first, non-postback request.
    ''' </summary>
    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' Without Param in the session the user is sent to the login page with mode=timeout.
        ' Response.Redirect with only a URL ends the response, so the copying below runs only when
        ' the session holds Param.
        If Session("Param") Is Nothing Then
            Response.Redirect("../KLKYO/login.aspx?mode=timeout")
        Else
            pm = Session("Param")
        End If

        ' Copies user, prefecture number, insurer number, month, fiscal year, division, menu and
        ' the gikbn1–3 and gskbn1–3 values into page fields, so the other methods read them
        ' without going back to the session.
        guserid = pm.guserid
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = pm.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = pm.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        gﾈﾝｹﾞﾂ = pm.gﾈﾝｹﾞﾂ
        gﾈﾝﾄﾞ = pm.gﾈﾝﾄﾞ
        ' gdiv chooses the detail heading and supplies the last two characters of gchkkey.
        gdiv = pm.gdiv
        gmenu = pm.gmenu
        gikbn1 = pm.gikbn1
        gikbn2 = pm.gikbn2
        gikbn3 = pm.gikbn3
        gskbn1 = pm.gskbn1
        gskbn2 = pm.gskbn2
        gskbn3 = pm.gskbn3

        ' Builds a fixed-width key by concatenation: the four-digit year of gﾈﾝﾄﾞ, the six-digit
        ' year-month of gﾈﾝｹﾞﾂ, then the prefecture number padded to two digits, the insurer
        ' number to three and the division to two. That gives 17 characters while each number fits
        ' its width. For example, prefecture 1, insurer 7 and division 1 end the key with "01",
        ' "007" and "01". A wider value, such as insurer 1234, adds characters and shifts
        ' everything after it.
        gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("d2") & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("d3") & gdiv.ToString("d2")

        ' UpdChk is written only by Data_Update after all three updates succeed; until then the
        ' session has no entry and gupdchk is left as it is.
        If Not Session("UpdChk") Is Nothing Then  '不具合報告No105
            gupdchk = Session("UpdChk")
        End If

        ' This block runs only on the first GET; on postbacks the controls keep their settings and
        ' values through view state, and nothing is reloaded from the database. The back button's
        ' confirm returns false on cancel, which stops its postback.
        If IsPostBack = False Then
            '基本文
            戻るボタン.OnClientClick = "return confirm('データの登録がされていません。よろしいですか？');"

            'trn_医療費等_総括表(経理)

            'データ設定
            ﾈﾝﾄﾞ.Visible() = False
            ﾈﾝｹﾞﾂ.Visible() = False
            転記区分.ReadOnly = True
            転記区分.Visible = False
            ' These helper boxes hold values for the page but are neither shown nor editable, like
            ' the year, month and transfer boxes set just before them.
            TUKI.ReadOnly = True
            TUKI.Visible = False
            N_900.Visible = False
            NENTUKI.Visible = False
            DIV.ReadOnly = True
            DIV.Visible = False
            ' A box set read-only here cannot be typed into, and any box left out stays editable.
            ' In groups 101 to 236, endings 1, 3, 4 and 6 are locked and endings 2 and 5 stay
            ' open. Groups 241 to 319 also lock endings 7 and 9, leaving 2, 5 and 8 open. From 324
            ' on, only endings 4, 6, 7 and 9 are locked.
            KB_101.ReadOnly = True
            KB_103.ReadOnly = True
            KB_104.ReadOnly = True
            KB_106.ReadOnly = True
            KB_111.ReadOnly = True
            KB_113.ReadOnly = True
            KB_114.ReadOnly = True
            KB_116.ReadOnly = True
            KB_121.ReadOnly = True
            KB_123.ReadOnly = True
            KB_124.ReadOnly = True
            KB_126.ReadOnly = True
            KB_131.ReadOnly = True
            KB_134.ReadOnly = True
            KB_136.ReadOnly = True
            KB_133.ReadOnly = True
            KB_141.ReadOnly = True
            KB_143.ReadOnly = True
            KB_144.ReadOnly = True
            KB_146.ReadOnly = True
            KB_151.ReadOnly = True
            KB_153.ReadOnly = True
            KB_154.ReadOnly = True
            KB_156.ReadOnly = True
            KB_161.ReadOnly = True
            KB_163.ReadOnly = True
            KB_164.ReadOnly = True
            KB_166.ReadOnly = True
            KB_171.ReadOnly = True
            KB_173.ReadOnly = True
            KB_174.ReadOnly = True
            KB_176.ReadOnly = True
            KB_181.ReadOnly = True
            KB_183.ReadOnly = True
            KB_184.ReadOnly = True
            KB_186.ReadOnly = True
            KB_191.ReadOnly = True
            KB_193.ReadOnly = True
            KB_194.ReadOnly = True
            KB_196.ReadOnly = True
            KB_206.ReadOnly = True
            KB_201.ReadOnly = True
            KB_203.ReadOnly = True
            KB_204.ReadOnly = True
            KB_211.ReadOnly = True
            KB_213.ReadOnly = True
            KB_214.ReadOnly = True
            KB_216.ReadOnly = True
            KB_221.ReadOnly = True
            KB_223.ReadOnly = True
            KB_224.ReadOnly = True
            KB_226.ReadOnly = True
            KB_231.ReadOnly = True
            KB_233.ReadOnly = True
            KB_234.ReadOnly = True
            KB_236.ReadOnly = True
            KB_241.ReadOnly = True
            KB_243.ReadOnly = True
            KB_244.ReadOnly = True
            KB_246.ReadOnly = True
            KB_247.ReadOnly = True
            KB_249.ReadOnly = True
            KB_251.ReadOnly = True
            KB_253.ReadOnly = True
            KB_254.ReadOnly = True
            KB_256.ReadOnly = True
            KB_257.ReadOnly = True
            KB_259.ReadOnly = True
            KB_261.ReadOnly = True
            KB_263.ReadOnly = True
            KB_264.ReadOnly = True
            KB_266.ReadOnly = True
            KB_267.ReadOnly = True
            KB_269.ReadOnly = True
            KB_271.ReadOnly = True
            KB_273.ReadOnly = True
            KB_274.ReadOnly = True
            KB_276.ReadOnly = True
            KB_277.ReadOnly = True
            KB_279.ReadOnly = True
            KB_281.ReadOnly = True
            KB_283.ReadOnly = True
            KB_284.ReadOnly = True
            KB_286.ReadOnly = True
            KB_287.ReadOnly = True
            KB_289.ReadOnly = True
            KB_291.ReadOnly = True
            KB_293.ReadOnly = True
            KB_294.ReadOnly = True
            KB_296.ReadOnly = True
            KB_297.ReadOnly = True
            KB_299.ReadOnly = True
            KB_301.ReadOnly = True
            KB_303.ReadOnly = True
            KB_304.ReadOnly = True
            KB_306.ReadOnly = True
            KB_307.ReadOnly = True
            KB_309.ReadOnly = True
            KB_311.ReadOnly = True
            KB_313.ReadOnly = True
            KB_314.ReadOnly = True
            KB_316.ReadOnly = True
            KB_317.ReadOnly = True
            KB_319.ReadOnly = True

            ' The numbering gaps here (319 to 324, 339 to 344, 359 to 364, 379 to 384, 419 to 424)
            ' match the onfocus list below, so a box added to the form needs an entry in each list
            ' that applies to it.
            KB_324.ReadOnly = True
            KB_326.ReadOnly = True
            KB_327.ReadOnly = True
            KB_329.ReadOnly = True
            KB_334.ReadOnly = True
            KB_336.ReadOnly = True
            KB_337.ReadOnly = True
            KB_339.ReadOnly = True

            KB_344.ReadOnly = True
            KB_346.ReadOnly = True
            KB_347.ReadOnly = True
            KB_349.ReadOnly = True
            KB_354.ReadOnly = True
            KB_356.ReadOnly = True
            KB_357.ReadOnly = True
            KB_359.ReadOnly = True

            KB_364.ReadOnly = True
            KB_366.ReadOnly = True
            KB_367.ReadOnly = True
            KB_369.ReadOnly = True
            KB_374.ReadOnly = True
            KB_376.ReadOnly = True
            KB_377.ReadOnly = True
            KB_379.ReadOnly = True



            KB_384.ReadOnly = True
            KB_386.ReadOnly = True
            KB_387.ReadOnly = True
            KB_389.ReadOnly = True
            KB_394.ReadOnly = True
            KB_396.ReadOnly = True
            KB_397.ReadOnly = True
            KB_399.ReadOnly = True
            KB_404.ReadOnly = True
            KB_406.ReadOnly = True
            KB_407.ReadOnly = True
            KB_409.ReadOnly = True
            KB_414.ReadOnly = True
            KB_416.ReadOnly = True
            KB_417.ReadOnly = True
            KB_419.ReadOnly = True

            KB_424.ReadOnly = True
            KB_426.ReadOnly = True
            KB_427.ReadOnly = True
            KB_429.ReadOnly = True
            KB_434.ReadOnly = True
            KB_436.ReadOnly = True
            KB_437.ReadOnly = True
            KB_439.ReadOnly = True


            表題区分.Attributes.Add("onfocus", "this.select();")
            転記区分.Attributes.Add("onfocus", "this.select();")
            ' The client-side onfocus handler selects the box's whole content, so typing replaces
            ' the value instead of adding to it. It is also attached to read-only and hidden
            ' boxes, where it only selects text.
            TUKI.Attributes.Add("onfocus", "this.select();")
            NENTUKI.Attributes.Add("onfocus", "this.select();")
            DIV.Attributes.Add("onfocus", "this.select();")
            KB_101.Attributes.Add("onfocus", "this.select();")
            KB_102.Attributes.Add("onfocus", "this.select();")
            KB_103.Attributes.Add("onfocus", "this.select();")
            KB_104.Attributes.Add("onfocus", "this.select();")
            KB_105.Attributes.Add("onfocus", "this.select();")
            KB_106.Attributes.Add("onfocus", "this.select();")
            KB_111.Attributes.Add("onfocus", "this.select();")
            KB_112.Attributes.Add("onfocus", "this.select();")
            KB_113.Attributes.Add("onfocus", "this.select();")
            KB_114.Attributes.Add("onfocus", "this.select();")
            KB_115.Attributes.Add("onfocus", "this.select();")
            KB_116.Attributes.Add("onfocus", "this.select();")
            KB_121.Attributes.Add("onfocus", "this.select();")
            KB_122.Attributes.Add("onfocus", "this.select();")
            KB_123.Attributes.Add("onfocus", "this.select();")
            KB_124.Attributes.Add("onfocus", "this.select();")
            KB_125.Attributes.Add("onfocus", "this.select();")
            KB_126.Attributes.Add("onfocus", "this.select();")
            KB_131.Attributes.Add("onfocus", "this.select();")
            KB_132.Attributes.Add("onfocus", "this.select();")
            KB_134.Attributes.Add("onfocus", "this.select();")
            KB_135.Attributes.Add("onfocus", "this.select();")
            KB_136.Attributes.Add("onfocus", "this.select();")
            KB_133.Attributes.Add("onfocus", "this.select();")
            KB_141.Attributes.Add("onfocus", "this.select();")
            KB_142.Attributes.Add("onfocus", "this.select();")
            KB_143.Attributes.Add("onfocus", "this.select();")
            KB_144.Attributes.Add("onfocus", "this.select();")
            KB_145.Attributes.Add("onfocus", "this.select();")
            KB_146.Attributes.Add("onfocus", "this.select();")
            KB_151.Attributes.Add("onfocus", "this.select();")
            KB_152.Attributes.Add("onfocus", "this.select();")
            KB_153.Attributes.Add("onfocus", "this.select();")
            KB_154.Attributes.Add("onfocus", "this.select();")
            KB_155.Attributes.Add("onfocus", "this.select();")
            KB_156.Attributes.Add("onfocus", "this.select();")
            KB_161.Attributes.Add("onfocus", "this.select();")
            KB_162.Attributes.Add("onfocus", "this.select();")
            KB_163.Attributes.Add("onfocus", "this.select();")
            KB_164.Attributes.Add("onfocus", "this.select();")
            KB_165.Attributes.Add("onfocus", "this.select();")
            KB_166.Attributes.Add("onfocus", "this.select();")
            KB_171.Attributes.Add("onfocus", "this.select();")
            KB_172.Attributes.Add("onfocus", "this.select();")
            KB_173.Attributes.Add("onfocus", "this.select();")
            KB_174.Attributes.Add("onfocus", "this.select();")
            KB_175.Attributes.Add("onfocus", "this.select();")
            KB_176.Attributes.Add("onfocus", "this.select();")
            KB_181.Attributes.Add("onfocus", "this.select();")
            KB_182.Attributes.Add("onfocus", "this.select();")
            KB_183.Attributes.Add("onfocus", "this.select();")
            KB_184.Attributes.Add("onfocus", "this.select();")
            KB_185.Attributes.Add("onfocus", "this.select();")
            KB_186.Attributes.Add("onfocus", "this.select();")
            KB_191.Attributes.Add("onfocus", "this.select();")
            KB_192.Attributes.Add("onfocus", "this.select();")
            KB_193.Attributes.Add("onfocus", "this.select();")
            KB_194.Attributes.Add("onfocus", "this.select();")
            KB_195.Attributes.Add("onfocus", "this.select();")
            KB_196.Attributes.Add("onfocus", "this.select();")
            KB_206.Attributes.Add("onfocus", "this.select();")
            KB_201.Attributes.Add("onfocus", "this.select();")
            KB_202.Attributes.Add("onfocus", "this.select();")
            KB_203.Attributes.Add("onfocus", "this.select();")
            KB_204.Attributes.Add("onfocus", "this.select();")
            KB_205.Attributes.Add("onfocus", "this.select();")
            KB_211.Attributes.Add("onfocus", "this.select();")
            KB_212.Attributes.Add("onfocus", "this.select();")
            KB_213.Attributes.Add("onfocus", "this.select();")
            KB_214.Attributes.Add("onfocus", "this.select();")
            KB_215.Attributes.Add("onfocus", "this.select();")
            KB_216.Attributes.Add("onfocus", "this.select();")
            KB_221.Attributes.Add("onfocus", "this.select();")
            KB_222.Attributes.Add("onfocus", "this.select();")
            KB_223.Attributes.Add("onfocus", "this.select();")
            KB_224.Attributes.Add("onfocus", "this.select();")
            KB_225.Attributes.Add("onfocus", "this.select();")
            KB_226.Attributes.Add("onfocus", "this.select();")
            KB_231.Attributes.Add("onfocus", "this.select();")
            KB_232.Attributes.Add("onfocus", "this.select();")
            KB_233.Attributes.Add("onfocus", "this.select();")
            KB_234.Attributes.Add("onfocus", "this.select();")
            KB_235.Attributes.Add("onfocus", "this.select();")
            KB_236.Attributes.Add("onfocus", "this.select();")
            KB_241.Attributes.Add("onfocus", "this.select();")
            KB_242.Attributes.Add("onfocus", "this.select();")
            KB_243.Attributes.Add("onfocus", "this.select();")
            KB_244.Attributes.Add("onfocus", "this.select();")
            KB_245.Attributes.Add("onfocus", "this.select();")
            KB_246.Attributes.Add("onfocus", "this.select();")
            KB_247.Attributes.Add("onfocus", "this.select();")
            KB_248.Attributes.Add("onfocus", "this.select();")
            KB_249.Attributes.Add("onfocus", "this.select();")
            KB_251.Attributes.Add("onfocus", "this.select();")
            KB_252.Attributes.Add("onfocus", "this.select();")
            KB_253.Attributes.Add("onfocus", "this.select();")
            KB_254.Attributes.Add("onfocus", "this.select();")
            KB_255.Attributes.Add("onfocus", "this.select();")
            KB_256.Attributes.Add("onfocus", "this.select();")
            KB_257.Attributes.Add("onfocus", "this.select();")
            KB_258.Attributes.Add("onfocus", "this.select();")
            KB_259.Attributes.Add("onfocus", "this.select();")
            KB_261.Attributes.Add("onfocus", "this.select();")
            KB_262.Attributes.Add("onfocus", "this.select();")
            KB_263.Attributes.Add("onfocus", "this.select();")
            KB_264.Attributes.Add("onfocus", "this.select();")
            KB_265.Attributes.Add("onfocus", "this.select();")
            KB_266.Attributes.Add("onfocus", "this.select();")
            KB_267.Attributes.Add("onfocus", "this.select();")
            KB_268.Attributes.Add("onfocus", "this.select();")
            KB_269.Attributes.Add("onfocus", "this.select();")
            KB_271.Attributes.Add("onfocus", "this.select();")
            KB_272.Attributes.Add("onfocus", "this.select();")
            KB_273.Attributes.Add("onfocus", "this.select();")
            KB_274.Attributes.Add("onfocus", "this.select();")
            KB_275.Attributes.Add("onfocus", "this.select();")
            KB_276.Attributes.Add("onfocus", "this.select();")
            KB_277.Attributes.Add("onfocus", "this.select();")
            KB_278.Attributes.Add("onfocus", "this.select();")
            KB_279.Attributes.Add("onfocus", "this.select();")
            KB_281.Attributes.Add("onfocus", "this.select();")
            KB_282.Attributes.Add("onfocus", "this.select();")
            KB_283.Attributes.Add("onfocus", "this.select();")
            KB_284.Attributes.Add("onfocus", "this.select();")
            KB_285.Attributes.Add("onfocus", "this.select();")
            KB_286.Attributes.Add("onfocus", "this.select();")
            KB_287.Attributes.Add("onfocus", "this.select();")
            KB_288.Attributes.Add("onfocus", "this.select();")
            KB_289.Attributes.Add("onfocus", "this.select();")
            KB_291.Attributes.Add("onfocus", "this.select();")
            KB_292.Attributes.Add("onfocus", "this.select();")
            KB_293.Attributes.Add("onfocus", "this.select();")
            KB_294.Attributes.Add("onfocus", "this.select();")
            KB_295.Attributes.Add("onfocus", "this.select();")
            KB_296.Attributes.Add("onfocus", "this.select();")
            KB_297.Attributes.Add("onfocus", "this.select();")
            KB_298.Attributes.Add("onfocus", "this.select();")
            KB_299.Attributes.Add("onfocus", "this.select();")
            KB_301.Attributes.Add("onfocus", "this.select();")
            KB_302.Attributes.Add("onfocus", "this.select();")
            KB_303.Attributes.Add("onfocus", "this.select();")
            KB_304.Attributes.Add("onfocus", "this.select();")
            KB_305.Attributes.Add("onfocus", "this.select();")
            KB_306.Attributes.Add("onfocus", "this.select();")
            KB_307.Attributes.Add("onfocus", "this.select();")
            KB_308.Attributes.Add("onfocus", "this.select();")
            KB_309.Attributes.Add("onfocus", "this.select();")
            KB_311.Attributes.Add("onfocus", "this.select();")
            KB_312.Attributes.Add("onfocus", "this.select();")
            KB_313.Attributes.Add("onfocus", "this.select();")
            KB_314.Attributes.Add("onfocus", "this.select();")
            KB_315.Attributes.Add("onfocus", "this.select();")
            KB_316.Attributes.Add("onfocus", "this.select();")
            KB_317.Attributes.Add("onfocus", "this.select();")
            KB_318.Attributes.Add("onfocus", "this.select();")
            KB_319.Attributes.Add("onfocus", "this.select();")

            KB_324.Attributes.Add("onfocus", "this.select();")
            KB_325.Attributes.Add("onfocus", "this.select();")
            KB_326.Attributes.Add("onfocus", "this.select();")
            KB_327.Attributes.Add("onfocus", "this.select();")
            KB_328.Attributes.Add("onfocus", "this.select();")
            KB_329.Attributes.Add("onfocus", "this.select();")
            KB_334.Attributes.Add("onfocus", "this.select();")
            KB_335.Attributes.Add("onfocus", "this.select();")
            KB_336.Attributes.Add("onfocus", "this.select();")
            KB_337.Attributes.Add("onfocus", "this.select();")
            KB_338.Attributes.Add("onfocus", "this.select();")
            KB_339.Attributes.Add("onfocus", "this.select();")

            KB_344.Attributes.Add("onfocus", "this.select();")
            KB_345.Attributes.Add("onfocus", "this.select();")
            KB_346.Attributes.Add("onfocus", "this.select();")
            KB_347.Attributes.Add("onfocus", "this.select();")
            KB_348.Attributes.Add("onfocus", "this.select();")
            KB_349.Attributes.Add("onfocus", "this.select();")
            KB_354.Attributes.Add("onfocus", "this.select();")
            KB_355.Attributes.Add("onfocus", "this.select();")
            KB_356.Attributes.Add("onfocus", "this.select();")
            KB_357.Attributes.Add("onfocus", "this.select();")
            KB_358.Attributes.Add("onfocus", "this.select();")
            KB_359.Attributes.Add("onfocus", "this.select();")

            KB_364.Attributes.Add("onfocus", "this.select();")
            KB_365.Attributes.Add("onfocus", "this.select();")
            KB_366.Attributes.Add("onfocus", "this.select();")
            KB_367.Attributes.Add("onfocus", "this.select();")
            KB_368.Attributes.Add("onfocus", "this.select();")
            KB_369.Attributes.Add("onfocus", "this.select();")
            KB_374.Attributes.Add("onfocus", "this.select();")
            KB_375.Attributes.Add("onfocus", "this.select();")
            KB_376.Attributes.Add("onfocus", "this.select();")
            KB_377.Attributes.Add("onfocus", "this.select();")
            KB_378.Attributes.Add("onfocus", "this.select();")
            KB_379.Attributes.Add("onfocus", "this.select();")


            KB_384.Attributes.Add("onfocus", "this.select();")
            KB_385.Attributes.Add("onfocus", "this.select();")
            KB_386.Attributes.Add("onfocus", "this.select();")
            KB_387.Attributes.Add("onfocus", "this.select();")
            KB_388.Attributes.Add("onfocus", "this.select();")
            KB_389.Attributes.Add("onfocus", "this.select();")
            KB_394.Attributes.Add("onfocus", "this.select();")
            KB_395.Attributes.Add("onfocus", "this.select();")
            KB_396.Attributes.Add("onfocus", "this.select();")
            KB_397.Attributes.Add("onfocus", "this.select();")
            KB_398.Attributes.Add("onfocus", "this.select();")
            KB_399.Attributes.Add("onfocus", "this.select();")
            KB_404.Attributes.Add("onfocus", "this.select();")
            KB_405.Attributes.Add("onfocus", "this.select();")
            KB_406.Attributes.Add("onfocus", "this.select();")
            KB_407.Attributes.Add("onfocus", "this.select();")
            KB_408.Attributes.Add("onfocus", "this.select();")
            KB_409.Attributes.Add("onfocus", "this.select();")
            KB_414.Attributes.Add("onfocus", "this.select();")
            KB_415.Attributes.Add("onfocus", "this.select();")
            KB_416.Attributes.Add("onfocus", "this.select();")
            KB_417.Attributes.Add("onfocus", "this.select();")
            KB_418.Attributes.Add("onfocus", "this.select();")
            KB_419.Attributes.Add("onfocus", "this.select();")


            KB_424.Attributes.Add("onfocus", "this.select();")
            KB_425.Attributes.Add("onfocus", "this.select();")
            KB_426.Attributes.Add("onfocus", "this.select();")
            KB_427.Attributes.Add("onfocus", "this.select();")
            KB_428.Attributes.Add("onfocus", "this.select();")
            KB_429.Attributes.Add("onfocus", "this.select();")
            KB_434.Attributes.Add("onfocus", "this.select();")
            KB_435.Attributes.Add("onfocus", "this.select();")
            KB_436.Attributes.Add("onfocus", "this.select();")
            KB_437.Attributes.Add("onfocus", "this.select();")
            KB_438.Attributes.Add("onfocus", "this.select();")
            KB_439.Attributes.Add("onfocus", "this.select();")


            ' KB_901 to KB_903 get the select handler but are not in the read-only list, so they
            ' stay editable.
            KB_901.Attributes.Add("onfocus", "this.select();")
            KB_902.Attributes.Add("onfocus", "this.select();")
            KB_903.Attributes.Add("onfocus", "this.select();")

            ' dmy gets the same handler and is neither hidden nor made read-only here.
            dmy.Attributes.Add("onfocus", "this.select();")

            年月.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度　：　" & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & gﾈﾝｹﾞﾂ.ToString("M月")

            ' The report title is fixed text. The heading set just above joins the cm.GetWareki
            ' results for the fiscal year and the month with the literals 年度 and 年, then adds the
            ' month from format "M月", such as 5月 with no leading zero.
            Me.表題区分.Text = "国民健康保険事業状況報告書（経理別表）"
            ' Division 1 shows the 一般 label; any other gdiv value, not just 2, shows the 退職 label.
            Me.明細表題区分.Text = If(gdiv = 1, "［ 一　　般 ］", "［ 退　　職 ］")

            ' Format "00" pads the prefecture number to two digits, e.g. 1 becomes "01". The
            ' padded text is then spliced into the lookup condition on the next line, so it must
            ' be set first.
            TCD.Text = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString("00")
            ' cm.Refer reads TNM from 都道府県ﾏｽﾀ using a condition built by joining text; the last
            ' argument is passed as an empty string.
            TNM.Text = cm.Refer("都道府県ﾏｽﾀ", "TNM", "TCD = " & TCD.Text, "")
            HCD.Text = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString("000")
            ' The insurer name lookup names both TCD and HCD in its condition. HCD is the insurer
            ' number padded to three digits, e.g. 7 becomes "007".
            HNM.Text = cm.Refer("保険者マスタ", "HNM", "TCD = " & TCD.Text & " And HCD = " & HCD.Text, "")

            ' Data_Set runs after the header labels are filled, and its Boolean result is not
            ' checked. On a database error it reports through JMsgBox, and the rest of this block
            ' still runs.
            Data_Set()


            ' Walks only the page's top-level controls and their direct children, so a text box
            ' nested deeper is never chosen. The type is matched by its exact full name, which
            ' excludes classes derived from TextBox.
            For Each myControl As Object In Me.Page.Controls
                For Each myChildControl As Object In myControl.Controls
                    If myChildControl.GetType().ToString = "System.Web.UI.WebControls.TextBox" Then
                        ' Visible and ReadOnly are late-bound through Object and combined with
                        ' And. Both are evaluated, but only for controls that passed the TextBox
                        ' name check.
                        If myChildControl.Visible = True And myChildControl.ReadOnly = False Then
                            myChildControl.Focus()
                            ' Exit For leaves only the inner loop; the outer loop moves on to the
                            ' next top-level control and can call Focus again there.
                            Exit For
                        End If
                    End If
                Next
            Next

        End If

    End Sub


    ''' <summary>
    ''' Loads the saved screen values on a connection of its own. It connects to kokuho, runs the
    ''' select, copies the first row into the controls through Gamen_Set, and calls db.Disconnect in
    ''' Finally on every path. It returns True when the query ran, even with no rows, and False when
    ''' any step inside the Try threw.
    ''' </summary>
    Private Function Data_Set() As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim Sql As String = ""
        Dim db As New OdbcDbIf
        Dim retValue As Boolean = False

        ' The select text is built before the Try, so an error while building it is not caught
        ' here and goes up to Page_Load.
        Sql = Sql_Select_Set()

        Try

            db.Connect("kokuho")             'KOKUHO_DBへの接続

            dr = db.ExecuteSql2(Sql, -1)                                        'SELECT実行

            ' Only the first row is read and any further rows are ignored. With no rows, Gamen_Set
            ' is not called and the controls keep their markup values.
            If (dr.HasRows) Then                                                 'データがある場合
                dr.Read()                                                           '１行目読込
                Gamen_Set(dr)                                                       '画面項目に読込データ設定
            End If                                                               'END IF

            ' Set only after the read and the screen fill, so a failure inside Gamen_Set also
            ' leads to False.
            retValue = True

        Catch ex As Exception
            ' The exception is not rethrown: retValue stays False and the caller carries on.
            JMsgBox("Data_Set", ex.Message)
        Finally
            ' Disconnect runs on success and failure alike, before the reader is disposed. dr is
            ' checked for Nothing because the select may have thrown before dr was assigned.
            db.Disconnect()                                                         'KOKUHO_DBの切断
            If Not dr Is Nothing Then
                dr.Dispose()                                                        'drの破棄
            End If
        End Try

        Return retValue                                                             '関数の戻り値

        ' ===================================================================================================
    End Function
    ''' <summary>
    ''' Runs the same select and row mapping as the overload above, but on a connection owned by the
    ''' caller, and neither connects nor disconnects. It returns True or throws, and an empty result
    ''' still counts as success.
    ''' </summary>
    Private Function Data_Set(ByVal db As OdbcDbIf) As Boolean
        '-----------------------------------------------------------------------
        '　機能：データ表示処理
        '　引数：db
        '　戻値：True:読込内容に問題なし,False:読込内容に問題あり
        '-----------------------------------------------------------------------
        Dim dr As OdbcDataReader = Nothing
        Dim Sql As String = ""
        Dim retValue As Boolean = False
        Dim strProcName As String
        ' Reflection gives the name Data_Set, which goes into the error log entry.
        strProcName = System.Reflection.MethodBase.GetCurrentMethod().Name

        Sql = Sql_Select_Set()

        Try
            dr = db.ExecuteSql2(Sql, -1)                                        'SELECT実行

            If (dr.HasRows) Then                                                 'データがある場合
                dr.Read()                                                           '１行目読込
                Gamen_Set(dr)                                                       '画面項目に読込データ設定
            End If                                                               'END IF

            ' The reader is disposed here on success and in the Catch on failure, so it is not
            ' left open on the caller's connection.
            dr.Dispose()                                                            'drの破棄

            retValue = True

        Catch ex As Exception
            ' If the select itself threw, dr is still Nothing and Dispose is skipped.
            If dr IsNot Nothing Then dr.Dispose()

            ' The log entry records the client IP, then the browser name and version joined with
            ' no separator (e.g. "Chrome" and "120" give "Chrome120"), the user ID, the page name,
            ' this method's name, and the exception's source and message.
            Dim strIP As String = Web.HttpContext.Current.Request.UserHostAddress   'IPアドレス
            Dim strAGENT As String = Request.Browser.Browser + Request.Browser.Version     'ブラウザ

            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, strIP, strAGENT, guserid, "KB_1画面",
                                      strProcName, ex.Source, ex.Message))
            ' Rethrows after logging, so the caller that owns db sees the failure and decides what
            ' to do with the connection.
            Throw ex
        End Try

        Return retValue                                                             '関数の戻り値

        ' ===================================================================================================
    End Function
    ''' <summary>
    ''' Saves the screen through three update statements on the caller's connection, in the order
    ''' 01, 02, 03. A new timestamp is written into gupdchk(0) before any statement is built. A
    ''' statement that affects zero rows is treated as another user having processed the data and
    ''' stops the method with that message. This method neither commits nor rolls back, so anything
    ''' done by earlier statements when a later one fails is left to the caller's handling of db.
    ''' </summary>
    Private Function Data_Update(ByVal db As OdbcDbIf) As Boolean
        '-----------------------------------------------------------------------
        '　機能：データ登録処理
        '　引数：db
        '　戻値：True:OK,False:NG
        '-----------------------------------------------------------------------

        Dim Sql As String = ""
        Dim retValue As Boolean = False
        Dim strProcName As String
        ' Reflection gives the name Data_Update, which goes into the error log entry.
        strProcName = System.Reflection.MethodBase.GetCurrentMethod().Name

        '排他制御（更新直前チェック）
        Dim dtLastUpDt As DateTime = System.DateTime.Now
        ' The stamp is "yyyy/MM/dd HH:mm:ss" (19 characters) followed by the unpadded millisecond
        ' count, so it is 20 to 22 characters long before trimming.
        gupdchk(0) = dtLastUpDt.ToString("yyyy/MM/dd HH:mm:ss") & dtLastUpDt.Millisecond
        ' Cutting to 20 characters keeps the date-time plus the first digit of the millisecond
        ' count: 457 ms and 45 ms both give 4, and 7 ms gives 7. Substring stays in range because
        ' the millisecond part always has at least one digit.
        gupdchk(0) = gupdchk(0).Substring(0, 20)

        Try
            '医療費等_総括表(経理)部の作成
            Sql = Sql_Update_Set_01()
            ' A zero row count is taken to mean the data was changed by someone else. The
            ' remaining statements are skipped, and the Catch logs the message and rethrows it.
            If db.ExecuteSql5(Sql, -1) = 0 Then
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            End If
            ' The second statement follows the same zero-row rule and runs only after the first
            ' one affected at least one row.
            Sql = Sql_Update_Set_02()
            If db.ExecuteSql5(Sql, -1) = 0 Then
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            End If
            ' The third statement runs only when both earlier ones affected rows.
            Sql = Sql_Update_Set_03()
            If db.ExecuteSql5(Sql, -1) = 0 Then
                Throw New Exception("他のユーザが処理しました。メニューに戻ってください。")
            End If

            '排他制御（更新セット）
            gupdchk(1) = gupdchk(0)
            ' Only after all three updates succeed is the new stamp copied into slots 1 to 3, so
            ' all four slots then hold the same value.
            gupdchk(2) = gupdchk(0)
            gupdchk(3) = gupdchk(0)
            ' Storing the array in the session lets Page_Load restore gupdchk on the next request.
            ' On failure this line is never reached and the session keeps the previous stamps,
            ' even though gupdchk(0) in memory already holds the new one.
            Session("UpdChk") = gupdchk

            ' The only assignment of True, reached after all three statements affected rows.
            retValue = True

        Catch ex As Exception

            Dim strIP As String = Web.HttpContext.Current.Request.UserHostAddress   'IPアドレス
            Dim strAGENT As String = Request.Browser.Browser + Request.Browser.Version     'ブラウザ

            ' Uses the same log format as Data_Set, so a zero-row conflict is logged with the
            ' other-user message as its text.
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, strIP, strAGENT, guserid, "KB_1画面",
                                      strProcName, ex.Source, ex.Message))
            Throw ex
        End Try

        ' Reached only on success, so the value returned is True; every failure leaves by
        ' exception.
        Return retValue                                                             '関数の戻り値

        ' ===================================================================================================
    End Function
End Class
End Namespace
