' Refreshes the figures stored in 别表V for every row that matches the global keys gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ,
' gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝｹﾞﾂ and gﾈﾝﾄﾞ and the 区分 value passed in as gikbn1. A reader walks the matching
' rows. For each row, Refer2 pulls column sums from V02_01, V03_01, V04_01, V01_01 and V01_05 into
' local Decimals, or the code forces them to zero by month and 区分 rules. It then adds those locals
' into six grand totals and carries V_901 to V_903 over from the previous month's row through
' Refer. Everything is written back with one UPDATE per row, keyed by PKSEQ.
Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class ClsKousing

#Region "別V転記21"
    ''' <summary>
    ''' 別V転記21
    ''' </summary>
    Public Function 別V転記21(ByVal gikbn1 As Integer) As Boolean
        ' The reader starts as Nothing so that the Finally block can tell whether ExecuteSql2
        ' returned anything before it disposes it. It stays open for the whole loop, while the
        ' per-row UPDATE statements run.
        Dim ds2 As OdbcDataReader = Nothing
        ' Becomes True only after every row has been processed. Any failure leaves through the
        ' rethrow in Catch, so a normal return always yields True.
        Dim flg = False
        ' The SELECT text is built by appending one aliased column per line. Each alias is the
        ' column name prefixed with tb1_, and the loop reads row values by those aliases
        ' (tb1_PKSEQ, tb1_TUKI, tb1_TCD, tb1_HCD).
        Dim strSQL As String = "select "
        ' Holds the UPDATE text for the current row only. It is reassigned at the start of each
        ' loop pass, so no SET items leak from one row into the next.
        Dim strSQL_Update As String = Nothing
        ' PKSEQ is selected so that each row's UPDATE can target exactly that row in its where
        ' clause.
        strSQL &= " tb1.PKSEQ as tb1_PKSEQ"
        strSQL &= ",tb1.TUKI as tb1_TUKI"
        strSQL &= ",tb1.TCD as tb1_TCD"
        ' TCD and HCD are read back per row and reused as the keys of every Refer2 and Refer
        ' lookup for that row.
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.V_1 as tb1_V_1"
        strSQL &= ",tb1.V_3 as tb1_V_3"
        strSQL &= ",tb1.V_4 as tb1_V_4"
        strSQL &= ",tb1.V_5 as tb1_V_5"
        strSQL &= ",tb1.V_111 as tb1_V_111"
        strSQL &= ",tb1.V_6 as tb1_V_6"
        strSQL &= ",tb1.V_12 as tb1_V_12"
        strSQL &= ",tb1.V_14 as tb1_V_14"
        strSQL &= ",tb1.V_15 as tb1_V_15"
        strSQL &= ",tb1.V_16 as tb1_V_16"
        strSQL &= ",tb1.V_113 as tb1_V_113"
        strSQL &= ",tb1.V_17 as tb1_V_17"
        strSQL &= ",tb1.V_111A as tb1_V_111A"
        strSQL &= ",tb1.V_23 as tb1_V_23"
        strSQL &= ",tb1.V_25 as tb1_V_25"
        strSQL &= ",tb1.V_26 as tb1_V_26"
        strSQL &= ",tb1.V_27 as tb1_V_27"
        strSQL &= ",tb1.V_115 as tb1_V_115"
        strSQL &= ",tb1.V_28 as tb1_V_28"
        strSQL &= ",tb1.V_112A as tb1_V_112A"
        strSQL &= ",tb1.V_34 as tb1_V_34"
        strSQL &= ",tb1.V_36 as tb1_V_36"
        strSQL &= ",tb1.V_37 as tb1_V_37"
        strSQL &= ",tb1.V_38 as tb1_V_38"
        strSQL &= ",tb1.V_117 as tb1_V_117"
        strSQL &= ",tb1.V_39 as tb1_V_39"
        strSQL &= ",tb1.V_113A as tb1_V_113A"
        strSQL &= ",tb1.V_45 as tb1_V_45"
        strSQL &= ",tb1.V_47 as tb1_V_47"
        strSQL &= ",tb1.V_48 as tb1_V_48"
        strSQL &= ",tb1.V_49 as tb1_V_49"
        strSQL &= ",tb1.V_119 as tb1_V_119"
        strSQL &= ",tb1.V_50 as tb1_V_50"
        strSQL &= ",tb1.V_114A as tb1_V_114A"
        strSQL &= ",tb1.V_61A as tb1_V_61A"
        strSQL &= ",tb1.V_62A as tb1_V_62A"
        strSQL &= ",tb1.V_63A as tb1_V_63A"
        strSQL &= ",tb1.V_64A as tb1_V_64A"
        strSQL &= ",tb1.V_118A as tb1_V_118A"
        strSQL &= ",tb1.V_65A as tb1_V_65A"
        ' V_300 to V_305 hold the DIV = 4 block that is filled from V03_01 further down.
        strSQL &= ",tb1.V_300 as tb1_V_300"
        strSQL &= ",tb1.V_301 as tb1_V_301"
        strSQL &= ",tb1.V_302 as tb1_V_302"
        strSQL &= ",tb1.V_303 as tb1_V_303"
        strSQL &= ",tb1.V_304 as tb1_V_304"
        strSQL &= ",tb1.V_305 as tb1_V_305"
        strSQL &= ",tb1.V_115A as tb1_V_115A"
        strSQL &= ",tb1.V_56 as tb1_V_56"
        strSQL &= ",tb1.V_58 as tb1_V_58"
        strSQL &= ",tb1.V_59 as tb1_V_59"
        strSQL &= ",tb1.V_60 as tb1_V_60"
        strSQL &= ",tb1.V_121 as tb1_V_121"
        strSQL &= ",tb1.V_61 as tb1_V_61"
        strSQL &= ",tb1.V_67 as tb1_V_67"
        strSQL &= ",tb1.V_69 as tb1_V_69"
        strSQL &= ",tb1.V_70 as tb1_V_70"
        strSQL &= ",tb1.V_71 as tb1_V_71"
        strSQL &= ",tb1.V_123 as tb1_V_123"
        strSQL &= ",tb1.V_72 as tb1_V_72"
        strSQL &= ",tb1.V_51A as tb1_V_51A"
        strSQL &= ",tb1.V_52A as tb1_V_52A"
        strSQL &= ",tb1.V_53A as tb1_V_53A"
        strSQL &= ",tb1.V_54A as tb1_V_54A"
        strSQL &= ",tb1.V_55A as tb1_V_55A"
        strSQL &= ",tb1.V_56A as tb1_V_56A"
        strSQL &= ",tb1.V_57A as tb1_V_57A"
        strSQL &= ",tb1.V_58A as tb1_V_58A"
        strSQL &= ",tb1.V_59A as tb1_V_59A"
        strSQL &= ",tb1.V_60A as tb1_V_60A"
        strSQL &= ",tb1.V_89 as tb1_V_89"
        strSQL &= ",tb1.V_91 as tb1_V_91"
        strSQL &= ",tb1.V_92 as tb1_V_92"
        strSQL &= ",tb1.V_93 as tb1_V_93"
        strSQL &= ",tb1.V_127 as tb1_V_127"
        strSQL &= ",tb1.V_94 as tb1_V_94"
        strSQL &= ",tb1.V_116A as tb1_V_116A"
        strSQL &= ",tb1.V_91A as tb1_V_91A"
        strSQL &= ",tb1.V_92A as tb1_V_92A"
        strSQL &= ",tb1.V_93A as tb1_V_93A"
        strSQL &= ",tb1.V_94A as tb1_V_94A"
        strSQL &= ",tb1.V_95A as tb1_V_95A"
        strSQL &= ",tb1.V_96A as tb1_V_96A"
        strSQL &= ",tb1.V_117A as tb1_V_117A"
        ' V_901 to V_903 are text columns. They are rewritten below as quoted literals taken from
        ' the previous month's row, not from the detail tables.
        strSQL &= ",tb1.V_901 as tb1_V_901"
        strSQL &= ",tb1.V_902 as tb1_V_902"
        strSQL &= ",tb1.V_903 as tb1_V_903"
        ' Every selected column comes from the single table 別表V under the alias tb1. No join is
        ' involved.
        strSQL &= " from 別表V as tb1" '別表V
        ' TCD and HCD are compared unquoted, as numbers, while TUKI and NENDO below are compared
        ' as quoted strings. The string form of gﾈﾝｹﾞﾂ comes from its default ToString conversion.
        strSQL &= "  where tb1.TCD =  " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString
        strSQL &= "   and   tb1.HCD =  " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString
        strSQL &= "   and   tb1.TUKI =  '" & gﾈﾝｹﾞﾂ & "'"
        strSQL &= "   and   tb1.NENDO =  '" & gﾈﾝﾄﾞ & "'"
        ' gikbn1 limits the rows to one 区分. The same value is also passed into every lookup filter
        ' and drives the zeroing rules for the V02_01 DIV 1, V04_01 and V01_01 blocks.
        strSQL &= "   and   tb1.区分 =  " & gikbn1.ToString
        ' The query, the loop and every UPDATE share one Try, so an error on any row stops
        ' processing of the remaining rows.
        Try
            ' ExecuteSql2 returns an OdbcDataReader over the selected rows. The loop below reads
            ' it forward only.
            ds2 = db.ExecuteSql2(strSQL)
            ' If no row matches, the loop is skipped, nothing is updated, and the function still
            ' returns True.
            If ds2.HasRows = True Then
                ' Each pass handles one 别表V row: it computes every value, builds one UPDATE, and
                ' runs it before reading the next row.
                While ds2.Read
                    ' The row's own TUKI, TCD and HCD go into the lookup filters. TUKI is held as
                    ' a Date and is embedded between quotes in its default string form.
                    Dim wuse_tuki As Date = ds2("tb1_TUKI")
                    Dim wuse_tcd As Decimal = ds2("tb1_TCD")
                    Dim wuse_hcd As Decimal = ds2("tb1_HCD")
                    ' The three flags depend only on gﾈﾝｹﾞﾂ and gﾈﾝﾄﾞ, not on the row, so they are
                    ' the same on every pass. Characters 5 and 6 of the date text are the month
                    ' when it is formatted like 2020/05/01. Flg_wTuki_200505 is 1 when that month
                    ' is 05 and the first four characters of gﾈﾝﾄﾞ compare lower, as strings, than
                    ' the year of gﾈﾝｹﾞﾂ. For example, gﾈﾝﾄﾞ 2019 with gﾈﾝｹﾞﾂ 2020/05/01 gives 1.
                    Dim Flg_wTuki_200505 As Decimal = If(gﾈﾝｹﾞﾂ.ToString.Substring(5, 2) = "05" And gﾈﾝﾄﾞ.ToString.Substring(0, 4) < gﾈﾝｹﾞﾂ.ToString.Substring(0, 4), 1, 0)
                    ' Flg_wTuki_1905 is 1 in month 05 when both year prefixes are equal, such as
                    ' gﾈﾝﾄﾞ 2020 with gﾈﾝｹﾞﾂ 2020/05/01. In a given month 05 run, at most one of
                    ' Flg_wTuki_200505 and Flg_wTuki_1905 is 1.
                    Dim Flg_wTuki_1905 As Decimal = If(gﾈﾝｹﾞﾂ.ToString.Substring(5, 2) = "05" And gﾈﾝﾄﾞ.ToString.Substring(0, 4) = gﾈﾝｹﾞﾂ.ToString.Substring(0, 4), 1, 0)
                    ' Flg_wTuki_1904 is 1 in month 04 when both year prefixes match. Every
                    ' Refer2-based value below tests it, so such a run writes zeros to all of
                    ' them.
                    Dim Flg_wTuki_1904 As Decimal = If(gﾈﾝｹﾞﾂ.ToString.Substring(5, 2) = "04" And gﾈﾝﾄﾞ.ToString.Substring(0, 4) = gﾈﾝｹﾞﾂ.ToString.Substring(0, 4), 1, 0)
                    ' The SET list starts fresh for this row. Items are appended in a fixed order,
                    ' and the where clause is added last.
                    strSQL_Update = "UPDATE 別表V SET "
                    '別表V V_1|
                    Dim V_1 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_200505 = 1) Or (gikbn1 <> 0)), 0,
                        Refer2("V02_01", "VN2_226+VN2_227", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", "")
                    )
                    ' V_1 is the first SET item, so it has no leading comma; every later item
                    ' starts with one. The If operator evaluates only the branch it picks, so
                    ' Refer2 is called only when no zero rule applies. In the V02_01 DIV 1 block,
                    ' a nonzero gikbn1 also forces zero. For example, gikbn1 = 1 gives V_1 = 0
                    ' without a lookup.
                    strSQL_Update &= " V_1 =  " & V_1
                    '別表V V_3|
                    Dim V_3 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1) Or (gikbn1 <> 0)), 0,
                        Refer2("V02_01", "VN2_222", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", "")
                    )
                    ' In each block, the column summed from _226+_227 is zeroed by
                    ' Flg_wTuki_200505, while the other columns are zeroed by Flg_wTuki_1905. So
                    ' in a month 05 run where gﾈﾝﾄﾞ is the earlier year, V_1 is 0 but V_3 is still
                    ' looked up.
                    strSQL_Update &= ",V_3 =  " & V_3
                    '別表V V_4|
                    Dim V_4 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1) Or (gikbn1 <> 0)), 0,
                        Refer2("V02_01", "VN2_223", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", "")
                    )
                    strSQL_Update &= ",V_4 =  " & V_4
                    '別表V V_5|
                    Dim V_5 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1) Or (gikbn1 <> 0)), 0,
                        Refer2("V02_01", "VN2_225+VN2_226+VN2_227", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", "")
                    )
                    ' The _225+_226+_227 expression is passed to Refer2 as one text argument. The
                    ' sum is formed by the lookup itself, not by this code.
                    strSQL_Update &= ",V_5 =  " & V_5
                    '別表V V_111|
                    Dim V_111 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1) Or (gikbn1 <> 0)), 0,
                        Refer2("V02_01", "VN2_224", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", "")
                    )
                    strSQL_Update &= ",V_111 =  " & V_111
                    '別表V V_6|
                    Dim V_6 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1) Or (gikbn1 <> 0)), 0,
                        Refer2("V02_01", "VN2_228", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", "")
                    )
                    ' V_6 closes the DIV 1 block of V02_01 with the _228 column. The same
                    ' six-column layout (_226+_227, _222, _223, _225+_226+_227, _224, _228)
                    ' repeats for each DIV below.
                    strSQL_Update &= ",V_6 =  " & V_6
                    '別表V V_12|
                    Dim V_12 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_200505 = 1)), 0,
                        Refer2("V02_01", "VN2_226+VN2_227", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", "")
                    )
                    ' From DIV 2 on, V02_01 values have no gikbn1 condition. Only the month flags
                    ' can force them to zero; otherwise Refer2 runs with the current 区分.
                    strSQL_Update &= ",V_12 =  " & V_12
                    '別表V V_14|
                    Dim V_14 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1)), 0,
                        Refer2("V02_01", "VN2_222", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", "")
                    )
                    strSQL_Update &= ",V_14 =  " & V_14
                    '別表V V_15|
                    Dim V_15 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1)), 0,
                        Refer2("V02_01", "VN2_223", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", "")
                    )
                    strSQL_Update &= ",V_15 =  " & V_15
                    '別表V V_16|
                    Dim V_16 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1)), 0,
                        Refer2("V02_01", "VN2_225+VN2_226+VN2_227", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", "")
                    )
                    strSQL_Update &= ",V_16 =  " & V_16
                    '別表V V_113|
                    Dim V_113 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1)), 0,
                        Refer2("V02_01", "VN2_224", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", "")
                    )
                    strSQL_Update &= ",V_113 =  " & V_113
                    '別表V V_17|
                    Dim V_17 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1)), 0,
                        Refer2("V02_01", "VN2_228", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", "")
                    )
                    ' V_17 ends the V02_01 DIV 2 block. The next item writes V_111A as a literal 0
                    ' rather than a looked-up value.
                    strSQL_Update &= ",V_17 =  " & V_17
                    '※V_111A
                    strSQL_Update &= ",V_111A =  " & 0
                    '別表V V_23|
                    Dim V_23 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_200505 = 1)), 0,
                        Refer2("V02_01", "VN2_226+VN2_227", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", "")
                    )
                    ' V_23 opens the V02_01 DIV 3 block. It follows the same zero rules as the DIV
                    ' 2 block above.
                    strSQL_Update &= ",V_23 =  " & V_23
                    '別表V V_25|
                    Dim V_25 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1)), 0,
                        Refer2("V02_01", "VN2_222", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", "")
                    )
                    strSQL_Update &= ",V_25 =  " & V_25
                    '別表V V_26|
                    Dim V_26 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1)), 0,
                        Refer2("V02_01", "VN2_223", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", "")
                    )
                    strSQL_Update &= ",V_26 =  " & V_26
                    '別表V V_27|
                    Dim V_27 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1)), 0,
                        Refer2("V02_01", "VN2_225+VN2_226+VN2_227", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", "")
                    )
                    strSQL_Update &= ",V_27 =  " & V_27
                    '別表V V_115|
                    Dim V_115 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1)), 0,
                        Refer2("V02_01", "VN2_224", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", "")
                    )
                    strSQL_Update &= ",V_115 =  " & V_115
                    '別表V V_28|
                    Dim V_28 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1)), 0,
                        Refer2("V02_01", "VN2_228", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", "")
                    )
                    ' V_28 ends the V02_01 DIV 3 block, and V_112A is written as a constant 0
                    ' next.
                    strSQL_Update &= ",V_28 =  " & V_28
                    '※V_112A
                    strSQL_Update &= ",V_112A =  " & 0
                    '別表V V_34|
                    Dim V_34 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_200505 = 1)), 0,
                        Refer2("V03_01", "VN3_226+VN3_227", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", "")
                    )
                    ' The V03_01 blocks use VN3_ columns and, like V02_01 DIV 2 and 3, are zeroed
                    ' only by the month flags. V_34 opens DIV 1.
                    strSQL_Update &= ",V_34 =  " & V_34
                    '別表V V_36|
                    Dim V_36 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1)), 0,
                        Refer2("V03_01", "VN3_222", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", "")
                    )
                    strSQL_Update &= ",V_36 =  " & V_36
                    '別表V V_37|
                    Dim V_37 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1)), 0,
                        Refer2("V03_01", "VN3_223", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", "")
                    )
                    strSQL_Update &= ",V_37 =  " & V_37
                    '別表V V_38|
                    Dim V_38 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1)), 0,
                        Refer2("V03_01", "VN3_225+VN3_226+VN3_227", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", "")
                    )
                    strSQL_Update &= ",V_38 =  " & V_38
                    '別表V V_117|
                    Dim V_117 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1)), 0,
                        Refer2("V03_01", "VN3_224", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", "")
                    )
                    strSQL_Update &= ",V_117 =  " & V_117
                    '別表V V_39|
                    Dim V_39 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1)), 0,
                        Refer2("V03_01", "VN3_228", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", "")
                    )
                    ' V_39 ends the V03_01 DIV 1 block. V_113A is then set to a constant 0.
                    strSQL_Update &= ",V_39 =  " & V_39
                    '※V_113A
                    strSQL_Update &= ",V_113A =  " & 0
                    '別表V V_45|
                    Dim V_45 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_200505 = 1)), 0,
                        Refer2("V03_01", "VN3_226+VN3_227", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", "")
                    )
                    ' V_45 opens the V03_01 DIV 2 block, which runs through V_50 and is followed
                    ' by a constant 0 for V_114A.
                    strSQL_Update &= ",V_45 =  " & V_45
                    '別表V V_47|
                    Dim V_47 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1)), 0,
                        Refer2("V03_01", "VN3_222", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", "")
                    )
                    strSQL_Update &= ",V_47 =  " & V_47
                    '別表V V_48|
                    Dim V_48 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1)), 0,
                        Refer2("V03_01", "VN3_223", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", "")
                    )
                    strSQL_Update &= ",V_48 =  " & V_48
                    '別表V V_49|
                    Dim V_49 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1)), 0,
                        Refer2("V03_01", "VN3_225+VN3_226+VN3_227", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", "")
                    )
                    strSQL_Update &= ",V_49 =  " & V_49
                    '別表V V_119|
                    Dim V_119 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1)), 0,
                        Refer2("V03_01", "VN3_224", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", "")
                    )
                    strSQL_Update &= ",V_119 =  " & V_119
                    '別表V V_50|
                    Dim V_50 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1)), 0,
                        Refer2("V03_01", "VN3_228", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", "")
                    )
                    strSQL_Update &= ",V_50 =  " & V_50
                    '※V_114A
                    strSQL_Update &= ",V_114A =  " & 0
                    '別表V V_61A|
                    Dim V_61A As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_200505 = 1)), 0,
                        Refer2("V03_01", "VN3_226+VN3_227", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", "")
                    )
                    ' The V03_01 DIV 3 block fills the A-suffixed columns V_61A to V_65A, with
                    ' V_118A taking the _224 column.
                    strSQL_Update &= ",V_61A =  " & V_61A
                    '別表V V_62A|
                    Dim V_62A As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1)), 0,
                        Refer2("V03_01", "VN3_222", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", "")
                    )
                    strSQL_Update &= ",V_62A =  " & V_62A
                    '別表V V_63A|
                    Dim V_63A As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1)), 0,
                        Refer2("V03_01", "VN3_223", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", "")
                    )
                    strSQL_Update &= ",V_63A =  " & V_63A
                    '別表V V_64A|
                    Dim V_64A As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1)), 0,
                        Refer2("V03_01", "VN3_225+VN3_226+VN3_227", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", "")
                    )
                    strSQL_Update &= ",V_64A =  " & V_64A
                    '別表V V_118A|
                    Dim V_118A As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1)), 0,
                        Refer2("V03_01", "VN3_224", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", "")
                    )
                    strSQL_Update &= ",V_118A =  " & V_118A
                    '別表V V_65A|
                    Dim V_65A As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1)), 0,
                        Refer2("V03_01", "VN3_228", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", "")
                    )
                    strSQL_Update &= ",V_65A =  " & V_65A
                    '別表V V_300|
                    Dim V_300 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_200505 = 1)), 0,
                        Refer2("V03_01", "VN3_226+VN3_227", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 4 And 区分 = '" & gikbn1 & "'", "")
                    )
                    ' V03_01 has a fourth DIV, written to V_300 to V_305. It is the only source
                    ' with a DIV 4 block feeding six columns.
                    strSQL_Update &= ",V_300 =  " & V_300
                    '別表V V_301|
                    Dim V_301 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1)), 0,
                        Refer2("V03_01", "VN3_222", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 4 And 区分 = '" & gikbn1 & "'", "")
                    )
                    strSQL_Update &= ",V_301 =  " & V_301
                    '別表V V_302|
                    Dim V_302 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1)), 0,
                        Refer2("V03_01", "VN3_223", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 4 And 区分 = '" & gikbn1 & "'", "")
                    )
                    strSQL_Update &= ",V_302 =  " & V_302
                    '別表V V_303|
                    Dim V_303 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1)), 0,
                        Refer2("V03_01", "VN3_225+VN3_226+VN3_227", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 4 And 区分 = '" & gikbn1 & "'", "")
                    )
                    strSQL_Update &= ",V_303 =  " & V_303
                    '別表V V_304|
                    Dim V_304 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1)), 0,
                        Refer2("V03_01", "VN3_224", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 4 And 区分 = '" & gikbn1 & "'", "")
                    )
                    strSQL_Update &= ",V_304 =  " & V_304
                    '別表V V_305|
                    Dim V_305 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1)), 0,
                        Refer2("V03_01", "VN3_228", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 4 And 区分 = '" & gikbn1 & "'", "")
                    )
                    ' V_305 ends the V03_01 blocks, and V_115A is written as a constant 0 next.
                    strSQL_Update &= ",V_305 =  " & V_305
                    '※V_115A
                    strSQL_Update &= ",V_115A =  " & 0
                    '別表V V_56|
                    Dim V_56 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_200505 = 1) Or (gikbn1 = 2) Or (gikbn1 = 3) Or (gikbn1 = 5)), 0,
                        Refer2("V04_01", "VN4_226+VN4_227", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", "")
                    )
                    ' In the V04_01 blocks, gikbn1 values 2, 3 and 5 force zero in addition to the
                    ' month flags. Any other 区分, 0 included, still reaches Refer2. For example,
                    ' gikbn1 = 3 gives V_56 = 0.
                    strSQL_Update &= ",V_56 =  " & V_56
                    '別表V V_58|
                    Dim V_58 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1) Or (gikbn1 = 2) Or (gikbn1 = 3) Or (gikbn1 = 5)), 0,
                        Refer2("V04_01", "VN4_222", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", "")
                    )
                    strSQL_Update &= ",V_58 =  " & V_58
                    '別表V V_59|
                    Dim V_59 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1) Or (gikbn1 = 2) Or (gikbn1 = 3) Or (gikbn1 = 5)), 0,
                        Refer2("V04_01", "VN4_223", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", "")
                    )
                    strSQL_Update &= ",V_59 =  " & V_59
                    '別表V V_60|
                    Dim V_60 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1) Or (gikbn1 = 2) Or (gikbn1 = 3) Or (gikbn1 = 5)), 0,
                        Refer2("V04_01", "VN4_225+VN4_226+VN4_227", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", "")
                    )
                    strSQL_Update &= ",V_60 =  " & V_60
                    '別表V V_121|
                    Dim V_121 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1) Or (gikbn1 = 2) Or (gikbn1 = 3) Or (gikbn1 = 5)), 0,
                        Refer2("V04_01", "VN4_224", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", "")
                    )
                    strSQL_Update &= ",V_121 =  " & V_121
                    '別表V V_61|
                    Dim V_61 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1) Or (gikbn1 = 2) Or (gikbn1 = 3) Or (gikbn1 = 5)), 0,
                        Refer2("V04_01", "VN4_228", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 1 And 区分 = '" & gikbn1 & "'", "")
                    )
                    strSQL_Update &= ",V_61 =  " & V_61
                    '別表V V_67|
                    Dim V_67 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_200505 = 1) Or (gikbn1 = 2) Or (gikbn1 = 3) Or (gikbn1 = 5)), 0,
                        Refer2("V04_01", "VN4_226+VN4_227", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", "")
                    )
                    ' V_67 opens the V04_01 DIV 2 block, which applies the same 区分 exclusions as
                    ' DIV 1.
                    strSQL_Update &= ",V_67 =  " & V_67
                    '別表V V_69|
                    Dim V_69 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1) Or (gikbn1 = 2) Or (gikbn1 = 3) Or (gikbn1 = 5)), 0,
                        Refer2("V04_01", "VN4_222", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", "")
                    )
                    strSQL_Update &= ",V_69 =  " & V_69
                    '別表V V_70|
                    Dim V_70 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1) Or (gikbn1 = 2) Or (gikbn1 = 3) Or (gikbn1 = 5)), 0,
                        Refer2("V04_01", "VN4_223", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", "")
                    )
                    strSQL_Update &= ",V_70 =  " & V_70
                    '別表V V_71|
                    Dim V_71 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1) Or (gikbn1 = 2) Or (gikbn1 = 3) Or (gikbn1 = 5)), 0,
                        Refer2("V04_01", "VN4_225+VN4_226+VN4_227", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", "")
                    )
                    strSQL_Update &= ",V_71 =  " & V_71
                    '別表V V_123|
                    Dim V_123 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1) Or (gikbn1 = 2) Or (gikbn1 = 3) Or (gikbn1 = 5)), 0,
                        Refer2("V04_01", "VN4_224", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", "")
                    )
                    strSQL_Update &= ",V_123 =  " & V_123
                    '別表V V_72|
                    Dim V_72 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1) Or (gikbn1 = 2) Or (gikbn1 = 3) Or (gikbn1 = 5)), 0,
                        Refer2("V04_01", "VN4_228", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 2 And 区分 = '" & gikbn1 & "'", "")
                    )
                    ' V_72 ends the V04_01 blocks. The V01_01 blocks that follow have five columns
                    ' each, with no _224 column.
                    strSQL_Update &= ",V_72 =  " & V_72
                    '別表V V_51A|
                    Dim V_51A As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_200505 = 1) Or (gikbn1 <> 0)), 0,
                        Refer2("V01_01", "VN1_226+VN1_227", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", "")
                    )
                    ' V01_01 DIV 3 and DIV 4 are zeroed for any nonzero gikbn1, the same as the
                    ' V02_01 DIV 1 block. So only 区分 0 ever gets real values for V_51A to V_60A.
                    strSQL_Update &= ",V_51A =  " & V_51A
                    '別表V V_52A|
                    Dim V_52A As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1) Or (gikbn1 <> 0)), 0,
                        Refer2("V01_01", "VN1_222", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", "")
                    )
                    strSQL_Update &= ",V_52A =  " & V_52A
                    '別表V V_53A|
                    Dim V_53A As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1) Or (gikbn1 <> 0)), 0,
                        Refer2("V01_01", "VN1_223", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", "")
                    )
                    strSQL_Update &= ",V_53A =  " & V_53A
                    '別表V V_54A|
                    Dim V_54A As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1) Or (gikbn1 <> 0)), 0,
                        Refer2("V01_01", "VN1_225+VN1_226+VN1_227", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", "")
                    )
                    strSQL_Update &= ",V_54A =  " & V_54A
                    '別表V V_55A|
                    Dim V_55A As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1) Or (gikbn1 <> 0)), 0,
                        Refer2("V01_01", "VN1_228", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 3 And 区分 = '" & gikbn1 & "'", "")
                    )
                    strSQL_Update &= ",V_55A =  " & V_55A
                    '別表V V_56A|
                    Dim V_56A As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_200505 = 1) Or (gikbn1 <> 0)), 0,
                        Refer2("V01_01", "VN1_226+VN1_227", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 4 And 区分 = '" & gikbn1 & "'", "")
                    )
                    ' V_56A opens the V01_01 DIV 4 block, filling V_56A to V_60A with the same
                    ' five expressions as DIV 3.
                    strSQL_Update &= ",V_56A =  " & V_56A
                    '別表V V_57A|
                    Dim V_57A As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1) Or (gikbn1 <> 0)), 0,
                        Refer2("V01_01", "VN1_222", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 4 And 区分 = '" & gikbn1 & "'", "")
                    )
                    strSQL_Update &= ",V_57A =  " & V_57A
                    '別表V V_58A|
                    Dim V_58A As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1) Or (gikbn1 <> 0)), 0,
                        Refer2("V01_01", "VN1_223", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 4 And 区分 = '" & gikbn1 & "'", "")
                    )
                    strSQL_Update &= ",V_58A =  " & V_58A
                    '別表V V_59A|
                    Dim V_59A As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1) Or (gikbn1 <> 0)), 0,
                        Refer2("V01_01", "VN1_225+VN1_226+VN1_227", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 4 And 区分 = '" & gikbn1 & "'", "")
                    )
                    strSQL_Update &= ",V_59A =  " & V_59A
                    '別表V V_60A|
                    Dim V_60A As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1) Or (gikbn1 <> 0)), 0,
                        Refer2("V01_01", "VN1_228", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And DIV = 4 And 区分 = '" & gikbn1 & "'", "")
                    )
                    strSQL_Update &= ",V_60A =  " & V_60A
                    '別表V V_89|
                    Dim V_89 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_200505 = 1)), 0,
                        Refer2("V01_05", "VN1_506+VN1_507", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And 区分 = '" & gikbn1 & "'", "")
                    )
                    ' The V01_05 lookups filter on no DIV and use the _50x columns. Their
                    ' _506+_507 and _505+_506+_507 sums take the place of _226+_227 and
                    ' _225+_226+_227, and only the month flags can zero them.
                    strSQL_Update &= ",V_89 =  " & V_89
                    '別表V V_91|
                    Dim V_91 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1)), 0,
                        Refer2("V01_05", "VN1_502", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And 区分 = '" & gikbn1 & "'", "")
                    )
                    strSQL_Update &= ",V_91 =  " & V_91
                    '別表V V_92|
                    Dim V_92 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1)), 0,
                        Refer2("V01_05", "VN1_503", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And 区分 = '" & gikbn1 & "'", "")
                    )
                    strSQL_Update &= ",V_92 =  " & V_92
                    '別表V V_93|
                    Dim V_93 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1)), 0,
                        Refer2("V01_05", "VN1_505+VN1_506+VN1_507", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And 区分 = '" & gikbn1 & "'", "")
                    )
                    strSQL_Update &= ",V_93 =  " & V_93
                    '別表V V_127|
                    Dim V_127 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1)), 0,
                        Refer2("V01_05", "VN1_504", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And 区分 = '" & gikbn1 & "'", "")
                    )
                    strSQL_Update &= ",V_127 =  " & V_127
                    '別表V V_94|
                    Dim V_94 As Decimal = If(
                        ((Flg_wTuki_1904 = 1) Or (Flg_wTuki_1905 = 1)), 0,
                        Refer2("V01_05", "VN1_508", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And TUKI = '" & wuse_tuki & "' And 区分 = '" & gikbn1 & "'", "")
                    )
                    ' V_94 ends the V01_05 block, and V_116A is written as a constant 0 before the
                    ' totals.
                    strSQL_Update &= ",V_94 =  " & V_94
                    '※V_116A
                    strSQL_Update &= ",V_116A =  " & 0
                    '別表V V_91A|
                    Dim V_91A As Decimal = V_1 + V_12 + V_23 + V_34 + V_45 + V_61A + V_300 + V_56 + V_67 + V_51A + V_56A + V_89
                    ' The grand totals add the in-memory values just computed, not values re-read
                    ' from the table, so any zeroed item contributes 0. V_91A sums the twelve
                    ' _226+_227 style columns; with V_1 = 10, V_12 = 5 and the rest 0, it becomes
                    ' 15.
                    strSQL_Update &= ",V_91A =  " & V_91A
                    '別表V V_92A|
                    Dim V_92A As Decimal = V_3 + V_14 + V_25 + V_36 + V_47 + V_62A + V_301 + V_58 + V_69 + V_52A + V_57A + V_91
                    ' V_92A adds the twelve _222 style values (the _502 value for V01_05), one
                    ' from each block in the same order as V_91A.
                    strSQL_Update &= ",V_92A =  " & V_92A
                    '別表V V_93A|
                    Dim V_93A As Decimal = V_4 + V_15 + V_26 + V_37 + V_48 + V_63A + V_302 + V_59 + V_70 + V_53A + V_58A + V_92
                    ' V_93A adds the twelve _223 style values, V_92 being the V01_05 counterpart.
                    strSQL_Update &= ",V_93A =  " & V_93A
                    '別表V V_94A|
                    Dim V_94A As Decimal = V_5 + V_16 + V_27 + V_38 + V_49 + V_64A + V_303 + V_60 + V_71 + V_54A + V_59A + V_93
                    ' V_94A adds the twelve _225+_226+_227 style values, with V_93 standing for
                    ' V01_05.
                    strSQL_Update &= ",V_94A =  " & V_94A
                    '別表V V_95A|
                    Dim V_95A As Decimal = V_111 + V_113 + V_115 + V_117 + V_119 + V_118A + V_304 + V_121 + V_123 + V_127
                    ' V_95A has ten terms, not twelve, because only the V02_01, V03_01, V04_01 and
                    ' V01_05 blocks have a _224 style column. The V01_01 blocks add nothing here.
                    strSQL_Update &= ",V_95A =  " & V_95A
                    '別表V V_96A|
                    Dim V_96A As Decimal = V_6 + V_17 + V_28 + V_39 + V_50 + V_65A + V_305 + V_61 + V_72 + V_55A + V_60A + V_94
                    ' V_96A adds the twelve _228 style values, with V_55A and V_60A from V01_01
                    ' and V_94 from V01_05.
                    strSQL_Update &= ",V_96A =  " & V_96A
                    '※V_117A
                    strSQL_Update &= ",V_117A =  " & 0
                    '※V_901
                    strSQL_Update &= ",V_901 =  '" & SqlLiteral(If(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd").ToString.Substring(4, 2) = "06", "", Refer("別表V", "V_901", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And 区分 = " & gikbn1 & " And TUKI = '" & DateAdd("m", -1, gﾈﾝｹﾞﾂ) & "'", ""))) & "'"
                    '※V_902
                    strSQL_Update &= ",V_902 =  '" & SqlLiteral(If(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd").ToString.Substring(4, 2) = "06", "", Refer("別表V", "V_902", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And 区分 = " & gikbn1 & " And TUKI = '" & DateAdd("m", -1, gﾈﾝｹﾞﾂ) & "'", ""))) & "'"
                    '※V_903
                    strSQL_Update &= ",V_903 =  '" & SqlLiteral(If(gﾈﾝｹﾞﾂ.ToString("yyyyMMdd").ToString.Substring(4, 2) = "06", "", Refer("別表V", "V_903", "TCD = " & wuse_tcd & " And HCD = " & wuse_hcd & " And 区分 = " & gikbn1 & " And TUKI = '" & DateAdd("m", -1, gﾈﾝｹﾞﾂ) & "'", ""))) & "'"
                    ' In June, V_901 to V_903 above are written as empty strings. In every other
                    ' month they are copied from the row one month earlier. That month comes from
                    ' DateAdd; for example, 2019/07/01 gives 2019/06/01, and a 31st steps back to
                    ' the previous month's last day. The earlier-month lookup filters on TCD, HCD,
                    ' 区分 and TUKI, with no NENDO condition. The June test reads the
                    ' month from the fixed yyyyMMdd format, so it does not depend on culture.
                    strSQL_Update = strSQL_Update & " where PKSEQ = " & ds2("tb1_PKSEQ") & ";"
                    ' The UPDATE runs while the reader is still positioned on this row, so each
                    ' row's changes are written before the next row is read.
                    db.ExecuteSql(strSQL_Update)
                End While
            End If
            ' Reached only when the query and every UPDATE finished without throwing, including
            ' the no-row case.
            flg = True
        Catch ex As Exception
            ' The error is rethrown with the method name put in front of the message, and the
            ' original exception is kept as InnerException, so callers see a failure instead of a
            ' False result.
            Throw New Exception("別V転記21 " & ex.Message, ex)
        Finally
            ' Runs on success and on failure alike. The guard covers the case where ExecuteSql2
            ' threw before a reader was assigned.
            If ds2 IsNot Nothing Then
                ds2.Dispose()
            End If
        End Try
        ' Only a normal exit reaches this point, after flg has been set to True, so the value
        ' returned is always True.
        Return flg
    End Function
#End Region

End Class
End Namespace
