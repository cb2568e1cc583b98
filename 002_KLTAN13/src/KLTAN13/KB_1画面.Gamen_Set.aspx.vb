Imports System.Data.Odbc
Imports System.Web.UI

Namespace KLTAN13
Partial Public Class KB_1画面
    Inherits System.Web.UI.Page

#Region "Gamen_Set"
    ''' <summary>
    ''' Fills every field on the page from the current row of Rd, so the caller must already have
    ''' called Read and got True, or the first column read throws. Each field reads its column by
    ''' name, and a name the row does not carry throws from the reader's indexer rather than leaving
    ''' the field blank. Numeric fields show 0 for NULL and the three note fields show blank. It
    ''' also writes the era-form headings from gﾈﾝﾄﾞ and gﾈﾝｹﾞﾂ and stores the UPDCHK markers in the
    ''' session.
    ''' </summary>
    Private Function Gamen_Set(ByVal Rd As OdbcDataReader) As Boolean
        'NULL値考慮

        KB_101.Text = IIf(Not IsDBNull(Rd("tb1_KB_101")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_101")), "0")
        ' IIf is an ordinary function, so both branches are evaluated before the test.
        ' String.Format therefore runs even on a NULL column. Formatting DBNull gives an empty
        ' string, and that result is then discarded in favour of "0".
        KB_102.Text = IIf(Not IsDBNull(Rd("tb1_KB_102")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_102")), "0")
        ' The pattern "{0:##,###,###,##0}" has group separators between digit placeholders, so
        ' grouping follows the current culture's group sizes, not where the commas sit in the
        ' pattern. With a culture that groups by three and uses a comma, 1234567 becomes
        ' "1,234,567".
        KB_103.Text = IIf(Not IsDBNull(Rd("tb1_KB_103")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_103")), "0")
        ' The integer part is never cut to the width of the pattern. 12345678901 has more digits
        ' than the pattern has placeholders, and it still shows in full as "12,345,678,901". A
        ' negative value keeps its leading minus, so -1500 shows as "-1,500".
        KB_104.Text = IIf(Not IsDBNull(Rd("tb1_KB_104")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_104")), "0")
        ' The pattern has no decimal point, so any fractional part is rounded away in the shown
        ' text. A stored 12.4 shows as "12" and 12.6 shows as "13".
        KB_105.Text = IIf(Not IsDBNull(Rd("tb1_KB_105")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_105")), "0")
        ' String.Format is called without a format provider. Both the separator character and the
        ' grouping therefore come from the culture of the thread serving the request. A different
        ' culture on the server changes the text of every numeric field filled here.
        KB_106.Text = IIf(Not IsDBNull(Rd("tb1_KB_106")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_106")), "0")
        ' Each line reads its column twice, once for the NULL test and once for the value. That
        ' relies on the reader not being opened for sequential access, which would allow each
        ' column to be read only once and in column order. This method also reads columns in its
        ' own order, not in the order they appear in the row.
        KB_111.Text = IIf(Not IsDBNull(Rd("tb1_KB_111")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_111")), "0")
        KB_112.Text = IIf(Not IsDBNull(Rd("tb1_KB_112")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_112")), "0")
        KB_113.Text = IIf(Not IsDBNull(Rd("tb1_KB_113")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_113")), "0")
        ' A column whose type is text passes through String.Format unchanged, because the numeric
        ' pattern applies only to formattable values. Such a field would show the stored text as
        ' it is, not a grouped number.
        KB_114.Text = IIf(Not IsDBNull(Rd("tb1_KB_114")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_114")), "0")
        KB_115.Text = IIf(Not IsDBNull(Rd("tb1_KB_115")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_115")), "0")
        KB_116.Text = IIf(Not IsDBNull(Rd("tb1_KB_116")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_116")), "0")
        ' In tb1 each group of ten uses only the numbers x1 to x6, from 101 to 106 through 191 to
        ' 196. A control numbered x7, x8 or x9 in this range gets no value from this method.
        KB_121.Text = IIf(Not IsDBNull(Rd("tb1_KB_121")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_121")), "0")
        KB_122.Text = IIf(Not IsDBNull(Rd("tb1_KB_122")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_122")), "0")
        KB_123.Text = IIf(Not IsDBNull(Rd("tb1_KB_123")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_123")), "0")
        KB_124.Text = IIf(Not IsDBNull(Rd("tb1_KB_124")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_124")), "0")
        KB_125.Text = IIf(Not IsDBNull(Rd("tb1_KB_125")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_125")), "0")
        KB_126.Text = IIf(Not IsDBNull(Rd("tb1_KB_126")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_126")), "0")
        ' The KB_13x lines run 131, 132, 134, 135, 136 and then 133. Anyone checking this group
        ' for a gap should look past KB_136 before deciding that KB_133 is not read.
        KB_131.Text = IIf(Not IsDBNull(Rd("tb1_KB_131")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_131")), "0")
        KB_132.Text = IIf(Not IsDBNull(Rd("tb1_KB_132")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_132")), "0")
        KB_134.Text = IIf(Not IsDBNull(Rd("tb1_KB_134")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_134")), "0")
        KB_135.Text = IIf(Not IsDBNull(Rd("tb1_KB_135")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_135")), "0")
        KB_136.Text = IIf(Not IsDBNull(Rd("tb1_KB_136")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_136")), "0")
        ' KB_133 sits after KB_136 here. The order of these assignments has no effect, because
        ' each line reads only its own column and writes only its own field.
        KB_133.Text = IIf(Not IsDBNull(Rd("tb1_KB_133")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_133")), "0")
        ' A NULL column and a stored zero look the same on screen, since both end as "0". Code
        ' that reads these fields back cannot tell the two apart from the text alone.
        KB_141.Text = IIf(Not IsDBNull(Rd("tb1_KB_141")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_141")), "0")
        KB_142.Text = IIf(Not IsDBNull(Rd("tb1_KB_142")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_142")), "0")
        KB_143.Text = IIf(Not IsDBNull(Rd("tb1_KB_143")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_143")), "0")
        KB_144.Text = IIf(Not IsDBNull(Rd("tb1_KB_144")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_144")), "0")
        KB_145.Text = IIf(Not IsDBNull(Rd("tb1_KB_145")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_145")), "0")
        KB_146.Text = IIf(Not IsDBNull(Rd("tb1_KB_146")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_146")), "0")
        ' Placeholders written as # produce no leading zeros, and only the final 0 forces a digit.
        ' So 5 shows as "5", and 0 shows as "0" rather than blank.
        KB_151.Text = IIf(Not IsDBNull(Rd("tb1_KB_151")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_151")), "0")
        KB_152.Text = IIf(Not IsDBNull(Rd("tb1_KB_152")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_152")), "0")
        KB_153.Text = IIf(Not IsDBNull(Rd("tb1_KB_153")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_153")), "0")
        KB_154.Text = IIf(Not IsDBNull(Rd("tb1_KB_154")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_154")), "0")
        KB_155.Text = IIf(Not IsDBNull(Rd("tb1_KB_155")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_155")), "0")
        KB_156.Text = IIf(Not IsDBNull(Rd("tb1_KB_156")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_156")), "0")
        ' Setting Text replaces the field's content outright. Whatever the field held before this
        ' call, including text posted back from the browser, is overwritten by the value from the
        ' current row.
        KB_161.Text = IIf(Not IsDBNull(Rd("tb1_KB_161")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_161")), "0")
        KB_162.Text = IIf(Not IsDBNull(Rd("tb1_KB_162")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_162")), "0")
        KB_163.Text = IIf(Not IsDBNull(Rd("tb1_KB_163")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_163")), "0")
        KB_164.Text = IIf(Not IsDBNull(Rd("tb1_KB_164")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_164")), "0")
        KB_165.Text = IIf(Not IsDBNull(Rd("tb1_KB_165")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_165")), "0")
        KB_166.Text = IIf(Not IsDBNull(Rd("tb1_KB_166")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_166")), "0")
        ' Every numeric field here repeats the same pattern and the same NULL rule inline, with no
        ' shared helper. A change to how numbers are shown has to be made on every line to stay
        ' consistent.
        KB_171.Text = IIf(Not IsDBNull(Rd("tb1_KB_171")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_171")), "0")
        KB_172.Text = IIf(Not IsDBNull(Rd("tb1_KB_172")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_172")), "0")
        KB_173.Text = IIf(Not IsDBNull(Rd("tb1_KB_173")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_173")), "0")
        KB_174.Text = IIf(Not IsDBNull(Rd("tb1_KB_174")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_174")), "0")
        KB_175.Text = IIf(Not IsDBNull(Rd("tb1_KB_175")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_175")), "0")
        KB_176.Text = IIf(Not IsDBNull(Rd("tb1_KB_176")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_176")), "0")
        KB_181.Text = IIf(Not IsDBNull(Rd("tb1_KB_181")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_181")), "0")
        KB_182.Text = IIf(Not IsDBNull(Rd("tb1_KB_182")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_182")), "0")
        KB_183.Text = IIf(Not IsDBNull(Rd("tb1_KB_183")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_183")), "0")
        KB_184.Text = IIf(Not IsDBNull(Rd("tb1_KB_184")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_184")), "0")
        KB_185.Text = IIf(Not IsDBNull(Rd("tb1_KB_185")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_185")), "0")
        KB_186.Text = IIf(Not IsDBNull(Rd("tb1_KB_186")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_186")), "0")
        ' Rd is only read here, never advanced or closed. Moving to another row or closing the
        ' reader is left to the caller, and the reader must stay open until this method returns.
        KB_191.Text = IIf(Not IsDBNull(Rd("tb1_KB_191")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_191")), "0")
        KB_192.Text = IIf(Not IsDBNull(Rd("tb1_KB_192")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_192")), "0")
        KB_193.Text = IIf(Not IsDBNull(Rd("tb1_KB_193")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_193")), "0")
        KB_194.Text = IIf(Not IsDBNull(Rd("tb1_KB_194")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_194")), "0")
        KB_195.Text = IIf(Not IsDBNull(Rd("tb1_KB_195")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_195")), "0")
        KB_196.Text = IIf(Not IsDBNull(Rd("tb1_KB_196")), String.Format("{0:##,###,###,##0}", Rd("tb1_KB_196")), "0")

        ' The column prefix changes to tb2_ here. The control number alone does not pick the
        ' table: KB_201 to KB_236 read tb2, and from KB_241 on they read tb3. KB_206 coming first
        ' changes nothing, since the lines are independent.
        KB_206.Text = IIf(Not IsDBNull(Rd("tb2_KB_206")), String.Format("{0:##,###,###,##0}", Rd("tb2_KB_206")), "0")
        ' tb2 keeps the tb1 layout of x1 to x6 per group of ten, in four groups from 201 to 236.
        KB_201.Text = IIf(Not IsDBNull(Rd("tb2_KB_201")), String.Format("{0:##,###,###,##0}", Rd("tb2_KB_201")), "0")
        KB_202.Text = IIf(Not IsDBNull(Rd("tb2_KB_202")), String.Format("{0:##,###,###,##0}", Rd("tb2_KB_202")), "0")
        KB_203.Text = IIf(Not IsDBNull(Rd("tb2_KB_203")), String.Format("{0:##,###,###,##0}", Rd("tb2_KB_203")), "0")
        KB_204.Text = IIf(Not IsDBNull(Rd("tb2_KB_204")), String.Format("{0:##,###,###,##0}", Rd("tb2_KB_204")), "0")
        KB_205.Text = IIf(Not IsDBNull(Rd("tb2_KB_205")), String.Format("{0:##,###,###,##0}", Rd("tb2_KB_205")), "0")
        KB_211.Text = IIf(Not IsDBNull(Rd("tb2_KB_211")), String.Format("{0:##,###,###,##0}", Rd("tb2_KB_211")), "0")
        KB_212.Text = IIf(Not IsDBNull(Rd("tb2_KB_212")), String.Format("{0:##,###,###,##0}", Rd("tb2_KB_212")), "0")
        KB_213.Text = IIf(Not IsDBNull(Rd("tb2_KB_213")), String.Format("{0:##,###,###,##0}", Rd("tb2_KB_213")), "0")
        KB_214.Text = IIf(Not IsDBNull(Rd("tb2_KB_214")), String.Format("{0:##,###,###,##0}", Rd("tb2_KB_214")), "0")
        KB_215.Text = IIf(Not IsDBNull(Rd("tb2_KB_215")), String.Format("{0:##,###,###,##0}", Rd("tb2_KB_215")), "0")
        KB_216.Text = IIf(Not IsDBNull(Rd("tb2_KB_216")), String.Format("{0:##,###,###,##0}", Rd("tb2_KB_216")), "0")
        ' If a lookup throws partway through, the fields above it already show the new row and
        ' those below keep their earlier text. The markers and the session entry at the end are
        ' then not updated, so the page and the stored markers no longer match.
        KB_221.Text = IIf(Not IsDBNull(Rd("tb2_KB_221")), String.Format("{0:##,###,###,##0}", Rd("tb2_KB_221")), "0")
        KB_222.Text = IIf(Not IsDBNull(Rd("tb2_KB_222")), String.Format("{0:##,###,###,##0}", Rd("tb2_KB_222")), "0")
        KB_223.Text = IIf(Not IsDBNull(Rd("tb2_KB_223")), String.Format("{0:##,###,###,##0}", Rd("tb2_KB_223")), "0")
        KB_224.Text = IIf(Not IsDBNull(Rd("tb2_KB_224")), String.Format("{0:##,###,###,##0}", Rd("tb2_KB_224")), "0")
        KB_225.Text = IIf(Not IsDBNull(Rd("tb2_KB_225")), String.Format("{0:##,###,###,##0}", Rd("tb2_KB_225")), "0")
        KB_226.Text = IIf(Not IsDBNull(Rd("tb2_KB_226")), String.Format("{0:##,###,###,##0}", Rd("tb2_KB_226")), "0")
        ' KB_231 to KB_236 close the tb2 block. A control added to this range needs its line
        ' written with the tb2_ prefix, or it reads a column the row does not carry.
        KB_231.Text = IIf(Not IsDBNull(Rd("tb2_KB_231")), String.Format("{0:##,###,###,##0}", Rd("tb2_KB_231")), "0")
        KB_232.Text = IIf(Not IsDBNull(Rd("tb2_KB_232")), String.Format("{0:##,###,###,##0}", Rd("tb2_KB_232")), "0")
        KB_233.Text = IIf(Not IsDBNull(Rd("tb2_KB_233")), String.Format("{0:##,###,###,##0}", Rd("tb2_KB_233")), "0")
        KB_234.Text = IIf(Not IsDBNull(Rd("tb2_KB_234")), String.Format("{0:##,###,###,##0}", Rd("tb2_KB_234")), "0")
        KB_235.Text = IIf(Not IsDBNull(Rd("tb2_KB_235")), String.Format("{0:##,###,###,##0}", Rd("tb2_KB_235")), "0")
        KB_236.Text = IIf(Not IsDBNull(Rd("tb2_KB_236")), String.Format("{0:##,###,###,##0}", Rd("tb2_KB_236")), "0")
        ' From here every column carries the tb3_ prefix, through the note fields and the marker.
        ' The name here must match the prefixed name the row actually carries. A field moved to
        ' another table needs this line changed to the new prefix, and nothing else links the two.
        KB_241.Text = IIf(Not IsDBNull(Rd("tb3_KB_241")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_241")), "0")
        ' tb3 starts with nine fields per group, x1 to x9, from 241 through 319. This differs from
        ' the six-per-group layout of tb1 and tb2.
        KB_242.Text = IIf(Not IsDBNull(Rd("tb3_KB_242")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_242")), "0")
        KB_243.Text = IIf(Not IsDBNull(Rd("tb3_KB_243")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_243")), "0")
        KB_244.Text = IIf(Not IsDBNull(Rd("tb3_KB_244")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_244")), "0")
        KB_245.Text = IIf(Not IsDBNull(Rd("tb3_KB_245")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_245")), "0")
        KB_246.Text = IIf(Not IsDBNull(Rd("tb3_KB_246")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_246")), "0")
        KB_247.Text = IIf(Not IsDBNull(Rd("tb3_KB_247")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_247")), "0")
        KB_248.Text = IIf(Not IsDBNull(Rd("tb3_KB_248")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_248")), "0")
        KB_249.Text = IIf(Not IsDBNull(Rd("tb3_KB_249")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_249")), "0")
        ' The numbering goes straight from x9 to the next x1 and skips x0, so 249 is followed by
        ' 251. No control whose number ends in 0 is read anywhere in this method.
        KB_251.Text = IIf(Not IsDBNull(Rd("tb3_KB_251")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_251")), "0")
        KB_252.Text = IIf(Not IsDBNull(Rd("tb3_KB_252")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_252")), "0")
        KB_253.Text = IIf(Not IsDBNull(Rd("tb3_KB_253")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_253")), "0")
        KB_254.Text = IIf(Not IsDBNull(Rd("tb3_KB_254")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_254")), "0")
        KB_255.Text = IIf(Not IsDBNull(Rd("tb3_KB_255")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_255")), "0")
        KB_256.Text = IIf(Not IsDBNull(Rd("tb3_KB_256")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_256")), "0")
        KB_257.Text = IIf(Not IsDBNull(Rd("tb3_KB_257")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_257")), "0")
        KB_258.Text = IIf(Not IsDBNull(Rd("tb3_KB_258")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_258")), "0")
        KB_259.Text = IIf(Not IsDBNull(Rd("tb3_KB_259")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_259")), "0")
        KB_261.Text = IIf(Not IsDBNull(Rd("tb3_KB_261")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_261")), "0")
        KB_262.Text = IIf(Not IsDBNull(Rd("tb3_KB_262")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_262")), "0")
        KB_263.Text = IIf(Not IsDBNull(Rd("tb3_KB_263")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_263")), "0")
        KB_264.Text = IIf(Not IsDBNull(Rd("tb3_KB_264")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_264")), "0")
        KB_265.Text = IIf(Not IsDBNull(Rd("tb3_KB_265")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_265")), "0")
        KB_266.Text = IIf(Not IsDBNull(Rd("tb3_KB_266")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_266")), "0")
        KB_267.Text = IIf(Not IsDBNull(Rd("tb3_KB_267")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_267")), "0")
        KB_268.Text = IIf(Not IsDBNull(Rd("tb3_KB_268")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_268")), "0")
        KB_269.Text = IIf(Not IsDBNull(Rd("tb3_KB_269")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_269")), "0")
        KB_271.Text = IIf(Not IsDBNull(Rd("tb3_KB_271")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_271")), "0")
        KB_272.Text = IIf(Not IsDBNull(Rd("tb3_KB_272")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_272")), "0")
        KB_273.Text = IIf(Not IsDBNull(Rd("tb3_KB_273")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_273")), "0")
        KB_274.Text = IIf(Not IsDBNull(Rd("tb3_KB_274")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_274")), "0")
        KB_275.Text = IIf(Not IsDBNull(Rd("tb3_KB_275")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_275")), "0")
        KB_276.Text = IIf(Not IsDBNull(Rd("tb3_KB_276")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_276")), "0")
        KB_277.Text = IIf(Not IsDBNull(Rd("tb3_KB_277")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_277")), "0")
        KB_278.Text = IIf(Not IsDBNull(Rd("tb3_KB_278")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_278")), "0")
        KB_279.Text = IIf(Not IsDBNull(Rd("tb3_KB_279")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_279")), "0")
        KB_281.Text = IIf(Not IsDBNull(Rd("tb3_KB_281")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_281")), "0")
        KB_282.Text = IIf(Not IsDBNull(Rd("tb3_KB_282")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_282")), "0")
        KB_283.Text = IIf(Not IsDBNull(Rd("tb3_KB_283")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_283")), "0")
        KB_284.Text = IIf(Not IsDBNull(Rd("tb3_KB_284")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_284")), "0")
        KB_285.Text = IIf(Not IsDBNull(Rd("tb3_KB_285")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_285")), "0")
        KB_286.Text = IIf(Not IsDBNull(Rd("tb3_KB_286")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_286")), "0")
        KB_287.Text = IIf(Not IsDBNull(Rd("tb3_KB_287")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_287")), "0")
        KB_288.Text = IIf(Not IsDBNull(Rd("tb3_KB_288")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_288")), "0")
        KB_289.Text = IIf(Not IsDBNull(Rd("tb3_KB_289")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_289")), "0")
        KB_291.Text = IIf(Not IsDBNull(Rd("tb3_KB_291")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_291")), "0")
        KB_292.Text = IIf(Not IsDBNull(Rd("tb3_KB_292")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_292")), "0")
        KB_293.Text = IIf(Not IsDBNull(Rd("tb3_KB_293")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_293")), "0")
        KB_294.Text = IIf(Not IsDBNull(Rd("tb3_KB_294")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_294")), "0")
        KB_295.Text = IIf(Not IsDBNull(Rd("tb3_KB_295")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_295")), "0")
        KB_296.Text = IIf(Not IsDBNull(Rd("tb3_KB_296")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_296")), "0")
        KB_297.Text = IIf(Not IsDBNull(Rd("tb3_KB_297")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_297")), "0")
        KB_298.Text = IIf(Not IsDBNull(Rd("tb3_KB_298")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_298")), "0")
        KB_299.Text = IIf(Not IsDBNull(Rd("tb3_KB_299")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_299")), "0")
        ' The step from 299 to 301 keeps the same table prefix and pattern. The tb3 block
        ' continues across the hundreds without any change.
        KB_301.Text = IIf(Not IsDBNull(Rd("tb3_KB_301")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_301")), "0")
        KB_302.Text = IIf(Not IsDBNull(Rd("tb3_KB_302")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_302")), "0")
        KB_303.Text = IIf(Not IsDBNull(Rd("tb3_KB_303")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_303")), "0")
        KB_304.Text = IIf(Not IsDBNull(Rd("tb3_KB_304")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_304")), "0")
        KB_305.Text = IIf(Not IsDBNull(Rd("tb3_KB_305")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_305")), "0")
        KB_306.Text = IIf(Not IsDBNull(Rd("tb3_KB_306")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_306")), "0")
        KB_307.Text = IIf(Not IsDBNull(Rd("tb3_KB_307")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_307")), "0")
        KB_308.Text = IIf(Not IsDBNull(Rd("tb3_KB_308")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_308")), "0")
        KB_309.Text = IIf(Not IsDBNull(Rd("tb3_KB_309")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_309")), "0")
        ' KB_311 to KB_319 is the last nine-field group. After it the layout drops to six fields
        ' per group, so KB_320 to KB_323 are not read.
        KB_311.Text = IIf(Not IsDBNull(Rd("tb3_KB_311")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_311")), "0")
        KB_312.Text = IIf(Not IsDBNull(Rd("tb3_KB_312")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_312")), "0")
        KB_313.Text = IIf(Not IsDBNull(Rd("tb3_KB_313")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_313")), "0")
        KB_314.Text = IIf(Not IsDBNull(Rd("tb3_KB_314")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_314")), "0")
        KB_315.Text = IIf(Not IsDBNull(Rd("tb3_KB_315")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_315")), "0")
        KB_316.Text = IIf(Not IsDBNull(Rd("tb3_KB_316")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_316")), "0")
        KB_317.Text = IIf(Not IsDBNull(Rd("tb3_KB_317")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_317")), "0")
        KB_318.Text = IIf(Not IsDBNull(Rd("tb3_KB_318")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_318")), "0")
        KB_319.Text = IIf(Not IsDBNull(Rd("tb3_KB_319")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_319")), "0")
        ' From this point each group of ten fills only the x4 to x9 controls. The control name and
        ' the column name share the number, and that shared number is the only thing tying a field
        ' to its column.
        KB_324.Text = IIf(Not IsDBNull(Rd("tb3_KB_324")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_324")), "0")
        KB_325.Text = IIf(Not IsDBNull(Rd("tb3_KB_325")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_325")), "0")
        KB_326.Text = IIf(Not IsDBNull(Rd("tb3_KB_326")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_326")), "0")
        KB_327.Text = IIf(Not IsDBNull(Rd("tb3_KB_327")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_327")), "0")
        KB_328.Text = IIf(Not IsDBNull(Rd("tb3_KB_328")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_328")), "0")
        KB_329.Text = IIf(Not IsDBNull(Rd("tb3_KB_329")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_329")), "0")
        KB_334.Text = IIf(Not IsDBNull(Rd("tb3_KB_334")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_334")), "0")
        KB_335.Text = IIf(Not IsDBNull(Rd("tb3_KB_335")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_335")), "0")
        KB_336.Text = IIf(Not IsDBNull(Rd("tb3_KB_336")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_336")), "0")
        KB_337.Text = IIf(Not IsDBNull(Rd("tb3_KB_337")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_337")), "0")
        KB_338.Text = IIf(Not IsDBNull(Rd("tb3_KB_338")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_338")), "0")
        KB_339.Text = IIf(Not IsDBNull(Rd("tb3_KB_339")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_339")), "0")
        KB_344.Text = IIf(Not IsDBNull(Rd("tb3_KB_344")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_344")), "0")
        KB_345.Text = IIf(Not IsDBNull(Rd("tb3_KB_345")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_345")), "0")
        KB_346.Text = IIf(Not IsDBNull(Rd("tb3_KB_346")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_346")), "0")
        KB_347.Text = IIf(Not IsDBNull(Rd("tb3_KB_347")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_347")), "0")
        KB_348.Text = IIf(Not IsDBNull(Rd("tb3_KB_348")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_348")), "0")
        KB_349.Text = IIf(Not IsDBNull(Rd("tb3_KB_349")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_349")), "0")
        KB_354.Text = IIf(Not IsDBNull(Rd("tb3_KB_354")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_354")), "0")
        KB_355.Text = IIf(Not IsDBNull(Rd("tb3_KB_355")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_355")), "0")
        KB_356.Text = IIf(Not IsDBNull(Rd("tb3_KB_356")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_356")), "0")
        KB_357.Text = IIf(Not IsDBNull(Rd("tb3_KB_357")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_357")), "0")
        KB_358.Text = IIf(Not IsDBNull(Rd("tb3_KB_358")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_358")), "0")
        KB_359.Text = IIf(Not IsDBNull(Rd("tb3_KB_359")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_359")), "0")
        KB_364.Text = IIf(Not IsDBNull(Rd("tb3_KB_364")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_364")), "0")
        KB_365.Text = IIf(Not IsDBNull(Rd("tb3_KB_365")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_365")), "0")
        KB_366.Text = IIf(Not IsDBNull(Rd("tb3_KB_366")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_366")), "0")
        KB_367.Text = IIf(Not IsDBNull(Rd("tb3_KB_367")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_367")), "0")
        KB_368.Text = IIf(Not IsDBNull(Rd("tb3_KB_368")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_368")), "0")
        KB_369.Text = IIf(Not IsDBNull(Rd("tb3_KB_369")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_369")), "0")
        KB_374.Text = IIf(Not IsDBNull(Rd("tb3_KB_374")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_374")), "0")
        KB_375.Text = IIf(Not IsDBNull(Rd("tb3_KB_375")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_375")), "0")
        KB_376.Text = IIf(Not IsDBNull(Rd("tb3_KB_376")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_376")), "0")
        KB_377.Text = IIf(Not IsDBNull(Rd("tb3_KB_377")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_377")), "0")
        KB_378.Text = IIf(Not IsDBNull(Rd("tb3_KB_378")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_378")), "0")
        KB_379.Text = IIf(Not IsDBNull(Rd("tb3_KB_379")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_379")), "0")
        KB_384.Text = IIf(Not IsDBNull(Rd("tb3_KB_384")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_384")), "0")
        KB_385.Text = IIf(Not IsDBNull(Rd("tb3_KB_385")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_385")), "0")
        KB_386.Text = IIf(Not IsDBNull(Rd("tb3_KB_386")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_386")), "0")
        KB_387.Text = IIf(Not IsDBNull(Rd("tb3_KB_387")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_387")), "0")
        KB_388.Text = IIf(Not IsDBNull(Rd("tb3_KB_388")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_388")), "0")
        KB_389.Text = IIf(Not IsDBNull(Rd("tb3_KB_389")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_389")), "0")
        KB_394.Text = IIf(Not IsDBNull(Rd("tb3_KB_394")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_394")), "0")
        KB_395.Text = IIf(Not IsDBNull(Rd("tb3_KB_395")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_395")), "0")
        KB_396.Text = IIf(Not IsDBNull(Rd("tb3_KB_396")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_396")), "0")
        KB_397.Text = IIf(Not IsDBNull(Rd("tb3_KB_397")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_397")), "0")
        KB_398.Text = IIf(Not IsDBNull(Rd("tb3_KB_398")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_398")), "0")
        KB_399.Text = IIf(Not IsDBNull(Rd("tb3_KB_399")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_399")), "0")
        ' The range passes from 399 to 404 under the same x4 to x9 rule, so KB_400 to KB_403 are
        ' not read.
        KB_404.Text = IIf(Not IsDBNull(Rd("tb3_KB_404")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_404")), "0")
        KB_405.Text = IIf(Not IsDBNull(Rd("tb3_KB_405")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_405")), "0")
        KB_406.Text = IIf(Not IsDBNull(Rd("tb3_KB_406")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_406")), "0")
        KB_407.Text = IIf(Not IsDBNull(Rd("tb3_KB_407")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_407")), "0")
        KB_408.Text = IIf(Not IsDBNull(Rd("tb3_KB_408")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_408")), "0")
        KB_409.Text = IIf(Not IsDBNull(Rd("tb3_KB_409")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_409")), "0")
        KB_414.Text = IIf(Not IsDBNull(Rd("tb3_KB_414")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_414")), "0")
        KB_415.Text = IIf(Not IsDBNull(Rd("tb3_KB_415")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_415")), "0")
        KB_416.Text = IIf(Not IsDBNull(Rd("tb3_KB_416")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_416")), "0")
        KB_417.Text = IIf(Not IsDBNull(Rd("tb3_KB_417")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_417")), "0")
        KB_418.Text = IIf(Not IsDBNull(Rd("tb3_KB_418")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_418")), "0")
        KB_419.Text = IIf(Not IsDBNull(Rd("tb3_KB_419")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_419")), "0")
        KB_424.Text = IIf(Not IsDBNull(Rd("tb3_KB_424")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_424")), "0")
        KB_425.Text = IIf(Not IsDBNull(Rd("tb3_KB_425")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_425")), "0")
        KB_426.Text = IIf(Not IsDBNull(Rd("tb3_KB_426")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_426")), "0")
        KB_427.Text = IIf(Not IsDBNull(Rd("tb3_KB_427")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_427")), "0")
        KB_428.Text = IIf(Not IsDBNull(Rd("tb3_KB_428")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_428")), "0")
        KB_429.Text = IIf(Not IsDBNull(Rd("tb3_KB_429")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_429")), "0")
        ' KB_434 to KB_439 is the last numeric group. No number between 439 and 901 is read, and
        ' the three note fields follow.
        KB_434.Text = IIf(Not IsDBNull(Rd("tb3_KB_434")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_434")), "0")
        KB_435.Text = IIf(Not IsDBNull(Rd("tb3_KB_435")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_435")), "0")
        KB_436.Text = IIf(Not IsDBNull(Rd("tb3_KB_436")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_436")), "0")
        KB_437.Text = IIf(Not IsDBNull(Rd("tb3_KB_437")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_437")), "0")
        KB_438.Text = IIf(Not IsDBNull(Rd("tb3_KB_438")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_438")), "0")
        KB_439.Text = IIf(Not IsDBNull(Rd("tb3_KB_439")), String.Format("{0:##,###,###,##0}", Rd("tb3_KB_439")), "0")

        ' Note fields show blank rather than 0 for NULL, and they get no number format. IIf
        ' returns Object, so the assignment to Text relies on implicit conversion. A non-text
        ' column would show its plain default text form, without separators.
        KB_901.Text = IIf(Not IsDBNull(Rd("tb3_KB_901")), Rd("tb3_KB_901"), "")
        ' The note text is given to the field exactly as the reader returns it, with no trimming,
        ' length limit or formatting applied here.
        KB_902.Text = IIf(Not IsDBNull(Rd("tb3_KB_902")), Rd("tb3_KB_902"), "")
        ' A blank note and a NULL note look the same on screen, as do an empty string and NULL.
        ' The numeric fields instead turn NULL into "0".
        KB_903.Text = IIf(Not IsDBNull(Rd("tb3_KB_903")), Rd("tb3_KB_903"), "")


        ﾈﾝﾄﾞ.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度"
        ﾈﾝｹﾞﾂ.Text = cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & Val(gﾈﾝｹﾞﾂ.ToString("MM")) & "月"

        ' The 診療分 month is three months before gﾈﾝｹﾞﾂ. AddMonths crosses the year boundary, so a
        ' February year-month gives 11月診療分. "M月" drops the leading zero, so March shows as 3月 and
        ' not 03月. This must be set before the 年月 heading, which reads N_900.Text back. The month
        ' in that heading goes through Val, so "03" becomes 3 there as well.
        N_900.Text = gﾈﾝｹﾞﾂ.AddMonths(-3).ToString("M月") & "診療分"

        年月.Text = "  " & cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度 : " & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & Val(gﾈﾝｹﾞﾂ.ToString("MM")) & "月 (" & N_900.Text & ")"

        ' Index 0 is set blank so that the array slots line up with the table numbers. Slot 1
        ' holds tb1's UPDCHK, slot 2 tb2's and slot 3 tb3's. Anything reading these markers by
        ' position depends on this layout.
        gupdchk(0) = ""
        ' gupdchk must already exist with room for indexes 0 to 3. If it is Nothing or shorter,
        ' one of these assignments throws, and Session keeps whatever markers it held before.
        gupdchk(1) = Rd("tb1_UPDCHK")
        ' Unlike the fields, the markers get no NULL test. Whatever the column holds, DBNull
        ' included, goes into the slot as returned, and a missing marker column throws like any
        ' other missing name.
        gupdchk(2) = Rd("tb2_UPDCHK")
        ' All three markers come from the same current row as the fields above. Once this line
        ' succeeds, slots 1 to 3 belong to the row whose values now fill the page.
        gupdchk(3) = Rd("tb3_UPDCHK")

        ' The markers are stored under "UpdChk" so they outlive this request for the rest of the
        ' session. Each call replaces whatever an earlier load stored, so the session always holds
        ' the markers of the row last shown.
        Session("UpdChk") = gupdchk

        ' Returns True on every path that finishes. A missing row, a missing column or a failed
        ' conversion ends in an exception, never in False, so a caller testing for False never
        ' sees it.
        Return True

    End Function
#End Region

End Class
End Namespace
