' Exports the rows of V03_01 for one month, prefecture code, insurer code and category, limited to
' DIV 3, as Shift_JIS CSV lines appended to the file at pPATH. The method builds the query, opens
' the target for append, turns each row into one fixed-layout line that mixes database values with
' literal labels and zeros, and writes that line through CNM_CUT. It shares the counters OUTCNT
' and TANCNT with the rest of the class. OUTCNT is reset to count only this call's lines.
' Afterwards it is added into TANCNT, unless the call created the file and wrote nothing to it, in
' which case the empty file is deleted instead.
Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Whenever this method returns, it returns True; any failure comes out as an exception. pPATH
    ''' is appended to, not overwritten, so successive calls with different keys can build up one
    ''' file.
    ''' </summary>
    Function V下3CSV03(ByVal pPATH As String, ByVal g年度 As String, ByVal g年月 As String, ByVal g都道府県番号 As Integer, ByVal g保険者番号 As Integer, ByVal g保険者区分 As Integer) As Boolean
        Dim rc As Boolean
        Dim adoR As Odbc.OdbcDataReader = Nothing
        Dim sSQL As String = ""
        Dim csvImage As String = "" 'CSVの１レコード
        Dim csvOpened As Boolean = False
        ' Each column is aliased with a tb1_ prefix, and the reader lookups below use those
        ' aliases, so a renamed column has to change in both places. The list skips positions 103,
        ' 110, 112 to 114, 117, 120 and 220; the line builder fills those positions with literals.
        sSQL = "select "
        sSQL += " tb1.NENDO As tb1_NENDO"
        sSQL += ",tb1.TUKI As tb1_TUKI"
        sSQL += ",tb1.TCD As tb1_TCD"
        sSQL += ",tb1.HCD As tb1_HCD"
        sSQL += ",tb1.DIV As tb1_DIV"
        sSQL += ",tb1.区分 As tb1_区分"
        sSQL += ",tb1.VN3_101 As tb1_VN3_101"
        sSQL += ",tb1.VN3_102 As tb1_VN3_102"
        sSQL += ",tb1.VN3_104 As tb1_VN3_104"
        sSQL += ",tb1.VN3_105 As tb1_VN3_105"
        sSQL += ",tb1.VN3_106 As tb1_VN3_106"
        sSQL += ",tb1.VN3_107 As tb1_VN3_107"
        sSQL += ",tb1.VN3_108 As tb1_VN3_108"
        sSQL += ",tb1.VN3_109 As tb1_VN3_109"
        sSQL += ",tb1.VN3_111 As tb1_VN3_111"
        sSQL += ",tb1.VN3_115 As tb1_VN3_115"
        sSQL += ",tb1.VN3_116 As tb1_VN3_116"
        sSQL += ",tb1.VN3_118 As tb1_VN3_118"
        sSQL += ",tb1.VN3_119 As tb1_VN3_119"
        sSQL += ",tb1.VN3_121 As tb1_VN3_121"
        sSQL += ",tb1.VN3_122 As tb1_VN3_122"
        sSQL += ",tb1.VN3_123 As tb1_VN3_123"
        sSQL += ",tb1.VN3_124 As tb1_VN3_124"
        sSQL += ",tb1.VN3_125 As tb1_VN3_125"
        sSQL += ",tb1.VN3_126 As tb1_VN3_126"
        sSQL += ",tb1.VN3_127 As tb1_VN3_127"
        sSQL += ",tb1.VN3_128 As tb1_VN3_128"
        sSQL += ",tb1.VN3_129 As tb1_VN3_129"
        sSQL += ",tb1.VN3_130 As tb1_VN3_130"
        sSQL += ",tb1.VN3_131 As tb1_VN3_131"
        sSQL += ",tb1.VN3_132 As tb1_VN3_132"
        sSQL += ",tb1.VN3_133 As tb1_VN3_133"
        sSQL += ",tb1.VN3_134 As tb1_VN3_134"
        sSQL += ",tb1.VN3_135 As tb1_VN3_135"
        sSQL += ",tb1.VN3_136 As tb1_VN3_136"
        sSQL += ",tb1.VN3_137 As tb1_VN3_137"
        sSQL += ",tb1.VN3_138 As tb1_VN3_138"
        sSQL += ",tb1.VN3_139 As tb1_VN3_139"
        sSQL += ",tb1.VN3_140 As tb1_VN3_140"
        sSQL += ",tb1.VN3_141 As tb1_VN3_141"
        sSQL += ",tb1.VN3_142 As tb1_VN3_142"
        sSQL += ",tb1.VN3_143 As tb1_VN3_143"
        sSQL += ",tb1.VN3_144 As tb1_VN3_144"
        sSQL += ",tb1.VN3_145 As tb1_VN3_145"
        sSQL += ",tb1.VN3_146 As tb1_VN3_146"
        sSQL += ",tb1.VN3_147 As tb1_VN3_147"
        sSQL += ",tb1.VN3_148 As tb1_VN3_148"
        sSQL += ",tb1.VN3_149 As tb1_VN3_149"
        sSQL += ",tb1.VN3_150 As tb1_VN3_150"
        sSQL += ",tb1.VN3_151 As tb1_VN3_151"
        sSQL += ",tb1.VN3_152 As tb1_VN3_152"
        sSQL += ",tb1.VN3_153 As tb1_VN3_153"
        sSQL += ",tb1.VN3_154 As tb1_VN3_154"
        sSQL += ",tb1.VN3_155 As tb1_VN3_155"
        sSQL += ",tb1.VN3_156 As tb1_VN3_156"
        sSQL += ",tb1.VN3_157 As tb1_VN3_157"
        sSQL += ",tb1.VN3_158 As tb1_VN3_158"
        sSQL += ",tb1.VN3_159 As tb1_VN3_159"
        sSQL += ",tb1.VN3_160 As tb1_VN3_160"
        sSQL += ",tb1.VN3_161 As tb1_VN3_161"
        sSQL += ",tb1.VN3_162 As tb1_VN3_162"
        sSQL += ",tb1.VN3_163 As tb1_VN3_163"
        sSQL += ",tb1.VN3_164 As tb1_VN3_164"
        sSQL += ",tb1.VN3_165 As tb1_VN3_165"
        sSQL += ",tb1.VN3_166 As tb1_VN3_166"
        sSQL += ",tb1.VN3_167 As tb1_VN3_167"
        sSQL += ",tb1.VN3_168 As tb1_VN3_168"
        sSQL += ",tb1.VN3_169 As tb1_VN3_169"
        sSQL += ",tb1.VN3_170 As tb1_VN3_170"
        sSQL += ",tb1.VN3_171 As tb1_VN3_171"
        sSQL += ",tb1.VN3_172 As tb1_VN3_172"
        sSQL += ",tb1.VN3_173 As tb1_VN3_173"
        sSQL += ",tb1.VN3_174 As tb1_VN3_174"
        sSQL += ",tb1.VN3_175 As tb1_VN3_175"
        sSQL += ",tb1.VN3_176 As tb1_VN3_176"
        sSQL += ",tb1.VN3_177 As tb1_VN3_177"
        sSQL += ",tb1.VN3_178 As tb1_VN3_178"
        sSQL += ",tb1.VN3_179 As tb1_VN3_179"
        sSQL += ",tb1.VN3_180 As tb1_VN3_180"
        sSQL += ",tb1.VN3_181 As tb1_VN3_181"
        sSQL += ",tb1.VN3_182 As tb1_VN3_182"
        sSQL += ",tb1.VN3_183 As tb1_VN3_183"
        sSQL += ",tb1.VN3_184 As tb1_VN3_184"
        sSQL += ",tb1.VN3_185 As tb1_VN3_185"
        sSQL += ",tb1.VN3_186 As tb1_VN3_186"
        sSQL += ",tb1.VN3_187 As tb1_VN3_187"
        sSQL += ",tb1.VN3_188 As tb1_VN3_188"
        sSQL += ",tb1.VN3_189 As tb1_VN3_189"
        sSQL += ",tb1.VN3_190 As tb1_VN3_190"
        sSQL += ",tb1.VN3_191 As tb1_VN3_191"
        sSQL += ",tb1.VN3_192 As tb1_VN3_192"
        sSQL += ",tb1.VN3_193 As tb1_VN3_193"
        sSQL += ",tb1.VN3_194 As tb1_VN3_194"
        sSQL += ",tb1.VN3_195 As tb1_VN3_195"
        sSQL += ",tb1.VN3_196 As tb1_VN3_196"
        sSQL += ",tb1.VN3_197 As tb1_VN3_197"
        sSQL += ",tb1.VN3_198 As tb1_VN3_198"
        sSQL += ",tb1.VN3_199 As tb1_VN3_199"
        sSQL += ",tb1.VN3_200 As tb1_VN3_200"
        sSQL += ",tb1.VN3_201 As tb1_VN3_201"
        sSQL += ",tb1.VN3_202 As tb1_VN3_202"
        sSQL += ",tb1.VN3_203 As tb1_VN3_203"
        sSQL += ",tb1.VN3_204 As tb1_VN3_204"
        sSQL += ",tb1.VN3_205 As tb1_VN3_205"
        sSQL += ",tb1.VN3_206 As tb1_VN3_206"
        sSQL += ",tb1.VN3_207 As tb1_VN3_207"
        sSQL += ",tb1.VN3_208 As tb1_VN3_208"
        sSQL += ",tb1.VN3_209 As tb1_VN3_209"
        sSQL += ",tb1.VN3_210 As tb1_VN3_210"
        sSQL += ",tb1.VN3_211 As tb1_VN3_211"
        sSQL += ",tb1.VN3_212 As tb1_VN3_212"
        sSQL += ",tb1.VN3_213 As tb1_VN3_213"
        sSQL += ",tb1.VN3_214 As tb1_VN3_214"
        sSQL += ",tb1.VN3_215 As tb1_VN3_215"
        sSQL += ",tb1.VN3_216 As tb1_VN3_216"
        sSQL += ",tb1.VN3_217 As tb1_VN3_217"
        sSQL += ",tb1.VN3_218 As tb1_VN3_218"
        sSQL += ",tb1.VN3_219 As tb1_VN3_219"
        sSQL += ",tb1.VN3_221 As tb1_VN3_221"
        sSQL += ",tb1.VN3_222 As tb1_VN3_222"
        sSQL += ",tb1.VN3_223 As tb1_VN3_223"
        sSQL += ",tb1.VN3_224 As tb1_VN3_224"
        sSQL += ",tb1.VN3_225 As tb1_VN3_225"
        sSQL += ",tb1.VN3_226 As tb1_VN3_226"
        sSQL += ",tb1.VN3_227 As tb1_VN3_227"
        sSQL += ",tb1.VN3_228 As tb1_VN3_228"
        sSQL += ",tb1.VN3_229 As tb1_VN3_229"
        sSQL += " from V03_01 As tb1 "
        ' The month string has its single quotes doubled so that it stays inside the SQL literal.
        ' The three integers are concatenated directly. DIV is fixed at 3 here, which matches the
        ' constant 3 written into every line.
        sSQL += "  where tb1.TUKI='" & Replace(g年月, "'", "''") & "' AND tb1.TCD=" & g都道府県番号 & " AND tb1.HCD=" & g保険者番号 & " AND tb1.DIV=3 AND tb1.区分=" & g保険者区分
        ' The file lines come out in the order given by NENDO.
        sSQL += " ORDER BY NENDO ASC "

        rc = False

        ' This check must run before the StreamWriter is constructed, because opening for append
        ' creates a missing file. Finally uses the result to tell a file created by this call from
        ' one that already existed.
        Dim TgtFileExists As Boolean = System.IO.File.Exists(pPATH)
        ' Code page 932 is Shift_JIS, so Japanese literals such as 計 and 訪問看護 are written in that
        ' encoding.
        Dim csvEnc As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
        ' True opens in append mode. This open happens before the Try block, so a failure here
        ' reaches the caller without the method-name prefix and without the Finally cleanup.
        Dim objCSV As New System.IO.StreamWriter(pPATH, True, csvEnc)
        ' csvOpened tells Finally whether the writer still has to be closed, which is the case
        ' when an exception interrupts the loop.
        csvOpened = True

        Try
            ' OUTCNT is reset on each call so that the delete check and the TANCNT update in
            ' Finally see only the lines written by this call.
            OUTCNT = 0
            adoR = db.ExecuteSql2(sSQL)
            ' When no row matches, the loop is skipped and OUTCNT stays 0; Finally then decides
            ' whether to delete the file.
            If adoR.HasRows Then
                Dim dDate As Date
                Dim Atmp As String
                Do While adoR.Read
                    dDate = adoR.Item("tb1_NENDO")
                    Atmp = adoR.Item("tb1_DIV")
                    ' n is the category shown in the record-type cell, and a category of 0 is
                    ' shown as 1. For example, 区分 2 gives "V23" and 区分 0 gives "V13".
                    Dim n As String = If(adoR.Item("tb1_区分") = 0, 1, adoR.Item("tb1_区分")) '2020/5/25

                    csvImage = ""
                    ' The year cell is the two characters starting at index 5 of GetWareki's text,
                    ' and the month cell is four characters from index 5 of GetWarekiYM's. If the
                    ' returned text is shorter than 7 or 9 characters respectively, Substring
                    ' throws and the exception ends up in Catch.
                    csvImage += """" & GetWareki(adoR.Item("tb1_NENDO")).Substring(5, 2) & """"
                    csvImage += ",""" & GetWarekiYM(adoR.Item("tb1_TUKI")).Substring(5, 4) & """"
                    ' TCD is padded to two digits and HCD to three, so 7 and 12 become 07 and 012.
                    ' Integer.Parse throws on a non-numeric value.
                    csvImage += "," & Integer.Parse(adoR.Item("tb1_TCD")).ToString("00")
                    csvImage += "," & Integer.Parse(adoR.Item("tb1_HCD")).ToString("000")
                    ' The record type is V, then the category, then the division digit 3.
                    csvImage += ",""V" & n & "3"""

                    ' The division cell is the literal 3 and is not read from the row; the WHERE
                    ' clause already limits rows to DIV 3.
                    csvImage += "," & 3

                    csvImage += ",""" & "計" & """"

                    ' From here the cells follow positions 101 to 229 in order. In each run of
                    ' ten, the position ending in 0 is a text cell. Positions that have no
                    ' selected column are written as literals, so every later cell keeps its place
                    ' in the line.
                    csvImage += "," & adoR.Item("tb1_VN3_101")
                    csvImage += "," & adoR.Item("tb1_VN3_102")
                    ' Position 103 is not selected and is always 0.
                    csvImage += "," & 0
                    csvImage += "," & adoR.Item("tb1_VN3_104")
                    csvImage += "," & adoR.Item("tb1_VN3_105")
                    csvImage += "," & adoR.Item("tb1_VN3_106")
                    csvImage += "," & adoR.Item("tb1_VN3_107")
                    csvImage += "," & adoR.Item("tb1_VN3_108")
                    csvImage += "," & adoR.Item("tb1_VN3_109")
                    ' Position 110 is the fixed label 訪問看護.
                    csvImage += ",""訪問看護"""
                    csvImage += "," & adoR.Item("tb1_VN3_111")
                    ' Positions 112, 113 and 114 are always 0, and position 117 below is also
                    ' fixed at 0.
                    csvImage += "," & 0
                    csvImage += "," & 0
                    csvImage += "," & 0
                    csvImage += "," & adoR.Item("tb1_VN3_115")
                    csvImage += "," & adoR.Item("tb1_VN3_116")
                    csvImage += "," & 0
                    csvImage += "," & adoR.Item("tb1_VN3_118")
                    csvImage += "," & adoR.Item("tb1_VN3_119")
                    ' Position 120 is the fixed label 小計.
                    csvImage += ",""" & "小計" & """"
                    csvImage += "," & adoR.Item("tb1_VN3_121")
                    csvImage += "," & adoR.Item("tb1_VN3_122")
                    csvImage += "," & adoR.Item("tb1_VN3_123")
                    csvImage += "," & adoR.Item("tb1_VN3_124")
                    csvImage += "," & adoR.Item("tb1_VN3_125")
                    csvImage += "," & adoR.Item("tb1_VN3_126")
                    csvImage += "," & adoR.Item("tb1_VN3_127")
                    csvImage += "," & adoR.Item("tb1_VN3_128")
                    csvImage += "," & adoR.Item("tb1_VN3_129")
                    ' From 130 through 210, every tenth position is a text value read from the row
                    ' and enclosed in double quotes, unlike the numeric cells around it.
                    csvImage += ",""" & adoR.Item("tb1_VN3_130") & """"
                    csvImage += "," & adoR.Item("tb1_VN3_131")
                    csvImage += "," & adoR.Item("tb1_VN3_132")
                    csvImage += "," & adoR.Item("tb1_VN3_133")
                    csvImage += "," & adoR.Item("tb1_VN3_134")
                    csvImage += "," & adoR.Item("tb1_VN3_135")
                    csvImage += "," & adoR.Item("tb1_VN3_136")
                    csvImage += "," & adoR.Item("tb1_VN3_137")
                    csvImage += "," & adoR.Item("tb1_VN3_138")
                    csvImage += "," & adoR.Item("tb1_VN3_139")
                    csvImage += ",""" & adoR.Item("tb1_VN3_140") & """"
                    csvImage += "," & adoR.Item("tb1_VN3_141")
                    csvImage += "," & adoR.Item("tb1_VN3_142")
                    csvImage += "," & adoR.Item("tb1_VN3_143")
                    csvImage += "," & adoR.Item("tb1_VN3_144")
                    csvImage += "," & adoR.Item("tb1_VN3_145")
                    csvImage += "," & adoR.Item("tb1_VN3_146")
                    csvImage += "," & adoR.Item("tb1_VN3_147")
                    csvImage += "," & adoR.Item("tb1_VN3_148")
                    csvImage += "," & adoR.Item("tb1_VN3_149")
                    csvImage += ",""" & adoR.Item("tb1_VN3_150") & """"
                    csvImage += "," & adoR.Item("tb1_VN3_151")
                    csvImage += "," & adoR.Item("tb1_VN3_152")
                    csvImage += "," & adoR.Item("tb1_VN3_153")
                    csvImage += "," & adoR.Item("tb1_VN3_154")
                    csvImage += "," & adoR.Item("tb1_VN3_155")
                    csvImage += "," & adoR.Item("tb1_VN3_156")
                    csvImage += "," & adoR.Item("tb1_VN3_157")
                    csvImage += "," & adoR.Item("tb1_VN3_158")
                    csvImage += "," & adoR.Item("tb1_VN3_159")
                    csvImage += ",""" & adoR.Item("tb1_VN3_160") & """"
                    csvImage += "," & adoR.Item("tb1_VN3_161")
                    csvImage += "," & adoR.Item("tb1_VN3_162")
                    csvImage += "," & adoR.Item("tb1_VN3_163")
                    csvImage += "," & adoR.Item("tb1_VN3_164")
                    csvImage += "," & adoR.Item("tb1_VN3_165")
                    csvImage += "," & adoR.Item("tb1_VN3_166")
                    csvImage += "," & adoR.Item("tb1_VN3_167")
                    csvImage += "," & adoR.Item("tb1_VN3_168")
                    csvImage += "," & adoR.Item("tb1_VN3_169")
                    csvImage += ",""" & adoR.Item("tb1_VN3_170") & """"
                    csvImage += "," & adoR.Item("tb1_VN3_171")
                    csvImage += "," & adoR.Item("tb1_VN3_172")
                    csvImage += "," & adoR.Item("tb1_VN3_173")
                    csvImage += "," & adoR.Item("tb1_VN3_174")
                    csvImage += "," & adoR.Item("tb1_VN3_175")
                    csvImage += "," & adoR.Item("tb1_VN3_176")
                    csvImage += "," & adoR.Item("tb1_VN3_177")
                    csvImage += "," & adoR.Item("tb1_VN3_178")
                    csvImage += "," & adoR.Item("tb1_VN3_179")
                    csvImage += ",""" & adoR.Item("tb1_VN3_180") & """"
                    csvImage += "," & adoR.Item("tb1_VN3_181")
                    csvImage += "," & adoR.Item("tb1_VN3_182")
                    csvImage += "," & adoR.Item("tb1_VN3_183")
                    csvImage += "," & adoR.Item("tb1_VN3_184")
                    csvImage += "," & adoR.Item("tb1_VN3_185")
                    csvImage += "," & adoR.Item("tb1_VN3_186")
                    csvImage += "," & adoR.Item("tb1_VN3_187")
                    csvImage += "," & adoR.Item("tb1_VN3_188")
                    csvImage += "," & adoR.Item("tb1_VN3_189")
                    csvImage += ",""" & adoR.Item("tb1_VN3_190") & """"
                    csvImage += "," & adoR.Item("tb1_VN3_191")
                    csvImage += "," & adoR.Item("tb1_VN3_192")
                    csvImage += "," & adoR.Item("tb1_VN3_193")
                    csvImage += "," & adoR.Item("tb1_VN3_194")
                    csvImage += "," & adoR.Item("tb1_VN3_195")
                    csvImage += "," & adoR.Item("tb1_VN3_196")
                    csvImage += "," & adoR.Item("tb1_VN3_197")
                    csvImage += "," & adoR.Item("tb1_VN3_198")
                    csvImage += "," & adoR.Item("tb1_VN3_199")
                    csvImage += ",""" & adoR.Item("tb1_VN3_200") & """"
                    csvImage += "," & adoR.Item("tb1_VN3_201")
                    csvImage += "," & adoR.Item("tb1_VN3_202")
                    csvImage += "," & adoR.Item("tb1_VN3_203")
                    csvImage += "," & adoR.Item("tb1_VN3_204")
                    csvImage += "," & adoR.Item("tb1_VN3_205")
                    csvImage += "," & adoR.Item("tb1_VN3_206")
                    csvImage += "," & adoR.Item("tb1_VN3_207")
                    csvImage += "," & adoR.Item("tb1_VN3_208")
                    csvImage += "," & adoR.Item("tb1_VN3_209")
                    csvImage += ",""" & adoR.Item("tb1_VN3_210") & """"
                    csvImage += "," & adoR.Item("tb1_VN3_211")
                    csvImage += "," & adoR.Item("tb1_VN3_212")
                    csvImage += "," & adoR.Item("tb1_VN3_213")
                    csvImage += "," & adoR.Item("tb1_VN3_214")
                    csvImage += "," & adoR.Item("tb1_VN3_215")
                    csvImage += "," & adoR.Item("tb1_VN3_216")
                    csvImage += "," & adoR.Item("tb1_VN3_217")
                    csvImage += "," & adoR.Item("tb1_VN3_218")
                    csvImage += "," & adoR.Item("tb1_VN3_219")
                    ' Position 220 is the fixed label 合計. Positions 221 to 229 follow and close
                    ' the line, so the line ends with position 229's value.
                    csvImage += ",""" & "合計" & """"
                    csvImage += "," & adoR.Item("tb1_VN3_221")
                    csvImage += "," & adoR.Item("tb1_VN3_222")
                    csvImage += "," & adoR.Item("tb1_VN3_223")
                    csvImage += "," & adoR.Item("tb1_VN3_224")
                    csvImage += "," & adoR.Item("tb1_VN3_225")
                    csvImage += "," & adoR.Item("tb1_VN3_226")
                    csvImage += "," & adoR.Item("tb1_VN3_227")
                    csvImage += "," & adoR.Item("tb1_VN3_228")
                    csvImage += "," & adoR.Item("tb1_VN3_229")
                    ' Each finished line passes through CNM_CUT before it is written, and
                    ' WriteLine adds the line terminator.
                    objCSV.WriteLine(CNM_CUT(csvImage))
                    ' OUTCNT counts the lines actually written. It decides both the delete check
                    ' and how much is added to TANCNT.
                    OUTCNT += 1
                Loop
            End If
            ' On the success path the writer is closed inside Try, which flushes the file.
            ' Clearing the flag afterwards stops Finally from closing it a second time.
            objCSV.Close()
            csvOpened = False
        Catch ex As Exception
            ' The exception is rethrown with the method name as a prefix and the original as its
            ' inner exception, so the caller can see which export failed. Finally still runs
            ' before the exception leaves the method.
            Throw New Exception("V下3CSV03 " & ex.Message, ex)
        Finally
            ' On the exception path the writer is still open. It is closed here so the file handle
            ' is released before the file may be deleted below.
            If csvOpened = True Then objCSV.Close()
            ' Only a file that this call created and left empty is deleted; a file that existed
            ' beforehand is kept even when no row matched. In every other case OUTCNT is added to
            ' TANCNT, including lines written before an exception.
            If OUTCNT = 0 And TgtFileExists = False And System.IO.File.Exists(pPATH) = True Then
                System.IO.File.Delete(pPATH)
            Else
                TANCNT += OUTCNT
            End If
            ' The reader is disposed last. adoR is still Nothing if ExecuteSql2 threw, which the
            ' check allows for.
            If adoR IsNot Nothing Then adoR.Dispose()
        End Try

        ' This line is reached only when no exception was raised, so the result is always True.
        rc = True
        Return rc
    End Function

End Class
End Namespace
