' Cross-checks one year's 区分 5 row of table 別表V年 for a given year, prefecture number and insurer
' number, and records each result as a new checklist row in ERRCHK. A single SQL query returns the
' 区分 5 columns together with correlated sums of the same columns over the 区分 2 and 3 rows sharing
' NENDO, TCD and HCD. For each record, the code runs three kinds of test: total-versus-components
' equality, a 70% share rule built from those sums, and count-not-above-amount tests. Each test
' writes an error code, the reported value, the computed value and a ○ or × mark into fixed ERRCHK
' slots. OUTCNT and ERRCHK belong to the surrounding class and are shared with other writers, so
' the row index keeps growing across calls.
Option Explicit On
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class ClsCheckTan

    '
    '   別表ＶＣＨＫ（年単位）（５）
    '

    Public Function 別VCHK年55(ByVal gﾈﾝﾄﾞ As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer) As Boolean
        ' Starts as Nothing so the Finally block can tell whether a reader was ever opened and
        ' still needs disposing.
        Dim dr As OdbcDataReader = Nothing
        Dim StrSQL As String = ""

        ' Every column is aliased, and the reader looks values up by alias: tb1_ names come from
        ' the 区分 5 row itself, and tb2_ names come from the 区分 2/3 sums.
        StrSQL = "SELECT "
        ' NENDO, TCD and HCD are echoed back so they can be copied into the checklist row; NENDO
        ' must also parse as a date further down.
        StrSQL = StrSQL & " tb1.NENDO  As tb1_NENDO"                       'ﾃｰﾌﾞル1.年度             
        StrSQL = StrSQL & ", tb1.TCD   As tb1_TCD"                         'ﾃｰﾌﾞル1.都道府県番号     
        StrSQL = StrSQL & ", tb1.HCD   As tb1_HCD"                         'ﾃｰﾌﾞル1.保険者番号       

        ' These come in groups of four: a total (V_14, V_25, V_36, V_47, V_301, V_91) followed by
        ' its three parts. Each total must equal the sum of its three parts.
        StrSQL = StrSQL & ", tb1.V_14  As tb1_V_14"            '給付額　給付費計 
        StrSQL = StrSQL & ", tb1.V_15  As tb1_V_15"            '　　　　　　①一部負担金に相当する額 
        StrSQL = StrSQL & ", tb1.V_16  As tb1_V_16"            '　　　　　　②食事療養標準負担額（③を除く） 
        StrSQL = StrSQL & ", tb1.V_17  As tb1_V_17"            '　　　　　　③生活療養標準負担額 
        StrSQL = StrSQL & ", tb1.V_25  As tb1_V_25"            '医科入院外の給付費 
        StrSQL = StrSQL & ", tb1.V_26  As tb1_V_26"            '　　　　　　　①一部負担金に相当する額 
        StrSQL = StrSQL & ", tb1.V_27  As tb1_V_27"            '　　　　　　　②食事療養標準負担額（③を除く） 
        StrSQL = StrSQL & ", tb1.V_28  As tb1_V_28"            '　　　　　　　③生活療養標準負担額 
        StrSQL = StrSQL & ", tb1.V_36  As tb1_V_36"            '歯科入院外の給付費 
        StrSQL = StrSQL & ", tb1.V_37  As tb1_V_37"            '　　　　　　　①一部負担金に相当する額 
        StrSQL = StrSQL & ", tb1.V_38  As tb1_V_38"            '　　　　　　　②食事療養標準負担額（③を除く） 
        StrSQL = StrSQL & ", tb1.V_39  As tb1_V_39"            '　　　　　　　③生活療養標準負担額 
        StrSQL = StrSQL & ", tb1.V_47  As tb1_V_47"            '調剤の給付費 
        StrSQL = StrSQL & ", tb1.V_48  As tb1_V_48"            '　　　　　①一部負担金に相当する額 
        StrSQL = StrSQL & ", tb1.V_49  As tb1_V_49"            '　　　　　②食事療養標準負担額（③を除く） 
        StrSQL = StrSQL & ", tb1.V_50  As tb1_V_50"            '　　　　　③生活療養標準負担額 
        StrSQL = StrSQL & ", tb1.V_301 As tb1_V_301"           '食事・生活療養に係る給付 
        StrSQL = StrSQL & ", tb1.V_302 As tb1_V_302"           '　　　　　　　①一部負担金に相当する額 
        StrSQL = StrSQL & ", tb1.V_303 As tb1_V_303"           '　　　　　　　②食事療養標準負担額（③を除く） 
        StrSQL = StrSQL & ", tb1.V_305 As tb1_V_305"           '　　　　　　　③生活療養標準負担額 
        StrSQL = StrSQL & ", tb1.V_91  As tb1_V_91"            '給付額　給付費計　　 
        StrSQL = StrSQL & ", tb1.V_92  As tb1_V_92"            '　　　　　　　①一部負担金に相当する額　　 
        StrSQL = StrSQL & ", tb1.V_93  As tb1_V_93"            '　　　　　　　②食事療養標準負担額（③を除く）　　 
        StrSQL = StrSQL & ", tb1.V_94  As tb1_V_94"            '　　　　　　　③生活療養標準負担額　　 
        StrSQL = StrSQL & ", tb1.V_113 As tb1_V_113"           '一部負担金　比率（分子）（千分率）　　 
        StrSQL = StrSQL & ", tb1.V_115 As tb1_V_115"           '　　　　　　　　　　　（分母）（千分率）　　 
        StrSQL = StrSQL & ", tb1.V_117 As tb1_V_117"           '標準負担額（生活療養）　　 
        ' Count-type columns. Each is later required not to exceed a matching amount column (V_16,
        ' V_27, V_38, V_49, V_303, V_93).
        StrSQL = StrSQL & ", tb1.V_12  As tb1_V_12"            '　　　　　　②５％超　　件　　 
        StrSQL = StrSQL & ", tb1.V_23  As tb1_V_23"            '　　　　　　②５％超　　件　　 
        StrSQL = StrSQL & ", tb1.V_34  As tb1_V_34"            '　　　　　　②５％超　　件　　 
        StrSQL = StrSQL & ", tb1.V_45  As tb1_V_45"            '　　　　　　②５％超　　件　　 
        StrSQL = StrSQL & ", tb1.V_300 As tb1_V_300"           '　　　　　　②５％超　　件　　 
        StrSQL = StrSQL & ", tb1.V_89  As tb1_V_89"            '　　　　　　②５％超　　　件　　　 

        ' Each subquery sums one column over the rows with the same NENDO, TCD and HCD whose 区分 is
        ' 2 or 3. When no such rows exist, SUM returns NULL, which the reading code turns into 0.
        StrSQL = StrSQL & ", (SELECT SUM(V_14)  FROM 別表V年 WHERE NENDO=tb1.NENDO AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3)) As tb2_V_14"      '給付額　給付費計 
        StrSQL = StrSQL & ", (SELECT SUM(V_15)  FROM 別表V年 WHERE NENDO=tb1.NENDO AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3)) As tb2_V_15"      '　　　　　　①一部負担金に相当する額 
        StrSQL = StrSQL & ", (SELECT SUM(V_25)  FROM 別表V年 WHERE NENDO=tb1.NENDO AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3)) As tb2_V_25"      '医科入院外の給付費 
        StrSQL = StrSQL & ", (SELECT SUM(V_26)  FROM 別表V年 WHERE NENDO=tb1.NENDO AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3)) As tb2_V_26"      '　　　　　　　①一部負担金に相当する額 
        StrSQL = StrSQL & ", (SELECT SUM(V_36)  FROM 別表V年 WHERE NENDO=tb1.NENDO AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3)) As tb2_V_36"      '歯科入院外の給付費 
        StrSQL = StrSQL & ", (SELECT SUM(V_37)  FROM 別表V年 WHERE NENDO=tb1.NENDO AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3)) As tb2_V_37"      '　　　　　　　①一部負担金に相当する額 
        StrSQL = StrSQL & ", (SELECT SUM(V_47)  FROM 別表V年 WHERE NENDO=tb1.NENDO AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3)) As tb2_V_47"      '調剤の給付費 
        StrSQL = StrSQL & ", (SELECT SUM(V_48)  FROM 別表V年 WHERE NENDO=tb1.NENDO AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3)) As tb2_V_48"      '　　　　　①一部負担金に相当する額 
        StrSQL = StrSQL & ", (SELECT SUM(V_301) FROM 別表V年 WHERE NENDO=tb1.NENDO AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3)) As tb2_V_301"     '食事・生活療養に係る給付 
        StrSQL = StrSQL & ", (SELECT SUM(V_302) FROM 別表V年 WHERE NENDO=tb1.NENDO AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3)) As tb2_V_302"     '　　　　　　　①一部負担金に相当する額 
        StrSQL = StrSQL & ", (SELECT SUM(V_91)  FROM 別表V年 WHERE NENDO=tb1.NENDO AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3)) As tb2_V_91"      '給付額　給付費計　　 
        StrSQL = StrSQL & ", (SELECT SUM(V_92)  FROM 別表V年 WHERE NENDO=tb1.NENDO AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3)) As tb2_V_92"      '　　　　　　　①一部負担金に相当する額　　 

        ' tb1 is the same table the subqueries read. The subqueries see every 区分, while tb1 is
        ' limited to 区分 5 below.
        StrSQL = StrSQL & " FROM 別表V年 As tb1 "

        ' Single quotes in the year are doubled so the value cannot close the string literal. The
        ' two numeric keys are Integers and are concatenated as digits.
        StrSQL = StrSQL & " where tb1.NENDO='" & Replace(gﾈﾝﾄﾞ, "'", "''") & "' AND tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " AND tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " AND tb1.区分=5 "

        別VCHK年55 = False

        ' Any failure inside, including a NENDO that is not a date or a DBNull in a late-bound
        ' comparison, ends in the Catch and is rethrown with the method name prefixed.
        Try
            ' The reader comes from dbj.ExecuteSql2. This method owns it and must dispose it on
            ' every path.
            dr = dbj.ExecuteSql2(StrSQL)
            ' When nothing matches, no checklist row is added, yet the method still returns True.
            If dr.HasRows Then
                'チェックリスト出力作成
                While dr.Read
                    ' Declared inside the loop so each record starts from fresh values.
                    Dim ERRDATE As Date     '//エラーチェック用年度
                    Dim 値1_1 As Decimal
                    Dim 値2_1 As Decimal
                    Dim 値3_1 As Decimal
                    Dim 値1_2 As Decimal
                    Dim 値2_2 As Decimal
                    Dim 値3_2 As Decimal
                    Dim 値1_3 As Decimal
                    Dim 値2_3 As Decimal
                    Dim 値3_3 As Decimal
                    Dim 分子 As Decimal
                    Dim 分母 As Decimal
                    Dim 標_生 As Decimal

                    ' Twelve of the thirteen slots receive a subquery sum, in the order tb2_V_14,
                    ' V_15, V_25, V_26, V_36, V_37, V_47, V_48, V_301, V_302, V_91, V_92. Each
                    ' slot starts as "0" so a NULL sum counts as zero once passed through Val.
                    Dim 別表_1(12) As String

                    For ADR5 As Integer = 0 To 12
                        別表_1(ADR5) = "0"
                    Next

                    ' Inside the Read loop, a current row exists, so this block always copies the
                    ' non-NULL sums into their slots.
                    If dr.HasRows Then
                        If Not IsDBNull(dr("tb2_V_14")) Then       '給付額　給付費計 
                            別表_1(0) = dr("tb2_V_14")
                        End If
                        If Not IsDBNull(dr("tb2_V_15")) Then       '　　　　　　①一部負担金に相当する額 
                            別表_1(1) = dr("tb2_V_15")
                        End If
                        If Not IsDBNull(dr("tb2_V_25")) Then       '医科入院外の給付費 
                            別表_1(2) = dr("tb2_V_25")
                        End If
                        If Not IsDBNull(dr("tb2_V_26")) Then       '　　　　　　　①一部負担金に相当する額 
                            別表_1(3) = dr("tb2_V_26")
                        End If
                        If Not IsDBNull(dr("tb2_V_36")) Then       '歯科入院外の給付費 
                            別表_1(4) = dr("tb2_V_36")
                        End If
                        If Not IsDBNull(dr("tb2_V_37")) Then       '　　　　　　　①一部負担金に相当する額 
                            別表_1(5) = dr("tb2_V_37")
                        End If
                        If Not IsDBNull(dr("tb2_V_47")) Then        '調剤の給付費 
                            別表_1(6) = dr("tb2_V_47")
                        End If
                        If Not IsDBNull(dr("tb2_V_48")) Then       '　　　　　①一部負担金に相当する額 
                            別表_1(7) = dr("tb2_V_48")
                        End If
                        If Not IsDBNull(dr("tb2_V_301")) Then     '食事・生活療養に係る給付 
                            別表_1(8) = dr("tb2_V_301")
                        End If
                        If Not IsDBNull(dr("tb2_V_302")) Then     '　　　　　　　①一部負担金に相当する額 
                            別表_1(9) = dr("tb2_V_302")
                        End If
                        If Not IsDBNull(dr("tb2_V_91")) Then       '給付額　給付費計　　 
                            別表_1(10) = dr("tb2_V_91")
                        End If
                        If Not IsDBNull(dr("tb2_V_92")) Then       '　　　　　　　①一部負担金に相当する額　　 
                            別表_1(11) = dr("tb2_V_92")
                        End If
                    End If

                    ' NENDO is parsed, formatted as a date only, and parsed again, so ERRDATE has
                    ' no time part. It is used only to choose the rule for EV05041.
                    ERRDATE = Date.Parse(Date.Parse(dr("tb1_NENDO")).ToString("yyyy/MM/dd"))   '//エラーチェック用年度
                    値1_1 = Val(別表_1(0))        '給付費
                    値2_1 = Val(別表_1(1))        '一部負担金
                    値3_1 = Val(別表_1(2))        '医科外
                    値1_2 = Val(別表_1(3))        '医科外一部負担金
                    値2_2 = Val(別表_1(4))        '歯科外
                    値3_2 = Val(別表_1(5))        '歯科外一部負担金
                    値1_3 = Val(別表_1(6))        '調剤
                    値2_3 = Val(別表_1(7))        '調剤一部負担金
                    値3_3 = Val(別表_1(8))        '食事
                    分子 = Val(別表_1(9))        '食事一部
                    分母 = Val(別表_1(10))       '後期療養費
                    標_生 = Val(別表_1(11))   '後期一部負担金

                    ' OUTCNT is advanced before use, so this record's row index is one past the
                    ' previous writer's. On the first call it becomes 1, which leaves column 0
                    ' unused.
                    OUTCNT = OUTCNT + 1
                    ' ReDim Preserve can only resize the last dimension, so rows grow along the
                    ' second index while the 0–400 slot range stays fixed and earlier rows keep
                    ' their contents.
                    ReDim Preserve ERRCHK(400, OUTCNT)
                    ' Slots 0, 2, 3, 4 and 5 identify the row. For each test, the error code sits
                    ' in slot k, the reported value in k+64, the computed value in k+128 and the
                    ' mark in k+192; for example 7, 71, 135 and 199.
                    ERRCHK(0, OUTCNT) = Date.Parse(dr("tb1_NENDO")).ToString("yyyy/MM/dd")          '//年度
                    ERRCHK(2, OUTCNT) = dr("tb1_TCD")                                                '//都道府県コード
                    ERRCHK(3, OUTCNT) = dr("tb1_HCD")
                    ERRCHK(4, OUTCNT) = "給付別表Ｖ表（５）"                               '//帳表名称
                    ERRCHK(5, OUTCNT) = 5                                                    '//帳表番号
                    ERRCHK(7, OUTCNT) = "EV05002"                         '//エラーコード()
                    ' Total-versus-parts test for the first group: V_14 must equal V_15 + V_16 +
                    ' V_17. For example, 1,000 with parts 700, 200 and 100 gives ○, while parts
                    ' 700, 200 and 90 give ×.
                    ERRCHK(71, OUTCNT) = Val(dr("tb1_V_14")).ToString("#,0")                     '//入院計 , ①一部負担金に相当する額, ②食事療養標準負担額（③を除く）,③生活療養標準負担額
                    ERRCHK(135, OUTCNT) = Val(dr("tb1_V_15") + dr("tb1_V_16") + dr("tb1_V_17")).ToString("#,0")
                    ' The comparison uses the raw reader values, not the formatted strings, so the
                    ' mark does not depend on how slot 71 or 135 is displayed.
                    If dr("tb1_V_14") = (dr("tb1_V_15") + dr("tb1_V_16") + dr("tb1_V_17")) Then
                        ERRCHK(199, OUTCNT) = "○"
                    Else
                        ERRCHK(199, OUTCNT) = "×"
                    End If
                    ' Same test for V_25 against V_26 + V_27 + V_28, using slots 8, 72, 136 and
                    ' 200.
                    ERRCHK(8, OUTCNT) = "EV05003"                         '//エラーコード()
                    ERRCHK(72, OUTCNT) = Val(dr("tb1_V_25")).ToString("#,0")                     '//入院計 , ①一部負担金に相当する額, ②食事療養標準負担額（③を除く）,③生活療養標準負担額
                    ERRCHK(136, OUTCNT) = Val(dr("tb1_V_26") + dr("tb1_V_27") + dr("tb1_V_28")).ToString("#,0")
                    If dr("tb1_V_25") = (dr("tb1_V_26") + dr("tb1_V_27") + dr("tb1_V_28")) Then
                        ERRCHK(200, OUTCNT) = "○"
                    Else
                        ERRCHK(200, OUTCNT) = "×"
                    End If
                    ' Same test for V_36 against V_37 + V_38 + V_39, using slots 9, 73, 137 and
                    ' 201.
                    ERRCHK(9, OUTCNT) = "EV05004"                         '//エラーコード()
                    ERRCHK(73, OUTCNT) = Val(dr("tb1_V_36")).ToString("#,0")                     '//入院計 , ①一部負担金に相当する額, ②食事療養標準負担額（③を除く）,③生活療養標準負担額
                    ERRCHK(137, OUTCNT) = Val(dr("tb1_V_37") + dr("tb1_V_38") + dr("tb1_V_39")).ToString("#,0")
                    If dr("tb1_V_36") = (dr("tb1_V_37") + dr("tb1_V_38") + dr("tb1_V_39")) Then
                        ERRCHK(201, OUTCNT) = "○"
                    Else
                        ERRCHK(201, OUTCNT) = "×"
                    End If
                    ' Same test for V_47 against V_48 + V_49 + V_50, using slots 10, 74, 138 and
                    ' 202.
                    ERRCHK(10, OUTCNT) = "EV05005"                         '//エラーコード()
                    ERRCHK(74, OUTCNT) = Val(dr("tb1_V_47")).ToString("#,0")                     '//入院計 , ①一部負担金に相当する額, ②食事療養標準負担額（③を除く）,③生活療養標準負担額
                    ERRCHK(138, OUTCNT) = Val(dr("tb1_V_48") + dr("tb1_V_49") + dr("tb1_V_50")).ToString("#,0")
                    If dr("tb1_V_47") = (dr("tb1_V_48") + dr("tb1_V_49") + dr("tb1_V_50")) Then
                        ERRCHK(202, OUTCNT) = "○"
                    Else
                        ERRCHK(202, OUTCNT) = "×"
                    End If
                    ' Same test for V_301 against V_302 + V_303 + V_305, using slots 11, 75, 139
                    ' and 203.
                    ERRCHK(11, OUTCNT) = "EV05006"                         '//エラーコード()
                    ERRCHK(75, OUTCNT) = Val(dr("tb1_V_301")).ToString("#,0")                     '//入院計 , ①一部負担金に相当する額, ②食事療養標準負担額（③を除く）,③生活療養標準負担額
                    ERRCHK(139, OUTCNT) = Val(dr("tb1_V_302") + dr("tb1_V_303") + dr("tb1_V_305")).ToString("#,0")
                    If dr("tb1_V_301") = (dr("tb1_V_302") + dr("tb1_V_303") + dr("tb1_V_305")) Then
                        ERRCHK(203, OUTCNT) = "○"
                    Else
                        ERRCHK(203, OUTCNT) = "×"
                    End If
                    ' Same test for V_91 against V_92 + V_93 + V_94. The error-code slot jumps
                    ' from 11 to 14, so this test uses slots 14, 78, 142 and 206.
                    ERRCHK(14, OUTCNT) = "EV05009"                         '//エラーコード()
                    ERRCHK(78, OUTCNT) = Val(dr("tb1_V_91")).ToString("#,0")                     '//入院計 , ①一部負担金に相当する額, ②食事療養標準負担額（③を除く）,③生活療養標準負担額
                    ERRCHK(142, OUTCNT) = Val(dr("tb1_V_92") + dr("tb1_V_93") + dr("tb1_V_94")).ToString("#,0")
                    If dr("tb1_V_91") = (dr("tb1_V_92") + dr("tb1_V_93") + dr("tb1_V_94")) Then
                        ERRCHK(206, OUTCNT) = "○"
                    Else
                        ERRCHK(206, OUTCNT) = "×"
                    End If
                    ' Share test: the part must equal the truncated value of (this row's total −
                    ' the 区分 2/3 total) × 0.7 + the 区分 2/3 part. For example, V_14 = 10,001, 値1_1
                    ' = 4,000 and 値2_1 = 1,000 give 6,001 × 0.7 + 1,000 = 5,200.7, which truncates
                    ' to 5,200, so V_15 must be 5,200.
                    ERRCHK(18, OUTCNT) = "EV05013"                         '//エラーコード()
                    ERRCHK(82, OUTCNT) = Val(dr("tb1_V_15")).ToString("#,0")                     '//入院計 , tb1_V_15, 医科入院給付費, ② 一部負担金（入院）分　自己負担額,<=
                    ' Math.Truncate drops the fraction toward zero; it does not round. The same
                    ' expression is evaluated again on the next line for the mark, so the two
                    ' lines must be kept identical.
                    ERRCHK(146, OUTCNT) = Math.Truncate(Decimal.Parse((dr("tb1_V_14") - 値1_1) * 0.7 + 値2_1)).ToString("#,0")
                    If dr("tb1_V_15") = Math.Truncate(Decimal.Parse((dr("tb1_V_14") - 値1_1) * 0.7 + 値2_1)) Then
                        ERRCHK(210, OUTCNT) = "○"
                    Else
                        ERRCHK(210, OUTCNT) = "×"
                    End If
                    ' Share test for V_26, using V_25, 値3_1 (the 区分 2/3 sum of V_25) and 値1_2 (the
                    ' sum of V_26).
                    ERRCHK(19, OUTCNT) = "EV05014"                         '//エラーコード()
                    ERRCHK(83, OUTCNT) = Val(dr("tb1_V_26")).ToString("#,0")                     '//入院計 , tb1_V_15, 医科入院給付費, ③ 一部負担金（入院外）分　①当審査分,<=
                    ERRCHK(147, OUTCNT) = Math.Truncate(Decimal.Parse((dr("tb1_V_25") - 値3_1) * 0.7 + 値1_2)).ToString("#,0")
                    If dr("tb1_V_26") = Math.Truncate(Decimal.Parse((dr("tb1_V_25") - 値3_1) * 0.7 + 値1_2)) Then
                        ERRCHK(211, OUTCNT) = "○"
                    Else
                        ERRCHK(211, OUTCNT) = "×"
                    End If
                    ' Share test for V_37, using V_36, 値2_2 (the 区分 2/3 sum of V_36) and 値3_2 (the
                    ' sum of V_37).
                    ERRCHK(20, OUTCNT) = "EV05015"                         '//エラーコード()
                    ERRCHK(84, OUTCNT) = Val(dr("tb1_V_37")).ToString("#,0")                     '//入院計 , tb1_V_15, 医科入院給付費, ④ 歯科一部負担金（入院外）分　①当審査分,<=
                    ERRCHK(148, OUTCNT) = Math.Truncate(Decimal.Parse((dr("tb1_V_36") - 値2_2) * 0.7 + 値3_2)).ToString("#,0")
                    If dr("tb1_V_37") = Math.Truncate(Decimal.Parse((dr("tb1_V_36") - 値2_2) * 0.7 + 値3_2)) Then
                        ERRCHK(212, OUTCNT) = "○"
                    Else
                        ERRCHK(212, OUTCNT) = "×"
                    End If
                    ' Share test for V_48, using V_47, 値1_3 (the 区分 2/3 sum of V_47) and 値2_3 (the
                    ' sum of V_48).
                    ERRCHK(21, OUTCNT) = "EV05016"                         '//エラーコード()
                    ERRCHK(85, OUTCNT) = Val(dr("tb1_V_48")).ToString("#,0")                     '//入院計 , tb1_V_15, 医科入院給付費, ⑥ 調剤一部負担金（入院外）　①当審査分 費用額,<=
                    ERRCHK(149, OUTCNT) = Math.Truncate(Decimal.Parse((dr("tb1_V_47") - 値1_3) * 0.7 + 値2_3)).ToString("#,0")
                    If dr("tb1_V_48") = Math.Truncate(Decimal.Parse((dr("tb1_V_47") - 値1_3) * 0.7 + 値2_3)) Then
                        ERRCHK(213, OUTCNT) = "○"
                    Else
                        ERRCHK(213, OUTCNT) = "×"
                    End If
                    ' Share test for V_302. Here 値3_3 holds the 区分 2/3 sum of V_301, and 分子 holds
                    ' the sum of V_302, not a ratio numerator.
                    ERRCHK(22, OUTCNT) = "EV05017"                         '//エラーコード()
                    ERRCHK(86, OUTCNT) = Val(dr("tb1_V_302")).ToString("#,0")                    '//入院外 , tb1_V_15, 食事・生活療養に係る給付費, 41 一部負担金　①当審査分,<=
                    ERRCHK(150, OUTCNT) = Math.Truncate(Decimal.Parse((dr("tb1_V_301") - 値3_3) * 0.7 + 分子)).ToString("#,0")
                    If dr("tb1_V_302") = Math.Truncate(Decimal.Parse((dr("tb1_V_301") - 値3_3) * 0.7 + 分子)) Then
                        ERRCHK(214, OUTCNT) = "○"
                    Else
                        ERRCHK(214, OUTCNT) = "×"
                    End If
                    ' Share test for V_92. 分母 holds the 区分 2/3 sum of V_91 and 標_生 holds the sum
                    ' of V_92, whatever their names suggest.
                    ERRCHK(23, OUTCNT) = "EV05018"                         '//エラーコード()
                    ERRCHK(87, OUTCNT) = Val(dr("tb1_V_92")).ToString("#,0")                    '//入院外 , tb1_V_15, 合併給付計, １ 一部負担金　①当審査分 ,<=
                    ERRCHK(151, OUTCNT) = Math.Truncate(Decimal.Parse((dr("tb1_V_91") - 分母) * 0.7 + 標_生)).ToString("#,0")
                    If dr("tb1_V_92") = Math.Truncate(Decimal.Parse((dr("tb1_V_91") - 分母) * 0.7 + 標_生)) Then
                        ERRCHK(215, OUTCNT) = "○"
                    Else
                        ERRCHK(215, OUTCNT) = "×"
                    End If
                    ' Count-versus-amount test: V_12 must not exceed V_16. Equal values pass, so 3
                    ' against 3 gives ○ and 4 against 3 gives ×.
                    ERRCHK(43, OUTCNT) = "EV05038"                         '//エラーコード()
                    ERRCHK(107, OUTCNT) = Val(dr("tb1_V_12")).ToString("#,0")                    '//入院計 ②一部負担金　　件　, 入院計 , tb1_V_16, ①一部負担金に相当する額,<=
                    ERRCHK(171, OUTCNT) = Val(dr("tb1_V_16")).ToString("#,0")
                    If dr("tb1_V_12") <= dr("tb1_V_16") Then
                        ERRCHK(235, OUTCNT) = "○"
                    Else
                        ERRCHK(235, OUTCNT) = "×"
                    End If
                    ' Same not-above test for V_23 against V_27.
                    ERRCHK(44, OUTCNT) = "EV05039"                         '//エラーコード()
                    ERRCHK(108, OUTCNT) = Val(dr("tb1_V_23")).ToString("#,0")                    '//入院計 ②一部負担金　　件　, 医科入院外, tb1_V_27, ②食事療養標準負担額（③を除く）,<=
                    ERRCHK(172, OUTCNT) = Val(dr("tb1_V_27")).ToString("#,0")
                    If dr("tb1_V_23") <= dr("tb1_V_27") Then
                        ERRCHK(236, OUTCNT) = "○"
                    Else
                        ERRCHK(236, OUTCNT) = "×"
                    End If
                    ' Same not-above test for V_34 against V_38.
                    ERRCHK(45, OUTCNT) = "EV05040"                         '//エラーコード()
                    ERRCHK(109, OUTCNT) = Val(dr("tb1_V_34")).ToString("#,0")                    '//入院計 ②一部負担金　　件　, 歯科入院外, tb1_V_38, ②食事療養標準負担額（③を除く）,<=
                    ERRCHK(173, OUTCNT) = Val(dr("tb1_V_38")).ToString("#,0")
                    If dr("tb1_V_34") <= dr("tb1_V_38") Then
                        ERRCHK(237, OUTCNT) = "○"
                    Else
                        ERRCHK(237, OUTCNT) = "×"
                    End If
                    ' Only this test depends on the year, and the branch is chosen below.
                    ERRCHK(46, OUTCNT) = "EV05041"                         '//エラーコード()
                    ERRCHK(110, OUTCNT) = Val(dr("tb1_V_45")).ToString("#,0")                    '//入院計 ②一部負担金　　件　, 調剤, tb1_V_49, ②　食事療養標準負担額（③を除く）,<=
                    ERRCHK(174, OUTCNT) = Val(dr("tb1_V_49")).ToString("#,0")
                    ' Both sides are eight-digit yyyyMMdd strings, so string order matches date
                    ' order. A year dated 2010/04/01 gives "20100401", which is below "20110101",
                    ' so the stricter equality rule applies.
                    If ERRDATE.ToString("yyyyMMdd") >= "20110101" Then
                        If dr("tb1_V_45") <= dr("tb1_V_49") Then
                            ERRCHK(238, OUTCNT) = "○"
                        Else
                            ERRCHK(238, OUTCNT) = "×"
                        End If
                    Else
                        ' Before that date the count and the amount must match exactly, so 2
                        ' against 3 is marked ×.
                        If dr("tb1_V_45") = dr("tb1_V_49") Then
                            ERRCHK(238, OUTCNT) = "○"
                        Else
                            ERRCHK(238, OUTCNT) = "×"
                        End If
                    End If

                    ' Not-above test for V_300 against V_303, using slots 47, 111, 175 and 239.
                    ERRCHK(47, OUTCNT) = "EV05042"                         '//エラーコード()
                    ERRCHK(111, OUTCNT) = Val(dr("tb1_V_300")).ToString("#,0")                   '//入院計 ②　一部負担金件　　　 , 生活療養, tb1_V_303, ①一部負担金に相当する額,<=
                    ERRCHK(175, OUTCNT) = Val(dr("tb1_V_303")).ToString("#,0")
                    If dr("tb1_V_300") <= dr("tb1_V_303") Then
                        ERRCHK(239, OUTCNT) = "○"
                    Else
                        ERRCHK(239, OUTCNT) = "×"
                    End If
                    ' Not-above test for V_89 against V_93. The error-code slot jumps from 47 to
                    ' 50, so this test uses slots 50, 114, 178 and 242.
                    ERRCHK(50, OUTCNT) = "EV05045"                          '//エラーコード()
                    ERRCHK(114, OUTCNT) = Val(dr("tb1_V_89")).ToString("#,0")                    '//入院計 ②一部負担金　　件　, 入院時食事療養費, tb1_V_93, ②　食事療養標準負担額（③を除く）,<=
                    ERRCHK(178, OUTCNT) = Val(dr("tb1_V_93")).ToString("#,0")
                    If dr("tb1_V_89") <= dr("tb1_V_93") Then
                        ERRCHK(242, OUTCNT) = "○"
                    Else
                        ERRCHK(242, OUTCNT) = "×"
                    End If

                End While
            End If
            ' On success the reader is disposed here and cleared, so the Finally block skips a
            ' second dispose.
            dr.Dispose()
            dr = Nothing
            ' Returning from inside the Try still runs the Finally block first. The initial False
            ' result is only replaced by this True on success; on failure the function throws
            ' instead of returning.
            Return True

        Catch ex As Exception
            ' The original exception is kept as InnerException, and the method name in the message
            ' shows which check failed.
            Throw New Exception("別VCHK年55 " & ex.Message, ex)
        Finally
            ' This only fires when the success path did not clear the reader, meaning an exception
            ' was raised after the query opened it.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
    End Function
End Class
End Namespace
