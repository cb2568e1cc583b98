' Reads the yearly 別表U年 rows for one year and two numeric keys, left-joined to one NENC05 amount,
' and runs a fixed series of cross-footing checks on each row. Each row read adds one column to
' the shared ERRCHK grid, after the shared OUTCNT counter is raised. That column holds the row
' keys, a check code per check, the two compared amounts formatted with thousands separators, and
' a ○ or × verdict. Option Strict Off lets the sums and comparisons work directly on the reader's
' Object values, with their types resolved at run time. Callers read the outcome from ERRCHK and
' OUTCNT; the Boolean result is True whenever the loop completes, and failures surface as
' exceptions instead.
Option Strict Off
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Math
Imports KLTAN13

Namespace KLTAN13
Partial Public Class ClsCheckTan

    ''' <summary>
    ''' Takes the year as text and the two keys as integers, and filters 別表U年 on NENDO, TCD and HCD.
    ''' It returns True after every matching row has been checked, or throws; no path returns False
    ''' to the caller.
    ''' </summary>
    Public Function 別UCHK年01(ByVal gﾈﾝﾄﾞ As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer) As Boolean

        Dim dataReader As OdbcDataReader = Nothing
        Dim strSQL As String = ""

        ' Every selected column gets a tb1_ or tb2_ alias, and the loop below reads values only
        ' through these alias names, so a renamed alias must be renamed in both places.
        strSQL = "SELECT "
        strSQL += " tb1.NENDO   As tb1_NENDO"
        strSQL += ", tb1.TUKI   As tb1_TUKI"
        strSQL += ", tb1.TCD    As tb1_TCD"
        strSQL += ", tb1.HCD    As tb1_HCD"
        strSQL += ", tb1.U_1 As tb1_U_1"
        strSQL += ", tb1.U_2 As tb1_U_2"
        strSQL += ", tb1.U_5 As tb1_U_5"
        strSQL += ", tb1.U_26 As tb1_U_26"
        strSQL += ", tb1.U_27 As tb1_U_27"
        strSQL += ", tb1.U_30 As tb1_U_30"
        strSQL += ", tb1.U_31 As tb1_U_31"
        strSQL += ", tb1.U_32 As tb1_U_32"
        strSQL += ", tb1.U_35 As tb1_U_35"
        strSQL += ", tb1.U_36 As tb1_U_36"
        strSQL += ", tb1.U_37 As tb1_U_37"
        strSQL += ", tb1.U_40 As tb1_U_40"
        strSQL += ", tb1.U_41 As tb1_U_41"
        strSQL += ", tb1.U_42 As tb1_U_42"
        strSQL += ", tb1.U_45 As tb1_U_45"
        strSQL += ", tb1.U_46 As tb1_U_46"
        strSQL += ", tb1.U_47 As tb1_U_47"
        strSQL += ", tb1.U_50 As tb1_U_50"
        strSQL += ", tb1.U_51 As tb1_U_51"
        strSQL += ", tb1.U_55 As tb1_U_55"
        strSQL += ", tb1.U_56 As tb1_U_56"
        strSQL += ", tb1.U_60 As tb1_U_60"
        strSQL += ", tb1.U_71 As tb1_U_71"
        strSQL += ", tb1.U_72 As tb1_U_72"
        strSQL += ", tb1.U_75 As tb1_U_75"
        strSQL += ", tb1.U_3 As tb1_U_3"
        strSQL += ", tb1.U_4 As tb1_U_4"
        strSQL += ", tb1.U_28 As tb1_U_28"
        strSQL += ", tb1.U_29 As tb1_U_29"
        strSQL += ", tb1.U_33 As tb1_U_33"
        strSQL += ", tb1.U_34 As tb1_U_34"
        strSQL += ", tb1.U_38 As tb1_U_38"
        strSQL += ", tb1.U_39 As tb1_U_39"
        strSQL += ", tb1.U_43 As tb1_U_43"
        strSQL += ", tb1.U_44 As tb1_U_44"
        strSQL += ", tb1.U_48 As tb1_U_48"
        strSQL += ", tb1.U_49 As tb1_U_49"
        strSQL += ", tb1.U_73 As tb1_U_73"
        strSQL += ", tb1.U_74 As tb1_U_74"
        strSQL += ", tb1.U_91 As tb1_U_91"
        strSQL += ", tb1.U_21 As tb1_U_21"
        strSQL += ", tb1.U_61 As tb1_U_61"
        strSQL += ", tb1.U_66 As tb1_U_66"
        strSQL += ", tb1.U_81 As tb1_U_81"
        strSQL += ", tb1.U_92 As tb1_U_92"
        strSQL += ", tb1.U_82 As tb1_U_82"
        strSQL += ", tb1.U_93 As tb1_U_93"
        strSQL += ", tb1.U_83 As tb1_U_83"
        strSQL += ", tb1.U_94 As tb1_U_94"
        strSQL += ", tb1.U_84 As tb1_U_84"
        strSQL += ", tb1.U_95 As tb1_U_95"
        strSQL += ", tb1.U_85 As tb1_U_85"

        ' N0C598 is the one NENC05 column used, and it feeds only check EU00001.
        strSQL += ", tb2.N0C598 As tb2_N0C598"
        strSQL += " FROM 別表U年 As tb1 "
        ' The LEFT JOIN keeps every 別表U年 row even when NENC05 has no matching year and keys;
        ' tb2_N0C598 is then null. If several NENC05 rows matched, the 別表U年 row would come back
        ' once per match, and each copy would get its own result column.
        strSQL += " LEFT JOIN NENC05 As tb2"
        strSQL += " ON(tb2.NENDO=tb1.NENDO AND tb2.TCD=tb1.TCD AND tb2.HCD=tb1.HCD)"
        ' Single quotes in the year are doubled, so an apostrophe stays inside the quoted SQL
        ' literal. The two keys are numeric and go in unquoted through ToString.
        strSQL += " where tb1.NENDO='" & Replace(gﾈﾝﾄﾞ, "'", "''") & "' AND tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " AND tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString

        別UCHK年01 = False

        Try
            ' The reader comes from dbj.ExecuteSql2. Everything up to the end of the loop runs
            ' inside Try, so a failure on any row is wrapped and rethrown below.
            dataReader = dbj.ExecuteSql2(strSQL)
            With dataReader

                ' With no rows, nothing is appended, OUTCNT keeps its value, and the method still
                ' returns True.
                If .HasRows = True Then
                    Do Until .Read = False

                        Dim w_nendo As Date = .Item("tb1_NENDO")

                        ' Both slots start as "0", so Val gives 0 when the join found nothing.
                        ' Only slot 0 is read afterwards.
                        Dim w_一時波等繰入金2(1) As String
                        '0 --> 一時波等繰入金
                        For w_i As Integer = 0 To 1
                            w_一時波等繰入金2(w_i) = "0"
                        Next w_i

                        ' Only a non-null tb2_N0C598 replaces the "0" default. Val then turns
                        ' either value into a number for the EU00001 comparison.
                        If .HasRows AndAlso IsDBNull(.Item("tb2_N0C598")) = False Then
                            w_一時波等繰入金2(0) = .Item("tb2_N0C598")
                        End If

                        '一時波等繰入金※公立病院②
                        Dim 一時波等繰入金合計 As Decimal = Val(w_一時波等繰入金2(0)) + 0

                        'エラー用配列
                        OUTCNT = OUTCNT + 1
                        ' The counter is raised before the grid grows, so this method never writes
                        ' column 0. For example, if OUTCNT is 0 on entry, two rows fill columns 1
                        ' and 2. ReDim Preserve can resize only the last dimension, so any
                        ' existing ERRCHK must already have a first dimension of 400, or the ReDim
                        ' fails.
                        ReDim Preserve ERRCHK(400, OUTCNT)

                        ' Rows 0 to 3 carry the row's identity: the year and month as yyyy/MM/dd
                        ' text, with an empty string when TUKI is null, then the two keys.
                        ERRCHK(0, OUTCNT) = DateTime.Parse(.Item("tb1_NENDO")).ToString("yyyy/MM/dd")
                        If IsDBNull(.Item("tb1_TUKI")) = False Then
                            ERRCHK(1, OUTCNT) = DateTime.Parse(.Item("tb1_TUKI")).ToString("yyyy/MM/dd")
                        Else
                            ERRCHK(1, OUTCNT) = ""
                        End If
                        ERRCHK(2, OUTCNT) = .Item("tb1_TCD")
                        ERRCHK(3, OUTCNT) = .Item("tb1_HCD")

                        ' Rows 4 and 5 get the same fixed values in every column this method
                        ' writes.
                        ERRCHK(4, OUTCNT) = "給付別表Ｕ表"
                        ERRCHK(5, OUTCNT) = 11
                        'エラー箇所
                        ERRCHK(6, OUTCNT) = "EU00001"

                        ' The grid follows a fixed layout. A check whose code sits in row k has
                        ' its left-hand amount in row k+64, its right-hand amount in row k+128 and
                        ' its verdict in row k+192. For example, code row 6 pairs with rows 70,
                        ' 134 and 198. A new check must keep these offsets. "#,0" adds group
                        ' separators and drops decimals, so 1234567 prints as 1,234,567.
                        ERRCHK(70, OUTCNT) = Val(.Item("tb1_U_1")).ToString("#,0")
                        '一時波等繰入金の合計額との記載があることを確認する
                        ERRCHK(134, OUTCNT) = (一時波等繰入金合計).ToString("#,0")
                        ERRCHK(134, OUTCNT) = Val(一時波等繰入金合計).ToString("#,0")

                        'チェック文
                        ERRCHK(198, OUTCNT) = If(.Item("tb1_U_1") = 一時波等繰入金合計, "○", "×")

                        ' EU00002 passes when U_1 is at least U_2 plus U_5. For example, with
                        ' U_1=1000, U_2=600 and U_5=300, row 135 shows 900 and row 199 shows ○.
                        ' With U_5=500 the sum is 1100 and the verdict becomes ×. Most of the
                        ' checks below use this same "total ≥ sum of parts" pattern.
                        ERRCHK(7, OUTCNT) = "EU00002"

                        ERRCHK(71, OUTCNT) = Val(.Item("tb1_U_1")).ToString("#,0")
                        '保険者の側面に記載された一時波等繰入金を含む繰入額の一時波等繰入金）と、手引き及び別表④－年（別表Ｖ）のそれとの照合を行う。
                        '（別表Ｕ‐年（別表Ｕ）3 = 別表④－年（別表Ｖ）24 ）
                        ERRCHK(135, OUTCNT) = Val(.Item("tb1_U_2") + .Item("tb1_U_5")).ToString("#,0")
                        'チェック文
                        ERRCHK(199, OUTCNT) = If(.Item("tb1_U_1") >= .Item("tb1_U_2") + .Item("tb1_U_5"), "○", "×")

                        ' EU00003 to EU00007 apply the same test to the groups of five columns
                        ' starting at U_26, U_31, U_36, U_41 and U_46. In each group the first
                        ' column must cover the sum of the next column and the column three after
                        ' it.
                        ERRCHK(8, OUTCNT) = "EU00003"

                        ERRCHK(72, OUTCNT) = Val(.Item("tb1_U_26")).ToString("#,0")
                        '保険者の側面に記載された一時波等繰入金と日赤拠出金+後期一時波等繰入金）との照合を行う。
                        '（別表Ｕ‐年（別表Ｕ）28 = 別表④－年（別表Ｖ）25 ）
                        ERRCHK(136, OUTCNT) = Val(.Item("tb1_U_27") + .Item("tb1_U_30")).ToString("#,0")
                        'チェック文
                        ERRCHK(200, OUTCNT) = If(.Item("tb1_U_26") >= .Item("tb1_U_27") + .Item("tb1_U_30"), "○", "×")

                        ERRCHK(9, OUTCNT) = "EU00004"

                        ERRCHK(73, OUTCNT) = Val(.Item("tb1_U_31")).ToString("#,0")
                        '保険者の側面に記載された一時波等繰入金と特定健診・指導（一般分）との照合を行う。
                        '（別表Ｕ‐年（別表Ｕ）33 = 別表④－年（別表Ｖ）26 ）
                        ERRCHK(137, OUTCNT) = Val(.Item("tb1_U_32") + .Item("tb1_U_35")).ToString("#,0")
                        'チェック文
                        ERRCHK(201, OUTCNT) = If(.Item("tb1_U_31") >= .Item("tb1_U_32") + .Item("tb1_U_35"), "○", "×")

                        ERRCHK(10, OUTCNT) = "EU00005"

                        ERRCHK(74, OUTCNT) = Val(.Item("tb1_U_36")).ToString("#,0")
                        '保険者の側面に記載された一時波等繰入金と特定健診・指導（後期分）との照合を行う。
                        '（別表Ｕ‐年（別表Ｕ）38 = 別表④－年（別表Ｖ）27 ）
                        ERRCHK(138, OUTCNT) = Val(.Item("tb1_U_37") + .Item("tb1_U_40")).ToString("#,0")
                        'チェック文
                        ERRCHK(202, OUTCNT) = If(.Item("tb1_U_36") >= .Item("tb1_U_37") + .Item("tb1_U_40"), "○", "×")

                        ERRCHK(11, OUTCNT) = "EU00006"

                        ERRCHK(75, OUTCNT) = Val(.Item("tb1_U_41")).ToString("#,0")
                        '保険者の側面に記載された一時波等繰入金と特定健診・指導（後期分）との照合を行う。
                        '（別表Ｕ‐年（別表Ｕ）43 = 別表④－年（別表Ｖ）28 ）
                        ERRCHK(139, OUTCNT) = Val(.Item("tb1_U_42") + .Item("tb1_U_45")).ToString("#,0")
                        'チェック文
                        ERRCHK(203, OUTCNT) = If(.Item("tb1_U_41") >= .Item("tb1_U_42") + .Item("tb1_U_45"), "○", "×")

                        ERRCHK(12, OUTCNT) = "EU00007"

                        ERRCHK(76, OUTCNT) = Val(.Item("tb1_U_46")).ToString("#,0")
                        '保険者の側面に記載された一時波等繰入金と後期高齢者支援金相当額+退職者給付拠出金等）との照合を行う。
                        '（別表Ｕ‐年（別表Ｕ）48 = 別表④－年（別表Ｖ）29 ）
                        ERRCHK(140, OUTCNT) = Val(.Item("tb1_U_47") + .Item("tb1_U_50")).ToString("#,0")
                        'チェック文
                        ERRCHK(204, OUTCNT) = If(.Item("tb1_U_46") >= .Item("tb1_U_47") + .Item("tb1_U_50"), "○", "×")

                        ' EU00008 and EU00009 compare single columns rather than sums: U_51
                        ' against U_55, and U_56 against U_60.
                        ERRCHK(13, OUTCNT) = "EU00008"

                        ERRCHK(77, OUTCNT) = Val(.Item("tb1_U_51")).ToString("#,0")
                        '保険者の側面に記載された一時波等繰入金と内訳①後期高齢者支援金相当額（事務費を除く）τに計上した数との照合を行う。
                        '（別表Ｕ‐年（別表Ｕ）53 = 別表④－年（別表Ｖ）4 ）
                        ERRCHK(141, OUTCNT) = Val(.Item("tb1_U_55")).ToString("#,0")
                        'チェック文
                        ERRCHK(205, OUTCNT) = If(.Item("tb1_U_51") >= .Item("tb1_U_55"), "○", "×")

                        ERRCHK(14, OUTCNT) = "EU00009"

                        ERRCHK(78, OUTCNT) = Val(.Item("tb1_U_56")).ToString("#,0")
                        '保険者の側面に記載された一時波等繰入金と内訳②前期高齢者納付金（事務費を除く）に計上した額との照合を行う。
                        '（別表Ｕ‐年（別表Ｕ）58 = 別表④－年（別表Ｖ）5 ）
                        ERRCHK(142, OUTCNT) = Val(.Item("tb1_U_60")).ToString("#,0")
                        'チェック文
                        ERRCHK(206, OUTCNT) = If(.Item("tb1_U_56") >= .Item("tb1_U_60"), "○", "×")

                        ERRCHK(15, OUTCNT) = "EU00010"

                        ERRCHK(79, OUTCNT) = Val(.Item("tb1_U_71")).ToString("#,0")
                        '保険者の側面に記載された一時波等繰入金と退職者給付拠出金と退職被保険者等分（編入分に係る医療給付費分（現物給付分）に計上した額との照合を行う。
                        '（別表Ｕ‐年（別表Ｕ）73 = 別表④－年（別表Ｖ）9 ）
                        ERRCHK(143, OUTCNT) = Val(.Item("tb1_U_72") + .Item("tb1_U_75")).ToString("#,0")
                        'チェック文
                        ERRCHK(207, OUTCNT) = If(.Item("tb1_U_71") >= .Item("tb1_U_72") + .Item("tb1_U_75"), "○", "×")

                        ' EU00011 to EU00017 check second-level breakdowns. Each subtotal used in
                        ' an earlier check must cover its own two sub-items, for example U_2
                        ' against U_3+U_4 and U_72 against U_73+U_74.
                        ERRCHK(16, OUTCNT) = "EU00011"

                        ERRCHK(80, OUTCNT) = Val(.Item("tb1_U_2")).ToString("#,0")
                        '保険者の側面に記載された一時波等繰入金と内訳③償還額と内訳④その他に計上した額との照合を行う。
                        '（別表Ｕ‐年（別表Ｕ）5 = 別表④－年（別表Ｖ）6 ）
                        ERRCHK(144, OUTCNT) = Val(.Item("tb1_U_3") + .Item("tb1_U_4")).ToString("#,0")
                        'チェック文
                        ERRCHK(208, OUTCNT) = If(.Item("tb1_U_2") >= .Item("tb1_U_3") + .Item("tb1_U_4"), "○", "×")

                        ERRCHK(17, OUTCNT) = "EU00012"

                        ERRCHK(81, OUTCNT) = Val(.Item("tb1_U_27")).ToString("#,0")
                        '保険者の側面に記載された日赤拠出金と内訳①日赤拠出金_医療分と内訳②日赤拠出金_後期高齢分との照合を行う。
                        '（別表Ｕ‐年（別表Ｕ）29 = 別表④－年（別表Ｖ）7 ）
                        ERRCHK(145, OUTCNT) = Val(.Item("tb1_U_28") + .Item("tb1_U_29")).ToString("#,0")
                        'チェック文
                        ERRCHK(209, OUTCNT) = If(.Item("tb1_U_27") >= .Item("tb1_U_28") + .Item("tb1_U_29"), "○", "×")

                        ERRCHK(18, OUTCNT) = "EU00013"

                        ERRCHK(82, OUTCNT) = Val(.Item("tb1_U_32")).ToString("#,0")
                        '保険者の側面に記載された特定健診・指導（一般分）と内訳①保健事業費と内訳②事務費との照合を行う。
                        '（別表Ｕ‐年（別表Ｕ）34 = 別表④－年（別表Ｖ）10 ）
                        ERRCHK(146, OUTCNT) = Val(.Item("tb1_U_33") + .Item("tb1_U_34")).ToString("#,0")
                        'チェック文
                        ERRCHK(210, OUTCNT) = If(.Item("tb1_U_32") >= .Item("tb1_U_33") + .Item("tb1_U_34"), "○", "×")

                        ERRCHK(19, OUTCNT) = "EU00014"

                        ERRCHK(83, OUTCNT) = Val(.Item("tb1_U_37")).ToString("#,0")
                        '保険者の側面に記載された特定健診・指導（一般分）と内訳①保健事業費と内訳②事務費との照合を行う。
                        '（別表Ｕ‐年（別表Ｕ）39 = 別表④－年（別表Ｖ）11 ）
                        ERRCHK(147, OUTCNT) = Val(.Item("tb1_U_38") + .Item("tb1_U_39")).ToString("#,0")
                        'チェック文
                        ERRCHK(211, OUTCNT) = If(.Item("tb1_U_37") >= .Item("tb1_U_38") + .Item("tb1_U_39"), "○", "×")

                        ERRCHK(20, OUTCNT) = "EU00015"

                        ERRCHK(84, OUTCNT) = Val(.Item("tb1_U_42")).ToString("#,0")
                        '保険者の側面に記載された特定健診・指導（後期分）と内訳①保健事業費と内訳②事務費との照合を行う。
                        '（別表Ｕ‐年（別表Ｕ）44 = 別表④－年（別表Ｖ）12 ）
                        ERRCHK(148, OUTCNT) = Val(.Item("tb1_U_43") + .Item("tb1_U_44")).ToString("#,0")
                        'チェック文
                        ERRCHK(212, OUTCNT) = If(.Item("tb1_U_42") >= .Item("tb1_U_43") + .Item("tb1_U_44"), "○", "×")

                        ERRCHK(21, OUTCNT) = "EU00016"

                        ERRCHK(85, OUTCNT) = Val(.Item("tb1_U_47")).ToString("#,0")
                        '保険者の側面に記載された後期高齢者支援金相当額と内訳①保健事業費と内訳②事務費との照合を行う。
                        '（別表Ｕ‐年（別表Ｕ）49 = 別表④－年（別表Ｖ）13 ）
                        ERRCHK(149, OUTCNT) = Val(.Item("tb1_U_48") + .Item("tb1_U_49")).ToString("#,0")
                        'チェック文
                        ERRCHK(213, OUTCNT) = If(.Item("tb1_U_47") >= .Item("tb1_U_48") + .Item("tb1_U_49"), "○", "×")

                        ERRCHK(22, OUTCNT) = "EU00017"

                        'CHK18：別表Ｕ－年（別表Ｕ）と
                        ERRCHK(86, OUTCNT) = Val(.Item("tb1_U_72")).ToString("#,0")
                        '別表④－年（別表Ｖ）の一時波等繰入金（後期分）に計上した額との審査を行う。
                        '（別表Ｕ‐年（別表Ｕ）74 = 別表④－年（別表Ｖ）14 ）
                        ERRCHK(150, OUTCNT) = Val(.Item("tb1_U_73") + .Item("tb1_U_74")).ToString("#,0")
                        'チェック文
                        ERRCHK(214, OUTCNT) = If(.Item("tb1_U_72") >= .Item("tb1_U_73") + .Item("tb1_U_74"), "○", "×")

                        ' EU00028 to EU00032 use strict equality rather than ≥. Each annual total
                        ' U_91 to U_95 must equal the sum of the columns listed in its own check,
                        ' so a difference in either direction gives ×.
                        ERRCHK(23, OUTCNT) = "EU00028"

                        ERRCHK(87, OUTCNT) = Val(.Item("tb1_U_91")).ToString("#,0")
                        '別表④－年（別表Ｖ）の「11 一時波等繰入金　合計」と
                        '別表④－年（別表Ｖ）の４月分~3 月分給付額を集計した数との照合を行う。
                        '（別表Ｕ‐年（別表Ｕ）92 = 別表④－年（別表Ｖ）15,31,47,63,89,67,94,115,134,145 ）
                        ERRCHK(151, OUTCNT) = Val(.Item("tb1_U_21") + .Item("tb1_U_26") + .Item("tb1_U_31") + .Item("tb1_U_36") + .Item("tb1_U_41") + .Item("tb1_U_46") + .Item("tb1_U_51") + .Item("tb1_U_56") + .Item("tb1_U_61") + .Item("tb1_U_66") + .Item("tb1_U_71") + .Item("tb1_U_81")).ToString("#,0")
                        'チェック文
                        ERRCHK(215, OUTCNT) = If(.Item("tb1_U_91") = .Item("tb1_U_21") + .Item("tb1_U_26") + .Item("tb1_U_31") + .Item("tb1_U_36") + .Item("tb1_U_41") + .Item("tb1_U_46") + .Item("tb1_U_51") + .Item("tb1_U_56") + .Item("tb1_U_61") + .Item("tb1_U_66") + .Item("tb1_U_71") + .Item("tb1_U_81"), "○", "×")

                        ERRCHK(24, OUTCNT) = "EU00029"

                        ERRCHK(88, OUTCNT) = Val(.Item("tb1_U_92")).ToString("#,0")
                        '別表④－年（別表Ｖ）の「日赤拠出金_医療分」と
                        '別表④－年（別表Ｖ）の４月分~3 月分給付額を集計した数との照合を行う。
                        '（別表Ｕ‐年（別表Ｕ）93 = 別表④－年（別表Ｖ）16,32,48,68,104,122,137,148 ）
                        ERRCHK(152, OUTCNT) = Val(.Item("tb1_U_27") + .Item("tb1_U_32") + .Item("tb1_U_37") + .Item("tb1_U_42") + .Item("tb1_U_47") + .Item("tb1_U_72") + .Item("tb1_U_82")).ToString("#,0")
                        'チェック文
                        ERRCHK(216, OUTCNT) = If(.Item("tb1_U_92") = .Item("tb1_U_27") + .Item("tb1_U_32") + .Item("tb1_U_37") + .Item("tb1_U_42") + .Item("tb1_U_47") + .Item("tb1_U_72") + .Item("tb1_U_82"), "○", "×")

                        ERRCHK(25, OUTCNT) = "EU00030"

                        ERRCHK(89, OUTCNT) = Val(.Item("tb1_U_93")).ToString("#,0")
                        '別表④－年（別表Ｖ）の「日赤拠出金_後期高齢分」と
                        '別表④－年（別表Ｖ）の４月分~3 月分給付額を集計した数との照合を行う。
                        '（別表Ｕ‐年（別表Ｕ）94 = 別表④－年（別表Ｖ）17,33,49,69,105,123,138,149 ）
                        ERRCHK(153, OUTCNT) = Val(.Item("tb1_U_28") + .Item("tb1_U_33") + .Item("tb1_U_38") + .Item("tb1_U_43") + .Item("tb1_U_48") + .Item("tb1_U_73") + .Item("tb1_U_83")).ToString("#,0")
                        'チェック文
                        ERRCHK(217, OUTCNT) = If(.Item("tb1_U_93") = .Item("tb1_U_28") + .Item("tb1_U_33") + .Item("tb1_U_38") + .Item("tb1_U_43") + .Item("tb1_U_48") + .Item("tb1_U_73") + .Item("tb1_U_83"), "○", "×")

                        ' EU00031 and EU00032 follow the same equality pattern. EU00032 sums nine
                        ' columns, which include U_55 and U_60.
                        ERRCHK(26, OUTCNT) = "EU00031"

                        ERRCHK(90, OUTCNT) = Val(.Item("tb1_U_94")).ToString("#,0")
                        '別表④－年（別表Ｖ）の「日赤拠出金_その他分」と
                        '別表④－年（別表Ｖ）の４月分~3 月分給付額を集計した数との照合を行う。
                        '（別表Ｕ‐年（別表Ｕ）95 = 別表④－年（別表Ｖ）18,34,50,70,106,124,139,150 ）
                        ERRCHK(154, OUTCNT) = Val(.Item("tb1_U_29") + .Item("tb1_U_34") + .Item("tb1_U_39") + .Item("tb1_U_44") + .Item("tb1_U_49") + .Item("tb1_U_74") + .Item("tb1_U_84")).ToString("#,0")
                        'チェック文
                        ERRCHK(218, OUTCNT) = If(.Item("tb1_U_94") = .Item("tb1_U_29") + .Item("tb1_U_34") + .Item("tb1_U_39") + .Item("tb1_U_44") + .Item("tb1_U_49") + .Item("tb1_U_74") + .Item("tb1_U_84"), "○", "×")

                        ERRCHK(27, OUTCNT) = "EU00032"

                        ERRCHK(91, OUTCNT) = Val(.Item("tb1_U_95")).ToString("#,0")
                        '別表④－年（別表Ｖ）の「12 内訳④その他」と
                        '別表④－年（別表Ｖ）の４月分~3 月分給付額を集計した数との照合を行う。
                        '（別表Ｕ‐年（別表Ｕ）96 = 別表④－年（別表Ｖ）19,35,51,71,107,125,140,135 ）
                        ERRCHK(155, OUTCNT) = Val(.Item("tb1_U_30") + .Item("tb1_U_35") + .Item("tb1_U_40") + .Item("tb1_U_45") + .Item("tb1_U_50") + .Item("tb1_U_55") + .Item("tb1_U_60") + .Item("tb1_U_75") + .Item("tb1_U_85")).ToString("#,0")
                        'チェック文
                        ERRCHK(219, OUTCNT) = If(.Item("tb1_U_95") = .Item("tb1_U_30") + .Item("tb1_U_35") + .Item("tb1_U_40") + .Item("tb1_U_45") + .Item("tb1_U_50") + .Item("tb1_U_55") + .Item("tb1_U_60") + .Item("tb1_U_75") + .Item("tb1_U_85"), "○", "×")

                        ' EU00023 to EU00027 pair U_1..U_5 with U_91..U_95 in order. Each passes
                        ' when the first value is greater than or equal to the second, so equal
                        ' amounts give ○.
                        ERRCHK(28, OUTCNT) = "EU00023"

                        ERRCHK(92, OUTCNT) = Val(.Item("tb1_U_1")).ToString("#,0")
                        '別表④－年（別表Ｖ）の 一時波等繰入金　合計と
                        ERRCHK(156, OUTCNT) = Val(.Item("tb1_U_91")).ToString("#,0")
                        '別表④－年（別表Ｖ）の５月分～4 月分給付額を集計した数と一致（> ）していることを確認する。
                        '（別表Ｕ‐年（別表Ｕ）70 > 別表④－年（別表Ｖ）168,187,208,228,247,268,287,308,328,349,368,389 ）
                        ERRCHK(220, OUTCNT) = If(.Item("tb1_U_1") >= .Item("tb1_U_91"), "○", "×")

                        ERRCHK(29, OUTCNT) = "EU00024"

                        ERRCHK(93, OUTCNT) = Val(.Item("tb1_U_2")).ToString("#,0")
                        '別表④－年（別表Ｖ）の 日赤拠出金_医療分と別表④－年（別表Ｖ）の５月分～4 月分給付額を
                        ERRCHK(157, OUTCNT) = Val(.Item("tb1_U_92")).ToString("#,0")
                        '集計した数と一致（> ）していることを確認する。
                        'チェック文
                        ERRCHK(221, OUTCNT) = If(.Item("tb1_U_2") >= .Item("tb1_U_92"), "○", "×")

                        ERRCHK(30, OUTCNT) = "EU00025"

                        ERRCHK(94, OUTCNT) = Val(.Item("tb1_U_3")).ToString("#,0")
                        ERRCHK(158, OUTCNT) = Val(.Item("tb1_U_93")).ToString("#,0")
                        'チェック文
                        ERRCHK(222, OUTCNT) = If(.Item("tb1_U_3") >= .Item("tb1_U_93"), "○", "×")

                        ERRCHK(31, OUTCNT) = "EU00026"

                        ERRCHK(95, OUTCNT) = Val(.Item("tb1_U_4")).ToString("#,0")
                        ERRCHK(159, OUTCNT) = Val(.Item("tb1_U_94")).ToString("#,0")
                        'チェック文
                        ERRCHK(223, OUTCNT) = If(.Item("tb1_U_4") >= .Item("tb1_U_94"), "○", "×")

                        ERRCHK(32, OUTCNT) = "EU00027"

                        ERRCHK(96, OUTCNT) = Val(.Item("tb1_U_5")).ToString("#,0")
                        ERRCHK(160, OUTCNT) = Val(.Item("tb1_U_95")).ToString("#,0")
                        'チェック文
                        ERRCHK(224, OUTCNT) = If(.Item("tb1_U_5") >= .Item("tb1_U_95"), "○", "×")

                        ' EU00033 and EU00034 compare columns of this table only. U_81 must cover
                        ' U_82, and U_82 must cover U_83 plus U_84.
                        ERRCHK(33, OUTCNT) = "EU00033"

                        ERRCHK(97, OUTCNT) = Val(.Item("tb1_U_81")).ToString("#,0")
                        'CHK25 別表Ｕ－年（別表Ｕ）81 ≧ 別表Ｕ－年（別表Ｕ）82
                        ERRCHK(161, OUTCNT) = Val(.Item("tb1_U_82")).ToString("#,0")
                        'チェック文
                        ERRCHK(225, OUTCNT) = If(.Item("tb1_U_81") >= .Item("tb1_U_82"), "○", "×")

                        ERRCHK(34, OUTCNT) = "EU00034"

                        ERRCHK(98, OUTCNT) = Val(.Item("tb1_U_82")).ToString("#,0")
                        'CHK26 別表Ｕ－年（別表Ｕ）82 ≧ 別表Ｕ－年（別表Ｕ）83+別表Ｕ－年（別表Ｕ）84
                        ERRCHK(162, OUTCNT) = Val(.Item("tb1_U_83") + .Item("tb1_U_84")).ToString("#,0")
                        'チェック文
                        ERRCHK(226, OUTCNT) = If(.Item("tb1_U_82") >= .Item("tb1_U_83") + .Item("tb1_U_84"), "○", "×")

                    Loop
                End If
                ' On the normal path the reader is disposed here and then set to Nothing. The
                ' Finally block therefore disposes it only when an exception cut the loop short.
                .Dispose()
            End With
            dataReader = Nothing
            別UCHK年01 = True
        Catch ex As Exception
            ' The message is prefixed with the method name, and the original exception stays as
            ' InnerException. Any partly filled column for the failing row remains in ERRCHK, and
            ' OUTCNT stays raised.
            Throw New Exception("別UCHK年01 " & ex.Message, ex)

        Finally
            If dataReader IsNot Nothing Then
                dataReader.Dispose()
            End If

        End Try

    End Function


End Class
End Namespace
