' Builds the text of one SQL select over V03_01 and returns it without running it. The select
' returns the key columns, the VN3_ value columns and UPDCHK, each under an alias with a tb1_
' prefix. The filter is made from five page-level fields declared in this class: two integer
' codes, a DateTime, a category value and a division value. Those fields must already hold the
' wanted values when Sql_Select_Set is called. The TextBox controls declared alongside have the
' same VN3_ names as the selected columns.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Namespace KLTAN13
Partial Public Class V03画面02
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' First filter value, written into the where clause as the unquoted integer compared with TCD.
    ''' </summary>
    Dim gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' Second filter value, written as the unquoted integer compared with HCD.
    ''' </summary>
    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    ''' <summary>
    ''' Compared with TUKI as quoted text. Its string form comes from Visual Basic date-to-string
    ''' conversion, so it follows the current culture's date and time patterns.
    ''' </summary>
    Dim gﾈﾝｹﾞﾂ As DateTime
    ''' <summary>
    ''' Compared with DIV as an unquoted integer; it is the last condition in the where clause.
    ''' </summary>
    Dim gdiv As Integer
    ''' <summary>
    ''' Compared with 区分 as an unquoted integer. In the where clause it comes before the DIV
    ''' condition.
    ''' </summary>
    Dim gikbn1 As Integer

    ''' <summary>
    ''' DIV and the VN3_ boxes are declared WithEvents, so Handles clauses in this class can bind to
    ''' their events. Most of the VN3_ names match columns selected below.
    ''' </summary>
    Protected WithEvents DIV As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_101 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_102 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_104 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_105 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_106 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_107 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_108 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_111 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_115 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_116 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_118 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_121 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_122 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_123 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_124 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_125 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_126 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_127 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_128 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_130 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_131 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_132 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_133 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_134 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_135 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_136 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_137 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_138 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_140 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_141 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_142 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_143 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_144 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_145 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_146 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_147 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_148 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_150 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_151 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_152 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_153 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_154 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_155 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_156 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_157 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_158 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_160 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_161 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_162 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_163 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_164 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_165 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_166 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_167 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_168 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_170 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_171 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_172 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_173 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_174 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_175 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_176 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_177 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_178 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_180 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_181 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_182 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_183 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_184 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_185 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_186 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_187 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_188 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_190 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_191 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_192 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_193 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_194 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_195 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_196 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_197 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_198 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_200 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_201 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_202 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_203 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_204 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_205 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_206 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_207 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_208 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_210 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_211 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_212 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_213 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_214 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_215 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_216 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_217 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN3_218 As Global.System.Web.UI.WebControls.TextBox

    ''' <summary>
    ''' Joins the select list, the from clause and the where clause into one string. The string ends
    ''' with a semicolon. Nothing is opened, run or cached here, so each call rebuilds the text from
    ''' the current field values.
    ''' </summary>
    Private Function Sql_Select_Set() As String

        ' Starts empty and is then replaced with the select keyword. After that, each later step
        ' only appends, so the parts appear in exactly the order written.
        Dim sqlSelect As String = ""

        sqlSelect = "select "

        ' Only the first column has a leading space instead of a comma. Every later column starts
        ' with its own comma, so a column added anywhere after this line must also begin with a
        ' comma or the select list will be malformed.
        sqlSelect += " tb1.NENDO as tb1_NENDO"
        sqlSelect += ",tb1.DIV as tb1_DIV"
        sqlSelect += ",tb1.区分 as tb1_区分"
        sqlSelect += ",tb1.TCD as tb1_TCD"
        sqlSelect += ",tb1.HCD as tb1_HCD"
        ' Each alias is the column name with tb1_ in front. A reader of the result must look up
        ' the aliased name, for example tb1_VN3_101, not the bare VN3_101.
        sqlSelect += ",tb1.VN3_101 as tb1_VN3_101"
        sqlSelect += ",tb1.VN3_102 as tb1_VN3_102"
        sqlSelect += ",tb1.VN3_104 as tb1_VN3_104"
        sqlSelect += ",tb1.VN3_105 as tb1_VN3_105"
        sqlSelect += ",tb1.VN3_106 as tb1_VN3_106"
        sqlSelect += ",tb1.VN3_107 as tb1_VN3_107"
        sqlSelect += ",tb1.VN3_108 as tb1_VN3_108"
        sqlSelect += ",tb1.VN3_115 as tb1_VN3_115"
        sqlSelect += ",tb1.VN3_116 as tb1_VN3_116"
        sqlSelect += ",tb1.VN3_118 as tb1_VN3_118"
        sqlSelect += ",tb1.VN3_131 as tb1_VN3_131"
        sqlSelect += ",tb1.VN3_132 as tb1_VN3_132"
        sqlSelect += ",tb1.VN3_134 as tb1_VN3_134"
        sqlSelect += ",tb1.VN3_135 as tb1_VN3_135"
        sqlSelect += ",tb1.VN3_136 as tb1_VN3_136"
        sqlSelect += ",tb1.VN3_137 as tb1_VN3_137"
        sqlSelect += ",tb1.VN3_138 as tb1_VN3_138"
        sqlSelect += ",tb1.VN3_141 as tb1_VN3_141"
        sqlSelect += ",tb1.VN3_142 as tb1_VN3_142"
        sqlSelect += ",tb1.VN3_144 as tb1_VN3_144"
        sqlSelect += ",tb1.VN3_145 as tb1_VN3_145"
        sqlSelect += ",tb1.VN3_146 as tb1_VN3_146"
        sqlSelect += ",tb1.VN3_147 as tb1_VN3_147"
        sqlSelect += ",tb1.VN3_148 as tb1_VN3_148"
        sqlSelect += ",tb1.VN3_151 as tb1_VN3_151"
        sqlSelect += ",tb1.VN3_152 as tb1_VN3_152"
        sqlSelect += ",tb1.VN3_154 as tb1_VN3_154"
        sqlSelect += ",tb1.VN3_155 as tb1_VN3_155"
        sqlSelect += ",tb1.VN3_156 as tb1_VN3_156"
        sqlSelect += ",tb1.VN3_157 as tb1_VN3_157"
        sqlSelect += ",tb1.VN3_158 as tb1_VN3_158"
        sqlSelect += ",tb1.VN3_161 as tb1_VN3_161"
        sqlSelect += ",tb1.VN3_162 as tb1_VN3_162"
        sqlSelect += ",tb1.VN3_164 as tb1_VN3_164"
        sqlSelect += ",tb1.VN3_166 as tb1_VN3_166"
        sqlSelect += ",tb1.VN3_167 as tb1_VN3_167"
        sqlSelect += ",tb1.VN3_168 as tb1_VN3_168"
        sqlSelect += ",tb1.VN3_171 as tb1_VN3_171"
        sqlSelect += ",tb1.VN3_172 as tb1_VN3_172"
        sqlSelect += ",tb1.VN3_174 as tb1_VN3_174"
        sqlSelect += ",tb1.VN3_175 as tb1_VN3_175"
        sqlSelect += ",tb1.VN3_176 as tb1_VN3_176"
        sqlSelect += ",tb1.VN3_177 as tb1_VN3_177"
        sqlSelect += ",tb1.VN3_178 as tb1_VN3_178"
        sqlSelect += ",tb1.VN3_181 as tb1_VN3_181"
        sqlSelect += ",tb1.VN3_182 as tb1_VN3_182"
        sqlSelect += ",tb1.VN3_184 as tb1_VN3_184"
        sqlSelect += ",tb1.VN3_185 as tb1_VN3_185"
        sqlSelect += ",tb1.VN3_186 as tb1_VN3_186"
        sqlSelect += ",tb1.VN3_187 as tb1_VN3_187"
        sqlSelect += ",tb1.VN3_188 as tb1_VN3_188"
        sqlSelect += ",tb1.VN3_191 as tb1_VN3_191"
        sqlSelect += ",tb1.VN3_192 as tb1_VN3_192"
        sqlSelect += ",tb1.VN3_194 as tb1_VN3_194"
        sqlSelect += ",tb1.VN3_195 as tb1_VN3_195"
        sqlSelect += ",tb1.VN3_196 as tb1_VN3_196"
        sqlSelect += ",tb1.VN3_197 as tb1_VN3_197"
        sqlSelect += ",tb1.VN3_198 as tb1_VN3_198"
        sqlSelect += ",tb1.VN3_201 as tb1_VN3_201"
        sqlSelect += ",tb1.VN3_202 as tb1_VN3_202"
        sqlSelect += ",tb1.VN3_204 as tb1_VN3_204"
        sqlSelect += ",tb1.VN3_205 as tb1_VN3_205"
        sqlSelect += ",tb1.VN3_206 as tb1_VN3_206"
        sqlSelect += ",tb1.VN3_207 as tb1_VN3_207"
        sqlSelect += ",tb1.VN3_208 as tb1_VN3_208"
        sqlSelect += ",tb1.VN3_211 as tb1_VN3_211"
        sqlSelect += ",tb1.VN3_212 as tb1_VN3_212"
        sqlSelect += ",tb1.VN3_214 as tb1_VN3_214"
        sqlSelect += ",tb1.VN3_215 as tb1_VN3_215"
        sqlSelect += ",tb1.VN3_216 as tb1_VN3_216"
        sqlSelect += ",tb1.VN3_217 as tb1_VN3_217"
        sqlSelect += ",tb1.VN3_218 as tb1_VN3_218"

        ' The select list is not in numeric order. Columns ending in 0, from 130 up to 210, come
        ' after the block that ends at 218. Code that reads the result by column position depends
        ' on this order and not on the numbers in the names.
        sqlSelect += ",tb1.VN3_130 as tb1_VN3_130"
        sqlSelect += ",tb1.VN3_140 as tb1_VN3_140"
        sqlSelect += ",tb1.VN3_150 as tb1_VN3_150"
        sqlSelect += ",tb1.VN3_160 as tb1_VN3_160"
        sqlSelect += ",tb1.VN3_170 as tb1_VN3_170"
        sqlSelect += ",tb1.VN3_180 as tb1_VN3_180"
        sqlSelect += ",tb1.VN3_190 as tb1_VN3_190"
        sqlSelect += ",tb1.VN3_200 as tb1_VN3_200"
        sqlSelect += ",tb1.VN3_210 as tb1_VN3_210"

        ' VN3_165 is skipped in the block above and selected here on its own. That moves its
        ' position in the result after the columns ending in 0.
        sqlSelect += ",tb1.VN3_165 as tb1_VN3_165"

        ' VN3_111, VN3_121 to VN3_128, and the columns ending in 3 from 133 to 213 are not in the
        ' first block. They are selected together here, after VN3_165.
        sqlSelect += ",tb1.VN3_111 as tb1_VN3_111"
        sqlSelect += ",tb1.VN3_121 as tb1_VN3_121"
        sqlSelect += ",tb1.VN3_122 as tb1_VN3_122"
        sqlSelect += ",tb1.VN3_123 as tb1_VN3_123"
        sqlSelect += ",tb1.VN3_124 as tb1_VN3_124"
        sqlSelect += ",tb1.VN3_125 as tb1_VN3_125"
        sqlSelect += ",tb1.VN3_126 as tb1_VN3_126"
        sqlSelect += ",tb1.VN3_127 as tb1_VN3_127"
        sqlSelect += ",tb1.VN3_128 as tb1_VN3_128"
        sqlSelect += ",tb1.VN3_133 as tb1_VN3_133"
        sqlSelect += ",tb1.VN3_143 as tb1_VN3_143"
        sqlSelect += ",tb1.VN3_153 as tb1_VN3_153"
        sqlSelect += ",tb1.VN3_163 as tb1_VN3_163"
        sqlSelect += ",tb1.VN3_173 as tb1_VN3_173"
        sqlSelect += ",tb1.VN3_183 as tb1_VN3_183"
        sqlSelect += ",tb1.VN3_193 as tb1_VN3_193"
        sqlSelect += ",tb1.VN3_203 as tb1_VN3_203"
        sqlSelect += ",tb1.VN3_213 as tb1_VN3_213"

        ' VN3_221 to VN3_228 are selected after all the earlier groups. None of the TextBox fields
        ' declared above has these names.
        sqlSelect += ",tb1.VN3_221 as tb1_VN3_221"
        sqlSelect += ",tb1.VN3_222 as tb1_VN3_222"
        sqlSelect += ",tb1.VN3_223 as tb1_VN3_223"
        sqlSelect += ",tb1.VN3_224 as tb1_VN3_224"
        sqlSelect += ",tb1.VN3_225 as tb1_VN3_225"
        sqlSelect += ",tb1.VN3_226 as tb1_VN3_226"
        sqlSelect += ",tb1.VN3_227 as tb1_VN3_227"
        sqlSelect += ",tb1.VN3_228 as tb1_VN3_228"

        ' UPDCHK is the final item in the select list. The next append must not start with a
        ' comma, because it opens the from clause.
        sqlSelect += ",tb1.UPDCHK as tb1_UPDCHK"

        ' The tb1 alias here has to match the tb1. qualifier used on every column above and in the
        ' where clause. Renaming it in only one place would leave unknown qualifiers.
        sqlSelect += " from V03_01 as tb1"

        ' Only TUKI is compared with a quoted value; the other four values are inserted as bare
        ' numbers. For example, codes 13 and 5, 区分 1 and DIV 2 give "where tb1.TCD = 13 and
        ' tb1.HCD = 5 and tb1.TUKI = '…' and tb1.区分 = 1 And tb1.DIV = 2", with extra spaces around
        ' each operator. A DateTime with a midnight time converts to its short date form only. Any
        ' other time converts to date and time together.
        sqlSelect += "  where tb1.TCD  =   " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "  and  tb1.HCD  =   " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "  and  tb1.TUKI  =   '" & gﾈﾝｹﾞﾂ & "'  and  tb1.区分 =  " & gikbn1 & " And tb1.DIV = " & gdiv
        ' Ends the statement with a semicolon after the where clause, so anything appended later
        ' would begin a separate statement.
        sqlSelect += ";"

        ' Returns the finished text to the caller, which is responsible for running it and reading
        ' the tb1_ aliased columns.
        Return sqlSelect

    End Function

End Class
End Namespace
