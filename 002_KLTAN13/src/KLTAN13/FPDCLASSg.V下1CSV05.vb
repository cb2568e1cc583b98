' Writes one CSV line for each row of V01_01 that matches a given month, prefecture number,
' insurer number and insurer kind, with DIV fixed at 4. Lines are appended to the file at pPATH in
' code page 932. V下1CSV05 builds a single SELECT and reads it through db.ExecuteSql2. Each row
' becomes a fixed-layout record of header fields, data columns, quoted label columns and zero
' placeholders, and each record is passed through CNM_CUT before it is written. The shared counter
' OUTCNT is reset here and counts this call's lines, and TANCNT adds those counts up across calls.
' Because the writer appends, several calls can fill one file, but a file this call created is
' deleted again if it got no lines.
Imports System.IO
Imports System.Text
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSg

    '---------------------------------------------------------------------------
    '   内容：Ｖ１−　訪問看護情報、訪問介護看護情報事業所別事業所分CSV作成
    '   引数：pPATH     :保存パス
    '       　g年度      :作成年度
    '       　g年月      :作成年月
    '       　g都道府県番号  :作成都道府県番号
    '       　g保険者番号  :作成保険者番号
    '       　g保険者区分  :作成保険者区分
    '   戻値：       :True=作成, False=エラー
    '---------------------------------------------------------------------------
    Public Function V下1CSV05(ByVal pPATH As String, ByVal g年度 As String, ByVal g年月 As String, ByVal g都道府県番号 As Integer, ByVal g保険者番号 As Integer, ByVal g保険者区分 As Integer) As Boolean

        ' Starts as Nothing so the Finally block can tell whether the query ever returned a reader
        ' that needs disposing.
        Dim dr As OdbcDataReader = Nothing

        Dim strSQLn As String = ""
        ' True while the writer is open and the normal close has not yet run, so the Finally block
        ' closes it only when the Try exits early.
        Dim bTran As Boolean = False

        Dim bRet As Boolean = False

        Dim wk_年度 As Date
        Dim wk_大分類 As String
        ' Holds the CSV line being built for the current row and is rebuilt from scratch for each
        ' row.
        Dim wk_事業所計 As String = ""

        ' Records whether the file existed before this call, which the Finally block needs because
        ' opening the writer creates a missing file.
        Dim bExist As Boolean = False
        Dim sw As StreamWriter
        ' Code page 932 is the Japanese Shift_JIS-based encoding, so the labels 計, 訪問看護, 小計 and 合計
        ' are written as multi-byte text in that encoding.
        Dim enc As Encoding = System.Text.Encoding.GetEncoding(932)

        strSQLn = ""
        ' The SQL is assembled by concatenation, and every selected column gets a tb1_ alias,
        ' which is the name the reader uses to fetch it below.
        strSQLn = "select "
        strSQLn = strSQLn & " tb1.NENDO As tb1_NENDO"
        strSQLn = strSQLn & ",tb1.TUKI As tb1_TUKI"
        strSQLn = strSQLn & ",tb1.TCD As tb1_TCD"
        strSQLn = strSQLn & ",tb1.HCD As tb1_HCD"
        strSQLn = strSQLn & ",tb1.DIV As tb1_DIV"
        strSQLn = strSQLn & ",tb1.区分 As tb1_区分"
        ' Selects VN1_101 through VN1_229 except 103, 110, 112 to 114, 117, 120 and 220, whose
        ' places in the output are filled with literal zeros or labels instead.
        strSQLn = strSQLn & ",tb1.VN1_101 As tb1_VN1_101"
        strSQLn = strSQLn & ",tb1.VN1_102 As tb1_VN1_102"
        strSQLn = strSQLn & ",tb1.VN1_104 As tb1_VN1_104"
        strSQLn = strSQLn & ",tb1.VN1_105 As tb1_VN1_105"
        strSQLn = strSQLn & ",tb1.VN1_106 As tb1_VN1_106"
        strSQLn = strSQLn & ",tb1.VN1_107 As tb1_VN1_107"
        strSQLn = strSQLn & ",tb1.VN1_108 As tb1_VN1_108"
        strSQLn = strSQLn & ",tb1.VN1_109 As tb1_VN1_109"
        strSQLn = strSQLn & ",tb1.VN1_111 As tb1_VN1_111"
        strSQLn = strSQLn & ",tb1.VN1_115 As tb1_VN1_115"
        strSQLn = strSQLn & ",tb1.VN1_116 As tb1_VN1_116"
        strSQLn = strSQLn & ",tb1.VN1_118 As tb1_VN1_118"
        strSQLn = strSQLn & ",tb1.VN1_119 As tb1_VN1_119"
        strSQLn = strSQLn & ",tb1.VN1_121 As tb1_VN1_121"
        strSQLn = strSQLn & ",tb1.VN1_122 As tb1_VN1_122"
        strSQLn = strSQLn & ",tb1.VN1_123 As tb1_VN1_123"
        strSQLn = strSQLn & ",tb1.VN1_124 As tb1_VN1_124"
        strSQLn = strSQLn & ",tb1.VN1_125 As tb1_VN1_125"
        strSQLn = strSQLn & ",tb1.VN1_126 As tb1_VN1_126"
        strSQLn = strSQLn & ",tb1.VN1_127 As tb1_VN1_127"
        strSQLn = strSQLn & ",tb1.VN1_128 As tb1_VN1_128"
        strSQLn = strSQLn & ",tb1.VN1_129 As tb1_VN1_129"
        strSQLn = strSQLn & ",tb1.VN1_130 As tb1_VN1_130"
        strSQLn = strSQLn & ",tb1.VN1_131 As tb1_VN1_131"
        strSQLn = strSQLn & ",tb1.VN1_132 As tb1_VN1_132"
        strSQLn = strSQLn & ",tb1.VN1_133 As tb1_VN1_133"
        strSQLn = strSQLn & ",tb1.VN1_134 As tb1_VN1_134"
        strSQLn = strSQLn & ",tb1.VN1_135 As tb1_VN1_135"
        strSQLn = strSQLn & ",tb1.VN1_136 As tb1_VN1_136"
        strSQLn = strSQLn & ",tb1.VN1_137 As tb1_VN1_137"
        strSQLn = strSQLn & ",tb1.VN1_138 As tb1_VN1_138"
        strSQLn = strSQLn & ",tb1.VN1_139 As tb1_VN1_139"
        strSQLn = strSQLn & ",tb1.VN1_140 As tb1_VN1_140"
        strSQLn = strSQLn & ",tb1.VN1_141 As tb1_VN1_141"
        strSQLn = strSQLn & ",tb1.VN1_142 As tb1_VN1_142"
        strSQLn = strSQLn & ",tb1.VN1_143 As tb1_VN1_143"
        strSQLn = strSQLn & ",tb1.VN1_144 As tb1_VN1_144"
        strSQLn = strSQLn & ",tb1.VN1_145 As tb1_VN1_145"
        strSQLn = strSQLn & ",tb1.VN1_146 As tb1_VN1_146"
        strSQLn = strSQLn & ",tb1.VN1_147 As tb1_VN1_147"
        strSQLn = strSQLn & ",tb1.VN1_148 As tb1_VN1_148"
        strSQLn = strSQLn & ",tb1.VN1_149 As tb1_VN1_149"
        strSQLn = strSQLn & ",tb1.VN1_150 As tb1_VN1_150"
        strSQLn = strSQLn & ",tb1.VN1_151 As tb1_VN1_151"
        strSQLn = strSQLn & ",tb1.VN1_152 As tb1_VN1_152"
        strSQLn = strSQLn & ",tb1.VN1_153 As tb1_VN1_153"
        strSQLn = strSQLn & ",tb1.VN1_154 As tb1_VN1_154"
        strSQLn = strSQLn & ",tb1.VN1_155 As tb1_VN1_155"
        strSQLn = strSQLn & ",tb1.VN1_156 As tb1_VN1_156"
        strSQLn = strSQLn & ",tb1.VN1_157 As tb1_VN1_157"
        strSQLn = strSQLn & ",tb1.VN1_158 As tb1_VN1_158"
        strSQLn = strSQLn & ",tb1.VN1_159 As tb1_VN1_159"
        strSQLn = strSQLn & ",tb1.VN1_160 As tb1_VN1_160"
        strSQLn = strSQLn & ",tb1.VN1_161 As tb1_VN1_161"
        strSQLn = strSQLn & ",tb1.VN1_162 As tb1_VN1_162"
        strSQLn = strSQLn & ",tb1.VN1_163 As tb1_VN1_163"
        strSQLn = strSQLn & ",tb1.VN1_164 As tb1_VN1_164"
        strSQLn = strSQLn & ",tb1.VN1_165 As tb1_VN1_165"
        strSQLn = strSQLn & ",tb1.VN1_166 As tb1_VN1_166"
        strSQLn = strSQLn & ",tb1.VN1_167 As tb1_VN1_167"
        strSQLn = strSQLn & ",tb1.VN1_168 As tb1_VN1_168"
        strSQLn = strSQLn & ",tb1.VN1_169 As tb1_VN1_169"
        strSQLn = strSQLn & ",tb1.VN1_170 As tb1_VN1_170"
        strSQLn = strSQLn & ",tb1.VN1_171 As tb1_VN1_171"
        strSQLn = strSQLn & ",tb1.VN1_172 As tb1_VN1_172"
        strSQLn = strSQLn & ",tb1.VN1_173 As tb1_VN1_173"
        strSQLn = strSQLn & ",tb1.VN1_174 As tb1_VN1_174"
        strSQLn = strSQLn & ",tb1.VN1_175 As tb1_VN1_175"
        strSQLn = strSQLn & ",tb1.VN1_176 As tb1_VN1_176"
        strSQLn = strSQLn & ",tb1.VN1_177 As tb1_VN1_177"
        strSQLn = strSQLn & ",tb1.VN1_178 As tb1_VN1_178"
        strSQLn = strSQLn & ",tb1.VN1_179 As tb1_VN1_179"
        strSQLn = strSQLn & ",tb1.VN1_180 As tb1_VN1_180"
        strSQLn = strSQLn & ",tb1.VN1_181 As tb1_VN1_181"
        strSQLn = strSQLn & ",tb1.VN1_182 As tb1_VN1_182"
        strSQLn = strSQLn & ",tb1.VN1_183 As tb1_VN1_183"
        strSQLn = strSQLn & ",tb1.VN1_184 As tb1_VN1_184"
        strSQLn = strSQLn & ",tb1.VN1_185 As tb1_VN1_185"
        strSQLn = strSQLn & ",tb1.VN1_186 As tb1_VN1_186"
        strSQLn = strSQLn & ",tb1.VN1_187 As tb1_VN1_187"
        strSQLn = strSQLn & ",tb1.VN1_188 As tb1_VN1_188"
        strSQLn = strSQLn & ",tb1.VN1_189 As tb1_VN1_189"
        strSQLn = strSQLn & ",tb1.VN1_190 As tb1_VN1_190"
        strSQLn = strSQLn & ",tb1.VN1_191 As tb1_VN1_191"
        strSQLn = strSQLn & ",tb1.VN1_192 As tb1_VN1_192"
        strSQLn = strSQLn & ",tb1.VN1_193 As tb1_VN1_193"
        strSQLn = strSQLn & ",tb1.VN1_194 As tb1_VN1_194"
        strSQLn = strSQLn & ",tb1.VN1_195 As tb1_VN1_195"
        strSQLn = strSQLn & ",tb1.VN1_196 As tb1_VN1_196"
        strSQLn = strSQLn & ",tb1.VN1_197 As tb1_VN1_197"
        strSQLn = strSQLn & ",tb1.VN1_198 As tb1_VN1_198"
        strSQLn = strSQLn & ",tb1.VN1_199 As tb1_VN1_199"
        strSQLn = strSQLn & ",tb1.VN1_200 As tb1_VN1_200"
        strSQLn = strSQLn & ",tb1.VN1_201 As tb1_VN1_201"
        strSQLn = strSQLn & ",tb1.VN1_202 As tb1_VN1_202"
        strSQLn = strSQLn & ",tb1.VN1_203 As tb1_VN1_203"
        strSQLn = strSQLn & ",tb1.VN1_204 As tb1_VN1_204"
        strSQLn = strSQLn & ",tb1.VN1_205 As tb1_VN1_205"
        strSQLn = strSQLn & ",tb1.VN1_206 As tb1_VN1_206"
        strSQLn = strSQLn & ",tb1.VN1_207 As tb1_VN1_207"
        strSQLn = strSQLn & ",tb1.VN1_208 As tb1_VN1_208"
        strSQLn = strSQLn & ",tb1.VN1_209 As tb1_VN1_209"
        strSQLn = strSQLn & ",tb1.VN1_210 As tb1_VN1_210"
        strSQLn = strSQLn & ",tb1.VN1_211 As tb1_VN1_211"
        strSQLn = strSQLn & ",tb1.VN1_212 As tb1_VN1_212"
        strSQLn = strSQLn & ",tb1.VN1_213 As tb1_VN1_213"
        strSQLn = strSQLn & ",tb1.VN1_214 As tb1_VN1_214"
        strSQLn = strSQLn & ",tb1.VN1_215 As tb1_VN1_215"
        strSQLn = strSQLn & ",tb1.VN1_216 As tb1_VN1_216"
        strSQLn = strSQLn & ",tb1.VN1_217 As tb1_VN1_217"
        strSQLn = strSQLn & ",tb1.VN1_218 As tb1_VN1_218"
        strSQLn = strSQLn & ",tb1.VN1_219 As tb1_VN1_219"
        strSQLn = strSQLn & ",tb1.VN1_221 As tb1_VN1_221"
        strSQLn = strSQLn & ",tb1.VN1_222 As tb1_VN1_222"
        strSQLn = strSQLn & ",tb1.VN1_223 As tb1_VN1_223"
        strSQLn = strSQLn & ",tb1.VN1_224 As tb1_VN1_224"
        strSQLn = strSQLn & ",tb1.VN1_225 As tb1_VN1_225"
        strSQLn = strSQLn & ",tb1.VN1_226 As tb1_VN1_226"
        strSQLn = strSQLn & ",tb1.VN1_227 As tb1_VN1_227"
        strSQLn = strSQLn & ",tb1.VN1_228 As tb1_VN1_228"
        strSQLn = strSQLn & ",tb1.VN1_229 As tb1_VN1_229"
        strSQLn = strSQLn & " from V01_01 As tb1 "
        ' TUKI is compared as a string literal, with single quotes in g年月 doubled so they stay
        ' inside it, and the integer arguments are inserted as their numeric text. Because 区分 is
        ' filtered to g保険者区分, every row read in one call has the same 区分.
        strSQLn = strSQLn & "  where tb1.TUKI='" & Replace(g年月, "'", "''") & "' AND tb1.TCD=" & g都道府県番号 & " AND tb1.HCD=" & g保険者番号 & " AND tb1.DIV=4 AND tb1.区分=" & g保険者区分
        ' Lines are written in ascending NENDO order, and rows with the same NENDO come in
        ' whatever order the database returns them.
        strSQLn = strSQLn & " ORDER BY NENDO ASC "

        bRet = False

        'ファイル存在チェック
        bExist = System.IO.File.Exists(pPATH)

        ' The True argument opens the file in append mode, so earlier content stays and new lines
        ' go at the end. This open happens before the Try, so if it fails the exception leaves
        ' directly, and OUTCNT and TANCNT are not touched.
        sw = New StreamWriter(pPATH, True, enc)
        bTran = True

        Try
            ' OUTCNT is a shared field, so it is reset here, and the Finally block uses it to
            ' choose between deleting the file and adding to TANCNT.
            OUTCNT = 0

            ' The reader must be disposed in the Finally block whether or not the loop finishes.
            dr = db.ExecuteSql2(strSQLn)

            ' With no rows the loop is skipped, nothing is written and OUTCNT stays 0, which lets
            ' the Finally block remove a newly created empty file.
            If dr.HasRows = True Then
                'レコード取得
                Do While dr.Read = True

                    wk_年度 = dr("tb1_NENDO")
                    wk_大分類 = dr("tb1_DIV")
                    ' A 区分 of 0 is written as 1 in the record code, so 区分 0 gives "V11", 1 also
                    ' gives "V11", and 2 gives "V21".
                    Dim wk区分 As String = If(dr("tb1_区分") = 0, 1, dr("tb1_区分"))

                    wk_事業所計 = ""
                    ' Takes two characters starting at index 5 of GetWareki's result for NENDO,
                    ' wrapped in double quotes. A result shorter than seven characters makes
                    ' Substring throw, and the Catch below wraps that error.
                    wk_事業所計 = wk_事業所計 & """" & GetWareki(dr("tb1_NENDO")).Substring(5, 2) & """"
                    ' Takes four characters starting at index 5 of GetWarekiYM's result for TUKI,
                    ' also quoted, so it needs a result of at least nine characters.
                    wk_事業所計 = wk_事業所計 & ",""" & GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4) & """"

                    ' TCD is parsed from its text form and padded to at least two digits, so 7
                    ' becomes 07 and 13 stays 13. The field is not quoted.
                    wk_事業所計 = wk_事業所計 & "," & Integer.Parse(dr("tb1_TCD")).ToString("00") '"00"
                    ' HCD is padded to at least three digits, so 12 becomes 012 and 5 becomes 005.
                    wk_事業所計 = wk_事業所計 & "," & Integer.Parse(dr("tb1_HCD")).ToString("000")  '"000"

                    ' The record code is quoted and built as V, then wk区分, then 1.
                    wk_事業所計 = wk_事業所計 & ",""V" & wk区分 & "1"""
                    ' Field six is always the unquoted number 5, and the label 計 follows it as
                    ' field seven.
                    wk_事業所計 = wk_事業所計 & "," & 5  '事業所計
                    wk_事業所計 = wk_事業所計 & ",""計"""
                    ' From here positions 101 to 229 follow in order, one field each, giving 129
                    ' data fields after the 7 header fields and 136 fields per line. Unselected
                    ' positions get a zero or a label so that later values keep their places.
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_101")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_102")
                    ' Position 103 has no selected column, so a literal 0 keeps the field count.
                    wk_事業所計 = wk_事業所計 & "," & 0
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_104")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_105")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_106")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_107")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_108")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_109")
                    ' Position 110 holds the fixed quoted label 訪問看護 instead of a column value.
                    wk_事業所計 = wk_事業所計 & ",""訪問看護"""
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_111")
                    ' Positions 112, 113 and 114 are zero placeholders, and position 117 below is
                    ' one too.
                    wk_事業所計 = wk_事業所計 & "," & 0
                    wk_事業所計 = wk_事業所計 & "," & 0
                    wk_事業所計 = wk_事業所計 & "," & 0
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_115")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_116")
                    wk_事業所計 = wk_事業所計 & "," & 0
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_118")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_119")
                    ' Position 120 holds the quoted label 小計.
                    wk_事業所計 = wk_事業所計 & ",""小計"""
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_121")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_122")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_123")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_124")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_125")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_126")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_127")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_128")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_129")
                    ' Every tenth column from 130 through 210 is wrapped in double quotes, while
                    ' the columns between them are written unquoted.
                    wk_事業所計 = wk_事業所計 & ",""" & dr("tb1_VN1_130") & """"
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_131")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_132")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_133")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_134")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_135")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_136")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_137")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_138")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_139")
                    wk_事業所計 = wk_事業所計 & ",""" & dr("tb1_VN1_140") & """"

                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_141")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_142")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_143")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_144")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_145")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_146")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_147")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_148")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_149")
                    wk_事業所計 = wk_事業所計 & ",""" & dr("tb1_VN1_150") & """"

                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_151")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_152")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_153")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_154")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_155")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_156")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_157")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_158")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_159")
                    wk_事業所計 = wk_事業所計 & ",""" & dr("tb1_VN1_160") & """"

                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_161")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_162")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_163")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_164")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_165")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_166")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_167")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_168")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_169")
                    wk_事業所計 = wk_事業所計 & ",""" & dr("tb1_VN1_170") & """"

                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_171")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_172")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_173")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_174")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_175")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_176")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_177")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_178")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_179")
                    wk_事業所計 = wk_事業所計 & ",""" & dr("tb1_VN1_180") & """"

                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_181")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_182")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_183")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_184")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_185")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_186")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_187")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_188")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_189")
                    wk_事業所計 = wk_事業所計 & ",""" & dr("tb1_VN1_190") & """"

                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_191")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_192")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_193")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_194")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_195")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_196")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_197")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_198")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_199")
                    wk_事業所計 = wk_事業所計 & ",""" & dr("tb1_VN1_200") & """"

                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_201")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_202")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_203")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_204")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_205")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_206")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_207")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_208")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_209")
                    wk_事業所計 = wk_事業所計 & ",""" & dr("tb1_VN1_210") & """"

                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_211")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_212")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_213")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_214")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_215")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_216")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_217")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_218")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_219")
                    ' Position 220 holds the quoted label 合計, and columns 221 to 229 end the line.
                    wk_事業所計 = wk_事業所計 & ",""合計"""

                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_221")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_222")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_223")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_224")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_225")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_226")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_227")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_228")
                    wk_事業所計 = wk_事業所計 & "," & dr("tb1_VN1_229")

                    ' The whole line passes through CNM_CUT before it is written, and WriteLine
                    ' adds the line break.
                    sw.WriteLine(CNM_CUT(wk_事業所計))

                    ' Counts only lines actually written, so a failure mid-loop leaves OUTCNT at
                    ' the number of lines already in the file.
                    OUTCNT = OUTCNT + 1
                Loop

            End If

            ' The normal close flushes buffered output to disk before bTran is cleared.
            sw.Close()

            bTran = False

        Catch ex As Exception
            ' The original exception is kept as the inner exception, and the method name is put in
            ' front of its message. The Finally block still runs before the new exception leaves
            ' the method.
            Throw New Exception("V下1CSV05 " & ex.Message, ex)
        Finally
            ' Reached with bTran True only when an exception ended the Try before the normal
            ' close, so the writer is closed exactly once on either path.
            If bTran = True Then
                sw.Close()
            End If

            ' The file is deleted only when all three hold: no lines were written, the file did
            ' not exist beforehand, and it exists now, meaning the append open alone created it. A
            ' file that already existed is kept even with zero lines. VB's And evaluates all three
            ' operands.
            If OUTCNT = 0 And bExist = False And System.IO.File.Exists(pPATH) Then
                System.IO.File.Delete(pPATH)
            Else
                ' Otherwise OUTCNT is added to the running total TANCNT. This also happens after
                ' an exception that came once some lines were written, and it adds 0 for a file
                ' that already existed and got no new lines.
                TANCNT = TANCNT + OUTCNT
            End If
            'リーダークローズ
            If dr IsNot Nothing Then
                ' dr is still Nothing if the query was never run or ExecuteSql2 threw, and that
                ' case is skipped here.
                dr.Dispose()
            End If
        End Try

        ' Reached only when no exception was raised, so the function returns True on completion,
        ' and failures reach the caller as exceptions rather than as False.
        bRet = True
        Return bRet

    End Function

End Class
End Namespace
