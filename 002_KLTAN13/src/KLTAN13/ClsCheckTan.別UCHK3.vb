' Checks monthly rows of table 別表U for one prefecture and insurer pair against sum and ordering
' rules and against column G0C598 of GETUC05. Each row it reads adds one column to the class-level
' two-dimensional ERRCHK array. Slots 0 to 5 hold the row's keys and header text, and slots 6 to
' 34 hold check codes. For a check code in slot k, slot k+64 holds the left-hand value, slot k+128
' the right-hand value and slot k+192 the ○/× verdict. The query runs through dbj.ExecuteSql2, and
' its ODBC reader is read forward once. ERRCHK and OUTCNT are only ever appended to, so results
' build up across calls.
Imports System.Data.OleDb

Namespace KLTAN13
Partial Public Class ClsCheckTan

    ''' <summary>
    ''' Only gﾈﾝｹﾞﾂ, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ and gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ reach the query. The function returns True
    ''' whenever it finishes, because the Catch rethrows, so a failure reaches the caller as an
    ''' exception rather than as False.
    ''' </summary>
    Function 別UCHK3(ByVal gﾈﾝﾄﾞ As String, ByVal gﾈﾝｹﾞﾂ As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer) As Boolean

        Dim DR As System.Data.Odbc.OdbcDataReader = Nothing

        Dim strCmd As String = ""

        '   別表 の処理
        strCmd = "SELECT "
        ' Every column is aliased with a tb1_ or tb2_ prefix, and the loop below reads values by
        ' these alias names, so renaming an alias here means changing each DR(...) lookup that
        ' uses it.
        strCmd += " tb1.NENDO As tb1_NENDO"
        strCmd += ", tb1.TUKI As tb1_TUKI"
        strCmd += ", tb1.TCD As tb1_TCD"
        strCmd += ", tb1.HCD As tb1_HCD"
        strCmd += ", tb1.U_1 As tb1_U_1"
        strCmd += ", tb1.U_2 As tb1_U_2"
        strCmd += ", tb1.U_5 As tb1_U_5"
        strCmd += ", tb1.U_26 As tb1_U_26"
        strCmd += ", tb1.U_27 As tb1_U_27"
        strCmd += ", tb1.U_30 As tb1_U_30"
        strCmd += ", tb1.U_31 As tb1_U_31"
        strCmd += ", tb1.U_32 As tb1_U_32"
        strCmd += ", tb1.U_35 As tb1_U_35"
        strCmd += ", tb1.U_36 As tb1_U_36"
        strCmd += ", tb1.U_37 As tb1_U_37"
        strCmd += ", tb1.U_40 As tb1_U_40"
        strCmd += ", tb1.U_41 As tb1_U_41"
        strCmd += ", tb1.U_42 As tb1_U_42"
        strCmd += ", tb1.U_45 As tb1_U_45"
        strCmd += ", tb1.U_46 As tb1_U_46"
        strCmd += ", tb1.U_47 As tb1_U_47"
        strCmd += ", tb1.U_50 As tb1_U_50"
        strCmd += ", tb1.U_51 As tb1_U_51"
        strCmd += ", tb1.U_55 As tb1_U_55"
        strCmd += ", tb1.U_56 As tb1_U_56"
        strCmd += ", tb1.U_60 As tb1_U_60"
        strCmd += ", tb1.U_71 As tb1_U_71"
        strCmd += ", tb1.U_72 As tb1_U_72"
        strCmd += ", tb1.U_75 As tb1_U_75"
        strCmd += ", tb1.U_3 As tb1_U_3"
        strCmd += ", tb1.U_4 As tb1_U_4"
        strCmd += ", tb1.U_28 As tb1_U_28"
        strCmd += ", tb1.U_29 As tb1_U_29"
        strCmd += ", tb1.U_33 As tb1_U_33"
        strCmd += ", tb1.U_34 As tb1_U_34"
        strCmd += ", tb1.U_38 As tb1_U_38"
        strCmd += ", tb1.U_39 As tb1_U_39"
        strCmd += ", tb1.U_43 As tb1_U_43"
        strCmd += ", tb1.U_44 As tb1_U_44"
        strCmd += ", tb1.U_48 As tb1_U_48"
        strCmd += ", tb1.U_49 As tb1_U_49"
        strCmd += ", tb1.U_73 As tb1_U_73"
        strCmd += ", tb1.U_74 As tb1_U_74"
        strCmd += ", tb1.U_91 As tb1_U_91"
        strCmd += ", tb1.U_21 As tb1_U_21"
        strCmd += ", tb1.U_61 As tb1_U_61"
        strCmd += ", tb1.U_66 As tb1_U_66"
        strCmd += ", tb1.U_81 As tb1_U_81"
        strCmd += ", tb1.U_92 As tb1_U_92"
        strCmd += ", tb1.U_82 As tb1_U_82"
        strCmd += ", tb1.U_93 As tb1_U_93"
        strCmd += ", tb1.U_83 As tb1_U_83"
        strCmd += ", tb1.U_94 As tb1_U_94"
        strCmd += ", tb1.U_84 As tb1_U_84"
        strCmd += ", tb1.U_95 As tb1_U_95"
        strCmd += ", tb1.U_85 As tb1_U_85"
        strCmd += ", tb1.U_96 As tb1_U_96"
        strCmd += ", tb1.U_111 As tb1_U_111"
        ' This is the only column taken from GETUC05, and the first check compares U_1 against it.
        strCmd += ", tb2.G0C598 As tb2_G0C598"
        strCmd += " FROM 別表U As tb1 "
        ' With a LEFT JOIN, every 別表U row that matches the filter is still returned even when
        ' GETUC05 has no row with the same NENDO, TUKI, TCD and HCD; in that case tb2_G0C598 comes
        ' back as DBNull.
        strCmd += " LEFT JOIN GETUC05 As tb2"
        strCmd += " ON(tb2.NENDO=tb1.NENDO AND tb2.TUKI=tb1.TUKI AND tb2.TCD=tb1.TCD AND tb2.HCD=tb1.HCD)"
        ' Single quotes in the month string are doubled so that the value stays inside the SQL
        ' literal. The two integer codes are joined in as bare numbers, so the filter is TUKI plus
        ' both codes.
        strCmd += " where tb1.TUKI='" & Replace(gﾈﾝｹﾞﾂ, "'", "''") & "' AND tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " AND tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ

        別UCHK3 = False
        Try
            ' This runs the assembled SELECT and returns the reader that the loop walks row by
            ' row.
            DR = dbj.ExecuteSql2(strCmd)
            If DR.HasRows Then
                While DR.Read()

                    Dim dtDATE As Date = CDate(DR("tb1_NENDO"))

                    ' Only G0C(0) is filled below. Both entries start as "0", so a missing or
                    ' DBNull GETUC05 value leaves the comparison figure at zero.
                    Dim G0C(1) As String
                    Dim G0C_HAKKAKU As Decimal
                    For x As Integer = 0 To 1
                        G0C(x) = "0"
                    Next

                    If DR.HasRows Then

                        'データあり
                        If Not IsDBNull(DR("tb2_G0C598")) Then G0C(0) = DR("tb2_G0C598")

                    End If

                    ' Val turns the string into a number and the result is stored as Decimal. For
                    ' example, when no joined row exists, Val("0")+0 gives 0.
                    G0C_HAKKAKU = Val(G0C(0)) + 0

                    ' OUTCNT is increased before the write, so this row goes into the column one
                    ' past the last column used before this call.
                    OUTCNT = OUTCNT + 1
                    ' With Preserve, only the last dimension can grow. The first dimension stays
                    ' fixed at 0 to 400, which keeps the slot layout, while earlier result columns
                    ' survive each resize.
                    ReDim Preserve ERRCHK(400, OUTCNT)

                    ' NENDO is parsed with the current culture and rewritten as yyyy/MM/dd, so a
                    ' value that cannot be parsed raises an error here, and the Catch wraps it.
                    ERRCHK(0, OUTCNT) = DateTime.Parse(DR("tb1_NENDO")).ToString("yyyy/MM/dd")

                    ' A DBNull month is stored as an empty string instead of being parsed.
                    If Not IsDBNull(DR("tb1_TUKI")) Then
                        ERRCHK(1, OUTCNT) = DateTime.Parse(DR("tb1_TUKI")).ToString("yyyy/MM/dd")
                    Else
                        ERRCHK(1, OUTCNT) = ""
                    End If


                    ERRCHK(2, OUTCNT) = DR("tb1_TCD")
                    ERRCHK(3, OUTCNT) = DR("tb1_HCD")

                    ' Slots 4 and 5 hold header values that are the same on every row this method
                    ' writes.
                    ERRCHK(4, OUTCNT) = "給付別表Ｕ表"
                    ERRCHK(5, OUTCNT) = 19
                    ' From here on, each check uses the same four slots: the code at k, the left
                    ' value at k+64, the right value at k+128 and the verdict at k+192. For
                    ' example, EU00001 uses slots 6, 70, 134 and 198.
                    ERRCHK(6, OUTCNT) = "EU00001"

                    ' The "#,0" format adds group separators and drops decimals, so 1234567 is
                    ' shown as "1,234,567".
                    ERRCHK(70, OUTCNT) = Val(DR("tb1_U_1")).ToString("#,0")
                    ERRCHK(134, OUTCNT) = G0C_HAKKAKU.ToString("#,0")

                    ' This is the only check against GETUC05, and it needs exact equality. For
                    ' example, U_1=0 with no joined row gives 0 = 0, so the verdict is "○".
                    ERRCHK(198, OUTCNT) = If(DR("tb1_U_1") = G0C_HAKKAKU, "○", "×")

                    ERRCHK(7, OUTCNT) = "EU00002"
                    ERRCHK(71, OUTCNT) = Val(DR("tb1_U_1")).ToString("#,0")
                    ERRCHK(135, OUTCNT) = Val(DR("tb1_U_2") + DR("tb1_U_5")).ToString("#,0")
                    ' A parent amount must be at least the sum of its parts. For example, U_1=100,
                    ' U_2=60 and U_5=30 gives the displayed values "100" and "90", and since 100
                    ' >= 90 the verdict is "○". If U_5 were 50, the right side would be 110 and
                    ' the verdict "×".
                    ERRCHK(199, OUTCNT) = If(DR("tb1_U_1") >= DR("tb1_U_2") + DR("tb1_U_5"), "○", "×")


                    ERRCHK(8, OUTCNT) = "EU00003"
                    ERRCHK(72, OUTCNT) = Val(DR("tb1_U_26")).ToString("#,0")
                    ERRCHK(136, OUTCNT) = Val(DR("tb1_U_27") + DR("tb1_U_30")).ToString("#,0")
                    ERRCHK(200, OUTCNT) = If(DR("tb1_U_26") >= DR("tb1_U_27") + DR("tb1_U_30"), "○", "×")


                    ERRCHK(9, OUTCNT) = "EU00004"
                    ERRCHK(73, OUTCNT) = Val(DR("tb1_U_31")).ToString("#,0")
                    ERRCHK(137, OUTCNT) = Val(DR("tb1_U_32") + DR("tb1_U_35")).ToString("#,0")
                    ERRCHK(201, OUTCNT) = If(DR("tb1_U_31") >= DR("tb1_U_32") + DR("tb1_U_35"), "○", "×")


                    ERRCHK(10, OUTCNT) = "EU00005"
                    ERRCHK(74, OUTCNT) = Val(DR("tb1_U_36")).ToString("#,0")
                    ERRCHK(138, OUTCNT) = Val(DR("tb1_U_37") + DR("tb1_U_40")).ToString("#,0")
                    ERRCHK(202, OUTCNT) = If(DR("tb1_U_36") >= DR("tb1_U_37") + DR("tb1_U_40"), "○", "×")


                    ERRCHK(11, OUTCNT) = "EU00006"
                    ERRCHK(75, OUTCNT) = Val(DR("tb1_U_41")).ToString("#,0")
                    ERRCHK(139, OUTCNT) = Val(DR("tb1_U_42") + DR("tb1_U_45")).ToString("#,0")
                    ERRCHK(203, OUTCNT) = If(DR("tb1_U_41") >= DR("tb1_U_42") + DR("tb1_U_45"), "○", "×")


                    ERRCHK(12, OUTCNT) = "EU00007"
                    ERRCHK(76, OUTCNT) = Val(DR("tb1_U_46")).ToString("#,0")
                    ERRCHK(140, OUTCNT) = Val(DR("tb1_U_47") + DR("tb1_U_50")).ToString("#,0")
                    ERRCHK(204, OUTCNT) = If(DR("tb1_U_46") >= DR("tb1_U_47") + DR("tb1_U_50"), "○", "×")


                    ERRCHK(13, OUTCNT) = "EU00008"
                    ERRCHK(77, OUTCNT) = Val(DR("tb1_U_51")).ToString("#,0")
                    ' EU00008 and EU00009 compare against a single column instead of a sum, but
                    ' they keep the same >= rule.
                    ERRCHK(141, OUTCNT) = Val(DR("tb1_U_55")).ToString("#,0")
                    ERRCHK(205, OUTCNT) = If(DR("tb1_U_51") >= DR("tb1_U_55"), "○", "×")


                    ERRCHK(14, OUTCNT) = "EU00009"
                    ERRCHK(78, OUTCNT) = Val(DR("tb1_U_56")).ToString("#,0")
                    ERRCHK(142, OUTCNT) = Val(DR("tb1_U_60")).ToString("#,0")
                    ERRCHK(206, OUTCNT) = If(DR("tb1_U_56") >= DR("tb1_U_60"), "○", "×")


                    ERRCHK(15, OUTCNT) = "EU00010"
                    ERRCHK(79, OUTCNT) = Val(DR("tb1_U_71")).ToString("#,0")
                    ERRCHK(143, OUTCNT) = Val(DR("tb1_U_72") + DR("tb1_U_75")).ToString("#,0")
                    ERRCHK(207, OUTCNT) = If(DR("tb1_U_71") >= DR("tb1_U_72") + DR("tb1_U_75"), "○", "×")


                    ERRCHK(16, OUTCNT) = "EU00011"
                    ' EU00011 to EU00017 go one level deeper, checking each second-level amount
                    ' (U_2, U_27, U_32, U_37, U_42, U_47, U_72) against the sum of its own two
                    ' sub-items.
                    ERRCHK(80, OUTCNT) = Val(DR("tb1_U_2")).ToString("#,0")
                    ERRCHK(144, OUTCNT) = Val(DR("tb1_U_3") + DR("tb1_U_4")).ToString("#,0")
                    ERRCHK(208, OUTCNT) = If(DR("tb1_U_2") >= DR("tb1_U_3") + DR("tb1_U_4"), "○", "×")


                    ERRCHK(17, OUTCNT) = "EU00012"
                    ERRCHK(81, OUTCNT) = Val(DR("tb1_U_27")).ToString("#,0")
                    ERRCHK(145, OUTCNT) = Val(DR("tb1_U_28") + DR("tb1_U_29")).ToString("#,0")
                    ERRCHK(209, OUTCNT) = If(DR("tb1_U_27") >= DR("tb1_U_28") + DR("tb1_U_29"), "○", "×")


                    ERRCHK(18, OUTCNT) = "EU00013"
                    ERRCHK(82, OUTCNT) = Val(DR("tb1_U_32")).ToString("#,0")
                    ERRCHK(146, OUTCNT) = Val(DR("tb1_U_33") + DR("tb1_U_34")).ToString("#,0")
                    ERRCHK(210, OUTCNT) = If(DR("tb1_U_32") >= DR("tb1_U_33") + DR("tb1_U_34"), "○", "×")


                    ERRCHK(19, OUTCNT) = "EU00014"
                    ERRCHK(83, OUTCNT) = Val(DR("tb1_U_37")).ToString("#,0")
                    ERRCHK(147, OUTCNT) = Val(DR("tb1_U_38") + DR("tb1_U_39")).ToString("#,0")
                    ERRCHK(211, OUTCNT) = If(DR("tb1_U_37") >= DR("tb1_U_38") + DR("tb1_U_39"), "○", "×")


                    ERRCHK(20, OUTCNT) = "EU00015"
                    ERRCHK(84, OUTCNT) = Val(DR("tb1_U_42")).ToString("#,0")
                    ERRCHK(148, OUTCNT) = Val(DR("tb1_U_43") + DR("tb1_U_44")).ToString("#,0")
                    ERRCHK(212, OUTCNT) = If(DR("tb1_U_42") >= DR("tb1_U_43") + DR("tb1_U_44"), "○", "×")


                    ERRCHK(21, OUTCNT) = "EU00016"
                    ERRCHK(85, OUTCNT) = Val(DR("tb1_U_47")).ToString("#,0")
                    ERRCHK(149, OUTCNT) = Val(DR("tb1_U_48") + DR("tb1_U_49")).ToString("#,0")
                    ERRCHK(213, OUTCNT) = If(DR("tb1_U_47") >= DR("tb1_U_48") + DR("tb1_U_49"), "○", "×")


                    ERRCHK(22, OUTCNT) = "EU00017"
                    ERRCHK(86, OUTCNT) = Val(DR("tb1_U_72")).ToString("#,0")
                    ERRCHK(150, OUTCNT) = Val(DR("tb1_U_73") + DR("tb1_U_74")).ToString("#,0")
                    ERRCHK(214, OUTCNT) = If(DR("tb1_U_72") >= DR("tb1_U_73") + DR("tb1_U_74"), "○", "×")


                    ' Check codes are not in numeric order. EU00035 takes slot 23 and EU00031 to
                    ' EU00034 follow it, because slot order, not code order, decides where each
                    ' result is stored.
                    ERRCHK(23, OUTCNT) = "EU00035"
                    ERRCHK(87, OUTCNT) = Val(DR("tb1_U_91")).ToString("#,0")
                    ERRCHK(151, OUTCNT) = Val(DR("tb1_U_21") + DR("tb1_U_26") + DR("tb1_U_31") + DR("tb1_U_36") + DR("tb1_U_41") + DR("tb1_U_46") + DR("tb1_U_51") + DR("tb1_U_56") + DR("tb1_U_61") + DR("tb1_U_66") + DR("tb1_U_71") + DR("tb1_U_81") + DR("tb1_U_96") + DR("tb1_U_111")).ToString("#,0")
                    ' Unlike the earlier >= checks, the total checks EU00035 and EU00031 to
                    ' EU00034 need exact equality: U_91 must equal the sum of fourteen columns,
                    ' and each of U_92 to U_95 must equal its seven or nine listed columns.
                    ERRCHK(215, OUTCNT) = If(DR("tb1_U_91") = (DR("tb1_U_21") + DR("tb1_U_26") + DR("tb1_U_31") + DR("tb1_U_36") + DR("tb1_U_41") + DR("tb1_U_46") + DR("tb1_U_51") + DR("tb1_U_56") + DR("tb1_U_61") + DR("tb1_U_66") + DR("tb1_U_71") + DR("tb1_U_81") + DR("tb1_U_96") + DR("tb1_U_111")), "○", "×")


                    ERRCHK(24, OUTCNT) = "EU00031"
                    ERRCHK(88, OUTCNT) = Val(DR("tb1_U_92")).ToString("#,0")
                    ERRCHK(152, OUTCNT) = Val(DR("tb1_U_27") + DR("tb1_U_32") + DR("tb1_U_37") + DR("tb1_U_42") + DR("tb1_U_47") + DR("tb1_U_72") + DR("tb1_U_82")).ToString("#,0")
                    ERRCHK(216, OUTCNT) = If(DR("tb1_U_92") = (DR("tb1_U_27") + DR("tb1_U_32") + DR("tb1_U_37") + DR("tb1_U_42") + DR("tb1_U_47") + DR("tb1_U_72") + DR("tb1_U_82")), "○", "×")


                    ERRCHK(25, OUTCNT) = "EU00032"
                    ERRCHK(89, OUTCNT) = Val(DR("tb1_U_93")).ToString("#,0")
                    ERRCHK(153, OUTCNT) = Val(DR("tb1_U_28") + DR("tb1_U_33") + DR("tb1_U_38") + DR("tb1_U_43") + DR("tb1_U_48") + DR("tb1_U_73") + DR("tb1_U_83")).ToString("#,0")
                    ERRCHK(217, OUTCNT) = If(DR("tb1_U_93") = (DR("tb1_U_28") + DR("tb1_U_33") + DR("tb1_U_38") + DR("tb1_U_43") + DR("tb1_U_48") + DR("tb1_U_73") + DR("tb1_U_83")), "○", "×")


                    ERRCHK(26, OUTCNT) = "EU00033"
                    ERRCHK(90, OUTCNT) = Val(DR("tb1_U_94")).ToString("#,0")
                    ERRCHK(154, OUTCNT) = Val(DR("tb1_U_29") + DR("tb1_U_34") + DR("tb1_U_39") + DR("tb1_U_44") + DR("tb1_U_49") + DR("tb1_U_74") + DR("tb1_U_84")).ToString("#,0")
                    ERRCHK(218, OUTCNT) = If(DR("tb1_U_94") = (DR("tb1_U_29") + DR("tb1_U_34") + DR("tb1_U_39") + DR("tb1_U_44") + DR("tb1_U_49") + DR("tb1_U_74") + DR("tb1_U_84")), "○", "×")


                    ERRCHK(27, OUTCNT) = "EU00034"
                    ERRCHK(91, OUTCNT) = Val(DR("tb1_U_95")).ToString("#,0")
                    ERRCHK(155, OUTCNT) = Val(DR("tb1_U_30") + DR("tb1_U_35") + DR("tb1_U_40") + DR("tb1_U_45") + DR("tb1_U_50") + DR("tb1_U_55") + DR("tb1_U_60") + DR("tb1_U_75") + DR("tb1_U_85")).ToString("#,0")
                    ERRCHK(219, OUTCNT) = If(DR("tb1_U_95") = (DR("tb1_U_30") + DR("tb1_U_35") + DR("tb1_U_40") + DR("tb1_U_45") + DR("tb1_U_50") + DR("tb1_U_55") + DR("tb1_U_60") + DR("tb1_U_75") + DR("tb1_U_85")), "○", "×")


                    ' EU00023 to EU00027 pair U_1 to U_5 with U_91 to U_95 in order, and require
                    ' the first of each pair to be at least the second.
                    ERRCHK(28, OUTCNT) = "EU00023"
                    ERRCHK(92, OUTCNT) = Val(DR("tb1_U_1")).ToString("#,0")
                    ERRCHK(156, OUTCNT) = Val(DR("tb1_U_91")).ToString("#,0")
                    ERRCHK(220, OUTCNT) = If(DR("tb1_U_1") >= DR("tb1_U_91"), "○", "×")


                    ERRCHK(29, OUTCNT) = "EU00024"
                    ERRCHK(93, OUTCNT) = Val(DR("tb1_U_2")).ToString("#,0")
                    ERRCHK(157, OUTCNT) = Val(DR("tb1_U_92")).ToString("#,0")
                    ERRCHK(221, OUTCNT) = If(DR("tb1_U_2") >= DR("tb1_U_92"), "○", "×")


                    ERRCHK(30, OUTCNT) = "EU00025"
                    ERRCHK(94, OUTCNT) = Val(DR("tb1_U_3")).ToString("#,0")
                    ERRCHK(158, OUTCNT) = Val(DR("tb1_U_93")).ToString("#,0")
                    ERRCHK(222, OUTCNT) = If(DR("tb1_U_3") >= DR("tb1_U_93"), "○", "×")


                    ERRCHK(31, OUTCNT) = "EU00026"
                    ERRCHK(95, OUTCNT) = Val(DR("tb1_U_4")).ToString("#,0")
                    ERRCHK(159, OUTCNT) = Val(DR("tb1_U_94")).ToString("#,0")
                    ERRCHK(223, OUTCNT) = If(DR("tb1_U_4") >= DR("tb1_U_94"), "○", "×")


                    ERRCHK(32, OUTCNT) = "EU00027"
                    ERRCHK(96, OUTCNT) = Val(DR("tb1_U_5")).ToString("#,0")
                    ERRCHK(160, OUTCNT) = Val(DR("tb1_U_95")).ToString("#,0")
                    ERRCHK(224, OUTCNT) = If(DR("tb1_U_5") >= DR("tb1_U_95"), "○", "×")


                    ERRCHK(33, OUTCNT) = "EU00028"
                    ' EU00028 and EU00029 end the list at slot 34, and their values and verdicts
                    ' reach slots 98, 162 and 226. These are the highest indexes this method
                    ' writes.
                    ERRCHK(97, OUTCNT) = Val(DR("tb1_U_81")).ToString("#,0")
                    ERRCHK(161, OUTCNT) = Val(DR("tb1_U_82")).ToString("#,0")
                    ERRCHK(225, OUTCNT) = If(DR("tb1_U_81") >= DR("tb1_U_82"), "○", "×")


                    ERRCHK(34, OUTCNT) = "EU00029"
                    ERRCHK(98, OUTCNT) = Val(DR("tb1_U_82")).ToString("#,0")
                    ERRCHK(162, OUTCNT) = Val(DR("tb1_U_83") + DR("tb1_U_84")).ToString("#,0")
                    ERRCHK(226, OUTCNT) = If(DR("tb1_U_82") >= DR("tb1_U_83") + DR("tb1_U_84"), "○", "×")

                End While
            End If
            ' The reader is cleared after disposal so that the Finally block below does not
            ' dispose it a second time on the normal path.
            DR.Dispose()
            DR = Nothing

            ' Exit Try still runs the Finally block and then carries on to the line that sets the
            ' return value to True.
            Exit Try
        Catch ex As Exception
            ' The method name is put in front of the message so the caller can tell which check
            ' failed. The original exception is kept as the inner exception.
            Throw New Exception("別UCHK3 " & ex.Message, ex)
        Finally
            ' On the error path the reader has not been cleared yet, so it is disposed here.
            If DR IsNot Nothing Then
                DR.Dispose()
            End If
        End Try

        別UCHK3 = True

    End Function

End Class
End Namespace
