' Builds, without running it, the text of one SQL SELECT statement for this page. The statement
' reads the V01_01 columns under the alias tb1, plus the UPDCHK column of the matching V01_05 row
' under tb2. It is assembled by appending fragments to one string in a fixed order: select list,
' from, inner join, where, then a closing semicolon. The finished text is returned to the caller.
' The filter values come from the members gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, gikbn1 and gdiv,
' which are read when the function runs, so they need their values before it is called.
Imports System.Data.SqlClient

Imports KLTAN13_WebAppLib

Namespace KLTAN13
Partial Public Class V01画面02M
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Returns the statement as a single string and creates no connection or command, so executing
    ''' it and reading the result columns by the aliases built below is left to whoever calls it.
    ''' </summary>
    Private Function Sql_Select_Set() As String
        Dim W_sql As String
        W_sql = ""

        ' The keyword is followed by a space, and the NENDO column carries no leading comma while
        ' every later column starts with one, so a column inserted ahead of NENDO has to take over
        ' that comma arrangement.
        W_sql = "select "

        ' Every column gets an alias prefixed with its table alias, so tb1.NENDO comes back as
        ' tb1_NENDO; this prefix is what keeps the two UPDCHK columns at the end from sharing one
        ' name.
        W_sql += " tb1.NENDO as tb1_NENDO"              'v01_01   年度
        W_sql += ",tb1.DIV as tb1_DIV"                  'v01_01


        W_sql += ",tb1.区分 as tb1_区分"                'v01_01
        W_sql += ",tb1.TCD as tb1_TCD"                  'v01_01   都道府県番号
        W_sql += ",tb1.HCD as tb1_HCD"                  'v01_01   保険者番号


        ' The VN1_ columns are not appended in numeric order (after 218 come 130, 140 through 210,
        ' then 165, 111, 127 and so on), and not every suffix in a range appears; result column
        ' positions follow this append order, so moving lines changes ordinals but not the aliased
        ' names.
        W_sql += ",tb1.VN1_101 as tb1_VN1_101"          'v01_01
        W_sql += ",tb1.VN1_102 as tb1_VN1_102"          'v01_01
        W_sql += ",tb1.VN1_104 as tb1_VN1_104"          'v01_01
        W_sql += ",tb1.VN1_105 as tb1_VN1_105"          'v01_01
        W_sql += ",tb1.VN1_106 as tb1_VN1_106"          'v01_01
        W_sql += ",tb1.VN1_107 as tb1_VN1_107"          'v01_01
        W_sql += ",tb1.VN1_108 as tb1_VN1_108"          'v01_01
        W_sql += ",tb1.VN1_115 as tb1_VN1_115"          'v01_01
        W_sql += ",tb1.VN1_116 as tb1_VN1_116"          'v01_01
        W_sql += ",tb1.VN1_118 as tb1_VN1_118"          'v01_01
        W_sql += ",tb1.VN1_131 as tb1_VN1_131"          'v01_01
        W_sql += ",tb1.VN1_132 as tb1_VN1_132"          'v01_01
        W_sql += ",tb1.VN1_134 as tb1_VN1_134"          'v01_01
        W_sql += ",tb1.VN1_135 as tb1_VN1_135"          'v01_01
        W_sql += ",tb1.VN1_136 as tb1_VN1_136"          'v01_01
        W_sql += ",tb1.VN1_137 as tb1_VN1_137"          'v01_01
        W_sql += ",tb1.VN1_138 as tb1_VN1_138"          'v01_01
        W_sql += ",tb1.VN1_141 as tb1_VN1_141"          'v01_01
        W_sql += ",tb1.VN1_142 as tb1_VN1_142"          'v01_01
        W_sql += ",tb1.VN1_144 as tb1_VN1_144"          'v01_01
        W_sql += ",tb1.VN1_145 as tb1_VN1_145"          'v01_01
        W_sql += ",tb1.VN1_146 as tb1_VN1_146"          'v01_01
        W_sql += ",tb1.VN1_147 as tb1_VN1_147"          'v01_01
        W_sql += ",tb1.VN1_148 as tb1_VN1_148"          'v01_01
        W_sql += ",tb1.VN1_151 as tb1_VN1_151"          'v01_01
        W_sql += ",tb1.VN1_152 as tb1_VN1_152"          'v01_01
        W_sql += ",tb1.VN1_154 as tb1_VN1_154"          'v01_01
        W_sql += ",tb1.VN1_155 as tb1_VN1_155"          'v01_01
        W_sql += ",tb1.VN1_156 as tb1_VN1_156"          'v01_01
        W_sql += ",tb1.VN1_157 as tb1_VN1_157"          'v01_01
        W_sql += ",tb1.VN1_158 as tb1_VN1_158"          'v01_01
        W_sql += ",tb1.VN1_161 as tb1_VN1_161"          'v01_01
        W_sql += ",tb1.VN1_162 as tb1_VN1_162"          'v01_01
        W_sql += ",tb1.VN1_164 as tb1_VN1_164"          'v01_01
        W_sql += ",tb1.VN1_166 as tb1_VN1_166"          'v01_01
        W_sql += ",tb1.VN1_167 as tb1_VN1_167"          'v01_01
        W_sql += ",tb1.VN1_168 as tb1_VN1_168"          'v01_01
        W_sql += ",tb1.VN1_171 as tb1_VN1_171"          'v01_01
        W_sql += ",tb1.VN1_172 as tb1_VN1_172"          'v01_01
        W_sql += ",tb1.VN1_174 as tb1_VN1_174"          'v01_01
        W_sql += ",tb1.VN1_175 as tb1_VN1_175"          'v01_01
        W_sql += ",tb1.VN1_176 as tb1_VN1_176"          'v01_01
        W_sql += ",tb1.VN1_177 as tb1_VN1_177"          'v01_01
        W_sql += ",tb1.VN1_178 as tb1_VN1_178"          'v01_01
        W_sql += ",tb1.VN1_181 as tb1_VN1_181"          'v01_01
        W_sql += ",tb1.VN1_182 as tb1_VN1_182"          'v01_01
        W_sql += ",tb1.VN1_184 as tb1_VN1_184"          'v01_01
        W_sql += ",tb1.VN1_185 as tb1_VN1_185"          'v01_01
        W_sql += ",tb1.VN1_186 as tb1_VN1_186"          'v01_01
        W_sql += ",tb1.VN1_187 as tb1_VN1_187"          'v01_01
        W_sql += ",tb1.VN1_188 as tb1_VN1_188"          'v01_01
        W_sql += ",tb1.VN1_191 as tb1_VN1_191"          'v01_01
        W_sql += ",tb1.VN1_192 as tb1_VN1_192"          'v01_01
        W_sql += ",tb1.VN1_194 as tb1_VN1_194"          'v01_01
        W_sql += ",tb1.VN1_195 as tb1_VN1_195"          'v01_01
        W_sql += ",tb1.VN1_196 as tb1_VN1_196"          'v01_01
        W_sql += ",tb1.VN1_197 as tb1_VN1_197"          'v01_01
        W_sql += ",tb1.VN1_198 as tb1_VN1_198"          'v01_01
        W_sql += ",tb1.VN1_201 as tb1_VN1_201"          'v01_01
        W_sql += ",tb1.VN1_202 as tb1_VN1_202"          'v01_01
        W_sql += ",tb1.VN1_204 as tb1_VN1_204"          'v01_01
        W_sql += ",tb1.VN1_205 as tb1_VN1_205"          'v01_01
        W_sql += ",tb1.VN1_206 as tb1_VN1_206"          'v01_01
        W_sql += ",tb1.VN1_207 as tb1_VN1_207"          'v01_01
        W_sql += ",tb1.VN1_208 as tb1_VN1_208"          'v01_01
        W_sql += ",tb1.VN1_211 as tb1_VN1_211"          'v01_01
        W_sql += ",tb1.VN1_212 as tb1_VN1_212"          'v01_01
        W_sql += ",tb1.VN1_214 as tb1_VN1_214"          'v01_01
        W_sql += ",tb1.VN1_215 as tb1_VN1_215"          'v01_01
        W_sql += ",tb1.VN1_216 as tb1_VN1_216"          'v01_01
        W_sql += ",tb1.VN1_217 as tb1_VN1_217"          'v01_01
        W_sql += ",tb1.VN1_218 as tb1_VN1_218"          'v01_01
        W_sql += ",tb1.VN1_130 as tb1_VN1_130"          'v01_01
        W_sql += ",tb1.VN1_140 as tb1_VN1_140"          'v01_01
        W_sql += ",tb1.VN1_150 as tb1_VN1_150"          'v01_01
        W_sql += ",tb1.VN1_160 as tb1_VN1_160"          'v01_01
        W_sql += ",tb1.VN1_170 as tb1_VN1_170"          'v01_01
        W_sql += ",tb1.VN1_180 as tb1_VN1_180"          'v01_01
        W_sql += ",tb1.VN1_190 as tb1_VN1_190"          'v01_01
        W_sql += ",tb1.VN1_200 as tb1_VN1_200"          'v01_01
        W_sql += ",tb1.VN1_210 as tb1_VN1_210"          'v01_01
        W_sql += ",tb1.VN1_165 as tb1_VN1_165"          'v01_01
        W_sql += ",tb1.VN1_111 as tb1_VN1_111"          'v01_01
        W_sql += ",tb1.VN1_127 as tb1_VN1_127"          'v01_01
        W_sql += ",tb1.VN1_121 as tb1_VN1_121"          'v01_01
        W_sql += ",tb1.VN1_122 as tb1_VN1_122"          'v01_01
        W_sql += ",tb1.VN1_123 as tb1_VN1_123"          'v01_01
        W_sql += ",tb1.VN1_124 as tb1_VN1_124"          'v01_01
        W_sql += ",tb1.VN1_125 as tb1_VN1_125"          'v01_01
        W_sql += ",tb1.VN1_126 as tb1_VN1_126"          'v01_01
        W_sql += ",tb1.VN1_128 as tb1_VN1_128"          'v01_01
        W_sql += ",tb1.VN1_133 as tb1_VN1_133"          'v01_01
        W_sql += ",tb1.VN1_143 as tb1_VN1_143"          'v01_01
        W_sql += ",tb1.VN1_153 as tb1_VN1_153"          'v01_01
        W_sql += ",tb1.VN1_163 as tb1_VN1_163"          'v01_01
        W_sql += ",tb1.VN1_173 as tb1_VN1_173"          'v01_01
        W_sql += ",tb1.VN1_183 as tb1_VN1_183"          'v01_01
        W_sql += ",tb1.VN1_193 as tb1_VN1_193"          'v01_01
        W_sql += ",tb1.VN1_203 as tb1_VN1_203"          'v01_01
        W_sql += ",tb1.VN1_213 as tb1_VN1_213"          'v01_01
        W_sql += ",tb1.VN1_221 as tb1_VN1_221"          'v01_01
        W_sql += ",tb1.VN1_222 as tb1_VN1_222"          'v01_01
        W_sql += ",tb1.VN1_223 as tb1_VN1_223"          'v01_01
        W_sql += ",tb1.VN1_224 as tb1_VN1_224"          'v01_01
        W_sql += ",tb1.VN1_225 as tb1_VN1_225"          'v01_01
        W_sql += ",tb1.VN1_226 as tb1_VN1_226"          'v01_01
        W_sql += ",tb1.VN1_227 as tb1_VN1_227"          'v01_01
        W_sql += ",tb1.VN1_228 as tb1_VN1_228"          'v01_01
        ' Both tables' UPDCHK values are returned side by side as tb1_UPDCHK and tb2_UPDCHK, the
        ' only column taken from tb2.
        W_sql += ",tb1.UPDCHK as tb1_UPDCHK"            'v01_01
        W_sql += ",tb2.UPDCHK as tb2_UPDCHK"            'v01_05

        W_sql = W_sql + " from V01_01 as tb1"
        ' The inner join matches on four keys (TCD, HCD, TUKI and 区分), so a V01_01 row with no
        ' V01_05 row matching all four is left out of the result, and one with several matches
        ' appears once per match. DIV is not a join key, so it filters only tb1.
        W_sql = W_sql + " inner join V01_05 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.TUKI =  tb2.TUKI and tb1.区分 =  tb2.区分"

        ' Filter values are concatenated into the text, not passed as parameters, and only gﾈﾝｹﾞﾂ
        ' is wrapped in single quotes; the other four go in bare and must already be valid
        ' literals. Example: with 13, 5, M, 1 and 2 this appends where tb1.TCD = 13 and tb1.HCD =
        ' 5 and tb1.TUKI = 'M' and tb1.区分 = 1 And tb1.DIV = 2, plus extra spaces. Mixing & and +
        ' still concatenates, because + binds tighter but its operands here are strings.
        W_sql = W_sql + "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString + "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString + "   and   tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'  and   tb1.区分 =  " & gikbn1 & " And tb1.DIV = " & gdiv

        ' The semicolon closes the statement, so any further clause such as an order by has to be
        ' appended before this step.
        W_sql += ";"

        Return W_sql
    End Function

End Class
End Namespace
