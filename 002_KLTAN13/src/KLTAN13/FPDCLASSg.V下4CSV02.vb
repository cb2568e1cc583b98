' Appends rows of the V04_01 table to a CSV file as fixed-layout records, one line per row
' matching a submission month, prefecture number, insurer number, insurer category and DIV 2.
' V下4CSV02 builds the query, opens the target file for appending in code page 932, reads the rows
' through db.ExecuteSql2, turns each into a comma-separated line of header fields, fixed labels
' and figures, and passes it through CNM_CUT before writing it. Two class-level counters carry
' state: OUTCNT is reset and counts the lines written by this call, and TANCNT accumulates those
' counts across calls. When a call writes nothing into a file it created itself, that file is
' deleted so no empty file is left behind.
Imports System.Data.Odbc
Imports System.Math
Imports System.IO
Imports System.Text


Namespace KLTAN13
Partial Public Class FPDCLASSg

    '--------------------------------------------------------------------------------------------------
    '   (V下4)訪問看護療養費費用額表（訪問看護療養費同意書意見書交付料を除く）出力処理
    '--------------------------------------------------------------------------------------------------
    Public Function V下4CSV02(pPATH As String, g年度 As String, g年月 As String, g都道府県番号 As Integer, g保険者番号 As Integer, g保険者区分 As Integer) As Boolean
        Dim VBN1_DR As OdbcDataReader = Nothing
        Dim W_SQL As String = ""
        Dim CSV_REC As String = ""
        ' True while csv_F is still open after the normal path has not finished, so the Finally
        ' block knows it must close the writer itself after an exception.
        Dim VBN1_SW As Boolean = False

        ' The selected columns follow the output layout: each VN4_1nn or VN4_2nn column fills the
        ' position with that number, while positions 100, 103, 110, 112 to 114, 117, 120 and 220
        ' are filled with literals in the loop and so are never selected.
        W_SQL = "select "
        W_SQL += " tb1.NENDO As tb1_NENDO"
        W_SQL += ",tb1.TUKI As tb1_TUKI"
        W_SQL += ",tb1.TCD As tb1_TCD"
        W_SQL += ",tb1.HCD As tb1_HCD"
        W_SQL += ",tb1.DIV As tb1_DIV"
        W_SQL += ",tb1.区分 As tb1_区分"
        W_SQL += ",tb1.VN4_101 As tb1_VN4_101"
        W_SQL += ",tb1.VN4_102 As tb1_VN4_102"
        W_SQL += ",tb1.VN4_104 As tb1_VN4_104"
        W_SQL += ",tb1.VN4_105 As tb1_VN4_105"
        W_SQL += ",tb1.VN4_106 As tb1_VN4_106"
        W_SQL += ",tb1.VN4_107 As tb1_VN4_107"
        W_SQL += ",tb1.VN4_108 As tb1_VN4_108"
        W_SQL += ",tb1.VN4_109 As tb1_VN4_109"
        W_SQL += ",tb1.VN4_111 As tb1_VN4_111"
        W_SQL += ",tb1.VN4_115 As tb1_VN4_115"
        W_SQL += ",tb1.VN4_116 As tb1_VN4_116"
        W_SQL += ",tb1.VN4_118 As tb1_VN4_118"
        W_SQL += ",tb1.VN4_119 As tb1_VN4_119"
        W_SQL += ",tb1.VN4_121 As tb1_VN4_121"
        W_SQL += ",tb1.VN4_122 As tb1_VN4_122"
        W_SQL += ",tb1.VN4_123 As tb1_VN4_123"
        W_SQL += ",tb1.VN4_124 As tb1_VN4_124"
        W_SQL += ",tb1.VN4_125 As tb1_VN4_125"
        W_SQL += ",tb1.VN4_126 As tb1_VN4_126"
        W_SQL += ",tb1.VN4_127 As tb1_VN4_127"
        W_SQL += ",tb1.VN4_128 As tb1_VN4_128"
        W_SQL += ",tb1.VN4_129 As tb1_VN4_129"
        W_SQL += ",tb1.VN4_130 As tb1_VN4_130"
        W_SQL += ",tb1.VN4_131 As tb1_VN4_131"
        W_SQL += ",tb1.VN4_132 As tb1_VN4_132"
        W_SQL += ",tb1.VN4_133 As tb1_VN4_133"
        W_SQL += ",tb1.VN4_134 As tb1_VN4_134"
        W_SQL += ",tb1.VN4_135 As tb1_VN4_135"
        W_SQL += ",tb1.VN4_136 As tb1_VN4_136"
        W_SQL += ",tb1.VN4_137 As tb1_VN4_137"
        W_SQL += ",tb1.VN4_138 As tb1_VN4_138"
        W_SQL += ",tb1.VN4_139 As tb1_VN4_139"
        W_SQL += ",tb1.VN4_140 As tb1_VN4_140"
        W_SQL += ",tb1.VN4_141 As tb1_VN4_141"
        W_SQL += ",tb1.VN4_142 As tb1_VN4_142"
        W_SQL += ",tb1.VN4_143 As tb1_VN4_143"
        W_SQL += ",tb1.VN4_144 As tb1_VN4_144"
        W_SQL += ",tb1.VN4_145 As tb1_VN4_145"
        W_SQL += ",tb1.VN4_146 As tb1_VN4_146"
        W_SQL += ",tb1.VN4_147 As tb1_VN4_147"
        W_SQL += ",tb1.VN4_148 As tb1_VN4_148"
        W_SQL += ",tb1.VN4_149 As tb1_VN4_149"
        W_SQL += ",tb1.VN4_150 As tb1_VN4_150"
        W_SQL += ",tb1.VN4_151 As tb1_VN4_151"
        W_SQL += ",tb1.VN4_152 As tb1_VN4_152"
        W_SQL += ",tb1.VN4_153 As tb1_VN4_153"
        W_SQL += ",tb1.VN4_154 As tb1_VN4_154"
        W_SQL += ",tb1.VN4_155 As tb1_VN4_155"
        W_SQL += ",tb1.VN4_156 As tb1_VN4_156"
        W_SQL += ",tb1.VN4_157 As tb1_VN4_157"
        W_SQL += ",tb1.VN4_158 As tb1_VN4_158"
        W_SQL += ",tb1.VN4_159 As tb1_VN4_159"
        W_SQL += ",tb1.VN4_160 As tb1_VN4_160"
        W_SQL += ",tb1.VN4_161 As tb1_VN4_161"
        W_SQL += ",tb1.VN4_162 As tb1_VN4_162"
        W_SQL += ",tb1.VN4_163 As tb1_VN4_163"
        W_SQL += ",tb1.VN4_164 As tb1_VN4_164"
        W_SQL += ",tb1.VN4_165 As tb1_VN4_165"
        W_SQL += ",tb1.VN4_166 As tb1_VN4_166"
        W_SQL += ",tb1.VN4_167 As tb1_VN4_167"
        W_SQL += ",tb1.VN4_168 As tb1_VN4_168"
        W_SQL += ",tb1.VN4_169 As tb1_VN4_169"
        W_SQL += ",tb1.VN4_170 As tb1_VN4_170"
        W_SQL += ",tb1.VN4_171 As tb1_VN4_171"
        W_SQL += ",tb1.VN4_172 As tb1_VN4_172"
        W_SQL += ",tb1.VN4_173 As tb1_VN4_173"
        W_SQL += ",tb1.VN4_174 As tb1_VN4_174"
        W_SQL += ",tb1.VN4_175 As tb1_VN4_175"
        W_SQL += ",tb1.VN4_176 As tb1_VN4_176"
        W_SQL += ",tb1.VN4_177 As tb1_VN4_177"
        W_SQL += ",tb1.VN4_178 As tb1_VN4_178"
        W_SQL += ",tb1.VN4_179 As tb1_VN4_179"
        W_SQL += ",tb1.VN4_180 As tb1_VN4_180"
        W_SQL += ",tb1.VN4_181 As tb1_VN4_181"
        W_SQL += ",tb1.VN4_182 As tb1_VN4_182"
        W_SQL += ",tb1.VN4_183 As tb1_VN4_183"
        W_SQL += ",tb1.VN4_184 As tb1_VN4_184"
        W_SQL += ",tb1.VN4_185 As tb1_VN4_185"
        W_SQL += ",tb1.VN4_186 As tb1_VN4_186"
        W_SQL += ",tb1.VN4_187 As tb1_VN4_187"
        W_SQL += ",tb1.VN4_188 As tb1_VN4_188"
        W_SQL += ",tb1.VN4_189 As tb1_VN4_189"
        W_SQL += ",tb1.VN4_190 As tb1_VN4_190"
        W_SQL += ",tb1.VN4_191 As tb1_VN4_191"
        W_SQL += ",tb1.VN4_192 As tb1_VN4_192"
        W_SQL += ",tb1.VN4_193 As tb1_VN4_193"
        W_SQL += ",tb1.VN4_194 As tb1_VN4_194"
        W_SQL += ",tb1.VN4_195 As tb1_VN4_195"
        W_SQL += ",tb1.VN4_196 As tb1_VN4_196"
        W_SQL += ",tb1.VN4_197 As tb1_VN4_197"
        W_SQL += ",tb1.VN4_198 As tb1_VN4_198"
        W_SQL += ",tb1.VN4_199 As tb1_VN4_199"
        W_SQL += ",tb1.VN4_200 As tb1_VN4_200"
        W_SQL += ",tb1.VN4_201 As tb1_VN4_201"
        W_SQL += ",tb1.VN4_202 As tb1_VN4_202"
        W_SQL += ",tb1.VN4_203 As tb1_VN4_203"
        W_SQL += ",tb1.VN4_204 As tb1_VN4_204"
        W_SQL += ",tb1.VN4_205 As tb1_VN4_205"
        W_SQL += ",tb1.VN4_206 As tb1_VN4_206"
        W_SQL += ",tb1.VN4_207 As tb1_VN4_207"
        W_SQL += ",tb1.VN4_208 As tb1_VN4_208"
        W_SQL += ",tb1.VN4_209 As tb1_VN4_209"
        W_SQL += ",tb1.VN4_210 As tb1_VN4_210"
        W_SQL += ",tb1.VN4_211 As tb1_VN4_211"
        W_SQL += ",tb1.VN4_212 As tb1_VN4_212"
        W_SQL += ",tb1.VN4_213 As tb1_VN4_213"
        W_SQL += ",tb1.VN4_214 As tb1_VN4_214"
        W_SQL += ",tb1.VN4_215 As tb1_VN4_215"
        W_SQL += ",tb1.VN4_216 As tb1_VN4_216"
        W_SQL += ",tb1.VN4_217 As tb1_VN4_217"
        W_SQL += ",tb1.VN4_218 As tb1_VN4_218"
        W_SQL += ",tb1.VN4_219 As tb1_VN4_219"
        W_SQL += ",tb1.VN4_221 As tb1_VN4_221"
        W_SQL += ",tb1.VN4_222 As tb1_VN4_222"
        W_SQL += ",tb1.VN4_223 As tb1_VN4_223"
        W_SQL += ",tb1.VN4_224 As tb1_VN4_224"
        W_SQL += ",tb1.VN4_225 As tb1_VN4_225"
        W_SQL += ",tb1.VN4_226 As tb1_VN4_226"
        W_SQL += ",tb1.VN4_227 As tb1_VN4_227"
        W_SQL += ",tb1.VN4_228 As tb1_VN4_228"
        W_SQL += ",tb1.VN4_229 As tb1_VN4_229"
        W_SQL += " from V04_01 As tb1 "
        ' Only the month is text, so its single quotes are doubled to keep it inside the SQL
        ' literal; the three integers are concatenated as plain numbers. DIV is fixed at 2, which
        ' is why every written line carries the constant 2 as its sixth field.
        W_SQL += "  where tb1.TUKI='" & Replace(g年月, "'", "''") & "' AND tb1.TCD=" & g都道府県番号 & " AND tb1.HCD=" & g保険者番号 & " AND tb1.DIV=2 AND tb1.区分=" & g保険者区分
        ' Rows are written in ascending NENDO order; rows with equal NENDO come out in whatever
        ' order the database returns them.
        W_SQL += " ORDER BY NENDO ASC "

        ' The result stays False only until the final assignment; any failure inside the Try is
        ' rethrown, so a caller either gets True or an exception.
        V下4CSV02 = False

        ' Checked before the writer is opened, because opening in append mode creates a missing
        ' file; the Finally block uses this to delete only a file that this call created.
        Dim oldFile As Boolean = File.Exists(pPATH)

        ' Code page 932 is the Windows Japanese (Shift_JIS) code page, so the Japanese labels are
        ' written in that encoding.
        Dim enc As Encoding = Encoding.GetEncoding(932)
        ' Append mode adds lines after whatever the file already holds, letting several calls
        ' write into one CSV. This line sits outside the Try, so a failure to open the file
        ' propagates without the V下4CSV02 prefix and without the cleanup in Finally.
        Dim csv_F As New StreamWriter(pPATH, True, enc)

        VBN1_SW = True
        Try
            ' OUTCNT is class-level state reset on each call; it counts only this call's lines and
            ' decides the cleanup in Finally.
            OUTCNT = 0

            ' db.ExecuteSql2 hands back an OdbcDataReader that stays open until the Finally block
            ' disposes it.
            VBN1_DR = db.ExecuteSql2(W_SQL)
            ' With no matching rows the loop is skipped, OUTCNT stays 0 and Finally treats the
            ' file as empty.
            If VBN1_DR.HasRows Then
                Do Until VBN1_DR.Read() = False
                    Dim w_年度 As Date = VBN1_DR("tb1_NENDO")
                    Dim W_DIV As String = VBN1_DR("tb1_DIV")
                    ' An insurer category of 0 is written as 1, so categories 0 and 1 both give
                    ' record type "V14", while category 2 gives "V24".
                    Dim W_区分 As String = If(VBN1_DR("tb1_区分") = 0, 1, VBN1_DR("tb1_区分"))

                    CSV_REC = ""
                    ' Takes the two characters starting at index 5 of the string GetWareki returns
                    ' for NENDO; if that string is shorter than 7 characters, Substring throws and
                    ' the Catch wraps the error.
                    CSV_REC += """" & GetWareki(VBN1_DR("tb1_NENDO")).Substring(5, 2) & """"                '#介護保険歴年度
                    ' Four characters from index 5 of GetWarekiYM's result for TUKI form the
                    ' submission-point field, so that result must be at least 9 characters long.
                    CSV_REC += ",""" & GetWarekiYM(VBN1_DR("tb1_TUKI")).Substring(5, 4) & """"              '#実績提出時点
                    ' The prefecture number is zero-padded to two digits, e.g. 1 becomes "01"; a
                    ' value of 100 or more keeps all its digits.
                    CSV_REC += "," & Integer.Parse(VBN1_DR("tb1_TCD")).ToString("00")                       '#都道府県番号
                    ' The insurer number is padded to three digits: 5 becomes "005", 42 becomes
                    ' "042", and 1234 stays "1234".
                    CSV_REC += "," & Integer.Parse(VBN1_DR("tb1_HCD")).ToString("000")                      '#保険者番号
                    ' The record type is V, then the category from W_区分, then 4, all inside
                    ' quotes.
                    CSV_REC += ",""V" & W_区分 & "4"""                                                      '#明細種別
                    ' This constant matches the DIV=2 filter in the query.
                    CSV_REC += "," & 2                                                                      '#様式規制コード
                    ' From here the line is a run of blocks, each a label field followed by nine
                    ' figures: "計", "訪問看護", "小計", nine labels read from VN4_130 to VN4_210, and
                    ' "合計". With the six header fields this gives 136 fields per line.
                    CSV_REC += ",""" & "計" & """"                                                          '##
                    CSV_REC += "," & VBN1_DR("tb1_VN4_101")                                                 '1回
                    CSV_REC += "," & VBN1_DR("tb1_VN4_102")                                                 '2回
                    ' Position 103 has no column in the query and is always written as 0.
                    CSV_REC += "," & 0                                                                      '3回
                    CSV_REC += "," & VBN1_DR("tb1_VN4_104")                                                 '4回
                    CSV_REC += "," & VBN1_DR("tb1_VN4_105")                                                 '5回
                    CSV_REC += "," & VBN1_DR("tb1_VN4_106")                                                 '6回
                    CSV_REC += "," & VBN1_DR("tb1_VN4_107")                                                 '7回
                    CSV_REC += "," & VBN1_DR("tb1_VN4_108")                                                 '8回
                    CSV_REC += "," & VBN1_DR("tb1_VN4_109")                                                 '9回
                    CSV_REC += ",""" & "訪問看護" & """"                                                    '#サービス名
                    CSV_REC += "," & VBN1_DR("tb1_VN4_111")                                                 '訪問看護基本療養費(Ⅰ)
                    ' Positions 112 to 114 and 117 are not read from the table and are written as
                    ' literal zeros, keeping the field count fixed.
                    CSV_REC += "," & 0                                                                      '訪問看護基本療養費(Ⅱ)
                    CSV_REC += "," & 0                                                                      '訪問看護基本療養費(Ⅲ)
                    CSV_REC += "," & 0                                                                      '看護体制強化加算
                    CSV_REC += "," & VBN1_DR("tb1_VN4_115")                                                 '緊急訪問看護加算
                    CSV_REC += "," & VBN1_DR("tb1_VN4_116")                                                 '特別管理加算(Ⅰ)
                    CSV_REC += "," & 0                                                                      '特別管理加算(Ⅱ)
                    CSV_REC += "," & VBN1_DR("tb1_VN4_118")                                                 'ターミナルケア療養費
                    CSV_REC += "," & VBN1_DR("tb1_VN4_119")                                                 '遠隔死亡診断補助加算
                    CSV_REC += ",""" & "小計" & """"                                                        '##
                    CSV_REC += "," & VBN1_DR("tb1_VN4_121")                                                 '1回
                    CSV_REC += "," & VBN1_DR("tb1_VN4_122")                                                 '2回
                    CSV_REC += "," & VBN1_DR("tb1_VN4_123")                                                 '3回
                    CSV_REC += "," & VBN1_DR("tb1_VN4_124")                                                 '4回
                    CSV_REC += "," & VBN1_DR("tb1_VN4_125")                                                 '5回
                    CSV_REC += "," & VBN1_DR("tb1_VN4_126")                                                 '6回
                    CSV_REC += "," & VBN1_DR("tb1_VN4_127")                                                 '7回
                    CSV_REC += "," & VBN1_DR("tb1_VN4_128")                                                 '8回
                    CSV_REC += "," & VBN1_DR("tb1_VN4_129")                                                 '9回
                    ' The label fields VN4_130, VN4_140 and so on up to VN4_210 come from the
                    ' table and are wrapped in double quotes like the fixed labels, while the
                    ' figures between them are written without quotes.
                    CSV_REC += ",""" & VBN1_DR("tb1_VN4_130") & """"
                    CSV_REC += "," & VBN1_DR("tb1_VN4_131")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_132")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_133")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_134")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_135")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_136")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_137")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_138")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_139")
                    CSV_REC += ",""" & VBN1_DR("tb1_VN4_140") & """"
                    CSV_REC += "," & VBN1_DR("tb1_VN4_141")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_142")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_143")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_144")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_145")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_146")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_147")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_148")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_149")
                    CSV_REC += ",""" & VBN1_DR("tb1_VN4_150") & """"
                    CSV_REC += "," & VBN1_DR("tb1_VN4_151")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_152")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_153")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_154")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_155")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_156")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_157")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_158")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_159")
                    CSV_REC += ",""" & VBN1_DR("tb1_VN4_160") & """"
                    CSV_REC += "," & VBN1_DR("tb1_VN4_161")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_162")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_163")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_164")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_165")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_166")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_167")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_168")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_169")
                    CSV_REC += ",""" & VBN1_DR("tb1_VN4_170") & """"
                    CSV_REC += "," & VBN1_DR("tb1_VN4_171")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_172")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_173")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_174")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_175")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_176")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_177")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_178")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_179")
                    CSV_REC += ",""" & VBN1_DR("tb1_VN4_180") & """"
                    CSV_REC += "," & VBN1_DR("tb1_VN4_181")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_182")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_183")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_184")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_185")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_186")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_187")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_188")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_189")
                    CSV_REC += ",""" & VBN1_DR("tb1_VN4_190") & """"
                    CSV_REC += "," & VBN1_DR("tb1_VN4_191")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_192")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_193")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_194")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_195")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_196")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_197")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_198")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_199")
                    CSV_REC += ",""" & VBN1_DR("tb1_VN4_200") & """"
                    CSV_REC += "," & VBN1_DR("tb1_VN4_201")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_202")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_203")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_204")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_205")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_206")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_207")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_208")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_209")
                    CSV_REC += ",""" & VBN1_DR("tb1_VN4_210") & """"
                    CSV_REC += "," & VBN1_DR("tb1_VN4_211")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_212")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_213")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_214")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_215")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_216")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_217")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_218")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_219")
                    ' The last block uses a fixed label in the position of VN4_220, which is not
                    ' selected.
                    CSV_REC += ",""" & "合計" & """"                                                        '##
                    CSV_REC += "," & VBN1_DR("tb1_VN4_221")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_222")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_223")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_224")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_225")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_226")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_227")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_228")
                    CSV_REC += "," & VBN1_DR("tb1_VN4_229")
                    ' The assembled line goes through CNM_CUT before it is written, and WriteLine
                    ' ends it with the writer's newline.
                    csv_F.WriteLine(CNM_CUT(CSV_REC))
                    ' Counted only after WriteLine returns, so OUTCNT reflects lines actually
                    ' handed to the writer.
                    OUTCNT += 1
                Loop
            End If
            ' Closing flushes the buffered output; VBN1_SW is cleared right after, so Finally
            ' closes the writer only when this line was not reached.
            csv_F.Close()

            VBN1_SW = False
        Catch ex As Exception
            ' The function name is prefixed and the original is kept as the inner exception,
            ' telling the caller which export failed; once Finally has run, the exception leaves
            ' the function and True is not returned.
            Throw New Exception("V下4CSV02 " & ex.Message, ex)
        Finally
            ' VBN1_SW is still True here only when an exception occurred before the normal close,
            ' so the file handle is released on that path as well.
            If VBN1_SW Then
                csv_F.Close()
            End If
            ' An empty result written into a file this call created removes the file; with a file
            ' that already existed, or with at least one line written, the file stays. All three
            ' conditions are evaluated because And does not short-circuit.
            If OUTCNT = 0 And oldFile = False And File.Exists(pPATH) = True Then
                File.Delete(pPATH)
            Else
                ' This runs in Finally, so lines written before an exception are added to TANCNT
                ' too; on the delete branch OUTCNT is 0, so skipping the addition changes nothing.
                TANCNT += OUTCNT
            End If
            ' The reader is disposed on every path once ExecuteSql2 has returned it, including an
            ' empty result and an exception thrown while reading.
            If VBN1_DR IsNot Nothing Then
                VBN1_DR.Dispose()
            End If
        End Try

        ' Reached only when the Try block finished without an exception.
        V下4CSV02 = True
    End Function

End Class
End Namespace
