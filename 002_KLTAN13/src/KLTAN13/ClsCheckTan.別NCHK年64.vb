' Checks one year's rows of the 別表N年 table for a single prefecture code and insurer code, and
' appends one result column per row to the shared ERRCHK array, advancing the shared OUTCNT
' counter. Each row gets header values in slots 0–5, then two groups of checks. The first group
' tests that a total equals the sum of its three parts; the second tests that a part is at least
' 28% of its total. Each check fills four slots spaced 64 apart: the code, the left value, the
' right value and a ○/× mark. Option Strict Off lets the reader fields be added and compared
' late-bound.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.Math
Imports Microsoft.VisualBasic.DateAndTime

Namespace KLTAN13
Partial Public Class ClsCheckTan

#Region "給付別表Ｎ"
    ''' <summary>
    ''' The year is embedded as a quoted SQL string; the two codes are integers appended as digits,
    ''' so they need no quoting.
    ''' </summary>
    Public Function 別NCHK年64(ByVal gﾈﾝﾄﾞ As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer) As Boolean

        ' ----- 実行時の初期処理
        Dim RecA As System.Data.Odbc.OdbcDataReader = Nothing
        Dim SQL As String = ""

        ' Every column gets a tb1_ alias so the reader can fetch it by name with the RecA! syntax
        ' below.
        SQL = "SELECT "
        SQL &= " tb1.NENDO  As tb1_NENDO"
        SQL &= ", tb1.TCD   As tb1_TCD"
        SQL &= ", tb1.HCD   As tb1_HCD"

        SQL &= ", tb1.N_12 As tb1_N_12"
        SQL &= ", tb1.N_13 As tb1_N_13"
        SQL &= ", tb1.N_14 As tb1_N_14"
        SQL &= ", tb1.N_15 As tb1_N_15"

        SQL &= ", tb1.N_22 As tb1_N_22"
        SQL &= ", tb1.N_23 As tb1_N_23"
        SQL &= ", tb1.N_24 As tb1_N_24"
        SQL &= ", tb1.N_25 As tb1_N_25"

        SQL &= ", tb1.N_32 As tb1_N_32"
        SQL &= ", tb1.N_33 As tb1_N_33"
        SQL &= ", tb1.N_34 As tb1_N_34"
        SQL &= ", tb1.N_35 As tb1_N_35"

        SQL &= ", tb1.N_42 As tb1_N_42"
        SQL &= ", tb1.N_43 As tb1_N_43"
        SQL &= ", tb1.N_44 As tb1_N_44"
        SQL &= ", tb1.N_45 As tb1_N_45"

        SQL &= ", tb1.N_102 As tb1_N_102"
        SQL &= ", tb1.N_103 As tb1_N_103"
        SQL &= ", tb1.N_104 As tb1_N_104"
        SQL &= ", tb1.N_105 As tb1_N_105"

        SQL &= ", tb1.N_62 As tb1_N_62"
        SQL &= ", tb1.N_63 As tb1_N_63"
        SQL &= ", tb1.N_64 As tb1_N_64"
        SQL &= ", tb1.N_65 As tb1_N_65"

        SQL &= ", tb1.N_82 As tb1_N_82"
        SQL &= ", tb1.N_83 As tb1_N_83"
        SQL &= ", tb1.N_84 As tb1_N_84"
        SQL &= ", tb1.N_85 As tb1_N_85"

        SQL &= ", tb1.N_112 As tb1_N_112"
        SQL &= ", tb1.N_113 As tb1_N_113"
        SQL &= ", tb1.N_114 As tb1_N_114"
        SQL &= ", tb1.N_115 As tb1_N_115"

        ' N_53 and N_52 appear in no sum check; only the EN04227 ratio check uses them.
        SQL &= ", tb1.N_53 As tb1_N_53"
        SQL &= ", tb1.N_52 As tb1_N_52"

        SQL &= " FROM 別表N年 As tb1 "

        SQL &= " where"
        ' Doubling single quotes keeps the whole year text inside one SQL string literal.
        SQL &= " tb1.NENDO='" & Replace(gﾈﾝﾄﾞ, "'", "''") & "'"
        SQL &= " AND tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString
        SQL &= " AND tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString
        ' Only rows with 区分 4 are read, matching the "（４）" label written into slot 4.
        SQL &= " AND tb1.区分=4 "

        Dim ret As Boolean = False
        Try

            RecA = dbj.ExecuteSql2(SQL)

            ' When no row matches, nothing is appended, OUTCNT is unchanged and the method still
            ' returns True.
            If RecA.HasRows Then
                While RecA.Read

                    Dim hNendo As Date = CDate(RecA!tb1_NENDO)
                    OUTCNT = OUTCNT + 1
                    ' ReDim Preserve can only grow the last dimension, so each record is a column
                    ' and slots 0–400 are fixed. For example, OUTCNT 5 becomes 6 and the array
                    ' grows to (400, 6). Columns already filled by earlier calls are kept.
                    ReDim Preserve ERRCHK(400, OUTCNT)

                    ' The year value is re-parsed and written as yyyy/MM/dd text for display.
                    ERRCHK(0, OUTCNT) = DateTime.Parse(RecA!tb1_NENDO).ToString("yyyy/MM/dd")
                    ERRCHK(2, OUTCNT) = RecA!tb1_TCD
                    ERRCHK(3, OUTCNT) = RecA!tb1_HCD
                    ERRCHK(4, OUTCNT) = "給付別表Ｎ表（４）"
                    ERRCHK(5, OUTCNT) = 9

                    '１．１
                    ERRCHK(7, OUTCNT) = "EN04002"
                    ' Check codes sit in slots 7 to 15 and their left values 64 slots higher. Val
                    ' makes a Double, and "#,0" gives grouped digits with no decimals, so 1234567
                    ' becomes "1,234,567".
                    ERRCHK(71, OUTCNT) = (Val(RecA!tb1_N_12)).ToString("#,0")
                    ERRCHK(135, OUTCNT) = (Val(RecA!tb1_N_13 + RecA!tb1_N_14 + RecA!tb1_N_15)).ToString("#,0")
                    ' ○ only when the total equals the three parts exactly. For example, N_12 =
                    ' 100 with parts 50 + 30 + 20 gives ○, and parts summing to 99 give ×.
                    ERRCHK(199, OUTCNT) = If(RecA!tb1_N_12 = (RecA!tb1_N_13 + RecA!tb1_N_14 + RecA!tb1_N_15), "○", "×")
                    '１．２
                    ERRCHK(8, OUTCNT) = "EN04003"
                    ERRCHK(72, OUTCNT) = (Val(RecA!tb1_N_22)).ToString("#,0")
                    ERRCHK(136, OUTCNT) = (Val(RecA!tb1_N_23 + RecA!tb1_N_24 + RecA!tb1_N_25)).ToString("#,0")
                    ERRCHK(200, OUTCNT) = If(RecA!tb1_N_22 = (RecA!tb1_N_23 + RecA!tb1_N_24 + RecA!tb1_N_25), "○", "×")
                    '１．３
                    ERRCHK(9, OUTCNT) = "EN04004"
                    ERRCHK(73, OUTCNT) = (Val(RecA!tb1_N_32)).ToString("#,0")
                    ERRCHK(137, OUTCNT) = (Val(RecA!tb1_N_33 + RecA!tb1_N_34 + RecA!tb1_N_35)).ToString("#,0")
                    ERRCHK(201, OUTCNT) = If(RecA!tb1_N_32 = (RecA!tb1_N_33 + RecA!tb1_N_34 + RecA!tb1_N_35), "○", "×")

                    '１．２
                    ERRCHK(10, OUTCNT) = "EN04005"
                    ERRCHK(74, OUTCNT) = (Val(RecA!tb1_N_42)).ToString("#,0")
                    ERRCHK(138, OUTCNT) = (Val(RecA!tb1_N_43 + RecA!tb1_N_44 + RecA!tb1_N_45)).ToString("#,0")
                    ERRCHK(202, OUTCNT) = If(RecA!tb1_N_42 = (RecA!tb1_N_43 + RecA!tb1_N_44 + RecA!tb1_N_45), "○", "×")

                    '１．１
                    ERRCHK(11, OUTCNT) = "EN04006"
                    ERRCHK(75, OUTCNT) = (Val(RecA!tb1_N_102)).ToString("#,0")
                    ERRCHK(139, OUTCNT) = (Val(RecA!tb1_N_103 + RecA!tb1_N_104 + RecA!tb1_N_105)).ToString("#,0")
                    ERRCHK(203, OUTCNT) = If(RecA!tb1_N_102 = (RecA!tb1_N_103 + RecA!tb1_N_104 + RecA!tb1_N_105), "○", "×")

                    '１．１
                    ERRCHK(13, OUTCNT) = "EN04008"
                    ' Slot 12 and its partner slots 76, 140 and 204 are not written by this
                    ' method.
                    ERRCHK(77, OUTCNT) = (Val(RecA!tb1_N_62)).ToString("#,0")
                    ERRCHK(141, OUTCNT) = (Val(RecA!tb1_N_63 + RecA!tb1_N_64 + RecA!tb1_N_65)).ToString("#,0")
                    ERRCHK(205, OUTCNT) = If(RecA!tb1_N_62 = (RecA!tb1_N_63 + RecA!tb1_N_64 + RecA!tb1_N_65), "○", "×")
                    '１．２
                    ERRCHK(14, OUTCNT) = "EN04009"
                    ERRCHK(78, OUTCNT) = (Val(RecA!tb1_N_82)).ToString("#,0")
                    ERRCHK(142, OUTCNT) = (Val(RecA!tb1_N_83 + RecA!tb1_N_84 + RecA!tb1_N_85)).ToString("#,0")
                    ERRCHK(206, OUTCNT) = If(RecA!tb1_N_82 = (RecA!tb1_N_83 + RecA!tb1_N_84 + RecA!tb1_N_85), "○", "×")
                    '１．３

                    ERRCHK(15, OUTCNT) = "EN04010"
                    ERRCHK(79, OUTCNT) = (Val(RecA!tb1_N_112)).ToString("#,0")
                    ERRCHK(143, OUTCNT) = (Val(RecA!tb1_N_113 + RecA!tb1_N_114 + RecA!tb1_N_115)).ToString("#,0")
                    ERRCHK(207, OUTCNT) = If(RecA!tb1_N_112 = (RecA!tb1_N_113 + RecA!tb1_N_114 + RecA!tb1_N_115), "○", "×")

                    ' The second group uses slots 27 to 36, with 34 and 35 unused here. Partner
                    ' slots are again 64, 128 and 192 higher.
                    ERRCHK(27, OUTCNT) = "EN04222"
                    ERRCHK(91, OUTCNT) = (Val(RecA!tb1_N_13)).ToString("#,0")
                    ' The total times 0.28 is converted to text, parsed as Decimal and truncated
                    ' toward zero. For example, N_12 = 1003 gives 280.84 and then 280, and N_12 =
                    ' 1000 gives exactly 280.
                    ERRCHK(155, OUTCNT) = (Truncate(Decimal.Parse(CStr(RecA!tb1_N_12 * 0.28)))).ToString("#,0")
                    ' ○ when the part reaches the truncated threshold. N_13 = 280 against N_12 =
                    ' 1003 passes, and 279 fails.
                    ERRCHK(219, OUTCNT) = If(RecA!tb1_N_13 >= (Truncate(Decimal.Parse(CStr(RecA!tb1_N_12 * 0.28)))), "○", "×")

                    ERRCHK(28, OUTCNT) = "EN04223"
                    ERRCHK(92, OUTCNT) = (Val(RecA!tb1_N_23)).ToString("#,0")
                    ERRCHK(156, OUTCNT) = (Truncate(Decimal.Parse(CStr(RecA!tb1_N_22 * 0.28)))).ToString("#,0")
                    ERRCHK(220, OUTCNT) = If(RecA!tb1_N_23 >= (Truncate(Decimal.Parse(CStr(RecA!tb1_N_22 * 0.28)))), "○", "×")

                    ERRCHK(29, OUTCNT) = "EN04224"
                    ERRCHK(93, OUTCNT) = (Val(RecA!tb1_N_33)).ToString("#,0")
                    ERRCHK(157, OUTCNT) = (Truncate(Decimal.Parse(CStr(RecA!tb1_N_32 * 0.28)))).ToString("#,0")
                    ERRCHK(221, OUTCNT) = If(RecA!tb1_N_33 >= (Truncate(Decimal.Parse(CStr(RecA!tb1_N_32 * 0.28)))), "○", "×")

                    ERRCHK(30, OUTCNT) = "EN04225"
                    ERRCHK(94, OUTCNT) = (Val(RecA!tb1_N_43)).ToString("#,0")
                    ERRCHK(158, OUTCNT) = (Truncate(Decimal.Parse(CStr(RecA!tb1_N_42 * 0.28)))).ToString("#,0")
                    ERRCHK(222, OUTCNT) = If(RecA!tb1_N_43 >= (Truncate(Decimal.Parse(CStr(RecA!tb1_N_42 * 0.28)))), "○", "×")


                    ERRCHK(31, OUTCNT) = "EN04226"
                    ERRCHK(95, OUTCNT) = (Val(RecA!tb1_N_103)).ToString("#,0")
                    ERRCHK(159, OUTCNT) = (Truncate(Decimal.Parse(CStr(RecA!tb1_N_102 * 0.28)))).ToString("#,0")
                    ERRCHK(223, OUTCNT) = If(RecA!tb1_N_103 >= (Truncate(Decimal.Parse(CStr(RecA!tb1_N_102 * 0.28)))), "○", "×")

                    ERRCHK(32, OUTCNT) = "EN04227"
                    ' This check compares N_53 with N_52 rather than following the pattern of the
                    ' surrounding pairs.
                    ERRCHK(96, OUTCNT) = (Val(RecA!tb1_N_53)).ToString("#,0")
                    ERRCHK(160, OUTCNT) = (Truncate(Decimal.Parse(CStr(RecA!tb1_N_52 * 0.28)))).ToString("#,0")
                    ERRCHK(224, OUTCNT) = If(RecA!tb1_N_53 >= (Truncate(Decimal.Parse(CStr(RecA!tb1_N_52 * 0.28)))), "○", "×")


                    ERRCHK(33, OUTCNT) = "EN04228"
                    ERRCHK(97, OUTCNT) = (Val(RecA!tb1_N_63)).ToString("#,0")
                    ERRCHK(161, OUTCNT) = (Truncate(Decimal.Parse(CStr(RecA!tb1_N_62 * 0.28)))).ToString("#,0")
                    ERRCHK(225, OUTCNT) = If(RecA!tb1_N_63 >= (Truncate(Decimal.Parse(CStr(RecA!tb1_N_62 * 0.28)))), "○", "×")


                    ERRCHK(36, OUTCNT) = "EN04231"
                    ERRCHK(100, OUTCNT) = (Val(RecA!tb1_N_83)).ToString("#,0")
                    ERRCHK(164, OUTCNT) = (Truncate(Decimal.Parse(CStr(RecA!tb1_N_82 * 0.28)))).ToString("#,0")
                    ERRCHK(228, OUTCNT) = If(RecA!tb1_N_83 >= (Truncate(Decimal.Parse(CStr(RecA!tb1_N_82 * 0.28)))), "○", "×")

                End While
            End If

            ' Setting the reader to Nothing after disposing it keeps the Finally block from
            ' disposing it a second time.
            RecA.Dispose()
            RecA = Nothing
            ' ret becomes True only after every row is processed. Any failure leaves through the
            ' Catch, so a normal return is always True.
            ret = True

        Catch ex As Exception
            ' The message is prefixed with the method name and the original exception is kept as
            ' the inner exception.
            Throw New Exception("別NCHK年64 " & ex.Message, ex)
        Finally
            ' This disposes the reader only when an exception left it open.
            If RecA IsNot Nothing Then
                RecA.Dispose()
            End If
        End Try
        Return ret

    End Function

#End Region


End Class
End Namespace
