Imports System.Data.OleDb
Imports System.Data.SqlClient
Namespace KLTAN13
Partial Public Class FPDCLASSg
    ''' <summary>
    ''' Copies rows of type "B " with month code 04 whose column 30 date lies in the given period.
    ''' Source columns 13-16 and 18-27 go into GETUBS columns 51-64, and source columns 10 and 11
    ''' into 214-215. Returns True when the loop ends. Any failure is rethrown with the function
    ''' name in front, so callers never get False. Rows written before a failure stay written.
    ''' </summary>
    Public Function DGBIS04(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        ' Source column 4 is compared with = before anything else in the row is read, so a row
        ' with any other type never reaches DSPFLG or the date parsing.
        Const SO_FLD As String = "B "
        ' Source column 5 must equal this two-character code exactly, so a row holding "4" with no
        ' leading zero is not picked up by this function or by any other in this file.
        Const TOKU As String = "04"
        ' i holds the GETUBS row index for the current source row. Every write comes after the
        ' lookup that sets it, so the starting 0 is never used as a target.
        Dim i As Integer = 0
        ' KAI_KEY(3) declares four slots, indexes 0 through 3, one per key name below. The same
        ' array goes unchanged to every lookup in the loop.
        Dim KAI_KEY(3) As String

        ' HYOU_SEARCH_FPD receives these names in this order, together with the source table name,
        ' the current source row index and the target table name.
        KAI_KEY(0) = "NENDO"
        KAI_KEY(1) = "TUKI"
        KAI_KEY(2) = "TCD"
        KAI_KEY(3) = "HCD"

        ' The function name is also the result variable. The only exits are the rethrow in the
        ' Catch and the normal return after the loop, and that return sets True first, so this
        ' value is always overwritten.
        DGBIS04 = False
        ' The Try wraps the whole loop, so an exception on one row stops the pass there and later
        ' rows are not looked at. When inBufCnt1 is -1 the loop body never runs, nothing is
        ' written and True is returned.
        Try

            ' inBufCnt1 is used as the index of the last row, not as a count. Rows 0 through
            ' inBufCnt1 are all read.
            For j As Integer = 0 To inBufCnt1
                ' The type code must match "B " exactly, trailing space included, so "B" alone
                ' fails this test. TOKU picks the month code this function handles.
                If SO_FLD = SRTWK(j, 4) AndAlso TOKU = SRTWK(j, 5) Then
                    ' Only rows for which DSPFLG returns True are copied.
                    If DSPFLG(SRTWK, j) Then
                        ' Both sides become six-character yyyyMM text, so the string compare
                        ' follows calendar order: the year comes first and the month always has
                        ' two digits. The range is inclusive at both ends, and the day of the
                        ' month is ignored. DateTime.Parse follows the current culture and throws
                        ' on text it cannot read, which ends the whole pass.
                        If Not (DateTime.Parse(SRTWK(j, 30)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString Or
                                DateTime.Parse(SRTWK(j, 30)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString) Then
                            ' Index i comes from the lookup on the four key names above, and every
                            ' write below goes to that one row.
                            i = HYOU_SEARCH_FPD("SRTWK", j, "GETUBS", KAI_KEY)
                            ' These are assignments, not sums. If two source rows resolve to the
                            ' same summary row, the later row's figures replace the earlier ones.
                            ' For example, 12345 becomes "000000012345". A negative value keeps
                            ' its minus sign in front, and a value longer than twelve digits is
                            ' written in full, not cut. Long.Parse throws on empty, decimal or
                            ' comma-grouped text.
                            GETUBS(i, 51) = Long.Parse(SRTWK(j, 13)).ToString("000000000000").ToString
                            ' For source columns 13 through 16 the target is the source plus 38:
                            ' 13 goes to 51, 14 to 52, and 16 to 54.
                            GETUBS(i, 52) = Long.Parse(SRTWK(j, 14)).ToString("000000000000").ToString
                            GETUBS(i, 53) = Long.Parse(SRTWK(j, 15)).ToString("000000000000").ToString
                            GETUBS(i, 54) = Long.Parse(SRTWK(j, 16)).ToString("000000000000").ToString
                            ' Source column 17 is not read in this function, so from here the
                            ' offset is 37: 18 goes to 55 and 27 to 64. The target block 51-64
                            ' stays without a gap.
                            GETUBS(i, 55) = Long.Parse(SRTWK(j, 18)).ToString("000000000000").ToString
                            GETUBS(i, 56) = Long.Parse(SRTWK(j, 19)).ToString("000000000000").ToString
                            GETUBS(i, 57) = Long.Parse(SRTWK(j, 20)).ToString("000000000000").ToString
                            GETUBS(i, 58) = Long.Parse(SRTWK(j, 21)).ToString("000000000000").ToString
                            GETUBS(i, 59) = Long.Parse(SRTWK(j, 22)).ToString("000000000000").ToString
                            GETUBS(i, 60) = Long.Parse(SRTWK(j, 23)).ToString("000000000000").ToString
                            GETUBS(i, 61) = Long.Parse(SRTWK(j, 24)).ToString("000000000000").ToString
                            GETUBS(i, 62) = Long.Parse(SRTWK(j, 25)).ToString("000000000000").ToString
                            GETUBS(i, 63) = Long.Parse(SRTWK(j, 26)).ToString("000000000000").ToString
                            ' Column 64 closes this month's block, and DGBIS05 starts at 65.
                            ' Widening this block would overwrite the next month's first column.
                            GETUBS(i, 64) = Long.Parse(SRTWK(j, 27)).ToString("000000000000").ToString

                            ' Source columns 10 and 11 go to a second block, two columns per month
                            ' code from 214 upward. Code 09 fills only 224, and codes 10 and 11
                            ' fill none.
                            GETUBS(i, 214) = Long.Parse(SRTWK(j, 10)).ToString("000000000000").ToString
                            ' The pair for code n starts at 214 + 2 × (n − 4). For example, code
                            ' 04 gives 214 and 215, and code 05 gives 216 and 217.
                            GETUBS(i, 215) = Long.Parse(SRTWK(j, 11)).ToString("000000000000").ToString
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' The caught exception is kept as the inner exception. Only the message gains the
            ' function name, so the failing step can be told from the text.
            Throw New Exception("DGBIS04 " & ex.Message, ex)
        End Try

        ' Reached only when every row from 0 to inBufCnt1 has been checked without an exception.
        DGBIS04 = True
        Exit Function

    End Function
    ''' <summary>
    ''' Same steps as DGBIS04 for month code 05. Source columns 13-27 go into 65-79, and columns 10
    ''' and 11 into 216-217.
    ''' </summary>
    Public Function DGBIS05(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        Const SO_FLD As String = "B "
        ' Each function in this file tests a different code, so a row whose column 5 is "05" is
        ' copied only by this function and skipped by the other seven.
        Const TOKU As String = "05"
        Dim i As Integer = 0
        Dim KAI_KEY(3) As String

        KAI_KEY(0) = "NENDO"
        KAI_KEY(1) = "TUKI"
        KAI_KEY(2) = "TCD"
        KAI_KEY(3) = "HCD"

        DGBIS05 = False
        Try

            ' Every call walks all rows from 0 to inBufCnt1 again, so running all eight month
            ' functions reads the whole table eight times.
            For j As Integer = 0 To inBufCnt1
                If SO_FLD = SRTWK(j, 4) AndAlso TOKU = SRTWK(j, 5) Then
                    ' DSPFLG gets the whole table and the row index. Because it comes after the
                    ' type and code test, it is called only for rows of this month code.
                    If DSPFLG(SRTWK, j) Then
                        ' Or, unlike OrElse, always evaluates both comparisons, so the end of the
                        ' period is parsed even for a row already before its start. The period
                        ' texts are parsed only once a row gets this far, so unreadable period
                        ' text raises no error when no row passes the earlier tests.
                        If Not (DateTime.Parse(SRTWK(j, 30)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString Or
                            DateTime.Parse(SRTWK(j, 30)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString) Then
                            ' The lookup runs once per copied row, and all seventeen writes below
                            ' use the index it returns.
                            i = HYOU_SEARCH_FPD("SRTWK", j, "GETUBS", KAI_KEY)
                            ' For all fifteen columns here the target is the source plus 52: 13
                            ' goes to 65 and 27 to 79. Unlike DGBIS04, source column 17 is read
                            ' here and goes to 69.
                            GETUBS(i, 65) = Long.Parse(SRTWK(j, 13)).ToString("000000000000").ToString
                            GETUBS(i, 66) = Long.Parse(SRTWK(j, 14)).ToString("000000000000").ToString
                            GETUBS(i, 67) = Long.Parse(SRTWK(j, 15)).ToString("000000000000").ToString
                            GETUBS(i, 68) = Long.Parse(SRTWK(j, 16)).ToString("000000000000").ToString
                            GETUBS(i, 69) = Long.Parse(SRTWK(j, 17)).ToString("000000000000").ToString
                            GETUBS(i, 70) = Long.Parse(SRTWK(j, 18)).ToString("000000000000").ToString
                            GETUBS(i, 71) = Long.Parse(SRTWK(j, 19)).ToString("000000000000").ToString
                            GETUBS(i, 72) = Long.Parse(SRTWK(j, 20)).ToString("000000000000").ToString
                            GETUBS(i, 73) = Long.Parse(SRTWK(j, 21)).ToString("000000000000").ToString
                            GETUBS(i, 74) = Long.Parse(SRTWK(j, 22)).ToString("000000000000").ToString
                            GETUBS(i, 75) = Long.Parse(SRTWK(j, 23)).ToString("000000000000").ToString
                            GETUBS(i, 76) = Long.Parse(SRTWK(j, 24)).ToString("000000000000").ToString
                            GETUBS(i, 77) = Long.Parse(SRTWK(j, 25)).ToString("000000000000").ToString
                            GETUBS(i, 78) = Long.Parse(SRTWK(j, 26)).ToString("000000000000").ToString
                            ' Column 79 ends this block, and DGBIS06 begins at 80.
                            GETUBS(i, 79) = Long.Parse(SRTWK(j, 27)).ToString("000000000000").ToString

                            ' Source columns 10 and 11 go to 216 and 217, the pair for code 05.
                            GETUBS(i, 216) = Long.Parse(SRTWK(j, 10)).ToString("000000000000").ToString
                            GETUBS(i, 217) = Long.Parse(SRTWK(j, 11)).ToString("000000000000").ToString
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' The new exception is always a plain Exception. A caller looking for the
            ' FormatException or OverflowException raised by Long.Parse must check InnerException.
            Throw New Exception("DGBIS05 " & ex.Message, ex)
        End Try

        DGBIS05 = True
        Exit Function

    End Function
    ''' <summary>
    ''' Same steps for month code 06. Source columns 14-27 go into 80-93, and columns 10 and 11 into
    ''' 218-219.
    ''' </summary>
    Public Function DGBIS06(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        Const SO_FLD As String = "B "
        ' Code 06 starts reading at source column 14, one later than codes 05 and 07, so it fills
        ' fourteen month columns, not fifteen.
        Const TOKU As String = "06"
        Dim i As Integer = 0
        Dim KAI_KEY(3) As String

        KAI_KEY(0) = "NENDO"
        KAI_KEY(1) = "TUKI"
        KAI_KEY(2) = "TCD"
        KAI_KEY(3) = "HCD"

        DGBIS06 = False
        Try

            For j As Integer = 0 To inBufCnt1
                If SO_FLD = SRTWK(j, 4) AndAlso TOKU = SRTWK(j, 5) Then
                    If DSPFLG(SRTWK, j) Then
                        ' When both period arguments fall in the same month, only rows whose
                        ' column 30 is in that month pass. When the start month is after the end
                        ' month, no row passes and the function still returns True.
                        If Not (DateTime.Parse(SRTWK(j, 30)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString Or
                            DateTime.Parse(SRTWK(j, 30)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString) Then
                            i = HYOU_SEARCH_FPD("SRTWK", j, "GETUBS", KAI_KEY)
                            ' The target is the source plus 66: 14 goes to 80 and 27 to 93. Source
                            ' column 13 is not read for this code.
                            GETUBS(i, 80) = Long.Parse(SRTWK(j, 14)).ToString("000000000000").ToString
                            GETUBS(i, 81) = Long.Parse(SRTWK(j, 15)).ToString("000000000000").ToString
                            GETUBS(i, 82) = Long.Parse(SRTWK(j, 16)).ToString("000000000000").ToString
                            GETUBS(i, 83) = Long.Parse(SRTWK(j, 17)).ToString("000000000000").ToString
                            GETUBS(i, 84) = Long.Parse(SRTWK(j, 18)).ToString("000000000000").ToString
                            GETUBS(i, 85) = Long.Parse(SRTWK(j, 19)).ToString("000000000000").ToString
                            GETUBS(i, 86) = Long.Parse(SRTWK(j, 20)).ToString("000000000000").ToString
                            GETUBS(i, 87) = Long.Parse(SRTWK(j, 21)).ToString("000000000000").ToString
                            GETUBS(i, 88) = Long.Parse(SRTWK(j, 22)).ToString("000000000000").ToString
                            GETUBS(i, 89) = Long.Parse(SRTWK(j, 23)).ToString("000000000000").ToString
                            GETUBS(i, 90) = Long.Parse(SRTWK(j, 24)).ToString("000000000000").ToString
                            GETUBS(i, 91) = Long.Parse(SRTWK(j, 25)).ToString("000000000000").ToString
                            GETUBS(i, 92) = Long.Parse(SRTWK(j, 26)).ToString("000000000000").ToString
                            ' Column 93 ends this block, and DGBIS07 starts at 94.
                            GETUBS(i, 93) = Long.Parse(SRTWK(j, 27)).ToString("000000000000").ToString

                            ' Source columns 10 and 11 go to the pair 218-219 for code 06.
                            GETUBS(i, 218) = Long.Parse(SRTWK(j, 10)).ToString("000000000000").ToString
                            GETUBS(i, 219) = Long.Parse(SRTWK(j, 11)).ToString("000000000000").ToString
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            Throw New Exception("DGBIS06 " & ex.Message, ex)
        End Try

        DGBIS06 = True
        Exit Function

    End Function
    ''' <summary>
    ''' Same steps for month code 07. Source columns 13-27 go into 94-108, and columns 10 and 11
    ''' into 220-221.
    ''' </summary>
    Public Function DGBIS07(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        Const SO_FLD As String = "B "
        Const TOKU As String = "07"
        Dim i As Integer = 0
        Dim KAI_KEY(3) As String

        KAI_KEY(0) = "NENDO"
        KAI_KEY(1) = "TUKI"
        KAI_KEY(2) = "TCD"
        KAI_KEY(3) = "HCD"

        DGBIS07 = False
        Try

            For j As Integer = 0 To inBufCnt1
                If SO_FLD = SRTWK(j, 4) AndAlso TOKU = SRTWK(j, 5) Then
                    If DSPFLG(SRTWK, j) Then
                        If Not (DateTime.Parse(SRTWK(j, 30)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString Or
                            DateTime.Parse(SRTWK(j, 30)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString) Then
                            ' Only this function's columns of row i are written. Cells another
                            ' month function has already set on the same row stay as they are, so
                            ' one GETUBS row can hold several months side by side.
                            i = HYOU_SEARCH_FPD("SRTWK", j, "GETUBS", KAI_KEY)
                            ' The target is the source plus 81: 13 goes to 94 and 27 to 108.
                            GETUBS(i, 94) = Long.Parse(SRTWK(j, 13)).ToString("000000000000").ToString
                            GETUBS(i, 95) = Long.Parse(SRTWK(j, 14)).ToString("000000000000").ToString
                            GETUBS(i, 96) = Long.Parse(SRTWK(j, 15)).ToString("000000000000").ToString
                            GETUBS(i, 97) = Long.Parse(SRTWK(j, 16)).ToString("000000000000").ToString
                            GETUBS(i, 98) = Long.Parse(SRTWK(j, 17)).ToString("000000000000").ToString
                            GETUBS(i, 99) = Long.Parse(SRTWK(j, 18)).ToString("000000000000").ToString
                            GETUBS(i, 100) = Long.Parse(SRTWK(j, 19)).ToString("000000000000").ToString
                            GETUBS(i, 101) = Long.Parse(SRTWK(j, 20)).ToString("000000000000").ToString
                            GETUBS(i, 102) = Long.Parse(SRTWK(j, 21)).ToString("000000000000").ToString
                            GETUBS(i, 103) = Long.Parse(SRTWK(j, 22)).ToString("000000000000").ToString
                            GETUBS(i, 104) = Long.Parse(SRTWK(j, 23)).ToString("000000000000").ToString
                            GETUBS(i, 105) = Long.Parse(SRTWK(j, 24)).ToString("000000000000").ToString
                            GETUBS(i, 106) = Long.Parse(SRTWK(j, 25)).ToString("000000000000").ToString
                            GETUBS(i, 107) = Long.Parse(SRTWK(j, 26)).ToString("000000000000").ToString
                            ' Column 108 ends this block, and DGBIS08 starts at 109.
                            GETUBS(i, 108) = Long.Parse(SRTWK(j, 27)).ToString("000000000000").ToString

                            ' Source columns 10 and 11 go to the pair 220-221 for code 07.
                            GETUBS(i, 220) = Long.Parse(SRTWK(j, 10)).ToString("000000000000").ToString
                            GETUBS(i, 221) = Long.Parse(SRTWK(j, 11)).ToString("000000000000").ToString
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            Throw New Exception("DGBIS07 " & ex.Message, ex)
        End Try

        DGBIS07 = True
        Exit Function

    End Function
    ''' <summary>
    ''' Same steps for month code 08. Source columns 13-27 go into 109-123, and columns 10 and 11
    ''' into 222-223.
    ''' </summary>
    Public Function DGBIS08(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        Const SO_FLD As String = "B "
        Const TOKU As String = "08"
        Dim i As Integer = 0
        Dim KAI_KEY(3) As String

        KAI_KEY(0) = "NENDO"
        KAI_KEY(1) = "TUKI"
        KAI_KEY(2) = "TCD"
        KAI_KEY(3) = "HCD"

        DGBIS08 = False
        Try

            For j As Integer = 0 To inBufCnt1
                If SO_FLD = SRTWK(j, 4) AndAlso TOKU = SRTWK(j, 5) Then
                    If DSPFLG(SRTWK, j) Then
                        If Not (DateTime.Parse(SRTWK(j, 30)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString Or
                            DateTime.Parse(SRTWK(j, 30)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString) Then
                            i = HYOU_SEARCH_FPD("SRTWK", j, "GETUBS", KAI_KEY)
                            ' The target is the source plus 96: 13 goes to 109 and 27 to 123.
                            GETUBS(i, 109) = Long.Parse(SRTWK(j, 13)).ToString("000000000000").ToString
                            GETUBS(i, 110) = Long.Parse(SRTWK(j, 14)).ToString("000000000000").ToString
                            GETUBS(i, 111) = Long.Parse(SRTWK(j, 15)).ToString("000000000000").ToString
                            GETUBS(i, 112) = Long.Parse(SRTWK(j, 16)).ToString("000000000000").ToString
                            GETUBS(i, 113) = Long.Parse(SRTWK(j, 17)).ToString("000000000000").ToString
                            GETUBS(i, 114) = Long.Parse(SRTWK(j, 18)).ToString("000000000000").ToString
                            GETUBS(i, 115) = Long.Parse(SRTWK(j, 19)).ToString("000000000000").ToString
                            GETUBS(i, 116) = Long.Parse(SRTWK(j, 20)).ToString("000000000000").ToString
                            GETUBS(i, 117) = Long.Parse(SRTWK(j, 21)).ToString("000000000000").ToString
                            GETUBS(i, 118) = Long.Parse(SRTWK(j, 22)).ToString("000000000000").ToString
                            GETUBS(i, 119) = Long.Parse(SRTWK(j, 23)).ToString("000000000000").ToString
                            GETUBS(i, 120) = Long.Parse(SRTWK(j, 24)).ToString("000000000000").ToString
                            GETUBS(i, 121) = Long.Parse(SRTWK(j, 25)).ToString("000000000000").ToString
                            GETUBS(i, 122) = Long.Parse(SRTWK(j, 26)).ToString("000000000000").ToString
                            ' Column 123 ends this block, and DGBIS09 starts at 124.
                            GETUBS(i, 123) = Long.Parse(SRTWK(j, 27)).ToString("000000000000").ToString

                            ' Source columns 10 and 11 go to the pair 222-223 for code 08.
                            GETUBS(i, 222) = Long.Parse(SRTWK(j, 10)).ToString("000000000000").ToString
                            GETUBS(i, 223) = Long.Parse(SRTWK(j, 11)).ToString("000000000000").ToString
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            Throw New Exception("DGBIS08 " & ex.Message, ex)
        End Try

        DGBIS08 = True
        Exit Function

    End Function
    ''' <summary>
    ''' Same steps for month code 09. Source columns 13-27 go into 124-138, and only column 10 goes
    ''' into 224.
    ''' </summary>
    Public Function DGBIS09(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        Const SO_FLD As String = "B "
        Const TOKU As String = "09"
        Dim i As Integer = 0
        Dim KAI_KEY(3) As String

        KAI_KEY(0) = "NENDO"
        KAI_KEY(1) = "TUKI"
        KAI_KEY(2) = "TCD"
        KAI_KEY(3) = "HCD"

        DGBIS09 = False
        Try

            For j As Integer = 0 To inBufCnt1
                If SO_FLD = SRTWK(j, 4) AndAlso TOKU = SRTWK(j, 5) Then
                    If DSPFLG(SRTWK, j) Then
                        If Not (DateTime.Parse(SRTWK(j, 30)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString Or
                            DateTime.Parse(SRTWK(j, 30)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString) Then
                            i = HYOU_SEARCH_FPD("SRTWK", j, "GETUBS", KAI_KEY)
                            ' The target is the source plus 111: 13 goes to 124 and 27 to 138.
                            GETUBS(i, 124) = Long.Parse(SRTWK(j, 13)).ToString("000000000000").ToString
                            GETUBS(i, 125) = Long.Parse(SRTWK(j, 14)).ToString("000000000000").ToString
                            GETUBS(i, 126) = Long.Parse(SRTWK(j, 15)).ToString("000000000000").ToString
                            GETUBS(i, 127) = Long.Parse(SRTWK(j, 16)).ToString("000000000000").ToString
                            GETUBS(i, 128) = Long.Parse(SRTWK(j, 17)).ToString("000000000000").ToString
                            GETUBS(i, 129) = Long.Parse(SRTWK(j, 18)).ToString("000000000000").ToString
                            GETUBS(i, 130) = Long.Parse(SRTWK(j, 19)).ToString("000000000000").ToString
                            GETUBS(i, 131) = Long.Parse(SRTWK(j, 20)).ToString("000000000000").ToString
                            GETUBS(i, 132) = Long.Parse(SRTWK(j, 21)).ToString("000000000000").ToString
                            GETUBS(i, 133) = Long.Parse(SRTWK(j, 22)).ToString("000000000000").ToString
                            GETUBS(i, 134) = Long.Parse(SRTWK(j, 23)).ToString("000000000000").ToString
                            GETUBS(i, 135) = Long.Parse(SRTWK(j, 24)).ToString("000000000000").ToString
                            GETUBS(i, 136) = Long.Parse(SRTWK(j, 25)).ToString("000000000000").ToString
                            GETUBS(i, 137) = Long.Parse(SRTWK(j, 26)).ToString("000000000000").ToString
                            GETUBS(i, 138) = Long.Parse(SRTWK(j, 27)).ToString("000000000000").ToString

                            ' Only source column 10 is copied. Source column 11 is not read for
                            ' this code, and no function in this file writes column 225.
                            GETUBS(i, 224) = Long.Parse(SRTWK(j, 10)).ToString("000000000000").ToString
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            Throw New Exception("DGBIS09 " & ex.Message, ex)
        End Try

        DGBIS09 = True
        Exit Function

    End Function
    ''' <summary>
    ''' Same steps for month code 10. Source columns 13-25 go into 139-151, with no second block.
    ''' </summary>
    Public Function DGBIS10(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        Const SO_FLD As String = "B "
        ' Codes 10 and 11 read only source columns 13 through 25, so columns 26 and 27 are never
        ' read for rows of these codes.
        Const TOKU As String = "10"
        Dim i As Integer = 0
        Dim KAI_KEY(3) As String

        KAI_KEY(0) = "NENDO"
        KAI_KEY(1) = "TUKI"
        KAI_KEY(2) = "TCD"
        KAI_KEY(3) = "HCD"

        DGBIS10 = False
        Try

            For j As Integer = 0 To inBufCnt1
                If SO_FLD = SRTWK(j, 4) AndAlso TOKU = SRTWK(j, 5) Then
                    If DSPFLG(SRTWK, j) Then
                        If Not (DateTime.Parse(SRTWK(j, 30)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString Or
                            DateTime.Parse(SRTWK(j, 30)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString) Then
                            i = HYOU_SEARCH_FPD("SRTWK", j, "GETUBS", KAI_KEY)
                            ' The target is the source plus 126: 13 goes to 139 and 25 to 151.
                            ' Nothing from source columns 10 or 11 is copied for this code.
                            GETUBS(i, 139) = Long.Parse(SRTWK(j, 13)).ToString("000000000000").ToString
                            GETUBS(i, 140) = Long.Parse(SRTWK(j, 14)).ToString("000000000000").ToString
                            GETUBS(i, 141) = Long.Parse(SRTWK(j, 15)).ToString("000000000000").ToString
                            GETUBS(i, 142) = Long.Parse(SRTWK(j, 16)).ToString("000000000000").ToString
                            GETUBS(i, 143) = Long.Parse(SRTWK(j, 17)).ToString("000000000000").ToString
                            GETUBS(i, 144) = Long.Parse(SRTWK(j, 18)).ToString("000000000000").ToString
                            GETUBS(i, 145) = Long.Parse(SRTWK(j, 19)).ToString("000000000000").ToString
                            GETUBS(i, 146) = Long.Parse(SRTWK(j, 20)).ToString("000000000000").ToString
                            GETUBS(i, 147) = Long.Parse(SRTWK(j, 21)).ToString("000000000000").ToString
                            GETUBS(i, 148) = Long.Parse(SRTWK(j, 22)).ToString("000000000000").ToString
                            GETUBS(i, 149) = Long.Parse(SRTWK(j, 23)).ToString("000000000000").ToString
                            GETUBS(i, 150) = Long.Parse(SRTWK(j, 24)).ToString("000000000000").ToString
                            ' Column 151 ends this block, and DGBIS11 begins at 152.
                            GETUBS(i, 151) = Long.Parse(SRTWK(j, 25)).ToString("000000000000").ToString
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            Throw New Exception("DGBIS10 " & ex.Message, ex)
        End Try

        DGBIS10 = True
        Exit Function

    End Function
    ''' <summary>
    ''' Same steps for month code 11. Source columns 13-25 go into 152-164, but 158 and 159 depend
    ''' on the summary row's first column.
    ''' </summary>
    Public Function DGBIS11(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        Const SO_FLD As String = "B "
        Const TOKU As String = "11"
        Dim i As Integer = 0
        Dim KAI_KEY(3) As String

        KAI_KEY(0) = "NENDO"
        KAI_KEY(1) = "TUKI"
        KAI_KEY(2) = "TCD"
        KAI_KEY(3) = "HCD"

        DGBIS11 = False
        Try

            For j As Integer = 0 To inBufCnt1
                If SO_FLD = SRTWK(j, 4) AndAlso TOKU = SRTWK(j, 5) Then
                    If DSPFLG(SRTWK, j) Then
                        If Not (DateTime.Parse(SRTWK(j, 30)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString Or
                            DateTime.Parse(SRTWK(j, 30)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString) Then
                            i = HYOU_SEARCH_FPD("SRTWK", j, "GETUBS", KAI_KEY)
                            ' The target is the source plus 139: 13 goes to 152 and 25 to 164.
                            GETUBS(i, 152) = Long.Parse(SRTWK(j, 13)).ToString("000000000000").ToString
                            GETUBS(i, 153) = Long.Parse(SRTWK(j, 14)).ToString("000000000000").ToString
                            GETUBS(i, 154) = Long.Parse(SRTWK(j, 15)).ToString("000000000000").ToString
                            GETUBS(i, 155) = Long.Parse(SRTWK(j, 16)).ToString("000000000000").ToString
                            GETUBS(i, 156) = Long.Parse(SRTWK(j, 17)).ToString("000000000000").ToString
                            GETUBS(i, 157) = Long.Parse(SRTWK(j, 18)).ToString("000000000000").ToString
                            ' IIf evaluates both branches, so Long.Parse runs and can throw even
                            ' when the row takes the 0 branch. GETUBS(i, 0) is compared as text
                            ' against the literal, character by character. The 0 branch is stored
                            ' as "0", not padded to twelve digits like the other cells.
                            GETUBS(i, 158) = IIf(GETUBS(i, 0) >= "2000/01/01", 0, Long.Parse(SRTWK(j, 19)).ToString("000000000000").ToString)
                            ' Text that starts with the whole literal, or first differs from it at
                            ' a larger character, takes the 0 branch. An empty string compares
                            ' smaller and takes the parsed branch. The same test decides columns
                            ' 158 and 159 together, so they always take the same branch for a row.
                            GETUBS(i, 159) = IIf(GETUBS(i, 0) >= "2000/01/01", 0, Long.Parse(SRTWK(j, 20)).ToString("000000000000").ToString)
                            ' From here the offset of 139 applies again with no condition: 21 goes
                            ' to 160.
                            GETUBS(i, 160) = Long.Parse(SRTWK(j, 21)).ToString("000000000000").ToString
                            GETUBS(i, 161) = Long.Parse(SRTWK(j, 22)).ToString("000000000000").ToString
                            GETUBS(i, 162) = Long.Parse(SRTWK(j, 23)).ToString("000000000000").ToString
                            GETUBS(i, 163) = Long.Parse(SRTWK(j, 24)).ToString("000000000000").ToString
                            ' Column 164 is the highest month-block column written in this file.
                            ' The second block starts at 214, so no function here writes columns
                            ' 165 through 213.
                            GETUBS(i, 164) = Long.Parse(SRTWK(j, 25)).ToString("000000000000").ToString
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            Throw New Exception("DGBIS11 " & ex.Message, ex)
        End Try

        DGBIS11 = True
        Exit Function

    End Function
End Class
End Namespace
