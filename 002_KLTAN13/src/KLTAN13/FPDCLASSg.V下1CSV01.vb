' Appends to the file at pPATH one CSV line for each row of V01_01 that matches the given month,
' prefecture code, insurer code and 区分, using code page 932. The query is built as text and run
' through db.ExecuteSql2. Each row becomes a fixed line of 136 fields: six header fields, then
' thirteen groups, each one quoted text cell followed by nine numeric cells. Each written line
' increments the class-level OUTCNT. After the file closes, that count is added to TANCNT, or, if
' this call created the file and wrote nothing, the empty file is deleted. Errors are rethrown
' with the method name prefixed; a normal finish returns True.
Option Strict Off
Option Explicit On

Imports KLTAN13.CmnClassAll
Imports System.IO
Imports System.Data.Odbc
Imports System.Text
Imports System.Web.HttpContext

Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' V下1CSV01(出力)
    ''' </summary>
    ''' <param name="pPATH"></param>
    ''' <param name="g年度"></param>
    ''' <param name="g年月"></param>
    ''' <param name="g都道府県番号"></param>
    ''' <param name="g保険者番号"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function V下1CSV01(pPATH As String, g年度 As String, g年月 As String, g都道府県番号 As Integer, g保険者番号 As Integer, g保険者区分 As Integer) As Boolean
        ' The reader is declared outside the Try so the Finally block can dispose it whether or
        ' not the query ran.
        Dim exItem As System.Data.Odbc.OdbcDataReader = Nothing
        Dim SqlSTRING As String = ""
        Dim PRTline As String = ""

        SqlSTRING = ""

        ' The column list is spelled out one by one because the writer below reads every value by
        ' its tb1_ alias; renaming or dropping an alias here makes the matching exItem lookup fail
        ' at run time.
        SqlSTRING += "select "
        SqlSTRING += " tb1.NENDO As tb1_NENDO"
        SqlSTRING += ",tb1.TUKI As tb1_TUKI"
        SqlSTRING += ",tb1.TCD As tb1_TCD"
        SqlSTRING += ",tb1.HCD As tb1_HCD"
        SqlSTRING += ",tb1.DIV As tb1_DIV"
        SqlSTRING += ",tb1.区分 As tb1_区分"
        SqlSTRING += ",tb1.VN1_101 As tb1_VN1_101"
        SqlSTRING += ",tb1.VN1_102 As tb1_VN1_102"
        SqlSTRING += ",tb1.VN1_104 As tb1_VN1_104"
        SqlSTRING += ",tb1.VN1_105 As tb1_VN1_105"
        SqlSTRING += ",tb1.VN1_106 As tb1_VN1_106"
        SqlSTRING += ",tb1.VN1_107 As tb1_VN1_107"
        SqlSTRING += ",tb1.VN1_108 As tb1_VN1_108"
        SqlSTRING += ",tb1.VN1_109 As tb1_VN1_109"
        SqlSTRING += ",tb1.VN1_111 As tb1_VN1_111"
        SqlSTRING += ",tb1.VN1_115 As tb1_VN1_115"
        SqlSTRING += ",tb1.VN1_116 As tb1_VN1_116"
        SqlSTRING += ",tb1.VN1_118 As tb1_VN1_118"
        SqlSTRING += ",tb1.VN1_119 As tb1_VN1_119"
        SqlSTRING += ",tb1.VN1_121 As tb1_VN1_121"
        SqlSTRING += ",tb1.VN1_122 As tb1_VN1_122"
        SqlSTRING += ",tb1.VN1_123 As tb1_VN1_123"
        SqlSTRING += ",tb1.VN1_124 As tb1_VN1_124"
        SqlSTRING += ",tb1.VN1_125 As tb1_VN1_125"
        SqlSTRING += ",tb1.VN1_126 As tb1_VN1_126"
        SqlSTRING += ",tb1.VN1_127 As tb1_VN1_127"
        SqlSTRING += ",tb1.VN1_128 As tb1_VN1_128"
        SqlSTRING += ",tb1.VN1_129 As tb1_VN1_129"
        SqlSTRING += ",tb1.VN1_130 As tb1_VN1_130"
        SqlSTRING += ",tb1.VN1_131 As tb1_VN1_131"
        SqlSTRING += ",tb1.VN1_132 As tb1_VN1_132"
        SqlSTRING += ",tb1.VN1_133 As tb1_VN1_133"
        SqlSTRING += ",tb1.VN1_134 As tb1_VN1_134"
        SqlSTRING += ",tb1.VN1_135 As tb1_VN1_135"
        SqlSTRING += ",tb1.VN1_136 As tb1_VN1_136"
        SqlSTRING += ",tb1.VN1_137 As tb1_VN1_137"
        SqlSTRING += ",tb1.VN1_138 As tb1_VN1_138"
        SqlSTRING += ",tb1.VN1_139 As tb1_VN1_139"
        SqlSTRING += ",tb1.VN1_140 As tb1_VN1_140"
        SqlSTRING += ",tb1.VN1_141 As tb1_VN1_141"
        SqlSTRING += ",tb1.VN1_142 As tb1_VN1_142"
        SqlSTRING += ",tb1.VN1_143 As tb1_VN1_143"
        SqlSTRING += ",tb1.VN1_144 As tb1_VN1_144"
        SqlSTRING += ",tb1.VN1_145 As tb1_VN1_145"
        SqlSTRING += ",tb1.VN1_146 As tb1_VN1_146"
        SqlSTRING += ",tb1.VN1_147 As tb1_VN1_147"
        SqlSTRING += ",tb1.VN1_148 As tb1_VN1_148"
        SqlSTRING += ",tb1.VN1_149 As tb1_VN1_149"
        SqlSTRING += ",tb1.VN1_150 As tb1_VN1_150"
        SqlSTRING += ",tb1.VN1_151 As tb1_VN1_151"
        SqlSTRING += ",tb1.VN1_152 As tb1_VN1_152"

        ' The select list jumps from VN1_199 to VN1_221 and also skips 103, 110, 112–114, 117, 120
        ' and 200–220. The CSV builder below fills those slots with literals instead of reading
        ' them.
        SqlSTRING += ",tb1.VN1_153 As tb1_VN1_153"
        SqlSTRING += ",tb1.VN1_154 As tb1_VN1_154"
        SqlSTRING += ",tb1.VN1_155 As tb1_VN1_155"
        SqlSTRING += ",tb1.VN1_156 As tb1_VN1_156"
        SqlSTRING += ",tb1.VN1_157 As tb1_VN1_157"
        SqlSTRING += ",tb1.VN1_158 As tb1_VN1_158"
        SqlSTRING += ",tb1.VN1_159 As tb1_VN1_159"
        SqlSTRING += ",tb1.VN1_160 As tb1_VN1_160"
        SqlSTRING += ",tb1.VN1_161 As tb1_VN1_161"
        SqlSTRING += ",tb1.VN1_162 As tb1_VN1_162"


        SqlSTRING += ",tb1.VN1_163 As tb1_VN1_163"
        SqlSTRING += ",tb1.VN1_164 As tb1_VN1_164"
        SqlSTRING += ",tb1.VN1_165 As tb1_VN1_165"
        SqlSTRING += ",tb1.VN1_166 As tb1_VN1_166"
        SqlSTRING += ",tb1.VN1_167 As tb1_VN1_167"
        SqlSTRING += ",tb1.VN1_168 As tb1_VN1_168"
        SqlSTRING += ",tb1.VN1_169 As tb1_VN1_169"
        SqlSTRING += ",tb1.VN1_170 As tb1_VN1_170"
        SqlSTRING += ",tb1.VN1_171 As tb1_VN1_171"
        SqlSTRING += ",tb1.VN1_172 As tb1_VN1_172"

        SqlSTRING += ",tb1.VN1_173 As tb1_VN1_173"
        SqlSTRING += ",tb1.VN1_174 As tb1_VN1_174"
        SqlSTRING += ",tb1.VN1_175 As tb1_VN1_175"
        SqlSTRING += ",tb1.VN1_176 As tb1_VN1_176"
        SqlSTRING += ",tb1.VN1_177 As tb1_VN1_177"
        SqlSTRING += ",tb1.VN1_178 As tb1_VN1_178"
        SqlSTRING += ",tb1.VN1_179 As tb1_VN1_179"
        SqlSTRING += ",tb1.VN1_180 As tb1_VN1_180"
        SqlSTRING += ",tb1.VN1_181 As tb1_VN1_181"
        SqlSTRING += ",tb1.VN1_182 As tb1_VN1_182"


        SqlSTRING += ",tb1.VN1_183 As tb1_VN1_183"
        SqlSTRING += ",tb1.VN1_184 As tb1_VN1_184"
        SqlSTRING += ",tb1.VN1_185 As tb1_VN1_185"
        SqlSTRING += ",tb1.VN1_186 As tb1_VN1_186"
        SqlSTRING += ",tb1.VN1_187 As tb1_VN1_187"
        SqlSTRING += ",tb1.VN1_188 As tb1_VN1_188"
        SqlSTRING += ",tb1.VN1_189 As tb1_VN1_189"
        SqlSTRING += ",tb1.VN1_190 As tb1_VN1_190"
        SqlSTRING += ",tb1.VN1_191 As tb1_VN1_191"
        SqlSTRING += ",tb1.VN1_192 As tb1_VN1_192"

        SqlSTRING += ",tb1.VN1_193 As tb1_VN1_193"
        SqlSTRING += ",tb1.VN1_194 As tb1_VN1_194"
        SqlSTRING += ",tb1.VN1_195 As tb1_VN1_195"
        SqlSTRING += ",tb1.VN1_196 As tb1_VN1_196"
        SqlSTRING += ",tb1.VN1_197 As tb1_VN1_197"
        SqlSTRING += ",tb1.VN1_198 As tb1_VN1_198"
        SqlSTRING += ",tb1.VN1_199 As tb1_VN1_199"

        SqlSTRING += ",tb1.VN1_221 As tb1_VN1_221"
        SqlSTRING += ",tb1.VN1_222 As tb1_VN1_222"
        SqlSTRING += ",tb1.VN1_223 As tb1_VN1_223"
        SqlSTRING += ",tb1.VN1_224 As tb1_VN1_224"
        SqlSTRING += ",tb1.VN1_225 As tb1_VN1_225"
        SqlSTRING += ",tb1.VN1_226 As tb1_VN1_226"
        SqlSTRING += ",tb1.VN1_227 As tb1_VN1_227"
        SqlSTRING += ",tb1.VN1_228 As tb1_VN1_228"
        SqlSTRING += ",tb1.VN1_229 As tb1_VN1_229"

        ' Only the month, prefecture, insurer and 区分 come from the caller; DIV is fixed at 1. For
        ' example, with g都道府県番号=13, g保険者番号=5 and g保険者区分=2, the tail reads "TCD=13 AND HCD=5 AND
        ' tb1.DIV=1 AND tb1.区分=2".
        SqlSTRING += " from V01_01 As tb1 "
        ' Only g年月 is quoted, and each single quote in it is doubled, so O'x becomes O''x inside
        ' the literal. The three Integer parameters are concatenated as plain numbers.
        SqlSTRING += "  where tb1.TUKI='" & Replace(g年月, "'", "''") & "' AND tb1.TCD=" & g都道府県番号 & " AND tb1.HCD=" & g保険者番号 & " AND tb1.DIV=1 AND tb1.区分=" & g保険者区分

        ' When several NENDO values match the same month and codes, they are written in ascending
        ' order, one CSV line each.
        SqlSTRING += " ORDER BY NENDO ASC "

        ' The result is set to False first, but any failure leaves through the Throw in the Catch
        ' block. A caller therefore sees either True or an exception.
        V下1CSV01 = False

        ' Existence is checked before the writer is created, because creating the StreamWriter
        ' makes the file. This flag is the only record of whether this call created the file, and
        ' the Finally block needs it.
        Dim InpFileSw As Boolean = System.IO.File.Exists(pPATH)

        ' Code page 932 is the Windows Japanese encoding, so the labels 計, 訪問看護, 小計 and 合計 are
        ' written as multi-byte text in that encoding.
        Dim enc As Encoding = Encoding.GetEncoding(932)
        ' The append flag is True, so lines from this call follow whatever other export calls
        ' already wrote to the same path.
        Dim wrtStream As New StreamWriter(pPATH, True, enc)
        ' This flag tracks whether the writer still needs closing, so the Finally block closes it
        ' exactly once.
        Dim sw_open As Boolean = True
        Try

            ' OUTCNT is a class-level counter. It is reset here so the Finally block sees only the
            ' lines written by this call.
            OUTCNT = 0

            exItem = db.ExecuteSql2(SqlSTRING)

            ' With no matching rows the loop is skipped and OUTCNT stays 0. That is the case in
            ' which the Finally block may delete a newly created file.
            If exItem.HasRows Then

                While exItem.Read()
                    Dim wDate As Date = exItem("tb1_NENDO")
                    Dim DIV As String = exItem("tb1_DIV")
                    ' A stored 区分 of 0 is written as 1, and any other value is written as is. So 0
                    ' yields the type cell "V11" and 2 yields "V21".
                    Dim 区分 As String

                    区分 = If(exItem("tb1_区分") = 0, 1, exItem("tb1_区分"))

                    PRTline = ""

                    ' Takes two characters starting at index 5 of the GetWareki result. A result
                    ' shorter than seven characters throws, and the Catch block reports that with
                    ' the method-name prefix.
                    PRTline = PRTline & """" & GetWareki(exItem("tb1_NENDO")).Substring(5, 2) & """"       '年度

                    ' Takes four characters from index 5 of the GetWarekiYM result, with the same
                    ' length requirement as the year cell.
                    PRTline = PRTline & ",""" & GetWarekiYM(exItem("tb1_TUKI")).Substring(5, 4) & """"      '審査年月

                    ' The codes are zero-padded to fixed widths: TCD 1 becomes "01" and HCD 7
                    ' becomes "007". Integer.Parse throws if the stored value is not a whole
                    ' number.
                    PRTline = PRTline & "," & Integer.Parse(exItem("tb1_TCD")).ToString("00")        '都道府県
                    PRTline = PRTline & "," & Integer.Parse(exItem("tb1_HCD")).ToString("000")         '保険者(国保)

                    PRTline = PRTline & ",""" & "V" & 区分 & "1"""    '""""　V1 固定
                    ' The sixth header field is always the unquoted constant 1, regardless of the
                    ' row.
                    PRTline = PRTline & "," & CStr(1)    '""　1 固定


                    ' This quoted label starts the first group; 101 through 109 follow as its nine
                    ' numbers.
                    PRTline = PRTline & ",""計"""

                    PRTline = PRTline & "," & exItem("tb1_VN1_101")
                    PRTline = PRTline & "," & exItem("tb1_VN1_102")
                    ' VN1_103 is not selected. A literal 0 holds its slot so the group still has
                    ' nine numeric cells and every later column keeps its position.
                    PRTline = PRTline & "," & CStr(0)           '削除 20200422
                    PRTline = PRTline & "," & exItem("tb1_VN1_104")
                    PRTline = PRTline & "," & exItem("tb1_VN1_105")
                    PRTline = PRTline & "," & exItem("tb1_VN1_106")
                    PRTline = PRTline & "," & exItem("tb1_VN1_107")
                    PRTline = PRTline & "," & exItem("tb1_VN1_108")
                    PRTline = PRTline & "," & exItem("tb1_VN1_109")
                    ' The second group begins here; the zeros below take the place of 112, 113,
                    ' 114 and 117, which are not selected.
                    PRTline = PRTline & ",""訪問看護"""

                    PRTline = PRTline & "," & exItem("tb1_VN1_111")
                    PRTline = PRTline & "," & CStr(0)           '削除 20200422
                    PRTline = PRTline & "," & CStr(0)           '削除 20200422
                    PRTline = PRTline & "," & CStr(0)           '削除 20200422
                    PRTline = PRTline & "," & exItem("tb1_VN1_115")
                    PRTline = PRTline & "," & exItem("tb1_VN1_116")
                    PRTline = PRTline & "," & CStr(0)           '削除 20200422
                    PRTline = PRTline & "," & exItem("tb1_VN1_118")
                    PRTline = PRTline & "," & exItem("tb1_VN1_119")
                    ' The third group begins; from here the column numbers run without gaps from
                    ' 121.
                    PRTline = PRTline & ",""小計"""

                    PRTline = PRTline & "," & exItem("tb1_VN1_121")
                    PRTline = PRTline & "," & exItem("tb1_VN1_122")
                    PRTline = PRTline & "," & exItem("tb1_VN1_123")
                    PRTline = PRTline & "," & exItem("tb1_VN1_124")
                    PRTline = PRTline & "," & exItem("tb1_VN1_125")
                    PRTline = PRTline & "," & exItem("tb1_VN1_126")
                    PRTline = PRTline & "," & exItem("tb1_VN1_127")
                    PRTline = PRTline & "," & exItem("tb1_VN1_128")
                    PRTline = PRTline & "," & exItem("tb1_VN1_129")
                    ' From VN1_130 onward, every tenth column is written in quotes as the text
                    ' cell that opens the next group, rather than as a number.
                    PRTline = PRTline & ",""" & exItem("tb1_VN1_130") & """"

                    PRTline = PRTline & "," & exItem("tb1_VN1_131")
                    PRTline = PRTline & "," & exItem("tb1_VN1_132")
                    PRTline = PRTline & "," & exItem("tb1_VN1_133")
                    PRTline = PRTline & "," & exItem("tb1_VN1_134")
                    PRTline = PRTline & "," & exItem("tb1_VN1_135")
                    PRTline = PRTline & "," & exItem("tb1_VN1_136")
                    PRTline = PRTline & "," & exItem("tb1_VN1_137")
                    PRTline = PRTline & "," & exItem("tb1_VN1_138")
                    PRTline = PRTline & "," & exItem("tb1_VN1_139")
                    PRTline = PRTline & ",""" & exItem("tb1_VN1_140") & """"

                    PRTline = PRTline & "," & exItem("tb1_VN1_141")
                    PRTline = PRTline & "," & exItem("tb1_VN1_142")
                    PRTline = PRTline & "," & exItem("tb1_VN1_143")
                    PRTline = PRTline & "," & exItem("tb1_VN1_144")
                    PRTline = PRTline & "," & exItem("tb1_VN1_145")
                    PRTline = PRTline & "," & exItem("tb1_VN1_146")
                    PRTline = PRTline & "," & exItem("tb1_VN1_147")
                    PRTline = PRTline & "," & exItem("tb1_VN1_148")
                    PRTline = PRTline & "," & exItem("tb1_VN1_149")
                    PRTline = PRTline & ",""" & exItem("tb1_VN1_150") & """"

                    PRTline = PRTline & "," & exItem("tb1_VN1_151")
                    PRTline = PRTline & "," & exItem("tb1_VN1_152")
                    PRTline = PRTline & "," & exItem("tb1_VN1_153")
                    PRTline = PRTline & "," & exItem("tb1_VN1_154")
                    PRTline = PRTline & "," & exItem("tb1_VN1_155")
                    PRTline = PRTline & "," & exItem("tb1_VN1_156")
                    PRTline = PRTline & "," & exItem("tb1_VN1_157")
                    PRTline = PRTline & "," & exItem("tb1_VN1_158")
                    PRTline = PRTline & "," & exItem("tb1_VN1_159")
                    PRTline = PRTline & ",""" & exItem("tb1_VN1_160") & """"

                    PRTline = PRTline & "," & exItem("tb1_VN1_161")
                    PRTline = PRTline & "," & exItem("tb1_VN1_162")
                    PRTline = PRTline & "," & exItem("tb1_VN1_163")
                    PRTline = PRTline & "," & exItem("tb1_VN1_164")
                    PRTline = PRTline & "," & exItem("tb1_VN1_165")
                    PRTline = PRTline & "," & exItem("tb1_VN1_166")
                    PRTline = PRTline & "," & exItem("tb1_VN1_167")
                    PRTline = PRTline & "," & exItem("tb1_VN1_168")
                    PRTline = PRTline & "," & exItem("tb1_VN1_169")
                    PRTline = PRTline & ",""" & exItem("tb1_VN1_170") & """"

                    PRTline = PRTline & "," & exItem("tb1_VN1_171")
                    PRTline = PRTline & "," & exItem("tb1_VN1_172")
                    PRTline = PRTline & "," & exItem("tb1_VN1_173")
                    PRTline = PRTline & "," & exItem("tb1_VN1_174")
                    PRTline = PRTline & "," & exItem("tb1_VN1_175")
                    PRTline = PRTline & "," & exItem("tb1_VN1_176")
                    PRTline = PRTline & "," & exItem("tb1_VN1_177")
                    PRTline = PRTline & "," & exItem("tb1_VN1_178")
                    PRTline = PRTline & "," & exItem("tb1_VN1_179")
                    PRTline = PRTline & ",""" & exItem("tb1_VN1_180") & """"

                    PRTline = PRTline & "," & exItem("tb1_VN1_181")
                    PRTline = PRTline & "," & exItem("tb1_VN1_182")
                    PRTline = PRTline & "," & exItem("tb1_VN1_183")
                    PRTline = PRTline & "," & exItem("tb1_VN1_184")
                    PRTline = PRTline & "," & exItem("tb1_VN1_185")
                    PRTline = PRTline & "," & exItem("tb1_VN1_186")
                    PRTline = PRTline & "," & exItem("tb1_VN1_187")
                    PRTline = PRTline & "," & exItem("tb1_VN1_188")
                    PRTline = PRTline & "," & exItem("tb1_VN1_189")
                    PRTline = PRTline & ",""" & exItem("tb1_VN1_190") & """"

                    PRTline = PRTline & "," & exItem("tb1_VN1_191")
                    PRTline = PRTline & "," & exItem("tb1_VN1_192")
                    PRTline = PRTline & "," & exItem("tb1_VN1_193")
                    PRTline = PRTline & "," & exItem("tb1_VN1_194")
                    PRTline = PRTline & "," & exItem("tb1_VN1_195")
                    PRTline = PRTline & "," & exItem("tb1_VN1_196")
                    PRTline = PRTline & "," & exItem("tb1_VN1_197")
                    PRTline = PRTline & "," & exItem("tb1_VN1_198")
                    PRTline = PRTline & "," & exItem("tb1_VN1_199")
                    ' The last group taken from data uses 221–229, not 201–209. 200 through 220
                    ' never appear in the output.
                    PRTline = PRTline & ",""合計"""

                    PRTline = PRTline & "," & exItem("tb1_VN1_221")
                    PRTline = PRTline & "," & exItem("tb1_VN1_222")
                    PRTline = PRTline & "," & exItem("tb1_VN1_223")
                    PRTline = PRTline & "," & exItem("tb1_VN1_224")
                    PRTline = PRTline & "," & exItem("tb1_VN1_225")
                    PRTline = PRTline & "," & exItem("tb1_VN1_226")
                    PRTline = PRTline & "," & exItem("tb1_VN1_227")
                    PRTline = PRTline & "," & exItem("tb1_VN1_228")
                    PRTline = PRTline & "," & exItem("tb1_VN1_229")
                    ' The last two groups hold no data: each has an empty quoted text cell and
                    ' nine zeros, which keep the line at a fixed 136 fields.
                    PRTline = PRTline & ",""" & "" & """"

                    PRTline = PRTline & "," & CStr(0)           '空　20200422.5
                    PRTline = PRTline & "," & CStr(0)           '空　20200422.5
                    PRTline = PRTline & "," & CStr(0)           '空　20200422.5
                    PRTline = PRTline & "," & CStr(0)           '空　20200422.5
                    PRTline = PRTline & "," & CStr(0)           '空　20200422.5
                    PRTline = PRTline & "," & CStr(0)           '空　20200422.5
                    PRTline = PRTline & "," & CStr(0)           '空　20200422.5
                    PRTline = PRTline & "," & CStr(0)           '空　20200422.5
                    PRTline = PRTline & "," & CStr(0)           '空　20200422.5

                    PRTline = PRTline & ",""" & "" & """"

                    PRTline = PRTline & "," & CStr(0)           '空　20200421
                    PRTline = PRTline & "," & CStr(0)           '空　20200421
                    PRTline = PRTline & "," & CStr(0)           '空　20200421
                    PRTline = PRTline & "," & CStr(0)           '空　20200421
                    PRTline = PRTline & "," & CStr(0)           '空　20200421
                    PRTline = PRTline & "," & CStr(0)           '空　20200421
                    PRTline = PRTline & "," & CStr(0)           '空　20200421
                    PRTline = PRTline & "," & CStr(0)           '空　20200421
                    PRTline = PRTline & "," & CStr(0)           '空　20200421

                    ' The whole line passes through CNM_CUT before it is written. OUTCNT counts
                    ' lines actually written, not rows read.
                    wrtStream.WriteLine(CNM_CUT(PRTline))
                    OUTCNT += 1
                End While

            End If

            ' The writer is closed on the success path and the flag is cleared, so the Finally
            ' block does not close it again.
            wrtStream.Close()
            sw_open = False

        Catch ex As Exception
            ' The original exception is kept as the inner exception, and its message is prefixed
            ' with the method name so the failing export can be identified.
            Throw New Exception("V下1CSV01 " & ex.Message, ex)
        Finally
            ' This close runs only when the Try block failed before its own close, so the writer
            ' is released even when an exception is thrown.
            If sw_open = True Then
                wrtStream.Close()
            End If
            ' The file is deleted only if three things hold: nothing was written in this call, the
            ' file did not exist beforehand, and it exists now. An existing file is never removed,
            ' even when this call added nothing to it.
            If OUTCNT = 0 And InpFileSw = False And System.IO.File.Exists(pPATH) Then
                System.IO.File.Delete(pPATH)
            Else
                ' Every case that keeps the file, including a pre-existing file with zero new
                ' lines, adds this call's count to the running total TANCNT.
                TANCNT += OUTCNT
            End If
            ' The reader is disposed last, after the file is settled; it stays Nothing if the
            ' query call itself threw.
            If exItem IsNot Nothing Then
                exItem.Dispose()
            End If
        End Try
        ' This is reached only when no exception escaped, since the Catch block always rethrows.
        V下1CSV01 = True
    End Function

End Class
End Namespace
