Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports KLTAN13.CmnModule

Namespace KLTAN13
Partial Public Class V03画面03
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' 画面項目設定処理
    ''' </summary>
    Private Function Gamen_Set(ByVal Rd As OdbcDataReader) As Boolean

        ' Rd must already be on a row, and every column named here must be in the result set.
        ' Otherwise the indexer throws and the fields after that line stay unset. IIf is an
        ' ordinary function, so both branches are always evaluated: each column is read twice, and
        ' String.Format also runs on a DBNull value before its result is dropped.
        VN3_101.Text = IIf(Not IsDBNull(Rd("tb1_VN3_101")), String.Format("{0:###,###,##0}", Rd("tb1_VN3_101")), "0")
        ' The pattern inserts the current culture's group separator every three digits, and the
        ' final 0 keeps a zero visible, so 1234567 shows as "1,234,567" and 0 shows as "0". No
        ' decimals are kept, so a fractional value is rounded to a whole number. The extra ###
        ' group, compared with the line above, neither caps nor pads the digits, so both patterns
        ' give the same text. A null amount also shows as "0", so on screen it looks the same as a
        ' stored zero.
        VN3_102.Text = IIf(Not IsDBNull(Rd("tb1_VN3_102")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_102")), "0")
        ' Field 104 is filled here even when Page_Load has hidden the fields ending in 4 for a
        ' nonzero gikbn1, because this method never looks at Visible, so a hidden field still
        ' carries the row's value.
        VN3_104.Text = IIf(Not IsDBNull(Rd("tb1_VN3_104")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_104")), "0")
        ' If the driver returns a column as a string rather than a number, String.Format has no
        ' numeric value to apply the pattern to and writes the text as stored, so "1234" stays
        ' "1234" with no separator.
        VN3_105.Text = IIf(Not IsDBNull(Rd("tb1_VN3_105")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_105")), "0")
        ' For a decimal or floating value the pattern keeps no fraction, so 1234.6 shows as
        ' "1,235" and 0.4 shows as "0", which on screen looks the same as a null or a stored zero.
        VN3_106.Text = IIf(Not IsDBNull(Rd("tb1_VN3_106")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_106")), "0")
        VN3_107.Text = IIf(Not IsDBNull(Rd("tb1_VN3_107")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_107")), "0")
        VN3_108.Text = IIf(Not IsDBNull(Rd("tb1_VN3_108")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_108")), "0")
        ' A negative amount keeps its sign in front of the grouped digits, so -1500 shows as
        ' "-1,500"; the single-section pattern gives negatives no separate layout.
        VN3_111.Text = IIf(Not IsDBNull(Rd("tb1_VN3_111")), String.Format("{0:###,###,##0}", Rd("tb1_VN3_111")), "0")
        VN3_115.Text = IIf(Not IsDBNull(Rd("tb1_VN3_115")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_115")), "0")
        VN3_116.Text = IIf(Not IsDBNull(Rd("tb1_VN3_116")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_116")), "0")
        VN3_118.Text = IIf(Not IsDBNull(Rd("tb1_VN3_118")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_118")), "0")
        ' Page_Load locks fields 121 to 128, so on the first request the figures placed in this
        ' row are shown exactly as they come from the row and the user cannot type over them.
        VN3_121.Text = IIf(Not IsDBNull(Rd("tb1_VN3_121")), String.Format("{0:###,###,##0}", Rd("tb1_VN3_121")), "0")
        VN3_122.Text = IIf(Not IsDBNull(Rd("tb1_VN3_122")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_122")), "0")
        VN3_123.Text = IIf(Not IsDBNull(Rd("tb1_VN3_123")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_123")), "0")
        VN3_124.Text = IIf(Not IsDBNull(Rd("tb1_VN3_124")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_124")), "0")
        VN3_125.Text = IIf(Not IsDBNull(Rd("tb1_VN3_125")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_125")), "0")
        VN3_126.Text = IIf(Not IsDBNull(Rd("tb1_VN3_126")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_126")), "0")
        VN3_127.Text = IIf(Not IsDBNull(Rd("tb1_VN3_127")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_127")), "0")
        ' Each assignment replaces the field's text outright, so calling this method again on a
        ' postback would discard anything the user had typed into these fields.
        VN3_128.Text = IIf(Not IsDBNull(Rd("tb1_VN3_128")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_128")), "0")
        ' Columns ending in 0 are copied without formatting and show blank rather than "0" when
        ' null. The value reaches Text through an implicit conversion of the Object that IIf
        ' returns.
        VN3_130.Text = IIf(Not IsDBNull(Rd("tb1_VN3_130")), Rd("tb1_VN3_130"), "")
        ' From here on every group of ten columns follows one layout: an unformatted x0 column, x1
        ' with the shorter pattern and x2 to x8 with the longer one, so a formatting change meant
        ' for one group has to be repeated in each group to keep them alike.
        VN3_131.Text = IIf(Not IsDBNull(Rd("tb1_VN3_131")), String.Format("{0:###,###,##0}", Rd("tb1_VN3_131")), "0")
        VN3_132.Text = IIf(Not IsDBNull(Rd("tb1_VN3_132")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_132")), "0")
        ' Field 133, like the other fields ending in 3 from 133 to 213, is read-only, so the
        ' stored figure written here is one the user sees but cannot change on the page.
        VN3_133.Text = IIf(Not IsDBNull(Rd("tb1_VN3_133")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_133")), "0")
        ' Field 134 is among the fields Page_Load hides when gikbn1 is not 0, yet it is still read
        ' and filled here, so the column must be in the result set whichever category is shown.
        VN3_134.Text = IIf(Not IsDBNull(Rd("tb1_VN3_134")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_134")), "0")
        VN3_135.Text = IIf(Not IsDBNull(Rd("tb1_VN3_135")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_135")), "0")
        ' No pattern limits the digit count, so a large stored value such as 12345678901 is
        ' written in full as "12,345,678,901" and the text box has to be wide enough to show it.
        VN3_136.Text = IIf(Not IsDBNull(Rd("tb1_VN3_136")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_136")), "0")
        VN3_137.Text = IIf(Not IsDBNull(Rd("tb1_VN3_137")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_137")), "0")
        VN3_138.Text = IIf(Not IsDBNull(Rd("tb1_VN3_138")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_138")), "0")
        ' A null here gives a blank field while a null in the numeric columns gives "0", so an
        ' empty 140 field means the stored value was null or itself empty.
        VN3_140.Text = IIf(Not IsDBNull(Rd("tb1_VN3_140")), Rd("tb1_VN3_140"), "")
        ' Field 141 uses the shorter pattern like the other x1 fields; 1234567 still comes out as
        ' "1,234,567", the same text the longer pattern would give.
        VN3_141.Text = IIf(Not IsDBNull(Rd("tb1_VN3_141")), String.Format("{0:###,###,##0}", Rd("tb1_VN3_141")), "0")
        VN3_142.Text = IIf(Not IsDBNull(Rd("tb1_VN3_142")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_142")), "0")
        VN3_143.Text = IIf(Not IsDBNull(Rd("tb1_VN3_143")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_143")), "0")
        VN3_144.Text = IIf(Not IsDBNull(Rd("tb1_VN3_144")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_144")), "0")
        VN3_145.Text = IIf(Not IsDBNull(Rd("tb1_VN3_145")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_145")), "0")
        VN3_146.Text = IIf(Not IsDBNull(Rd("tb1_VN3_146")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_146")), "0")
        VN3_147.Text = IIf(Not IsDBNull(Rd("tb1_VN3_147")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_147")), "0")
        VN3_148.Text = IIf(Not IsDBNull(Rd("tb1_VN3_148")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_148")), "0")
        ' As with every x0 column, the value goes in without String.Format, so a numeric value
        ' here is shown without group separators, for example 1500 as "1500".
        VN3_150.Text = IIf(Not IsDBNull(Rd("tb1_VN3_150")), Rd("tb1_VN3_150"), "")
        VN3_151.Text = IIf(Not IsDBNull(Rd("tb1_VN3_151")), String.Format("{0:###,###,##0}", Rd("tb1_VN3_151")), "0")
        VN3_152.Text = IIf(Not IsDBNull(Rd("tb1_VN3_152")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_152")), "0")
        VN3_153.Text = IIf(Not IsDBNull(Rd("tb1_VN3_153")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_153")), "0")
        VN3_154.Text = IIf(Not IsDBNull(Rd("tb1_VN3_154")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_154")), "0")
        VN3_155.Text = IIf(Not IsDBNull(Rd("tb1_VN3_155")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_155")), "0")
        VN3_156.Text = IIf(Not IsDBNull(Rd("tb1_VN3_156")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_156")), "0")
        VN3_157.Text = IIf(Not IsDBNull(Rd("tb1_VN3_157")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_157")), "0")
        VN3_158.Text = IIf(Not IsDBNull(Rd("tb1_VN3_158")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_158")), "0")
        VN3_160.Text = IIf(Not IsDBNull(Rd("tb1_VN3_160")), Rd("tb1_VN3_160"), "")
        VN3_161.Text = IIf(Not IsDBNull(Rd("tb1_VN3_161")), String.Format("{0:###,###,##0}", Rd("tb1_VN3_161")), "0")
        VN3_162.Text = IIf(Not IsDBNull(Rd("tb1_VN3_162")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_162")), "0")
        VN3_163.Text = IIf(Not IsDBNull(Rd("tb1_VN3_163")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_163")), "0")
        VN3_164.Text = IIf(Not IsDBNull(Rd("tb1_VN3_164")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_164")), "0")
        VN3_165.Text = IIf(Not IsDBNull(Rd("tb1_VN3_165")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_165")), "0")
        VN3_166.Text = IIf(Not IsDBNull(Rd("tb1_VN3_166")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_166")), "0")
        VN3_167.Text = IIf(Not IsDBNull(Rd("tb1_VN3_167")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_167")), "0")
        VN3_168.Text = IIf(Not IsDBNull(Rd("tb1_VN3_168")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_168")), "0")
        VN3_170.Text = IIf(Not IsDBNull(Rd("tb1_VN3_170")), Rd("tb1_VN3_170"), "")
        VN3_171.Text = IIf(Not IsDBNull(Rd("tb1_VN3_171")), String.Format("{0:###,###,##0}", Rd("tb1_VN3_171")), "0")
        ' The text written into these fields includes the culture's group separators, so any code
        ' that later reads a field back as a number receives formatted text such as "1,500" rather
        ' than the bare digits.
        VN3_172.Text = IIf(Not IsDBNull(Rd("tb1_VN3_172")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_172")), "0")
        VN3_173.Text = IIf(Not IsDBNull(Rd("tb1_VN3_173")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_173")), "0")
        VN3_174.Text = IIf(Not IsDBNull(Rd("tb1_VN3_174")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_174")), "0")
        VN3_175.Text = IIf(Not IsDBNull(Rd("tb1_VN3_175")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_175")), "0")
        VN3_176.Text = IIf(Not IsDBNull(Rd("tb1_VN3_176")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_176")), "0")
        VN3_177.Text = IIf(Not IsDBNull(Rd("tb1_VN3_177")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_177")), "0")
        VN3_178.Text = IIf(Not IsDBNull(Rd("tb1_VN3_178")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_178")), "0")
        VN3_180.Text = IIf(Not IsDBNull(Rd("tb1_VN3_180")), Rd("tb1_VN3_180"), "")
        VN3_181.Text = IIf(Not IsDBNull(Rd("tb1_VN3_181")), String.Format("{0:###,###,##0}", Rd("tb1_VN3_181")), "0")
        VN3_182.Text = IIf(Not IsDBNull(Rd("tb1_VN3_182")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_182")), "0")
        VN3_183.Text = IIf(Not IsDBNull(Rd("tb1_VN3_183")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_183")), "0")
        VN3_184.Text = IIf(Not IsDBNull(Rd("tb1_VN3_184")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_184")), "0")
        VN3_185.Text = IIf(Not IsDBNull(Rd("tb1_VN3_185")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_185")), "0")
        VN3_186.Text = IIf(Not IsDBNull(Rd("tb1_VN3_186")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_186")), "0")
        VN3_187.Text = IIf(Not IsDBNull(Rd("tb1_VN3_187")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_187")), "0")
        VN3_188.Text = IIf(Not IsDBNull(Rd("tb1_VN3_188")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_188")), "0")
        VN3_190.Text = IIf(Not IsDBNull(Rd("tb1_VN3_190")), Rd("tb1_VN3_190"), "")
        VN3_191.Text = IIf(Not IsDBNull(Rd("tb1_VN3_191")), String.Format("{0:###,###,##0}", Rd("tb1_VN3_191")), "0")
        VN3_192.Text = IIf(Not IsDBNull(Rd("tb1_VN3_192")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_192")), "0")
        VN3_193.Text = IIf(Not IsDBNull(Rd("tb1_VN3_193")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_193")), "0")
        VN3_194.Text = IIf(Not IsDBNull(Rd("tb1_VN3_194")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_194")), "0")
        VN3_195.Text = IIf(Not IsDBNull(Rd("tb1_VN3_195")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_195")), "0")
        VN3_196.Text = IIf(Not IsDBNull(Rd("tb1_VN3_196")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_196")), "0")
        VN3_197.Text = IIf(Not IsDBNull(Rd("tb1_VN3_197")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_197")), "0")
        VN3_198.Text = IIf(Not IsDBNull(Rd("tb1_VN3_198")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_198")), "0")
        ' Only a null becomes an empty string here; a stored numeric zero is converted to "0", so
        ' a blank x0 field and a "0" in it come from different stored values.
        VN3_200.Text = IIf(Not IsDBNull(Rd("tb1_VN3_200")), Rd("tb1_VN3_200"), "")
        VN3_201.Text = IIf(Not IsDBNull(Rd("tb1_VN3_201")), String.Format("{0:###,###,##0}", Rd("tb1_VN3_201")), "0")
        VN3_202.Text = IIf(Not IsDBNull(Rd("tb1_VN3_202")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_202")), "0")
        VN3_203.Text = IIf(Not IsDBNull(Rd("tb1_VN3_203")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_203")), "0")
        VN3_204.Text = IIf(Not IsDBNull(Rd("tb1_VN3_204")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_204")), "0")
        VN3_205.Text = IIf(Not IsDBNull(Rd("tb1_VN3_205")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_205")), "0")
        VN3_206.Text = IIf(Not IsDBNull(Rd("tb1_VN3_206")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_206")), "0")
        VN3_207.Text = IIf(Not IsDBNull(Rd("tb1_VN3_207")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_207")), "0")
        VN3_208.Text = IIf(Not IsDBNull(Rd("tb1_VN3_208")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_208")), "0")
        ' Field 210 is the last x0 column read; the group from 221 to 228 below starts directly
        ' with 221 and reads no x0 column.
        VN3_210.Text = IIf(Not IsDBNull(Rd("tb1_VN3_210")), Rd("tb1_VN3_210"), "")
        ' Fields 211 onward follow the same rules as the groups above: 213 is read-only and 214 is
        ' hidden when gikbn1 is not 0, but both are filled from the row here.
        VN3_211.Text = IIf(Not IsDBNull(Rd("tb1_VN3_211")), String.Format("{0:###,###,##0}", Rd("tb1_VN3_211")), "0")
        VN3_212.Text = IIf(Not IsDBNull(Rd("tb1_VN3_212")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_212")), "0")
        VN3_213.Text = IIf(Not IsDBNull(Rd("tb1_VN3_213")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_213")), "0")
        VN3_214.Text = IIf(Not IsDBNull(Rd("tb1_VN3_214")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_214")), "0")
        VN3_215.Text = IIf(Not IsDBNull(Rd("tb1_VN3_215")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_215")), "0")
        VN3_216.Text = IIf(Not IsDBNull(Rd("tb1_VN3_216")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_216")), "0")
        VN3_217.Text = IIf(Not IsDBNull(Rd("tb1_VN3_217")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_217")), "0")
        VN3_218.Text = IIf(Not IsDBNull(Rd("tb1_VN3_218")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_218")), "0")
        ' Every field from 221 to 228 is read-only on the page, and 224 is also hidden for a
        ' nonzero gikbn1, so each value in this group is only shown as it comes from the row.
        VN3_221.Text = IIf(Not IsDBNull(Rd("tb1_VN3_221")), String.Format("{0:###,###,##0}", Rd("tb1_VN3_221")), "0")
        VN3_222.Text = IIf(Not IsDBNull(Rd("tb1_VN3_222")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_222")), "0")
        VN3_223.Text = IIf(Not IsDBNull(Rd("tb1_VN3_223")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_223")), "0")
        VN3_224.Text = IIf(Not IsDBNull(Rd("tb1_VN3_224")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_224")), "0")
        VN3_225.Text = IIf(Not IsDBNull(Rd("tb1_VN3_225")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_225")), "0")
        VN3_226.Text = IIf(Not IsDBNull(Rd("tb1_VN3_226")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_226")), "0")
        VN3_227.Text = IIf(Not IsDBNull(Rd("tb1_VN3_227")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_227")), "0")
        ' This is the last display column. An exception on any read up to here also skips the
        ' title labels and the session stamp below, so those keep whatever they held before this
        ' call.
        VN3_228.Text = IIf(Not IsDBNull(Rd("tb1_VN3_228")), String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_228")), "0")

        'タイトル月設定
        ﾈﾝﾄﾞ.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度"
        ﾈﾝｹﾞﾂ.Text = cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & Val(gﾈﾝｹﾞﾂ.ToString("MM")) & "月"
        年月.Text = "  " & cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度 : " & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & Val(gﾈﾝｹﾞﾂ.ToString("MM")) & "月"

        ' The session entry is written only after every field above has been filled, so if any
        ' column read throws, the previous UpdChk stays in the session. Slot 0 is cleared here and
        ' is not taken from the row.
        gupdchk(0) = ""
        ' Slot 1 takes this row's tb1_UPDCHK as it was read for display, so the value kept in the
        ' session belongs to the same row whose figures are on screen.
        gupdchk(1) = Rd("tb1_UPDCHK")
        ' 更新チェック用
        Session("UpdChk") = gupdchk

        ' No path in this method returns False. A problem with the reader surfaces only as an
        ' exception, so a caller that tests the result will never see a failure reported here.
        Return True

    End Function


End Class
End Namespace
