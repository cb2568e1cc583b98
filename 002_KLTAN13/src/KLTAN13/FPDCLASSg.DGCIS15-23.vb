' Nine routines copy groups of fifteen amounts from the work table SRTWK into the tables GETUCS2,
' GETUCS3 and GETUCS4, one branch code ("15" to "23") per routine. Each routine walks SRTWK rows 0
' through inBufCnt1 and keeps a row only if it passes four tests: column 4 is "C ", column 5 is
' the routine's branch code, DSPFLG accepts the row, and the column-30 date falls in the requested
' month range. For each kept row it asks HYOU_SEARCH_FPD for a target row index, using the key
' columns NENDO, TUKI, TCD and HCD. It then writes SRTWK columns 13 to 27 there as 12-digit
' zero-padded text. Together the nine routines fill one continuous run of columns: branch 15
' starts at GETUCS2 column 31, each later branch takes the next fifteen columns, and after column
' 59 of a table the run continues at column 6 of the next table. No two routines write the same
' column, and all of them only read SRTWK and overwrite cells of the shared GETUCS tables.
Namespace KLTAN13
Partial Public Class FPDCLASSg

#Region "データ検索"
    ''' <summary>
    ''' Branch 15 writes SRTWK column n into GETUCS2 column n + 18, so source columns 13..27 become
    ''' target columns 31..45. It returns True when the loop completes and otherwise throws, so a
    ''' caller never gets False back. Both arguments must be text that DateTime.Parse accepts under
    ''' the current culture. Only their year and month matter.
    ''' </summary>
    Public Function DGCIS15(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean

        ' The subject code includes a trailing space. A row whose column 4 holds a trimmed "C" is
        ' therefore skipped.
        Dim i科目 As String = "C "
        ' The branch code is compared as text, so "15" matches but "015" or " 15" does not.
        Dim i枝番 As String = "15"
        Dim j As Integer = 0
        ' These are the four key column names passed to HYOU_SEARCH_FPD. The index it returns is
        ' the row that receives this source row's amounts.
        Dim groupkey() As String = New String() {"NENDO", "TUKI", "TCD", "HCD"}

        ' The result starts as False. Because the Catch always rethrows, the assignment of True at
        ' the end is reached only after the whole loop has run without error.
        DGCIS15 = False
        Try
            ' inBufCnt1 is an inclusive upper index: a value of 4 visits rows 0 to 4. A value of
            ' -1 skips the loop entirely, and the function still returns True.
            For i As Integer = 0 To inBufCnt1
                ' The cheap text checks on columns 4 and 5 run before any date parsing, so rows of
                ' other subjects or branches never reach DateTime.Parse. If no row gets past them,
                ' the range arguments are never parsed at all, and an unparseable range does not
                ' raise an error.
                If i科目 = SRTWK(i, 4) Then
                    If i枝番 = SRTWK(i, 5) Then
                        ' Rows accepted by DSPFLG then face the range test below, whose empty Then
                        ' branch discards rows outside the range. Both dates are reduced to
                        ' six-digit yyyyMM text, whose string order matches month order. For
                        ' example, a column-30 date of 2024/03/15 gives "202403", which passes a
                        ' range of 2024/01/01 to 2024/03/01 ("202401".."202403") even though the
                        ' day is past the end date's day. VB's And evaluates both comparisons
                        ' every time.
                        If DSPFLG(SRTWK, i) = True Then
                            '指定された期間内か？
                            If (DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString >= DateTime.Parse(g開始年月).ToString("yyyyMM").ToString And DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString <= DateTime.Parse(g終了年月).ToString("yyyyMM").ToString) = False Then
                            Else
                                ' The returned j is the GETUCS2 row for all fifteen writes below.
                                ' Values are assigned, not summed. If two kept rows resolve to the
                                ' same j, the later row's amounts replace the earlier ones.
                                j = HYOU_SEARCH_FPD("SRTWK", i, "GETUCS2", groupkey)
                                ' Each amount goes through Long.Parse and back out through a
                                ' twelve-zero format, so "1234" becomes "000000001234". A blank or
                                ' non-numeric cell throws and ends the loop. A negative value
                                ' keeps its sign ahead of the padding ("-5" becomes
                                ' "-000000000005"). Values longer than twelve digits are written
                                ' in full, not cut.
                                GETUCS2(j, 31) = Long.Parse(SRTWK(i, 13)).ToString("000000000000").ToString
                                GETUCS2(j, 32) = Long.Parse(SRTWK(i, 14)).ToString("000000000000").ToString
                                GETUCS2(j, 33) = Long.Parse(SRTWK(i, 15)).ToString("000000000000").ToString
                                GETUCS2(j, 34) = Long.Parse(SRTWK(i, 16)).ToString("000000000000").ToString
                                GETUCS2(j, 35) = Long.Parse(SRTWK(i, 17)).ToString("000000000000").ToString
                                GETUCS2(j, 36) = Long.Parse(SRTWK(i, 18)).ToString("000000000000").ToString
                                GETUCS2(j, 37) = Long.Parse(SRTWK(i, 19)).ToString("000000000000").ToString
                                GETUCS2(j, 38) = Long.Parse(SRTWK(i, 20)).ToString("000000000000").ToString
                                GETUCS2(j, 39) = Long.Parse(SRTWK(i, 21)).ToString("000000000000").ToString
                                GETUCS2(j, 40) = Long.Parse(SRTWK(i, 22)).ToString("000000000000").ToString
                                GETUCS2(j, 41) = Long.Parse(SRTWK(i, 23)).ToString("000000000000").ToString
                                GETUCS2(j, 42) = Long.Parse(SRTWK(i, 24)).ToString("000000000000").ToString
                                GETUCS2(j, 43) = Long.Parse(SRTWK(i, 25)).ToString("000000000000").ToString
                                GETUCS2(j, 44) = Long.Parse(SRTWK(i, 26)).ToString("000000000000").ToString
                                ' Column 27 is the fifteenth and last amount, closing this run at
                                ' GETUCS2 column 45. DGCIS16 carries on from column 46.
                                GETUCS2(j, 45) = Long.Parse(SRTWK(i, 27)).ToString("000000000000").ToString
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' Any failure is rethrown with the routine name placed before the original message,
            ' and the original exception is kept as InnerException. Cells already written for
            ' earlier rows are not rolled back.
            Throw New Exception("DGCIS15 " + ex.Message, ex)
        End Try

        DGCIS15 = True

    End Function
    ''' <summary>
    ''' Branch 16 uses the same filters and conversion, but its amounts span two tables. SRTWK
    ''' columns 13..26 fill GETUCS2 columns 46..59 (source + 33), and column 27 alone goes to
    ''' GETUCS3 column 6, where the run wraps into the next table.
    ''' </summary>
    Public Function DGCIS16(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean

        Dim i科目 As String = "C "
        ' Only rows whose column 5 reads exactly "16" reach the copy below.
        Dim i枝番 As String = "16"
        Dim j As Integer = 0
        Dim groupkey() As String = New String() {"NENDO", "TUKI", "TCD", "HCD"}

        DGCIS16 = False
        Try
            For i As Integer = 0 To inBufCnt1
                If i科目 = SRTWK(i, 4) Then
                    If i枝番 = SRTWK(i, 5) Then
                        If DSPFLG(SRTWK, i) = True Then
                            '指定された期間内か？
                            If (DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString >= DateTime.Parse(g開始年月).ToString("yyyyMM").ToString And DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString <= DateTime.Parse(g終了年月).ToString("yyyyMM").ToString) = False Then
                            Else
                                ' This first lookup supplies the GETUCS2 row for the fourteen
                                ' amounts that end at column 59.
                                j = HYOU_SEARCH_FPD("SRTWK", i, "GETUCS2", groupkey)
                                GETUCS2(j, 46) = Long.Parse(SRTWK(i, 13)).ToString("000000000000").ToString
                                GETUCS2(j, 47) = Long.Parse(SRTWK(i, 14)).ToString("000000000000").ToString
                                GETUCS2(j, 48) = Long.Parse(SRTWK(i, 15)).ToString("000000000000").ToString
                                GETUCS2(j, 49) = Long.Parse(SRTWK(i, 16)).ToString("000000000000").ToString
                                GETUCS2(j, 50) = Long.Parse(SRTWK(i, 17)).ToString("000000000000").ToString
                                GETUCS2(j, 51) = Long.Parse(SRTWK(i, 18)).ToString("000000000000").ToString
                                GETUCS2(j, 52) = Long.Parse(SRTWK(i, 19)).ToString("000000000000").ToString
                                GETUCS2(j, 53) = Long.Parse(SRTWK(i, 20)).ToString("000000000000").ToString
                                GETUCS2(j, 54) = Long.Parse(SRTWK(i, 21)).ToString("000000000000").ToString
                                GETUCS2(j, 55) = Long.Parse(SRTWK(i, 22)).ToString("000000000000").ToString
                                GETUCS2(j, 56) = Long.Parse(SRTWK(i, 23)).ToString("000000000000").ToString
                                GETUCS2(j, 57) = Long.Parse(SRTWK(i, 24)).ToString("000000000000").ToString
                                GETUCS2(j, 58) = Long.Parse(SRTWK(i, 25)).ToString("000000000000").ToString
                                GETUCS2(j, 59) = Long.Parse(SRTWK(i, 26)).ToString("000000000000").ToString
                                ' A second lookup is made because the same key is located
                                ' separately in GETUCS3 and may sit at a different row index
                                ' there. Reusing j overwrites the GETUCS2 index, so any later
                                ' GETUCS2 write would need its own lookup.
                                j = HYOU_SEARCH_FPD("SRTWK", i, "GETUCS3", groupkey)
                                GETUCS3(j, 6) = Long.Parse(SRTWK(i, 27)).ToString("000000000000").ToString
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' An error here can leave a row half-copied. For example, if column 27 fails to parse,
            ' GETUCS2 columns 46..59 are already written while GETUCS3 column 6 is not.
            Throw New Exception("DGCIS16 " + ex.Message, ex)
        End Try

        DGCIS16 = True

    End Function
    ''' <summary>
    ''' Branch 17 writes only to GETUCS3, starting at column 7, just after the single cell DGCIS16
    ''' places in column 6. The target column is the source column minus 6, so 13 goes to 7 and 27
    ''' goes to 21.
    ''' </summary>
    Public Function DGCIS17(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean

        Dim i科目 As String = "C "
        Dim i枝番 As String = "17"
        Dim j As Integer = 0
        Dim groupkey() As String = New String() {"NENDO", "TUKI", "TCD", "HCD"}

        DGCIS17 = False
        Try
            ' The row scan, code checks, DSPFLG gate and month test work exactly as in DGCIS15.
            ' Only the branch code and the target columns differ.
            For i As Integer = 0 To inBufCnt1
                If i科目 = SRTWK(i, 4) Then
                    If i枝番 = SRTWK(i, 5) Then
                        If DSPFLG(SRTWK, i) = True Then
                            '指定された期間内か？
                            If (DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString >= DateTime.Parse(g開始年月).ToString("yyyyMM").ToString And DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString <= DateTime.Parse(g終了年月).ToString("yyyyMM").ToString) = False Then
                            Else
                                ' A single lookup is enough here because every amount goes to one
                                ' GETUCS3 row.
                                j = HYOU_SEARCH_FPD("SRTWK", i, "GETUCS3", groupkey)
                                GETUCS3(j, 7) = Long.Parse(SRTWK(i, 13)).ToString("000000000000").ToString
                                GETUCS3(j, 8) = Long.Parse(SRTWK(i, 14)).ToString("000000000000").ToString
                                GETUCS3(j, 9) = Long.Parse(SRTWK(i, 15)).ToString("000000000000").ToString
                                GETUCS3(j, 10) = Long.Parse(SRTWK(i, 16)).ToString("000000000000").ToString
                                GETUCS3(j, 11) = Long.Parse(SRTWK(i, 17)).ToString("000000000000").ToString
                                GETUCS3(j, 12) = Long.Parse(SRTWK(i, 18)).ToString("000000000000").ToString
                                GETUCS3(j, 13) = Long.Parse(SRTWK(i, 19)).ToString("000000000000").ToString
                                GETUCS3(j, 14) = Long.Parse(SRTWK(i, 20)).ToString("000000000000").ToString
                                GETUCS3(j, 15) = Long.Parse(SRTWK(i, 21)).ToString("000000000000").ToString
                                GETUCS3(j, 16) = Long.Parse(SRTWK(i, 22)).ToString("000000000000").ToString
                                GETUCS3(j, 17) = Long.Parse(SRTWK(i, 23)).ToString("000000000000").ToString
                                GETUCS3(j, 18) = Long.Parse(SRTWK(i, 24)).ToString("000000000000").ToString
                                GETUCS3(j, 19) = Long.Parse(SRTWK(i, 25)).ToString("000000000000").ToString
                                GETUCS3(j, 20) = Long.Parse(SRTWK(i, 26)).ToString("000000000000").ToString
                                ' The run ends at GETUCS3 column 21, and DGCIS18 starts at 22.
                                GETUCS3(j, 21) = Long.Parse(SRTWK(i, 27)).ToString("000000000000").ToString
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            Throw New Exception("DGCIS17 " + ex.Message, ex)
        End Try

        DGCIS17 = True

    End Function
    ''' <summary>
    ''' Branch 18 maps SRTWK column n to GETUCS3 column n + 9, so 13..27 become 22..36.
    ''' </summary>
    Public Function DGCIS18(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean

        Dim i科目 As String = "C "
        Dim i枝番 As String = "18"
        Dim j As Integer = 0
        Dim groupkey() As String = New String() {"NENDO", "TUKI", "TCD", "HCD"}

        DGCIS18 = False
        Try
            For i As Integer = 0 To inBufCnt1
                If i科目 = SRTWK(i, 4) Then
                    If i枝番 = SRTWK(i, 5) Then
                        If DSPFLG(SRTWK, i) = True Then
                            '指定された期間内か？
                            If (DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString >= DateTime.Parse(g開始年月).ToString("yyyyMM").ToString And DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString <= DateTime.Parse(g終了年月).ToString("yyyyMM").ToString) = False Then
                            Else
                                ' Because cells are assigned, two kept rows that resolve to the
                                ' same j leave only the later row's values in columns 22..36.
                                j = HYOU_SEARCH_FPD("SRTWK", i, "GETUCS3", groupkey)
                                GETUCS3(j, 22) = Long.Parse(SRTWK(i, 13)).ToString("000000000000").ToString
                                GETUCS3(j, 23) = Long.Parse(SRTWK(i, 14)).ToString("000000000000").ToString
                                GETUCS3(j, 24) = Long.Parse(SRTWK(i, 15)).ToString("000000000000").ToString
                                GETUCS3(j, 25) = Long.Parse(SRTWK(i, 16)).ToString("000000000000").ToString
                                GETUCS3(j, 26) = Long.Parse(SRTWK(i, 17)).ToString("000000000000").ToString
                                GETUCS3(j, 27) = Long.Parse(SRTWK(i, 18)).ToString("000000000000").ToString
                                GETUCS3(j, 28) = Long.Parse(SRTWK(i, 19)).ToString("000000000000").ToString
                                GETUCS3(j, 29) = Long.Parse(SRTWK(i, 20)).ToString("000000000000").ToString
                                GETUCS3(j, 30) = Long.Parse(SRTWK(i, 21)).ToString("000000000000").ToString
                                GETUCS3(j, 31) = Long.Parse(SRTWK(i, 22)).ToString("000000000000").ToString
                                GETUCS3(j, 32) = Long.Parse(SRTWK(i, 23)).ToString("000000000000").ToString
                                GETUCS3(j, 33) = Long.Parse(SRTWK(i, 24)).ToString("000000000000").ToString
                                GETUCS3(j, 34) = Long.Parse(SRTWK(i, 25)).ToString("000000000000").ToString
                                GETUCS3(j, 35) = Long.Parse(SRTWK(i, 26)).ToString("000000000000").ToString
                                ' Column 36 ends this branch, and DGCIS19 continues at 37.
                                GETUCS3(j, 36) = Long.Parse(SRTWK(i, 27)).ToString("000000000000").ToString
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            Throw New Exception("DGCIS18 " + ex.Message, ex)
        End Try

        DGCIS18 = True

    End Function
    ''' <summary>
    ''' Branch 19 maps SRTWK column n to GETUCS3 column n + 24, filling 37..51. This leaves GETUCS3
    ''' columns 52..59 for the first part of branch 20.
    ''' </summary>
    Public Function DGCIS19(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean

        Dim i科目 As String = "C "
        Dim i枝番 As String = "19"
        Dim j As Integer = 0
        Dim groupkey() As String = New String() {"NENDO", "TUKI", "TCD", "HCD"}

        DGCIS19 = False
        Try
            For i As Integer = 0 To inBufCnt1
                If i科目 = SRTWK(i, 4) Then
                    If i枝番 = SRTWK(i, 5) Then
                        If DSPFLG(SRTWK, i) = True Then
                            '指定された期間内か？
                            If (DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString >= DateTime.Parse(g開始年月).ToString("yyyyMM").ToString And DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString <= DateTime.Parse(g終了年月).ToString("yyyyMM").ToString) = False Then
                            Else
                                ' The same key lookup as the other GETUCS3 writers, so rows of
                                ' branches 16 to 20 with equal key values can resolve to one
                                ' GETUCS3 row, each filling its own columns.
                                j = HYOU_SEARCH_FPD("SRTWK", i, "GETUCS3", groupkey)
                                GETUCS3(j, 37) = Long.Parse(SRTWK(i, 13)).ToString("000000000000").ToString
                                GETUCS3(j, 38) = Long.Parse(SRTWK(i, 14)).ToString("000000000000").ToString
                                GETUCS3(j, 39) = Long.Parse(SRTWK(i, 15)).ToString("000000000000").ToString
                                GETUCS3(j, 40) = Long.Parse(SRTWK(i, 16)).ToString("000000000000").ToString
                                GETUCS3(j, 41) = Long.Parse(SRTWK(i, 17)).ToString("000000000000").ToString
                                GETUCS3(j, 42) = Long.Parse(SRTWK(i, 18)).ToString("000000000000").ToString
                                GETUCS3(j, 43) = Long.Parse(SRTWK(i, 19)).ToString("000000000000").ToString
                                GETUCS3(j, 44) = Long.Parse(SRTWK(i, 20)).ToString("000000000000").ToString
                                GETUCS3(j, 45) = Long.Parse(SRTWK(i, 21)).ToString("000000000000").ToString
                                GETUCS3(j, 46) = Long.Parse(SRTWK(i, 22)).ToString("000000000000").ToString
                                GETUCS3(j, 47) = Long.Parse(SRTWK(i, 23)).ToString("000000000000").ToString
                                GETUCS3(j, 48) = Long.Parse(SRTWK(i, 24)).ToString("000000000000").ToString
                                GETUCS3(j, 49) = Long.Parse(SRTWK(i, 25)).ToString("000000000000").ToString
                                GETUCS3(j, 50) = Long.Parse(SRTWK(i, 26)).ToString("000000000000").ToString
                                GETUCS3(j, 51) = Long.Parse(SRTWK(i, 27)).ToString("000000000000").ToString
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            Throw New Exception("DGCIS19 " + ex.Message, ex)
        End Try

        DGCIS19 = True

    End Function
    ''' <summary>
    ''' Branch 20 is the second routine split across tables. SRTWK columns 13..20 (eight amounts)
    ''' fill GETUCS3 columns 52..59 at source + 39. Columns 21..27 (seven amounts) fill GETUCS4
    ''' columns 6..12 at source - 15, so column 21 lands in column 6.
    ''' </summary>
    Public Function DGCIS20(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean

        Dim i科目 As String = "C "
        Dim i枝番 As String = "20"
        Dim j As Integer = 0
        Dim groupkey() As String = New String() {"NENDO", "TUKI", "TCD", "HCD"}

        DGCIS20 = False
        Try
            For i As Integer = 0 To inBufCnt1
                If i科目 = SRTWK(i, 4) Then
                    If i枝番 = SRTWK(i, 5) Then
                        If DSPFLG(SRTWK, i) = True Then
                            '指定された期間内か？
                            If (DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString >= DateTime.Parse(g開始年月).ToString("yyyyMM").ToString And DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString <= DateTime.Parse(g終了年月).ToString("yyyyMM").ToString) = False Then
                            Else
                                ' This lookup gives the GETUCS3 row for the eight amounts that end
                                ' at column 59.
                                j = HYOU_SEARCH_FPD("SRTWK", i, "GETUCS3", groupkey)
                                GETUCS3(j, 52) = Long.Parse(SRTWK(i, 13)).ToString("000000000000").ToString
                                GETUCS3(j, 53) = Long.Parse(SRTWK(i, 14)).ToString("000000000000").ToString
                                GETUCS3(j, 54) = Long.Parse(SRTWK(i, 15)).ToString("000000000000").ToString
                                GETUCS3(j, 55) = Long.Parse(SRTWK(i, 16)).ToString("000000000000").ToString
                                GETUCS3(j, 56) = Long.Parse(SRTWK(i, 17)).ToString("000000000000").ToString
                                GETUCS3(j, 57) = Long.Parse(SRTWK(i, 18)).ToString("000000000000").ToString
                                GETUCS3(j, 58) = Long.Parse(SRTWK(i, 19)).ToString("000000000000").ToString
                                GETUCS3(j, 59) = Long.Parse(SRTWK(i, 20)).ToString("000000000000").ToString
                                ' GETUCS4 is searched separately, and j is overwritten with its
                                ' row index. Everything after this line writes GETUCS4.
                                j = HYOU_SEARCH_FPD("SRTWK", i, "GETUCS4", groupkey)
                                GETUCS4(j, 6) = Long.Parse(SRTWK(i, 21)).ToString("000000000000").ToString
                                GETUCS4(j, 7) = Long.Parse(SRTWK(i, 22)).ToString("000000000000").ToString
                                GETUCS4(j, 8) = Long.Parse(SRTWK(i, 23)).ToString("000000000000").ToString
                                GETUCS4(j, 9) = Long.Parse(SRTWK(i, 24)).ToString("000000000000").ToString
                                GETUCS4(j, 10) = Long.Parse(SRTWK(i, 25)).ToString("000000000000").ToString
                                GETUCS4(j, 11) = Long.Parse(SRTWK(i, 26)).ToString("000000000000").ToString
                                GETUCS4(j, 12) = Long.Parse(SRTWK(i, 27)).ToString("000000000000").ToString
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' A failure after the GETUCS3 writes leaves that row's columns 52..59 filled but its
            ' GETUCS4 columns 6..12 unchanged.
            Throw New Exception("DGCIS20 " + ex.Message, ex)
        End Try

        DGCIS20 = True

    End Function
    ''' <summary>
    ''' Branch 21 copies SRTWK columns 13..27 into the same-numbered GETUCS4 columns 13..27,
    ''' directly after DGCIS20's columns 6..12.
    ''' </summary>
    Public Function DGCIS21(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean

        Dim i科目 As String = "C "
        Dim i枝番 As String = "21"
        Dim j As Integer = 0
        Dim groupkey() As String = New String() {"NENDO", "TUKI", "TCD", "HCD"}

        DGCIS21 = False
        Try
            For i As Integer = 0 To inBufCnt1
                If i科目 = SRTWK(i, 4) Then
                    If i枝番 = SRTWK(i, 5) Then
                        If DSPFLG(SRTWK, i) = True Then
                            '指定された期間内か？
                            If (DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString >= DateTime.Parse(g開始年月).ToString("yyyyMM").ToString And DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString <= DateTime.Parse(g終了年月).ToString("yyyyMM").ToString) = False Then
                            Else
                                ' The target column equals the source column here, so no offset
                                ' applies.
                                j = HYOU_SEARCH_FPD("SRTWK", i, "GETUCS4", groupkey)
                                GETUCS4(j, 13) = Long.Parse(SRTWK(i, 13)).ToString("000000000000").ToString
                                GETUCS4(j, 14) = Long.Parse(SRTWK(i, 14)).ToString("000000000000").ToString
                                GETUCS4(j, 15) = Long.Parse(SRTWK(i, 15)).ToString("000000000000").ToString
                                GETUCS4(j, 16) = Long.Parse(SRTWK(i, 16)).ToString("000000000000").ToString
                                GETUCS4(j, 17) = Long.Parse(SRTWK(i, 17)).ToString("000000000000").ToString
                                GETUCS4(j, 18) = Long.Parse(SRTWK(i, 18)).ToString("000000000000").ToString
                                GETUCS4(j, 19) = Long.Parse(SRTWK(i, 19)).ToString("000000000000").ToString
                                GETUCS4(j, 20) = Long.Parse(SRTWK(i, 20)).ToString("000000000000").ToString
                                GETUCS4(j, 21) = Long.Parse(SRTWK(i, 21)).ToString("000000000000").ToString
                                GETUCS4(j, 22) = Long.Parse(SRTWK(i, 22)).ToString("000000000000").ToString
                                GETUCS4(j, 23) = Long.Parse(SRTWK(i, 23)).ToString("000000000000").ToString
                                GETUCS4(j, 24) = Long.Parse(SRTWK(i, 24)).ToString("000000000000").ToString
                                GETUCS4(j, 25) = Long.Parse(SRTWK(i, 25)).ToString("000000000000").ToString
                                GETUCS4(j, 26) = Long.Parse(SRTWK(i, 26)).ToString("000000000000").ToString
                                GETUCS4(j, 27) = Long.Parse(SRTWK(i, 27)).ToString("000000000000").ToString
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            Throw New Exception("DGCIS21 " + ex.Message, ex)
        End Try

        DGCIS21 = True

    End Function
    ''' <summary>
    ''' Branch 22 maps SRTWK column n to GETUCS4 column n + 15, filling 28..42.
    ''' </summary>
    Public Function DGCIS22(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean

        Dim i科目 As String = "C "
        Dim i枝番 As String = "22"
        Dim j As Integer = 0
        Dim groupkey() As String = New String() {"NENDO", "TUKI", "TCD", "HCD"}

        DGCIS22 = False
        Try
            For i As Integer = 0 To inBufCnt1
                If i科目 = SRTWK(i, 4) Then
                    If i枝番 = SRTWK(i, 5) Then
                        If DSPFLG(SRTWK, i) = True Then
                            '指定された期間内か？
                            If (DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString >= DateTime.Parse(g開始年月).ToString("yyyyMM").ToString And DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString <= DateTime.Parse(g終了年月).ToString("yyyyMM").ToString) = False Then
                            Else
                                ' This is a single GETUCS4 lookup per kept row, with the same key
                                ' columns as all other routines.
                                j = HYOU_SEARCH_FPD("SRTWK", i, "GETUCS4", groupkey)
                                GETUCS4(j, 28) = Long.Parse(SRTWK(i, 13)).ToString("000000000000").ToString
                                GETUCS4(j, 29) = Long.Parse(SRTWK(i, 14)).ToString("000000000000").ToString
                                GETUCS4(j, 30) = Long.Parse(SRTWK(i, 15)).ToString("000000000000").ToString
                                GETUCS4(j, 31) = Long.Parse(SRTWK(i, 16)).ToString("000000000000").ToString
                                GETUCS4(j, 32) = Long.Parse(SRTWK(i, 17)).ToString("000000000000").ToString
                                GETUCS4(j, 33) = Long.Parse(SRTWK(i, 18)).ToString("000000000000").ToString
                                GETUCS4(j, 34) = Long.Parse(SRTWK(i, 19)).ToString("000000000000").ToString
                                GETUCS4(j, 35) = Long.Parse(SRTWK(i, 20)).ToString("000000000000").ToString
                                GETUCS4(j, 36) = Long.Parse(SRTWK(i, 21)).ToString("000000000000").ToString
                                GETUCS4(j, 37) = Long.Parse(SRTWK(i, 22)).ToString("000000000000").ToString
                                GETUCS4(j, 38) = Long.Parse(SRTWK(i, 23)).ToString("000000000000").ToString
                                GETUCS4(j, 39) = Long.Parse(SRTWK(i, 24)).ToString("000000000000").ToString
                                GETUCS4(j, 40) = Long.Parse(SRTWK(i, 25)).ToString("000000000000").ToString
                                GETUCS4(j, 41) = Long.Parse(SRTWK(i, 26)).ToString("000000000000").ToString
                                GETUCS4(j, 42) = Long.Parse(SRTWK(i, 27)).ToString("000000000000").ToString
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            Throw New Exception("DGCIS22 " + ex.Message, ex)
        End Try

        DGCIS22 = True

    End Function
    ''' <summary>
    ''' Branch 23 maps SRTWK column n to GETUCS4 column n + 30, filling 43..57. None of these nine
    ''' routines writes GETUCS4 columns 58 or 59.
    ''' </summary>
    Public Function DGCIS23(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean

        Dim i科目 As String = "C "
        Dim i枝番 As String = "23"
        Dim j As Integer = 0
        Dim groupkey() As String = New String() {"NENDO", "TUKI", "TCD", "HCD"}

        DGCIS23 = False
        Try
            For i As Integer = 0 To inBufCnt1
                If i科目 = SRTWK(i, 4) Then
                    If i枝番 = SRTWK(i, 5) Then
                        If DSPFLG(SRTWK, i) = True Then
                            '指定された期間内か？
                            If (DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString >= DateTime.Parse(g開始年月).ToString("yyyyMM").ToString And DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString <= DateTime.Parse(g終了年月).ToString("yyyyMM").ToString) = False Then
                            Else
                                ' The row index comes from the same key search as DGCIS20 to
                                ' DGCIS22, so matching keys share one GETUCS4 row across those
                                ' branches.
                                j = HYOU_SEARCH_FPD("SRTWK", i, "GETUCS4", groupkey)
                                GETUCS4(j, 43) = Long.Parse(SRTWK(i, 13)).ToString("000000000000").ToString
                                GETUCS4(j, 44) = Long.Parse(SRTWK(i, 14)).ToString("000000000000").ToString
                                GETUCS4(j, 45) = Long.Parse(SRTWK(i, 15)).ToString("000000000000").ToString
                                GETUCS4(j, 46) = Long.Parse(SRTWK(i, 16)).ToString("000000000000").ToString
                                GETUCS4(j, 47) = Long.Parse(SRTWK(i, 17)).ToString("000000000000").ToString
                                GETUCS4(j, 48) = Long.Parse(SRTWK(i, 18)).ToString("000000000000").ToString
                                GETUCS4(j, 49) = Long.Parse(SRTWK(i, 19)).ToString("000000000000").ToString
                                GETUCS4(j, 50) = Long.Parse(SRTWK(i, 20)).ToString("000000000000").ToString
                                GETUCS4(j, 51) = Long.Parse(SRTWK(i, 21)).ToString("000000000000").ToString
                                GETUCS4(j, 52) = Long.Parse(SRTWK(i, 22)).ToString("000000000000").ToString
                                GETUCS4(j, 53) = Long.Parse(SRTWK(i, 23)).ToString("000000000000").ToString
                                GETUCS4(j, 54) = Long.Parse(SRTWK(i, 24)).ToString("000000000000").ToString
                                GETUCS4(j, 55) = Long.Parse(SRTWK(i, 25)).ToString("000000000000").ToString
                                GETUCS4(j, 56) = Long.Parse(SRTWK(i, 26)).ToString("000000000000").ToString
                                ' Column 27 → GETUCS4 column 57, the last cell this routine sets
                                ' for the row.
                                GETUCS4(j, 57) = Long.Parse(SRTWK(i, 27)).ToString("000000000000").ToString
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' The message is prefixed with DGCIS23, so the failing branch can be identified from
            ' the text alone.
            Throw New Exception("DGCIS23 " + ex.Message, ex)
        End Try

        ' Reached only when every row from 0 through inBufCnt1 was handled without an exception.
        DGCIS23 = True

    End Function
#End Region

End Class
End Namespace
