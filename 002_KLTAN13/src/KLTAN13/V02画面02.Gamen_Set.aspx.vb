' Fills the V02画面02 page's display controls from a single database row read through ODBC, then
' sets the year labels and the row's update-check value. Gamen_Set is the only method here. Its
' caller must already have moved the reader onto the row to show. Each column is read by name, so
' the query behind the reader must return every tb1_ column listed. Numeric columns become
' digit-grouped text, text columns are copied as they are, and DBNull becomes "0" or an empty
' string. Option Strict Off lets the Object results of IIf and Rd.Item go straight into Text
' properties without explicit conversions.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc
Imports System.Data.SqlClient

Namespace KLTAN13
Partial Public Class V02画面02
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Reads only the reader's current row and never calls Read, so calling it before Read has
    ''' returned True, or after the reader is closed, raises an exception from the reader instead of
    ''' returning False. If a column name is absent from the result set, OdbcDataReader.Item throws
    ''' IndexOutOfRangeException. Controls assigned before the failing line keep their new text, and
    ''' the labels and session value at the end are not set.
    ''' </summary>
    Private Function Gamen_Set(ByVal Rd As OdbcDataReader) As Boolean


        '画面表示 
        VN2_101.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_101")), String.Format("{0:###,###,##0}", Rd.Item("tb1_VN2_101")), "0")
        ' The x01 columns use the shorter pattern ###,###,##0 and the others use ###,###,###,##0.
        ' Because a pattern with a group separator groups every three digits across the whole
        ' integer part, both produce the same text: 1234567890 gives 1,234,567,890, -1500 gives
        ' -1,500, and zero gives 0 through the final 0 placeholder. Neither pattern has a decimal
        ' part, so a fraction such as 1234.6 is shown rounded as 1,235.
        VN2_102.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_102")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_102")), "0")
        ' IIf is an ordinary function, so both branches are evaluated before it chooses.
        ' String.Format therefore runs even when the column is DBNull, and its result is discarded
        ' in favour of "0".
        VN2_104.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_104")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_104")), "0")
        VN2_105.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_105")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_105")), "0")
        VN2_106.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_106")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_106")), "0")
        VN2_107.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_107")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_107")), "0")
        VN2_108.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_108")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_108")), "0")
        ' VN2_111 takes the shorter pattern like VN2_101. In the 111 to 118 range only 111, 115,
        ' 116 and 118 are read, so controls for the other numbers in that range are left unchanged
        ' by this method.
        VN2_111.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_111")), String.Format("{0:###,###,##0}", Rd.Item("tb1_VN2_111")), "0")
        VN2_115.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_115")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_115")), "0")
        VN2_116.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_116")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_116")), "0")
        VN2_118.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_118")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_118")), "0")
        ' From here the lines follow a repeating block of ten: x1 takes the shorter pattern and x2
        ' to x8 the longer one. From 130 through 210, each block also starts with a text column at
        ' the round number.
        VN2_121.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_121")), String.Format("{0:###,###,##0}", Rd.Item("tb1_VN2_121")), "0")
        VN2_122.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_122")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_122")), "0")
        VN2_123.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_123")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_123")), "0")
        VN2_124.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_124")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_124")), "0")
        VN2_125.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_125")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_125")), "0")
        VN2_126.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_126")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_126")), "0")
        VN2_127.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_127")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_127")), "0")
        VN2_128.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_128")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_128")), "0")
        ' Text columns are copied without formatting, and a DBNull becomes an empty string rather
        ' than "0". This keeps a blank text field apart from a zero amount on screen. The Object
        ' returned by Rd.Item is converted to String when it is assigned.
        VN2_130.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_130")), Rd.Item("tb1_VN2_130"), "")
        VN2_131.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_131")), String.Format("{0:###,###,##0}", Rd.Item("tb1_VN2_131")), "0")
        VN2_132.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_132")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_132")), "0")
        VN2_133.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_133")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_133")), "0")
        VN2_134.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_134")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_134")), "0")
        VN2_135.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_135")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_135")), "0")
        VN2_136.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_136")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_136")), "0")
        VN2_137.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_137")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_137")), "0")
        VN2_138.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_138")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_138")), "0")
        VN2_140.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_140")), Rd.Item("tb1_VN2_140"), "")
        VN2_141.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_141")), String.Format("{0:###,###,##0}", Rd.Item("tb1_VN2_141")), "0")
        VN2_142.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_142")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_142")), "0")
        VN2_143.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_143")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_143")), "0")
        VN2_144.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_144")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_144")), "0")
        VN2_145.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_145")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_145")), "0")
        VN2_146.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_146")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_146")), "0")
        VN2_147.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_147")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_147")), "0")
        VN2_148.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_148")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_148")), "0")
        ' Same text-column rule as VN2_130: the value is shown as stored, or left empty for
        ' DBNull.
        VN2_150.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_150")), Rd.Item("tb1_VN2_150"), "")
        VN2_151.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_151")), String.Format("{0:###,###,##0}", Rd.Item("tb1_VN2_151")), "0")
        VN2_152.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_152")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_152")), "0")
        VN2_153.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_153")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_153")), "0")
        VN2_154.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_154")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_154")), "0")
        VN2_155.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_155")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_155")), "0")
        VN2_156.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_156")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_156")), "0")
        VN2_157.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_157")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_157")), "0")
        VN2_158.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_158")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_158")), "0")
        VN2_160.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_160")), Rd.Item("tb1_VN2_160"), "")
        VN2_161.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_161")), String.Format("{0:###,###,##0}", Rd.Item("tb1_VN2_161")), "0")
        VN2_162.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_162")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_162")), "0")
        VN2_163.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_163")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_163")), "0")
        VN2_164.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_164")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_164")), "0")
        VN2_165.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_165")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_165")), "0")
        VN2_166.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_166")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_166")), "0")
        VN2_167.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_167")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_167")), "0")
        VN2_168.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_168")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_168")), "0")
        VN2_170.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_170")), Rd.Item("tb1_VN2_170"), "")
        VN2_171.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_171")), String.Format("{0:###,###,##0}", Rd.Item("tb1_VN2_171")), "0")
        VN2_172.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_172")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_172")), "0")
        VN2_173.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_173")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_173")), "0")
        VN2_174.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_174")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_174")), "0")
        VN2_175.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_175")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_175")), "0")
        VN2_176.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_176")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_176")), "0")
        VN2_177.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_177")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_177")), "0")
        VN2_178.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_178")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_178")), "0")
        VN2_180.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_180")), Rd.Item("tb1_VN2_180"), "")
        VN2_181.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_181")), String.Format("{0:###,###,##0}", Rd.Item("tb1_VN2_181")), "0")
        VN2_182.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_182")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_182")), "0")
        VN2_183.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_183")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_183")), "0")
        VN2_184.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_184")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_184")), "0")
        VN2_185.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_185")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_185")), "0")
        VN2_186.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_186")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_186")), "0")
        VN2_187.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_187")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_187")), "0")
        VN2_188.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_188")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_188")), "0")
        VN2_190.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_190")), Rd.Item("tb1_VN2_190"), "")
        VN2_191.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_191")), String.Format("{0:###,###,##0}", Rd.Item("tb1_VN2_191")), "0")
        VN2_192.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_192")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_192")), "0")
        VN2_193.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_193")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_193")), "0")
        VN2_194.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_194")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_194")), "0")
        VN2_195.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_195")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_195")), "0")
        VN2_196.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_196")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_196")), "0")
        VN2_197.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_197")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_197")), "0")
        VN2_198.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_198")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_198")), "0")
        VN2_200.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_200")), Rd.Item("tb1_VN2_200"), "")
        VN2_201.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_201")), String.Format("{0:###,###,##0}", Rd.Item("tb1_VN2_201")), "0")
        VN2_202.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_202")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_202")), "0")
        VN2_203.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_203")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_203")), "0")
        VN2_204.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_204")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_204")), "0")
        VN2_205.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_205")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_205")), "0")
        VN2_206.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_206")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_206")), "0")
        VN2_207.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_207")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_207")), "0")
        VN2_208.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_208")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_208")), "0")
        VN2_210.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_210")), Rd.Item("tb1_VN2_210"), "")
        VN2_211.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_211")), String.Format("{0:###,###,##0}", Rd.Item("tb1_VN2_211")), "0")
        VN2_212.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_212")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_212")), "0")
        VN2_213.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_213")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_213")), "0")
        VN2_214.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_214")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_214")), "0")
        VN2_215.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_215")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_215")), "0")
        VN2_216.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_216")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_216")), "0")
        VN2_217.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_217")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_217")), "0")
        VN2_218.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_218")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_218")), "0")
        ' The last block, 221 to 228, has no round-numbered text column in front of it, so VN2_221
        ' follows directly after the 218 line.
        VN2_221.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_221")), String.Format("{0:###,###,##0}", Rd.Item("tb1_VN2_221")), "0")
        VN2_222.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_222")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_222")), "0")
        VN2_223.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_223")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_223")), "0")
        VN2_224.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_224")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_224")), "0")
        VN2_225.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_225")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_225")), "0")
        VN2_226.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_226")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_226")), "0")
        VN2_227.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_227")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_227")), "0")
        ' Every numeric and text line reads its column twice, once for the DBNull test and once
        ' for the value, and the columns are read in ascending order. That works with a reader
        ' opened in the default mode. A reader opened with CommandBehavior.SequentialAccess does
        ' not allow returning to a column already read.
        VN2_228.Text = IIf(Not IsDBNull(Rd.Item("tb1_VN2_228")), String.Format("{0:###,###,###,##0}", Rd.Item("tb1_VN2_228")), "0")


        ﾈﾝﾄﾞ.Text = cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度"
        ﾈﾝｹﾞﾂ.Text = cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & Val(gﾈﾝｹﾞﾂ.ToString("MM")) & "月"
        年月.Text = "  " & cm.GetWareki(gﾈﾝﾄﾞ.ToString("yyyyMMdd")) & "年度 : " & cm.GetWareki(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd")) & "年" & Val(gﾈﾝｹﾞﾂ.ToString("MM")) & "月"
        ' Slot 0 is cleared and slot 1 receives the row's tb1_UPDCHK value, so the array describes
        ' the row now displayed. That column is read without the DBNull check used for the display
        ' columns above, so the reader's value is assigned as it is.
        gupdchk(0) = ""
        gupdchk(1) = Rd.Item("tb1_UPDCHK")
        ' The array is stored in session state under the key UpdChk only after both slots are set.
        ' This makes it outlast the current request, and it replaces any earlier entry under that
        ' key with the values from this call.
        Session("UpdChk") = gupdchk

        ' True is the only value returned. Every failure above surfaces as an exception instead,
        ' so a caller that tests the result never sees False from this method.
        Return True

    End Function


End Class
End Namespace
