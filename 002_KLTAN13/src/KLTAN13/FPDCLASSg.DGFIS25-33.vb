Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Copies the fifteen amounts in SRTWK columns 13 to 27 into GETUFS4 columns 43 to 57, in the
    ''' same order (source column + 30). Only rows of kind "F " and item "25" whose month lies in
    ''' the range are copied. Returns True when every row was handled, and raises any failure as an
    ''' exception.
    ''' </summary>
    Function DGFIS25(ByVal g開始年月 As String, g終了年月 As String) As Boolean
        Dim I As Integer
        Dim sITEM As String
        Dim strSKBN = "F "
        ' The four key names are used only to build HYOKEY. This method never compares them
        ' against a row's own columns.
        Dim NENDO_0 = "NENDO"
        Dim TUKI_1 = "TUKI"
        Dim KEY_2 = "TCD"
        Dim KEY_3 = "HCD"
        ' HYOKEY hands the four key names to HYOU_SEARCH_FPD on every lookup. Each method in this
        ' set builds the same array in the same order, so changing the keys means changing every
        ' one of them.
        Dim HYOKEY() As String = {NENDO_0, TUKI_1, KEY_2, KEY_3}

        ' False holds only while the loop runs. Every failure is rethrown, so a caller receives
        ' either True or an exception, never False.
        DGFIS25 = False
        ' A single Try covers everything from the first row check to the last write. A failure on
        ' any row, in any column, ends the whole pass, and no later row is looked at.
        Try
            ' Compared as text against column 5, so a stored "025" or " 25" does not match.
            sITEM = "25"
            ' Every row is visited with no early exit, so which rows are copied does not depend on
            ' the sort order. SRTWK must have at least inBufCnt1 + 1 rows.
            For I = 0 To inBufCnt1
                ' The trailing space is part of the kind code, so a stored "F" without it does not
                ' match.
                If strSKBN = SRTWK(I, 4) Then
                    ' The methods in this set differ only in this item code and in their target
                    ' columns. The kind, item, DSPFLG and month filters around it are identical in
                    ' all of them.
                    If sITEM = SRTWK(I, 5) Then
                        ' The kind, item and DSPFLG checks run before the date parse. Rows that
                        ' fail them never have column 30 parsed, so they may hold a blank or
                        ' malformed date without stopping the run.
                        If DSPFLG(SRTWK, I) Then
                            ' Only year and month are compared, as six-digit yyyyMM strings, and
                            ' the fixed width makes string order match date order. Both ends are
                            ' inclusive. With start 2024/04/01 and end 2024/06/01, a row dated
                            ' 2024/06/30 gives "202406", which is not above "202406", so it is
                            ' kept. If the start month is after the end month, no row passes.
                            ' DateTime.Parse uses the current culture, and an unparseable column
                            ' 30 or argument throws.
                            If ((System.DateTime.Parse(SRTWK(I, 30)).ToString("yyyyMM")).ToString < (System.DateTime.Parse(g開始年月)).ToString("yyyyMM").ToString) Or
                               ((System.DateTime.Parse(SRTWK(I, 30)).ToString("yyyyMM")).ToString > (System.DateTime.Parse(g終了年月)).ToString("yyyyMM").ToString) Then
                                Continue For
                            End If
                            ' n is assigned on every pass before it is read, so no value from an
                            ' earlier row is ever used. It indexes GETUFS4 directly. A result
                            ' outside that table's first dimension raises
                            ' IndexOutOfRangeException, which the Catch below wraps like any other
                            ' failure.
                            Dim n As Integer

                            ' Each amount is assigned, not added. If two source rows resolve to
                            ' the same n, the one later in SRTWK wins.
                            n = HYOU_SEARCH_FPD("SRTWK", I, "GETUFS4", HYOKEY)

                            ' Long.Parse rejects blanks, decimals and thousands separators. The
                            ' format pads to twelve digits, so 1234 becomes "000000001234". It
                            ' never truncates: a value of thirteen or more digits stays longer,
                            ' and a negative gets a leading minus, so -5 becomes "-000000000005".
                            GETUFS4(n, 43) = Long.Parse(SRTWK(I, 13)).ToString("000000000000").ToString()
                            ' Source column 14 lands in column 44, keeping the +30 offset. If a
                            ' parse fails partway through this row, the columns already assigned
                            ' hold the new values, and the later ones keep whatever they held
                            ' before the call.
                            GETUFS4(n, 44) = Long.Parse(SRTWK(I, 14)).ToString("000000000000").ToString()
                            GETUFS4(n, 45) = Long.Parse(SRTWK(I, 15)).ToString("000000000000").ToString()
                            GETUFS4(n, 46) = Long.Parse(SRTWK(I, 16)).ToString("000000000000").ToString()
                            GETUFS4(n, 47) = Long.Parse(SRTWK(I, 17)).ToString("000000000000").ToString()
                            GETUFS4(n, 48) = Long.Parse(SRTWK(I, 18)).ToString("000000000000").ToString()
                            GETUFS4(n, 49) = Long.Parse(SRTWK(I, 19)).ToString("000000000000").ToString()
                            ' Long.Parse also accepts a leading sign and surrounding white space
                            ' under the current culture. So " 7" is written as "000000000007",
                            ' while "7.0" stops the pass with a FormatException.
                            GETUFS4(n, 50) = Long.Parse(SRTWK(I, 20)).ToString("000000000000").ToString()
                            GETUFS4(n, 51) = Long.Parse(SRTWK(I, 21)).ToString("000000000000").ToString()
                            GETUFS4(n, 52) = Long.Parse(SRTWK(I, 22)).ToString("000000000000").ToString()
                            GETUFS4(n, 53) = Long.Parse(SRTWK(I, 23)).ToString("000000000000").ToString()
                            GETUFS4(n, 54) = Long.Parse(SRTWK(I, 24)).ToString("000000000000").ToString()
                            GETUFS4(n, 55) = Long.Parse(SRTWK(I, 25)).ToString("000000000000").ToString()
                            GETUFS4(n, 56) = Long.Parse(SRTWK(I, 26)).ToString("000000000000").ToString()
                            ' Column 57 closes this block, and DGFIS26 continues in the same table
                            ' at 58. Across the methods in this set, no two write the same column
                            ' of the same table, so the order in which they are called does not
                            ' change what each one writes.
                            GETUFS4(n, 57) = Long.Parse(SRTWK(I, 27)).ToString("000000000000").ToString()
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' Rows written before the failure stay in the output tables, because nothing is rolled
            ' back. The method name prefixes the message, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("DGFIS25 " + ex.Message, ex)
        End Try
        ' This line is reached when the loop finishes without an exception, including when no row
        ' passed the filters. The month arguments are parsed only inside the loop. A malformed
        ' g開始年月 or g終了年月 therefore goes unnoticed, and True is returned, when no row reaches the
        ' date check.
        DGFIS25 = True
    End Function

    ''' <summary>
    ''' Item "26". Columns 13 and 14 go to GETUFS4 columns 58 and 59, right after item 25's block.
    ''' Columns 15 to 27 go to GETUFS columns 217 to 229 (source + 202). The filters and failure
    ''' rules are the same as in DGFIS25.
    ''' </summary>
    Function DGFIS26(ByVal g開始年月 As String, g終了年月 As String) As Boolean
        Dim I As Integer
        ' Here n is declared once for the whole method and reused for both lookups. After the
        ' second lookup it holds the GETUFS index, so any later use of n refers to GETUFS rows,
        ' not GETUFS4 rows.
        Dim n As Integer
        Dim sITEM As String
        Dim strSKBN = "F "
        Dim NENDO_0 = "NENDO"
        Dim TUKI_1 = "TUKI"
        Dim KEY_2 = "TCD"
        Dim KEY_3 = "HCD"
        Dim HYOKEY() As String = {NENDO_0, TUKI_1, KEY_2, KEY_3}

        DGFIS26 = False
        Try
            sITEM = "26"
            ' Each method in this set scans all of SRTWK on its own. Running the nine of them
            ' makes nine full passes over the same rows, each keeping only its own item code.
            For I = 0 To inBufCnt1
                If strSKBN = SRTWK(I, 4) Then
                    If sITEM = SRTWK(I, 5) Then
                        If DSPFLG(SRTWK, I) Then
                            ' Or, unlike OrElse, evaluates both comparisons. Column 30 is parsed
                            ' twice, and g終了年月 is parsed even for a row already below the start
                            ' month. A malformed end argument therefore throws on the first row
                            ' that reaches this check, whatever that row's date is.
                            If ((System.DateTime.Parse(SRTWK(I, 30)).ToString("yyyyMM")).ToString < (System.DateTime.Parse(g開始年月)).ToString("yyyyMM").ToString) Or
                               ((System.DateTime.Parse(SRTWK(I, 30)).ToString("yyyyMM")).ToString > (System.DateTime.Parse(g終了年月)).ToString("yyyyMM").ToString) Then
                                Continue For
                            End If

                            ' The GETUFS4 index found here is used only for the two writes that
                            ' follow.
                            n = HYOU_SEARCH_FPD("SRTWK", I, "GETUFS4", HYOKEY)

                            ' The offset is +45, so column 13 becomes 58 and column 14 becomes 59.
                            ' That fills the two slots right after item 25's column 57.
                            GETUFS4(n, 58) = Long.Parse(SRTWK(I, 13)).ToString("000000000000").ToString
                            GETUFS4(n, 59) = Long.Parse(SRTWK(I, 14)).ToString("000000000000").ToString

                            ' n is looked up again for GETUFS, and the index found in GETUFS4 is
                            ' not carried over. If this lookup fails, the GETUFS4 columns for this
                            ' row are already written.
                            n = HYOU_SEARCH_FPD("SRTWK", I, "GETUFS", HYOKEY)
                            ' The offset is +202: column 15 becomes 217, column 21 becomes 223 and
                            ' column 27 becomes 229. DGFIS27 continues this table at 230.
                            GETUFS(n, 217) = Long.Parse(SRTWK(I, 15)).ToString("000000000000").ToString
                            GETUFS(n, 218) = Long.Parse(SRTWK(I, 16)).ToString("000000000000").ToString
                            GETUFS(n, 219) = Long.Parse(SRTWK(I, 17)).ToString("000000000000").ToString
                            GETUFS(n, 220) = Long.Parse(SRTWK(I, 18)).ToString("000000000000").ToString
                            GETUFS(n, 221) = Long.Parse(SRTWK(I, 19)).ToString("000000000000").ToString
                            GETUFS(n, 222) = Long.Parse(SRTWK(I, 20)).ToString("000000000000").ToString
                            GETUFS(n, 223) = Long.Parse(SRTWK(I, 21)).ToString("000000000000").ToString
                            GETUFS(n, 224) = Long.Parse(SRTWK(I, 22)).ToString("000000000000").ToString
                            GETUFS(n, 225) = Long.Parse(SRTWK(I, 23)).ToString("000000000000").ToString
                            GETUFS(n, 226) = Long.Parse(SRTWK(I, 24)).ToString("000000000000").ToString
                            GETUFS(n, 227) = Long.Parse(SRTWK(I, 25)).ToString("000000000000").ToString
                            GETUFS(n, 228) = Long.Parse(SRTWK(I, 26)).ToString("000000000000").ToString
                            GETUFS(n, 229) = Long.Parse(SRTWK(I, 27)).ToString("000000000000").ToString
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' The prefix names the method that stopped. For example, a blank amount on an item 26
            ' row surfaces as "DGFIS26 " followed by the inner FormatException's message.
            Throw New Exception("DGFIS26 " + ex.Message, ex)
        End Try
        ' True means every item 26 row in SRTWK was checked and every row that passed the filters
        ' was written to both tables without an exception.
        DGFIS26 = True
    End Function

    ''' <summary>
    ''' Item "27". Columns 13 to 23 go to GETUFS columns 230 to 240, continuing item 26's block
    ''' there. Columns 24 to 27 go to GETUFS2 columns 60 to 63 (source + 36).
    ''' </summary>
    Function DGFIS27(ByVal g開始年月 As String, g終了年月 As String) As Boolean
        Dim I As Integer
        Dim n As Integer
        Dim sITEM As String
        Dim strSKBN = "F "
        Dim NENDO_0 = "NENDO"
        Dim TUKI_1 = "TUKI"
        Dim KEY_2 = "TCD"
        Dim KEY_3 = "HCD"
        Dim HYOKEY() As String = {NENDO_0, TUKI_1, KEY_2, KEY_3}

        DGFIS27 = False
        Try
            sITEM = "27"
            ' The bound is inclusive, so row inBufCnt1 is visited. When inBufCnt1 is -1 the body
            ' never runs, and the method returns True with no table touched.
            For I = 0 To inBufCnt1
                If strSKBN = SRTWK(I, 4) Then
                    If sITEM = SRTWK(I, 5) Then
                        If DSPFLG(SRTWK, I) Then
                            ' The window is the same inclusive month range as in the other
                            ' methods. A row dated in the start month or the end month passes,
                            ' whatever its day.
                            If ((System.DateTime.Parse(SRTWK(I, 30)).ToString("yyyyMM")).ToString < (System.DateTime.Parse(g開始年月)).ToString("yyyyMM").ToString) Or
                               ((System.DateTime.Parse(SRTWK(I, 30)).ToString("yyyyMM")).ToString > (System.DateTime.Parse(g終了年月)).ToString("yyyyMM").ToString) Then
                                Continue For
                            End If

                            ' GETUFS is looked up before GETUFS2. If the second lookup or one of
                            ' its parses fails, the eleven GETUFS columns for this row are already
                            ' written.
                            n = HYOU_SEARCH_FPD("SRTWK", I, "GETUFS", HYOKEY)

                            ' The offset is +217: column 13 becomes 230 and column 23 becomes 240,
                            ' eleven columns in all. Column 240 is the last GETUFS column written
                            ' by this set of methods.
                            GETUFS(n, 230) = Long.Parse(SRTWK(I, 13)).ToString("000000000000").ToString
                            GETUFS(n, 231) = Long.Parse(SRTWK(I, 14)).ToString("000000000000").ToString
                            GETUFS(n, 232) = Long.Parse(SRTWK(I, 15)).ToString("000000000000").ToString
                            GETUFS(n, 233) = Long.Parse(SRTWK(I, 16)).ToString("000000000000").ToString
                            GETUFS(n, 234) = Long.Parse(SRTWK(I, 17)).ToString("000000000000").ToString
                            GETUFS(n, 235) = Long.Parse(SRTWK(I, 18)).ToString("000000000000").ToString
                            GETUFS(n, 236) = Long.Parse(SRTWK(I, 19)).ToString("000000000000").ToString
                            GETUFS(n, 237) = Long.Parse(SRTWK(I, 20)).ToString("000000000000").ToString
                            GETUFS(n, 238) = Long.Parse(SRTWK(I, 21)).ToString("000000000000").ToString
                            GETUFS(n, 239) = Long.Parse(SRTWK(I, 22)).ToString("000000000000").ToString
                            GETUFS(n, 240) = Long.Parse(SRTWK(I, 23)).ToString("000000000000").ToString

                            ' This is a separate lookup into GETUFS2. Its index is used only for
                            ' the four writes below and is not compared with the GETUFS index
                            ' above.
                            n = HYOU_SEARCH_FPD("SRTWK", I, "GETUFS2", HYOKEY)

                            ' The offset is +36: column 24 becomes 60 and column 27 becomes 63.
                            ' Column 64 onward in GETUFS2 belongs to DGFIS28.
                            GETUFS2(n, 60) = Long.Parse(SRTWK(I, 24)).ToString("000000000000").ToString
                            GETUFS2(n, 61) = Long.Parse(SRTWK(I, 25)).ToString("000000000000").ToString
                            GETUFS2(n, 62) = Long.Parse(SRTWK(I, 26)).ToString("000000000000").ToString
                            GETUFS2(n, 63) = Long.Parse(SRTWK(I, 27)).ToString("000000000000").ToString
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            Throw New Exception("DGFIS27 " + ex.Message, ex)
        End Try
        ' This is reached only after the full pass over SRTWK has finished without an exception.
        DGFIS27 = True
    End Function

    ''' <summary>
    ''' Item "28". All fifteen columns go to GETUFS2 columns 64 to 78 (source + 51), following item
    ''' 27's block in that table.
    ''' </summary>
    Function DGFIS28(ByVal g開始年月 As String, g終了年月 As String) As Boolean
        Dim I As Integer
        Dim n As Integer
        Dim sITEM As String
        Dim strSKBN = "F "
        Dim NENDO_0 = "NENDO"
        Dim TUKI_1 = "TUKI"
        Dim KEY_2 = "TCD"
        Dim KEY_3 = "HCD"
        Dim HYOKEY() As String = {NENDO_0, TUKI_1, KEY_2, KEY_3}

        DGFIS28 = False
        Try
            ' Because this is a text comparison, "28" must match column 5 exactly.
            sITEM = "28"
            For I = 0 To inBufCnt1
                If strSKBN = SRTWK(I, 4) Then
                    If sITEM = SRTWK(I, 5) Then
                        ' DSPFLG receives the whole SRTWK table and the row index. Only rows for
                        ' which it returns True reach the date parse and the lookup.
                        If DSPFLG(SRTWK, I) Then
                            If ((System.DateTime.Parse(SRTWK(I, 30)).ToString("yyyyMM")).ToString < (System.DateTime.Parse(g開始年月)).ToString("yyyyMM").ToString) Or
                               ((System.DateTime.Parse(SRTWK(I, 30)).ToString("yyyyMM")).ToString > (System.DateTime.Parse(g終了年月)).ToString("yyyyMM").ToString) Then
                                Continue For
                            End If

                            ' A single lookup serves all fifteen writes, so every amount from this
                            ' source row lands in the same GETUFS2 row.
                            n = HYOU_SEARCH_FPD("SRTWK", I, "GETUFS2", HYOKEY)

                            ' The offset is +51: column 13 becomes 64, column 20 becomes 71 and
                            ' column 27 becomes 78. DGFIS29 begins writing at GETUFS2 column 79.
                            GETUFS2(n, 64) = Long.Parse(SRTWK(I, 13)).ToString("000000000000").ToString
                            GETUFS2(n, 65) = Long.Parse(SRTWK(I, 14)).ToString("000000000000").ToString
                            GETUFS2(n, 66) = Long.Parse(SRTWK(I, 15)).ToString("000000000000").ToString
                            GETUFS2(n, 67) = Long.Parse(SRTWK(I, 16)).ToString("000000000000").ToString
                            GETUFS2(n, 68) = Long.Parse(SRTWK(I, 17)).ToString("000000000000").ToString
                            GETUFS2(n, 69) = Long.Parse(SRTWK(I, 18)).ToString("000000000000").ToString
                            GETUFS2(n, 70) = Long.Parse(SRTWK(I, 19)).ToString("000000000000").ToString
                            GETUFS2(n, 71) = Long.Parse(SRTWK(I, 20)).ToString("000000000000").ToString
                            GETUFS2(n, 72) = Long.Parse(SRTWK(I, 21)).ToString("000000000000").ToString
                            GETUFS2(n, 73) = Long.Parse(SRTWK(I, 22)).ToString("000000000000").ToString
                            GETUFS2(n, 74) = Long.Parse(SRTWK(I, 23)).ToString("000000000000").ToString
                            GETUFS2(n, 75) = Long.Parse(SRTWK(I, 24)).ToString("000000000000").ToString
                            GETUFS2(n, 76) = Long.Parse(SRTWK(I, 25)).ToString("000000000000").ToString
                            GETUFS2(n, 77) = Long.Parse(SRTWK(I, 26)).ToString("000000000000").ToString
                            GETUFS2(n, 78) = Long.Parse(SRTWK(I, 27)).ToString("000000000000").ToString
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' The original exception stays reachable through InnerException, so its type and stack
            ' trace can still be checked.
            Throw New Exception("DGFIS28 " + ex.Message, ex)
        End Try
        DGFIS28 = True
    End Function

    ''' <summary>
    ''' Item "29". Columns 13 to 17 go to GETUFS2 columns 79 to 83. Columns 18 to 27 go to GETUFS3
    ''' columns 60 to 69 (source + 42).
    ''' </summary>
    Function DGFIS29(ByVal g開始年月 As String, g終了年月 As String) As Boolean
        Dim I As Integer
        Dim n As Integer
        Dim sITEM As String
        Dim strSKBN = "F "
        Dim NENDO_0 = "NENDO"
        Dim TUKI_1 = "TUKI"
        Dim KEY_2 = "TCD"
        Dim KEY_3 = "HCD"
        Dim HYOKEY() As String = {NENDO_0, TUKI_1, KEY_2, KEY_3}

        DGFIS29 = False
        Try
            sITEM = "29"
            For I = 0 To inBufCnt1
                If strSKBN = SRTWK(I, 4) Then
                    If sITEM = SRTWK(I, 5) Then
                        If DSPFLG(SRTWK, I) Then
                            If ((System.DateTime.Parse(SRTWK(I, 30)).ToString("yyyyMM")).ToString < (System.DateTime.Parse(g開始年月)).ToString("yyyyMM").ToString) Or
                               ((System.DateTime.Parse(SRTWK(I, 30)).ToString("yyyyMM")).ToString > (System.DateTime.Parse(g終了年月)).ToString("yyyyMM").ToString) Then
                                Continue For
                            End If

                            ' This GETUFS2 lookup is used only for source columns 13 to 17.
                            n = HYOU_SEARCH_FPD("SRTWK", I, "GETUFS2", HYOKEY)

                            ' The offset is +66: column 13 becomes 79 and column 17 becomes 83.
                            ' Column 84 onward is written by DGFIS32.
                            GETUFS2(n, 79) = Long.Parse(SRTWK(I, 13)).ToString("000000000000").ToString
                            GETUFS2(n, 80) = Long.Parse(SRTWK(I, 14)).ToString("000000000000").ToString
                            GETUFS2(n, 81) = Long.Parse(SRTWK(I, 15)).ToString("000000000000").ToString
                            GETUFS2(n, 82) = Long.Parse(SRTWK(I, 16)).ToString("000000000000").ToString
                            GETUFS2(n, 83) = Long.Parse(SRTWK(I, 17)).ToString("000000000000").ToString

                            ' If this second lookup throws, the five GETUFS2 columns of this row
                            ' are already written and stay written.
                            n = HYOU_SEARCH_FPD("SRTWK", I, "GETUFS3", HYOKEY)

                            ' The offset is +42: column 18 becomes 60 and column 27 becomes 69.
                            ' DGFIS30 carries on in GETUFS3 at 70.
                            GETUFS3(n, 60) = Long.Parse(SRTWK(I, 18)).ToString("000000000000").ToString
                            GETUFS3(n, 61) = Long.Parse(SRTWK(I, 19)).ToString("000000000000").ToString
                            GETUFS3(n, 62) = Long.Parse(SRTWK(I, 20)).ToString("000000000000").ToString
                            GETUFS3(n, 63) = Long.Parse(SRTWK(I, 21)).ToString("000000000000").ToString
                            GETUFS3(n, 64) = Long.Parse(SRTWK(I, 22)).ToString("000000000000").ToString
                            GETUFS3(n, 65) = Long.Parse(SRTWK(I, 23)).ToString("000000000000").ToString
                            GETUFS3(n, 66) = Long.Parse(SRTWK(I, 24)).ToString("000000000000").ToString
                            GETUFS3(n, 67) = Long.Parse(SRTWK(I, 25)).ToString("000000000000").ToString
                            GETUFS3(n, 68) = Long.Parse(SRTWK(I, 26)).ToString("000000000000").ToString
                            GETUFS3(n, 69) = Long.Parse(SRTWK(I, 27)).ToString("000000000000").ToString
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' As in the other methods, nothing assigned before the failure is undone by this
            ' Catch.
            Throw New Exception("DGFIS29 " + ex.Message, ex)
        End Try
        DGFIS29 = True
    End Function

    ''' <summary>
    ''' Item "30". Columns 13 to 26 go to GETUFS3 columns 70 to 83. Column 27 alone goes to GETUFS4
    ''' column 60, the slot between item 26's columns 58 and 59 and item 31's block.
    ''' </summary>
    Function DGFIS30(ByVal g開始年月 As String, g終了年月 As String) As Boolean
        Dim I As Integer
        Dim n As Integer
        Dim sITEM As String
        Dim strSKBN = "F "
        Dim NENDO_0 = "NENDO"
        Dim TUKI_1 = "TUKI"
        Dim KEY_2 = "TCD"
        Dim KEY_3 = "HCD"
        Dim HYOKEY() As String = {NENDO_0, TUKI_1, KEY_2, KEY_3}

        DGFIS30 = False
        Try
            sITEM = "30"
            For I = 0 To inBufCnt1
                If strSKBN = SRTWK(I, 4) Then
                    If sITEM = SRTWK(I, 5) Then
                        If DSPFLG(SRTWK, I) Then
                            If ((System.DateTime.Parse(SRTWK(I, 30)).ToString("yyyyMM")).ToString < (System.DateTime.Parse(g開始年月)).ToString("yyyyMM").ToString) Or
                               ((System.DateTime.Parse(SRTWK(I, 30)).ToString("yyyyMM")).ToString > (System.DateTime.Parse(g終了年月)).ToString("yyyyMM").ToString) Then
                                Continue For
                            End If

                            ' This GETUFS3 index is used for fourteen of the row's fifteen
                            ' amounts.
                            n = HYOU_SEARCH_FPD("SRTWK", I, "GETUFS3", HYOKEY)
                            ' The offset is +57: column 13 becomes 70 and column 26 becomes 83.
                            ' GETUFS3 columns 84 to 87 are written by DGFIS33.
                            GETUFS3(n, 70) = Long.Parse(SRTWK(I, 13)).ToString("000000000000").ToString
                            GETUFS3(n, 71) = Long.Parse(SRTWK(I, 14)).ToString("000000000000").ToString
                            GETUFS3(n, 72) = Long.Parse(SRTWK(I, 15)).ToString("000000000000").ToString
                            GETUFS3(n, 73) = Long.Parse(SRTWK(I, 16)).ToString("000000000000").ToString
                            GETUFS3(n, 74) = Long.Parse(SRTWK(I, 17)).ToString("000000000000").ToString
                            GETUFS3(n, 75) = Long.Parse(SRTWK(I, 18)).ToString("000000000000").ToString
                            GETUFS3(n, 76) = Long.Parse(SRTWK(I, 19)).ToString("000000000000").ToString
                            GETUFS3(n, 77) = Long.Parse(SRTWK(I, 20)).ToString("000000000000").ToString
                            GETUFS3(n, 78) = Long.Parse(SRTWK(I, 21)).ToString("000000000000").ToString
                            GETUFS3(n, 79) = Long.Parse(SRTWK(I, 22)).ToString("000000000000").ToString
                            GETUFS3(n, 80) = Long.Parse(SRTWK(I, 23)).ToString("000000000000").ToString
                            GETUFS3(n, 81) = Long.Parse(SRTWK(I, 24)).ToString("000000000000").ToString
                            GETUFS3(n, 82) = Long.Parse(SRTWK(I, 25)).ToString("000000000000").ToString
                            GETUFS3(n, 83) = Long.Parse(SRTWK(I, 26)).ToString("000000000000").ToString

                            ' A full lookup is made for a single column. If it fails, the fourteen
                            ' GETUFS3 writes for this row remain.
                            n = HYOU_SEARCH_FPD("SRTWK", I, "GETUFS4", HYOKEY)

                            ' Column 27 plus 33 gives GETUFS4 column 60. This fills the gap
                            ' between item 26's column 59 and item 31's column 61.
                            GETUFS4(n, 60) = Long.Parse(SRTWK(I, 27)).ToString("000000000000").ToString
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' The prefix "DGFIS30 " identifies the item 30 pass as the one that stopped.
            Throw New Exception("DGFIS30 " + ex.Message, ex)
        End Try
        DGFIS30 = True
    End Function

    ''' <summary>
    ''' Item "31". All fifteen columns go to GETUFS4 columns 61 to 75 (source + 48).
    ''' </summary>
    Function DGFIS31(ByVal g開始年月 As String, g終了年月 As String) As Boolean
        Dim I As Integer
        Dim n As Integer
        Dim sITEM As String
        Dim strSKBN = "F "
        Dim NENDO_0 = "NENDO"
        Dim TUKI_1 = "TUKI"
        Dim KEY_2 = "TCD"
        Dim KEY_3 = "HCD"
        Dim HYOKEY() As String = {NENDO_0, TUKI_1, KEY_2, KEY_3}

        DGFIS31 = False
        Try
            ' Only rows whose column 5 is exactly "31" go further.
            sITEM = "31"
            For I = 0 To inBufCnt1
                If strSKBN = SRTWK(I, 4) Then
                    If sITEM = SRTWK(I, 5) Then
                        If DSPFLG(SRTWK, I) Then
                            If ((System.DateTime.Parse(SRTWK(I, 30)).ToString("yyyyMM")).ToString < (System.DateTime.Parse(g開始年月)).ToString("yyyyMM").ToString) Or
                               ((System.DateTime.Parse(SRTWK(I, 30)).ToString("yyyyMM")).ToString > (System.DateTime.Parse(g終了年月)).ToString("yyyyMM").ToString) Then
                                Continue For
                            End If

                            ' One lookup covers all fifteen GETUFS4 writes of this row.
                            n = HYOU_SEARCH_FPD("SRTWK", I, "GETUFS4", HYOKEY)
                            ' The offset is +48: column 13 becomes 61, column 20 becomes 68 and
                            ' column 27 becomes 75. DGFIS32 continues at 76.
                            GETUFS4(n, 61) = Long.Parse(SRTWK(I, 13)).ToString("000000000000").ToString
                            GETUFS4(n, 62) = Long.Parse(SRTWK(I, 14)).ToString("000000000000").ToString
                            GETUFS4(n, 63) = Long.Parse(SRTWK(I, 15)).ToString("000000000000").ToString
                            GETUFS4(n, 64) = Long.Parse(SRTWK(I, 16)).ToString("000000000000").ToString
                            GETUFS4(n, 65) = Long.Parse(SRTWK(I, 17)).ToString("000000000000").ToString
                            GETUFS4(n, 66) = Long.Parse(SRTWK(I, 18)).ToString("000000000000").ToString
                            GETUFS4(n, 67) = Long.Parse(SRTWK(I, 19)).ToString("000000000000").ToString
                            GETUFS4(n, 68) = Long.Parse(SRTWK(I, 20)).ToString("000000000000").ToString
                            GETUFS4(n, 69) = Long.Parse(SRTWK(I, 21)).ToString("000000000000").ToString
                            GETUFS4(n, 70) = Long.Parse(SRTWK(I, 22)).ToString("000000000000").ToString
                            GETUFS4(n, 71) = Long.Parse(SRTWK(I, 23)).ToString("000000000000").ToString
                            GETUFS4(n, 72) = Long.Parse(SRTWK(I, 24)).ToString("000000000000").ToString
                            GETUFS4(n, 73) = Long.Parse(SRTWK(I, 25)).ToString("000000000000").ToString
                            GETUFS4(n, 74) = Long.Parse(SRTWK(I, 26)).ToString("000000000000").ToString
                            GETUFS4(n, 75) = Long.Parse(SRTWK(I, 27)).ToString("000000000000").ToString
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            Throw New Exception("DGFIS31 " + ex.Message, ex)
        End Try
        ' True is returned only after the last row of SRTWK has been checked.
        DGFIS31 = True
    End Function

    ''' <summary>
    ''' Item "32". Columns 13 and 14 go to GETUFS4 columns 76 and 77. Columns 15 to 27 go to GETUFS2
    ''' columns 84 to 96 (source + 69).
    ''' </summary>
    Function DGFIS32(ByVal g開始年月 As String, g終了年月 As String) As Boolean
        Dim I As Integer
        Dim n As Integer
        Dim sITEM As String
        Dim strSKBN = "F "
        Dim NENDO_0 = "NENDO"
        Dim TUKI_1 = "TUKI"
        Dim KEY_2 = "TCD"
        Dim KEY_3 = "HCD"
        Dim HYOKEY() As String = {NENDO_0, TUKI_1, KEY_2, KEY_3}

        DGFIS32 = False
        Try
            sITEM = "32"
            For I = 0 To inBufCnt1
                If strSKBN = SRTWK(I, 4) Then
                    If sITEM = SRTWK(I, 5) Then
                        If DSPFLG(SRTWK, I) Then
                            If ((System.DateTime.Parse(SRTWK(I, 30)).ToString("yyyyMM")).ToString < (System.DateTime.Parse(g開始年月)).ToString("yyyyMM").ToString) Or
                               ((System.DateTime.Parse(SRTWK(I, 30)).ToString("yyyyMM")).ToString > (System.DateTime.Parse(g終了年月)).ToString("yyyyMM").ToString) Then
                                Continue For
                            End If

                            ' The GETUFS4 index is found first and used for two columns only.
                            n = HYOU_SEARCH_FPD("SRTWK", I, "GETUFS4", HYOKEY)

                            ' The offset is +63: column 13 becomes 76 and column 14 becomes 77.
                            ' Column 77 is the last GETUFS4 column written in this set of methods.
                            GETUFS4(n, 76) = Long.Parse(SRTWK(I, 13)).ToString("000000000000").ToString
                            GETUFS4(n, 77) = Long.Parse(SRTWK(I, 14)).ToString("000000000000").ToString

                            ' This second lookup targets GETUFS2. A failure here leaves GETUFS4
                            ' columns 76 and 77 of this row already written.
                            n = HYOU_SEARCH_FPD("SRTWK", I, "GETUFS2", HYOKEY)

                            ' The offset is +69: column 15 becomes 84 and column 27 becomes 96.
                            ' DGFIS33 takes GETUFS2 from 97.
                            GETUFS2(n, 84) = Long.Parse(SRTWK(I, 15)).ToString("000000000000").ToString
                            GETUFS2(n, 85) = Long.Parse(SRTWK(I, 16)).ToString("000000000000").ToString
                            GETUFS2(n, 86) = Long.Parse(SRTWK(I, 17)).ToString("000000000000").ToString
                            GETUFS2(n, 87) = Long.Parse(SRTWK(I, 18)).ToString("000000000000").ToString
                            GETUFS2(n, 88) = Long.Parse(SRTWK(I, 19)).ToString("000000000000").ToString
                            GETUFS2(n, 89) = Long.Parse(SRTWK(I, 20)).ToString("000000000000").ToString
                            GETUFS2(n, 90) = Long.Parse(SRTWK(I, 21)).ToString("000000000000").ToString
                            GETUFS2(n, 91) = Long.Parse(SRTWK(I, 22)).ToString("000000000000").ToString
                            GETUFS2(n, 92) = Long.Parse(SRTWK(I, 23)).ToString("000000000000").ToString
                            GETUFS2(n, 93) = Long.Parse(SRTWK(I, 24)).ToString("000000000000").ToString
                            GETUFS2(n, 94) = Long.Parse(SRTWK(I, 25)).ToString("000000000000").ToString
                            GETUFS2(n, 95) = Long.Parse(SRTWK(I, 26)).ToString("000000000000").ToString
                            GETUFS2(n, 96) = Long.Parse(SRTWK(I, 27)).ToString("000000000000").ToString
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' The message prefix reports item 32's pass, and the cause is kept as the inner
            ' exception.
            Throw New Exception("DGFIS32 " + ex.Message, ex)
        End Try
        DGFIS32 = True
    End Function

    ''' <summary>
    ''' Item "33". Columns 13 to 23 go to GETUFS2 columns 97 to 107, which closes that table's
    ''' block. Columns 24 to 27 go to GETUFS3 columns 84 to 87 (source + 60).
    ''' </summary>
    Function DGFIS33(ByVal g開始年月 As String, g終了年月 As String) As Boolean
        Dim I As Integer
        Dim n As Integer
        Dim sITEM As String
        Dim strSKBN = "F "
        Dim NENDO_0 = "NENDO"
        Dim TUKI_1 = "TUKI"
        Dim KEY_2 = "TCD"
        Dim KEY_3 = "HCD"
        Dim HYOKEY() As String = {NENDO_0, TUKI_1, KEY_2, KEY_3}

        DGFIS33 = False
        Try
            sITEM = "33"
            For I = 0 To inBufCnt1
                If strSKBN = SRTWK(I, 4) Then
                    If sITEM = SRTWK(I, 5) Then
                        If DSPFLG(SRTWK, I) Then
                            If ((System.DateTime.Parse(SRTWK(I, 30)).ToString("yyyyMM")).ToString < (System.DateTime.Parse(g開始年月)).ToString("yyyyMM").ToString) Or
                               ((System.DateTime.Parse(SRTWK(I, 30)).ToString("yyyyMM")).ToString > (System.DateTime.Parse(g終了年月)).ToString("yyyyMM").ToString) Then
                                Continue For
                            End If

                            ' The GETUFS2 row is found before the GETUFS3 one, so a failing
                            ' GETUFS3 step leaves these eleven columns written.
                            n = HYOU_SEARCH_FPD("SRTWK", I, "GETUFS2", HYOKEY)

                            ' The offset is +84: column 13 becomes 97 and column 23 becomes 107.
                            ' No method in this set writes GETUFS2 beyond 107.
                            GETUFS2(n, 97) = Long.Parse(SRTWK(I, 13)).ToString("000000000000").ToString
                            GETUFS2(n, 98) = Long.Parse(SRTWK(I, 14)).ToString("000000000000").ToString
                            GETUFS2(n, 99) = Long.Parse(SRTWK(I, 15)).ToString("000000000000").ToString
                            GETUFS2(n, 100) = Long.Parse(SRTWK(I, 16)).ToString("000000000000").ToString
                            GETUFS2(n, 101) = Long.Parse(SRTWK(I, 17)).ToString("000000000000").ToString
                            GETUFS2(n, 102) = Long.Parse(SRTWK(I, 18)).ToString("000000000000").ToString
                            GETUFS2(n, 103) = Long.Parse(SRTWK(I, 19)).ToString("000000000000").ToString
                            GETUFS2(n, 104) = Long.Parse(SRTWK(I, 20)).ToString("000000000000").ToString
                            GETUFS2(n, 105) = Long.Parse(SRTWK(I, 21)).ToString("000000000000").ToString
                            GETUFS2(n, 106) = Long.Parse(SRTWK(I, 22)).ToString("000000000000").ToString
                            GETUFS2(n, 107) = Long.Parse(SRTWK(I, 23)).ToString("000000000000").ToString

                            ' This GETUFS3 lookup is independent of the GETUFS2 one above and
                            ' serves the last four amounts.
                            n = HYOU_SEARCH_FPD("SRTWK", I, "GETUFS3", HYOKEY)

                            ' The offset is +60: column 24 becomes 84 and column 27 becomes 87.
                            ' These follow item 30's block, which ends at GETUFS3 column 83.
                            GETUFS3(n, 84) = Long.Parse(SRTWK(I, 24)).ToString("000000000000").ToString
                            GETUFS3(n, 85) = Long.Parse(SRTWK(I, 25)).ToString("000000000000").ToString
                            GETUFS3(n, 86) = Long.Parse(SRTWK(I, 26)).ToString("000000000000").ToString
                            GETUFS3(n, 87) = Long.Parse(SRTWK(I, 27)).ToString("000000000000").ToString
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            Throw New Exception("DGFIS33 " + ex.Message, ex)
        End Try
        ' This is reached only when the whole scan of SRTWK for item 33 completed without an
        ' exception, even if no row matched.
        DGFIS33 = True
    End Function

End Class
End Namespace
