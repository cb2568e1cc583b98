Option Strict Off
Imports System.Math
Imports System.Data.SqlClient

Namespace KLTAN13
Partial Public Class FPDCLASSg
    ''' <summary>
    ''' Appends one Shift-JIS CSV line to pPATH for each row of V02_01 that matches month g年月, the
    ''' prefecture, the insurer, DIV 3 and category g保険者区分. The row count goes to OUTCNT and is
    ''' added to TANCNT.
    ''' </summary>
    Function V下2CSV03(pPATH As String, g年度 As String, g年月 As String, g都道府県番号 As Integer, g保険者番号 As Integer, g保険者区分 As Integer) As Boolean
        Dim SQLcmd As String
        Dim DR As System.Data.Odbc.OdbcDataReader = Nothing
        Dim BUF As String = ""
        Dim wHEIZON As Boolean
        Dim wDIR As Boolean = False

        '*** V下SQL生成 ***
        SQLcmd = "select "
        ' The tb1_ aliases are the names the reader looks up below. Renaming one here means
        ' renaming the matching DR(...) lookup as well.
        SQLcmd &= " tb1.NENDO As tb1_NENDO"     '' NENDO 年度
        SQLcmd &= ",tb1.TUKI As tb1_TUKI"       '' TUKI 作成月
        SQLcmd &= ",tb1.TCD As tb1_TCD"         '' TCD 都道府県
        SQLcmd &= ",tb1.HCD As tb1_HCD"         '' HCD 保険者番号
        SQLcmd &= ",tb1.DIV As tb1_DIV"         '' DIV データ区分
        SQLcmd &= ",tb1.区分 As tb1_区分"       '''0:国保 1:後期 2:介護
        SQLcmd &= ",tb1.VN2_101 As tb1_VN2_101" '' VN2_101 @保険者名
        SQLcmd &= ",tb1.VN2_102 As tb1_VN2_102" '' VN2_102 保険_回数
        SQLcmd &= ",tb1.VN2_104 As tb1_VN2_104" '' VN2_104 保険_給付日数
        SQLcmd &= ",tb1.VN2_105 As tb1_VN2_105" '' VN2_105 保険_給付額
        SQLcmd &= ",tb1.VN2_106 As tb1_VN2_106" '' VN2_106 保険_自己負担額
        SQLcmd &= ",tb1.VN2_107 As tb1_VN2_107" '' VN2_107 保険_再掲__特別療養費対象_給付日数
        SQLcmd &= ",tb1.VN2_108 As tb1_VN2_108" '' VN2_108 保険_再掲__特別療養費対象_給付額
        SQLcmd &= ",tb1.VN2_109 As tb1_VN2_109" '' VN2_109 保険_再掲__特別療養費対象_自己負担額
        SQLcmd &= ",tb1.VN2_111 As tb1_VN2_111" '' VN2_111 保険_再掲_介護_回数
        SQLcmd &= ",tb1.VN2_115 As tb1_VN2_115" '' VN2_115 保険_再掲_介護_給付日数
        SQLcmd &= ",tb1.VN2_116 As tb1_VN2_116" '' VN2_116 保険_再掲_介護_給付額
        SQLcmd &= ",tb1.VN2_118 As tb1_VN2_118" '' VN2_118 保険_再掲_介護_自己負担額
        SQLcmd &= ",tb1.VN2_119 As tb1_VN2_119" '' VN2_119 国保_A1_回数
        SQLcmd &= ",tb1.VN2_121 As tb1_VN2_121" '' VN2_121 国保_A1_給付日数
        SQLcmd &= ",tb1.VN2_122 As tb1_VN2_122" '' VN2_122 国保_A1_給付額
        SQLcmd &= ",tb1.VN2_123 As tb1_VN2_123" '' VN2_123 国保_A1_自己負担額
        SQLcmd &= ",tb1.VN2_124 As tb1_VN2_124" '' VN2_124 国保_B1_回数
        SQLcmd &= ",tb1.VN2_125 As tb1_VN2_125" '' VN2_125 国保_B1_給付日数
        SQLcmd &= ",tb1.VN2_126 As tb1_VN2_126" '' VN2_126 国保_B1_給付額
        SQLcmd &= ",tb1.VN2_127 As tb1_VN2_127" '' VN2_127 国保_B1_自己負担額
        SQLcmd &= ",tb1.VN2_128 As tb1_VN2_128" '' VN2_128 国保_B1__再掲_特別療養費対象_給付日数
        SQLcmd &= ",tb1.VN2_129 As tb1_VN2_129" '' VN2_129 国保_B1__再掲_特別療養費対象_給付額
        SQLcmd &= ",tb1.VN2_130 As tb1_VN2_130" '' VN2_130 国保_B1_再掲_特別療養費対象_自己負担額
        SQLcmd &= ",tb1.VN2_131 As tb1_VN2_131" '' VN2_131 国保_B2_回数
        SQLcmd &= ",tb1.VN2_132 As tb1_VN2_132" '' VN2_132 国保_B2_給付日数
        SQLcmd &= ",tb1.VN2_133 As tb1_VN2_133" '' VN2_133 国保_B2_給付額
        SQLcmd &= ",tb1.VN2_134 As tb1_VN2_134" '' VN2_134 国保_B2_自己負担額
        SQLcmd &= ",tb1.VN2_135 As tb1_VN2_135" '' VN2_135 国保_B2__再掲_特別療養費対象_給付日数
        SQLcmd &= ",tb1.VN2_136 As tb1_VN2_136" '' VN2_136 国保_B2_再掲_特別療養費対象_給付額
        SQLcmd &= ",tb1.VN2_137 As tb1_VN2_137" '' VN2_137 国保_B2_再掲_特別療養費対象_自己負担額
        SQLcmd &= ",tb1.VN2_138 As tb1_VN2_138" '' VN2_138 国保_C_回数
        SQLcmd &= ",tb1.VN2_139 As tb1_VN2_139" '' VN2_139 国保_C_給付日数
        SQLcmd &= ",tb1.VN2_140 As tb1_VN2_140" '' VN2_140 国保_C_給付額
        SQLcmd &= ",tb1.VN2_141 As tb1_VN2_141" '' VN2_141 国保_C_自己負担額
        SQLcmd &= ",tb1.VN2_142 As tb1_VN2_142" '' VN2_142 国保_D1_回数
        SQLcmd &= ",tb1.VN2_143 As tb1_VN2_143" '' VN2_143 国保_D1_給付日数
        SQLcmd &= ",tb1.VN2_144 As tb1_VN2_144" '' VN2_144 国保_D1_給付額
        SQLcmd &= ",tb1.VN2_145 As tb1_VN2_145" '' VN2_145 国保_D1_自己負担額
        SQLcmd &= ",tb1.VN2_146 As tb1_VN2_146" '' VN2_146 国保_D2_回数
        SQLcmd &= ",tb1.VN2_147 As tb1_VN2_147" '' VN2_147 国保_D2_給付日数
        SQLcmd &= ",tb1.VN2_148 As tb1_VN2_148" '' VN2_148 国保_D2_給付額
        SQLcmd &= ",tb1.VN2_149 As tb1_VN2_149" '' VN2_149 国保_D2_自己負担額
        SQLcmd &= ",tb1.VN2_150 As tb1_VN2_150" '' VN2_150 国保_D2__再掲_特別療養費対象_給付日数
        SQLcmd &= ",tb1.VN2_151 As tb1_VN2_151" '' VN2_151 国保_D2_再掲_特別療養費対象_給付額
        SQLcmd &= ",tb1.VN2_152 As tb1_VN2_152" '' VN2_152 国保_D2_再掲_特別療養費対象_自己負担額
        SQLcmd &= ",tb1.VN2_153 As tb1_VN2_153" '' VN2_153 国保_合計_回数
        SQLcmd &= ",tb1.VN2_154 As tb1_VN2_154" '' VN2_154 国保_合計_給付日数
        SQLcmd &= ",tb1.VN2_155 As tb1_VN2_155" '' VN2_155 国保_合計_給付額
        SQLcmd &= ",tb1.VN2_156 As tb1_VN2_156" '' VN2_156 国保_合計_自己負担額
        SQLcmd &= ",tb1.VN2_157 As tb1_VN2_157" '' VN2_157 国保_再掲_特別療養費対象_合計_給付日数
        SQLcmd &= ",tb1.VN2_158 As tb1_VN2_158" '' VN2_158 国保_再掲_特別療養費対象_合計_給付額
        SQLcmd &= ",tb1.VN2_159 As tb1_VN2_159" '' VN2_159 国保_再掲_特別療養費対象_合計_自己負担額
        SQLcmd &= ",tb1.VN2_160 As tb1_VN2_160" '' VN2_160 国保_再掲_介護_総数_回数
        SQLcmd &= ",tb1.VN2_161 As tb1_VN2_161" '' VN2_161 国保_再掲_介護_総数_給付日数
        SQLcmd &= ",tb1.VN2_162 As tb1_VN2_162" '' VN2_162 国保_再掲_介護_総数_給付額
        SQLcmd &= ",tb1.VN2_163 As tb1_VN2_163" '' VN2_163 国保_小計_回数
        SQLcmd &= ",tb1.VN2_164 As tb1_VN2_164" '' VN2_164 国保_小計_給付日数
        SQLcmd &= ",tb1.VN2_165 As tb1_VN2_165" '' VN2_165 国保_小計_給付額
        SQLcmd &= ",tb1.VN2_166 As tb1_VN2_166" '' VN2_166 国保_小計_自己負担額
        SQLcmd &= ",tb1.VN2_167 As tb1_VN2_167" '' VN2_167 国保_再掲_特別療養費対象_小計_給付日数
        SQLcmd &= ",tb1.VN2_168 As tb1_VN2_168" '' VN2_168 国保_再掲_特別療養費対象_小計_給付額
        SQLcmd &= ",tb1.VN2_169 As tb1_VN2_169" '' VN2_169 国保_再掲_特別療養費対象_小計_自己負担額
        SQLcmd &= ",tb1.VN2_170 As tb1_VN2_170" '' VN2_170 国保_再掲_介護_小計_回数
        SQLcmd &= ",tb1.VN2_171 As tb1_VN2_171" '' VN2_171 国保_再掲_介護_小計_給付日数
        SQLcmd &= ",tb1.VN2_172 As tb1_VN2_172" '' VN2_172 国保_再掲_介護_小計_給付額
        SQLcmd &= ",tb1.VN2_173 As tb1_VN2_173" '' VN2_173 後期_A1_回数
        SQLcmd &= ",tb1.VN2_174 As tb1_VN2_174" '' VN2_174 後期_A1_給付日数
        SQLcmd &= ",tb1.VN2_175 As tb1_VN2_175" '' VN2_175 後期_A1_給付額
        SQLcmd &= ",tb1.VN2_176 As tb1_VN2_176" '' VN2_176 後期_A1_自己負担額
        SQLcmd &= ",tb1.VN2_177 As tb1_VN2_177" '' VN2_177 後期_B1_回数
        SQLcmd &= ",tb1.VN2_178 As tb1_VN2_178" '' VN2_178 後期_B1_給付日数
        SQLcmd &= ",tb1.VN2_179 As tb1_VN2_179" '' VN2_179 後期_B1_給付額
        SQLcmd &= ",tb1.VN2_180 As tb1_VN2_180" '' VN2_180 後期_B1_自己負担額
        SQLcmd &= ",tb1.VN2_181 As tb1_VN2_181" '' VN2_181 後期_B1__再掲_特別療養費対象_給付日数
        SQLcmd &= ",tb1.VN2_182 As tb1_VN2_182" '' VN2_182 後期_B1_再掲_特別療養費対象_給付額
        SQLcmd &= ",tb1.VN2_183 As tb1_VN2_183" '' VN2_183 後期_B1_再掲_特別療養費対象_自己負担額
        SQLcmd &= ",tb1.VN2_184 As tb1_VN2_184" '' VN2_184 後期_B2_回数
        SQLcmd &= ",tb1.VN2_185 As tb1_VN2_185" '' VN2_185 後期_B2_給付日数
        SQLcmd &= ",tb1.VN2_186 As tb1_VN2_186" '' VN2_186 後期_B2_給付額
        SQLcmd &= ",tb1.VN2_187 As tb1_VN2_187" '' VN2_187 後期_B2_自己負担額
        SQLcmd &= ",tb1.VN2_188 As tb1_VN2_188" '' VN2_188 後期_B2__再掲_特別療養費対象_給付日数
        SQLcmd &= ",tb1.VN2_189 As tb1_VN2_189" '' VN2_189 後期_B2_再掲_特別療養費対象_給付額
        SQLcmd &= ",tb1.VN2_190 As tb1_VN2_190" '' VN2_190 後期_B2_再掲_特別療養費対象_自己負担額
        SQLcmd &= ",tb1.VN2_191 As tb1_VN2_191" '' VN2_191 後期_C_回数
        SQLcmd &= ",tb1.VN2_192 As tb1_VN2_192" '' VN2_192 後期_C_給付日数
        SQLcmd &= ",tb1.VN2_193 As tb1_VN2_193" '' VN2_193 後期_C_給付額
        SQLcmd &= ",tb1.VN2_194 As tb1_VN2_194" '' VN2_194 後期_C_自己負担額
        SQLcmd &= ",tb1.VN2_195 As tb1_VN2_195" '' VN2_195 後期_D1_回数
        SQLcmd &= ",tb1.VN2_196 As tb1_VN2_196" '' VN2_196 後期_D1_給付日数
        SQLcmd &= ",tb1.VN2_197 As tb1_VN2_197" '' VN2_197 後期_D1_給付額
        SQLcmd &= ",tb1.VN2_198 As tb1_VN2_198" '' VN2_198 後期_D1_自己負担額
        SQLcmd &= ",tb1.VN2_199 As tb1_VN2_199" '' VN2_199 後期_D2_回数
        SQLcmd &= ",tb1.VN2_200 As tb1_VN2_200" '' VN2_200 後期_D2_給付日数
        SQLcmd &= ",tb1.VN2_201 As tb1_VN2_201" '' VN2_201 後期_D2_給付額
        SQLcmd &= ",tb1.VN2_202 As tb1_VN2_202" '' VN2_202 後期_D2_自己負担額
        SQLcmd &= ",tb1.VN2_203 As tb1_VN2_203" '' VN2_203 後期_D2__再掲_特別療養費対象_給付日数
        SQLcmd &= ",tb1.VN2_204 As tb1_VN2_204" '' VN2_204 後期_D2_再掲_特別療養費対象_給付額
        SQLcmd &= ",tb1.VN2_205 As tb1_VN2_205" '' VN2_205 後期_D2_再掲_特別療養費対象_自己負担額
        SQLcmd &= ",tb1.VN2_206 As tb1_VN2_206" '' VN2_206 後期_合計_回数
        SQLcmd &= ",tb1.VN2_207 As tb1_VN2_207" '' VN2_207 後期_合計_給付日数
        SQLcmd &= ",tb1.VN2_208 As tb1_VN2_208" '' VN2_208 後期_合計_給付額
        SQLcmd &= ",tb1.VN2_209 As tb1_VN2_209" '' VN2_209 後期_合計_自己負担額
        SQLcmd &= ",tb1.VN2_210 As tb1_VN2_210" '' VN2_210:後期_再掲_特別療養費対象_合計_給付日数
        SQLcmd &= ",tb1.VN2_211 As tb1_VN2_211" '' VN2_211A:後期_再掲_特別療養費対象_合計_給付額
        SQLcmd &= ",tb1.VN2_212 As tb1_VN2_212" '' VN2_212:後期_再掲_特別療養費対象_合計_自己負担額
        SQLcmd &= ",tb1.VN2_213 As tb1_VN2_213" '' VN2_213 後期_再掲_介護_総数_回数
        SQLcmd &= ",tb1.VN2_214 As tb1_VN2_214" '' VN2_214 後期_再掲_介護_総数_給付日数
        SQLcmd &= ",tb1.VN2_215 As tb1_VN2_215" '' VN2_215 後期_再掲_介護_総数_給付額
        SQLcmd &= ",tb1.VN2_216 As tb1_VN2_216" '' VN2_216 後期_小計_回数
        SQLcmd &= ",tb1.VN2_217 As tb1_VN2_217" '' VN2_217 後期_小計_給付日数
        SQLcmd &= ",tb1.VN2_218 As tb1_VN2_218" '' VN2_218 後期_小計_給付額
        SQLcmd &= ",tb1.VN2_219 As tb1_VN2_219" '' VN2_219 後期_小計_自己負担額
        SQLcmd &= ",tb1.VN2_221 As tb1_VN2_221" '' VN2_221 後期_再掲_特別療養費対象_小計_給付日数
        SQLcmd &= ",tb1.VN2_222 As tb1_VN2_222" '' VN2_222 後期_再掲_特別療養費対象_小計_給付額
        SQLcmd &= ",tb1.VN2_223 As tb1_VN2_223" '' VN2_223 後期_再掲_特別療養費対象_小計_自己負担額
        SQLcmd &= ",tb1.VN2_224 As tb1_VN2_224" '' VN2_224 後期_再掲_介護_小計_回数
        SQLcmd &= ",tb1.VN2_225 As tb1_VN2_225" '' VN2_225 後期_再掲_介護_小計_給付日数
        SQLcmd &= ",tb1.VN2_226 As tb1_VN2_226" '' VN2_226 後期_再掲_介護_小計_給付額
        SQLcmd &= ",tb1.VN2_227 As tb1_VN2_227" '' VN2_227 介護_小計_給付日数
        SQLcmd &= ",tb1.VN2_228 As tb1_VN2_228" '' VN2_228 介護_小計_給付額
        SQLcmd &= ",tb1.VN2_229 As tb1_VN2_229" '' VN2_229 介護_合計_給付額

        ' VN2_103, 110, 112 to 114, 117, 120 and 220 are not selected. The line built below fills
        ' their positions with constants, so each later field keeps its place.
        SQLcmd &= " from V02_01 As tb1 "
        ' The month is compared as text, and doubling single quotes keeps any quote in g年月 inside
        ' the literal. The three filters below take Integer parameters, so only digits and a
        ' possible minus sign are concatenated.
        SQLcmd &= "  where tb1.TUKI='" & Replace(g年月, "'", "''") & "'"
        SQLcmd &= " AND tb1.TCD=" & g都道府県番号
        SQLcmd &= " AND tb1.HCD=" & g保険者番号
        SQLcmd &= " AND tb1.DIV=3 AND tb1.区分=" & g保険者区分 '''0:国保 1:後期 2:介護
        ' Rows are appended in ascending NENDO order.
        SQLcmd &= " ORDER BY NENDO ASC "

        V下2CSV03 = False

        '*** 保存ファイル準備 ***
        wHEIZON = IO.File.Exists(pPATH)
        ' The existence check just above must stay before this line: opening with append set to
        ' True creates a missing file, so a later check would always find it. Code page 932 is
        ' Shift-JIS, and existing content is kept with new rows added at the end. This line sits
        ' outside the Try, so a failure to open the file escapes without the name prefix and
        ' without the cleanup in Finally.
        Dim objStreamWriter01 As New System.IO.StreamWriter(pPATH, True, System.Text.Encoding.GetEncoding(932))
        wDIR = True

        '*** データ取得＆CSV出力 ***
        Try
            ' Reset inside the Try and before the query, so Finally sees only this call's count.
            ' If the query itself fails, the count stays 0 and a newly created file is removed.
            OUTCNT = 0

            DR = db.ExecuteSql2(SQLcmd) ''DB領域
            ' With no rows nothing is written and OUTCNT stays 0, which lets Finally remove a file
            ' this call created.
            If DR.HasRows = True Then
                While DR.Read = True
                    ' With Option Strict Off, NENDO is converted to Date here. A value that cannot
                    ' convert throws before any part of the line is built.
                    Dim BUF_区分 As Date = DR("tb1_NENDO")
                    Dim BUF_DIV As String = DR("tb1_DIV")
                    ' 区分 0 is written as 1, so 国保 and 後期 rows share one code. 区分 0 or 1 gives
                    ' "V12", and 2 gives "V22".
                    Dim BUF_内容 As String = If(DR("tb1_区分") = 0, 1, DR("tb1_区分")) ''0:国保 1:後期 2:介護

                    BUF = ""
                    ' Takes the 2 characters starting at index 5 of the GetWareki result.
                    ' Substring throws if that string is shorter than 7 characters.
                    BUF &= """" & GetWareki(DR("tb1_NENDO")).Substring(5, 2) & """"
                    ' Takes 4 characters starting at index 5, so the GetWarekiYM result must be at
                    ' least 9 characters long or Substring throws.
                    BUF &= ",""" & GetWarekiYM(DR("tb1_TUKI")).Substring(5, 4) & """"
                    ' Zero-pads to two digits, so 1 becomes "01", while wider values are written
                    ' in full. Integer.Parse throws on a non-numeric code.
                    BUF &= "," & Integer.Parse(DR("tb1_TCD")).ToString("00") '' 都道府県
                    ' Zero-pads to three digits, so 7 becomes "007" and 1234 stays "1234".
                    BUF &= "," & Integer.Parse(DR("tb1_HCD")).ToString("000") '' 保険者番号
                    BUF &= ",""" & "V" & BUF_内容 & "2" & """"
                    ' The constant 3 matches the DIV=3 filter of the query, so it equals tb1_DIV
                    ' for every row read.
                    BUF &= "," & 3
                    BUF &= ",""" & "計" & """"
                    BUF &= "," & DR("tb1_VN2_101") '' VN2_0101 保険者名
                    BUF &= "," & DR("tb1_VN2_102") '' VN2_0102 保険_回数
                    ' Placeholder for column 0103, not read from the view. Every field in this
                    ' line is positional, so adding or removing one shifts all that follow.
                    BUF &= "," & 0 '' VN2_0103 保険_給付割合数
                    BUF &= "," & DR("tb1_VN2_104") '' VN2_0104 保険_給付日数
                    BUF &= "," & DR("tb1_VN2_105") '' VN2_0105 保険_給付額
                    BUF &= "," & DR("tb1_VN2_106") '' VN2_0106 保険_自己負担額
                    BUF &= "," & DR("tb1_VN2_107") '' VN2_0107 保険_再掲_一般_給付日数
                    BUF &= "," & DR("tb1_VN2_108") '' VN2_0108 保険_再掲_一般_給付額
                    BUF &= "," & DR("tb1_VN2_109") '' VN2_0109 保険_再掲_一般_自己負担額
                    ' Fixed text in the 0110 slot; no view value is read for it.
                    BUF &= ",""" & "訪問看護" & """" '' 保険_再掲_介護_種類 0101:訪問介護, 0301:訪問看護　0501:訪問リハビリテーション　1101:介護予防訪問介護　1301:介護予防訪問看護　1401:介護予防訪問リハビリテーション 1701:訪問入浴介護　1721:介護予防訪問入浴介護 2601:訪問看護(介護予防訪問看護を含む)
                    BUF &= "," & DR("tb1_VN2_111") '' VN2_0111 保険_再掲_介護_回数
                    ' These three zeros stand for 0112 to 0114, which the query does not select.
                    BUF &= "," & 0 '' VN2_0112_1 保険_再掲_介護_給付割合数
                    BUF &= "," & 0 '' VN2_0112_2 保険_再掲_介護_給付割合数
                    BUF &= "," & 0 '' VN2_0112_3 保険_再掲_介護_給付割合数
                    BUF &= "," & DR("tb1_VN2_115") '' VN2_0115 保険_再掲_介護_給付日数
                    BUF &= "," & DR("tb1_VN2_116") '' VN2_0116 保険_再掲_介護_給付額
                    BUF &= "," & 0 '' VN2_0117 保険_再掲_介護_給付金額
                    BUF &= "," & DR("tb1_VN2_118") '' VN2_0118 保険_再掲_介護_自己負担額
                    BUF &= "," & DR("tb1_VN2_119") '' VN2_0119 国保_A1_回数
                    ' Fixed text in the 0120 slot, between the 国保_A1 count and the 国保_A1 days.
                    BUF &= ",""" & "小計" & """"
                    BUF &= "," & DR("tb1_VN2_121") '' VN2_0121 国保_A1_給付日数
                    BUF &= "," & DR("tb1_VN2_122") '' VN2_0122 国保_A1_給付額
                    BUF &= "," & DR("tb1_VN2_123") '' VN2_0123 国保_A1_自己負担額
                    BUF &= "," & DR("tb1_VN2_124") '' VN2_0124 国保_B1_回数
                    BUF &= "," & DR("tb1_VN2_125") '' VN2_0125 国保_B1_給付日数
                    BUF &= "," & DR("tb1_VN2_126") '' VN2_0126 国保_B1_給付額
                    BUF &= "," & DR("tb1_VN2_127") '' VN2_0127 国保_B1_自己負担額
                    BUF &= "," & DR("tb1_VN2_128") '' VN2_0128 国保_B1_再掲_特療_給付日数
                    BUF &= "," & DR("tb1_VN2_129") '' VN2_0129 国保_B1_再掲_特療_給付額
                    BUF &= ",""" & DR("tb1_VN2_130") & """" '' VN2_0130 国保_B1_再掲_特療_自己負担額
                    BUF &= "," & DR("tb1_VN2_131") '' VN2_0131 国保_B2_回数
                    BUF &= "," & DR("tb1_VN2_132") '' VN2_0132 国保_B2_給付日数
                    BUF &= "," & DR("tb1_VN2_133") '' VN2_0133 国保_B2_給付額
                    BUF &= "," & DR("tb1_VN2_134") '' VN2_0134 国保_B2_自己負担額
                    BUF &= "," & DR("tb1_VN2_135") '' VN2_0135 国保_B2_再掲_特別_給付日数
                    BUF &= "," & DR("tb1_VN2_136") '' VN2_0136 国保_B2_再掲_特別_給付額
                    BUF &= "," & DR("tb1_VN2_137") '' VN2_0137 国保_B2_再掲_特別_自己負担額
                    BUF &= "," & DR("tb1_VN2_138") '' VN2_0138 国保_C_回数
                    BUF &= "," & DR("tb1_VN2_139") '' VN2_0139 国保_C_給付日数
                    BUF &= ",""" & DR("tb1_VN2_140") & """" '' VN2_0140 国保_C_給付額
                    BUF &= "," & DR("tb1_VN2_141") '' VN2_0141 国保_C_自己負担額
                    BUF &= "," & DR("tb1_VN2_142") '' VN2_0142 国保_D1_回数
                    BUF &= "," & DR("tb1_VN2_143") '' VN2_0143 国保_D1_給付日数
                    BUF &= "," & DR("tb1_VN2_144") '' VN2_0144 国保_D1_給付額
                    BUF &= "," & DR("tb1_VN2_145") '' VN2_0145 国保_D1_自己負担額
                    BUF &= "," & DR("tb1_VN2_146") '' VN2_0146 国保_D2_回数
                    BUF &= "," & DR("tb1_VN2_147") '' VN2_0147 国保_D2_給付日数
                    BUF &= "," & DR("tb1_VN2_148") '' VN2_0148 国保_D2_給付額
                    BUF &= "," & DR("tb1_VN2_149") '' VN2_0149 国保_D2_自己負担額
                    BUF &= ",""" & DR("tb1_VN2_150") & """" '' VN2_0150 国保_D2_再掲_特別_給付日数
                    BUF &= "," & DR("tb1_VN2_151") '' VN2_0151 国保_D2_再掲_特別_給付額
                    BUF &= "," & DR("tb1_VN2_152") '' VN2_0152 国保_D2_再掲_特別_自己負担額
                    BUF &= "," & DR("tb1_VN2_153") '' VN2_0153 国保_合計_回数
                    BUF &= "," & DR("tb1_VN2_154") '' VN2_0154 国保_合計_給付日数
                    BUF &= "," & DR("tb1_VN2_155") '' VN2_0155 国保_合計_給付額
                    BUF &= "," & DR("tb1_VN2_156") '' VN2_0156 国保_合計_自己負担額
                    BUF &= "," & DR("tb1_VN2_157") '' VN2_0157 国保_再掲_特別療養費対象_合計_給付日数
                    BUF &= "," & DR("tb1_VN2_158") '' VN2_0158 国保_再掲_特別療養費対象_合計_給付額
                    BUF &= "," & DR("tb1_VN2_159") '' VN2_0159 国保_再掲_特別療養費対象_合計_自己負担額
                    BUF &= ",""" & DR("tb1_VN2_160") & """" '' VN2_0160 国保_再掲_介護_総数_回数
                    BUF &= "," & DR("tb1_VN2_161") '' VN2_0161 国保_再掲_介護_総数_給付日数
                    BUF &= "," & DR("tb1_VN2_162") '' VN2_0162 国保_再掲_介護_総数_給付額
                    BUF &= "," & DR("tb1_VN2_163") '' VN2_0163 国保_小計_回数
                    BUF &= "," & DR("tb1_VN2_164") '' VN2_0164 国保_小計_給付日数
                    BUF &= "," & DR("tb1_VN2_165") '' VN2_0165 国保_小計_給付額
                    BUF &= "," & DR("tb1_VN2_166") '' VN2_0166 国保_小計_自己負担額
                    BUF &= "," & DR("tb1_VN2_167") '' VN2_0167 国保_再掲_特療_小計_給付日数
                    BUF &= "," & DR("tb1_VN2_168") '' VN2_0168 国保_再掲_特療_小計_給付額
                    BUF &= "," & DR("tb1_VN2_169") '' VN2_0169 国保_再掲_特療_小計_自己負担額
                    BUF &= ",""" & DR("tb1_VN2_170") & """" '' VN2_0170 国保_再掲_介護_小計_回数
                    BUF &= "," & DR("tb1_VN2_171") '' VN2_0171 国保_再掲_介護_小計_給付日数
                    BUF &= "," & DR("tb1_VN2_172") '' VN2_0172 国保_再掲_介護_小計_給付額
                    BUF &= "," & DR("tb1_VN2_173") '' VN2_0173 後期_A1_回数
                    BUF &= "," & DR("tb1_VN2_174") '' VN2_0174 後期_A1_給付日数
                    BUF &= "," & DR("tb1_VN2_175") '' VN2_0175 後期_A1_給付額
                    BUF &= "," & DR("tb1_VN2_176") '' VN2_0176 後期_A1_自己負担額
                    BUF &= "," & DR("tb1_VN2_177") '' VN2_0177 後期_B1_回数
                    BUF &= "," & DR("tb1_VN2_178") '' VN2_0178 後期_B1_給付日数
                    BUF &= "," & DR("tb1_VN2_179") '' VN2_0179 後期_B1_給付額
                    BUF &= ",""" & DR("tb1_VN2_180") & """" '' VN2_0180 後期_B1_自己負担額
                    BUF &= "," & DR("tb1_VN2_181") '' VN2_0181 後期_B1_再掲_特別_給付日数
                    BUF &= "," & DR("tb1_VN2_182") '' VN2_0182 後期_B1_再掲_特別_給付額
                    BUF &= "," & DR("tb1_VN2_183") '' VN2_0183 後期_B1_再掲_特別_自己負担額
                    BUF &= "," & DR("tb1_VN2_184") '' VN2_0184 後期_B2_回数
                    BUF &= "," & DR("tb1_VN2_185") '' VN2_0185 後期_B2_給付日数
                    BUF &= "," & DR("tb1_VN2_186") '' VN2_0186 後期_B2_給付額
                    BUF &= "," & DR("tb1_VN2_187") '' VN2_0187 後期_B2_自己負担額
                    BUF &= "," & DR("tb1_VN2_188") '' VN2_0188 後期_B2_再掲_特別_給付日数
                    BUF &= "," & DR("tb1_VN2_189") '' VN2_0189 後期_B2_再掲_特別_給付額
                    BUF &= ",""" & DR("tb1_VN2_190") & """" '' VN2_0190 後期_B2_再掲_特別_自己負担額
                    BUF &= "," & DR("tb1_VN2_191") '' VN2_0191 後期_C_回数
                    BUF &= "," & DR("tb1_VN2_192") '' VN2_0192 後期_C_給付日数
                    BUF &= "," & DR("tb1_VN2_193") '' VN2_0193 後期_C_給付額
                    BUF &= "," & DR("tb1_VN2_194") '' VN2_0194 後期_C_自己負担額
                    BUF &= "," & DR("tb1_VN2_195") '' VN2_0195 後期_D1_回数
                    BUF &= "," & DR("tb1_VN2_196") '' VN2_0196 後期_D1_給付日数
                    BUF &= "," & DR("tb1_VN2_197") '' VN2_0197 後期_D1_給付額
                    BUF &= "," & DR("tb1_VN2_198") '' VN2_0198 後期_D1_自己負担額
                    BUF &= "," & DR("tb1_VN2_199") '' VN2_0199 後期_D2_回数
                    BUF &= ",""" & DR("tb1_VN2_200") & """" '' VN2_0200 後期_D2_給付日数
                    BUF &= "," & DR("tb1_VN2_201") '' VN2_0201 後期_D2_給付額
                    BUF &= "," & DR("tb1_VN2_202") '' VN2_0202 後期_D2_自己負担額
                    BUF &= "," & DR("tb1_VN2_203") '' VN2_0203 後期_D2_再掲_特別療養費対象_給付日数
                    BUF &= "," & DR("tb1_VN2_204") '' VN2_0204 後期_D2_再掲_特別療養費対象_給付額
                    BUF &= "," & DR("tb1_VN2_205") '' VN2_0205 後期_D2_再掲_特別療養費対象_自己負担額
                    BUF &= "," & DR("tb1_VN2_206") '' VN2_0206 後期_合計_回数
                    BUF &= "," & DR("tb1_VN2_207") '' VN2_0207 後期_合計_給付日数
                    BUF &= "," & DR("tb1_VN2_208") '' VN2_0208 後期_合計_給付額
                    BUF &= "," & DR("tb1_VN2_209") '' VN2_0209 後期_合計_自己負担額
                    BUF &= ",""" & DR("tb1_VN2_210") & """" '' VN2_0210 後期_再掲_特別_合計_給付日数
                    BUF &= "," & DR("tb1_VN2_211") '' VN2_0211A 後期_再掲_特別_合計_給付額
                    BUF &= "," & DR("tb1_VN2_212") '' VN2_0212 後期_再掲_特別_合計_自己負担額
                    BUF &= "," & DR("tb1_VN2_213") '' VN2_0213 後期_再掲_介護_総数_回数
                    BUF &= "," & DR("tb1_VN2_214") '' VN2_0214 後期_再掲_介護_総数_給付日数
                    BUF &= "," & DR("tb1_VN2_215") '' VN2_0215 後期_再掲_介護_総数_給付額
                    BUF &= "," & DR("tb1_VN2_216") '' VN2_0216 後期_小計_回数
                    BUF &= "," & DR("tb1_VN2_217") '' VN2_0217 後期_小計_給付日数
                    BUF &= "," & DR("tb1_VN2_218") '' VN2_0218 後期_小計_給付額
                    BUF &= "," & DR("tb1_VN2_219") '' VN2_0219 後期_小計_自己負担額
                    ' Fixed text in the 0220 slot, between the 後期 subtotal and the 後期 特療 subtotal.
                    BUF &= ",""" & "合計" & """"
                    BUF &= "," & DR("tb1_VN2_221") '' VN2_0221 後期_再掲_特療_小計_給付日数
                    BUF &= "," & DR("tb1_VN2_222") '' VN2_0222 後期_再掲_特療_小計_給付額
                    BUF &= "," & DR("tb1_VN2_223") '' VN2_0223 後期_再掲_特療_小計_自己負担額
                    BUF &= "," & DR("tb1_VN2_224") '' VN2_0224 後期_再掲_介護_小計_回数
                    BUF &= "," & DR("tb1_VN2_225") '' VN2_0225 後期_再掲_介護_小計_給付日数
                    BUF &= "," & DR("tb1_VN2_226") '' VN2_0226 後期_再掲_介護_小計_給付額
                    BUF &= "," & DR("tb1_VN2_227") '' VN2_0227 介護_小計_給付日数
                    BUF &= "," & DR("tb1_VN2_228") '' VN2_0228 介護_小計_給付額
                    BUF &= "," & DR("tb1_VN2_229") '' VN2_0229 介護_合計_給付額

                    objStreamWriter01.WriteLine(CNM_CUT(BUF))
                    OUTCNT += 1

                End While
            End If

            objStreamWriter01.Close()
            wDIR = False

        Catch ex As Exception
            ' Rethrown with the function name as a prefix and the original kept as InnerException.
            ' Finally still runs after this throw.
            Throw New Exception("V下2CSV03 " & ex.Message, ex)
        Finally
            ' wDIR is still True only when the Try stopped before its own Close. This way the
            ' writer is closed exactly once on every path through the Try.
            If wDIR = True Then
                objStreamWriter01.Close()
            End If
            ' Deletes the file only when this call created it and wrote no rows. A file that
            ' already existed is kept even if this call added nothing. The writer must already be
            ' closed here, because a file still held open by it cannot be deleted.
            If OUTCNT = 0 And wHEIZON = False And IO.File.Exists(pPATH) Then
                IO.File.Delete(pPATH)
            Else
                ' Finally also runs after an exception, so rows written before a failure are still
                ' counted into TANCNT. Example: 5 rows are written and the 6th fails, so TANCNT
                ' grows by 5 and the exception still propagates.
                TANCNT += OUTCNT ''集計処理用
            End If
            ' Once the query has run, the reader is released on every path, including after a
            ' failure while writing.
            If DR IsNot Nothing Then
                DR.Dispose()
            End If
        End Try

        ' Reached only when no exception escapes, so callers get True or an exception, never
        ' False.
        Return True
    End Function
End Class
End Namespace
