' Copies one database row, read through an ODBC data reader, onto the labels of an ASP.NET page,
' and keeps the row's update-check values for later requests. Gamen_Set reads tb1_ and tb2_
' prefixed columns by name. Numeric columns become comma-grouped whole-number text, and a few text
' columns are shown as they are; nulls show as "0" or as an empty label. It then builds the header
' labels from the page's gﾈﾝﾄﾞ and gﾈﾝｹﾞﾂ values through cm.GetWareki. Last, it puts the two
' UPDCHK values into the shared gupdchk array and stores that array in the session. The caller
' must have the reader positioned on a row, and that row must hold every column named here.
Option Strict On

Imports System.Data.Odbc
Imports Microsoft.VisualBasic

Namespace KLTAN13
Partial Public Class V04画面02
    Inherits System.Web.UI.Page

    ''' <summary>データをRepeter部に設定
    ''' </summary>
    ''' <param name="Rd">DB検索データ</param>
    Private Function Gamen_Set(ByVal Rd As OdbcDataReader) As Boolean

        ' Each numeric column follows one pattern: IsDBNull chooses between the formatted value
        ' and the literal "0". CStr is needed because IIf returns Object, which Option Strict On
        ' will not assign to Text implicitly. IIf is a function, so both branches are evaluated
        ' before the choice, and String.Format runs even for a null column, whose result is
        ' dropped. Example: 1234567 becomes "1,234,567" with the current culture's group
        ' separator, 0 becomes "0", and -1500 becomes "-1,500".
        VN4_101.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_101"))), String.Format("{0:###,###,##0}", Rd("tb1_VN4_101")), "0"))
        ' This pattern has one more ### group than the line above, but the output is the same. The
        ' commas only switch grouping on, the group sizes come from the culture, and extra leading
        ' digits are still printed, so 12345678901 shows as "12,345,678,901" under either pattern.
        ' With no decimal placeholders, a fractional value is rounded to a whole number, so 12.6
        ' shows as "13".
        VN4_102.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_102"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_102")), "0"))
        VN4_104.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_104"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_104")), "0"))
        VN4_105.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_105"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_105")), "0"))
        VN4_106.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_106"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_106")), "0"))
        VN4_107.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_107"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_107")), "0"))
        VN4_108.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_108"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_108")), "0"))

        ' In each block the column ending in 1 (101, 111, 121 and so on, through 641) uses the
        ' shorter pattern and the others use the longer one; as shown above, both give identical
        ' text.
        VN4_111.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_111"))), String.Format("{0:###,###,##0}", Rd("tb1_VN4_111")), "0"))
        VN4_115.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_115"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_115")), "0"))
        VN4_116.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_116"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_116")), "0"))
        VN4_118.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_118"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_118")), "0"))

        ' Column names are fixed strings looked up on the reader by name. A name missing from the
        ' query result makes the indexer throw IndexOutOfRangeException, so renaming a column in
        ' the SQL requires changing the matching string here.
        VN4_121.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_121"))), String.Format("{0:###,###,##0}", Rd("tb1_VN4_121")), "0"))
        VN4_122.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_122"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_122")), "0"))
        VN4_123.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_123"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_123")), "0"))
        VN4_124.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_124"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_124")), "0"))
        VN4_125.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_125"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_125")), "0"))
        VN4_126.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_126"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_126")), "0"))
        VN4_127.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_127"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_127")), "0"))
        VN4_128.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_128"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_128")), "0"))

        ' The columns ending in 0, from 130 through 210, are not number-formatted: CStr converts
        ' whatever the column holds to text. A null becomes an empty string rather than "0", so
        ' these labels are blank when the row has no value.
        VN4_130.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_130"))), Rd("tb1_VN4_130"), ""))
        VN4_131.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_131"))), String.Format("{0:###,###,##0}", Rd("tb1_VN4_131")), "0"))
        VN4_132.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_132"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_132")), "0"))
        VN4_133.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_133"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_133")), "0"))
        VN4_134.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_134"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_134")), "0"))
        VN4_135.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_135"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_135")), "0"))
        VN4_136.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_136"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_136")), "0"))
        VN4_137.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_137"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_137")), "0"))
        VN4_138.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_138"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_138")), "0"))

        ' Every column is read twice, once by IsDBNull and once for its value, and columns are
        ' read out of their query order. That works with the reader's default behavior, but it
        ' would fail if the command were executed with CommandBehavior.SequentialAccess, which
        ' only allows moving forward through the columns.
        VN4_140.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_140"))), Rd("tb1_VN4_140"), ""))
        VN4_141.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_141"))), String.Format("{0:###,###,##0}", Rd("tb1_VN4_141")), "0"))
        VN4_142.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_142"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_142")), "0"))
        VN4_143.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_143"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_143")), "0"))
        VN4_144.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_144"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_144")), "0"))
        VN4_145.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_145"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_145")), "0"))
        VN4_146.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_146"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_146")), "0"))
        VN4_147.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_147"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_147")), "0"))
        VN4_148.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_148"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_148")), "0"))

        VN4_150.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_150"))), Rd("tb1_VN4_150"), ""))
        VN4_151.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_151"))), String.Format("{0:###,###,##0}", Rd("tb1_VN4_151")), "0"))
        VN4_152.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_152"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_152")), "0"))
        VN4_153.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_153"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_153")), "0"))
        VN4_154.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_154"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_154")), "0"))
        VN4_155.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_155"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_155")), "0"))
        VN4_156.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_156"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_156")), "0"))
        VN4_157.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_157"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_157")), "0"))
        VN4_158.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_158"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_158")), "0"))

        VN4_160.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_160"))), Rd("tb1_VN4_160"), ""))
        VN4_161.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_161"))), String.Format("{0:###,###,##0}", Rd("tb1_VN4_161")), "0"))
        VN4_162.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_162"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_162")), "0"))
        VN4_163.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_163"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_163")), "0"))
        VN4_164.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_164"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_164")), "0"))
        VN4_165.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_165"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_165")), "0"))
        VN4_166.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_166"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_166")), "0"))
        VN4_167.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_167"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_167")), "0"))
        VN4_168.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_168"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_168")), "0"))

        VN4_170.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_170"))), Rd("tb1_VN4_170"), ""))
        VN4_171.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_171"))), String.Format("{0:###,###,##0}", Rd("tb1_VN4_171")), "0"))
        VN4_172.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_172"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_172")), "0"))
        VN4_173.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_173"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_173")), "0"))
        VN4_174.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_174"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_174")), "0"))
        VN4_175.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_175"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_175")), "0"))
        VN4_176.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_176"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_176")), "0"))
        VN4_177.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_177"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_177")), "0"))
        VN4_178.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_178"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_178")), "0"))

        VN4_180.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_180"))), Rd("tb1_VN4_180"), ""))
        VN4_181.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_181"))), String.Format("{0:###,###,##0}", Rd("tb1_VN4_181")), "0"))
        VN4_182.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_182"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_182")), "0"))
        VN4_183.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_183"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_183")), "0"))
        VN4_184.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_184"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_184")), "0"))
        VN4_185.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_185"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_185")), "0"))
        VN4_186.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_186"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_186")), "0"))
        VN4_187.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_187"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_187")), "0"))
        VN4_188.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_188"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_188")), "0"))

        VN4_190.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_190"))), Rd("tb1_VN4_190"), ""))
        VN4_191.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_191"))), String.Format("{0:###,###,##0}", Rd("tb1_VN4_191")), "0"))
        VN4_192.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_192"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_192")), "0"))
        VN4_193.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_193"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_193")), "0"))
        VN4_194.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_194"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_194")), "0"))
        VN4_195.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_195"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_195")), "0"))
        VN4_196.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_196"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_196")), "0"))
        VN4_197.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_197"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_197")), "0"))
        VN4_198.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_198"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_198")), "0"))

        VN4_200.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_200"))), Rd("tb1_VN4_200"), ""))
        VN4_201.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_201"))), String.Format("{0:###,###,##0}", Rd("tb1_VN4_201")), "0"))
        VN4_202.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_202"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_202")), "0"))
        VN4_203.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_203"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_203")), "0"))
        VN4_204.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_204"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_204")), "0"))
        VN4_205.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_205"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_205")), "0"))
        VN4_206.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_206"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_206")), "0"))
        VN4_207.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_207"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_207")), "0"))
        VN4_208.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_208"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_208")), "0"))

        VN4_210.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_210"))), Rd("tb1_VN4_210"), ""))
        VN4_211.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_211"))), String.Format("{0:###,###,##0}", Rd("tb1_VN4_211")), "0"))
        VN4_212.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_212"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_212")), "0"))
        VN4_213.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_213"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_213")), "0"))
        VN4_214.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_214"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_214")), "0"))
        VN4_215.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_215"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_215")), "0"))
        VN4_216.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_216"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_216")), "0"))
        VN4_217.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_217"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_217")), "0"))
        VN4_218.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_218"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_218")), "0"))

        ' The block from 221 to 228 has no leading text column, so every label in it shows "0" for
        ' a null value and is never blank.
        VN4_221.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_221"))), String.Format("{0:###,###,##0}", Rd("tb1_VN4_221")), "0"))
        VN4_222.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_222"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_222")), "0"))
        VN4_223.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_223"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_223")), "0"))
        VN4_224.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_224"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_224")), "0"))
        VN4_225.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_225"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_225")), "0"))
        VN4_226.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_226"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_226")), "0"))
        VN4_227.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_227"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_227")), "0"))
        VN4_228.Text = CStr(IIf(Not (IsDBNull(Rd("tb1_VN4_228"))), String.Format("{0:###,###,###,##0}", Rd("tb1_VN4_228")), "0"))

        ' From here the values come from tb2_ columns instead of tb1_, so the query must return
        ' both sets of fields in the same row. The label names keep the VN4_ numbering without the
        ' table prefix.
        VN4_631.Text = CStr(IIf(Not (IsDBNull(Rd("tb2_VN4_631"))), String.Format("{0:###,###,##0}", Rd("tb2_VN4_631")), "0"))
        VN4_632.Text = CStr(IIf(Not (IsDBNull(Rd("tb2_VN4_632"))), String.Format("{0:###,###,###,##0}", Rd("tb2_VN4_632")), "0"))
        VN4_633.Text = CStr(IIf(Not (IsDBNull(Rd("tb2_VN4_633"))), String.Format("{0:###,###,###,##0}", Rd("tb2_VN4_633")), "0"))
        VN4_634.Text = CStr(IIf(Not (IsDBNull(Rd("tb2_VN4_634"))), String.Format("{0:###,###,###,##0}", Rd("tb2_VN4_634")), "0"))
        VN4_635.Text = CStr(IIf(Not (IsDBNull(Rd("tb2_VN4_635"))), String.Format("{0:###,###,###,##0}", Rd("tb2_VN4_635")), "0"))
        VN4_636.Text = CStr(IIf(Not (IsDBNull(Rd("tb2_VN4_636"))), String.Format("{0:###,###,###,##0}", Rd("tb2_VN4_636")), "0"))
        VN4_637.Text = CStr(IIf(Not (IsDBNull(Rd("tb2_VN4_637"))), String.Format("{0:###,###,###,##0}", Rd("tb2_VN4_637")), "0"))
        VN4_638.Text = CStr(IIf(Not (IsDBNull(Rd("tb2_VN4_638"))), String.Format("{0:###,###,###,##0}", Rd("tb2_VN4_638")), "0"))

        ' The 641 block follows the same layout as 631: the first column uses the shorter pattern,
        ' and a null shows as "0".
        VN4_641.Text = CStr(IIf(Not (IsDBNull(Rd("tb2_VN4_641"))), String.Format("{0:###,###,##0}", Rd("tb2_VN4_641")), "0"))
        VN4_642.Text = CStr(IIf(Not (IsDBNull(Rd("tb2_VN4_642"))), String.Format("{0:###,###,###,##0}", Rd("tb2_VN4_642")), "0"))
        VN4_643.Text = CStr(IIf(Not (IsDBNull(Rd("tb2_VN4_643"))), String.Format("{0:###,###,###,##0}", Rd("tb2_VN4_643")), "0"))
        VN4_644.Text = CStr(IIf(Not (IsDBNull(Rd("tb2_VN4_644"))), String.Format("{0:###,###,###,##0}", Rd("tb2_VN4_644")), "0"))
        VN4_645.Text = CStr(IIf(Not (IsDBNull(Rd("tb2_VN4_645"))), String.Format("{0:###,###,###,##0}", Rd("tb2_VN4_645")), "0"))
        VN4_646.Text = CStr(IIf(Not (IsDBNull(Rd("tb2_VN4_646"))), String.Format("{0:###,###,###,##0}", Rd("tb2_VN4_646")), "0"))
        VN4_647.Text = CStr(IIf(Not (IsDBNull(Rd("tb2_VN4_647"))), String.Format("{0:###,###,###,##0}", Rd("tb2_VN4_647")), "0"))
        VN4_648.Text = CStr(IIf(Not (IsDBNull(Rd("tb2_VN4_648"))), String.Format("{0:###,###,###,##0}", Rd("tb2_VN4_648")), "0"))

        'ヘッダー部
        ﾈﾝﾄﾞ.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度"
        ﾈﾝｹﾞﾂ.Text = cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & Val(gﾈﾝｹﾞﾂ.ToString("MM")) & "月"
        年月.Text = "  " & cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度 : " & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & Val(gﾈﾝｹﾞﾂ.ToString("MM")) & "月"

        'ｱｯﾌﾟﾃﾞｰﾄチェック用
        gupdchk(0) = ""
        ' Unlike the display columns, the two UPDCHK values are read without an IsDBNull check.
        ' CStr on DBNull raises InvalidCastException, so a null here stops the method before the
        ' session is written, after the labels above are already filled. Slot 0 gets an empty
        ' string and only slots 1 and 2 carry row data, so gupdchk must already hold at least
        ' three elements.
        gupdchk(1) = CStr(Rd("tb1_UPDCHK"))
        ' Index 1 holds the tb1_ value and index 2 the tb2_ value. Any code that reads the array
        ' back has to use the same positions.
        gupdchk(2) = CStr(Rd("tb2_UPDCHK"))

        ' The page object is created anew on each request, so its fields do not survive to the
        ' next postback. Storing the array in the session under the key "UpdChk" keeps the check
        ' values for a later request, and the key string must match wherever the array is read
        ' back.
        Session("UpdChk") = gupdchk             '更新チェック用

        ' The method has no path that returns False: each step either succeeds or throws. A caller
        ' testing the result will see True whenever the method returns normally, and must catch
        ' exceptions to detect a failure.
        Return True

    End Function

End Class

End Namespace
