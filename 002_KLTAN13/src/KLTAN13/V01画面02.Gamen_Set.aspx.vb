Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class V01画面02
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' 画面項目設定
    ''' </summary>
    Private Function Gamen_Set(ByVal Rd As OdbcDataReader) As Boolean
        ' Rd must already be positioned on a row. Every column name read here must appear in the
        ' query's select list, or Item throws instead of returning DBNull.
        VN1_101.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_101")), String.Format("{0:###,###,##0}", Rd.Item("tb1_VN1_101")), "0")
        ' Once a pattern has a group separator, the number of # placeholders does not limit the
        ' digits. This longer pattern and the shorter "###,###,##0" give the same text: 1234567890
        ' shows as "1,234,567,890" under either.
        VN1_102.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_102")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_102")), "0")
        ' IIf is an ordinary function, so both of its value arguments are evaluated before the
        ' test picks one. The String.Format call therefore also runs when the column is null, and
        ' its result is then thrown away in favour of "0".
        VN1_104.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_104")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_104")), "0")
        ' The trailing 0 in the pattern keeps a zero amount as "0" rather than empty text. A
        ' stored zero and a null column therefore look the same on screen and cannot be told
        ' apart.
        VN1_105.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_105")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_105")), "0")
        ' A negative amount keeps its sign ahead of the grouped digits, so -1234567 shows as
        ' "-1,234,567". No format provider is passed, so the group separator comes from the
        ' current culture of the request thread.
        VN1_106.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_106")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_106")), "0")
        ' The pattern has no decimal places, so a fractional value is rounded to a whole number:
        ' 1234.6 shows as "1,235".
        VN1_107.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_107")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_107")), "0")
        ' IIf returns Object, and assigning it to Text relies on implicit conversion to String.
        ' This line and every one like it needs Option Strict to be off in order to compile.
        VN1_108.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_108")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_108")), "0")
        ' Each block of rows opens with the shorter pattern. The output is the same as the longer
        ' one, so the two patterns can be swapped without changing what is shown.
        VN1_111.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_111")), String.Format("{0:###,###,##0}", Rd.Item("tb1_VN1_111")), "0")
        ' Page_Load makes VN1_127 read-only. The value loaded here is what the box keeps, because
        ' the posted text is not taken back into it.
        VN1_115.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_115")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_115")), "0")
        ' Each column is looked up by name twice, once for the null test and once for the value.
        ' Both lookups see the same field because the reader does not move between them.
        VN1_116.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_116")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_116")), "0")
        VN1_118.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_118")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_118")), "0")
        ' Columns are found by alias, not by position. The select list can place tb1_VN1_127 after
        ' the 11x columns without affecting this order.
        VN1_127.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_127")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_127")), "0")

        ' From here the rows repeat in blocks of ten numbers. The first eight of each block are
        ' amounts and the one ending in 0 is text. A new row added to a block must follow the same
        ' column prefix and the same null fallback.
        VN1_121.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_121")), String.Format("{0:###,###,##0}", Rd.Item("tb1_VN1_121")), "0")
        ' Every box from 121 to 128 is read-only on the page. These eight figures come only from
        ' this load and are never typed in.
        VN1_122.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_122")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_122")), "0")
        VN1_123.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_123")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_123")), "0")
        ' VN1_124 is filled even when a non-zero gikbn1 hides it. A hidden box still receives its
        ' Text here.
        VN1_124.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_124")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_124")), "0")
        VN1_125.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_125")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_125")), "0")
        VN1_126.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_126")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_126")), "0")
        ' VN1_128 closes the read-only 121 row and has the same null fallback as the editable
        ' rows.
        VN1_128.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_128")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_128")), "0")
        ' This column is written as it comes, with no number formatting. A null value leaves it
        ' empty, not "0", unlike the amount fields. The same rule applies to the 140, 150, 160,
        ' 170, 180, 190, 200 and 210 fields.
        VN1_130.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_130")), Rd.Item("tb1_VN1_130"), "")

        ' From the 131 row down to the 211 row, the third amount of each row is the one set
        ' read-only in Page_Load: 133, 143, 153 and so on to 213.
        VN1_131.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_131")), String.Format("{0:###,###,##0}", Rd.Item("tb1_VN1_131")), "0")
        VN1_132.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_132")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_132")), "0")
        VN1_133.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_133")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_133")), "0")
        VN1_134.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_134")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_134")), "0")
        VN1_135.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_135")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_135")), "0")
        VN1_136.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_136")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_136")), "0")
        VN1_137.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_137")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_137")), "0")
        VN1_138.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_138")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_138")), "0")
        ' With Option Strict off, the raw field is converted to a string for Text. A numeric
        ' column here would appear without group separators, unlike the amount boxes.
        VN1_140.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_140")), Rd.Item("tb1_VN1_140"), "")

        ' Both Data_Set overloads dispose the reader soon after this method returns. Each value
        ' must therefore be copied into its control here rather than read from Rd later.
        VN1_141.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_141")), String.Format("{0:###,###,##0}", Rd.Item("tb1_VN1_141")), "0")
        VN1_142.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_142")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_142")), "0")
        VN1_143.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_143")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_143")), "0")
        VN1_144.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_144")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_144")), "0")
        VN1_145.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_145")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_145")), "0")
        VN1_146.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_146")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_146")), "0")
        VN1_147.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_147")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_147")), "0")
        VN1_148.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_148")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_148")), "0")
        VN1_150.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_150")), Rd.Item("tb1_VN1_150"), "")

        ' Data_Set reads only once before calling this method, so only the first row of the joined
        ' result reaches the screen. Any further matching rows are ignored.
        VN1_151.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_151")), String.Format("{0:###,###,##0}", Rd.Item("tb1_VN1_151")), "0")
        VN1_152.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_152")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_152")), "0")
        VN1_153.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_153")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_153")), "0")
        VN1_154.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_154")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_154")), "0")
        VN1_155.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_155")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_155")), "0")
        VN1_156.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_156")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_156")), "0")
        VN1_157.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_157")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_157")), "0")
        VN1_158.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_158")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_158")), "0")
        VN1_160.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_160")), Rd.Item("tb1_VN1_160"), "")

        VN1_161.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_161")), String.Format("{0:###,###,##0}", Rd.Item("tb1_VN1_161")), "0")
        VN1_162.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_162")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_162")), "0")
        VN1_163.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_163")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_163")), "0")
        VN1_164.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_164")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_164")), "0")
        VN1_165.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_165")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_165")), "0")
        VN1_166.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_166")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_166")), "0")
        VN1_167.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_167")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_167")), "0")
        VN1_168.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_168")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_168")), "0")
        VN1_170.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_170")), Rd.Item("tb1_VN1_170"), "")

        ' VN1_173, the third amount of this row, is read-only on the page like the other x3 boxes.
        ' Its value is shown exactly as stored.
        VN1_171.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_171")), String.Format("{0:###,###,##0}", Rd.Item("tb1_VN1_171")), "0")
        VN1_172.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_172")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_172")), "0")
        VN1_173.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_173")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_173")), "0")
        VN1_174.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_174")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_174")), "0")
        VN1_175.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_175")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_175")), "0")
        VN1_176.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_176")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_176")), "0")
        VN1_177.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_177")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_177")), "0")
        VN1_178.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_178")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_178")), "0")
        VN1_180.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_180")), Rd.Item("tb1_VN1_180"), "")

        VN1_181.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_181")), String.Format("{0:###,###,##0}", Rd.Item("tb1_VN1_181")), "0")
        VN1_182.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_182")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_182")), "0")
        VN1_183.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_183")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_183")), "0")
        VN1_184.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_184")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_184")), "0")
        VN1_185.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_185")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_185")), "0")
        VN1_186.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_186")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_186")), "0")
        VN1_187.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_187")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_187")), "0")
        VN1_188.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_188")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_188")), "0")
        VN1_190.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_190")), Rd.Item("tb1_VN1_190"), "")

        VN1_191.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_191")), String.Format("{0:###,###,##0}", Rd.Item("tb1_VN1_191")), "0")
        VN1_192.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_192")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_192")), "0")
        VN1_193.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_193")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_193")), "0")
        VN1_194.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_194")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_194")), "0")
        VN1_195.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_195")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_195")), "0")
        VN1_196.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_196")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_196")), "0")
        VN1_197.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_197")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_197")), "0")
        VN1_198.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_198")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_198")), "0")
        ' Page_Load shows VN1_200 only for divisions 3 and 4 and hides it otherwise. It is still
        ' filled here from the row for every division.
        VN1_200.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_200")), Rd.Item("tb1_VN1_200"), "")

        ' The 201 to 218 columns are read for every division. Sql_Select_Set must keep selecting
        ' them even where the page hides them, or Item throws for divisions 1 and 2.
        VN1_201.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_201")), String.Format("{0:###,###,##0}", Rd.Item("tb1_VN1_201")), "0")
        VN1_202.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_202")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_202")), "0")
        VN1_203.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_203")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_203")), "0")
        ' Page_Load turns VN1_204 back on only when gikbn1 is 1 in divisions 3 and 4. For gikbn1
        ' values other than 0 and 1, the earlier fourth-column block leaves it hidden.
        VN1_204.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_204")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_204")), "0")
        VN1_205.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_205")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_205")), "0")
        VN1_206.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_206")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_206")), "0")
        VN1_207.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_207")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_207")), "0")
        VN1_208.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_208")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_208")), "0")
        ' VN1_210 is hidden and shown in the same Page_Load blocks as VN1_200 and the 211 to 218
        ' amounts, so the row appears or disappears as a whole.
        VN1_210.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_210")), Rd.Item("tb1_VN1_210"), "")

        VN1_211.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_211")), String.Format("{0:###,###,##0}", Rd.Item("tb1_VN1_211")), "0")
        VN1_212.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_212")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_212")), "0")
        VN1_213.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_213")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_213")), "0")
        VN1_214.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_214")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_214")), "0")
        VN1_215.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_215")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_215")), "0")
        VN1_216.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_216")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_216")), "0")
        VN1_217.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_217")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_217")), "0")
        ' VN1_214 follows the same visibility rule as VN1_204: it is shown again only for gikbn1
        ' equal to 1 in divisions 3 and 4.
        VN1_218.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_218")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_218")), "0")
        '消費税の増減
        VN1_221.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_221")), String.Format("{0:###,###,##0}", Rd.Item("tb1_VN1_221")), "0")
        ' All eight boxes from 221 to 228 are read-only on the page. The screen shows them exactly
        ' as the V01_01 row holds them.
        VN1_222.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_222")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_222")), "0")
        VN1_223.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_223")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_223")), "0")
        ' VN1_224 is hidden for any non-zero gikbn1, and no later Page_Load block shows it again.
        VN1_224.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_224")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_224")), "0")
        VN1_225.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_225")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_225")), "0")
        VN1_226.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_226")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_226")), "0")
        VN1_227.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_227")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_227")), "0")
        '資金収支差額
        VN1_228.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN1_228")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN1_228")), "0")
        '現金
        VN2_501.Text = IIf(Not IsDBNull(Rd.Item("tb2_VN1_501")), String.Format("{0:###,###,##0}", Rd.Item("tb2_VN1_501")), "0")
        ' Columns from the second table carry the tb2_ prefix but keep VN1 in their names. They
        ' fill the VN2 controls with the same number, so tb2_VN1_502 goes to VN2_502.
        VN2_502.Text = IIf(Not IsDBNull(Rd.Item("tb2_VN1_502")), String.Format("{0:###,###,###,##0}", Rd.Item("tb2_VN1_502")), "0")
        ' The VN2 boxes are filled for every division, although Page_Load makes them visible only
        ' for divisions 1 and 2. The values come from the V01_05 row matched by the inner join.
        VN2_503.Text = IIf(Not IsDBNull(Rd.Item("tb2_VN1_503")), String.Format("{0:###,###,###,##0}", Rd.Item("tb2_VN1_503")), "0")
        ' VN2_504 follows the fourth-column rule. In divisions 1 and 2 it is visible only when
        ' gikbn1 is 0; in all other divisions it is hidden.
        VN2_504.Text = IIf(Not IsDBNull(Rd.Item("tb2_VN1_504")), String.Format("{0:###,###,###,##0}", Rd.Item("tb2_VN1_504")), "0")
        ' All eight VN2 boxes are read-only, so this method is the only place their text is set
        ' during a load.
        VN2_505.Text = IIf(Not IsDBNull(Rd.Item("tb2_VN1_505")), String.Format("{0:###,###,###,##0}", Rd.Item("tb2_VN1_505")), "0")
        VN2_506.Text = IIf(Not IsDBNull(Rd.Item("tb2_VN1_506")), String.Format("{0:###,###,###,##0}", Rd.Item("tb2_VN1_506")), "0")
        VN2_507.Text = IIf(Not IsDBNull(Rd.Item("tb2_VN1_507")), String.Format("{0:###,###,###,##0}", Rd.Item("tb2_VN1_507")), "0")
        VN2_508.Text = IIf(Not IsDBNull(Rd.Item("tb2_VN1_508")), String.Format("{0:###,###,###,##0}", Rd.Item("tb2_VN1_508")), "0")

        ﾈﾝﾄﾞ.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) + "年度"
        ﾈﾝｹﾞﾂ.Text = cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) + "年" & Val(gﾈﾝｹﾞﾂ.ToString("MM")) & "月"
        年月.Text = "  " + cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) + "年度" + " : " + cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) + "年" & Val(gﾈﾝｹﾞﾂ.ToString("MM")) & "月"

        '更新チェック用データセット(保存用）
        gupdchk(0) = ""
        ' The update-check values are stored exactly as read, with no null substitution. A null
        ' column puts DBNull into the array rather than an empty string. Slot 1 belongs to the tb1
        ' row and slot 2 to the tb2 row, so their order must match whatever reads the array back.
        gupdchk(1) = Rd.Item("tb1_UPDCHK")
        ' Slot 2 holds the V01_05 value as read and may differ from slot 1 after a load. A
        ' successful Data_Update writes one shared stamp into both slots, so they match after each
        ' save.
        gupdchk(2) = Rd.Item("tb2_UPDCHK")
        ' The array is kept in session under "UpdChk" for the save step. It must be set on every
        ' load of a row, or a save would be checked against values from an earlier row.
        Session("UpdChk") = gupdchk

        ' True is the only value this function returns. A missing column or a failed read surfaces
        ' as an exception, never as False.
        Return True
    End Function

End Class
End Namespace
