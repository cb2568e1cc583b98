Option Strict Off
Imports System.Data.SqlClient

Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Copies the fifteen amounts of each kind "F " number 16 record in the period into GETUFS2
    ''' columns 16 to 30. It returns True or throws; it never returns False. A failure mid-loop
    ''' leaves rows already written in place, because nothing is rolled back.
    ''' </summary>
    Public Function DGFIS16(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean

        ' The trailing space is part of the value. The comparison is exact, so a column holding
        ' just "F" does not match.
        Dim WK_ID As String = "F "
        ' The record number is compared as text, so the column must hold exactly "16". A value
        ' such as "016" or " 16" is not treated as record 16.
        Dim WK_KNO As String = "16"
        ' Starts at 0, but the lookup always reassigns it before any write, so this initial value
        ' is never used as a row index.
        Dim WK_Row As Integer = 0
        ' The summary row is matched on these four key columns. Each routine uses the same set, so
        ' all record numbers for one key land on the same row of a table.
        Dim key() As String = {"NENDO", "TUKI", "TCD", "HCD"}

        ' Assigning to the function name sets the return value without leaving the function. Every
        ' normal exit passes the True assignment after End Try, so this False is always either
        ' replaced there or made moot by a thrown exception.
        DGFIS16 = False

        ' The Try covers the whole scan. The first failing record ends the routine. Records after
        ' it in SRTWK are not examined at all, even if they would have parsed cleanly.
        Try

            ' Inclusive upper bound. If inBufCnt1 is past SRTWK's last row, the index error is
            ' caught and rethrown with the routine name.
            For i As Integer = 0 To inBufCnt1

                ' The kind is tested first. Rows of other kinds never reach the date or amount
                ' parsing, so they cannot make this routine fail, however their other columns are
                ' filled.
                If (WK_ID = SRTWK(i, 4)) Then
                    ' The nested Ifs behave like AndAlso: the record-number column is read only
                    ' for rows whose kind already matched.
                    If (WK_KNO = SRTWK(i, 5)) Then

                        ' DSPFLG receives the whole array with the row index. A row it rejects is
                        ' skipped before its date column is parsed, so an unparseable date in such
                        ' a row does no harm.
                        If DSPFLG(SRTWK, i) Then

                            ' Both ends are reduced to yyyyMM text, so the day is ignored and both
                            ' bounds are inclusive. With a start of 2023/04/01, a record dated
                            ' 2023/04/30 gives "202304" and is kept, while 2023/03/31 gives
                            ' "202303" and is skipped. String order equals date order only because
                            ' the year is four digits and the month is zero-padded. Or evaluates
                            ' both sides, so both bounds are parsed for every matching record.
                            ' Parsing follows the current culture.
                            If Not ((Date.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString < Date.Parse(g開始年月).ToString("yyyyMM").ToString) _
                             Or (Date.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString > Date.Parse(g終了年月).ToString("yyyyMM").ToString)) Then
                                ' The returned index is used as-is. If two in-period records share
                                ' the same key, the later one in SRTWK order overwrites the
                                ' earlier; amounts are not summed.
                                WK_Row = HYOU_SEARCH_FPD("SRTWK", i, "GETUFS2", key)

                                ' Long.Parse throws on empty or non-numeric text and on values
                                ' outside the Long range. The format pads to at least twelve
                                ' digits, for example 4500 becomes "000000004500". Longer values
                                ' are not cut. A negative value keeps its sign in front, for
                                ' example -12 becomes "-000000000012". Source columns 13 to 27 map
                                ' one-to-one onto target columns 16 to 30.
                                GETUFS2(WK_Row, 16) = Long.Parse(SRTWK(i, 13)).ToString("000000000000").ToString()
                                ' In this routine the target column is always the source column
                                ' plus three. For example, source 14 goes to column 17.
                                GETUFS2(WK_Row, 17) = Long.Parse(SRTWK(i, 14)).ToString("000000000000").ToString()
                                GETUFS2(WK_Row, 18) = Long.Parse(SRTWK(i, 15)).ToString("000000000000").ToString()
                                GETUFS2(WK_Row, 19) = Long.Parse(SRTWK(i, 16)).ToString("000000000000").ToString()
                                GETUFS2(WK_Row, 20) = Long.Parse(SRTWK(i, 17)).ToString("000000000000").ToString()
                                GETUFS2(WK_Row, 21) = Long.Parse(SRTWK(i, 18)).ToString("000000000000").ToString()
                                GETUFS2(WK_Row, 22) = Long.Parse(SRTWK(i, 19)).ToString("000000000000").ToString()
                                ' Each assignment parses on its own. If the parse of source column
                                ' 19 throws here, columns 16 to 21 of the row already hold this
                                ' record's values, while columns 22 to 30 keep whatever they held
                                ' before.
                                GETUFS2(WK_Row, 23) = Long.Parse(SRTWK(i, 20)).ToString("000000000000").ToString()
                                GETUFS2(WK_Row, 24) = Long.Parse(SRTWK(i, 21)).ToString("000000000000").ToString()
                                GETUFS2(WK_Row, 25) = Long.Parse(SRTWK(i, 22)).ToString("000000000000").ToString()
                                ' Long.Parse with its default styles accepts surrounding spaces
                                ' and a leading sign, so " 250" gives "000000000250". Text with a
                                ' thousands separator, such as "1,250", or with a decimal point
                                ' throws instead.
                                GETUFS2(WK_Row, 26) = Long.Parse(SRTWK(i, 23)).ToString("000000000000").ToString()
                                GETUFS2(WK_Row, 27) = Long.Parse(SRTWK(i, 24)).ToString("000000000000").ToString()
                                GETUFS2(WK_Row, 28) = Long.Parse(SRTWK(i, 25)).ToString("000000000000").ToString()
                                GETUFS2(WK_Row, 29) = Long.Parse(SRTWK(i, 26)).ToString("000000000000").ToString()
                                ' The fifteenth amount, from source column 27, lands in column 30,
                                ' the last column this routine writes. DGFIS17 continues at column
                                ' 31.
                                GETUFS2(WK_Row, 30) = Long.Parse(SRTWK(i, 27)).ToString("000000000000").ToString()

                            End If

                        End If

                    End If
                End If
            Next

        Catch ex As Exception
            ' The routine name is prefixed so the caller can tell which record number failed. The
            ' original exception is kept as the inner exception.
            Throw New Exception("DGFIS16 " + ex.Message, ex)
        End Try

        ' Also reached when no record matched, and when inBufCnt1 is below zero, in which case the
        ' loop body never runs. True therefore does not mean that anything was written.
        DGFIS16 = True

    End Function

    ''' <summary>
    ''' Same filter as DGFIS16 for record number 17. Its fifteen amounts go to GETUFS2 columns 31 to
    ''' 45, directly after those of record 16.
    ''' </summary>
    Public Function DGFIS17(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean

        Dim WK_ID As String = "F "
        ' Only the record number differs from DGFIS16's filter. All nine routines share the kind
        ' "F ", with its trailing space.
        Dim WK_KNO As String = "17"
        Dim WK_Row As Integer = 0
        Dim key() As String = {"NENDO", "TUKI", "TCD", "HCD"}

        ' As in DGFIS16, this False never reaches the caller. It is either overwritten after the
        ' loop or abandoned when the Catch throws.
        DGFIS17 = False

        ' A failure here aborts only DGFIS17. Whatever DGFIS16 wrote earlier stays in place,
        ' because each routine has its own Try and none of them restores earlier state.
        Try

            ' Each routine makes its own full pass over SRTWK, so running all nine scans the
            ' buffer nine times. A single row is acted on by at most one of them, since each tests
            ' a different record number.
            For i As Integer = 0 To inBufCnt1

                If (WK_ID = SRTWK(i, 4)) Then
                    If (WK_KNO = SRTWK(i, 5)) Then

                        ' Same DSPFLG gate as the other routines. The flag is evaluated again for
                        ' every routine that reaches this row, not cached between routines.
                        If DSPFLG(SRTWK, i) Then

                            ' Both period parameters are parsed only inside this test. An
                            ' unparseable start or end month is therefore detected only when some
                            ' row reaches this point. If no record 17 row passes DSPFLG, bad
                            ' parameters go unnoticed and the routine returns True. If the start
                            ' month is later than the end month, no record can satisfy both
                            ' bounds, and nothing is written.
                            If Not ((Date.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString < Date.Parse(g開始年月).ToString("yyyyMM").ToString) _
                             Or (Date.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString > Date.Parse(g終了年月).ToString("yyyyMM").ToString)) Then
                                ' Separate lookup per routine, so record 17 reaches the same row
                                ' as record 16 only when the four key values agree.
                                WK_Row = HYOU_SEARCH_FPD("SRTWK", i, "GETUFS2", key)

                                ' Here the target column is the source column plus eighteen. For
                                ' example, source 13 goes to column 31 and source 20 to column 38.
                                GETUFS2(WK_Row, 31) = Long.Parse(SRTWK(i, 13)).ToString("000000000000").ToString()
                                GETUFS2(WK_Row, 32) = Long.Parse(SRTWK(i, 14)).ToString("000000000000").ToString()
                                GETUFS2(WK_Row, 33) = Long.Parse(SRTWK(i, 15)).ToString("000000000000").ToString()
                                GETUFS2(WK_Row, 34) = Long.Parse(SRTWK(i, 16)).ToString("000000000000").ToString()
                                GETUFS2(WK_Row, 35) = Long.Parse(SRTWK(i, 17)).ToString("000000000000").ToString()
                                GETUFS2(WK_Row, 36) = Long.Parse(SRTWK(i, 18)).ToString("000000000000").ToString()
                                GETUFS2(WK_Row, 37) = Long.Parse(SRTWK(i, 19)).ToString("000000000000").ToString()
                                GETUFS2(WK_Row, 38) = Long.Parse(SRTWK(i, 20)).ToString("000000000000").ToString()
                                GETUFS2(WK_Row, 39) = Long.Parse(SRTWK(i, 21)).ToString("000000000000").ToString()
                                GETUFS2(WK_Row, 40) = Long.Parse(SRTWK(i, 22)).ToString("000000000000").ToString()
                                GETUFS2(WK_Row, 41) = Long.Parse(SRTWK(i, 23)).ToString("000000000000").ToString()
                                GETUFS2(WK_Row, 42) = Long.Parse(SRTWK(i, 24)).ToString("000000000000").ToString()
                                GETUFS2(WK_Row, 43) = Long.Parse(SRTWK(i, 25)).ToString("000000000000").ToString()
                                GETUFS2(WK_Row, 44) = Long.Parse(SRTWK(i, 26)).ToString("000000000000").ToString()
                                ' Source column 27 lands in column 45, the last column for record
                                ' 17. DGFIS18 continues at column 46.
                                GETUFS2(WK_Row, 45) = Long.Parse(SRTWK(i, 27)).ToString("000000000000").ToString()

                            End If

                        End If

                    End If
                End If
            Next

        Catch ex As Exception
            ' The Catch also wraps exceptions raised inside HYOU_SEARCH_FPD and DSPFLG. The prefix
            ' therefore names this routine even when the fault arose in one of those calls.
            Throw New Exception("DGFIS17 " + ex.Message, ex)
        End Try

        ' The returned True says only that the scan finished without an exception. It carries no
        ' count of rows written.
        DGFIS17 = True

    End Function

    ''' <summary>
    ''' Record number 18 straddles two tables. Fourteen amounts fill GETUFS2 columns 46 to 59, and
    ''' the fifteenth goes to GETUFS3 column 6.
    ''' </summary>
    Public Function DGFIS18(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean

        Dim WK_ID As String = "F "
        ' "18" is the first record number whose amounts are split across two tables.
        Dim WK_KNO As String = "18"
        Dim WK_Row As Integer = 0
        Dim key() As String = {"NENDO", "TUKI", "TCD", "HCD"}

        DGFIS18 = False

        Try

            ' The same inclusive bound applies as in DGFIS16, so the last index scanned is
            ' inBufCnt1 itself.
            For i As Integer = 0 To inBufCnt1

                If (WK_ID = SRTWK(i, 4)) Then
                    If (WK_KNO = SRTWK(i, 5)) Then

                        If DSPFLG(SRTWK, i) Then

                            ' Identical period test. A record must pass it once before either
                            ' table is touched, so both tables receive a record's amounts or
                            ' neither does, unless a later step throws.
                            If Not ((Date.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString < Date.Parse(g開始年月).ToString("yyyyMM").ToString) _
                             Or (Date.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString > Date.Parse(g終了年月).ToString("yyyyMM").ToString)) Then
                                ' This lookup serves only the fourteen GETUFS2 writes that follow.
                                ' Its result is discarded once the GETUFS3 row is looked up.
                                WK_Row = HYOU_SEARCH_FPD("SRTWK", i, "GETUFS2", key)

                                ' The offset is plus thirty-three here. Source 13 goes to column
                                ' 46, and source 26 goes to column 59.
                                GETUFS2(WK_Row, 46) = Long.Parse(SRTWK(i, 13)).ToString("000000000000").ToString()
                                GETUFS2(WK_Row, 47) = Long.Parse(SRTWK(i, 14)).ToString("000000000000").ToString()
                                GETUFS2(WK_Row, 48) = Long.Parse(SRTWK(i, 15)).ToString("000000000000").ToString()
                                GETUFS2(WK_Row, 49) = Long.Parse(SRTWK(i, 16)).ToString("000000000000").ToString()
                                GETUFS2(WK_Row, 50) = Long.Parse(SRTWK(i, 17)).ToString("000000000000").ToString()
                                GETUFS2(WK_Row, 51) = Long.Parse(SRTWK(i, 18)).ToString("000000000000").ToString()
                                GETUFS2(WK_Row, 52) = Long.Parse(SRTWK(i, 19)).ToString("000000000000").ToString()
                                GETUFS2(WK_Row, 53) = Long.Parse(SRTWK(i, 20)).ToString("000000000000").ToString()
                                GETUFS2(WK_Row, 54) = Long.Parse(SRTWK(i, 21)).ToString("000000000000").ToString()
                                GETUFS2(WK_Row, 55) = Long.Parse(SRTWK(i, 22)).ToString("000000000000").ToString()
                                GETUFS2(WK_Row, 56) = Long.Parse(SRTWK(i, 23)).ToString("000000000000").ToString()
                                GETUFS2(WK_Row, 57) = Long.Parse(SRTWK(i, 24)).ToString("000000000000").ToString()
                                GETUFS2(WK_Row, 58) = Long.Parse(SRTWK(i, 25)).ToString("000000000000").ToString()
                                ' Only fourteen amounts go to GETUFS2. Source column 27 is
                                ' deliberately not written here, because it belongs to the GETUFS3
                                ' write below.
                                GETUFS2(WK_Row, 59) = Long.Parse(SRTWK(i, 26)).ToString("000000000000").ToString()

                                ' The second table is searched on its own. Its row index can
                                ' differ from the GETUFS2 row, so WK_Row is reassigned before the
                                ' GETUFS3 write.
                                WK_Row = HYOU_SEARCH_FPD("SRTWK", i, "GETUFS3", key)

                                ' Source column 27, the last amount, continues the sequence in
                                ' GETUFS3 where GETUFS2 stops at column 59.
                                GETUFS3(WK_Row, 6) = Long.Parse(SRTWK(i, 27)).ToString("000000000000").ToString()

                            End If

                        End If

                    End If
                End If
            Next

        Catch ex As Exception
            ' If the GETUFS3 lookup or the parse of source column 27 fails, the fourteen GETUFS2
            ' columns for the same record are already written and stay. Only the single GETUFS3
            ' amount is missing.
            Throw New Exception("DGFIS18 " + ex.Message, ex)
        End Try

        ' Reached only after every matching record has written both its GETUFS2 part and its
        ' GETUFS3 part.
        DGFIS18 = True

    End Function

    ''' <summary>
    ''' Record number 19 fills GETUFS3 columns 7 to 21, directly after the amount placed by DGFIS18.
    ''' </summary>
    Public Function DGFIS19(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean

        Dim WK_ID As String = "F "
        ' "19" is compared as two-character text, like the other record numbers.
        Dim WK_KNO As String = "19"
        Dim WK_Row As Integer = 0
        Dim key() As String = {"NENDO", "TUKI", "TCD", "HCD"}

        DGFIS19 = False

        Try

            For i As Integer = 0 To inBufCnt1

                If (WK_ID = SRTWK(i, 4)) Then
                    If (WK_KNO = SRTWK(i, 5)) Then

                        If DSPFLG(SRTWK, i) Then

                            If Not ((Date.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString < Date.Parse(g開始年月).ToString("yyyyMM").ToString) _
                             Or (Date.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString > Date.Parse(g終了年月).ToString("yyyyMM").ToString)) Then
                                ' Record 19 writes only to GETUFS3, so GETUFS2 is not searched at
                                ' all here.
                                WK_Row = HYOU_SEARCH_FPD("SRTWK", i, "GETUFS3", key)

                                ' The offset is minus six. Source 13 goes to column 7, directly
                                ' after column 6, which DGFIS18 fills.
                                GETUFS3(WK_Row, 7) = Long.Parse(SRTWK(i, 13)).ToString("000000000000").ToString()
                                GETUFS3(WK_Row, 8) = Long.Parse(SRTWK(i, 14)).ToString("000000000000").ToString()
                                GETUFS3(WK_Row, 9) = Long.Parse(SRTWK(i, 15)).ToString("000000000000").ToString()
                                GETUFS3(WK_Row, 10) = Long.Parse(SRTWK(i, 16)).ToString("000000000000").ToString()
                                GETUFS3(WK_Row, 11) = Long.Parse(SRTWK(i, 17)).ToString("000000000000").ToString()
                                GETUFS3(WK_Row, 12) = Long.Parse(SRTWK(i, 18)).ToString("000000000000").ToString()
                                GETUFS3(WK_Row, 13) = Long.Parse(SRTWK(i, 19)).ToString("000000000000").ToString()
                                GETUFS3(WK_Row, 14) = Long.Parse(SRTWK(i, 20)).ToString("000000000000").ToString()
                                GETUFS3(WK_Row, 15) = Long.Parse(SRTWK(i, 21)).ToString("000000000000").ToString()
                                GETUFS3(WK_Row, 16) = Long.Parse(SRTWK(i, 22)).ToString("000000000000").ToString()
                                GETUFS3(WK_Row, 17) = Long.Parse(SRTWK(i, 23)).ToString("000000000000").ToString()
                                GETUFS3(WK_Row, 18) = Long.Parse(SRTWK(i, 24)).ToString("000000000000").ToString()
                                GETUFS3(WK_Row, 19) = Long.Parse(SRTWK(i, 25)).ToString("000000000000").ToString()
                                GETUFS3(WK_Row, 20) = Long.Parse(SRTWK(i, 26)).ToString("000000000000").ToString()
                                ' Source column 27 lands in column 21. DGFIS20 continues at column
                                ' 22.
                                GETUFS3(WK_Row, 21) = Long.Parse(SRTWK(i, 27)).ToString("000000000000").ToString()

                            End If

                        End If

                    End If
                End If
            Next

        Catch ex As Exception
            ' The routine name in the message separates a failure here from one in DGFIS18, which
            ' writes the neighbouring GETUFS3 column.
            Throw New Exception("DGFIS19 " + ex.Message, ex)
        End Try

        ' No columns outside 7 to 21 of GETUFS3 are touched by this routine, whatever records it
        ' finds.
        DGFIS19 = True

    End Function

    ''' <summary>
    ''' Record number 20 fills GETUFS3 columns 22 to 36.
    ''' </summary>
    Public Function DGFIS20(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean

        Dim WK_ID As String = "F "
        ' Record 20 uses the same kind, key set and period test. Only this number and the target
        ' columns change.
        Dim WK_KNO As String = "20"
        Dim WK_Row As Integer = 0
        Dim key() As String = {"NENDO", "TUKI", "TCD", "HCD"}

        DGFIS20 = False

        Try

            For i As Integer = 0 To inBufCnt1

                If (WK_ID = SRTWK(i, 4)) Then
                    If (WK_KNO = SRTWK(i, 5)) Then

                        If DSPFLG(SRTWK, i) Then

                            If Not ((Date.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString < Date.Parse(g開始年月).ToString("yyyyMM").ToString) _
                             Or (Date.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString > Date.Parse(g終了年月).ToString("yyyyMM").ToString)) Then
                                ' As in DGFIS19, only GETUFS3 is searched, with the same four key
                                ' columns.
                                WK_Row = HYOU_SEARCH_FPD("SRTWK", i, "GETUFS3", key)

                                ' The offset is plus nine. Source 13 goes to column 22, and source
                                ' 20 goes to column 29.
                                GETUFS3(WK_Row, 22) = Long.Parse(SRTWK(i, 13)).ToString("000000000000").ToString()
                                GETUFS3(WK_Row, 23) = Long.Parse(SRTWK(i, 14)).ToString("000000000000").ToString()
                                GETUFS3(WK_Row, 24) = Long.Parse(SRTWK(i, 15)).ToString("000000000000").ToString()
                                GETUFS3(WK_Row, 25) = Long.Parse(SRTWK(i, 16)).ToString("000000000000").ToString()
                                GETUFS3(WK_Row, 26) = Long.Parse(SRTWK(i, 17)).ToString("000000000000").ToString()
                                GETUFS3(WK_Row, 27) = Long.Parse(SRTWK(i, 18)).ToString("000000000000").ToString()
                                GETUFS3(WK_Row, 28) = Long.Parse(SRTWK(i, 19)).ToString("000000000000").ToString()
                                GETUFS3(WK_Row, 29) = Long.Parse(SRTWK(i, 20)).ToString("000000000000").ToString()
                                GETUFS3(WK_Row, 30) = Long.Parse(SRTWK(i, 21)).ToString("000000000000").ToString()
                                GETUFS3(WK_Row, 31) = Long.Parse(SRTWK(i, 22)).ToString("000000000000").ToString()
                                GETUFS3(WK_Row, 32) = Long.Parse(SRTWK(i, 23)).ToString("000000000000").ToString()
                                GETUFS3(WK_Row, 33) = Long.Parse(SRTWK(i, 24)).ToString("000000000000").ToString()
                                GETUFS3(WK_Row, 34) = Long.Parse(SRTWK(i, 25)).ToString("000000000000").ToString()
                                GETUFS3(WK_Row, 35) = Long.Parse(SRTWK(i, 26)).ToString("000000000000").ToString()
                                ' Source column 27 lands in column 36. DGFIS21 continues at column
                                ' 37.
                                GETUFS3(WK_Row, 36) = Long.Parse(SRTWK(i, 27)).ToString("000000000000").ToString()

                            End If

                        End If

                    End If
                End If
            Next

        Catch ex As Exception
            ' As elsewhere, the original exception is kept as the inner exception, so its stack
            ' trace still shows where the parse or lookup failed.
            Throw New Exception("DGFIS20 " + ex.Message, ex)
        End Try

        ' True here also covers the case where every record 20 row lay outside the period.
        DGFIS20 = True

    End Function

    ''' <summary>
    ''' Record number 21 fills GETUFS3 columns 37 to 51.
    ''' </summary>
    Public Function DGFIS21(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean

        Dim WK_ID As String = "F "
        ' Record 21 is the last number written only to GETUFS3.
        Dim WK_KNO As String = "21"
        Dim WK_Row As Integer = 0
        Dim key() As String = {"NENDO", "TUKI", "TCD", "HCD"}

        DGFIS21 = False

        Try

            For i As Integer = 0 To inBufCnt1

                If (WK_ID = SRTWK(i, 4)) Then
                    If (WK_KNO = SRTWK(i, 5)) Then

                        If DSPFLG(SRTWK, i) Then

                            If Not ((Date.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString < Date.Parse(g開始年月).ToString("yyyyMM").ToString) _
                             Or (Date.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString > Date.Parse(g終了年月).ToString("yyyyMM").ToString)) Then
                                ' Searches GETUFS3 again, the same table DGFIS19 and DGFIS20
                                ' search. Records 19, 20 and 21 therefore share a row whenever the
                                ' lookup returns the same index for equal key values.
                                WK_Row = HYOU_SEARCH_FPD("SRTWK", i, "GETUFS3", key)

                                ' The offset is plus twenty-four. Source 13 goes to column 37, and
                                ' source 20 goes to column 44.
                                GETUFS3(WK_Row, 37) = Long.Parse(SRTWK(i, 13)).ToString("000000000000").ToString()
                                GETUFS3(WK_Row, 38) = Long.Parse(SRTWK(i, 14)).ToString("000000000000").ToString()
                                GETUFS3(WK_Row, 39) = Long.Parse(SRTWK(i, 15)).ToString("000000000000").ToString()
                                GETUFS3(WK_Row, 40) = Long.Parse(SRTWK(i, 16)).ToString("000000000000").ToString()
                                GETUFS3(WK_Row, 41) = Long.Parse(SRTWK(i, 17)).ToString("000000000000").ToString()
                                GETUFS3(WK_Row, 42) = Long.Parse(SRTWK(i, 18)).ToString("000000000000").ToString()
                                GETUFS3(WK_Row, 43) = Long.Parse(SRTWK(i, 19)).ToString("000000000000").ToString()
                                GETUFS3(WK_Row, 44) = Long.Parse(SRTWK(i, 20)).ToString("000000000000").ToString()
                                GETUFS3(WK_Row, 45) = Long.Parse(SRTWK(i, 21)).ToString("000000000000").ToString()
                                GETUFS3(WK_Row, 46) = Long.Parse(SRTWK(i, 22)).ToString("000000000000").ToString()
                                GETUFS3(WK_Row, 47) = Long.Parse(SRTWK(i, 23)).ToString("000000000000").ToString()
                                GETUFS3(WK_Row, 48) = Long.Parse(SRTWK(i, 24)).ToString("000000000000").ToString()
                                GETUFS3(WK_Row, 49) = Long.Parse(SRTWK(i, 25)).ToString("000000000000").ToString()
                                GETUFS3(WK_Row, 50) = Long.Parse(SRTWK(i, 26)).ToString("000000000000").ToString()
                                ' Source column 27 lands in column 51. DGFIS22 continues at column
                                ' 52.
                                GETUFS3(WK_Row, 51) = Long.Parse(SRTWK(i, 27)).ToString("000000000000").ToString()

                            End If

                        End If

                    End If
                End If
            Next

        Catch ex As Exception
            ' A failure in this routine leaves the GETUFS3 columns written by DGFIS19 and DGFIS20
            ' untouched, because those columns don't overlap.
            Throw New Exception("DGFIS21 " + ex.Message, ex)
        End Try

        ' Reached after the whole buffer has been scanned, whether or not any record matched.
        DGFIS21 = True

    End Function

    ''' <summary>
    ''' Record number 22 straddles GETUFS3 and GETUFS4. Source columns 13 to 20 fill GETUFS3 columns
    ''' 52 to 59, and source columns 21 to 27 fill GETUFS4 columns 6 to 12.
    ''' </summary>
    Public Function DGFIS22(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean

        Dim WK_ID As String = "F "
        ' "22" is the second record number split across two tables, this time GETUFS3 and GETUFS4.
        Dim WK_KNO As String = "22"
        Dim WK_Row As Integer = 0
        Dim key() As String = {"NENDO", "TUKI", "TCD", "HCD"}

        DGFIS22 = False

        Try

            For i As Integer = 0 To inBufCnt1

                If (WK_ID = SRTWK(i, 4)) Then
                    If (WK_KNO = SRTWK(i, 5)) Then

                        If DSPFLG(SRTWK, i) Then

                            If Not ((Date.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString < Date.Parse(g開始年月).ToString("yyyyMM").ToString) _
                             Or (Date.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString > Date.Parse(g終了年月).ToString("yyyyMM").ToString)) Then
                                ' This index is used only for the eight GETUFS3 writes that
                                ' follow.
                                WK_Row = HYOU_SEARCH_FPD("SRTWK", i, "GETUFS3", key)

                                ' The offset is plus thirty-nine. Source 13 goes to column 52.
                                GETUFS3(WK_Row, 52) = Long.Parse(SRTWK(i, 13)).ToString("000000000000").ToString()
                                GETUFS3(WK_Row, 53) = Long.Parse(SRTWK(i, 14)).ToString("000000000000").ToString()
                                GETUFS3(WK_Row, 54) = Long.Parse(SRTWK(i, 15)).ToString("000000000000").ToString()
                                GETUFS3(WK_Row, 55) = Long.Parse(SRTWK(i, 16)).ToString("000000000000").ToString()
                                GETUFS3(WK_Row, 56) = Long.Parse(SRTWK(i, 17)).ToString("000000000000").ToString()
                                GETUFS3(WK_Row, 57) = Long.Parse(SRTWK(i, 18)).ToString("000000000000").ToString()
                                GETUFS3(WK_Row, 58) = Long.Parse(SRTWK(i, 19)).ToString("000000000000").ToString()
                                ' Source column 20 goes to column 59, the eighth and last amount
                                ' of this record placed in GETUFS3.
                                GETUFS3(WK_Row, 59) = Long.Parse(SRTWK(i, 20)).ToString("000000000000").ToString()

                                ' GETUFS4 has its own row order, so the row must be looked up
                                ' again rather than reusing the GETUFS3 index.
                                WK_Row = HYOU_SEARCH_FPD("SRTWK", i, "GETUFS4", key)

                                ' The offset changes to minus fifteen for the remaining seven
                                ' amounts. Source 21 goes to column 6 of GETUFS4.
                                GETUFS4(WK_Row, 6) = Long.Parse(SRTWK(i, 21)).ToString("000000000000").ToString()
                                GETUFS4(WK_Row, 7) = Long.Parse(SRTWK(i, 22)).ToString("000000000000").ToString()
                                GETUFS4(WK_Row, 8) = Long.Parse(SRTWK(i, 23)).ToString("000000000000").ToString()
                                GETUFS4(WK_Row, 9) = Long.Parse(SRTWK(i, 24)).ToString("000000000000").ToString()
                                GETUFS4(WK_Row, 10) = Long.Parse(SRTWK(i, 25)).ToString("000000000000").ToString()
                                GETUFS4(WK_Row, 11) = Long.Parse(SRTWK(i, 26)).ToString("000000000000").ToString()
                                ' Source column 27 lands in GETUFS4 column 12. DGFIS23 continues
                                ' at column 13.
                                GETUFS4(WK_Row, 12) = Long.Parse(SRTWK(i, 27)).ToString("000000000000").ToString()

                            End If

                        End If

                    End If
                End If
            Next

        Catch ex As Exception
            ' If the GETUFS4 lookup or one of its seven parses fails, the eight GETUFS3 columns
            ' already set for that record remain in place.
            Throw New Exception("DGFIS22 " + ex.Message, ex)
        End Try

        ' Every matching record has written its eight GETUFS3 amounts and its seven GETUFS4
        ' amounts by this point.
        DGFIS22 = True

    End Function

    ''' <summary>
    ''' Record number 23 fills GETUFS4 columns 13 to 27. Source and target column numbers coincide
    ''' here only by the offset of the sequence.
    ''' </summary>
    Public Function DGFIS23(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean

        Dim WK_ID As String = "F "
        ' Record 23 writes only to GETUFS4.
        Dim WK_KNO As String = "23"
        Dim WK_Row As Integer = 0
        Dim key() As String = {"NENDO", "TUKI", "TCD", "HCD"}

        DGFIS23 = False

        Try

            For i As Integer = 0 To inBufCnt1

                If (WK_ID = SRTWK(i, 4)) Then
                    If (WK_KNO = SRTWK(i, 5)) Then

                        If DSPFLG(SRTWK, i) Then

                            If Not ((Date.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString < Date.Parse(g開始年月).ToString("yyyyMM").ToString) _
                             Or (Date.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString > Date.Parse(g終了年月).ToString("yyyyMM").ToString)) Then
                                ' Searches GETUFS4, the table DGFIS22 used for its second half.
                                WK_Row = HYOU_SEARCH_FPD("SRTWK", i, "GETUFS4", key)

                                ' The offset is zero here, so each amount keeps its column number.
                                ' Source 13 goes to column 13.
                                GETUFS4(WK_Row, 13) = Long.Parse(SRTWK(i, 13)).ToString("000000000000").ToString()
                                GETUFS4(WK_Row, 14) = Long.Parse(SRTWK(i, 14)).ToString("000000000000").ToString()
                                GETUFS4(WK_Row, 15) = Long.Parse(SRTWK(i, 15)).ToString("000000000000").ToString()
                                GETUFS4(WK_Row, 16) = Long.Parse(SRTWK(i, 16)).ToString("000000000000").ToString()
                                GETUFS4(WK_Row, 17) = Long.Parse(SRTWK(i, 17)).ToString("000000000000").ToString()
                                GETUFS4(WK_Row, 18) = Long.Parse(SRTWK(i, 18)).ToString("000000000000").ToString()
                                GETUFS4(WK_Row, 19) = Long.Parse(SRTWK(i, 19)).ToString("000000000000").ToString()
                                GETUFS4(WK_Row, 20) = Long.Parse(SRTWK(i, 20)).ToString("000000000000").ToString()
                                GETUFS4(WK_Row, 21) = Long.Parse(SRTWK(i, 21)).ToString("000000000000").ToString()
                                GETUFS4(WK_Row, 22) = Long.Parse(SRTWK(i, 22)).ToString("000000000000").ToString()
                                GETUFS4(WK_Row, 23) = Long.Parse(SRTWK(i, 23)).ToString("000000000000").ToString()
                                GETUFS4(WK_Row, 24) = Long.Parse(SRTWK(i, 24)).ToString("000000000000").ToString()
                                GETUFS4(WK_Row, 25) = Long.Parse(SRTWK(i, 25)).ToString("000000000000").ToString()
                                GETUFS4(WK_Row, 26) = Long.Parse(SRTWK(i, 26)).ToString("000000000000").ToString()
                                ' Source column 27 lands in column 27. DGFIS24 continues at column
                                ' 28.
                                GETUFS4(WK_Row, 27) = Long.Parse(SRTWK(i, 27)).ToString("000000000000").ToString()

                            End If

                        End If

                    End If
                End If
            Next

        Catch ex As Exception
            ' The prefix names DGFIS23 even though its source and target column numbers coincide,
            ' which a bare parse message would not reveal.
            Throw New Exception("DGFIS23 " + ex.Message, ex)
        End Try

        ' As in the other routines, True is returned whether zero or many records were copied.
        DGFIS23 = True

    End Function

    ''' <summary>
    ''' Record number 24 fills GETUFS4 columns 28 to 42, the last columns written by this group of
    ''' routines.
    ''' </summary>
    Public Function DGFIS24(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean

        Dim WK_ID As String = "F "
        ' Record 24 is the highest record number handled by these routines.
        Dim WK_KNO As String = "24"
        Dim WK_Row As Integer = 0
        Dim key() As String = {"NENDO", "TUKI", "TCD", "HCD"}

        DGFIS24 = False

        Try

            For i As Integer = 0 To inBufCnt1

                If (WK_ID = SRTWK(i, 4)) Then
                    If (WK_KNO = SRTWK(i, 5)) Then

                        If DSPFLG(SRTWK, i) Then

                            If Not ((Date.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString < Date.Parse(g開始年月).ToString("yyyyMM").ToString) _
                             Or (Date.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString > Date.Parse(g終了年月).ToString("yyyyMM").ToString)) Then
                                ' Searches GETUFS4 with the same key as DGFIS22 and DGFIS23.
                                WK_Row = HYOU_SEARCH_FPD("SRTWK", i, "GETUFS4", key)

                                ' The offset is plus fifteen. Source 13 goes to column 28, and
                                ' source 20 goes to column 35.
                                GETUFS4(WK_Row, 28) = Long.Parse(SRTWK(i, 13)).ToString("000000000000").ToString()
                                GETUFS4(WK_Row, 29) = Long.Parse(SRTWK(i, 14)).ToString("000000000000").ToString()
                                GETUFS4(WK_Row, 30) = Long.Parse(SRTWK(i, 15)).ToString("000000000000").ToString()
                                GETUFS4(WK_Row, 31) = Long.Parse(SRTWK(i, 16)).ToString("000000000000").ToString()
                                GETUFS4(WK_Row, 32) = Long.Parse(SRTWK(i, 17)).ToString("000000000000").ToString()
                                GETUFS4(WK_Row, 33) = Long.Parse(SRTWK(i, 18)).ToString("000000000000").ToString()
                                GETUFS4(WK_Row, 34) = Long.Parse(SRTWK(i, 19)).ToString("000000000000").ToString()
                                GETUFS4(WK_Row, 35) = Long.Parse(SRTWK(i, 20)).ToString("000000000000").ToString()
                                GETUFS4(WK_Row, 36) = Long.Parse(SRTWK(i, 21)).ToString("000000000000").ToString()
                                GETUFS4(WK_Row, 37) = Long.Parse(SRTWK(i, 22)).ToString("000000000000").ToString()
                                GETUFS4(WK_Row, 38) = Long.Parse(SRTWK(i, 23)).ToString("000000000000").ToString()
                                GETUFS4(WK_Row, 39) = Long.Parse(SRTWK(i, 24)).ToString("000000000000").ToString()
                                GETUFS4(WK_Row, 40) = Long.Parse(SRTWK(i, 25)).ToString("000000000000").ToString()
                                GETUFS4(WK_Row, 41) = Long.Parse(SRTWK(i, 26)).ToString("000000000000").ToString()
                                ' Source column 27 lands in column 42. No two of these nine
                                ' routines write the same column of the same table, so none of
                                ' them overwrites another's amounts.
                                GETUFS4(WK_Row, 42) = Long.Parse(SRTWK(i, 27)).ToString("000000000000").ToString()

                            End If

                        End If

                    End If
                End If
            Next

        Catch ex As Exception
            ' Failures here leave GETUFS4 columns 6 to 27, written by DGFIS22 and DGFIS23, as they
            ' were.
            Throw New Exception("DGFIS24 " + ex.Message, ex)
        End Try

        ' Reached only once the scan has finished, so the columns 28 to 42 for every in-period
        ' record 24 row are already written.
        DGFIS24 = True

    End Function

End Class
End Namespace
