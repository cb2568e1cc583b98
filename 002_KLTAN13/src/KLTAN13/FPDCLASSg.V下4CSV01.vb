' Exports one month of rows from view V04_01 as comma-separated lines appended to a text file. The
' function builds a SELECT for one month, prefecture, insurer and insurer category, and reads the
' rows through the class's db helper. Each row becomes one fixed-order CSV line, written with the
' Japanese code page 932. It shares the counters OUTCNT and TANCNT with the rest of the partial
' class: OUTCNT is reset and counted per call, then added into TANCNT. A file that did not exist
' before the call is deleted again when no line was written, so a call with no matching rows
' leaves no empty file behind.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Appends the matching rows to pPATH and returns True when the export finished. A failure
    ''' inside the read/write block is rethrown as an Exception whose message starts with the method
    ''' name, so the caller gets an exception rather than False. Lines already in pPATH from earlier
    ''' calls are kept.
    ''' </summary>
    Public Function V下4CSV01(ByVal pPATH As String, ByVal g年度 As String, ByVal g年月 As String, ByVal g都道府県番号 As Integer, ByVal g保険者番号 As Integer, ByVal g保険者区分 As Integer) As Boolean

        Dim R As OdbcDataReader = Nothing

        Dim SQL As String = ""
        Dim SW As String = ""
        ' Tracks whether sw1 still needs closing. It is set True once the writer is open and back
        ' to False after the normal Close, so the Finally block closes the writer only on the
        ' error path and does not close it twice.
        Dim wf As Boolean = False
        ' Records whether pPATH existed before this call; Finally uses it to decide whether a file
        ' with no rows written may be deleted.
        Dim FILE_ As Boolean

        ' Column aliases carry a tb1_ prefix, and the row loop reads every value by these alias
        ' names, so renaming one here means renaming its R(...) lookup as well.
        SQL = "select "
        SQL += " tb1.NENDO As tb1_NENDO"
        SQL += ",tb1.TUKI As tb1_TUKI"
        SQL += ",tb1.TCD As tb1_TCD"
        SQL += ",tb1.HCD As tb1_HCD"
        SQL += ",tb1.DIV As tb1_DIV"
        SQL += ",tb1.区分 As tb1_区分"

        ' The VN4 columns are not contiguous: 103, 110, 112 to 114, 117, 120 and 220 are not
        ' selected, and the line builder writes fixed values in their positions instead.
        SQL += ",tb1.VN4_101 As tb1_VN4_101"
        SQL += ",tb1.VN4_102 As tb1_VN4_102"
        SQL += ",tb1.VN4_104 As tb1_VN4_104"
        SQL += ",tb1.VN4_105 As tb1_VN4_105"
        SQL += ",tb1.VN4_106 As tb1_VN4_106"
        SQL += ",tb1.VN4_107 As tb1_VN4_107"
        SQL += ",tb1.VN4_108 As tb1_VN4_108"
        SQL += ",tb1.VN4_109 As tb1_VN4_109"
        SQL += ",tb1.VN4_111 As tb1_VN4_111"
        SQL += ",tb1.VN4_115 As tb1_VN4_115"
        SQL += ",tb1.VN4_116 As tb1_VN4_116"
        SQL += ",tb1.VN4_118 As tb1_VN4_118"
        SQL += ",tb1.VN4_119 As tb1_VN4_119"
        SQL += ",tb1.VN4_121 As tb1_VN4_121"
        SQL += ",tb1.VN4_122 As tb1_VN4_122"
        SQL += ",tb1.VN4_123 As tb1_VN4_123"
        SQL += ",tb1.VN4_124 As tb1_VN4_124"
        SQL += ",tb1.VN4_125 As tb1_VN4_125"
        SQL += ",tb1.VN4_126 As tb1_VN4_126"
        SQL += ",tb1.VN4_127 As tb1_VN4_127"
        SQL += ",tb1.VN4_128 As tb1_VN4_128"
        SQL += ",tb1.VN4_129 As tb1_VN4_129"
        SQL += ",tb1.VN4_130 As tb1_VN4_130"
        SQL += ",tb1.VN4_131 As tb1_VN4_131"
        SQL += ",tb1.VN4_132 As tb1_VN4_132"
        SQL += ",tb1.VN4_133 As tb1_VN4_133"
        SQL += ",tb1.VN4_134 As tb1_VN4_134"
        SQL += ",tb1.VN4_135 As tb1_VN4_135"
        SQL += ",tb1.VN4_136 As tb1_VN4_136"
        SQL += ",tb1.VN4_137 As tb1_VN4_137"
        SQL += ",tb1.VN4_138 As tb1_VN4_138"
        SQL += ",tb1.VN4_139 As tb1_VN4_139"
        SQL += ",tb1.VN4_140 As tb1_VN4_140"
        SQL += ",tb1.VN4_141 As tb1_VN4_141"
        SQL += ",tb1.VN4_142 As tb1_VN4_142"
        SQL += ",tb1.VN4_143 As tb1_VN4_143"
        SQL += ",tb1.VN4_144 As tb1_VN4_144"
        SQL += ",tb1.VN4_145 As tb1_VN4_145"
        SQL += ",tb1.VN4_146 As tb1_VN4_146"
        SQL += ",tb1.VN4_147 As tb1_VN4_147"
        SQL += ",tb1.VN4_148 As tb1_VN4_148"
        SQL += ",tb1.VN4_149 As tb1_VN4_149"
        SQL += ",tb1.VN4_150 As tb1_VN4_150"
        SQL += ",tb1.VN4_151 As tb1_VN4_151"
        SQL += ",tb1.VN4_152 As tb1_VN4_152"
        SQL += ",tb1.VN4_153 As tb1_VN4_153"
        SQL += ",tb1.VN4_154 As tb1_VN4_154"
        SQL += ",tb1.VN4_155 As tb1_VN4_155"
        SQL += ",tb1.VN4_156 As tb1_VN4_156"
        SQL += ",tb1.VN4_157 As tb1_VN4_157"
        SQL += ",tb1.VN4_158 As tb1_VN4_158"
        SQL += ",tb1.VN4_159 As tb1_VN4_159"
        SQL += ",tb1.VN4_160 As tb1_VN4_160"
        SQL += ",tb1.VN4_161 As tb1_VN4_161"
        SQL += ",tb1.VN4_162 As tb1_VN4_162"
        SQL += ",tb1.VN4_163 As tb1_VN4_163"
        SQL += ",tb1.VN4_164 As tb1_VN4_164"
        SQL += ",tb1.VN4_165 As tb1_VN4_165"
        SQL += ",tb1.VN4_166 As tb1_VN4_166"
        SQL += ",tb1.VN4_167 As tb1_VN4_167"
        SQL += ",tb1.VN4_168 As tb1_VN4_168"
        SQL += ",tb1.VN4_169 As tb1_VN4_169"
        SQL += ",tb1.VN4_170 As tb1_VN4_170"
        SQL += ",tb1.VN4_171 As tb1_VN4_171"
        SQL += ",tb1.VN4_172 As tb1_VN4_172"
        SQL += ",tb1.VN4_173 As tb1_VN4_173"
        SQL += ",tb1.VN4_174 As tb1_VN4_174"
        SQL += ",tb1.VN4_175 As tb1_VN4_175"
        SQL += ",tb1.VN4_176 As tb1_VN4_176"
        SQL += ",tb1.VN4_177 As tb1_VN4_177"
        SQL += ",tb1.VN4_178 As tb1_VN4_178"
        SQL += ",tb1.VN4_179 As tb1_VN4_179"
        SQL += ",tb1.VN4_180 As tb1_VN4_180"
        SQL += ",tb1.VN4_181 As tb1_VN4_181"
        SQL += ",tb1.VN4_182 As tb1_VN4_182"
        SQL += ",tb1.VN4_183 As tb1_VN4_183"
        SQL += ",tb1.VN4_184 As tb1_VN4_184"
        SQL += ",tb1.VN4_185 As tb1_VN4_185"
        SQL += ",tb1.VN4_186 As tb1_VN4_186"
        SQL += ",tb1.VN4_187 As tb1_VN4_187"
        SQL += ",tb1.VN4_188 As tb1_VN4_188"
        SQL += ",tb1.VN4_189 As tb1_VN4_189"
        SQL += ",tb1.VN4_190 As tb1_VN4_190"
        SQL += ",tb1.VN4_191 As tb1_VN4_191"
        SQL += ",tb1.VN4_192 As tb1_VN4_192"
        SQL += ",tb1.VN4_193 As tb1_VN4_193"
        SQL += ",tb1.VN4_194 As tb1_VN4_194"
        SQL += ",tb1.VN4_195 As tb1_VN4_195"
        SQL += ",tb1.VN4_196 As tb1_VN4_196"
        SQL += ",tb1.VN4_197 As tb1_VN4_197"
        SQL += ",tb1.VN4_198 As tb1_VN4_198"
        SQL += ",tb1.VN4_199 As tb1_VN4_199"
        SQL += ",tb1.VN4_200 As tb1_VN4_200"
        SQL += ",tb1.VN4_201 As tb1_VN4_201"
        SQL += ",tb1.VN4_202 As tb1_VN4_202"
        SQL += ",tb1.VN4_203 As tb1_VN4_203"
        SQL += ",tb1.VN4_204 As tb1_VN4_204"
        SQL += ",tb1.VN4_205 As tb1_VN4_205"
        SQL += ",tb1.VN4_206 As tb1_VN4_206"
        SQL += ",tb1.VN4_207 As tb1_VN4_207"
        SQL += ",tb1.VN4_208 As tb1_VN4_208"
        SQL += ",tb1.VN4_209 As tb1_VN4_209"
        SQL += ",tb1.VN4_210 As tb1_VN4_210"
        SQL += ",tb1.VN4_211 As tb1_VN4_211"
        SQL += ",tb1.VN4_212 As tb1_VN4_212"
        SQL += ",tb1.VN4_213 As tb1_VN4_213"
        SQL += ",tb1.VN4_214 As tb1_VN4_214"
        SQL += ",tb1.VN4_215 As tb1_VN4_215"
        SQL += ",tb1.VN4_216 As tb1_VN4_216"
        SQL += ",tb1.VN4_217 As tb1_VN4_217"
        SQL += ",tb1.VN4_218 As tb1_VN4_218"
        SQL += ",tb1.VN4_219 As tb1_VN4_219"
        SQL += ",tb1.VN4_221 As tb1_VN4_221"
        SQL += ",tb1.VN4_222 As tb1_VN4_222"
        SQL += ",tb1.VN4_223 As tb1_VN4_223"
        SQL += ",tb1.VN4_224 As tb1_VN4_224"
        SQL += ",tb1.VN4_225 As tb1_VN4_225"
        SQL += ",tb1.VN4_226 As tb1_VN4_226"
        SQL += ",tb1.VN4_227 As tb1_VN4_227"
        SQL += ",tb1.VN4_228 As tb1_VN4_228"
        SQL += ",tb1.VN4_229 As tb1_VN4_229"

        SQL += " from V04_01 As tb1 "
        ' Only the month text is quote-escaped, by doubling single quotes, because it sits inside
        ' a string literal; the three integer parameters are concatenated as numbers. DIV is fixed
        ' to 1, so rows with other DIV values are not exported by this function.
        SQL += "  where tb1.TUKI='" & Replace(g年月, "'", "''") & "' " &
               "AND tb1.TCD=" & g都道府県番号 &
               " AND tb1.HCD=" & g保険者番号 &
               " AND tb1.DIV=1" &
               " AND tb1.区分=" & g保険者区分
        ' Rows come out in ascending NENDO order, which is the order the lines appear in the file.
        SQL += " ORDER BY NENDO ASC "

        ' Replaced with True at the end; on an exception the Throw leaves the function before
        ' that, so this False is not what the caller sees.
        V下4CSV01 = False
        ' Checked before the StreamWriter is created, because opening the writer creates the file;
        ' after that, this test could not tell a new file from an old one.
        FILE_ = System.IO.File.Exists(pPATH)
        ' Code page 932 is the Windows Japanese (Shift_JIS) encoding, so Japanese literals such as
        ' the service name are written in that encoding rather than UTF-8.
        Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
        ' True opens the file in append mode: existing content is kept and a missing file is
        ' created empty. The writer is created before the Try, so the Finally cleanup only covers
        ' failures after it is open.
        Dim sw1 As New System.IO.StreamWriter(pPATH, True, enc)
        wf = True
        Try
            ' Reset per call so the count checked in Finally covers only the lines written by this
            ' call.
            OUTCNT = 0
            ' The reader is disposed in Finally whether or not the loop completes.
            R = db.ExecuteSql2(SQL)
            ' With no rows the loop is skipped and OUTCNT stays 0, so Finally may delete a newly
            ' created file.
            If R.HasRows = True Then
                While R.Read()
                    Dim wNen As Date = R("tb1_NENDO")
                    Dim wDIV As String = R("tb1_DIV")
                    ' Category 0 is written as 1, so both 0 and 1 produce the item code V14; for
                    ' example, 区分 = 2 gives V24 further down.
                    Dim w区分 As String = If(R("tb1_区分") = 0, 1, R("tb1_区分"))

                    ' Each row becomes one line with a fixed column order. Readers of the file
                    ' depend on these positions, so inserting or removing a field shifts every
                    ' later column.
                    SW = ""
                    ' Takes two characters starting at index 5 of the GetWareki result; Substring
                    ' throws if that string is shorter than seven characters, and the Catch then
                    ' wraps the error.
                    SW &= """" & GetWareki(R("tb1_NENDO")).Substring(5, 2) & """" '年度
                    ' Same pattern for the provision month: four characters starting at index 5 of
                    ' the GetWarekiYM result.
                    SW &= ",""" & GetWarekiYM(R("tb1_TUKI")).Substring(5, 4) & """" '提供年月
                    ' Zero-padded codes: TCD 3 becomes 03 and HCD 7 becomes 007; values already
                    ' wider than the pattern are written in full.
                    SW &= "," & Integer.Parse(R("tb1_TCD")).ToString("00")     '都道府県番号
                    SW &= "," & Integer.Parse(R("tb1_HCD")).ToString("000")    '保険者番号
                    ' Builds V, the category and 4 inside quotes; for example, 区分 1 gives "V14".
                    SW &= ",""V" & w区分 & "4"""        '給付項目
                    ' Constant detail number 1 on every line.
                    SW &= "," & 1     '明細番号
                    SW &= ",""計"""        '被保険者
                    SW &= "," & R("tb1_VN4_101")    '監査決定減
                    SW &= "," & R("tb1_VN4_102")    '監査過誤調整減
                    ' Position of the unselected VN4_103, written as a constant 0.
                    SW &= "," & 0     '保留
                    SW &= "," & R("tb1_VN4_104")    '単位数
                    SW &= "," & R("tb1_VN4_105")    '費用額
                    SW &= "," & R("tb1_VN4_106")    '給付率
                    SW &= "," & R("tb1_VN4_107")    '公費給付率
                    SW &= "," & R("tb1_VN4_108")    '保険請求額
                    SW &= "," & R("tb1_VN4_109")    'うち高額療養費
                    ' Text literal in place of VN4_110, quoted like the other text fields.
                    SW &= ",""訪問看護"""        'サービス区分名
                    SW &= "," & R("tb1_VN4_111")    '実日数
                    ' Positions of VN4_112 to VN4_114, all written as 0.
                    SW &= "," & 0     '予実区分
                    SW &= "," & 0     '履歴番号
                    SW &= "," & 0     '集計項目
                    SW &= "," & R("tb1_VN4_115")    '回数
                    SW &= "," & R("tb1_VN4_116")    '日数
                    ' Position of VN4_117, written as 0.
                    SW &= "," & 0     '算定日数
                    SW &= "," & R("tb1_VN4_118")    '給付点数
                    SW &= "," & R("tb1_VN4_119")    '給付単位数
                    ' Label in place of VN4_120; it begins the subtotal block whose fields follow.
                    SW &= ",""小計"""        '摘要
                    SW &= "," & R("tb1_VN4_121")    '監査決定減
                    SW &= "," & R("tb1_VN4_122")    '監査過誤調整減
                    SW &= "," & R("tb1_VN4_123")    'うち80%
                    SW &= "," & R("tb1_VN4_124")    'うち90%
                    SW &= "," & R("tb1_VN4_125")    '単位数
                    SW &= "," & R("tb1_VN4_126")    '内訳1
                    SW &= "," & R("tb1_VN4_127")    '内訳2
                    SW &= "," & R("tb1_VN4_128")    '内訳3
                    SW &= "," & R("tb1_VN4_129")    '内訳4
                    ' Text fields VN4_130, 140 and so on up to 210 are wrapped in double quotes;
                    ' numeric fields are written in their raw string form without quotes.
                    SW &= ",""" & R("tb1_VN4_130") & """"        '給付制限該当明細
                    SW &= "," & R("tb1_VN4_131")    '監査決定減
                    SW &= "," & R("tb1_VN4_132")    '監査過誤調整減
                    SW &= "," & R("tb1_VN4_133")    '治験管理料
                    SW &= "," & R("tb1_VN4_134")    '治験実施計画書等
                    SW &= "," & R("tb1_VN4_135")    '疼痛の管理
                    SW &= "," & R("tb1_VN4_136")    '緩和ケア
                    SW &= "," & R("tb1_VN4_137")    '末期の悪性腫瘍
                    SW &= "," & R("tb1_VN4_138")    'その他
                    SW &= "," & R("tb1_VN4_139")    '単位数
                    SW &= ",""" & R("tb1_VN4_140") & """"    '給付制限該当明細
                    SW &= "," & R("tb1_VN4_141")    '監査決定減
                    SW &= "," & R("tb1_VN4_142")    '監査過誤調整減
                    SW &= "," & R("tb1_VN4_143")    '保健師
                    SW &= "," & R("tb1_VN4_144")    '准看護師
                    SW &= "," & R("tb1_VN4_145")    '看護補助者
                    SW &= "," & R("tb1_VN4_146")    'その他
                    SW &= "," & R("tb1_VN4_147")    '回数
                    SW &= "," & R("tb1_VN4_148")    '単位数
                    SW &= "," & R("tb1_VN4_149")    '給付割合
                    SW &= ",""" & R("tb1_VN4_150") & """"    '給付制限該当明細
                    SW &= "," & R("tb1_VN4_151")    '監査決定減
                    SW &= "," & R("tb1_VN4_152")    '監査過誤調整減
                    SW &= "," & R("tb1_VN4_153")    '夜間・早朝
                    SW &= "," & R("tb1_VN4_154")    '夜間・早朝　回数
                    SW &= "," & R("tb1_VN4_155")    '夜間・早朝　単位数
                    SW &= "," & R("tb1_VN4_156")    '夜間・早朝　給付割合
                    SW &= "," & R("tb1_VN4_157")    '深夜
                    SW &= "," & R("tb1_VN4_158")    '深夜　回数
                    SW &= "," & R("tb1_VN4_159")    '深夜　単位数
                    SW &= ",""" & R("tb1_VN4_160") & """"    '給付制限該当明細
                    SW &= "," & R("tb1_VN4_161")    '監査決定減
                    SW &= "," & R("tb1_VN4_162")    '監査過誤調整減
                    SW &= "," & R("tb1_VN4_163")    '緊急時訪問看護
                    SW &= "," & R("tb1_VN4_164")    '緊急時訪問看護　回数
                    SW &= "," & R("tb1_VN4_165")    '緊急時訪問看護　単位数
                    SW &= "," & R("tb1_VN4_166")    '緊急時訪問看護　給付割合
                    SW &= "," & R("tb1_VN4_167")    '特別管理加算(Ⅰ)
                    SW &= "," & R("tb1_VN4_168")    '特別管理加算(Ⅰ)　回数
                    SW &= "," & R("tb1_VN4_169")    '特別管理加算(Ⅰ)　単位数
                    SW &= ",""" & R("tb1_VN4_170") & """"    '給付制限該当明細
                    SW &= "," & R("tb1_VN4_171")    '監査決定減
                    SW &= "," & R("tb1_VN4_172")    '監査過誤調整減
                    SW &= "," & R("tb1_VN4_173")    '特別管理加算(Ⅱ)
                    SW &= "," & R("tb1_VN4_174")    '特別管理加算(Ⅱ)　回数
                    SW &= "," & R("tb1_VN4_175")    '特別管理加算(Ⅱ)　単位数
                    SW &= "," & R("tb1_VN4_176")    '特別管理加算(Ⅱ)　給付割合
                    SW &= "," & R("tb1_VN4_177")    '看護体制強化加算
                    SW &= "," & R("tb1_VN4_178")    '看護体制強化加算　回数
                    SW &= "," & R("tb1_VN4_179")    '看護体制強化加算　単位数
                    SW &= ",""" & R("tb1_VN4_180") & """"    '給付制限該当明細
                    SW &= "," & R("tb1_VN4_181")    '監査決定減
                    SW &= "," & R("tb1_VN4_182")    '監査過誤調整減
                    SW &= "," & R("tb1_VN4_183")    '看護体制強化加算(Ⅰ)
                    SW &= "," & R("tb1_VN4_184")    '看護体制強化加算(Ⅰ)　回数
                    SW &= "," & R("tb1_VN4_185")    '看護体制強化加算(Ⅰ)　単位数
                    SW &= "," & R("tb1_VN4_186")    '看護体制強化加算(Ⅰ)　給付割合
                    SW &= "," & R("tb1_VN4_187")    '看護体制強化加算(Ⅱ)
                    SW &= "," & R("tb1_VN4_188")    '看護体制強化加算(Ⅱ)　回数
                    SW &= "," & R("tb1_VN4_189")    '看護体制強化加算(Ⅱ)　単位数
                    SW &= ",""" & R("tb1_VN4_190") & """"    '給付制限該当明細
                    SW &= "," & R("tb1_VN4_191")    '監査決定減
                    SW &= "," & R("tb1_VN4_192")    '監査過誤調整減
                    SW &= "," & R("tb1_VN4_193")    '退院時共同指導加算
                    SW &= "," & R("tb1_VN4_194")    '退院時共同指導加算　回数
                    SW &= "," & R("tb1_VN4_195")    '退院時共同指導加算　単位数
                    SW &= "," & R("tb1_VN4_196")    '退院時共同指導加算　給付割合
                    SW &= "," & R("tb1_VN4_197")    '退院支援指導加算
                    SW &= "," & R("tb1_VN4_198")    '退院支援指導加算　回数
                    SW &= "," & R("tb1_VN4_199")    '退院支援指導加算　単位数
                    SW &= ",""" & R("tb1_VN4_200") & """"    '給付制限該当明細
                    SW &= "," & R("tb1_VN4_201")    '監査決定減
                    SW &= "," & R("tb1_VN4_202")    '監査過誤調整減
                    SW &= "," & R("tb1_VN4_203")    '回数
                    SW &= "," & R("tb1_VN4_204")    '加算単位数
                    SW &= "," & R("tb1_VN4_205")    '給付割合
                    SW &= "," & R("tb1_VN4_206")    '基本単位数
                    SW &= "," & R("tb1_VN4_207")    '給付割合
                    SW &= "," & R("tb1_VN4_208")    'うち特定事業所加算
                    SW &= "," & R("tb1_VN4_209")    '単位数
                    SW &= ",""" & R("tb1_VN4_210") & """"    '給付制限該当明細
                    SW &= "," & R("tb1_VN4_211")    '監査決定減
                    SW &= "," & R("tb1_VN4_212")    '監査過誤調整減
                    SW &= "," & R("tb1_VN4_213")    '緊急時訪問看護加算
                    SW &= "," & R("tb1_VN4_214")    '緊急時訪問看護加算　回数
                    SW &= "," & R("tb1_VN4_215")    '緊急時訪問看護加算　単位数
                    SW &= "," & R("tb1_VN4_216")    '緊急時訪問看護加算　給付割合
                    SW &= "," & R("tb1_VN4_217")    '特別管理加算(Ⅰ)
                    SW &= "," & R("tb1_VN4_218")    '特別管理加算(Ⅰ)　回数
                    SW &= "," & R("tb1_VN4_219")    '特別管理加算(Ⅰ)　単位数
                    ' Label in place of VN4_220; the fields after it form the totals block that
                    ' ends the line.
                    SW &= ",""合計"""        '摘要
                    SW &= "," & R("tb1_VN4_221")    '監査決定減
                    SW &= "," & R("tb1_VN4_222")    '監査過誤調整減
                    SW &= "," & R("tb1_VN4_223")    'うち80%
                    SW &= "," & R("tb1_VN4_224")    'うち90%
                    SW &= "," & R("tb1_VN4_225")    '回数
                    SW &= "," & R("tb1_VN4_226")    '日数
                    SW &= "," & R("tb1_VN4_227")    '単位数
                    SW &= "," & R("tb1_VN4_228")    '給付率
                    SW &= "," & R("tb1_VN4_229")    '保険請求額

                    ' The assembled line passes through CNM_CUT before it is written, so the file
                    ' holds CNM_CUT's result, not SW itself. OUTCNT is counted only after the
                    ' write returns.
                    sw1.WriteLine(CNM_CUT(SW))
                    OUTCNT += 1
                End While
            End If
            ' Closing here flushes the buffered lines before wf is cleared; from this point
            ' Finally does not close the writer again.
            sw1.Close()
            wf = False
        Catch ex As System.Exception
            ' Prefixes the method name to the message and keeps the original as the inner
            ' exception; Finally still runs before the exception leaves the function.
            Throw New Exception("V下4CSV01 " & ex.Message, ex)
        Finally
            ' Runs only on the error path, where the normal Close was not reached. The writer must
            ' be closed before the delete below can remove the file.
            If wf = True Then
                sw1.Close()
            End If
            ' Deletes only a file this call created and left empty; an existing file is kept even
            ' when no row matched. VB's And does not short-circuit, but both operands are plain
            ' values, so that has no effect here.
            If OUTCNT = 0 And FILE_ = False Then
                If System.IO.File.Exists(pPATH) = True Then
                    System.IO.File.Delete(pPATH)
                End If
            Else
                ' Otherwise adds this call's line count to the shared TANCNT; when the file
                ' already existed and nothing matched, this adds 0.
                TANCNT += OUTCNT
            End If
            ' R is still Nothing if ExecuteSql2 threw before returning, so this check avoids a
            ' NullReferenceException during cleanup.
            If R IsNot Nothing Then
                R.Dispose()
            End If
        End Try

        ' Reached only when the Try block finished without an exception.
        V下4CSV01 = True

    End Function
End Class
End Namespace
