Imports System.Math
Imports System.Data.Odbc
Imports System.IO 'ファイル書き込みに必要
Imports System.Text.RegularExpressions 'FunctionCheckNumericで使用
Imports System.Text '文字列操作のため
Imports System.Web.HttpContext
Imports System.Web.HttpServerUtility
Imports System.Web
Imports System.Net.Mail '新らしいネームスペース
Namespace KLTAN13
Partial Public Class FPDCLASSg
    '*メンバー変数
    '*************************************************************************************************
    '　機能：別表Vデータ出力（詳細用）
    '　引数：pPATH          (INP)出力CSVファイルパス
    '　　　：g年度          (INP)年度
    '　　　：g年月          (INP)処理年月
    '　　　：g都道府県番号  (INP)都道府県番号
    '　　　：g保険者番号    (INP)保険者番号
    '　　　：g保険者区分    (INP)保険者区分
    '　戻値：True=正常、False=異常
    '*************************************************************************************************
    Public Function CSV_別表V_DT(ByVal pPATH As String, ByVal g年度 As String, ByVal g年月 As String, ByVal g都道府県番号 As Integer, ByVal g保険者番号 As Integer, ByVal g保険者区分 As Integer) As Boolean

        ' Initialised to Nothing so Finally can tell whether the query returned a reader.
        Dim RS As OdbcDataReader = Nothing
        Dim SQLTxt As String = ""
        Dim stLine As String = ""
        Dim EXITFLG As Boolean = False

        Dim WW年度 As Date
        Dim WW区分 As String

        Dim FileExists As Boolean

        SQLTxt = "select "
        SQLTxt += " tb1.NENDO As tb1_NENDO"   'テーブル.年度
        SQLTxt += ",tb1.TUKI As tb1_TUKI"  'テーブル.処理年月
        SQLTxt += ",tb1.TCD As tb1_TCD"  'テーブル.都道府県
        SQLTxt += ",tb1.HCD As tb1_HCD"  'テーブル.保険者
        SQLTxt += ",tb1.区分 As tb1_区分"  'テーブル.保険者区分
        SQLTxt += ",tb1.V_1 As tb1_V_1"  'テーブル.年度始老人数
        SQLTxt += ",tb1.V_3 As tb1_V_3"  'テーブル.新規老人数
        SQLTxt += ",tb1.V_4 As tb1_V_4"  'テーブル.入院数
        SQLTxt += ",tb1.V_5 As tb1_V_5"  'テーブル.入院外数
        SQLTxt += ",tb1.V_111 As tb1_V_111"  'テーブル.老人数
        SQLTxt += ",tb1.V_6 As tb1_V_6"  'テーブル.老人費用額
        SQLTxt += ",tb1.V_12 As tb1_V_12"  'テーブル.年度始被保護者
        SQLTxt += ",tb1.V_14 As tb1_V_14"  'テーブル.新規被保護者数
        SQLTxt += ",tb1.V_15 As tb1_V_15"  'テーブル.入院数
        SQLTxt += ",tb1.V_16 As tb1_V_16"  'テーブル.入院外数
        SQLTxt += ",tb1.V_113 As tb1_V_113"  'テーブル.老人数
        SQLTxt += ",tb1.V_17 As tb1_V_17"  'テーブル.老人費用額
        SQLTxt += ",tb1.V_111A As tb1_V_111A"  'テーブル.計
        SQLTxt += ",tb1.V_23 As tb1_V_23"  'テーブル.年度始心身障害者
        SQLTxt += ",tb1.V_25 As tb1_V_25"  'テーブル.新規心身障害者数
        SQLTxt += ",tb1.V_26 As tb1_V_26"  'テーブル.入院数
        SQLTxt += ",tb1.V_27 As tb1_V_27"  'テーブル.入院外数
        SQLTxt += ",tb1.V_115 As tb1_V_115"  'テーブル.心身障害者数
        SQLTxt += ",tb1.V_28 As tb1_V_28"  'テーブル.心身障害者費用額
        SQLTxt += ",tb1.V_112A As tb1_V_112A"  'テーブル.計
        SQLTxt += ",tb1.V_34 As tb1_V_34"  'テーブル.年度始被保護者
        SQLTxt += ",tb1.V_36 As tb1_V_36"  'テーブル.新規被保護者数
        SQLTxt += ",tb1.V_37 As tb1_V_37"  'テーブル.入院数
        SQLTxt += ",tb1.V_38 As tb1_V_38"  'テーブル.入院外数
        SQLTxt += ",tb1.V_117 As tb1_V_117"  'テーブル.内世帯数
        SQLTxt += ",tb1.V_39 As tb1_V_39"  'テーブル.一部負担金額
        SQLTxt += ",tb1.V_113A As tb1_V_113A"  'テーブル.金額
        SQLTxt += ",tb1.V_45 As tb1_V_45"  'テーブル.措置患者数
        SQLTxt += ",tb1.V_47 As tb1_V_47"  'テーブル.入院数
        SQLTxt += ",tb1.V_48 As tb1_V_48"  'テーブル.入院外数
        SQLTxt += ",tb1.V_49 As tb1_V_49"  'テーブル.内世帯数
        SQLTxt += ",tb1.V_119 As tb1_V_119"  'テーブル.療養費用額
        SQLTxt += ",tb1.V_50 As tb1_V_50"  'テーブル.入院時食事療養費
        SQLTxt += ",tb1.V_114A As tb1_V_114A"  'テーブル.金額
        SQLTxt += ",tb1.V_61A As tb1_V_61A"  'テーブル.年度始患者数
        SQLTxt += ",tb1.V_62A As tb1_V_62A"  'テーブル.新規患者数
        SQLTxt += ",tb1.V_63A As tb1_V_63A"  'テーブル.入院数
        SQLTxt += ",tb1.V_64A As tb1_V_64A"  'テーブル.入院外数
        SQLTxt += ",tb1.V_118A As tb1_V_118A"  'テーブル.内世帯数
        SQLTxt += ",tb1.V_65A As tb1_V_65A"  'テーブル.被保険者総数
        SQLTxt += ",tb1.V_300 As tb1_V_300"  'テーブル.保険給付額
        SQLTxt += ",tb1.V_301 As tb1_V_301"  'テーブル.入院時食事療養費
        SQLTxt += ",tb1.V_302 As tb1_V_302"  'テーブル.入院時食事療養標準負担額
        SQLTxt += ",tb1.V_303 As tb1_V_303"  'テーブル.歯科衛生材料器等
        SQLTxt += ",tb1.V_304 As tb1_V_304"  'テーブル.補装具給付金額
        SQLTxt += ",tb1.V_305 As tb1_V_305"  'テーブル.特別療養費額
        SQLTxt += ",tb1.V_115A As tb1_V_115A"  'テーブル.食事標準額
        SQLTxt += ",tb1.V_56 As tb1_V_56"  'テーブル.新規件数
        SQLTxt += ",tb1.V_58 As tb1_V_58"  'テーブル.入院数
        SQLTxt += ",tb1.V_59 As tb1_V_59"  'テーブル.入院外数
        SQLTxt += ",tb1.V_60 As tb1_V_60"  'テーブル.入院時食事療養費
        SQLTxt += ",tb1.V_121 As tb1_V_121"  'テーブル.療養見込額
        SQLTxt += ",tb1.V_61 As tb1_V_61"  'テーブル.療養者費用額
        SQLTxt += ",tb1.V_67 As tb1_V_67"  'テーブル.年度始患者
        SQLTxt += ",tb1.V_69 As tb1_V_69"  'テーブル.新規死産件数
        SQLTxt += ",tb1.V_70 As tb1_V_70"  'テーブル.入院数
        SQLTxt += ",tb1.V_71 As tb1_V_71"  'テーブル.入院外数
        SQLTxt += ",tb1.V_123 As tb1_V_123"  'テーブル.出産見込額
        SQLTxt += ",tb1.V_72 As tb1_V_72"  'テーブル.療養給付費用額
        SQLTxt += ",tb1.V_51A As tb1_V_51A"  'テーブル.患者数
        SQLTxt += ",tb1.V_52A As tb1_V_52A"  'テーブル.入院
        SQLTxt += ",tb1.V_53A As tb1_V_53A"  'テーブル.入院外
        SQLTxt += ",tb1.V_54A As tb1_V_54A"  'テーブル.内世帯数
        SQLTxt += ",tb1.V_55A As tb1_V_55A"  'テーブル.患者１人当財政負担額
        SQLTxt += ",tb1.V_56A As tb1_V_56A"  'テーブル.患者数
        SQLTxt += ",tb1.V_57A As tb1_V_57A"  'テーブル.入院
        SQLTxt += ",tb1.V_58A As tb1_V_58A"  'テーブル.入院外
        SQLTxt += ",tb1.V_59A As tb1_V_59A"  'テーブル.内世帯数
        SQLTxt += ",tb1.V_60A As tb1_V_60A"  'テーブル.患者１人当財政負担額
        SQLTxt += ",tb1.V_89 As tb1_V_89"  'テーブル.年度始･老人数
        SQLTxt += ",tb1.V_91 As tb1_V_91"  'テーブル.新規･老人数
        SQLTxt += ",tb1.V_92 As tb1_V_92"  'テーブル.入院
        SQLTxt += ",tb1.V_93 As tb1_V_93"  'テーブル.入院外
        SQLTxt += ",tb1.V_127 As tb1_V_127"  'テーブル.老人数
        SQLTxt += ",tb1.V_94 As tb1_V_94"  'テーブル.老人費用額
        SQLTxt += ",tb1.V_116A As tb1_V_116A"  'テーブル.計
        SQLTxt += ",tb1.V_91A As tb1_V_91A"  'テーブル.被保険者総数
        SQLTxt += ",tb1.V_92A As tb1_V_92A"  'テーブル.被扶養者総数
        SQLTxt += ",tb1.V_93A As tb1_V_93A"  'テーブル.被保険者療養者総数
        SQLTxt += ",tb1.V_94A As tb1_V_94A"  'テーブル.被保険者療養者千人率
        SQLTxt += ",tb1.V_95A As tb1_V_95A"  'テーブル.被扶養者療養者総数
        SQLTxt += ",tb1.V_96A As tb1_V_96A"  'テーブル.被扶養者療養者千人率
        SQLTxt += ",tb1.V_117A As tb1_V_117A"  'テーブル.内世帯数
        SQLTxt += ",tb1.V_97A As tb1_V_97A"  'テーブル.件数
        SQLTxt += ",tb1.V_100A As tb1_V_100A"  'テーブル.出産育児見込額
        SQLTxt += ",tb1.V_98A As tb1_V_98A"  'テーブル.補装具費用額

        SQLTxt += " from 別表V As tb1 "
        ' Single quotes in g年月 are doubled so the value stays inside the SQL literal. A Nothing
        ' value concatenates as an empty string. The three numeric keys are concatenated as
        ' integers, so they cannot carry quotes.
        SQLTxt += "  where tb1.TUKI='" & If(g年月 Is Nothing, g年月, g年月.Replace("'", "''")) & "' AND tb1.TCD=" & g都道府県番号 & " AND tb1.HCD=" & g保険者番号 & " AND tb1.区分=" & g保険者区分

        ' Rows are written in this order: month, then year, then 区分.
        SQLTxt += " ORDER BY TUKI ASC , NENDO ASC , 区分 ASC "


        ' This is overwritten with True only at DAT_CLOSE.
        CSV_別表V_DT = False

        '既存ファイルが存在するか確認（しない→False、する→True）
        FileExists = File.Exists(pPATH)

        '既存ファイルが存在した場合は追加書き込みとする（上書きではなく）
        Dim Append As Boolean = True
        ' Code page 932 is Shift-JIS, so the appended rows match the encoding of files written
        ' earlier.
        Dim enc As Encoding = Encoding.GetEncoding(932)  '932はコードページ

        ' Opening with Append = True creates the file when it is absent. That is why FileExists is
        ' captured first: it is the only record of whether this call created the file. The writer
        ' is opened outside Try, so a failure here skips the Finally cleanup.
        Dim objStrm As New StreamWriter(pPATH, Append, enc)

        ' EXITFLG stays True until the normal close, so Finally knows the writer is still open on
        ' any failure path.
        EXITFLG = True

        Try

            ' OUTCNT is reset before the query runs, so a failing query leaves it at 0 and a newly
            ' created file is removed.
            OUTCNT = 0
            ' db is typed as Object, so ExecuteSql2 is resolved at run time.
            RS = db.ExecuteSql2(SQLTxt)

            If RS.HasRows = True Then
                ' Read returns False at the end of the rows, which ends the loop.
                Do Until RS.Read <> True 'レコードの終端か
                    WW年度 = RS("tb1_NENDO")
                    WW区分 = RS("tb1_区分")

                    '******************************************
                    '項目作成
                    '******************************************
                    stLine = ""
                    ' Two characters are taken from index 5 of the GetWareki result. A result
                    ' shorter than 7 characters throws ArgumentOutOfRangeException, which is
                    ' wrapped by the Catch.
                    stLine &= """" & GetWareki(RS("tb1_NENDO")).Substring(5, 2) & """"       '年度
                    ' Four characters are taken from index 5, so the GetWarekiYM result must be at
                    ' least 9 characters long.
                    stLine &= ",""" & GetWarekiYM(RS("tb1_TUKI")).Substring(5, 4) & """"       '年月    'V1000
                    ' Zero-padded to two digits, so 7 becomes 07. A value of three or more digits
                    ' is written unpadded.
                    stLine &= "," & Integer.Parse(RS("tb1_TCD")).ToString("00")               '都道府県   'V1000
                    ' Zero-padded to three digits, so 5 becomes 005.
                    stLine &= "," & Integer.Parse(RS("tb1_HCD")).ToString("000")              '保険者    'V1000
                    ' Maps 区分 0, 2, 3, 4 and 5 to V10 through V50. Any other value, including 1,
                    ' writes an empty quoted field.
                    stLine &= ",""" & If(RS("tb1_区分") = 0, "V10", If(RS("tb1_区分") = 2, "V20", If(RS("tb1_区分") = 3, "V30", If(RS("tb1_区分") = 4, "V40", If(RS("tb1_区分") = 5, "V50", ""))))) & """"
                    ' This fixed 1, and the fixed 0 fields further on, hold column positions in
                    ' the CSV layout. Removing one would shift every later column.
                    stLine &= "," & 1
                    stLine &= ",""老人医療"""
                    stLine &= "," & RS("tb1_V_1")       'V1000 年度始老人数   [V_1]
                    stLine &= "," & RS("tb1_V_3")       'V1200 新規老人数   [V_3]
                    stLine &= "," & RS("tb1_V_4")       'V1210  入院数   [V_4]
                    stLine &= "," & RS("tb1_V_5")       'V1210  入院外数   [V_5]
                    stLine &= "," & RS("tb1_V_111")       'V1210  老人数   [V_111]
                    stLine &= "," & RS("tb1_V_6")       'V1220 老人費用額   [V_6]

                    stLine &= "," & 0
                    stLine &= ",""特殊疾病"""
                    stLine &= "," & RS("tb1_V_12")       'V1400 年度始被保護者   [V_12]
                    stLine &= "," & RS("tb1_V_14")       'V1410 新規被保護者数   [V_14]
                    stLine &= "," & RS("tb1_V_15")       'V1410  入院数   [V_15]
                    stLine &= "," & RS("tb1_V_16")       'V1410  入院外数   [V_16]
                    stLine &= "," & RS("tb1_V_113")       'V1410  老人数   [V_113]
                    stLine &= "," & RS("tb1_V_17")       'V1420 老人費用額   [V_17]
                    stLine &= "," & RS("tb1_V_111A")       'V1430 計   [V_111A]
                    stLine &= ",""心障医療"""
                    stLine &= "," & RS("tb1_V_23")       'V1600 年度始心身障害者   [V_23]
                    stLine &= "," & RS("tb1_V_25")       'V1610 新規心身障害者数   [V_25]
                    stLine &= "," & RS("tb1_V_26")       'V1610  入院数   [V_26]
                    stLine &= "," & RS("tb1_V_27")       'V1610  入院外数   [V_27]
                    stLine &= "," & RS("tb1_V_115")       'V1610  心身障害者数   [V_115]
                    stLine &= "," & RS("tb1_V_28")       'V1620 心身障害者費用額   [V_28]
                    stLine &= "," & RS("tb1_V_112A")       'V1630 計   [V_112A]
                    stLine &= ",""ひとり親"""
                    stLine &= "," & RS("tb1_V_34")       'V1800 年度始被保護者   [V_34]
                    stLine &= "," & RS("tb1_V_36")       'V1810 新規被保護者数   [V_36]
                    stLine &= "," & RS("tb1_V_37")       'V1810  入院数   [V_37]
                    stLine &= "," & RS("tb1_V_38")       'V1810  入院外数   [V_38]
                    stLine &= "," & RS("tb1_V_117")       'V1810  内世帯数   [V_117]
                    stLine &= "," & RS("tb1_V_39")       'V1820 一部負担金額   [V_39]
                    stLine &= "," & RS("tb1_V_113A")       'V1830 金額   [V_113A]

                    stLine &= ",""大気汚染自己負担なし"""
                    stLine &= "," & RS("tb1_V_45")       'V2000 措置患者数   [V_45]
                    stLine &= "," & RS("tb1_V_47")       'V2010 入院数   [V_47]
                    stLine &= "," & RS("tb1_V_48")       'V2010 入院外数   [V_48]
                    stLine &= "," & RS("tb1_V_49")       'V2010 内世帯数   [V_49]
                    stLine &= "," & RS("tb1_V_119")       'V2020 療養費用額   [V_119]
                    stLine &= "," & RS("tb1_V_50")       'V2020  入院時食事療養費   [V_50]
                    stLine &= "," & RS("tb1_V_114A")       'V2030 金額   [V_114A]
                    stLine &= ",""大気汚染自己負担あり"""
                    stLine &= "," & RS("tb1_V_61A")       'V2200 患者数   [V_61A]
                    stLine &= "," & RS("tb1_V_62A")       'V2210 入院   [V_62A]
                    stLine &= "," & RS("tb1_V_63A")       'V2210 入院外   [V_63A]
                    stLine &= "," & RS("tb1_V_64A")       'V2210 内世帯数   [V_64A]
                    stLine &= "," & RS("tb1_V_118A")       'V2220 患者１人当財政負担額   [V_118A]
                    stLine &= "," & RS("tb1_V_65A")       'V2230 金額   [V_65A]
                    stLine &= "," & 0
                    stLine &= ",""Ｃ型肝炎"""
                    stLine &= "," & RS("tb1_V_300")       'V2410 保険給付額   [V_300]
                    stLine &= "," & RS("tb1_V_301")       'V2420 食事発生件数   [V_301]
                    stLine &= "," & RS("tb1_V_302")       'V2420 食事療養者数   [V_302]
                    stLine &= "," & RS("tb1_V_303")       'V2420 食事標準額   [V_303]
                    stLine &= "," & RS("tb1_V_304")       'V2420 食事標準外額   [V_304]
                    stLine &= "," & RS("tb1_V_305")       'V2430 食事標準額   [V_305]
                    stLine &= "," & RS("tb1_V_115A")       'V2430 計   [V_115A]
                    stLine &= ",""妊娠中毒"""
                    stLine &= "," & RS("tb1_V_56")       'V2600 新規件数   [V_56]
                    stLine &= "," & RS("tb1_V_58")       'V2610 入院   [V_58]
                    stLine &= "," & RS("tb1_V_59")       'V2610 入院外   [V_59]
                    stLine &= "," & RS("tb1_V_60")       'V2620  入院時食事療養費   [V_60]
                    stLine &= "," & RS("tb1_V_121")       'V2620 療養見込額   [V_121]
                    stLine &= "," & RS("tb1_V_61")       'V2630 療養者費用額   [V_61]

                    stLine &= "," & 0
                    stLine &= ",""乳幼児"""
                    stLine &= "," & RS("tb1_V_67")       'V2800 年度始患者   [V_67]
                    stLine &= "," & RS("tb1_V_69")       'V2810 新規死産件数   [V_69]
                    stLine &= "," & RS("tb1_V_70")       'V2820 入院数   [V_70]
                    stLine &= "," & RS("tb1_V_71")       'V2820 入院外数   [V_71]
                    stLine &= "," & RS("tb1_V_123")       'V2830 出産見込額   [V_123]
                    stLine &= "," & RS("tb1_V_72")       'V2840 療養給付費用額   [V_72]

                    stLine &= "," & 0
                    stLine &= ",""義務教育自己負担あり"""
                    stLine &= "," & RS("tb1_V_51A")       'V3000 患者数   [V_51A]
                    stLine &= "," & RS("tb1_V_52A")       'V3010 入院   [V_52A]
                    stLine &= "," & RS("tb1_V_53A")       'V3010 入院外   [V_53A]
                    stLine &= "," & RS("tb1_V_54A")       'V3010 内世帯数   [V_54A]
                    ' Placeholder columns before and after the per-patient amount keep this group
                    ' the same width as the next group.
                    stLine &= "," & 0
                    stLine &= "," & RS("tb1_V_55A")       'V3020 患者１人当財政負担額   [V_55A]
                    stLine &= "," & 0
                    stLine &= ",""義務教育自己負担なし"""
                    stLine &= "," & RS("tb1_V_56A")       'V3100 患者数   [V_56A]
                    stLine &= "," & RS("tb1_V_57A")       'V3110 入院   [V_57A]
                    stLine &= "," & RS("tb1_V_58A")       'V3110 入院外   [V_58A]
                    stLine &= "," & RS("tb1_V_59A")       'V3110 内世帯数   [V_59A]
                    stLine &= "," & 0
                    stLine &= "," & RS("tb1_V_60A")       'V3120 患者１人当財政負担額   [V_60A]
                    stLine &= "," & 0
                    stLine &= ",""結核精神"""
                    stLine &= "," & RS("tb1_V_89")       'V8000 年度始･老人数   [V_89]
                    stLine &= "," & RS("tb1_V_91")       'V8010 新規･老人数   [V_91]
                    stLine &= "," & RS("tb1_V_92")       'V8010  入院   [V_92]
                    stLine &= "," & RS("tb1_V_93")       'V8010  入院外   [V_93]
                    stLine &= "," & RS("tb1_V_127")       'V8010  老人数   [V_127]
                    stLine &= "," & RS("tb1_V_94")       'V8020 老人費用額   [V_94]
                    stLine &= "," & RS("tb1_V_116A")       'V8030 計   [V_116A]
                    stLine &= ",""計"""
                    stLine &= "," & RS("tb1_V_91A")       'V8032 被保険者総数   [V_91A]
                    stLine &= "," & RS("tb1_V_92A")       'V8032 被扶養者総数   [V_92A]
                    stLine &= "," & RS("tb1_V_93A")       'V8032 被保険者療養者総数   [V_93A]
                    stLine &= "," & RS("tb1_V_94A")       'V8032 被保険者療養者千人率   [V_94A]
                    stLine &= "," & RS("tb1_V_95A")       'V8032 被扶養者療養者総数   [V_95A]
                    stLine &= "," & RS("tb1_V_96A")       'V8032 被扶養者療養者千人率   [V_96A]
                    stLine &= "," & RS("tb1_V_117A")       'V9000 内･世帯数   [V_117A]

                    ' Only 区分 2 parses g年月, and an unparsable value throws only there. Both sides
                    ' are fixed-width yyyyMMdd strings, so string order matches date order. For
                    ' example, 20120531 sorts before 20120601 and keeps the 70歳以上指定公費 note.
                    stLine &= ",""" & If(RS("tb1_区分") = 0, "出産育児", If(RS("tb1_区分") = 2, If(Date.Parse(g年月).ToString("yyyyMMdd") >= "20120601", "", "70歳以上指定公費"), "")) & """"      '注記
                    ' The same cutoff applies here: for 区分 2 the count becomes 0 from 20120601 on.
                    ' 区分 0 takes V_97A, and every other 区分 writes 0.
                    stLine &= "," & If(RS("tb1_区分") = 0, RS("tb1_V_97A"), If(RS("tb1_区分") = 2, If(Date.Parse(g年月).ToString("yyyyMMdd") >= "20120601", 0, RS("tb1_V_100A")), 0))        '件数
                    ' Only 区分 0 carries a cost amount; every other 区分 writes 0.
                    stLine &= "," & If(RS("tb1_区分") = 0, RS("tb1_V_98A"), 0)      '費用額

                    ' OUTCNT counts only lines actually passed to WriteLine. The delete check
                    ' below depends on that count.
                    objStrm.WriteLine(CNM_CUT(stLine))
                    OUTCNT += 1

                Loop

            End If

            ' Closing here flushes the buffered rows before EXITFLG is cleared.
            objStrm.Close()
            EXITFLG = False

            ' Execution jumps past the Catch, and Finally still runs before DAT_CLOSE. The
            ' function therefore either returns True or throws; False is only the initial value.
            GoTo DAT_CLOSE
        Catch ex As System.Exception
            ' The method name is prefixed and the original exception is kept as the inner
            ' exception. Finally still closes, deletes or counts before this propagates.
            Throw New Exception("CSV_別表V_DT " & ex.Message, ex)
        Finally
            '正常終了以外
            If EXITFLG = True Then
                ' The writer must be closed here, before the delete check below, or File.Delete
                ' would fail on a file this process still holds open.
                objStrm.Close()
            End If
            ' A file is deleted only when this call created it and wrote no rows. A file that
            ' existed beforehand is never removed, even if nothing was appended. Otherwise the
            ' rows written, including those written before an exception, are added to TANCNT.
            If OUTCNT = 0 And FileExists = False And File.Exists(pPATH) Then
                File.Delete(pPATH)
            Else
                TANCNT += OUTCNT
            End If
            ' The reader is released on every path, including a failed query where RS is still
            ' Nothing.
            If RS IsNot Nothing Then
                RS.Dispose()
            End If
        End Try

DAT_CLOSE:

        CSV_別表V_DT = True
    End Function

End Class
End Namespace
