' Validates the 入所老人 table by comparing each row with its neighbours and records the results in
' the shared two-dimensional array ERRCHK, whose field layout is described in the private FDWFLD
' table. WORK_SET defines two work layouts, ERRCHK and 保険者マスタ, and with the default flag also
' loads 保険者マスタ. 入老CHK2 reads one target month's rows, joins each to the previous month and to the
' row with the same TUKI and a NENDO one year earlier, runs ten comparisons, and appends one
' ERRCHK column per row. OUTCNT counts the filled columns across calls, and dbj must already hold
' an object exposing ExecuteSql2 before 入老CHK2 runs.
Imports System.Data.Odbc
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Web.HttpContext
Namespace KLTAN13
Partial Public Class ClsCheckTan

#Region "クラス変数"
    ''' <summary>
    ''' データベースオブジェクト( ClsCheckTan 向け )
    ''' </summary>
    ''' <remarks></remarks>
    Public dbj As Object

    ''' <summary>
    ''' 出力レコード数 ( ClsCheckTan 向け )
    ''' </summary>
    ''' <remarks></remarks>
    Public OUTCNT As Integer

    ''' <summary>
    ''' 道府県番号( ClsCheckTan 向け )
    ''' </summary>
    ''' <remarks></remarks>
    Public gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer

    ''' <summary>
    ''' 保険者番号( ClsCheckTan 向け )
    ''' </summary>
    ''' <remarks></remarks>
    Public gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer

    ''' <summary>
    ''' 年度DateTime型( ClsCheckTan 向け )
    ''' </summary>
    ''' <remarks></remarks>
    Public gﾈﾝﾄﾞ As System.DateTime

    ''' <summary>
    ''' 対象年月DateTime型( ClsCheckTan 向け )
    ''' </summary>
    ''' <remarks></remarks>
    Public gﾈﾝｹﾞﾂ As System.DateTime

    ''' <summary>
    ''' チェックテーブル(クラス間受渡し用)
    ''' </summary>
    ''' <remarks></remarks>
    Public ERRCHK(,) As String

    ''' <summary>
    ''' 保険者マスタ(クラス間受渡し用)
    ''' </summary>
    ''' <remarks></remarks>
    Public 保険者マスタ(,) As String
