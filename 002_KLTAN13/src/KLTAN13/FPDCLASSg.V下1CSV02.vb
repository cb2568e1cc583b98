' Appends one report section as CSV lines to a text file. The section comes from the V01_01 rows
' that match a given month, prefecture number, insurer number, insurer category and DIV 2.
' V下1CSV02 runs the query through db.ExecuteSql2 and turns each row into a fixed sequence of
' fields. Most fields come from VN1_ columns, with constant labels and zero fields in between. It
' writes each line through a code page 932 StreamWriter and counts the lines in OUTCNT. When it
' finishes, it either deletes a file it created but left empty, or adds OUTCNT to the running
' total TANCNT.
Option Explicit On
Option Strict Off

Imports System
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Web
Imports System.Web.HttpContext
Imports System.String
Imports Microsoft.VisualBasic

Namespace KLTAN13
''' <summary>
''' FPDCLASS
''' </summary>
''' <remarks></remarks>
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Returns True when the whole export runs without an exception. Any failure inside the Try is
    ''' rethrown with the method name prefixed, so the caller never receives False. pPATH may point
    ''' to an existing file, because rows are appended after its current content.
    ''' </summary>
    Public Function V下1CSV02(ByVal pPATH As String, ByVal g年度 As String, ByVal g年月 As String,
                          ByVal g都道府県番号 As Integer, ByVal g保険者番号 As Integer, ByVal g保険者区分 As Integer) As Boolean

        Dim RS As OdbcDataReader = Nothing
        Dim SQLSTR As String = ""
        Dim oWRITE As String = ""
        ' Tracks whether SW still needs closing. It is True from the moment the writer opens until
        ' the normal Close at the end of the Try. This lets Finally close the file only when the
        ' Try was left early.
        Dim oOpen As Boolean = False

        'SQL文 P000
        SQLSTR = "select "
        ' Each column gets a tb1_ alias, and the reader loop below looks up values only by these
        ' aliases. Renaming an alias here means changing the matching RS("...") lookup as well.
        SQLSTR &= " tb1.NENDO As tb1_NENDO"             '年度
        SQLSTR &= ",tb1.TUKI As tb1_TUKI"               '月
        SQLSTR &= ",tb1.TCD As tb1_TCD"                 '都道府県番号
        SQLSTR &= ",tb1.HCD As tb1_HCD"                 '保険者番号
        SQLSTR &= ",tb1.DIV As tb1_DIV"
        SQLSTR &= ",tb1.区分 As tb1_区分"                '保険者区分
        SQLSTR &= ",tb1.VN1_101 As tb1_VN1_101"
        SQLSTR &= ",tb1.VN1_102 As tb1_VN1_102"
        SQLSTR &= ",tb1.VN1_104 As tb1_VN1_104"
        SQLSTR &= ",tb1.VN1_105 As tb1_VN1_105"
        SQLSTR &= ",tb1.VN1_106 As tb1_VN1_106"
        SQLSTR &= ",tb1.VN1_107 As tb1_VN1_107"
        SQLSTR &= ",tb1.VN1_108 As tb1_VN1_108"
        SQLSTR &= ",tb1.VN1_109 As tb1_VN1_109"
        SQLSTR &= ",tb1.VN1_111 As tb1_VN1_111"
        SQLSTR &= ",tb1.VN1_115 As tb1_VN1_115"
        SQLSTR &= ",tb1.VN1_116 As tb1_VN1_116"
        SQLSTR &= ",tb1.VN1_118 As tb1_VN1_118"
        SQLSTR &= ",tb1.VN1_119 As tb1_VN1_119"
        SQLSTR &= ",tb1.VN1_121 As tb1_VN1_121"
        SQLSTR &= ",tb1.VN1_122 As tb1_VN1_122"
        SQLSTR &= ",tb1.VN1_123 As tb1_VN1_123"
        SQLSTR &= ",tb1.VN1_124 As tb1_VN1_124"
        SQLSTR &= ",tb1.VN1_125 As tb1_VN1_125"
        SQLSTR &= ",tb1.VN1_126 As tb1_VN1_126"
        SQLSTR &= ",tb1.VN1_127 As tb1_VN1_127"
        SQLSTR &= ",tb1.VN1_128 As tb1_VN1_128"
        SQLSTR &= ",tb1.VN1_129 As tb1_VN1_129"
        SQLSTR &= ",tb1.VN1_130 As tb1_VN1_130"
        SQLSTR &= ",tb1.VN1_131 As tb1_VN1_131"
        SQLSTR &= ",tb1.VN1_132 As tb1_VN1_132"
        SQLSTR &= ",tb1.VN1_133 As tb1_VN1_133"
        SQLSTR &= ",tb1.VN1_134 As tb1_VN1_134"
        SQLSTR &= ",tb1.VN1_135 As tb1_VN1_135"
        SQLSTR &= ",tb1.VN1_136 As tb1_VN1_136"
        SQLSTR &= ",tb1.VN1_137 As tb1_VN1_137"
        SQLSTR &= ",tb1.VN1_138 As tb1_VN1_138"
        SQLSTR &= ",tb1.VN1_139 As tb1_VN1_139"
        SQLSTR &= ",tb1.VN1_140 As tb1_VN1_140"
        SQLSTR &= ",tb1.VN1_141 As tb1_VN1_141"
        SQLSTR &= ",tb1.VN1_142 As tb1_VN1_142"
        SQLSTR &= ",tb1.VN1_143 As tb1_VN1_143"
        SQLSTR &= ",tb1.VN1_144 As tb1_VN1_144"
        SQLSTR &= ",tb1.VN1_145 As tb1_VN1_145"
        SQLSTR &= ",tb1.VN1_146 As tb1_VN1_146"
        SQLSTR &= ",tb1.VN1_147 As tb1_VN1_147"
        SQLSTR &= ",tb1.VN1_148 As tb1_VN1_148"
        SQLSTR &= ",tb1.VN1_149 As tb1_VN1_149"
        SQLSTR &= ",tb1.VN1_150 As tb1_VN1_150"
        SQLSTR &= ",tb1.VN1_151 As tb1_VN1_151"
        SQLSTR &= ",tb1.VN1_152 As tb1_VN1_152"
        SQLSTR &= ",tb1.VN1_153 As tb1_VN1_153"
        SQLSTR &= ",tb1.VN1_154 As tb1_VN1_154"
        SQLSTR &= ",tb1.VN1_155 As tb1_VN1_155"
        SQLSTR &= ",tb1.VN1_156 As tb1_VN1_156"
        SQLSTR &= ",tb1.VN1_157 As tb1_VN1_157"
        SQLSTR &= ",tb1.VN1_158 As tb1_VN1_158"
        SQLSTR &= ",tb1.VN1_159 As tb1_VN1_159"
        SQLSTR &= ",tb1.VN1_160 As tb1_VN1_160"
        SQLSTR &= ",tb1.VN1_161 As tb1_VN1_161"
        SQLSTR &= ",tb1.VN1_162 As tb1_VN1_162"
        SQLSTR &= ",tb1.VN1_163 As tb1_VN1_163"
        SQLSTR &= ",tb1.VN1_164 As tb1_VN1_164"
        SQLSTR &= ",tb1.VN1_165 As tb1_VN1_165"
        SQLSTR &= ",tb1.VN1_166 As tb1_VN1_166"
        SQLSTR &= ",tb1.VN1_167 As tb1_VN1_167"
        SQLSTR &= ",tb1.VN1_168 As tb1_VN1_168"
        SQLSTR &= ",tb1.VN1_169 As tb1_VN1_169"
        SQLSTR &= ",tb1.VN1_170 As tb1_VN1_170"
        SQLSTR &= ",tb1.VN1_171 As tb1_VN1_171"
        SQLSTR &= ",tb1.VN1_172 As tb1_VN1_172"
        SQLSTR &= ",tb1.VN1_173 As tb1_VN1_173"
        SQLSTR &= ",tb1.VN1_174 As tb1_VN1_174"
        SQLSTR &= ",tb1.VN1_175 As tb1_VN1_175"
        SQLSTR &= ",tb1.VN1_176 As tb1_VN1_176"
        SQLSTR &= ",tb1.VN1_177 As tb1_VN1_177"
        SQLSTR &= ",tb1.VN1_178 As tb1_VN1_178"
        SQLSTR &= ",tb1.VN1_179 As tb1_VN1_179"
        SQLSTR &= ",tb1.VN1_180 As tb1_VN1_180"
        SQLSTR &= ",tb1.VN1_181 As tb1_VN1_181"
        SQLSTR &= ",tb1.VN1_182 As tb1_VN1_182"
        SQLSTR &= ",tb1.VN1_183 As tb1_VN1_183"
        SQLSTR &= ",tb1.VN1_184 As tb1_VN1_184"
        SQLSTR &= ",tb1.VN1_185 As tb1_VN1_185"
        SQLSTR &= ",tb1.VN1_186 As tb1_VN1_186"
        SQLSTR &= ",tb1.VN1_187 As tb1_VN1_187"
        SQLSTR &= ",tb1.VN1_188 As tb1_VN1_188"
        SQLSTR &= ",tb1.VN1_189 As tb1_VN1_189"
        SQLSTR &= ",tb1.VN1_190 As tb1_VN1_190"
        SQLSTR &= ",tb1.VN1_191 As tb1_VN1_191"
        SQLSTR &= ",tb1.VN1_192 As tb1_VN1_192"
        SQLSTR &= ",tb1.VN1_193 As tb1_VN1_193"
        SQLSTR &= ",tb1.VN1_194 As tb1_VN1_194"
        SQLSTR &= ",tb1.VN1_195 As tb1_VN1_195"
        SQLSTR &= ",tb1.VN1_196 As tb1_VN1_196"
        SQLSTR &= ",tb1.VN1_197 As tb1_VN1_197"
        SQLSTR &= ",tb1.VN1_198 As tb1_VN1_198"
        SQLSTR &= ",tb1.VN1_199 As tb1_VN1_199"
        SQLSTR &= ",tb1.VN1_221 As tb1_VN1_221"
        SQLSTR &= ",tb1.VN1_222 As tb1_VN1_222"
        SQLSTR &= ",tb1.VN1_223 As tb1_VN1_223"
        SQLSTR &= ",tb1.VN1_224 As tb1_VN1_224"
        SQLSTR &= ",tb1.VN1_225 As tb1_VN1_225"
        SQLSTR &= ",tb1.VN1_226 As tb1_VN1_226"
        SQLSTR &= ",tb1.VN1_227 As tb1_VN1_227"
        SQLSTR &= ",tb1.VN1_228 As tb1_VN1_228"
        SQLSTR &= ",tb1.VN1_229 As tb1_VN1_229"
        SQLSTR &= " from V01_01 As tb1 "
        ' The month is the only text parameter, and doubling each single quote keeps the literal
        ' intact. For example, a value like 1'2 becomes '1''2' inside the SQL.
        SQLSTR &= "  where tb1.TUKI='" & Strings.Replace(g年月, "'", "''") & "'"
        ' The prefecture, insurer number and category are Integers, so they are concatenated as
        ' bare numbers without quoting.
        SQLSTR &= " AND tb1.TCD=" & g都道府県番号
        SQLSTR &= " AND tb1.HCD=" & g保険者番号
        ' The query keeps only DIV 2 rows, which matches the constant 2 written in the sixth CSV
        ' field of every line.
        SQLSTR &= " AND tb1.DIV=2"
        SQLSTR &= " AND tb1.区分=" & g保険者区分
        ' Matching rows are written in ascending NENDO order, one CSV line per row.
        SQLSTR &= " ORDER BY NENDO ASC "

        ' The result stays False until execution reaches the end of the function after Finally.
        V下1CSV02 = False
        ' The existence check must run before the StreamWriter is created, because opening the
        ' writer creates the file. Finally uses this flag to tell a file made by this call apart
        ' from one that already existed.
        Dim EXISTS_FLG As Boolean = System.IO.File.Exists(pPATH)
        Dim ENC As System.Text.Encoding

        ' Every line is written in the code page 932 encoding rather than the StreamWriter
        ' default.
        ENC = System.Text.Encoding.GetEncoding(932)
        ' The True argument opens the file in append mode. An existing file keeps its content and
        ' gets these lines added at the end, and a missing file is created.
        Dim SW As New System.IO.StreamWriter(pPATH, True, ENC)
        oOpen = True

        Try

            ' OUTCNT is reset for each call, so it counts only this call's lines. That count
            ' drives both the delete decision and the TANCNT increment in Finally.
            OUTCNT = 0

            RS = db.ExecuteSql2(SQLSTR)

            ' With no matching rows the loop is skipped, and OUTCNT stays 0 for the cleanup in
            ' Finally.
            If RS.HasRows = True Then

                Do Until RS.Read() = False

                    ' Assigning to a Date requires NENDO to convert to a date. A row whose value
                    ' cannot convert raises an exception, which ends the export through the Catch.
                    Dim s年度 As Date = RS("tb1_NENDO")
                    Dim S種別 As String = RS("tb1_DIV")
                    ' A category of 0 is written as 1, and any other value is used as stored. This
                    ' value feeds the symbol field below.
                    Dim S区分 As String = If(RS("tb1_区分") = 0, 1, RS("tb1_区分"))
                    oWRITE = ""
                    ' Substring(5, 2) takes the two characters starting at index 5 of the
                    ' GetWareki result, and Substring(5, 4) below takes four characters of
                    ' GetWarekiYM. Either call throws if its string is too short.
                    oWRITE &= """" & GetWareki(RS("tb1_NENDO")).Substring(5, 2) & """" '年度
                    oWRITE &= ",""" & GetWarekiYM(RS("tb1_TUKI")).Substring(5, 4) & """" '年月
                    ' Both codes are padded with leading zeros to a fixed width. For example, TCD
                    ' 7 becomes 07 and HCD 12 becomes 012.
                    oWRITE &= "," & Int32.Parse(RS("tb1_TCD")).ToString("00")
                    oWRITE &= "," & Int32.Parse(RS("tb1_HCD")).ToString("000")
                    ' The symbol field is built as V, then the category, then 1. Category 0 or 1
                    ' gives "V11", and category 3 gives "V31".
                    oWRITE &= ",""" & "V" & S区分 & "1""" '記号番号
                    oWRITE &= "," & 2
                    oWRITE &= ",""" & "計" & """" '区分
                    oWRITE &= "," & RS("tb1_VN1_101")  '計   申請件数
                    oWRITE &= "," & RS("tb1_VN1_102")  '計   決定件数
                    ' Positions that have no source column are filled with a literal 0, so every
                    ' line keeps the same number of fields.
                    oWRITE &= "," & 0    '    申請件数
                    oWRITE &= "," & RS("tb1_VN1_104")  '    延べ訪問回数
                    oWRITE &= "," & RS("tb1_VN1_105")  '    費用額
                    oWRITE &= "," & RS("tb1_VN1_106")  '    一部負担金額
                    oWRITE &= "," & RS("tb1_VN1_107")  '    請求額
                    oWRITE &= "," & RS("tb1_VN1_108")  '    平均訪問回数
                    oWRITE &= "," & RS("tb1_VN1_109")  '    長時間訪問　延べ件数
                    ' Quoted literal labels such as "訪問看護", "小計" and "合計" sit at fixed positions
                    ' between the numeric groups.
                    oWRITE &= "," & """" & "訪問看護" & """" '小計　現物給付の内訳
                    oWRITE &= "," & RS("tb1_VN1_111")  '    費用額
                    oWRITE &= "," & 0    '償還払い　申請件数
                    oWRITE &= "," & 0    '    費用額
                    oWRITE &= "," & 0    '    請求額
                    oWRITE &= "," & RS("tb1_VN1_115") '相殺　決定件数
                    oWRITE &= "," & RS("tb1_VN1_116") '    訪問回数
                    oWRITE &= "," & 0    '    費用額
                    oWRITE &= "," & RS("tb1_VN1_118") '一部負担金額
                    oWRITE &= "," & RS("tb1_VN1_119") '請求額
                    oWRITE &= "," & """" & "小計" & """" '１から１５まで　小計
                    oWRITE &= "," & RS("tb1_VN1_121") '    申請件数
                    oWRITE &= "," & RS("tb1_VN1_122") '    費用額
                    oWRITE &= "," & RS("tb1_VN1_123") '    決定件数
                    oWRITE &= "," & RS("tb1_VN1_124") '    訪問回数
                    oWRITE &= "," & RS("tb1_VN1_125") '    費用額
                    oWRITE &= "," & RS("tb1_VN1_126") '    一部負担金額
                    oWRITE &= "," & RS("tb1_VN1_127") '    請求額
                    oWRITE &= "," & RS("tb1_VN1_128") '　　再掲　当月霊柩件数
                    oWRITE &= "," & RS("tb1_VN1_129") '……　延べ訪問回数
                    ' VN1_130, 140, 150, 160, 170, 180 and 190 are written inside double quotes,
                    ' while the other VN1_ values are written bare. Any change to a field has to
                    ' keep this quoting the same.
                    oWRITE &= ",""" & RS("tb1_VN1_130") & """" '　　　　　　　　再掲　費用額
                    oWRITE &= "," & RS("tb1_VN1_131") '………　当月決定件数
                    oWRITE &= "," & RS("tb1_VN1_132") '……　訪問回数
                    oWRITE &= "," & RS("tb1_VN1_133") '　　　　　　　再掲　費用額
                    oWRITE &= "," & RS("tb1_VN1_134") '……　訪問回数
                    oWRITE &= "," & RS("tb1_VN1_135") '　　　　　　　再掲　費用額
                    oWRITE &= "," & RS("tb1_VN1_136") '……　訪問回数
                    oWRITE &= "," & RS("tb1_VN1_137") '　　　　　　　再掲　費用額
                    oWRITE &= "," & RS("tb1_VN1_138") '……　訪問回数
                    oWRITE &= "," & RS("tb1_VN1_139") '　　　　　　　再掲　費用額
                    oWRITE &= ",""" & RS("tb1_VN1_140") & """" '　　　　1回以上２回まで
                    oWRITE &= "," & RS("tb1_VN1_141") '……　訪問回数
                    oWRITE &= "," & RS("tb1_VN1_142") '　　　　　　　再掲　費用額
                    oWRITE &= "," & RS("tb1_VN1_143") '　　　　3回以上
                    oWRITE &= "," & RS("tb1_VN1_144") '……　訪問回数
                    oWRITE &= "," & RS("tb1_VN1_145") '　　　　　　　再掲　費用額
                    oWRITE &= "," & RS("tb1_VN1_146") '　　　　場合夜間
                    oWRITE &= "," & RS("tb1_VN1_147") '……　風訪問回数
                    oWRITE &= "," & RS("tb1_VN1_148") '　　　　　　　再掲　費用額
                    oWRITE &= "," & RS("tb1_VN1_149") '　　　　時間訪問　長時間加算件数
                    oWRITE &= ",""" & RS("tb1_VN1_150") & """" '　　　　該当人数
                    oWRITE &= "," & RS("tb1_VN1_151") '　　　　再掲　費用額
                    oWRITE &= "," & RS("tb1_VN1_152") '　　特別訪問看護
                    oWRITE &= "," & RS("tb1_VN1_153") '加算件数　再掲　決定件数
                    oWRITE &= "," & RS("tb1_VN1_154") '　　　　　　再掲　費用額
                    oWRITE &= "," & RS("tb1_VN1_155") '　　特別管理加算
                    oWRITE &= "," & RS("tb1_VN1_156") '　件数　　　再掲　決定件数
                    oWRITE &= "," & RS("tb1_VN1_157") '　　　　　　再掲　費用額
                    oWRITE &= "," & RS("tb1_VN1_158") '　　緊急時訪問看護
                    oWRITE &= "," & RS("tb1_VN1_159") '加算件数　再掲　決定件数
                    oWRITE &= ",""" & RS("tb1_VN1_160") & """" '　　　　　　再掲　申請件数
                    oWRITE &= "," & RS("tb1_VN1_161") '再掲　申請件数
                    oWRITE &= "," & RS("tb1_VN1_162") '再掲　決定件数
                    oWRITE &= "," & RS("tb1_VN1_163") '　　　　　　再掲　延べ訪問回数
                    oWRITE &= "," & RS("tb1_VN1_164") '再掲　申請件数
                    oWRITE &= "," & RS("tb1_VN1_165") '再掲　決定件数
                    oWRITE &= "," & RS("tb1_VN1_166") '　　　　　　再掲　延べ訪問回数
                    oWRITE &= "," & RS("tb1_VN1_167") '再掲　申請件数
                    oWRITE &= "," & RS("tb1_VN1_168") '再掲　決定件数
                    oWRITE &= "," & RS("tb1_VN1_169") '　　　　　　再掲　延べ訪問回数
                    oWRITE &= ",""" & RS("tb1_VN1_170") & """" '再掲　申請件数
                    oWRITE &= "," & RS("tb1_VN1_171") '再掲　決定件数
                    oWRITE &= "," & RS("tb1_VN1_172") '　　　　　　再掲　延べ訪問回数
                    oWRITE &= "," & RS("tb1_VN1_173") '　　　　　　1　月を超えた場合　申請件数
                    oWRITE &= "," & RS("tb1_VN1_174") '　　　　　　　　　　　　　　　決定件数
                    oWRITE &= "," & RS("tb1_VN1_175") '　　　　　　　　　　　　　　　延べ訪問回数
                    oWRITE &= "," & RS("tb1_VN1_176") '　　　　　　　　　　　　　　　費用額
                    oWRITE &= "," & RS("tb1_VN1_177") '　　　　　　　　　　　　　　　一部負担金額
                    oWRITE &= "," & RS("tb1_VN1_178") '　　　　　　　　　　　　　　　請求額
                    oWRITE &= "," & RS("tb1_VN1_179") '　　　　　　2　15以上の場合　申請件数
                    oWRITE &= ",""" & RS("tb1_VN1_180") & """" '　　　　　　　　　　　　　　　決定件数
                    oWRITE &= "," & RS("tb1_VN1_181") '　　　　　　　　　　　　　　　延べ訪問回数
                    oWRITE &= "," & RS("tb1_VN1_182") '　　　　　　　　　　　　　　　費用額
                    oWRITE &= "," & RS("tb1_VN1_183") '　　　　　　　　　　　　　　　一部負担金額
                    oWRITE &= "," & RS("tb1_VN1_184") '　　　　　　　　　　　　　　　請求額
                    oWRITE &= "," & RS("tb1_VN1_185") '　　　　　　3　実時間3時間を超えた申請件数
                    oWRITE &= "," & RS("tb1_VN1_186") '　　　　　　　　　　　　　　　決定件数
                    oWRITE &= "," & RS("tb1_VN1_187") '　　　　　　　　　　　　　　　延べ訪問回数
                    oWRITE &= "," & RS("tb1_VN1_188") '　　　　　　　　　　　　　　　費用額
                    oWRITE &= "," & RS("tb1_VN1_189") '　　　　　　　　　　　　　　　一部負担金額
                    oWRITE &= ",""" & RS("tb1_VN1_190") & """" '　　　　　　　　　　　　　　　請求額
                    oWRITE &= "," & RS("tb1_VN1_191") '　　　　　　4　実時間4時間を超える申請件数
                    oWRITE &= "," & RS("tb1_VN1_192") '　　　　　　　　　　　　　　　決定件数
                    oWRITE &= "," & RS("tb1_VN1_193") '　　　　　　　　　　　　　　　延べ訪問回数
                    oWRITE &= "," & RS("tb1_VN1_194") '　　　　　　　　　　　　　　　費用額
                    oWRITE &= "," & RS("tb1_VN1_195") '　　　　　　　　　　　　　　　一部負担金額
                    oWRITE &= "," & RS("tb1_VN1_196") '　　　　　　　　　　　　　　　請求額
                    oWRITE &= "," & RS("tb1_VN1_197") '　　　　　　5　複数人訪問　実際に基づく申請件数
                    oWRITE &= "," & RS("tb1_VN1_198") '　看護師等２人での訪問　決定件数
                    oWRITE &= "," & RS("tb1_VN1_199") '　　　　　　　　　　　　　　　整数
                    oWRITE &= "," & """" & "合計" & """" '合計　申請件数
                    oWRITE &= "," & RS("tb1_VN1_221") '　　　　　　　　　　　　　　　決定件数
                    oWRITE &= "," & RS("tb1_VN1_222") '　　　　　　　　　　　　　　　延べ訪問回数
                    oWRITE &= "," & RS("tb1_VN1_223") '　　　　　　　　　　　　　　　費用額
                    oWRITE &= "," & RS("tb1_VN1_224") '　　　　　　　　　　　　　　　特別調整高額
                    oWRITE &= "," & RS("tb1_VN1_225") '　　　　　　　　　　　　　　　計　一部負担金額
                    oWRITE &= "," & RS("tb1_VN1_226") '　　　　　　　　　　　　　　　請求額
                    oWRITE &= "," & RS("tb1_VN1_227") '　　　　　　　　　　　　　再掲　精神加算決定件数
                    oWRITE &= "," & RS("tb1_VN1_228") '　　　　　　　　　　　　　　　延べ訪問回数
                    oWRITE &= "," & RS("tb1_VN1_229") '　　　　　　　　　　　　　　　費用額
                    ' The two carry-over groups start with an empty quoted field followed by
                    ' zeros, and they take no values from the query.
                    oWRITE &= "," & """" & """" '前月までの繰越し分　決定件数
                    oWRITE &= "," & 0    '　　　　　延べ訪問回数
                    oWRITE &= "," & 0    '　　　　　費用額
                    oWRITE &= "," & 0    '　　　　　特別調整高額
                    oWRITE &= "," & 0    '　　　　　一部負担金額
                    oWRITE &= "," & 0    '　　　　　請求額
                    oWRITE &= "," & 0    '　　　　　　　再掲　繰越し分の請求に係る当月サービス提供分　決定件数
                    oWRITE &= "," & 0    '　　　　　　　　　　　　　　延べ訪問回数
                    oWRITE &= "," & 0    '　　　　　　　　　　　　　　費用額
                    oWRITE &= "," & 0
                    oWRITE &= "," & """" & """" '翌月以降への繰越し分　決定件数
                    oWRITE &= "," & 0    '　　　　　延べ訪問回数
                    oWRITE &= "," & 0    '　　　　　費用額
                    oWRITE &= "," & 0    '　　　　　特別調整高額
                    oWRITE &= "," & 0    '　　　　　一部負担金額
                    oWRITE &= "," & 0    '　　　　　請求額
                    oWRITE &= "," & 0    '　　　　　　　再掲　本月サービス分繰越し件数
                    oWRITE &= "," & 0    '　　　　　　　　　　　　　　延べ訪問回数
                    oWRITE &= "," & 0    '　　　　　　　　　　　　　　費用額
                    oWRITE &= "," & 0

                    ' The finished line passes through CNM_CUT, and its result is what gets
                    ' written.
                    oWRITE = CNM_CUT(oWRITE)

                    ' WriteLine ends each record with the writer's default line terminator.
                    SW.WriteLine(oWRITE)
                    OUTCNT = OUTCNT + 1

                Loop

            End If

            ' A normal close flushes the buffered lines to disk. Clearing oOpen afterward stops
            ' Finally from closing the writer a second time.
            SW.Close()
            oOpen = False

        Catch ex As Exception
            ' The original exception is kept as InnerException, and its message is prefixed with
            ' the method name.
            Throw New Exception("V下1CSV02 " & ex.Message, ex)
        Finally
            ' This close runs only when the Try exited before its own Close, so partly written
            ' content is still flushed and the file handle is released.
            If oOpen = True Then
                SW.Close()
            End If

            'ファイル削除
            If OUTCNT = 0 And EXISTS_FLG = False And System.IO.File.Exists(pPATH) = True Then
                ' The file is deleted only when no line was written, it did not exist before this
                ' call, and it exists now. In that case this call created an empty file. Otherwise
                ' OUTCNT is added to TANCNT, and this also happens after an exception.
                System.IO.File.Delete(pPATH)
            Else
                ' For example, TANCNT 10 and OUTCNT 3 give 13. When the file already existed and
                ' no rows matched, TANCNT gets 0 added and the file is left in place.
                TANCNT = TANCNT + OUTCNT
            End If

            ' The reader is released in every outcome. It stays Nothing only if the query call
            ' itself failed.
            If RS IsNot Nothing Then
                RS.Dispose()
            End If

        End Try

        ' Execution reaches this point only when the Try completed without throwing, because a
        ' caught exception is always rethrown.
        V下1CSV02 = True

        Exit Function

    End Function

End Class
End Namespace
