' For one year, prefecture code and insurer code, reads each 別表V年 row with 区分=2 and appends one
' record per row to the class-level ERRCHK array, raising OUTCNT each time. Each check fills four
' slots: a code in a slot from 7 to 50, the item's value 64 slots later, the compared value 128
' slots later, and ○ or × 192 slots later. There are three kinds of check: a total must equal the
' sum of three parts, a part must equal 80% of its total with the fraction dropped, and one item
' must not exceed another. Option Strict Off lets the reader's Object values be added, multiplied
' and compared through late binding.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc


Namespace KLTAN13
Partial Public Class ClsCheckTan

    ' グローバル変数

#Region "共通"
    ''' <summary>
    ''' gﾈﾝﾄﾞ is matched as text against NENDO, while the two Integer codes are matched against TCD
    ''' and HCD. It returns True whenever it returns normally, because every failure is rethrown.
    ''' </summary>
    Public Function 別VCHK年52(ByVal gﾈﾝﾄﾞ As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer) As Boolean

        '------------------------------------------------------------------------------------------------
        '   チェック内容 : 葬祭に係る給付別表Ｖ表（２）
        '------------------------------------------------------------------------------------------------

        Dim sqlBase As OdbcDataReader = Nothing
        ' The column list holds only the items the checks below read, each aliased with a tb1_
        ' prefix that the reader lookups use.
        Dim SQL As String = ""

        SQL = "SELECT "

        SQL &= " tb1.NENDO  As tb1_NENDO"
        SQL &= ", tb1.TCD   As tb1_TCD"
        SQL &= ", tb1.HCD   As tb1_HCD"
        SQL &= ", tb1.V_14  As tb1_V_14"
        SQL &= ", tb1.V_15  As tb1_V_15"
        SQL &= ", tb1.V_16  As tb1_V_16"
        SQL &= ", tb1.V_17  As tb1_V_17"
        SQL &= ", tb1.V_25  As tb1_V_25"
        SQL &= ", tb1.V_26  As tb1_V_26"
        SQL &= ", tb1.V_27  As tb1_V_27"
        SQL &= ", tb1.V_28  As tb1_V_28"
        SQL &= ", tb1.V_36  As tb1_V_36"
        SQL &= ", tb1.V_37  As tb1_V_37"
        SQL &= ", tb1.V_38  As tb1_V_38"
        SQL &= ", tb1.V_39  As tb1_V_39"
        SQL &= ", tb1.V_47  As tb1_V_47"
        SQL &= ", tb1.V_48  As tb1_V_48"
        SQL &= ", tb1.V_49  As tb1_V_49"
        SQL &= ", tb1.V_50  As tb1_V_50"
        SQL &= ", tb1.V_301 As tb1_V_301"
        SQL &= ", tb1.V_302 As tb1_V_302"
        SQL &= ", tb1.V_303 As tb1_V_303"
        SQL &= ", tb1.V_305 As tb1_V_305"
        SQL &= ", tb1.V_91  As tb1_V_91"
        SQL &= ", tb1.V_92  As tb1_V_92"
        SQL &= ", tb1.V_93  As tb1_V_93"
        SQL &= ", tb1.V_94  As tb1_V_94"
        SQL &= ", tb1.V_12  As tb1_V_12"
        SQL &= ", tb1.V_23  As tb1_V_23"
        SQL &= ", tb1.V_34  As tb1_V_34"
        SQL &= ", tb1.V_45  As tb1_V_45"
        SQL &= ", tb1.V_300 As tb1_V_300"
        SQL &= ", tb1.V_89  As tb1_V_89"

        SQL &= " FROM 別表V年 As tb1 "
        ' Single quotes in the year are doubled before it is put inside quotes. The two codes are
        ' Integers and are joined in without quotes. 区分 is fixed at 2.
        SQL &= " where tb1.NENDO='" & Replace(gﾈﾝﾄﾞ, "'", "''") & "' AND tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " AND tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " AND tb1.区分=2 "

        Dim returnCode As Boolean = False

        Try


            sqlBase = dbj.ExecuteSql2(SQL)

            ' With no matching rows nothing is appended, OUTCNT stays unchanged, and the function
            ' still returns True.
            If sqlBase.HasRows Then

                Do While sqlBase.Read()

                    ' NENDO is parsed, formatted as a date only and parsed again, so any time part
                    ' is dropped. This value is used only by the EV02041 date branch.
                    Dim tmpNENDO As Date = Date.Parse(Date.Parse(sqlBase("tb1_NENDO")).ToString("yyyy/MM/dd"))

                    ' OUTCNT is raised before the ReDim, so the new record goes at index OUTCNT.
                    ' ReDim Preserve can resize only the last dimension, which is why records run
                    ' along the second index and the first stays at 400.
                    OUTCNT += 1
                    ReDim Preserve ERRCHK(400, OUTCNT)                     '存在する時
                    ' Slots 0 to 5 hold the row's identity: date text, prefecture, insurer, table
                    ' label and 2, the same value as the 区分 filter.
                    ERRCHK(0, OUTCNT) = Date.Parse(sqlBase("tb1_NENDO")).ToString("yyyy/MM/dd")
                    ERRCHK(2, OUTCNT) = sqlBase("tb1_TCD")
                    ERRCHK(3, OUTCNT) = sqlBase("tb1_HCD")
                    ERRCHK(4, OUTCNT) = "給付別表Ｖ表（２）"
                    ERRCHK(5, OUTCNT) = 2

                    '別表Vの場合
                    ERRCHK(7, OUTCNT) = "EV02002"
                    ' Val turns the value into a number and "#,0" adds thousands separators
                    ' without decimals, for example 1234567 becomes "1,234,567".
                    ERRCHK(71, OUTCNT) = Val(sqlBase("tb1_V_14")).ToString("#,0")
                    ' The three parts are added through late binding before Val formats the total.
                    ERRCHK(135, OUTCNT) = Val(sqlBase("tb1_V_15") + sqlBase("tb1_V_16") + sqlBase("tb1_V_17")).ToString("#,0")
                    ' ○ only when the total equals the sum, for example 100 against 50+30+20. The
                    ' slots from 8 to 14 below repeat this pattern for the other item groups.
                    ' Slots 12 and 13 are left unwritten.
                    ERRCHK(199, OUTCNT) = If(sqlBase("tb1_V_14") = (sqlBase("tb1_V_15") + sqlBase("tb1_V_16") + sqlBase("tb1_V_17")), "○", "×")

                    ERRCHK(8, OUTCNT) = "EV02003"
                    ERRCHK(72, OUTCNT) = Val(sqlBase("tb1_V_25")).ToString("#,0")
                    ERRCHK(136, OUTCNT) = Val(sqlBase("tb1_V_26") + sqlBase("tb1_V_27") + sqlBase("tb1_V_28")).ToString("#,0")
                    ERRCHK(200, OUTCNT) = If(sqlBase("tb1_V_25") = (sqlBase("tb1_V_26") + sqlBase("tb1_V_27") + sqlBase("tb1_V_28")), "○", "×")

                    ERRCHK(9, OUTCNT) = "EV02004"
                    ERRCHK(73, OUTCNT) = Val(sqlBase("tb1_V_36")).ToString("#,0")
                    ERRCHK(137, OUTCNT) = Val(sqlBase("tb1_V_37") + sqlBase("tb1_V_38") + sqlBase("tb1_V_39")).ToString("#,0")
                    ERRCHK(201, OUTCNT) = If(sqlBase("tb1_V_36") = (sqlBase("tb1_V_37") + sqlBase("tb1_V_38") + sqlBase("tb1_V_39")), "○", "×")

                    ERRCHK(10, OUTCNT) = "EV02005"
                    ERRCHK(74, OUTCNT) = Val(sqlBase("tb1_V_47")).ToString("#,0")
                    ERRCHK(138, OUTCNT) = Val(sqlBase("tb1_V_48") + sqlBase("tb1_V_49") + sqlBase("tb1_V_50")).ToString("#,0")
                    ERRCHK(202, OUTCNT) = If(sqlBase("tb1_V_47") = (sqlBase("tb1_V_48") + sqlBase("tb1_V_49") + sqlBase("tb1_V_50")), "○", "×")

                    ERRCHK(11, OUTCNT) = "EV02006"
                    ERRCHK(75, OUTCNT) = Val(sqlBase("tb1_V_301")).ToString("#,0")
                    ERRCHK(139, OUTCNT) = Val(sqlBase("tb1_V_302") + sqlBase("tb1_V_303") + sqlBase("tb1_V_305")).ToString("#,0")
                    ERRCHK(203, OUTCNT) = If(sqlBase("tb1_V_301") = (sqlBase("tb1_V_302") + sqlBase("tb1_V_303") + sqlBase("tb1_V_305")), "○", "×")

                    ERRCHK(14, OUTCNT) = "EV02009"
                    ERRCHK(78, OUTCNT) = Val(sqlBase("tb1_V_91")).ToString("#,0")
                    ERRCHK(142, OUTCNT) = Val(sqlBase("tb1_V_92") + sqlBase("tb1_V_93") + sqlBase("tb1_V_94")).ToString("#,0")
                    ERRCHK(206, OUTCNT) = If(sqlBase("tb1_V_91") = (sqlBase("tb1_V_92") + sqlBase("tb1_V_93") + sqlBase("tb1_V_94")), "○", "×")

                    ERRCHK(18, OUTCNT) = "EV02050"
                    ERRCHK(82, OUTCNT) = Val(sqlBase("tb1_V_15")).ToString("#,0")
                    ' The product is a Double that Decimal.Parse converts, and Math.Truncate then
                    ' drops the fraction. For example 1001 × 0.8 = 800.8 gives 800, and 1005 gives
                    ' 804.
                    ERRCHK(146, OUTCNT) = Math.Truncate(Decimal.Parse(sqlBase("tb1_V_14") * 0.8)).ToString("#,0")
                    ' ○ only when the part exactly equals the truncated 80% value, so 801 against
                    ' a total of 1001 gives ×. Codes EV02051 to EV02055 apply the same rule to the
                    ' other groups.
                    ERRCHK(210, OUTCNT) = If(sqlBase("tb1_V_15") = Math.Truncate(Decimal.Parse(sqlBase("tb1_V_14") * 0.8)), "○", "×")

                    ERRCHK(19, OUTCNT) = "EV02051"
                    ERRCHK(83, OUTCNT) = Val(sqlBase("tb1_V_26")).ToString("#,0")
                    ERRCHK(147, OUTCNT) = Math.Truncate(Decimal.Parse(sqlBase("tb1_V_25") * 0.8)).ToString("#,0")
                    ERRCHK(211, OUTCNT) = If(sqlBase("tb1_V_26") = Math.Truncate(Decimal.Parse(sqlBase("tb1_V_25") * 0.8)), "○", "×")

                    ERRCHK(20, OUTCNT) = "EV02052"
                    ERRCHK(84, OUTCNT) = Val(sqlBase("tb1_V_37")).ToString("#,0")
                    ERRCHK(148, OUTCNT) = Math.Truncate(Decimal.Parse(sqlBase("tb1_V_36") * 0.8)).ToString("#,0")
                    ERRCHK(212, OUTCNT) = If(sqlBase("tb1_V_37") = Math.Truncate(Decimal.Parse(sqlBase("tb1_V_36") * 0.8)), "○", "×")

                    ERRCHK(21, OUTCNT) = "EV02053"
                    ERRCHK(85, OUTCNT) = Val(sqlBase("tb1_V_48")).ToString("#,0")
                    ERRCHK(149, OUTCNT) = Math.Truncate(Decimal.Parse(sqlBase("tb1_V_47") * 0.8)).ToString("#,0")
                    ERRCHK(213, OUTCNT) = If(sqlBase("tb1_V_48") = Math.Truncate(Decimal.Parse(sqlBase("tb1_V_47") * 0.8)), "○", "×")

                    ERRCHK(22, OUTCNT) = "EV02054"
                    ERRCHK(86, OUTCNT) = Val(sqlBase("tb1_V_302")).ToString("#,0")
                    ERRCHK(150, OUTCNT) = Math.Truncate(Decimal.Parse(sqlBase("tb1_V_301") * 0.8)).ToString("#,0")
                    ERRCHK(214, OUTCNT) = If(sqlBase("tb1_V_302") = Math.Truncate(Decimal.Parse(sqlBase("tb1_V_301") * 0.8)), "○", "×")

                    ERRCHK(25, OUTCNT) = "EV02055"
                    ERRCHK(89, OUTCNT) = Val(sqlBase("tb1_V_92")).ToString("#,0")
                    ERRCHK(153, OUTCNT) = Math.Truncate(Decimal.Parse(sqlBase("tb1_V_91") * 0.8)).ToString("#,0")
                    ERRCHK(217, OUTCNT) = If(sqlBase("tb1_V_92") = Math.Truncate(Decimal.Parse(sqlBase("tb1_V_91") * 0.8)), "○", "×")

                    ' From here on, each check compares one item with another. ○ means the first
                    ' is less than or equal to the second, for example 3 against 5. Equal values
                    ' also pass.
                    ERRCHK(43, OUTCNT) = "EV02038"
                    ERRCHK(107, OUTCNT) = Val(sqlBase("tb1_V_12")).ToString("#,0")
                    ERRCHK(171, OUTCNT) = Val(sqlBase("tb1_V_16")).ToString("#,0")
                    ERRCHK(235, OUTCNT) = If(sqlBase("tb1_V_12") <= sqlBase("tb1_V_16"), "○", "×")

                    ERRCHK(44, OUTCNT) = "EV02039"
                    ERRCHK(108, OUTCNT) = Val(sqlBase("tb1_V_23")).ToString("#,0")
                    ERRCHK(172, OUTCNT) = Val(sqlBase("tb1_V_27")).ToString("#,0")
                    ERRCHK(236, OUTCNT) = If(sqlBase("tb1_V_23") <= sqlBase("tb1_V_27"), "○", "×")

                    ERRCHK(45, OUTCNT) = "EV02040"
                    ERRCHK(109, OUTCNT) = Val(sqlBase("tb1_V_34")).ToString("#,0")
                    ERRCHK(173, OUTCNT) = Val(sqlBase("tb1_V_38")).ToString("#,0")
                    ERRCHK(237, OUTCNT) = If(sqlBase("tb1_V_34") <= sqlBase("tb1_V_38"), "○", "×")

                    ERRCHK(46, OUTCNT) = "EV02041"
                    ERRCHK(110, OUTCNT) = Val(sqlBase("tb1_V_45")).ToString("#,0")
                    ERRCHK(174, OUTCNT) = Val(sqlBase("tb1_V_49")).ToString("#,0")
                    ' The date and "20110101" are compared as 8-digit strings of the same width,
                    ' so text order matches date order. From 2011/01/01 on, V_45 may be less than
                    ' or equal to V_49. For earlier years, such as 2010/04/01, the two must be
                    ' equal.
                    ERRCHK(238, OUTCNT) = If(tmpNENDO.ToString("yyyyMMdd") >= "20110101",
                                             If(sqlBase("tb1_V_45") <= sqlBase("tb1_V_49"), "○", "×"),
                                             If(sqlBase("tb1_V_45") = sqlBase("tb1_V_49"), "○", "×"))

                    ERRCHK(47, OUTCNT) = "EV02042"
                    ERRCHK(111, OUTCNT) = Val(sqlBase("tb1_V_300")).ToString("#,0")
                    ERRCHK(175, OUTCNT) = Val(sqlBase("tb1_V_303")).ToString("#,0")
                    ERRCHK(239, OUTCNT) = If(sqlBase("tb1_V_300") <= sqlBase("tb1_V_303"), "○", "×")

                    ERRCHK(50, OUTCNT) = "EV02045"
                    ERRCHK(114, OUTCNT) = Val(sqlBase("tb1_V_89")).ToString("#,0")
                    ERRCHK(178, OUTCNT) = Val(sqlBase("tb1_V_93")).ToString("#,0")
                    ERRCHK(242, OUTCNT) = If(sqlBase("tb1_V_89") <= sqlBase("tb1_V_93"), "○", "×")

                Loop

            End If

            ' The reader is closed and cleared here, so the Finally block does not dispose it a
            ' second time on the normal path.
            sqlBase.Dispose()
            sqlBase = Nothing
            ' This line is reached only after every row has been read without an exception.
            returnCode = True

        Catch ex As Exception
            ' The function name is put in front of the message and the original exception is kept
            ' as the inner one, so callers see the failure rather than a False result.
            Throw New Exception("別VCHK年52 " & ex.Message, ex)
        Finally
            ' On the error path the reader may still be open. It is disposed here before the
            ' exception leaves the function.
            If sqlBase IsNot Nothing Then
                sqlBase.Dispose()
            End If
        End Try
        ' Any records added before a failure remain in ERRCHK and OUTCNT even when the exception
        ' is thrown.
        Return returnCode
    End Function
#End Region

End Class
End Namespace
