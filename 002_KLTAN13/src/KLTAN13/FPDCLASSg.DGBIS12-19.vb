' Copies numeric amounts from the sorted work table SRTWK into fixed columns of the monthly tables
' GETUBS and GETUBS2. Each of the seven functions scans every SRTWK row and keeps a row only when
' all of these hold: column 4 is "B ", column 5 equals the function's two-digit code, DSPFLG
' accepts the row, and the year-month of its column-30 date falls inside the caller's range. For
' each kept row, HYOU_SEARCH_FPD gives the target row index from four key names, and the amounts
' are written there as zero-padded strings. Together the functions fill consecutive,
' non-overlapping column ranges: GETUBS 165–211 and GETUBS2 6–51. So no function overwrites
' another's output, and the order in which they are called does not affect these cells.
Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Handles rows with code "12". Source columns 17 to 27 are copied in order into GETUBS columns
    ''' 165 to 175, a fixed offset of 148. g開始年月 and g終了年月 must be strings Date.Parse accepts. Only
    ''' their year and month are used, so the day part is ignored for the range check.
    ''' </summary>
    Public Function DGBIS12(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        ' The comparison is exact and includes the trailing space. A column 4 holding "B" alone,
        ' or "B" followed by two spaces, does not match, and that row is skipped.
        Dim wheretext As String = "B "
        Dim wheretext2 As String = "12"
        Dim wi As Integer = 0
        ' The four key names are passed to HYOU_SEARCH_FPD in this fixed order. Every function in
        ' this class uses the same keys, so a given source row resolves to the same target row
        ' index in each of them.
        Dim wkey(3) As String

        wkey(0) = "NENDO"
        wkey(1) = "TUKI"
        wkey(2) = "TCD"
        wkey(3) = "HCD"
        ' Starting at False means the function returns True only when the loop completes. The
        ' Catch rethrows, so a caller sees either True or an exception, never False.
        DGBIS12 = False
        '-----ユーザー追加コード-----
        Try

            ' The upper bound is inclusive, so inBufCnt1 is the index of the last row to process,
            ' not the row count. Each function reads SRTWK but never writes it.
            For ix = 0 To inBufCnt1
                ' Both code columns must match before anything else runs. This keeps unrelated
                ' rows from ever reaching the date parsing or the number parsing below, which
                ' would throw on text they cannot read.
                If wheretext = SRTWK(ix, 4) AndAlso wheretext2 = SRTWK(ix, 5) Then
                    ' Rows that DSPFLG rejects are skipped before column 30 is parsed. A rejected
                    ' row with an empty or malformed date therefore causes no error.
                    If DSPFLG(SRTWK, ix) Then
                        ' Date.Parse uses the current culture and throws on empty or unreadable
                        ' text. Here that exception is caught and rethrown with the function name.
                        Dim Dhizuke As Date = Date.Parse(SRTWK(ix, 30))
                        Dim Dd開始年月 As DateTime = Date.Parse(g開始年月)
                        Dim Dd終了年月 As DateTime = Date.Parse(g終了年月)
                        ' The two "yyyyMM" strings are always six digits, so comparing them as
                        ' text gives chronological order. Example: with start 2024/04/15 and end
                        ' 2024/06/01, a date of 2024/04/01 gives "202404". That is neither below
                        ' "202404" nor above "202406", so the row is kept even though its day
                        ' falls before the 15th.
                        If Dhizuke.ToString("yyyyMM") < Dd開始年月.ToString("yyyyMM") Or Dhizuke.ToString("yyyyMM") > Dd終了年月.ToString("yyyyMM") Then

                        Else
                            ' The returned index is used directly as the GETUBS row. Assignment
                            ' replaces, not adds, so when two kept source rows resolve to the same
                            ' index, the later one's amounts win.
                            wi = HYOU_SEARCH_FPD("SRTWK", ix, "GETUBS", wkey)

                            ' IIf evaluates both of its arguments, so Long.Parse runs even when
                            ' column 0 of the target row compares below "2000/01/01". Non-numeric
                            ' text throws either way. When the condition is false, the stored
                            ' value is 0 rather than a padded string. Otherwise, 1234 becomes
                            ' "000000001234" and -5 becomes "-000000000005".
                            GETUBS(wi, 165) = IIf(GETUBS(wi, 0) >= "2000/01/01", (Long.Parse(SRTWK(ix, 17)).ToString("000000000000").ToString), 0)
                            GETUBS(wi, 166) = IIf(GETUBS(wi, 0) >= "2000/01/01", (Long.Parse(SRTWK(ix, 18)).ToString("000000000000").ToString), 0)
                            GETUBS(wi, 167) = IIf(GETUBS(wi, 0) >= "2000/01/01", (Long.Parse(SRTWK(ix, 19)).ToString("000000000000").ToString), 0)
                            GETUBS(wi, 168) = IIf(GETUBS(wi, 0) >= "2000/01/01", (Long.Parse(SRTWK(ix, 20)).ToString("000000000000").ToString), 0)
                            GETUBS(wi, 169) = IIf(GETUBS(wi, 0) >= "2000/01/01", (Long.Parse(SRTWK(ix, 21)).ToString("000000000000").ToString), 0)
                            GETUBS(wi, 170) = IIf(GETUBS(wi, 0) >= "2000/01/01", (Long.Parse(SRTWK(ix, 22)).ToString("000000000000").ToString), 0)
                            GETUBS(wi, 171) = IIf(GETUBS(wi, 0) >= "2000/01/01", (Long.Parse(SRTWK(ix, 23)).ToString("000000000000").ToString), 0)
                            GETUBS(wi, 172) = IIf(GETUBS(wi, 0) >= "2000/01/01", (Long.Parse(SRTWK(ix, 24)).ToString("000000000000").ToString), 0)
                            GETUBS(wi, 173) = IIf(GETUBS(wi, 0) >= "2000/01/01", (Long.Parse(SRTWK(ix, 25)).ToString("000000000000").ToString), 0)
                            GETUBS(wi, 174) = IIf(GETUBS(wi, 0) >= "2000/01/01", (Long.Parse(SRTWK(ix, 26)).ToString("000000000000").ToString), 0)
                            ' This is the last column guarded by the "2000/01/01" test in DGBIS12.
                            ' Source column 28 and beyond are not read here.
                            GETUBS(wi, 175) = IIf(GETUBS(wi, 0) >= "2000/01/01", (Long.Parse(SRTWK(ix, 27)).ToString("000000000000").ToString), 0)
                        End If
                    End If
                End If
            Next ix
        Catch ex As Exception
            ' The new exception's message starts with the function name, and the original is kept
            ' as the inner exception. This shows which of the seven functions failed and on what
            ' input.
            Throw New Exception("DGBIS12 " + ex.Message, ex)
        End Try

        ' This is reached only after every row has been scanned, or skipped, without an exception.
        DGBIS12 = True
        Exit Function
    End Function

    ''' <summary>
    ''' Handles rows with code "13" and writes GETUBS columns 176 to 189, continuing right after
    ''' DGBIS12's range. The filter steps and date range check are the same as in DGBIS12.
    ''' </summary>
    Public Function DGBIS13(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        Dim wheretext As String = "B "
        Dim wheretext2 As String = "13"
        Dim wi As Integer = 0
        Dim wkey(3) As String

        wkey(0) = "NENDO"
        wkey(1) = "TUKI"
        wkey(2) = "TCD"
        wkey(3) = "HCD"
        DGBIS13 = False
        '-----ユーザー追加コード-----
        Try

            For ix = 0 To inBufCnt1
                If wheretext = SRTWK(ix, 4) AndAlso wheretext2 = SRTWK(ix, 5) Then
                    If DSPFLG(SRTWK, ix) Then
                        Dim Dhizuke As Date = Date.Parse(SRTWK(ix, 30))
                        Dim Dd開始年月 As DateTime = Date.Parse(g開始年月)
                        Dim Dd終了年月 As DateTime = Date.Parse(g終了年月)
                        If Dhizuke.ToString("yyyyMM") < Dd開始年月.ToString("yyyyMM") Or Dhizuke.ToString("yyyyMM") > Dd終了年月.ToString("yyyyMM") Then

                        Else
                            wi = HYOU_SEARCH_FPD("SRTWK", ix, "GETUBS", wkey)

                            ' Only these two cells, from source columns 13 and 14, keep the
                            ' "2000/01/01" guard. Source column 15 is never read. Columns 16 to 27
                            ' go to 178 to 189 unconditionally, so their Long.Parse results are
                            ' always stored as 12-digit strings.
                            GETUBS(wi, 176) = IIf(GETUBS(wi, 0) >= "2000/01/01", (Long.Parse(SRTWK(ix, 13)).ToString("000000000000").ToString), 0)
                            GETUBS(wi, 177) = IIf(GETUBS(wi, 0) >= "2000/01/01", (Long.Parse(SRTWK(ix, 14)).ToString("000000000000").ToString), 0)
                            GETUBS(wi, 178) = (Long.Parse(SRTWK(ix, 16)).ToString("000000000000").ToString)
                            GETUBS(wi, 179) = (Long.Parse(SRTWK(ix, 17)).ToString("000000000000").ToString)
                            GETUBS(wi, 180) = (Long.Parse(SRTWK(ix, 18)).ToString("000000000000").ToString)
                            GETUBS(wi, 181) = (Long.Parse(SRTWK(ix, 19)).ToString("000000000000").ToString)
                            GETUBS(wi, 182) = (Long.Parse(SRTWK(ix, 20)).ToString("000000000000").ToString)
                            GETUBS(wi, 183) = (Long.Parse(SRTWK(ix, 21)).ToString("000000000000").ToString)
                            GETUBS(wi, 184) = (Long.Parse(SRTWK(ix, 22)).ToString("000000000000").ToString)
                            GETUBS(wi, 185) = (Long.Parse(SRTWK(ix, 23)).ToString("000000000000").ToString)
                            GETUBS(wi, 186) = (Long.Parse(SRTWK(ix, 24)).ToString("000000000000").ToString)
                            GETUBS(wi, 187) = (Long.Parse(SRTWK(ix, 25)).ToString("000000000000").ToString)
                            GETUBS(wi, 188) = (Long.Parse(SRTWK(ix, 26)).ToString("000000000000").ToString)
                            GETUBS(wi, 189) = (Long.Parse(SRTWK(ix, 27)).ToString("000000000000").ToString)
                        End If
                    End If
                End If
            Next ix
        Catch ex As Exception
            ' The message is prefixed "DGBIS13" so this failure can be told apart from the other
            ' functions.
            Throw New Exception("DGBIS13 " + ex.Message, ex)
        End Try

        DGBIS13 = True
        Exit Function
    End Function

    ''' <summary>
    ''' Handles rows with code "14" and fills GETUBS columns 190 to 202. It reads source columns 13
    ''' to 19 and 22 to 27. Source columns 20 and 21 are not copied, so the thirteen target cells
    ''' are not a straight offset of one source block.
    ''' </summary>
    Public Function DGBIS14(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        Dim wheretext As String = "B "
        Dim wheretext2 As String = "14"
        Dim wi As Integer = 0
        Dim wkey(3) As String

        wkey(0) = "NENDO"
        wkey(1) = "TUKI"
        wkey(2) = "TCD"
        wkey(3) = "HCD"
        DGBIS14 = False
        '-----ユーザー追加コード-----
        Try

            For ix = 0 To inBufCnt1
                If wheretext = SRTWK(ix, 4) AndAlso wheretext2 = SRTWK(ix, 5) Then
                    If DSPFLG(SRTWK, ix) Then
                        Dim Dhizuke As Date = Date.Parse(SRTWK(ix, 30))
                        Dim Dd開始年月 As DateTime = Date.Parse(g開始年月)
                        Dim Dd終了年月 As DateTime = Date.Parse(g終了年月)
                        If Dhizuke.ToString("yyyyMM") < Dd開始年月.ToString("yyyyMM") Or Dhizuke.ToString("yyyyMM") > Dd終了年月.ToString("yyyyMM") Then

                        Else
                            wi = HYOU_SEARCH_FPD("SRTWK", ix, "GETUBS", wkey)

                            ' None of these cells carries the "2000/01/01" guard, so every kept
                            ' row overwrites all thirteen cells with padded strings.
                            GETUBS(wi, 190) = (Long.Parse(SRTWK(ix, 13)).ToString("000000000000").ToString)
                            GETUBS(wi, 191) = (Long.Parse(SRTWK(ix, 14)).ToString("000000000000").ToString)
                            GETUBS(wi, 192) = (Long.Parse(SRTWK(ix, 15)).ToString("000000000000").ToString)
                            GETUBS(wi, 193) = (Long.Parse(SRTWK(ix, 16)).ToString("000000000000").ToString)
                            GETUBS(wi, 194) = (Long.Parse(SRTWK(ix, 17)).ToString("000000000000").ToString)
                            GETUBS(wi, 195) = (Long.Parse(SRTWK(ix, 18)).ToString("000000000000").ToString)
                            GETUBS(wi, 196) = (Long.Parse(SRTWK(ix, 19)).ToString("000000000000").ToString)
                            ' The mapping jumps here: target 197 takes source column 22, skipping
                            ' source columns 20 and 21.
                            GETUBS(wi, 197) = (Long.Parse(SRTWK(ix, 22)).ToString("000000000000").ToString)
                            GETUBS(wi, 198) = (Long.Parse(SRTWK(ix, 23)).ToString("000000000000").ToString)
                            GETUBS(wi, 199) = (Long.Parse(SRTWK(ix, 24)).ToString("000000000000").ToString)
                            GETUBS(wi, 200) = (Long.Parse(SRTWK(ix, 25)).ToString("000000000000").ToString)
                            GETUBS(wi, 201) = (Long.Parse(SRTWK(ix, 26)).ToString("000000000000").ToString)
                            GETUBS(wi, 202) = (Long.Parse(SRTWK(ix, 27)).ToString("000000000000").ToString)
                        End If
                    End If
                End If
            Next ix
        Catch ex As Exception
            Throw New Exception("DGBIS14 " + ex.Message, ex)
        End Try

        DGBIS14 = True
        Exit Function
    End Function


    ''' <summary>
    ''' Handles rows with code "15", the only function that writes into both tables. Source columns
    ''' 13 to 21 fill GETUBS 203 to 211, completing that table's range. Source columns 22 to 27 fill
    ''' GETUBS2 6 to 11, where the GETUBS2 range begins.
    ''' </summary>
    Public Function DGBIS15(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        Dim wheretext As String = "B "
        Dim wheretext2 As String = "15"
        Dim wi As Integer = 0
        Dim wkey(3) As String

        wkey(0) = "NENDO"
        wkey(1) = "TUKI"
        wkey(2) = "TCD"
        wkey(3) = "HCD"
        DGBIS15 = False
        '-----ユーザー追加コード-----
        Try

            For ix = 0 To inBufCnt1
                If wheretext = SRTWK(ix, 4) AndAlso wheretext2 = SRTWK(ix, 5) Then
                    If DSPFLG(SRTWK, ix) Then
                        Dim Dhizuke As Date = Date.Parse(SRTWK(ix, 30))
                        Dim Dd開始年月 As DateTime = Date.Parse(g開始年月)
                        Dim Dd終了年月 As DateTime = Date.Parse(g終了年月)
                        If Dhizuke.ToString("yyyyMM") < Dd開始年月.ToString("yyyyMM") Or Dhizuke.ToString("yyyyMM") > Dd終了年月.ToString("yyyyMM") Then

                        Else
                            wi = HYOU_SEARCH_FPD("SRTWK", ix, "GETUBS", wkey)

                            ' The first lookup's index applies only to GETUBS. It is used for the
                            ' nine assignments before the second search.
                            GETUBS(wi, 203) = (Long.Parse(SRTWK(ix, 13)).ToString("000000000000").ToString)
                            GETUBS(wi, 204) = (Long.Parse(SRTWK(ix, 14)).ToString("000000000000").ToString)
                            GETUBS(wi, 205) = (Long.Parse(SRTWK(ix, 15)).ToString("000000000000").ToString)
                            GETUBS(wi, 206) = (Long.Parse(SRTWK(ix, 16)).ToString("000000000000").ToString)
                            GETUBS(wi, 207) = (Long.Parse(SRTWK(ix, 17)).ToString("000000000000").ToString)
                            GETUBS(wi, 208) = (Long.Parse(SRTWK(ix, 18)).ToString("000000000000").ToString)
                            GETUBS(wi, 209) = (Long.Parse(SRTWK(ix, 19)).ToString("000000000000").ToString)
                            GETUBS(wi, 210) = (Long.Parse(SRTWK(ix, 20)).ToString("000000000000").ToString)
                            GETUBS(wi, 211) = (Long.Parse(SRTWK(ix, 21)).ToString("000000000000").ToString)
                            ' A separate lookup is needed because the GETUBS2 row index for the
                            ' same keys is not assumed to equal the GETUBS one. The variable wi is
                            ' reused, so the GETUBS index is no longer available after this line.
                            wi = HYOU_SEARCH_FPD("SRTWK", ix, "GETUBS2", wkey)
                            GETUBS2(wi, 6) = (Long.Parse(SRTWK(ix, 22)).ToString("000000000000").ToString)
                            GETUBS2(wi, 7) = (Long.Parse(SRTWK(ix, 23)).ToString("000000000000").ToString)
                            GETUBS2(wi, 8) = (Long.Parse(SRTWK(ix, 24)).ToString("000000000000").ToString)
                            GETUBS2(wi, 9) = (Long.Parse(SRTWK(ix, 25)).ToString("000000000000").ToString)
                            GETUBS2(wi, 10) = (Long.Parse(SRTWK(ix, 26)).ToString("000000000000").ToString)
                            GETUBS2(wi, 11) = (Long.Parse(SRTWK(ix, 27)).ToString("000000000000").ToString)
                        End If
                    End If
                End If
            Next ix
        Catch ex As Exception
            ' Because a failure can come after the GETUBS cells are written but before the GETUBS2
            ' ones, an exception here may leave the two tables partly updated for the current row.
            Throw New Exception("DGBIS15 " + ex.Message, ex)
        End Try

        DGBIS15 = True
        Exit Function
    End Function


    ''' <summary>
    ''' Handles rows with code "16" and writes only GETUBS2 columns 12 to 24. Source columns 14 and
    ''' 17 are skipped, so thirteen values come from fifteen source columns.
    ''' </summary>
    Public Function DGBIS16(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        Dim wheretext As String = "B "
        Dim wheretext2 As String = "16"
        Dim wi As Integer = 0
        Dim wkey(3) As String

        wkey(0) = "NENDO"
        wkey(1) = "TUKI"
        wkey(2) = "TCD"
        wkey(3) = "HCD"
        DGBIS16 = False
        '-----ユーザー追加コード-----
        Try

            For ix = 0 To inBufCnt1
                If wheretext = SRTWK(ix, 4) AndAlso wheretext2 = SRTWK(ix, 5) Then
                    If DSPFLG(SRTWK, ix) Then
                        Dim Dhizuke As Date = Date.Parse(SRTWK(ix, 30))
                        Dim Dd開始年月 As DateTime = Date.Parse(g開始年月)
                        Dim Dd終了年月 As DateTime = Date.Parse(g終了年月)
                        If Dhizuke.ToString("yyyyMM") < Dd開始年月.ToString("yyyyMM") Or Dhizuke.ToString("yyyyMM") > Dd終了年月.ToString("yyyyMM") Then

                        Else
                            wi = HYOU_SEARCH_FPD("SRTWK", ix, "GETUBS2", wkey)
                            ' This format has thirteen zeros, so the cell gets a 13-digit string.
                            ' For example, 1234 becomes "0000000001234", one digit longer than the
                            ' 12-digit strings in the neighbouring cells.
                            GETUBS2(wi, 12) = (Long.Parse(SRTWK(ix, 13)).ToString("0000000000000").ToString)
                            ' Target 13 takes source column 15, because source column 14 is not
                            ' read in this function.
                            GETUBS2(wi, 13) = (Long.Parse(SRTWK(ix, 15)).ToString("000000000000").ToString)
                            GETUBS2(wi, 14) = (Long.Parse(SRTWK(ix, 16)).ToString("000000000000").ToString)
                            ' Target 15 takes source column 18, skipping source column 17.
                            GETUBS2(wi, 15) = (Long.Parse(SRTWK(ix, 18)).ToString("000000000000").ToString)
                            GETUBS2(wi, 16) = (Long.Parse(SRTWK(ix, 19)).ToString("000000000000").ToString)
                            GETUBS2(wi, 17) = (Long.Parse(SRTWK(ix, 20)).ToString("000000000000").ToString)
                            GETUBS2(wi, 18) = (Long.Parse(SRTWK(ix, 21)).ToString("000000000000").ToString)
                            GETUBS2(wi, 19) = (Long.Parse(SRTWK(ix, 22)).ToString("000000000000").ToString)
                            GETUBS2(wi, 20) = (Long.Parse(SRTWK(ix, 23)).ToString("000000000000").ToString)
                            GETUBS2(wi, 21) = (Long.Parse(SRTWK(ix, 24)).ToString("000000000000").ToString)
                            GETUBS2(wi, 22) = (Long.Parse(SRTWK(ix, 25)).ToString("000000000000").ToString)
                            GETUBS2(wi, 23) = (Long.Parse(SRTWK(ix, 26)).ToString("000000000000").ToString)
                            GETUBS2(wi, 24) = (Long.Parse(SRTWK(ix, 27)).ToString("000000000000").ToString)
                        End If
                    End If
                End If
            Next ix
        Catch ex As Exception
            Throw New Exception("DGBIS16 " + ex.Message, ex)
        End Try

        DGBIS16 = True
        Exit Function
    End Function


    ''' <summary>
    ''' Handles rows with code "17" and fills GETUBS2 columns 25 to 38 from source columns 13 to 16
    ''' and 18 to 27. Source column 17 is the only one in that span that is not copied.
    ''' </summary>
    Public Function DGBIS17(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        Dim wheretext As String = "B "
        Dim wheretext2 As String = "17"
        Dim wi As Integer = 0
        Dim wkey(3) As String

        wkey(0) = "NENDO"
        wkey(1) = "TUKI"
        wkey(2) = "TCD"
        wkey(3) = "HCD"
        DGBIS17 = False
        '-----ユーザー追加コード-----
        Try

            For ix = 0 To inBufCnt1
                If wheretext = SRTWK(ix, 4) AndAlso wheretext2 = SRTWK(ix, 5) Then
                    If DSPFLG(SRTWK, ix) Then
                        Dim Dhizuke As Date = Date.Parse(SRTWK(ix, 30))
                        Dim Dd開始年月 As DateTime = Date.Parse(g開始年月)
                        Dim Dd終了年月 As DateTime = Date.Parse(g終了年月)
                        If Dhizuke.ToString("yyyyMM") < Dd開始年月.ToString("yyyyMM") Or Dhizuke.ToString("yyyyMM") > Dd終了年月.ToString("yyyyMM") Then

                        Else
                            wi = HYOU_SEARCH_FPD("SRTWK", ix, "GETUBS2", wkey)
                            GETUBS2(wi, 25) = (Long.Parse(SRTWK(ix, 13)).ToString("000000000000").ToString)
                            GETUBS2(wi, 26) = (Long.Parse(SRTWK(ix, 14)).ToString("000000000000").ToString)
                            GETUBS2(wi, 27) = (Long.Parse(SRTWK(ix, 15)).ToString("000000000000").ToString)
                            GETUBS2(wi, 28) = (Long.Parse(SRTWK(ix, 16)).ToString("000000000000").ToString)
                            ' The mapping shifts here. Target 29 takes source column 18, so each
                            ' remaining target index is source index plus 11.
                            GETUBS2(wi, 29) = (Long.Parse(SRTWK(ix, 18)).ToString("000000000000").ToString)
                            GETUBS2(wi, 30) = (Long.Parse(SRTWK(ix, 19)).ToString("000000000000").ToString)
                            GETUBS2(wi, 31) = (Long.Parse(SRTWK(ix, 20)).ToString("000000000000").ToString)
                            GETUBS2(wi, 32) = (Long.Parse(SRTWK(ix, 21)).ToString("000000000000").ToString)
                            GETUBS2(wi, 33) = (Long.Parse(SRTWK(ix, 22)).ToString("000000000000").ToString)
                            GETUBS2(wi, 34) = (Long.Parse(SRTWK(ix, 23)).ToString("000000000000").ToString)
                            GETUBS2(wi, 35) = (Long.Parse(SRTWK(ix, 24)).ToString("000000000000").ToString)
                            GETUBS2(wi, 36) = (Long.Parse(SRTWK(ix, 25)).ToString("000000000000").ToString)
                            GETUBS2(wi, 37) = (Long.Parse(SRTWK(ix, 26)).ToString("000000000000").ToString)
                            GETUBS2(wi, 38) = (Long.Parse(SRTWK(ix, 27)).ToString("000000000000").ToString)
                        End If
                    End If
                End If
            Next ix
        Catch ex As Exception
            Throw New Exception("DGBIS17 " + ex.Message, ex)
        End Try

        DGBIS17 = True
        Exit Function
    End Function


    ''' <summary>
    ''' Handles rows with code "18" and writes only five cells, GETUBS2 39 to 43, from source
    ''' columns 13 to 17. Source columns 18 to 27 are left unread for this record type.
    ''' </summary>
    Public Function DGBIS18(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        Dim wheretext As String = "B "
        Dim wheretext2 As String = "18"
        Dim wi As Integer = 0
        Dim wkey(3) As String

        wkey(0) = "NENDO"
        wkey(1) = "TUKI"
        wkey(2) = "TCD"
        wkey(3) = "HCD"
        DGBIS18 = False
        '-----ユーザー追加コード-----
        Try

            For ix = 0 To inBufCnt1
                If wheretext = SRTWK(ix, 4) AndAlso wheretext2 = SRTWK(ix, 5) Then
                    If DSPFLG(SRTWK, ix) Then
                        Dim Dhizuke As Date = Date.Parse(SRTWK(ix, 30))
                        Dim Dd開始年月 As DateTime = Date.Parse(g開始年月)
                        Dim Dd終了年月 As DateTime = Date.Parse(g終了年月)
                        If Dhizuke.ToString("yyyyMM") < Dd開始年月.ToString("yyyyMM") Or Dhizuke.ToString("yyyyMM") > Dd終了年月.ToString("yyyyMM") Then

                        Else
                            wi = HYOU_SEARCH_FPD("SRTWK", ix, "GETUBS2", wkey)
                            ' Like target 12 in DGBIS16, this cell is padded to 13 digits, while
                            ' the other four in this function use 12.
                            GETUBS2(wi, 39) = (Long.Parse(SRTWK(ix, 13)).ToString("0000000000000").ToString)
                            GETUBS2(wi, 40) = (Long.Parse(SRTWK(ix, 14)).ToString("000000000000").ToString)
                            GETUBS2(wi, 41) = (Long.Parse(SRTWK(ix, 15)).ToString("000000000000").ToString)
                            GETUBS2(wi, 42) = (Long.Parse(SRTWK(ix, 16)).ToString("000000000000").ToString)
                            GETUBS2(wi, 43) = (Long.Parse(SRTWK(ix, 17)).ToString("000000000000").ToString)
                        End If
                    End If
                End If
            Next ix
        Catch ex As Exception
            Throw New Exception("DGBIS18 " + ex.Message, ex)
        End Try

        DGBIS18 = True
        Exit Function
    End Function


    ''' <summary>
    ''' Handles rows with code "19" and closes the GETUBS2 range. Source columns 20 to 27 go to
    ''' columns 44 to 51, each target index being source index plus 24. Source columns 13 to 19 are
    ''' not read.
    ''' </summary>
    Public Function DGBIS19(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        Dim wheretext As String = "B "
        Dim wheretext2 As String = "19"
        Dim wi As Integer = 0
        Dim wkey(3) As String

        wkey(0) = "NENDO"
        wkey(1) = "TUKI"
        wkey(2) = "TCD"
        wkey(3) = "HCD"
        DGBIS19 = False
        '-----ユーザー追加コード-----
        Try

            For ix = 0 To inBufCnt1
                If wheretext = SRTWK(ix, 4) AndAlso wheretext2 = SRTWK(ix, 5) Then
                    If DSPFLG(SRTWK, ix) Then
                        Dim Dhizuke As Date = Date.Parse(SRTWK(ix, 30))
                        Dim Dd開始年月 As DateTime = Date.Parse(g開始年月)
                        Dim Dd終了年月 As DateTime = Date.Parse(g終了年月)
                        If Dhizuke.ToString("yyyyMM") < Dd開始年月.ToString("yyyyMM") Or Dhizuke.ToString("yyyyMM") > Dd終了年月.ToString("yyyyMM") Then

                        Else
                            wi = HYOU_SEARCH_FPD("SRTWK", ix, "GETUBS2", wkey)
                            ' Because only columns 20 and up are parsed, empty or non-numeric text
                            ' in source columns 13 to 19 of a code "19" row causes no error.
                            GETUBS2(wi, 44) = (Long.Parse(SRTWK(ix, 20)).ToString("000000000000").ToString)
                            GETUBS2(wi, 45) = (Long.Parse(SRTWK(ix, 21)).ToString("000000000000").ToString)
                            GETUBS2(wi, 46) = (Long.Parse(SRTWK(ix, 22)).ToString("000000000000").ToString)
                            GETUBS2(wi, 47) = (Long.Parse(SRTWK(ix, 23)).ToString("000000000000").ToString)
                            GETUBS2(wi, 48) = (Long.Parse(SRTWK(ix, 24)).ToString("000000000000").ToString)
                            GETUBS2(wi, 49) = (Long.Parse(SRTWK(ix, 25)).ToString("000000000000").ToString)
                            GETUBS2(wi, 50) = (Long.Parse(SRTWK(ix, 26)).ToString("000000000000").ToString)
                            GETUBS2(wi, 51) = (Long.Parse(SRTWK(ix, 27)).ToString("000000000000").ToString)
                        End If
                    End If
                End If
            Next ix
        Catch ex As Exception
            ' This is the last of the seven wrappers. As in the others, the inner exception keeps
            ' the original parse or lookup failure for diagnosis.
            Throw New Exception("DGBIS19 " + ex.Message, ex)
        End Try

        DGBIS19 = True
        Exit Function
    End Function


End Class
End Namespace
