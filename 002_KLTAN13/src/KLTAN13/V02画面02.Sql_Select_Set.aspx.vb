' Builds, as one string, a SELECT statement that reads a single set of columns from V02_01 and
' returns it to the caller in the same page class, which is left to run it. The WHERE clause is
' filled from five values on the page (gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, gikbn1, gdiv), so
' those must be set before this function is called. The function only builds text: it opens no
' connection and does not check any of the inputs.
Namespace KLTAN13
Partial Public Class V02画面02
    Inherits System.Web.UI.Page


    '
    '*********************************************************
    '                       SQL作成
    '*********************************************************
    '
    Private Function Sql_Select_Set() As String
        Dim Sql_Write As String = ""

        ' The statement is built by appending fragments. Each column fragment begins with a comma
        ' and has no trailing space, and the first one begins with a space, so "select " plus "
        ' tb1.NENDO ..." gives "select  tb1.NENDO as tb1_NENDO". Every later keyword fragment must
        ' therefore start with its own space.
        Sql_Write = "select "
        ' Each column is returned under an alias made of "tb1_" plus its own name. Adding a column
        ' means appending one more ",tb1.X as tb1_X" fragment before the from clause.
        Sql_Write = Sql_Write & " tb1.NENDO as tb1_NENDO"
        Sql_Write = Sql_Write & ",tb1.DIV as tb1_DIV"
        Sql_Write = Sql_Write & ",tb1.区分 as tb1_区分"
        Sql_Write = Sql_Write & ",tb1.TCD as tb1_TCD"
        Sql_Write = Sql_Write & ",tb1.HCD as tb1_HCD"
        ' The VN2_ columns here run from 101 to 218 with gaps. Numbers such as 103, 111, 121 to
        ' 128, ending in 0, 3 or 5 (e.g. 130, 133, 165) and 221 to 228 are listed later instead.
        ' The list order is not numeric, so read each value by its alias, not by its place in the
        ' list.
        Sql_Write = Sql_Write & ",tb1.VN2_101 as tb1_VN2_101"
        Sql_Write = Sql_Write & ",tb1.VN2_102 as tb1_VN2_102"
        Sql_Write = Sql_Write & ",tb1.VN2_104 as tb1_VN2_104"
        Sql_Write = Sql_Write & ",tb1.VN2_105 as tb1_VN2_105"
        Sql_Write = Sql_Write & ",tb1.VN2_106 as tb1_VN2_106"
        Sql_Write = Sql_Write & ",tb1.VN2_107 as tb1_VN2_107"
        Sql_Write = Sql_Write & ",tb1.VN2_108 as tb1_VN2_108"
        Sql_Write = Sql_Write & ",tb1.VN2_115 as tb1_VN2_115"
        Sql_Write = Sql_Write & ",tb1.VN2_116 as tb1_VN2_116"
        Sql_Write = Sql_Write & ",tb1.VN2_118 as tb1_VN2_118"
        Sql_Write = Sql_Write & ",tb1.VN2_131 as tb1_VN2_131"
        Sql_Write = Sql_Write & ",tb1.VN2_132 as tb1_VN2_132"
        Sql_Write = Sql_Write & ",tb1.VN2_134 as tb1_VN2_134"
        Sql_Write = Sql_Write & ",tb1.VN2_135 as tb1_VN2_135"
        Sql_Write = Sql_Write & ",tb1.VN2_136 as tb1_VN2_136"
        Sql_Write = Sql_Write & ",tb1.VN2_137 as tb1_VN2_137"
        Sql_Write = Sql_Write & ",tb1.VN2_138 as tb1_VN2_138"
        Sql_Write = Sql_Write & ",tb1.VN2_141 as tb1_VN2_141"
        Sql_Write = Sql_Write & ",tb1.VN2_142 as tb1_VN2_142"
        Sql_Write = Sql_Write & ",tb1.VN2_144 as tb1_VN2_144"
        Sql_Write = Sql_Write & ",tb1.VN2_145 as tb1_VN2_145"
        Sql_Write = Sql_Write & ",tb1.VN2_146 as tb1_VN2_146"
        Sql_Write = Sql_Write & ",tb1.VN2_147 as tb1_VN2_147"
        Sql_Write = Sql_Write & ",tb1.VN2_148 as tb1_VN2_148"
        Sql_Write = Sql_Write & ",tb1.VN2_151 as tb1_VN2_151"
        Sql_Write = Sql_Write & ",tb1.VN2_152 as tb1_VN2_152"
        Sql_Write = Sql_Write & ",tb1.VN2_154 as tb1_VN2_154"
        Sql_Write = Sql_Write & ",tb1.VN2_155 as tb1_VN2_155"
        Sql_Write = Sql_Write & ",tb1.VN2_156 as tb1_VN2_156"
        Sql_Write = Sql_Write & ",tb1.VN2_157 as tb1_VN2_157"
        Sql_Write = Sql_Write & ",tb1.VN2_158 as tb1_VN2_158"
        Sql_Write = Sql_Write & ",tb1.VN2_161 as tb1_VN2_161"
        Sql_Write = Sql_Write & ",tb1.VN2_162 as tb1_VN2_162"
        Sql_Write = Sql_Write & ",tb1.VN2_164 as tb1_VN2_164"
        Sql_Write = Sql_Write & ",tb1.VN2_166 as tb1_VN2_166"
        Sql_Write = Sql_Write & ",tb1.VN2_167 as tb1_VN2_167"
        Sql_Write = Sql_Write & ",tb1.VN2_168 as tb1_VN2_168"
        Sql_Write = Sql_Write & ",tb1.VN2_171 as tb1_VN2_171"
        Sql_Write = Sql_Write & ",tb1.VN2_172 as tb1_VN2_172"
        Sql_Write = Sql_Write & ",tb1.VN2_174 as tb1_VN2_174"
        Sql_Write = Sql_Write & ",tb1.VN2_175 as tb1_VN2_175"
        Sql_Write = Sql_Write & ",tb1.VN2_176 as tb1_VN2_176"
        Sql_Write = Sql_Write & ",tb1.VN2_177 as tb1_VN2_177"
        Sql_Write = Sql_Write & ",tb1.VN2_178 as tb1_VN2_178"
        Sql_Write = Sql_Write & ",tb1.VN2_181 as tb1_VN2_181"
        Sql_Write = Sql_Write & ",tb1.VN2_182 as tb1_VN2_182"
        Sql_Write = Sql_Write & ",tb1.VN2_184 as tb1_VN2_184"
        Sql_Write = Sql_Write & ",tb1.VN2_185 as tb1_VN2_185"
        Sql_Write = Sql_Write & ",tb1.VN2_186 as tb1_VN2_186"
        Sql_Write = Sql_Write & ",tb1.VN2_187 as tb1_VN2_187"
        Sql_Write = Sql_Write & ",tb1.VN2_188 as tb1_VN2_188"
        Sql_Write = Sql_Write & ",tb1.VN2_191 as tb1_VN2_191"
        Sql_Write = Sql_Write & ",tb1.VN2_192 as tb1_VN2_192"
        Sql_Write = Sql_Write & ",tb1.VN2_194 as tb1_VN2_194"
        Sql_Write = Sql_Write & ",tb1.VN2_195 as tb1_VN2_195"
        Sql_Write = Sql_Write & ",tb1.VN2_196 as tb1_VN2_196"
        Sql_Write = Sql_Write & ",tb1.VN2_197 as tb1_VN2_197"
        Sql_Write = Sql_Write & ",tb1.VN2_198 as tb1_VN2_198"
        Sql_Write = Sql_Write & ",tb1.VN2_201 as tb1_VN2_201"
        Sql_Write = Sql_Write & ",tb1.VN2_202 as tb1_VN2_202"
        Sql_Write = Sql_Write & ",tb1.VN2_204 as tb1_VN2_204"
        Sql_Write = Sql_Write & ",tb1.VN2_205 as tb1_VN2_205"
        Sql_Write = Sql_Write & ",tb1.VN2_206 as tb1_VN2_206"
        Sql_Write = Sql_Write & ",tb1.VN2_207 as tb1_VN2_207"
        Sql_Write = Sql_Write & ",tb1.VN2_208 as tb1_VN2_208"
        Sql_Write = Sql_Write & ",tb1.VN2_211 as tb1_VN2_211"
        Sql_Write = Sql_Write & ",tb1.VN2_212 as tb1_VN2_212"
        Sql_Write = Sql_Write & ",tb1.VN2_214 as tb1_VN2_214"
        Sql_Write = Sql_Write & ",tb1.VN2_215 as tb1_VN2_215"
        Sql_Write = Sql_Write & ",tb1.VN2_216 as tb1_VN2_216"
        Sql_Write = Sql_Write & ",tb1.VN2_217 as tb1_VN2_217"
        Sql_Write = Sql_Write & ",tb1.VN2_218 as tb1_VN2_218"
        ' This block adds the VN2_ columns whose numbers end in 0, from 130 to 210.
        Sql_Write = Sql_Write & ",tb1.VN2_130 as tb1_VN2_130"
        Sql_Write = Sql_Write & ",tb1.VN2_140 as tb1_VN2_140"
        Sql_Write = Sql_Write & ",tb1.VN2_150 as tb1_VN2_150"
        Sql_Write = Sql_Write & ",tb1.VN2_160 as tb1_VN2_160"
        Sql_Write = Sql_Write & ",tb1.VN2_170 as tb1_VN2_170"
        Sql_Write = Sql_Write & ",tb1.VN2_180 as tb1_VN2_180"
        Sql_Write = Sql_Write & ",tb1.VN2_190 as tb1_VN2_190"
        Sql_Write = Sql_Write & ",tb1.VN2_200 as tb1_VN2_200"
        Sql_Write = Sql_Write & ",tb1.VN2_210 as tb1_VN2_210"
        ' 165 and 111 are appended on their own here, and 121 to 128 follow them.
        Sql_Write = Sql_Write & ",tb1.VN2_165 as tb1_VN2_165"
        Sql_Write = Sql_Write & ",tb1.VN2_111 as tb1_VN2_111"
        Sql_Write = Sql_Write & ",tb1.VN2_121 as tb1_VN2_121"
        Sql_Write = Sql_Write & ",tb1.VN2_122 as tb1_VN2_122"
        Sql_Write = Sql_Write & ",tb1.VN2_123 as tb1_VN2_123"
        Sql_Write = Sql_Write & ",tb1.VN2_124 as tb1_VN2_124"
        Sql_Write = Sql_Write & ",tb1.VN2_125 as tb1_VN2_125"
        Sql_Write = Sql_Write & ",tb1.VN2_126 as tb1_VN2_126"
        Sql_Write = Sql_Write & ",tb1.VN2_127 as tb1_VN2_127"
        Sql_Write = Sql_Write & ",tb1.VN2_128 as tb1_VN2_128"
        ' This block adds the columns ending in 3, from 133 to 213.
        Sql_Write = Sql_Write & ",tb1.VN2_133 as tb1_VN2_133"
        Sql_Write = Sql_Write & ",tb1.VN2_143 as tb1_VN2_143"
        Sql_Write = Sql_Write & ",tb1.VN2_153 as tb1_VN2_153"
        Sql_Write = Sql_Write & ",tb1.VN2_163 as tb1_VN2_163"
        Sql_Write = Sql_Write & ",tb1.VN2_173 as tb1_VN2_173"
        Sql_Write = Sql_Write & ",tb1.VN2_183 as tb1_VN2_183"
        Sql_Write = Sql_Write & ",tb1.VN2_193 as tb1_VN2_193"
        Sql_Write = Sql_Write & ",tb1.VN2_203 as tb1_VN2_203"
        Sql_Write = Sql_Write & ",tb1.VN2_213 as tb1_VN2_213"
        ' This block adds 221 to 228, the last group of VN2_ columns.
        Sql_Write = Sql_Write & ",tb1.VN2_221 as tb1_VN2_221"
        Sql_Write = Sql_Write & ",tb1.VN2_222 as tb1_VN2_222"
        Sql_Write = Sql_Write & ",tb1.VN2_223 as tb1_VN2_223"
        Sql_Write = Sql_Write & ",tb1.VN2_224 as tb1_VN2_224"
        Sql_Write = Sql_Write & ",tb1.VN2_225 as tb1_VN2_225"
        Sql_Write = Sql_Write & ",tb1.VN2_226 as tb1_VN2_226"
        Sql_Write = Sql_Write & ",tb1.VN2_227 as tb1_VN2_227"
        Sql_Write = Sql_Write & ",tb1.VN2_228 as tb1_VN2_228"
        ' UPDCHK is the last selected column, so the from clause below has to follow it directly.
        Sql_Write = Sql_Write & ",tb1.UPDCHK as tb1_UPDCHK"
        ' The alias tb1 declared here is the qualifier used by every column and every condition
        ' above and below.
        Sql_Write = Sql_Write & " from V02_01 as tb1"
        ' Only gﾈﾝｹﾞﾂ is wrapped in single quotes. The other four values are inserted bare, so
        ' their text form becomes SQL text as it stands. For example, with 5, 7, "k", 2 and 3 the
        ' clause reads "where tb1.TCD =  5  and  tb1.HCD =  7  and  tb1.TUKI =  'k'  and  tb1.区分 =
        ' 2 And tb1.DIV = 3". An empty bare value would leave "=" with nothing after it.
        Sql_Write = Sql_Write & "  where tb1.TCD = " & " " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() _
                              & "  and  tb1.HCD = " & " " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() _
                              & "  and  tb1.TUKI = " & " " & "'" & gﾈﾝｹﾞﾂ & "'" _
                              & "  and  tb1.区分 = " & " " & gikbn1 _
                              & " And tb1.DIV = " & gdiv
        ' A semicolon closes the statement, so any further clause (such as an order by) has to be
        ' appended before this line.
        Sql_Write = Sql_Write & ";"

        ' The complete SQL text is returned to the caller, which is responsible for executing it.
        Return Sql_Write
    End Function

End Class
End Namespace
