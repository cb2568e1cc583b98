' Appends one CSV line per matching row of V03_01 to a Shift_JIS text file. The rows are those
' with DIV 4 for a given month, prefecture code, insurer code and category. The single function in
' this part of FPDCLASSg builds the query text, runs it through db.ExecuteSql2 and turns each row
' into a line of fixed layout: header fields converted by GetWareki/GetWarekiYM, the stored values
' in column order, and fixed zeros and text labels in some slots. Each line is passed through
' CNM_CUT before it is written. The class fields OUTCNT and TANCNT are shared state: OUTCNT is
' reset and counts lines on every call, and it is added to TANCNT unless the call created a file
' that stayed empty, in which case that file is deleted.
Option Explicit On
Imports System.IO
Imports System.Text
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSg
    ''' <summary>
    ''' Filters on g年月, g都道府県番号, g保険者番号 and g保険者区分, appends the resulting lines to pPATH, and
    ''' returns True once the rows are written and the file is closed; any failure is rethrown with
    ''' the function name in front of its message rather than returned as False.
    ''' </summary>
    Function V下3CSV04(pPATH As String, g年度 As String, g年月 As String, g都道府県番号 As Integer, g保険者番号 As Integer, g保険者区分 As Integer) As Boolean
        Dim RS As OdbcDataReader = Nothing
        Dim SQL As String = ""

        ' The select list aliases every column as tb1_<name>, and the row formatting below reads
        ' fields only through those aliases, so a column added here must be read under the same
        ' alias to reach the output.
        SQL = "select "
        SQL &= " tb1.NENDO As tb1_NENDO"
        SQL &= ",tb1.TUKI As tb1_TUKI"
        SQL &= ",tb1.TCD As tb1_TCD"
        SQL &= ",tb1.HCD As tb1_HCD"
        SQL &= ",tb1.DIV As tb1_DIV"
        SQL &= ",tb1.区分 As tb1_区分"
        SQL &= ",tb1.VN3_101 As tb1_VN3_101"
        SQL &= ",tb1.VN3_102 As tb1_VN3_102"
        SQL &= ",tb1.VN3_104 As tb1_VN3_104"
        SQL &= ",tb1.VN3_105 As tb1_VN3_105"
        SQL &= ",tb1.VN3_106 As tb1_VN3_106"
        SQL &= ",tb1.VN3_107 As tb1_VN3_107"
        SQL &= ",tb1.VN3_108 As tb1_VN3_108"
        SQL &= ",tb1.VN3_109 As tb1_VN3_109"
        SQL &= ",tb1.VN3_111 As tb1_VN3_111"
        SQL &= ",tb1.VN3_115 As tb1_VN3_115"
        SQL &= ",tb1.VN3_116 As tb1_VN3_116"
        SQL &= ",tb1.VN3_118 As tb1_VN3_118"
        SQL &= ",tb1.VN3_119 As tb1_VN3_119"
        SQL &= ",tb1.VN3_121 As tb1_VN3_121"
        SQL &= ",tb1.VN3_122 As tb1_VN3_122"
        SQL &= ",tb1.VN3_123 As tb1_VN3_123"
        SQL &= ",tb1.VN3_124 As tb1_VN3_124"
        SQL &= ",tb1.VN3_125 As tb1_VN3_125"
        SQL &= ",tb1.VN3_126 As tb1_VN3_126"
        SQL &= ",tb1.VN3_127 As tb1_VN3_127"
        SQL &= ",tb1.VN3_128 As tb1_VN3_128"
        SQL &= ",tb1.VN3_129 As tb1_VN3_129"
        SQL &= ",tb1.VN3_130 As tb1_VN3_130"
        SQL &= ",tb1.VN3_131 As tb1_VN3_131"
        SQL &= ",tb1.VN3_132 As tb1_VN3_132"
        SQL &= ",tb1.VN3_133 As tb1_VN3_133"
        SQL &= ",tb1.VN3_134 As tb1_VN3_134"
        SQL &= ",tb1.VN3_135 As tb1_VN3_135"
        SQL &= ",tb1.VN3_136 As tb1_VN3_136"
        SQL &= ",tb1.VN3_137 As tb1_VN3_137"
        SQL &= ",tb1.VN3_138 As tb1_VN3_138"
        SQL &= ",tb1.VN3_139 As tb1_VN3_139"
        SQL &= ",tb1.VN3_140 As tb1_VN3_140"
        SQL &= ",tb1.VN3_141 As tb1_VN3_141"
        SQL &= ",tb1.VN3_142 As tb1_VN3_142"
        SQL &= ",tb1.VN3_143 As tb1_VN3_143"
        SQL &= ",tb1.VN3_144 As tb1_VN3_144"
        SQL &= ",tb1.VN3_145 As tb1_VN3_145"
        SQL &= ",tb1.VN3_146 As tb1_VN3_146"
        SQL &= ",tb1.VN3_147 As tb1_VN3_147"
        SQL &= ",tb1.VN3_148 As tb1_VN3_148"
        SQL &= ",tb1.VN3_149 As tb1_VN3_149"
        SQL &= ",tb1.VN3_150 As tb1_VN3_150"
        SQL &= ",tb1.VN3_151 As tb1_VN3_151"
        SQL &= ",tb1.VN3_152 As tb1_VN3_152"
        SQL &= ",tb1.VN3_153 As tb1_VN3_153"
        SQL &= ",tb1.VN3_154 As tb1_VN3_154"
        SQL &= ",tb1.VN3_155 As tb1_VN3_155"
        SQL &= ",tb1.VN3_156 As tb1_VN3_156"
        SQL &= ",tb1.VN3_157 As tb1_VN3_157"
        SQL &= ",tb1.VN3_158 As tb1_VN3_158"
        SQL &= ",tb1.VN3_159 As tb1_VN3_159"
        SQL &= ",tb1.VN3_160 As tb1_VN3_160"
        SQL &= ",tb1.VN3_161 As tb1_VN3_161"
        SQL &= ",tb1.VN3_162 As tb1_VN3_162"
        SQL &= ",tb1.VN3_163 As tb1_VN3_163"
        SQL &= ",tb1.VN3_164 As tb1_VN3_164"
        SQL &= ",tb1.VN3_165 As tb1_VN3_165"
        SQL &= ",tb1.VN3_166 As tb1_VN3_166"
        SQL &= ",tb1.VN3_167 As tb1_VN3_167"
        SQL &= ",tb1.VN3_168 As tb1_VN3_168"
        SQL &= ",tb1.VN3_169 As tb1_VN3_169"
        SQL &= ",tb1.VN3_170 As tb1_VN3_170"
        SQL &= ",tb1.VN3_171 As tb1_VN3_171"
        SQL &= ",tb1.VN3_172 As tb1_VN3_172"
        SQL &= ",tb1.VN3_173 As tb1_VN3_173"
        SQL &= ",tb1.VN3_174 As tb1_VN3_174"
        SQL &= ",tb1.VN3_175 As tb1_VN3_175"
        SQL &= ",tb1.VN3_176 As tb1_VN3_176"
        SQL &= ",tb1.VN3_177 As tb1_VN3_177"
        SQL &= ",tb1.VN3_178 As tb1_VN3_178"
        SQL &= ",tb1.VN3_179 As tb1_VN3_179"
        SQL &= ",tb1.VN3_180 As tb1_VN3_180"
        SQL &= ",tb1.VN3_181 As tb1_VN3_181"
        SQL &= ",tb1.VN3_182 As tb1_VN3_182"
        SQL &= ",tb1.VN3_183 As tb1_VN3_183"
        SQL &= ",tb1.VN3_184 As tb1_VN3_184"
        SQL &= ",tb1.VN3_185 As tb1_VN3_185"
        SQL &= ",tb1.VN3_186 As tb1_VN3_186"
        SQL &= ",tb1.VN3_187 As tb1_VN3_187"
        SQL &= ",tb1.VN3_188 As tb1_VN3_188"
        SQL &= ",tb1.VN3_189 As tb1_VN3_189"
        SQL &= ",tb1.VN3_190 As tb1_VN3_190"
        SQL &= ",tb1.VN3_191 As tb1_VN3_191"
        SQL &= ",tb1.VN3_192 As tb1_VN3_192"
        SQL &= ",tb1.VN3_193 As tb1_VN3_193"
        SQL &= ",tb1.VN3_194 As tb1_VN3_194"
        SQL &= ",tb1.VN3_195 As tb1_VN3_195"
        SQL &= ",tb1.VN3_196 As tb1_VN3_196"
        SQL &= ",tb1.VN3_197 As tb1_VN3_197"
        SQL &= ",tb1.VN3_198 As tb1_VN3_198"
        SQL &= ",tb1.VN3_199 As tb1_VN3_199"
        SQL &= ",tb1.VN3_200 As tb1_VN3_200"
        SQL &= ",tb1.VN3_201 As tb1_VN3_201"
        SQL &= ",tb1.VN3_202 As tb1_VN3_202"
        SQL &= ",tb1.VN3_203 As tb1_VN3_203"
        SQL &= ",tb1.VN3_204 As tb1_VN3_204"
        SQL &= ",tb1.VN3_205 As tb1_VN3_205"
        SQL &= ",tb1.VN3_206 As tb1_VN3_206"
        SQL &= ",tb1.VN3_207 As tb1_VN3_207"
        SQL &= ",tb1.VN3_208 As tb1_VN3_208"
        SQL &= ",tb1.VN3_209 As tb1_VN3_209"
        SQL &= ",tb1.VN3_210 As tb1_VN3_210"
        SQL &= ",tb1.VN3_211 As tb1_VN3_211"
        SQL &= ",tb1.VN3_212 As tb1_VN3_212"
        SQL &= ",tb1.VN3_213 As tb1_VN3_213"
        SQL &= ",tb1.VN3_214 As tb1_VN3_214"
        SQL &= ",tb1.VN3_215 As tb1_VN3_215"
        SQL &= ",tb1.VN3_216 As tb1_VN3_216"
        SQL &= ",tb1.VN3_217 As tb1_VN3_217"
        SQL &= ",tb1.VN3_218 As tb1_VN3_218"
        SQL &= ",tb1.VN3_219 As tb1_VN3_219"
        ' VN3_220 is not selected; its slot in the output line is taken by the text label written
        ' before VN3_221.
        SQL &= ",tb1.VN3_221 As tb1_VN3_221"
        SQL &= ",tb1.VN3_222 As tb1_VN3_222"
        SQL &= ",tb1.VN3_223 As tb1_VN3_223"
        SQL &= ",tb1.VN3_224 As tb1_VN3_224"
        SQL &= ",tb1.VN3_225 As tb1_VN3_225"
        SQL &= ",tb1.VN3_226 As tb1_VN3_226"
        SQL &= ",tb1.VN3_227 As tb1_VN3_227"
        SQL &= ",tb1.VN3_228 As tb1_VN3_228"
        SQL &= ",tb1.VN3_229 As tb1_VN3_229"
        SQL &= " from V03_01 As tb1 "
        ' Only the month is text in the WHERE clause, so single quotes in it are doubled to keep
        ' the literal closed; the other three filters are Integers concatenated as digits and need
        ' no quoting.
        SQL &= "  where tb1.TUKI='" & Replace(g年月, "'", "''") & "'"
        SQL &= " AND tb1.TCD=" & g都道府県番号
        SQL &= " AND tb1.HCD=" & g保険者番号
        ' DIV is fixed at 4, which is why the line below writes the constant 4 rather than the
        ' value read from the row.
        SQL &= " AND tb1.DIV=" & 4
        SQL &= " AND tb1.区分=" & g保険者区分
        ' Rows come out in ascending NENDO order, so with several matches the lines are appended
        ' oldest year first.
        SQL &= " ORDER BY NENDO ASC "

        V下3CSV04 = False
        Dim Append As Boolean = False
        ' Checked before the StreamWriter is opened, because opening it creates the file; the
        ' Finally block relies on this to tell a file made by this call from one that was already
        ' there.
        Dim FileEx As Boolean = File.Exists(pPATH)
        ' Code page 932 is Shift_JIS, so the Japanese labels written below are stored as Shift_JIS
        ' bytes.
        Dim encSjis As Encoding = Encoding.GetEncoding(932)

        Dim writer As StreamWriter
        Dim STR As String

        ' The append flag True adds to an existing file and creates a new one otherwise, so calls
        ' with the same path build one file line by line.
        writer = New StreamWriter(pPATH, True, encSjis)
        ' Append marks the writer as still open; the Finally block closes it only while this is
        ' True, so the writer is closed once on both the success and the error path.
        Append = True

        Try
            ' OUTCNT is a class field reset on every call, so after the call it holds the lines
            ' written by this call only.
            OUTCNT = 0

            RS = db.ExecuteSql2(SQL)


            ' With no rows nothing is written and OUTCNT stays 0, which lets the Finally block
            ' remove a file that this call just created.
            If RS.HasRows = True Then
                While RS.Read = True
                    Dim w日付 As Date
                    Dim w施設種類 As String

                    w日付 = RS("tb1_NENDO")
                    w施設種類 = RS("tb1_DIV")
                    ' A category of 0 is written as 1, and any other value as it is; for example
                    ' 区分 0 gives the code "V14" below and 区分 2 gives "V24".
                    Dim w区分 As String = If(RS("tb1_区分") = 0, 1, RS("tb1_区分"))

                    STR = ""

                    ' Two characters from index 5 of the GetWareki result are used, and four from
                    ' index 5 of the GetWarekiYM result in the next line; Substring throws if
                    ' those strings are shorter, and the exception leaves through the Catch below.
                    STR = STR & """" & GetWareki(RS("tb1_NENDO")).Substring(5, 2) & """"
                    STR = STR & ",""" & GetWarekiYM(RS("tb1_TUKI")).Substring(5, 4) & """"
                    ' The codes are zero-padded to a fixed width, for example TCD 3 becomes "03"
                    ' and HCD 7 becomes "007" in the next line.
                    STR = STR & "," & Integer.Parse(RS("tb1_TCD")).ToString("00")
                    STR = STR & "," & Integer.Parse(RS("tb1_HCD")).ToString("000")
                    ' The category code is written in double quotes as V, then the category, then
                    ' the fixed DIV 4.
                    STR = STR & ",""V" & w区分 & "4"""
                    STR = STR & "," & 4
                    STR = STR & ",""計"""

                    ' From here there is one field for each number from 101 to 229, in that order,
                    ' so every line has 7 header fields plus 129 body fields, 136 in all.
                    STR = STR & "," & RS("tb1_VN3_101")
                    STR = STR & "," & RS("tb1_VN3_102")
                    ' The slots for 103, 112 to 114 and 117 are always written as 0, because those
                    ' columns are not selected.
                    STR = STR & "," & 0
                    STR = STR & "," & RS("tb1_VN3_104")
                    STR = STR & "," & RS("tb1_VN3_105")
                    STR = STR & "," & RS("tb1_VN3_106")
                    STR = STR & "," & RS("tb1_VN3_107")
                    STR = STR & "," & RS("tb1_VN3_108")
                    STR = STR & "," & RS("tb1_VN3_109")
                    ' The slots for 110 and 120 hold fixed text labels instead of data, wrapped in
                    ' double quotes like the other text fields.
                    STR = STR & ",""訪問看護"""
                    STR = STR & "," & RS("tb1_VN3_111")
                    STR = STR & "," & 0
                    STR = STR & "," & 0
                    STR = STR & "," & 0
                    STR = STR & "," & RS("tb1_VN3_115")
                    STR = STR & "," & RS("tb1_VN3_116")
                    STR = STR & "," & 0
                    STR = STR & "," & RS("tb1_VN3_118")
                    STR = STR & "," & RS("tb1_VN3_119")
                    STR = STR & ",""小計"""
                    STR = STR & "," & RS("tb1_VN3_121")
                    STR = STR & "," & RS("tb1_VN3_122")
                    STR = STR & "," & RS("tb1_VN3_123")
                    STR = STR & "," & RS("tb1_VN3_124")
                    STR = STR & "," & RS("tb1_VN3_125")
                    STR = STR & "," & RS("tb1_VN3_126")
                    STR = STR & "," & RS("tb1_VN3_127")
                    STR = STR & "," & RS("tb1_VN3_128")
                    STR = STR & "," & RS("tb1_VN3_129")
                    ' Every tenth value from 130 to 210 is written in double quotes as text, while
                    ' the values around it are written bare.
                    STR = STR & ",""" & RS("tb1_VN3_130") & """"
                    STR = STR & "," & RS("tb1_VN3_131")
                    STR = STR & "," & RS("tb1_VN3_132")
                    STR = STR & "," & RS("tb1_VN3_133")
                    STR = STR & "," & RS("tb1_VN3_134")
                    STR = STR & "," & RS("tb1_VN3_135")
                    STR = STR & "," & RS("tb1_VN3_136")
                    STR = STR & "," & RS("tb1_VN3_137")
                    STR = STR & "," & RS("tb1_VN3_138")
                    STR = STR & "," & RS("tb1_VN3_139")
                    STR = STR & ",""" & RS("tb1_VN3_140") & """"
                    STR = STR & "," & RS("tb1_VN3_141")
                    STR = STR & "," & RS("tb1_VN3_142")
                    STR = STR & "," & RS("tb1_VN3_143")
                    STR = STR & "," & RS("tb1_VN3_144")
                    STR = STR & "," & RS("tb1_VN3_145")
                    STR = STR & "," & RS("tb1_VN3_146")
                    STR = STR & "," & RS("tb1_VN3_147")
                    STR = STR & "," & RS("tb1_VN3_148")
                    STR = STR & "," & RS("tb1_VN3_149")
                    STR = STR & ",""" & RS("tb1_VN3_150") & """"
                    STR = STR & "," & RS("tb1_VN3_151")
                    STR = STR & "," & RS("tb1_VN3_152")
                    STR = STR & "," & RS("tb1_VN3_153")
                    STR = STR & "," & RS("tb1_VN3_154")
                    STR = STR & "," & RS("tb1_VN3_155")
                    STR = STR & "," & RS("tb1_VN3_156")
                    STR = STR & "," & RS("tb1_VN3_157")
                    STR = STR & "," & RS("tb1_VN3_158")
                    STR = STR & "," & RS("tb1_VN3_159")
                    STR = STR & ",""" & RS("tb1_VN3_160") & """"
                    STR = STR & "," & RS("tb1_VN3_161")
                    STR = STR & "," & RS("tb1_VN3_162")
                    STR = STR & "," & RS("tb1_VN3_163")
                    STR = STR & "," & RS("tb1_VN3_164")
                    STR = STR & "," & RS("tb1_VN3_165")
                    STR = STR & "," & RS("tb1_VN3_166")
                    STR = STR & "," & RS("tb1_VN3_167")
                    STR = STR & "," & RS("tb1_VN3_168")
                    STR = STR & "," & RS("tb1_VN3_169")
                    STR = STR & ",""" & RS("tb1_VN3_170") & """"
                    STR = STR & "," & RS("tb1_VN3_171")
                    STR = STR & "," & RS("tb1_VN3_172")
                    STR = STR & "," & RS("tb1_VN3_173")
                    STR = STR & "," & RS("tb1_VN3_174")
                    STR = STR & "," & RS("tb1_VN3_175")
                    STR = STR & "," & RS("tb1_VN3_176")
                    STR = STR & "," & RS("tb1_VN3_177")
                    STR = STR & "," & RS("tb1_VN3_178")
                    STR = STR & "," & RS("tb1_VN3_179")
                    STR = STR & ",""" & RS("tb1_VN3_180") & """"
                    STR = STR & "," & RS("tb1_VN3_181")
                    STR = STR & "," & RS("tb1_VN3_182")
                    STR = STR & "," & RS("tb1_VN3_183")
                    STR = STR & "," & RS("tb1_VN3_184")
                    STR = STR & "," & RS("tb1_VN3_185")
                    STR = STR & "," & RS("tb1_VN3_186")
                    STR = STR & "," & RS("tb1_VN3_187")
                    STR = STR & "," & RS("tb1_VN3_188")
                    STR = STR & "," & RS("tb1_VN3_189")
                    STR = STR & ",""" & RS("tb1_VN3_190") & """"
                    STR = STR & "," & RS("tb1_VN3_191")
                    STR = STR & "," & RS("tb1_VN3_192")
                    STR = STR & "," & RS("tb1_VN3_193")
                    STR = STR & "," & RS("tb1_VN3_194")
                    STR = STR & "," & RS("tb1_VN3_195")
                    STR = STR & "," & RS("tb1_VN3_196")
                    STR = STR & "," & RS("tb1_VN3_197")
                    STR = STR & "," & RS("tb1_VN3_198")
                    STR = STR & "," & RS("tb1_VN3_199")
                    STR = STR & ",""" & RS("tb1_VN3_200") & """"
                    STR = STR & "," & RS("tb1_VN3_201")
                    STR = STR & "," & RS("tb1_VN3_202")
                    STR = STR & "," & RS("tb1_VN3_203")
                    STR = STR & "," & RS("tb1_VN3_204")
                    STR = STR & "," & RS("tb1_VN3_205")
                    STR = STR & "," & RS("tb1_VN3_206")
                    STR = STR & "," & RS("tb1_VN3_207")
                    STR = STR & "," & RS("tb1_VN3_208")
                    STR = STR & "," & RS("tb1_VN3_209")
                    STR = STR & ",""" & RS("tb1_VN3_210") & """"
                    STR = STR & "," & RS("tb1_VN3_211")
                    STR = STR & "," & RS("tb1_VN3_212")
                    STR = STR & "," & RS("tb1_VN3_213")
                    STR = STR & "," & RS("tb1_VN3_214")
                    STR = STR & "," & RS("tb1_VN3_215")
                    STR = STR & "," & RS("tb1_VN3_216")
                    STR = STR & "," & RS("tb1_VN3_217")
                    STR = STR & "," & RS("tb1_VN3_218")
                    STR = STR & "," & RS("tb1_VN3_219")
                    ' The fixed label in the 220 slot keeps the last nine values, 221 to 229, at
                    ' the same positions as in the layout above.
                    STR = STR & ",""合計"""

                    STR = STR & "," & RS("tb1_VN3_221")
                    STR = STR & "," & RS("tb1_VN3_222")
                    STR = STR & "," & RS("tb1_VN3_223")
                    STR = STR & "," & RS("tb1_VN3_224")
                    STR = STR & "," & RS("tb1_VN3_225")
                    STR = STR & "," & RS("tb1_VN3_226")
                    STR = STR & "," & RS("tb1_VN3_227")
                    STR = STR & "," & RS("tb1_VN3_228")
                    STR = STR & "," & RS("tb1_VN3_229")


                    'データ書き込み
                    writer.WriteLine(CNM_CUT(STR))
                    ' OUTCNT counts lines actually written; it decides the deletion check below
                    ' and is the amount added to TANCNT.
                    OUTCNT += 1
                End While
            End If

            ' On success the writer is closed here and Append set False, so the Finally block does
            ' not close it a second time.
            writer.Close()
            Append = False

            ' The jump leaves the Try block, so Finally still runs first; only after that does
            ' execution reach SUCCESSEND and set the return value to True.
            GoTo SUCCESSEND

        Catch ex As Exception
            ' The original exception stays as InnerException, and Finally still runs before it
            ' reaches the caller.
            Throw New Exception("V下3CSV04 " & ex.Message, ex)
        Finally
            ' Reached with Append True only when an exception came before the normal Close, so the
            ' file handle is released before the file may be deleted below.
            If Append = True Then
                writer.Close()
            End If
            ' A file is deleted only if it did not exist before this call and got no lines; an
            ' existing file is left as it is, even if it is empty. In every other case this call's
            ' count is added to the running total in TANCNT.
            If OUTCNT = 0 And FileEx = False And File.Exists(pPATH) = True Then
                File.Delete(pPATH)
            Else
                TANCNT += OUTCNT
            End If
            ' RS stays Nothing if ExecuteSql2 threw, hence the check before Dispose.
            If RS IsNot Nothing Then RS.Dispose()

        End Try
SUCCESSEND:
        ' Only reached through the GoTo after Finally has run without throwing, so True means the
        ' rows were written and the file closed.
        V下3CSV04 = True
    End Function

End Class
End Namespace