#End Region

    ''' <summary>
    ''' ワークテーブルのレイアウト（WORK_SET が 0：ERRCHK、1：保険者マスタ を設定）
    ''' </summary>
    Private FDWFLD(1, 5) As Object

    ''' <summary>
    ''' ワークテーブル設定 ( ClsCheckTan 向け )
    ''' </summary>
    ''' <param name="FLG">FDWFLDの初期設定フラグ（"0"：一覧　それ以外：詳細）</param>
    ''' <returns>True:成功、False:失敗</returns>
    ''' <remarks></remarks>
    Public Function WORK_SET(Optional ByVal FLG As String = "0") As Boolean
        ' ワークレイアウト（フィールド数チェック、行数再ｾｯﾄ時範囲ｵｰﾊﾞｰ対応）
        ' FDWFLD(0, 0) ← ワークテーブル名を被らない様に適当に決める　例）ERRCHK、CANMST、TMP1 等
        ' FDWFLD(0, 1) ← ワークテーブルのフィールド名
        ' FDWFLD(0, 2) ← ワークテーブルのフィールドタイプ　D:Date型　N:数字型　X:文字列型　I:Integer型　L:Long型　S:Short型
        ' FDWFLD(0, 3) ← ワークテーブルのバイト数　D,I:1　S:2　L:4　N,XはByte数指定
        ' FDWFLD(0, 4) ← ワークテーブルのフィールド長　小数点().小数点以下の桁数　N型の場合は1バイトあたり2以内の指定
        ' FDWFLD(0, 5) ← ワークテーブルのフィールドの先頭位置（自動設定するので設定なし）

        '①上記の設定にて二次元配列FDWFLD(フィールドタイプ, フィールド属性指標)を定義すること。

        '②宣言： Private　FDWFLD()　As Object　　←これを下記の通りエリア確保（例10行4列）FDWFLD(9, 3)　のように既定値に近い大きさを設定してください。
        '         →その後、下記のような既定値的なレイアウトを作成すればよい。作成したら最後に WORK_SET("")　をかけて動作確認を行うこと。
        '           例）" FDWFLD(0, 0) = "EQU_MST" 〕　←宣言が必要　ｸﾞﾛｰﾊﾞﾙも検討することプログラム全体で使用可能
        '           例）" FDWFLD(0, 1) = "TCD, KEY, VAL1, VAL2, VAL3" 〕　←文字長が999byte以下　FDWFLD(9, 3)　全体でVal()=999byteを超えるとエラーになります。
        '           例）" FDWFLD(0, 2) = "X, X, N, N, X" 〕　←これはフィールド名に関するフィールドタイプ
        '           例）" FDWFLD(0, 3) = "4, 1, 13.2, 13.2, 40" 〕　←主として4BYTE以上 運用時に解説
        '           例）" FDWFLD(0, 4) = "3, 4, 999999999.99, 999999999.99, 20byte" 〕　←X,Nは半角英数/漢字文字数（漢字可))

        '            フィールドタイプ１：X(文字型)
        '                           ２：９(数字型)
        '                           ５：D(日付型)　：　年月日的なｲﾒｰｼﾞ半角８  ８で表現できる yyyymmdd型2019/3/4（true）
        '                                         　yyyy年m月d日型2019/3/4（false）

        ' --ﾃﾞｰﾀｲﾒｰｼﾞ   ｷｰ項目                       チェック項目                  選択項目          出力
        ' --年度  ,対象年月  W1,   W5,   W51,  W4,   W27,   W26,   W34,   W33,   W52,   W8,    W56,   W55,　W62,   W61,　W57,　W63,    W28,   W35
        ' --年度  ,対象年月  W1,   W5,   W51,  W4,   W27,   W26,   W36,   W33,   W52,   W8,    W56,   W55,　W62,   W61,　W57,　W63,    W28,   W35
        ' --年度  ,対象年月  入所定員,  計2,      老健-通所,  前老健-通所,  軽度,   中度,    重度,    総数,    軽度,   中度,    重度,    総数

        Dim ret As Boolean = True

        ' Row 0 of FDWFLD describes ERRCHK: six key fields, then four blocks of 64 fields holding
        ' error codes, left-hand values, right-hand values and result marks. In the ERRCHK array,
        ' check number n therefore uses indexes 5+n, 69+n, 133+n and 197+n; for example, check 3
        ' uses 8, 72, 136 and 200, as 入老CHK2 does.
        FDWFLD(0, 0) = "ERRCHK"
        'PRIMARY KEY は無い

        FDWFLD(0, 1) = "NENDO,TUKI,TCD,HCD,様式,KBN," &
                       "ERRCD01,ERRCD02,ERRCD03,ERRCD04,ERRCD05,ERRCD06,ERRCD07,ERRCD08,ERRCD09,ERRCD10,ERRCD11,ERRCD12,ERRCD13,ERRCD14,ERRCD15,ERRCD16," &
                       "ERRCD17,ERRCD18,ERRCD19,ERRCD20,ERRCD21,ERRCD22,ERRCD23,ERRCD24,ERRCD25,ERRCD26,ERRCD27,ERRCD28,ERRCD29,ERRCD30,ERRCD31,ERRCD32," &
                       "ERRCD33,ERRCD34,ERRCD35,ERRCD36,ERRCD37,ERRCD38,ERRCD39,ERRCD40,ERRCD41,ERRCD42,ERRCD43,ERRCD44,ERRCD45,ERRCD46,ERRCD47,ERRCD48," &
                       "ERRCD49,ERRCD50,ERRCD51,ERRCD52,ERRCD53,ERRCD54,ERRCD55,ERRCD56,ERRCD57,ERRCD58,ERRCD59,ERRCD60,ERRCD61,ERRCD62,ERRCD63,ERRCD64," &
                       "左辺01,左辺02,左辺03,左辺04,左辺05,左辺06,左辺07,左辺08,左辺09,左辺10,左辺11,左辺12,左辺13,左辺14,左辺15,左辺16," &
                       "左辺17,左辺18,左辺19,左辺20,左辺21,左辺22,左辺23,左辺24,左辺25,左辺26,左辺27,左辺28,左辺29,左辺30,左辺31,左辺32," &
                       "左辺33,左辺34,左辺35,左辺36,左辺37,左辺38,左辺39,左辺40,左辺41,左辺42,左辺43,左辺44,左辺45,左辺46,左辺47,左辺48," &
                       "左辺49,左辺50,左辺51,左辺52,左辺53,左辺54,左辺55,左辺56,左辺57,左辺58,左辺59,左辺60,左辺61,左辺62,左辺63,左辺64," &
                       "右辺01,右辺02,右辺03,右辺04,右辺05,右辺06,右辺07,右辺08,右辺09,右辺10,右辺11,右辺12,右辺13,右辺14,右辺15,右辺16," &
                       "右辺17,右辺18,右辺19,右辺20,右辺21,右辺22,右辺23,右辺24,右辺25,右辺26,右辺27,右辺28,右辺29,右辺30,右辺31,右辺32," &
                       "右辺33,右辺34,右辺35,右辺36,右辺37,右辺38,右辺39,右辺40,右辺41,右辺42,右辺43,右辺44,右辺45,右辺46,右辺47,右辺48," &
                       "右辺49,右辺50,右辺51,右辺52,右辺53,右辺54,右辺55,右辺56,右辺57,右辺58,右辺59,右辺60,右辺61,右辺62,右辺63,右辺64," &
                       "正誤01,正誤02,正誤03,正誤04,正誤05,正誤06,正誤07,正誤08,正誤09,正誤10,正誤11,正誤12,正誤13,正誤14,正誤15,正誤16," &
                       "正誤17,正誤18,正誤19,正誤20,正誤21,正誤22,正誤23,正誤24,正誤25,正誤26,正誤27,正誤28,正誤29,正誤30,正誤31,正誤32," &
                       "正誤33,正誤34,正誤35,正誤36,正誤37,正誤38,正誤39,正誤40,正誤41,正誤42,正誤43,正誤44,正誤45,正誤46,正誤47,正誤48," &
                       "正誤49,正誤50,正誤51,正誤52,正誤53,正誤54,正誤55,正誤56,正誤57,正誤58,正誤59,正誤60,正誤61,正誤62,正誤63,正誤64"

        ' The type list needs one entry per field name, 262 in all: six key types followed by 16
        ' lines of 16 X entries covering the four 64-field blocks.
        FDWFLD(0, 2) = "D,D,N,N,X,N," &
                       "X,X,X,X,X,X,X,X,X,X,X,X,X,X,X,X," &
                       "X,X,X,X,X,X,X,X,X,X,X,X,X,X,X,X," &
                       "X,X,X,X,X,X,X,X,X,X,X,X,X,X,X,X," &
                       "X,X,X,X,X,X,X,X,X,X,X,X,X,X,X,X," &
                       "X,X,X,X,X,X,X,X,X,X,X,X,X,X,X,X," &
                       "X,X,X,X,X,X,X,X,X,X,X,X,X,X,X,X," &
                       "X,X,X,X,X,X,X,X,X,X,X,X,X,X,X,X," &
                       "X,X,X,X,X,X,X,X,X,X,X,X,X,X,X,X," &
                       "X,X,X,X,X,X,X,X,X,X,X,X,X,X,X,X," &
                       "X,X,X,X,X,X,X,X,X,X,X,X,X,X,X,X," &
                       "X,X,X,X,X,X,X,X,X,X,X,X,X,X,X,X," &
                       "X,X,X,X,X,X,X,X,X,X,X,X,X,X,X,X," &
                       "X,X,X,X,X,X,X,X,X,X,X,X,X,X,X,X," &
                       "X,X,X,X,X,X,X,X,X,X,X,X,X,X,X,X," &
                       "X,X,X,X,X,X,X,X,X,X,X,X,X,X,X,X," &
                       "X,X,X,X,X,X,X,X,X,X,X,X,X,X,X,X"

        ' The byte list has the same 262 positions: 1 for each of the six key fields and 64 for
        ' every error-code, left, right and result field.
        FDWFLD(0, 3) = "1,1,1,1,1,1," &
                       "64,64,64,64,64,64,64,64,64,64,64,64,64,64,64,64," &
                       "64,64,64,64,64,64,64,64,64,64,64,64,64,64,64,64," &
                       "64,64,64,64,64,64,64,64,64,64,64,64,64,64,64,64," &
                       "64,64,64,64,64,64,64,64,64,64,64,64,64,64,64,64," &
                       "64,64,64,64,64,64,64,64,64,64,64,64,64,64,64,64," &
                       "64,64,64,64,64,64,64,64,64,64,64,64,64,64,64,64," &
                       "64,64,64,64,64,64,64,64,64,64,64,64,64,64,64,64," &
                       "64,64,64,64,64,64,64,64,64,64,64,64,64,64,64,64," &
                       "64,64,64,64,64,64,64,64,64,64,64,64,64,64,64,64," &
                       "64,64,64,64,64,64,64,64,64,64,64,64,64,64,64,64," &
                       "64,64,64,64,64,64,64,64,64,64,64,64,64,64,64,64," &
                       "64,64,64,64,64,64,64,64,64,64,64,64,64,64,64,64," &
                       "64,64,64,64,64,64,64,64,64,64,64,64,64,64,64,64," &
                       "64,64,64,64,64,64,64,64,64,64,64,64,64,64,64,64," &
                       "64,64,64,64,64,64,64,64,64,64,64,64,64,64,64,64," &
                       "64,64,64,64,64,64,64,64,64,64,64,64,64,64,64,64"

        ' The length list follows the same block order. Error codes get 7, enough for codes such
        ' as EW00001; left and right values get 16 for their comma-formatted numbers; result marks
        ' get 2 for ○ or ×.
        FDWFLD(0, 4) = "8,8,3,4,30,3," &
                       "7,7,7,7,7,7,7,7,7,7,7,7,7,7,7,7," &
                       "7,7,7,7,7,7,7,7,7,7,7,7,7,7,7,7," &
                       "7,7,7,7,7,7,7,7,7,7,7,7,7,7,7,7," &
                       "7,7,7,7,7,7,7,7,7,7,7,7,7,7,7,7," &
                       "16,16,16,16,16,16,16,16,16,16,16,16,16,16,16,16," &
                       "16,16,16,16,16,16,16,16,16,16,16,16,16,16,16,16," &
                       "16,16,16,16,16,16,16,16,16,16,16,16,16,16,16,16," &
                       "16,16,16,16,16,16,16,16,16,16,16,16,16,16,16,16," &
                       "16,16,16,16,16,16,16,16,16,16,16,16,16,16,16,16," &
                       "16,16,16,16,16,16,16,16,16,16,16,16,16,16,16,16," &
                       "16,16,16,16,16,16,16,16,16,16,16,16,16,16,16,16," &
                       "16,16,16,16,16,16,16,16,16,16,16,16,16,16,16,16," &
                       "2,2,2,2,2,2,2,2,2,2,2,2,2,2,2,2," &
                       "2,2,2,2,2,2,2,2,2,2,2,2,2,2,2,2," &
                       "2,2,2,2,2,2,2,2,2,2,2,2,2,2,2,2," &
                       "2,2,2,2,2,2,2,2,2,2,2,2,2,2,2,2"

        ' Row 1 describes the 保険者マスタ work table with 18 fields, so each of the following type,
        ' byte and length lists also has 18 entries in the same order.
        FDWFLD(1, 0) = "保険者マスタ"
        FDWFLD(1, 1) = "TCD,HCD,HCD8,PARENTCD,DIV,DIVX,TNM,HNM,ZIP,ADD1,ADD2,SEL,SEL2,ZKM,OLDKBN,OLDHCD,NEWHCD,KOUKBN"
        FDWFLD(1, 2) = "N,N,N,N,N,N,X,X,X,X,X,N,N,N,N,N,N,N"
        FDWFLD(1, 3) = "1,1,1,1,1,1,1,1,1,1,1,1,1,1,1,1,1,1"
        FDWFLD(1, 4) = "3,4,9,4,2,2,8,20,8,30,30,2,2,2,2,4,4,2"

        ' Only the default flag "0" loads the table; any other value just sets the two layouts.
        If FLG = "0" Then
            'テーブル読み込み ※ CALL元でテーブルを参照渡し（T_**)で受渡し
            保険者マスタ_READ()

        End If

        ' ret is never changed after its initialisation, so WORK_SET always returns True.
        Return ret

    End Function

#Region "入所老人チェック"
    ''' <summary>
    ''' 入所老人チェック2(入所老人Ｗ表差額)
    ''' </summary>
    Public Function 入老CHK2(ByVal gﾈﾝﾄﾞ As String,
                             ByVal gﾈﾝｹﾞﾂ As String,
                             ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer,
                             ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer) As Boolean
        入老CHK2 = False
        ' The reader is declared outside the Try block so that the Finally block can dispose it if
        ' an exception occurs after the query has run.
        Dim OdrR As OdbcDataReader = Nothing
        ' The query yields one row per 入所老人 record for the target month, prefork, prefecture and
        ' insurer. tb1 columns are the current values; tb2 columns come from the previous month,
        ' and tb3 columns come from the same month one NENDO earlier.
        Dim wSQL As String = ""

        wSQL = "SELECT "
        wSQL += " tb1.NENDO As tb1_NENDO"
        wSQL += ", tb1.TUKI As tb1_TUKI"
        wSQL += ", tb1.TCD  As tb1_TCD"
        wSQL += ", tb1.HCD  As tb1_HCD"
        wSQL += ", tb1.W1   As tb1_W1"
        wSQL += ", tb1.W5   As tb1_W5"
        wSQL += ", tb1.W51  As tb1_W51"
        wSQL += ", tb1.W4   As tb1_W4"
        wSQL += ", tb1.W27  As tb1_W27"
        wSQL += ", tb1.W26  As tb1_W26"
        wSQL += ", tb1.W34  As tb1_W34"
        wSQL += ", tb1.W33  As tb1_W33"
        wSQL += ", tb1.W52  As tb1_W52"
        wSQL += ", tb1.W8   As tb1_W8"
        wSQL += ", tb1.W56  As tb1_W56"
        wSQL += ", tb1.W55  As tb1_W55"
        wSQL += ", tb1.W62  As tb1_W62"
        wSQL += ", tb1.W61  As tb1_W61"
        wSQL += ", tb1.W57  As tb1_W57"
        wSQL += ", tb1.W63  As tb1_W63"
        wSQL += ", tb1.W28  As tb1_W28"
        wSQL += ", tb1.W35  As tb1_W35"
        wSQL += ", tb2.W1   As tb2_W1"
        wSQL += ", tb2.W4   As tb2_W4"
        wSQL += ", tb2.W5   As tb2_W5"
        wSQL += ", tb2.W52  As tb2_W52"
        wSQL += ", tb3.W57  As tb3_W57"
        wSQL += ", tb3.W63  As tb3_W63"
        wSQL += ", tb3.W28  As tb3_W28"
        wSQL += ", tb3.W35  As tb3_W35"
        wSQL += " FROM 入所老人 As tb1 "
        '二行目
        wSQL += " LEFT JOIN 入所老人 As tb2"
        ' The previous month is found by subtracting one month from TUKI. The CASE clause moves
        ' NENDO back a year when tb1's month is April, so that March is looked up in the prior
        ' year's NENDO.
        wSQL += "        ON(tb2.TUKI=(tb1.TUKI + interval '-1 month') AND tb2.TCD=tb1.TCD AND tb2.HCD=tb1.HCD AND"
        ' Example: if tb1 has TUKI 2023/04/01 and NENDO 2023, tb2 is matched on TUKI 2023/03/01
        ' and NENDO 2022. If tb1 has TUKI 2023/05/01, tb2 keeps NENDO 2023 and uses TUKI
        ' 2023/04/01.
        wSQL += "           tb2.NENDO=(CASE WHEN TO_CHAR(tb1.TUKI,'MM')='04' THEN tb1.NENDO + interval '-1 years' ELSE tb1.NENDO END))"
        '三行目
        wSQL += " LEFT JOIN 入所老人 As tb3"
        ' tb3 keeps the same TUKI but takes NENDO one year earlier. Because both joins are LEFT
        ' JOINs, a missing comparison row leaves its tb2 or tb3 columns NULL instead of dropping
        ' tb1.
        wSQL += "        ON(tb3.TUKI=tb1.TUKI AND tb3.TCD=tb1.TCD AND tb3.HCD=tb1.HCD AND"
        wSQL += "           tb3.NENDO=(tb1.NENDO + interval '-1 years'))"
        ' The target month is embedded as a quoted literal, with any single quote doubled so that
        ' it stays inside the string literal.
        wSQL += " WHERE tb1.TUKI=" & "'" & Replace(gﾈﾝｹﾞﾂ, "'", "''") & "'"
        ' The prefecture and insurer codes are Integer parameters, so they are concatenated
        ' unquoted as numeric literals.
        wSQL += " AND tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        wSQL += " AND tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ


        Try
            ' dbj is typed Object, so this call is late-bound and resolved at run time against
            ' whatever object the caller stored in dbj.
            OdrR = dbj.ExecuteSql2(wSQL)
            If OdrR.HasRows Then
                ' Each result row produces exactly one new ERRCHK column, whether its checks pass
                ' or fail.
                Do While OdrR.Read

                    ' wCHK holds the eight comparison values from tb2 and tb3. Every slot starts
                    ' as "0", so a row with no previous-month or prior-year match is compared
                    ' against zero.
                    Dim wCHK(8) As String
                    Dim wW5 As System.DateTime
                    Dim wTUKI As System.DateTime
                    Dim chkKbn As New Decimal
                    Dim mw1 As New Decimal
                    Dim mw4 As New Decimal
                    Dim mw5 As New Decimal
                    Dim mw52 As New Decimal
                    Dim mw8 As New Decimal

                    For mi As Integer = 0 To 8
                        wCHK(mi) = 0
                    Next

                    If OdrR.HasRows Then

                        ' Only non-NULL joined values overwrite the zero defaults. tb2 values fill
                        ' slots 0 to 3, and tb3 values fill slots 4 to 7.
                        If Not IsDBNull(OdrR("tb2_W1")) Then
                            wCHK(0) = OdrR("tb2_W1")
                        End If
                        If Not IsDBNull(OdrR("tb2_W4")) Then
                            wCHK(1) = OdrR("tb2_W4")
                        End If
                        If Not IsDBNull(OdrR("tb2_W5")) Then
                            wCHK(2) = OdrR("tb2_W5")
                        End If
                        If Not IsDBNull(OdrR("tb2_W52")) Then
                            wCHK(3) = OdrR("tb2_W52")
                        End If
                        If Not IsDBNull(OdrR("tb3_W57")) Then
                            wCHK(4) = OdrR("tb3_W57")
                        End If
                        If Not IsDBNull(OdrR("tb3_W63")) Then
                            wCHK(5) = OdrR("tb3_W63")
                        End If
                        If Not IsDBNull(OdrR("tb3_W28")) Then
                            wCHK(6) = OdrR("tb3_W28")
                        End If
                        If Not IsDBNull(OdrR("tb3_W35")) Then
                            wCHK(7) = OdrR("tb3_W35")
                        End If

                    End If

                    ' NENDO is parsed, formatted as yyyy/MM/dd and parsed again, so wW5 keeps only
                    ' the date part. Only its year is used below.
                    wW5 = DateTime.Parse(DateTime.Parse(OdrR("tb1_NENDO")).ToString("yyyy/MM/dd"))
                    wTUKI = CDate(OdrR("tb1_TUKI"))

                    ' chkKbn is 0 for any month except April or May. For those two months it is 1
                    ' when NENDO's year equals TUKI's year, otherwise 2. Example: NENDO 2023/04/01
                    ' with TUKI 2023/05/01 gives 1; NENDO 2022/04/01 with TUKI 2023/04/01 gives 2.
                    chkKbn = If(wTUKI.ToString("MM") = "04" Or wTUKI.ToString("MM") = "05",
                                    If(wW5.ToString("yyyy") = wTUKI.ToString("yyyy"), 1, 2), 0)
                    mw1 = wCHK(0)
                    mw4 = wCHK(1)
                    mw5 = wCHK(2)
                    mw52 = wCHK(3)
                    ' For April and May, the check-8 limit is the sum of tb3's W57, W63, W28 and
                    ' W35 from one NENDO earlier. In any other month, the limit is the sum of the
                    ' current row's own four values.
                    mw8 = If(wTUKI.ToString("MM") = "04" Or wTUKI.ToString("MM") = "05", Val(wCHK(4)) + Val(wCHK(5)) + Val(wCHK(6)) + Val(wCHK(7)),
                                           (Val(OdrR("tb1_W57")) + Val(OdrR("tb1_W63")) + Val(OdrR("tb1_W28")) + Val(OdrR("tb1_W35"))))

                    'エラーテーブルに追加(この時のＮＯは何番か)
                    OUTCNT = OUTCNT + 1
                    ' With Preserve, only the last dimension may change, so the first dimension
                    ' stays fixed at 400 while OUTCNT grows. OUTCNT is incremented first, so rows
                    ' are written from column OUTCNT+1 onward, continuing after whatever earlier
                    ' calls left.
                    ReDim Preserve ERRCHK(400, OUTCNT)

                    ' Indexes 0 to 5 are the key fields in FDWFLD order: NENDO, TUKI, TCD, HCD, 様式
                    ' and KBN.
                    ERRCHK(0, OUTCNT) = DateTime.Parse(OdrR("tb1_NENDO")).ToString("yyyy/MM/dd")    '年度
                    If Not IsDBNull(OdrR("tb1_TUKI")) Then
                        ERRCHK(1, OUTCNT) = DateTime.Parse(OdrR("tb1_TUKI")).ToString("yyyy/MM/dd") '対象年月
                    Else
                        ERRCHK(1, OUTCNT) = "" '対象年月
                    End If
                    ERRCHK(2, OUTCNT) = OdrR("tb1_TCD")   ' 道府県コード
                    ERRCHK(3, OUTCNT) = OdrR("tb1_HCD")    ' 保険者コード
                    ' chkKbn 2 labels the row as the previous-year form with KBN 21; chkKbn 0 or 1
                    ' gives the plain form with KBN 20.
                    ERRCHK(4, OUTCNT) = If(chkKbn = 0 Or chkKbn = 1, "入所老人Ｗ表", "入所老人Ｗ表［前年度］")
                    ERRCHK(5, OUTCNT) = If(chkKbn = 0 Or chkKbn = 1, 20, 21)
                    ' Checks 1, 2, 5, 6, 7 and 8 leave their error code blank when chkKbn is 2.
                    ' Checks 3, 4, 9 and 10 leave theirs blank when chkKbn is 1. With chkKbn 0,
                    ' all ten codes are set. The left value, right value and mark are written
                    ' either way.
                    ERRCHK(6, OUTCNT) = If(chkKbn = 2, "", "EW00001")
                    ' Check 1: W1 must equal the previous month's W1. The mark is ○ on equality
                    ' and × otherwise.
                    ERRCHK(70, OUTCNT) = Val(OdrR("tb1_W1")).ToString("#,0")
                    ERRCHK(134, OUTCNT) = Val(mw1).ToString("#,0")
                    ERRCHK(198, OUTCNT) = If(OdrR("tb1_W1") = mw1, "○", "×")
                    ERRCHK(7, OUTCNT) = If(chkKbn = 2, "", "EW00002")
                    ERRCHK(71, OUTCNT) = Val(OdrR("tb1_W5")).ToString("#,0")
                    ' Check 2: W5 must equal W51 plus W4. The sum is formed before Val formats it.
                    ERRCHK(135, OUTCNT) = Val(OdrR("tb1_W51") + OdrR("tb1_W4")).ToString("#,0")
                    ERRCHK(199, OUTCNT) = If(OdrR("tb1_W5") = (OdrR("tb1_W51") + OdrR("tb1_W4")), "○", "×")
                    ERRCHK(8, OUTCNT) = If(chkKbn = 1, "", "EW00003")
                    ERRCHK(72, OUTCNT) = Val(OdrR("tb1_W27")).ToString("#,0")
                    ' Check 3: W27 must be at least 70% of W26, truncated toward zero. Example:
                    ' W26 = 15 gives 10.5, truncated to 10, so W27 = 10 gets ○ and W27 = 9 gets ×.
                    ERRCHK(136, OUTCNT) = Math.Truncate(Decimal.Parse(OdrR("tb1_W26") * 0.7)).ToString("#,0")
                    ERRCHK(200, OUTCNT) = If(OdrR("tb1_W27") >= Math.Truncate(Decimal.Parse(OdrR("tb1_W26") * 0.7)), "○", "×")
                    ERRCHK(9, OUTCNT) = If(chkKbn = 1, "", "EW00004")
                    ERRCHK(73, OUTCNT) = Val(OdrR("tb1_W34")).ToString("#,0")
                    ERRCHK(137, OUTCNT) = Math.Truncate(Decimal.Parse(OdrR("tb1_W33") * 0.7)).ToString("#,0")
                    ERRCHK(201, OUTCNT) = If(OdrR("tb1_W34") >= Math.Truncate(Decimal.Parse(OdrR("tb1_W33") * 0.7)), "○", "×")
                    ERRCHK(10, OUTCNT) = If(chkKbn = 2, "", "EW00005")
                    ERRCHK(74, OUTCNT) = Val(OdrR("tb1_W4")).ToString("#,0")
                    ERRCHK(138, OUTCNT) = Val(mw4).ToString("#,0")
                    ' Checks 5 to 7 require the current W4, W5 and W52 each to be no larger than
                    ' the previous month's value. A missing previous month compares against 0.
                    ERRCHK(202, OUTCNT) = If(OdrR("tb1_W4") <= mw4, "○", "×")
                    ERRCHK(11, OUTCNT) = If(chkKbn = 2, "", "EW00006")
                    ERRCHK(75, OUTCNT) = Val(OdrR("tb1_W5")).ToString("#,0")
                    ERRCHK(139, OUTCNT) = Val(mw5).ToString("#,0")
                    ERRCHK(203, OUTCNT) = If(OdrR("tb1_W5") <= mw5, "○", "×")
                    ERRCHK(12, OUTCNT) = If(chkKbn = 2, "", "EW00007")
                    ERRCHK(76, OUTCNT) = Val(OdrR("tb1_W52")).ToString("#,0")
                    ERRCHK(140, OUTCNT) = Val(mw52).ToString("#,0")
                    ERRCHK(204, OUTCNT) = If(OdrR("tb1_W52") <= mw52, "○", "×")
                    ERRCHK(13, OUTCNT) = If(chkKbn = 2, "", "EW00008")
                    ERRCHK(77, OUTCNT) = Val(OdrR("tb1_W8")).ToString("#,0")
                    ERRCHK(141, OUTCNT) = Val(mw8).ToString("#,0")
                    ' Check 8 compares W8 with mw8. Its limit therefore depends on the month, as
                    ' traced at mw8.
                    ERRCHK(205, OUTCNT) = If(OdrR("tb1_W8") <= mw8, "○", "×")
                    ERRCHK(14, OUTCNT) = If(chkKbn = 1, "", "EW00009")
                    ERRCHK(78, OUTCNT) = Val(OdrR("tb1_W56")).ToString("#,0")
                    ERRCHK(142, OUTCNT) = Math.Truncate(Decimal.Parse(OdrR("tb1_W55") * 0.7)).ToString("#,0")
                    ' Checks 9 and 10 repeat the truncated 70% rule, comparing W56 with W55 and
                    ' W62 with W61.
                    ERRCHK(206, OUTCNT) = If(OdrR("tb1_W56") >= Math.Truncate(Decimal.Parse(OdrR("tb1_W55") * 0.7)), "○", "×")
                    ERRCHK(15, OUTCNT) = If(chkKbn = 1, "", "EW00010")
                    ERRCHK(79, OUTCNT) = Val(OdrR("tb1_W62")).ToString("#,0")
                    ERRCHK(143, OUTCNT) = Math.Truncate(Decimal.Parse(OdrR("tb1_W61") * 0.7)).ToString("#,0")
                    ERRCHK(207, OUTCNT) = If(OdrR("tb1_W62") >= Math.Truncate(Decimal.Parse(OdrR("tb1_W61") * 0.7)), "○", "×")
                Loop
            End If
            ' On the normal path, the reader is disposed and cleared here, so the Finally block
            ' does not dispose it a second time.
            OdrR.Dispose()
            OdrR = Nothing
        Catch ex As Exception
            ' Any failure is rethrown with the method name prefixed and the original exception
            ' kept as the inner exception. As a result, a normal return from this function always
            ' yields True.
            Throw New Exception("入老CHK2 " & ex.Message, ex)
        Finally
            ' The reader is still set here only if an exception occurred after the query ran, and
            ' this step releases it on that path.
            If Not OdrR Is Nothing Then
                OdrR.Dispose()
            End If
        End Try
        入老CHK2 = True
    End Function
#End Region

End Class
End Namespace
