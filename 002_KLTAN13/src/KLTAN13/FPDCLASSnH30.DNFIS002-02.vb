' Builds row tables from the shared SRTWK work buffer for a range of years. DNFIS002 to DNFIS005
' each rebuild their own NENFSn array from scratch: for every selected SRTWK row they copy the
' year and two codes, derive a key string in column 5, write "0" into a block of value columns and
' add a trailer of row number, today's date and a prefixed code, differing only in where that
' trailer sits. DNFIS01 and DNFIS02 instead update the existing NENFS array, using the row index
' that HYOU_SEARCH_FPD returns, and write fifteen 12-digit amounts into columns 6–20 and 21–35
' respectively. Because those two never resize NENFS, it must already exist, with at least 36
' columns and every row index they can receive, before they run. All six select rows alike (column
' 4 "F ", column 5 equal to the method's key, DSPFLG true, column 29 within the year bounds), and
' each returns True or throws an exception prefixed with its own name.
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Rebuilds NENFS2 with one row per selected SRTWK row, in SRTWK order: columns 0–5 hold year,
    ''' blank print key, padded codes, "0" and a composite key; columns 6–106 hold "0"; columns
    ''' 107–109 hold row number "0", today's date and a prefixed code. Columns after 109, and every
    ''' row at or past the final count, keep the default values left by ReDim.
    ''' </summary>
    Function DNFIS002(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean

        ' The comparison with SRTWK(i, 4) is exact, so the trailing space counts: a cell holding
        ' just "F" or "F  " is not selected.
        Dim KEY1 As String = "F "           'Ｆ(固定)
        Dim KEY2 As String = "01"           '01(退職積立)
        ' Index of the next free NENFSn row; once the loop ends it also equals the number of rows
        ' written.
        Dim NENFS2_CNT As Integer = 0
        ' Filled by an implicit String-to-Date conversion of SRTWK(i, 29), which throws if the
        ' cell cannot be read as a date; the Catch below then reports it.
        Dim wYear As Date

        ' ReDim without Preserve discards the previous contents on every call, so rows from an
        ' earlier run never survive. There are inBufCnt1 + 1 rows, one per SRTWK row, so even when
        ' all rows match the counter cannot run past the array; there are 261 columns (0–260).
        ReDim NENFS2(inBufCnt1, 260)

        ' This False is never returned, because every failure leaves through the Throw in the
        ' Catch; callers see True or an exception.
        DNFIS002 = False

        Try

            ' Bounds are inclusive, so SRTWK must have at least inBufCnt1 + 1 rows in its first
            ' dimension.
            For i = 0 To inBufCnt1
                ' AndAlso stops at the first failing test, so DSPFLG is only called for rows whose
                ' columns 4 and 5 already match. The year test is an inclusive range done as a
                ' string comparison: it follows date order only when the cell and both bounds
                ' share one fixed-width format, e.g. "2021/04/01" falls between "2021/01/01" and
                ' "2021/12/31".
                If KEY1 = SRTWK(i, 4) AndAlso _
                    KEY2 = SRTWK(i, 5) AndAlso _
                    CBool(DSPFLG(SRTWK, i)) AndAlso _
                      Not (SRTWK(i, 29) < g開始年度 Or SRTWK(i, 29) > g終了年度) Then

                    ' Only the year of this date is used, in the key built below.
                    wYear = SRTWK(i, 29)

                    ' The original column 29 text is copied as is, not the converted date, so its
                    ' format passes through unchanged.
                    NENFS2(NENFS2_CNT, 0) = SRTWK(i, 29)                         '年度

                    NENFS2(NENFS2_CNT, 1) = ""                                   'レコードー区分（プリントキー）
                    ' Parsing then formatting normalises the width: "5" or " 05" becomes "05",
                    ' while values of 100 or more keep all their digits. A blank or non-numeric
                    ' cell throws a FormatException here.
                    NENFS2(NENFS2_CNT, 2) = Integer.Parse(SRTWK(i, 2)).ToString("00").ToString             'テーブルCODE(区分812)
                    ' Same normalisation to three digits: "7" becomes "007".
                    NENFS2(NENFS2_CNT, 3) = Integer.Parse(SRTWK(i, 3)).ToString("000").ToString             'フォーメッドＨ．ＣＯＤＥ

                    ' The key joins the four-digit year, "000000", the raw columns 2 and 3 as read
                    ' (not the padded values just stored) and "00". With year 2021, "01" and "005"
                    ' this gives "20210000000100500", 17 characters; narrower raw codes make it
                    ' shorter.
                    NENFS2(NENFS2_CNT, 5) = wYear.ToString("yyyy").ToString & "000000" & SRTWK(i, 2) & SRTWK(i, 3) & "00"  '年度+削除コード"000000"+TCODE+HCODE+"00"

                    NENFS2(NENFS2_CNT, 4) = "0"                                  '削除コード
                    NENFS2(NENFS2_CNT, 107) = "0"                                '行番号
                    ' DateTime.Today carries today's date with the time at midnight; every row
                    ' written in one run gets the same value.
                    NENFS2(NENFS2_CNT, 108) = DateTime.Today                        '作成年月日
                    ' IIf evaluates both branches before choosing, and Trim fails with a
                    ' NullReferenceException if the cell is Nothing. A cell " 15 " becomes "2015";
                    ' a blank or space-only cell becomes "".
                    NENFS2(NENFS2_CNT, 109) = IIf(SRTWK(i, 7).Trim <> "", "20" & SRTWK(i, 7).Trim, "")         '作成者コード
                    ' Columns 6 through 106 (101 columns) are set to "0" so they hold a value
                    ' instead of the default left by ReDim.
                    NENFS2(NENFS2_CNT, 6) = "0"
                    NENFS2(NENFS2_CNT, 7) = "0"
                    NENFS2(NENFS2_CNT, 8) = "0"
                    NENFS2(NENFS2_CNT, 9) = "0"
                    NENFS2(NENFS2_CNT, 10) = "0"
                    NENFS2(NENFS2_CNT, 11) = "0"
                    NENFS2(NENFS2_CNT, 12) = "0"
                    NENFS2(NENFS2_CNT, 13) = "0"
                    NENFS2(NENFS2_CNT, 14) = "0"
                    NENFS2(NENFS2_CNT, 15) = "0"
                    NENFS2(NENFS2_CNT, 16) = "0"
                    NENFS2(NENFS2_CNT, 17) = "0"
                    NENFS2(NENFS2_CNT, 18) = "0"
                    NENFS2(NENFS2_CNT, 19) = "0"
                    NENFS2(NENFS2_CNT, 20) = "0"
                    NENFS2(NENFS2_CNT, 21) = "0"
                    NENFS2(NENFS2_CNT, 22) = "0"
                    NENFS2(NENFS2_CNT, 23) = "0"
                    NENFS2(NENFS2_CNT, 24) = "0"
                    NENFS2(NENFS2_CNT, 25) = "0"
                    NENFS2(NENFS2_CNT, 26) = "0"
                    NENFS2(NENFS2_CNT, 27) = "0"
                    NENFS2(NENFS2_CNT, 28) = "0"
                    NENFS2(NENFS2_CNT, 29) = "0"
                    NENFS2(NENFS2_CNT, 30) = "0"
                    NENFS2(NENFS2_CNT, 31) = "0"
                    NENFS2(NENFS2_CNT, 32) = "0"
                    NENFS2(NENFS2_CNT, 33) = "0"
                    NENFS2(NENFS2_CNT, 34) = "0"
                    NENFS2(NENFS2_CNT, 35) = "0"
                    NENFS2(NENFS2_CNT, 36) = "0"
                    NENFS2(NENFS2_CNT, 37) = "0"
                    NENFS2(NENFS2_CNT, 38) = "0"
                    NENFS2(NENFS2_CNT, 39) = "0"
                    NENFS2(NENFS2_CNT, 40) = "0"
                    NENFS2(NENFS2_CNT, 41) = "0"
                    NENFS2(NENFS2_CNT, 42) = "0"
                    NENFS2(NENFS2_CNT, 43) = "0"
                    NENFS2(NENFS2_CNT, 44) = "0"
                    NENFS2(NENFS2_CNT, 45) = "0"
                    NENFS2(NENFS2_CNT, 46) = "0"
                    NENFS2(NENFS2_CNT, 47) = "0"
                    NENFS2(NENFS2_CNT, 48) = "0"
                    NENFS2(NENFS2_CNT, 49) = "0"
                    NENFS2(NENFS2_CNT, 50) = "0"
                    NENFS2(NENFS2_CNT, 51) = "0"
                    NENFS2(NENFS2_CNT, 52) = "0"
                    NENFS2(NENFS2_CNT, 53) = "0"
                    NENFS2(NENFS2_CNT, 54) = "0"
                    NENFS2(NENFS2_CNT, 55) = "0"
                    NENFS2(NENFS2_CNT, 56) = "0"
                    NENFS2(NENFS2_CNT, 57) = "0"
                    NENFS2(NENFS2_CNT, 58) = "0"
                    NENFS2(NENFS2_CNT, 59) = "0"
                    NENFS2(NENFS2_CNT, 60) = "0"
                    NENFS2(NENFS2_CNT, 61) = "0"
                    NENFS2(NENFS2_CNT, 62) = "0"
                    NENFS2(NENFS2_CNT, 63) = "0"
                    NENFS2(NENFS2_CNT, 64) = "0"
                    NENFS2(NENFS2_CNT, 65) = "0"
                    NENFS2(NENFS2_CNT, 66) = "0"
                    NENFS2(NENFS2_CNT, 67) = "0"
                    NENFS2(NENFS2_CNT, 68) = "0"
                    NENFS2(NENFS2_CNT, 69) = "0"
                    NENFS2(NENFS2_CNT, 70) = "0"
                    NENFS2(NENFS2_CNT, 71) = "0"
                    NENFS2(NENFS2_CNT, 72) = "0"
                    NENFS2(NENFS2_CNT, 73) = "0"
                    NENFS2(NENFS2_CNT, 74) = "0"
                    NENFS2(NENFS2_CNT, 75) = "0"
                    NENFS2(NENFS2_CNT, 76) = "0"
                    NENFS2(NENFS2_CNT, 77) = "0"
                    NENFS2(NENFS2_CNT, 78) = "0"
                    NENFS2(NENFS2_CNT, 79) = "0"
                    NENFS2(NENFS2_CNT, 80) = "0"
                    NENFS2(NENFS2_CNT, 81) = "0"
                    NENFS2(NENFS2_CNT, 82) = "0"
                    NENFS2(NENFS2_CNT, 83) = "0"
                    NENFS2(NENFS2_CNT, 84) = "0"
                    NENFS2(NENFS2_CNT, 85) = "0"
                    NENFS2(NENFS2_CNT, 86) = "0"
                    NENFS2(NENFS2_CNT, 87) = "0"
                    NENFS2(NENFS2_CNT, 88) = "0"
                    NENFS2(NENFS2_CNT, 89) = "0"
                    NENFS2(NENFS2_CNT, 90) = "0"
                    NENFS2(NENFS2_CNT, 91) = "0"
                    NENFS2(NENFS2_CNT, 92) = "0"
                    NENFS2(NENFS2_CNT, 93) = "0"
                    NENFS2(NENFS2_CNT, 94) = "0"
                    NENFS2(NENFS2_CNT, 95) = "0"
                    NENFS2(NENFS2_CNT, 96) = "0"
                    NENFS2(NENFS2_CNT, 97) = "0"
                    NENFS2(NENFS2_CNT, 98) = "0"
                    NENFS2(NENFS2_CNT, 99) = "0"
                    NENFS2(NENFS2_CNT, 100) = "0"
                    NENFS2(NENFS2_CNT, 101) = "0"
                    NENFS2(NENFS2_CNT, 102) = "0"
                    NENFS2(NENFS2_CNT, 103) = "0"
                    NENFS2(NENFS2_CNT, 104) = "0"
                    NENFS2(NENFS2_CNT, 105) = "0"
                    NENFS2(NENFS2_CNT, 106) = "0"

                    ' Advances only for selected rows, so the rows of NENFS2 stay packed at the
                    ' front, without gaps for skipped SRTWK rows.
                    NENFS2_CNT += 1

                End If
            Next i

        Catch ex As Exception
            ' Wraps any failure (parse, date conversion, DSPFLG, index) with the method name in
            ' front and the original exception as InnerException; rows already written stay in
            ' NENFS2.
            Throw New Exception("DNFIS002 " & ex.Message, ex)
        End Try

        ' Reached only when the loop finishes over all inBufCnt1 + 1 rows without an exception.
        DNFIS002 = True

    End Function

    ''' <summary>
    ''' Builds NENFS3 with the same selection and the same column layout as DNFIS002 (header 0–5,
    ''' "0" in 6–106, trailer 107–109); only the target array and the name in the error message
    ''' differ.
    ''' </summary>
    Function DNFIS003(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean

        Dim KEY1 As String = "F "           'Ｆ(固定)
        Dim KEY2 As String = "01"           '01(退職積立)
        Dim NENFS3_CNT As Integer = 0
        Dim wYear As Date

        ' Rebuilt on each call with inBufCnt1 + 1 rows and 261 columns, discarding earlier
        ' contents, so NENFS3 reflects only the current SRTWK and year bounds.
        ReDim NENFS3(inBufCnt1, 260)

        DNFIS003 = False

        Try

            For i = 0 To inBufCnt1
                ' Same inclusive string range test on column 29 as the other builders; rows with a
                ' DSPFLG of false are skipped even when the keys match.
                If KEY1 = SRTWK(i, 4) AndAlso _
                    KEY2 = SRTWK(i, 5) AndAlso _
                    CBool(DSPFLG(SRTWK, i)) AndAlso _
                      Not (SRTWK(i, 29) < g開始年度 Or SRTWK(i, 29) > g終了年度) Then

                    ' Conversion to Date may throw here; the Catch below reports it with the
                    ' prefix "DNFIS003".
                    wYear = SRTWK(i, 29)

                    NENFS3(NENFS3_CNT, 0) = SRTWK(i, 29)                         '年度

                    NENFS3(NENFS3_CNT, 1) = ""                                   'レコードー区分（プリントキー）
                    ' Columns 2 and 3 are stored padded to two and three digits; a non-numeric
                    ' cell throws.
                    NENFS3(NENFS3_CNT, 2) = Integer.Parse(SRTWK(i, 2)).ToString("00").ToString             'テーブルCODE(区分812)
                    NENFS3(NENFS3_CNT, 3) = Integer.Parse(SRTWK(i, 3)).ToString("000").ToString             'フォーメッドＨ．ＣＯＤＥ

                    ' Built from raw columns 2 and 3, so unpadded codes give a shorter key than
                    ' the padded columns above.
                    NENFS3(NENFS3_CNT, 5) = wYear.ToString("yyyy").ToString & "000000" & SRTWK(i, 2) & SRTWK(i, 3) & "00"  '年度+削除コード"000000"+TCODE+HCODE+"00"

                    NENFS3(NENFS3_CNT, 4) = "0"                                  '削除コード
                    NENFS3(NENFS3_CNT, 107) = "0"                                '行番号
                    NENFS3(NENFS3_CNT, 108) = DateTime.Today                        '作成年月日
                    ' Example: " 15" gives "2015"; empty text gives "".
                    NENFS3(NENFS3_CNT, 109) = IIf(SRTWK(i, 7).Trim <> "", "20" & SRTWK(i, 7).Trim, "")         '作成者コード
                    ' Fills columns 6 through 106 with "0", the same span as NENFS2.
                    NENFS3(NENFS3_CNT, 6) = "0"
                    NENFS3(NENFS3_CNT, 7) = "0"
                    NENFS3(NENFS3_CNT, 8) = "0"
                    NENFS3(NENFS3_CNT, 9) = "0"
                    NENFS3(NENFS3_CNT, 10) = "0"
                    NENFS3(NENFS3_CNT, 11) = "0"
                    NENFS3(NENFS3_CNT, 12) = "0"
                    NENFS3(NENFS3_CNT, 13) = "0"
                    NENFS3(NENFS3_CNT, 14) = "0"
                    NENFS3(NENFS3_CNT, 15) = "0"
                    NENFS3(NENFS3_CNT, 16) = "0"
                    NENFS3(NENFS3_CNT, 17) = "0"
                    NENFS3(NENFS3_CNT, 18) = "0"
                    NENFS3(NENFS3_CNT, 19) = "0"
                    NENFS3(NENFS3_CNT, 20) = "0"
                    NENFS3(NENFS3_CNT, 21) = "0"
                    NENFS3(NENFS3_CNT, 22) = "0"
                    NENFS3(NENFS3_CNT, 23) = "0"
                    NENFS3(NENFS3_CNT, 24) = "0"
                    NENFS3(NENFS3_CNT, 25) = "0"
                    NENFS3(NENFS3_CNT, 26) = "0"
                    NENFS3(NENFS3_CNT, 27) = "0"
                    NENFS3(NENFS3_CNT, 28) = "0"
                    NENFS3(NENFS3_CNT, 29) = "0"
                    NENFS3(NENFS3_CNT, 30) = "0"
                    NENFS3(NENFS3_CNT, 31) = "0"
                    NENFS3(NENFS3_CNT, 32) = "0"
                    NENFS3(NENFS3_CNT, 33) = "0"
                    NENFS3(NENFS3_CNT, 34) = "0"
                    NENFS3(NENFS3_CNT, 35) = "0"
                    NENFS3(NENFS3_CNT, 36) = "0"
                    NENFS3(NENFS3_CNT, 37) = "0"
                    NENFS3(NENFS3_CNT, 38) = "0"
                    NENFS3(NENFS3_CNT, 39) = "0"
                    NENFS3(NENFS3_CNT, 40) = "0"
                    NENFS3(NENFS3_CNT, 41) = "0"
                    NENFS3(NENFS3_CNT, 42) = "0"
                    NENFS3(NENFS3_CNT, 43) = "0"
                    NENFS3(NENFS3_CNT, 44) = "0"
                    NENFS3(NENFS3_CNT, 45) = "0"
                    NENFS3(NENFS3_CNT, 46) = "0"
                    NENFS3(NENFS3_CNT, 47) = "0"
                    NENFS3(NENFS3_CNT, 48) = "0"
                    NENFS3(NENFS3_CNT, 49) = "0"
                    NENFS3(NENFS3_CNT, 50) = "0"
                    NENFS3(NENFS3_CNT, 51) = "0"
                    NENFS3(NENFS3_CNT, 52) = "0"
                    NENFS3(NENFS3_CNT, 53) = "0"
                    NENFS3(NENFS3_CNT, 54) = "0"
                    NENFS3(NENFS3_CNT, 55) = "0"
                    NENFS3(NENFS3_CNT, 56) = "0"
                    NENFS3(NENFS3_CNT, 57) = "0"
                    NENFS3(NENFS3_CNT, 58) = "0"
                    NENFS3(NENFS3_CNT, 59) = "0"
                    NENFS3(NENFS3_CNT, 60) = "0"
                    NENFS3(NENFS3_CNT, 61) = "0"
                    NENFS3(NENFS3_CNT, 62) = "0"
                    NENFS3(NENFS3_CNT, 63) = "0"
                    NENFS3(NENFS3_CNT, 64) = "0"
                    NENFS3(NENFS3_CNT, 65) = "0"
                    NENFS3(NENFS3_CNT, 66) = "0"
                    NENFS3(NENFS3_CNT, 67) = "0"
                    NENFS3(NENFS3_CNT, 68) = "0"
                    NENFS3(NENFS3_CNT, 69) = "0"
                    NENFS3(NENFS3_CNT, 70) = "0"
                    NENFS3(NENFS3_CNT, 71) = "0"
                    NENFS3(NENFS3_CNT, 72) = "0"
                    NENFS3(NENFS3_CNT, 73) = "0"
                    NENFS3(NENFS3_CNT, 74) = "0"
                    NENFS3(NENFS3_CNT, 75) = "0"
                    NENFS3(NENFS3_CNT, 76) = "0"
                    NENFS3(NENFS3_CNT, 77) = "0"
                    NENFS3(NENFS3_CNT, 78) = "0"
                    NENFS3(NENFS3_CNT, 79) = "0"
                    NENFS3(NENFS3_CNT, 80) = "0"
                    NENFS3(NENFS3_CNT, 81) = "0"
                    NENFS3(NENFS3_CNT, 82) = "0"
                    NENFS3(NENFS3_CNT, 83) = "0"
                    NENFS3(NENFS3_CNT, 84) = "0"
                    NENFS3(NENFS3_CNT, 85) = "0"
                    NENFS3(NENFS3_CNT, 86) = "0"
                    NENFS3(NENFS3_CNT, 87) = "0"
                    NENFS3(NENFS3_CNT, 88) = "0"
                    NENFS3(NENFS3_CNT, 89) = "0"
                    NENFS3(NENFS3_CNT, 90) = "0"
                    NENFS3(NENFS3_CNT, 91) = "0"
                    NENFS3(NENFS3_CNT, 92) = "0"
                    NENFS3(NENFS3_CNT, 93) = "0"
                    NENFS3(NENFS3_CNT, 94) = "0"
                    NENFS3(NENFS3_CNT, 95) = "0"
                    NENFS3(NENFS3_CNT, 96) = "0"
                    NENFS3(NENFS3_CNT, 97) = "0"
                    NENFS3(NENFS3_CNT, 98) = "0"
                    NENFS3(NENFS3_CNT, 99) = "0"
                    NENFS3(NENFS3_CNT, 100) = "0"
                    NENFS3(NENFS3_CNT, 101) = "0"
                    NENFS3(NENFS3_CNT, 102) = "0"
                    NENFS3(NENFS3_CNT, 103) = "0"
                    NENFS3(NENFS3_CNT, 104) = "0"
                    NENFS3(NENFS3_CNT, 105) = "0"
                    NENFS3(NENFS3_CNT, 106) = "0"

                    ' Counts only selected rows, so NENFS3 rows are packed from index 0.
                    NENFS3_CNT += 1

                End If
            Next i

        Catch ex As Exception
            ' The inner exception is kept, so the original parse or index error can still be
            ' inspected.
            Throw New Exception("DNFIS003 " & ex.Message, ex)
        End Try

        DNFIS003 = True

    End Function

    ''' <summary>
    ''' Builds NENFS4 with the same selection as DNFIS002, but with a shorter value block: "0" in
    ''' columns 6–104 and the trailer (row number, date, prefixed code) in columns 105–107, two
    ''' columns earlier than in NENFS2 and NENFS3.
    ''' </summary>
    Function DNFIS004(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean

        Dim KEY1 As String = "F "           'Ｆ(固定)
        Dim KEY2 As String = "01"           '01(退職積立)
        Dim NENFS4_CNT As Integer = 0
        Dim wYear As Date

        ' Same sizing as the other builders, 261 columns, so columns 108 and later stay at their
        ' default values.
        ReDim NENFS4(inBufCnt1, 260)

        DNFIS004 = False

        Try

            For i = 0 To inBufCnt1
                ' Inclusive bounds: a column 29 value equal to either the start or the end is
                ' selected.
                If KEY1 = SRTWK(i, 4) AndAlso _
                    KEY2 = SRTWK(i, 5) AndAlso _
                    CBool(DSPFLG(SRTWK, i)) AndAlso _
                      Not (SRTWK(i, 29) < g開始年度 Or SRTWK(i, 29) > g終了年度) Then

                    ' Only the year part of this date feeds the key in column 5.
                    wYear = SRTWK(i, 29)

                    NENFS4(NENFS4_CNT, 0) = SRTWK(i, 29)                         '年度

                    NENFS4(NENFS4_CNT, 1) = ""                                   'レコードー区分（プリントキー）
                    NENFS4(NENFS4_CNT, 2) = Integer.Parse(SRTWK(i, 2)).ToString("00").ToString             'テーブルCODE(区分812)
                    NENFS4(NENFS4_CNT, 3) = Integer.Parse(SRTWK(i, 3)).ToString("000").ToString             'フォーメッドＨ．ＣＯＤＥ

                    ' Same key rule: year + "000000" + raw column 2 + raw column 3 + "00".
                    NENFS4(NENFS4_CNT, 5) = wYear.ToString("yyyy").ToString & "000000" & SRTWK(i, 2) & SRTWK(i, 3) & "00"  '年度+削除コード"000000"+TCODE+HCODE+"00"

                    NENFS4(NENFS4_CNT, 4) = "0"                                  '削除コード
                    ' Trailer starts at 105 here, so code that reads NENFS4 must use these
                    ' positions, not those of NENFS2.
                    NENFS4(NENFS4_CNT, 105) = "0"                                '行番号
                    NENFS4(NENFS4_CNT, 106) = DateTime.Today                        '作成年月日
                    ' Blank cells stay blank instead of becoming "20".
                    NENFS4(NENFS4_CNT, 107) = IIf(SRTWK(i, 7).Trim <> "", "20" & SRTWK(i, 7).Trim, "")         '作成者コード
                    ' Fills columns 6 through 104 (99 columns) with "0".
                    NENFS4(NENFS4_CNT, 6) = "0"
                    NENFS4(NENFS4_CNT, 7) = "0"
                    NENFS4(NENFS4_CNT, 8) = "0"
                    NENFS4(NENFS4_CNT, 9) = "0"
                    NENFS4(NENFS4_CNT, 10) = "0"
                    NENFS4(NENFS4_CNT, 11) = "0"
                    NENFS4(NENFS4_CNT, 12) = "0"
                    NENFS4(NENFS4_CNT, 13) = "0"
                    NENFS4(NENFS4_CNT, 14) = "0"
                    NENFS4(NENFS4_CNT, 15) = "0"
                    NENFS4(NENFS4_CNT, 16) = "0"
                    NENFS4(NENFS4_CNT, 17) = "0"
                    NENFS4(NENFS4_CNT, 18) = "0"
                    NENFS4(NENFS4_CNT, 19) = "0"
                    NENFS4(NENFS4_CNT, 20) = "0"
                    NENFS4(NENFS4_CNT, 21) = "0"
                    NENFS4(NENFS4_CNT, 22) = "0"
                    NENFS4(NENFS4_CNT, 23) = "0"
                    NENFS4(NENFS4_CNT, 24) = "0"
                    NENFS4(NENFS4_CNT, 25) = "0"
                    NENFS4(NENFS4_CNT, 26) = "0"
                    NENFS4(NENFS4_CNT, 27) = "0"
                    NENFS4(NENFS4_CNT, 28) = "0"
                    NENFS4(NENFS4_CNT, 29) = "0"
                    NENFS4(NENFS4_CNT, 30) = "0"
                    NENFS4(NENFS4_CNT, 31) = "0"
                    NENFS4(NENFS4_CNT, 32) = "0"
                    NENFS4(NENFS4_CNT, 33) = "0"
                    NENFS4(NENFS4_CNT, 34) = "0"
                    NENFS4(NENFS4_CNT, 35) = "0"
                    NENFS4(NENFS4_CNT, 36) = "0"
                    NENFS4(NENFS4_CNT, 37) = "0"
                    NENFS4(NENFS4_CNT, 38) = "0"
                    NENFS4(NENFS4_CNT, 39) = "0"
                    NENFS4(NENFS4_CNT, 40) = "0"
                    NENFS4(NENFS4_CNT, 41) = "0"
                    NENFS4(NENFS4_CNT, 42) = "0"
                    NENFS4(NENFS4_CNT, 43) = "0"
                    NENFS4(NENFS4_CNT, 44) = "0"
                    NENFS4(NENFS4_CNT, 45) = "0"
                    NENFS4(NENFS4_CNT, 46) = "0"
                    NENFS4(NENFS4_CNT, 47) = "0"
                    NENFS4(NENFS4_CNT, 48) = "0"
                    NENFS4(NENFS4_CNT, 49) = "0"
                    NENFS4(NENFS4_CNT, 50) = "0"
                    NENFS4(NENFS4_CNT, 51) = "0"
                    NENFS4(NENFS4_CNT, 52) = "0"
                    NENFS4(NENFS4_CNT, 53) = "0"
                    NENFS4(NENFS4_CNT, 54) = "0"
                    NENFS4(NENFS4_CNT, 55) = "0"
                    NENFS4(NENFS4_CNT, 56) = "0"
                    NENFS4(NENFS4_CNT, 57) = "0"
                    NENFS4(NENFS4_CNT, 58) = "0"
                    NENFS4(NENFS4_CNT, 59) = "0"
                    NENFS4(NENFS4_CNT, 60) = "0"
                    NENFS4(NENFS4_CNT, 61) = "0"
                    NENFS4(NENFS4_CNT, 62) = "0"
                    NENFS4(NENFS4_CNT, 63) = "0"
                    NENFS4(NENFS4_CNT, 64) = "0"
                    NENFS4(NENFS4_CNT, 65) = "0"
                    NENFS4(NENFS4_CNT, 66) = "0"
                    NENFS4(NENFS4_CNT, 67) = "0"
                    NENFS4(NENFS4_CNT, 68) = "0"
                    NENFS4(NENFS4_CNT, 69) = "0"
                    NENFS4(NENFS4_CNT, 70) = "0"
                    NENFS4(NENFS4_CNT, 71) = "0"
                    NENFS4(NENFS4_CNT, 72) = "0"
                    NENFS4(NENFS4_CNT, 73) = "0"
                    NENFS4(NENFS4_CNT, 74) = "0"
                    NENFS4(NENFS4_CNT, 75) = "0"
                    NENFS4(NENFS4_CNT, 76) = "0"
                    NENFS4(NENFS4_CNT, 77) = "0"
                    NENFS4(NENFS4_CNT, 78) = "0"
                    NENFS4(NENFS4_CNT, 79) = "0"
                    NENFS4(NENFS4_CNT, 80) = "0"
                    NENFS4(NENFS4_CNT, 81) = "0"
                    NENFS4(NENFS4_CNT, 82) = "0"
                    NENFS4(NENFS4_CNT, 83) = "0"
                    NENFS4(NENFS4_CNT, 84) = "0"
                    NENFS4(NENFS4_CNT, 85) = "0"
                    NENFS4(NENFS4_CNT, 86) = "0"
                    NENFS4(NENFS4_CNT, 87) = "0"
                    NENFS4(NENFS4_CNT, 88) = "0"
                    NENFS4(NENFS4_CNT, 89) = "0"
                    NENFS4(NENFS4_CNT, 90) = "0"
                    NENFS4(NENFS4_CNT, 91) = "0"
                    NENFS4(NENFS4_CNT, 92) = "0"
                    NENFS4(NENFS4_CNT, 93) = "0"
                    NENFS4(NENFS4_CNT, 94) = "0"
                    NENFS4(NENFS4_CNT, 95) = "0"
                    NENFS4(NENFS4_CNT, 96) = "0"
                    NENFS4(NENFS4_CNT, 97) = "0"
                    NENFS4(NENFS4_CNT, 98) = "0"
                    NENFS4(NENFS4_CNT, 99) = "0"
                    NENFS4(NENFS4_CNT, 100) = "0"
                    NENFS4(NENFS4_CNT, 101) = "0"
                    NENFS4(NENFS4_CNT, 102) = "0"
                    NENFS4(NENFS4_CNT, 103) = "0"
                    NENFS4(NENFS4_CNT, 104) = "0"

                    ' Rows end up packed; the final count is not kept outside this method.
                    NENFS4_CNT += 1

                End If
            Next i

        Catch ex As Exception
            ' Any failure mid-loop leaves NENFS4 partly filled, holding only the rows written
            ' before it.
            Throw New Exception("DNFIS004 " & ex.Message, ex)
        End Try

        DNFIS004 = True

    End Function

    ''' <summary>
    ''' Builds NENFS5 with the same selection as DNFIS002 but the shortest layout: "0" in columns
    ''' 6–33 and the trailer in columns 34–36, so most of the 261 columns keep their default values.
    ''' </summary>
    Function DNFIS005(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean

        Dim KEY1 As String = "F "           'Ｆ(固定)
        Dim KEY2 As String = "01"           '01(退職積立)
        Dim NENFS5_CNT As Integer = 0
        Dim wYear As Date

        ' Discards any previous NENFS5 contents; a call that throws part way leaves the array only
        ' partly filled.
        ReDim NENFS5(inBufCnt1, 260)

        DNFIS005 = False

        Try

            For i = 0 To inBufCnt1
                ' DSPFLG receives the whole SRTWK array and the row index.
                If KEY1 = SRTWK(i, 4) AndAlso _
                    KEY2 = SRTWK(i, 5) AndAlso _
                    CBool(DSPFLG(SRTWK, i)) AndAlso _
                      Not (SRTWK(i, 29) < g開始年度 Or SRTWK(i, 29) > g終了年度) Then

                    ' A cell that cannot be read as a date makes this assignment throw before any
                    ' column of the row is written.
                    wYear = SRTWK(i, 29)

                    NENFS5(NENFS5_CNT, 0) = SRTWK(i, 29)                         '年度

                    NENFS5(NENFS5_CNT, 1) = ""                                   'レコードー区分（プリントキー）
                    ' Example: "3" becomes "03", "12" stays "12".
                    NENFS5(NENFS5_CNT, 2) = Integer.Parse(SRTWK(i, 2)).ToString("00").ToString             'テーブルCODE(区分812)
                    NENFS5(NENFS5_CNT, 3) = Integer.Parse(SRTWK(i, 3)).ToString("000").ToString             'フォーメッドＨ．ＣＯＤＥ

                    ' Example: year 2022 with raw "2" and "7" gives "20220000002700", only 14
                    ' characters, since the raw codes are not padded.
                    NENFS5(NENFS5_CNT, 5) = wYear.ToString("yyyy").ToString & "000000" & SRTWK(i, 2) & SRTWK(i, 3) & "00"  '年度+削除コード"000000"+TCODE+HCODE+"00"

                    NENFS5(NENFS5_CNT, 4) = "0"                                  '削除コード
                    ' Trailer at 34–36, directly after the value block that ends at 33.
                    NENFS5(NENFS5_CNT, 34) = "0"                                '行番号
                    NENFS5(NENFS5_CNT, 35) = DateTime.Today                        '作成年月日
                    ' The "20" prefix is added only to non-blank text after trimming.
                    NENFS5(NENFS5_CNT, 36) = IIf(SRTWK(i, 7).Trim <> "", "20" & SRTWK(i, 7).Trim, "")         '作成者コード
                    ' Fills columns 6 through 33 (28 columns) with "0".
                    NENFS5(NENFS5_CNT, 6) = "0"
                    NENFS5(NENFS5_CNT, 7) = "0"
                    NENFS5(NENFS5_CNT, 8) = "0"
                    NENFS5(NENFS5_CNT, 9) = "0"
                    NENFS5(NENFS5_CNT, 10) = "0"
                    NENFS5(NENFS5_CNT, 11) = "0"
                    NENFS5(NENFS5_CNT, 12) = "0"
                    NENFS5(NENFS5_CNT, 13) = "0"
                    NENFS5(NENFS5_CNT, 14) = "0"
                    NENFS5(NENFS5_CNT, 15) = "0"
                    NENFS5(NENFS5_CNT, 16) = "0"
                    NENFS5(NENFS5_CNT, 17) = "0"
                    NENFS5(NENFS5_CNT, 18) = "0"
                    NENFS5(NENFS5_CNT, 19) = "0"
                    NENFS5(NENFS5_CNT, 20) = "0"
                    NENFS5(NENFS5_CNT, 21) = "0"
                    NENFS5(NENFS5_CNT, 22) = "0"
                    NENFS5(NENFS5_CNT, 23) = "0"
                    NENFS5(NENFS5_CNT, 24) = "0"
                    NENFS5(NENFS5_CNT, 25) = "0"
                    NENFS5(NENFS5_CNT, 26) = "0"
                    NENFS5(NENFS5_CNT, 27) = "0"
                    NENFS5(NENFS5_CNT, 28) = "0"
                    NENFS5(NENFS5_CNT, 29) = "0"
                    NENFS5(NENFS5_CNT, 30) = "0"
                    NENFS5(NENFS5_CNT, 31) = "0"
                    NENFS5(NENFS5_CNT, 32) = "0"
                    NENFS5(NENFS5_CNT, 33) = "0"

                    ' Advances only when a row is written.
                    NENFS5_CNT += 1

                End If
            Next i

        Catch ex As Exception
            ' Rethrown with the prefix "DNFIS005" so the failing builder can be told apart.
            Throw New Exception("DNFIS005 " & ex.Message, ex)
        End Try

        ' Returned only when every row was processed.
        DNFIS005 = True

    End Function

    ''' <summary>
    ''' For each selected row with key "01", asks HYOU_SEARCH_FPD for a NENFS row index and
    ''' overwrites columns 6–20 of that row with the amounts from SRTWK columns 13–27. NENFS is
    ''' neither resized nor cleared here, so other columns and rows keep whatever they held before.
    ''' </summary>
    Function DNFIS01(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean

        Dim KEY1 As String = "F "           'Ｆ(固定)
        Dim KEY2 As String = "01"           '01(退職積立)
        ' Reassigned on each selected row from the search result; unlike the builders' counters it
        ' does not count anything.
        Dim NENFS_CNT As Integer = 0
        ' The four key names are passed as they stand to HYOU_SEARCH_FPD together with the two
        ' array names.
        Dim KEYFPD As String() = New String() _
                                    {"NENDO", _
                                     "TCD", _
                                     "HCD", _
                                     "TUKI"}

        DNFIS01 = False

        ' A failure on any row stops the loop; rows updated before it keep their new amounts.
        Try

            ' Selection matches the builders, with key "01" in column 5.
            For i = 0 To inBufCnt1
                If KEY1 = SRTWK(i, 4) AndAlso _
                    KEY2 = SRTWK(i, 5) AndAlso _
                    CBool(DSPFLG(SRTWK, i)) AndAlso _
                      Not (SRTWK(i, 29) < g開始年度 Or SRTWK(i, 29) > g終了年度) Then

                    ' The returned index is used directly as the first subscript of NENFS; an
                    ' index outside its bounds throws an IndexOutOfRangeException, which the Catch
                    ' wraps.
                    NENFS_CNT = HYOU_SEARCH_FPD("SRTWK", i, "NENFS", KEYFPD)

                    ' Each amount is parsed as Long and written as a 12-digit string: "123"
                    ' becomes "000000000123". A negative value keeps its sign, so "-5" becomes
                    ' "-000000000005", 13 characters; blank or non-numeric text throws. SRTWK
                    ' columns 13–27 map in order to NENFS columns 6–20.
                    NENFS(NENFS_CNT, 6) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")                  '給与支給額／勤務先(給料)
                    NENFS(NENFS_CNT, 7) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")                  '給与支給額／勤務先(賞与)
                    NENFS(NENFS_CNT, 8) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")                  '給与支給額(給料)
                    NENFS(NENFS_CNT, 9) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")                  '給与支給額(賞与)
                    NENFS(NENFS_CNT, 10) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")                 '給与支給額(給料)
                    NENFS(NENFS_CNT, 11) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")                 '給与支給額(賞与)
                    NENFS(NENFS_CNT, 12) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")                 '給与支給額(給料)
                    NENFS(NENFS_CNT, 13) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")                 '給与支給額(賞与)
                    NENFS(NENFS_CNT, 14) = Long.Parse(SRTWK(i, 21)).ToString("000000000000")                 '給与支給額(給料)
                    NENFS(NENFS_CNT, 15) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")                 '給与支給額(賞与)
                    NENFS(NENFS_CNT, 16) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")                 '給与支給額(給料)
                    NENFS(NENFS_CNT, 17) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")                 '給与支給額(賞与)
                    NENFS(NENFS_CNT, 18) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")                 '給与支給額(給料)
                    NENFS(NENFS_CNT, 19) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")                 '給与支給額(賞与)
                    NENFS(NENFS_CNT, 20) = Long.Parse(SRTWK(i, 27)).ToString("000000000000")                 '給与支給額(給料)

                End If
            Next i

        Catch ex As Exception
            ' Any parse or search failure surfaces with the prefix "DNFIS01".
            Throw New Exception("DNFIS01 " & ex.Message, ex)
        End Try

        ' Reached only if every selected row was written.
        DNFIS01 = True

    End Function

    ''' <summary>
    ''' Same as DNFIS01 but selects rows whose column 5 is "02" and writes the same fifteen SRTWK
    ''' columns into NENFS columns 21–35. The two ranges do not overlap, so running both methods on
    ''' one NENFS row keeps both sets of amounts.
    ''' </summary>
    Function DNFIS02(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean

        Dim KEY1 As String = "F "           'Ｆ(固定)
        ' Only this key differs from DNFIS01's selection; rows with "01" are left to that method.
        Dim KEY2 As String = "02"           '02(非常勤)
        Dim NENFS_CNT As Integer = 0

        Dim KEYFPD As String() = New String() _
                                    {"NENDO", _
                                     "TCD", _
                                     "HCD", _
                                     "TUKI"}

        DNFIS02 = False

        Try

            ' Loops over the same inclusive row range as the other methods.
            For i = 0 To inBufCnt1
                If KEY1 = SRTWK(i, 4) AndAlso _
                    KEY2 = SRTWK(i, 5) AndAlso _
                    CBool(DSPFLG(SRTWK, i)) AndAlso _
                      Not (SRTWK(i, 29) < g開始年度 Or SRTWK(i, 29) > g終了年度) Then

                    ' The same key list is used as in DNFIS01, so the row found depends only on
                    ' the search result for this SRTWK row.
                    NENFS_CNT = HYOU_SEARCH_FPD("SRTWK", i, "NENFS", KEYFPD)

                    ' SRTWK columns 13–27 map in order to NENFS columns 21–35, each zero-padded to
                    ' 12 digits, e.g. "4500" becomes "000000004500".
                    NENFS(NENFS_CNT, 21) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")                 '給与支給額／勤務先(給料)
                    NENFS(NENFS_CNT, 22) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")                 '給与支給額／勤務先(賞与)
                    NENFS(NENFS_CNT, 23) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")                 '給与支給額(給料)
                    NENFS(NENFS_CNT, 24) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")                 '給与支給額(賞与)
                    NENFS(NENFS_CNT, 25) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")                 '給与支給額(給料)
                    NENFS(NENFS_CNT, 26) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")                 '給与支給額(賞与)
                    NENFS(NENFS_CNT, 27) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")                 '給与支給額(給料)
                    NENFS(NENFS_CNT, 28) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")                 '給与支給額(賞与)
                    NENFS(NENFS_CNT, 29) = Long.Parse(SRTWK(i, 21)).ToString("000000000000")                 '給与支給額(給料)
                    NENFS(NENFS_CNT, 30) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")                 '給与支給額(賞与)
                    NENFS(NENFS_CNT, 31) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")                 '給与支給額(給料)
                    NENFS(NENFS_CNT, 32) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")                 '給与支給額(賞与)
                    NENFS(NENFS_CNT, 33) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")                 '給与支給額(給料)
                    NENFS(NENFS_CNT, 34) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")                 '給与支給額(賞与)
                    NENFS(NENFS_CNT, 35) = Long.Parse(SRTWK(i, 27)).ToString("000000000000")                 '給与支給額(給料)

                End If
            Next i

        Catch ex As Exception
            ' Wrapped with the prefix "DNFIS02"; earlier rows keep the amounts already written.
            Throw New Exception("DNFIS02 " & ex.Message, ex)
        End Try

        ' The value is True only after the full loop; failures never return False.
        DNFIS02 = True

    End Function

End Class
End Namespace
