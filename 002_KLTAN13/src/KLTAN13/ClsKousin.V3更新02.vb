' Recomputes the derived amount columns of table V03_01 for the rows selected by the current
' values of gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ and gﾈﾝｹﾞﾂ plus the 区分 passed in, and writes the results
' back one row at a time. V3更新02 opens a reader through db.ExecuteSql2 and reads each matching
' row. For each row it derives the 12x group from the 10x and 11x columns and the third column of
' every later group. It then zeroes each group's ninth column, totals the ten groups into VN3_221
' to VN3_228, and sends one UPDATE keyed on PKSEQ through db.ExecuteSql before reading the next
' row.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class ClsKousin

    ''' <summary>
    ''' Declared As Object, so ExecuteSql2 and ExecuteSql are bound late, at run time. Whatever is
    ''' assigned here must expose both members, and ExecuteSql2's result must be assignable to an
    ''' OdbcDataReader. Otherwise the call throws, and V3更新02 wraps that error like any other.
    ''' </summary>
    Private db As Object

    ''' <summary>
    ''' V3更新02 02メニュー03V3の更新を行う②
    ''' </summary>
    Public Function V3更新02(ByVal gikbn1 As Integer) As Boolean

        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever returned a
        ' reader before something failed.
        Dim reader As OdbcDataReader = Nothing
        ' Becomes True only after every matching row has been updated. Because the Catch always
        ' rethrows, the function in practice either returns True or throws, and never returns
        ' False.
        Dim rtn As Boolean = False
        Dim sql As String

        ' Every column is aliased with a tb1_ prefix. The reader.Item lookups below use these
        ' aliases, so renaming or dropping an alias here makes the matching read fail at run time.
        sql = "select "
        sql = sql & " tb1.PKSEQ as tb1_PKSEQ"
        sql = sql & ",tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.DIV as tb1_DIV"
        sql = sql & ",tb1.CHKKEY as tb1_CHKKEY"
        sql = sql & ",tb1.帳票区分 as tb1_帳票区分"
        sql = sql & ",tb1.区分 as tb1_区分"
        sql = sql & ",tb1.VN3_101 as tb1_VN3_101"
        sql = sql & ",tb1.VN3_102 as tb1_VN3_102"
        sql = sql & ",tb1.VN3_104 as tb1_VN3_104"
        sql = sql & ",tb1.VN3_105 as tb1_VN3_105"
        sql = sql & ",tb1.VN3_106 as tb1_VN3_106"
        sql = sql & ",tb1.VN3_107 as tb1_VN3_107"
        sql = sql & ",tb1.VN3_108 as tb1_VN3_108"
        sql = sql & ",tb1.VN3_109 as tb1_VN3_109"
        sql = sql & ",tb1.VN3_115 as tb1_VN3_115"
        sql = sql & ",tb1.VN3_111 as tb1_VN3_111"
        sql = sql & ",tb1.VN3_116 as tb1_VN3_116"
        sql = sql & ",tb1.VN3_118 as tb1_VN3_118"
        sql = sql & ",tb1.VN3_119 as tb1_VN3_119"
        sql = sql & ",tb1.VN3_121 as tb1_VN3_121"
        sql = sql & ",tb1.VN3_122 as tb1_VN3_122"
        sql = sql & ",tb1.VN3_123 as tb1_VN3_123"
        sql = sql & ",tb1.VN3_124 as tb1_VN3_124"
        sql = sql & ",tb1.VN3_125 as tb1_VN3_125"
        sql = sql & ",tb1.VN3_126 as tb1_VN3_126"
        sql = sql & ",tb1.VN3_127 as tb1_VN3_127"
        sql = sql & ",tb1.VN3_128 as tb1_VN3_128"
        sql = sql & ",tb1.VN3_129 as tb1_VN3_129"
        sql = sql & ",tb1.VN3_130 as tb1_VN3_130"
        sql = sql & ",tb1.VN3_131 as tb1_VN3_131"
        sql = sql & ",tb1.VN3_132 as tb1_VN3_132"
        sql = sql & ",tb1.VN3_133 as tb1_VN3_133"
        sql = sql & ",tb1.VN3_134 as tb1_VN3_134"
        sql = sql & ",tb1.VN3_135 as tb1_VN3_135"
        sql = sql & ",tb1.VN3_136 as tb1_VN3_136"
        sql = sql & ",tb1.VN3_137 as tb1_VN3_137"
        sql = sql & ",tb1.VN3_138 as tb1_VN3_138"
        sql = sql & ",tb1.VN3_139 as tb1_VN3_139"
        sql = sql & ",tb1.VN3_140 as tb1_VN3_140"
        sql = sql & ",tb1.VN3_141 as tb1_VN3_141"
        sql = sql & ",tb1.VN3_142 as tb1_VN3_142"
        sql = sql & ",tb1.VN3_143 as tb1_VN3_143"
        sql = sql & ",tb1.VN3_144 as tb1_VN3_144"
        sql = sql & ",tb1.VN3_145 as tb1_VN3_145"
        sql = sql & ",tb1.VN3_146 as tb1_VN3_146"
        sql = sql & ",tb1.VN3_147 as tb1_VN3_147"
        sql = sql & ",tb1.VN3_148 as tb1_VN3_148"
        sql = sql & ",tb1.VN3_149 as tb1_VN3_149"
        sql = sql & ",tb1.VN3_150 as tb1_VN3_150"
        sql = sql & ",tb1.VN3_151 as tb1_VN3_151"
        sql = sql & ",tb1.VN3_152 as tb1_VN3_152"
        sql = sql & ",tb1.VN3_153 as tb1_VN3_153"
        sql = sql & ",tb1.VN3_154 as tb1_VN3_154"
        sql = sql & ",tb1.VN3_155 as tb1_VN3_155"
        sql = sql & ",tb1.VN3_156 as tb1_VN3_156"
        sql = sql & ",tb1.VN3_157 as tb1_VN3_157"
        sql = sql & ",tb1.VN3_158 as tb1_VN3_158"
        sql = sql & ",tb1.VN3_159 as tb1_VN3_159"
        sql = sql & ",tb1.VN3_160 as tb1_VN3_160"
        sql = sql & ",tb1.VN3_161 as tb1_VN3_161"
        sql = sql & ",tb1.VN3_162 as tb1_VN3_162"
        sql = sql & ",tb1.VN3_163 as tb1_VN3_163"
        sql = sql & ",tb1.VN3_164 as tb1_VN3_164"
        sql = sql & ",tb1.VN3_165 as tb1_VN3_165"
        sql = sql & ",tb1.VN3_166 as tb1_VN3_166"
        sql = sql & ",tb1.VN3_167 as tb1_VN3_167"
        sql = sql & ",tb1.VN3_168 as tb1_VN3_168"
        sql = sql & ",tb1.VN3_169 as tb1_VN3_169"
        sql = sql & ",tb1.VN3_170 as tb1_VN3_170"
        sql = sql & ",tb1.VN3_171 as tb1_VN3_171"
        sql = sql & ",tb1.VN3_172 as tb1_VN3_172"
        sql = sql & ",tb1.VN3_173 as tb1_VN3_173"
        sql = sql & ",tb1.VN3_174 as tb1_VN3_174"
        sql = sql & ",tb1.VN3_175 as tb1_VN3_175"
        sql = sql & ",tb1.VN3_176 as tb1_VN3_176"
        sql = sql & ",tb1.VN3_177 as tb1_VN3_177"
        sql = sql & ",tb1.VN3_178 as tb1_VN3_178"
        sql = sql & ",tb1.VN3_179 as tb1_VN3_179"
        sql = sql & ",tb1.VN3_180 as tb1_VN3_180"
        sql = sql & ",tb1.VN3_181 as tb1_VN3_181"
        sql = sql & ",tb1.VN3_182 as tb1_VN3_182"
        sql = sql & ",tb1.VN3_183 as tb1_VN3_183"
        sql = sql & ",tb1.VN3_184 as tb1_VN3_184"
        sql = sql & ",tb1.VN3_185 as tb1_VN3_185"
        sql = sql & ",tb1.VN3_186 as tb1_VN3_186"
        sql = sql & ",tb1.VN3_187 as tb1_VN3_187"
        sql = sql & ",tb1.VN3_188 as tb1_VN3_188"
        sql = sql & ",tb1.VN3_189 as tb1_VN3_189"
        sql = sql & ",tb1.VN3_190 as tb1_VN3_190"
        sql = sql & ",tb1.VN3_191 as tb1_VN3_191"
        sql = sql & ",tb1.VN3_192 as tb1_VN3_192"
        sql = sql & ",tb1.VN3_193 as tb1_VN3_193"
        sql = sql & ",tb1.VN3_194 as tb1_VN3_194"
        sql = sql & ",tb1.VN3_195 as tb1_VN3_195"
        sql = sql & ",tb1.VN3_196 as tb1_VN3_196"
        sql = sql & ",tb1.VN3_197 as tb1_VN3_197"
        sql = sql & ",tb1.VN3_198 as tb1_VN3_198"
        sql = sql & ",tb1.VN3_199 as tb1_VN3_199"
        sql = sql & ",tb1.VN3_200 as tb1_VN3_200"
        sql = sql & ",tb1.VN3_201 as tb1_VN3_201"
        sql = sql & ",tb1.VN3_202 as tb1_VN3_202"
        sql = sql & ",tb1.VN3_203 as tb1_VN3_203"
        sql = sql & ",tb1.VN3_204 as tb1_VN3_204"
        sql = sql & ",tb1.VN3_205 as tb1_VN3_205"
        sql = sql & ",tb1.VN3_206 as tb1_VN3_206"
        sql = sql & ",tb1.VN3_207 as tb1_VN3_207"
        sql = sql & ",tb1.VN3_208 as tb1_VN3_208"
        sql = sql & ",tb1.VN3_209 as tb1_VN3_209"
        sql = sql & ",tb1.VN3_210 as tb1_VN3_210"
        sql = sql & ",tb1.VN3_211 as tb1_VN3_211"
        sql = sql & ",tb1.VN3_212 as tb1_VN3_212"
        sql = sql & ",tb1.VN3_213 as tb1_VN3_213"
        sql = sql & ",tb1.VN3_214 as tb1_VN3_214"
        sql = sql & ",tb1.VN3_215 as tb1_VN3_215"
        sql = sql & ",tb1.VN3_216 as tb1_VN3_216"
        sql = sql & ",tb1.VN3_217 as tb1_VN3_217"
        sql = sql & ",tb1.VN3_218 as tb1_VN3_218"
        sql = sql & ",tb1.VN3_219 as tb1_VN3_219"
        sql = sql & ",tb1.VN3_221 as tb1_VN3_221"
        sql = sql & ",tb1.VN3_222 as tb1_VN3_222"
        sql = sql & ",tb1.VN3_223 as tb1_VN3_223"
        sql = sql & ",tb1.VN3_224 as tb1_VN3_224"
        sql = sql & ",tb1.VN3_225 as tb1_VN3_225"
        sql = sql & ",tb1.VN3_226 as tb1_VN3_226"
        sql = sql & ",tb1.VN3_227 as tb1_VN3_227"
        sql = sql & ",tb1.VN3_228 as tb1_VN3_228"
        sql = sql & ",tb1.VN3_229 as tb1_VN3_229"
        sql = sql & ",tb1.SEL as tb1_SEL"
        sql = sql & ",tb1.CDATE as tb1_CDATE"
        sql = sql & " from V03_01 as tb1"
        ' TCD, HCD and 区分 are spliced in without quotes, so they are compared as numbers, while
        ' TUKI is wrapped in single quotes and compared as text. For example, gikbn1 = 2 adds "and
        ' tb1.区分 = 2", limiting the update to rows of that 区分.
        sql = sql & "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString _
                  & "  and  tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString _
                  & "  and  tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'" _
                  & "  and  tb1.区分 =  " & gikbn1.ToString

        Try

            ' Late-bound call on db. If it throws, reader stays Nothing and control goes straight
            ' to the Catch.
            reader = db.ExecuteSql2(sql)

            ' With no matching rows the loop is skipped and nothing is written, yet rtn is still
            ' set to True below.
            If reader.HasRows = True Then

                ' Each row is read, recomputed and updated before the next Read, so the UPDATE for
                ' one row is sent while the reader is still positioned on it.
                Do While reader.Read

                    ' reader.Item returns Object, which is converted implicitly to Decimal. A NULL
                    ' column comes back as DBNull, and that conversion throws, ending the whole
                    ' run through the Catch. Rows already updated earlier in the loop are not
                    ' undone by this method.
                    Dim tb1_VN3_101 As Decimal = reader.Item("tb1_VN3_101")
                    Dim tb1_VN3_102 As Decimal = reader.Item("tb1_VN3_102")
                    Dim tb1_VN3_104 As Decimal = reader.Item("tb1_VN3_104")
                    Dim tb1_VN3_105 As Decimal = reader.Item("tb1_VN3_105")
                    Dim tb1_VN3_106 As Decimal = reader.Item("tb1_VN3_106")
                    Dim tb1_VN3_107 As Decimal = reader.Item("tb1_VN3_107")
                    Dim tb1_VN3_108 As Decimal = reader.Item("tb1_VN3_108")
                    Dim tb1_VN3_111 As Decimal = reader.Item("tb1_VN3_111")
                    Dim tb1_VN3_115 As Decimal = reader.Item("tb1_VN3_115")
                    Dim tb1_VN3_116 As Decimal = reader.Item("tb1_VN3_116")
                    Dim tb1_VN3_118 As Decimal = reader.Item("tb1_VN3_118")
                    Dim tb1_VN3_131 As Decimal = reader.Item("tb1_VN3_131")
                    Dim tb1_VN3_132 As Decimal = reader.Item("tb1_VN3_132")
                    Dim tb1_VN3_134 As Decimal = reader.Item("tb1_VN3_134")
                    Dim tb1_VN3_135 As Decimal = reader.Item("tb1_VN3_135")
                    Dim tb1_VN3_136 As Decimal = reader.Item("tb1_VN3_136")
                    Dim tb1_VN3_137 As Decimal = reader.Item("tb1_VN3_137")
                    Dim tb1_VN3_138 As Decimal = reader.Item("tb1_VN3_138")
                    Dim tb1_VN3_141 As Decimal = reader.Item("tb1_VN3_141")
                    Dim tb1_VN3_142 As Decimal = reader.Item("tb1_VN3_142")
                    Dim tb1_VN3_144 As Decimal = reader.Item("tb1_VN3_144")
                    Dim tb1_VN3_145 As Decimal = reader.Item("tb1_VN3_145")
                    Dim tb1_VN3_146 As Decimal = reader.Item("tb1_VN3_146")
                    Dim tb1_VN3_147 As Decimal = reader.Item("tb1_VN3_147")
                    Dim tb1_VN3_148 As Decimal = reader.Item("tb1_VN3_148")
                    Dim tb1_VN3_151 As Decimal = reader.Item("tb1_VN3_151")
                    Dim tb1_VN3_152 As Decimal = reader.Item("tb1_VN3_152")
                    Dim tb1_VN3_154 As Decimal = reader.Item("tb1_VN3_154")
                    Dim tb1_VN3_155 As Decimal = reader.Item("tb1_VN3_155")
                    Dim tb1_VN3_156 As Decimal = reader.Item("tb1_VN3_156")
                    Dim tb1_VN3_157 As Decimal = reader.Item("tb1_VN3_157")
                    Dim tb1_VN3_158 As Decimal = reader.Item("tb1_VN3_158")
                    Dim tb1_VN3_161 As Decimal = reader.Item("tb1_VN3_161")
                    Dim tb1_VN3_162 As Decimal = reader.Item("tb1_VN3_162")
                    Dim tb1_VN3_164 As Decimal = reader.Item("tb1_VN3_164")
                    Dim tb1_VN3_165 As Decimal = reader.Item("tb1_VN3_165")
                    Dim tb1_VN3_166 As Decimal = reader.Item("tb1_VN3_166")
                    Dim tb1_VN3_167 As Decimal = reader.Item("tb1_VN3_167")
                    Dim tb1_VN3_168 As Decimal = reader.Item("tb1_VN3_168")
                    Dim tb1_VN3_171 As Decimal = reader.Item("tb1_VN3_171")
                    Dim tb1_VN3_172 As Decimal = reader.Item("tb1_VN3_172")
                    Dim tb1_VN3_174 As Decimal = reader.Item("tb1_VN3_174")
                    Dim tb1_VN3_175 As Decimal = reader.Item("tb1_VN3_175")
                    Dim tb1_VN3_176 As Decimal = reader.Item("tb1_VN3_176")
                    Dim tb1_VN3_177 As Decimal = reader.Item("tb1_VN3_177")
                    Dim tb1_VN3_178 As Decimal = reader.Item("tb1_VN3_178")
                    Dim tb1_VN3_181 As Decimal = reader.Item("tb1_VN3_181")
                    Dim tb1_VN3_182 As Decimal = reader.Item("tb1_VN3_182")
                    Dim tb1_VN3_184 As Decimal = reader.Item("tb1_VN3_184")
                    Dim tb1_VN3_185 As Decimal = reader.Item("tb1_VN3_185")
                    Dim tb1_VN3_186 As Decimal = reader.Item("tb1_VN3_186")
                    Dim tb1_VN3_187 As Decimal = reader.Item("tb1_VN3_187")
                    Dim tb1_VN3_188 As Decimal = reader.Item("tb1_VN3_188")
                    Dim tb1_VN3_191 As Decimal = reader.Item("tb1_VN3_191")
                    Dim tb1_VN3_192 As Decimal = reader.Item("tb1_VN3_192")
                    Dim tb1_VN3_194 As Decimal = reader.Item("tb1_VN3_194")
                    Dim tb1_VN3_195 As Decimal = reader.Item("tb1_VN3_195")
                    Dim tb1_VN3_196 As Decimal = reader.Item("tb1_VN3_196")
                    Dim tb1_VN3_197 As Decimal = reader.Item("tb1_VN3_197")
                    Dim tb1_VN3_198 As Decimal = reader.Item("tb1_VN3_198")
                    Dim tb1_VN3_201 As Decimal = reader.Item("tb1_VN3_201")
                    Dim tb1_VN3_202 As Decimal = reader.Item("tb1_VN3_202")
                    Dim tb1_VN3_204 As Decimal = reader.Item("tb1_VN3_204")
                    Dim tb1_VN3_205 As Decimal = reader.Item("tb1_VN3_205")
                    Dim tb1_VN3_206 As Decimal = reader.Item("tb1_VN3_206")
                    Dim tb1_VN3_207 As Decimal = reader.Item("tb1_VN3_207")
                    Dim tb1_VN3_208 As Decimal = reader.Item("tb1_VN3_208")
                    Dim tb1_VN3_211 As Decimal = reader.Item("tb1_VN3_211")
                    Dim tb1_VN3_212 As Decimal = reader.Item("tb1_VN3_212")
                    Dim tb1_VN3_214 As Decimal = reader.Item("tb1_VN3_214")
                    Dim tb1_VN3_215 As Decimal = reader.Item("tb1_VN3_215")
                    Dim tb1_VN3_216 As Decimal = reader.Item("tb1_VN3_216")
                    Dim tb1_VN3_217 As Decimal = reader.Item("tb1_VN3_217")
                    Dim tb1_VN3_218 As Decimal = reader.Item("tb1_VN3_218")

                    ' Locals for the values this method derives: the eight columns of group 12x,
                    ' plus the third column of each group from 13x through 21x.
                    Dim VN3_121 As Decimal
                    Dim VN3_122 As Decimal
                    Dim VN3_123 As Decimal
                    Dim VN3_124 As Decimal
                    Dim VN3_125 As Decimal
                    Dim VN3_126 As Decimal
                    Dim VN3_127 As Decimal
                    Dim VN3_128 As Decimal
                    Dim VN3_133 As Decimal
                    Dim VN3_143 As Decimal
                    Dim VN3_153 As Decimal
                    Dim VN3_163 As Decimal
                    Dim VN3_173 As Decimal
                    Dim VN3_183 As Decimal
                    Dim VN3_193 As Decimal
                    Dim VN3_203 As Decimal
                    Dim VN3_213 As Decimal

                    ' Group 12x is built from the 10x and 11x source columns. 121, 125 and 126 are
                    ' net of 111, 115 and 116, while 122, 124 and 127 are copied unchanged.
                    VN3_121 = tb1_VN3_101 - tb1_VN3_111
                    VN3_122 = tb1_VN3_102
                    VN3_124 = tb1_VN3_104
                    VN3_125 = tb1_VN3_105 - tb1_VN3_115
                    VN3_126 = tb1_VN3_106 - tb1_VN3_116
                    VN3_127 = tb1_VN3_107
                    ' Subtracting 107 here as well as 118 makes 127 plus 128 equal 108 minus 118.
                    ' For example, 108 = 200, 118 = 30 and 107 = 40 give 127 = 40 and 128 = 130,
                    ' which together make 170.
                    VN3_128 = tb1_VN3_108 - tb1_VN3_118 - tb1_VN3_107
                    ' Must run after 125 through 128 are set, because it uses them. Example: 102 =
                    ' 1000, 105 = 300 and 115 = 50 give 125 = 250; 106 = 100 and 116 = 20 give 126
                    ' = 80. With 127 = 40 and 128 = 130 from above, 123 = 1000 − 250 − 80 − 40 −
                    ' 130 = 500.
                    VN3_123 = VN3_122 - VN3_125 - VN3_126 - VN3_127 - VN3_128
                    ' Groups 13x to 21x follow the same rule from their stored values: third
                    ' column = second minus fifth, sixth, seventh and eighth. Example: 132 = 800,
                    ' 135 = 100, 136 = 50, 137 = 30 and 138 = 20 give 133 = 600.
                    VN3_133 = tb1_VN3_132 - tb1_VN3_135 - tb1_VN3_136 - tb1_VN3_137 - tb1_VN3_138
                    VN3_143 = tb1_VN3_142 - tb1_VN3_145 - tb1_VN3_146 - tb1_VN3_147 - tb1_VN3_148
                    VN3_153 = tb1_VN3_152 - tb1_VN3_155 - tb1_VN3_156 - tb1_VN3_157 - tb1_VN3_158
                    VN3_163 = tb1_VN3_162 - tb1_VN3_165 - tb1_VN3_166 - tb1_VN3_167 - tb1_VN3_168
                    VN3_173 = tb1_VN3_172 - tb1_VN3_175 - tb1_VN3_176 - tb1_VN3_177 - tb1_VN3_178
                    VN3_183 = tb1_VN3_182 - tb1_VN3_185 - tb1_VN3_186 - tb1_VN3_187 - tb1_VN3_188
                    VN3_193 = tb1_VN3_192 - tb1_VN3_195 - tb1_VN3_196 - tb1_VN3_197 - tb1_VN3_198
                    VN3_203 = tb1_VN3_202 - tb1_VN3_205 - tb1_VN3_206 - tb1_VN3_207 - tb1_VN3_208
                    VN3_213 = tb1_VN3_212 - tb1_VN3_215 - tb1_VN3_216 - tb1_VN3_217 - tb1_VN3_218

                    ' The UPDATE text is built by concatenation. Each Decimal is turned into text
                    ' by the & operator's string conversion rather than passed as a parameter.
                    sql = "UPDATE V03_01 SET "
                    ' The ninth column of every group (109, 119, … 219) and VN3_229 are set to 0
                    ' on every row, whatever they held before.
                    sql = sql & " VN3_109 =  " & 0
                    ' VN3_115 is written back with the value just read, so this update leaves that
                    ' column as it was.
                    sql = sql & ",VN3_115 =  " & tb1_VN3_115
                    sql = sql & ",VN3_119 =  " & 0
                    ' Only columns derived above are overwritten here. The first, second, fourth
                    ' and later source columns of groups 13x to 21x are read but not written.
                    sql = sql & ",VN3_121 =  " & VN3_121
                    sql = sql & ",VN3_122 =  " & VN3_122
                    sql = sql & ",VN3_123 =  " & VN3_123
                    sql = sql & ",VN3_124 =  " & VN3_124
                    sql = sql & ",VN3_125 =  " & VN3_125
                    sql = sql & ",VN3_126 =  " & VN3_126
                    sql = sql & ",VN3_127 =  " & VN3_127
                    sql = sql & ",VN3_128 =  " & VN3_128
                    sql = sql & ",VN3_129 =  " & 0
                    sql = sql & ",VN3_133 =  " & VN3_133
                    sql = sql & ",VN3_139 =  " & 0
                    sql = sql & ",VN3_143 =  " & VN3_143
                    sql = sql & ",VN3_149 =  " & 0
                    sql = sql & ",VN3_153 =  " & VN3_153
                    sql = sql & ",VN3_159 =  " & 0
                    sql = sql & ",VN3_163 =  " & VN3_163
                    sql = sql & ",VN3_169 =  " & 0
                    sql = sql & ",VN3_173 =  " & VN3_173
                    sql = sql & ",VN3_179 =  " & 0
                    sql = sql & ",VN3_183 =  " & VN3_183
                    sql = sql & ",VN3_189 =  " & 0
                    sql = sql & ",VN3_193 =  " & VN3_193
                    sql = sql & ",VN3_199 =  " & 0
                    sql = sql & ",VN3_203 =  " & VN3_203
                    sql = sql & ",VN3_209 =  " & 0
                    sql = sql & ",VN3_213 =  " & VN3_213
                    sql = sql & ",VN3_219 =  " & 0
                    ' Each total column 22k sums the k-th column of the ten groups 12x through
                    ' 21x. For group 12x the derived values are used; for the later groups the
                    ' stored values are used, except the third column, which is always the freshly
                    ' derived one. For example, 221 = VN3_121 + 131 + 141 + … + 211.
                    sql = sql & ",VN3_221 =  " & VN3_121 + tb1_VN3_131 + tb1_VN3_141 + tb1_VN3_151 + tb1_VN3_161 + tb1_VN3_171 + tb1_VN3_181 + tb1_VN3_191 + tb1_VN3_201 + tb1_VN3_211
                    sql = sql & ",VN3_222 =  " & VN3_122 + tb1_VN3_132 + tb1_VN3_142 + tb1_VN3_152 + tb1_VN3_162 + tb1_VN3_172 + tb1_VN3_182 + tb1_VN3_192 + tb1_VN3_202 + tb1_VN3_212
                    ' Because each group's third column is its second minus its fifth through
                    ' eighth, this total always equals VN3_222 minus VN3_225, 226, 227 and 228 as
                    ' written in this same statement.
                    sql = sql & ",VN3_223 =  " & VN3_123 + VN3_133 + VN3_143 + VN3_153 + VN3_163 + VN3_173 + VN3_183 + VN3_193 + VN3_203 + VN3_213
                    sql = sql & ",VN3_224 =  " & VN3_124 + tb1_VN3_134 + tb1_VN3_144 + tb1_VN3_154 + tb1_VN3_164 + tb1_VN3_174 + tb1_VN3_184 + tb1_VN3_194 + tb1_VN3_204 + tb1_VN3_214
                    sql = sql & ",VN3_225 =  " & VN3_125 + tb1_VN3_135 + tb1_VN3_145 + tb1_VN3_155 + tb1_VN3_165 + tb1_VN3_175 + tb1_VN3_185 + tb1_VN3_195 + tb1_VN3_205 + tb1_VN3_215
                    sql = sql & ",VN3_226 =  " & VN3_126 + tb1_VN3_136 + tb1_VN3_146 + tb1_VN3_156 + tb1_VN3_166 + tb1_VN3_176 + tb1_VN3_186 + tb1_VN3_196 + tb1_VN3_206 + tb1_VN3_216
                    sql = sql & ",VN3_227 =  " & VN3_127 + tb1_VN3_137 + tb1_VN3_147 + tb1_VN3_157 + tb1_VN3_167 + tb1_VN3_177 + tb1_VN3_187 + tb1_VN3_197 + tb1_VN3_207 + tb1_VN3_217
                    sql = sql & ",VN3_228 =  " & VN3_128 + tb1_VN3_138 + tb1_VN3_148 + tb1_VN3_158 + tb1_VN3_168 + tb1_VN3_178 + tb1_VN3_188 + tb1_VN3_198 + tb1_VN3_208 + tb1_VN3_218
                    sql = sql & ",VN3_229 =  " & 0
                    ' The row's PKSEQ is taken straight from the reader, so the statement updates
                    ' the row whose key matches the one just read.
                    sql += " where PKSEQ = " & reader.Item("tb1_PKSEQ") & ";"

                    ' One statement per row with no batching. If a later row fails, the updates
                    ' already sent for earlier rows remain, as far as this method is concerned.
                    db.ExecuteSql(sql)

                Loop

            End If

            ' Reached only after the loop finishes without an exception, including the case where
            ' no rows matched.
            rtn = True

        Catch ex As Exception

            ' The original exception is kept as InnerException, and its message is prefixed with
            ' the method name so callers can tell which update step failed.
            Throw New Exception("V3更新02 " & ex.Message, ex)

        Finally

            ' Runs on both success and failure. The Nothing check covers a failure inside
            ' ExecuteSql2, before any reader was assigned.
            If reader IsNot Nothing Then
                reader.Dispose()
            End If

        End Try

        ' When this line is reached, rtn has always been set to True, since every failure path
        ' leaves by the rethrow above.
        Return rtn

    End Function

End Class
End Namespace
