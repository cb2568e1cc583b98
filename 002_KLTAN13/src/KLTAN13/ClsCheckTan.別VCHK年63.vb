' Checks the internal consistency of one benefit table. It reads every 別表V年 row with 区分=3 that
' matches the given NENDO, TCD and HCD, and for each row appends one record to the class-level
' ERRCHK array, advancing the class-level OUTCNT counter. Each check writes a code, a formatted
' left-hand value, a formatted right-hand value and a ○/× verdict into fixed row slots of that
' record. Callers must keep OUTCNT and ERRCHK in step, because records from earlier calls are
' preserved and new ones follow them.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class ClsCheckTan
#Region "別表VC関連 年度63"
    ''' <summary>
    ''' Returns True once every matching row has been written into ERRCHK. A query with no matching
    ''' rows adds nothing and still returns True; any failure is rethrown instead of returning
    ''' False.
    ''' </summary>
    Public Function 別VCHK年63(ByVal gﾈﾝﾄﾞ As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer) As Boolean
        ' Starts as Nothing so the Finally block can tell whether a reader was ever opened.
        Dim dataReader As OdbcDataReader = Nothing
        Dim strSQL As String
        Dim hNendo As DateTime
        Dim sNendo As String

        strSQL = ""
        ' Every column gets a tb1_ alias, and the reads below use only those aliases, so a column
        ' renamed here must also be renamed in the loop.
        strSQL = "SELECT "
        strSQL += " tb1.NENDO   As tb1_NENDO"
        strSQL += ", tb1.TCD   As tb1_TCD"
        strSQL += ", tb1.HCD   As tb1_HCD"
        strSQL += ", tb1.V_14 As tb1_V_14"
        strSQL += ", tb1.V_15 As tb1_V_15"
        strSQL += ", tb1.V_16 As tb1_V_16"
        strSQL += ", tb1.V_17 As tb1_V_17"
        strSQL += ", tb1.V_25 As tb1_V_25"
        strSQL += ", tb1.V_26 As tb1_V_26"
        strSQL += ", tb1.V_27 As tb1_V_27"
        strSQL += ", tb1.V_28 As tb1_V_28"
        strSQL += ", tb1.V_36 As tb1_V_36"
        strSQL += ", tb1.V_37 As tb1_V_37"
        strSQL += ", tb1.V_38 As tb1_V_38"
        strSQL += ", tb1.V_39 As tb1_V_39"
        strSQL += ", tb1.V_47 As tb1_V_47"
        strSQL += ", tb1.V_48 As tb1_V_48"
        strSQL += ", tb1.V_49 As tb1_V_49"
        strSQL += ", tb1.V_50 As tb1_V_50"
        strSQL += ", tb1.V_301 As tb1_V_301"
        strSQL += ", tb1.V_302 As tb1_V_302"
        strSQL += ", tb1.V_303 As tb1_V_303"
        strSQL += ", tb1.V_305 As tb1_V_305"
        strSQL += ", tb1.V_91 As tb1_V_91"
        strSQL += ", tb1.V_92 As tb1_V_92"
        strSQL += ", tb1.V_93 As tb1_V_93"
        strSQL += ", tb1.V_94 As tb1_V_94"
        strSQL += ", tb1.V_12 As tb1_V_12"
        strSQL += ", tb1.V_23 As tb1_V_23"
        strSQL += ", tb1.V_34 As tb1_V_34"
        strSQL += ", tb1.V_45 As tb1_V_45"
        strSQL += ", tb1.V_300 As tb1_V_300"
        strSQL += ", tb1.V_89 As tb1_V_89"
        strSQL += ", tb1.V_62A As tb1_V_62A"
        strSQL += ", tb1.V_63A As tb1_V_63A"
        strSQL += ", tb1.V_64A As tb1_V_64A"
        strSQL += ", tb1.V_65A As tb1_V_65A"
        strSQL += ", tb1.V_61A As tb1_V_61A"
        strSQL += " FROM 別表V年 As tb1 "
        ' NENDO is quoted with embedded single quotes doubled, while TCD and HCD are Integers
        ' concatenated as bare numbers; the fixed 区分=3 matches the 3 stored in row 5 of each
        ' record.
        strSQL += " where tb1.NENDO='" & Replace(gﾈﾝﾄﾞ, "'", "''") & "'"
        strSQL += " AND tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & ""
        strSQL += " AND tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & ""
        strSQL += " AND tb1.区分=3 "

        別VCHK年63 = False
        Try
            dataReader = dbj.ExecuteSql2(strSQL)
            ' With no rows the loop is skipped and OUTCNT is left unchanged.
            If dataReader.HasRows = True Then
                Do While dataReader.Read()
                    sNendo = DateTime.Parse(dataReader("tb1_NENDO")).ToString("yyyy/MM/dd")
                    hNendo = DateTime.Parse(sNendo)
                    ' OUTCNT is incremented before the resize, so when it starts at 0 the first
                    ' record lands at index 1 and index 0 of the second dimension is never written
                    ' here.
                    OUTCNT = OUTCNT + 1
                    ' ReDim Preserve can only grow the last dimension, which is why the record
                    ' index is the second dimension and the slot rows stay fixed at 0 to 400.
                    ReDim Preserve ERRCHK(400, OUTCNT)
                    ' NENDO is normalised to yyyy/MM/dd; a value DateTime.Parse cannot read throws
                    ' and ends the whole call.
                    ERRCHK(0, OUTCNT) = DateTime.Parse(dataReader("tb1_NENDO")).ToString("yyyy/MM/dd")
                    ' Slots 0, 2, 3, 4 and 5 hold the record header: date, TCD, HCD, table label
                    ' and the 区分 value; slots 1 and 6 are not set here.
                    ERRCHK(2, OUTCNT) = dataReader("tb1_TCD")
                    ERRCHK(3, OUTCNT) = dataReader("tb1_HCD")
                    ERRCHK(4, OUTCNT) = "給付別表Ｖ表（３）"
                    ERRCHK(5, OUTCNT) = 3
                    ' Each check uses four slots spaced 64 apart: code at r, left value at r+64,
                    ' right value at r+128 and verdict at r+192. EV03002, for example, uses slots
                    ' 7, 71, 135 and 199.
                    ERRCHK(7, OUTCNT) = "EV03002"
                    ERRCHK(71, OUTCNT) = Val(dataReader("tb1_V_14")).ToString("#,0")
                    ' The three fields are added as reader values before Val formats the sum.
                    ' Example: V_15=100, V_16=50, V_17=30 gives "180", and the verdict in 199 is ○
                    ' only when V_14 is exactly 180.
                    ERRCHK(135, OUTCNT) = Val(dataReader("tb1_V_15") + dataReader("tb1_V_16") + dataReader("tb1_V_17")).ToString("#,0")
                    ERRCHK(199, OUTCNT) = If(dataReader("tb1_V_14") = dataReader("tb1_V_15") + dataReader("tb1_V_16") + dataReader("tb1_V_17"), "○", "×")
                    ERRCHK(8, OUTCNT) = "EV03003"
                    ERRCHK(72, OUTCNT) = Val(dataReader("tb1_V_25")).ToString("#,0")
                    ERRCHK(136, OUTCNT) = Val(dataReader("tb1_V_26") + dataReader("tb1_V_27") + dataReader("tb1_V_28")).ToString("#,0")
                    ERRCHK(200, OUTCNT) = If(dataReader("tb1_V_25") = dataReader("tb1_V_26") + dataReader("tb1_V_27") + dataReader("tb1_V_28"), "○", "×")
                    ERRCHK(9, OUTCNT) = "EV03004"
                    ERRCHK(73, OUTCNT) = Val(dataReader("tb1_V_36")).ToString("#,0")
                    ERRCHK(137, OUTCNT) = Val(dataReader("tb1_V_37") + dataReader("tb1_V_38") + dataReader("tb1_V_39")).ToString("#,0")
                    ERRCHK(201, OUTCNT) = If(dataReader("tb1_V_36") = dataReader("tb1_V_37") + dataReader("tb1_V_38") + dataReader("tb1_V_39"), "○", "×")
                    ERRCHK(10, OUTCNT) = "EV03005"
                    ERRCHK(74, OUTCNT) = Val(dataReader("tb1_V_47")).ToString("#,0")
                    ERRCHK(138, OUTCNT) = Val(dataReader("tb1_V_48") + dataReader("tb1_V_49") + dataReader("tb1_V_50")).ToString("#,0")
                    ERRCHK(202, OUTCNT) = If(dataReader("tb1_V_47") = dataReader("tb1_V_48") + dataReader("tb1_V_49") + dataReader("tb1_V_50"), "○", "×")
                    ERRCHK(11, OUTCNT) = "EV03006"
                    ERRCHK(75, OUTCNT) = Val(dataReader("tb1_V_301")).ToString("#,0")
                    ERRCHK(139, OUTCNT) = Val(dataReader("tb1_V_302") + dataReader("tb1_V_303") + dataReader("tb1_V_305")).ToString("#,0")
                    ERRCHK(203, OUTCNT) = If(dataReader("tb1_V_301") = dataReader("tb1_V_302") + dataReader("tb1_V_303") + dataReader("tb1_V_305"), "○", "×")
                    ' Up to EV03045 the slot is the code's last two digits plus 5, e.g. EV03009
                    ' goes to 14, so slots 12 and 13 are left empty here.
                    ERRCHK(14, OUTCNT) = "EV03009"
                    ERRCHK(78, OUTCNT) = Val(dataReader("tb1_V_91")).ToString("#,0")
                    ERRCHK(142, OUTCNT) = Val(dataReader("tb1_V_92") + dataReader("tb1_V_93") + dataReader("tb1_V_94")).ToString("#,0")
                    ERRCHK(206, OUTCNT) = If(dataReader("tb1_V_91") = dataReader("tb1_V_92") + dataReader("tb1_V_93") + dataReader("tb1_V_94"), "○", "×")
                    ERRCHK(18, OUTCNT) = "EV03013"
                    ERRCHK(82, OUTCNT) = Val(dataReader("tb1_V_15")).ToString("#,0")
                    ' The threshold is 70% of V_14, passed through Decimal.Parse and truncated
                    ' toward zero. Example: V_14=1,001 gives 700.7, shown as 700, so V_15 must be
                    ' at least 700 for ○.
                    ERRCHK(146, OUTCNT) = Math.Truncate(Decimal.Parse(dataReader("tb1_V_14") * 0.7)).ToString("#,0")
                    ERRCHK(210, OUTCNT) = If(dataReader("tb1_V_15") >= Math.Truncate(Decimal.Parse(dataReader("tb1_V_14") * 0.7)), "○", "×")
                    ERRCHK(19, OUTCNT) = "EV03014"
                    ERRCHK(83, OUTCNT) = Val(dataReader("tb1_V_26")).ToString("#,0")
                    ERRCHK(147, OUTCNT) = Math.Truncate(Decimal.Parse(dataReader("tb1_V_25") * 0.7)).ToString("#,0")
                    ERRCHK(211, OUTCNT) = If(dataReader("tb1_V_26") >= Math.Truncate(Decimal.Parse(dataReader("tb1_V_25") * 0.7)), "○", "×")
                    ERRCHK(20, OUTCNT) = "EV03015"
                    ERRCHK(84, OUTCNT) = Val(dataReader("tb1_V_37")).ToString("#,0")
                    ERRCHK(148, OUTCNT) = Math.Truncate(Decimal.Parse(dataReader("tb1_V_36") * 0.7)).ToString("#,0")
                    ERRCHK(212, OUTCNT) = If(dataReader("tb1_V_37") >= Math.Truncate(Decimal.Parse(dataReader("tb1_V_36") * 0.7)), "○", "×")
                    ERRCHK(21, OUTCNT) = "EV03016"
                    ERRCHK(85, OUTCNT) = Val(dataReader("tb1_V_48")).ToString("#,0")
                    ERRCHK(149, OUTCNT) = Math.Truncate(Decimal.Parse(dataReader("tb1_V_47") * 0.7)).ToString("#,0")
                    ERRCHK(213, OUTCNT) = If(dataReader("tb1_V_48") >= Math.Truncate(Decimal.Parse(dataReader("tb1_V_47") * 0.7)), "○", "×")
                    ERRCHK(22, OUTCNT) = "EV03017"
                    ERRCHK(86, OUTCNT) = Val(dataReader("tb1_V_302")).ToString("#,0")
                    ERRCHK(150, OUTCNT) = Math.Truncate(Decimal.Parse(dataReader("tb1_V_301") * 0.7)).ToString("#,0")
                    ERRCHK(214, OUTCNT) = If(dataReader("tb1_V_302") >= Math.Truncate(Decimal.Parse(dataReader("tb1_V_301") * 0.7)), "○", "×")
                    ERRCHK(25, OUTCNT) = "EV03020"
                    ERRCHK(89, OUTCNT) = Val(dataReader("tb1_V_92")).ToString("#,0")
                    ERRCHK(153, OUTCNT) = Math.Truncate(Decimal.Parse(dataReader("tb1_V_91") * 0.7)).ToString("#,0")
                    ERRCHK(217, OUTCNT) = If(dataReader("tb1_V_92") >= Math.Truncate(Decimal.Parse(dataReader("tb1_V_91") * 0.7)), "○", "×")
                    ' These checks compare two fields directly and pass when the left field does
                    ' not exceed the right one.
                    ERRCHK(43, OUTCNT) = "EV03038"
                    ERRCHK(107, OUTCNT) = Val(dataReader("tb1_V_12")).ToString("#,0")
                    ERRCHK(171, OUTCNT) = Val(dataReader("tb1_V_16")).ToString("#,0")
                    ERRCHK(235, OUTCNT) = If(dataReader("tb1_V_12") <= dataReader("tb1_V_16"), "○", "×")
                    ERRCHK(44, OUTCNT) = "EV03039"
                    ERRCHK(108, OUTCNT) = Val(dataReader("tb1_V_23")).ToString("#,0")
                    ERRCHK(172, OUTCNT) = Val(dataReader("tb1_V_27")).ToString("#,0")
                    ERRCHK(236, OUTCNT) = If(dataReader("tb1_V_23") <= dataReader("tb1_V_27"), "○", "×")
                    ERRCHK(45, OUTCNT) = "EV03040"
                    ERRCHK(109, OUTCNT) = Val(dataReader("tb1_V_34")).ToString("#,0")
                    ERRCHK(173, OUTCNT) = Val(dataReader("tb1_V_38")).ToString("#,0")
                    ERRCHK(237, OUTCNT) = If(dataReader("tb1_V_34") <= dataReader("tb1_V_38"), "○", "×")
                    ' EV03063 sits in slot 46, out of numeric order, and unlike its neighbours it
                    ' passes only on exact equality of V_49 and V_45.
                    ERRCHK(46, OUTCNT) = "EV03063"
                    ERRCHK(110, OUTCNT) = Val(dataReader("tb1_V_49")).ToString("#,0")
                    ERRCHK(174, OUTCNT) = Val(dataReader("tb1_V_45")).ToString("#,0")
                    ERRCHK(238, OUTCNT) = If(dataReader("tb1_V_49") = dataReader("tb1_V_45"), "○", "×")
                    ERRCHK(47, OUTCNT) = "EV03042"
                    ERRCHK(111, OUTCNT) = Val(dataReader("tb1_V_300")).ToString("#,0")
                    ERRCHK(175, OUTCNT) = Val(dataReader("tb1_V_303")).ToString("#,0")
                    ERRCHK(239, OUTCNT) = If(dataReader("tb1_V_300") <= dataReader("tb1_V_303"), "○", "×")
                    ERRCHK(50, OUTCNT) = "EV03045"
                    ERRCHK(114, OUTCNT) = Val(dataReader("tb1_V_89")).ToString("#,0")
                    ERRCHK(178, OUTCNT) = Val(dataReader("tb1_V_93")).ToString("#,0")
                    ERRCHK(242, OUTCNT) = If(dataReader("tb1_V_89") <= dataReader("tb1_V_93"), "○", "×")
                    ' EV03060 to EV03062 occupy slots 53 to 55 and repeat the sum, 70% and
                    ' not-greater patterns for the A-suffixed columns.
                    ERRCHK(53, OUTCNT) = "EV03060"
                    ERRCHK(117, OUTCNT) = Val(dataReader("tb1_V_62A")).ToString("#,0")
                    ERRCHK(181, OUTCNT) = Val(dataReader("tb1_V_63A") + dataReader("tb1_V_64A") + dataReader("tb1_V_65A")).ToString("#,0")
                    ERRCHK(245, OUTCNT) = If(dataReader("tb1_V_62A") = dataReader("tb1_V_63A") + dataReader("tb1_V_64A") + dataReader("tb1_V_65A"), "○", "×")
                    ERRCHK(54, OUTCNT) = "EV03061"
                    ERRCHK(118, OUTCNT) = Val(dataReader("tb1_V_63A")).ToString("#,0")
                    ERRCHK(182, OUTCNT) = Math.Truncate(Decimal.Parse(dataReader("tb1_V_62A") * 0.7)).ToString("#,0")
                    ' Unlike the earlier 70% checks, this verdict needs exact equality. Example:
                    ' V_62A=1,001 needs V_63A to be exactly 700; 701 gives ×.
                    ERRCHK(246, OUTCNT) = If(dataReader("tb1_V_63A") = Math.Truncate(Decimal.Parse(dataReader("tb1_V_62A") * 0.7)), "○", "×")
                    ERRCHK(55, OUTCNT) = "EV03062"
                    ERRCHK(119, OUTCNT) = Val(dataReader("tb1_V_61A")).ToString("#,0")
                    ERRCHK(183, OUTCNT) = Val(dataReader("tb1_V_64A")).ToString("#,0")
                    ERRCHK(247, OUTCNT) = If(dataReader("tb1_V_61A") <= dataReader("tb1_V_64A"), "○", "×")
                Loop
            End If
            ' The reader is released and cleared on success so the Finally block does not dispose
            ' it a second time.
            dataReader.Dispose()
            dataReader = Nothing
            別VCHK年63 = True
        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner exception, so callers see a failure as an exception, never as a False result.
            Throw New Exception("別VCHK年63 " & ex.Message, ex)
        Finally
            ' This covers the failure path, where an exception escaped before the explicit dispose
            ' above.
            If dataReader IsNot Nothing Then
                dataReader.Dispose()
            End If
        End Try
    End Function
#End Region
End Class
End Namespace
