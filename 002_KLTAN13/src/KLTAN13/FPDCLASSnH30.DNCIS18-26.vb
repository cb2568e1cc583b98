Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    '経常利益に対する割合
    Public Function DNCIS18(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean

        ' Copies SRTWK columns 13 to 27 into NENCS3 columns 21 to 35 for every TCD "C " / HCD "18"
        ' record that passes DSPFLG and falls within the date range. Column 13 goes to 21, so each
        ' target column is the source plus 8. TCD is compared including its trailing space, so the
        ' stored code must carry that space to match.
        Dim wTCD As String = "C "
        Dim wHCD As String = "18"
        ' rSRTPos starts at zero only as a placeholder. Every write in this method comes after it
        ' is assigned from HYOU_SEARCH_FPD, so no amount lands on row 0 because of this initial
        ' value.
        Dim rSRTPos As Integer = 0
        ' These four field names, together with the table names and the row index i, are all this
        ' method passes to HYOU_SEARCH_FPD to pick the target row. Adding or removing a key here
        ' changes the lookup for every record this method copies.
        Dim SKEY() As String = {"NENDO", "TCD", "HCD", "TUKI"}

        ' The caller never receives this False. The method either reaches Return True or throws.
        DNCIS18 = False

        ' SRTWK, inBufCnt1 and the NENCS tables are neither locals nor parameters. Values written
        ' to the tables therefore outlive the call. The Try encloses the whole loop, so the first
        ' failure stops processing of all later SRTWK rows, not only the bad one.
        Try
            '行番号＝特定レコードの行ポジション
            '一致データがない場合、行をINSERTする。その位置を返却する。
            For i As Integer = 0 To inBufCnt1
                ' Records that fail the TCD, HCD or DSPFLG test are skipped without error. If
                ' nothing matches, the tables stay untouched and the method still returns True.
                If wTCD = SRTWK(i, 4) AndAlso wHCD = SRTWK(i, 5) AndAlso DSPFLG(SRTWK, i) Then

                    ' Both dates are reduced to fixed-width "yyyyMM" text, so string comparison
                    ' orders them like dates. The day is ignored and both bounds are inclusive: a
                    ' record dated 2023-04-30 with a start of 2023-04-01 compares "202304" with
                    ' "202304" and is kept. Date.Parse uses the current culture, and a date it
                    ' cannot read throws.
                    If (Date.Parse(SRTWK(i, 29)).ToString("yyyyMM").ToString < Date.Parse(g開始年度).ToString("yyyyMM").ToString) _
                    Or (Date.Parse(SRTWK(i, 29)).ToString("yyyyMM").ToString > Date.Parse(g終了年度).ToString("yyyyMM").ToString) Then

                    Else

                        '予算
                        rSRTPos = HYOU_SEARCH_FPD("SRTWK", i, "NENCS3", SKEY)

                        ' Each amount is parsed as a Long and padded to 12 digits, so "123"
                        ' becomes "000000000123". A negative value keeps its sign in front of the
                        ' padding ("-000000000123"), and values longer than 12 digits are not cut.
                        ' An empty or non-numeric field throws.
                        NENCS3(rSRTPos, 21) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")
                        ' Columns are written one at a time. If one field fails to parse, the
                        ' earlier columns of this target row already hold new values and the later
                        ' ones keep what they had.
                        NENCS3(rSRTPos, 22) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")
                        ' Long.Parse with its default style accepts surrounding spaces and a
                        ' leading sign. It rejects decimals such as "12.5" and thousands
                        ' separators such as "1,000". A value outside the Long range throws an
                        ' overflow exception instead of being cut.
                        NENCS3(rSRTPos, 23) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")
                        NENCS3(rSRTPos, 24) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")
                        NENCS3(rSRTPos, 25) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")
                        NENCS3(rSRTPos, 26) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")
                        NENCS3(rSRTPos, 27) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")
                        NENCS3(rSRTPos, 28) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")
                        NENCS3(rSRTPos, 29) = Long.Parse(SRTWK(i, 21)).ToString("000000000000")
                        NENCS3(rSRTPos, 30) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")
                        NENCS3(rSRTPos, 31) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")
                        NENCS3(rSRTPos, 32) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")
                        NENCS3(rSRTPos, 33) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")
                        NENCS3(rSRTPos, 34) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")
                        ' Column 27 is the last amount column read. Column 28 is not read by this
                        ' method, and column 29 serves only as the record date.
                        NENCS3(rSRTPos, 35) = Long.Parse(SRTWK(i, 27)).ToString("000000000000")
                    End If
                End If
            Next


        Catch ex As Exception
            ' The method name is put in front of the message and the original exception is kept as
            ' the inner one. Rows already written before the failure stay written.
            Throw New Exception("DNCIS18 " & ex.Message, ex)
        End Try

        ' True is reached only after every row from 0 to inBufCnt1 has been examined without an
        ' exception, including the case where no row matched at all.
        Return True

    End Function

    '売上高に対する割合
    Public Function DNCIS19(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean

        ' Same filter as DNCIS18, but for HCD "19". Columns 13 to 27 go to NENCS3 columns 36 to
        ' 50, directly after DNCIS18's range (source plus 23).
        Dim wTCD As String = "C "
        ' Only rows whose column 5 is exactly "19" are taken here. A single SRTWK row therefore
        ' feeds at most one of DNCIS18 and DNCIS19, because its HCD can equal only one of the two
        ' codes.
        Dim wHCD As String = "19"
        Dim rSRTPos As Integer = 0
        Dim SKEY() As String = {"NENDO", "TCD", "HCD", "TUKI"}

        DNCIS19 = False

        ' The loop bound is inclusive, so inBufCnt1 is the last row index to read, not a row
        ' count. A value of -1 makes the loop run zero times, and the method returns True without
        ' touching any table.
        Try
            '行番号＝特定レコードの行ポジション
            '一致データがない場合、行をINSERTする。その位置を返却する。
            For i As Integer = 0 To inBufCnt1
                ' Because AndAlso short-circuits, DSPFLG receives the whole SRTWK table and index
                ' i only for rows whose TCD and HCD already match. A Nothing in column 4 or 5
                ' compares like an empty string under VB string equality, so that row simply fails
                ' the test.
                If wTCD = SRTWK(i, 4) AndAlso wHCD = SRTWK(i, 5) AndAlso DSPFLG(SRTWK, i) Then

                    ' The two comparisons are joined with Or, not OrElse, so both are evaluated.
                    ' The record date and the end bound are parsed even when the record already
                    ' falls before the start. An unreadable end bound therefore throws on the
                    ' first matching record, whatever its date.
                    If (Date.Parse(SRTWK(i, 29)).ToString("yyyyMM").ToString < Date.Parse(g開始年度).ToString("yyyyMM").ToString) _
                    Or (Date.Parse(SRTWK(i, 29)).ToString("yyyyMM").ToString > Date.Parse(g終了年度).ToString("yyyyMM").ToString) Then

                    Else
                        '見込
                        rSRTPos = HYOU_SEARCH_FPD("SRTWK", i, "NENCS3", SKEY)

                        ' A later SRTWK record that resolves to the same row overwrites the values
                        ' an earlier one wrote here.
                        NENCS3(rSRTPos, 36) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")
                        ' Worked offset: source column 20 lands in column 43 (20 plus 23), and
                        ' source column 27 lands in column 50. This range begins one past
                        ' DNCIS18's last column, 35.
                        NENCS3(rSRTPos, 37) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")
                        NENCS3(rSRTPos, 38) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")
                        NENCS3(rSRTPos, 39) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")
                        NENCS3(rSRTPos, 40) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")
                        NENCS3(rSRTPos, 41) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")
                        NENCS3(rSRTPos, 42) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")
                        NENCS3(rSRTPos, 43) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")
                        NENCS3(rSRTPos, 44) = Long.Parse(SRTWK(i, 21)).ToString("000000000000")
                        NENCS3(rSRTPos, 45) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")
                        NENCS3(rSRTPos, 46) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")
                        NENCS3(rSRTPos, 47) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")
                        NENCS3(rSRTPos, 48) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")
                        NENCS3(rSRTPos, 49) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")
                        NENCS3(rSRTPos, 50) = Long.Parse(SRTWK(i, 27)).ToString("000000000000")
                    End If
                End If
            Next


        Catch ex As Exception
            ' Each of these methods puts its own name in front of the message. A wrapped failure
            ' such as "DNCIS19 Input string was not in a correct format." shows which copy step
            ' raised it, while the inner exception keeps the original stack.
            Throw New Exception("DNCIS19 " & ex.Message, ex)
        End Try

        Return True

    End Function

    '総資本額に対する割合
    Public Function DNCIS20(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean

        Dim wTCD As String = "C "
        ' For HCD "20", columns 13 to 20 go to NENCS3 columns 51 to 58, and columns 22 to 27 go to
        ' NENCS4 columns 6 to 11.
        Dim wHCD As String = "20"
        Dim rSRTPos As Integer = 0
        ' SKEY is rebuilt on each call and never changed. These methods therefore carry no key
        ' state from one call to the next.
        Dim SKEY() As String = {"NENDO", "TCD", "HCD", "TUKI"}

        DNCIS20 = False

        Try
            '行番号＝特定レコードの行ポジション
            '一致データがない場合、行をINSERTする。その位置を返却する。
            For i As Integer = 0 To inBufCnt1
                ' The start and end bounds are parsed only after a record passes this test. An
                ' unreadable g開始年度 or g終了年度 goes unnoticed, and True is returned, when no record
                ' with HCD "20" passes DSPFLG.
                If wTCD = SRTWK(i, 4) AndAlso wHCD = SRTWK(i, 5) AndAlso DSPFLG(SRTWK, i) Then

                    ' Both bounds are parsed again for every matching record. The parsed values
                    ' are the same on each pass, so only the work repeats. Any time of day in the
                    ' record or in the bounds has no effect once the date is formatted to
                    ' "yyyyMM".
                    If (Date.Parse(SRTWK(i, 29)).ToString("yyyyMM").ToString < Date.Parse(g開始年度).ToString("yyyyMM").ToString) _
                    Or (Date.Parse(SRTWK(i, 29)).ToString("yyyyMM").ToString > Date.Parse(g終了年度).ToString("yyyyMM").ToString) Then

                    Else
                        '前年同月
                        rSRTPos = HYOU_SEARCH_FPD("SRTWK", i, "NENCS3", SKEY)

                        ' Worked offset for this part: source column 13 lands in column 51 (source
                        ' plus 38). The last NENCS3 column, 58, receives source column 20, right
                        ' after DNCIS19's column 50.
                        NENCS3(rSRTPos, 51) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")
                        NENCS3(rSRTPos, 52) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")
                        NENCS3(rSRTPos, 53) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")
                        NENCS3(rSRTPos, 54) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")
                        NENCS3(rSRTPos, 55) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")
                        NENCS3(rSRTPos, 56) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")
                        NENCS3(rSRTPos, 57) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")
                        ' Source column 21 is read by neither the NENCS3 writes above nor the
                        ' NENCS4 writes below in this method.
                        NENCS3(rSRTPos, 58) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")

                        ' The NENCS4 row comes from its own lookup with the same keys. Its
                        ' position does not have to equal the NENCS3 row's position.
                        rSRTPos = HYOU_SEARCH_FPD("SRTWK", i, "NENCS4", SKEY)

                        ' NENCS4 takes source plus 16: column 22 goes to 6 and column 27 to 11. If
                        ' a parse fails here, the NENCS3 columns 51 to 58 of this record are
                        ' already written and stay so.
                        NENCS4(rSRTPos, 6) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")
                        NENCS4(rSRTPos, 7) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")
                        NENCS4(rSRTPos, 8) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")
                        NENCS4(rSRTPos, 9) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")
                        NENCS4(rSRTPos, 10) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")
                        NENCS4(rSRTPos, 11) = Long.Parse(SRTWK(i, 27)).ToString("000000000000")
                    End If
                End If
            Next


        Catch ex As Exception
            Throw New Exception("DNCIS20 " & ex.Message, ex)
        End Try

        ' As in the other methods, a False result never reaches the caller. A caller can only tell
        ' success from failure by whether an exception was raised.
        Return True

    End Function

    '流動資本額に対する割合
    Public Function DNCIS21(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean

        Dim wTCD As String = "C "
        ' For HCD "21", columns 13 to 27 go to NENCS4 columns 12 to 26, each one position lower
        ' than its source column.
        Dim wHCD As String = "21"
        Dim rSRTPos As Integer = 0
        ' The key list is the same as in the NENCS3-based methods. Only the target table name
        ' passed with it differs, so the same SRTWK record may resolve to different row positions
        ' in different tables.
        Dim SKEY() As String = {"NENDO", "TCD", "HCD", "TUKI"}

        DNCIS21 = False

        Try
            '行番号＝特定レコードの行ポジション
            '一致データがない場合、行をINSERTする。その位置を返却する。
            For i As Integer = 0 To inBufCnt1
                ' TCD must be exactly the two characters "C ". A value stored as "C" without the
                ' trailing space, or in lower case, fails this test.
                If wTCD = SRTWK(i, 4) AndAlso wHCD = SRTWK(i, 5) AndAlso DSPFLG(SRTWK, i) Then

                    ' Example of the monthly bounds: with a start of 2023-04-01 and an end of
                    ' 2024-03-31, a record dated 2024-03-15 gives "202403", which is not greater
                    ' than "202403", so it is copied. A record dated 2024-04-01 gives "202404" and
                    ' is skipped.
                    If (Date.Parse(SRTWK(i, 29)).ToString("yyyyMM").ToString < Date.Parse(g開始年度).ToString("yyyyMM").ToString) _
                    Or (Date.Parse(SRTWK(i, 29)).ToString("yyyyMM").ToString > Date.Parse(g終了年度).ToString("yyyyMM").ToString) Then

                    Else
                        '予算
                        rSRTPos = HYOU_SEARCH_FPD("SRTWK", i, "NENCS4", SKEY)

                        ' Worked offset of minus one: source column 13 lands in 12, column 20 in
                        ' 19 and column 27 in 26. NENCS4 columns 6 to 11 belong to DNCIS20, so
                        ' this range starts one past them.
                        NENCS4(rSRTPos, 12) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")
                        NENCS4(rSRTPos, 13) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")
                        NENCS4(rSRTPos, 14) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")
                        NENCS4(rSRTPos, 15) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")
                        NENCS4(rSRTPos, 16) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")
                        NENCS4(rSRTPos, 17) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")
                        NENCS4(rSRTPos, 18) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")
                        NENCS4(rSRTPos, 19) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")
                        NENCS4(rSRTPos, 20) = Long.Parse(SRTWK(i, 21)).ToString("000000000000")
                        NENCS4(rSRTPos, 21) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")
                        NENCS4(rSRTPos, 22) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")
                        NENCS4(rSRTPos, 23) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")
                        NENCS4(rSRTPos, 24) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")
                        NENCS4(rSRTPos, 25) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")
                        NENCS4(rSRTPos, 26) = Long.Parse(SRTWK(i, 27)).ToString("000000000000")
                    End If
                End If
            Next


        Catch ex As Exception
            Throw New Exception("DNCIS21 " & ex.Message, ex)
        End Try

        ' True here means only that the loop completed. It says nothing about how many records
        ' matched or whether any NENCS4 row was written.
        Return True

    End Function

    '固定資本額に対する割合
    Public Function DNCIS22(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean

        Dim wTCD As String = "C "
        ' For HCD "22", columns 13 to 27 go to NENCS4 columns 27 to 41 (source plus 14).
        Dim wHCD As String = "22"
        Dim rSRTPos As Integer = 0
        Dim SKEY() As String = {"NENDO", "TCD", "HCD", "TUKI"}

        DNCIS22 = False

        Try
            '行番号＝特定レコードの行ポジション
            '一致データがない場合、行をINSERTする。その位置を返却する。
            For i As Integer = 0 To inBufCnt1
                ' Date.Parse depends on the current culture. A record date written as "04/05/2023"
                ' can be read as April or as May depending on the culture of the running thread,
                ' which moves the record across the monthly bounds.
                If wTCD = SRTWK(i, 4) AndAlso wHCD = SRTWK(i, 5) AndAlso DSPFLG(SRTWK, i) Then

                    If (Date.Parse(SRTWK(i, 29)).ToString("yyyyMM").ToString < Date.Parse(g開始年度).ToString("yyyyMM").ToString) _
                    Or (Date.Parse(SRTWK(i, 29)).ToString("yyyyMM").ToString > Date.Parse(g終了年度).ToString("yyyyMM").ToString) Then

                    Else
                        '見込
                        rSRTPos = HYOU_SEARCH_FPD("SRTWK", i, "NENCS4", SKEY)

                        ' Worked offset of plus fourteen: source column 13 goes to 27, column 21
                        ' to 35 and column 27 to 41. This range follows DNCIS21's last NENCS4
                        ' column, 26.
                        NENCS4(rSRTPos, 27) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")
                        NENCS4(rSRTPos, 28) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")
                        NENCS4(rSRTPos, 29) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")
                        NENCS4(rSRTPos, 30) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")
                        NENCS4(rSRTPos, 31) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")
                        NENCS4(rSRTPos, 32) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")
                        NENCS4(rSRTPos, 33) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")
                        NENCS4(rSRTPos, 34) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")
                        NENCS4(rSRTPos, 35) = Long.Parse(SRTWK(i, 21)).ToString("000000000000")
                        NENCS4(rSRTPos, 36) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")
                        NENCS4(rSRTPos, 37) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")
                        NENCS4(rSRTPos, 38) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")
                        NENCS4(rSRTPos, 39) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")
                        NENCS4(rSRTPos, 40) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")
                        NENCS4(rSRTPos, 41) = Long.Parse(SRTWK(i, 27)).ToString("000000000000")
                    End If
                End If
            Next


        Catch ex As Exception
            ' An exception raised by HYOU_SEARCH_FPD or DSPFLG is wrapped the same way as a parse
            ' failure, because both calls sit inside the Try.
            Throw New Exception("DNCIS22 " & ex.Message, ex)
        End Try

        Return True

    End Function

    '配当割合
    Public Function DNCIS23(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean

        Dim wTCD As String = "C "
        ' For HCD "23", columns 13 to 27 go to NENCS4 columns 42 to 56 (source plus 29).
        Dim wHCD As String = "23"
        Dim rSRTPos As Integer = 0
        Dim SKEY() As String = {"NENDO", "TCD", "HCD", "TUKI"}

        DNCIS23 = False

        Try
            '行番号＝特定レコードの行ポジション
            '一致データがない場合、行をINSERTする。その位置を返却する。
            For i As Integer = 0 To inBufCnt1
                ' A Nothing record date passes this filter but makes Date.Parse throw an
                ' ArgumentNullException on the next line. That exception is then wrapped with the
                ' "DNCIS23 " prefix.
                If wTCD = SRTWK(i, 4) AndAlso wHCD = SRTWK(i, 5) AndAlso DSPFLG(SRTWK, i) Then

                    If (Date.Parse(SRTWK(i, 29)).ToString("yyyyMM").ToString < Date.Parse(g開始年度).ToString("yyyyMM").ToString) _
                    Or (Date.Parse(SRTWK(i, 29)).ToString("yyyyMM").ToString > Date.Parse(g終了年度).ToString("yyyyMM").ToString) Then

                    Else
                        '見込
                        rSRTPos = HYOU_SEARCH_FPD("SRTWK", i, "NENCS4", SKEY)

                        ' Worked offset of plus twenty-nine: source column 13 goes to 42, column
                        ' 20 to 49 and column 27 to 56, continuing from DNCIS22's column 41.
                        NENCS4(rSRTPos, 42) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")
                        NENCS4(rSRTPos, 43) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")
                        NENCS4(rSRTPos, 44) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")
                        NENCS4(rSRTPos, 45) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")
                        NENCS4(rSRTPos, 46) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")
                        NENCS4(rSRTPos, 47) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")
                        NENCS4(rSRTPos, 48) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")
                        NENCS4(rSRTPos, 49) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")
                        NENCS4(rSRTPos, 50) = Long.Parse(SRTWK(i, 21)).ToString("000000000000")
                        NENCS4(rSRTPos, 51) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")
                        NENCS4(rSRTPos, 52) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")
                        NENCS4(rSRTPos, 53) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")
                        NENCS4(rSRTPos, 54) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")
                        NENCS4(rSRTPos, 55) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")
                        NENCS4(rSRTPos, 56) = Long.Parse(SRTWK(i, 27)).ToString("000000000000")
                    End If
                End If
            Next


        Catch ex As Exception
            Throw New Exception("DNCIS23 " & ex.Message, ex)
        End Try

        ' All the NENCS4 ranges of DNCIS20 to DNCIS24 (6 to 11, 12 to 26, 27 to 41, 42 to 56, 57
        ' to 58) are disjoint. None of these methods overwrites a NENCS4 column another one
        ' writes.
        Return True

    End Function

    '事業所数
    Public Function DNCIS24(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean

        Dim wTCD As String = "C "
        ' For HCD "24", columns 13 and 14 go to NENCS4 columns 57 and 58. Columns 15 to 27 go to
        ' NENCS columns 184 to 196 (source plus 169).
        Dim wHCD As String = "24"
        Dim rSRTPos As Integer = 0
        Dim SKEY() As String = {"NENDO", "TCD", "HCD", "TUKI"}

        DNCIS24 = False

        Try
            '行番号＝特定レコードの行ポジション
            '一致データがない場合、行をINSERTする。その位置を返却する。
            For i As Integer = 0 To inBufCnt1
                If wTCD = SRTWK(i, 4) AndAlso wHCD = SRTWK(i, 5) AndAlso DSPFLG(SRTWK, i) Then

                    If (Date.Parse(SRTWK(i, 29)).ToString("yyyyMM").ToString < Date.Parse(g開始年度).ToString("yyyyMM").ToString) _
                    Or (Date.Parse(SRTWK(i, 29)).ToString("yyyyMM").ToString > Date.Parse(g終了年度).ToString("yyyyMM").ToString) Then

                    Else
                        '見込
                        rSRTPos = HYOU_SEARCH_FPD("SRTWK", i, "NENCS4", SKEY)

                        ' Only the first two amounts go to NENCS4, into columns 57 and 58, right
                        ' after DNCIS23's column 56. The remaining thirteen amounts go to a row
                        ' found separately in NENCS.
                        NENCS4(rSRTPos, 57) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")
                        NENCS4(rSRTPos, 58) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")

                        '予算
                        '損益計算書の売上高を取得する。
                        rSRTPos = HYOU_SEARCH_FPD("SRTWK", i, "NENCS", SKEY)

                        ' Worked offset of plus one hundred sixty-nine: source column 15 lands in
                        ' 184 and column 27 in 196. The NENCS row index comes from its own lookup,
                        ' so it need not equal the NENCS4 row index used just above for the same
                        ' record.
                        NENCS(rSRTPos, 184) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")
                        NENCS(rSRTPos, 185) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")
                        NENCS(rSRTPos, 186) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")
                        NENCS(rSRTPos, 187) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")
                        NENCS(rSRTPos, 188) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")
                        NENCS(rSRTPos, 189) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")
                        NENCS(rSRTPos, 190) = Long.Parse(SRTWK(i, 21)).ToString("000000000000")
                        NENCS(rSRTPos, 191) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")
                        NENCS(rSRTPos, 192) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")
                        NENCS(rSRTPos, 193) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")
                        NENCS(rSRTPos, 194) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")
                        NENCS(rSRTPos, 195) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")
                        NENCS(rSRTPos, 196) = Long.Parse(SRTWK(i, 27)).ToString("000000000000")
                    End If
                End If
            Next


        Catch ex As Exception
            ' If the NENCS part fails, this record's NENCS4 columns 57 and 58 are already written,
            ' and so are all columns from earlier matching records.
            Throw New Exception("DNCIS24 " & ex.Message, ex)
        End Try

        Return True

    End Function

    '従業員数
    Public Function DNCIS25(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean

        Dim wTCD As String = "C "
        ' For HCD "25", columns 13 to 23 go to NENCS columns 197 to 207, directly after DNCIS24's
        ' range. Columns 24 to 27 go to NENCS2 columns 59 to 62.
        Dim wHCD As String = "25"
        Dim rSRTPos As Integer = 0
        Dim SKEY() As String = {"NENDO", "TCD", "HCD", "TUKI"}

        DNCIS25 = False

        Try
            '行番号＝特定レコードの行ポジション
            '一致データがない場合、行をINSERTする。その位置を返却する。
            For i As Integer = 0 To inBufCnt1
                ' Rows with HCD "25" are copied into two tables. Both lookups use the same SRTWK
                ' row i and the same SKEY, differing only in the target table name.
                If wTCD = SRTWK(i, 4) AndAlso wHCD = SRTWK(i, 5) AndAlso DSPFLG(SRTWK, i) Then

                    If (Date.Parse(SRTWK(i, 29)).ToString("yyyyMM").ToString < Date.Parse(g開始年度).ToString("yyyyMM").ToString) _
                    Or (Date.Parse(SRTWK(i, 29)).ToString("yyyyMM").ToString > Date.Parse(g終了年度).ToString("yyyyMM").ToString) Then

                    Else

                        '予算
                        '損益計算書の売上総利益を取得する。
                        rSRTPos = HYOU_SEARCH_FPD("SRTWK", i, "NENCS", SKEY)

                        ' Worked offset of plus one hundred eighty-four: source column 13 goes to
                        ' 197 and column 23 to 207. This range continues directly after DNCIS24's
                        ' NENCS column 196, so the NENCS ranges of the two methods never overlap.
                        NENCS(rSRTPos, 197) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")
                        NENCS(rSRTPos, 198) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")
                        NENCS(rSRTPos, 199) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")
                        NENCS(rSRTPos, 200) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")
                        NENCS(rSRTPos, 201) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")
                        NENCS(rSRTPos, 202) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")
                        NENCS(rSRTPos, 203) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")
                        NENCS(rSRTPos, 204) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")
                        NENCS(rSRTPos, 205) = Long.Parse(SRTWK(i, 21)).ToString("000000000000")
                        NENCS(rSRTPos, 206) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")
                        NENCS(rSRTPos, 207) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")

                        '前年同月
                        rSRTPos = HYOU_SEARCH_FPD("SRTWK", i, "NENCS2", SKEY)

                        ' Worked offset of plus thirty-five: source column 24 goes to 59 and
                        ' column 27 to 62. If one of these parses throws, the NENCS columns 197 to
                        ' 207 for this record are already written.
                        NENCS2(rSRTPos, 59) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")
                        NENCS2(rSRTPos, 60) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")
                        NENCS2(rSRTPos, 61) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")
                        NENCS2(rSRTPos, 62) = Long.Parse(SRTWK(i, 27)).ToString("000000000000")
                    End If
                End If
            Next


        Catch ex As Exception
            Throw New Exception("DNCIS25 " & ex.Message, ex)
        End Try

        ' The return value is the same True whether one table or both received data for a given
        ' record.
        Return True

    End Function

    '使用人件費
    Public Function DNCIS26(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean

        Dim wTCD As String = "C "
        ' For HCD "26", columns 13 to 27 go to NENCS2 columns 63 to 77, directly after DNCIS25's
        ' NENCS2 range (source plus 50).
        Dim wHCD As String = "26"
        Dim rSRTPos As Integer = 0
        Dim SKEY() As String = {"NENDO", "TCD", "HCD", "TUKI"}

        DNCIS26 = False

        Try
            '行番号＝特定レコードの行ポジション
            '一致データがない場合、行をINSERTする。その位置を返却する。
            For i As Integer = 0 To inBufCnt1
                ' Because DSPFLG is called only after the TCD and HCD match, it runs for rows with
                ' HCD "26" alone in this method. Each method calls it again for its own HCD, so
                ' DSPFLG runs once per matching row per method.
                If wTCD = SRTWK(i, 4) AndAlso wHCD = SRTWK(i, 5) AndAlso DSPFLG(SRTWK, i) Then

                    If (Date.Parse(SRTWK(i, 29)).ToString("yyyyMM").ToString < Date.Parse(g開始年度).ToString("yyyyMM").ToString) _
                    Or (Date.Parse(SRTWK(i, 29)).ToString("yyyyMM").ToString > Date.Parse(g終了年度).ToString("yyyyMM").ToString) Then

                    Else

                        '前年同月
                        rSRTPos = HYOU_SEARCH_FPD("SRTWK", i, "NENCS2", SKEY)

                        ' Worked offset of plus fifty: source column 13 goes to 63, column 20 to
                        ' 70 and column 27 to 77. NENCS2 columns 59 to 62 belong to DNCIS25, so
                        ' the two ranges meet without overlap.
                        NENCS2(rSRTPos, 63) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")
                        NENCS2(rSRTPos, 64) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")
                        NENCS2(rSRTPos, 65) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")
                        NENCS2(rSRTPos, 66) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")
                        NENCS2(rSRTPos, 67) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")
                        NENCS2(rSRTPos, 68) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")
                        NENCS2(rSRTPos, 69) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")
                        NENCS2(rSRTPos, 70) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")
                        NENCS2(rSRTPos, 71) = Long.Parse(SRTWK(i, 21)).ToString("000000000000")
                        NENCS2(rSRTPos, 72) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")
                        NENCS2(rSRTPos, 73) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")
                        NENCS2(rSRTPos, 74) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")
                        NENCS2(rSRTPos, 75) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")
                        NENCS2(rSRTPos, 76) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")
                        ' When two matching SRTWK rows resolve to the same NENCS2 row, the one
                        ' with the higher index i writes last, and its amounts are the ones left
                        ' in columns 63 to 77.
                        NENCS2(rSRTPos, 77) = Long.Parse(SRTWK(i, 27)).ToString("000000000000")
                    End If
                End If
            Next


        Catch ex As Exception
            Throw New Exception("DNCIS26 " & ex.Message, ex)
        End Try

        ' As in each method above, reaching this line means every matching record in the date
        ' range was copied to its target columns.
        Return True

    End Function


End Class
End Namespace
