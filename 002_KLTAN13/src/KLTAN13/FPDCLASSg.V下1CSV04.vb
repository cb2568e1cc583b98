' Appends rows from V01_01 to a Shift-JIS CSV file. The rows are filtered by month, prefecture
' code, insurer code, DIV=3 and category. The method builds one SELECT, reads its rows in
' ascending NENDO order, and turns each row into one CSV line. Each line starts with a header
' part: a short era year, an era year-month, zero-padded codes, a table ID, detail number 4 and a
' label. The value columns follow, with fixed zeros and labels filling the numbered slots the
' query does not select. It shares OUTCNT and TANCNT with the rest of the class. After writing,
' the Finally block removes a file that this call created but left empty, or else adds the call's
' line count to TANCNT.
Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Data.Odbc
Imports System.Text

Namespace KLTAN13
Partial Public Class FPDCLASSg
    ''' <summary>
    ''' Integer parameters given as Nothing take the value 0, so an omitted prefecture, insurer or
    ''' category code filters on 0 in the WHERE clause. pPATH is opened in append mode, so calls
    ''' that share a path add to the same file.
    ''' </summary>
    Public Function V下1CSV04(ByVal pPATH As String, Optional ByVal g年度 As String = Nothing, Optional ByVal g年月 As String = Nothing, _
                          Optional ByVal g都道府県番号 As Integer = Nothing, Optional ByVal g保険者番号 As Integer = Nothing, Optional ByVal g保険者区分 As Integer = Nothing) As Boolean

        ' drSEL is declared outside the Try so the Finally block can dispose it even when the
        ' query or reading fails.
        Dim drSEL As OdbcDataReader = Nothing
        Dim SQL_SEL As String = ""
        Dim SQL_FLD As String = ""
        ' FilCreate is True while the writer is open and not yet closed on the normal path;
        ' Finally reads it to decide whether it must close the writer.
        Dim FilCreate As Boolean = False

        '-------------------------------------------
        'V01_01・・・指定年月に対応するレコードを選択
        '-------------------------------------------
        SQL_SEL = "select "
        ' Every column gets a tb1_ alias because the read loop looks values up by those alias
        ' names, not by the bare column names.
        SQL_SEL &= " tb1.NENDO As tb1_NENDO"
        SQL_SEL &= ",tb1.TUKI As tb1_TUKI"
        SQL_SEL &= ",tb1.TCD As tb1_TCD"
        SQL_SEL &= ",tb1.HCD As tb1_HCD"
        SQL_SEL &= ",tb1.DIV As tb1_DIV"
        SQL_SEL &= ",tb1.区分 As tb1_区分"

        ' The value columns run from VN1_101 to VN1_229 but skip some numbers: 103, 110, 112-114,
        ' 117, 120 and 220. In those slots the CSV line writes a literal 0 or a label instead, so
        ' the output keeps one position per number.
        SQL_SEL &= ",tb1.VN1_101 As tb1_VN1_101"
        SQL_SEL &= ",tb1.VN1_102 As tb1_VN1_102"
        SQL_SEL &= ",tb1.VN1_104 As tb1_VN1_104"
        SQL_SEL &= ",tb1.VN1_105 As tb1_VN1_105"
        SQL_SEL &= ",tb1.VN1_106 As tb1_VN1_106"
        SQL_SEL &= ",tb1.VN1_107 As tb1_VN1_107"
        SQL_SEL &= ",tb1.VN1_108 As tb1_VN1_108"
        SQL_SEL &= ",tb1.VN1_109 As tb1_VN1_109"
        SQL_SEL &= ",tb1.VN1_111 As tb1_VN1_111"
        SQL_SEL &= ",tb1.VN1_115 As tb1_VN1_115"
        SQL_SEL &= ",tb1.VN1_116 As tb1_VN1_116"
        SQL_SEL &= ",tb1.VN1_118 As tb1_VN1_118"
        SQL_SEL &= ",tb1.VN1_119 As tb1_VN1_119"
        SQL_SEL &= ",tb1.VN1_121 As tb1_VN1_121"
        SQL_SEL &= ",tb1.VN1_122 As tb1_VN1_122"
        SQL_SEL &= ",tb1.VN1_123 As tb1_VN1_123"
        SQL_SEL &= ",tb1.VN1_124 As tb1_VN1_124"
        SQL_SEL &= ",tb1.VN1_125 As tb1_VN1_125"
        SQL_SEL &= ",tb1.VN1_126 As tb1_VN1_126"
        SQL_SEL &= ",tb1.VN1_127 As tb1_VN1_127"
        SQL_SEL &= ",tb1.VN1_128 As tb1_VN1_128"
        SQL_SEL &= ",tb1.VN1_129 As tb1_VN1_129"
        SQL_SEL &= ",tb1.VN1_130 As tb1_VN1_130"
        SQL_SEL &= ",tb1.VN1_131 As tb1_VN1_131"
        SQL_SEL &= ",tb1.VN1_132 As tb1_VN1_132"
        SQL_SEL &= ",tb1.VN1_133 As tb1_VN1_133"
        SQL_SEL &= ",tb1.VN1_134 As tb1_VN1_134"
        SQL_SEL &= ",tb1.VN1_135 As tb1_VN1_135"
        SQL_SEL &= ",tb1.VN1_136 As tb1_VN1_136"
        SQL_SEL &= ",tb1.VN1_137 As tb1_VN1_137"
        SQL_SEL &= ",tb1.VN1_138 As tb1_VN1_138"
        SQL_SEL &= ",tb1.VN1_139 As tb1_VN1_139"
        SQL_SEL &= ",tb1.VN1_140 As tb1_VN1_140"
        SQL_SEL &= ",tb1.VN1_141 As tb1_VN1_141"
        SQL_SEL &= ",tb1.VN1_142 As tb1_VN1_142"
        SQL_SEL &= ",tb1.VN1_143 As tb1_VN1_143"
        SQL_SEL &= ",tb1.VN1_144 As tb1_VN1_144"
        SQL_SEL &= ",tb1.VN1_145 As tb1_VN1_145"
        SQL_SEL &= ",tb1.VN1_146 As tb1_VN1_146"
        SQL_SEL &= ",tb1.VN1_147 As tb1_VN1_147"
        SQL_SEL &= ",tb1.VN1_148 As tb1_VN1_148"
        SQL_SEL &= ",tb1.VN1_149 As tb1_VN1_149"
        SQL_SEL &= ",tb1.VN1_150 As tb1_VN1_150"
        SQL_SEL &= ",tb1.VN1_151 As tb1_VN1_151"
        SQL_SEL &= ",tb1.VN1_152 As tb1_VN1_152"
        SQL_SEL &= ",tb1.VN1_153 As tb1_VN1_153"
        SQL_SEL &= ",tb1.VN1_154 As tb1_VN1_154"
        SQL_SEL &= ",tb1.VN1_155 As tb1_VN1_155"
        SQL_SEL &= ",tb1.VN1_156 As tb1_VN1_156"
        SQL_SEL &= ",tb1.VN1_157 As tb1_VN1_157"
        SQL_SEL &= ",tb1.VN1_158 As tb1_VN1_158"
        SQL_SEL &= ",tb1.VN1_159 As tb1_VN1_159"
        SQL_SEL &= ",tb1.VN1_160 As tb1_VN1_160"
        SQL_SEL &= ",tb1.VN1_161 As tb1_VN1_161"
        SQL_SEL &= ",tb1.VN1_162 As tb1_VN1_162"
        SQL_SEL &= ",tb1.VN1_163 As tb1_VN1_163"
        SQL_SEL &= ",tb1.VN1_164 As tb1_VN1_164"
        SQL_SEL &= ",tb1.VN1_165 As tb1_VN1_165"
        SQL_SEL &= ",tb1.VN1_166 As tb1_VN1_166"
        SQL_SEL &= ",tb1.VN1_167 As tb1_VN1_167"
        SQL_SEL &= ",tb1.VN1_168 As tb1_VN1_168"
        SQL_SEL &= ",tb1.VN1_169 As tb1_VN1_169"
        SQL_SEL &= ",tb1.VN1_170 As tb1_VN1_170"
        SQL_SEL &= ",tb1.VN1_171 As tb1_VN1_171"
        SQL_SEL &= ",tb1.VN1_172 As tb1_VN1_172"
        SQL_SEL &= ",tb1.VN1_173 As tb1_VN1_173"
        SQL_SEL &= ",tb1.VN1_174 As tb1_VN1_174"
        SQL_SEL &= ",tb1.VN1_175 As tb1_VN1_175"
        SQL_SEL &= ",tb1.VN1_176 As tb1_VN1_176"
        SQL_SEL &= ",tb1.VN1_177 As tb1_VN1_177"
        SQL_SEL &= ",tb1.VN1_178 As tb1_VN1_178"
        SQL_SEL &= ",tb1.VN1_179 As tb1_VN1_179"
        SQL_SEL &= ",tb1.VN1_180 As tb1_VN1_180"
        SQL_SEL &= ",tb1.VN1_181 As tb1_VN1_181"
        SQL_SEL &= ",tb1.VN1_182 As tb1_VN1_182"
        SQL_SEL &= ",tb1.VN1_183 As tb1_VN1_183"
        SQL_SEL &= ",tb1.VN1_184 As tb1_VN1_184"
        SQL_SEL &= ",tb1.VN1_185 As tb1_VN1_185"
        SQL_SEL &= ",tb1.VN1_186 As tb1_VN1_186"
        SQL_SEL &= ",tb1.VN1_187 As tb1_VN1_187"
        SQL_SEL &= ",tb1.VN1_188 As tb1_VN1_188"
        SQL_SEL &= ",tb1.VN1_189 As tb1_VN1_189"
        SQL_SEL &= ",tb1.VN1_190 As tb1_VN1_190"
        SQL_SEL &= ",tb1.VN1_191 As tb1_VN1_191"
        SQL_SEL &= ",tb1.VN1_192 As tb1_VN1_192"
        SQL_SEL &= ",tb1.VN1_193 As tb1_VN1_193"
        SQL_SEL &= ",tb1.VN1_194 As tb1_VN1_194"
        SQL_SEL &= ",tb1.VN1_195 As tb1_VN1_195"
        SQL_SEL &= ",tb1.VN1_196 As tb1_VN1_196"
        SQL_SEL &= ",tb1.VN1_197 As tb1_VN1_197"
        SQL_SEL &= ",tb1.VN1_198 As tb1_VN1_198"
        SQL_SEL &= ",tb1.VN1_199 As tb1_VN1_199"
        SQL_SEL &= ",tb1.VN1_200 As tb1_VN1_200"
        SQL_SEL &= ",tb1.VN1_201 As tb1_VN1_201"
        SQL_SEL &= ",tb1.VN1_202 As tb1_VN1_202"
        SQL_SEL &= ",tb1.VN1_203 As tb1_VN1_203"
        SQL_SEL &= ",tb1.VN1_204 As tb1_VN1_204"
        SQL_SEL &= ",tb1.VN1_205 As tb1_VN1_205"
        SQL_SEL &= ",tb1.VN1_206 As tb1_VN1_206"
        SQL_SEL &= ",tb1.VN1_207 As tb1_VN1_207"
        SQL_SEL &= ",tb1.VN1_208 As tb1_VN1_208"
        SQL_SEL &= ",tb1.VN1_209 As tb1_VN1_209"
        SQL_SEL &= ",tb1.VN1_210 As tb1_VN1_210"
        SQL_SEL &= ",tb1.VN1_211 As tb1_VN1_211"
        SQL_SEL &= ",tb1.VN1_212 As tb1_VN1_212"
        SQL_SEL &= ",tb1.VN1_213 As tb1_VN1_213"
        SQL_SEL &= ",tb1.VN1_214 As tb1_VN1_214"
        SQL_SEL &= ",tb1.VN1_215 As tb1_VN1_215"
        SQL_SEL &= ",tb1.VN1_216 As tb1_VN1_216"
        SQL_SEL &= ",tb1.VN1_217 As tb1_VN1_217"
        SQL_SEL &= ",tb1.VN1_218 As tb1_VN1_218"
        SQL_SEL &= ",tb1.VN1_219 As tb1_VN1_219"
        SQL_SEL &= ",tb1.VN1_221 As tb1_VN1_221"
        SQL_SEL &= ",tb1.VN1_222 As tb1_VN1_222"
        SQL_SEL &= ",tb1.VN1_223 As tb1_VN1_223"
        SQL_SEL &= ",tb1.VN1_224 As tb1_VN1_224"
        SQL_SEL &= ",tb1.VN1_225 As tb1_VN1_225"
        SQL_SEL &= ",tb1.VN1_226 As tb1_VN1_226"
        SQL_SEL &= ",tb1.VN1_227 As tb1_VN1_227"
        SQL_SEL &= ",tb1.VN1_228 As tb1_VN1_228"
        SQL_SEL &= ",tb1.VN1_229 As tb1_VN1_229"

        SQL_SEL &= " from V01_01 As tb1 "
        SQL_SEL &= "  where "
        ' Single quotes in g年月 are doubled so that a quote in the month value stays inside the SQL
        ' string literal. The numeric filters below are concatenated directly as integers.
        SQL_SEL &= "tb1.TUKI='" & Replace(g年月, "'", "''") & "'"
        SQL_SEL &= " AND tb1.TCD=" & g都道府県番号 & ""
        SQL_SEL &= " AND tb1.HCD=" & g保険者番号 & ""
        ' DIV is fixed at 3 for this output, and the detail number written later is fixed at 4.
        SQL_SEL &= " AND tb1.DIV=3"
        SQL_SEL &= " AND tb1.区分=" & g保険者区分 & ""

        ' Sorting by NENDO makes the appended lines come out in ascending fiscal-year order when
        ' several years share the same month and codes.
        SQL_SEL &= " ORDER BY NENDO ASC "

        ' The result stays False until the method finishes; on failure an exception propagates
        ' instead of a return value.
        V下1CSV04 = False

        ' 既存ファイルがあるか
        Dim wExist As Boolean = System.IO.File.Exists(pPATH)
        ' Code page 932 is Shift-JIS. The existence check just above must run before the
        ' StreamWriter is created, because opening the writer creates the file. Without that
        ' order, Finally could not tell a file made by this call from one that was already there.
        Dim Sjis As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)

        ' The writer is opened with append set to True, before the Try. If opening fails, that
        ' exception propagates without the method-name prefix and the Finally block does not run.
        Dim sw As New StreamWriter(pPATH, True, Sjis)
        FilCreate = True
        Try
            ' OUTCNT is reset for each call because Finally uses it to test whether this call
            ' wrote anything and to add this call's line count to TANCNT.
            OUTCNT = 0
            '-------------------------------------------
            'V01_01・・・指定年月に対応するレコードを選択
            '-------------------------------------------
            drSEL = db.ExecuteSql2(SQL_SEL)  'SQLの実行（SELECT）
            ' When the query returns no rows, nothing is written and OUTCNT stays 0, which lets
            ' Finally remove a file it created empty.
            If drSEL.HasRows = True Then
                While drSEL.Read 'データの取り出し

                    Dim wdate As Date = drSEL.Item("tb1_NENDO")
                    Dim wDIV As String = drSEL.Item("tb1_DIV")
                    ' A category of 0 is written as "1"; any other value is used as it is. The
                    ' table ID below becomes "V" & wKbn & "1", so category 0 gives "V11" and
                    ' category 2 gives "V21".
                    Dim wKbn As String = If(drSEL.Item("tb1_区分") = 0, "1", drSEL.Item("tb1_区分"))

                    SQL_FLD = ""
                    ' The header takes two characters starting at index 5 of the GetWareki result,
                    ' and four characters at index 5 of the GetWarekiYM result. Substring throws
                    ' if a returned string is shorter than 7 or 9 characters.
                    SQL_FLD &= """" & GetWareki(drSEL.Item("tb1_NENDO")).Substring(5, 2) & """" '年度
                    SQL_FLD &= ",""" & GetWarekiYM(drSEL.Item("tb1_TUKI")).Substring(5, 4) & """" '年月
                    ' The codes are parsed to integers and zero-padded, so a prefecture code of 1
                    ' becomes "01" and an insurer code of 7 becomes "007".
                    SQL_FLD &= "," & Integer.Parse(drSEL.Item("tb1_TCD")).ToString("00") '都道府県コード
                    SQL_FLD &= "," & Integer.Parse(drSEL.Item("tb1_HCD")).ToString("000") '保険者コード
                    SQL_FLD &= ",""V" & wKbn & "1""" ' 表ID
                    ' Detail number 4 and the label 計 are constants, so every line from this
                    ' method carries the same detail number and name.
                    SQL_FLD &= "," & 4     ' 明細番号
                    SQL_FLD &= ",""計""" ' 明細名称
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_101") ' 実施件数
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_102") ' 実師団実日数
                    ' A literal 0 takes the slot numbered 103, which the query does not select, so
                    ' the later columns keep their positions.
                    SQL_FLD &= "," & 0 ' 再診師団実日数  項目なくなった（2017/04/26)
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_104") ' 合計回数
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_105") ' 療養費等支給額
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_106") ' 公費負担外
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_107") ' 患者一部負担
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_108") ' 合計保険外負担額
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_109") ' 合計金額
                    ' A fixed quoted service-type label fills slot 110.
                    SQL_FLD &= ",""訪問看護""" ' （サービス種別）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_111") ' 訪問回数（概数）
                    ' Three literal zeros fill slots 112, 113 and 114.
                    SQL_FLD &= "," & 0 ' 訪問回数(実績) (KZ0338,"訪問回数>1ヵ月間に行った延回数(実績)")
                    SQL_FLD &= "," & 0 ' 療養費等に係る訪問延時間数(概数）(KZ0336,"通算延時間数")
                    SQL_FLD &= "," & 0 ' 療養費等に係る訪問延時間数（実績）(KZ0337,"内訳1時間当たり1回上回るごと延回数")
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_115") ' 療養費等（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_116") ' 療養費等（実績）
                    ' A literal 0 fills slot 117.
                    SQL_FLD &= "," & 0 ' 療養費等支給額
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_118") ' 一部負担金（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_119") ' 一部負担金（実績）
                    ' The quoted label 小計 fills slot 120 and marks the start of the grouped
                    ' columns that follow.
                    SQL_FLD &= ",""小計""" ' 　明細名称（「小計」）>
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_121") ' 訪問回数（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_122") ' 訪問回数（実績）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_123") ' 通算延時間数（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_124") ' 内訳（実績）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_125") ' 療養費等に係る訪問延時間数（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_126") ' 療養費等に係る訪問延時間数（実績）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_127") ' 療養費等（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_128") ' 療養費等（実績）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_129") ' 療養費等支給額
                    ' Values ending in 0, from 130 through 210, are wrapped in double quotes;
                    ' every other value column is written bare. A maintainer changing the column
                    ' layout must keep that quoting pattern for matching readers.
                    SQL_FLD &= ",""" & drSEL.Item("tb1_VN1_130") & """" ' 一部負担金（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_131") ' 一部負担金（実績）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_132") ' 訪問回数（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_133") ' 通算延時間数（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_134") ' 内訳（実績）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_135") ' 療養費等に係る訪問延時間数（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_136") ' 療養費等に係る訪問延時間数（実績）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_137") ' 療養費等（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_138") ' 療養費等（実績）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_139") ' 療養費等支給額
                    SQL_FLD &= ",""" & drSEL.Item("tb1_VN1_140") & """" ' 一部負担金（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_141") ' 一部負担金（実績）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_142") ' 訪問回数（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_143") ' 通算延時間数（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_144") ' 内訳（実績）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_145") ' 療養費等に係る訪問延時間数（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_146") ' 療養費等に係る訪問延時間数（実績）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_147") ' 療養費等（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_148") ' 療養費等（実績）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_149") ' 療養費等支給額
                    SQL_FLD &= ",""" & drSEL.Item("tb1_VN1_150") & """" ' 一部負担金（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_151") ' 一部負担金（実績）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_152") ' 訪問回数（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_153") ' 通算延時間数（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_154") ' 内訳（実績）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_155") ' 療養費等に係る訪問延時間数（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_156") ' 療養費等に係る訪問延時間数（実績）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_157") ' 療養費等（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_158") ' 療養費等（実績）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_159") ' 療養費等支給額
                    SQL_FLD &= ",""" & drSEL.Item("tb1_VN1_160") & """" ' 一部負担金（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_161") ' 一部負担金（実績）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_162") ' 訪問回数（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_163") ' 通算延時間数（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_164") ' 内訳（実績）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_165") ' 療養費等に係る訪問延時間数（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_166") ' 療養費等に係る訪問延時間数（実績）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_167") ' 療養費等（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_168") ' 療養費等（実績）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_169") ' 療養費等支給額
                    SQL_FLD &= ",""" & drSEL.Item("tb1_VN1_170") & """" ' 一部負担金（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_171") ' 一部負担金（実績）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_172") ' 訪問回数（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_173") ' 通算延時間数（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_174") ' 内訳（実績）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_175") ' 療養費等に係る訪問延時間数（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_176") ' 療養費等に係る訪問延時間数（実績）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_177") ' 療養費等（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_178") ' 療養費等（実績）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_179") ' 療養費等支給額
                    SQL_FLD &= ",""" & drSEL.Item("tb1_VN1_180") & """" ' 一部負担金（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_181") ' 一部負担金（実績）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_182") ' 訪問回数（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_183") ' 通算延時間数（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_184") ' 内訳（実績）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_185") ' 療養費等に係る訪問延時間数（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_186") ' 療養費等に係る訪問延時間数（実績）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_187") ' 療養費等（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_188") ' 療養費等（実績）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_189") ' 療養費等支給額
                    SQL_FLD &= ",""" & drSEL.Item("tb1_VN1_190") & """" ' 一部負担金（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_191") ' 一部負担金（実績）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_192") ' 訪問回数（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_193") ' 通算延時間数（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_194") ' 内訳（実績）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_195") ' 療養費等に係る訪問延時間数（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_196") ' 療養費等に係る訪問延時間数（実績）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_197") ' 療養費等（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_198") ' 療養費等（実績）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_199") ' 療養費等支給額
                    SQL_FLD &= ",""" & drSEL.Item("tb1_VN1_200") & """" ' 一部負担金（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_201") ' 一部負担金（実績）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_202") ' 訪問回数（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_203") ' 通算延時間数（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_204") ' 内訳（実績）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_205") ' 療養費等に係る訪問延時間数（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_206") ' 療養費等に係る訪問延時間数（実績）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_207") ' 療養費等（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_208") ' 療養費等（実績）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_209") ' 療養費等支給額
                    SQL_FLD &= ",""" & drSEL.Item("tb1_VN1_210") & """" ' 一部負担金（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_211") ' 一部負担金（実績）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_212") ' 訪問回数（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_213") ' 通算延時間数（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_214") ' 内訳（実績）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_215") ' 療養費等に係る訪問延時間数（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_216") ' 療養費等に係る訪問延時間数（実績）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_217") ' 療養費等（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_218") ' 療養費等（実績）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_219") ' 療養費等支給額
                    ' The quoted label 合計 fills slot 220. It is followed by the nine bare columns
                    ' 221 to 229, the last of which has no quotes.
                    SQL_FLD &= ",""合計""" ' 　明細名称（「合計」）>
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_221") ' 訪問回数（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_222") ' 通算延時間数（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_223") ' 内訳（実績）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_224") ' 療養費等に係る訪問延時間数（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_225") ' 療養費等に係る訪問延時間数（実績）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_226") ' 療養費等（概数）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_227") ' 療養費等（実績）
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_228") ' 療養費等支給額
                    SQL_FLD &= "," & drSEL.Item("tb1_VN1_229") ' 一部負担金（概数）

                    ' The full line goes through CNM_CUT before being written. Each row that is
                    ' read produces exactly one line and raises OUTCNT by one.
                    sw.WriteLine(CNM_CUT(SQL_FLD))
                    OUTCNT += 1
                End While
            End If
            ' The writer is closed here on the normal path, and FilCreate is cleared so Finally
            ' does not close it a second time.
            sw.Close()
            FilCreate = False

        Catch ex As Exception
            ' The wrapped exception adds the method name as a prefix to the message and keeps the
            ' original exception as the inner exception.
            Throw New Exception("V下1CSV04 " & ex.Message, ex)
        Finally
            ' This runs only when an exception skipped the normal close, so the file handle is
            ' released before the cleanup below.
            If FilCreate = True Then sw.Close() '閉じていなければ閉じる

            ' The file is deleted only when all three hold: this call wrote no lines, the file did
            ' not exist beforehand, and it exists now. For example, a new path with no matching
            ' rows leaves no empty file, while a file that already existed is never deleted. In
            ' every other case OUTCNT is added to TANCNT, including lines written before an
            ' exception; for example, a TANCNT of 10 with 3 lines written becomes 13.
            If OUTCNT = 0 And wExist = False And System.IO.File.Exists(pPATH) Then
                System.IO.File.Delete(pPATH)
            Else
                TANCNT += OUTCNT
            End If

            ' drSEL is still Nothing if the query itself threw, so the reader is disposed only
            ' when one was returned.
            If drSEL IsNot Nothing Then drSEL.Dispose() 'オブジェクト破棄

        End Try
        ' This point is reached only when no exception escaped, so a True result means the query
        ' finished and every row was written.
        V下1CSV04 = True

        Exit Function

    End Function

End Class

End Namespace
