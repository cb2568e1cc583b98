' Builds the text of one SQL SELECT that reads a filtered set of rows from V03_01 for the V03画面03
' page, and returns it as a string without running it. The column list is a fixed run of
' concatenations. The WHERE clause is filled from the values gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ,
' gikbn1 and gdiv, which are held outside this method, so they must hold the wanted keys before
' Sql_Select_Set is called. The method reads that shared state but changes none of it, so the same
' values always give the same text.
Imports System.Data.Common
Imports System.Data.OleDb
Namespace KLTAN13
Partial Public Class V03画面03
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' 抽出Select文
    ''' </summary>
    ''' <returns>SQL Select文の編集</returns>
    Private Function Sql_Select_Set() As String
        ' The empty start is replaced by the first assignment below, so the result always begins
        ' with the select keyword.
        Dim strSelect As String = ""

        strSelect = "select "
        ' Every column gets an alias made of tb1_ plus its own name, so code that reads the result
        ' by name must use the prefixed form, such as tb1_NENDO rather than NENDO. This first
        ' piece starts with a space while every later one starts with a comma, which keeps the
        ' list free of a leading comma.
        strSelect += " tb1.NENDO as tb1_NENDO"
        strSelect += ",tb1.DIV as tb1_DIV"
        strSelect += ",tb1.区分 as tb1_区分"
        strSelect += ",tb1.TCD as tb1_TCD"
        strSelect += ",tb1.HCD as tb1_HCD"
        ' From here through VN3_218 the VN3_ columns rise in groups that skip some numbers. The
        ' skipped ones, such as 130 and 111, are appended further down, so the order of columns in
        ' the result is not numeric.
        strSelect += ",tb1.VN3_101 as tb1_VN3_101"
        strSelect += ",tb1.VN3_102 as tb1_VN3_102"
        strSelect += ",tb1.VN3_104 as tb1_VN3_104"
        strSelect += ",tb1.VN3_105 as tb1_VN3_105"
        strSelect += ",tb1.VN3_106 as tb1_VN3_106"
        strSelect += ",tb1.VN3_107 as tb1_VN3_107"
        strSelect += ",tb1.VN3_108 as tb1_VN3_108"
        strSelect += ",tb1.VN3_115 as tb1_VN3_115"
        strSelect += ",tb1.VN3_116 as tb1_VN3_116"
        strSelect += ",tb1.VN3_118 as tb1_VN3_118"
        strSelect += ",tb1.VN3_131 as tb1_VN3_131"
        strSelect += ",tb1.VN3_132 as tb1_VN3_132"
        strSelect += ",tb1.VN3_134 as tb1_VN3_134"
        strSelect += ",tb1.VN3_135 as tb1_VN3_135"
        strSelect += ",tb1.VN3_136 as tb1_VN3_136"
        strSelect += ",tb1.VN3_137 as tb1_VN3_137"
        strSelect += ",tb1.VN3_138 as tb1_VN3_138"
        strSelect += ",tb1.VN3_141 as tb1_VN3_141"
        strSelect += ",tb1.VN3_142 as tb1_VN3_142"
        strSelect += ",tb1.VN3_144 as tb1_VN3_144"
        strSelect += ",tb1.VN3_145 as tb1_VN3_145"
        strSelect += ",tb1.VN3_146 as tb1_VN3_146"
        strSelect += ",tb1.VN3_147 as tb1_VN3_147"
        strSelect += ",tb1.VN3_148 as tb1_VN3_148"
        strSelect += ",tb1.VN3_151 as tb1_VN3_151"
        strSelect += ",tb1.VN3_152 as tb1_VN3_152"
        strSelect += ",tb1.VN3_154 as tb1_VN3_154"
        strSelect += ",tb1.VN3_155 as tb1_VN3_155"
        strSelect += ",tb1.VN3_156 as tb1_VN3_156"
        strSelect += ",tb1.VN3_157 as tb1_VN3_157"
        strSelect += ",tb1.VN3_158 as tb1_VN3_158"
        strSelect += ",tb1.VN3_161 as tb1_VN3_161"
        strSelect += ",tb1.VN3_162 as tb1_VN3_162"
        strSelect += ",tb1.VN3_164 as tb1_VN3_164"
        strSelect += ",tb1.VN3_166 as tb1_VN3_166"
        strSelect += ",tb1.VN3_167 as tb1_VN3_167"
        strSelect += ",tb1.VN3_168 as tb1_VN3_168"
        strSelect += ",tb1.VN3_171 as tb1_VN3_171"
        strSelect += ",tb1.VN3_172 as tb1_VN3_172"
        strSelect += ",tb1.VN3_174 as tb1_VN3_174"
        strSelect += ",tb1.VN3_175 as tb1_VN3_175"
        strSelect += ",tb1.VN3_176 as tb1_VN3_176"
        strSelect += ",tb1.VN3_177 as tb1_VN3_177"
        strSelect += ",tb1.VN3_178 as tb1_VN3_178"
        strSelect += ",tb1.VN3_181 as tb1_VN3_181"
        strSelect += ",tb1.VN3_182 as tb1_VN3_182"
        strSelect += ",tb1.VN3_184 as tb1_VN3_184"
        strSelect += ",tb1.VN3_185 as tb1_VN3_185"
        strSelect += ",tb1.VN3_186 as tb1_VN3_186"
        strSelect += ",tb1.VN3_187 as tb1_VN3_187"
        strSelect += ",tb1.VN3_188 as tb1_VN3_188"
        strSelect += ",tb1.VN3_191 as tb1_VN3_191"
        strSelect += ",tb1.VN3_192 as tb1_VN3_192"
        strSelect += ",tb1.VN3_194 as tb1_VN3_194"
        strSelect += ",tb1.VN3_195 as tb1_VN3_195"
        strSelect += ",tb1.VN3_196 as tb1_VN3_196"
        strSelect += ",tb1.VN3_197 as tb1_VN3_197"
        strSelect += ",tb1.VN3_198 as tb1_VN3_198"
        strSelect += ",tb1.VN3_201 as tb1_VN3_201"
        strSelect += ",tb1.VN3_202 as tb1_VN3_202"
        strSelect += ",tb1.VN3_204 as tb1_VN3_204"
        strSelect += ",tb1.VN3_205 as tb1_VN3_205"
        strSelect += ",tb1.VN3_206 as tb1_VN3_206"
        strSelect += ",tb1.VN3_207 as tb1_VN3_207"
        strSelect += ",tb1.VN3_208 as tb1_VN3_208"
        strSelect += ",tb1.VN3_211 as tb1_VN3_211"
        strSelect += ",tb1.VN3_212 as tb1_VN3_212"
        strSelect += ",tb1.VN3_214 as tb1_VN3_214"
        strSelect += ",tb1.VN3_215 as tb1_VN3_215"
        strSelect += ",tb1.VN3_216 as tb1_VN3_216"
        strSelect += ",tb1.VN3_217 as tb1_VN3_217"
        strSelect += ",tb1.VN3_218 as tb1_VN3_218"
        ' The tens from 130 to 210, and the block that follows, come after VN3_218, so any reader
        ' that relies on column position must follow this listed order.
        strSelect += ",tb1.VN3_130 as tb1_VN3_130"
        strSelect += ",tb1.VN3_140 as tb1_VN3_140"
        strSelect += ",tb1.VN3_150 as tb1_VN3_150"
        strSelect += ",tb1.VN3_160 as tb1_VN3_160"
        strSelect += ",tb1.VN3_170 as tb1_VN3_170"
        strSelect += ",tb1.VN3_180 as tb1_VN3_180"
        strSelect += ",tb1.VN3_190 as tb1_VN3_190"
        strSelect += ",tb1.VN3_200 as tb1_VN3_200"
        strSelect += ",tb1.VN3_210 as tb1_VN3_210"
        strSelect += ",tb1.VN3_165 as tb1_VN3_165"
        strSelect += ",tb1.VN3_111 as tb1_VN3_111"
        strSelect += ",tb1.VN3_121 as tb1_VN3_121"
        strSelect += ",tb1.VN3_122 as tb1_VN3_122"
        strSelect += ",tb1.VN3_123 as tb1_VN3_123"
        strSelect += ",tb1.VN3_124 as tb1_VN3_124"
        strSelect += ",tb1.VN3_125 as tb1_VN3_125"
        strSelect += ",tb1.VN3_126 as tb1_VN3_126"
        strSelect += ",tb1.VN3_127 as tb1_VN3_127"
        strSelect += ",tb1.VN3_128 as tb1_VN3_128"
        strSelect += ",tb1.VN3_133 as tb1_VN3_133"
        strSelect += ",tb1.VN3_143 as tb1_VN3_143"
        strSelect += ",tb1.VN3_153 as tb1_VN3_153"
        strSelect += ",tb1.VN3_163 as tb1_VN3_163"
        strSelect += ",tb1.VN3_173 as tb1_VN3_173"
        strSelect += ",tb1.VN3_183 as tb1_VN3_183"
        strSelect += ",tb1.VN3_193 as tb1_VN3_193"
        strSelect += ",tb1.VN3_203 as tb1_VN3_203"
        strSelect += ",tb1.VN3_213 as tb1_VN3_213"
        ' VN3_221 to VN3_228 appear only here, after all the other VN3_ columns.
        strSelect += ",tb1.VN3_221 as tb1_VN3_221"
        strSelect += ",tb1.VN3_222 as tb1_VN3_222"
        strSelect += ",tb1.VN3_223 as tb1_VN3_223"
        strSelect += ",tb1.VN3_224 as tb1_VN3_224"
        strSelect += ",tb1.VN3_225 as tb1_VN3_225"
        strSelect += ",tb1.VN3_226 as tb1_VN3_226"
        strSelect += ",tb1.VN3_227 as tb1_VN3_227"
        strSelect += ",tb1.VN3_228 as tb1_VN3_228"
        strSelect += ",tb1.UPDCHK as tb1_UPDCHK"
        ' The from clause begins with a space so that it does not run into the last alias. A new
        ' column has to be appended above this line, with its own leading comma.
        strSelect += " from V03_01 as tb1"

        ' TCD, HCD, 区分 and DIV get their values pasted in without quotes, while TUKI alone is
        ' wrapped in single quotes as a text literal. TUKI filters the rows but is not among the
        ' selected columns. For example, the values 1, 2, "03", 4 and 5 give, apart from extra
        ' spaces, where tb1.TCD = 1 and tb1.HCD = 2 and tb1.TUKI = '03' and tb1.区分 = 4 And tb1.DIV
        ' = 5.
        strSelect = strSelect & "  where tb1.TCD  =   " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "  and  tb1.HCD  =   " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "  and  tb1.TUKI  =   '" & gﾈﾝｹﾞﾂ & "'  and  tb1.区分 =  " & gikbn1 & " And tb1.DIV = " & gdiv

        ' The semicolon closes the statement, so any text a caller appended later would come after
        ' the terminator.
        strSelect += ";"
        ' Only the text is returned. Nothing is opened or executed here, so running the statement
        ' and handling its errors are left to the caller.
        Return strSelect

    End Function

End Class
End Namespace
