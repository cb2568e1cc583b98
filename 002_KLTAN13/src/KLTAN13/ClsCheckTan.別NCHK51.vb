' Runs a consistency check over the rows of table 別表N with 区分=0 for one month, one TCD and one
' HCD, and records the result of every check for every row in the shared ERRCHK array. One query
' pulls each base row together with correlated sums over its sibling rows (区分 4 and/or 5) and two
' values from a left-joined GETUC0 row. For each row read, OUTCNT is incremented and a new ERRCHK
' column is filled with identifying fields, check codes, the value checked, the value it is
' compared to, and a ○/× result. ERRCHK and OUTCNT are class-level state that persists across
' calls, so each call appends columns after those already written.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class ClsCheckTan

    '-------------------------------------------------------------------------------
    '　機能：チェック関数（別表Ｎ表（１））
    '　引数：gﾈﾝﾄﾞ     - ローカルワーク(HANTEI)
    '      ：gﾈﾝｹﾞﾂ   - ローカルワーク(HANTEI)
    '      ：gﾄﾄﾞｳﾌｹﾝ - null
    '　戻値：True  - 正常
    '      ：False - 異常
    '　備考：
    '-------------------------------------------------------------------------------
    Function 別NCHK51(ByVal gﾈﾝﾄﾞ As String, _
                       ByVal gﾈﾝｹﾞﾂ As String, _
                       ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer, _
                       ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer) As Boolean

        ' Starts as Nothing so the Finally block can tell whether a reader was ever opened and
        ' still needs disposing.
        Dim myReader As OdbcDataReader = Nothing
        Dim strSQL As String = ""

        ' The SQL is built by concatenation. Each column gets a tb1_ alias because the loop reads
        ' values by these alias names, so any alias renamed here must also be renamed in the
        ' myReader("...") lookups below.
        strSQL = "SELECT "
        strSQL += " tb1.NENDO   As tb1_NENDO"
        strSQL += ", tb1.TUKI   As tb1_TUKI"
        strSQL += ", tb1.TCD    As tb1_TCD"
        strSQL += ", tb1.HCD    As tb1_HCD"
        strSQL += ", tb1.N_2    As tb1_N_2"
        strSQL += ", tb1.N_3    As tb1_N_3"
        strSQL += ", tb1.N_4    As tb1_N_4"
        strSQL += ", tb1.N_12   As tb1_N_12"
        strSQL += ", tb1.N_13   As tb1_N_13"
        strSQL += ", tb1.N_14   As tb1_N_14"
        strSQL += ", tb1.N_15   As tb1_N_15"
        strSQL += ", tb1.N_22   As tb1_N_22"
        strSQL += ", tb1.N_23   As tb1_N_23"
        strSQL += ", tb1.N_24   As tb1_N_24"
        strSQL += ", tb1.N_25   As tb1_N_25"
        strSQL += ", tb1.N_32   As tb1_N_32"
        strSQL += ", tb1.N_33   As tb1_N_33"
        strSQL += ", tb1.N_34   As tb1_N_34"
        strSQL += ", tb1.N_35   As tb1_N_35"
        strSQL += ", tb1.N_42   As tb1_N_42"
        strSQL += ", tb1.N_43   As tb1_N_43"
        strSQL += ", tb1.N_44   As tb1_N_44"
        strSQL += ", tb1.N_45   As tb1_N_45"
        strSQL += ", tb1.N_102  As tb1_N_102"
        strSQL += ", tb1.N_103  As tb1_N_103"
        strSQL += ", tb1.N_104  As tb1_N_104"
        strSQL += ", tb1.N_105  As tb1_N_105"
        strSQL += ", tb1.N_52   As tb1_N_52"
        strSQL += ", tb1.N_53   As tb1_N_53"
        strSQL += ", tb1.N_54   As tb1_N_54"
        strSQL += ", tb1.N_55   As tb1_N_55"
        strSQL += ", tb1.N_62   As tb1_N_62"
        strSQL += ", tb1.N_63   As tb1_N_63"
        strSQL += ", tb1.N_64   As tb1_N_64"
        strSQL += ", tb1.N_65   As tb1_N_65"
        strSQL += ", tb1.N_82   As tb1_N_82"
        strSQL += ", tb1.N_83   As tb1_N_83"
        strSQL += ", tb1.N_84   As tb1_N_84"
        strSQL += ", tb1.N_85   As tb1_N_85"
        strSQL += ", tb1.N_112  As tb1_N_112"
        strSQL += ", tb1.N_113  As tb1_N_113"
        strSQL += ", tb1.N_114  As tb1_N_114"
        strSQL += ", tb1.N_115  As tb1_N_115"
        strSQL += ", tb1.N_41A  As tb1_N_41A"
        strSQL += ", tb1.N_42A  As tb1_N_42A"
        strSQL += ", tb1.N_43A  As tb1_N_43A"
        strSQL += ", tb1.N_44A  As tb1_N_44A"
        strSQL += ", tb1.N_45A  As tb1_N_45A"
        strSQL += ", tb1.N_46A  As tb1_N_46A"
        strSQL += ", tb1.N_47A  As tb1_N_47A"
        strSQL += ", tb1.N_48A  As tb1_N_48A"
        strSQL += ", tb1.N_62A  As tb1_N_62A"
        strSQL += ", tb1.N_61A  As tb1_N_61A"
        strSQL += ", tb1.N_5    As tb1_N_5"
        strSQL += ", tb1.N_111  As tb1_N_111"
        strSQL += ", tb1.N_63A  As tb1_N_63A"
        strSQL += ", tb1.N_64A  As tb1_N_64A"
        ' Correlated subqueries sum one column over the other rows that share this row's NENDO,
        ' TUKI, TCD and HCD and have 区分 4 or 5. When there are no such rows, SUM yields NULL,
        ' which the loop treats as 0.
        strSQL += ", (SELECT SUM(N_12)  FROM 別表N WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_N_12"
        strSQL += ", (SELECT SUM(N_22)  FROM 別表N WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_N_22"
        strSQL += ", (SELECT SUM(N_32)  FROM 別表N WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_N_32"
        strSQL += ", (SELECT SUM(N_42)  FROM 別表N WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_N_42"
        strSQL += ", (SELECT SUM(N_102) FROM 別表N WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_N_102"
        strSQL += ", (SELECT SUM(N_82)  FROM 別表N WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_N_82"
        strSQL += ", (SELECT SUM(N_112) FROM 別表N WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_N_112"
        ' These two sums (N_62 and N_52) cover 区分=4 only, unlike the 区分 4-or-5 sums above. They
        ' feed checks EN01018 and EN01032.
        strSQL += ", (SELECT SUM(N_62)  FROM 別表N WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4)) As tb3_N_62"
        strSQL += ", (SELECT SUM(N_52)  FROM 別表N WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4)) As tb3_N_52"
        ' These come from the joined GETUC0 row and are DBNull when no GETUC0 row matches the key.
        strSQL += ", tb4.G0C110 As tb4_G0C110"
        strSQL += ", tb4.G0C112 As tb4_G0C112"
        ' This sum covers 区分=5 only and feeds check EN01047.
        strSQL += ", (SELECT SUM(N_61A) FROM 別表N WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=5)) As tb5_N_61A"
        strSQL += " FROM 別表N As tb1 "
        ' A LEFT JOIN keeps every 別表N base row even when GETUC0 has no row for the same NENDO,
        ' TUKI, TCD and HCD.
        strSQL += "      LEFT JOIN GETUC0 As tb4"
        strSQL += "        ON(tb4.NENDO=tb1.NENDO AND tb4.TUKI=tb1.TUKI AND tb4.TCD=tb1.TCD AND tb4.HCD=tb1.HCD)"
        ' Single quotes in the month text are doubled so the value stays inside its SQL literal.
        ' TCD and HCD are Integers and are appended as digits. Only 区分=0 rows are returned; their
        ' 区分 4/5 siblings are reached only through the subqueries.
        strSQL += " WHERE tb1.TUKI='" & Replace(gﾈﾝｹﾞﾂ, "'", "''") & "' AND tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " AND tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " AND tb1.区分=0 "

        '-- 2015.02.27 ROUNDDOWN => Truncate COBOL=ROUNDDOWN / VB=Fix(Truncate) -----

        '戻り値
        別NCHK51 = False

        ' The return value is set to False before this block and to True only after it. Any
        ' failure is rethrown as an exception, so a caller that gets a return value always gets
        ' True.
        Try

            '別表Ｎの合計を求める
            myReader = dbj.ExecuteSql2(strSQL)    'SQL実行

            ' With no matching rows, nothing is appended to ERRCHK and OUTCNT is left unchanged.
            If myReader.HasRows Then

                ' Each base row gets exactly one new ERRCHK column. A column is written whether
                ' its checks pass or fail, because the ○/× marks carry the outcome.
                Do Until myReader.Read = False

                    '年度
                    Dim wNENDO As Date = CDate(myReader("tb1_NENDO"))
                    '作成時用
                    Dim wDATA(12) As String
                    ' These hold the subquery sums used by the "value must be at least the sibling
                    ' total" checks.
                    Dim wN_12AS, wN_22AS, wN_32AS, wN_42AS, wN_102AS, wN_62HS, wN_52HS, wN_82AS, wN_112AS, wN_61AS As Decimal
                    ' Every slot defaults to "0" so that a NULL sum or a missing GETUC0 value
                    ' takes part in the checks as zero.
                    For wI As Integer = 0 To 12
                        wDATA(wI) = "0"
                    Next

                    'データがある場合
                    If myReader.HasRows Then
                        'もし、nullではなかったら設定する
                        If IsDBNull(myReader("tb2_N_12")) = False Then
                            ' Each non-null sum is copied as text into its wDATA slot. A null sum
                            ' leaves the "0" default in place.
                            wDATA(0) = CStr(myReader("tb2_N_12"))
                        End If
                        If IsDBNull(myReader("tb2_N_22")) = False Then
                            wDATA(1) = CStr(myReader("tb2_N_22"))
                        End If
                        If IsDBNull(myReader("tb2_N_32")) = False Then
                            wDATA(2) = CStr(myReader("tb2_N_32"))
                        End If
                        If IsDBNull(myReader("tb2_N_42")) = False Then
                            wDATA(3) = CStr(myReader("tb2_N_42"))
                        End If
                        If IsDBNull(myReader("tb2_N_102")) = False Then
                            wDATA(4) = CStr(myReader("tb2_N_102"))
                        End If
                        If IsDBNull(myReader("tb2_N_82")) = False Then
                            wDATA(5) = CStr(myReader("tb2_N_82"))
                        End If
                        If IsDBNull(myReader("tb2_N_112")) = False Then
                            wDATA(6) = CStr(myReader("tb2_N_112"))
                        End If
                        If IsDBNull(myReader("tb3_N_62")) = False Then
                            wDATA(7) = CStr(myReader("tb3_N_62"))
                        End If
                        If IsDBNull(myReader("tb3_N_52")) = False Then
                            wDATA(8) = CStr(myReader("tb3_N_52"))
                        End If
                        ' Slots 9 and 10 stay "0" when the left join found no GETUC0 row. In that
                        ' case EN01044 and EN01045 require N_111 and N_112 to be zero.
                        If IsDBNull(myReader("tb4_G0C110")) = False Then
                            wDATA(9) = CStr(myReader("tb4_G0C110"))
                        End If
                        If IsDBNull(myReader("tb4_G0C112")) = False Then
                            wDATA(10) = CStr(myReader("tb4_G0C112"))
                        End If
                        If IsDBNull(myReader("tb5_N_61A")) = False Then
                            wDATA(11) = CStr(myReader("tb5_N_61A"))
                        End If
                    End If

                    ' Val turns each slot back into a number for the Decimal variables. The slot
                    ' order does not follow the variable order: slots 7 and 8 hold the N_62 and
                    ' N_52 sums, while slots 5 and 6 hold N_82 and N_112.
                    wN_12AS = Val(wDATA(0))
                    wN_22AS = Val(wDATA(1))
                    wN_32AS = Val(wDATA(2))
                    wN_42AS = Val(wDATA(3))
                    wN_102AS = Val(wDATA(4))
                    wN_62HS = Val(wDATA(7))
                    wN_52HS = Val(wDATA(8))
                    wN_82AS = Val(wDATA(5))
                    wN_112AS = Val(wDATA(6))
                    Dim wN_110 As Decimal = Val(wDATA(9))
                    Dim wN_112 As Decimal = Val(wDATA(10))
                    wN_61AS = Val(wDATA(11))

                    'エラーの場合
                    OUTCNT += 1
                    ' Grows ERRCHK by one column for this row and keeps the existing columns.
                    ' Because ReDim Preserve can only change the last dimension, the first bound
                    ' must stay 400 everywhere ERRCHK is resized.
                    ReDim Preserve ERRCHK(400, OUTCNT)
                    ' NENDO is read as text and reformatted as a yyyy/MM/dd date string. Unlike
                    ' TUKI below, it is not null-checked.
                    ERRCHK(0, OUTCNT) = DateTime.Parse(CStr(myReader("tb1_NENDO"))).ToString("yyyy/MM/dd")

                    ' A null month is stored as an empty string rather than a date.
                    If IsDBNull(myReader("tb1_TUKI")) = False Then
                        ERRCHK(1, OUTCNT) = DateTime.Parse(CStr(myReader("tb1_TUKI"))).ToString("yyyy/MM/dd")
                    Else
                        ERRCHK(1, OUTCNT) = ""
                    End If
                    ' Slots 0 to 5 identify the row and the table being checked. Check data starts
                    ' at slot 6.
                    ERRCHK(2, OUTCNT) = CStr(myReader("tb1_TCD"))
                    ERRCHK(3, OUTCNT) = CStr(myReader("tb1_HCD"))
                    ERRCHK(4, OUTCNT) = "給付別表Ｎ表（１）"
                    ERRCHK(5, OUTCNT) = CStr(11)
                    ' Each check uses four slots in the same column: its code at slot k, the value
                    ' checked at k+64, the value it is compared to at k+128, and ○ or × at k+192.
                    ' For example, EN01001 uses slots 6, 70, 134 and 198.
                    ERRCHK(6, OUTCNT) = "EN01001"
                    ERRCHK(70, OUTCNT) = Val(myReader("tb1_N_2")).ToString("#,0")
                    ERRCHK(134, OUTCNT) = Val(myReader("tb1_N_3") + myReader("tb1_N_4")).ToString("#,0")
                    ' ○ means the total N_2 equals the sum of its parts N_3 and N_4. Otherwise ×
                    ' is stored.
                    ERRCHK(198, OUTCNT) = If(myReader("tb1_N_2") = myReader("tb1_N_3") + myReader("tb1_N_4"), "○", "×")

                    ERRCHK(7, OUTCNT) = "EN01002"
                    ' EN01002 to EN01012 repeat the same pattern: a total must equal the sum of
                    ' three component fields. For example, N_12 = 100 with N_13 = 50, N_14 = 30
                    ' and N_15 = 20 gives ○.
                    ERRCHK(71, OUTCNT) = Val(myReader("tb1_N_12")).ToString("#,0")
                    ERRCHK(135, OUTCNT) = Val(myReader("tb1_N_13") + myReader("tb1_N_14") + myReader("tb1_N_15")).ToString("#,0")
                    ERRCHK(199, OUTCNT) = If(myReader("tb1_N_12") = myReader("tb1_N_13") + myReader("tb1_N_14") + myReader("tb1_N_15"), "○", "×")
                    ERRCHK(8, OUTCNT) = "EN01003"
                    ERRCHK(72, OUTCNT) = Val(myReader("tb1_N_22")).ToString("#,0")
                    ERRCHK(136, OUTCNT) = Val(myReader("tb1_N_23") + myReader("tb1_N_24") + myReader("tb1_N_25")).ToString("#,0")
                    ERRCHK(200, OUTCNT) = If(myReader("tb1_N_22") = myReader("tb1_N_23") + myReader("tb1_N_24") + myReader("tb1_N_25"), "○", "×")
                    ERRCHK(9, OUTCNT) = "EN01004"
                    ERRCHK(73, OUTCNT) = Val(myReader("tb1_N_32")).ToString("#,0")
                    ERRCHK(137, OUTCNT) = Val(myReader("tb1_N_33") + myReader("tb1_N_34") + myReader("tb1_N_35")).ToString("#,0")
                    ERRCHK(201, OUTCNT) = If(myReader("tb1_N_32") = myReader("tb1_N_33") + myReader("tb1_N_34") + myReader("tb1_N_35"), "○", "×")
                    ERRCHK(10, OUTCNT) = "EN01005"
                    ERRCHK(74, OUTCNT) = Val(myReader("tb1_N_42")).ToString("#,0")
                    ERRCHK(138, OUTCNT) = Val(myReader("tb1_N_43") + myReader("tb1_N_44") + myReader("tb1_N_45")).ToString("#,0")
                    ERRCHK(202, OUTCNT) = If(myReader("tb1_N_42") = myReader("tb1_N_43") + myReader("tb1_N_44") + myReader("tb1_N_45"), "○", "×")
                    ERRCHK(11, OUTCNT) = "EN01006"
                    ERRCHK(75, OUTCNT) = Val(myReader("tb1_N_102")).ToString("#,0")
                    ERRCHK(139, OUTCNT) = Val(myReader("tb1_N_103") + myReader("tb1_N_104") + myReader("tb1_N_105")).ToString("#,0")
                    ERRCHK(203, OUTCNT) = If(myReader("tb1_N_102") = myReader("tb1_N_103") + myReader("tb1_N_104") + myReader("tb1_N_105"), "○", "×")
                    ERRCHK(12, OUTCNT) = "EN01007"
                    ERRCHK(76, OUTCNT) = Val(myReader("tb1_N_52")).ToString("#,0")
                    ERRCHK(140, OUTCNT) = Val(myReader("tb1_N_53") + myReader("tb1_N_54") + myReader("tb1_N_55")).ToString("#,0")
                    ERRCHK(204, OUTCNT) = If(myReader("tb1_N_52") = myReader("tb1_N_53") + myReader("tb1_N_54") + myReader("tb1_N_55"), "○", "×")
                    ERRCHK(13, OUTCNT) = "EN01008"
                    ERRCHK(77, OUTCNT) = Val(myReader("tb1_N_62")).ToString("#,0")
                    ERRCHK(141, OUTCNT) = Val(myReader("tb1_N_63") + myReader("tb1_N_64") + myReader("tb1_N_65")).ToString("#,0")
                    ERRCHK(205, OUTCNT) = If(myReader("tb1_N_62") = myReader("tb1_N_63") + myReader("tb1_N_64") + myReader("tb1_N_65"), "○", "×")
                    ERRCHK(14, OUTCNT) = "EN01009"
                    ERRCHK(78, OUTCNT) = Val(myReader("tb1_N_82")).ToString("#,0")
                    ERRCHK(142, OUTCNT) = Val(myReader("tb1_N_83") + myReader("tb1_N_84") + myReader("tb1_N_85")).ToString("#,0")
                    ERRCHK(206, OUTCNT) = If(myReader("tb1_N_82") = myReader("tb1_N_83") + myReader("tb1_N_84") + myReader("tb1_N_85"), "○", "×")
                    ERRCHK(15, OUTCNT) = "EN01010"
                    ERRCHK(79, OUTCNT) = Val(myReader("tb1_N_112")).ToString("#,0")
                    ERRCHK(143, OUTCNT) = Val(myReader("tb1_N_113") + myReader("tb1_N_114") + myReader("tb1_N_115")).ToString("#,0")
                    ERRCHK(207, OUTCNT) = If(myReader("tb1_N_112") = myReader("tb1_N_113") + myReader("tb1_N_114") + myReader("tb1_N_115"), "○", "×")
                    ERRCHK(16, OUTCNT) = "EN01011"
                    ERRCHK(80, OUTCNT) = Val(myReader("tb1_N_41A")).ToString("#,0")
                    ERRCHK(144, OUTCNT) = Val(myReader("tb1_N_42A") + myReader("tb1_N_43A") + myReader("tb1_N_44A")).ToString("#,0")
                    ERRCHK(208, OUTCNT) = If(myReader("tb1_N_41A") = myReader("tb1_N_42A") + myReader("tb1_N_43A") + myReader("tb1_N_44A"), "○", "×")
                    ERRCHK(17, OUTCNT) = "EN01012"
                    ERRCHK(81, OUTCNT) = Val(myReader("tb1_N_45A")).ToString("#,0")
                    ERRCHK(145, OUTCNT) = Val(myReader("tb1_N_46A") + myReader("tb1_N_47A") + myReader("tb1_N_48A")).ToString("#,0")
                    ERRCHK(209, OUTCNT) = If(myReader("tb1_N_45A") = myReader("tb1_N_46A") + myReader("tb1_N_47A") + myReader("tb1_N_48A"), "○", "×")
                    ERRCHK(18, OUTCNT) = "EN01013"
                    ' EN01013 to EN01020 compare a base-row value against the matching 区分 4/5
                    ' sibling sum. ○ requires the base value to be at least that sum, so for
                    ' example N_12 = 500 against a sibling total of 480 passes.
                    ERRCHK(82, OUTCNT) = Val(myReader("tb1_N_12")).ToString("#,0")
                    ERRCHK(146, OUTCNT) = wN_12AS.ToString("#,0")
                    ERRCHK(210, OUTCNT) = If(myReader("tb1_N_12") >= wN_12AS, "○", "×")
                    ERRCHK(19, OUTCNT) = "EN01014"
                    ERRCHK(83, OUTCNT) = Val(myReader("tb1_N_22")).ToString("#,0")
                    ERRCHK(147, OUTCNT) = wN_22AS.ToString("#,0")
                    ERRCHK(211, OUTCNT) = If(myReader("tb1_N_22") >= wN_22AS, "○", "×")
                    ERRCHK(20, OUTCNT) = "EN01015"
                    ERRCHK(84, OUTCNT) = Val(myReader("tb1_N_32")).ToString("#,0")
                    ERRCHK(148, OUTCNT) = wN_32AS.ToString("#,0")
                    ERRCHK(212, OUTCNT) = If(myReader("tb1_N_32") >= wN_32AS, "○", "×")
                    ERRCHK(21, OUTCNT) = "EN01016"
                    ERRCHK(85, OUTCNT) = Val(myReader("tb1_N_42")).ToString("#,0")
                    ERRCHK(149, OUTCNT) = wN_42AS.ToString("#,0")
                    ERRCHK(213, OUTCNT) = If(myReader("tb1_N_42") >= wN_42AS, "○", "×")
                    ERRCHK(22, OUTCNT) = "EN01017"
                    ERRCHK(86, OUTCNT) = Val(myReader("tb1_N_102")).ToString("#,0")
                    ERRCHK(150, OUTCNT) = wN_102AS.ToString("#,0")
                    ERRCHK(214, OUTCNT) = If(myReader("tb1_N_102") >= wN_102AS, "○", "×")
                    ERRCHK(23, OUTCNT) = "EN01018"
                    ERRCHK(87, OUTCNT) = Val(myReader("tb1_N_62")).ToString("#,0")
                    ERRCHK(151, OUTCNT) = wN_62HS.ToString("#,0")
                    ' This check and EN01032 below compare against sums taken over 区分=4 rows only.
                    ERRCHK(215, OUTCNT) = If(myReader("tb1_N_62") >= wN_62HS, "○", "×")
                    ' Check codes do not run in slot order here: EN01032 occupies slot 24, between
                    ' EN01018 and EN01019.
                    ERRCHK(24, OUTCNT) = "EN01032"
                    ERRCHK(88, OUTCNT) = Val(myReader("tb1_N_52")).ToString("#,0")
                    ERRCHK(152, OUTCNT) = wN_52HS.ToString("#,0")
                    ERRCHK(216, OUTCNT) = If(myReader("tb1_N_52") >= wN_52HS, "○", "×")
                    ERRCHK(25, OUTCNT) = "EN01019"
                    ERRCHK(89, OUTCNT) = Val(myReader("tb1_N_82")).ToString("#,0")
                    ERRCHK(153, OUTCNT) = wN_82AS.ToString("#,0")
                    ERRCHK(217, OUTCNT) = If(myReader("tb1_N_82") >= wN_82AS, "○", "×")
                    ERRCHK(26, OUTCNT) = "EN01020"
                    ERRCHK(90, OUTCNT) = Val(myReader("tb1_N_112")).ToString("#,0")
                    ERRCHK(154, OUTCNT) = wN_112AS.ToString("#,0")
                    ERRCHK(218, OUTCNT) = If(myReader("tb1_N_112") >= wN_112AS, "○", "×")
                    'エラーの場合
                    ERRCHK(27, OUTCNT) = "EN01141"
                    ' EN01141 to EN01152 require a component to be at least 28% of its total, with
                    ' that threshold truncated toward zero as the existing comment above
                    ' describes. For example, N_2 = 12345 gives 12345 × 0.28 = 3456.6, truncated
                    ' to 3456 and shown as "3,456"; N_3 = 3456 passes and 3455 fails.
                    ERRCHK(91, OUTCNT) = Val(myReader("tb1_N_3")).ToString("#,0")
                    ERRCHK(155, OUTCNT) = Math.Truncate(Decimal.Parse(myReader("tb1_N_2") * 0.28)).ToString("#,0")
                    ERRCHK(219, OUTCNT) = If(myReader("tb1_N_3") >= Math.Truncate(Decimal.Parse(myReader("tb1_N_2") * 0.28)), "○", "×")
                    ERRCHK(28, OUTCNT) = "EN01142"
                    ERRCHK(92, OUTCNT) = Val(myReader("tb1_N_13")).ToString("#,0")
                    ' The product is parsed into a Decimal before Math.Truncate, so the threshold
                    ' is an integer that the component value is compared against.
                    ERRCHK(156, OUTCNT) = Math.Truncate(Decimal.Parse(myReader("tb1_N_12") * 0.28)).ToString("#,0")
                    ERRCHK(220, OUTCNT) = If(myReader("tb1_N_13") >= Math.Truncate(Decimal.Parse(myReader("tb1_N_12") * 0.28)), "○", "×")
                    ERRCHK(29, OUTCNT) = "EN01143"
                    ERRCHK(93, OUTCNT) = Val(myReader("tb1_N_23")).ToString("#,0")
                    ERRCHK(157, OUTCNT) = Math.Truncate(Decimal.Parse(myReader("tb1_N_22") * 0.28)).ToString("#,0")
                    ERRCHK(221, OUTCNT) = If(myReader("tb1_N_23") >= Math.Truncate(Decimal.Parse(myReader("tb1_N_22") * 0.28)), "○", "×")
                    ERRCHK(30, OUTCNT) = "EN01144"
                    ERRCHK(94, OUTCNT) = Val(myReader("tb1_N_33")).ToString("#,0")
                    ERRCHK(158, OUTCNT) = Math.Truncate(Decimal.Parse(myReader("tb1_N_32") * 0.28)).ToString("#,0")
                    ERRCHK(222, OUTCNT) = If(myReader("tb1_N_33") >= Math.Truncate(Decimal.Parse(myReader("tb1_N_32") * 0.28)), "○", "×")
                    ERRCHK(31, OUTCNT) = "EN01145"
                    ERRCHK(95, OUTCNT) = Val(myReader("tb1_N_43")).ToString("#,0")
                    ERRCHK(159, OUTCNT) = Math.Truncate(Decimal.Parse(myReader("tb1_N_42") * 0.28)).ToString("#,0")
                    ERRCHK(223, OUTCNT) = If(myReader("tb1_N_43") >= Math.Truncate(Decimal.Parse(myReader("tb1_N_42") * 0.28)), "○", "×")
                    ERRCHK(32, OUTCNT) = "EN01146"
                    ERRCHK(96, OUTCNT) = Val(myReader("tb1_N_103")).ToString("#,0")
                    ERRCHK(160, OUTCNT) = Math.Truncate(Decimal.Parse(myReader("tb1_N_102") * 0.28)).ToString("#,0")
                    ERRCHK(224, OUTCNT) = If(myReader("tb1_N_103") >= Math.Truncate(Decimal.Parse(myReader("tb1_N_102") * 0.28)).ToString("#,0"), "○", "×")
                    ERRCHK(33, OUTCNT) = "EN01147"
                    ERRCHK(97, OUTCNT) = Val(myReader("tb1_N_53")).ToString("#,0")
                    ERRCHK(161, OUTCNT) = Math.Truncate(Decimal.Parse(myReader("tb1_N_52") * 0.28)).ToString("#,0")
                    ERRCHK(225, OUTCNT) = If(myReader("tb1_N_53") >= Math.Truncate(Decimal.Parse(myReader("tb1_N_52") * 0.28)), "○", "×")
                    ERRCHK(34, OUTCNT) = "EN01148"
                    ERRCHK(98, OUTCNT) = Val(myReader("tb1_N_63")).ToString("#,0")
                    ERRCHK(162, OUTCNT) = Math.Truncate(Decimal.Parse(myReader("tb1_N_62") * 0.28)).ToString("#,0")
                    ERRCHK(226, OUTCNT) = If(myReader("tb1_N_63") >= Math.Truncate(Decimal.Parse(myReader("tb1_N_62") * 0.28)), "○", "×")
                    ERRCHK(35, OUTCNT) = "EN01149"
                    ERRCHK(99, OUTCNT) = Val(myReader("tb1_N_42A")).ToString("#,0")
                    ERRCHK(163, OUTCNT) = Math.Truncate(Decimal.Parse(myReader("tb1_N_41A") * 0.28)).ToString("#,0")
                    ERRCHK(227, OUTCNT) = If(myReader("tb1_N_42A") >= Math.Truncate(Decimal.Parse(myReader("tb1_N_41A") * 0.28)), "○", "×")
                    ERRCHK(36, OUTCNT) = "EN01150"
                    ERRCHK(100, OUTCNT) = Val(myReader("tb1_N_46A")).ToString("#,0")
                    ERRCHK(164, OUTCNT) = Math.Truncate(Decimal.Parse(myReader("tb1_N_45A") * 0.28)).ToString("#,0")
                    ERRCHK(228, OUTCNT) = If(myReader("tb1_N_46A") >= Math.Truncate(Decimal.Parse(myReader("tb1_N_45A") * 0.28)), "○", "×")
                    ERRCHK(37, OUTCNT) = "EN01151"
                    ERRCHK(101, OUTCNT) = Val(myReader("tb1_N_83")).ToString("#,0")
                    ERRCHK(165, OUTCNT) = Math.Truncate(Decimal.Parse(myReader("tb1_N_82") * 0.28)).ToString("#,0")
                    ERRCHK(229, OUTCNT) = If(myReader("tb1_N_83") >= Math.Truncate(Decimal.Parse(myReader("tb1_N_82") * 0.28)), "○", "×")
                    ' EN01152 is stored at slot 57 rather than the next slot in sequence, so its
                    ' value, threshold and result land at 121, 185 and 249.
                    ERRCHK(57, OUTCNT) = "EN01152"
                    ERRCHK(121, OUTCNT) = Val(myReader("tb1_N_62A")).ToString("#,0")
                    ERRCHK(185, OUTCNT) = Math.Truncate(Decimal.Parse(myReader("tb1_N_61A") * 0.28)).ToString("#,0")
                    ERRCHK(249, OUTCNT) = If(myReader("tb1_N_62A") >= Math.Truncate(Decimal.Parse(myReader("tb1_N_61A") * 0.28)), "○", "×")
                    ERRCHK(38, OUTCNT) = "EN01033"
                    ' EN01033 to EN01043 require a single field to be zero. The compared value is
                    ' always shown as "0".
                    ERRCHK(102, OUTCNT) = Val(myReader("tb1_N_5")).ToString("#,0")
                    ERRCHK(166, OUTCNT) = CInt(0).ToString("#,0")
                    ' ○ only when the field is exactly zero. Any nonzero amount, positive or
                    ' negative, gives ×.
                    ERRCHK(230, OUTCNT) = If(myReader("tb1_N_5") = 0, "○", "×")
                    ERRCHK(39, OUTCNT) = "EN01034"
                    ERRCHK(103, OUTCNT) = Val(myReader("tb1_N_25")).ToString("#,0")
                    ERRCHK(167, OUTCNT) = CInt(0).ToString("#,0")
                    ERRCHK(231, OUTCNT) = If(myReader("tb1_N_25") = 0, "○", "×")
                    ERRCHK(40, OUTCNT) = "EN01035"
                    ERRCHK(104, OUTCNT) = Val(myReader("tb1_N_35")).ToString("#,0")
                    ERRCHK(168, OUTCNT) = CInt(0).ToString("#,0")
                    ERRCHK(232, OUTCNT) = If(myReader("tb1_N_35") = 0, "○", "×")
                    ERRCHK(41, OUTCNT) = "EN01036"
                    ERRCHK(105, OUTCNT) = Val(myReader("tb1_N_45")).ToString("#,0")
                    ERRCHK(169, OUTCNT) = CInt(0).ToString("#,0")
                    ERRCHK(233, OUTCNT) = If(myReader("tb1_N_45") = 0, "○", "×")
                    ERRCHK(42, OUTCNT) = "EN01037"
                    ERRCHK(106, OUTCNT) = Val(myReader("tb1_N_105")).ToString("#,0")
                    ERRCHK(170, OUTCNT) = CInt(0).ToString("#,0")
                    ERRCHK(234, OUTCNT) = If(myReader("tb1_N_105") = 0, "○", "×")
                    ERRCHK(43, OUTCNT) = "EN01038"
                    ERRCHK(107, OUTCNT) = Val(myReader("tb1_N_55")).ToString("#,0")
                    ERRCHK(171, OUTCNT) = CInt(0).ToString("#,0")
                    ERRCHK(235, OUTCNT) = If(myReader("tb1_N_55") = 0, "○", "×")
                    ERRCHK(44, OUTCNT) = "EN01039"
                    ERRCHK(108, OUTCNT) = Val(myReader("tb1_N_65")).ToString("#,0")
                    ERRCHK(172, OUTCNT) = CInt(0).ToString("#,0")
                    ERRCHK(236, OUTCNT) = If(myReader("tb1_N_65") = 0, "○", "×")
                    ERRCHK(45, OUTCNT) = "EN01040"
                    ERRCHK(109, OUTCNT) = Val(myReader("tb1_N_44A")).ToString("#,0")
                    ERRCHK(173, OUTCNT) = CInt(0).ToString("#,0")
                    ERRCHK(237, OUTCNT) = If(myReader("tb1_N_44A") = 0, "○", "×")
                    ERRCHK(46, OUTCNT) = "EN01041"
                    ERRCHK(110, OUTCNT) = Val(myReader("tb1_N_48A")).ToString("#,0")
                    ERRCHK(174, OUTCNT) = CInt(0).ToString("#,0")
                    ERRCHK(238, OUTCNT) = If(myReader("tb1_N_48A") = 0, "○", "×")

                    ' EN01043 is written to slot 48, which puts its value, expected value and
                    ' result at 112, 176 and 240.
                    ERRCHK(48, OUTCNT) = "EN01043"
                    ERRCHK(112, OUTCNT) = Val(myReader("tb1_N_84")).ToString("#,0")
                    ERRCHK(176, OUTCNT) = CInt(0).ToString("#,0")
                    ERRCHK(240, OUTCNT) = If(myReader("tb1_N_84") = 0, "○", "×")
                    ERRCHK(49, OUTCNT) = "EN01044"
                    ERRCHK(113, OUTCNT) = Val(myReader("tb1_N_111")).ToString("#,0")
                    ' N_111 must equal GETUC0's G0C110 for the same key. When no GETUC0 row
                    ' exists, the expected value is 0 because of the wDATA default.
                    ERRCHK(177, OUTCNT) = wN_110.ToString("#,0")
                    ERRCHK(241, OUTCNT) = If(myReader("tb1_N_111") = wN_110, "○", "×")
                    ERRCHK(50, OUTCNT) = "EN01045"
                    ERRCHK(114, OUTCNT) = Val(myReader("tb1_N_112")).ToString("#,0")
                    ' N_112 must equal GETUC0's G0C112, with the same zero fallback when there is
                    ' no GETUC0 row.
                    ERRCHK(178, OUTCNT) = wN_112.ToString("#,0")
                    ERRCHK(242, OUTCNT) = If(myReader("tb1_N_112") = wN_112, "○", "×")

                    '※チェック51番-------------------------
                    ERRCHK(51, OUTCNT) = "EN01046"
                    ' Same total-equals-parts rule as EN01001 to EN01012, applied to N_61A and its
                    ' parts N_62A, N_63A and N_64A.
                    ERRCHK(115, OUTCNT) = Val(myReader("tb1_N_61A")).ToString("#,0")
                    ERRCHK(179, OUTCNT) = Val(myReader("tb1_N_62A") + myReader("tb1_N_63A") + myReader("tb1_N_64A")).ToString("#,0")
                    ERRCHK(243, OUTCNT) = If(myReader("tb1_N_61A") = myReader("tb1_N_62A") + myReader("tb1_N_63A") + myReader("tb1_N_64A"), "○", "×")
                    ERRCHK(52, OUTCNT) = "EN01047"
                    ERRCHK(116, OUTCNT) = Val(myReader("tb1_N_61A")).ToString("#,0")
                    ' The comparison value is the N_61A sum over 区分=5 rows only. ○ requires the
                    ' base N_61A to be at least that sum.
                    ERRCHK(180, OUTCNT) = wN_61AS.ToString("#,0")
                    ERRCHK(244, OUTCNT) = If(myReader("tb1_N_61A") >= wN_61AS, "○", "×")
                    '----------------------------------------
                    ERRCHK(53, OUTCNT) = "EN01048"
                    ' This is the last check for the row. It requires N_64A to be zero, and its
                    ' slots are 53, 117, 181 and 245.
                    ERRCHK(117, OUTCNT) = Val(myReader("tb1_N_64A")).ToString("#,0")
                    ERRCHK(181, OUTCNT) = CInt(0).ToString("#,0")
                    ERRCHK(245, OUTCNT) = If(myReader("tb1_N_64A") = 0, "○", "×")
                Loop

            End If

            ' Disposing here and clearing the variable on the success path lets the Finally block
            ' skip a second dispose. The Finally block then only handles the path where an
            ' exception left the reader open.
            myReader.Dispose()
            myReader = Nothing

        Catch ex As Exception
            ' Rethrows with the method name prefixed to the message and keeps the original
            ' exception as the inner exception. Columns already added to ERRCHK before the failure
            ' stay in place.
            Throw New Exception("別NCHK51 " + ex.Message, ex)
        Finally
            ' Runs on both the normal and the exception path. It disposes the reader only if it
            ' was opened and not already released above.
            If Not (myReader Is Nothing) Then
                myReader.Dispose()
            End If
        End Try

        別NCHK51 = True
    End Function

End Class
End Namespace
