' Runs consistency checks on table 別表V年 for one NENDO, TCD and HCD, and appends one result column
' per matching 区分=0 row to the shared ERRCHK array. A single SQL statement returns the 区分=0 row's
' own columns, plus correlated sums over its sibling rows with 区分 4 or 5 and with 区分 2, 3 or 4,
' plus the columns of a left-joined 区分=4 row. The method reads each result row and turns the
' sibling aggregates into Decimals, defaulting to zero when they are NULL. It then records, for
' every rule, a check code, the two compared values formatted with thousands separators, and a ○
' or × verdict. It increments the shared counter OUTCNT and grows ERRCHK to match before writing,
' so columns written by earlier calls are kept.
Imports System.Data.Odbc
Imports System.Math
Namespace KLTAN13
Partial Public Class ClsCheckTan

#Region "別表V年 チェック用 51"
    ''' <summary>
    ''' The NENDO argument goes into the SQL as a quoted literal with embedded single quotes
    ''' doubled, and the two Integer arguments are concatenated as bare numbers. Every run that
    ''' finishes returns True, including one where no row matches. Any failure reaches the caller as
    ''' an exception, never as a False result.
    ''' </summary>
    Public Function 別VCHK年51(ByVal gﾈﾝﾄﾞ As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer) As Boolean
        Dim dbReader As OdbcDataReader = Nothing
        Dim strSQL As String = ""

        ' The tb1 columns come in blocks of four: a total column and the three columns whose sum
        ' the EV01001–EV01011 rules compare against it.
        strSQL = "SELECT "
        strSQL &= " tb1.NENDO  As tb1_NENDO"
        strSQL &= ", tb1.TCD   As tb1_TCD"
        strSQL &= ", tb1.HCD   As tb1_HCD"

        strSQL &= ", tb1.V_3   As tb1_V_3"
        strSQL &= ", tb1.V_4   As tb1_V_4"
        strSQL &= ", tb1.V_5   As tb1_V_5"
        strSQL &= ", tb1.V_6   As tb1_V_6"

        strSQL &= ", tb1.V_14  As tb1_V_14"
        strSQL &= ", tb1.V_15  As tb1_V_15"
        strSQL &= ", tb1.V_16  As tb1_V_16"
        strSQL &= ", tb1.V_17  As tb1_V_17"

        strSQL &= ", tb1.V_25  As tb1_V_25"
        strSQL &= ", tb1.V_26  As tb1_V_26"
        strSQL &= ", tb1.V_27  As tb1_V_27"
        strSQL &= ", tb1.V_28  As tb1_V_28"

        strSQL &= ", tb1.V_36  As tb1_V_36"
        strSQL &= ", tb1.V_37  As tb1_V_37"
        strSQL &= ", tb1.V_38  As tb1_V_38"
        strSQL &= ", tb1.V_39  As tb1_V_39"

        strSQL &= ", tb1.V_47  As tb1_V_47"
        strSQL &= ", tb1.V_48  As tb1_V_48"
        strSQL &= ", tb1.V_49  As tb1_V_49"
        strSQL &= ", tb1.V_50  As tb1_V_50"

        strSQL &= ", tb1.V_301 As tb1_V_301"
        strSQL &= ", tb1.V_302 As tb1_V_302"
        strSQL &= ", tb1.V_303 As tb1_V_303"
        strSQL &= ", tb1.V_305 As tb1_V_305"

        strSQL &= ", tb1.V_58  As tb1_V_58"
        strSQL &= ", tb1.V_59  As tb1_V_59"
        strSQL &= ", tb1.V_60  As tb1_V_60"
        strSQL &= ", tb1.V_61  As tb1_V_61"

        strSQL &= ", tb1.V_69  As tb1_V_69"
        strSQL &= ", tb1.V_70  As tb1_V_70"
        strSQL &= ", tb1.V_71  As tb1_V_71"
        strSQL &= ", tb1.V_72  As tb1_V_72"

        strSQL &= ", tb1.V_91  As tb1_V_91"
        strSQL &= ", tb1.V_92  As tb1_V_92"
        strSQL &= ", tb1.V_93  As tb1_V_93"
        strSQL &= ", tb1.V_94  As tb1_V_94"

        strSQL &= ", tb1.V_52A As tb1_V_52A"
        strSQL &= ", tb1.V_53A As tb1_V_53A"
        strSQL &= ", tb1.V_54A As tb1_V_54A"
        strSQL &= ", tb1.V_55A As tb1_V_55A"

        strSQL &= ", tb1.V_57A As tb1_V_57A"
        strSQL &= ", tb1.V_58A As tb1_V_58A"
        strSQL &= ", tb1.V_59A As tb1_V_59A"
        strSQL &= ", tb1.V_60A As tb1_V_60A"

        ' These tb1 columns hold two kinds of values: the amounts subtracted in the 0.7 formulas
        ' (V_111, V_113, V_115, V_117, V_119, V_304, V_121, V_123, V_127), and the columns used by
        ' the >= and <= rules further down.
        strSQL &= ", tb1.V_111 As tb1_V_111"
        strSQL &= ", tb1.V_113 As tb1_V_113"
        strSQL &= ", tb1.V_115 As tb1_V_115"
        strSQL &= ", tb1.V_117 As tb1_V_117"
        strSQL &= ", tb1.V_119 As tb1_V_119"
        strSQL &= ", tb1.V_304 As tb1_V_304"
        strSQL &= ", tb1.V_121 As tb1_V_121"
        strSQL &= ", tb1.V_123 As tb1_V_123"
        strSQL &= ", tb1.V_127 As tb1_V_127"
        strSQL &= ", tb1.V_12  As tb1_V_12"
        strSQL &= ", tb1.V_23  As tb1_V_23"
        strSQL &= ", tb1.V_34  As tb1_V_34"
        strSQL &= ", tb1.V_45  As tb1_V_45"
        strSQL &= ", tb1.V_300 As tb1_V_300"
        strSQL &= ", tb1.V_67  As tb1_V_67"
        strSQL &= ", tb1.V_89  As tb1_V_89"
        strSQL &= ", tb1.V_1   As tb1_V_1"
        strSQL &= ", tb1.V_56  As tb1_V_56"
        strSQL &= ", tb1.V_51A As tb1_V_51A"
        strSQL &= ", tb1.V_56A As tb1_V_56A"

        ' Each tb2 subquery sums one column over rows with the same NENDO, TCD and HCD whose 区分 is
        ' 4 or 5, and it is evaluated for every tb1 row. SUM over no matching rows yields NULL,
        ' which the reading loop turns into 0.
        strSQL &= ", (SELECT SUM(V_14)  FROM 別表V年 WHERE NENDO=tb1.NENDO AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_14"
        strSQL &= ", (SELECT SUM(V_15)  FROM 別表V年 WHERE NENDO=tb1.NENDO AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_15"

        strSQL &= ", (SELECT SUM(V_25)  FROM 別表V年 WHERE NENDO=tb1.NENDO AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_25"
        strSQL &= ", (SELECT SUM(V_26)  FROM 別表V年 WHERE NENDO=tb1.NENDO AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_26"

        strSQL &= ", (SELECT SUM(V_36)  FROM 別表V年 WHERE NENDO=tb1.NENDO AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_36"
        strSQL &= ", (SELECT SUM(V_37)  FROM 別表V年 WHERE NENDO=tb1.NENDO AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_37"

        strSQL &= ", (SELECT SUM(V_47)  FROM 別表V年 WHERE NENDO=tb1.NENDO AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_47"
        strSQL &= ", (SELECT SUM(V_48)  FROM 別表V年 WHERE NENDO=tb1.NENDO AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_48"

        strSQL &= ", (SELECT SUM(V_301) FROM 別表V年 WHERE NENDO=tb1.NENDO AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_301"
        strSQL &= ", (SELECT SUM(V_302) FROM 別表V年 WHERE NENDO=tb1.NENDO AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_302"

        strSQL &= ", (SELECT SUM(V_91)  FROM 別表V年 WHERE NENDO=tb1.NENDO AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_91"
        strSQL &= ", (SELECT SUM(V_92)  FROM 別表V年 WHERE NENDO=tb1.NENDO AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_92"

        ' The tb3 values come from the single left-joined 区分=4 row rather than from a sum, so they
        ' are NULL when no such row exists.
        strSQL &= ", tb3.V_58  As tb3_V_58"
        strSQL &= ", tb3.V_59  As tb3_V_59"
        strSQL &= ", tb3.V_69  As tb3_V_69"
        strSQL &= ", tb3.V_70  As tb3_V_70"

        ' The tb4 subqueries sum over sibling rows with 区分 2, 3 or 4. They are the lower bounds
        ' for the >= rules whose code slots are left blank.
        strSQL &= ", (SELECT SUM(V_12)  FROM 別表V年 WHERE NENDO=tb1.NENDO AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3 OR 区分=4)) As tb4_V_12"
        strSQL &= ", (SELECT SUM(V_23)  FROM 別表V年 WHERE NENDO=tb1.NENDO AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3 OR 区分=4)) As tb4_V_23"
        strSQL &= ", (SELECT SUM(V_34)  FROM 別表V年 WHERE NENDO=tb1.NENDO AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3 OR 区分=4)) As tb4_V_34"
        strSQL &= ", (SELECT SUM(V_45)  FROM 別表V年 WHERE NENDO=tb1.NENDO AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3 OR 区分=4)) As tb4_V_45"
        strSQL &= ", (SELECT SUM(V_300) FROM 別表V年 WHERE NENDO=tb1.NENDO AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3 OR 区分=4)) As tb4_V_300"

        strSQL &= ", (SELECT SUM(V_67)  FROM 別表V年 WHERE NENDO=tb1.NENDO AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3 OR 区分=4)) As tb4_V_67"
        strSQL &= ", (SELECT SUM(V_89)  FROM 別表V年 WHERE NENDO=tb1.NENDO AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3 OR 区分=4)) As tb4_V_89"

        strSQL &= ", (SELECT SUM(V_14)  FROM 別表V年 WHERE NENDO=tb1.NENDO AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3 OR 区分=4)) As tb4_V_14"
        strSQL &= ", (SELECT SUM(V_25)  FROM 別表V年 WHERE NENDO=tb1.NENDO AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3 OR 区分=4)) As tb4_V_25"
        strSQL &= ", (SELECT SUM(V_36)  FROM 別表V年 WHERE NENDO=tb1.NENDO AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3 OR 区分=4)) As tb4_V_36"
        strSQL &= ", (SELECT SUM(V_47)  FROM 別表V年 WHERE NENDO=tb1.NENDO AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3 OR 区分=4)) As tb4_V_47"
        strSQL &= ", (SELECT SUM(V_301) FROM 別表V年 WHERE NENDO=tb1.NENDO AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3 OR 区分=4)) As tb4_V_301"

        strSQL &= ", (SELECT SUM(V_69)  FROM 別表V年 WHERE NENDO=tb1.NENDO AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3 OR 区分=4)) As tb4_V_69"
        strSQL &= ", (SELECT SUM(V_91)  FROM 別表V年 WHERE NENDO=tb1.NENDO AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3 OR 区分=4)) As tb4_V_91"

        strSQL &= " FROM 別表V年 As tb1 "
        ' LEFT JOIN keeps the 区分=0 row even without a 区分=4 partner. If several 区分=4 rows match,
        ' the 区分=0 row is returned once per partner, and each copy gets its own ERRCHK column.
        strSQL &= "        LEFT JOIN 別表V年 As tb3"
        strSQL &= "               ON(tb3.NENDO=tb1.NENDO AND tb3.TCD=tb1.TCD AND tb3.HCD=tb1.HCD AND tb3.区分=4)"
        ' Only rows with 区分=0 are checked. The other 区分 values reach the result only through the
        ' subqueries and the join.
        strSQL &= " WHERE tb1.NENDO='" & Replace(gﾈﾝﾄﾞ, "'", "''") & "' AND tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " AND tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " AND tb1.区分=0 "

        別VCHK年51 = False
        Try
            ' The finished statement is passed to dbj.ExecuteSql2, and its result is used as an
            ' OdbcDataReader for the rest of the method.
            dbReader = dbj.ExecuteSql2(strSQL)

            ' With no matching rows the loop is skipped: OUTCNT and ERRCHK stay untouched and the
            ' method still returns True.
            If dbReader.HasRows Then
                ' Each Read advances to one result row, and each result row produces exactly one
                ' new ERRCHK column.
                While dbReader.Read

                    ' wRen has 31 slots, indexes 0 to 30, all preset to "0". An aggregate that is
                    ' NULL leaves its slot at "0", so Val later yields 0 instead of failing on
                    ' DBNull.
                    Dim wRen(30) As String
                    For i As Integer = 0 To 30
                        wRen(i) = "0"
                    Next
                    If dbReader.HasRows Then
                        ' Slot assignment: 0–11 hold the tb2 sums in pairs, 12–15 the tb3 row
                        ' values, and 16–29 the tb4 sums. The v variables below read these slots
                        ' by index, so adding or moving a column means changing both lists
                        ' together.
                        If IsDBNull(dbReader("tb2_V_14")) = False Then wRen(0) = dbReader("tb2_V_14")
                        If IsDBNull(dbReader("tb2_V_15")) = False Then wRen(1) = dbReader("tb2_V_15")

                        If IsDBNull(dbReader("tb2_V_25")) = False Then wRen(2) = dbReader("tb2_V_25")
                        If IsDBNull(dbReader("tb2_V_26")) = False Then wRen(3) = dbReader("tb2_V_26")

                        If IsDBNull(dbReader("tb2_V_36")) = False Then wRen(4) = dbReader("tb2_V_36")
                        If IsDBNull(dbReader("tb2_V_37")) = False Then wRen(5) = dbReader("tb2_V_37")

                        If IsDBNull(dbReader("tb2_V_47")) = False Then wRen(6) = dbReader("tb2_V_47")
                        If IsDBNull(dbReader("tb2_V_48")) = False Then wRen(7) = dbReader("tb2_V_48")

                        If IsDBNull(dbReader("tb2_V_301")) = False Then wRen(8) = dbReader("tb2_V_301")
                        If IsDBNull(dbReader("tb2_V_302")) = False Then wRen(9) = dbReader("tb2_V_302")

                        If IsDBNull(dbReader("tb2_V_91")) = False Then wRen(10) = dbReader("tb2_V_91")
                        If IsDBNull(dbReader("tb2_V_92")) = False Then wRen(11) = dbReader("tb2_V_92")

                        If IsDBNull(dbReader("tb3_V_58")) = False Then wRen(12) = dbReader("tb3_V_58")
                        If IsDBNull(dbReader("tb3_V_59")) = False Then wRen(13) = dbReader("tb3_V_59")
                        If IsDBNull(dbReader("tb3_V_69")) = False Then wRen(14) = dbReader("tb3_V_69")
                        If IsDBNull(dbReader("tb3_V_70")) = False Then wRen(15) = dbReader("tb3_V_70")

                        If IsDBNull(dbReader("tb4_V_12")) = False Then wRen(16) = dbReader("tb4_V_12")
                        If IsDBNull(dbReader("tb4_V_23")) = False Then wRen(17) = dbReader("tb4_V_23")
                        If IsDBNull(dbReader("tb4_V_34")) = False Then wRen(18) = dbReader("tb4_V_34")
                        If IsDBNull(dbReader("tb4_V_45")) = False Then wRen(19) = dbReader("tb4_V_45")
                        If IsDBNull(dbReader("tb4_V_300")) = False Then wRen(20) = dbReader("tb4_V_300")

                        If IsDBNull(dbReader("tb4_V_67")) = False Then wRen(21) = dbReader("tb4_V_67")
                        If IsDBNull(dbReader("tb4_V_89")) = False Then wRen(22) = dbReader("tb4_V_89")

                        If IsDBNull(dbReader("tb4_V_14")) = False Then wRen(23) = dbReader("tb4_V_14")
                        If IsDBNull(dbReader("tb4_V_25")) = False Then wRen(24) = dbReader("tb4_V_25")
                        If IsDBNull(dbReader("tb4_V_36")) = False Then wRen(25) = dbReader("tb4_V_36")
                        If IsDBNull(dbReader("tb4_V_47")) = False Then wRen(26) = dbReader("tb4_V_47")
                        If IsDBNull(dbReader("tb4_V_301")) = False Then wRen(27) = dbReader("tb4_V_301")

                        If IsDBNull(dbReader("tb4_V_69")) = False Then wRen(28) = dbReader("tb4_V_69")
                        If IsDBNull(dbReader("tb4_V_91")) = False Then wRen(29) = dbReader("tb4_V_91")

                    End If

                    ' Parsing NENDO, formatting it as yyyy/MM/dd and parsing again drops any time
                    ' part. What remains is a pure date, used later for the rules that depend on a
                    ' date threshold.
                    Dim 計算期間 As DateTime = DateTime.Parse(DateTime.Parse(dbReader("tb1_NENDO")).ToString("yyyy/MM/dd"))
                    ' Val reads the leading numeric part of the string and returns a Double, which
                    ' is stored as a Decimal. The preset "0" gives 0.
                    Dim v14 As Decimal = Val(wRen(0))
                    Dim v15 As Decimal = Val(wRen(1))
                    Dim v25 As Decimal = Val(wRen(2))
                    Dim v26 As Decimal = Val(wRen(3))
                    Dim v36 As Decimal = Val(wRen(4))
                    Dim v37 As Decimal = Val(wRen(5))
                    Dim v47 As Decimal = Val(wRen(6))
                    Dim v48 As Decimal = Val(wRen(7))
                    Dim v301 As Decimal = Val(wRen(8))
                    Dim v302 As Decimal = Val(wRen(9))
                    ' v58, v59, v69 and v70 come from wRen 12–15, the single 区分=4 row. The other v
                    ' values in this block come from the 区分 4/5 sums.
                    Dim v58 As Decimal = Val(wRen(12))
                    Dim v59 As Decimal = Val(wRen(13))
                    Dim v69 As Decimal = Val(wRen(14))
                    Dim v70 As Decimal = Val(wRen(15))

                    Dim v91 As Decimal = Val(wRen(10))
                    Dim v92 As Decimal = Val(wRen(11))

                    Dim v12 As Decimal = Val(wRen(16))
                    Dim v23 As Decimal = Val(wRen(17))
                    Dim v34 As Decimal = Val(wRen(18))
                    Dim v45 As Decimal = Val(wRen(19))
                    Dim v300 As Decimal = Val(wRen(20))

                    Dim v67 As Decimal = Val(wRen(21))
                    Dim v89 As Decimal = Val(wRen(22))

                    ' v4_2 through v15_2 are the 区分 2/3/4 sums of the total columns V_14, V_25,
                    ' V_36, V_47, V_301, V_69 and V_91, in that order.
                    Dim v4_2 As Decimal = Val(wRen(23))
                    Dim v5_2 As Decimal = Val(wRen(24))
                    Dim v6_2 As Decimal = Val(wRen(25))
                    Dim v7_2 As Decimal = Val(wRen(26))
                    Dim v8_2 As Decimal = Val(wRen(27))

                    Dim v14_2 As Decimal = Val(wRen(28))
                    Dim v15_2 As Decimal = Val(wRen(29))

                    ' OUTCNT is incremented before the ReDim, so the new column index equals the
                    ' new count. ReDim Preserve may only resize the last dimension, which is why
                    ' results are stored along the second dimension while the first keeps its
                    ' fixed upper bound of 400.
                    OUTCNT = OUTCNT + 1
                    ReDim Preserve ERRCHK(400, OUTCNT)

                    ' Header cells: index 0 holds the date as yyyy/MM/dd, 2 and 3 the TCD and HCD,
                    ' 4 the sheet title and 5 the constant 1. Index 1 is not written here.
                    ERRCHK(0, OUTCNT) = DateTime.Parse(dbReader("tb1_NENDO")).ToString("yyyy/MM/dd")
                    ERRCHK(2, OUTCNT) = dbReader("tb1_TCD")
                    ERRCHK(3, OUTCNT) = dbReader("tb1_HCD")
                    ERRCHK(4, OUTCNT) = "給付別表Ｖ表（１）"
                    ERRCHK(5, OUTCNT) = 1

                    ' Every rule uses four cells: its code at index k, the left value at k+64, the
                    ' right value at k+128 and the verdict at k+192. Here k is 6, giving 6, 70,
                    ' 134 and 198. Example: V_3=1,000 with V_4, V_5, V_6 = 600, 300, 100 shows
                    ' 1,000 against 1,000 and ○.
                    ERRCHK(6, OUTCNT) = "EV01001"          '（3列目）-（4～6列目の計）＝0
                    ERRCHK(70, OUTCNT) = Val(dbReader("tb1_V_3")).ToString("#,0")
                    ' The three columns are added first and then passed to Val, so the formatted
                    ' value is their sum, with no decimals, as in 1234567 → "1,234,567".
                    ERRCHK(134, OUTCNT) = Val(dbReader("tb1_V_4") + dbReader("tb1_V_5") + dbReader("tb1_V_6")).ToString("#,0")
                    ERRCHK(198, OUTCNT) = If(dbReader("tb1_V_3") = (dbReader("tb1_V_4") + dbReader("tb1_V_5") + dbReader("tb1_V_6")), "○", "×")

                    ERRCHK(7, OUTCNT) = "EV01002"          '（14列目）-（15～17列目の計）＝0
                    ERRCHK(71, OUTCNT) = Val(dbReader("tb1_V_14")).ToString("#,0")
                    ERRCHK(135, OUTCNT) = Val(dbReader("tb1_V_15") + dbReader("tb1_V_16") + dbReader("tb1_V_17")).ToString("#,0")
                    ERRCHK(199, OUTCNT) = If(dbReader("tb1_V_14") = (dbReader("tb1_V_15") + dbReader("tb1_V_16") + dbReader("tb1_V_17")), "○", "×")

                    ERRCHK(8, OUTCNT) = "EV01003"          '（25列目）-（26～28列目の計）＝0
                    ERRCHK(72, OUTCNT) = Val(dbReader("tb1_V_25")).ToString("#,0")
                    ERRCHK(136, OUTCNT) = Val(dbReader("tb1_V_26") + dbReader("tb1_V_27") + dbReader("tb1_V_28")).ToString("#,0")
                    ERRCHK(200, OUTCNT) = If(dbReader("tb1_V_25") = (dbReader("tb1_V_26") + dbReader("tb1_V_27") + dbReader("tb1_V_28")), "○", "×")

                    ERRCHK(9, OUTCNT) = "EV01004"          '（36列目）-（37～39列目の計）＝0
                    ERRCHK(73, OUTCNT) = Val(dbReader("tb1_V_36")).ToString("#,0")
                    ERRCHK(137, OUTCNT) = Val(dbReader("tb1_V_37") + dbReader("tb1_V_38") + dbReader("tb1_V_39")).ToString("#,0")
                    ERRCHK(201, OUTCNT) = If(dbReader("tb1_V_36") = (dbReader("tb1_V_37") + dbReader("tb1_V_38") + dbReader("tb1_V_39")), "○", "×")

                    ERRCHK(10, OUTCNT) = "EV01005"          '（47列目）-（48～50列目の計）＝0
                    ERRCHK(74, OUTCNT) = Val(dbReader("tb1_V_47")).ToString("#,0")
                    ERRCHK(138, OUTCNT) = Val(dbReader("tb1_V_48") + dbReader("tb1_V_49") + dbReader("tb1_V_50")).ToString("#,0")
                    ERRCHK(202, OUTCNT) = If(dbReader("tb1_V_47") = (dbReader("tb1_V_48") + dbReader("tb1_V_49") + dbReader("tb1_V_50")), "○", "×")

                    ' This rule sums V_302, V_303 and V_305. V_304 is left out here and is used
                    ' instead as the subtracted amount in EV01054.
                    ERRCHK(11, OUTCNT) = "EV01006"          '（301列目）-（302～305列目の計）＝0
                    ERRCHK(75, OUTCNT) = Val(dbReader("tb1_V_301")).ToString("#,0")
                    ERRCHK(139, OUTCNT) = Val(dbReader("tb1_V_302") + dbReader("tb1_V_303") + dbReader("tb1_V_305")).ToString("#,0")
                    ERRCHK(203, OUTCNT) = If(dbReader("tb1_V_301") = (dbReader("tb1_V_302") + dbReader("tb1_V_303") + dbReader("tb1_V_305")), "○", "×")

                    ERRCHK(12, OUTCNT) = "EV01007"     '（58列目）-（59～61列目の計）＝0
                    ERRCHK(76, OUTCNT) = Val(dbReader("tb1_V_58")).ToString("#,0")
                    ERRCHK(140, OUTCNT) = Val(dbReader("tb1_V_59") + dbReader("tb1_V_60") + dbReader("tb1_V_61")).ToString("#,0")
                    ERRCHK(204, OUTCNT) = If(dbReader("tb1_V_58") = (dbReader("tb1_V_59") + dbReader("tb1_V_60") + dbReader("tb1_V_61")), "○", "×")

                    ERRCHK(13, OUTCNT) = "EV01008"          '（69列目）-（70～72列目の計）＝0
                    ERRCHK(77, OUTCNT) = Val(dbReader("tb1_V_69")).ToString("#,0")
                    ERRCHK(141, OUTCNT) = Val(dbReader("tb1_V_70") + dbReader("tb1_V_71") + dbReader("tb1_V_72")).ToString("#,0")
                    ERRCHK(205, OUTCNT) = If(dbReader("tb1_V_69") = (dbReader("tb1_V_70") + dbReader("tb1_V_71") + dbReader("tb1_V_72")), "○", "×")

                    ERRCHK(14, OUTCNT) = "EV01009"          '（91列目）-（92～94列目の計）＝0
                    ERRCHK(78, OUTCNT) = Val(dbReader("tb1_V_91")).ToString("#,0")
                    ERRCHK(142, OUTCNT) = Val(dbReader("tb1_V_92") + dbReader("tb1_V_93") + dbReader("tb1_V_94")).ToString("#,0")
                    ERRCHK(206, OUTCNT) = If(dbReader("tb1_V_91") = (dbReader("tb1_V_92") + dbReader("tb1_V_93") + dbReader("tb1_V_94")), "○", "×")

                    ' EV01010 and EV01011 repeat the total-equals-three-parts pattern on the
                    ' A-suffixed columns.
                    ERRCHK(15, OUTCNT) = "EV01010"          '（52A）＝（53A）+（54A）+（55A）
                    ERRCHK(79, OUTCNT) = Val(dbReader("tb1_V_52A")).ToString("#,0")
                    ERRCHK(143, OUTCNT) = Val(dbReader("tb1_V_53A") + dbReader("tb1_V_54A") + dbReader("tb1_V_55A")).ToString("#,0")
                    ERRCHK(207, OUTCNT) = If(dbReader("tb1_V_52A") = (dbReader("tb1_V_53A") + dbReader("tb1_V_54A") + dbReader("tb1_V_55A")), "○", "×")

                    ERRCHK(16, OUTCNT) = "EV01011"          '（57A）＝（58A）+（59A）+（60A）
                    ERRCHK(80, OUTCNT) = Val(dbReader("tb1_V_57A")).ToString("#,0")
                    ERRCHK(144, OUTCNT) = Val(dbReader("tb1_V_58A") + dbReader("tb1_V_59A") + dbReader("tb1_V_60A")).ToString("#,0")
                    ERRCHK(208, OUTCNT) = If(dbReader("tb1_V_57A") = (dbReader("tb1_V_58A") + dbReader("tb1_V_59A") + dbReader("tb1_V_60A")), "○", "×")

                    '①と②は同値要件
                    ERRCHK(17, OUTCNT) = "EV01012"          '（5）＝（3）
                    ' The expected V_4 is Truncate(V_3 × 0.7 − V_111). Example: V_3=1,001 and
                    ' V_111=50 give 700.7 − 50 = 650.7, which truncates to 650, so V_4 must be 650
                    ' for ○. Truncate drops the fraction toward zero, so −12.7 becomes −12.
                    ERRCHK(81, OUTCNT) = Val(dbReader("tb1_V_4")).ToString("#,0")
                    ERRCHK(145, OUTCNT) = Truncate(Decimal.Parse(dbReader("tb1_V_3") * 0.7 - dbReader("tb1_V_111"))).ToString("#,0")
                    ERRCHK(209, OUTCNT) = If(dbReader("tb1_V_4") = Truncate(Decimal.Parse(dbReader("tb1_V_3") * 0.7 - dbReader("tb1_V_111"))), "○", "×")

                    '③と④は同値要件
                    ERRCHK(18, OUTCNT) = "EV01050"          '（16）＝（14－（4））×【０．７】－（113）＋（15）
                    ' The expected V_15 is Truncate((V_14 − v14) × 0.7 − V_113 + v15), where v14
                    ' and v15 are the 区分 4/5 sums. Example: V_14=1,000, v14=200, V_113=30 and
                    ' v15=40 give 800 × 0.7 − 30 + 40 = 570.
                    ERRCHK(82, OUTCNT) = Val(dbReader("tb1_V_15")).ToString("#,0")
                    ERRCHK(146, OUTCNT) = Truncate(Decimal.Parse((dbReader("tb1_V_14") - v14) * 0.7 - dbReader("tb1_V_113") + v15)).ToString("#,0")
                    ERRCHK(210, OUTCNT) = If(dbReader("tb1_V_15") = Truncate(Decimal.Parse((dbReader("tb1_V_14") - v14) * 0.7 - dbReader("tb1_V_113") + v15)), "○", "×")

                    '⑤と⑥は同値要件
                    ERRCHK(19, OUTCNT) = "EV01051"          '（26）＝（25－（6））×【０．７】－（115）＋（16）
                    ' EV01051, EV01052 and EV01053 apply the same formula to the 25/26, 36/37 and
                    ' 47/48 column pairs, subtracting V_115, V_117 and V_119 respectively.
                    ERRCHK(83, OUTCNT) = Val(dbReader("tb1_V_26")).ToString("#,0")
                    ERRCHK(147, OUTCNT) = Truncate(Decimal.Parse((dbReader("tb1_V_25") - v25) * 0.7 - dbReader("tb1_V_115") + v26)).ToString("#,0")
                    ERRCHK(211, OUTCNT) = If(dbReader("tb1_V_26") = Truncate(Decimal.Parse((dbReader("tb1_V_25") - v25) * 0.7 - dbReader("tb1_V_115") + v26)), "○", "×")

                    '⑦と⑧は同値要件
                    ERRCHK(20, OUTCNT) = "EV01052"          '（37）＝（36－（7））×【０．７】－（117）＋（17）
                    ERRCHK(84, OUTCNT) = Val(dbReader("tb1_V_37")).ToString("#,0")
                    ERRCHK(148, OUTCNT) = Truncate(Decimal.Parse((dbReader("tb1_V_36") - v36) * 0.7 - dbReader("tb1_V_117") + v37)).ToString("#,0")
                    ERRCHK(212, OUTCNT) = If(dbReader("tb1_V_37") = Truncate(Decimal.Parse((dbReader("tb1_V_36") - v36) * 0.7 - dbReader("tb1_V_117") + v37)), "○", "×")

                    '⑨と⑩は同値要件
                    ERRCHK(21, OUTCNT) = "EV01053"          '（48）＝（47－（8））×【０．７】－（119）＋（18）
                    ERRCHK(85, OUTCNT) = Val(dbReader("tb1_V_48")).ToString("#,0")
                    ERRCHK(149, OUTCNT) = Truncate(Decimal.Parse((dbReader("tb1_V_47") - v47) * 0.7 - dbReader("tb1_V_119") + v48)).ToString("#,0")
                    ERRCHK(213, OUTCNT) = If(dbReader("tb1_V_48") = Truncate(Decimal.Parse((dbReader("tb1_V_47") - v47) * 0.7 - dbReader("tb1_V_119") + v48)), "○", "×")

                    '⑪と⑫は同値要件
                    ERRCHK(22, OUTCNT) = "EV01054"          '（302）＝（301－（9の合計額））×【０．７】－（304）＋（19）
                    ' EV01054 uses the same formula on V_301/V_302, with V_304 as the subtracted
                    ' amount.
                    ERRCHK(86, OUTCNT) = Val(dbReader("tb1_V_302")).ToString("#,0")
                    ERRCHK(150, OUTCNT) = Truncate(Decimal.Parse((dbReader("tb1_V_301") - v301) * 0.7 - dbReader("tb1_V_304") + v302)).ToString("#,0")
                    ERRCHK(214, OUTCNT) = If(dbReader("tb1_V_302") = Truncate(Decimal.Parse((dbReader("tb1_V_301") - v301) * 0.7 - dbReader("tb1_V_304") + v302)), "○", "×")

                    ERRCHK(23, OUTCNT) = "EV01018"          '⑬⑭の同値要件によるエラーチェック
                    ERRCHK(87, OUTCNT) = Val(dbReader("tb1_V_59")).ToString("#,0")
                    ' Unlike the rules above, EV01018 and EV01019 take v58/v59 and v69/v70 from
                    ' the joined 区分=4 row rather than from the 区分 4/5 sums. When that row is
                    ' missing, both values are 0.
                    ERRCHK(151, OUTCNT) = Truncate(Decimal.Parse((dbReader("tb1_V_58") - v58) * 0.7 - dbReader("tb1_V_121") + v59)).ToString("#,0")
                    ERRCHK(215, OUTCNT) = If(dbReader("tb1_V_59") = Truncate(Decimal.Parse((dbReader("tb1_V_58") - v58) * 0.7 - dbReader("tb1_V_121") + v59)), "○", "×")

                    ERRCHK(24, OUTCNT) = "EV01019"          '⑮⑯の同値要件によるエラーチェック
                    ERRCHK(88, OUTCNT) = Val(dbReader("tb1_V_70")).ToString("#,0")
                    ERRCHK(152, OUTCNT) = Truncate(Decimal.Parse((dbReader("tb1_V_69") - v69) * 0.7 - dbReader("tb1_V_123") + v70)).ToString("#,0")
                    ERRCHK(216, OUTCNT) = If(dbReader("tb1_V_70") = Truncate(Decimal.Parse((dbReader("tb1_V_69") - v69) * 0.7 - dbReader("tb1_V_123") + v70)), "○", "×")

                    ERRCHK(25, OUTCNT) = "EV01055"          '⑰⑯の同値要件によるエラーチェック
                    ERRCHK(89, OUTCNT) = Val(dbReader("tb1_V_92")).ToString("#,0")
                    ' EV01055 returns to the 区分 4/5 sums, v91 and v92, and subtracts V_127.
                    ERRCHK(153, OUTCNT) = Truncate(Decimal.Parse((dbReader("tb1_V_91") - v91) * 0.7 - dbReader("tb1_V_127") + v92)).ToString("#,0")
                    ERRCHK(217, OUTCNT) = If(dbReader("tb1_V_92") = Truncate(Decimal.Parse((dbReader("tb1_V_91") - v91) * 0.7 - dbReader("tb1_V_127") + v92)), "○", "×")

                    ERRCHK(26, OUTCNT) = "EV01021"
                    ERRCHK(90, OUTCNT) = Val(dbReader("tb1_V_53A")).ToString("#,0")
                    ' The right cell is Truncate(V_52A × 0.7). Example: V_52A=1,235 gives 864.5,
                    ' shown as 864. The verdict compares V_53A with that same value after it has
                    ' been formatted as text.
                    ERRCHK(154, OUTCNT) = Truncate(Decimal.Parse(dbReader("tb1_V_52A") * 0.7)).ToString("#,0")
                    ERRCHK(218, OUTCNT) = If(dbReader("tb1_V_53A") = Truncate(Decimal.Parse(dbReader("tb1_V_52A") * 0.7)).ToString("#,0"), "○", "×")

                    ERRCHK(27, OUTCNT) = "EV01022"
                    ERRCHK(91, OUTCNT) = Val(dbReader("tb1_V_58A")).ToString("#,0")
                    ERRCHK(155, OUTCNT) = Truncate(Decimal.Parse(dbReader("tb1_V_57A") * 0.7)).ToString("#,0")
                    ERRCHK(219, OUTCNT) = If(dbReader("tb1_V_58A") = Truncate(Decimal.Parse(dbReader("tb1_V_57A") * 0.7)).ToString("#,0"), "○", "×")

                    'エラーチェックナンバー28は、削除した

                    ERRCHK(28, OUTCNT) = ""
                    ' Slots 28 to 41 carry an empty code. Each checks that a column of the 区分=0
                    ' row is at least the 区分 2/3/4 sum of that column. Example: V_12=500 against
                    ' v12=480 gives ○, and against 520 gives ×.
                    ERRCHK(92, OUTCNT) = Val(dbReader("tb1_V_12")).ToString("#,0")
                    ERRCHK(156, OUTCNT) = v12.ToString("#,0")
                    ERRCHK(220, OUTCNT) = If(dbReader("tb1_V_12") >= v12, "○", "×")

                    ERRCHK(29, OUTCNT) = ""
                    ERRCHK(93, OUTCNT) = Val(dbReader("tb1_V_23")).ToString("#,0")
                    ERRCHK(157, OUTCNT) = v23.ToString("#,0")
                    ERRCHK(221, OUTCNT) = If(dbReader("tb1_V_23") >= v23, "○", "×")

                    ERRCHK(30, OUTCNT) = ""
                    ERRCHK(94, OUTCNT) = Val(dbReader("tb1_V_34")).ToString("#,0")
                    ERRCHK(158, OUTCNT) = v34.ToString("#,0")
                    ERRCHK(222, OUTCNT) = If(dbReader("tb1_V_34") >= v34, "○", "×")

                    ERRCHK(31, OUTCNT) = ""
                    ERRCHK(95, OUTCNT) = Val(dbReader("tb1_V_45")).ToString("#,0")
                    ERRCHK(159, OUTCNT) = v45.ToString("#,0")
                    ERRCHK(223, OUTCNT) = If(dbReader("tb1_V_45") >= v45, "○", "×")

                    ERRCHK(32, OUTCNT) = ""
                    ERRCHK(96, OUTCNT) = Val(dbReader("tb1_V_300")).ToString("#,0")
                    ERRCHK(160, OUTCNT) = v300.ToString("#,0")
                    ERRCHK(224, OUTCNT) = If(dbReader("tb1_V_300") >= v300, "○", "×")

                    ERRCHK(33, OUTCNT) = ""
                    ERRCHK(97, OUTCNT) = Val(dbReader("tb1_V_67")).ToString("#,0")
                    ERRCHK(161, OUTCNT) = v67.ToString("#,0")
                    ERRCHK(225, OUTCNT) = If(dbReader("tb1_V_67") >= v67, "○", "×")

                    ERRCHK(34, OUTCNT) = ""
                    ERRCHK(98, OUTCNT) = Val(dbReader("tb1_V_89")).ToString("#,0")
                    ERRCHK(162, OUTCNT) = v89.ToString("#,0")
                    ERRCHK(226, OUTCNT) = If(dbReader("tb1_V_89") >= v89, "○", "×")

                    ERRCHK(35, OUTCNT) = ""
                    ' From slot 35 on, the total columns (V_14, V_25, V_36, V_47, V_301, V_69,
                    ' V_91) are compared with their own 区分 2/3/4 sums in v4_2 through v15_2.
                    ERRCHK(99, OUTCNT) = Val(dbReader("tb1_V_14")).ToString("#,0")
                    ERRCHK(163, OUTCNT) = v4_2.ToString("#,0")
                    ERRCHK(227, OUTCNT) = If(dbReader("tb1_V_14") >= v4_2, "○", "×")

                    ERRCHK(36, OUTCNT) = ""
                    ERRCHK(100, OUTCNT) = Val(dbReader("tb1_V_25")).ToString("#,0")
                    ERRCHK(164, OUTCNT) = v5_2.ToString("#,0")
                    ERRCHK(228, OUTCNT) = If(dbReader("tb1_V_25") >= v5_2, "○", "×")

                    ERRCHK(37, OUTCNT) = ""
                    ERRCHK(101, OUTCNT) = Val(dbReader("tb1_V_36")).ToString("#,0")
                    ERRCHK(165, OUTCNT) = v6_2.ToString("#,0")
                    ERRCHK(229, OUTCNT) = If(dbReader("tb1_V_36") >= v6_2, "○", "×")

                    ERRCHK(38, OUTCNT) = ""
                    ERRCHK(102, OUTCNT) = Val(dbReader("tb1_V_47")).ToString("#,0")
                    ERRCHK(166, OUTCNT) = v7_2.ToString("#,0")
                    ERRCHK(230, OUTCNT) = If(dbReader("tb1_V_47") >= v7_2, "○", "×")

                    ERRCHK(39, OUTCNT) = ""
                    ERRCHK(103, OUTCNT) = Val(dbReader("tb1_V_301")).ToString("#,0")
                    ERRCHK(167, OUTCNT) = v8_2.ToString("#,0")
                    ERRCHK(231, OUTCNT) = If(dbReader("tb1_V_301") >= v8_2, "○", "×")

                    ERRCHK(40, OUTCNT) = ""
                    ERRCHK(104, OUTCNT) = Val(dbReader("tb1_V_69")).ToString("#,0")
                    ERRCHK(168, OUTCNT) = v14_2.ToString("#,0")
                    ERRCHK(232, OUTCNT) = If(dbReader("tb1_V_69") >= v14_2, "○", "×")

                    ERRCHK(41, OUTCNT) = ""
                    ERRCHK(105, OUTCNT) = Val(dbReader("tb1_V_91")).ToString("#,0")
                    ERRCHK(169, OUTCNT) = v15_2.ToString("#,0")
                    ERRCHK(233, OUTCNT) = If(dbReader("tb1_V_91") >= v15_2, "○", "×")

                    ERRCHK(42, OUTCNT) = "EV01037"
                    ' EV01037 onward checks that a column does not exceed its paired column.
                    ' Example: V_1=80 with V_5=100 gives ○.
                    ERRCHK(106, OUTCNT) = Val(dbReader("tb1_V_1")).ToString("#,0")
                    ERRCHK(170, OUTCNT) = Val(dbReader("tb1_V_5")).ToString("#,0")
                    ERRCHK(234, OUTCNT) = If(dbReader("tb1_V_1") <= dbReader("tb1_V_5"), "○", "×")

                    ERRCHK(43, OUTCNT) = "EV01038"
                    ERRCHK(107, OUTCNT) = Val(dbReader("tb1_V_12")).ToString("#,0")
                    ERRCHK(171, OUTCNT) = Val(dbReader("tb1_V_16")).ToString("#,0")
                    ERRCHK(235, OUTCNT) = If(dbReader("tb1_V_12") <= dbReader("tb1_V_16"), "○", "×")

                    ERRCHK(44, OUTCNT) = "EV01039"
                    ERRCHK(108, OUTCNT) = Val(dbReader("tb1_V_23")).ToString("#,0")
                    ERRCHK(172, OUTCNT) = Val(dbReader("tb1_V_27")).ToString("#,0")
                    ERRCHK(236, OUTCNT) = If(dbReader("tb1_V_23") <= dbReader("tb1_V_27"), "○", "×")

                    ERRCHK(45, OUTCNT) = "EV01040"
                    ERRCHK(109, OUTCNT) = Val(dbReader("tb1_V_34")).ToString("#,0")
                    ERRCHK(173, OUTCNT) = Val(dbReader("tb1_V_38")).ToString("#,0")
                    ERRCHK(237, OUTCNT) = If(dbReader("tb1_V_34") <= dbReader("tb1_V_38"), "○", "×")

                    ERRCHK(46, OUTCNT) = "EV01041"
                    ERRCHK(110, OUTCNT) = Val(dbReader("tb1_V_45")).ToString("#,0")
                    ERRCHK(174, OUTCNT) = Val(dbReader("tb1_V_49")).ToString("#,0")
                    ' For this rule the yyyyMMdd text of 計算期間 is compared as a string with
                    ' "20110101". Both strings are eight digits wide, so text order matches date
                    ' order. On or after that date the rule is V_45 <= V_49, and before it they
                    ' must be equal. Example: a date of 20100401 sorts below the threshold, so 40
                    ' against 50 gives ×.
                    ERRCHK(238, OUTCNT) = If(計算期間.ToString("yyyyMMdd") >= "20110101", If(dbReader("tb1_V_45") <= dbReader("tb1_V_49"), "○", "×"), If(dbReader("tb1_V_45") = dbReader("tb1_V_49"), "○", "×"))


                    ERRCHK(47, OUTCNT) = "EV01042"
                    ERRCHK(111, OUTCNT) = Val(dbReader("tb1_V_300")).ToString("#,0")
                    ERRCHK(175, OUTCNT) = Val(dbReader("tb1_V_303")).ToString("#,0")
                    ' EV01042, like EV01037–EV01040, EV01045 and EV01046, has no date branch and
                    ' always uses <=.
                    ERRCHK(239, OUTCNT) = If(dbReader("tb1_V_300") <= dbReader("tb1_V_303"), "○", "×")

                    ERRCHK(48, OUTCNT) = "EV01043"
                    ERRCHK(112, OUTCNT) = Val(dbReader("tb1_V_56")).ToString("#,0")
                    ERRCHK(176, OUTCNT) = Val(dbReader("tb1_V_60")).ToString("#,0")
                    ' EV01043, EV01044 and EV01047 use the same date switch as EV01041: <= from
                    ' the threshold date onward, equality before it.
                    ERRCHK(240, OUTCNT) = If(計算期間.ToString("yyyyMMdd") >= "20110101", If(dbReader("tb1_V_56") <= dbReader("tb1_V_60"), "○", "×"), If(dbReader("tb1_V_56") = dbReader("tb1_V_60"), "○", "×"))

                    ERRCHK(49, OUTCNT) = "EV01044"
                    ERRCHK(113, OUTCNT) = Val(dbReader("tb1_V_67")).ToString("#,0")
                    ERRCHK(177, OUTCNT) = Val(dbReader("tb1_V_71")).ToString("#,0")
                    ERRCHK(241, OUTCNT) = If(計算期間.ToString("yyyyMMdd") >= "20110101", If(dbReader("tb1_V_67") <= dbReader("tb1_V_71"), "○", "×"), If(dbReader("tb1_V_67") = dbReader("tb1_V_71"), "○", "×"))

                    ERRCHK(50, OUTCNT) = "EV01045"
                    ERRCHK(114, OUTCNT) = Val(dbReader("tb1_V_89")).ToString("#,0")
                    ERRCHK(178, OUTCNT) = Val(dbReader("tb1_V_93")).ToString("#,0")
                    ERRCHK(242, OUTCNT) = If(dbReader("tb1_V_89") <= dbReader("tb1_V_93"), "○", "×")

                    ERRCHK(51, OUTCNT) = "EV01046"
                    ERRCHK(115, OUTCNT) = Val(dbReader("tb1_V_51A")).ToString("#,0")
                    ERRCHK(179, OUTCNT) = Val(dbReader("tb1_V_54A")).ToString("#,0")
                    ERRCHK(243, OUTCNT) = If(dbReader("tb1_V_51A") <= dbReader("tb1_V_54A"), "○", "×")

                    ERRCHK(52, OUTCNT) = "EV01047"
                    ERRCHK(116, OUTCNT) = Val(dbReader("tb1_V_56A")).ToString("#,0")
                    ERRCHK(180, OUTCNT) = Val(dbReader("tb1_V_59A")).ToString("#,0")
                    ERRCHK(244, OUTCNT) = If(計算期間.ToString("yyyyMMdd") >= "20110101", If(dbReader("tb1_V_56A") <= dbReader("tb1_V_59A"), "○", "×"), If(dbReader("tb1_V_56A") = dbReader("tb1_V_59A"), "○", "×"))
                End While

            End If

            ' The reader is disposed once the loop ends and then cleared, so the Finally block
            ' does not dispose it a second time.
            dbReader.Dispose()
            dbReader = Nothing

            Return True
        Catch ex As Exception
            ' The exception is rethrown with the method name prefixed to its message, and the
            ' original is kept as the inner exception.
            Throw New Exception("別VCHK年51 " & ex.Message, ex)
        Finally
            ' This cleanup only matters when an exception leaves the reader open, because the
            ' success path has already cleared it.
            If IsNothing(dbReader) = False Then
                dbReader.Dispose()
                dbReader = Nothing
            End If
        End Try

    End Function
#End Region

End Class
End Namespace
