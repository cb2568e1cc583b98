' Appends one Shift-JIS (code page 932) CSV line to the file at pPATH for each row of V02_01 that
' matches a month, a prefecture code, an insurer code, a classification and DIV=2. Each line
' starts with wareki year and month text, zero-padded codes, a "V<区分>2" label and fixed literals,
' then the VN2_ value columns in order. Positions whose columns are not selected are filled with 0
' or a label. The method shares the class members db, OUTCNT, TANCNT, GetWareki, GetWarekiYM and
' CNM_CUT. It resets OUTCNT, adds the lines written to TANCNT, and deletes the file when this call
' created it but wrote no lines.
Imports System.Data.Odbc
Imports System.IO

Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' 訪問看護療養費
    ''' </summary>
    Public Function V下2CSV02(ByVal pPATH As String, g年度 As String, g年月 As String, g都道府県番号 As Integer, g保険者番号 As Integer, g保険者区分 As Integer) As Boolean
        ' Set to True only after the Try block finishes, and any exception is rethrown, so a call
        ' that returns always returns True.
        Dim RT As Boolean
        ' Starts as Nothing so the Finally block can tell whether the query ever produced a reader
        ' before it disposes of it.
        Dim iRIDR As OdbcDataReader = Nothing
        Dim wSql As String = ""
        Dim wREC As String = ""
        ' True while the writer is open and has not been closed on the normal path, so the Finally
        ' block closes it only when an exception skipped that close.
        Dim wOUTCNT As Boolean = False

        ' The tb1_ aliases are the names the read loop indexes by, so a new column needs both an
        ' alias here and a read below. VN2_103, 110, 112 to 114, 117, 120 and 220 are not
        ' selected; the record fills those positions with 0 or a text label.
        wSql = "select "
        wSql &= " tb1.NENDO As tb1_NENDO"
        wSql &= ",tb1.TUKI As tb1_TUKI"
        wSql &= ",tb1.TCD As tb1_TCD"
        wSql &= ",tb1.HCD As tb1_HCD"
        wSql &= ",tb1.DIV As tb1_DIV"
        wSql &= ",tb1.区分 As tb1_区分"
        wSql &= ",tb1.VN2_101 As tb1_VN2_101"
        wSql &= ",tb1.VN2_102 As tb1_VN2_102"
        wSql &= ",tb1.VN2_104 As tb1_VN2_104"
        wSql &= ",tb1.VN2_105 As tb1_VN2_105"
        wSql &= ",tb1.VN2_106 As tb1_VN2_106"
        wSql &= ",tb1.VN2_107 As tb1_VN2_107"
        wSql &= ",tb1.VN2_108 As tb1_VN2_108"
        wSql &= ",tb1.VN2_109 As tb1_VN2_109"
        wSql &= ",tb1.VN2_111 As tb1_VN2_111"
        wSql &= ",tb1.VN2_115 As tb1_VN2_115"
        wSql &= ",tb1.VN2_116 As tb1_VN2_116"
        wSql &= ",tb1.VN2_118 As tb1_VN2_118"
        wSql &= ",tb1.VN2_119 As tb1_VN2_119"
        wSql &= ",tb1.VN2_121 As tb1_VN2_121"
        wSql &= ",tb1.VN2_122 As tb1_VN2_122"
        wSql &= ",tb1.VN2_123 As tb1_VN2_123"
        wSql &= ",tb1.VN2_124 As tb1_VN2_124"
        wSql &= ",tb1.VN2_125 As tb1_VN2_125"
        wSql &= ",tb1.VN2_126 As tb1_VN2_126"
        wSql &= ",tb1.VN2_127 As tb1_VN2_127"
        wSql &= ",tb1.VN2_128 As tb1_VN2_128"
        wSql &= ",tb1.VN2_129 As tb1_VN2_129"
        wSql &= ",tb1.VN2_130 As tb1_VN2_130"
        wSql &= ",tb1.VN2_131 As tb1_VN2_131"
        wSql &= ",tb1.VN2_132 As tb1_VN2_132"
        wSql &= ",tb1.VN2_133 As tb1_VN2_133"
        wSql &= ",tb1.VN2_134 As tb1_VN2_134"
        wSql &= ",tb1.VN2_135 As tb1_VN2_135"
        wSql &= ",tb1.VN2_136 As tb1_VN2_136"
        wSql &= ",tb1.VN2_137 As tb1_VN2_137"
        wSql &= ",tb1.VN2_138 As tb1_VN2_138"
        wSql &= ",tb1.VN2_139 As tb1_VN2_139"
        wSql &= ",tb1.VN2_140 As tb1_VN2_140"
        wSql &= ",tb1.VN2_141 As tb1_VN2_141"
        wSql &= ",tb1.VN2_142 As tb1_VN2_142"
        wSql &= ",tb1.VN2_143 As tb1_VN2_143"
        wSql &= ",tb1.VN2_144 As tb1_VN2_144"
        wSql &= ",tb1.VN2_145 As tb1_VN2_145"
        wSql &= ",tb1.VN2_146 As tb1_VN2_146"
        wSql &= ",tb1.VN2_147 As tb1_VN2_147"
        wSql &= ",tb1.VN2_148 As tb1_VN2_148"
        wSql &= ",tb1.VN2_149 As tb1_VN2_149"
        wSql &= ",tb1.VN2_150 As tb1_VN2_150"
        wSql &= ",tb1.VN2_151 As tb1_VN2_151"
        wSql &= ",tb1.VN2_152 As tb1_VN2_152"
        wSql &= ",tb1.VN2_153 As tb1_VN2_153"
        wSql &= ",tb1.VN2_154 As tb1_VN2_154"
        wSql &= ",tb1.VN2_155 As tb1_VN2_155"
        wSql &= ",tb1.VN2_156 As tb1_VN2_156"
        wSql &= ",tb1.VN2_157 As tb1_VN2_157"
        wSql &= ",tb1.VN2_158 As tb1_VN2_158"
        wSql &= ",tb1.VN2_159 As tb1_VN2_159"
        wSql &= ",tb1.VN2_160 As tb1_VN2_160"
        wSql &= ",tb1.VN2_161 As tb1_VN2_161"
        wSql &= ",tb1.VN2_162 As tb1_VN2_162"
        wSql &= ",tb1.VN2_163 As tb1_VN2_163"
        wSql &= ",tb1.VN2_164 As tb1_VN2_164"
        wSql &= ",tb1.VN2_165 As tb1_VN2_165"
        wSql &= ",tb1.VN2_166 As tb1_VN2_166"
        wSql &= ",tb1.VN2_167 As tb1_VN2_167"
        wSql &= ",tb1.VN2_168 As tb1_VN2_168"
        wSql &= ",tb1.VN2_169 As tb1_VN2_169"
        wSql &= ",tb1.VN2_170 As tb1_VN2_170"
        wSql &= ",tb1.VN2_171 As tb1_VN2_171"
        wSql &= ",tb1.VN2_172 As tb1_VN2_172"
        wSql &= ",tb1.VN2_173 As tb1_VN2_173"
        wSql &= ",tb1.VN2_174 As tb1_VN2_174"
        wSql &= ",tb1.VN2_175 As tb1_VN2_175"
        wSql &= ",tb1.VN2_176 As tb1_VN2_176"
        wSql &= ",tb1.VN2_177 As tb1_VN2_177"
        wSql &= ",tb1.VN2_178 As tb1_VN2_178"
        wSql &= ",tb1.VN2_179 As tb1_VN2_179"
        wSql &= ",tb1.VN2_180 As tb1_VN2_180"
        wSql &= ",tb1.VN2_181 As tb1_VN2_181"
        wSql &= ",tb1.VN2_182 As tb1_VN2_182"
        wSql &= ",tb1.VN2_183 As tb1_VN2_183"
        wSql &= ",tb1.VN2_184 As tb1_VN2_184"
        wSql &= ",tb1.VN2_185 As tb1_VN2_185"
        wSql &= ",tb1.VN2_186 As tb1_VN2_186"
        wSql &= ",tb1.VN2_187 As tb1_VN2_187"
        wSql &= ",tb1.VN2_188 As tb1_VN2_188"
        wSql &= ",tb1.VN2_189 As tb1_VN2_189"
        wSql &= ",tb1.VN2_190 As tb1_VN2_190"
        wSql &= ",tb1.VN2_191 As tb1_VN2_191"
        wSql &= ",tb1.VN2_192 As tb1_VN2_192"
        wSql &= ",tb1.VN2_193 As tb1_VN2_193"
        wSql &= ",tb1.VN2_194 As tb1_VN2_194"
        wSql &= ",tb1.VN2_195 As tb1_VN2_195"
        wSql &= ",tb1.VN2_196 As tb1_VN2_196"
        wSql &= ",tb1.VN2_197 As tb1_VN2_197"
        wSql &= ",tb1.VN2_198 As tb1_VN2_198"
        wSql &= ",tb1.VN2_199 As tb1_VN2_199"
        wSql &= ",tb1.VN2_200 As tb1_VN2_200"
        wSql &= ",tb1.VN2_201 As tb1_VN2_201"
        wSql &= ",tb1.VN2_202 As tb1_VN2_202"
        wSql &= ",tb1.VN2_203 As tb1_VN2_203"
        wSql &= ",tb1.VN2_204 As tb1_VN2_204"
        wSql &= ",tb1.VN2_205 As tb1_VN2_205"
        wSql &= ",tb1.VN2_206 As tb1_VN2_206"
        wSql &= ",tb1.VN2_207 As tb1_VN2_207"
        wSql &= ",tb1.VN2_208 As tb1_VN2_208"
        wSql &= ",tb1.VN2_209 As tb1_VN2_209"
        wSql &= ",tb1.VN2_210 As tb1_VN2_210"
        wSql &= ",tb1.VN2_211 As tb1_VN2_211"
        wSql &= ",tb1.VN2_212 As tb1_VN2_212"
        wSql &= ",tb1.VN2_213 As tb1_VN2_213"
        wSql &= ",tb1.VN2_214 As tb1_VN2_214"
        wSql &= ",tb1.VN2_215 As tb1_VN2_215"
        wSql &= ",tb1.VN2_216 As tb1_VN2_216"
        wSql &= ",tb1.VN2_217 As tb1_VN2_217"
        wSql &= ",tb1.VN2_218 As tb1_VN2_218"
        wSql &= ",tb1.VN2_219 As tb1_VN2_219"
        wSql &= ",tb1.VN2_221 As tb1_VN2_221"
        wSql &= ",tb1.VN2_222 As tb1_VN2_222"
        wSql &= ",tb1.VN2_223 As tb1_VN2_223"
        wSql &= ",tb1.VN2_224 As tb1_VN2_224"
        wSql &= ",tb1.VN2_225 As tb1_VN2_225"
        wSql &= ",tb1.VN2_226 As tb1_VN2_226"
        wSql &= ",tb1.VN2_227 As tb1_VN2_227"
        wSql &= ",tb1.VN2_228 As tb1_VN2_228"
        wSql &= ",tb1.VN2_229 As tb1_VN2_229"
        wSql &= " from V02_01 As tb1 "
        ' Single quotes in g年月 are doubled before it goes into the string literal, so "A'B"
        ' becomes 'A''B'. The integer arguments are concatenated as plain numbers, and DIV is
        ' fixed at 2 to match the constant 2 and the "V?2" label written for each row.
        wSql &= "  where tb1.TUKI='" & g年月.Replace("'", "''") & "' AND tb1.TCD=" & g都道府県番号 & " AND tb1.HCD=" & g保険者番号 & " AND tb1.DIV=2 AND tb1.区分=" & g保険者区分
        ' When the matched rows span several NENDO values, their lines are written oldest first.
        wSql &= " ORDER BY NENDO ASC "

        RT = False
        ' Checked before the StreamWriter is created, because the writer creates a missing file
        ' and the Finally block needs the state from before this call.
        Dim wExistsFLG As Boolean = File.Exists(pPATH)
        Dim wENC As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
        ' Append mode keeps any existing content and adds lines after it. The writer is opened
        ' outside the Try, so a failure to open the file is not wrapped with the method name.
        Dim wFS = New StreamWriter(pPATH, True, wENC)
        wOUTCNT = True
        Try
            ' OUTCNT is a class-level counter reset on each call. The Finally block uses it to
            ' decide between deleting the file and adding to TANCNT.
            OUTCNT = 0

            iRIDR = db.ExecuteSql2(wSql)
            ' With no matching rows the loop is skipped, OUTCNT stays 0, and only the close and
            ' the Finally bookkeeping run.
            If iRIDR.HasRows() Then
                Do While (iRIDR.Read())
                    Dim w年度 As Date = iRIDR("tb1_NENDO")
                    Dim wDIV As String = iRIDR("tb1_DIV")
                    ' A classification of 0 is reported as 1, so the label becomes "V12". Any
                    ' other value is used as is; for example, 3 gives "V32".
                    Dim w区分 As String = If(iRIDR("tb1_区分") = 0, 1, iRIDR("tb1_区分"))

                    wREC = ""
                    ' Takes the two characters that start at index 5 of the text GetWareki returns
                    ' for NENDO and writes them in quotes. A result shorter than seven characters
                    ' makes Substring throw, which ends the export through the Catch.
                    wREC &= """" & GetWareki(iRIDR("tb1_NENDO")).Substring(5, 2) & """"
                    ' Takes the four characters that start at index 5 of the GetWarekiYM result
                    ' for TUKI and writes them in quotes.
                    wREC &= ",""" & GetWarekiYM(iRIDR("tb1_TUKI")).Substring(5, 4) & """"
                    ' Prefecture code padded to two digits (1 becomes "01") and insurer code
                    ' padded to three digits below (7 becomes "007"). A value that does not parse
                    ' as an integer throws.
                    wREC &= "," & Integer.Parse(iRIDR("tb1_TCD")).ToString("00")
                    wREC &= "," & Integer.Parse(iRIDR("tb1_HCD")).ToString("000")
                    wREC &= ",""V" & w区分 & "2"""
                    wREC &= "," & CType(2, String)
                    wREC &= ",""計"""
                    wREC &= "," & iRIDR("tb1_VN2_101")
                    wREC &= "," & iRIDR("tb1_VN2_102")
                    ' Fills the place of VN2_103, which the query does not select, with 0 so the
                    ' later columns keep their positions.
                    wREC &= "," & CType(0, String)
                    wREC &= "," & iRIDR("tb1_VN2_104")
                    wREC &= "," & iRIDR("tb1_VN2_105")
                    wREC &= "," & iRIDR("tb1_VN2_106")
                    wREC &= "," & iRIDR("tb1_VN2_107")
                    wREC &= "," & iRIDR("tb1_VN2_108")
                    wREC &= "," & iRIDR("tb1_VN2_109")
                    ' Fixed text in the place of VN2_110.
                    wREC &= ",""訪問看護"""
                    wREC &= "," & iRIDR("tb1_VN2_111")
                    ' These three zeros fill the places of VN2_112 to VN2_114, which the query
                    ' does not select.
                    wREC &= "," & CType(0, String)
                    wREC &= "," & CType(0, String)
                    wREC &= "," & CType(0, String)
                    wREC &= "," & iRIDR("tb1_VN2_115")
                    wREC &= "," & iRIDR("tb1_VN2_116")
                    ' Zero in the place of VN2_117.
                    wREC &= "," & CType(0, String)
                    wREC &= "," & iRIDR("tb1_VN2_118")
                    wREC &= "," & iRIDR("tb1_VN2_119")
                    ' Fixed label in the place of VN2_120. From here the record repeats blocks of
                    ' nine unquoted values followed by one value wrapped in double quotes
                    ' (VN2_130, 140 … 210).
                    wREC &= ",""小計"""

                    wREC &= "," & iRIDR("tb1_VN2_121")
                    wREC &= "," & iRIDR("tb1_VN2_122")
                    wREC &= "," & iRIDR("tb1_VN2_123")
                    wREC &= "," & iRIDR("tb1_VN2_124")
                    wREC &= "," & iRIDR("tb1_VN2_125")
                    wREC &= "," & iRIDR("tb1_VN2_126")
                    wREC &= "," & iRIDR("tb1_VN2_127")
                    wREC &= "," & iRIDR("tb1_VN2_128")
                    wREC &= "," & iRIDR("tb1_VN2_129")
                    ' The tenth column of each block is wrapped in double quotes, unlike the
                    ' numeric columns around it.
                    wREC &= ",""" & iRIDR("tb1_VN2_130") & """"
                    wREC &= "," & iRIDR("tb1_VN2_131")
                    wREC &= "," & iRIDR("tb1_VN2_132")
                    wREC &= "," & iRIDR("tb1_VN2_133")
                    wREC &= "," & iRIDR("tb1_VN2_134")
                    wREC &= "," & iRIDR("tb1_VN2_135")
                    wREC &= "," & iRIDR("tb1_VN2_136")
                    wREC &= "," & iRIDR("tb1_VN2_137")
                    wREC &= "," & iRIDR("tb1_VN2_138")
                    wREC &= "," & iRIDR("tb1_VN2_139")
                    wREC &= ",""" & iRIDR("tb1_VN2_140") & """"
                    wREC &= "," & iRIDR("tb1_VN2_141")
                    wREC &= "," & iRIDR("tb1_VN2_142")
                    wREC &= "," & iRIDR("tb1_VN2_143")
                    wREC &= "," & iRIDR("tb1_VN2_144")
                    wREC &= "," & iRIDR("tb1_VN2_145")
                    wREC &= "," & iRIDR("tb1_VN2_146")
                    wREC &= "," & iRIDR("tb1_VN2_147")
                    wREC &= "," & iRIDR("tb1_VN2_148")
                    wREC &= "," & iRIDR("tb1_VN2_149")
                    wREC &= ",""" & iRIDR("tb1_VN2_150") & """"
                    wREC &= "," & iRIDR("tb1_VN2_151")
                    wREC &= "," & iRIDR("tb1_VN2_152")
                    wREC &= "," & iRIDR("tb1_VN2_153")
                    wREC &= "," & iRIDR("tb1_VN2_154")
                    wREC &= "," & iRIDR("tb1_VN2_155")
                    wREC &= "," & iRIDR("tb1_VN2_156")
                    wREC &= "," & iRIDR("tb1_VN2_157")
                    wREC &= "," & iRIDR("tb1_VN2_158")
                    wREC &= "," & iRIDR("tb1_VN2_159")
                    wREC &= ",""" & iRIDR("tb1_VN2_160") & """"
                    wREC &= "," & iRIDR("tb1_VN2_161")
                    wREC &= "," & iRIDR("tb1_VN2_162")
                    wREC &= "," & iRIDR("tb1_VN2_163")
                    wREC &= "," & iRIDR("tb1_VN2_164")
                    wREC &= "," & iRIDR("tb1_VN2_165")
                    wREC &= "," & iRIDR("tb1_VN2_166")
                    wREC &= "," & iRIDR("tb1_VN2_167")
                    wREC &= "," & iRIDR("tb1_VN2_168")
                    wREC &= "," & iRIDR("tb1_VN2_169")
                    wREC &= ",""" & iRIDR("tb1_VN2_170") & """"
                    wREC &= "," & iRIDR("tb1_VN2_171")
                    wREC &= "," & iRIDR("tb1_VN2_172")
                    wREC &= "," & iRIDR("tb1_VN2_173")
                    wREC &= "," & iRIDR("tb1_VN2_174")
                    wREC &= "," & iRIDR("tb1_VN2_175")
                    wREC &= "," & iRIDR("tb1_VN2_176")
                    wREC &= "," & iRIDR("tb1_VN2_177")
                    wREC &= "," & iRIDR("tb1_VN2_178")
                    wREC &= "," & iRIDR("tb1_VN2_179")
                    wREC &= ",""" & iRIDR("tb1_VN2_180") & """"
                    wREC &= "," & iRIDR("tb1_VN2_181")
                    wREC &= "," & iRIDR("tb1_VN2_182")
                    wREC &= "," & iRIDR("tb1_VN2_183")
                    wREC &= "," & iRIDR("tb1_VN2_184")
                    wREC &= "," & iRIDR("tb1_VN2_185")
                    wREC &= "," & iRIDR("tb1_VN2_186")
                    wREC &= "," & iRIDR("tb1_VN2_187")
                    wREC &= "," & iRIDR("tb1_VN2_188")
                    wREC &= "," & iRIDR("tb1_VN2_189")
                    wREC &= ",""" & iRIDR("tb1_VN2_190") & """"
                    wREC &= "," & iRIDR("tb1_VN2_191")
                    wREC &= "," & iRIDR("tb1_VN2_192")
                    wREC &= "," & iRIDR("tb1_VN2_193")
                    wREC &= "," & iRIDR("tb1_VN2_194")
                    wREC &= "," & iRIDR("tb1_VN2_195")
                    wREC &= "," & iRIDR("tb1_VN2_196")
                    wREC &= "," & iRIDR("tb1_VN2_197")
                    wREC &= "," & iRIDR("tb1_VN2_198")
                    wREC &= "," & iRIDR("tb1_VN2_199")
                    wREC &= ",""" & iRIDR("tb1_VN2_200") & """"
                    wREC &= "," & iRIDR("tb1_VN2_201")
                    wREC &= "," & iRIDR("tb1_VN2_202")
                    wREC &= "," & iRIDR("tb1_VN2_203")
                    wREC &= "," & iRIDR("tb1_VN2_204")
                    wREC &= "," & iRIDR("tb1_VN2_205")
                    wREC &= "," & iRIDR("tb1_VN2_206")
                    wREC &= "," & iRIDR("tb1_VN2_207")
                    wREC &= "," & iRIDR("tb1_VN2_208")
                    wREC &= "," & iRIDR("tb1_VN2_209")
                    wREC &= ",""" & iRIDR("tb1_VN2_210") & """"
                    wREC &= "," & iRIDR("tb1_VN2_211")
                    wREC &= "," & iRIDR("tb1_VN2_212")
                    wREC &= "," & iRIDR("tb1_VN2_213")
                    wREC &= "," & iRIDR("tb1_VN2_214")
                    wREC &= "," & iRIDR("tb1_VN2_215")
                    wREC &= "," & iRIDR("tb1_VN2_216")
                    wREC &= "," & iRIDR("tb1_VN2_217")
                    wREC &= "," & iRIDR("tb1_VN2_218")
                    wREC &= "," & iRIDR("tb1_VN2_219")
                    ' Fixed label in the place of VN2_220, followed by the last nine values,
                    ' VN2_221 to VN2_229.
                    wREC &= ",""合計"""
                    wREC &= "," & iRIDR("tb1_VN2_221")
                    wREC &= "," & iRIDR("tb1_VN2_222")
                    wREC &= "," & iRIDR("tb1_VN2_223")
                    wREC &= "," & iRIDR("tb1_VN2_224")
                    wREC &= "," & iRIDR("tb1_VN2_225")
                    wREC &= "," & iRIDR("tb1_VN2_226")
                    wREC &= "," & iRIDR("tb1_VN2_227")
                    wREC &= "," & iRIDR("tb1_VN2_228")
                    wREC &= "," & iRIDR("tb1_VN2_229")

                    ' CNM_CUT processes the whole assembled line before it is written. OUTCNT
                    ' counts only lines that were actually written.
                    wFS.WriteLine(CNM_CUT(wREC))
                    OUTCNT += 1
                Loop
            End If
            ' Closing here on the normal path and clearing the flag stops the Finally block from
            ' closing the writer a second time.
            wFS.Close()
            wOUTCNT = False

        Catch ex As Exception
            ' The message is prefixed with the method name and the original exception is kept as
            ' the inner exception, so the caller can see both where and why the export failed.
            Throw New Exception("V下2CSV02 " & ex.Message, ex)
        Finally
            ' Reached only when an exception left the writer open. It must be closed before the
            ' file can be deleted below.
            If wOUTCNT Then
                wFS.Close()
            End If
            ' Removes the file only if it did not exist before this call, nothing was written and
            ' the file now exists. For example, a new path with no matching rows leaves no file,
            ' while an existing file is kept unchanged.
            If OUTCNT = 0 And wExistsFLG = False And File.Exists(pPATH) Then
                File.Delete(pPATH)
            Else
                ' TANCNT accumulates the line counts across calls. Even a call that fails partway
                ' adds the lines it had already written.
                TANCNT += OUTCNT
            End If
            ' Disposed on every path, including when the query or a conversion threw.
            If iRIDR IsNot Nothing Then
                iRIDR.Dispose()
            End If
        End Try
        ' Reached only when no exception escaped the Try, so this is the single place the result
        ' becomes True.
        RT = True
        V下2CSV02 = RT
    End Function


End Class
End Namespace
