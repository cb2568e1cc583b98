' Runs one pass of cross-checks over 別表V for a given TUKI, TCD and HCD, and appends one result
' column to the shared ERRCHK array for each matching row. A single query reads each 区分 5 row
' (tb1). For each such row it also reads the sums of the 区分 2 and 3 rows with the same key (the
' tb2 aliases) and the row with the same key one NENDO later (tb3). For each row the method
' derives a period flag from the NENDO and TUKI dates and fills the header cells. Then, per check,
' it writes an ID, the actual value, the comparison value and a ○ or × mark. ERRCHK and OUTCNT
' must be ready beforehand, since every row increments OUTCNT and grows ERRCHK.
Imports System
Imports Microsoft.VisualBasic
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports System.Math


Namespace KLTAN13
Partial Public Class ClsCheckTan
    ''' <summary>
    ''' Returns True only after every matching row has been appended to ERRCHK. Any failure is
    ''' rethrown from the Catch block, so a caller never receives False from a normal return. The
    ''' TUKI text is embedded as a quoted literal, and the two Integer codes are embedded as bare
    ''' numbers.
    ''' </summary>
    Function 別VCHK55(ByVal gﾈﾝﾄﾞ As String, ByVal gﾈﾝｹﾞﾂ As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer) As Boolean

        ' Declared outside Try so the Finally block can still dispose the reader when execution
        ' fails before the explicit dispose at the end of the Try.
        Dim odrTCH1 As OdbcDataReader = Nothing
        ' Built by plain concatenation, so every value embedded in it must be quote-escaped or
        ' numeric, as the WHERE clause below does.
        Dim strSQL As String = ""

        'SQL文の設定
        strSQL = "SELECT "

        ' Columns of the checked row itself. Each alias gets a tb1_ prefix so the reader can
        ' address it by name next to the tb2_ and tb3_ columns taken from the same table.
        strSQL &= " tb1.NENDO As tb1_NENDO"
        strSQL &= ", tb1.TUKI As tb1_TUKI"
        strSQL &= ", tb1.TCD As tb1_TCD"
        strSQL &= ", tb1.HCD As tb1_HCD"
        strSQL &= ", tb1.V_14 As tb1_V_14"
        strSQL &= ", tb1.V_15 As tb1_V_15"
        strSQL &= ", tb1.V_16 As tb1_V_16"
        strSQL &= ", tb1.V_17 As tb1_V_17"
        strSQL &= ", tb1.V_25 As tb1_V_25"
        strSQL &= ", tb1.V_26 As tb1_V_26"
        strSQL &= ", tb1.V_27 As tb1_V_27"
        strSQL &= ", tb1.V_28 As tb1_V_28"
        strSQL &= ", tb1.V_36 As tb1_V_36"
        strSQL &= ", tb1.V_37 As tb1_V_37"
        strSQL &= ", tb1.V_38 As tb1_V_38"
        strSQL &= ", tb1.V_39 As tb1_V_39"
        strSQL &= ", tb1.V_47 As tb1_V_47"
        strSQL &= ", tb1.V_48 As tb1_V_48"
        strSQL &= ", tb1.V_49 As tb1_V_49"
        strSQL &= ", tb1.V_50 As tb1_V_50"
        strSQL &= ", tb1.V_301 As tb1_V_301"
        strSQL &= ", tb1.V_302 As tb1_V_302"
        strSQL &= ", tb1.V_303 As tb1_V_303"
        strSQL &= ", tb1.V_305 As tb1_V_305"
        strSQL &= ", tb1.V_91 As tb1_V_91"
        strSQL &= ", tb1.V_92 As tb1_V_92"
        strSQL &= ", tb1.V_93 As tb1_V_93"
        strSQL &= ", tb1.V_94 As tb1_V_94"
        strSQL &= ", tb1.V_12 As tb1_V_12"
        strSQL &= ", tb1.V_23 As tb1_V_23"
        strSQL &= ", tb1.V_34 As tb1_V_34"
        strSQL &= ", tb1.V_45 As tb1_V_45"
        strSQL &= ", tb1.V_300 As tb1_V_300"
        strSQL &= ", tb1.V_89 As tb1_V_89"
        strSQL &= ", tb1.区分 As tb1_区分"
        strSQL &= ", tb1.V_62A As tb1_V_62A"
        strSQL &= ", tb1.V_63A As tb1_V_63A"
        strSQL &= ", tb1.V_64A As tb1_V_64A"
        strSQL &= ", tb1.V_65A As tb1_V_65A"
        strSQL &= ", tb1.V_61A As tb1_V_61A"
        ' Each correlated subquery sums one column over all rows that share NENDO, TUKI, TCD and
        ' HCD with tb1 and whose 区分 is 2 or 3. When no such row exists, SUM yields NULL, and the
        ' reading code turns that into 0.
        strSQL &= ", (SELECT SUM(V_14) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3)) As tb2_V_14"
        strSQL &= ", (SELECT SUM(V_15) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3)) As tb2_V_15"
        strSQL &= ", (SELECT SUM(V_25) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3)) As tb2_V_25"
        strSQL &= ", (SELECT SUM(V_26) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3)) As tb2_V_26"
        strSQL &= ", (SELECT SUM(V_36) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3)) As tb2_V_36"
        strSQL &= ", (SELECT SUM(V_37) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3)) As tb2_V_37"
        strSQL &= ", (SELECT SUM(V_47) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3)) As tb2_V_47"
        strSQL &= ", (SELECT SUM(V_48) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3)) As tb2_V_48"
        strSQL &= ", (SELECT SUM(V_301) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3)) As tb2_V_301"
        strSQL &= ", (SELECT SUM(V_302) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3)) As tb2_V_302"
        strSQL &= ", (SELECT SUM(V_91) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3)) As tb2_V_91"
        strSQL &= ", (SELECT SUM(V_92) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3)) As tb2_V_92"
        strSQL &= ", (SELECT SUM(V_12) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3)) As tb2_V_12"
        strSQL &= ", (SELECT SUM(V_23) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3)) As tb2_V_23"
        strSQL &= ", (SELECT SUM(V_34) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3)) As tb2_V_34"
        strSQL &= ", (SELECT SUM(V_45) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3)) As tb2_V_45"
        strSQL &= ", (SELECT SUM(V_300) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3)) As tb2_V_300"
        strSQL &= ", (SELECT SUM(V_89) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3)) As tb2_V_89"
        ' These subqueries repeat sums already selected above. Identical subqueries return
        ' identical values, so a by-name lookup gets the same number whichever copy it reaches.
        strSQL &= ", (SELECT SUM(V_25) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3)) As tb2_V_25"
        strSQL &= ", (SELECT SUM(V_36) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3)) As tb2_V_36"
        strSQL &= ", (SELECT SUM(V_47) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3)) As tb2_V_47"
        strSQL &= ", (SELECT SUM(V_301) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3)) As tb2_V_301"
        strSQL &= ", (SELECT SUM(V_91) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3)) As tb2_V_91"
        strSQL &= ", (SELECT SUM(V_61A) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3)) As tb2_V_61A"
        strSQL &= ", (SELECT SUM(V_62A) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3)) As tb2_V_62A"
        strSQL &= ", (SELECT SUM(V_62A) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3)) As tb2_V_62A"
        strSQL &= ", (SELECT SUM(V_63A) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=2 OR 区分=3)) As tb2_V_63A"
        ' These tb3 columns come from the LEFT JOIN below and are NULL when no row exists for the
        ' following NENDO.
        strSQL &= ", tb3.V_12 As tb3_V_12"
        strSQL &= ", tb3.V_23 As tb3_V_23"
        strSQL &= ", tb3.V_34 As tb3_V_34"
        strSQL &= ", tb3.V_45 As tb3_V_45"
        strSQL &= ", tb3.V_300 As tb3_V_300"
        strSQL &= ", tb3.V_89 As tb3_V_89"
        strSQL &= ", tb3.V_61A As tb3_V_61A"

        ' tb1 and tb3 are the same table. tb3 matches the row with equal TUKI, TCD, HCD and 区分
        ' whose NENDO is exactly one year after tb1's, using the database's interval arithmetic.
        strSQL &= " FROM 別表V As tb1 "
        strSQL &= "      LEFT JOIN 別表V As tb3"
        strSQL &= "             ON(tb3.TUKI=tb1.TUKI AND tb3.TCD=tb1.TCD AND tb3.HCD=tb1.HCD AND tb3.NENDO=(tb1.NENDO + interval '1 years') AND tb3.区分=tb1.区分)"
        ' Single quotes in the TUKI text are doubled so the literal stays closed, and TCD and HCD
        ' are Integers concatenated as digits. Only 区分 5 rows are checked, which also pins the
        ' joined tb3 row to 区分 5.
        strSQL &= " WHERE tb1.TUKI='" & Replace(gﾈﾝｹﾞﾂ, "'", "''") & "' AND tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " AND tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " AND tb1.区分=5 "

        '各チェック 区分
        Dim 区分 As Decimal

        別VCHK55 = False
        ' 別VCHK55 was preset to False, but any exception leaves through the Throw in the Catch, so
        ' that False value never reaches a caller.
        Try
            'SQL実行
            odrTCH1 = dbj.ExecuteSql2(strSQL)

            ' With no matching rows nothing is appended and OUTCNT stays unchanged, and the method
            ' still returns True.
            If odrTCH1.HasRows = True Then

                ' Each row read becomes exactly one new column of ERRCHK.
                Do While odrTCH1.Read

                    ' A NULL NENDO makes this Date conversion throw, which aborts the whole pass
                    ' through the Catch block.
                    Dim wﾈﾝﾄﾞo As Date = odrTCH1("tb1_NENDO")

                    '「Ｖ表（４）内訳表」
                    Dim labels(34) As String
                    ' labels holds 35 strings, indexes 0 to 34. Each starts as "0" so that a NULL
                    ' column later parses to 0 through Val, and the Do ... Loop While form runs
                    ' the body before testing, covering index 34 as well.
                    Dim L As Integer = 0
                    Do
                        labels(L) = "0"
                        L += 1
                    Loop While L <= 34

                    ' Copies the tb2 sums into indexes 0 to 26 and the following-year tb3 values
                    ' into 27 to 33. Each database value becomes a string on assignment and is
                    ' turned back into a number by Val below.
                    If odrTCH1.HasRows = True Then

                        If IsDBNull(odrTCH1("tb2_V_14")) = False Then labels(0) = odrTCH1("tb2_V_14")
                        If IsDBNull(odrTCH1("tb2_V_15")) = False Then labels(1) = odrTCH1("tb2_V_15")
                        If IsDBNull(odrTCH1("tb2_V_25")) = False Then labels(2) = odrTCH1("tb2_V_25")
                        If IsDBNull(odrTCH1("tb2_V_26")) = False Then labels(3) = odrTCH1("tb2_V_26")
                        If IsDBNull(odrTCH1("tb2_V_36")) = False Then labels(4) = odrTCH1("tb2_V_36")
                        If IsDBNull(odrTCH1("tb2_V_37")) = False Then labels(5) = odrTCH1("tb2_V_37")
                        If IsDBNull(odrTCH1("tb2_V_47")) = False Then labels(6) = odrTCH1("tb2_V_47")
                        If IsDBNull(odrTCH1("tb2_V_48")) = False Then labels(7) = odrTCH1("tb2_V_48")
                        If IsDBNull(odrTCH1("tb2_V_301")) = False Then labels(8) = odrTCH1("tb2_V_301")
                        If IsDBNull(odrTCH1("tb2_V_302")) = False Then labels(9) = odrTCH1("tb2_V_302")
                        If IsDBNull(odrTCH1("tb2_V_91")) = False Then labels(10) = odrTCH1("tb2_V_91")
                        If IsDBNull(odrTCH1("tb2_V_92")) = False Then labels(11) = odrTCH1("tb2_V_92")
                        If IsDBNull(odrTCH1("tb2_V_12")) = False Then labels(12) = odrTCH1("tb2_V_12")
                        If IsDBNull(odrTCH1("tb2_V_23")) = False Then labels(13) = odrTCH1("tb2_V_23")
                        If IsDBNull(odrTCH1("tb2_V_34")) = False Then labels(14) = odrTCH1("tb2_V_34")
                        If IsDBNull(odrTCH1("tb2_V_45")) = False Then labels(15) = odrTCH1("tb2_V_45")
                        If IsDBNull(odrTCH1("tb2_V_300")) = False Then labels(16) = odrTCH1("tb2_V_300")
                        If IsDBNull(odrTCH1("tb2_V_89")) = False Then labels(17) = odrTCH1("tb2_V_89")
                        If IsDBNull(odrTCH1("tb2_V_25")) = False Then labels(18) = odrTCH1("tb2_V_25")
                        If IsDBNull(odrTCH1("tb2_V_36")) = False Then labels(19) = odrTCH1("tb2_V_36")
                        If IsDBNull(odrTCH1("tb2_V_47")) = False Then labels(20) = odrTCH1("tb2_V_47")
                        If IsDBNull(odrTCH1("tb2_V_301")) = False Then labels(21) = odrTCH1("tb2_V_301")
                        If IsDBNull(odrTCH1("tb2_V_91")) = False Then labels(22) = odrTCH1("tb2_V_91")
                        If IsDBNull(odrTCH1("tb2_V_61A")) = False Then labels(23) = odrTCH1("tb2_V_61A")
                        If IsDBNull(odrTCH1("tb2_V_62A")) = False Then labels(24) = odrTCH1("tb2_V_62A")
                        If IsDBNull(odrTCH1("tb2_V_62A")) = False Then labels(25) = odrTCH1("tb2_V_62A")
                        If IsDBNull(odrTCH1("tb2_V_63A")) = False Then labels(26) = odrTCH1("tb2_V_63A")
                        ' A missing next-year row leaves indexes 27 to 33 at "0". For 区分 2 the _p
                        ' comparison values then drop to 0, and their "not greater than" checks
                        ' pass whenever the row's own value is zero or more.
                        If IsDBNull(odrTCH1("tb3_V_12")) = False Then labels(27) = odrTCH1("tb3_V_12")
                        If IsDBNull(odrTCH1("tb3_V_23")) = False Then labels(28) = odrTCH1("tb3_V_23")
                        If IsDBNull(odrTCH1("tb3_V_34")) = False Then labels(29) = odrTCH1("tb3_V_34")
                        If IsDBNull(odrTCH1("tb3_V_45")) = False Then labels(30) = odrTCH1("tb3_V_45")
                        If IsDBNull(odrTCH1("tb3_V_300")) = False Then labels(31) = odrTCH1("tb3_V_300")
                        If IsDBNull(odrTCH1("tb3_V_89")) = False Then labels(32) = odrTCH1("tb3_V_89")
                        If IsDBNull(odrTCH1("tb3_V_61A")) = False Then labels(33) = odrTCH1("tb3_V_61A")

                    End If

                    ' Both dates are normalised through a yyyy/MM/dd string. The 区分 flag is 0 when
                    ' TUKI is not in month 05, 1 when it is in month 05 of the same calendar year
                    ' as NENDO, and 2 when it is in month 05 of another year. For example, a NENDO
                    ' in year Y with a TUKI in month 05 of year Y+1 gives 2.
                    Dim tbl_date As Date = Date.Parse(Date.Parse(odrTCH1("tb1_NENDO")).ToString("yyyy/MM/dd"))
                    Dim deta_date As Date = Date.Parse(Date.Parse(odrTCH1("tb1_TUKI")).ToString("yyyy/MM/dd"))

                    区分 = If(deta_date.ToString("MM") = "05", If(tbl_date.ToString("yyyy") = deta_date.ToString("yyyy"), 1, 2), 0)
                    ' gettuki is tested again beside 区分 = 2 in the _p values. Since 区分 2 only
                    ' arises for month 05, both tests agree.
                    Dim gettuki As String = deta_date.ToString("MM")

                    'マスターから条件を取得
                    Dim mas55_14 As Decimal = Val(labels(0))
                    ' mas55_14 to mas55_89 hold the summed 区分 2 and 3 values. Val turns the "0"
                    ' placeholder into 0, so a key without such rows compares against zero.
                    Dim mas55_16 As Decimal = Val(labels(1))
                    Dim mas55_25 As Decimal = Val(labels(2))
                    Dim mas55_27 As Decimal = Val(labels(3))
                    Dim mas55_36 As Decimal = Val(labels(4))
                    Dim mas55_38 As Decimal = Val(labels(5))
                    Dim mas55_47 As Decimal = Val(labels(6))
                    Dim mas55_49 As Decimal = Val(labels(7))
                    Dim mas55_301 As Decimal = Val(labels(8))
                    Dim mas55_303 As Decimal = Val(labels(9))
                    Dim mas55_91 As Decimal = Val(labels(10))
                    Dim mas55_93 As Decimal = Val(labels(11))
                    Dim mas55_12 As Decimal = Val(labels(12))
                    Dim mas55_23 As Decimal = Val(labels(13))
                    Dim mas55_34 As Decimal = Val(labels(14))
                    Dim mas55_45 As Decimal = Val(labels(15))
                    Dim mas55_300 As Decimal = Val(labels(16))
                    Dim mas55_89 As Decimal = Val(labels(17))

                    ' These repeat the sums at labels 0, 2, 4, 6, 8 and 10 under separate names
                    ' for the lower-bound checks EV05030 to EV05036.
                    Dim mas55_14_16 As Decimal = Val(labels(0))
                    Dim mas55_25_27 As Decimal = Val(labels(2))
                    Dim mas55_36_38 As Decimal = Val(labels(4))
                    Dim mas55_47_49 As Decimal = Val(labels(6))
                    Dim mas55_301_303 As Decimal = Val(labels(8))
                    Dim mas55_91_93 As Decimal = Val(labels(10))

                    ' When 区分 is 2, the comparison value is the same column from the tb3 row one
                    ' NENDO later (labels 27 to 33, or 0 if that row is absent). Otherwise it is
                    ' the row's own column. A NULL own column fails the Decimal conversion and
                    ' aborts the pass.
                    Dim mas55_12_p As Decimal = If(区分 = 2 And gettuki = "05", Val(labels(27)), odrTCH1("tb1_V_12"))
                    Dim mas55_23_p As Decimal = If(区分 = 2 And gettuki = "05", Val(labels(28)), odrTCH1("tb1_V_23"))
                    Dim mas55_34_p As Decimal = If(区分 = 2 And gettuki = "05", Val(labels(29)), odrTCH1("tb1_V_34"))
                    Dim mas55_45_p As Decimal = If(区分 = 2 And gettuki = "05", Val(labels(30)), odrTCH1("tb1_V_45"))
                    Dim mas55_300_p As Decimal = If(区分 = 2 And gettuki = "05", Val(labels(31)), odrTCH1("tb1_V_300"))
                    Dim mas55_89_p As Decimal = If(区分 = 2 And gettuki = "05", Val(labels(32)), odrTCH1("tb1_V_89"))

                    Dim mas55_61A_p As Decimal = If(区分 = 2 And gettuki = "05", Val(labels(33)), odrTCH1("tb1_V_61A"))

                    ' These feed the V_61A to V_63A checks. mas62a_24 reads the 61A sum, mas62a_25
                    ' and mas62a_26 both read index 24 (the 62A sum), and mas62a_28 reads index 26
                    ' (the 63A sum).
                    Dim mas62a_24 As Decimal = Val(labels(23))
                    Dim mas62a_25 As Decimal = Val(labels(24))
                    Dim mas62a_26 As Decimal = Val(labels(24))
                    Dim mas62a_28 As Decimal = Val(labels(26))

                    'ERRCHKに格納
                    OUTCNT += 1
                    ' OUTCNT is incremented first, so the new result always sits at the highest
                    ' column index. ReDim Preserve may change only the last bound, so ERRCHK must
                    ' already have 400 as its first upper bound or be Nothing. Within a column, a
                    ' check whose ID is at index k keeps its actual value at k+64, its comparison
                    ' value at k+128 and its ○/× mark at k+192.
                    ReDim Preserve ERRCHK(400, OUTCNT) '項目数を変更すること


                    '抽出日時
                    ERRCHK(0, OUTCNT) = Date.Parse(odrTCH1("tb1_NENDO")).ToString("yyyy/MM/dd")

                    '抽出月
                    If Not IsDBNull(odrTCH1("tb1_TUKI")) Then
                        ERRCHK(1, OUTCNT) = Date.Parse(odrTCH1("tb1_TUKI")).ToString("yyyy/MM/dd")
                    Else
                        ERRCHK(1, OUTCNT) = ""
                    End If

                    'メニュー用ﾃｰﾌﾞﾙ
                    ERRCHK(2, OUTCNT) = odrTCH1("tb1_TCD")
                    ' TCD and HCD are copied from the row as returned; the WHERE clause makes them
                    ' equal to the parameters.
                    ERRCHK(3, OUTCNT) = odrTCH1("tb1_HCD")

                    '項目名称
                    ERRCHK(4, OUTCNT) = If(区分 = 0 Or 区分 = 1, "給付別表Ｖ表（５）", "給付別表Ｖ表（５）［前年度］")

                    ' 区分 0 or 1 stores the current-year label and 9. 区分 2 stores the previous-year
                    ' label and 10.
                    ERRCHK(5, OUTCNT) = If(区分 = 0 Or 区分 = 1, 9, 10)

                    'ｴﾗｰCD
                    ERRCHK(7, OUTCNT) = "EV05002"

                    'ﾃﾞｰﾀ内容
                    ERRCHK(71, OUTCNT) = Val(odrTCH1("tb1_V_14")).ToString("#,0")
                    ' Sum check: the three detail columns are added through late binding, and the
                    ' mark is ○ only when their total equals V_14. For example, 100 + 20 + 5
                    ' against a V_14 of 125 yields ○.
                    ERRCHK(135, OUTCNT) = Val(odrTCH1("tb1_V_15") + odrTCH1("tb1_V_16") + odrTCH1("tb1_V_17")).ToString("#,0")
                    ' The mark compares the raw column values rather than the formatted strings,
                    ' so the thousands separators added by "#,0" play no part in the result.
                    ERRCHK(199, OUTCNT) = If(odrTCH1("tb1_V_14") = odrTCH1("tb1_V_15") + odrTCH1("tb1_V_16") + odrTCH1("tb1_V_17"), "○", "×")

                    'チェックＩＤ
                    ERRCHK(8, OUTCNT) = "EV05003"

                    'ﾃﾞｰﾀ内容
                    ERRCHK(72, OUTCNT) = Val(odrTCH1("tb1_V_25")).ToString("#,0")
                    ERRCHK(136, OUTCNT) = Val(odrTCH1("tb1_V_26") + odrTCH1("tb1_V_27") + odrTCH1("tb1_V_28")).ToString("#,0")
                    ERRCHK(200, OUTCNT) = If(odrTCH1("tb1_V_25") = odrTCH1("tb1_V_26") + odrTCH1("tb1_V_27") + odrTCH1("tb1_V_28"), "○", "×")

                    'チェックＩＤ
                    ERRCHK(9, OUTCNT) = "EV05004"

                    'ﾃﾞｰﾀ内容
                    ERRCHK(73, OUTCNT) = Val(odrTCH1("tb1_V_36")).ToString("#,0")
                    ERRCHK(137, OUTCNT) = Val(odrTCH1("tb1_V_37") + odrTCH1("tb1_V_38") + odrTCH1("tb1_V_39")).ToString("#,0")
                    ERRCHK(201, OUTCNT) = If(odrTCH1("tb1_V_36") = odrTCH1("tb1_V_37") + odrTCH1("tb1_V_38") + odrTCH1("tb1_V_39"), "○", "×")

                    'チェックＩＤ
                    ERRCHK(10, OUTCNT) = "EV05005"

                    'ﾃﾞｰﾀ内容
                    ERRCHK(74, OUTCNT) = Val(odrTCH1("tb1_V_47")).ToString("#,0")
                    ERRCHK(138, OUTCNT) = Val(odrTCH1("tb1_V_48") + odrTCH1("tb1_V_49") + odrTCH1("tb1_V_50")).ToString("#,0")
                    ERRCHK(202, OUTCNT) = If(odrTCH1("tb1_V_47") = odrTCH1("tb1_V_48") + odrTCH1("tb1_V_49") + odrTCH1("tb1_V_50"), "○", "×")

                    'チェックＩＤ
                    ERRCHK(11, OUTCNT) = "EV05006"

                    'ﾃﾞｰﾀ内容
                    ERRCHK(75, OUTCNT) = Val(odrTCH1("tb1_V_301")).ToString("#,0")
                    ERRCHK(139, OUTCNT) = Val(odrTCH1("tb1_V_302") + odrTCH1("tb1_V_303") + odrTCH1("tb1_V_305")).ToString("#,0")
                    ERRCHK(203, OUTCNT) = If(odrTCH1("tb1_V_301") = odrTCH1("tb1_V_302") + odrTCH1("tb1_V_303") + odrTCH1("tb1_V_305"), "○", "×")

                    'チェックＩＤ
                    ERRCHK(14, OUTCNT) = "EV05009"

                    'ﾃﾞｰﾀ内容
                    ERRCHK(78, OUTCNT) = Val(odrTCH1("tb1_V_91")).ToString("#,0")
                    ERRCHK(142, OUTCNT) = Val(odrTCH1("tb1_V_92") + odrTCH1("tb1_V_93") + odrTCH1("tb1_V_94")).ToString("#,0")
                    ERRCHK(206, OUTCNT) = If(odrTCH1("tb1_V_91") = odrTCH1("tb1_V_92") + odrTCH1("tb1_V_93") + odrTCH1("tb1_V_94"), "○", "×")

                    'チェックＩＤ
                    ERRCHK(18, OUTCNT) = "EV05013"

                    'ﾃﾞｰﾀ内容
                    ERRCHK(82, OUTCNT) = Val(odrTCH1("tb1_V_15")).ToString("#,0")
                    ' Formula check: the expected V_15 is the truncated value of (V_14 − mas55_14)
                    ' × 0.7 + mas55_16. With V_14 = 1000, mas55_14 = 200 and mas55_16 = 50, this
                    ' gives 800 × 0.7 + 50 = 610, and V_15 must equal 610 exactly. Truncate drops
                    ' any fraction toward zero, so 610.9 would also give 610.
                    ERRCHK(146, OUTCNT) = Truncate(Decimal.Parse((odrTCH1("tb1_V_14") - mas55_14) * 0.7 + mas55_16)).ToString("#,0")
                    ERRCHK(210, OUTCNT) = If(odrTCH1("tb1_V_15") = Truncate(Decimal.Parse((odrTCH1("tb1_V_14") - mas55_14) * 0.7 + mas55_16)), "○", "×")

                    'チェックＩＤ
                    ERRCHK(19, OUTCNT) = "EV05014"

                    'ﾃﾞｰﾀ内容
                    ERRCHK(83, OUTCNT) = Val(odrTCH1("tb1_V_26")).ToString("#,0")
                    ' Same formula pattern as EV05013, applied to the V_25 group with mas55_25
                    ' subtracted and mas55_27 added.
                    ERRCHK(147, OUTCNT) = Truncate(Decimal.Parse((odrTCH1("tb1_V_25") - mas55_25) * 0.7 + mas55_27)).ToString("#,0")
                    ERRCHK(211, OUTCNT) = If(odrTCH1("tb1_V_26") = Truncate(Decimal.Parse((odrTCH1("tb1_V_25") - mas55_25) * 0.7 + mas55_27)), "○", "×")

                    'チェックＩＤ
                    ERRCHK(20, OUTCNT) = "EV05015"

                    'ﾃﾞｰﾀ内容
                    ERRCHK(84, OUTCNT) = Val(odrTCH1("tb1_V_37")).ToString("#,0")
                    ERRCHK(148, OUTCNT) = Truncate(Decimal.Parse((odrTCH1("tb1_V_36") - mas55_36) * 0.7 + mas55_38)).ToString("#,0")
                    ERRCHK(212, OUTCNT) = If(odrTCH1("tb1_V_37") = Truncate(Decimal.Parse((odrTCH1("tb1_V_36") - mas55_36) * 0.7 + mas55_38)), "○", "×")

                    'チェックＩＤ
                    ERRCHK(21, OUTCNT) = "EV05016"

                    'ﾃﾞｰﾀ内容
                    ERRCHK(85, OUTCNT) = Val(odrTCH1("tb1_V_48")).ToString("#,0")
                    ERRCHK(149, OUTCNT) = Truncate(Decimal.Parse((odrTCH1("tb1_V_47") - mas55_47) * 0.7 + mas55_49)).ToString("#,0")
                    ERRCHK(213, OUTCNT) = If(odrTCH1("tb1_V_48") = Truncate(Decimal.Parse((odrTCH1("tb1_V_47") - mas55_47) * 0.7 + mas55_49)), "○", "×")

                    'チェックＩＤ
                    ERRCHK(22, OUTCNT) = "EV05017"

                    'ﾃﾞｰﾀ内容
                    ERRCHK(86, OUTCNT) = Val(odrTCH1("tb1_V_302")).ToString("#,0")
                    ERRCHK(150, OUTCNT) = Truncate(Decimal.Parse((odrTCH1("tb1_V_301") - mas55_301) * 0.7 + mas55_303)).ToString("#,0")
                    ERRCHK(214, OUTCNT) = If(odrTCH1("tb1_V_302") = Truncate(Decimal.Parse((odrTCH1("tb1_V_301") - mas55_301) * 0.7 + mas55_303)), "○", "×")

                    'チェックＩＤ
                    ERRCHK(25, OUTCNT) = "EV05020"

                    'ﾃﾞｰﾀ内容
                    ERRCHK(89, OUTCNT) = Val(odrTCH1("tb1_V_92")).ToString("#,0")
                    ERRCHK(153, OUTCNT) = Truncate(Decimal.Parse((odrTCH1("tb1_V_91") - mas55_91) * 0.7 + mas55_93)).ToString("#,0")
                    ' This is the last of the six formula checks on tb1 groups. Indexes between
                    ' the used check IDs, such as 12, 13 and 15 to 17, are not written by this
                    ' routine and keep whatever ERRCHK already held.
                    ERRCHK(217, OUTCNT) = If(odrTCH1("tb1_V_92") = Truncate(Decimal.Parse((odrTCH1("tb1_V_91") - mas55_91) * 0.7 + mas55_93)), "○", "×")

                    'チェックＩＤ
                    ERRCHK(28, OUTCNT) = "EV05023"

                    'ﾃﾞｰﾀ内容
                    ERRCHK(92, OUTCNT) = Val(odrTCH1("tb1_V_12")).ToString("#,0")
                    ERRCHK(156, OUTCNT) = mas55_12.ToString("#,0")
                    ' Lower-bound check: ○ when the row's V_12 is at least the summed V_12 of the
                    ' 区分 2 and 3 rows. With no such rows the bound is 0, so any value of zero or
                    ' more passes.
                    ERRCHK(220, OUTCNT) = If(odrTCH1("tb1_V_12") >= mas55_12, "○", "×")

                    'チェックＩＤ
                    ERRCHK(29, OUTCNT) = "EV05024"

                    'ﾃﾞｰﾀ内容
                    ERRCHK(93, OUTCNT) = Val(odrTCH1("tb1_V_23")).ToString("#,0")
                    ERRCHK(157, OUTCNT) = mas55_23.ToString("#,0")
                    ERRCHK(221, OUTCNT) = If(odrTCH1("tb1_V_23") >= mas55_23, "○", "×")

                    'チェックＩＤ
                    ERRCHK(30, OUTCNT) = "EV05025"

                    'ﾃﾞｰﾀ内容
                    ERRCHK(94, OUTCNT) = Val(odrTCH1("tb1_V_34")).ToString("#,0")
                    ERRCHK(158, OUTCNT) = mas55_34.ToString("#,0")
                    ERRCHK(222, OUTCNT) = If(odrTCH1("tb1_V_34") >= mas55_34, "○", "×")

                    'チェックＩＤ
                    ERRCHK(31, OUTCNT) = "EV05026"

                    'ﾃﾞｰﾀ内容
                    ERRCHK(95, OUTCNT) = Val(odrTCH1("tb1_V_45")).ToString("#,0")
                    ERRCHK(159, OUTCNT) = mas55_45.ToString("#,0")
                    ERRCHK(223, OUTCNT) = If(odrTCH1("tb1_V_45") >= mas55_45, "○", "×")

                    'チェックＩＤ
                    ERRCHK(32, OUTCNT) = "EV05027"

                    'ﾃﾞｰﾀ内容
                    ERRCHK(96, OUTCNT) = Val(odrTCH1("tb1_V_300")).ToString("#,0")
                    ERRCHK(160, OUTCNT) = mas55_300.ToString("#,0")
                    ERRCHK(224, OUTCNT) = If(odrTCH1("tb1_V_300") >= mas55_300, "○", "×")

                    'チェックＩＤ
                    ERRCHK(34, OUTCNT) = "EV05029"

                    'ﾃﾞｰﾀ内容
                    ERRCHK(98, OUTCNT) = Val(odrTCH1("tb1_V_89")).ToString("#,0")
                    ERRCHK(162, OUTCNT) = mas55_89.ToString("#,0")
                    ERRCHK(226, OUTCNT) = If(odrTCH1("tb1_V_89") >= mas55_89, "○", "×")

                    'チェックＩＤ
                    ERRCHK(35, OUTCNT) = "EV05030"

                    'ﾃﾞｰﾀ内容
                    ERRCHK(99, OUTCNT) = Val(odrTCH1("tb1_V_14")).ToString("#,0")
                    ERRCHK(163, OUTCNT) = mas55_14_16.ToString("#,0")
                    ' Same lower-bound rule, applied to V_14 against the same summed value, held
                    ' here as mas55_14_16.
                    ERRCHK(227, OUTCNT) = If(odrTCH1("tb1_V_14") >= mas55_14_16, "○", "×")

                    'チェックＩＤ
                    ERRCHK(36, OUTCNT) = "EV05031"

                    'ﾃﾞｰﾀ内容
                    ERRCHK(100, OUTCNT) = Val(odrTCH1("tb1_V_25")).ToString("#,0")
                    ERRCHK(164, OUTCNT) = mas55_25_27.ToString("#,0")
                    ERRCHK(228, OUTCNT) = If(odrTCH1("tb1_V_25") >= mas55_25_27, "○", "×")

                    'チェックＩＤ
                    ERRCHK(37, OUTCNT) = "EV05032"

                    'ﾃﾞｰﾀ内容
                    ERRCHK(101, OUTCNT) = Val(odrTCH1("tb1_V_36")).ToString("#,0")
                    ERRCHK(165, OUTCNT) = mas55_36_38.ToString("#,0")
                    ERRCHK(229, OUTCNT) = If(odrTCH1("tb1_V_36") >= mas55_36_38, "○", "×")

                    'チェックＩＤ
                    ERRCHK(38, OUTCNT) = "EV05033"

                    'ﾃﾞｰﾀ内容
                    ERRCHK(102, OUTCNT) = Val(odrTCH1("tb1_V_47")).ToString("#,0")
                    ERRCHK(166, OUTCNT) = mas55_47_49.ToString("#,0")
                    ERRCHK(230, OUTCNT) = If(odrTCH1("tb1_V_47") >= mas55_47_49, "○", "×")

                    'チェックＩＤ
                    ERRCHK(39, OUTCNT) = "EV05034"

                    'ﾃﾞｰﾀ内容
                    ERRCHK(103, OUTCNT) = Val(odrTCH1("tb1_V_301")).ToString("#,0")
                    ERRCHK(167, OUTCNT) = mas55_301_303.ToString("#,0")
                    ERRCHK(231, OUTCNT) = If(odrTCH1("tb1_V_301") >= mas55_301_303, "○", "×")

                    'チェックＩＤ
                    ERRCHK(41, OUTCNT) = "EV05036"

                    'ﾃﾞｰﾀ内容
                    ERRCHK(105, OUTCNT) = Val(odrTCH1("tb1_V_91")).ToString("#,0")
                    ERRCHK(169, OUTCNT) = mas55_91_93.ToString("#,0")
                    ERRCHK(233, OUTCNT) = If(odrTCH1("tb1_V_91") >= mas55_91_93, "○", "×")

                    'チェックＩＤ
                    ERRCHK(43, OUTCNT) = If(Date.Parse(odrTCH1("tb1_TUKI")).ToString("yyyyMMdd") < "20080701" Or 区分 = 1, "", "EV05038")

                    'ﾃﾞｰﾀ内容
                    ERRCHK(107, OUTCNT) = mas55_12_p.ToString("#,0")
                    ' The check ID at index 43 is left blank when TUKI, formatted as yyyyMMdd, is
                    ' below the fixed threshold, or when 区分 is 1. Fixed-width digit strings
                    ' compare in date order. The values and the mark are still written either way.
                    ERRCHK(171, OUTCNT) = Val(odrTCH1("tb1_V_16")).ToString("#,0")
                    ' ○ when the comparison value (the row's own V_12, or the next-year V_12 for
                    ' 区分 2) does not exceed V_16.
                    ERRCHK(235, OUTCNT) = If(mas55_12_p <= odrTCH1("tb1_V_16"), "○", "×")

                    'チェックＩＤ
                    ERRCHK(44, OUTCNT) = If(区分 = 1, "", "EV05039")

                    'ﾃﾞｰﾀ内容
                    ERRCHK(108, OUTCNT) = mas55_23_p.ToString("#,0")
                    ERRCHK(172, OUTCNT) = Val(odrTCH1("tb1_V_27")).ToString("#,0")
                    ERRCHK(236, OUTCNT) = If(mas55_23_p <= odrTCH1("tb1_V_27"), "○", "×")

                    'チェックＩＤ
                    ERRCHK(45, OUTCNT) = If(区分 = 1, "", "EV05040")

                    'ﾃﾞｰﾀ内容
                    ERRCHK(109, OUTCNT) = mas55_34_p.ToString("#,0")
                    ERRCHK(173, OUTCNT) = Val(odrTCH1("tb1_V_38")).ToString("#,0")
                    ERRCHK(237, OUTCNT) = If(mas55_34_p <= odrTCH1("tb1_V_38"), "○", "×")

                    'チェックＩＤ
                    ERRCHK(46, OUTCNT) = If(区分 = 1, "", "EV05055")

                    'ﾃﾞｰﾀ内容
                    ERRCHK(110, OUTCNT) = mas55_45_p.ToString("#,0")
                    ERRCHK(174, OUTCNT) = Val(odrTCH1("tb1_V_49")).ToString("#,0")
                    ' Unlike the neighbouring checks, this one marks ○ only when mas55_45_p and
                    ' V_49 are exactly equal.
                    ERRCHK(238, OUTCNT) = If(mas55_45_p = odrTCH1("tb1_V_49"), "○", "×")

                    'チェックＩＤ
                    ERRCHK(47, OUTCNT) = If(区分 = 1, "", "EV05042")

                    'ﾃﾞｰﾀ内容
                    ERRCHK(111, OUTCNT) = mas55_300_p.ToString("#,0")
                    ERRCHK(175, OUTCNT) = Val(odrTCH1("tb1_V_303")).ToString("#,0")
                    ' For 区分 2, the V_300 from the next-year row must not exceed this row's V_303;
                    ' otherwise the row's own V_300 is used as the bound.
                    ERRCHK(239, OUTCNT) = If(mas55_300_p <= odrTCH1("tb1_V_303"), "○", "×")

                    'チェックＩＤ
                    ERRCHK(50, OUTCNT) = If(区分 = 1, "", "EV05045")

                    'ﾃﾞｰﾀ内容
                    ERRCHK(114, OUTCNT) = mas55_89_p.ToString("#,0")
                    ERRCHK(178, OUTCNT) = Val(odrTCH1("tb1_V_93")).ToString("#,0")
                    ERRCHK(242, OUTCNT) = If(mas55_89_p <= odrTCH1("tb1_V_93"), "○", "×")

                    'チェックＩＤ
                    ERRCHK(55, OUTCNT) = "EV05050"

                    'ﾃﾞｰﾀ内容
                    ERRCHK(119, OUTCNT) = Val(odrTCH1("tb1_V_62A")).ToString("#,0")
                    ' Sum check on the A columns: V_62A must equal V_63A + V_64A + V_65A.
                    ERRCHK(183, OUTCNT) = Val(odrTCH1("tb1_V_63A") + odrTCH1("tb1_V_64A") + odrTCH1("tb1_V_65A")).ToString("#,0")
                    ERRCHK(247, OUTCNT) = If(odrTCH1("tb1_V_62A") = odrTCH1("tb1_V_63A") + odrTCH1("tb1_V_64A") + odrTCH1("tb1_V_65A"), "○", "×")

                    'チェックＩＤ
                    ERRCHK(56, OUTCNT) = If(区分 = 1, "", "EV05051")

                    'ﾃﾞｰﾀ内容
                    ERRCHK(120, OUTCNT) = mas55_61A_p.ToString("#,0")
                    ERRCHK(184, OUTCNT) = Val(odrTCH1("tb1_V_64A")).ToString("#,0")
                    ' The check ID at index 56 is blank for 区分 1. The mark compares the 61A value,
                    ' chosen like the other _p values, against V_64A.
                    ERRCHK(248, OUTCNT) = If(mas55_61A_p <= odrTCH1("tb1_V_64A"), "○", "×")

                    'チェックＩＤ
                    ERRCHK(57, OUTCNT) = "EV05052"

                    'ﾃﾞｰﾀ内容
                    ERRCHK(121, OUTCNT) = Val(odrTCH1("tb1_V_61A")).ToString("#,0")
                    ERRCHK(185, OUTCNT) = mas62a_24.ToString("#,0")
                    ' ○ when V_61A is at least the summed V_61A of the 区分 2 and 3 rows.
                    ERRCHK(249, OUTCNT) = If(odrTCH1("tb1_V_61A") >= mas62a_24, "○", "×")

                    'チェックＩＤ
                    ERRCHK(58, OUTCNT) = "EV05053"

                    'ﾃﾞｰﾀ内容
                    ERRCHK(122, OUTCNT) = Val(odrTCH1("tb1_V_62A")).ToString("#,0")
                    ERRCHK(186, OUTCNT) = mas62a_25.ToString("#,0")
                    ' The bound mas62a_25 is the summed V_62A of the 区分 2 and 3 rows.
                    ERRCHK(250, OUTCNT) = If(odrTCH1("tb1_V_62A") >= mas62a_25, "○", "×")

                    'チェックＩＤ
                    ERRCHK(59, OUTCNT) = "EV05054"

                    'ﾃﾞｰﾀ内容
                    ERRCHK(123, OUTCNT) = Val(odrTCH1("tb1_V_63A")).ToString("#,0")
                    ' Formula check for V_63A: the expected value is the truncated (V_62A −
                    ' mas62a_26) × 0.7 + mas62a_28. For V_62A = 500, mas62a_26 = 100 and mas62a_28
                    ' = 30, this gives 400 × 0.7 + 30 = 310.
                    ERRCHK(187, OUTCNT) = Truncate(Decimal.Parse((odrTCH1("tb1_V_62A") - mas62a_26) * 0.7 + mas62a_28)).ToString("#,0")
                    ERRCHK(251, OUTCNT) = If(odrTCH1("tb1_V_63A") = Truncate(Decimal.Parse((odrTCH1("tb1_V_62A") - mas62a_26) * 0.7 + mas62a_28)), "○", "×")

                Loop

            End If
            ' Setting the variable to Nothing after disposing keeps the Finally block from
            ' disposing the reader a second time.
            odrTCH1.Dispose() : odrTCH1 = Nothing

        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as
            ' InnerException, so a caller can tell which routine failed and still see the cause.
            ' Columns already appended to ERRCHK, and the OUTCNT increments behind them, remain in
            ' place.
            Throw New Exception("別VCHK55 " & ex.Message, ex)
        Finally
            ' Runs only when the reader still exists, that is when an exception occurred between
            ' executing the query and the explicit dispose.
            If odrTCH1 IsNot Nothing Then odrTCH1.Dispose()
        End Try

        別VCHK55 = True

    End Function

End Class
End Namespace
