' Runs a consistency check on one row set of the 別表M年 table, selected by year, TCD and HCD. For
' each matching row it appends one column to the class-level two-dimensional ERRCHK array and
' advances the shared OUTCNT counter. Each column holds the row's key values, a label, the number
' 13, and sixty checks. The checks are stored in four bands: the check code at index k (6–65), the
' left value at k+64 (70–129), the right value at k+128 (134–193) and a ○/× result at k+192
' (198–257). The method returns True when it finishes and rethrows any failure with its own name
' added to the message.
Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class ClsCheckTan
    Public Function 別MCHK年(ByVal gﾈﾝﾄﾞ As String,
                           ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer,
                           ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer) As Boolean
        ' Starts as Nothing so the Finally block can test it safely even when the query call
        ' throws before a reader exists.
        Dim dr As OdbcDataReader = Nothing
        Dim SQLSTRING As String = ""

        'データセット作成(付加情報）
        SQLSTRING = "SELECT "
        ' Every column gets a tb1_ alias, and the loop below reads values only through these
        ' aliases. The order of the select list therefore does not matter, but renaming an alias
        ' breaks the matching dr("tb1_…") lookup.
        SQLSTRING &= " tb1.NENDO As tb1_NENDO"
        SQLSTRING &= ", tb1.TCD  As tb1_TCD"
        SQLSTRING &= ", tb1.HCD  As tb1_HCD"
        ' Fields come in blocks of eight that start at M_1, M_9, M_17, M_25, M_33 and then at
        ' M_61, M_69, M_77, M_85, M_93. Only the first six fields of each block are listed here;
        ' the rest are listed from M_7 onward.
        SQLSTRING &= ", tb1.M_1  As tb1_M_1"
        SQLSTRING &= ", tb1.M_3  As tb1_M_3"
        SQLSTRING &= ", tb1.M_5  As tb1_M_5"
        SQLSTRING &= ", tb1.M_2  As tb1_M_2"
        SQLSTRING &= ", tb1.M_4  As tb1_M_4"
        SQLSTRING &= ", tb1.M_6  As tb1_M_6"
        SQLSTRING &= ", tb1.M_9  As tb1_M_9"
        SQLSTRING &= ", tb1.M_11 As tb1_M_11"
        SQLSTRING &= ", tb1.M_13 As tb1_M_13"
        SQLSTRING &= ", tb1.M_10 As tb1_M_10"
        SQLSTRING &= ", tb1.M_12 As tb1_M_12"
        SQLSTRING &= ", tb1.M_14 As tb1_M_14"
        SQLSTRING &= ", tb1.M_17 As tb1_M_17"
        SQLSTRING &= ", tb1.M_19 As tb1_M_19"
        SQLSTRING &= ", tb1.M_21 As tb1_M_21"
        SQLSTRING &= ", tb1.M_18 As tb1_M_18"
        SQLSTRING &= ", tb1.M_20 As tb1_M_20"
        SQLSTRING &= ", tb1.M_22 As tb1_M_22"
        SQLSTRING &= ", tb1.M_25 As tb1_M_25"
        SQLSTRING &= ", tb1.M_27 As tb1_M_27"
        SQLSTRING &= ", tb1.M_29 As tb1_M_29"
        SQLSTRING &= ", tb1.M_26 As tb1_M_26"
        SQLSTRING &= ", tb1.M_28 As tb1_M_28"
        SQLSTRING &= ", tb1.M_30 As tb1_M_30"
        SQLSTRING &= ", tb1.M_33 As tb1_M_33"
        SQLSTRING &= ", tb1.M_35 As tb1_M_35"
        SQLSTRING &= ", tb1.M_37 As tb1_M_37"
        SQLSTRING &= ", tb1.M_34 As tb1_M_34"
        SQLSTRING &= ", tb1.M_36 As tb1_M_36"
        SQLSTRING &= ", tb1.M_38 As tb1_M_38"
        ' No columns between M_42 and M_61 are selected, so checks cannot refer to them without
        ' adding them to this list.
        SQLSTRING &= ", tb1.M_61 As tb1_M_61"
        SQLSTRING &= ", tb1.M_63 As tb1_M_63"
        SQLSTRING &= ", tb1.M_65 As tb1_M_65"
        SQLSTRING &= ", tb1.M_62 As tb1_M_62"
        SQLSTRING &= ", tb1.M_64 As tb1_M_64"
        SQLSTRING &= ", tb1.M_66 As tb1_M_66"
        SQLSTRING &= ", tb1.M_69 As tb1_M_69"
        SQLSTRING &= ", tb1.M_71 As tb1_M_71"
        SQLSTRING &= ", tb1.M_73 As tb1_M_73"
        SQLSTRING &= ", tb1.M_70 As tb1_M_70"
        SQLSTRING &= ", tb1.M_72 As tb1_M_72"
        SQLSTRING &= ", tb1.M_74 As tb1_M_74"
        SQLSTRING &= ", tb1.M_77 As tb1_M_77"
        SQLSTRING &= ", tb1.M_79 As tb1_M_79"
        SQLSTRING &= ", tb1.M_81 As tb1_M_81"
        SQLSTRING &= ", tb1.M_78 As tb1_M_78"
        SQLSTRING &= ", tb1.M_80 As tb1_M_80"
        SQLSTRING &= ", tb1.M_82 As tb1_M_82"
        SQLSTRING &= ", tb1.M_85 As tb1_M_85"
        SQLSTRING &= ", tb1.M_87 As tb1_M_87"
        SQLSTRING &= ", tb1.M_89 As tb1_M_89"
        SQLSTRING &= ", tb1.M_86 As tb1_M_86"
        SQLSTRING &= ", tb1.M_88 As tb1_M_88"
        SQLSTRING &= ", tb1.M_90 As tb1_M_90"
        SQLSTRING &= ", tb1.M_93 As tb1_M_93"
        SQLSTRING &= ", tb1.M_95 As tb1_M_95"
        SQLSTRING &= ", tb1.M_97 As tb1_M_97"
        SQLSTRING &= ", tb1.M_94 As tb1_M_94"
        SQLSTRING &= ", tb1.M_96 As tb1_M_96"
        SQLSTRING &= ", tb1.M_98 As tb1_M_98"
        ' These are the seventh and eighth fields of each block, plus M_41/M_42 and M_101/M_102.
        ' They feed only the ≤ checks EM00041–EM00060.
        SQLSTRING &= ", tb1.M_7  As tb1_M_7"
        SQLSTRING &= ", tb1.M_8  As tb1_M_8"
        SQLSTRING &= ", tb1.M_15 As tb1_M_15"
        SQLSTRING &= ", tb1.M_16 As tb1_M_16"
        SQLSTRING &= ", tb1.M_23 As tb1_M_23"
        SQLSTRING &= ", tb1.M_24 As tb1_M_24"
        SQLSTRING &= ", tb1.M_31 As tb1_M_31"
        SQLSTRING &= ", tb1.M_32 As tb1_M_32"
        SQLSTRING &= ", tb1.M_39 As tb1_M_39"
        SQLSTRING &= ", tb1.M_41 As tb1_M_41"
        SQLSTRING &= ", tb1.M_40 As tb1_M_40"
        SQLSTRING &= ", tb1.M_42 As tb1_M_42"
        SQLSTRING &= ", tb1.M_67 As tb1_M_67"
        SQLSTRING &= ", tb1.M_68 As tb1_M_68"
        SQLSTRING &= ", tb1.M_75 As tb1_M_75"
        SQLSTRING &= ", tb1.M_76 As tb1_M_76"
        SQLSTRING &= ", tb1.M_83 As tb1_M_83"
        SQLSTRING &= ", tb1.M_84 As tb1_M_84"
        SQLSTRING &= ", tb1.M_91 As tb1_M_91"
        SQLSTRING &= ", tb1.M_92 As tb1_M_92"
        SQLSTRING &= ", tb1.M_99 As tb1_M_99"
        SQLSTRING &= ", tb1.M_101 As tb1_M_101"
        SQLSTRING &= ", tb1.M_100 As tb1_M_100"
        SQLSTRING &= ", tb1.M_102 As tb1_M_102"

        ' The single-table query has no ORDER BY, so when several rows match, their columns are
        ' appended in whatever order the database returns them.
        SQLSTRING &= " FROM 別表M年 As tb1 "

        ' The year is embedded as a quoted text literal, with each single quote doubled so that a
        ' quote in the value cannot end the literal early.
        SQLSTRING &= " where tb1.NENDO='" & Replace(gﾈﾝﾄﾞ, "'", "''") & "'"
        ' The two Integer parameters are concatenated unquoted; an Integer renders only as digits
        ' with an optional minus sign.
        SQLSTRING &= " AND tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & ""
        SQLSTRING &= " AND tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & ""

        別MCHK年 = False
        Try
            ' The result is cast to OdbcDataReader; CType raises an exception if the call returns
            ' some other type, and the Catch below wraps that exception.
            dr = CType(dbj.ExecuteSql2(SQLSTRING), OdbcDataReader)
            ' If no row matches, nothing is appended, OUTCNT is unchanged and the method still
            ' returns True.
            If (dr.HasRows = True) Then
                ' Each matching row produces its own ERRCHK column, so several rows for the same
                ' key advance OUTCNT several times.
                Do Until dr.Read = False
                    ' Converting the NENDO value to Date throws if the value cannot be converted,
                    ' which ends the loop through the Catch block.
                    Dim wﾈﾝﾄﾞ As Date = dr("tb1_NENDO")

                    ' The counter is incremented before use, so the new row lands in the column
                    ' one past the count on entry. For example, with OUTCNT at 3 the row fills
                    ' column 4.
                    OUTCNT += 1
                    ' With Preserve, VB allows only the last dimension to change, so the first
                    ' bound stays 400 (indices 0–400) while the column count grows by one per row.
                    ' Existing columns from earlier calls are kept.
                    ReDim Preserve ERRCHK(400, OUTCNT)
                    ' The year is parsed as a date and rewritten as yyyy/MM/dd text. A value that
                    ' does not parse raises an exception. Index 1 is not written by this method.
                    ERRCHK(0, OUTCNT) = Date.Parse(dr("tb1_NENDO")).ToString("yyyy/MM/dd")
                    ERRCHK(2, OUTCNT) = dr("tb1_TCD")
                    ERRCHK(3, OUTCNT) = dr("tb1_HCD")
                    ERRCHK(4, OUTCNT) = "年報別表Ｍ表"
                    ' Index 5 receives the fixed number 13, and index 6 starts the band of check
                    ' codes EM00001–EM00060 at indices 6–65.
                    ERRCHK(5, OUTCNT) = 13
                    ERRCHK(6, OUTCNT) = "EM00001"
                    ' Val turns the field value into a Double, and "#,0" formats it with group
                    ' separators and no decimals. For example, 12345.6 becomes "12,346".
                    ERRCHK(70, OUTCNT) = Val(dr("tb1_M_1")).ToString("#,0")
                    ' The addition is late-bound on the raw reader values before Val. With numeric
                    ' columns such as M_3=40 and M_5=60, this stores "100".
                    ERRCHK(134, OUTCNT) = Val(dr("tb1_M_3") + dr("tb1_M_5")).ToString("#,0")
                    ' Equality check: the first field of the block must equal the sum of the third
                    ' and fifth. With M_1=100, M_3=40 and M_5=60 the result is ○; with M_5=50 it
                    ' becomes ×.
                    ERRCHK(198, OUTCNT) = If(dr("tb1_M_1") = dr("tb1_M_3") + dr("tb1_M_5"), "○", "×")
                    ' The second check of each pair repeats the block's first field on the left
                    ' but compares it only with the third field, using ≥.
                    ERRCHK(7, OUTCNT) = "EM00002"
                    ERRCHK(71, OUTCNT) = Val(dr("tb1_M_1")).ToString("#,0")
                    ERRCHK(135, OUTCNT) = Val(dr("tb1_M_3")).ToString("#,0")
                    ' With M_1=100 and M_3=40 the result is ○; with M_3=120 it is ×.
                    ERRCHK(199, OUTCNT) = If(dr("tb1_M_1") >= dr("tb1_M_3"), "○", "×")
                    ' The same two checks are applied to the block's second field. M_2 must equal
                    ' M_4 + M_6 and must be at least M_4.
                    ERRCHK(8, OUTCNT) = "EM00003"
                    ERRCHK(72, OUTCNT) = Val(dr("tb1_M_2")).ToString("#,0")
                    ERRCHK(136, OUTCNT) = Val(dr("tb1_M_4") + dr("tb1_M_6")).ToString("#,0")
                    ERRCHK(200, OUTCNT) = If(dr("tb1_M_2") = dr("tb1_M_4") + dr("tb1_M_6"), "○", "×")
                    ERRCHK(9, OUTCNT) = "EM00004"
                    ERRCHK(73, OUTCNT) = Val(dr("tb1_M_2")).ToString("#,0")
                    ERRCHK(137, OUTCNT) = Val(dr("tb1_M_4")).ToString("#,0")
                    ERRCHK(201, OUTCNT) = If(dr("tb1_M_2") >= dr("tb1_M_4"), "○", "×")
                    ' Each later block starting at M_b repeats this four-check pattern. M_b =
                    ' M_(b+2) + M_(b+4) and M_b ≥ M_(b+2), then the same for M_(b+1) against
                    ' M_(b+3) and M_(b+5). Here b is 9, so codes EM00005–EM00008 are used.
                    ERRCHK(10, OUTCNT) = "EM00005"
                    ERRCHK(74, OUTCNT) = Val(dr("tb1_M_9")).ToString("#,0")
                    ERRCHK(138, OUTCNT) = Val(dr("tb1_M_11") + dr("tb1_M_13")).ToString("#,0")
                    ERRCHK(202, OUTCNT) = If(dr("tb1_M_9") = dr("tb1_M_11") + dr("tb1_M_13"), "○", "×")
                    ERRCHK(11, OUTCNT) = "EM00006"
                    ERRCHK(75, OUTCNT) = Val(dr("tb1_M_9")).ToString("#,0")
                    ERRCHK(139, OUTCNT) = Val(dr("tb1_M_11")).ToString("#,0")
                    ERRCHK(203, OUTCNT) = If(dr("tb1_M_9") >= dr("tb1_M_11"), "○", "×")
                    ERRCHK(12, OUTCNT) = "EM00007"
                    ERRCHK(76, OUTCNT) = Val(dr("tb1_M_10")).ToString("#,0")
                    ERRCHK(140, OUTCNT) = Val(dr("tb1_M_12") + dr("tb1_M_14")).ToString("#,0")
                    ERRCHK(204, OUTCNT) = If(dr("tb1_M_10") = dr("tb1_M_12") + dr("tb1_M_14"), "○", "×")
                    ERRCHK(13, OUTCNT) = "EM00008"
                    ERRCHK(77, OUTCNT) = Val(dr("tb1_M_10")).ToString("#,0")
                    ERRCHK(141, OUTCNT) = Val(dr("tb1_M_12")).ToString("#,0")
                    ERRCHK(205, OUTCNT) = If(dr("tb1_M_10") >= dr("tb1_M_12"), "○", "×")
                    ' The block starting at M_17 takes codes EM00009–EM00012, and its displayed
                    ' values use indices 78–81 and 142–145.
                    ERRCHK(14, OUTCNT) = "EM00009"
                    ERRCHK(78, OUTCNT) = Val(dr("tb1_M_17")).ToString("#,0")
                    ERRCHK(142, OUTCNT) = Val(dr("tb1_M_19") + dr("tb1_M_21")).ToString("#,0")
                    ERRCHK(206, OUTCNT) = If(dr("tb1_M_17") = dr("tb1_M_19") + dr("tb1_M_21"), "○", "×")
                    ERRCHK(15, OUTCNT) = "EM00010"
                    ERRCHK(79, OUTCNT) = Val(dr("tb1_M_17")).ToString("#,0")
                    ERRCHK(143, OUTCNT) = Val(dr("tb1_M_19")).ToString("#,0")
                    ERRCHK(207, OUTCNT) = If(dr("tb1_M_17") >= dr("tb1_M_19"), "○", "×")
                    ERRCHK(16, OUTCNT) = "EM00011"
                    ERRCHK(80, OUTCNT) = Val(dr("tb1_M_18")).ToString("#,0")
                    ERRCHK(144, OUTCNT) = Val(dr("tb1_M_20") + dr("tb1_M_22")).ToString("#,0")
                    ERRCHK(208, OUTCNT) = If(dr("tb1_M_18") = dr("tb1_M_20") + dr("tb1_M_22"), "○", "×")
                    ERRCHK(17, OUTCNT) = "EM00012"
                    ERRCHK(81, OUTCNT) = Val(dr("tb1_M_18")).ToString("#,0")
                    ERRCHK(145, OUTCNT) = Val(dr("tb1_M_20")).ToString("#,0")
                    ERRCHK(209, OUTCNT) = If(dr("tb1_M_18") >= dr("tb1_M_20"), "○", "×")
                    ' The block starting at M_25 takes codes EM00013–EM00016.
                    ERRCHK(18, OUTCNT) = "EM00013"
                    ERRCHK(82, OUTCNT) = Val(dr("tb1_M_25")).ToString("#,0")
                    ERRCHK(146, OUTCNT) = Val(dr("tb1_M_27") + dr("tb1_M_29")).ToString("#,0")
                    ERRCHK(210, OUTCNT) = If(dr("tb1_M_25") = dr("tb1_M_27") + dr("tb1_M_29"), "○", "×")
                    ERRCHK(19, OUTCNT) = "EM00014"
                    ERRCHK(83, OUTCNT) = Val(dr("tb1_M_25")).ToString("#,0")
                    ERRCHK(147, OUTCNT) = Val(dr("tb1_M_27")).ToString("#,0")
                    ERRCHK(211, OUTCNT) = If(dr("tb1_M_25") >= dr("tb1_M_27"), "○", "×")
                    ERRCHK(20, OUTCNT) = "EM00015"
                    ERRCHK(84, OUTCNT) = Val(dr("tb1_M_26")).ToString("#,0")
                    ERRCHK(148, OUTCNT) = Val(dr("tb1_M_28") + dr("tb1_M_30")).ToString("#,0")
                    ERRCHK(212, OUTCNT) = If(dr("tb1_M_26") = dr("tb1_M_28") + dr("tb1_M_30"), "○", "×")
                    ERRCHK(21, OUTCNT) = "EM00016"
                    ERRCHK(85, OUTCNT) = Val(dr("tb1_M_26")).ToString("#,0")
                    ERRCHK(149, OUTCNT) = Val(dr("tb1_M_28")).ToString("#,0")
                    ERRCHK(213, OUTCNT) = If(dr("tb1_M_26") >= dr("tb1_M_28"), "○", "×")
                    ' The block starting at M_33 takes codes EM00017–EM00020, which is the last
                    ' block of the first group.
                    ERRCHK(22, OUTCNT) = "EM00017"
                    ERRCHK(86, OUTCNT) = Val(dr("tb1_M_33")).ToString("#,0")
                    ERRCHK(150, OUTCNT) = Val(dr("tb1_M_35") + dr("tb1_M_37")).ToString("#,0")
                    ERRCHK(214, OUTCNT) = If(dr("tb1_M_33") = dr("tb1_M_35") + dr("tb1_M_37"), "○", "×")
                    ERRCHK(23, OUTCNT) = "EM00018"
                    ERRCHK(87, OUTCNT) = Val(dr("tb1_M_33")).ToString("#,0")
                    ERRCHK(151, OUTCNT) = Val(dr("tb1_M_35")).ToString("#,0")
                    ERRCHK(215, OUTCNT) = If(dr("tb1_M_33") >= dr("tb1_M_35"), "○", "×")
                    ERRCHK(24, OUTCNT) = "EM00019"
                    ERRCHK(88, OUTCNT) = Val(dr("tb1_M_34")).ToString("#,0")
                    ERRCHK(152, OUTCNT) = Val(dr("tb1_M_36") + dr("tb1_M_38")).ToString("#,0")
                    ERRCHK(216, OUTCNT) = If(dr("tb1_M_34") = dr("tb1_M_36") + dr("tb1_M_38"), "○", "×")
                    ERRCHK(25, OUTCNT) = "EM00020"
                    ERRCHK(89, OUTCNT) = Val(dr("tb1_M_34")).ToString("#,0")
                    ERRCHK(153, OUTCNT) = Val(dr("tb1_M_36")).ToString("#,0")
                    ERRCHK(217, OUTCNT) = If(dr("tb1_M_34") >= dr("tb1_M_36"), "○", "×")
                    ' The checks jump to the second group of blocks, starting at M_61, and
                    ' continue the code numbering at EM00021 without a gap.
                    ERRCHK(26, OUTCNT) = "EM00021"
                    ERRCHK(90, OUTCNT) = Val(dr("tb1_M_61")).ToString("#,0")
                    ERRCHK(154, OUTCNT) = Val(dr("tb1_M_63") + dr("tb1_M_65")).ToString("#,0")
                    ERRCHK(218, OUTCNT) = If(dr("tb1_M_61") = dr("tb1_M_63") + dr("tb1_M_65"), "○", "×")
                    ERRCHK(27, OUTCNT) = "EM00022"
                    ERRCHK(91, OUTCNT) = Val(dr("tb1_M_61")).ToString("#,0")
                    ERRCHK(155, OUTCNT) = Val(dr("tb1_M_63")).ToString("#,0")
                    ERRCHK(219, OUTCNT) = If(dr("tb1_M_61") >= dr("tb1_M_63"), "○", "×")
                    ERRCHK(28, OUTCNT) = "EM00023"
                    ERRCHK(92, OUTCNT) = Val(dr("tb1_M_62")).ToString("#,0")
                    ERRCHK(156, OUTCNT) = Val(dr("tb1_M_64") + dr("tb1_M_66")).ToString("#,0")
                    ERRCHK(220, OUTCNT) = If(dr("tb1_M_62") = dr("tb1_M_64") + dr("tb1_M_66"), "○", "×")
                    ERRCHK(29, OUTCNT) = "EM00024"
                    ERRCHK(93, OUTCNT) = Val(dr("tb1_M_62")).ToString("#,0")
                    ERRCHK(157, OUTCNT) = Val(dr("tb1_M_64")).ToString("#,0")
                    ERRCHK(221, OUTCNT) = If(dr("tb1_M_62") >= dr("tb1_M_64"), "○", "×")
                    ' The block starting at M_69 takes codes EM00025–EM00028.
                    ERRCHK(30, OUTCNT) = "EM00025"
                    ERRCHK(94, OUTCNT) = Val(dr("tb1_M_69")).ToString("#,0")
                    ERRCHK(158, OUTCNT) = Val(dr("tb1_M_71") + dr("tb1_M_73")).ToString("#,0")
                    ERRCHK(222, OUTCNT) = If(dr("tb1_M_69") = dr("tb1_M_71") + dr("tb1_M_73"), "○", "×")
                    ERRCHK(31, OUTCNT) = "EM00026"
                    ERRCHK(95, OUTCNT) = Val(dr("tb1_M_69")).ToString("#,0")
                    ERRCHK(159, OUTCNT) = Val(dr("tb1_M_71")).ToString("#,0")
                    ERRCHK(223, OUTCNT) = If(dr("tb1_M_69") >= dr("tb1_M_71"), "○", "×")
                    ERRCHK(32, OUTCNT) = "EM00027"
                    ERRCHK(96, OUTCNT) = Val(dr("tb1_M_70")).ToString("#,0")
                    ERRCHK(160, OUTCNT) = Val(dr("tb1_M_72") + dr("tb1_M_74")).ToString("#,0")
                    ERRCHK(224, OUTCNT) = If(dr("tb1_M_70") = dr("tb1_M_72") + dr("tb1_M_74"), "○", "×")
                    ERRCHK(33, OUTCNT) = "EM00028"
                    ERRCHK(97, OUTCNT) = Val(dr("tb1_M_70")).ToString("#,0")
                    ERRCHK(161, OUTCNT) = Val(dr("tb1_M_72")).ToString("#,0")
                    ERRCHK(225, OUTCNT) = If(dr("tb1_M_70") >= dr("tb1_M_72"), "○", "×")
                    ' The block starting at M_77 takes codes EM00029–EM00032.
                    ERRCHK(34, OUTCNT) = "EM00029"
                    ERRCHK(98, OUTCNT) = Val(dr("tb1_M_77")).ToString("#,0")
                    ERRCHK(162, OUTCNT) = Val(dr("tb1_M_79") + dr("tb1_M_81")).ToString("#,0")
                    ERRCHK(226, OUTCNT) = If(dr("tb1_M_77") = dr("tb1_M_79") + dr("tb1_M_81"), "○", "×")
                    ERRCHK(35, OUTCNT) = "EM00030"
                    ERRCHK(99, OUTCNT) = Val(dr("tb1_M_77")).ToString("#,0")
                    ERRCHK(163, OUTCNT) = Val(dr("tb1_M_79")).ToString("#,0")
                    ERRCHK(227, OUTCNT) = If(dr("tb1_M_77") >= dr("tb1_M_79"), "○", "×")
                    ERRCHK(36, OUTCNT) = "EM00031"
                    ERRCHK(100, OUTCNT) = Val(dr("tb1_M_78")).ToString("#,0")
                    ERRCHK(164, OUTCNT) = Val(dr("tb1_M_80") + dr("tb1_M_82")).ToString("#,0")
                    ERRCHK(228, OUTCNT) = If(dr("tb1_M_78") = dr("tb1_M_80") + dr("tb1_M_82"), "○", "×")
                    ERRCHK(37, OUTCNT) = "EM00032"
                    ERRCHK(101, OUTCNT) = Val(dr("tb1_M_78")).ToString("#,0")
                    ERRCHK(165, OUTCNT) = Val(dr("tb1_M_80")).ToString("#,0")
                    ERRCHK(229, OUTCNT) = If(dr("tb1_M_78") >= dr("tb1_M_80"), "○", "×")
                    ' The block starting at M_85 takes codes EM00033–EM00036.
                    ERRCHK(38, OUTCNT) = "EM00033"
                    ERRCHK(102, OUTCNT) = Val(dr("tb1_M_85")).ToString("#,0")
                    ERRCHK(166, OUTCNT) = Val(dr("tb1_M_87") + dr("tb1_M_89")).ToString("#,0")
                    ERRCHK(230, OUTCNT) = If(dr("tb1_M_85") = dr("tb1_M_87") + dr("tb1_M_89"), "○", "×")
                    ERRCHK(39, OUTCNT) = "EM00034"
                    ERRCHK(103, OUTCNT) = Val(dr("tb1_M_85")).ToString("#,0")
                    ERRCHK(167, OUTCNT) = Val(dr("tb1_M_87")).ToString("#,0")
                    ERRCHK(231, OUTCNT) = If(dr("tb1_M_85") >= dr("tb1_M_87"), "○", "×")
                    ERRCHK(40, OUTCNT) = "EM00035"
                    ERRCHK(104, OUTCNT) = Val(dr("tb1_M_86")).ToString("#,0")
                    ERRCHK(168, OUTCNT) = Val(dr("tb1_M_88") + dr("tb1_M_90")).ToString("#,0")
                    ERRCHK(232, OUTCNT) = If(dr("tb1_M_86") = dr("tb1_M_88") + dr("tb1_M_90"), "○", "×")
                    ERRCHK(41, OUTCNT) = "EM00036"
                    ERRCHK(105, OUTCNT) = Val(dr("tb1_M_86")).ToString("#,0")
                    ERRCHK(169, OUTCNT) = Val(dr("tb1_M_88")).ToString("#,0")
                    ERRCHK(233, OUTCNT) = If(dr("tb1_M_86") >= dr("tb1_M_88"), "○", "×")
                    ' The block starting at M_93 takes codes EM00037–EM00040, which ends the
                    ' equality and ≥ checks at result index 237.
                    ERRCHK(42, OUTCNT) = "EM00037"
                    ERRCHK(106, OUTCNT) = Val(dr("tb1_M_93")).ToString("#,0")
                    ERRCHK(170, OUTCNT) = Val(dr("tb1_M_95") + dr("tb1_M_97")).ToString("#,0")
                    ERRCHK(234, OUTCNT) = If(dr("tb1_M_93") = dr("tb1_M_95") + dr("tb1_M_97"), "○", "×")
                    ERRCHK(43, OUTCNT) = "EM00038"
                    ERRCHK(107, OUTCNT) = Val(dr("tb1_M_93")).ToString("#,0")
                    ERRCHK(171, OUTCNT) = Val(dr("tb1_M_95")).ToString("#,0")
                    ERRCHK(235, OUTCNT) = If(dr("tb1_M_93") >= dr("tb1_M_95"), "○", "×")
                    ERRCHK(44, OUTCNT) = "EM00039"
                    ERRCHK(108, OUTCNT) = Val(dr("tb1_M_94")).ToString("#,0")
                    ERRCHK(172, OUTCNT) = Val(dr("tb1_M_96") + dr("tb1_M_98")).ToString("#,0")
                    ERRCHK(236, OUTCNT) = If(dr("tb1_M_94") = dr("tb1_M_96") + dr("tb1_M_98"), "○", "×")
                    ERRCHK(45, OUTCNT) = "EM00040"
                    ERRCHK(109, OUTCNT) = Val(dr("tb1_M_94")).ToString("#,0")
                    ERRCHK(173, OUTCNT) = Val(dr("tb1_M_96")).ToString("#,0")
                    ERRCHK(237, OUTCNT) = If(dr("tb1_M_94") >= dr("tb1_M_96"), "○", "×")
                    ' From here each check is a single comparison with no sum. The seventh and
                    ' eighth fields of a block must not exceed the first and second fields of the
                    ' next block, so M_7 ≤ M_9 and M_8 ≤ M_10.
                    ERRCHK(46, OUTCNT) = "EM00041"
                    ERRCHK(110, OUTCNT) = Val(dr("tb1_M_7")).ToString("#,0")
                    ERRCHK(174, OUTCNT) = Val(dr("tb1_M_9")).ToString("#,0")
                    ' With M_7=5 and M_9=10 the result is ○; with M_7=12 it is ×. Equal values
                    ' also give ○.
                    ERRCHK(238, OUTCNT) = If(dr("tb1_M_7") <= dr("tb1_M_9"), "○", "×")
                    ERRCHK(47, OUTCNT) = "EM00042"
                    ERRCHK(111, OUTCNT) = Val(dr("tb1_M_8")).ToString("#,0")
                    ERRCHK(175, OUTCNT) = Val(dr("tb1_M_10")).ToString("#,0")
                    ERRCHK(239, OUTCNT) = If(dr("tb1_M_8") <= dr("tb1_M_10"), "○", "×")
                    ERRCHK(48, OUTCNT) = "EM00043"
                    ERRCHK(112, OUTCNT) = Val(dr("tb1_M_15")).ToString("#,0")
                    ERRCHK(176, OUTCNT) = Val(dr("tb1_M_17")).ToString("#,0")
                    ERRCHK(240, OUTCNT) = If(dr("tb1_M_15") <= dr("tb1_M_17"), "○", "×")
                    ERRCHK(49, OUTCNT) = "EM00044"
                    ERRCHK(113, OUTCNT) = Val(dr("tb1_M_16")).ToString("#,0")
                    ERRCHK(177, OUTCNT) = Val(dr("tb1_M_18")).ToString("#,0")
                    ERRCHK(241, OUTCNT) = If(dr("tb1_M_16") <= dr("tb1_M_18"), "○", "×")
                    ' M_23 and M_24 are compared with M_25 and M_26, the opening fields of the
                    ' block that starts at M_25.
                    ERRCHK(50, OUTCNT) = "EM00045"
                    ERRCHK(114, OUTCNT) = Val(dr("tb1_M_23")).ToString("#,0")
                    ERRCHK(178, OUTCNT) = Val(dr("tb1_M_25")).ToString("#,0")
                    ERRCHK(242, OUTCNT) = If(dr("tb1_M_23") <= dr("tb1_M_25"), "○", "×")
                    ERRCHK(51, OUTCNT) = "EM00046"
                    ERRCHK(115, OUTCNT) = Val(dr("tb1_M_24")).ToString("#,0")
                    ERRCHK(179, OUTCNT) = Val(dr("tb1_M_26")).ToString("#,0")
                    ERRCHK(243, OUTCNT) = If(dr("tb1_M_24") <= dr("tb1_M_26"), "○", "×")
                    ERRCHK(52, OUTCNT) = "EM00047"
                    ERRCHK(116, OUTCNT) = Val(dr("tb1_M_31")).ToString("#,0")
                    ERRCHK(180, OUTCNT) = Val(dr("tb1_M_33")).ToString("#,0")
                    ERRCHK(244, OUTCNT) = If(dr("tb1_M_31") <= dr("tb1_M_33"), "○", "×")
                    ERRCHK(53, OUTCNT) = "EM00048"
                    ERRCHK(117, OUTCNT) = Val(dr("tb1_M_32")).ToString("#,0")
                    ERRCHK(181, OUTCNT) = Val(dr("tb1_M_34")).ToString("#,0")
                    ERRCHK(245, OUTCNT) = If(dr("tb1_M_32") <= dr("tb1_M_34"), "○", "×")
                    ' For the last block of the first group, the comparison targets M_41 and M_42,
                    ' which belong to no checked block but are selected only for this purpose.
                    ERRCHK(54, OUTCNT) = "EM00049"
                    ERRCHK(118, OUTCNT) = Val(dr("tb1_M_39")).ToString("#,0")
                    ERRCHK(182, OUTCNT) = Val(dr("tb1_M_41")).ToString("#,0")
                    ERRCHK(246, OUTCNT) = If(dr("tb1_M_39") <= dr("tb1_M_41"), "○", "×")
                    ERRCHK(55, OUTCNT) = "EM00050"
                    ERRCHK(119, OUTCNT) = Val(dr("tb1_M_40")).ToString("#,0")
                    ERRCHK(183, OUTCNT) = Val(dr("tb1_M_42")).ToString("#,0")
                    ERRCHK(247, OUTCNT) = If(dr("tb1_M_40") <= dr("tb1_M_42"), "○", "×")
                    ' The second group repeats the same ≤ rule, starting with M_67 ≤ M_69 and M_68
                    ' ≤ M_70.
                    ERRCHK(56, OUTCNT) = "EM00051"
                    ERRCHK(120, OUTCNT) = Val(dr("tb1_M_67")).ToString("#,0")
                    ERRCHK(184, OUTCNT) = Val(dr("tb1_M_69")).ToString("#,0")
                    ERRCHK(248, OUTCNT) = If(dr("tb1_M_67") <= dr("tb1_M_69"), "○", "×")
                    ERRCHK(57, OUTCNT) = "EM00052"
                    ERRCHK(121, OUTCNT) = Val(dr("tb1_M_68")).ToString("#,0")
                    ERRCHK(185, OUTCNT) = Val(dr("tb1_M_70")).ToString("#,0")
                    ERRCHK(249, OUTCNT) = If(dr("tb1_M_68") <= dr("tb1_M_70"), "○", "×")
                    ERRCHK(58, OUTCNT) = "EM00053"
                    ERRCHK(122, OUTCNT) = Val(dr("tb1_M_75")).ToString("#,0")
                    ERRCHK(186, OUTCNT) = Val(dr("tb1_M_77")).ToString("#,0")
                    ERRCHK(250, OUTCNT) = If(dr("tb1_M_75") <= dr("tb1_M_77"), "○", "×")
                    ERRCHK(59, OUTCNT) = "EM00054"
                    ERRCHK(123, OUTCNT) = Val(dr("tb1_M_76")).ToString("#,0")
                    ERRCHK(187, OUTCNT) = Val(dr("tb1_M_78")).ToString("#,0")
                    ERRCHK(251, OUTCNT) = If(dr("tb1_M_76") <= dr("tb1_M_78"), "○", "×")
                    ERRCHK(60, OUTCNT) = "EM00055"
                    ERRCHK(124, OUTCNT) = Val(dr("tb1_M_83")).ToString("#,0")
                    ERRCHK(188, OUTCNT) = Val(dr("tb1_M_85")).ToString("#,0")
                    ERRCHK(252, OUTCNT) = If(dr("tb1_M_83") <= dr("tb1_M_85"), "○", "×")
                    ERRCHK(61, OUTCNT) = "EM00056"
                    ERRCHK(125, OUTCNT) = Val(dr("tb1_M_84")).ToString("#,0")
                    ERRCHK(189, OUTCNT) = Val(dr("tb1_M_86")).ToString("#,0")
                    ERRCHK(253, OUTCNT) = If(dr("tb1_M_84") <= dr("tb1_M_86"), "○", "×")
                    ERRCHK(62, OUTCNT) = "EM00057"
                    ERRCHK(126, OUTCNT) = Val(dr("tb1_M_91")).ToString("#,0")
                    ERRCHK(190, OUTCNT) = Val(dr("tb1_M_93")).ToString("#,0")
                    ERRCHK(254, OUTCNT) = If(dr("tb1_M_91") <= dr("tb1_M_93"), "○", "×")
                    ERRCHK(63, OUTCNT) = "EM00058"
                    ERRCHK(127, OUTCNT) = Val(dr("tb1_M_92")).ToString("#,0")
                    ERRCHK(191, OUTCNT) = Val(dr("tb1_M_94")).ToString("#,0")
                    ERRCHK(255, OUTCNT) = If(dr("tb1_M_92") <= dr("tb1_M_94"), "○", "×")
                    ' The final pair compares M_99 and M_100 with M_101 and M_102. The last check
                    ' writes code EM00060 at index 65 and its result at index 257.
                    ERRCHK(64, OUTCNT) = "EM00059"
                    ERRCHK(128, OUTCNT) = Val(dr("tb1_M_99")).ToString("#,0")
                    ERRCHK(192, OUTCNT) = Val(dr("tb1_M_101")).ToString("#,0")
                    ERRCHK(256, OUTCNT) = If(dr("tb1_M_99") <= dr("tb1_M_101"), "○", "×")
                    ERRCHK(65, OUTCNT) = "EM00060"
                    ERRCHK(129, OUTCNT) = Val(dr("tb1_M_100")).ToString("#,0")
                    ERRCHK(193, OUTCNT) = Val(dr("tb1_M_102")).ToString("#,0")
                    ERRCHK(257, OUTCNT) = If(dr("tb1_M_100") <= dr("tb1_M_102"), "○", "×")

                Loop
            End If
            ' The reader is disposed and cleared here so that the Finally block, which runs on
            ' this path too, does not dispose it a second time.
            dr.Dispose()
            dr = Nothing

            ' The only normal exit. The function never returns False, so a caller learns about
            ' problems either from ○/× marks in ERRCHK or from an exception.
            Return True
        Catch ex As Exception
            ' The new exception prefixes the method name to the original message and keeps the
            ' original as InnerException, so the underlying ODBC or conversion error can still be
            ' examined.
            Throw New Exception("別MCHK年 " & ex.Message, ex)
        Finally
            ' This dispose runs only when an exception left the reader open, because the success
            ' path has already set dr to Nothing.
            If Not dr Is Nothing Then
                dr.Dispose()
            End If
        End Try
    End Function

End Class
End Namespace
