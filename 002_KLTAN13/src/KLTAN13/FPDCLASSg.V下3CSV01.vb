' Appends CSV records to the file at pPATH, one for each row of V03_01 that matches the given
' month, prefecture number, insurer number and insurer category, with DIV fixed at 1. V下3CSV01
' builds one SELECT by string concatenation, runs it, and turns each row into one comma-separated
' line: header fields, fixed labels, literal zeros and the VN3_ columns in a fixed order. The line
' is written in code page 932. The member counters OUTCNT and TANCNT are shared with the rest of
' the class: OUTCNT is reset and counts this call's lines, and TANCNT accumulates them across
' calls. A file that this call created and never wrote to is deleted again, and any failure inside
' the Try is rethrown wrapped with the method name.
Imports Microsoft
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports System.IO
Imports System.Text

Namespace KLTAN13
Partial Public Class FPDCLASSg
    '********************************************************************
    '　機能　：V下3 CSV出力
    '********************************************************************
    Public Function V下3CSV01(ByVal pPATH As String, ByVal g年度 As String, ByVal g年月 As String,
                                  ByVal g都道府県番号 As Integer, ByVal g保険者番号 As Integer, ByVal g保険者区分 As Integer) As Boolean
        ' The result stays False until the last statement. Because the Catch block rethrows, a
        ' call that returns normally always returns True, and failures reach the caller only as
        ' exceptions.
        V下3CSV01 = False

        ' Stays Nothing if the query throws before a reader is returned, which is why the Finally
        ' block tests it before disposing.
        Dim WW_DATAtbl As OdbcDataReader = Nothing
        ' The whole query is built in this one string. The aliases added here are the names the
        ' loop uses to read each column, so an alias and its lookup must be changed together.
        Dim W_SQLSTR As String = ""
        ' Rebuilt from empty for every row, so each row yields exactly one output line.
        Dim WW_LINEstr As String = ""
        Dim FOUND_FLAG As Boolean = False

        '○新総括表クエリー
        W_SQLSTR = "select "

        ' The six key columns come first, each with a tb1_ alias. The loop reads NENDO, TUKI, TCD,
        ' HCD, DIV and 区分 through these aliases, and the WHERE clause filters on the same columns.
        W_SQLSTR = W_SQLSTR + " tb1.NENDO As tb1_NENDO"
        W_SQLSTR = W_SQLSTR + ",tb1.TUKI As tb1_TUKI"
        W_SQLSTR = W_SQLSTR + ",tb1.TCD As tb1_TCD"
        W_SQLSTR = W_SQLSTR + ",tb1.HCD As tb1_HCD"
        W_SQLSTR = W_SQLSTR + ",tb1.DIV As tb1_DIV"
        W_SQLSTR = W_SQLSTR + ",tb1.区分 As tb1_区分"

        ' The VN3_ columns run from 101 to 229 but skip 103, 110, 112 to 114, 117, 120 and 220. In
        ' the output line, each skipped number's position is filled with a literal instead: 0 for
        ' 103, 112 to 114 and 117; the service name for 110; the subtotal label for 120; the total
        ' label for 220. This keeps the field positions in step with the column numbering.
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_101 As tb1_VN3_101"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_102 As tb1_VN3_102"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_104 As tb1_VN3_104"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_105 As tb1_VN3_105"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_106 As tb1_VN3_106"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_107 As tb1_VN3_107"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_108 As tb1_VN3_108"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_109 As tb1_VN3_109"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_111 As tb1_VN3_111"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_115 As tb1_VN3_115"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_116 As tb1_VN3_116"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_118 As tb1_VN3_118"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_119 As tb1_VN3_119"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_121 As tb1_VN3_121"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_122 As tb1_VN3_122"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_123 As tb1_VN3_123"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_124 As tb1_VN3_124"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_125 As tb1_VN3_125"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_126 As tb1_VN3_126"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_127 As tb1_VN3_127"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_128 As tb1_VN3_128"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_129 As tb1_VN3_129"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_130 As tb1_VN3_130"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_131 As tb1_VN3_131"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_132 As tb1_VN3_132"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_133 As tb1_VN3_133"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_134 As tb1_VN3_134"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_135 As tb1_VN3_135"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_136 As tb1_VN3_136"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_137 As tb1_VN3_137"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_138 As tb1_VN3_138"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_139 As tb1_VN3_139"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_140 As tb1_VN3_140"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_141 As tb1_VN3_141"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_142 As tb1_VN3_142"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_143 As tb1_VN3_143"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_144 As tb1_VN3_144"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_145 As tb1_VN3_145"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_146 As tb1_VN3_146"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_147 As tb1_VN3_147"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_148 As tb1_VN3_148"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_149 As tb1_VN3_149"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_150 As tb1_VN3_150"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_151 As tb1_VN3_151"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_152 As tb1_VN3_152"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_153 As tb1_VN3_153"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_154 As tb1_VN3_154"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_155 As tb1_VN3_155"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_156 As tb1_VN3_156"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_157 As tb1_VN3_157"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_158 As tb1_VN3_158"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_159 As tb1_VN3_159"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_160 As tb1_VN3_160"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_161 As tb1_VN3_161"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_162 As tb1_VN3_162"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_163 As tb1_VN3_163"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_164 As tb1_VN3_164"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_165 As tb1_VN3_165"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_166 As tb1_VN3_166"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_167 As tb1_VN3_167"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_168 As tb1_VN3_168"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_169 As tb1_VN3_169"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_170 As tb1_VN3_170"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_171 As tb1_VN3_171"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_172 As tb1_VN3_172"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_173 As tb1_VN3_173"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_174 As tb1_VN3_174"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_175 As tb1_VN3_175"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_176 As tb1_VN3_176"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_177 As tb1_VN3_177"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_178 As tb1_VN3_178"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_179 As tb1_VN3_179"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_180 As tb1_VN3_180"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_181 As tb1_VN3_181"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_182 As tb1_VN3_182"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_183 As tb1_VN3_183"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_184 As tb1_VN3_184"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_185 As tb1_VN3_185"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_186 As tb1_VN3_186"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_187 As tb1_VN3_187"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_188 As tb1_VN3_188"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_189 As tb1_VN3_189"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_190 As tb1_VN3_190"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_191 As tb1_VN3_191"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_192 As tb1_VN3_192"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_193 As tb1_VN3_193"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_194 As tb1_VN3_194"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_195 As tb1_VN3_195"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_196 As tb1_VN3_196"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_197 As tb1_VN3_197"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_198 As tb1_VN3_198"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_199 As tb1_VN3_199"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_200 As tb1_VN3_200"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_201 As tb1_VN3_201"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_202 As tb1_VN3_202"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_203 As tb1_VN3_203"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_204 As tb1_VN3_204"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_205 As tb1_VN3_205"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_206 As tb1_VN3_206"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_207 As tb1_VN3_207"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_208 As tb1_VN3_208"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_209 As tb1_VN3_209"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_210 As tb1_VN3_210"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_211 As tb1_VN3_211"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_212 As tb1_VN3_212"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_213 As tb1_VN3_213"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_214 As tb1_VN3_214"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_215 As tb1_VN3_215"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_216 As tb1_VN3_216"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_217 As tb1_VN3_217"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_218 As tb1_VN3_218"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_219 As tb1_VN3_219"
        ' VN3_220 is not selected; its place in the output is taken by the literal total label
        ' written just before VN3_221.
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_221 As tb1_VN3_221"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_222 As tb1_VN3_222"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_223 As tb1_VN3_223"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_224 As tb1_VN3_224"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_225 As tb1_VN3_225"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_226 As tb1_VN3_226"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_227 As tb1_VN3_227"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_228 As tb1_VN3_228"
        W_SQLSTR = W_SQLSTR + ",tb1.VN3_229 As tb1_VN3_229"
        ' All columns come from the single source V03_01, with no join, so every value in a line
        ' belongs to the same row.
        W_SQLSTR = W_SQLSTR + " from V03_01 As tb1 "
        ' Only the month string is quoted, and doubling each single quote keeps it inside the SQL
        ' literal; for example, O'X becomes 'O''X'. The three Integer parameters are appended as
        ' plain decimal text, such as TCD=13. DIV is fixed at 1, so rows with any other DIV value
        ' are never exported.
        W_SQLSTR = W_SQLSTR + "  where tb1.TUKI='" & Replace(g年月, "'", "''") & "' AND tb1.TCD=" & g都道府県番号 & " AND tb1.HCD=" & g保険者番号 & " AND tb1.DIV=1 AND tb1.区分=" & g保険者区分
        ' Several rows can match; they are written in ascending NENDO order, one line each.
        W_SQLSTR = W_SQLSTR + " ORDER BY NENDO ASC "

        V下3CSV01 = False

        ' Checked before the writer is opened, because opening with append set to True creates a
        ' missing file. The Finally block needs to know whether the file existed before this call.
        Dim W_EXISTFLAG As Boolean = File.Exists(pPATH)
        ' The same encoding is used for new and appended files, so the file stays in one encoding
        ' only if earlier writers used this code page too.
        Dim WW_FILEENCODE As Encoding = System.Text.Encoding.GetEncoding(932)            'Shift_JIS
        ' Opened outside the Try, so an invalid path or a locked file throws here unwrapped. In
        ' that case neither the Finally cleanup nor the counter update runs.
        Dim WW_FILESTREAM As New IO.StreamWriter(pPATH, True, WW_FILEENCODE)
        ' True while the writer still needs closing. The normal path clears it after closing, so
        ' the Finally block does not close the writer a second time.
        Dim OpenFlg As Boolean = True

        ' Everything from running the query to the explicit close is inside the Try. A failure
        ' there is wrapped by the Catch, and the cleanup in Finally runs afterwards.
        Try
            ' Reset so it counts only the lines written by this call. The Finally block uses it
            ' both to decide whether to delete the file and to add to TANCNT.
            OUTCNT = 0
            ' Returns a reader over the query result. This method owns the reader and disposes it
            ' in the Finally block.
            WW_DATAtbl = db.ExecuteSql2(W_SQLSTR)

            ' With no matching rows the loop is skipped: nothing is written, OUTCNT stays 0, and
            ' the file is closed empty.
            If WW_DATAtbl.HasRows = True Then
                ' Read advances to the next row and returns False after the last one, which ends
                ' the loop.
                Do Until WW_DATAtbl.Read = False
                    ' CDate throws if NENDO cannot be converted to a date. That aborts the export
                    ' through the Catch block, and any lines already written stay in the file.
                    Dim W_DATE As Date = CDate(WW_DATAtbl("tb1_NENDO"))
                    ' The reader's Object value is converted implicitly to String; a DBNull in DIV
                    ' would make that conversion throw.
                    Dim WW_DIV As String = WW_DATAtbl("tb1_DIV")
                    ' A category of 0 is written as 1; any other value is written as stored. It
                    ' feeds the data kind field, so 区分 0 gives "V13" and 区分 2 gives "V23". Since
                    ' the WHERE clause matches 区分 to g保険者区分, a 0 appears here only when the caller
                    ' passes 0.
                    Dim WW_KBN As String = If(WW_DATAtbl("tb1_区分") = 0, 1, WW_DATAtbl("tb1_区分"))

                    ' Fields are separated by commas, and text fields are wrapped in double quotes
                    ' while numeric fields are not. The header takes two characters from index 5
                    ' of the GetWareki result and four from index 5 of the GetWarekiYM result, so
                    ' those strings need at least 7 and 9 characters, or Substring throws.
                    ' Prefecture 5 is padded to 05 and insurer 7 to 007.
                    WW_LINEstr = ""
                    '1.	様式番号
                    WW_LINEstr = WW_LINEstr & """" & GetWareki(WW_DATAtbl("tb1_NENDO")).Substring(5, 2) & """"
                    '2.	調査年月
                    WW_LINEstr = WW_LINEstr & ",""" & GetWarekiYM(WW_DATAtbl("tb1_TUKI")).Substring(5, 4) & """"
                    '3.	都道府県番号
                    WW_LINEstr = WW_LINEstr & "," & Integer.Parse(WW_DATAtbl("tb1_TCD")).ToString("00")
                    '4.	保険者番号
                    WW_LINEstr = WW_LINEstr & "," & Integer.Parse(WW_DATAtbl("tb1_HCD")).ToString("000")
                    '5.	データ区分
                    WW_LINEstr = WW_LINEstr & ",""V" & WW_KBN & "3"""
                    '6.	合計区分
                    WW_LINEstr = WW_LINEstr & "," & 1
                    '7.	合計名称
                    WW_LINEstr = WW_LINEstr & ",""" & "計" & """"
                    '8.	集計対象件数
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_101")
                    '9.	事業所数
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_102")
                    '10.	夜間・早朝加算回数計
                    WW_LINEstr = WW_LINEstr & "," & 0
                    '11.	早朝加算回数
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_104")
                    '12.	夜間加算回数
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_105")
                    '13.	緊急訪問看護加算回数
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_106")
                    '14.	特別管理加算回数(Ⅰ)
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_107")
                    '15.	特別管理加算回数(Ⅱ)
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_108")
                    '16.	特別管理加算回数(神経難病等)
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_109")
                    '17.	サービス名称
                    WW_LINEstr = WW_LINEstr & "," & """" & "訪問看護" & """"
                    '18.	単位数
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_111")
                    ' Fields 19 to 21 have no source column and are always 0. After these three
                    ' zeros, the next value written is field 22.
                    WW_LINEstr = WW_LINEstr & "," & 0
                    WW_LINEstr = WW_LINEstr & "," & 0
                    WW_LINEstr = WW_LINEstr & "," & 0
                    '22.	単位数 合計
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_115")
                    '23.	費用額(点数)
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_116")
                    '24.	限度額管理対象外単位数
                    WW_LINEstr = WW_LINEstr & "," & 0
                    '25.	公費対象外単位数
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_118")
                    '26.	給付率
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_119")
                    '27.	摘要
                    WW_LINEstr = WW_LINEstr & "," & """" & "小計" & """"
                    '28.	単位数 合計
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_121")
                    '29.	費用額(点数)
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_122")
                    '30.	限度額管理対象外単位数
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_123")
                    '31.	公費対象外単位数
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_124")
                    '32.	保険分(提供分)
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_125")
                    '33.	保険分(調整分)
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_126")
                    '34.	公費分(提供分)１
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_127")
                    '35.	公費分(提供分)２
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_128")
                    '36.	公費分(提供分)３
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_129")
                    '37.	公費分(提供分)４
                    WW_LINEstr = WW_LINEstr & ",""" & WW_DATAtbl("tb1_VN3_130") & """"
                    '38.	公費分(調整分)１
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_131")
                    '39.	公費分(調整分)２
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_132")
                    '40.	公費分(調整分)３
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_133")
                    '41.	公費分(調整分)４
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_134")
                    '30.	総費用額
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_135")
                    '30.	利用者負担(提供分)
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_136")
                    '30.	利用者負担(調整分)
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_137")
                    '30.	障害者総合支援給付費(提供分)１
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_138")
                    '30.	障害者総合支援給付費(提供分)２
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_139")
                    '30.	障害者総合支援給付費(提供分)３
                    WW_LINEstr = WW_LINEstr & ",""" & WW_DATAtbl("tb1_VN3_140") & """"
                    '30.	障害者総合支援給付費(提供分)１
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_141")
                    '30.	障害者総合支援給付費(提供分)２
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_142")
                    '30.	障害者総合支援給付費(提供分)３
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_143")
                    '30.	障害者総合支援給付費(提供分)１
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_144")
                    '30.	障害者総合支援給付費(提供分)２
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_145")
                    '30.	障害者総合支援給付費(提供分)３
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_146")
                    '30.	障害者総合支援給付費(提供分)１
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_147")
                    '30.	障害者総合支援給付費(提供分)２
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_148")
                    '30.	障害者総合支援給付費(提供分)３
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_149")
                    '30.	障害者総合支援給付費(提供分)１
                    WW_LINEstr = WW_LINEstr & ",""" & WW_DATAtbl("tb1_VN3_150") & """"
                    '30.	障害者総合支援給付費(提供分)２
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_151")
                    '30.	障害者総合支援給付費(提供分)３
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_152")
                    '30.	障害者総合支援給付費(提供分)１
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_153")
                    '30.	障害者総合支援給付費(提供分)２
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_154")
                    '30.	障害者総合支援給付費(提供分)３
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_155")
                    '30.	障害者総合支援給付費(提供分)１
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_156")
                    '30.	障害者総合支援給付費(提供分)２
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_157")
                    '30.	障害者総合支援給付費(提供分)３
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_158")
                    '30.	障害者総合支援給付費(提供分)１
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_159")
                    '30.	障害者総合支援給付費(提供分)２
                    WW_LINEstr = WW_LINEstr & ",""" & WW_DATAtbl("tb1_VN3_160") & """"
                    '30.	障害者総合支援給付費(提供分)３
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_161")
                    '30.	障害者総合支援給付費(提供分)１
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_162")
                    '30.	障害者総合支援給付費(提供分)２
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_163")
                    '30.	障害者総合支援給付費(提供分)３
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_164")
                    '30.	障害者総合支援給付費(提供分)４
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_165")
                    '30.	障害者総合支援給付費(提供分)５
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_166")
                    '30.	障害者総合支援給付費(提供分)６
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_167")
                    '30.	障害者総合支援給付費(提供分)７
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_168")
                    '30.	障害者総合支援給付費(調整分)１
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_169")
                    '30.	障害者総合支援給付費(調整分)２
                    WW_LINEstr = WW_LINEstr & ",""" & WW_DATAtbl("tb1_VN3_170") & """"
                    '30.	障害者総合支援給付費(調整分)３
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_171")
                    '30.	障害者総合支援給付費(調整分)４
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_172")
                    '30.	障害者総合支援給付費(調整分)５
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_173")
                    '30.	障害者総合支援給付費(調整分)６
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_174")
                    '30.	障害者総合支援給付費(調整分)７
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_175")
                    '30.	障害者総合支援給付費(調整分)８
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_176")
                    '30.	障害者総合支援給付費(調整分)９
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_177")
                    '30.	障害者総合支援給付費(調整分)１０
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_178")
                    '30.	障害者総合支援給付費(調整分)１１
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_179")
                    '30.	障害者総合支援給付費(調整分)１２
                    WW_LINEstr = WW_LINEstr & ",""" & WW_DATAtbl("tb1_VN3_180") & """"
                    '30.	障害者総合支援給付費(調整分)１３
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_181")
                    '30.	障害者総合支援給付費(調整分)１４
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_182")
                    '30.	障害者総合支援給付費(調整分)１５
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_183")
                    '30.	障害者総合支援給付費(調整分)１６
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_184")
                    '30.	障害者総合支援給付費(調整分)１７
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_185")
                    '30.	障害者総合支援給付費(調整分)１８
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_186")
                    '30.	障害者総合支援給付費(調整分)１９
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_187")
                    '30.	障害者総合支援給付費(調整分)２０
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_188")
                    '30.	障害者総合支援給付費(調整分)２１
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_189")
                    '30.	障害者総合支援給付費(調整分)２２
                    WW_LINEstr = WW_LINEstr & ",""" & WW_DATAtbl("tb1_VN3_190") & """"
                    '30.	障害者総合支援給付費(調整分)２３
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_191")
                    '30.	障害者総合支援給付費(調整分)２４
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_192")
                    '30.	障害者総合支援給付費(調整分)２５
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_193")
                    '30.	障害者総合支援給付費(調整分)２６
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_194")
                    '30.	障害者総合支援給付費(調整分)２７
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_195")
                    '30.	障害者総合支援給付費(調整分)２８
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_196")
                    '30.	障害者総合支援給付費(調整分)２９
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_197")
                    '30.	障害者総合支援給付費(調整分)３０
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_198")
                    '30.	障害者総合支援給付費(調整分)３１
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_199")
                    '30.	障害者総合支援給付費(調整分)１
                    WW_LINEstr = WW_LINEstr & ",""" & WW_DATAtbl("tb1_VN3_200") & """"
                    '30.	障害者総合支援給付費(調整分)２
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_201")
                    '30.	障害者総合支援給付費(調整分)３
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_202")
                    '30.	障害者総合支援給付費(調整分)４
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_203")
                    '30.	障害者総合支援給付費(調整分)５
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_204")
                    '30.	障害者総合支援給付費(調整分)６
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_205")
                    '30.	障害者総合支援給付費(調整分)７
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_206")
                    '30.	障害者総合支援給付費(提供分)１
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_207")
                    '30.	障害者総合支援給付費(提供分)２
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_208")
                    '30.	障害者総合支援給付費(提供分)３
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_209")
                    '30.	障害者総合支援給付費(提供分)１
                    WW_LINEstr = WW_LINEstr & ",""" & WW_DATAtbl("tb1_VN3_210") & """"
                    '30.	障害者総合支援給付費(提供分)２
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_211")
                    '30.	障害者総合支援給付費(提供分)３
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_212")
                    '30.	障害者総合支援給付費(提供分)４
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_213")
                    '30.	障害者総合支援給付費(提供分)５
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_214")
                    '30.	障害者総合支援給付費(提供分)６
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_215")
                    '30.	障害者総合支援給付費(提供分)７
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_216")
                    '30.	障害者総合支援給付費(調整分)１
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_217")
                    '30.	障害者総合支援給付費(調整分)２
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_218")
                    '30.	障害者総合支援給付費(調整分)３
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_219")
                    '40.	合計名称
                    WW_LINEstr = WW_LINEstr & "," & """" & "合計" & """"
                    '8.	集計対象件数
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_221")
                    '9.	事業所数
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_222")
                    '10.	夜間・早朝加算回数計
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_223")
                    '11.	早朝加算回数
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_224")
                    '12.	夜間加算回数
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_225")
                    '13.	緊急訪問看護加算回数
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_226")
                    '14.	特別管理加算回数(Ⅰ)
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_227")
                    '15.	特別管理加算回数(Ⅱ)
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_228")
                    '16.	特別管理加算回数(神経難病等)
                    WW_LINEstr = WW_LINEstr & "," & WW_DATAtbl("tb1_VN3_229")

                    ' Every tenth value from VN3_130 to VN3_210 is wrapped in double quotes, while
                    ' its neighbours are not. The finished line passes through CNM_CUT and is
                    ' written with the writer's line terminator. Lines are buffered by the writer
                    ' until it is flushed or closed.
                    WW_FILESTREAM.WriteLine(CNM_CUT(WW_LINEstr))
                    ' Counted only after the write returns, so a row that fails while being built
                    ' or written is not included.
                    OUTCNT += 1

                Loop
            End If

            ' Closing flushes the buffered lines and releases the file. This has to happen before
            ' the Finally block checks or deletes the file.
            WW_FILESTREAM.Close()
            ' Cleared only after a successful close, so the Finally block knows the writer is
            ' already closed.
            OpenFlg = False

        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original exception as
            ' InnerException. The Finally block still runs before the exception leaves, so the
            ' writer is closed and TANCNT is updated first.
            Throw New Exception("V下3CSV01 " & ex.Message, ex)
        Finally
            ' OpenFlg is still True here only when an exception skipped the normal close. The
            ' writer must be closed here before File.Delete, which fails on a file that is still
            ' held open.
            If OpenFlg = True Then
                WW_FILESTREAM.Close()
            End If
            ' Deletes only a file that this call created and left with no lines. For example, if
            ' pPATH is absent and the query returns no rows, the writer has created an empty file,
            ' and it is removed. If the file existed before, it is kept even when nothing was
            ' appended. And evaluates all three operands, so File.Exists is called every time.
            If OUTCNT = 0 And W_EXISTFLAG = False And File.Exists(pPATH) = True Then
                File.Delete(pPATH)
            Else
                ' Adds this call's lines to the running total; for example, TANCNT 5 before a call
                ' that writes 3 lines becomes 8. This also runs after a failure, counting the
                ' lines written before it, and adds 0 when nothing was written to a file that
                ' already existed.
                TANCNT += OUTCNT
            End If
            ' Disposed on both the success and failure paths, and skipped when the query threw
            ' before a reader was assigned.
            If WW_DATAtbl IsNot Nothing Then
                WW_DATAtbl.Dispose()
            End If
        End Try

        ' Reached only when no exception was raised, whether or not any line was written, so True
        ' does not mean that rows were found.
        V下3CSV01 = True

    End Function

End Class
End Namespace
