' Fills the page's labels from one row of an ODBC result by copying each tb1_VN3_nnn column into
' the control with the same number, numbers as comma-grouped whole numbers and a few columns as
' plain text. The caller must already have moved the reader onto a row, because every value is
' read by column name from the current row. After the figures, the header labels are built from
' gﾈﾝﾄﾞ and gﾈﾝｹﾞﾂ: each is passed to cm.GetWareki as a yyyyMMdd string, 年度, 年 and 月 are appended,
' and Val on the month part turns "04" into 4. Last, the row's tb1_UPDCHK value is placed in
' session state alongside an empty first slot.
Imports System.Data.Odbc
Imports System.Security.Cryptography
Imports Microsoft.ReportingServices.RdlExpressions.ExpressionHostObjectModel
Imports Microsoft.SqlServer
Imports Microsoft.Reporting.WebForms
Imports System.Data.SqlClient
Imports KLTAN13.SprCls
Imports KLTAN13.ViewCls
Imports KLTAN13.ComClass

Namespace KLTAN13

    Partial Public Class V03画面02
        Inherits System.Web.UI.Page


        ''' <summary>
        ''' Returns True once every control is filled, and there is no path that returns False. A
        ''' failure, such as a column name missing from the query, surfaces as an exception from the
        ''' reader's indexer instead of a return value. Rd and RD in the body are the same parameter
        ''' because Visual Basic names are case-insensitive.
        ''' </summary>
        Private Function Gamen_Set(ByVal Rd As OdbcDataReader) As Boolean

            ' IIf evaluates both branches before it chooses, so the column is read and formatted
            ' even when it is DBNull, and only the unused result is discarded. A null shows the
            ' literal "0" rather than a blank label. The pattern groups thousands with commas and
            ' forces at least one digit: 1234567 gives "1,234,567", 0 gives "0" and -5000 gives
            ' "-5,000".
            VN3_101.Text = IIf(IsDBNull(Rd("tb1_VN3_101")) = False, (String.Format("{0:###,###,##0}", Rd("tb1_VN3_101"))), "0")
            ' The longer pattern prints the same text as the shorter one on the line above. Digits
            ' beyond the placeholders are still printed and grouping continues to the left, so
            ' 12345678901 gives "12,345,678,901" under either pattern. With no decimal point in
            ' the pattern, fractions are rounded to a whole number, so 1234.6 shows "1,235".
            VN3_102.Text = IIf(IsDBNull(Rd("tb1_VN3_102")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_102"))), "0")
            VN3_104.Text = IIf(IsDBNull(Rd("tb1_VN3_104")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_104"))), "0")
            VN3_105.Text = IIf(IsDBNull(Rd("tb1_VN3_105")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_105"))), "0")
            VN3_106.Text = IIf(IsDBNull(Rd("tb1_VN3_106")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_106"))), "0")
            VN3_107.Text = IIf(IsDBNull(Rd("tb1_VN3_107")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_107"))), "0")
            VN3_108.Text = IIf(IsDBNull(Rd("tb1_VN3_108")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_108"))), "0")

            ' This block fills only 111, 115, 116 and 118, and the block above skips 103, so those
            ' numbers get no assignment in this method. Renumbering a control here means changing
            ' both the control name and the column name together.
            VN3_111.Text = IIf(IsDBNull(Rd("tb1_VN3_111")) = False, (String.Format("{0:###,###,##0}", Rd("tb1_VN3_111"))), "0")
            VN3_115.Text = IIf(IsDBNull(Rd("tb1_VN3_115")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_115"))), "0")
            VN3_116.Text = IIf(IsDBNull(Rd("tb1_VN3_116")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_116"))), "0")
            VN3_118.Text = IIf(IsDBNull(Rd("tb1_VN3_118")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_118"))), "0")

            ' A full run from 121 to 128 with no text column before it, unlike the blocks from 130
            ' to 210, which each open with a text field ending in 0.
            VN3_121.Text = IIf(IsDBNull(Rd("tb1_VN3_121")) = False, (String.Format("{0:###,###,##0}", Rd("tb1_VN3_121"))), "0")
            VN3_122.Text = IIf(IsDBNull(Rd("tb1_VN3_122")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_122"))), "0")
            VN3_123.Text = IIf(IsDBNull(Rd("tb1_VN3_123")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_123"))), "0")
            VN3_124.Text = IIf(IsDBNull(Rd("tb1_VN3_124")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_124"))), "0")
            VN3_125.Text = IIf(IsDBNull(Rd("tb1_VN3_125")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_125"))), "0")
            VN3_126.Text = IIf(IsDBNull(Rd("tb1_VN3_126")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_126"))), "0")
            VN3_127.Text = IIf(IsDBNull(Rd("tb1_VN3_127")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_127"))), "0")
            VN3_128.Text = IIf(IsDBNull(Rd("tb1_VN3_128")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_128"))), "0")

            ' Text columns are assigned unformatted, and the Object returned by IIf is converted
            ' to a String on assignment. A null becomes an empty string rather than "0", so these
            ' labels stay blank where the numeric ones would show zero. As with the numeric lines,
            ' the column is read twice: once for the null test and once for the value.
            VN3_130.Text = IIf(IsDBNull(RD("tb1_VN3_130")) = False, RD("tb1_VN3_130"), "")
            ' The same numeric rule as above. Every block from 130 to 210 repeats one layout: a
            ' text field ending in 0, then a field ending in 1 using the shorter pattern, then
            ' seven fields ending in 2 to 8 using the longer one.
            VN3_131.Text = IIf(IsDBNull(Rd("tb1_VN3_131")) = False, (String.Format("{0:###,###,##0}", Rd("tb1_VN3_131"))), "0")
            VN3_132.Text = IIf(IsDBNull(Rd("tb1_VN3_132")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_132"))), "0")
            VN3_133.Text = IIf(IsDBNull(Rd("tb1_VN3_133")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_133"))), "0")
            VN3_134.Text = IIf(IsDBNull(Rd("tb1_VN3_134")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_134"))), "0")
            VN3_135.Text = IIf(IsDBNull(Rd("tb1_VN3_135")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_135"))), "0")
            VN3_136.Text = IIf(IsDBNull(Rd("tb1_VN3_136")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_136"))), "0")
            VN3_137.Text = IIf(IsDBNull(Rd("tb1_VN3_137")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_137"))), "0")
            VN3_138.Text = IIf(IsDBNull(Rd("tb1_VN3_138")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_138"))), "0")

            ' The same layout as the block starting at 130. Only the column and control numbers
            ' change, so a new block can be added by copying one of these and shifting all nine
            ' numbers together.
            VN3_140.Text = IIf(IsDBNull(RD("tb1_VN3_140")) = False, RD("tb1_VN3_140"), "")
            VN3_141.Text = IIf(IsDBNull(Rd("tb1_VN3_141")) = False, (String.Format("{0:###,###,##0}", Rd("tb1_VN3_141"))), "0")
            VN3_142.Text = IIf(IsDBNull(Rd("tb1_VN3_142")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_142"))), "0")
            VN3_143.Text = IIf(IsDBNull(Rd("tb1_VN3_143")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_143"))), "0")
            VN3_144.Text = IIf(IsDBNull(Rd("tb1_VN3_144")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_144"))), "0")
            VN3_145.Text = IIf(IsDBNull(Rd("tb1_VN3_145")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_145"))), "0")
            VN3_146.Text = IIf(IsDBNull(Rd("tb1_VN3_146")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_146"))), "0")
            VN3_147.Text = IIf(IsDBNull(Rd("tb1_VN3_147")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_147"))), "0")
            VN3_148.Text = IIf(IsDBNull(Rd("tb1_VN3_148")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_148"))), "0")

            VN3_150.Text = IIf(IsDBNull(RD("tb1_VN3_150")) = False, RD("tb1_VN3_150"), "")
            VN3_151.Text = IIf(IsDBNull(Rd("tb1_VN3_151")) = False, (String.Format("{0:###,###,##0}", Rd("tb1_VN3_151"))), "0")
            VN3_152.Text = IIf(IsDBNull(Rd("tb1_VN3_152")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_152"))), "0")
            VN3_153.Text = IIf(IsDBNull(Rd("tb1_VN3_153")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_153"))), "0")
            VN3_154.Text = IIf(IsDBNull(Rd("tb1_VN3_154")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_154"))), "0")
            VN3_155.Text = IIf(IsDBNull(Rd("tb1_VN3_155")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_155"))), "0")
            VN3_156.Text = IIf(IsDBNull(Rd("tb1_VN3_156")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_156"))), "0")
            VN3_157.Text = IIf(IsDBNull(Rd("tb1_VN3_157")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_157"))), "0")
            VN3_158.Text = IIf(IsDBNull(Rd("tb1_VN3_158")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_158"))), "0")

            VN3_160.Text = IIf(IsDBNull(RD("tb1_VN3_160")) = False, RD("tb1_VN3_160"), "")
            VN3_161.Text = IIf(IsDBNull(Rd("tb1_VN3_161")) = False, (String.Format("{0:###,###,##0}", Rd("tb1_VN3_161"))), "0")
            VN3_162.Text = IIf(IsDBNull(Rd("tb1_VN3_162")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_162"))), "0")
            VN3_163.Text = IIf(IsDBNull(Rd("tb1_VN3_163")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_163"))), "0")
            VN3_164.Text = IIf(IsDBNull(Rd("tb1_VN3_164")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_164"))), "0")
            VN3_165.Text = IIf(IsDBNull(Rd("tb1_VN3_165")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_165"))), "0")
            VN3_166.Text = IIf(IsDBNull(Rd("tb1_VN3_166")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_166"))), "0")
            VN3_167.Text = IIf(IsDBNull(Rd("tb1_VN3_167")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_167"))), "0")
            VN3_168.Text = IIf(IsDBNull(Rd("tb1_VN3_168")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_168"))), "0")

            VN3_170.Text = IIf(IsDBNull(RD("tb1_VN3_170")) = False, RD("tb1_VN3_170"), "")
            VN3_171.Text = IIf(IsDBNull(Rd("tb1_VN3_171")) = False, (String.Format("{0:###,###,##0}", Rd("tb1_VN3_171"))), "0")
            VN3_172.Text = IIf(IsDBNull(Rd("tb1_VN3_172")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_172"))), "0")
            VN3_173.Text = IIf(IsDBNull(Rd("tb1_VN3_173")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_173"))), "0")
            VN3_174.Text = IIf(IsDBNull(Rd("tb1_VN3_174")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_174"))), "0")
            VN3_175.Text = IIf(IsDBNull(Rd("tb1_VN3_175")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_175"))), "0")
            VN3_176.Text = IIf(IsDBNull(Rd("tb1_VN3_176")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_176"))), "0")
            VN3_177.Text = IIf(IsDBNull(Rd("tb1_VN3_177")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_177"))), "0")
            VN3_178.Text = IIf(IsDBNull(Rd("tb1_VN3_178")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_178"))), "0")

            VN3_180.Text = IIf(IsDBNull(RD("tb1_VN3_180")) = False, RD("tb1_VN3_180"), "")
            VN3_181.Text = IIf(IsDBNull(Rd("tb1_VN3_181")) = False, (String.Format("{0:###,###,##0}", Rd("tb1_VN3_181"))), "0")
            VN3_182.Text = IIf(IsDBNull(Rd("tb1_VN3_182")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_182"))), "0")
            VN3_183.Text = IIf(IsDBNull(Rd("tb1_VN3_183")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_183"))), "0")
            VN3_184.Text = IIf(IsDBNull(Rd("tb1_VN3_184")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_184"))), "0")
            VN3_185.Text = IIf(IsDBNull(Rd("tb1_VN3_185")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_185"))), "0")
            VN3_186.Text = IIf(IsDBNull(Rd("tb1_VN3_186")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_186"))), "0")
            VN3_187.Text = IIf(IsDBNull(Rd("tb1_VN3_187")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_187"))), "0")
            VN3_188.Text = IIf(IsDBNull(Rd("tb1_VN3_188")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_188"))), "0")

            VN3_190.Text = IIf(IsDBNull(RD("tb1_VN3_190")) = False, RD("tb1_VN3_190"), "")
            VN3_191.Text = IIf(IsDBNull(Rd("tb1_VN3_191")) = False, (String.Format("{0:###,###,##0}", Rd("tb1_VN3_191"))), "0")
            VN3_192.Text = IIf(IsDBNull(Rd("tb1_VN3_192")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_192"))), "0")
            VN3_193.Text = IIf(IsDBNull(Rd("tb1_VN3_193")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_193"))), "0")
            VN3_194.Text = IIf(IsDBNull(Rd("tb1_VN3_194")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_194"))), "0")
            VN3_195.Text = IIf(IsDBNull(Rd("tb1_VN3_195")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_195"))), "0")
            VN3_196.Text = IIf(IsDBNull(Rd("tb1_VN3_196")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_196"))), "0")
            VN3_197.Text = IIf(IsDBNull(Rd("tb1_VN3_197")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_197"))), "0")
            VN3_198.Text = IIf(IsDBNull(Rd("tb1_VN3_198")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_198"))), "0")

            VN3_200.Text = IIf(IsDBNull(RD("tb1_VN3_200")) = False, RD("tb1_VN3_200"), "")
            VN3_201.Text = IIf(IsDBNull(Rd("tb1_VN3_201")) = False, (String.Format("{0:###,###,##0}", Rd("tb1_VN3_201"))), "0")
            VN3_202.Text = IIf(IsDBNull(Rd("tb1_VN3_202")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_202"))), "0")
            VN3_203.Text = IIf(IsDBNull(Rd("tb1_VN3_203")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_203"))), "0")
            VN3_204.Text = IIf(IsDBNull(Rd("tb1_VN3_204")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_204"))), "0")
            VN3_205.Text = IIf(IsDBNull(Rd("tb1_VN3_205")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_205"))), "0")
            VN3_206.Text = IIf(IsDBNull(Rd("tb1_VN3_206")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_206"))), "0")
            VN3_207.Text = IIf(IsDBNull(Rd("tb1_VN3_207")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_207"))), "0")
            VN3_208.Text = IIf(IsDBNull(Rd("tb1_VN3_208")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_208"))), "0")

            ' The last block with a text column. The block after it starts directly at 221, and
            ' nothing assigns a 220 field.
            VN3_210.Text = IIf(IsDBNull(RD("tb1_VN3_210")) = False, RD("tb1_VN3_210"), "")
            VN3_211.Text = IIf(IsDBNull(Rd("tb1_VN3_211")) = False, (String.Format("{0:###,###,##0}", Rd("tb1_VN3_211"))), "0")
            VN3_212.Text = IIf(IsDBNull(Rd("tb1_VN3_212")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_212"))), "0")
            VN3_213.Text = IIf(IsDBNull(Rd("tb1_VN3_213")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_213"))), "0")
            VN3_214.Text = IIf(IsDBNull(Rd("tb1_VN3_214")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_214"))), "0")
            VN3_215.Text = IIf(IsDBNull(Rd("tb1_VN3_215")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_215"))), "0")
            VN3_216.Text = IIf(IsDBNull(Rd("tb1_VN3_216")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_216"))), "0")
            VN3_217.Text = IIf(IsDBNull(Rd("tb1_VN3_217")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_217"))), "0")
            VN3_218.Text = IIf(IsDBNull(Rd("tb1_VN3_218")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_218"))), "0")

            ' The final numeric block mirrors the 121 to 128 run, with its first field on the
            ' shorter pattern and the rest on the longer one. It is the last use of the reader for
            ' figures, and only tb1_UPDCHK is read after the header labels.
            VN3_221.Text = IIf(IsDBNull(Rd("tb1_VN3_221")) = False, (String.Format("{0:###,###,##0}", Rd("tb1_VN3_221"))), "0")
            VN3_222.Text = IIf(IsDBNull(Rd("tb1_VN3_222")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_222"))), "0")
            VN3_223.Text = IIf(IsDBNull(Rd("tb1_VN3_223")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_223"))), "0")
            VN3_224.Text = IIf(IsDBNull(Rd("tb1_VN3_224")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_224"))), "0")
            VN3_225.Text = IIf(IsDBNull(Rd("tb1_VN3_225")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_225"))), "0")
            VN3_226.Text = IIf(IsDBNull(Rd("tb1_VN3_226")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_226"))), "0")
            VN3_227.Text = IIf(IsDBNull(Rd("tb1_VN3_227")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_227"))), "0")
            VN3_228.Text = IIf(IsDBNull(Rd("tb1_VN3_228")) = False, (String.Format("{0:###,###,###,##0}", Rd("tb1_VN3_228"))), "0")

            ﾈﾝﾄﾞ.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度"
            ﾈﾝｹﾞﾂ.Text = cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & Val(gﾈﾝｹﾞﾂ.ToString("MM")) & "月"
            年月.Text = "  " & cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度" & " : " & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & Val(gﾈﾝｹﾞﾂ.ToString("MM")) & "月"

            ' Slot 0 is cleared and slot 1 takes the row's tb1_UPDCHK value, so gupdchk needs at
            ' least two elements. Because slot 0 is reset on every call, an earlier value cannot
            ' remain there.
            gupdchk(0) = ""
            ' If the query does not return a tb1_UPDCHK column, the reader throws here before the
            ' session is written. The session then keeps whatever it held under "UpdChk" before
            ' this call.
            gupdchk(1) = Rd("tb1_UPDCHK")
            ' Keeps the array for later requests in the same session under the key "UpdChk". Code
            ' that reads it back gets slot 0 empty and slot 1 equal to this row's tb1_UPDCHK.
            Session("UpdChk") = gupdchk

            ' Assigning to the function name sets the return value without leaving the function.
            ' True is therefore returned only when every assignment above ran without throwing.
            Gamen_Set = True

        End Function

    End Class

End Namespace
