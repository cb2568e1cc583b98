' Saves the figures entered on this page into tables V04_01 and V04_02, and handles leaving the
' page. The two SQL builders read every VN4_ text box and produce one UPDATE statement each. Both
' statements are keyed on the page's stored fields: TCD, HCD, TUKI, 区分 and, for V04_01, DIV. Each
' statement also guards on UPDCHK using slots of the gupdchk array. 登録ボタン_Click runs its steps on
' one ODBC connection inside a transaction, restores gupdchk if anything fails, and reports the
' outcome through JMsgBox. After a successful commit it clears the back button's OnClientClick.
' 戻るボタン_Click treats that empty OnClientClick as "already registered"; otherwise it deletes the
' rows, unless a flag lookup returns a non-zero value.
Namespace KLTAN13
Partial Public Class V04画面02
    Inherits System.Web.UI.Page

    Private guserid As String                                               ' ユーザーＩＤ
    Private gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer                                        ' 都道府県番号
    Private gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer                                           ' 保健者番号
    Private gﾈﾝｹﾞﾂ As Date                                                  ' 選択された年月
    Private gﾈﾝﾄﾞ As Date                                                   ' 処理年度
    ''' <summary>
    ''' Chooses the title text and the flag column in 戻るボタン_Click (only values 1 to 4 are mapped),
    ''' and is matched against the DIV column in the V04_01 update and in both deletes.
    ''' </summary>
    Private gdiv As Integer
    ''' <summary>
    ''' Redirect target used when leaving the page; when it is empty the back handler goes to
    ''' TKMENU.aspx instead.
    ''' </summary>
    Private gmenu As String
    ''' <summary>
    ''' Value matched against the 区分 column in every statement here; in 戻るボタン_Click only 0, 2, 3, 4
    ''' and 5 get a title suffix and a catg value.
    ''' </summary>
    Private gikbn1 As Integer


    Protected WithEvents DIV As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents 区分 As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Each VN4_ box is read by name into the column of the same name in the UPDATE text below, so
    ''' renaming a box or a column means changing both places.
    ''' </summary>
    Protected WithEvents VN4_101 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_102 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_104 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_105 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_106 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_107 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_108 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_111 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_115 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_116 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_118 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_121 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_122 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_123 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_124 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_125 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_126 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_127 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_128 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_130 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_131 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_132 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_133 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_134 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_135 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_136 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_137 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_138 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_140 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_141 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_142 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_143 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_144 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_145 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_146 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_147 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_148 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_150 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_151 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_152 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_153 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_154 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_155 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_156 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_157 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_158 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_160 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_161 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_162 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_163 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_164 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_165 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_166 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_167 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_168 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_170 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_171 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_172 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_173 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_174 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_175 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_176 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_177 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_178 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_180 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_181 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_182 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_183 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_184 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_185 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_186 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_187 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_188 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_190 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_191 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_192 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_193 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_194 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_195 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_196 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_197 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_198 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_200 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_201 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_202 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_203 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_204 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_205 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_206 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_207 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_208 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_210 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_211 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_212 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_213 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_214 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_215 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_216 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_217 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VN4_218 As Global.System.Web.UI.WebControls.TextBox

    ''' <summary>
    ''' v04_01テーブルレコード更新用SQL生成処理(V4-1)2017/06/08
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Sql_Update_Set_01() As String

        ' Assigning to the function name sets the return value, and each += appends one SET item;
        ' the first item has no leading comma, and every later one does.
        Sql_Update_Set_01 = "UPDATE V04_01 SET "

        ' Decimal.Parse throws FormatException on empty or non-numeric text, so no partial
        ' statement is returned; valid text is normalised, e.g. "0012.50" parses to 12.50 and is
        ' written as 12.50.
        Sql_Update_Set_01 += " VN4_101 =  " & Decimal.Parse(VN4_101.Text).ToString
        Sql_Update_Set_01 += ",VN4_102 =  " & Decimal.Parse(VN4_102.Text).ToString
        Sql_Update_Set_01 += ",VN4_104 =  " & Decimal.Parse(VN4_104.Text).ToString
        Sql_Update_Set_01 += ",VN4_105 =  " & Decimal.Parse(VN4_105.Text).ToString
        Sql_Update_Set_01 += ",VN4_106 =  " & Decimal.Parse(VN4_106.Text).ToString
        Sql_Update_Set_01 += ",VN4_107 =  " & Decimal.Parse(VN4_107.Text).ToString
        Sql_Update_Set_01 += ",VN4_108 =  " & Decimal.Parse(VN4_108.Text).ToString
        Sql_Update_Set_01 += ",VN4_111 =  " & Decimal.Parse(VN4_111.Text).ToString
        Sql_Update_Set_01 += ",VN4_115 =  " & Decimal.Parse(VN4_115.Text).ToString
        Sql_Update_Set_01 += ",VN4_116 =  " & Decimal.Parse(VN4_116.Text).ToString
        Sql_Update_Set_01 += ",VN4_118 =  " & Decimal.Parse(VN4_118.Text).ToString
        Sql_Update_Set_01 += ",VN4_121 =  " & Decimal.Parse(VN4_121.Text).ToString
        Sql_Update_Set_01 += ",VN4_122 =  " & Decimal.Parse(VN4_122.Text).ToString
        Sql_Update_Set_01 += ",VN4_123 =  " & Decimal.Parse(VN4_123.Text).ToString
        Sql_Update_Set_01 += ",VN4_124 =  " & Decimal.Parse(VN4_124.Text).ToString
        Sql_Update_Set_01 += ",VN4_125 =  " & Decimal.Parse(VN4_125.Text).ToString
        Sql_Update_Set_01 += ",VN4_126 =  " & Decimal.Parse(VN4_126.Text).ToString
        Sql_Update_Set_01 += ",VN4_127 =  " & Decimal.Parse(VN4_127.Text).ToString
        Sql_Update_Set_01 += ",VN4_128 =  " & Decimal.Parse(VN4_128.Text).ToString
        ' The boxes ending in 0 (130, 140, and so on up to 210) are written inside single quotes
        ' after cm.SanitizeSQL, while all the other boxes are written unquoted as numbers.
        Sql_Update_Set_01 += ",VN4_130 = '" & cm.SanitizeSQL(VN4_130.Text) & "'"
        Sql_Update_Set_01 += ",VN4_131 =  " & Decimal.Parse(VN4_131.Text).ToString
        Sql_Update_Set_01 += ",VN4_132 =  " & Decimal.Parse(VN4_132.Text).ToString
        Sql_Update_Set_01 += ",VN4_133 =  " & Decimal.Parse(VN4_133.Text).ToString
        Sql_Update_Set_01 += ",VN4_134 =  " & Decimal.Parse(VN4_134.Text).ToString
        Sql_Update_Set_01 += ",VN4_135 =  " & Decimal.Parse(VN4_135.Text).ToString
        Sql_Update_Set_01 += ",VN4_136 =  " & Decimal.Parse(VN4_136.Text).ToString
        Sql_Update_Set_01 += ",VN4_137 =  " & Decimal.Parse(VN4_137.Text).ToString
        Sql_Update_Set_01 += ",VN4_138 =  " & Decimal.Parse(VN4_138.Text).ToString
        Sql_Update_Set_01 += ",VN4_140 = '" & cm.SanitizeSQL(VN4_140.Text) & "'"
        Sql_Update_Set_01 += ",VN4_141 =  " & Decimal.Parse(VN4_141.Text).ToString
        Sql_Update_Set_01 += ",VN4_142 =  " & Decimal.Parse(VN4_142.Text).ToString
        Sql_Update_Set_01 += ",VN4_143 =  " & Decimal.Parse(VN4_143.Text).ToString
        Sql_Update_Set_01 += ",VN4_144 =  " & Decimal.Parse(VN4_144.Text).ToString
        Sql_Update_Set_01 += ",VN4_145 =  " & Decimal.Parse(VN4_145.Text).ToString
        Sql_Update_Set_01 += ",VN4_146 =  " & Decimal.Parse(VN4_146.Text).ToString
        Sql_Update_Set_01 += ",VN4_147 =  " & Decimal.Parse(VN4_147.Text).ToString
        Sql_Update_Set_01 += ",VN4_148 =  " & Decimal.Parse(VN4_148.Text).ToString
        Sql_Update_Set_01 += ",VN4_150 = '" & cm.SanitizeSQL(VN4_150.Text) & "'"
        Sql_Update_Set_01 += ",VN4_151 =  " & Decimal.Parse(VN4_151.Text).ToString
        Sql_Update_Set_01 += ",VN4_152 =  " & Decimal.Parse(VN4_152.Text).ToString
        Sql_Update_Set_01 += ",VN4_153 =  " & Decimal.Parse(VN4_153.Text).ToString
        Sql_Update_Set_01 += ",VN4_154 =  " & Decimal.Parse(VN4_154.Text).ToString
        Sql_Update_Set_01 += ",VN4_155 =  " & Decimal.Parse(VN4_155.Text).ToString
        Sql_Update_Set_01 += ",VN4_156 =  " & Decimal.Parse(VN4_156.Text).ToString
        Sql_Update_Set_01 += ",VN4_157 =  " & Decimal.Parse(VN4_157.Text).ToString
        Sql_Update_Set_01 += ",VN4_158 =  " & Decimal.Parse(VN4_158.Text).ToString
        Sql_Update_Set_01 += ",VN4_160 = '" & cm.SanitizeSQL(VN4_160.Text) & "'"
        Sql_Update_Set_01 += ",VN4_161 =  " & Decimal.Parse(VN4_161.Text).ToString
        Sql_Update_Set_01 += ",VN4_162 =  " & Decimal.Parse(VN4_162.Text).ToString
        Sql_Update_Set_01 += ",VN4_163 =  " & Decimal.Parse(VN4_163.Text).ToString
        Sql_Update_Set_01 += ",VN4_164 =  " & Decimal.Parse(VN4_164.Text).ToString
        Sql_Update_Set_01 += ",VN4_165 =  " & Decimal.Parse(VN4_165.Text).ToString
        Sql_Update_Set_01 += ",VN4_166 =  " & Decimal.Parse(VN4_166.Text).ToString
        Sql_Update_Set_01 += ",VN4_167 =  " & Decimal.Parse(VN4_167.Text).ToString
        Sql_Update_Set_01 += ",VN4_168 =  " & Decimal.Parse(VN4_168.Text).ToString
        Sql_Update_Set_01 += ",VN4_170 = '" & cm.SanitizeSQL(VN4_170.Text) & "'"
        Sql_Update_Set_01 += ",VN4_171 =  " & Decimal.Parse(VN4_171.Text).ToString
        Sql_Update_Set_01 += ",VN4_172 =  " & Decimal.Parse(VN4_172.Text).ToString
        Sql_Update_Set_01 += ",VN4_173 =  " & Decimal.Parse(VN4_173.Text).ToString
        Sql_Update_Set_01 += ",VN4_174 =  " & Decimal.Parse(VN4_174.Text).ToString
        Sql_Update_Set_01 += ",VN4_175 =  " & Decimal.Parse(VN4_175.Text).ToString
        Sql_Update_Set_01 += ",VN4_176 =  " & Decimal.Parse(VN4_176.Text).ToString
        Sql_Update_Set_01 += ",VN4_177 =  " & Decimal.Parse(VN4_177.Text).ToString
        Sql_Update_Set_01 += ",VN4_178 =  " & Decimal.Parse(VN4_178.Text).ToString
        Sql_Update_Set_01 += ",VN4_180 = '" & cm.SanitizeSQL(VN4_180.Text) & "'"
        Sql_Update_Set_01 += ",VN4_181 =  " & Decimal.Parse(VN4_181.Text).ToString
        Sql_Update_Set_01 += ",VN4_182 =  " & Decimal.Parse(VN4_182.Text).ToString
        Sql_Update_Set_01 += ",VN4_183 =  " & Decimal.Parse(VN4_183.Text).ToString
        Sql_Update_Set_01 += ",VN4_184 =  " & Decimal.Parse(VN4_184.Text).ToString
        Sql_Update_Set_01 += ",VN4_185 =  " & Decimal.Parse(VN4_185.Text).ToString
        Sql_Update_Set_01 += ",VN4_186 =  " & Decimal.Parse(VN4_186.Text).ToString
        Sql_Update_Set_01 += ",VN4_187 =  " & Decimal.Parse(VN4_187.Text).ToString
        Sql_Update_Set_01 += ",VN4_188 =  " & Decimal.Parse(VN4_188.Text).ToString
        Sql_Update_Set_01 += ",VN4_190 = '" & cm.SanitizeSQL(VN4_190.Text) & "'"
        Sql_Update_Set_01 += ",VN4_191 =  " & Decimal.Parse(VN4_191.Text).ToString
        Sql_Update_Set_01 += ",VN4_192 =  " & Decimal.Parse(VN4_192.Text).ToString
        Sql_Update_Set_01 += ",VN4_193 =  " & Decimal.Parse(VN4_193.Text).ToString
        Sql_Update_Set_01 += ",VN4_194 =  " & Decimal.Parse(VN4_194.Text).ToString
        Sql_Update_Set_01 += ",VN4_195 =  " & Decimal.Parse(VN4_195.Text).ToString
        Sql_Update_Set_01 += ",VN4_196 =  " & Decimal.Parse(VN4_196.Text).ToString
        Sql_Update_Set_01 += ",VN4_197 =  " & Decimal.Parse(VN4_197.Text).ToString
        Sql_Update_Set_01 += ",VN4_198 =  " & Decimal.Parse(VN4_198.Text).ToString
        Sql_Update_Set_01 += ",VN4_200 = '" & cm.SanitizeSQL(VN4_200.Text) & "'"
        Sql_Update_Set_01 += ",VN4_201 =  " & Decimal.Parse(VN4_201.Text).ToString
        Sql_Update_Set_01 += ",VN4_202 =  " & Decimal.Parse(VN4_202.Text).ToString
        Sql_Update_Set_01 += ",VN4_203 =  " & Decimal.Parse(VN4_203.Text).ToString
        Sql_Update_Set_01 += ",VN4_204 =  " & Decimal.Parse(VN4_204.Text).ToString
        Sql_Update_Set_01 += ",VN4_205 =  " & Decimal.Parse(VN4_205.Text).ToString
        Sql_Update_Set_01 += ",VN4_206 =  " & Decimal.Parse(VN4_206.Text).ToString
        Sql_Update_Set_01 += ",VN4_207 =  " & Decimal.Parse(VN4_207.Text).ToString
        Sql_Update_Set_01 += ",VN4_208 =  " & Decimal.Parse(VN4_208.Text).ToString
        Sql_Update_Set_01 += ",VN4_210 = '" & cm.SanitizeSQL(VN4_210.Text) & "'"
        Sql_Update_Set_01 += ",VN4_211 =  " & Decimal.Parse(VN4_211.Text).ToString
        Sql_Update_Set_01 += ",VN4_212 =  " & Decimal.Parse(VN4_212.Text).ToString
        Sql_Update_Set_01 += ",VN4_213 =  " & Decimal.Parse(VN4_213.Text).ToString
        Sql_Update_Set_01 += ",VN4_214 =  " & Decimal.Parse(VN4_214.Text).ToString
        Sql_Update_Set_01 += ",VN4_215 =  " & Decimal.Parse(VN4_215.Text).ToString
        Sql_Update_Set_01 += ",VN4_216 =  " & Decimal.Parse(VN4_216.Text).ToString
        Sql_Update_Set_01 += ",VN4_217 =  " & Decimal.Parse(VN4_217.Text).ToString
        Sql_Update_Set_01 += ",VN4_218 =  " & Decimal.Parse(VN4_218.Text).ToString
        Sql_Update_Set_01 += ",VN4_221 =  " & Decimal.Parse(VN4_221.Text).ToString
        Sql_Update_Set_01 += ",VN4_222 =  " & Decimal.Parse(VN4_222.Text).ToString
        Sql_Update_Set_01 += ",VN4_223 =  " & Decimal.Parse(VN4_223.Text).ToString
        Sql_Update_Set_01 += ",VN4_224 =  " & Decimal.Parse(VN4_224.Text).ToString
        Sql_Update_Set_01 += ",VN4_225 =  " & Decimal.Parse(VN4_225.Text).ToString
        Sql_Update_Set_01 += ",VN4_226 =  " & Decimal.Parse(VN4_226.Text).ToString
        Sql_Update_Set_01 += ",VN4_227 =  " & Decimal.Parse(VN4_227.Text).ToString
        Sql_Update_Set_01 += ",VN4_228 =  " & Decimal.Parse(VN4_228.Text).ToString

        ' Writes gupdchk(0) as the row's new UPDCHK value, while the WHERE clause below still
        ' requires the old value.
        Sql_Update_Set_01 += ",UPDCHK = '" & gupdchk(0) & "'"

        ' TCD, HCD, 区分 and DIV are written as bare numbers, but TUKI is quoted; the Date becomes
        ' text through VB's implicit conversion, so its format follows the current culture.
        Sql_Update_Set_01 += _
        "  where TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & _
        "   and   HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & _
        "   and   TUKI =  '" & gﾈﾝｹﾞﾂ & "'" & _
        "  and   区分 =  " & gikbn1 & _
        "  and   DIV =  " & gdiv

        ' The row is updated only if its UPDCHK still equals gupdchk(1); a row changed elsewhere
        ' to another UPDCHK value is not matched, and the statement ends with a semicolon.
        Sql_Update_Set_01 += _
