' Builds tables from the work array SRTWK. It uses only rows whose column 4 is "C ", whose column
' 5 holds a code from "01" to "05", and whose period end month (column 30) falls between the given
' start and end months. DGCIS004 and DGCIS005 each rebuild their own table from scratch, GETUCS4
' or GETUCS5. They write one packed row per matching input, with header fields and zero-filled
' slots. DGCIS01 to DGCIS05 instead fill amounts into GETUCS rows found by HYOU_SEARCH_FPD on the
' keys NENDO, TUKI, TCD and HCD, each method using one code and its own column block. Their blocks
' do not overlap, but GETUCS must be allocated and keyed before any of them runs. Every method
' treats inBufCnt1 as the last SRTWK index, rethrows failures prefixed with its own name, and
' returns True when it finishes.
Namespace KLTAN13
Partial Public Class FPDCLASSg


    ''' <summary>
    ''' Rebuilds GETUCS4 as a packed list: each SRTWK row that passes the code, display and month
    ''' filters gets the next free GETUCS4 row. After the loop, rows 0 to LWKCOUNT-1 hold data and
    ''' later rows keep their ReDim defaults. The count of filled rows lives only in the local
    ''' LWKCOUNT and is not returned to the caller.
    ''' </summary>
    Public Function DGCIS004(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean

        ' TANCD is compared as is against SRTWK column 4, so the trailing space is part of the
        ' match; column 5 must equal KBN1TXT exactly.
        Dim TANCD As String = "C "
        Dim KBN1TXT As String = "01"
        Dim LWKCOUNT As Integer
        DGCIS004 = False
        LWKCOUNT = 0
        ' ReDim without Preserve throws away whatever GETUCS4 held from an earlier call. One slot
        ' per SRTWK row is enough because each input row produces at most one output row. The
        ' second dimension allows columns 0 to 260, of which this method writes only 0 to 108.
        ReDim GETUCS4(inBufCnt1, 260)
        DGCIS004 = False
        Try
            ' inBufCnt1 is an inclusive upper bound, so row inBufCnt1 itself is checked.
            For A As Integer = 0 To inBufCnt1
                ' DSPFLG is given the whole array and the row index, and its result is forced
                ' through CBool. A result that cannot convert raises an exception, which the Catch
                ' wraps and which ends the method.
                If TANCD = SRTWK(A, 4) AndAlso KBN1TXT = SRTWK(A, 5) AndAlso CBool(DSPFLG(SRTWK, A)) = True Then
                    ' Only the year and month of the period end date (column 30) are compared, as
                    ' fixed-width "yyyyMM" strings, so text order matches date order and both ends
                    ' are inclusive. Example: range April to June 2023 gives "202304" and
                    ' "202306"; an end date of 2023/05/31 gives "202305" and is kept, while
                    ' 2023/07/15 gives "202307" and is skipped. Both bounds must be text that
                    ' Date.Parse accepts under the current culture; the day part is ignored.
                    If Date.Parse(SRTWK(A, 30)).ToString("yyyyMM").ToString() < Date.Parse(g開始年月).ToString("yyyyMM").ToString() Or Date.Parse(SRTWK(A, 30)).ToString("yyyyMM").ToString() > Date.Parse(g終了年月).ToString("yyyyMM").ToString() Then
                        Continue For
                    End If

                    Dim WWKDT As Date
                    Dim WWKDT1 As Date
                    ' These assignments convert the column strings to Date implicitly. A blank or
                    ' unparseable start or end date throws here, aborting the whole method rather
                    ' than skipping the row.
                    WWKDT = SRTWK(A, 29)
                    WWKDT1 = SRTWK(A, 30)
                    ' Columns 0 and 1 keep the original strings, not the converted dates.
                    GETUCS4(LWKCOUNT, 0) = SRTWK(A, 29)  '期間開始年月日
                    GETUCS4(LWKCOUNT, 1) = SRTWK(A, 30)  '期間終了年月日
                    ' Integer.Parse followed by a fixed-width format: "7" becomes "07" here and
                    ' "007" in column 3. Wider values are kept whole, so 123 stays "123" in column
                    ' 2.
                    GETUCS4(LWKCOUNT, 2) = Integer.Parse(SRTWK(A, 2)).ToString("00").ToString()     '対象期間
                    GETUCS4(LWKCOUNT, 3) = Integer.Parse(SRTWK(A, 3)).ToString("000").ToString()     '対象期間
                    ' The key joins the start year, the end year and month, the raw unpadded
                    ' columns 2 and 3, and "00". Example: start 2023/04/01, end 2023/06/30, column
                    ' 2 "4", column 3 "12" gives "2023" + "202306" + "4" + "12" + "00" =
                    ' "202320230641200". Because the padded forms are not used, the key length
                    ' changes with the width of columns 2 and 3.
                    GETUCS4(LWKCOUNT, 5) = WWKDT.ToString("yyyy").ToString() + WWKDT1.ToString("yyyyMM").ToString() + SRTWK(A, 2) + SRTWK(A, 3) + "00"
                    GETUCS4(LWKCOUNT, 4) = "0"
                    GETUCS4(LWKCOUNT, 106) = "0"     'CDATE
                    ' System.DateTime.Today is the current local date with the time part at
                    ' midnight.
                    GETUCS4(LWKCOUNT, 107) = System.DateTime.Today 'UPDTTIME
                    ' The "20" prefix turns a two-digit-year value into a four-digit one, so
                    ' "230615" becomes "20230615"; a blank or all-space column 7 gives an empty
                    ' string. IIf evaluates both branches, which does no harm here because both
                    ' are plain string expressions.
                    GETUCS4(LWKCOUNT, 108) = IIf(SRTWK(A, 7).Trim <> "", "20" + SRTWK(A, 7).Trim, "") ' 最終更新日付
                    ' Columns 6 through 105 are zeroed one by one so every data cell of the row
                    ' has text. Changing the table width means moving this run and the tail fields
                    ' at 106 to 108 together.
                    GETUCS4(LWKCOUNT, 6) = "0"
                    GETUCS4(LWKCOUNT, 7) = "0"
                    GETUCS4(LWKCOUNT, 8) = "0"
                    GETUCS4(LWKCOUNT, 9) = "0"
                    GETUCS4(LWKCOUNT, 10) = "0"
                    GETUCS4(LWKCOUNT, 11) = "0"
                    GETUCS4(LWKCOUNT, 12) = "0"
                    GETUCS4(LWKCOUNT, 13) = "0"
                    GETUCS4(LWKCOUNT, 14) = "0"
                    GETUCS4(LWKCOUNT, 15) = "0"
                    GETUCS4(LWKCOUNT, 16) = "0"
                    GETUCS4(LWKCOUNT, 17) = "0"
                    GETUCS4(LWKCOUNT, 18) = "0"
                    GETUCS4(LWKCOUNT, 19) = "0"
                    GETUCS4(LWKCOUNT, 20) = "0"
                    GETUCS4(LWKCOUNT, 21) = "0"
                    GETUCS4(LWKCOUNT, 22) = "0"
                    GETUCS4(LWKCOUNT, 23) = "0"
                    GETUCS4(LWKCOUNT, 24) = "0"
                    GETUCS4(LWKCOUNT, 25) = "0"
                    GETUCS4(LWKCOUNT, 26) = "0"
                    GETUCS4(LWKCOUNT, 27) = "0"
                    GETUCS4(LWKCOUNT, 28) = "0"
                    GETUCS4(LWKCOUNT, 29) = "0"
                    GETUCS4(LWKCOUNT, 30) = "0"
                    GETUCS4(LWKCOUNT, 31) = "0"
                    GETUCS4(LWKCOUNT, 32) = "0"
                    GETUCS4(LWKCOUNT, 33) = "0"
                    GETUCS4(LWKCOUNT, 34) = "0"
                    GETUCS4(LWKCOUNT, 35) = "0"
                    GETUCS4(LWKCOUNT, 36) = "0"
                    GETUCS4(LWKCOUNT, 37) = "0"
                    GETUCS4(LWKCOUNT, 38) = "0"
                    GETUCS4(LWKCOUNT, 39) = "0"
                    GETUCS4(LWKCOUNT, 40) = "0"
                    GETUCS4(LWKCOUNT, 41) = "0"
                    GETUCS4(LWKCOUNT, 42) = "0"
                    GETUCS4(LWKCOUNT, 43) = "0"
                    GETUCS4(LWKCOUNT, 44) = "0"
                    GETUCS4(LWKCOUNT, 45) = "0"
                    GETUCS4(LWKCOUNT, 46) = "0"
                    GETUCS4(LWKCOUNT, 47) = "0"
                    GETUCS4(LWKCOUNT, 48) = "0"
                    GETUCS4(LWKCOUNT, 49) = "0"
                    GETUCS4(LWKCOUNT, 50) = "0"
                    GETUCS4(LWKCOUNT, 51) = "0"
                    GETUCS4(LWKCOUNT, 52) = "0"
                    GETUCS4(LWKCOUNT, 53) = "0"
                    GETUCS4(LWKCOUNT, 54) = "0"
                    GETUCS4(LWKCOUNT, 55) = "0"
                    GETUCS4(LWKCOUNT, 56) = "0"
                    GETUCS4(LWKCOUNT, 57) = "0"
                    GETUCS4(LWKCOUNT, 58) = "0"
                    GETUCS4(LWKCOUNT, 59) = "0"
                    GETUCS4(LWKCOUNT, 60) = "0"
                    GETUCS4(LWKCOUNT, 61) = "0"
                    GETUCS4(LWKCOUNT, 62) = "0"
                    GETUCS4(LWKCOUNT, 63) = "0"
                    GETUCS4(LWKCOUNT, 64) = "0"
                    GETUCS4(LWKCOUNT, 65) = "0"
                    GETUCS4(LWKCOUNT, 66) = "0"
                    GETUCS4(LWKCOUNT, 67) = "0"
                    GETUCS4(LWKCOUNT, 68) = "0"
                    GETUCS4(LWKCOUNT, 69) = "0"
                    GETUCS4(LWKCOUNT, 70) = "0"
                    GETUCS4(LWKCOUNT, 71) = "0"
                    GETUCS4(LWKCOUNT, 72) = "0"
                    GETUCS4(LWKCOUNT, 73) = "0"
                    GETUCS4(LWKCOUNT, 74) = "0"
                    GETUCS4(LWKCOUNT, 75) = "0"
                    GETUCS4(LWKCOUNT, 76) = "0"
                    GETUCS4(LWKCOUNT, 77) = "0"
                    GETUCS4(LWKCOUNT, 78) = "0"
                    GETUCS4(LWKCOUNT, 79) = "0"
                    GETUCS4(LWKCOUNT, 80) = "0"
                    GETUCS4(LWKCOUNT, 81) = "0"
                    GETUCS4(LWKCOUNT, 82) = "0"
                    GETUCS4(LWKCOUNT, 83) = "0"
                    GETUCS4(LWKCOUNT, 84) = "0"
                    GETUCS4(LWKCOUNT, 85) = "0"
                    GETUCS4(LWKCOUNT, 86) = "0"
                    GETUCS4(LWKCOUNT, 87) = "0"
                    GETUCS4(LWKCOUNT, 88) = "0"
                    GETUCS4(LWKCOUNT, 89) = "0"
                    GETUCS4(LWKCOUNT, 90) = "0"
                    GETUCS4(LWKCOUNT, 91) = "0"
                    GETUCS4(LWKCOUNT, 92) = "0"
                    GETUCS4(LWKCOUNT, 93) = "0"
                    GETUCS4(LWKCOUNT, 94) = "0"
                    GETUCS4(LWKCOUNT, 95) = "0"
                    GETUCS4(LWKCOUNT, 96) = "0"
                    GETUCS4(LWKCOUNT, 97) = "0"
                    GETUCS4(LWKCOUNT, 98) = "0"
                    GETUCS4(LWKCOUNT, 99) = "0"
                    GETUCS4(LWKCOUNT, 100) = "0"
                    GETUCS4(LWKCOUNT, 101) = "0"
                    GETUCS4(LWKCOUNT, 102) = "0"
                    GETUCS4(LWKCOUNT, 103) = "0"
                    GETUCS4(LWKCOUNT, 104) = "0"
                    GETUCS4(LWKCOUNT, 105) = "0"
                    ' The counter advances only after a row is fully written, so skipped SRTWK
                    ' rows leave no gaps in GETUCS4.
                    LWKCOUNT += 1
                End If
            Next A
        Catch ex As Exception
            ' Any failure, such as a parse error in one row, stops the loop. Rows already written
            ' stay in GETUCS4. The caller gets a new exception whose message starts with the
            ' method name and whose InnerException is the original.
            Throw New Exception("DGCIS004 " & ex.Message, ex)
        End Try
        ' This is reached only when no exception escaped, so a normal return is always True; the
        ' False set earlier is never seen by a caller.
        DGCIS004 = True
    End Function

    ''' <summary>
    ''' Same filters, key and header layout as DGCIS004, but builds GETUCS5, which has one more
    ''' zeroed column. Zeros run from 6 to 106 and the tail fields move to 112 to 114. Columns 107
    ''' to 111 are not written, so they keep the default the ReDim gave them.
    ''' </summary>
    Public Function DGCIS005(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean

        Dim TANCD As String = "C "
        Dim KBN1TXT As String = "01"
        Dim LWKCOUNT As Integer
        DGCIS005 = False
        LWKCOUNT = 0
        ' Clears GETUCS5 on every call, with one slot per SRTWK row as in DGCIS004.
        ReDim GETUCS5(inBufCnt1, 260)
        DGCIS005 = False
        Try
            For A As Integer = 0 To inBufCnt1
                If TANCD = SRTWK(A, 4) AndAlso KBN1TXT = SRTWK(A, 5) AndAlso CBool(DSPFLG(SRTWK, A)) = True Then
                    ' Same inclusive month test on column 30 as DGCIS004.
                    If Date.Parse(SRTWK(A, 30)).ToString("yyyyMM").ToString() < Date.Parse(g開始年月).ToString("yyyyMM").ToString() Or Date.Parse(SRTWK(A, 30)).ToString("yyyyMM").ToString() > Date.Parse(g終了年月).ToString("yyyyMM").ToString() Then
                        Continue For
                    End If

                    Dim WWKDT As Date
                    Dim WWKDT1 As Date
                    WWKDT = SRTWK(A, 29)
                    WWKDT1 = SRTWK(A, 30)
                    GETUCS5(LWKCOUNT, 0) = SRTWK(A, 29)  '期間開始年月日
                    GETUCS5(LWKCOUNT, 1) = SRTWK(A, 30)  '期間終了年月日
                    GETUCS5(LWKCOUNT, 2) = Integer.Parse(SRTWK(A, 2)).ToString("00").ToString()     '対象期間
                    GETUCS5(LWKCOUNT, 3) = Integer.Parse(SRTWK(A, 3)).ToString("000").ToString()     '対象期間
                    ' Same key shape as GETUCS4 column 5: start year, end year and month, raw
                    ' columns 2 and 3, then "00".
                    GETUCS5(LWKCOUNT, 5) = WWKDT.ToString("yyyy").ToString() + WWKDT1.ToString("yyyyMM").ToString() + SRTWK(A, 2) + SRTWK(A, 3) + "00"
                    GETUCS5(LWKCOUNT, 4) = "0"
                    ' The tail fields sit at 112 to 114 here, not 106 to 108 as in GETUCS4, so
                    ' code that reads both tables must use each table's own positions.
                    GETUCS5(LWKCOUNT, 112) = "0"     'CDATE
                    GETUCS5(LWKCOUNT, 113) = System.DateTime.Today ' UPDTTIME
                    GETUCS5(LWKCOUNT, 114) = IIf(SRTWK(A, 7).Trim <> "", "20" + SRTWK(A, 7).Trim, "") ' 最終更新日付
                    ' The zero run goes up to 106, one column further than in DGCIS004.
                    GETUCS5(LWKCOUNT, 6) = "0"
                    GETUCS5(LWKCOUNT, 7) = "0"
                    GETUCS5(LWKCOUNT, 8) = "0"
                    GETUCS5(LWKCOUNT, 9) = "0"
                    GETUCS5(LWKCOUNT, 10) = "0"
                    GETUCS5(LWKCOUNT, 11) = "0"
                    GETUCS5(LWKCOUNT, 12) = "0"
                    GETUCS5(LWKCOUNT, 13) = "0"
                    GETUCS5(LWKCOUNT, 14) = "0"
                    GETUCS5(LWKCOUNT, 15) = "0"
                    GETUCS5(LWKCOUNT, 16) = "0"
                    GETUCS5(LWKCOUNT, 17) = "0"
                    GETUCS5(LWKCOUNT, 18) = "0"
                    GETUCS5(LWKCOUNT, 19) = "0"
                    GETUCS5(LWKCOUNT, 20) = "0"
                    GETUCS5(LWKCOUNT, 21) = "0"
                    GETUCS5(LWKCOUNT, 22) = "0"
                    GETUCS5(LWKCOUNT, 23) = "0"
                    GETUCS5(LWKCOUNT, 24) = "0"
                    GETUCS5(LWKCOUNT, 25) = "0"
                    GETUCS5(LWKCOUNT, 26) = "0"
                    GETUCS5(LWKCOUNT, 27) = "0"
                    GETUCS5(LWKCOUNT, 28) = "0"
                    GETUCS5(LWKCOUNT, 29) = "0"
                    GETUCS5(LWKCOUNT, 30) = "0"
                    GETUCS5(LWKCOUNT, 31) = "0"
                    GETUCS5(LWKCOUNT, 32) = "0"
                    GETUCS5(LWKCOUNT, 33) = "0"
                    GETUCS5(LWKCOUNT, 34) = "0"
                    GETUCS5(LWKCOUNT, 35) = "0"
                    GETUCS5(LWKCOUNT, 36) = "0"
                    GETUCS5(LWKCOUNT, 37) = "0"
                    GETUCS5(LWKCOUNT, 38) = "0"
                    GETUCS5(LWKCOUNT, 39) = "0"
                    GETUCS5(LWKCOUNT, 40) = "0"
                    GETUCS5(LWKCOUNT, 41) = "0"
                    GETUCS5(LWKCOUNT, 42) = "0"
                    GETUCS5(LWKCOUNT, 43) = "0"
                    GETUCS5(LWKCOUNT, 44) = "0"
                    GETUCS5(LWKCOUNT, 45) = "0"
                    GETUCS5(LWKCOUNT, 46) = "0"
                    GETUCS5(LWKCOUNT, 47) = "0"
                    GETUCS5(LWKCOUNT, 48) = "0"
                    GETUCS5(LWKCOUNT, 49) = "0"
                    GETUCS5(LWKCOUNT, 50) = "0"
                    GETUCS5(LWKCOUNT, 51) = "0"
                    GETUCS5(LWKCOUNT, 52) = "0"
                    GETUCS5(LWKCOUNT, 53) = "0"
                    GETUCS5(LWKCOUNT, 54) = "0"
                    GETUCS5(LWKCOUNT, 55) = "0"
                    GETUCS5(LWKCOUNT, 56) = "0"
                    GETUCS5(LWKCOUNT, 57) = "0"
                    GETUCS5(LWKCOUNT, 58) = "0"
                    GETUCS5(LWKCOUNT, 59) = "0"
                    GETUCS5(LWKCOUNT, 60) = "0"
                    GETUCS5(LWKCOUNT, 61) = "0"
                    GETUCS5(LWKCOUNT, 62) = "0"
                    GETUCS5(LWKCOUNT, 63) = "0"
                    GETUCS5(LWKCOUNT, 64) = "0"
                    GETUCS5(LWKCOUNT, 65) = "0"
                    GETUCS5(LWKCOUNT, 66) = "0"
                    GETUCS5(LWKCOUNT, 67) = "0"
                    GETUCS5(LWKCOUNT, 68) = "0"
                    GETUCS5(LWKCOUNT, 69) = "0"
                    GETUCS5(LWKCOUNT, 70) = "0"
                    GETUCS5(LWKCOUNT, 71) = "0"
                    GETUCS5(LWKCOUNT, 72) = "0"
                    GETUCS5(LWKCOUNT, 73) = "0"
                    GETUCS5(LWKCOUNT, 74) = "0"
                    GETUCS5(LWKCOUNT, 75) = "0"
                    GETUCS5(LWKCOUNT, 76) = "0"
                    GETUCS5(LWKCOUNT, 77) = "0"
                    GETUCS5(LWKCOUNT, 78) = "0"
                    GETUCS5(LWKCOUNT, 79) = "0"
                    GETUCS5(LWKCOUNT, 80) = "0"
                    GETUCS5(LWKCOUNT, 81) = "0"
                    GETUCS5(LWKCOUNT, 82) = "0"
                    GETUCS5(LWKCOUNT, 83) = "0"
                    GETUCS5(LWKCOUNT, 84) = "0"
                    GETUCS5(LWKCOUNT, 85) = "0"
                    GETUCS5(LWKCOUNT, 86) = "0"
                    GETUCS5(LWKCOUNT, 87) = "0"
                    GETUCS5(LWKCOUNT, 88) = "0"
                    GETUCS5(LWKCOUNT, 89) = "0"
                    GETUCS5(LWKCOUNT, 90) = "0"
                    GETUCS5(LWKCOUNT, 91) = "0"
                    GETUCS5(LWKCOUNT, 92) = "0"
                    GETUCS5(LWKCOUNT, 93) = "0"
                    GETUCS5(LWKCOUNT, 94) = "0"
                    GETUCS5(LWKCOUNT, 95) = "0"
                    GETUCS5(LWKCOUNT, 96) = "0"
                    GETUCS5(LWKCOUNT, 97) = "0"
                    GETUCS5(LWKCOUNT, 98) = "0"
                    GETUCS5(LWKCOUNT, 99) = "0"
                    GETUCS5(LWKCOUNT, 100) = "0"
                    GETUCS5(LWKCOUNT, 101) = "0"
                    GETUCS5(LWKCOUNT, 102) = "0"
                    GETUCS5(LWKCOUNT, 103) = "0"
                    GETUCS5(LWKCOUNT, 104) = "0"
                    GETUCS5(LWKCOUNT, 105) = "0"
                    GETUCS5(LWKCOUNT, 106) = "0"
                    ' The counter moves only for rows that passed every filter, keeping GETUCS5
                    ' packed from row 0.
                    LWKCOUNT += 1
                End If
            Next A
        Catch ex As Exception
            Throw New Exception("DGCIS005 " & ex.Message, ex)
        End Try
        DGCIS005 = True
    End Function

    ''' <summary>
    ''' Copies the fifteen amounts in SRTWK columns 13 to 27 of each matching code "01" row into
    ''' GETUCS columns 6 to 20 of the row found by key. GETUCS is neither resized nor cleared here,
    ''' so it must already be allocated and hold the rows the search matches. Cells of rows that no
    ''' input matches keep whatever they had before.
    ''' </summary>
    Public Function DGCIS01(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean

        Dim TANCD As String = "C "
        Dim KBN1TXT As String = "01"

        ' Names of the key columns passed to HYOU_SEARCH_FPD along with the source array name and
        ' row; DGCIS01 to DGCIS05 all search GETUCS with this same key set.
        Dim SJOKEY(3) As String
        SJOKEY(0) = "NENDO"
        SJOKEY(1) = "TUKI"
        SJOKEY(2) = "TCD"
        SJOKEY(3) = "HCD"

        DGCIS01 = False

        Try
            For A As Integer = 0 To inBufCnt1
                '保険者
                If TANCD = SRTWK(A, 4) AndAlso KBN1TXT = SRTWK(A, 5) AndAlso CBool(DSPFLG(SRTWK, A)) = True Then
                    ' Same month window as DGCIS004: only the year and month of column 30 are
                    ' compared, with both ends inclusive.
                    If Date.Parse(SRTWK(A, 30)).ToString("yyyyMM").ToString() < Date.Parse(g開始年月).ToString("yyyyMM").ToString() Or Date.Parse(SRTWK(A, 30)).ToString("yyyyMM").ToString() > Date.Parse(g終了年月).ToString("yyyyMM").ToString() Then
                        Continue For
                    End If

                    Dim wwkRET As Integer = 0

                    ' The returned index is used directly as the GETUCS row without a check. If
                    ' two SRTWK rows give the same index, the later row's amounts overwrite the
                    ' earlier ones instead of being added.
                    wwkRET = HYOU_SEARCH_FPD("SRTWK", A, "GETUCS", SJOKEY)
                    ' Each amount goes through Long.Parse and a twelve-digit zero-padded format:
                    ' "1500" becomes "000000001500" and "-20" becomes "-000000000020". A blank
                    ' cell or a value outside the Long range throws, and the Catch rewraps it,
                    ' leaving GETUCS partly updated.
                    GETUCS(wwkRET, 6) = Long.Parse(SRTWK(A, 13)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 7) = Long.Parse(SRTWK(A, 14)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 8) = Long.Parse(SRTWK(A, 15)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 9) = Long.Parse(SRTWK(A, 16)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 10) = Long.Parse(SRTWK(A, 17)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 11) = Long.Parse(SRTWK(A, 18)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 12) = Long.Parse(SRTWK(A, 19)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 13) = Long.Parse(SRTWK(A, 20)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 14) = Long.Parse(SRTWK(A, 21)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 15) = Long.Parse(SRTWK(A, 22)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 16) = Long.Parse(SRTWK(A, 23)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 17) = Long.Parse(SRTWK(A, 24)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 18) = Long.Parse(SRTWK(A, 25)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 19) = Long.Parse(SRTWK(A, 26)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 20) = Long.Parse(SRTWK(A, 27)).ToString("000000000000").ToString()
                End If
            Next A
        Catch ex As Exception
            Throw New Exception("DGCIS01 " & ex.Message, ex)
        End Try
        ' True on any normal return, as in DGCIS004.
        DGCIS01 = True

    End Function

    ''' <summary>
    ''' Identical to DGCIS01 except for code "02" and the target block, GETUCS columns 21 to 35.
    ''' </summary>
    Public Function DGCIS02(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean

        Dim TANCD As String = "C "
        Dim KBN1TXT As String = "02"

        Dim SJOKEY(3) As String
        SJOKEY(0) = "NENDO"
        SJOKEY(1) = "TUKI"
        SJOKEY(2) = "TCD"
        SJOKEY(3) = "HCD"

        DGCIS02 = False

        Try
            For A As Integer = 0 To inBufCnt1
                '保険者
                If TANCD = SRTWK(A, 4) AndAlso KBN1TXT = SRTWK(A, 5) AndAlso CBool(DSPFLG(SRTWK, A)) = True Then
                    If Date.Parse(SRTWK(A, 30)).ToString("yyyyMM").ToString() < Date.Parse(g開始年月).ToString("yyyyMM").ToString() Or Date.Parse(SRTWK(A, 30)).ToString("yyyyMM").ToString() > Date.Parse(g終了年月).ToString("yyyyMM").ToString() Then
                        Continue For
                    End If

                    Dim wwkRET As Integer = 0

                    wwkRET = HYOU_SEARCH_FPD("SRTWK", A, "GETUCS", SJOKEY)
                    ' Source columns 13 to 27 map in order onto 21 to 35, each target eight above
                    ' its source.
                    GETUCS(wwkRET, 21) = Long.Parse(SRTWK(A, 13)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 22) = Long.Parse(SRTWK(A, 14)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 23) = Long.Parse(SRTWK(A, 15)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 24) = Long.Parse(SRTWK(A, 16)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 25) = Long.Parse(SRTWK(A, 17)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 26) = Long.Parse(SRTWK(A, 18)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 27) = Long.Parse(SRTWK(A, 19)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 28) = Long.Parse(SRTWK(A, 20)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 29) = Long.Parse(SRTWK(A, 21)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 30) = Long.Parse(SRTWK(A, 22)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 31) = Long.Parse(SRTWK(A, 23)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 32) = Long.Parse(SRTWK(A, 24)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 33) = Long.Parse(SRTWK(A, 25)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 34) = Long.Parse(SRTWK(A, 26)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 35) = Long.Parse(SRTWK(A, 27)).ToString("000000000000").ToString()
                End If
            Next A
        Catch ex As Exception
            Throw New Exception("DGCIS02 " & ex.Message, ex)
        End Try
        DGCIS02 = True

    End Function

    ''' <summary>
    ''' Identical to DGCIS01 except for code "03" and the target block, GETUCS columns 36 to 50.
    ''' </summary>
    Public Function DGCIS03(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean

        Dim TANCD As String = "C "
        Dim KBN1TXT As String = "03"

        Dim SJOKEY(3) As String
        SJOKEY(0) = "NENDO"
        SJOKEY(1) = "TUKI"
        SJOKEY(2) = "TCD"
        SJOKEY(3) = "HCD"

        DGCIS03 = False

        Try
            For A As Integer = 0 To inBufCnt1
                '保険者
                If TANCD = SRTWK(A, 4) AndAlso KBN1TXT = SRTWK(A, 5) AndAlso CBool(DSPFLG(SRTWK, A)) = True Then
                    If Date.Parse(SRTWK(A, 30)).ToString("yyyyMM").ToString() < Date.Parse(g開始年月).ToString("yyyyMM").ToString() Or Date.Parse(SRTWK(A, 30)).ToString("yyyyMM").ToString() > Date.Parse(g終了年月).ToString("yyyyMM").ToString() Then
                        Continue For
                    End If

                    Dim wwkRET As Integer = 0

                    wwkRET = HYOU_SEARCH_FPD("SRTWK", A, "GETUCS", SJOKEY)
                    ' Source columns 13 to 27 map in order onto 36 to 50, each target twenty-three
                    ' above its source.
                    GETUCS(wwkRET, 36) = Long.Parse(SRTWK(A, 13)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 37) = Long.Parse(SRTWK(A, 14)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 38) = Long.Parse(SRTWK(A, 15)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 39) = Long.Parse(SRTWK(A, 16)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 40) = Long.Parse(SRTWK(A, 17)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 41) = Long.Parse(SRTWK(A, 18)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 42) = Long.Parse(SRTWK(A, 19)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 43) = Long.Parse(SRTWK(A, 20)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 44) = Long.Parse(SRTWK(A, 21)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 45) = Long.Parse(SRTWK(A, 22)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 46) = Long.Parse(SRTWK(A, 23)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 47) = Long.Parse(SRTWK(A, 24)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 48) = Long.Parse(SRTWK(A, 25)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 49) = Long.Parse(SRTWK(A, 26)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 50) = Long.Parse(SRTWK(A, 27)).ToString("000000000000").ToString()
                End If
            Next A
        Catch ex As Exception
            Throw New Exception("DGCIS03 " & ex.Message, ex)
        End Try
        DGCIS03 = True

    End Function

    ''' <summary>
    ''' Identical to DGCIS01 except for code "04" and the target block, GETUCS columns 51 to 65.
    ''' </summary>
    Public Function DGCIS04(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean

        Dim TANCD As String = "C "
        Dim KBN1TXT As String = "04"

        Dim SJOKEY(3) As String
        SJOKEY(0) = "NENDO"
        SJOKEY(1) = "TUKI"
        SJOKEY(2) = "TCD"
        SJOKEY(3) = "HCD"

        DGCIS04 = False

        Try
            For A As Integer = 0 To inBufCnt1
                '保険者
                If TANCD = SRTWK(A, 4) AndAlso KBN1TXT = SRTWK(A, 5) AndAlso CBool(DSPFLG(SRTWK, A)) = True Then
                    If Date.Parse(SRTWK(A, 30)).ToString("yyyyMM").ToString() < Date.Parse(g開始年月).ToString("yyyyMM").ToString() Or Date.Parse(SRTWK(A, 30)).ToString("yyyyMM").ToString() > Date.Parse(g終了年月).ToString("yyyyMM").ToString() Then
                        Continue For
                    End If

                    Dim wwkRET As Integer = 0

                    wwkRET = HYOU_SEARCH_FPD("SRTWK", A, "GETUCS", SJOKEY)
                    ' Source columns 13 to 27 map in order onto 51 to 65, each target thirty-eight
                    ' above its source.
                    GETUCS(wwkRET, 51) = Long.Parse(SRTWK(A, 13)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 52) = Long.Parse(SRTWK(A, 14)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 53) = Long.Parse(SRTWK(A, 15)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 54) = Long.Parse(SRTWK(A, 16)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 55) = Long.Parse(SRTWK(A, 17)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 56) = Long.Parse(SRTWK(A, 18)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 57) = Long.Parse(SRTWK(A, 19)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 58) = Long.Parse(SRTWK(A, 20)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 59) = Long.Parse(SRTWK(A, 21)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 60) = Long.Parse(SRTWK(A, 22)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 61) = Long.Parse(SRTWK(A, 23)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 62) = Long.Parse(SRTWK(A, 24)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 63) = Long.Parse(SRTWK(A, 25)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 64) = Long.Parse(SRTWK(A, 26)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 65) = Long.Parse(SRTWK(A, 27)).ToString("000000000000").ToString()
                End If
            Next A
        Catch ex As Exception
            Throw New Exception("DGCIS04 " & ex.Message, ex)
        End Try
        DGCIS04 = True

    End Function

    ''' <summary>
    ''' Handles code "05" but copies only eleven amounts, into GETUCS columns 66 to 76. This block
    ''' is shorter than the fifteen-column blocks of DGCIS01 to DGCIS04, and it is not a straight
    ''' run of source columns.
    ''' </summary>
    Public Function DGCIS05(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean

        Dim TANCD As String = "C "
        Dim KBN1TXT As String = "05"

        Dim SJOKEY(3) As String
        SJOKEY(0) = "NENDO"
        SJOKEY(1) = "TUKI"
        SJOKEY(2) = "TCD"
        SJOKEY(3) = "HCD"

        DGCIS05 = False

        Try
            For A As Integer = 0 To inBufCnt1
                '保険者
                If TANCD = SRTWK(A, 4) AndAlso KBN1TXT = SRTWK(A, 5) AndAlso CBool(DSPFLG(SRTWK, A)) = True Then
                    If Date.Parse(SRTWK(A, 30)).ToString("yyyyMM").ToString() < Date.Parse(g開始年月).ToString("yyyyMM").ToString() Or Date.Parse(SRTWK(A, 30)).ToString("yyyyMM").ToString() > Date.Parse(g終了年月).ToString("yyyyMM").ToString() Then
                        Continue For
                    End If

                    Dim wwkRET As Integer = 0

                    wwkRET = HYOU_SEARCH_FPD("SRTWK", A, "GETUCS", SJOKEY)
                    ' Source columns 13 to 16 map in order onto 66 to 69.
                    GETUCS(wwkRET, 66) = Long.Parse(SRTWK(A, 13)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 67) = Long.Parse(SRTWK(A, 14)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 68) = Long.Parse(SRTWK(A, 15)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 69) = Long.Parse(SRTWK(A, 16)).ToString("000000000000").ToString()
                    ' From here source columns are skipped: 18, 20, 21, 23, 25, 26 and 27 go to 70
                    ' through 76, while 17, 19, 22 and 24 are not copied at all.
                    GETUCS(wwkRET, 70) = Long.Parse(SRTWK(A, 18)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 71) = Long.Parse(SRTWK(A, 20)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 72) = Long.Parse(SRTWK(A, 21)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 73) = Long.Parse(SRTWK(A, 23)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 74) = Long.Parse(SRTWK(A, 25)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 75) = Long.Parse(SRTWK(A, 26)).ToString("000000000000").ToString()
                    GETUCS(wwkRET, 76) = Long.Parse(SRTWK(A, 27)).ToString("000000000000").ToString()
                End If
            Next A
        Catch ex As Exception
            ' The method name in the message lets a caller tell which of the five amount passes
            ' failed.
            Throw New Exception("DGCIS05 " & ex.Message, ex)
        End Try
        DGCIS05 = True

    End Function

End Class
End Namespace
