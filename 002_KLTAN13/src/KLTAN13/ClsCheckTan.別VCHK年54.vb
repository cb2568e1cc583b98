' Checks each category-4 record of 別表V年 for one year, TCD and HCD against fixed consistency rules,
' and adds one result column per record to the shared ERRCHK table while advancing the shared
' OUTCNT counter. The SQL is built from the arguments and run through dbj.ExecuteSql2, and the
' returned reader is walked one row at a time. Each rule fills four parallel slots in that
' record's column: a check code, a left-hand value, a right-hand value and a ○/× mark. ERRCHK and
' OUTCNT are held outside this method, so columns from earlier calls are kept and new ones follow
' them.
Namespace KLTAN13
Partial Public Class ClsCheckTan

    '別表Ｖ年 54
    Public Function 別VCHK年54(gﾈﾝﾄﾞ As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer) As Boolean

        ' Declared before the Try so the Finally block can dispose the reader however the method
        ' exits.
        Dim Dr As System.Data.Odbc.OdbcDataReader = Nothing
        Dim SQL As String = ""

        '２．SQL文の設定 
        SQL = "SELECT "
        ' Every column gets a tb1_ prefix, and the loop reads fields by these alias names, so any
        ' column added here must follow the same naming to be read.
        SQL = SQL & " tb1.NENDO  As tb1_NENDO"
        SQL = SQL & ", tb1.TCD   As tb1_TCD"
        SQL = SQL & ", tb1.HCD   As tb1_HCD"
        SQL = SQL & ", tb1.V_14  As tb1_V_14"
        SQL = SQL & ", tb1.V_15  As tb1_V_15"
        SQL = SQL & ", tb1.V_16  As tb1_V_16"
        SQL = SQL & ", tb1.V_17  As tb1_V_17"
        SQL = SQL & ", tb1.V_25  As tb1_V_25"
        SQL = SQL & ", tb1.V_26  As tb1_V_26"
        SQL = SQL & ", tb1.V_27  As tb1_V_27"
        SQL = SQL & ", tb1.V_28  As tb1_V_28"
        SQL = SQL & ", tb1.V_36  As tb1_V_36"
        SQL = SQL & ", tb1.V_37  As tb1_V_37"
        SQL = SQL & ", tb1.V_38  As tb1_V_38"
        SQL = SQL & ", tb1.V_39  As tb1_V_39"
        SQL = SQL & ", tb1.V_47  As tb1_V_47"
        SQL = SQL & ", tb1.V_48  As tb1_V_48"
        SQL = SQL & ", tb1.V_49  As tb1_V_49"
        SQL = SQL & ", tb1.V_50  As tb1_V_50"
        SQL = SQL & ", tb1.V_301 As tb1_V_301"
        SQL = SQL & ", tb1.V_302 As tb1_V_302"
        SQL = SQL & ", tb1.V_303 As tb1_V_303"
        SQL = SQL & ", tb1.V_305 As tb1_V_305"
        SQL = SQL & ", tb1.V_69  As tb1_V_69"
        SQL = SQL & ", tb1.V_70  As tb1_V_70"
        SQL = SQL & ", tb1.V_71  As tb1_V_71"
        SQL = SQL & ", tb1.V_72  As tb1_V_72"
        SQL = SQL & ", tb1.V_91  As tb1_V_91"
        SQL = SQL & ", tb1.V_92  As tb1_V_92"
        SQL = SQL & ", tb1.V_93  As tb1_V_93"
        SQL = SQL & ", tb1.V_94  As tb1_V_94"
        SQL = SQL & ", tb1.V_59  As tb1_V_59"
        SQL = SQL & ", tb1.V_58  As tb1_V_58"
        SQL = SQL & ", tb1.V_12  As tb1_V_12"
        SQL = SQL & ", tb1.V_23  As tb1_V_23"
        SQL = SQL & ", tb1.V_34  As tb1_V_34"
        SQL = SQL & ", tb1.V_45  As tb1_V_45"
        SQL = SQL & ", tb1.V_300 As tb1_V_300"
        SQL = SQL & ", tb1.V_56  As tb1_V_56"
        SQL = SQL & ", tb1.V_60  As tb1_V_60"
        SQL = SQL & ", tb1.V_67  As tb1_V_67"
        SQL = SQL & ", tb1.V_89  As tb1_V_89"
        SQL = SQL & " FROM 別表V年 As tb1 "
        ' Doubling single quotes keeps the year text inside its SQL string literal; the two codes
        ' are Integers and are joined as bare numbers without quotes.
        SQL = SQL & " where tb1.NENDO='" & Replace(gﾈﾝﾄﾞ, "'", "''") & "'"
        SQL = SQL & " AND tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        SQL = SQL & " AND tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        ' Only rows with 区分 4 are read.
        SQL = SQL & " AND tb1.区分=4 "

        別VCHK年54 = False

        Try

            'SQL実行
            Dr = dbj.ExecuteSql2(SQL)

            '明細の書き込み
            If Dr.HasRows Then

                'データを読み込み
                Do While Dr.Read

                    ' Parsing, formatting as yyyy/MM/dd and parsing again gives a date with no
                    ' time part; only the date-dependent rules EV04043 and EV04044 use it.
                    Dim gDate As Date = DateTime.Parse(DateTime.Parse(Dr("tb1_NENDO")).ToString("yyyy/MM/dd"))

                    ' OUTCNT is raised before use, so each record's column index is one past the
                    ' counter's previous value.
                    OUTCNT = OUTCNT + 1
                    ' ReDim Preserve can only grow the last dimension, so the first dimension
                    ' stays fixed at 0 to 400 and each record gets one new column in the second.
                    ReDim Preserve ERRCHK(400, OUTCNT)
                    ERRCHK(0, OUTCNT) = DateTime.Parse(Dr("tb1_NENDO")).ToString("yyyy/MM/dd")
                    ERRCHK(2, OUTCNT) = Dr("tb1_TCD")
                    ERRCHK(3, OUTCNT) = Dr("tb1_HCD")
                    ERRCHK(4, OUTCNT) = "給付別表Ｖ表（４）"
                    ' The stored category 4 matches the query's 区分 filter, and slot 4 holds the
                    ' fixed display label for this table.
                    ERRCHK(5, OUTCNT) = 4

                    ' Each rule uses four slots spaced 64 apart: the code at n, the left value at
                    ' n+64, the right value at n+128 and the ○/× mark at n+192, which here are 7,
                    ' 71, 135 and 199.
                    ERRCHK(7, OUTCNT) = "EV04002"
                    ERRCHK(71, OUTCNT) = Val(Dr("tb1_V_14")).ToString("#,0")
                    ERRCHK(135, OUTCNT) = Val(Dr("tb1_V_15") + Dr("tb1_V_16") + Dr("tb1_V_17")).ToString("#,0")
                    ' Sum rule: V_14 must equal V_15+V_16+V_17. For example, 100 against 80+15+5
                    ' gives ○, and 100 against 80+15+4 gives ×. The same pattern repeats for the
                    ' next six groups.
                    ERRCHK(199, OUTCNT) = If(Dr("tb1_V_14") = Dr("tb1_V_15") + Dr("tb1_V_16") + Dr("tb1_V_17"), "○", "×")

                    ERRCHK(8, OUTCNT) = "EV04003"
                    ERRCHK(72, OUTCNT) = Val(Dr("tb1_V_25")).ToString("#,0")
                    ERRCHK(136, OUTCNT) = Val(Dr("tb1_V_26") + Dr("tb1_V_27") + Dr("tb1_V_28")).ToString("#,0")
                    ERRCHK(200, OUTCNT) = If(Dr("tb1_V_25") = Dr("tb1_V_26") + Dr("tb1_V_27") + Dr("tb1_V_28"), "○", "×")

                    ERRCHK(9, OUTCNT) = "EV04004"
                    ERRCHK(73, OUTCNT) = Val(Dr("tb1_V_36")).ToString("#,0")
                    ERRCHK(137, OUTCNT) = Val(Dr("tb1_V_37") + Dr("tb1_V_38") + Dr("tb1_V_39")).ToString("#,0")
                    ERRCHK(201, OUTCNT) = If(Dr("tb1_V_36") = Dr("tb1_V_37") + Dr("tb1_V_38") + Dr("tb1_V_39"), "○", "×")

                    ERRCHK(10, OUTCNT) = "EV04005"
                    ERRCHK(74, OUTCNT) = Val(Dr("tb1_V_47")).ToString("#,0")
                    ERRCHK(138, OUTCNT) = Val(Dr("tb1_V_48") + Dr("tb1_V_49") + Dr("tb1_V_50")).ToString("#,0")
                    ERRCHK(202, OUTCNT) = If(Dr("tb1_V_47") = Dr("tb1_V_48") + Dr("tb1_V_49") + Dr("tb1_V_50"), "○", "×")

                    ERRCHK(11, OUTCNT) = "EV04006"
                    ERRCHK(75, OUTCNT) = Val(Dr("tb1_V_301")).ToString("#,0")
                    ' In this group V_301 is the total and V_302, V_303 and V_305 are the parts.
                    ERRCHK(139, OUTCNT) = Val(Dr("tb1_V_302") + Dr("tb1_V_303") + Dr("tb1_V_305")).ToString("#,0")
                    ERRCHK(203, OUTCNT) = If(Dr("tb1_V_301") = (Dr("tb1_V_302") + Dr("tb1_V_303") + Dr("tb1_V_305")), "○", "×")

                    ERRCHK(13, OUTCNT) = "EV04008"
                    ERRCHK(77, OUTCNT) = Val(Dr("tb1_V_69")).ToString("#,0")
                    ERRCHK(141, OUTCNT) = Val(Dr("tb1_V_70") + Dr("tb1_V_71") + Dr("tb1_V_72")).ToString("#,0")
                    ERRCHK(205, OUTCNT) = If(Dr("tb1_V_69") = Dr("tb1_V_70") + Dr("tb1_V_71") + Dr("tb1_V_72"), "○", "×")

                    ERRCHK(14, OUTCNT) = "EV04009"
                    ERRCHK(78, OUTCNT) = Val(Dr("tb1_V_91")).ToString("#,0")
                    ERRCHK(142, OUTCNT) = Val(Dr("tb1_V_92") + Dr("tb1_V_93") + Dr("tb1_V_94")).ToString("#,0")
                    ERRCHK(206, OUTCNT) = If(Dr("tb1_V_91") = Dr("tb1_V_92") + Dr("tb1_V_93") + Dr("tb1_V_94"), "○", "×")

                    ERRCHK(18, OUTCNT) = "EV04013"
                    ERRCHK(82, OUTCNT) = Val(Dr("tb1_V_15")).ToString("#,0")
                    ' Ratio rule: the expected value is 80 percent of the total, truncated toward
                    ' zero. For example, V_14=1003 gives 802.4, which is shown and compared as
                    ' 802, so V_15 must be exactly 802 to get ○.
                    ERRCHK(146, OUTCNT) = Math.Truncate(Decimal.Parse(Dr("tb1_V_14") * 0.8)).ToString("#,0")
                    ERRCHK(210, OUTCNT) = If(Dr("tb1_V_15") = Math.Truncate(Decimal.Parse(Dr("tb1_V_14") * 0.8)), "○", "×")

                    ERRCHK(19, OUTCNT) = "EV04014"
                    ERRCHK(83, OUTCNT) = Val(Dr("tb1_V_26")).ToString("#,0")
                    ERRCHK(147, OUTCNT) = Math.Truncate(Decimal.Parse(Dr("tb1_V_25") * 0.8)).ToString("#,0")
                    ERRCHK(211, OUTCNT) = If(Dr("tb1_V_26") = Math.Truncate(Decimal.Parse(Dr("tb1_V_25") * 0.8)), "○", "×")

                    ERRCHK(20, OUTCNT) = "EV04015"
                    ERRCHK(84, OUTCNT) = Val(Dr("tb1_V_37")).ToString("#,0")
                    ERRCHK(148, OUTCNT) = Math.Truncate(Decimal.Parse(Dr("tb1_V_36") * 0.8)).ToString("#,0")
                    ERRCHK(212, OUTCNT) = If(Dr("tb1_V_37") = Math.Truncate(Decimal.Parse(Dr("tb1_V_36") * 0.8)), "○", "×")

                    ERRCHK(21, OUTCNT) = "EV04016"
                    ERRCHK(85, OUTCNT) = Val(Dr("tb1_V_48")).ToString("#,0")
                    ERRCHK(149, OUTCNT) = Math.Truncate(Decimal.Parse(Dr("tb1_V_47") * 0.8)).ToString("#,0")
                    ERRCHK(213, OUTCNT) = If(Dr("tb1_V_48") = Math.Truncate(Decimal.Parse(Dr("tb1_V_47") * 0.8)), "○", "×")

                    ERRCHK(22, OUTCNT) = "EV04017"
                    ERRCHK(86, OUTCNT) = Val(Dr("tb1_V_302")).ToString("#,0")
                    ERRCHK(150, OUTCNT) = Math.Truncate(Decimal.Parse(Dr("tb1_V_301") * 0.8)).ToString("#,0")
                    ERRCHK(214, OUTCNT) = If(Dr("tb1_V_302") = Math.Truncate(Decimal.Parse(Dr("tb1_V_301") * 0.8)), "○", "×")

                    ERRCHK(23, OUTCNT) = "EV04018"
                    ' This ratio pair uses V_58 and V_59, which none of the sum rules above use.
                    ERRCHK(87, OUTCNT) = Val(Dr("tb1_V_59")).ToString("#,0")
                    ERRCHK(151, OUTCNT) = Math.Truncate(Decimal.Parse(Dr("tb1_V_58") * 0.8)).ToString("#,0")
                    ERRCHK(215, OUTCNT) = If(Dr("tb1_V_59") = Math.Truncate(Decimal.Parse(Dr("tb1_V_58") * 0.8)), "○", "×")

                    ERRCHK(24, OUTCNT) = "EV04019"
                    ERRCHK(88, OUTCNT) = Val(Dr("tb1_V_70")).ToString("#,0")
                    ERRCHK(152, OUTCNT) = Math.Truncate(Decimal.Parse(Dr("tb1_V_69") * 0.8)).ToString("#,0")
                    ERRCHK(216, OUTCNT) = If(Dr("tb1_V_70") = Math.Truncate(Decimal.Parse(Dr("tb1_V_69") * 0.8)), "○", "×")

                    ERRCHK(25, OUTCNT) = "EV04020"
                    ERRCHK(89, OUTCNT) = Val(Dr("tb1_V_92")).ToString("#,0")
                    ERRCHK(153, OUTCNT) = Math.Truncate(Decimal.Parse(Dr("tb1_V_91") * 0.8)).ToString("#,0")
                    ERRCHK(217, OUTCNT) = If(Dr("tb1_V_92") = Math.Truncate(Decimal.Parse(Dr("tb1_V_91") * 0.8)), "○", "×")

                    ' Bound rule: V_12 must not exceed V_16, and equal values pass.
                    ERRCHK(43, OUTCNT) = "EV04038"
                    ERRCHK(107, OUTCNT) = Val(Dr("tb1_V_12")).ToString("#,0")
                    ERRCHK(171, OUTCNT) = Val(Dr("tb1_V_16")).ToString("#,0")
                    ERRCHK(235, OUTCNT) = If(Dr("tb1_V_12") <= Dr("tb1_V_16"), "○", "×")

                    ERRCHK(44, OUTCNT) = "EV04039"
                    ERRCHK(108, OUTCNT) = Val(Dr("tb1_V_23")).ToString("#,0")
                    ERRCHK(172, OUTCNT) = Val(Dr("tb1_V_27")).ToString("#,0")
                    ERRCHK(236, OUTCNT) = If(Dr("tb1_V_23") <= Dr("tb1_V_27"), "○", "×")

                    ERRCHK(45, OUTCNT) = "EV04040"
                    ERRCHK(109, OUTCNT) = Val(Dr("tb1_V_34")).ToString("#,0")
                    ERRCHK(173, OUTCNT) = Val(Dr("tb1_V_38")).ToString("#,0")
                    ERRCHK(237, OUTCNT) = If(Dr("tb1_V_34") <= Dr("tb1_V_38"), "○", "×")

                    ERRCHK(46, OUTCNT) = "EV04041"
                    ERRCHK(110, OUTCNT) = Val(Dr("tb1_V_45")).ToString("#,0")
                    ERRCHK(174, OUTCNT) = Val(Dr("tb1_V_49")).ToString("#,0")
                    ERRCHK(238, OUTCNT) = If(Dr("tb1_V_45") <= Dr("tb1_V_49"), "○", "×")

                    ERRCHK(47, OUTCNT) = "EV04042"
                    ERRCHK(111, OUTCNT) = Val(Dr("tb1_V_300")).ToString("#,0")
                    ERRCHK(175, OUTCNT) = Val(Dr("tb1_V_303")).ToString("#,0")
                    ERRCHK(239, OUTCNT) = If(Dr("tb1_V_300") <= Dr("tb1_V_303"), "○", "×")

                    ERRCHK(48, OUTCNT) = "EV04043"
                    ERRCHK(112, OUTCNT) = Val(Dr("tb1_V_56")).ToString("#,0")
                    ERRCHK(176, OUTCNT) = Val(Dr("tb1_V_60")).ToString("#,0")
                    ' The yyyyMMdd text has a fixed width, so comparing it as a string orders
                    ' dates correctly. A year date of 2011/01/01 or later only requires V_56 to be
                    ' no more than V_60, while an earlier date requires the two to be equal. For
                    ' example, 2010/04/01 gives "20100401", which is below "20110101", so the
                    ' equality test applies.
                    ERRCHK(240, OUTCNT) = If(gDate.ToString("yyyyMMdd") >= "20110101", If(Dr("tb1_V_56") <= Dr("tb1_V_60"), "○", "×"), If(Dr("tb1_V_56") = Dr("tb1_V_60"), "○", "×"))

                    ERRCHK(49, OUTCNT) = "EV04044"
                    ERRCHK(113, OUTCNT) = Val(Dr("tb1_V_67")).ToString("#,0")
                    ERRCHK(177, OUTCNT) = Val(Dr("tb1_V_71")).ToString("#,0")
                    ' Uses the same date switch as EV04043, applied to V_67 against V_71.
                    ERRCHK(241, OUTCNT) = If(gDate.ToString("yyyyMMdd") >= "20110101", If(Dr("tb1_V_67") <= Dr("tb1_V_71"), "○", "×"), If(Dr("tb1_V_67") = Dr("tb1_V_71"), "○", "×"))

                    ERRCHK(50, OUTCNT) = "EV04045"
                    ERRCHK(114, OUTCNT) = Val(Dr("tb1_V_89")).ToString("#,0")
                    ERRCHK(178, OUTCNT) = Val(Dr("tb1_V_93")).ToString("#,0")
                    ' Unlike the two rules above, this one applies the ≤ test whatever the date.
                    ERRCHK(242, OUTCNT) = If(Dr("tb1_V_89") <= Dr("tb1_V_93"), "○", "×")

                Loop

            End If

            ' Setting Dr to Nothing after disposing it stops the Finally block from disposing the
            ' reader a second time.
            Dr.Dispose() : Dr = Nothing
            別VCHK年54 = True
            ' Returns True whenever the query and the loop finish, including when no row matches;
            ' a failure leaves through the exception below instead of returning False.
            Exit Function

        Catch ex As Exception
            ' Adds the method name in front of the message and keeps the original exception as the
            ' inner exception, so the caller can see where the failure came from.
            Throw New Exception("別VCHK年54 " + ex.Message, ex)
        Finally
            ' Runs on both the success and failure paths; on failure the reader may still be open
            ' and is disposed here.
            If Not Dr Is Nothing Then Dr.Dispose()
        End Try

    End Function

End Class
End Namespace