" AND UPDCHK = '" & gupdchk(1) & "';"
    End Function

    ''' <summary>
    ''' v04_02テーブルレコード更新用SQL生成処理(V4-2)2017/06/08
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Sql_Update_Set_02() As String

        ' Builds the V04_02 statement in the same way; here columns 631 to 648 are all parsed as
        ' Decimal and none are quoted.
        Sql_Update_Set_02 = "UPDATE V04_02 SET "

        Sql_Update_Set_02 += " VN4_631 =  " & Decimal.Parse(VN4_631.Text).ToString
        Sql_Update_Set_02 += ",VN4_632 =  " & Decimal.Parse(VN4_632.Text).ToString
        Sql_Update_Set_02 += ",VN4_633 =  " & Decimal.Parse(VN4_633.Text).ToString
        Sql_Update_Set_02 += ",VN4_634 =  " & Decimal.Parse(VN4_634.Text).ToString
        Sql_Update_Set_02 += ",VN4_635 =  " & Decimal.Parse(VN4_635.Text).ToString
        Sql_Update_Set_02 += ",VN4_636 =  " & Decimal.Parse(VN4_636.Text).ToString
        Sql_Update_Set_02 += ",VN4_637 =  " & Decimal.Parse(VN4_637.Text).ToString
        Sql_Update_Set_02 += ",VN4_638 =  " & Decimal.Parse(VN4_638.Text).ToString
        Sql_Update_Set_02 += ",VN4_641 =  " & Decimal.Parse(VN4_641.Text).ToString
        Sql_Update_Set_02 += ",VN4_642 =  " & Decimal.Parse(VN4_642.Text).ToString
        Sql_Update_Set_02 += ",VN4_643 =  " & Decimal.Parse(VN4_643.Text).ToString
        Sql_Update_Set_02 += ",VN4_644 =  " & Decimal.Parse(VN4_644.Text).ToString
        Sql_Update_Set_02 += ",VN4_645 =  " & Decimal.Parse(VN4_645.Text).ToString
        Sql_Update_Set_02 += ",VN4_646 =  " & Decimal.Parse(VN4_646.Text).ToString
        Sql_Update_Set_02 += ",VN4_647 =  " & Decimal.Parse(VN4_647.Text).ToString
        Sql_Update_Set_02 += ",VN4_648 =  " & Decimal.Parse(VN4_648.Text).ToString

        ' V04_02 receives the same new UPDCHK value, gupdchk(0), as V04_01.
        Sql_Update_Set_02 += ",UPDCHK = '" & gupdchk(0) & "'"

        ' Unlike the V04_01 statement, this key has no DIV condition, so it matches on TCD, HCD,
        ' TUKI and 区分 alone.
        Sql_Update_Set_02 += _
        "  where TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & _
        "   and   HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & _
        "   and   TUKI =  '" & gﾈﾝｹﾞﾂ & "'" & _
        "  and   区分 =  " & gikbn1

        ' The expected old value for this table is held in gupdchk(2), while slot 1 belongs to
        ' V04_01.
        Sql_Update_Set_02 += _
