Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Namespace KLTAN13
Partial Public Class V01画面02
    Inherits System.Web.UI.Page
    '共通クラスの定義

    Private Function Sql_Update_Set_01() As String
        ' Builds the UPDATE statement for V01_01 from the screen's text boxes. Each numeric column
        ' goes through Decimal.Parse and then ToString, so a value such as "007" is written as 7.
        ' A blank or non-numeric box throws FormatException and no SQL is returned, which is why
        ' 登録ボタン_Click runs Gamen_Check before any database work.
        Dim WT_SQLWHF As String = "UPDATE V01_01 SET "
        WT_SQLWHF = WT_SQLWHF & " VN1_101 =  " & Decimal.Parse(VN1_101.Text).ToString      '当年度（1）
        WT_SQLWHF = WT_SQLWHF & ",VN1_102 =  " & Decimal.Parse(VN1_102.Text).ToString      '当年度（2）
        WT_SQLWHF = WT_SQLWHF & ",VN1_104 =  " & Decimal.Parse(VN1_104.Text).ToString      '　　　　　　（4）
        WT_SQLWHF = WT_SQLWHF & ",VN1_105 =  " & Decimal.Parse(VN1_105.Text).ToString      '　　　　　　（5）
        WT_SQLWHF = WT_SQLWHF & ",VN1_106 =  " & Decimal.Parse(VN1_106.Text).ToString      '　　　　　　（6）
        WT_SQLWHF = WT_SQLWHF & ",VN1_107 =  " & Decimal.Parse(VN1_107.Text).ToString      '　　　　　　（7）
        WT_SQLWHF = WT_SQLWHF & ",VN1_108 =  " & Decimal.Parse(VN1_108.Text).ToString      '　　　　　　（8）
        WT_SQLWHF = WT_SQLWHF & ",VN1_111 =  " & Decimal.Parse(VN1_111.Text).ToString      '　　　　　　（11）
        WT_SQLWHF = WT_SQLWHF & ",VN1_115 =  " & Decimal.Parse(VN1_115.Text).ToString      '　　　　　　（15）
        WT_SQLWHF = WT_SQLWHF & ",VN1_116 =  " & Decimal.Parse(VN1_116.Text).ToString      '　　　　　　（16）
        WT_SQLWHF = WT_SQLWHF & ",VN1_118 =  " & Decimal.Parse(VN1_118.Text).ToString      '　　　　　　（18）
        WT_SQLWHF = WT_SQLWHF & ",VN1_127 =  " & Decimal.Parse(VN1_127.Text).ToString      '前　年　度（1）
        WT_SQLWHF = WT_SQLWHF & ",VN1_121 =  " & Decimal.Parse(VN1_121.Text).ToString      '　　　　　　（1）
        WT_SQLWHF = WT_SQLWHF & ",VN1_122 =  " & Decimal.Parse(VN1_122.Text).ToString      '　　　　　　（2）
        WT_SQLWHF = WT_SQLWHF & ",VN1_123 =  " & Decimal.Parse(VN1_123.Text).ToString      '　　　　　　（3）
        WT_SQLWHF = WT_SQLWHF & ",VN1_124 =  " & Decimal.Parse(VN1_124.Text).ToString      '　　　　　　（4）
        WT_SQLWHF = WT_SQLWHF & ",VN1_125 =  " & Decimal.Parse(VN1_125.Text).ToString      '　　　　　　（5）
        WT_SQLWHF = WT_SQLWHF & ",VN1_126 =  " & Decimal.Parse(VN1_126.Text).ToString      '　　　　　　（6）
        WT_SQLWHF = WT_SQLWHF & ",VN1_128 =  " & Decimal.Parse(VN1_128.Text).ToString      '　　　　　　（8）
        ' The header columns (130, 140, 150 … 210) are stored as text. Their value is passed
        ' through cm.SanitizeSQL and wrapped in single quotes instead of being parsed as a number,
        ' so changing one of them to numeric means changing the quoting too.
        WT_SQLWHF = WT_SQLWHF & ",VN1_130 = '" & cm.SanitizeSQL(VN1_130.Text) & "'"        '当年度（0）円
        WT_SQLWHF = WT_SQLWHF & ",VN1_131 =  " & Decimal.Parse(VN1_131.Text).ToString      '　　　　（1）
        WT_SQLWHF = WT_SQLWHF & ",VN1_132 =  " & Decimal.Parse(VN1_132.Text).ToString      '　　　　（2）
        WT_SQLWHF = WT_SQLWHF & ",VN1_133 =  " & Decimal.Parse(VN1_133.Text).ToString      '　　　　（3）
        WT_SQLWHF = WT_SQLWHF & ",VN1_134 =  " & Decimal.Parse(VN1_134.Text).ToString      '　　　　（4）
        WT_SQLWHF = WT_SQLWHF & ",VN1_135 =  " & Decimal.Parse(VN1_135.Text).ToString      '　　　　（5）
        WT_SQLWHF = WT_SQLWHF & ",VN1_136 =  " & Decimal.Parse(VN1_136.Text).ToString      '　　　　（6）
        WT_SQLWHF = WT_SQLWHF & ",VN1_137 =  " & Decimal.Parse(VN1_137.Text).ToString      '　　　　（7）
        WT_SQLWHF = WT_SQLWHF & ",VN1_138 =  " & Decimal.Parse(VN1_138.Text).ToString      '　　　　（8）
        WT_SQLWHF = WT_SQLWHF & ",VN1_140 = '" & cm.SanitizeSQL(VN1_140.Text) & "'"        '被保険者数
        WT_SQLWHF = WT_SQLWHF & ",VN1_141 =  " & Decimal.Parse(VN1_141.Text).ToString      '　　　（1）
        WT_SQLWHF = WT_SQLWHF & ",VN1_142 =  " & Decimal.Parse(VN1_142.Text).ToString      '　　　（2）
        WT_SQLWHF = WT_SQLWHF & ",VN1_143 =  " & Decimal.Parse(VN1_143.Text).ToString      '　　　（3）
        WT_SQLWHF = WT_SQLWHF & ",VN1_144 =  " & Decimal.Parse(VN1_144.Text).ToString      '　　　（4）
        WT_SQLWHF = WT_SQLWHF & ",VN1_145 =  " & Decimal.Parse(VN1_145.Text).ToString      '　　　（5）
        WT_SQLWHF = WT_SQLWHF & ",VN1_146 =  " & Decimal.Parse(VN1_146.Text).ToString      '　　　（6）
        WT_SQLWHF = WT_SQLWHF & ",VN1_147 =  " & Decimal.Parse(VN1_147.Text).ToString      '　　　（7）
        WT_SQLWHF = WT_SQLWHF & ",VN1_148 =  " & Decimal.Parse(VN1_148.Text).ToString      '　　　（8）
        WT_SQLWHF = WT_SQLWHF & ",VN1_150 = '" & cm.SanitizeSQL(VN1_150.Text) & "'"        '被扶養者数
        WT_SQLWHF = WT_SQLWHF & ",VN1_151 =  " & Decimal.Parse(VN1_151.Text).ToString      '　　　（1）
        WT_SQLWHF = WT_SQLWHF & ",VN1_152 =  " & Decimal.Parse(VN1_152.Text).ToString      '　　　（2）
        WT_SQLWHF = WT_SQLWHF & ",VN1_153 =  " & Decimal.Parse(VN1_153.Text).ToString      '　　　（3）
        WT_SQLWHF = WT_SQLWHF & ",VN1_154 =  " & Decimal.Parse(VN1_154.Text).ToString      '　　　（4）
        WT_SQLWHF = WT_SQLWHF & ",VN1_155 =  " & Decimal.Parse(VN1_155.Text).ToString      '　　　（5）
        WT_SQLWHF = WT_SQLWHF & ",VN1_156 =  " & Decimal.Parse(VN1_156.Text).ToString      '　　　（6）
        WT_SQLWHF = WT_SQLWHF & ",VN1_157 =  " & Decimal.Parse(VN1_157.Text).ToString      '　　　（7）
        WT_SQLWHF = WT_SQLWHF & ",VN1_158 =  " & Decimal.Parse(VN1_158.Text).ToString      '　　　（8）
        WT_SQLWHF = WT_SQLWHF & ",VN1_160 = '" & cm.SanitizeSQL(VN1_160.Text) & "'"        '被保険者総数
        WT_SQLWHF = WT_SQLWHF & ",VN1_161 =  " & Decimal.Parse(VN1_161.Text).ToString      '　　　　（1）
        WT_SQLWHF = WT_SQLWHF & ",VN1_162 =  " & Decimal.Parse(VN1_162.Text).ToString      '　　　　（2）
        WT_SQLWHF = WT_SQLWHF & ",VN1_163 =  " & Decimal.Parse(VN1_163.Text).ToString      '　　　　（3）
        WT_SQLWHF = WT_SQLWHF & ",VN1_164 =  " & Decimal.Parse(VN1_164.Text).ToString      '　　　　（4）
        WT_SQLWHF = WT_SQLWHF & ",VN1_165 =  " & Decimal.Parse(VN1_165.Text).ToString      '　　　　（5）
        WT_SQLWHF = WT_SQLWHF & ",VN1_166 =  " & Decimal.Parse(VN1_166.Text).ToString      '　　　　（6）
        WT_SQLWHF = WT_SQLWHF & ",VN1_167 =  " & Decimal.Parse(VN1_167.Text).ToString      '　　　　（7）
        WT_SQLWHF = WT_SQLWHF & ",VN1_168 =  " & Decimal.Parse(VN1_168.Text).ToString      '　　　　（8）
        WT_SQLWHF = WT_SQLWHF & ",VN1_170 = '" & cm.SanitizeSQL(VN1_170.Text) & "'"        '被扶養者総数
        WT_SQLWHF = WT_SQLWHF & ",VN1_171 =  " & Decimal.Parse(VN1_171.Text).ToString      '　　　　（1）
        WT_SQLWHF = WT_SQLWHF & ",VN1_172 =  " & Decimal.Parse(VN1_172.Text).ToString      '　　　　（2）
        WT_SQLWHF = WT_SQLWHF & ",VN1_173 =  " & Decimal.Parse(VN1_173.Text).ToString      '　　　　（3）
        WT_SQLWHF = WT_SQLWHF & ",VN1_174 =  " & Decimal.Parse(VN1_174.Text).ToString      '　　　　（4）
        WT_SQLWHF = WT_SQLWHF & ",VN1_175 =  " & Decimal.Parse(VN1_175.Text).ToString      '　　　　（5）
        WT_SQLWHF = WT_SQLWHF & ",VN1_176 =  " & Decimal.Parse(VN1_176.Text).ToString      '　　　　（6）
        WT_SQLWHF = WT_SQLWHF & ",VN1_177 =  " & Decimal.Parse(VN1_177.Text).ToString      '　　　　（7）
        WT_SQLWHF = WT_SQLWHF & ",VN1_178 =  " & Decimal.Parse(VN1_178.Text).ToString      '　　　　（8）
        WT_SQLWHF = WT_SQLWHF & ",VN1_180 = '" & cm.SanitizeSQL(VN1_180.Text) & "'"        '被保険者累計
        WT_SQLWHF = WT_SQLWHF & ",VN1_181 =  " & Decimal.Parse(VN1_181.Text).ToString      '　　　　（1）
        WT_SQLWHF = WT_SQLWHF & ",VN1_182 =  " & Decimal.Parse(VN1_182.Text).ToString      '　　　　（2）
        WT_SQLWHF = WT_SQLWHF & ",VN1_183 =  " & Decimal.Parse(VN1_183.Text).ToString      '　　　　（3）
        WT_SQLWHF = WT_SQLWHF & ",VN1_184 =  " & Decimal.Parse(VN1_184.Text).ToString      '　　　　（4）
        WT_SQLWHF = WT_SQLWHF & ",VN1_185 =  " & Decimal.Parse(VN1_185.Text).ToString      '　　　　（5）
        WT_SQLWHF = WT_SQLWHF & ",VN1_186 =  " & Decimal.Parse(VN1_186.Text).ToString      '　　　　（6）
        WT_SQLWHF = WT_SQLWHF & ",VN1_187 =  " & Decimal.Parse(VN1_187.Text).ToString      '　　　　（7）
        WT_SQLWHF = WT_SQLWHF & ",VN1_188 =  " & Decimal.Parse(VN1_188.Text).ToString      '　　　　（8）
        WT_SQLWHF = WT_SQLWHF & ",VN1_190 = '" & cm.SanitizeSQL(VN1_190.Text) & "'"        '被扶養者累計
        WT_SQLWHF = WT_SQLWHF & ",VN1_191 =  " & Decimal.Parse(VN1_191.Text).ToString      '　　　　（1）
        WT_SQLWHF = WT_SQLWHF & ",VN1_192 =  " & Decimal.Parse(VN1_192.Text).ToString      '　　　　（2）
        WT_SQLWHF = WT_SQLWHF & ",VN1_193 =  " & Decimal.Parse(VN1_193.Text).ToString      '　　　　（3）
        WT_SQLWHF = WT_SQLWHF & ",VN1_194 =  " & Decimal.Parse(VN1_194.Text).ToString      '　　　　（4）
        WT_SQLWHF = WT_SQLWHF & ",VN1_195 =  " & Decimal.Parse(VN1_195.Text).ToString      '　　　　（5）
        WT_SQLWHF = WT_SQLWHF & ",VN1_196 =  " & Decimal.Parse(VN1_196.Text).ToString      '　　　　（6）
        WT_SQLWHF = WT_SQLWHF & ",VN1_197 =  " & Decimal.Parse(VN1_197.Text).ToString      '　　　　（7）
        WT_SQLWHF = WT_SQLWHF & ",VN1_198 =  " & Decimal.Parse(VN1_198.Text).ToString      '　　　　（8）
        WT_SQLWHF = WT_SQLWHF & ",VN1_200 = '" & cm.SanitizeSQL(VN1_200.Text) & "'"        '1人1日当たり食事療養（1食単位）費用額
        WT_SQLWHF = WT_SQLWHF & ",VN1_201 =  " & Decimal.Parse(VN1_201.Text).ToString      '　　　　　　（1）
        WT_SQLWHF = WT_SQLWHF & ",VN1_202 =  " & Decimal.Parse(VN1_202.Text).ToString      '　　　　　　（2）
        WT_SQLWHF = WT_SQLWHF & ",VN1_203 =  " & Decimal.Parse(VN1_203.Text).ToString      '　　　　　　（3）
        WT_SQLWHF = WT_SQLWHF & ",VN1_204 =  " & Decimal.Parse(VN1_204.Text).ToString      '　　　　　　（4）
        WT_SQLWHF = WT_SQLWHF & ",VN1_205 =  " & Decimal.Parse(VN1_205.Text).ToString      '　　　　　　（5）
        WT_SQLWHF = WT_SQLWHF & ",VN1_206 =  " & Decimal.Parse(VN1_206.Text).ToString      '　　　　　　（6）
        WT_SQLWHF = WT_SQLWHF & ",VN1_207 =  " & Decimal.Parse(VN1_207.Text).ToString      '　　　　　　（7）
        WT_SQLWHF = WT_SQLWHF & ",VN1_208 =  " & Decimal.Parse(VN1_208.Text).ToString      '　　　　　　（8）
        WT_SQLWHF = WT_SQLWHF & ",VN1_210 = '" & cm.SanitizeSQL(VN1_210.Text) & "'"        '1人1日当たり食事療養（1食単位）回数
        WT_SQLWHF = WT_SQLWHF & ",VN1_211 =  " & Decimal.Parse(VN1_211.Text).ToString      '　　　　　　（1）
        WT_SQLWHF = WT_SQLWHF & ",VN1_212 =  " & Decimal.Parse(VN1_212.Text).ToString      '　　　　　　（2）
        WT_SQLWHF = WT_SQLWHF & ",VN1_213 =  " & Decimal.Parse(VN1_213.Text).ToString      '　　　　　　（3）
        WT_SQLWHF = WT_SQLWHF & ",VN1_214 =  " & Decimal.Parse(VN1_214.Text).ToString      '　　　　　　（4）
        WT_SQLWHF = WT_SQLWHF & ",VN1_215 =  " & Decimal.Parse(VN1_215.Text).ToString      '　　　　　　（5）
        WT_SQLWHF = WT_SQLWHF & ",VN1_216 =  " & Decimal.Parse(VN1_216.Text).ToString      '　　　　　　（6）
        WT_SQLWHF = WT_SQLWHF & ",VN1_217 =  " & Decimal.Parse(VN1_217.Text).ToString      '　　　　　　（7）
        WT_SQLWHF = WT_SQLWHF & ",VN1_218 =  " & Decimal.Parse(VN1_218.Text).ToString      '　　　　　　（8）
        ' Columns 221 to 228 follow the same numeric pattern. Adding a column means appending
        ' another ",col = value" line before the UPDCHK line so that the comma-leading format
        ' stays valid.
        WT_SQLWHF = WT_SQLWHF & ",VN1_221 =  " & Decimal.Parse(VN1_221.Text).ToString      '負担区分１の入院延日数（1～3月）
        WT_SQLWHF = WT_SQLWHF & ",VN1_222 =  " & Decimal.Parse(VN1_222.Text).ToString      '　　　　　　２　　　　　　　（1～3月）
        WT_SQLWHF = WT_SQLWHF & ",VN1_223 =  " & Decimal.Parse(VN1_223.Text).ToString      '　　　　　　３　　　　　　　（1～3月）
        WT_SQLWHF = WT_SQLWHF & ",VN1_224 =  " & Decimal.Parse(VN1_224.Text).ToString      '　　　　　　４　　　　　　　（1～3月）
        WT_SQLWHF = WT_SQLWHF & ",VN1_225 =  " & Decimal.Parse(VN1_225.Text).ToString      '　　　　　　５　　　　　　　（1～3月）
        WT_SQLWHF = WT_SQLWHF & ",VN1_226 =  " & Decimal.Parse(VN1_226.Text).ToString      '　　　　　　６　　　　　　　（1～3月）
        WT_SQLWHF = WT_SQLWHF & ",VN1_227 =  " & Decimal.Parse(VN1_227.Text).ToString      '　　　　　　７　　　　　　　（1～3月）
        WT_SQLWHF = WT_SQLWHF & ",VN1_228 =  " & Decimal.Parse(VN1_228.Text).ToString      '　　　　　　８　　　　　　　（1～3月）
        ' UPDCHK is set to the new stamp in gupdchk(0). The WHERE clause below matches only rows
        ' whose current UPDCHK still equals gupdchk(1). If another session has changed the row
        ' since this screen read it, the statement updates zero rows instead of overwriting that
        ' session's data.
        WT_SQLWHF = WT_SQLWHF & ",UPDCHK = '" & gupdchk(0) & "'"                                '改定確認フラグに更新年月日を設定
        ' TCD and HCD are concatenated unquoted as numbers, while TUKI is quoted as a string. 区分
        ' and DIV are also unquoted, so they must stay numeric values.
        WT_SQLWHF = WT_SQLWHF & "  where TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString
        WT_SQLWHF = WT_SQLWHF & "   and   HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString
        WT_SQLWHF = WT_SQLWHF & "   and   TUKI =  '" & gﾈﾝｹﾞﾂ & "'"
        WT_SQLWHF = WT_SQLWHF & "  and   区分 =  " & gikbn1
        WT_SQLWHF = WT_SQLWHF & "  and   DIV =  " & gdiv
        ' The statement ends with a semicolon, so it can be joined to other statements in a single
        ' batch string.
        WT_SQLWHF = WT_SQLWHF & " AND UPDCHK = '" & gupdchk(1) & "';"
        Return WT_SQLWHF
    End Function

    ''' <summary>
    ''' Builds the UPDATE statement for V01_05. It reads the VN2_5xx text boxes but writes them into
    ''' the VN1_5xx columns. Unlike the V01_01 statement, its WHERE clause has no DIV condition and
    ''' checks UPDCHK against gupdchk(2), so each table is compared with its own slot of the stamp
    ''' array. The same Decimal.Parse rule applies: a non-numeric box throws.
    ''' </summary>
    Private Function Sql_Update_Set_02() As String

        Dim WT_SQLWHF = "UPDATE V01_05 SET "
        WT_SQLWHF = WT_SQLWHF & " VN1_501 =  " & Decimal.Parse(VN2_501.Text).ToString
        WT_SQLWHF = WT_SQLWHF & ",VN1_502 =  " & Decimal.Parse(VN2_502.Text).ToString
        WT_SQLWHF = WT_SQLWHF & ",VN1_503 =  " & Decimal.Parse(VN2_503.Text).ToString
        WT_SQLWHF = WT_SQLWHF & ",VN1_504 =  " & Decimal.Parse(VN2_504.Text).ToString
        WT_SQLWHF = WT_SQLWHF & ",VN1_505 =  " & Decimal.Parse(VN2_505.Text).ToString
        WT_SQLWHF = WT_SQLWHF & ",VN1_506 =  " & Decimal.Parse(VN2_506.Text).ToString
        WT_SQLWHF = WT_SQLWHF & ",VN1_507 =  " & Decimal.Parse(VN2_507.Text).ToString
        WT_SQLWHF = WT_SQLWHF & ",VN1_508 =  " & Decimal.Parse(VN2_508.Text).ToString
        WT_SQLWHF = WT_SQLWHF & ",UPDCHK = '" & gupdchk(0) & "'"                                '改定確認フラグに更新年月日を設定
        WT_SQLWHF = WT_SQLWHF & "  where TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString
        WT_SQLWHF = WT_SQLWHF & "   and   HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString
        WT_SQLWHF = WT_SQLWHF & "   and   TUKI =  '" & gﾈﾝｹﾞﾂ & "'"
        WT_SQLWHF = WT_SQLWHF & "  and   区分 =  " & gikbn1
        WT_SQLWHF = WT_SQLWHF & " AND UPDCHK = '" & gupdchk(2) & "';"

        Return WT_SQLWHF
    End Function


    '更新処理
    Protected Sub 登録ボタン_Click(sender As Object, e As EventArgs) Handles 登録ボタン.Click

        ''トランザクション開始
        Dim objDb As New OdbcDbIf
        ' New String(8) creates indices 0 to 8, which is nine elements. This matches the count of
        ' 9 used by both Array.Copy calls, so gupdchk must hold at least nine elements or the copy
        ' throws.
        Dim SaveUpdChkFlg() As String = New String(8) {} '改定確認フラグの退避・復旧用

        ' Holds the running method's name. It is used both as the process name in the error log
        ' and as the title of the alert.
        Dim str As String = System.Reflection.MethodBase.GetCurrentMethod().Name '処理名(メソッド名)取得
        '画面の入力チェック
        If Gamen_Check() = False Then Exit Sub

        '前回の改定確認フラグをコピー
        Array.Copy(gupdchk, SaveUpdChkFlg, 9)
        ' Connect, begin transaction, Data_Update, ClsKousin.V1更新02, Data_Set, then commit. Any
        ' exception anywhere in this chain jumps to Catch, where the whole transaction is rolled
        ' back, so none of the steps is committed on its own.
        Try
            '同一テーブルに複数同時接続すると、共有違反になって接続できないため、最初に接続する
            objDb.Connect("kokuho")

            ' The transaction must start after Connect and before the first write, so that every
            ' statement issued through objDb below is covered by the single commit or rollback.
            objDb.BeginTransaction()                                            '更新処理前にトランザクションスタート

            'データの更新処理===============================begin
            Call Data_Update(objDb)

            'データの登録更新処理
            Dim objCommU As New ClsKousin(objDb)
            ' ClsKousin keeps its own copies of the key fields. They must be assigned before
            ' V1更新02 is called, or it would work with its own unset values.
            objCommU.gﾈﾝﾄﾞ = gﾈﾝﾄﾞ
            objCommU.gﾈﾝｹﾞﾂ = gﾈﾝｹﾞﾂ
            objCommU.gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
            objCommU.gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
            objCommU.gdiv = gdiv
            objCommU.gikbn1 = gikbn1
            ' gikbn1 is passed again as an argument, in addition to being set on the object above.
            objCommU.V1更新02(gikbn1)            '区分によって更新するテーブルが異なる

            ' Data_Set runs on the same objDb after the ClsKousin update, so its work falls inside
            ' the same transaction.
            Call Data_Set(objDb)
            objDb.CommitTransaction()                                          '最後まで処理が成功したら、コミット
            戻るボタン.OnClientClick = ""
            ' Registers an alert that appears when the page is next rendered; it does not block
            ' the server code.
            JMsgBox("データ登録", "入力したデータを登録しました。")
            戻るボタン.Focus()
        Catch ex As Exception
            '前回の改定確認フラグを戻す
            Array.Copy(SaveUpdChkFlg, gupdchk, 9)
            ' Copying the saved array back undoes any change made to gupdchk during the failed
            ' attempt. Slot 0 is then blanked, and the array is stored again in Session("UpdChk").
            gupdchk(0) = String.Empty
            Session("UpdChk") = gupdchk

            'トランザクションをロールバック
            objDb.RollbackTransaction()
            'エラーログ出力
            Dim ipaddress As String = HttpContext.Current.Request.UserHostAddress
            ' Browser name and version are joined with no separator; for example, "Chrome" and
            ' "9.0" become "Chrome9.0".
            Dim brows As String = Request.Browser.Browser & Request.Browser.Version
            ' The log fields are, in order: client address, browser, user id, screen name, method
            ' name, exception source and exception message, filled into cm.ErrorLogMessageFormat.
            cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, ipaddress, brows, guserid, "V01画面02", str, ex.Source, ex.Message))

            ' JMsgBox strips line breaks and quote characters from ex.Message so that the text
            ' fits inside the JavaScript string literal.
            JMsgBox(str, ex.Message)  'Exceptionオブジェクトのメッセージをメッセージボックス表示する
        Finally
            ' Runs after either the commit or the rollback, so the connection is released on both
            ' paths.
            objDb.Disconnect()
        End Try

    End Sub

    ''' <summary>
    ''' Builds a log text from gdiv and gikbn1. It then either refreshes through TanClass and logs,
    ''' or deletes this screen's rows and logs a cancellation. In every case it finishes by
    ''' redirecting to the menu.
    ''' </summary>
    Protected Sub 戻るボタン_Click(sender As Object, e As EventArgs) Handles 戻るボタン.Click
        Dim msg As String = "入力処理"
        ' div is a code derived from gikbn1, used only in the 東単有無表 lookup below; it is separate
        ' from gdiv.
        Dim div As Integer = 0
        Dim updwaku As String = ""

        '表種類名の設定
        '                  updwaku = 対象のフラグ 
        Select Case gdiv
            Case 1
                msg = msg + "　Ｖ表10"
                updwaku = "FLG01"
            Case 2
                msg = msg + "　Ｖ表21"
                updwaku = "FLG02"
            Case 3
                msg = msg + "　Ｖ表88負あり"
                updwaku = "FLG03"
            Case 4
                msg = msg + "　Ｖ表88負なし"
                updwaku = "FLG04"
        End Select

        '区分の設定
        Select Case gikbn1
            Case 0
                msg = msg + "（全体）"
                div = 10
            Case 2
                msg = msg + "（70一般）"
                div = 12
            Case 3
                msg = msg + "（70現役）"
                div = 13
            Case 4
                msg = msg + "（未就学）"
                div = 14
            Case 5
                msg = msg + "（前高齢）"
                div = 15
        End Select

        ' An empty value means 登録ボタン_Click committed successfully, so the saved data is kept.
        ' Otherwise the rows for this key are treated as abandoned.
        If 戻るボタン.OnClientClick = "" Then
            Dim objTK As New TanClass
            ' The final argument, 0, is passed as is to TKS画.
            Call objTK.TKS画(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ, 0)

            'ログ出力
            Call cm.Log_Put(guserid, CStr(gﾈﾝﾄﾞ), CStr(gﾈﾝｹﾞﾂ), HNM.Text, "地単月報基礎", msg, "")

        Else
            Dim objDb As New OdbcDbIf
            ' Two DELETE statements, one for V01_01 and one for V01_05, are joined into one batch
            ' string. Both filter on month, TCD, HCD, DIV and 区分. Unlike the V01_05 UPDATE, this
            ' delete does include DIV.
            Dim WT_SQLWHF As String = "Delete From V01_01 Where TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & gdiv & " And 区分 = " & gikbn1 & ";"
            WT_SQLWHF = WT_SQLWHF + "Delete From V01_05 Where TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & gdiv & " And 区分 = " & gikbn1 & ";"

            ' The delete runs only when cm.Refer2 returns 0 for the updwaku column of 東単有無表. That
            ' lookup uses the same month and codes, but with DIV set to the mapped div code rather
            ' than gdiv.
            If cm.Refer2("東単有無表", updwaku, "TUKI ='" & gﾈﾝｹﾞﾂ & "' And TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " And HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " And DIV = " & div, "") = 0 Then
                ' There is no Catch here. An error from Connect or ExecuteSql5 leaves the handler
                ' after the connection is closed and disposed, so the cancellation log and the
                ' redirect below do not run.
                Try
                    objDb.Connect("kokuho")
                    ' The whole two-statement batch is sent in one call, with -1 as the second
                    ' argument.
                    objDb.ExecuteSql5(WT_SQLWHF, -1)
                Finally
                    objDb.Disconnect()
                    objDb.Dispose()
                End Try
            End If

            'ログ出力
            Call cm.Log_Put(guserid, CStr(gﾈﾝﾄﾞ), CStr(gﾈﾝｹﾞﾂ), HNM.Text, "地単月報基礎", msg & "（キャンセル）", "")
        End If

        ' Returns to the page stored in gmenu, or to TKMENU.aspx when gmenu is empty.
        If gmenu = "" Then
            Response.Redirect("TKMENU.aspx")
        Else
            Response.Redirect(gmenu)
        End If

    End Sub

    '印刷画面
    Private Sub Window_Open(ByVal pName As String, Optional ByVal pTitle As String = "印刷画面")
        ' r.Next(99999) gives a value from 0 to 99998, formatted to five digits; for example, 42
        ' becomes "Key00042". Different keys let several windows be opened in one request. Two
        ' calls that draw the same number would register only once.
        Dim r As New Random
        Dim v As Integer = r.Next(99999)
        ' pName and pTitle are placed inside single-quoted JavaScript strings exactly as given.
        ClientScript.RegisterStartupScript(Me.Page.GetType, "Key" + v.ToString("00000"),
            "<script type='text/javascript'>window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>")

    End Sub

    'JavaScrit Msg
    Private Sub JMsgBox(ByVal pMsg1 As String, ByVal pMsg2 As String)
        'エラーメッセージの終端文字は\\nではなく\nでよい
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace("""", "")
        ' The key "Mess1" is fixed, and a startup script block with the same type and key is
        ' registered only once per request. So only the first JMsgBox call in a request shows an
        ' alert. Only pMsg2 is stripped: for example, "a'b" followed by CR LF and "c" becomes
        ' "abc". pMsg1 is inserted unchanged.
        ClientScript.RegisterClientScriptBlock(Me.Page.GetType, "Mess1", "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>")
    End Sub

End Class
End Namespace
