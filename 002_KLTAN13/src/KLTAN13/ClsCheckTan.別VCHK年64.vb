' Runs a set of consistency checks on the 別表V年 rows for one year, prefecture code TCD and insurer
' code HCD, and appends the results to the ERRCHK array that the partial class shares, using
' OUTCNT as its column counter. Each matched row becomes one new ERRCHK column. A check code goes
' in slot n, the formatted left value in n+64, the formatted right value in n+128, and the ○/×
' verdict in n+192. The checks are of four kinds: a total equals the sum of three parts, a part
' equals 80% of a total with the fraction dropped, one value is at most another, and two values
' are equal. The database connection comes from dbj, which the class also shares.
Imports System
Imports KLTAN13.ClsComFnc
Imports System.Data.SqlTypes
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class ClsCheckTan

#Region "別VCHK年64"
    ''' <summary>
    ''' 別表V年チェック
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function 別VCHK年64(gﾈﾝﾄﾞ As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer) As Boolean

        ' Starts as Nothing so the Finally block can tell whether a reader was ever opened.
        Dim dr As OdbcDataReader = Nothing
        Dim strSQL As String = ""

        ' Most columns come in groups of four, a total and then its three parts, and the sum
        ' checks below use those groups. Every name read through dr(...) below must match one of
        ' the tb1_ aliases here.
        strSQL = "SELECT "
        strSQL = strSQL & " tb1.NENDO  As tb1_NENDO" 'Ver 0.01 D 
        strSQL = strSQL & ", tb1.TCD   As tb1_TCD"
        strSQL = strSQL & ", tb1.HCD   As tb1_HCD"
        strSQL = strSQL & ", tb1.V_14 As tb1_V_14"
        strSQL = strSQL & ", tb1.V_15 As tb1_V_15"
        strSQL = strSQL & ", tb1.V_16 As tb1_V_16"
        strSQL = strSQL & ", tb1.V_17 As tb1_V_17"

        strSQL = strSQL & ", tb1.V_25 As tb1_V_25"
        strSQL = strSQL & ", tb1.V_26 As tb1_V_26"
        strSQL = strSQL & ", tb1.V_27 As tb1_V_27"
        strSQL = strSQL & ", tb1.V_28 As tb1_V_28"

        strSQL = strSQL & ", tb1.V_36 As tb1_V_36"
        strSQL = strSQL & ", tb1.V_37 As tb1_V_37"
        strSQL = strSQL & ", tb1.V_38 As tb1_V_38"
        strSQL = strSQL & ", tb1.V_39 As tb1_V_39"

        strSQL = strSQL & ", tb1.V_47 As tb1_V_47"
        strSQL = strSQL & ", tb1.V_48 As tb1_V_48"
        strSQL = strSQL & ", tb1.V_49 As tb1_V_49"
        strSQL = strSQL & ", tb1.V_50 As tb1_V_50"

        strSQL = strSQL & ", tb1.V_301 As tb1_V_301"
        strSQL = strSQL & ", tb1.V_302 As tb1_V_302"
        strSQL = strSQL & ", tb1.V_303 As tb1_V_303"
        strSQL = strSQL & ", tb1.V_305 As tb1_V_305"

        strSQL = strSQL & ", tb1.V_69 As tb1_V_69"
        strSQL = strSQL & ", tb1.V_70 As tb1_V_70"
        strSQL = strSQL & ", tb1.V_71 As tb1_V_71"
        strSQL = strSQL & ", tb1.V_72 As tb1_V_72"

        strSQL = strSQL & ", tb1.V_91 As tb1_V_91"
        strSQL = strSQL & ", tb1.V_92 As tb1_V_92"
        strSQL = strSQL & ", tb1.V_93 As tb1_V_93"
        strSQL = strSQL & ", tb1.V_94 As tb1_V_94"

        strSQL = strSQL & ", tb1.V_59 As tb1_V_59"
        strSQL = strSQL & ", tb1.V_58 As tb1_V_58"
        strSQL = strSQL & ", tb1.V_12 As tb1_V_12"
        strSQL = strSQL & ", tb1.V_23 As tb1_V_23"

        strSQL = strSQL & ", tb1.V_34 As tb1_V_34"
        strSQL = strSQL & ", tb1.V_45 As tb1_V_45"
        strSQL = strSQL & ", tb1.V_300 As tb1_V_300"
        strSQL = strSQL & ", tb1.V_56 As tb1_V_56"

        strSQL = strSQL & ", tb1.V_60 As tb1_V_60"
        strSQL = strSQL & ", tb1.V_67 As tb1_V_67"
        strSQL = strSQL & ", tb1.V_89 As tb1_V_89"

        strSQL = strSQL & " FROM 別表V年 As tb1 "


        ' The year is placed inside a quoted literal with any single quote doubled, so the value
        ' cannot end the literal early. TCD and HCD are Integers, so they are appended without
        ' quotes.
        strSQL = strSQL & " where tb1.NENDO='" & Replace(gﾈﾝﾄﾞ, "'", "''") & "'"
        strSQL = strSQL & " AND tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        strSQL = strSQL & " AND tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        ' Only rows with division 4 are read, which matches the label in slot 4 and the value 4 in
        ' slot 5.
        strSQL = strSQL & " AND tb1.区分=4 " 'Ver 3.0 A

        Try


            dr = dbj.ExecuteSql2(strSQL)

            Dim gYMD 'Ver 0.01 A

            ' If there are no rows, nothing is appended and OUTCNT stays the same, but the method
            ' still returns True.
            If dr.HasRows = True Then
                Do While dr.Read

                    'Ver 0.01 A '
                    gYMD = DateTime.Parse(Date.Parse(dr("tb1_NENDO")).ToString("yyyy/MM/dd"))
                    ' OUTCNT is raised before the resize, so the new column's index is OUTCNT. For
                    ' example, if OUTCNT was 0, this row fills column 1 and column 0 is not
                    ' written by this method.
                    OUTCNT = OUTCNT + 1
                    ' ReDim Preserve can only change the last dimension, so the first dimension
                    ' stays fixed at 0 to 400 and the array grows by columns. Data in earlier
                    ' columns is kept.
                    ReDim Preserve ERRCHK(400, OUTCNT)

                    ' NENDO must parse as a date. If it does not, Date.Parse throws, the Catch
                    ' block wraps the error, and the column for this row is left only partly
                    ' filled.
                    ERRCHK(0, OUTCNT) = Date.Parse(dr("tb1_NENDO")).ToString("yyyy/MM/dd")
                    ERRCHK(2, OUTCNT) = dr("tb1_TCD")
                    ERRCHK(3, OUTCNT) = dr("tb1_HCD")
                    ERRCHK(4, OUTCNT) = "給付別表Ｖ表（４）"
                    ERRCHK(5, OUTCNT) = 4
                    ERRCHK(7, OUTCNT) = "EV04002"
                    ' Val turns the value into a number and "#,0" adds thousands separators, so
                    ' 1234567 becomes "1,234,567".
                    ERRCHK(71, OUTCNT) = Val(dr("tb1_V_14")).ToString("#,0")
                    ' The three parts are added before formatting. For example, V_15=100, V_16=200
                    ' and V_17=300 give "600", and the verdict on the next line is ○ only if V_14
                    ' is 600.
                    ERRCHK(135, OUTCNT) = Val(dr("tb1_V_15") + dr("tb1_V_16") + dr("tb1_V_17")).ToString("#,0")
                    ERRCHK(199, OUTCNT) = If(dr("tb1_V_14") = dr("tb1_V_15") + dr("tb1_V_16") + dr("tb1_V_17"), "○", "×")
                    ERRCHK(8, OUTCNT) = "EV04003"
                    ERRCHK(72, OUTCNT) = Val(dr("tb1_V_25")).ToString("#,0")
                    ERRCHK(136, OUTCNT) = Val(dr("tb1_V_26") + dr("tb1_V_27") + dr("tb1_V_28")).ToString("#,0")
                    ERRCHK(200, OUTCNT) = If(dr("tb1_V_25") = dr("tb1_V_26") + dr("tb1_V_27") + dr("tb1_V_28"), "○", "×")
                    ERRCHK(9, OUTCNT) = "EV04004"
                    ERRCHK(73, OUTCNT) = Val(dr("tb1_V_36")).ToString("#,0")
                    ERRCHK(137, OUTCNT) = Val(dr("tb1_V_37") + dr("tb1_V_38") + dr("tb1_V_39")).ToString("#,0")
                    ERRCHK(201, OUTCNT) = If(dr("tb1_V_36") = dr("tb1_V_37") + dr("tb1_V_38") + dr("tb1_V_39"), "○", "×")
                    ERRCHK(10, OUTCNT) = "EV04005"
                    ERRCHK(74, OUTCNT) = Val(dr("tb1_V_47")).ToString("#,0")
                    ERRCHK(138, OUTCNT) = Val(dr("tb1_V_48") + dr("tb1_V_49") + dr("tb1_V_50")).ToString("#,0")
                    ERRCHK(202, OUTCNT) = If(dr("tb1_V_47") = dr("tb1_V_48") + dr("tb1_V_49") + dr("tb1_V_50"), "○", "×")
                    ' This group's parts are V_302, V_303 and V_305; V_304 is not part of this
                    ' sum.
                    ERRCHK(11, OUTCNT) = "EV04006"
                    ERRCHK(75, OUTCNT) = Val(dr("tb1_V_301")).ToString("#,0")
                    ERRCHK(139, OUTCNT) = Val(dr("tb1_V_302") + dr("tb1_V_303") + dr("tb1_V_305")).ToString("#,0")
                    ERRCHK(203, OUTCNT) = If(dr("tb1_V_301") = dr("tb1_V_302") + dr("tb1_V_303") + dr("tb1_V_305"), "○", "×")
                    ' This follows the same total-equals-sum pattern, with slots 13, 77, 141 and
                    ' 205.
                    ERRCHK(13, OUTCNT) = "EV04008"
                    ERRCHK(77, OUTCNT) = Val(dr("tb1_V_69")).ToString("#,0")
                    ERRCHK(141, OUTCNT) = Val(dr("tb1_V_70") + dr("tb1_V_71") + dr("tb1_V_72")).ToString("#,0")
                    ERRCHK(205, OUTCNT) = If(dr("tb1_V_69") = dr("tb1_V_70") + dr("tb1_V_71") + dr("tb1_V_72"), "○", "×")
                    ERRCHK(14, OUTCNT) = "EV04009"
                    ERRCHK(78, OUTCNT) = Val(dr("tb1_V_91")).ToString("#,0")
                    ERRCHK(142, OUTCNT) = Val(dr("tb1_V_92") + dr("tb1_V_93") + dr("tb1_V_94")).ToString("#,0")
                    ERRCHK(206, OUTCNT) = If(dr("tb1_V_91") = dr("tb1_V_92") + dr("tb1_V_93") + dr("tb1_V_94"), "○", "×")
                    ' From here the checks test that a part equals the total × 0.8 with the
                    ' fraction dropped. For example, V_14=1,234 gives 987.2, which truncates to
                    ' 987, so V_15 must be 987 to get ○.
                    ERRCHK(18, OUTCNT) = "EV04013"
                    ERRCHK(82, OUTCNT) = Val(dr("tb1_V_15")).ToString("#,0")
                    ' The product is parsed as a Decimal, and then Math.Truncate cuts the fraction
                    ' toward zero; it does not round.
                    ERRCHK(146, OUTCNT) = Math.Truncate(Decimal.Parse(dr("tb1_V_14") * 0.8)).ToString("#,0")
                    ERRCHK(210, OUTCNT) = If(dr("tb1_V_15") = Math.Truncate(Decimal.Parse(dr("tb1_V_14") * 0.8)), "○", "×")
                    ERRCHK(19, OUTCNT) = "EV04014"
                    ERRCHK(83, OUTCNT) = Val(dr("tb1_V_26")).ToString("#,0")
                    ERRCHK(147, OUTCNT) = Math.Truncate(Decimal.Parse(dr("tb1_V_25") * 0.8)).ToString("#,0")
                    ERRCHK(211, OUTCNT) = If(dr("tb1_V_26") = Math.Truncate(Decimal.Parse(dr("tb1_V_25") * 0.8)), "○", "×")
                    ERRCHK(20, OUTCNT) = "EV04015"
                    ERRCHK(84, OUTCNT) = Val(dr("tb1_V_37")).ToString("#,0")
                    ERRCHK(148, OUTCNT) = Math.Truncate(Decimal.Parse(dr("tb1_V_36") * 0.8)).ToString("#,0")
                    ERRCHK(212, OUTCNT) = If(dr("tb1_V_37") = Math.Truncate(Decimal.Parse(dr("tb1_V_36") * 0.8)), "○", "×")
                    ERRCHK(21, OUTCNT) = "EV04016"
                    ERRCHK(85, OUTCNT) = Val(dr("tb1_V_48")).ToString("#,0")
                    ERRCHK(149, OUTCNT) = Math.Truncate(Decimal.Parse(dr("tb1_V_47") * 0.8)).ToString("#,0")
                    ERRCHK(213, OUTCNT) = If(dr("tb1_V_48") = Math.Truncate(Decimal.Parse(dr("tb1_V_47") * 0.8)), "○", "×")
                    ERRCHK(22, OUTCNT) = "EV04017"
                    ERRCHK(86, OUTCNT) = Val(dr("tb1_V_302")).ToString("#,0")
                    ERRCHK(150, OUTCNT) = Math.Truncate(Decimal.Parse(dr("tb1_V_301") * 0.8)).ToString("#,0")
                    ERRCHK(214, OUTCNT) = If(dr("tb1_V_302") = Math.Truncate(Decimal.Parse(dr("tb1_V_301") * 0.8)), "○", "×")
                    ' This 80% check uses V_58 as the total and V_59 as the part, which are not
                    ' one of the four-column groups above.
                    ERRCHK(23, OUTCNT) = "EV04018"
                    ERRCHK(87, OUTCNT) = Val(dr("tb1_V_59")).ToString("#,0")
                    ERRCHK(151, OUTCNT) = Math.Truncate(Decimal.Parse(dr("tb1_V_58") * 0.8)).ToString("#,0")
                    ERRCHK(215, OUTCNT) = If(dr("tb1_V_59") = Math.Truncate(Decimal.Parse(dr("tb1_V_58") * 0.8)), "○", "×")
                    ERRCHK(24, OUTCNT) = "EV04019"
                    ERRCHK(88, OUTCNT) = Val(dr("tb1_V_70")).ToString("#,0")
                    ERRCHK(152, OUTCNT) = Math.Truncate(Decimal.Parse(dr("tb1_V_69") * 0.8)).ToString("#,0")
                    ERRCHK(216, OUTCNT) = If(dr("tb1_V_70") = Math.Truncate(Decimal.Parse(dr("tb1_V_69") * 0.8)), "○", "×")
                    ERRCHK(25, OUTCNT) = "EV04020"
                    ERRCHK(89, OUTCNT) = Val(dr("tb1_V_92")).ToString("#,0")
                    ERRCHK(153, OUTCNT) = Math.Truncate(Decimal.Parse(dr("tb1_V_91") * 0.8)).ToString("#,0")
                    ERRCHK(217, OUTCNT) = If(dr("tb1_V_92") = Math.Truncate(Decimal.Parse(dr("tb1_V_91") * 0.8)), "○", "×")
                    ' From here most checks require the left value to be no larger than the right.
                    ' For example, V_12=50 and V_16=40 give ×, while 40 and 40 give ○.
                    ERRCHK(43, OUTCNT) = "EV04038"
                    ERRCHK(107, OUTCNT) = Val(dr("tb1_V_12")).ToString("#,0")
                    ERRCHK(171, OUTCNT) = Val(dr("tb1_V_16")).ToString("#,0")
                    ERRCHK(235, OUTCNT) = If(dr("tb1_V_12") <= dr("tb1_V_16"), "○", "×")
                    ERRCHK(44, OUTCNT) = "EV04039"
                    ERRCHK(108, OUTCNT) = Val(dr("tb1_V_23")).ToString("#,0")
                    ERRCHK(172, OUTCNT) = Val(dr("tb1_V_27")).ToString("#,0")
                    ERRCHK(236, OUTCNT) = If(dr("tb1_V_23") <= dr("tb1_V_27"), "○", "×")
                    ERRCHK(45, OUTCNT) = "EV04040"
                    ERRCHK(109, OUTCNT) = Val(dr("tb1_V_34")).ToString("#,0")
                    ERRCHK(173, OUTCNT) = Val(dr("tb1_V_38")).ToString("#,0")
                    ERRCHK(237, OUTCNT) = If(dr("tb1_V_34") <= dr("tb1_V_38"), "○", "×")
                    ' Slot 46 holds EV04063 and uses equality rather than ≤. From here the slot
                    ' numbers do not follow the check code numbers in order.
                    ERRCHK(46, OUTCNT) = "EV04063"
                    ERRCHK(110, OUTCNT) = Val(dr("tb1_V_49")).ToString("#,0")
                    ERRCHK(174, OUTCNT) = Val(dr("tb1_V_45")).ToString("#,0")
                    ERRCHK(238, OUTCNT) = If(dr("tb1_V_49") = dr("tb1_V_45"), "○", "×")
                    ' V_300 is compared with V_303, a part of the V_301 group, not with V_301
                    ' itself.
                    ERRCHK(47, OUTCNT) = "EV04042"
                    ERRCHK(111, OUTCNT) = Val(dr("tb1_V_300")).ToString("#,0")
                    ERRCHK(175, OUTCNT) = Val(dr("tb1_V_303")).ToString("#,0")
                    ERRCHK(239, OUTCNT) = If(dr("tb1_V_300") <= dr("tb1_V_303"), "○", "×")
                    ERRCHK(48, OUTCNT) = "EV04043"
                    ERRCHK(112, OUTCNT) = Val(dr("tb1_V_56")).ToString("#,0")
                    ERRCHK(176, OUTCNT) = Val(dr("tb1_V_60")).ToString("#,0")
                    ERRCHK(240, OUTCNT) = If(dr("tb1_V_56") <= dr("tb1_V_60"), "○", "×")
                    ERRCHK(49, OUTCNT) = "EV04044"
                    ERRCHK(113, OUTCNT) = Val(dr("tb1_V_67")).ToString("#,0")
                    ERRCHK(177, OUTCNT) = Val(dr("tb1_V_71")).ToString("#,0")
                    ERRCHK(241, OUTCNT) = If(dr("tb1_V_67") <= dr("tb1_V_71"), "○", "×")
                    ' This is the last check written for each row, which makes slot 242 the
                    ' highest ERRCHK index this method fills.
                    ERRCHK(50, OUTCNT) = "EV04045"
                    ERRCHK(114, OUTCNT) = Val(dr("tb1_V_89")).ToString("#,0")
                    ERRCHK(178, OUTCNT) = Val(dr("tb1_V_93")).ToString("#,0")
                    ERRCHK(242, OUTCNT) = If(dr("tb1_V_89") <= dr("tb1_V_93"), "○", "×")


                Loop

            End If

            ' The reader is disposed on the success path and then set to Nothing, so the Finally
            ' block does not dispose it a second time.
            dr.Dispose()
            dr = Nothing

            ' On success the method returns True. Every failure leaves through the Catch block as
            ' an exception, so False is never returned here.
            Return True

        Catch ex As Exception
            ' The method name is added to the front of the message, and the original exception is
            ' kept as the inner exception so callers can still reach the database or parse error.
            Throw New Exception("別VCHK年64 " & ex.Message, ex)
        Finally
            ' This covers the exception path: if reading or a parse fails, the open reader is
            ' still disposed before the wrapped error is passed up.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If

        End Try

    End Function
#End Region

End Class
End Namespace