" AND UPDCHK = '" & gupdchk(2) & "';"
    End Function

    ''' <summary>
    ''' [登録]ボタン押下処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub 登録ボタン_Click(sender As Object, e As EventArgs) Handles 登録ボタン.Click
        'データベース制御クラスのインスタンス作成
        Dim cn As New OdbcDbIf
        ' Reflection returns this method's own name, which is used both in the error log line and
        ' as the alert title on failure.
        Dim ctlid As String = System.Reflection.MethodInfo.GetCurrentMethod.Name

        '入力チェック処理
        If Gamen_Check() = False Then Exit Sub

        ' A bound of 8 gives nine elements (0 to 8), matching the nine copied below.
        Dim save_updchk(8) As String

        ' Snapshots gupdchk before any database work so the catch block can put it back exactly;
        ' the array must have at least nine elements, or Array.Copy throws here, outside the Try.
        Array.Copy(gupdchk, save_updchk, 9)

        ' Every step from connecting to showing the success message is inside this Try, so a
        ' failure at any step rolls back the whole transaction, and the Finally always
        ' disconnects.
        Try
            ' Opens the connection named "kokuho", which both the update and the ClsKousin work
            ' use.
            cn.Connect("kokuho")

            'データベーストランザクション開始
            cn.BeginTransaction()

            '更新処理
            Data_Update(cn)

            'データテーブルのINSERTとテーブル毎の更新チェック処理
            Dim DA As ClsKousin = New ClsKousin(cn) With {.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ, _
                                                          .gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ, _
                                                          .gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, _
                                                          .gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, _
                                                          .gdiv = gdiv, _
                                                          .gikbn1 = gikbn1}

            ' ClsKousin was built on the same cn, and it receives the page's key fields through
            ' the With initializer, so its work goes through the connection whose transaction is
            ' committed or rolled back here.
            Call DA.V4更新02(gikbn1)

            '表示処理
            Call Data_Set(cn)

            'トランザクションのコミット
            cn.CommitTransaction()
            'キャンセルボタンを使用不可にする
            戻るボタン.OnClientClick = ""

            'メッセージを表示する
            JMsgBox("データ登録", "入力したデータを登録しました。")

            戻るボタン.Focus()

        Catch ex As Exception

            ' Restores the pre-attempt values, then blanks only slot 0 before storing the array in
            ' the session. For example, {"A","B","C",...} becomes {"","B","C",...}.
            Array.Copy(save_updchk, gupdchk, 9)
            ' Only slot 0 is cleared; slots 1 to 8 keep their snapshot values.
            gupdchk(0) = String.Empty
            ' Stores the array under the session key UpdChk, so a later request sees these
            ' restored values.
            Session("UpdChk") = gupdchk

            'ロールバック
            cn.RollbackTransaction()

            'ログファイルへの書き込み
            Dim addr As String = System.Web.HttpContext.Current.Request.UserHostAddress
            ' Browser name and version are joined with no separator; for example, "X" and "9.0"
            ' give "X9.0".
            Dim brws As String = Request.Browser.Browser & Request.Browser.Version
            ' Log fields are passed in this order: client address, browser, user id, screen name,
            ' method name, exception source and message, all formatted by
            ' cm.ErrorLogMessageFormat.
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, addr, brws, guserid, "V04画面02", ctlid, ex.Source, ex.Message))

            'エラーメッセージの表示
            JMsgBox(ctlid, ex.Message)
        Finally
            ' Runs on both the success and the failure path, after the commit or the rollback.
            cn.Disconnect()
        End Try

    End Sub

    ''' <summary>
    ''' 「戻る」ボタンイベントルーチン
    ''' </summary>
    Protected Sub 戻るボタン_Click(sender As Object, e As EventArgs) Handles 戻るボタン.Click

        '元いた場所へ戻る
        Dim msg As String
        ' DIV value looked up in 東単有無表, set from gikbn1: 0 gives 10, 2 gives 12, 3 gives 13, 4
        ' gives 14, 5 gives 15; any other value leaves it at 0.
        Dim catg As Integer
        ' Column name passed to cm.Refer2, set from gdiv: 1 gives FLG12, 2 gives FLG13, 3 gives
        ' FLG27, 4 gives FLG28; any other value leaves it empty.
        Dim ucatg As String

        msg = "入力処理"
        catg = 0
        ucatg = ""


        'タイトル情報取得
        Select Case gdiv
            ' Each case appends the table title and picks the flag column; with no Case Else,
            ' other gdiv values add nothing.
            Case 1
                msg += "　Ｖ表87"
                ucatg = "FLG12"
            Case 2
                msg += "　Ｖ表88"
                ucatg = "FLG13"
            Case 3
                msg += "　Ｖ表89負あり"
                ucatg = "FLG27"
            Case 4
                msg += "　Ｖ表89負なし"
                ucatg = "FLG28"
        End Select

        ' gikbn1 = 1 has no case, so it gets no suffix and catg stays 0.
        Select Case gikbn1
            Case 0
                msg += "（全体）"
                catg = 10
            Case 2
                msg += "（70一般）"
                catg = 12
            Case 3
                msg += "（70現役）"
                catg = 13
            Case 4
                msg += "（未就学）"
                catg = 14
            Case 5
                msg += "（前高齢）"
                catg = 15
        End Select

        '処理呼出もとにより処理として確認モードではキャンセルボタンは表示しない
        If 戻るボタン.OnClientClick = "" Then

            ' This branch is reached when OnClientClick is empty, which is how 登録ボタン_Click leaves
            ' it after a successful commit; OnClientClick is kept in view state across postbacks.
            Dim CheckData As New TanClass

            'V4をカウントアップする前に排他をかける
            Call CheckData.TKS画(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, 0)

            'ログ出力
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報基礎", msg, "")

        Else

            'キャンセルされた場合は画面から表を削除するためテーブル更新処理
            Dim cn = New OdbcDbIf

            'V04テーブルレコード削除用SQL生成処理
            Dim Sql_Delete_Str1 As String _
                = "Delete From V04_01 Where TUKI ='" & gﾈﾝｹﾞﾂ & "' " & _
                  "And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " " & _
                  "And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " " & _
                  "And DIV = " & gdiv & " " & _
                  "And 区分 = " & gikbn1 & ";"

            ' The V04_02 delete is appended to the same string, so both deletes go to the database
            ' in a single ExecuteSql5 call, each keyed on TUKI, TCD, HCD, DIV and 区分.
            Sql_Delete_Str1 += "Delete From V04_02 Where TUKI ='" & gﾈﾝｹﾞﾂ & "' " & _
                  "And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " " & _
                  "And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " " & _
                  "And DIV = " & gdiv & " " & _
                  "And 区分 = " & gikbn1 & ";"

            'キャンセル時は、既にカウントアップしているか否か調べる
            Dim ID = cm.Refer2("東単有無表", ucatg, "TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & catg, "")
            ' The rows are deleted only when the lookup returns 0; any other value leaves both
            ' tables untouched, and only the log line is written.
            If ID = 0 Then
                ' There is no Catch here, so if Connect or ExecuteSql5 throws, the exception
                ' leaves this method after Disconnect and Dispose, and the cancel log and the
                ' redirect are skipped.
                Try
                    ' Uses a new connection to the same "kokuho" source with no transaction, so
                    ' the deletes are not grouped with any earlier registration work.
                    cn.Connect("kokuho")
                    cn.ExecuteSql5(Sql_Delete_Str1, -1)
                Finally
                    ' Runs whether or not the delete succeeded, releasing the connection before
                    ' the exception, if any, propagates.
                    cn.Disconnect()
                    cn.Dispose()
                End Try
            End If

            'ログ出力
            cm.Log_Put(guserid, gﾈﾝﾄﾞ, gﾈﾝｹﾞﾂ, HNM.Text, "地単月報基礎", msg & "（キャンセル）", "")

        End If

        '元いた場所へ戻る
        If gmenu = "" Then
            ' Response.Redirect ends the current response, so this is the last action of the
            ' handler.
            Response.Redirect("TKMENU.aspx")
        Else
            ' gmenu is used as given, with no check, as the return address.
            Response.Redirect(gmenu)
        End If

    End Sub

    ''' <summary>
    ''' 子ウィンドウ表示用スクリプトの登録
    ''' </summary>
    ''' <param name="pName">対象となるファイル名（パス付き）</param>
    ''' <remarks></remarks>
    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")
        ' Random().Next(99999) yields 0 to 99998, and the key is padded to five digits, e.g. 42
        ' gives "Key00042"; a repeated number would reuse a key that is already registered.
        Dim wKey As Integer
        ' pTitle becomes the second argument of window.open, the window name, so calls with the
        ' same title reuse the same child window.
        Dim Str As String

        'ページ内にスクリプトを複数記載する場合は、キー文字列をかえる必要あり
        wKey = New System.Random().Next(99999)

        'スクリプト文字列
        Str = "<script type='text/javascript'>" & _
              "window.open('" & pName & "','" & pTitle & "','" & _
              "scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750" & "')" & _
              "</script>"

        ' A startup script runs once the page has loaded, opening a 900 by 750 resizable,
        ' scrollable window at the top-left corner.
        Call ClientScript.RegisterStartupScript(Me.GetType, "Key" & wKey.ToString("00000"), Str)
    End Sub


    ''' <summary>
    ''' メッセージ表示用スクリプトの登録
    ''' </summary>
    ''' <param name="pMsg1">メッセージ（１）</param>
    ''' <param name="pMsg2">メッセージ（２）</param>
    ''' <remarks></remarks>
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        ' Quote characters and line breaks in pMsg2 are removed rather than escaped, e.g. "can't"
        ' followed by CR LF and "save" becomes "cantsave"; pMsg1 is inserted unchanged.
        Dim Str As String

        'メッセージテキスト中に改行、クォーテーション、ダブルクォーテーションが含まれている場合の対策
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")

        'スクリプト文字列
        Str = "<script type='text/javascript'>" & _
              "alert('" & pMsg1 & "\n" & pMsg2 & "'); " & _
              "</script>"

        ' The key is fixed as "Mess1", so within one response only the first message registered is
        ' shown, and later calls with the same type and key are ignored.
        Call ClientScript.RegisterClientScriptBlock(Me.GetType, "Mess1", Str)
    End Sub
End Class
End Namespace
