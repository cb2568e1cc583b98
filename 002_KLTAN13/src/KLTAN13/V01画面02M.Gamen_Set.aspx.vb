Imports System.Data.Odbc
Imports KLTAN13.cm
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace KLTAN13
Partial Public Class V01画面02M
    Inherits System.Web.UI.Page

#Region "   Gamen_Set"
    '**************************************
    '***  画面 項目セット
    '**************************************
    Private Function Gamen_Set(ByVal Rd As OdbcDataReader) As Boolean

        ' IIf evaluates both arms before choosing, so the column is read and formatted even when
        ' it is null, and only the IsDBNull test decides which result is kept. Formatting DBNull
        ' gives an empty string, so that discarded call does not throw. A column name missing from
        ' the query makes the reader throw IndexOutOfRangeException.
        VN1_101.Text = IIf(IsDBNull(Rd("tb1_VN1_101")) = False, String.Format("{0:###,###,##0}", Rd("tb1_VN1_101")), "0")
        ' A custom pattern never drops integer digits, so the nine-digit and twelve-digit patterns
        ' give the same text. For example, 1234567890 shows as "1,234,567,890" under both, 0 shows
        ' as "0", and -5000 shows as "-5,000". The pattern has no decimal places, so any fraction
        ' is rounded to a whole number. The group separator comes from the current culture.
        VN1_102.Text = IIf(IsDBNull(Rd("tb1_VN1_102")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_102")), "0")
        ' VN1_104 follows VN1_102 with no 103 in between. Gamen_Check never rewrites this box, so
        ' the text set here is neither made half-width nor tested as a number there, even if the
        ' user edits it.
        VN1_104.Text = IIf(IsDBNull(Rd("tb1_VN1_104")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_104")), "0")
        ' A value loaded as "-5,000" also passes Gamen_Check. Decimal.TryParse with the current
        ' culture accepts a leading minus together with grouping commas, and the value is then
        ' formatted back to the same "-5,000".
        VN1_105.Text = IIf(IsDBNull(Rd("tb1_VN1_105")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_105")), "0")
        ' A null column and a stored zero both end as "0". The box cannot show which of the two
        ' the row held, and Gamen_Check later sees only "0".
        VN1_106.Text = IIf(IsDBNull(Rd("tb1_VN1_106")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_106")), "0")
        ' The pattern is applied to the Object the reader returns, so it works for any numeric
        ' column type. A string column would be inserted as it stands, because a custom numeric
        ' pattern only affects IFormattable numeric values.
        VN1_107.Text = IIf(IsDBNull(Rd("tb1_VN1_107")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_107")), "0")
        ' VN1_108 closes the first run. Columns 109 and 110 are not read, and the next run starts
        ' at 111.
        VN1_108.Text = IIf(IsDBNull(Rd("tb1_VN1_108")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_108")), "0")
        ' The x1 columns use the shorter pattern, but as noted above their output matches the
        ' longer one for any value.
        VN1_111.Text = IIf(IsDBNull(Rd("tb1_VN1_111")) = False, String.Format("{0:###,###,##0}", Rd("tb1_VN1_111")), "0")
        ' Columns 112 to 114 and 117 are skipped. The boxes set in this run, 111, 115, 116 and
        ' 118, are the same ones Gamen_Check tests and reformats for this run.
        VN1_115.Text = IIf(IsDBNull(Rd("tb1_VN1_115")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_115")), "0")
        VN1_116.Text = IIf(IsDBNull(Rd("tb1_VN1_116")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_116")), "0")
        VN1_118.Text = IIf(IsDBNull(Rd("tb1_VN1_118")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_118")), "0")
        ' VN1_127 is set ahead of 121. Each statement stands alone, so the order of these lines
        ' changes nothing. None of the 121 to 128 boxes appear in Gamen_Check, so they get no
        ' narrow-width conversion or numeric test there.
        VN1_127.Text = IIf(IsDBNull(Rd("tb1_VN1_127")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_127")), "0")
        VN1_121.Text = IIf(IsDBNull(Rd("tb1_VN1_121")) = False, String.Format("{0:###,###,##0}", Rd("tb1_VN1_121")), "0")
        VN1_122.Text = IIf(IsDBNull(Rd("tb1_VN1_122")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_122")), "0")
        VN1_123.Text = IIf(IsDBNull(Rd("tb1_VN1_123")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_123")), "0")
        VN1_124.Text = IIf(IsDBNull(Rd("tb1_VN1_124")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_124")), "0")
        VN1_125.Text = IIf(IsDBNull(Rd("tb1_VN1_125")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_125")), "0")
        VN1_126.Text = IIf(IsDBNull(Rd("tb1_VN1_126")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_126")), "0")
        ' VN1_128 ends the 12x run, which has no text column at 120. The text columns start at
        ' 130.
        VN1_128.Text = IIf(IsDBNull(Rd("tb1_VN1_128")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_128")), "0")
        ' Text columns (130, 140 and on to 210) show blank when null, not "0". The value is
        ' assigned as it stands, without grouping, through an implicit conversion of the Object
        ' that IIf returns.
        VN1_130.Text = IIf(IsDBNull(Rd("tb1_VN1_130")) = False, Rd("tb1_VN1_130"), "")
        ' From 131 through the 210 run, each run of ten follows one layout. The x0 column is text,
        ' x1 uses the short pattern, and x2 to x8 use the long pattern; there is no x9.
        VN1_131.Text = IIf(IsDBNull(Rd("tb1_VN1_131")) = False, String.Format("{0:###,###,##0}", Rd("tb1_VN1_131")), "0")
        VN1_132.Text = IIf(IsDBNull(Rd("tb1_VN1_132")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_132")), "0")
        ' VN1_133 and VN1_134 are filled here, but Gamen_Check skips them and checks only 131, 132
        ' and 135 to 138 in this run. The same gap at x3 and x4 repeats in every run up to 198.
        VN1_133.Text = IIf(IsDBNull(Rd("tb1_VN1_133")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_133")), "0")
        VN1_134.Text = IIf(IsDBNull(Rd("tb1_VN1_134")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_134")), "0")
        VN1_135.Text = IIf(IsDBNull(Rd("tb1_VN1_135")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_135")), "0")
        VN1_136.Text = IIf(IsDBNull(Rd("tb1_VN1_136")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_136")), "0")
        VN1_137.Text = IIf(IsDBNull(Rd("tb1_VN1_137")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_137")), "0")
        VN1_138.Text = IIf(IsDBNull(Rd("tb1_VN1_138")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_138")), "0")
        ' The stored text is assigned without any length handling. Gamen_Check passes this box
        ' through cm.StrCut with its MaxLength, and that call does not happen on load.
        VN1_140.Text = IIf(IsDBNull(Rd("tb1_VN1_140")) = False, Rd("tb1_VN1_140"), "")
        VN1_141.Text = IIf(IsDBNull(Rd("tb1_VN1_141")) = False, String.Format("{0:###,###,##0}", Rd("tb1_VN1_141")), "0")
        ' The runs differ only in their digits. When adding or copying a line, change both the
        ' control name and the quoted column name. A mismatch fills one box from another column,
        ' and a name the query lacks throws.
        VN1_142.Text = IIf(IsDBNull(Rd("tb1_VN1_142")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_142")), "0")
        VN1_143.Text = IIf(IsDBNull(Rd("tb1_VN1_143")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_143")), "0")
        VN1_144.Text = IIf(IsDBNull(Rd("tb1_VN1_144")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_144")), "0")
        VN1_145.Text = IIf(IsDBNull(Rd("tb1_VN1_145")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_145")), "0")
        VN1_146.Text = IIf(IsDBNull(Rd("tb1_VN1_146")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_146")), "0")
        VN1_147.Text = IIf(IsDBNull(Rd("tb1_VN1_147")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_147")), "0")
        VN1_148.Text = IIf(IsDBNull(Rd("tb1_VN1_148")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_148")), "0")
        ' As with the other text columns, a non-null value that is not a string is turned into
        ' text by the implicit conversion. That uses the current culture and no pattern.
        VN1_150.Text = IIf(IsDBNull(Rd("tb1_VN1_150")) = False, Rd("tb1_VN1_150"), "")
        VN1_151.Text = IIf(IsDBNull(Rd("tb1_VN1_151")) = False, String.Format("{0:###,###,##0}", Rd("tb1_VN1_151")), "0")
        VN1_152.Text = IIf(IsDBNull(Rd("tb1_VN1_152")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_152")), "0")
        VN1_153.Text = IIf(IsDBNull(Rd("tb1_VN1_153")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_153")), "0")
        VN1_154.Text = IIf(IsDBNull(Rd("tb1_VN1_154")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_154")), "0")
        VN1_155.Text = IIf(IsDBNull(Rd("tb1_VN1_155")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_155")), "0")
        VN1_156.Text = IIf(IsDBNull(Rd("tb1_VN1_156")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_156")), "0")
        VN1_157.Text = IIf(IsDBNull(Rd("tb1_VN1_157")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_157")), "0")
        VN1_158.Text = IIf(IsDBNull(Rd("tb1_VN1_158")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_158")), "0")
        VN1_160.Text = IIf(IsDBNull(Rd("tb1_VN1_160")) = False, Rd("tb1_VN1_160"), "")
        VN1_161.Text = IIf(IsDBNull(Rd("tb1_VN1_161")) = False, String.Format("{0:###,###,##0}", Rd("tb1_VN1_161")), "0")
        VN1_162.Text = IIf(IsDBNull(Rd("tb1_VN1_162")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_162")), "0")
        VN1_163.Text = IIf(IsDBNull(Rd("tb1_VN1_163")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_163")), "0")
        VN1_164.Text = IIf(IsDBNull(Rd("tb1_VN1_164")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_164")), "0")
        VN1_165.Text = IIf(IsDBNull(Rd("tb1_VN1_165")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_165")), "0")
        VN1_166.Text = IIf(IsDBNull(Rd("tb1_VN1_166")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_166")), "0")
        VN1_167.Text = IIf(IsDBNull(Rd("tb1_VN1_167")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_167")), "0")
        VN1_168.Text = IIf(IsDBNull(Rd("tb1_VN1_168")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_168")), "0")
        VN1_170.Text = IIf(IsDBNull(Rd("tb1_VN1_170")) = False, Rd("tb1_VN1_170"), "")
        VN1_171.Text = IIf(IsDBNull(Rd("tb1_VN1_171")) = False, String.Format("{0:###,###,##0}", Rd("tb1_VN1_171")), "0")
        VN1_172.Text = IIf(IsDBNull(Rd("tb1_VN1_172")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_172")), "0")
        VN1_173.Text = IIf(IsDBNull(Rd("tb1_VN1_173")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_173")), "0")
        VN1_174.Text = IIf(IsDBNull(Rd("tb1_VN1_174")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_174")), "0")
        VN1_175.Text = IIf(IsDBNull(Rd("tb1_VN1_175")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_175")), "0")
        VN1_176.Text = IIf(IsDBNull(Rd("tb1_VN1_176")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_176")), "0")
        VN1_177.Text = IIf(IsDBNull(Rd("tb1_VN1_177")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_177")), "0")
        VN1_178.Text = IIf(IsDBNull(Rd("tb1_VN1_178")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_178")), "0")
        VN1_180.Text = IIf(IsDBNull(Rd("tb1_VN1_180")) = False, Rd("tb1_VN1_180"), "")
        VN1_181.Text = IIf(IsDBNull(Rd("tb1_VN1_181")) = False, String.Format("{0:###,###,##0}", Rd("tb1_VN1_181")), "0")
        VN1_182.Text = IIf(IsDBNull(Rd("tb1_VN1_182")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_182")), "0")
        VN1_183.Text = IIf(IsDBNull(Rd("tb1_VN1_183")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_183")), "0")
        VN1_184.Text = IIf(IsDBNull(Rd("tb1_VN1_184")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_184")), "0")
        VN1_185.Text = IIf(IsDBNull(Rd("tb1_VN1_185")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_185")), "0")
        VN1_186.Text = IIf(IsDBNull(Rd("tb1_VN1_186")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_186")), "0")
        VN1_187.Text = IIf(IsDBNull(Rd("tb1_VN1_187")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_187")), "0")
        VN1_188.Text = IIf(IsDBNull(Rd("tb1_VN1_188")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_188")), "0")
        VN1_190.Text = IIf(IsDBNull(Rd("tb1_VN1_190")) = False, Rd("tb1_VN1_190"), "")
        ' VN1_191 is formatted with the short pattern here and in Gamen_Check. The same value
        ' therefore shows the same text after load and after a check.
        VN1_191.Text = IIf(IsDBNull(Rd("tb1_VN1_191")) = False, String.Format("{0:###,###,##0}", Rd("tb1_VN1_191")), "0")
        VN1_192.Text = IIf(IsDBNull(Rd("tb1_VN1_192")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_192")), "0")
        VN1_193.Text = IIf(IsDBNull(Rd("tb1_VN1_193")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_193")), "0")
        VN1_194.Text = IIf(IsDBNull(Rd("tb1_VN1_194")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_194")), "0")
        VN1_195.Text = IIf(IsDBNull(Rd("tb1_VN1_195")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_195")), "0")
        VN1_196.Text = IIf(IsDBNull(Rd("tb1_VN1_196")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_196")), "0")
        VN1_197.Text = IIf(IsDBNull(Rd("tb1_VN1_197")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_197")), "0")
        VN1_198.Text = IIf(IsDBNull(Rd("tb1_VN1_198")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_198")), "0")
        ' VN1_200 and VN1_210 are the last boxes Gamen_Check still touches. From 201 on, no
        ' numeric box set here is tested or reformatted there.
        VN1_200.Text = IIf(IsDBNull(Rd("tb1_VN1_200")) = False, Rd("tb1_VN1_200"), "")
        VN1_201.Text = IIf(IsDBNull(Rd("tb1_VN1_201")) = False, String.Format("{0:###,###,##0}", Rd("tb1_VN1_201")), "0")
        VN1_202.Text = IIf(IsDBNull(Rd("tb1_VN1_202")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_202")), "0")
        VN1_203.Text = IIf(IsDBNull(Rd("tb1_VN1_203")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_203")), "0")
        VN1_204.Text = IIf(IsDBNull(Rd("tb1_VN1_204")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_204")), "0")
        VN1_205.Text = IIf(IsDBNull(Rd("tb1_VN1_205")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_205")), "0")
        VN1_206.Text = IIf(IsDBNull(Rd("tb1_VN1_206")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_206")), "0")
        VN1_207.Text = IIf(IsDBNull(Rd("tb1_VN1_207")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_207")), "0")
        VN1_208.Text = IIf(IsDBNull(Rd("tb1_VN1_208")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_208")), "0")
        VN1_210.Text = IIf(IsDBNull(Rd("tb1_VN1_210")) = False, Rd("tb1_VN1_210"), "")
        VN1_211.Text = IIf(IsDBNull(Rd("tb1_VN1_211")) = False, String.Format("{0:###,###,##0}", Rd("tb1_VN1_211")), "0")
        ' Every value comes from the current row of Rd. The reader must already be positioned on a
        ' row before Gamen_Set is called, or the first lookup fails.
        VN1_212.Text = IIf(IsDBNull(Rd("tb1_VN1_212")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_212")), "0")
        VN1_213.Text = IIf(IsDBNull(Rd("tb1_VN1_213")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_213")), "0")
        VN1_214.Text = IIf(IsDBNull(Rd("tb1_VN1_214")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_214")), "0")
        VN1_215.Text = IIf(IsDBNull(Rd("tb1_VN1_215")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_215")), "0")
        VN1_216.Text = IIf(IsDBNull(Rd("tb1_VN1_216")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_216")), "0")
        VN1_217.Text = IIf(IsDBNull(Rd("tb1_VN1_217")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_217")), "0")
        VN1_218.Text = IIf(IsDBNull(Rd("tb1_VN1_218")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_218")), "0")
        ' The 22x run has no text column at 220, so the block moves straight from 218 to 221 and
        ' ends with 228.
        VN1_221.Text = IIf(IsDBNull(Rd("tb1_VN1_221")) = False, String.Format("{0:###,###,##0}", Rd("tb1_VN1_221")), "0")
        VN1_222.Text = IIf(IsDBNull(Rd("tb1_VN1_222")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_222")), "0")
        VN1_223.Text = IIf(IsDBNull(Rd("tb1_VN1_223")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_223")), "0")
        VN1_224.Text = IIf(IsDBNull(Rd("tb1_VN1_224")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_224")), "0")
        VN1_225.Text = IIf(IsDBNull(Rd("tb1_VN1_225")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_225")), "0")
        VN1_226.Text = IIf(IsDBNull(Rd("tb1_VN1_226")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_226")), "0")
        VN1_227.Text = IIf(IsDBNull(Rd("tb1_VN1_227")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_227")), "0")
        ' VN1_228 is the last column read for display. Every lookup is by name, so the query may
        ' return its columns in any order as long as each named one is present.
        VN1_228.Text = IIf(IsDBNull(Rd("tb1_VN1_228")) = False, String.Format("{0:###,###,###,##0}", Rd("tb1_VN1_228")), "0")

        ﾈﾝﾄﾞ.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度"
        ﾈﾝｹﾞﾂ.Text = cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & Val(gﾈﾝｹﾞﾂ.ToString("MM")) & "月"
        年月.Text = "  " & cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度 : " & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & Val(gﾈﾝｹﾞﾂ.ToString("MM")) & "月"

        '---------------------------------------
        '***　更新チェック
        '---------------------------------------
        gupdchk(0) = "" '操作
        ' CStr throws InvalidCastException on DBNull, so tb1_UPDCHK and tb2_UPDCHK must never be
        ' null; unlike the display fields there is no fallback here. These reads come after every
        ' control is filled, so a failure here leaves the controls set while Session("UpdChk")
        ' keeps whatever was stored before.
        gupdchk(1) = CStr(Rd("tb1_UPDCHK"))
        ' Slot 2 is the only value read with the tb2 prefix, so the query behind Rd must supply it
        ' alongside the tb1 columns. CStr turns a non-string value into text, for example the
        ' number 12 into "12", so slots 1 and 2 hold strings whatever the column types.
        gupdchk(2) = CStr(Rd("tb2_UPDCHK"))
        ' Slot 0 is blanked on every load, so no operation value from an earlier request carries
        ' into the stored array. Slots 1 and 2 hold the check values exactly as read from this
        ' row, so they outlast this request.
        Session("UpdChk") = gupdchk

        ' The function always returns True, and every failure above leaves by exception instead. A
        ' caller testing the result for False never sees it from here.
        Return True
    End Function
#End Region

End Class
End Namespace
