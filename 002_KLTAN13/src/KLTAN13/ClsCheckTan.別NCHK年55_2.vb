' Runs consistency checks on the 別表N年 rows with 区分 5 for one NENDO, TCD and HCD, and appends one
' result column per row to the shared ERRCHK array. The method builds a SELECT, reads the rows
' through dbj.ExecuteSql2, and adds a column for each row by raising the shared OUTCNT counter.
' Each check code sits at some index k, with its reported value at k+64, its expected value at
' k+128 and a ○/× mark at k+192. The return is True on success; any failure is rethrown instead.
Imports System.Data.Odbc

#Region "帳票用パラメータクラス"
Namespace KLTAN13
Partial Public Class ClsCheckTan

    ''' <summary>
    ''' The two number arguments are placed straight into the WHERE clause as integers. Only gﾈﾝﾄﾞ
    ''' is quoted.
    ''' </summary>
    Public Function 別NCHK年55_2(gﾈﾝﾄﾞ As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer) As Boolean
        Dim cmd As OdbcDataReader = Nothing
        Dim SQL As String = ""


        ' The columns come in groups of four: N_x2 is a total and N_x3, N_x4 and N_x5 are its
        ' parts, for x = 1, 2, 3, 4, 10, 8 and 11.
        SQL = "SELECT "
        SQL &= " tb1.NENDO  As tb1_NENDO"
        SQL &= ", tb1.TCD   As tb1_TCD"
        SQL &= ", tb1.HCD   As tb1_HCD"

        SQL &= ", tb1.N_12  As tb1_N_12"
        SQL &= ", tb1.N_13  As tb1_N_13"
        SQL &= ", tb1.N_14  As tb1_N_14"
        SQL &= ", tb1.N_15  As tb1_N_15"
        SQL &= ", tb1.N_22  As tb1_N_22"
        SQL &= ", tb1.N_23  As tb1_N_23"
        SQL &= ", tb1.N_24  As tb1_N_24"
        SQL &= ", tb1.N_25  As tb1_N_25"
        SQL &= ", tb1.N_32  As tb1_N_32"
        SQL &= ", tb1.N_33  As tb1_N_33"
        SQL &= ", tb1.N_34  As tb1_N_34"
        SQL &= ", tb1.N_35  As tb1_N_35"
        SQL &= ", tb1.N_42  As tb1_N_42"
        SQL &= ", tb1.N_43  As tb1_N_43"
        SQL &= ", tb1.N_44  As tb1_N_44"
        SQL &= ", tb1.N_45  As tb1_N_45"
        SQL &= ", tb1.N_102 As tb1_N_102"
        SQL &= ", tb1.N_103 As tb1_N_103"
        SQL &= ", tb1.N_104 As tb1_N_104"
        SQL &= ", tb1.N_105 As tb1_N_105"
        SQL &= ", tb1.N_82  As tb1_N_82"
        SQL &= ", tb1.N_83  As tb1_N_83"
        SQL &= ", tb1.N_84  As tb1_N_84"
        SQL &= ", tb1.N_85  As tb1_N_85"
        SQL &= ", tb1.N_112 As tb1_N_112"
        SQL &= ", tb1.N_113 As tb1_N_113"
        SQL &= ", tb1.N_114 As tb1_N_114"
        SQL &= ", tb1.N_115 As tb1_N_115"

        SQL &= " FROM 別表N年 As tb1 "

        SQL &= " where "
        ' Single quotes in the year are doubled, so a value like 20'24 becomes '20''24' inside the
        ' SQL literal.
        SQL &= "tb1.NENDO='" & Replace(gﾈﾝﾄﾞ, "'", "''") & "' AND tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & " AND tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & " AND tb1.区分=5 "

        別NCHK年55_2 = False

        Try

            cmd = dbj.ExecuteSql2(SQL)
            ' With no matching rows, nothing is appended to ERRCHK and the method still returns
            ' True.
            If cmd.HasRows Then
                While cmd.Read = True
                    Dim wﾈﾝﾄﾞ As Date = cmd("tb1_NENDO")

                    ' ReDim Preserve can only resize the last dimension of a multi-dimensional
                    ' array. Rows therefore grow along the second index, and the first bound must
                    ' stay at 400.
                    OUTCNT += 1
                    ReDim Preserve ERRCHK(400, OUTCNT)
                    ' The NENDO value is parsed as a date and stored as text in the form
                    ' yyyy/MM/dd.
                    ERRCHK(0, OUTCNT) = DateTime.Parse(cmd("tb1_NENDO")).ToString("yyyy/MM/dd")
                    ERRCHK(2, OUTCNT) = cmd("tb1_TCD")
                    ERRCHK(3, OUTCNT) = cmd("tb1_HCD")
                    ERRCHK(4, OUTCNT) = "給付別表Ｎ表（５）"
                    ' Index 5 is set to 10 for every row this method writes.
                    ERRCHK(5, OUTCNT) = 10
                    ERRCHK(7, OUTCNT) = "EN05002"
                    ERRCHK(71, OUTCNT) = Val(cmd("tb1_N_12")).ToString("#,0")
                    ' This is the expected value for the check coded at index 7. Its formatted sum
                    ' goes to 135, and the mark at 199 compares the total with the sum.
                    ERRCHK(135, OUTCNT) = Val(cmd("tb1_N_13") + cmd("tb1_N_14") + cmd("tb1_N_15")).ToString("#,0")
                    ' Example: if N_12 is 100 and N_13, N_14 and N_15 are 60, 30 and 10, the sum
                    ' is 100 and the mark is ○. If N_15 were 9, the mark would be ×.
                    ERRCHK(199, OUTCNT) = If(cmd("tb1_N_12") = cmd("tb1_N_13") + cmd("tb1_N_14") + cmd("tb1_N_15"), "○", "×")
                    ERRCHK(8, OUTCNT) = "EN05003"
                    ERRCHK(72, OUTCNT) = Val(cmd("tb1_N_22")).ToString("#,0")
                    ERRCHK(136, OUTCNT) = Val(cmd("tb1_N_23") + cmd("tb1_N_24") + cmd("tb1_N_25")).ToString("#,0")
                    ERRCHK(200, OUTCNT) = If(cmd("tb1_N_22") = cmd("tb1_N_23") + cmd("tb1_N_24") + cmd("tb1_N_25"), "○", "×")
                    ERRCHK(9, OUTCNT) = "EN05004"
                    ERRCHK(73, OUTCNT) = Val(cmd("tb1_N_32")).ToString("#,0")
                    ERRCHK(137, OUTCNT) = Val(cmd("tb1_N_33") + cmd("tb1_N_34") + cmd("tb1_N_35")).ToString("#,0")
                    ERRCHK(201, OUTCNT) = If(cmd("tb1_N_32") = cmd("tb1_N_33") + cmd("tb1_N_34") + cmd("tb1_N_35"), "○", "×")
                    ERRCHK(10, OUTCNT) = "EN05005"
                    ERRCHK(74, OUTCNT) = Val(cmd("tb1_N_42")).ToString("#,0")
                    ERRCHK(138, OUTCNT) = Val(cmd("tb1_N_43") + cmd("tb1_N_44") + cmd("tb1_N_45")).ToString("#,0")
                    ERRCHK(202, OUTCNT) = If(cmd("tb1_N_42") = cmd("tb1_N_43") + cmd("tb1_N_44") + cmd("tb1_N_45"), "○", "×")
                    ERRCHK(11, OUTCNT) = "EN05006"
                    ERRCHK(75, OUTCNT) = Val(cmd("tb1_N_102")).ToString("#,0")
                    ERRCHK(139, OUTCNT) = Val(cmd("tb1_N_103") + cmd("tb1_N_104") + cmd("tb1_N_105")).ToString("#,0")
                    ERRCHK(203, OUTCNT) = If(cmd("tb1_N_102") = cmd("tb1_N_103") + cmd("tb1_N_104") + cmd("tb1_N_105"), "○", "×")
                    ' Indexes 12 and 13 are skipped, so codes EN05007 and EN05008 are never
                    ' written here.
                    ERRCHK(14, OUTCNT) = "EN05009"
                    ERRCHK(78, OUTCNT) = Val(cmd("tb1_N_82")).ToString("#,0")
                    ERRCHK(142, OUTCNT) = Val(cmd("tb1_N_83") + cmd("tb1_N_84") + cmd("tb1_N_85")).ToString("#,0")
                    ERRCHK(206, OUTCNT) = If(cmd("tb1_N_82") = cmd("tb1_N_83") + cmd("tb1_N_84") + cmd("tb1_N_85"), "○", "×")
                    ERRCHK(15, OUTCNT) = "EN05010"
                    ERRCHK(79, OUTCNT) = Val(cmd("tb1_N_112")).ToString("#,0")
                    ERRCHK(143, OUTCNT) = Val(cmd("tb1_N_113") + cmd("tb1_N_114") + cmd("tb1_N_115")).ToString("#,0")
                    ERRCHK(207, OUTCNT) = If(cmd("tb1_N_112") = cmd("tb1_N_113") + cmd("tb1_N_114") + cmd("tb1_N_115"), "○", "×")
                    ERRCHK(27, OUTCNT) = "EN05122"
                    ERRCHK(91, OUTCNT) = Val(cmd("tb1_N_13")).ToString("#,0")
                    ' This is the lower bound for N_13: 43% of N_12 with the fraction dropped.
                    ' Example: for N_12 = 1001, 1001 × 0.43 = 430.43, which truncates to 430.
                    ERRCHK(155, OUTCNT) = Math.Truncate(Decimal.Parse(cmd("tb1_N_12") * 0.43)).ToString("#,0")
                    ' The mark is ○ when the part is at least the truncated bound. With the
                    ' numbers above, N_13 = 430 passes and N_13 = 429 gets ×.
                    ERRCHK(219, OUTCNT) = If(cmd("tb1_N_13") >= Math.Truncate(Decimal.Parse(cmd("tb1_N_12") * 0.43)), "○", "×")
                    ERRCHK(28, OUTCNT) = "EN05123"
                    ERRCHK(92, OUTCNT) = Val(cmd("tb1_N_23")).ToString("#,0")
                    ERRCHK(156, OUTCNT) = Math.Truncate(Decimal.Parse(cmd("tb1_N_22") * 0.43)).ToString("#,0")
                    ERRCHK(220, OUTCNT) = If(cmd("tb1_N_23") >= Math.Truncate(Decimal.Parse(cmd("tb1_N_22") * 0.43)), "○", "×")
                    ERRCHK(29, OUTCNT) = "EN05124"
                    ERRCHK(93, OUTCNT) = Val(cmd("tb1_N_33")).ToString("#,0")
                    ERRCHK(157, OUTCNT) = Math.Truncate(Decimal.Parse(cmd("tb1_N_32") * 0.43)).ToString("#,0")
                    ERRCHK(221, OUTCNT) = If(cmd("tb1_N_33") >= Math.Truncate(Decimal.Parse(cmd("tb1_N_32") * 0.43)), "○", "×")
                    ERRCHK(30, OUTCNT) = "EN05125"
                    ERRCHK(94, OUTCNT) = Val(cmd("tb1_N_43")).ToString("#,0")
                    ERRCHK(158, OUTCNT) = Math.Truncate(Decimal.Parse(cmd("tb1_N_42") * 0.43)).ToString("#,0")
                    ERRCHK(222, OUTCNT) = If(cmd("tb1_N_43") >= Math.Truncate(Decimal.Parse(cmd("tb1_N_42") * 0.43)), "○", "×")
                    ERRCHK(31, OUTCNT) = "EN05126"
                    ERRCHK(95, OUTCNT) = Val(cmd("tb1_N_103")).ToString("#,0")
                    ERRCHK(159, OUTCNT) = Math.Truncate(Decimal.Parse(cmd("tb1_N_102") * 0.43)).ToString("#,0")
                    ERRCHK(223, OUTCNT) = If(cmd("tb1_N_103") >= Math.Truncate(Decimal.Parse(cmd("tb1_N_102") * 0.43)), "○", "×")
                    ' The 43% check covers only six groups, not the N_11x group. Indexes 32 to 35
                    ' are left unset.
                    ERRCHK(36, OUTCNT) = "EN05131"
                    ERRCHK(100, OUTCNT) = Val(cmd("tb1_N_83")).ToString("#,0")
                    ERRCHK(164, OUTCNT) = Math.Truncate(Decimal.Parse(cmd("tb1_N_82") * 0.43)).ToString("#,0")
                    ERRCHK(228, OUTCNT) = If(cmd("tb1_N_83") >= Math.Truncate(Decimal.Parse(cmd("tb1_N_82") * 0.43)), "○", "×")
                End While
            End If
            ' The reader is disposed and set to Nothing here, so the Finally block does not
            ' dispose it a second time.
            cmd.Dispose()
            cmd = Nothing

            別NCHK年55_2 = True
            ' Exit Function still runs the Finally block before returning.
            Exit Function

        Catch ex As Exception
            ' The error is wrapped with the method name as a prefix, and the original exception is
            ' kept as the inner exception. Because of this, callers never receive a False return.
            Throw New Exception("別NCHK年55_2 " & ex.Message, ex)
        Finally
            ' The reader can still be open here only when an exception was thrown before the
            ' normal disposal step.
            If cmd IsNot Nothing Then
                cmd.Dispose()
                cmd = Nothing
            End If
        End Try

    End Function

End Class
End Namespace
#End Region
