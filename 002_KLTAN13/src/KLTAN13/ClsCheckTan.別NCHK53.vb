' Checks the 別表N rows with 区分 3 for one month, TCD and HCD, each left-joined to the GETUC03 row
' that has the same NENDO, TUKI, TCD and HCD, and writes one result column per row into the
' class-level ERRCHK array. Each row increments the shared OUTCNT counter and fills that column
' with key fields, a label and, for each rule, a code, the actual value, the expected value and a
' ○ or × verdict. The rules test that a total equals the sum of three parts, that a part is at
' least 28% of its total, that certain fields are zero, and that two fields match the joined
' GETUC03 values. The function returns True once every row is processed, and rethrows any failure
' with its name prefixed.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class ClsCheckTan


    ''' <summary>
    ''' gﾈﾝｹﾞﾂ goes into the SQL as a quoted literal with its single quotes doubled, while the two
    ''' integers are concatenated as they are. Results are appended to ERRCHK starting after the
    ''' current OUTCNT, so columns written by earlier calls stay in place.
    ''' </summary>
    Public Function 別NCHK53(ByVal gﾈﾝﾄﾞ As String, ByVal gﾈﾝｹﾞﾂ As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer) As Boolean
        Dim myReader As OdbcDataReader = Nothing
        Dim SQLSTR As String = ""

        ' Every selected column gets a tb1_ or tb2_ alias, so the reader can address fields from
        ' both tables by distinct names.
        SQLSTR = "SELECT "
        SQLSTR += " tb1.NENDO As tb1_NENDO"
        SQLSTR += ", tb1.TUKI As tb1_TUKI"
        SQLSTR += ", tb1.TCD As tb1_TCD"
        SQLSTR += ", tb1.HCD As tb1_HCD"
        SQLSTR += ", tb1.N_12 As tb1_N_12"
        SQLSTR += ", tb1.N_13 As tb1_N_13"
        SQLSTR += ", tb1.N_14 As tb1_N_14"
        SQLSTR += ", tb1.N_15 As tb1_N_15"
        SQLSTR += ", tb1.N_22 As tb1_N_22"
        SQLSTR += ", tb1.N_23 As tb1_N_23"
        SQLSTR += ", tb1.N_24 As tb1_N_24"
        SQLSTR += ", tb1.N_25 As tb1_N_25"
        SQLSTR += ", tb1.N_32 As tb1_N_32"
        SQLSTR += ", tb1.N_33 As tb1_N_33"
        SQLSTR += ", tb1.N_34 As tb1_N_34"
        SQLSTR += ", tb1.N_35 As tb1_N_35"
        SQLSTR += ", tb1.N_42 As tb1_N_42"
        SQLSTR += ", tb1.N_43 As tb1_N_43"
        SQLSTR += ", tb1.N_44 As tb1_N_44"
        SQLSTR += ", tb1.N_45 As tb1_N_45"
        SQLSTR += ", tb1.N_102 As tb1_N_102"
        SQLSTR += ", tb1.N_103 As tb1_N_103"
        SQLSTR += ", tb1.N_104 As tb1_N_104"
        SQLSTR += ", tb1.N_105 As tb1_N_105"
        SQLSTR += ", tb1.N_82 As tb1_N_82"
        SQLSTR += ", tb1.N_83 As tb1_N_83"
        SQLSTR += ", tb1.N_84 As tb1_N_84"
        SQLSTR += ", tb1.N_85 As tb1_N_85"
        SQLSTR += ", tb1.N_112 As tb1_N_112"
        SQLSTR += ", tb1.N_113 As tb1_N_113"
        SQLSTR += ", tb1.N_114 As tb1_N_114"
        SQLSTR += ", tb1.N_115 As tb1_N_115"
        SQLSTR += ", tb1.N_62A As tb1_N_62A"
        SQLSTR += ", tb1.N_61A As tb1_N_61A"
        SQLSTR += ", tb1.N_111 As tb1_N_111"
        SQLSTR += ", tb1.N_63A As tb1_N_63A"
        SQLSTR += ", tb1.N_64A As tb1_N_64A"
        SQLSTR += ", tb2.G0C480 As tb2_G0C480"
        SQLSTR += ", tb2.G0C482 As tb2_G0C482"
        SQLSTR += " FROM 別表N As tb1 "
        ' A LEFT JOIN keeps 別表N rows that have no matching GETUC03 row; their tb2 columns come
        ' back null and are handled below.
        SQLSTR += " LEFT JOIN GETUC03 As tb2"
        SQLSTR += " ON(tb2.NENDO=tb1.NENDO AND tb2.TUKI=tb1.TUKI AND tb2.TCD=tb1.TCD AND tb2.HCD=tb1.HCD)"
        SQLSTR += " where tb1.TUKI='" & Replace(gﾈﾝｹﾞﾂ, "'", "''") & "' AND tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " AND tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " AND tb1.区分=3 "

        別NCHK53 = False

        ' An error on any row ends the loop, but columns already written to ERRCHK and the OUTCNT
        ' increments are not rolled back.
        Try
            ' The returned reader is read forward once, and an exception from here or from any row
            ' lands in the Catch below.
            myReader = dbj.ExecuteSql2(SQLSTR)
            If myReader.HasRows Then
                While myReader.Read()
                    Dim nendo As Date = CDate(myReader("tb1_NENDO"))
                    ' Each slot starts as "0", so a missing GETUC03 row or a null field gives an
                    ' expected value of zero instead of failing.
                    Dim GETWK(2) As String
                    Dim TOTAL As Decimal
                    Dim SYOUKEI As Decimal

                    For i As Integer = 0 To 2
                        GETWK(i) = "0"
                    Next
                    If myReader.HasRows Then
                        If Not IsDBNull(myReader("tb2_G0C480")) Then
                            GETWK(0) = myReader("tb2_G0C480")
                        End If
                        If Not IsDBNull(myReader("tb2_G0C482")) Then
                            GETWK(1) = myReader("tb2_G0C482")
                        End If
                    End If
                    ' Val turns the stored string into a number, so "1234" gives 1234 and the
                    ' default "0" gives 0.
                    TOTAL = Val(GETWK(0)) + 0
                    SYOUKEI = Val(GETWK(1)) + 0

                    '出力カウント
                    OUTCNT += 1
                    ' ReDim Preserve can only grow the last dimension, which is why OUTCNT is the
                    ' second subscript; subscripts 0 to 400 of the first dimension hold the fields
                    ' of a single result.
                    ReDim Preserve ERRCHK(400, OUTCNT)

                    ' Rows 0 to 3 carry the record key, with dates formatted as yyyy/MM/dd, so
                    ' each result column can be traced back to its source record; TUKI becomes an
                    ' empty string when it is null.
                    ERRCHK(0, OUTCNT) = DateTime.Parse(myReader("tb1_NENDO")).ToString("yyyy/MM/dd")
                    If Not IsDBNull(myReader("tb1_TUKI")) Then
                        ERRCHK(1, OUTCNT) = DateTime.Parse(myReader("tb1_TUKI")).ToString("yyyy/MM/dd")
                    Else
                        ERRCHK(1, OUTCNT) = ""
                    End If
                    ERRCHK(2, OUTCNT) = myReader("tb1_TCD")
                    ERRCHK(3, OUTCNT) = myReader("tb1_HCD")
                    ERRCHK(4, OUTCNT) = "給付別表Ｎ表（３）"
                    ERRCHK(5, OUTCNT) = CInt(13)
                    ' Each rule uses four rows spaced 64 apart: the code in row r, the actual
                    ' value in r+64, the expected value in r+128 and the ○/× verdict in r+192. For
                    ' EN03002 these are rows 7, 71, 135 and 199.
                    ERRCHK(7, OUTCNT) = "EN03002"
                    ERRCHK(71, OUTCNT) = Val(myReader("tb1_N_12")).ToString("#,0")
                    ERRCHK(135, OUTCNT) = Val(myReader("tb1_N_13") + myReader("tb1_N_14") + myReader("tb1_N_15")).ToString("#,0")
                    ' Passes only when N_12 equals N_13 + N_14 + N_15; for example, 500 against
                    ' 200, 200 and 100 gives ○, and against 200, 200 and 50 gives ×.
                    ERRCHK(199, OUTCNT) = If(myReader("tb1_N_12") = (myReader("tb1_N_13") + myReader("tb1_N_14") + myReader("tb1_N_15")), "○", "×")
                    ERRCHK(8, OUTCNT) = "EN03003"
                    ERRCHK(72, OUTCNT) = Val(myReader("tb1_N_22")).ToString("#,0")
                    ERRCHK(136, OUTCNT) = Val(myReader("tb1_N_23") + myReader("tb1_N_24") + myReader("tb1_N_25")).ToString("#,0")
                    ERRCHK(200, OUTCNT) = If(myReader("tb1_N_22") = (myReader("tb1_N_23") + myReader("tb1_N_24") + myReader("tb1_N_25")), "○", "×")
                    ERRCHK(9, OUTCNT) = "EN03004"
                    ERRCHK(73, OUTCNT) = Val(myReader("tb1_N_32")).ToString("#,0")
                    ERRCHK(137, OUTCNT) = Val(myReader("tb1_N_33") + myReader("tb1_N_34") + myReader("tb1_N_35")).ToString("#,0")
                    ERRCHK(201, OUTCNT) = If(myReader("tb1_N_32") = (myReader("tb1_N_33") + myReader("tb1_N_34") + myReader("tb1_N_35")), "○", "×")
                    ERRCHK(10, OUTCNT) = "EN03005"
                    ERRCHK(74, OUTCNT) = Val(myReader("tb1_N_42")).ToString("#,0")
                    ERRCHK(138, OUTCNT) = Val(myReader("tb1_N_43") + myReader("tb1_N_44") + myReader("tb1_N_45")).ToString("#,0")
                    ERRCHK(202, OUTCNT) = If(myReader("tb1_N_42") = (myReader("tb1_N_43") + myReader("tb1_N_44") + myReader("tb1_N_45")), "○", "×")
                    ERRCHK(11, OUTCNT) = "EN03006"
                    ERRCHK(75, OUTCNT) = Val(myReader("tb1_N_102")).ToString("#,0")
                    ERRCHK(139, OUTCNT) = Val(myReader("tb1_N_103") + myReader("tb1_N_104") + myReader("tb1_N_105")).ToString("#,0")
                    ERRCHK(203, OUTCNT) = If(myReader("tb1_N_102") = (myReader("tb1_N_103") + myReader("tb1_N_104") + myReader("tb1_N_105")), "○", "×")

                    ERRCHK(14, OUTCNT) = "EN03009"
                    ERRCHK(78, OUTCNT) = Val(myReader("tb1_N_82")).ToString("#,0")
                    ERRCHK(142, OUTCNT) = Val(myReader("tb1_N_83") + myReader("tb1_N_84") + myReader("tb1_N_85")).ToString("#,0")
                    ERRCHK(206, OUTCNT) = If(myReader("tb1_N_82") = (myReader("tb1_N_83") + myReader("tb1_N_84") + myReader("tb1_N_85")), "○", "×")
                    ERRCHK(15, OUTCNT) = "EN03010"
                    ERRCHK(79, OUTCNT) = Val(myReader("tb1_N_112")).ToString("#,0")
                    ERRCHK(143, OUTCNT) = Val(myReader("tb1_N_113") + myReader("tb1_N_114") + myReader("tb1_N_115")).ToString("#,0")
                    ERRCHK(207, OUTCNT) = If(myReader("tb1_N_112") = (myReader("tb1_N_113") + myReader("tb1_N_114") + myReader("tb1_N_115")), "○", "×")

                    ERRCHK(28, OUTCNT) = "EN03142"
                    ERRCHK(92, OUTCNT) = Val(myReader("tb1_N_13")).ToString("#,0")
                    ' The expected minimum is N_12 × 0.28, parsed to Decimal and truncated toward
                    ' zero. For example, N_12 = 1003 gives 280.84, which is shown as 280.
                    ERRCHK(156, OUTCNT) = Math.Truncate(Decimal.Parse(myReader("tb1_N_12") * 0.28)).ToString("#,0")
                    ' The verdict recomputes the same threshold instead of reading row 156, and
                    ' passes when the part is at least that value. With N_12 = 1003, an N_13 of
                    ' 280 passes and 279 fails.
                    ERRCHK(220, OUTCNT) = If(myReader("tb1_N_13") >= Math.Truncate(Decimal.Parse(myReader("tb1_N_12") * 0.28)), "○", "×")
                    ERRCHK(29, OUTCNT) = "EN03143"
                    ERRCHK(93, OUTCNT) = Val(myReader("tb1_N_23")).ToString("#,0")
                    ERRCHK(157, OUTCNT) = Math.Truncate(Decimal.Parse(myReader("tb1_N_22") * 0.28)).ToString("#,0")
                    ERRCHK(221, OUTCNT) = If(myReader("tb1_N_23") >= Math.Truncate(Decimal.Parse(myReader("tb1_N_22") * 0.28)), "○", "×")
                    ERRCHK(30, OUTCNT) = "EN03144"
                    ERRCHK(94, OUTCNT) = Val(myReader("tb1_N_33")).ToString("#,0")
                    ERRCHK(158, OUTCNT) = Math.Truncate(Decimal.Parse(myReader("tb1_N_32") * 0.28)).ToString("#,0")
                    ERRCHK(222, OUTCNT) = If(myReader("tb1_N_33") >= Math.Truncate(Decimal.Parse(myReader("tb1_N_32") * 0.28)), "○", "×")
                    ERRCHK(31, OUTCNT) = "EN03145"
                    ERRCHK(95, OUTCNT) = Val(myReader("tb1_N_43")).ToString("#,0")
                    ERRCHK(159, OUTCNT) = Math.Truncate(Decimal.Parse(myReader("tb1_N_42") * 0.28)).ToString("#,0")
                    ERRCHK(223, OUTCNT) = If(myReader("tb1_N_43") >= Math.Truncate(Decimal.Parse(myReader("tb1_N_42") * 0.28)), "○", "×")
                    ERRCHK(32, OUTCNT) = "EN03146"
                    ERRCHK(96, OUTCNT) = Val(myReader("tb1_N_103")).ToString("#,0")
                    ERRCHK(160, OUTCNT) = Math.Truncate(Decimal.Parse(myReader("tb1_N_102") * 0.28)).ToString("#,0")
                    ERRCHK(224, OUTCNT) = If(myReader("tb1_N_103") >= Math.Truncate(Decimal.Parse(myReader("tb1_N_102") * 0.28)), "○", "×")

                    ERRCHK(37, OUTCNT) = "EN03151"
                    ERRCHK(101, OUTCNT) = Val(myReader("tb1_N_83")).ToString("#,0")
                    ERRCHK(165, OUTCNT) = Math.Truncate(Decimal.Parse(myReader("tb1_N_82") * 0.28)).ToString("#,0")
                    ERRCHK(229, OUTCNT) = If(myReader("tb1_N_83") >= Math.Truncate(Decimal.Parse(myReader("tb1_N_82") * 0.28)), "○", "×")
                    ERRCHK(57, OUTCNT) = "EN03152"
                    ERRCHK(121, OUTCNT) = Val(myReader("tb1_N_62A")).ToString("#,0")
                    ' EN03152 applies the same 28% test to N_62A against N_61A, the pair that
                    ' EN03046 later checks as a sum.
                    ERRCHK(185, OUTCNT) = Math.Truncate(Decimal.Parse(myReader("tb1_N_61A") * 0.28)).ToString("#,0")
                    ERRCHK(249, OUTCNT) = If(myReader("tb1_N_62A") >= Math.Truncate(Decimal.Parse(myReader("tb1_N_61A") * 0.28)), "○", "×")

                    ERRCHK(39, OUTCNT) = "EN03034"
                    ERRCHK(103, OUTCNT) = Val(myReader("tb1_N_25")).ToString("#,0")
                    ' For the zero rules, the expected value is the literal 0 formatted, and the
                    ' verdict passes only when the field equals 0.
                    ERRCHK(167, OUTCNT) = 0.ToString("#,0")
                    ERRCHK(231, OUTCNT) = If(myReader("tb1_N_25") = 0, "○", "×")

                    ERRCHK(40, OUTCNT) = "EN03035"
                    ERRCHK(104, OUTCNT) = Val(myReader("tb1_N_35")).ToString("#,0")
                    ERRCHK(168, OUTCNT) = 0.ToString("#,0")
                    ERRCHK(232, OUTCNT) = If(myReader("tb1_N_35") = 0, "○", "×")

                    ERRCHK(41, OUTCNT) = "EN03036"
                    ERRCHK(105, OUTCNT) = Val(myReader("tb1_N_45")).ToString("#,0")
                    ERRCHK(169, OUTCNT) = 0.ToString("#,0")
                    ERRCHK(233, OUTCNT) = If(myReader("tb1_N_45") = 0, "○", "×")

                    ERRCHK(42, OUTCNT) = "EN03037"
                    ERRCHK(106, OUTCNT) = Val(myReader("tb1_N_105")).ToString("#,0")
                    ERRCHK(170, OUTCNT) = 0.ToString("#,0")
                    ERRCHK(234, OUTCNT) = If(myReader("tb1_N_105") = 0, "○", "×")

                    ERRCHK(48, OUTCNT) = "EN03043"
                    ERRCHK(112, OUTCNT) = Val(myReader("tb1_N_84")).ToString("#,0")
                    ERRCHK(176, OUTCNT) = 0.ToString("#,0")
                    ERRCHK(240, OUTCNT) = If(myReader("tb1_N_84") = 0, "○", "×")
                    ERRCHK(49, OUTCNT) = "EN03044"
                    ERRCHK(113, OUTCNT) = Val(myReader("tb1_N_111")).ToString("#,0")
                    ' TOTAL comes from GETUC03.G0C480, or is 0 when no row matched or the field is
                    ' null, so any nonzero N_111 without a matching row gets ×.
                    ERRCHK(177, OUTCNT) = CDec(TOTAL).ToString("#,0")
                    ERRCHK(241, OUTCNT) = If(myReader("tb1_N_111") = TOTAL, "○", "×")
                    ERRCHK(50, OUTCNT) = "EN03045"
                    ERRCHK(114, OUTCNT) = Val(myReader("tb1_N_112")).ToString("#,0")
                    ERRCHK(178, OUTCNT) = CDec(SYOUKEI).ToString("#,0")
                    ' SYOUKEI from GETUC03.G0C482 is compared with N_112, the same field that
                    ' EN03010 checks against the sum of N_113 to N_115.
                    ERRCHK(242, OUTCNT) = If(myReader("tb1_N_112") = SYOUKEI, "○", "×")
                    ERRCHK(51, OUTCNT) = "EN03046"
                    ERRCHK(115, OUTCNT) = Val(myReader("tb1_N_61A")).ToString("#,0")
                    ERRCHK(179, OUTCNT) = Val(myReader("tb1_N_62A") + myReader("tb1_N_63A") + myReader("tb1_N_64A")).ToString("#,0")
                    ' N_61A must equal N_62A + N_63A + N_64A for ○.
                    ERRCHK(243, OUTCNT) = If(myReader("tb1_N_61A") = (myReader("tb1_N_62A") + myReader("tb1_N_63A") + myReader("tb1_N_64A")), "○", "×")
                    ERRCHK(53, OUTCNT) = "EN03048"
                    ERRCHK(117, OUTCNT) = Val(myReader("tb1_N_64A")).ToString("#,0")
                    ERRCHK(181, OUTCNT) = 0.ToString("#,0")
                    ERRCHK(245, OUTCNT) = If(myReader("tb1_N_64A") = 0, "○", "×")

                End While
            End If
            ' Disposing and clearing the reference here leaves nothing for Finally on the normal
            ' path. If an exception occurs first, the reference is still set and Finally disposes
            ' it.
            myReader.Dispose()
            myReader = Nothing

        Catch ex As Exception
            ' The function name is prefixed to the message so callers can tell which check failed,
            ' and the original exception is kept as InnerException.
            Throw New Exception("別NCHK53 " & ex.Message, ex)
        Finally
            If Not myReader Is Nothing Then
                myReader.Dispose()
            End If
        End Try

        別NCHK53 = True

    End Function

End Class
End Namespace
