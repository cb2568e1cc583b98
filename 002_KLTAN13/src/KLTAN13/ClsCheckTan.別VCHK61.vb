Option Strict Off
Imports System.Data.Odbc


Namespace KLTAN13
Partial Public Class ClsCheckTan

    ''' <summary>
    ''' Reads the 別表V rows for one month, prefecture and insurer and appends one column of check
    ''' results per row to ERRCHK. Returns True when done and throws on any database or conversion
    ''' error.
    ''' </summary>
    Public Function 別VCHK61(ByVal gﾈﾝﾄﾞ As String, ByVal gﾈﾝｹﾞﾂ As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer) As Boolean

        ' Starts as Nothing so the Finally block can tell whether a reader was ever opened,
        ' including when ExecuteSql2 throws before returning one.
        Dim odrVCHK As OdbcDataReader = Nothing 'データリーダー
        ' The whole statement is built as one string, and only the month, prefecture and insurer
        ' values from the caller are spliced into its WHERE clause.
        Dim strSQL As String = "" ' SQL

        'SQL文の設定(給付別表Ｖ原本)
        strSQL = "SELECT "
        ' Every column gets an alias with a table prefix. The reader lookups below use these exact
        ' alias strings, so renaming a column here means changing every odrVCHK(...) that reads
        ' it.
        strSQL &= " tb1.NENDO   As tb1_NENDO"
        strSQL &= ", tb1.TUKI   As tb1_TUKI"
        strSQL &= ", tb1.TCD    As tb1_TCD"
        strSQL &= ", tb1.HCD    As tb1_HCD"
        strSQL &= ", tb1.V_3    As tb1_V_3"
        strSQL &= ", tb1.V_4    As tb1_V_4"
        strSQL &= ", tb1.V_5    As tb1_V_5"
        strSQL &= ", tb1.V_6    As tb1_V_6"
        strSQL &= ", tb1.V_14   As tb1_V_14"
        strSQL &= ", tb1.V_15   As tb1_V_15"
        strSQL &= ", tb1.V_16   As tb1_V_16"
        strSQL &= ", tb1.V_17   As tb1_V_17"
        strSQL &= ", tb1.V_25   As tb1_V_25"
        strSQL &= ", tb1.V_26   As tb1_V_26"
        strSQL &= ", tb1.V_27   As tb1_V_27"
        strSQL &= ", tb1.V_28   As tb1_V_28"
        strSQL &= ", tb1.V_36   As tb1_V_36"
        strSQL &= ", tb1.V_37   As tb1_V_37"
        strSQL &= ", tb1.V_38   As tb1_V_38"
        strSQL &= ", tb1.V_39   As tb1_V_39"
        strSQL &= ", tb1.V_47   As tb1_V_47"
        strSQL &= ", tb1.V_48   As tb1_V_48"
        strSQL &= ", tb1.V_49   As tb1_V_49"
        strSQL &= ", tb1.V_50   As tb1_V_50"
        strSQL &= ", tb1.V_301  As tb1_V_301"
        strSQL &= ", tb1.V_302  As tb1_V_302"
        strSQL &= ", tb1.V_303  As tb1_V_303"
        strSQL &= ", tb1.V_305  As tb1_V_305"
        strSQL &= ", tb1.V_58   As tb1_V_58"
        strSQL &= ", tb1.V_59   As tb1_V_59"
        strSQL &= ", tb1.V_60   As tb1_V_60"
        strSQL &= ", tb1.V_61   As tb1_V_61"
        strSQL &= ", tb1.V_69   As tb1_V_69"
        strSQL &= ", tb1.V_70   As tb1_V_70"
        strSQL &= ", tb1.V_71   As tb1_V_71"
        strSQL &= ", tb1.V_72   As tb1_V_72"
        strSQL &= ", tb1.V_91   As tb1_V_91"
        strSQL &= ", tb1.V_92   As tb1_V_92"
        strSQL &= ", tb1.V_93   As tb1_V_93"
        strSQL &= ", tb1.V_94   As tb1_V_94"
        strSQL &= ", tb1.V_52A  As tb1_V_52A"
        strSQL &= ", tb1.V_53A  As tb1_V_53A"
        strSQL &= ", tb1.V_54A  As tb1_V_54A"
        strSQL &= ", tb1.V_55A  As tb1_V_55A"
        strSQL &= ", tb1.V_57A  As tb1_V_57A"
        strSQL &= ", tb1.V_58A  As tb1_V_58A"
        strSQL &= ", tb1.V_59A  As tb1_V_59A"
        strSQL &= ", tb1.V_60A  As tb1_V_60A"
        strSQL &= ", tb1.V_111  As tb1_V_111"
        strSQL &= ", tb1.V_113  As tb1_V_113"
        strSQL &= ", tb1.V_115  As tb1_V_115"
        strSQL &= ", tb1.V_117  As tb1_V_117"
        strSQL &= ", tb1.V_119  As tb1_V_119"
        strSQL &= ", tb1.V_304  As tb1_V_304"
        strSQL &= ", tb1.V_121  As tb1_V_121"
        strSQL &= ", tb1.V_123  As tb1_V_123"
        strSQL &= ", tb1.V_127  As tb1_V_127"
        strSQL &= ", tb1.V_12   As tb1_V_12"
        strSQL &= ", tb1.V_23   As tb1_V_23"
        strSQL &= ", tb1.V_34   As tb1_V_34"
        strSQL &= ", tb1.V_45   As tb1_V_45"
        strSQL &= ", tb1.V_300  As tb1_V_300"
        strSQL &= ", tb1.V_67   As tb1_V_67"
        strSQL &= ", tb1.V_89   As tb1_V_89"
        strSQL &= ", tb1.区分   As tb1_区分"

        ' V_1 supplies the carried figure for EV01037 outside the next-year case. V_56 does the
        ' same for EV01043 and is also the left figure of EV01048.
        strSQL &= ", tb1.V_1    As tb1_V_1"
        strSQL &= ", tb1.V_56   As tb1_V_56"

        ' V_51A and V_56A feed the carry-over checks EV01046 and EV01047. V_62A to V_65A form the
        ' total and breakdown of EV01050, and V_63A and V_64A are also used by EV01054 and
        ' EV01051.
        strSQL &= ", tb1.V_51A  As tb1_V_51A"
        strSQL &= ", tb1.V_56A  As tb1_V_56A"
        strSQL &= ", tb1.V_62A  As tb1_V_62A"
        strSQL &= ", tb1.V_63A  As tb1_V_63A"
        strSQL &= ", tb1.V_64A  As tb1_V_64A"
        strSQL &= ", tb1.V_65A  As tb1_V_65A"

        ' V_61A is both a carried figure (EV01051) and a total (EV01052). V_118A is the adjustment
        ' in EV01054. V_121A to V_130A feed the checks from EV01056 to EV01061.
        strSQL &= ", tb1.V_61A  As tb1_V_61A"
        strSQL &= ", tb1.V_118A As tb1_V_118A"
        strSQL &= ", tb1.V_121A As tb1_V_121A"
        strSQL &= ", tb1.V_122A As tb1_V_122A"
        strSQL &= ", tb1.V_123A As tb1_V_123A"
        strSQL &= ", tb1.V_124A As tb1_V_124A"
        strSQL &= ", tb1.V_125A As tb1_V_125A"
        strSQL &= ", tb1.V_126A As tb1_V_126A"
        strSQL &= ", tb1.V_127A As tb1_V_127A"
        strSQL &= ", tb1.V_128A As tb1_V_128A"
        strSQL &= ", tb1.V_129A As tb1_V_129A"
        strSQL &= ", tb1.V_130A As tb1_V_130A"


        ' Each tb2 value sums one column over the 区分 4 and 5 rows for the same year, month,
        ' prefecture and insurer. If no such rows exist, SUM is NULL and the VCU slot stays "0".
        strSQL &= ", (SELECT SUM(V_14) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_14"
        strSQL &= ", (SELECT SUM(V_15) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_15"
        strSQL &= ", (SELECT SUM(V_25) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_25"
        strSQL &= ", (SELECT SUM(V_26) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_26"
        strSQL &= ", (SELECT SUM(V_36) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_36"
        strSQL &= ", (SELECT SUM(V_37) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_37"
        strSQL &= ", (SELECT SUM(V_47) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_47"
        strSQL &= ", (SELECT SUM(V_48) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_48"
        strSQL &= ", (SELECT SUM(V_301) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_301"
        strSQL &= ", (SELECT SUM(V_302) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_302"
        strSQL &= ", (SELECT SUM(V_91) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_91"
        strSQL &= ", (SELECT SUM(V_92) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_92"
        ' These six sums (V_12, V_23, V_34, V_45, V_300, V_89) are the right-hand figures of the
        ' "at least the sum" checks EV01023 to EV01027 and EV01029.
        strSQL &= ", (SELECT SUM(V_12) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_12"
        strSQL &= ", (SELECT SUM(V_23) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_23"
        strSQL &= ", (SELECT SUM(V_34) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_34"
        strSQL &= ", (SELECT SUM(V_45) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_45"
        strSQL &= ", (SELECT SUM(V_300) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_300"
        strSQL &= ", (SELECT SUM(V_89) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_89"


        ' These repeat the sums above under the same aliases, with identical subqueries. VCU(18)
        ' to VCU(22) therefore hold the same values as VCU(2), VCU(4), VCU(6), VCU(8) and VCU(10).
        strSQL &= ", (SELECT SUM(V_25) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_25"
        strSQL &= ", (SELECT SUM(V_36) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_36"
        strSQL &= ", (SELECT SUM(V_47) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_47"
        strSQL &= ", (SELECT SUM(V_301) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_301"
        strSQL &= ", (SELECT SUM(V_91) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4 OR 区分=5)) As tb2_V_91"


        ' tb3 gives V_58, V_59, V_69 and V_70 of the 区分 4 row. They land in VCU(23) to VCU(26) and
        ' are subtracted and added back in the 70% checks EV01018 and EV01019.
        strSQL &= ", tb3.V_58 As tb3_V_58"
        strSQL &= ", tb3.V_59 As tb3_V_59"
        strSQL &= ", tb3.V_69 As tb3_V_69"
        strSQL &= ", tb3.V_70 As tb3_V_70"
        ' tb4 sums only the 区分 4 rows, unlike the 4-and-5 sums above.
        strSQL &= ", (SELECT SUM(V_67) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4)) As tb4_V_67"
        ' The four 区分 4 sums land in VCU(27) to VCU(30). They become SUM_V_67 (EV01028), VCU_V_69
        ' (EV01035), SUM_V_56 (EV01048) and SUM_V_58 (EV01049).
        strSQL &= ", (SELECT SUM(V_69) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4)) As tb4_V_69"
        strSQL &= ", (SELECT SUM(V_56) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4)) As tb4_V_56"
        strSQL &= ", (SELECT SUM(V_58) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=4)) As tb4_V_58"

        ' tb5 values from the following fiscal year's row land in VCU(31) to VCU(39). They are
        ' read only when the carried figures switch to that row.
        strSQL &= ", tb5.V_1    As tb5_V_1"
        strSQL &= ", tb5.V_12   As tb5_V_12"
        strSQL &= ", tb5.V_23   As tb5_V_23"
        strSQL &= ", tb5.V_34   As tb5_V_34"
        strSQL &= ", tb5.V_45   As tb5_V_45"
        strSQL &= ", tb5.V_300  As tb5_V_300"
        strSQL &= ", tb5.V_56   As tb5_V_56"
        strSQL &= ", tb5.V_67   As tb5_V_67"
        strSQL &= ", tb5.V_89   As tb5_V_89"

        ' These next-year values go to VCU(40) to VCU(42) and VCU(47) to VCU(48), the carried
        ' figures for EV01046, EV01047, EV01051, EV01058 and EV01059.
        strSQL &= ", tb5.V_51A  As tb5_V_51A"
        strSQL &= ", tb5.V_56A  As tb5_V_56A"
        strSQL &= ", tb5.V_61A  As tb5_V_61A"
        strSQL &= ", tb5.V_121A  As tb5_V_121A"
        strSQL &= ", tb5.V_126A  As tb5_V_126A"

        ' tb6 sums only the 区分 5 rows.
        strSQL &= ", (SELECT SUM(V_61A) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=5)) As tb6_V_61A"
        ' The 区分 5 sums of V_61A and V_62A become SUM_V_61A and SUM_V_62A, the right-hand figures
        ' of EV01052 and EV01053.
        strSQL &= ", (SELECT SUM(V_62A) FROM 別表V WHERE NENDO=tb1.NENDO AND TUKI=tb1.TUKI AND TCD=tb1.TCD AND HCD=tb1.HCD  AND (区分=5)) As tb6_V_62A"
        ' The single 区分 5 row's V_62A and V_63A go to VCU(45) and VCU(46).
        strSQL &= ", tb7.V_62A  As tb7_V_62A"
        strSQL &= ", tb7.V_63A  As tb7_V_63A"

        ' tb1 supplies the driving rows. The correlated subqueries return one value per tb1 row
        ' and add no rows, whereas the three LEFT JOINs below can.
        strSQL &= " FROM 別表V As tb1 "
        ' tb3 and tb7 join the single 区分 4 and 区分 5 rows. If more than one row matches, each tb1
        ' row repeats once per match, and each repeat adds its own grid column.
        strSQL &= "      LEFT JOIN 別表V As tb3"
        ' A LEFT JOIN keeps the tb1 row even when no 区分 4 row exists. The tb3 columns are then
        ' NULL and their VCU slots stay "0".
        strSQL &= "             ON(tb3.NENDO=tb1.NENDO AND tb3.TUKI=tb1.TUKI AND tb3.TCD=tb1.TCD AND tb3.HCD=tb1.HCD AND tb3.区分=4)"

        strSQL &= "      LEFT JOIN 別表V As tb5"
        ' Pairs each row with the row whose NENDO is one year later for the same month,
        ' prefecture, insurer and 区分 (0). If that row does not exist, every tb5 column is NULL and
        ' its VCU slot stays "0".
        strSQL &= "             ON(tb5.TUKI=tb1.TUKI AND tb5.TCD=tb1.TCD AND tb5.HCD=tb1.HCD AND tb5.NENDO=(tb1.NENDO + interval '1 years') AND tb5.区分=tb1.区分)"

        strSQL &= "      LEFT JOIN 別表V As tb7"
        ' Same pattern as tb3 but restricted to 区分 5. Without a match, VCU(45) and VCU(46) stay
        ' "0", so EV01054 subtracts and adds nothing.
        strSQL &= "             ON(tb7.NENDO=tb1.NENDO AND tb7.TUKI=tb1.TUKI AND tb7.TCD=tb1.TCD AND tb7.HCD=tb1.HCD AND tb7.区分=5)"

        ' Every 区分 0 row from NENDO 2023/01/01 onward matches, so one call can add one column per
        ' fiscal year. Single quotes in the month are doubled so the value stays inside its
        ' literal. The prefecture and insurer numbers are Integers and go in unquoted.
        strSQL &= " where tb1.NENDO>='2023/01/01' AND tb1.TUKI='" & Replace(gﾈﾝｹﾞﾂ, "'", "''") & "' AND tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " AND tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " AND tb1.区分=0 "

        別VCHK61 = False

        ' Query execution and every grid write share one Try. A failure on any row ends the loop,
        ' but columns already added for earlier rows stay, and so does the OUTCNT increment for
        ' the failing row.
        Try

            ' ExecuteSql2 runs the finished statement, and its result is the reader that the loop
            ' below walks forward once.
            odrVCHK = dbj.ExecuteSql2(strSQL)

            ' With no matching row, no column is added and the function still returns True.
            If odrVCHK.HasRows Then

                ' Each 区分 0 row read here becomes one grid column.
                Do Until odrVCHK.Read = False


                    Dim pNENDO As Date = CDate(odrVCHK("tb1_NENDO"))

                    ' Slots 0 to 48 start as "0" so that a NULL sum or an unmatched join reads as
                    ' 0 through Val. The slot numbers used here must match the reads further down.
                    Dim VCU(48) As String
                    For iX = 0 To 48
                        VCU(iX) = "0"
                    Next


                    ' The outer HasRows test already passed, so this block runs for every row
                    ' read.
                    If odrVCHK.HasRows Then
                        ' With Option Strict Off, the database value is stored as its string form.
                        ' Val turns the slot back into a number further down, so a slot never
                        ' assigned reads as 0.
                        If Not IsDBNull(odrVCHK("tb2_V_14")) Then
                            VCU(0) = odrVCHK("tb2_V_14")
                        End If
                        If Not IsDBNull(odrVCHK("tb2_V_15")) Then
                            VCU(1) = odrVCHK("tb2_V_15")
                        End If
                        If Not IsDBNull(odrVCHK("tb2_V_25")) Then
                            VCU(2) = odrVCHK("tb2_V_25")
                        End If
                        If Not IsDBNull(odrVCHK("tb2_V_26")) Then
                            VCU(3) = odrVCHK("tb2_V_26")
                        End If
                        If Not IsDBNull(odrVCHK("tb2_V_36")) Then
                            VCU(4) = odrVCHK("tb2_V_36")
                        End If
                        If Not IsDBNull(odrVCHK("tb2_V_37")) Then
                            VCU(5) = odrVCHK("tb2_V_37")
                        End If
                        If Not IsDBNull(odrVCHK("tb2_V_47")) Then
                            VCU(6) = odrVCHK("tb2_V_47")
                        End If
                        If Not IsDBNull(odrVCHK("tb2_V_48")) Then
                            VCU(7) = odrVCHK("tb2_V_48")
                        End If
                        If Not IsDBNull(odrVCHK("tb2_V_301")) Then
                            VCU(8) = odrVCHK("tb2_V_301")
                        End If
                        If Not IsDBNull(odrVCHK("tb2_V_302")) Then
                            VCU(9) = odrVCHK("tb2_V_302")
                        End If
                        If Not IsDBNull(odrVCHK("tb2_V_91")) Then
                            VCU(10) = odrVCHK("tb2_V_91")
                        End If
                        If Not IsDBNull(odrVCHK("tb2_V_92")) Then
                            VCU(11) = odrVCHK("tb2_V_92")
                        End If
                        If Not IsDBNull(odrVCHK("tb2_V_12")) Then
                            VCU(12) = odrVCHK("tb2_V_12")
                        End If
                        If Not IsDBNull(odrVCHK("tb2_V_23")) Then
                            VCU(13) = odrVCHK("tb2_V_23")
                        End If
                        If Not IsDBNull(odrVCHK("tb2_V_34")) Then
                            VCU(14) = odrVCHK("tb2_V_34")
                        End If
                        If Not IsDBNull(odrVCHK("tb2_V_45")) Then
                            VCU(15) = odrVCHK("tb2_V_45")
                        End If
                        If Not IsDBNull(odrVCHK("tb2_V_300")) Then
                            VCU(16) = odrVCHK("tb2_V_300")
                        End If
                        If Not IsDBNull(odrVCHK("tb2_V_89")) Then
                            VCU(17) = odrVCHK("tb2_V_89")
                        End If


                        If Not IsDBNull(odrVCHK("tb2_V_25")) Then
                            VCU(18) = odrVCHK("tb2_V_25")
                        End If
                        If Not IsDBNull(odrVCHK("tb2_V_36")) Then
                            VCU(19) = odrVCHK("tb2_V_36")
                        End If
                        If Not IsDBNull(odrVCHK("tb2_V_47")) Then
                            VCU(20) = odrVCHK("tb2_V_47")
                        End If
                        If Not IsDBNull(odrVCHK("tb2_V_301")) Then
                            VCU(21) = odrVCHK("tb2_V_301")
                        End If
                        If Not IsDBNull(odrVCHK("tb2_V_91")) Then
                            VCU(22) = odrVCHK("tb2_V_91")
                        End If


                        ' With no 区分 4 row these four slots stay "0". EV01018 and EV01019 then
                        ' reduce to 70% of this row's total minus the adjustment column.
                        If Not IsDBNull(odrVCHK("tb3_V_58")) Then
                            VCU(23) = odrVCHK("tb3_V_58")
                        End If
                        If Not IsDBNull(odrVCHK("tb3_V_59")) Then
                            VCU(24) = odrVCHK("tb3_V_59")
                        End If
                        If Not IsDBNull(odrVCHK("tb3_V_69")) Then
                            VCU(25) = odrVCHK("tb3_V_69")
                        End If
                        If Not IsDBNull(odrVCHK("tb3_V_70")) Then
                            VCU(26) = odrVCHK("tb3_V_70")
                        End If

                        ' A NULL here means no 区分 4 rows. The slot stays zero, so EV01028,
                        ' EV01035, EV01048 and EV01049 pass whenever the tb1 figure is not
                        ' negative.
                        If Not IsDBNull(odrVCHK("tb4_V_67")) Then
                            VCU(27) = odrVCHK("tb4_V_67")
                        End If
                        If Not IsDBNull(odrVCHK("tb4_V_69")) Then
                            VCU(28) = odrVCHK("tb4_V_69")
                        End If
                        If Not IsDBNull(odrVCHK("tb4_V_56")) Then
                            VCU(29) = odrVCHK("tb4_V_56")
                        End If
                        If Not IsDBNull(odrVCHK("tb4_V_58")) Then
                            VCU(30) = odrVCHK("tb4_V_58")
                        End If


                        ' These slots are filled only when the next-year row exists. They are read
                        ' only through the If(pKIZMT = 2 And pMTuki = "05", ...) choices, so in
                        ' other months their values never reach the grid.
                        If Not IsDBNull(odrVCHK("tb5_V_1")) Then
                            VCU(31) = odrVCHK("tb5_V_1")
                        End If

                        If Not IsDBNull(odrVCHK("tb5_V_12")) Then
                            VCU(32) = odrVCHK("tb5_V_12")
                        End If
                        If Not IsDBNull(odrVCHK("tb5_V_23")) Then
                            VCU(33) = odrVCHK("tb5_V_23")
                        End If
                        If Not IsDBNull(odrVCHK("tb5_V_34")) Then
                            VCU(34) = odrVCHK("tb5_V_34")
                        End If
                        If Not IsDBNull(odrVCHK("tb5_V_45")) Then
                            VCU(35) = odrVCHK("tb5_V_45")
                        End If
                        If Not IsDBNull(odrVCHK("tb5_V_300")) Then
                            VCU(36) = odrVCHK("tb5_V_300")
                        End If
                        If Not IsDBNull(odrVCHK("tb5_V_56")) Then
                            VCU(37) = odrVCHK("tb5_V_56")
                        End If
                        If Not IsDBNull(odrVCHK("tb5_V_67")) Then
                            VCU(38) = odrVCHK("tb5_V_67")
                        End If
                        If Not IsDBNull(odrVCHK("tb5_V_89")) Then
                            VCU(39) = odrVCHK("tb5_V_89")
                        End If
                        If Not IsDBNull(odrVCHK("tb5_V_51A")) Then
                            VCU(40) = odrVCHK("tb5_V_51A")
                        End If
                        If Not IsDBNull(odrVCHK("tb5_V_56A")) Then
                            VCU(41) = odrVCHK("tb5_V_56A")
                        End If
                        If Not IsDBNull(odrVCHK("tb5_V_61A")) Then
                            VCU(42) = odrVCHK("tb5_V_61A")
                        End If

                        ' VCU(43) and VCU(44) hold 区分 5 sums, and VCU(45) and VCU(46) hold the
                        ' joined 区分 5 row's values. The two kinds are kept apart because EV01052
                        ' and EV01053 use sums, while EV01054 uses the single row.
                        If Not IsDBNull(odrVCHK("tb6_V_61A")) Then
                            VCU(43) = odrVCHK("tb6_V_61A")
                        End If
                        If Not IsDBNull(odrVCHK("tb6_V_62A")) Then
                            VCU(44) = odrVCHK("tb6_V_62A")
                        End If
                        If Not IsDBNull(odrVCHK("tb7_V_62A")) Then
                            VCU(45) = odrVCHK("tb7_V_62A")
                        End If
                        If Not IsDBNull(odrVCHK("tb7_V_63A")) Then
                            VCU(46) = odrVCHK("tb7_V_63A")
                        End If
                        ' Slots 47 and 48 hold tb5 values even though they come after the tb7
                        ' slots. VCU_V_121A and VCU_V_126A read exactly these two numbers.
                        If Not IsDBNull(odrVCHK("tb5_V_121A")) Then
                            VCU(47) = odrVCHK("tb5_V_121A")
                        End If
                        If Not IsDBNull(odrVCHK("tb5_V_126A")) Then
                            VCU(48) = odrVCHK("tb5_V_126A")
                        End If

                    End If


                    ' The round trip through "yyyy/MM/dd" drops any time of day, so only the date
                    ' parts are compared. The pKISHI line below is 1 only when TUKI is April of
                    ' the NENDO year. For example, NENDO 2023/04/01 with TUKI 2023/04/01 gives 1,
                    ' but TUKI 2024/04/01 gives 0.
                    Dim pDate1 As Date = Date.Parse(Date.Parse(odrVCHK("tb1_NENDO")).ToString("yyyy/MM/dd"))
                    ' The WHERE clause fixes TUKI to the requested month, so pDate2 is the same on
                    ' every row and only pDate1 (NENDO) varies. Each fiscal-year column therefore
                    ' gets its own pKISHI and pKIZMT.
                    Dim pDate2 As Date = Date.Parse(Date.Parse(odrVCHK("tb1_TUKI")).ToString("yyyy/MM/dd"))
                    '期始（期末）
                    Dim pKISHI As Decimal = If(pDate2.ToString("MM") = "04" And pDate1.ToString("yyyy") = pDate2.ToString("yyyy"), 1, 0)
                    ' pKIZMT is 0 outside April and May. It is 1 for April or May of the NENDO
                    ' year and 2 for April or May of a later year. With NENDO 2023/04/01: TUKI
                    ' 2023/05/01 gives 1, TUKI 2024/05/01 gives 2, and TUKI 2023/10/01 gives 0. A
                    ' value of 2 switches the row label to the prior-year form and, in May,
                    ' switches the carried figures to the tb5 row.
                    Dim pKIZMT As Decimal = If(pDate2.ToString("MM") = "04" Or pDate2.ToString("MM") = "05", If(pDate1.ToString("yyyy") = pDate2.ToString("yyyy"), 1, 2), 0)
                    ' The two-digit month, for example "05", is what the carried-figure choices
                    ' below test.
                    Dim pMTuki As String = pDate2.ToString("MM")


                    ' Each VCU_V_a_b pair holds the 区分 4 and 5 sums of a total a and of its
                    ' breakdown b. The 70% checks subtract the first from this row's total and add
                    ' the second back after taking the share.
                    Dim VCU_V_14_15 As Decimal = Val(VCU(0))
                    Dim VCU_V_15_15 As Decimal = Val(VCU(1))
                    Dim VCU_V_25_26 As Decimal = Val(VCU(2))
                    Dim VCU_V_26_26 As Decimal = Val(VCU(3))
                    Dim VCU_V_36_37 As Decimal = Val(VCU(4))
                    Dim VCU_V_37_37 As Decimal = Val(VCU(5))
                    Dim VCU_V_47_48 As Decimal = Val(VCU(6))
                    Dim VCU_V_48_48 As Decimal = Val(VCU(7))
                    Dim VCU_V_301_302 As Decimal = Val(VCU(8))
                    Dim VCU_V_302_302 As Decimal = Val(VCU(9))
                    ' The 58/59 and 69/70 pairs come from the single 区分 4 row (tb3), not from
                    ' 4-and-5 sums like the neighbouring pairs.
                    Dim VCU_V_58_59 As Decimal = Val(VCU(23))
                    Dim VCU_V_59_59 As Decimal = Val(VCU(24))
                    Dim VCU_V_69_70 As Decimal = Val(VCU(25))
                    Dim VCU_V_70_70 As Decimal = Val(VCU(26))
                    ' The V_91 and V_92 sums feed EV01020 in the same way as the pairs above.
                    Dim VCU_V_91_92 As Decimal = Val(VCU(10))
                    Dim VCU_V_92_92 As Decimal = Val(VCU(11))
                    ' These totals from 区分 4 and 5 are the right-hand figures of the "at least the
                    ' sum" checks. For example, EV01023 passes with V_12=500 and SUM_V_12=500, and
                    ' fails with SUM_V_12=501.
                    Dim SUM_V_12 As Decimal = Val(VCU(12))
                    Dim SUM_V_23 As Decimal = Val(VCU(13))
                    Dim SUM_V_34 As Decimal = Val(VCU(14))
                    Dim SUM_V_45 As Decimal = Val(VCU(15))
                    Dim SUM_V_300 As Decimal = Val(VCU(16))
                    ' SUM_V_67 comes from VCU(27), which sums 区分 4 only. The other SUM_V_ values
                    ' above it sum 区分 4 and 5.
                    Dim SUM_V_67 As Decimal = Val(VCU(27))
                    Dim SUM_V_89 As Decimal = Val(VCU(17))


                    ' These read the same slots as the pair sums above (VCU(0), VCU(2) and so on).
                    ' They serve the grand-total checks EV01030 to EV01036.
                    Dim VCU_V_14 As Decimal = Val(VCU(0))
                    Dim VCU_V_25 As Decimal = Val(VCU(2))
                    Dim VCU_V_36 As Decimal = Val(VCU(4))
                    Dim VCU_V_47 As Decimal = Val(VCU(6))
                    Dim VCU_V_301 As Decimal = Val(VCU(8))
                    ' VCU_V_69 is the 区分 4 sum (VCU(28)), not the tb3 value in VCU(25).
                    Dim VCU_V_69 As Decimal = Val(VCU(28))
                    Dim VCU_V_91 As Decimal = Val(VCU(10))

                    '繰り上げ
                    Dim VCU_V_1 As Decimal = If(pKIZMT = 2 And pMTuki = "05", Val(VCU(31)), odrVCHK("tb1_V_1"))
                    ' When pKIZMT is 2 and the month is May, this and the other carried figures,
                    ' VCU_V_1 above included, come from the tb5 row one fiscal year later.
                    ' Otherwise they come from this row. On the tb1 path, a NULL column cannot
                    ' convert to Decimal and raises an exception, which the Catch wraps.
                    Dim VCU_V_12 As Decimal = If(pKIZMT = 2 And pMTuki = "05", Val(VCU(32)), odrVCHK("tb1_V_12"))
                    Dim VCU_V_23 As Decimal = If(pKIZMT = 2 And pMTuki = "05", Val(VCU(33)), odrVCHK("tb1_V_23"))
                    Dim VCU_V_34 As Decimal = If(pKIZMT = 2 And pMTuki = "05", Val(VCU(34)), odrVCHK("tb1_V_34"))
                    Dim VCU_V_45 As Decimal = If(pKIZMT = 2 And pMTuki = "05", Val(VCU(35)), odrVCHK("tb1_V_45"))
                    Dim VCU_V_300 As Decimal = If(pKIZMT = 2 And pMTuki = "05", Val(VCU(36)), odrVCHK("tb1_V_300"))
                    Dim VCU_V_56 As Decimal = If(pKIZMT = 2 And pMTuki = "05", Val(VCU(37)), odrVCHK("tb1_V_56"))
                    Dim VCU_V_67 As Decimal = If(pKIZMT = 2 And pMTuki = "05", Val(VCU(38)), odrVCHK("tb1_V_67"))
                    Dim VCU_V_89 As Decimal = If(pKIZMT = 2 And pMTuki = "05", Val(VCU(39)), odrVCHK("tb1_V_89"))

                    ' The same choice as the carried figures above, for the A columns compared in
                    ' EV01046 and EV01047.
                    Dim VCU_V_51A As Decimal = If(pKIZMT = 2 And pMTuki = "05", Val(VCU(40)), odrVCHK("tb1_V_51A"))
                    Dim VCU_V_56A As Decimal = If(pKIZMT = 2 And pMTuki = "05", Val(VCU(41)), odrVCHK("tb1_V_56A"))

                    ' Both come from the 区分 4 sums, not the 4-and-5 sums, and serve EV01048 and
                    ' EV01049.
                    Dim SUM_V_56 As Decimal = Val(VCU(29))
                    Dim SUM_V_58 As Decimal = Val(VCU(30))
                    ' The carried V_61A, compared with V_64A in EV01051, follows the same May
                    ' next-year rule.
                    Dim VCU_V_61A As Decimal = If(pKIZMT = 2 And pMTuki = "05", Val(VCU(42)), odrVCHK("tb1_V_61A"))
                    Dim SUM_V_61A As Decimal = Val(VCU(43))
                    Dim SUM_V_62A As Decimal = Val(VCU(44))
                    ' These two come from the 区分 5 row (tb7) and feed the 70% check for V_63A.
                    Dim VCU_V_62A_63A As Decimal = Val(VCU(45))
                    Dim VCU_V_63A_63A As Decimal = Val(VCU(46))
                    ' Carried figures for EV01058 and EV01059. In May of a later year they are the
                    ' next-year row's V_121A and V_126A.
                    Dim VCU_V_121A As Decimal = If(pKIZMT = 2 And pMTuki = "05", Val(VCU(47)), odrVCHK("tb1_V_121A"))
                    Dim VCU_V_126A As Decimal = If(pKIZMT = 2 And pMTuki = "05", Val(VCU(48)), odrVCHK("tb1_V_126A"))


                    ' OUTCNT is not declared in this method, so it keeps its value between calls.
                    ' Each call continues numbering columns from where earlier checks left off.
                    OUTCNT = OUTCNT + 1
                    ' ReDim Preserve can change only the last bound, so ERRCHK must already have
                    ' its first dimension sized 0 to 400. Each data row adds one column at the
                    ' incremented OUTCNT, after any columns other checks have already added.
                    ReDim Preserve ERRCHK(400, OUTCNT)
                    ' Columns 0 to 3 identify the row: NENDO and TUKI as yyyy/MM/dd, then
                    ' prefecture and insurer numbers. A NULL TUKI is written as an empty string.
                    ERRCHK(0, OUTCNT) = Date.Parse(odrVCHK("tb1_NENDO")).ToString("yyyy/MM/dd")
                    If Not IsDBNull(odrVCHK("tb1_TUKI")) Then
                        ERRCHK(1, OUTCNT) = Date.Parse(odrVCHK("tb1_TUKI")).ToString("yyyy/MM/dd")
                    Else
                        ERRCHK(1, OUTCNT) = ""
                    End If
                    ' The prefecture and insurer numbers are written exactly as the reader
                    ' returned them, with no formatting.
                    ERRCHK(2, OUTCNT) = odrVCHK("tb1_TCD")
                    ERRCHK(3, OUTCNT) = odrVCHK("tb1_HCD")
                    '表示区分
                    ERRCHK(4, OUTCNT) = If(pKIZMT = 0 Or pKIZMT = 1, "給付別表Ｖ表（１）", "給付別表Ｖ表（１）［前年度］")
                    '期限内（前年度）
                    ERRCHK(5, OUTCNT) = If(pKIZMT = 0 Or pKIZMT = 1, 1, 2)

                    ' In the first month of the fiscal year (pKISHI=1) the code cell is blank, but
                    ' the figures and the mark are still written.
                    ERRCHK(6, OUTCNT) = If(pKISHI = 1, "", "EV01001")
                    ' Grid layout for each check k from 6 to 66: row k holds the check code, k+64
                    ' the left figure, k+128 the right figure, and k+192 the mark ("○" pass, "×"
                    ' fail). Inserting or moving a check must keep all four offsets in step.
                    ERRCHK(70, OUTCNT) = Val(odrVCHK("tb1_V_3")).ToString("#,0")
                    ' Rule: a total must equal the sum of its three breakdown columns exactly.
                    ERRCHK(134, OUTCNT) = Val((odrVCHK("tb1_V_4") + odrVCHK("tb1_V_5") + odrVCHK("tb1_V_6"))).ToString("#,0")
                    ' The mark compares the raw column values, not the formatted cells above.
                    ERRCHK(198, OUTCNT) = If(odrVCHK("tb1_V_3") = (odrVCHK("tb1_V_4") + odrVCHK("tb1_V_5") + odrVCHK("tb1_V_6")), "○", "×")

                    ERRCHK(7, OUTCNT) = If(pKISHI = 1, "", "EV01002")
                    ERRCHK(71, OUTCNT) = Val(odrVCHK("tb1_V_14")).ToString("#,0")
                    ERRCHK(135, OUTCNT) = Val((odrVCHK("tb1_V_15") + odrVCHK("tb1_V_16") + odrVCHK("tb1_V_17"))).ToString("#,0")
                    ' Same rule for V_14 and its breakdown V_15 to V_17. EV01003 to EV01011 below
                    ' repeat it for the other totals.
                    ERRCHK(199, OUTCNT) = If(odrVCHK("tb1_V_14") = (odrVCHK("tb1_V_15") + odrVCHK("tb1_V_16") + odrVCHK("tb1_V_17")), "○", "×")

                    ERRCHK(8, OUTCNT) = If(pKISHI = 1, "", "EV01003")
                    ERRCHK(72, OUTCNT) = Val(odrVCHK("tb1_V_25")).ToString("#,0")
                    ERRCHK(136, OUTCNT) = Val((odrVCHK("tb1_V_26") + odrVCHK("tb1_V_27") + odrVCHK("tb1_V_28"))).ToString("#,0")
                    ERRCHK(200, OUTCNT) = If(odrVCHK("tb1_V_25") = (odrVCHK("tb1_V_26") + odrVCHK("tb1_V_27") + odrVCHK("tb1_V_28")), "○", "×")

                    ERRCHK(9, OUTCNT) = If(pKISHI = 1, "", "EV01004")
                    ERRCHK(73, OUTCNT) = Val(odrVCHK("tb1_V_36")).ToString("#,0")
                    ERRCHK(137, OUTCNT) = Val((odrVCHK("tb1_V_37") + odrVCHK("tb1_V_38") + odrVCHK("tb1_V_39"))).ToString("#,0")
                    ERRCHK(201, OUTCNT) = If(odrVCHK("tb1_V_36") = (odrVCHK("tb1_V_37") + odrVCHK("tb1_V_38") + odrVCHK("tb1_V_39")), "○", "×")

                    ERRCHK(10, OUTCNT) = If(pKISHI = 1, "", "EV01005")
                    ERRCHK(74, OUTCNT) = Val(odrVCHK("tb1_V_47")).ToString("#,0")
                    ERRCHK(138, OUTCNT) = Val((odrVCHK("tb1_V_48") + odrVCHK("tb1_V_49") + odrVCHK("tb1_V_50"))).ToString("#,0")
                    ERRCHK(202, OUTCNT) = If(odrVCHK("tb1_V_47") = (odrVCHK("tb1_V_48") + odrVCHK("tb1_V_49") + odrVCHK("tb1_V_50")), "○", "×")

                    ERRCHK(11, OUTCNT) = If(pKISHI = 1, "", "EV01006")
                    ERRCHK(75, OUTCNT) = Val(odrVCHK("tb1_V_301")).ToString("#,0")
                    ERRCHK(139, OUTCNT) = Val((odrVCHK("tb1_V_302") + odrVCHK("tb1_V_303") + odrVCHK("tb1_V_305"))).ToString("#,0")
                    ' The breakdown of V_301 is V_302, V_303 and V_305, not V_304. V_304 serves as
                    ' the adjustment in EV01017.
                    ERRCHK(203, OUTCNT) = If(odrVCHK("tb1_V_301") = (odrVCHK("tb1_V_302") + odrVCHK("tb1_V_303") + odrVCHK("tb1_V_305")), "○", "×")

                    ERRCHK(12, OUTCNT) = If(pKISHI = 1, "", "EV01007")
                    ERRCHK(76, OUTCNT) = Val(odrVCHK("tb1_V_58")).ToString("#,0")
                    ERRCHK(140, OUTCNT) = Val((odrVCHK("tb1_V_59") + odrVCHK("tb1_V_60") + odrVCHK("tb1_V_61"))).ToString("#,0")
                    ERRCHK(204, OUTCNT) = If(odrVCHK("tb1_V_58") = (odrVCHK("tb1_V_59") + odrVCHK("tb1_V_60") + odrVCHK("tb1_V_61")), "○", "×")

                    ERRCHK(13, OUTCNT) = If(pKISHI = 1, "", "EV01008")
                    ERRCHK(77, OUTCNT) = Val(odrVCHK("tb1_V_69")).ToString("#,0")
                    ERRCHK(141, OUTCNT) = Val((odrVCHK("tb1_V_70") + odrVCHK("tb1_V_71") + odrVCHK("tb1_V_72"))).ToString("#,0")
                    ERRCHK(205, OUTCNT) = If(odrVCHK("tb1_V_69") = (odrVCHK("tb1_V_70") + odrVCHK("tb1_V_71") + odrVCHK("tb1_V_72")), "○", "×")

                    ERRCHK(14, OUTCNT) = If(pKISHI = 1, "", "EV01009")
                    ERRCHK(78, OUTCNT) = Val(odrVCHK("tb1_V_91")).ToString("#,0")
                    ERRCHK(142, OUTCNT) = Val((odrVCHK("tb1_V_92") + odrVCHK("tb1_V_93") + odrVCHK("tb1_V_94"))).ToString("#,0")
                    ERRCHK(206, OUTCNT) = If(odrVCHK("tb1_V_91") = (odrVCHK("tb1_V_92") + odrVCHK("tb1_V_93") + odrVCHK("tb1_V_94")), "○", "×")

                    ERRCHK(15, OUTCNT) = If(pKISHI = 1, "", "EV01010")
                    ERRCHK(79, OUTCNT) = Val(odrVCHK("tb1_V_52A")).ToString("#,0")
                    ERRCHK(143, OUTCNT) = Val((odrVCHK("tb1_V_53A") + odrVCHK("tb1_V_54A") + odrVCHK("tb1_V_55A"))).ToString("#,0")
                    ERRCHK(207, OUTCNT) = If(odrVCHK("tb1_V_52A") = (odrVCHK("tb1_V_53A") + odrVCHK("tb1_V_54A") + odrVCHK("tb1_V_55A")), "○", "×")

                    ERRCHK(16, OUTCNT) = If(pKISHI = 1, "", "EV01011")
                    ERRCHK(80, OUTCNT) = Val(odrVCHK("tb1_V_57A")).ToString("#,0")
                    ERRCHK(144, OUTCNT) = Val((odrVCHK("tb1_V_58A") + odrVCHK("tb1_V_59A") + odrVCHK("tb1_V_60A"))).ToString("#,0")
                    ERRCHK(208, OUTCNT) = If(odrVCHK("tb1_V_57A") = (odrVCHK("tb1_V_58A") + odrVCHK("tb1_V_59A") + odrVCHK("tb1_V_60A")), "○", "×")

                    ERRCHK(17, OUTCNT) = If(pKISHI = 1, "", "EV01012")
                    ' EV01012 checks the first breakdown column V_4 against the truncated 70%
                    ' share of its total V_3, less V_111.
                    ERRCHK(81, OUTCNT) = Val(odrVCHK("tb1_V_4")).ToString("#,0")
                    ' The 70% share is truncated toward zero, not rounded. V_3=1,234,567 and
                    ' V_111=10,000 give 864,196.9−10,000=854,196.9, which becomes 854,196.
                    ERRCHK(145, OUTCNT) = Math.Truncate(Decimal.Parse(odrVCHK("tb1_V_3") * 0.7 - odrVCHK("tb1_V_111"))).ToString("#,0")
                    ' The mark recomputes the same expression instead of reading row 145. The
                    ' product is converted to text and parsed as Decimal before Math.Truncate.
                    ERRCHK(209, OUTCNT) = If(odrVCHK("tb1_V_4") = Math.Truncate(Decimal.Parse(odrVCHK("tb1_V_3") * 0.7 - odrVCHK("tb1_V_111"))), "○", "×")

                    ERRCHK(18, OUTCNT) = If(pKISHI = 1, "", "EV01013")
                    ' EV01013 to EV01020 share one formula. Take 70% of the total minus its 区分 4
                    ' and 5 sum, subtract an adjustment column, and add back the breakdown's 区分 4
                    ' and 5 sum.
                    ERRCHK(82, OUTCNT) = Val(odrVCHK("tb1_V_15")).ToString("#,0")
                    ' Formula worked through: take this row's V_14, minus the 区分 4 and 5 sum of
                    ' V_14. Take 70% of that, subtract V_113, then add back the 区分 4 and 5 sum of
                    ' V_15. With V_14=1,000, sum V_14=200, V_113=50 and sum V_15=180: 800×0.7=560,
                    ' then 560−50+180=690.
                    ERRCHK(146, OUTCNT) = Math.Truncate(Decimal.Parse((odrVCHK("tb1_V_14") - VCU_V_14_15) * 0.7 - odrVCHK("tb1_V_113") + VCU_V_15_15)).ToString("#,0")
                    ERRCHK(210, OUTCNT) = If(odrVCHK("tb1_V_15") = (Math.Truncate(Decimal.Parse((odrVCHK("tb1_V_14") - VCU_V_14_15) * 0.7)) - odrVCHK("tb1_V_113") + VCU_V_15_15), "○", "×")

                    ERRCHK(19, OUTCNT) = If(pKISHI = 1, "", "EV01014")
                    ERRCHK(83, OUTCNT) = Val(odrVCHK("tb1_V_26")).ToString("#,0")
                    ERRCHK(147, OUTCNT) = Math.Truncate(Decimal.Parse((odrVCHK("tb1_V_25") - VCU_V_25_26) * 0.7 - odrVCHK("tb1_V_115") + VCU_V_26_26)).ToString("#,0")
                    ' Adjustment column V_115, with the V_25 and V_26 sums.
                    ERRCHK(211, OUTCNT) = If(odrVCHK("tb1_V_26") = (Math.Truncate(Decimal.Parse((odrVCHK("tb1_V_25") - VCU_V_25_26) * 0.7)) - odrVCHK("tb1_V_115") + VCU_V_26_26), "○", "×")

                    ERRCHK(20, OUTCNT) = If(pKISHI = 1, "", "EV01015")
                    ERRCHK(84, OUTCNT) = Val(odrVCHK("tb1_V_37")).ToString("#,0")
                    ERRCHK(148, OUTCNT) = Math.Truncate(Decimal.Parse((odrVCHK("tb1_V_36") - VCU_V_36_37) * 0.7 - odrVCHK("tb1_V_117") + VCU_V_37_37)).ToString("#,0")
                    ' Adjustment column V_117, with the V_36 and V_37 sums.
                    ERRCHK(212, OUTCNT) = If(odrVCHK("tb1_V_37") = (Math.Truncate(Decimal.Parse((odrVCHK("tb1_V_36") - VCU_V_36_37) * 0.7)) - odrVCHK("tb1_V_117") + VCU_V_37_37), "○", "×")

                    ERRCHK(21, OUTCNT) = If(pKISHI = 1, "", "EV01016")
                    ERRCHK(85, OUTCNT) = Val(odrVCHK("tb1_V_48")).ToString("#,0")
                    ERRCHK(149, OUTCNT) = Math.Truncate(Decimal.Parse((odrVCHK("tb1_V_47") - VCU_V_47_48) * 0.7 - odrVCHK("tb1_V_119") + VCU_V_48_48)).ToString("#,0")
                    ' Adjustment column V_119, with the V_47 and V_48 sums.
                    ERRCHK(213, OUTCNT) = If(odrVCHK("tb1_V_48") = (Math.Truncate(Decimal.Parse((odrVCHK("tb1_V_47") - VCU_V_47_48) * 0.7)) - odrVCHK("tb1_V_119") + VCU_V_48_48), "○", "×")

                    ERRCHK(22, OUTCNT) = If(pKISHI = 1, "", "EV01017")
                    ERRCHK(86, OUTCNT) = Val(odrVCHK("tb1_V_302")).ToString("#,0")
                    ERRCHK(150, OUTCNT) = Math.Truncate(Decimal.Parse((odrVCHK("tb1_V_301") - VCU_V_301_302) * 0.7 - odrVCHK("tb1_V_304") + VCU_V_302_302)).ToString("#,0")
                    ' Adjustment column V_304, with the V_301 and V_302 sums.
                    ERRCHK(214, OUTCNT) = If(odrVCHK("tb1_V_302") = (Math.Truncate(Decimal.Parse((odrVCHK("tb1_V_301") - VCU_V_301_302) * 0.7)) - odrVCHK("tb1_V_304") + VCU_V_302_302), "○", "×")

                    ERRCHK(23, OUTCNT) = If(pKISHI = 1, "", "EV01018")
                    ERRCHK(87, OUTCNT) = Val(odrVCHK("tb1_V_59")).ToString("#,0")
                    ERRCHK(151, OUTCNT) = Math.Truncate(Decimal.Parse((odrVCHK("tb1_V_58") - VCU_V_58_59) * 0.7 - odrVCHK("tb1_V_121") + VCU_V_59_59)).ToString("#,0")
                    ' Here the subtracted and added amounts come from the single 区分 4 row (tb3),
                    ' with adjustment V_121.
                    ERRCHK(215, OUTCNT) = If(odrVCHK("tb1_V_59") = (Math.Truncate(Decimal.Parse((odrVCHK("tb1_V_58") - VCU_V_58_59) * 0.7)) - odrVCHK("tb1_V_121") + VCU_V_59_59), "○", "×")

                    ERRCHK(24, OUTCNT) = If(pKISHI = 1, "", "EV01019")
                    ERRCHK(88, OUTCNT) = Val(odrVCHK("tb1_V_70")).ToString("#,0")
                    ERRCHK(152, OUTCNT) = Math.Truncate(Decimal.Parse((odrVCHK("tb1_V_69") - VCU_V_69_70) * 0.7 - odrVCHK("tb1_V_123") + VCU_V_70_70)).ToString("#,0")
                    ' Also uses the tb3 values, with adjustment V_123.
                    ERRCHK(216, OUTCNT) = If(odrVCHK("tb1_V_70") = (Math.Truncate(Decimal.Parse((odrVCHK("tb1_V_69") - VCU_V_69_70) * 0.7)) - odrVCHK("tb1_V_123") + VCU_V_70_70), "○", "×")

                    ERRCHK(25, OUTCNT) = If(pKISHI = 1, "", "EV01020")
                    ERRCHK(89, OUTCNT) = Val(odrVCHK("tb1_V_92")).ToString("#,0")
                    ERRCHK(153, OUTCNT) = Math.Truncate(Decimal.Parse((odrVCHK("tb1_V_91") - VCU_V_91_92) * 0.7 - odrVCHK("tb1_V_127") + VCU_V_92_92)).ToString("#,0")
                    ' Adjustment column V_127, with the V_91 and V_92 sums.
                    ERRCHK(217, OUTCNT) = If(odrVCHK("tb1_V_92") = (Math.Truncate(Decimal.Parse((odrVCHK("tb1_V_91") - VCU_V_91_92) * 0.7)) - odrVCHK("tb1_V_127") + VCU_V_92_92), "○", "×")

                    ERRCHK(26, OUTCNT) = If(pKISHI = 1, "", "EV01021")
                    ERRCHK(90, OUTCNT) = Val(odrVCHK("tb1_V_53A")).ToString("#,0")
                    ' Share with no adjustment: V_53A must equal 70% of V_52A, truncated.
                    ' V_52A=1,001 gives 700.7, which becomes 700.
                    ERRCHK(154, OUTCNT) = Math.Truncate(Decimal.Parse(odrVCHK("tb1_V_52A") * 0.7)).ToString("#,0")
                    ERRCHK(218, OUTCNT) = If(odrVCHK("tb1_V_53A") = (Math.Truncate(Decimal.Parse(odrVCHK("tb1_V_52A") * 0.7))), "○", "×")

                    ERRCHK(27, OUTCNT) = If(pKISHI = 1, "", "EV01022")
                    ERRCHK(91, OUTCNT) = Val(odrVCHK("tb1_V_58A")).ToString("#,0")
                    ' The truncated 70% share again, with V_57A as the base. V_57A=2,000 gives
                    ' 1,400.
                    ERRCHK(155, OUTCNT) = Math.Truncate(Decimal.Parse(odrVCHK("tb1_V_57A") * 0.7)).ToString("#,0")
                    ERRCHK(219, OUTCNT) = If(odrVCHK("tb1_V_58A") = (Math.Truncate(Decimal.Parse(odrVCHK("tb1_V_57A") * 0.7)).ToString("#,0")), "○", "×")

                    ERRCHK(28, OUTCNT) = If(pKISHI = 1, "", "EV01023")
                    ERRCHK(92, OUTCNT) = Val(odrVCHK("tb1_V_12")).ToString("#,0")
                    ERRCHK(156, OUTCNT) = SUM_V_12.ToString("#,0")
                    ' Rule: a 区分 0 total must be at least the sum of its 区分 4 and 5 counterparts.
                    ' Equal values pass.
                    ERRCHK(220, OUTCNT) = If(odrVCHK("tb1_V_12") >= (SUM_V_12), "○", "×")

                    ERRCHK(29, OUTCNT) = If(pKISHI = 1, "", "EV01024")
                    ERRCHK(93, OUTCNT) = Val(odrVCHK("tb1_V_23")).ToString("#,0")
                    ERRCHK(157, OUTCNT) = SUM_V_23.ToString("#,0")
                    ' Same at-least rule: V_23 against the 区分 4 and 5 sum of V_23. EV01025 to
                    ' EV01029 follow with V_34, V_45, V_300, V_67 and V_89.
                    ERRCHK(221, OUTCNT) = If(odrVCHK("tb1_V_23") >= (SUM_V_23), "○", "×")

                    ERRCHK(30, OUTCNT) = If(pKISHI = 1, "", "EV01025")
                    ERRCHK(94, OUTCNT) = Val(odrVCHK("tb1_V_34")).ToString("#,0")
                    ERRCHK(158, OUTCNT) = SUM_V_34.ToString("#,0")
                    ERRCHK(222, OUTCNT) = If(odrVCHK("tb1_V_34") >= (SUM_V_34), "○", "×")

                    ERRCHK(31, OUTCNT) = If(pKISHI = 1, "", "EV01026")
                    ERRCHK(95, OUTCNT) = Val(odrVCHK("tb1_V_45")).ToString("#,0")
                    ERRCHK(159, OUTCNT) = SUM_V_45.ToString("#,0")
                    ERRCHK(223, OUTCNT) = If(odrVCHK("tb1_V_45") >= (SUM_V_45), "○", "×")

                    ERRCHK(32, OUTCNT) = If(pKISHI = 1, "", "EV01027")
                    ERRCHK(96, OUTCNT) = Val(odrVCHK("tb1_V_300")).ToString("#,0")
                    ERRCHK(160, OUTCNT) = SUM_V_300.ToString("#,0")
                    ERRCHK(224, OUTCNT) = If(odrVCHK("tb1_V_300") >= (SUM_V_300), "○", "×")

                    ERRCHK(33, OUTCNT) = If(pKISHI = 1, "", "EV01028")
                    ERRCHK(97, OUTCNT) = Val(odrVCHK("tb1_V_67")).ToString("#,0")
                    ERRCHK(161, OUTCNT) = SUM_V_67.ToString("#,0")
                    ERRCHK(225, OUTCNT) = If(odrVCHK("tb1_V_67") >= (SUM_V_67), "○", "×")

                    ERRCHK(34, OUTCNT) = If(pKISHI = 1, "", "EV01029")
                    ERRCHK(98, OUTCNT) = Val(odrVCHK("tb1_V_89")).ToString("#,0")
                    ERRCHK(162, OUTCNT) = SUM_V_89.ToString("#,0")
                    ERRCHK(226, OUTCNT) = If(odrVCHK("tb1_V_89") >= (SUM_V_89), "○", "×")

                    ERRCHK(35, OUTCNT) = If(pKISHI = 1, "", "EV01030")
                    ' EV01030 to EV01036 apply the at-least rule to the totals V_14, V_25, V_36,
                    ' V_47, V_301, V_69 and V_91. With no 区分 4 or 5 rows the right-hand figure is
                    ' 0.
                    ERRCHK(99, OUTCNT) = Val(odrVCHK("tb1_V_14")).ToString("#,0")
                    ERRCHK(163, OUTCNT) = VCU_V_14.ToString("#,0")
                    ERRCHK(227, OUTCNT) = If(odrVCHK("tb1_V_14") >= (VCU_V_14), "○", "×")

                    ERRCHK(36, OUTCNT) = If(pKISHI = 1, "", "EV01031")
                    ERRCHK(100, OUTCNT) = Val(odrVCHK("tb1_V_25")).ToString("#,0")
                    ERRCHK(164, OUTCNT) = VCU_V_25.ToString("#,0")
                    ERRCHK(228, OUTCNT) = If(odrVCHK("tb1_V_25") >= (VCU_V_25), "○", "×")

                    ERRCHK(37, OUTCNT) = If(pKISHI = 1, "", "EV01032")
                    ERRCHK(101, OUTCNT) = Val(odrVCHK("tb1_V_36")).ToString("#,0")
                    ERRCHK(165, OUTCNT) = VCU_V_36.ToString("#,0")
                    ERRCHK(229, OUTCNT) = If(odrVCHK("tb1_V_36") >= (VCU_V_36), "○", "×")

                    ERRCHK(38, OUTCNT) = If(pKISHI = 1, "", "EV01033")
                    ERRCHK(102, OUTCNT) = Val(odrVCHK("tb1_V_47")).ToString("#,0")
                    ERRCHK(166, OUTCNT) = VCU_V_47.ToString("#,0")
                    ERRCHK(230, OUTCNT) = If(odrVCHK("tb1_V_47") >= (VCU_V_47), "○", "×")

                    ERRCHK(39, OUTCNT) = If(pKISHI = 1, "", "EV01034")
                    ERRCHK(103, OUTCNT) = Val(odrVCHK("tb1_V_301")).ToString("#,0")
                    ERRCHK(167, OUTCNT) = VCU_V_301.ToString("#,0")
                    ERRCHK(231, OUTCNT) = If(odrVCHK("tb1_V_301") >= (VCU_V_301), "○", "×")

                    ERRCHK(40, OUTCNT) = If(pKISHI = 1, "", "EV01035")
                    ERRCHK(104, OUTCNT) = Val(odrVCHK("tb1_V_69")).ToString("#,0")
                    ERRCHK(168, OUTCNT) = VCU_V_69.ToString("#,0")
                    ERRCHK(232, OUTCNT) = If(odrVCHK("tb1_V_69") >= (VCU_V_69), "○", "×")

                    ERRCHK(41, OUTCNT) = If(pKISHI = 1, "", "EV01036")
                    ERRCHK(105, OUTCNT) = Val(odrVCHK("tb1_V_91")).ToString("#,0")
                    ERRCHK(169, OUTCNT) = VCU_V_91.ToString("#,0")
                    ERRCHK(233, OUTCNT) = If(odrVCHK("tb1_V_91") >= (VCU_V_91), "○", "×")

                    ' Carry-over checks compare a carried figure against this row's breakdown and
                    ' pass when it does not exceed it. Their code cell is blank when pKIZMT=1,
                    ' that is April or May of the NENDO year. It is filled in every other month.
                    ERRCHK(42, OUTCNT) = If(pKIZMT = 1, "", "EV01037")
                    ' Each carried figure sits in the left cell and is compared with the second of
                    ' the three breakdown columns of the matching total. V_1 goes against V_5
                    ' (from V_3), V_12 against V_16 (from V_14), and so on.
                    ERRCHK(106, OUTCNT) = VCU_V_1.ToString("#,0")
                    ERRCHK(170, OUTCNT) = Val(odrVCHK("tb1_V_5")).ToString("#,0")
                    ' For example, VCU_V_1=300 with V_5=500 passes, and 600 fails.
                    ERRCHK(234, OUTCNT) = If(VCU_V_1 <= odrVCHK("tb1_V_5"), "○", "×")

                    ERRCHK(43, OUTCNT) = If(pKIZMT = 1, "", "EV01038")
                    ERRCHK(107, OUTCNT) = VCU_V_12.ToString("#,0")
                    ERRCHK(171, OUTCNT) = Val(odrVCHK("tb1_V_16")).ToString("#,0")
                    ' Carried V_12 against V_16. EV01039 and EV01040 below pair V_23 with V_27 and
                    ' V_34 with V_38.
                    ERRCHK(235, OUTCNT) = If(VCU_V_12 <= odrVCHK("tb1_V_16"), "○", "×")

                    ERRCHK(44, OUTCNT) = If(pKIZMT = 1, "", "EV01039")
                    ERRCHK(108, OUTCNT) = VCU_V_23.ToString("#,0")
                    ERRCHK(172, OUTCNT) = Val(odrVCHK("tb1_V_27")).ToString("#,0")
                    ERRCHK(236, OUTCNT) = If(VCU_V_23 <= odrVCHK("tb1_V_27"), "○", "×")

                    ERRCHK(45, OUTCNT) = If(pKIZMT = 1, "", "EV01040")
                    ERRCHK(109, OUTCNT) = VCU_V_34.ToString("#,0")
                    ERRCHK(173, OUTCNT) = Val(odrVCHK("tb1_V_38")).ToString("#,0")
                    ERRCHK(237, OUTCNT) = If(VCU_V_34 <= odrVCHK("tb1_V_38"), "○", "×")

                    ERRCHK(46, OUTCNT) = If(pKIZMT = 1, "", "EV01055")
                    ERRCHK(110, OUTCNT) = VCU_V_45.ToString("#,0")
                    ERRCHK(174, OUTCNT) = Val(odrVCHK("tb1_V_49")).ToString("#,0")
                    ERRCHK(238, OUTCNT) = If(VCU_V_45 = odrVCHK("tb1_V_49"), "○", "×")


                    ERRCHK(47, OUTCNT) = If(pKIZMT = 1, "", "EV01042")
                    ERRCHK(111, OUTCNT) = VCU_V_300.ToString("#,0")
                    ERRCHK(175, OUTCNT) = Val(odrVCHK("tb1_V_303")).ToString("#,0")
                    ' Carried V_300 against V_303, the middle breakdown of V_301.
                    ERRCHK(239, OUTCNT) = If(VCU_V_300 <= odrVCHK("tb1_V_303"), "○", "×")

                    ERRCHK(48, OUTCNT) = If(pKIZMT = 1, "", "EV01043")
                    ERRCHK(112, OUTCNT) = VCU_V_56.ToString("#,0")
                    ERRCHK(176, OUTCNT) = Val(odrVCHK("tb1_V_60")).ToString("#,0")
                    ' EV01043 to EV01045 pair carried V_56, V_67 and V_89 with V_60, V_71 and
                    ' V_93.
                    ERRCHK(240, OUTCNT) = If(VCU_V_56 <= odrVCHK("tb1_V_60"), "○", "×")

                    ERRCHK(49, OUTCNT) = If(pKIZMT = 1, "", "EV01044")
                    ERRCHK(113, OUTCNT) = VCU_V_67.ToString("#,0")
                    ERRCHK(177, OUTCNT) = Val(odrVCHK("tb1_V_71")).ToString("#,0")
                    ERRCHK(241, OUTCNT) = If(VCU_V_67 <= odrVCHK("tb1_V_71"), "○", "×")

                    ERRCHK(50, OUTCNT) = If(pKIZMT = 1, "", "EV01045")
                    ERRCHK(114, OUTCNT) = VCU_V_89.ToString("#,0")
                    ERRCHK(178, OUTCNT) = Val(odrVCHK("tb1_V_93")).ToString("#,0")
                    ERRCHK(242, OUTCNT) = If(VCU_V_89 <= odrVCHK("tb1_V_93"), "○", "×")

                    ERRCHK(51, OUTCNT) = If(pKIZMT = 1, "", "EV01046")
                    ERRCHK(115, OUTCNT) = VCU_V_51A.ToString("#,0")
                    ERRCHK(179, OUTCNT) = Val(odrVCHK("tb1_V_54A")).ToString("#,0")
                    ' The A-column carry-overs pair V_51A with V_54A and V_56A with V_59A.
                    ERRCHK(243, OUTCNT) = If(VCU_V_51A <= odrVCHK("tb1_V_54A"), "○", "×")

                    ERRCHK(52, OUTCNT) = If(pKIZMT = 1, "", "EV01047")
                    ERRCHK(116, OUTCNT) = VCU_V_56A.ToString("#,0")
                    ERRCHK(180, OUTCNT) = Val(odrVCHK("tb1_V_59A")).ToString("#,0")
                    ERRCHK(244, OUTCNT) = If(VCU_V_56A <= odrVCHK("tb1_V_59A"), "○", "×")

                    ' EV01048 and EV01049 use pKISHI like the at-least checks, and their
                    ' right-hand figures are 区分 4 sums only.
                    ERRCHK(53, OUTCNT) = If(pKISHI = 1, "", "EV01048")
                    ERRCHK(117, OUTCNT) = Val(odrVCHK("tb1_V_56")).ToString("#,0")
                    ERRCHK(181, OUTCNT) = SUM_V_56.ToString("#,0")
                    ERRCHK(245, OUTCNT) = If(odrVCHK("tb1_V_56") >= (SUM_V_56), "○", "×")


                    ERRCHK(54, OUTCNT) = If(pKISHI = 1, "", "EV01049")
                    ERRCHK(118, OUTCNT) = Val(odrVCHK("tb1_V_58")).ToString("#,0")
                    ERRCHK(182, OUTCNT) = SUM_V_58.ToString("#,0")
                    ERRCHK(246, OUTCNT) = If(odrVCHK("tb1_V_58") >= (SUM_V_58), "○", "×")

                    ERRCHK(55, OUTCNT) = If(pKISHI = 1, "", "EV01050")
                    ERRCHK(119, OUTCNT) = Val(odrVCHK("tb1_V_62A")).ToString("#,0")
                    ERRCHK(183, OUTCNT) = Val(odrVCHK("tb1_V_63A") + odrVCHK("tb1_V_64A") + odrVCHK("tb1_V_65A")).ToString("#,0")
                    ' Breakdown rule for V_62A: it must equal V_63A + V_64A + V_65A exactly.
                    ERRCHK(247, OUTCNT) = If(odrVCHK("tb1_V_62A") = (odrVCHK("tb1_V_63A") + odrVCHK("tb1_V_64A") + odrVCHK("tb1_V_65A")), "○", "×")

                    ERRCHK(56, OUTCNT) = If(pKIZMT = 1, "", "EV01051")
                    ERRCHK(120, OUTCNT) = VCU_V_61A.ToString("#,0")
                    ERRCHK(184, OUTCNT) = Val(odrVCHK("tb1_V_64A")).ToString("#,0")
                    ' Carried V_61A against V_64A, the middle breakdown of V_62A. The code cell
                    ' follows pKIZMT like the other carry-overs.
                    ERRCHK(248, OUTCNT) = If(VCU_V_61A <= (odrVCHK("tb1_V_64A")), "○", "×")

                    ERRCHK(57, OUTCNT) = If(pKISHI = 1, "", "EV01052")
                    ERRCHK(121, OUTCNT) = Val(odrVCHK("tb1_V_61A")).ToString("#,0")
                    ERRCHK(185, OUTCNT) = SUM_V_61A.ToString("#,0")
                    ' At-least rule against the 区分 5 sum only. With no 区分 5 rows SUM_V_61A is 0.
                    ERRCHK(249, OUTCNT) = If(odrVCHK("tb1_V_61A") >= SUM_V_61A, "○", "×")

                    ERRCHK(58, OUTCNT) = If(pKISHI = 1, "", "EV01053")
                    ERRCHK(122, OUTCNT) = Val(odrVCHK("tb1_V_62A")).ToString("#,0")
                    ERRCHK(186, OUTCNT) = SUM_V_62A.ToString("#,0")
                    ' Same at-least rule for V_62A against its 区分 5 sum.
                    ERRCHK(250, OUTCNT) = If(odrVCHK("tb1_V_62A") >= SUM_V_62A, "○", "×")

                    ERRCHK(59, OUTCNT) = If(pKISHI = 1, "", "EV01054")
                    ERRCHK(123, OUTCNT) = Val(odrVCHK("tb1_V_63A")).ToString("#,0")
                    ' Same 70% rule as the V_15 check, using the 区分 5 row's V_62A and V_63A
                    ' together with V_118A.
                    ERRCHK(187, OUTCNT) = Math.Truncate(Decimal.Parse((odrVCHK("tb1_V_62A") - VCU_V_62A_63A) * 0.7 - odrVCHK("tb1_V_118A") + VCU_V_63A_63A)).ToString("#,0")
                    ERRCHK(251, OUTCNT) = If(odrVCHK("tb1_V_63A") = (Math.Truncate(Decimal.Parse((odrVCHK("tb1_V_62A") - VCU_V_62A_63A) * 0.7 - odrVCHK("tb1_V_118A") + VCU_V_63A_63A))), "○", "×")

                    ' Slot 60 carries no check in this table. All four of its cells are set empty
                    ' so that slots 61 onward keep their fixed offsets.
                    ERRCHK(60, OUTCNT) = ""
                    ERRCHK(124, OUTCNT) = ""
                    ERRCHK(188, OUTCNT) = ""
                    ERRCHK(252, OUTCNT) = ""
                    ERRCHK(61, OUTCNT) = If(pKISHI = 1, "", "EV01056")
                    ERRCHK(125, OUTCNT) = Val(odrVCHK("tb1_V_122A")).ToString("#,0")
                    ERRCHK(189, OUTCNT) = Val(odrVCHK("tb1_V_123A") + odrVCHK("tb1_V_124A") + odrVCHK("tb1_V_125A")).ToString("#,0")
                    ' Breakdown rules for V_122A and V_127A, each equal to the sum of its next
                    ' three columns.
                    ERRCHK(253, OUTCNT) = If(odrVCHK("tb1_V_122A") = (odrVCHK("tb1_V_123A") + odrVCHK("tb1_V_124A") + odrVCHK("tb1_V_125A")), "○", "×")

                    ERRCHK(62, OUTCNT) = If(pKISHI = 1, "", "EV01057")
                    ERRCHK(126, OUTCNT) = Val(odrVCHK("tb1_V_127A")).ToString("#,0")
                    ERRCHK(190, OUTCNT) = Val(odrVCHK("tb1_V_128A") + odrVCHK("tb1_V_129A") + odrVCHK("tb1_V_130A")).ToString("#,0")
                    ERRCHK(254, OUTCNT) = If(odrVCHK("tb1_V_127A") = (odrVCHK("tb1_V_128A") + odrVCHK("tb1_V_129A") + odrVCHK("tb1_V_130A")), "○", "×")

                    ERRCHK(63, OUTCNT) = If(pKIZMT = 1, "", "EV01058")
                    ERRCHK(127, OUTCNT) = VCU_V_121A.ToString("#,0")
                    ERRCHK(191, OUTCNT) = Val(odrVCHK("tb1_V_124A")).ToString("#,0")
                    ' Carried V_121A against V_124A, and next carried V_126A against V_129A. These
                    ' match the middle-breakdown pattern.
                    ERRCHK(255, OUTCNT) = If(VCU_V_121A <= odrVCHK("tb1_V_124A"), "○", "×")

                    ERRCHK(64, OUTCNT) = If(pKIZMT = 1, "", "EV01059")
                    ERRCHK(128, OUTCNT) = VCU_V_126A.ToString("#,0")
                    ERRCHK(192, OUTCNT) = Val(odrVCHK("tb1_V_129A")).ToString("#,0")
                    ERRCHK(256, OUTCNT) = If(VCU_V_126A <= odrVCHK("tb1_V_129A"), "○", "×")

                    ERRCHK(65, OUTCNT) = If(pKISHI = 1, "", "EV01060")
                    ERRCHK(129, OUTCNT) = Val(odrVCHK("tb1_V_123A")).ToString("#,0")
                    ' V_123A must equal 70% of V_122A, truncated toward zero.
                    ERRCHK(193, OUTCNT) = Math.Truncate(Decimal.Parse(odrVCHK("tb1_V_122A") * 0.7)).ToString("#,0")
                    ERRCHK(257, OUTCNT) = If(odrVCHK("tb1_V_123A") = Math.Truncate(Decimal.Parse(odrVCHK("tb1_V_122A") * 0.7)), "○", "×")

                    ERRCHK(66, OUTCNT) = If(pKISHI = 1, "", "EV01061")
                    ERRCHK(130, OUTCNT) = Val(odrVCHK("tb1_V_128A")).ToString("#,0")
                    ERRCHK(194, OUTCNT) = Math.Truncate(Decimal.Parse(odrVCHK("tb1_V_127A") * 0.7)).ToString("#,0")
                    ' V_128A must equal the truncated 70% of V_127A. For example, V_127A=999 gives
                    ' 699.3, which becomes 699.
                    ERRCHK(258, OUTCNT) = If(odrVCHK("tb1_V_128A") = Math.Truncate(Decimal.Parse(odrVCHK("tb1_V_127A") * 0.7)), "○", "×")

                Loop

            End If

            ' Setting the reader to Nothing after disposing it stops the Finally block from
            ' disposing it a second time.
            odrVCHK.Dispose()
            odrVCHK = Nothing


        Catch ex As Exception
            ' Any failure is rethrown with the method name prefixed and the original exception
            ' kept as the inner exception. Apart from that, the function returns True whenever it
            ' returns.
            Throw New Exception("別VCHK61 " & ex.Message, ex)
        Finally
            'Dispose
            If Not odrVCHK Is Nothing Then
                ' Reached after the rethrow as well as on the normal path. The reader is disposed
                ' here only when an exception left it open.
                odrVCHK.Dispose()
            End If

        End Try
        別VCHK61 = True

    End Function

End Class
End Namespace
