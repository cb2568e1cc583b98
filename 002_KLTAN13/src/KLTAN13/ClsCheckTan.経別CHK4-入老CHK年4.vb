' Two check routines read rows through dbj.ExecuteSql2 and append one result row per record to the
' shared ERRCHK array, using OUTCNT as the running row index. Each result row holds the year,
' month, TCD, HCD, a sheet label and a sheet number in slots 0–5, and check codes from slot 6
' upward. The left-hand figure sits 64 slots after its code, the right-hand figure 128 slots
' after, and a ○/× verdict 192 slots after. 経別CHK4 compares KB_03 amounts with GETUE0 amounts for
' one month, while 入老CHK年4 compares columns within each 入所老人年 row for one year. Rows are appended,
' so successive calls add to earlier results rather than replacing them.
Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class ClsCheckTan

    ''' <summary>
    ''' Returns True once every matching row is appended; any query or conversion failure is
    ''' rethrown, so the earlier False is never the result.
    ''' </summary>
    Public Function 経別CHK4(gﾈﾝﾄﾞ As String, gﾈﾝｹﾞﾂ As String, _
                            gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer) As Boolean

        Dim OdrR As OdbcDataReader = Nothing

        Dim SqlSTR As String = ""

        '退職給与
        SqlSTR = "SELECT "
        SqlSTR += " tb1.NENDO As tb1_NENDO"
        SqlSTR += ", tb1.TUKI As tb1_TUKI"
        SqlSTR += ", tb1.TCD As tb1_TCD"
        SqlSTR += ", tb1.HCD As tb1_HCD"
        '本俸
        SqlSTR += ", tb2.KB_246 As tb2_KB_246"
        '諸手当（特）
        SqlSTR += ", tb2.KB_256 As tb2_KB_256"
        '扶養手当
        SqlSTR += ", tb2.KB_266 As tb2_KB_266"
        '介護手当
        SqlSTR += ", tb2.KB_276 As tb2_KB_276"
        '諸手当（他）
        SqlSTR += ", tb2.KB_286 As tb2_KB_286"
        '特別調整手当
        SqlSTR += ", tb2.KB_296 As tb2_KB_296"
        SqlSTR += ", tb2.KB_306 As tb2_KB_306"
        '病欠控除
        SqlSTR += ", tb2.KB_316 As tb2_KB_316"
        '人件費率
        SqlSTR += ", tb3.G0E068 As tb3_G0E068"
        SqlSTR += ", tb3.G0E078 As tb3_G0E078"
        SqlSTR += ", tb3.G0E088 As tb3_G0E088"
        SqlSTR += ", tb3.G0E142 As tb3_G0E142"
        SqlSTR += " FROM KB_01 As tb1 "
        ' The INNER JOIN drops KB_01 rows without a KB_03 match, and the LEFT JOIN keeps rows
        ' lacking GETUE0, whose tb3 columns arrive as null.
        SqlSTR += " INNER JOIN KB_03 As tb2 On tb1.NENDO=tb2.NENDO AND tb1.TUKI=tb2.TUKI AND tb1.TCD=tb2.TCD AND tb1.HCD=tb2.HCD AND tb1.DIV=tb2.DIV"
        SqlSTR += " LEFT JOIN GETUE0 As tb3 On tb1.NENDO=tb3.NENDO AND tb1.TUKI=tb3.TUKI AND tb1.TCD=tb3.TCD AND tb1.HCD=tb3.HCD"

        ' The month string has its quotes doubled before embedding, and the two codes are
        ' Integers, so only digits are concatenated; DIV=02 limits rows to division 2.
        SqlSTR += " where tb1.TUKI='" & Replace(gﾈﾝｹﾞﾂ, "'", "''") & "' AND tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ _
                                                  & " AND tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " AND tb1.DIV=02 "
        経別CHK4 = False

        Try

            OdrR = dbj.ExecuteSql2(SqlSTR)


            If OdrR.HasRows Then
                Do Until OdrR.Read = False
                    ' Declared inside the loop, so every row starts from fresh values; each slot
                    ' is set to "0", so a null GETUE0 column counts as zero.
                    Dim BIKOU(3) As String
                    Dim NENDO As Date
                    Dim TUKI As Date

                    For i As Integer = 0 To 3

                        BIKOU(i) = 0

                    Next

                    If OdrR.HasRows Then
                        If IsDBNull(OdrR("tb3_G0E068")) = False Then
                            BIKOU(0) = OdrR("tb3_G0E068")
                        End If
                        If IsDBNull(OdrR("tb3_G0E078")) = False Then
                            BIKOU(1) = OdrR("tb3_G0E078")
                        End If
                        If IsDBNull(OdrR("tb3_G0E088")) = False Then
                            BIKOU(2) = OdrR("tb3_G0E088")
                        End If
                        If IsDBNull(OdrR("tb3_G0E142")) = False Then
                            BIKOU(3) = OdrR("tb3_G0E142")
                        End If
                    End If

                    ' Formatting to yyyy/MM/dd and parsing again drops any time of day, leaving
                    ' only the date.
                    NENDO = Date.Parse(Date.Parse(OdrR("tb1_NENDO")).ToString("yyyy/MM/dd"))
                    TUKI = Date.Parse(Date.Parse(OdrR("tb1_TUKI")).ToString("yyyy/MM/dd"))

                    ' 0 when the month is not April or May, 1 when it is and shares NENDO's
                    ' calendar year, otherwise 2; a May row whose year differs from NENDO's gives
                    ' 2.
                    Dim NENDO_FLG As Decimal = If(TUKI.ToString("MM") = "04" Or TUKI.ToString("MM") = "05", If(NENDO.ToString("yyyy") = TUKI.ToString("yyyy"), 1, 2), 0)
                    Dim WMODORI_KIN As Decimal = BIKOU(2)
                    ' Val turns each string into a number, so "100", "200" and "50" give 350.
                    Dim WSATEI_KIN As Decimal = Val(BIKOU(0)) + Val(BIKOU(1)) + Val(BIKOU(3))

                    OUTCNT = OUTCNT + 1

                    ' ReDim Preserve can only grow the last dimension, which is why rows are the
                    ' second index while the 401 slots stay fixed.
                    ReDim Preserve ERRCHK(400, OUTCNT)

                    ERRCHK(0, OUTCNT) = Date.Parse(OdrR("tb1_NENDO")).ToString("yyyy/MM/dd")

                    If IsDBNull(OdrR("tb1_TUKI")) = False Then
                        ERRCHK(1, OUTCNT) = Date.Parse(OdrR("tb1_TUKI")).ToString("yyyy/MM/dd")
                    Else
                        ERRCHK(1, OUTCNT) = ""
                    End If


                    ERRCHK(2, OUTCNT) = OdrR("tb1_TCD")
                    ERRCHK(3, OUTCNT) = OdrR("tb1_HCD")
                    ' Flag 2 marks the row as the prior-year sheet, and the same choice picks
                    ' sheet number 5 instead of 4.
                    ERRCHK(4, OUTCNT) = If(NENDO_FLG = 0 Or NENDO_FLG = 1, "経理別表（退職）", "経理別表（退職）［前年度］")
                    ERRCHK(5, OUTCNT) = If(NENDO_FLG = 0 Or NENDO_FLG = 1, 4, 5)
                    ERRCHK(6, OUTCNT) = "E_KB505"
                    ' E_KB505 sums KB_246, KB_266, KB_286 and KB_306 and expects it to equal
                    ' G0E088 exactly; ○ on a match, × otherwise.
                    ERRCHK(70, OUTCNT) = Val(OdrR("tb2_KB_246") + OdrR("tb2_KB_266") + OdrR("tb2_KB_286") + OdrR("tb2_KB_306")).ToString("#,0")
                    ERRCHK(134, OUTCNT) = Val(WMODORI_KIN).ToString("#,0")
                    ERRCHK(198, OUTCNT) = If(OdrR("tb2_KB_246") + OdrR("tb2_KB_266") + OdrR("tb2_KB_286") + OdrR("tb2_KB_306") = WMODORI_KIN, "○", "×")

                    ' E_KB506 sums KB_256, KB_276, KB_296 and KB_316 against G0E068 + G0E078 +
                    ' G0E142.
                    ERRCHK(7, OUTCNT) = "E_KB506"
                    ERRCHK(71, OUTCNT) = Val(OdrR("tb2_KB_256") + OdrR("tb2_KB_276") + OdrR("tb2_KB_296") + OdrR("tb2_KB_316")).ToString("#,0")
                    ERRCHK(135, OUTCNT) = Val(WSATEI_KIN).ToString("#,0")
                    ERRCHK(199, OUTCNT) = If(OdrR("tb2_KB_256") + OdrR("tb2_KB_276") + OdrR("tb2_KB_296") + OdrR("tb2_KB_316") = WSATEI_KIN, "○", "×")


                Loop

            End If
            ' Disposing and clearing the reader here leaves the Finally block to dispose it only
            ' when an exception interrupted the loop.
            OdrR.Dispose()
            OdrR = Nothing
        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner one.
            Throw New Exception("経別CHK4 " & ex.Message, ex)
        Finally
            If OdrR IsNot Nothing Then
                OdrR.Dispose()
            End If
        End Try

        経別CHK4 = True

    End Function

    ''' <summary>
    ''' Checks 入所老人年 rows for one year, filtered by NENDO, TCD and HCD, with no DIV condition.
    ''' </summary>
    Public Function 入老CHK年4(gﾈﾝﾄﾞ As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer, _
                            gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer) As Boolean

        Dim OdrR As OdbcDataReader = Nothing

        Dim SqlSTR As String = ""

        Dim W_NENDO As Date

        SqlSTR = "SELECT "
        SqlSTR += " tb1.NENDO As tb1_NENDO"
        SqlSTR += ", tb1.TUKI As tb1_TUKI"
        SqlSTR += ", tb1.TCD  As tb1_TCD"
        SqlSTR += ", tb1.HCD  As tb1_HCD"
        SqlSTR += ", tb1.W5   As tb1_W5"
        SqlSTR += ", tb1.W51  As tb1_W51"
        SqlSTR += ", tb1.W4   As tb1_W4"
        SqlSTR += ", tb1.W27  As tb1_W27"
        SqlSTR += ", tb1.W26  As tb1_W26"
        SqlSTR += ", tb1.W34  As tb1_W34"
        SqlSTR += ", tb1.W33  As tb1_W33"
        SqlSTR += ", tb1.W8   As tb1_W8"
        SqlSTR += ", tb1.W57  As tb1_W57"
        SqlSTR += ", tb1.W63  As tb1_W63"
        SqlSTR += ", tb1.W28  As tb1_W28"
        SqlSTR += ", tb1.W35  As tb1_W35"
        SqlSTR += ", tb1.W56  As tb1_W56"
        SqlSTR += ", tb1.W55  As tb1_W55"
        SqlSTR += ", tb1.W62  As tb1_W62"
        SqlSTR += ", tb1.W61  As tb1_W61"
        SqlSTR += " FROM 入所老人年 As tb1 "

        SqlSTR += " where tb1.NENDO='" & Replace(gﾈﾝﾄﾞ, "'", "''") & "' AND tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " AND tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        入老CHK年4 = False

        Try

            OdrR = dbj.ExecuteSql2(SqlSTR)

            If OdrR.HasRows Then
                Do Until OdrR.Read = False
                    W_NENDO = CDate(OdrR("tb1_NENDO"))

                    OUTCNT = OUTCNT + 1

                    ReDim Preserve ERRCHK(400, OUTCNT)

                    ERRCHK(0, OUTCNT) = Date.Parse(OdrR("tb1_NENDO")).ToString("yyyy/MM/dd")

                    If IsDBNull(OdrR("tb1_TUKI")) = False Then
                        ERRCHK(1, OUTCNT) = Date.Parse(OdrR("tb1_TUKI")).ToString("yyyy/MM/dd")
                    Else
                        ERRCHK(1, OUTCNT) = ""
                    End If

                    ERRCHK(2, OUTCNT) = OdrR("tb1_TCD")
                    ERRCHK(3, OUTCNT) = OdrR("tb1_HCD")
                    ' Every row gets the same sheet label and sheet number 12.
                    ERRCHK(4, OUTCNT) = "入所老人Ｗ表"
                    ERRCHK(5, OUTCNT) = 12
                    ERRCHK(6, OUTCNT) = "EW00001"

                    ERRCHK(70, OUTCNT) = Val(OdrR("tb1_W5")).ToString("#,0")

                    ERRCHK(134, OUTCNT) = Val(OdrR("tb1_W51") + OdrR("tb1_W4")).ToString("#,0")

                    ' EW00001 requires W5 to equal W51 + W4.
                    ERRCHK(198, OUTCNT) = If(OdrR("tb1_W5") = OdrR("tb1_W51") + OdrR("tb1_W4"), "○", "×")
                    ERRCHK(7, OUTCNT) = "EW00002"

                    ERRCHK(71, OUTCNT) = Val(OdrR("tb1_W27")).ToString("#,0")

                    ' The threshold is 70% truncated: W26 = 1,234 gives 863.8, shown as 863.
                    ERRCHK(135, OUTCNT) = Math.Truncate(Decimal.Parse(OdrR("tb1_W26") * 0.7)).ToString("#,0")

                    ' EW00002 passes when W27 is at least that truncated 70% of W26; EW00003,
                    ' EW00005 and EW00006 apply the same rule to W34/W33, W56/W55 and W62/W61.
                    ERRCHK(199, OUTCNT) = If(OdrR("tb1_W27") >= Math.Truncate(Decimal.Parse(OdrR("tb1_W26") * 0.7)), "○", "×")

                    ERRCHK(8, OUTCNT) = "EW00003"

                    ERRCHK(72, OUTCNT) = Val(OdrR("tb1_W34")).ToString("#,0")

                    ERRCHK(136, OUTCNT) = Math.Truncate(Decimal.Parse(OdrR("tb1_W33") * 0.7)).ToString("#,0")

                    ERRCHK(200, OUTCNT) = If(OdrR("tb1_W34") >= Math.Truncate(Decimal.Parse(OdrR("tb1_W33") * 0.7)), "○", "×")

                    ERRCHK(9, OUTCNT) = "EW00004"

                    ERRCHK(73, OUTCNT) = Val(OdrR("tb1_W8")).ToString("#,0")

                    ERRCHK(137, OUTCNT) = Val(OdrR("tb1_W57") + OdrR("tb1_W63") + OdrR("tb1_W28") + OdrR("tb1_W35")).ToString("#,0")

                    ' EW00004 passes when W8 does not exceed W57 + W63 + W28 + W35.
                    ERRCHK(201, OUTCNT) = If(OdrR("tb1_W8") <= OdrR("tb1_W57") + OdrR("tb1_W63") + OdrR("tb1_W28") + OdrR("tb1_W35"), "○", "×")
                    ERRCHK(10, OUTCNT) = "EW00005"

                    ERRCHK(74, OUTCNT) = Val(OdrR("tb1_W56")).ToString("#,0")

                    ERRCHK(138, OUTCNT) = Math.Truncate(Decimal.Parse(OdrR("tb1_W55") * 0.7)).ToString("#,0")

                    ERRCHK(202, OUTCNT) = If(OdrR("tb1_W56") >= Math.Truncate(Decimal.Parse(OdrR("tb1_W55") * 0.7)), "○", "×")

                    ERRCHK(11, OUTCNT) = "EW00006"

                    ERRCHK(75, OUTCNT) = Val(OdrR("tb1_W62")).ToString("#,0")

                    ERRCHK(139, OUTCNT) = Math.Truncate(Decimal.Parse(OdrR("tb1_W61") * 0.7)).ToString("#,0")

                    ERRCHK(203, OUTCNT) = If(OdrR("tb1_W62") >= Math.Truncate(Decimal.Parse(OdrR("tb1_W61") * 0.7)), "○", "×")

                Loop

            End If

            OdrR.Dispose()
            OdrR = Nothing

            入老CHK年4 = True

            ' Leaves the function right after setting True, so True is returned only when the loop
            ' completes without error.
            Exit Function

        Catch ex As Exception
            Throw New Exception("入老CHK年4 " & ex.Message, ex)
        Finally
            If OdrR IsNot Nothing Then
                OdrR.Dispose()
            End If
        End Try

    End Function


End Class
End Namespace
