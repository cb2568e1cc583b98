' Copies saved year-total amounts from the work table SRTWK into the NENFS table, with one
' function for each code from "03" to "13" in SRTWK column 5. Every function scans SRTWK rows 0 to
' inBufCnt1 and keeps a row only when four tests pass: column 4 is "F ", column 5 equals the
' function's code, DSPFLG returns True, and column 29 lies within the given start and end years.
' For each kept row, HYOU_SEARCH_FPD gives the NENFS row index. Consecutive SRTWK amount columns
' are then written as zero-padded twelve-digit strings into the NENFS column block for that code.
' Together the blocks cover columns 36 to 195 without overlap, so no function here overwrites
' another's columns.
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ' ************************************************************************************************
    '   機能：年度推移表の年集計単位の金額を退避させていたデータをNENFSテーブルにコピーする処理 
    '　　　　　　退避客先コード「03」～「13」迄
    '   引数：開始年度、終了年度
    '   戻値： 
    ' ************************************************************************************************
    Public Function DNFIS03(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        ' Column 4 must match exactly, trailing space included, so a row holding just "F" is not
        ' picked up.
        Dim tcode As String = "F "
        ' Only rows whose column 5 is "03" are handled here. The code is two characters wide, so
        ' "3" does not match.
        Dim hcode As String = "03"
        ' Holds the NENFS row index for the current source row and is reassigned by
        ' HYOU_SEARCH_FPD for every kept row.
        Dim b_no As Integer = 0
        ' These key field names go to HYOU_SEARCH_FPD together with the source and target table
        ' names and the source row. Every function in this file passes the same four names.
        Dim WFIELD() As String = {"NENDO", "TCD", "HCD", "TUKI"}
        ' The result is preset to False, but the only normal exit returns True. A caller therefore
        ' sees either True or an exception, never False.
        DNFIS03 = False
        Try
            ' The upper bound is inclusive, so inBufCnt1 must be the last valid SRTWK row index,
            ' not the row count. At -1 the loop body never runs and True is still returned.
            For j As Integer = 0 To inBufCnt1
                ' AndAlso stops at the first failing test, so DSPFLG is only evaluated for rows
                ' whose two codes already match.
                If tcode = SRTWK(j, 4) _
                   AndAlso hcode = SRTWK(j, 5) _
                   AndAlso DSPFLG(SRTWK, j) Then
                    ' 作成年度範囲を超えている場合は、処理をスキップ
                    If (SRTWK(j, 29) < g開始年度) Or _
                        (SRTWK(j, 29) > g終了年度) Then
                        ' Both year bounds are inclusive. With start "2020" and end "2022", rows
                        ' dated "2020", "2021" or "2022" are copied, while "2019" and "2023" are
                        ' skipped.
                        Continue For
                    End If
                    ' NENFSテーブルより該当するレコードのインデックスを取得
                    b_no = HYOU_SEARCH_FPD("SRTWK", j, "NENFS", WFIELD)
                    ' SRTWK columns 13 to 27 go in order to NENFS columns 36 to 50, an offset of
                    ' 23. Long.Parse accepts surrounding blanks and a leading sign, and the format
                    ' pads to twelve digits. For example, " 1234" becomes "000000001234" and "-56"
                    ' becomes "-000000000056". A value with more than twelve digits is written in
                    ' full, not cut.
                    NENFS(b_no, 36) = Long.Parse(SRTWK(j, 13)).ToString("000000000000")
                    NENFS(b_no, 37) = Long.Parse(SRTWK(j, 14)).ToString("000000000000")
                    NENFS(b_no, 38) = Long.Parse(SRTWK(j, 15)).ToString("000000000000")
                    NENFS(b_no, 39) = Long.Parse(SRTWK(j, 16)).ToString("000000000000")
                    NENFS(b_no, 40) = Long.Parse(SRTWK(j, 17)).ToString("000000000000")
                    NENFS(b_no, 41) = Long.Parse(SRTWK(j, 18)).ToString("000000000000")
                    NENFS(b_no, 42) = Long.Parse(SRTWK(j, 19)).ToString("000000000000")
                    NENFS(b_no, 43) = Long.Parse(SRTWK(j, 20)).ToString("000000000000")
                    NENFS(b_no, 44) = Long.Parse(SRTWK(j, 21)).ToString("000000000000")
                    NENFS(b_no, 45) = Long.Parse(SRTWK(j, 22)).ToString("000000000000")
                    NENFS(b_no, 46) = Long.Parse(SRTWK(j, 23)).ToString("000000000000")
                    NENFS(b_no, 47) = Long.Parse(SRTWK(j, 24)).ToString("000000000000")
                    NENFS(b_no, 48) = Long.Parse(SRTWK(j, 25)).ToString("000000000000")
                    NENFS(b_no, 49) = Long.Parse(SRTWK(j, 26)).ToString("000000000000")
                    ' If two kept rows resolve to the same b_no, the later SRTWK row overwrites
                    ' all fifteen columns of this block.
                    NENFS(b_no, 50) = Long.Parse(SRTWK(j, 27)).ToString("000000000000")
                End If
            Next
        Catch ex As Exception
            ' Any failure, such as an empty or non-numeric amount that Long.Parse rejects, is
            ' rethrown with the function name in front of the message and the original error as
            ' InnerException. NENFS columns already written for earlier rows keep their new
            ' values.
            Throw New Exception("DNFIS03 " & ex.Message, ex)
        End Try
        ' Reached only after every kept row has been copied without error.
        Return True
    End Function
    ' ************************************************************************************************
    '   機能：年度推移表の年集計単位の金額を退避させていたデータをNENFSテーブルにコピーする処理 
    '　　　　　　退避客先コード「03」～「13」迄
    '   引数：開始年度、終了年度
    '   戻値： 
    ' ************************************************************************************************
    Public Function DNFIS04(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim tcode As String = "F "
        ' This function differs from DNFIS03 only in this code and in its target columns.
        Dim hcode As String = "04"
        Dim b_no As Integer = 0
        Dim WFIELD() As String = {"NENDO", "TCD", "HCD", "TUKI"}
        ' As in the other functions, False is never returned; failure arrives as an exception
        ' instead.
        DNFIS04 = False
        Try
            ' Every function rescans the whole of SRTWK, so the cost of one call grows with
            ' inBufCnt1, not with the number of code "04" rows.
            For j As Integer = 0 To inBufCnt1
                If tcode = SRTWK(j, 4) _
                   AndAlso hcode = SRTWK(j, 5) _
                   AndAlso DSPFLG(SRTWK, j) Then
                    ' 作成年度範囲を超えている場合は、処理をスキップ
                    If (SRTWK(j, 29) < g開始年度) Or _
                        (SRTWK(j, 29) > g終了年度) Then
                        ' A skipped row never reaches the search, so its NENFS row is left
                        ' untouched by this function.
                        Continue For
                    End If
                    ' NENFSテーブルより該当するレコードのインデックスを取得
                    b_no = HYOU_SEARCH_FPD("SRTWK", j, "NENFS", WFIELD)
                    ' SRTWK columns 13 to 27 land in NENFS columns 51 to 65, an offset of 38,
                    ' directly after the block DNFIS03 fills.
                    NENFS(b_no, 51) = Long.Parse(SRTWK(j, 13)).ToString("000000000000")
                    NENFS(b_no, 52) = Long.Parse(SRTWK(j, 14)).ToString("000000000000")
                    NENFS(b_no, 53) = Long.Parse(SRTWK(j, 15)).ToString("000000000000")
                    NENFS(b_no, 54) = Long.Parse(SRTWK(j, 16)).ToString("000000000000")
                    NENFS(b_no, 55) = Long.Parse(SRTWK(j, 17)).ToString("000000000000")
                    NENFS(b_no, 56) = Long.Parse(SRTWK(j, 18)).ToString("000000000000")
                    NENFS(b_no, 57) = Long.Parse(SRTWK(j, 19)).ToString("000000000000")
                    NENFS(b_no, 58) = Long.Parse(SRTWK(j, 20)).ToString("000000000000")
                    NENFS(b_no, 59) = Long.Parse(SRTWK(j, 21)).ToString("000000000000")
                    NENFS(b_no, 60) = Long.Parse(SRTWK(j, 22)).ToString("000000000000")
                    NENFS(b_no, 61) = Long.Parse(SRTWK(j, 23)).ToString("000000000000")
                    NENFS(b_no, 62) = Long.Parse(SRTWK(j, 24)).ToString("000000000000")
                    NENFS(b_no, 63) = Long.Parse(SRTWK(j, 25)).ToString("000000000000")
                    NENFS(b_no, 64) = Long.Parse(SRTWK(j, 26)).ToString("000000000000")
                    ' Column 65 closes the code "04" block, and DNFIS05 starts at 66.
                    NENFS(b_no, 65) = Long.Parse(SRTWK(j, 27)).ToString("000000000000")
                End If
            Next
        Catch ex As Exception
            ' The message prefix names this function, so a caller can tell which code's copy
            ' failed.
            Throw New Exception("DNFIS04 " & ex.Message, ex)
        End Try
        Return True
    End Function
    ' ************************************************************************************************
    '   機能：年度推移表の年集計単位の金額を退避させていたデータをNENFSテーブルにコピーする処理 
    '　　　　　　退避客先コード「03」～「13」迄
    '   引数：開始年度、終了年度
    '   戻値： 
    ' ************************************************************************************************
    Public Function DNFIS05(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim tcode As String = "F "
        ' Only rows with code "05" in column 5 are copied here.
        Dim hcode As String = "05"
        Dim b_no As Integer = 0
        Dim WFIELD() As String = {"NENDO", "TCD", "HCD", "TUKI"}
        DNFIS05 = False
        Try
            ' Rows are visited in SRTWK order, which matters only when two rows resolve to the
            ' same NENFS row: the later one wins.
            For j As Integer = 0 To inBufCnt1
                If tcode = SRTWK(j, 4) _
                   AndAlso hcode = SRTWK(j, 5) _
                   AndAlso DSPFLG(SRTWK, j) Then
                    ' 作成年度範囲を超えている場合は、処理をスキップ
                    If (SRTWK(j, 29) < g開始年度) Or _
                        (SRTWK(j, 29) > g終了年度) Then
                        ' An out-of-range year skips only this row; the scan carries on with the
                        ' next one.
                        Continue For
                    End If
                    ' NENFSテーブルより該当するレコードのインデックスを取得
                    b_no = HYOU_SEARCH_FPD("SRTWK", j, "NENFS", WFIELD)
                    ' Each fifteen-column block starts 15 columns after the previous one. For code
                    ' "05" that gives 36 + 15 × 2 = 66, so SRTWK columns 13 to 27 fill NENFS
                    ' columns 66 to 80.
                    NENFS(b_no, 66) = Long.Parse(SRTWK(j, 13)).ToString("000000000000")
                    NENFS(b_no, 67) = Long.Parse(SRTWK(j, 14)).ToString("000000000000")
                    NENFS(b_no, 68) = Long.Parse(SRTWK(j, 15)).ToString("000000000000")
                    NENFS(b_no, 69) = Long.Parse(SRTWK(j, 16)).ToString("000000000000")
                    NENFS(b_no, 70) = Long.Parse(SRTWK(j, 17)).ToString("000000000000")
                    NENFS(b_no, 71) = Long.Parse(SRTWK(j, 18)).ToString("000000000000")
                    NENFS(b_no, 72) = Long.Parse(SRTWK(j, 19)).ToString("000000000000")
                    NENFS(b_no, 73) = Long.Parse(SRTWK(j, 20)).ToString("000000000000")
                    NENFS(b_no, 74) = Long.Parse(SRTWK(j, 21)).ToString("000000000000")
                    NENFS(b_no, 75) = Long.Parse(SRTWK(j, 22)).ToString("000000000000")
                    NENFS(b_no, 76) = Long.Parse(SRTWK(j, 23)).ToString("000000000000")
                    NENFS(b_no, 77) = Long.Parse(SRTWK(j, 24)).ToString("000000000000")
                    NENFS(b_no, 78) = Long.Parse(SRTWK(j, 25)).ToString("000000000000")
                    NENFS(b_no, 79) = Long.Parse(SRTWK(j, 26)).ToString("000000000000")
                    NENFS(b_no, 80) = Long.Parse(SRTWK(j, 27)).ToString("000000000000")
                End If
            Next
        Catch ex As Exception
            ' The message prefix identifies the code "05" copy.
            Throw New Exception("DNFIS05 " & ex.Message, ex)
        End Try
        Return True
    End Function
    ' ************************************************************************************************
    '   機能：年度推移表の年集計単位の金額を退避させていたデータをNENFSテーブルにコピーする処理 
    '　　　　　　退避客先コード「03」～「13」迄
    '   引数：開始年度、終了年度
    '   戻値： 
    ' ************************************************************************************************
    Public Function DNFIS06(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim tcode As String = "F "
        ' Only rows with code "06" in column 5 are copied here.
        Dim hcode As String = "06"
        Dim b_no As Integer = 0
        Dim WFIELD() As String = {"NENDO", "TCD", "HCD", "TUKI"}
        DNFIS06 = False
        Try
            For j As Integer = 0 To inBufCnt1
                If tcode = SRTWK(j, 4) _
                   AndAlso hcode = SRTWK(j, 5) _
                   AndAlso DSPFLG(SRTWK, j) Then
                    ' 作成年度範囲を超えている場合は、処理をスキップ
                    If (SRTWK(j, 29) < g開始年度) Or _
                        (SRTWK(j, 29) > g終了年度) Then
                        Continue For
                    End If
                    ' NENFSテーブルより該当するレコードのインデックスを取得
                    b_no = HYOU_SEARCH_FPD("SRTWK", j, "NENFS", WFIELD)
                    ' SRTWK columns 13 to 27 fill NENFS columns 81 to 95, an offset of 68.
                    NENFS(b_no, 81) = Long.Parse(SRTWK(j, 13)).ToString("000000000000")
                    NENFS(b_no, 82) = Long.Parse(SRTWK(j, 14)).ToString("000000000000")
                    NENFS(b_no, 83) = Long.Parse(SRTWK(j, 15)).ToString("000000000000")
                    NENFS(b_no, 84) = Long.Parse(SRTWK(j, 16)).ToString("000000000000")
                    NENFS(b_no, 85) = Long.Parse(SRTWK(j, 17)).ToString("000000000000")
                    NENFS(b_no, 86) = Long.Parse(SRTWK(j, 18)).ToString("000000000000")
                    NENFS(b_no, 87) = Long.Parse(SRTWK(j, 19)).ToString("000000000000")
                    NENFS(b_no, 88) = Long.Parse(SRTWK(j, 20)).ToString("000000000000")
                    NENFS(b_no, 89) = Long.Parse(SRTWK(j, 21)).ToString("000000000000")
                    NENFS(b_no, 90) = Long.Parse(SRTWK(j, 22)).ToString("000000000000")
                    NENFS(b_no, 91) = Long.Parse(SRTWK(j, 23)).ToString("000000000000")
                    NENFS(b_no, 92) = Long.Parse(SRTWK(j, 24)).ToString("000000000000")
                    NENFS(b_no, 93) = Long.Parse(SRTWK(j, 25)).ToString("000000000000")
                    NENFS(b_no, 94) = Long.Parse(SRTWK(j, 26)).ToString("000000000000")
                    ' Column 95 is the last in this block; DNFIS07 continues at 96.
                    NENFS(b_no, 95) = Long.Parse(SRTWK(j, 27)).ToString("000000000000")
                End If
            Next
        Catch ex As Exception
            ' The original exception stays attached as InnerException, so its stack trace is kept.
            Throw New Exception("DNFIS06 " & ex.Message, ex)
        End Try
        Return True
    End Function
    ' ************************************************************************************************
    '   機能：年度推移表の年集計単位の金額を退避させていたデータをNENFSテーブルにコピーする処理 
    '　　　　　　退避客先コード「03」～「13」迄
    '   引数：開始年度、終了年度
    '   戻値： 
    ' ************************************************************************************************
    Public Function DNFIS07(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim tcode As String = "F "
        ' Only rows with code "07" in column 5 are copied here.
        Dim hcode As String = "07"
        Dim b_no As Integer = 0
        Dim WFIELD() As String = {"NENDO", "TCD", "HCD", "TUKI"}
        ' The early False has no effect on the result, because the function returns True or
        ' throws.
        DNFIS07 = False
        Try
            For j As Integer = 0 To inBufCnt1
                If tcode = SRTWK(j, 4) _
                   AndAlso hcode = SRTWK(j, 5) _
                   AndAlso DSPFLG(SRTWK, j) Then
                    ' 作成年度範囲を超えている場合は、処理をスキップ
                    If (SRTWK(j, 29) < g開始年度) Or _
                        (SRTWK(j, 29) > g終了年度) Then
                        Continue For
                    End If
                    ' NENFSテーブルより該当するレコードのインデックスを取得
                    b_no = HYOU_SEARCH_FPD("SRTWK", j, "NENFS", WFIELD)
                    ' This block has thirteen columns, 96 to 108, taken from SRTWK columns 13 to
                    ' 25. SRTWK columns 26 and 27 are not copied for code "07".
                    NENFS(b_no, 96) = Long.Parse(SRTWK(j, 13)).ToString("000000000000")
                    NENFS(b_no, 97) = Long.Parse(SRTWK(j, 14)).ToString("000000000000")
                    NENFS(b_no, 98) = Long.Parse(SRTWK(j, 15)).ToString("000000000000")
                    NENFS(b_no, 99) = Long.Parse(SRTWK(j, 16)).ToString("000000000000")
                    NENFS(b_no, 100) = Long.Parse(SRTWK(j, 17)).ToString("000000000000")
                    NENFS(b_no, 101) = Long.Parse(SRTWK(j, 18)).ToString("000000000000")
                    NENFS(b_no, 102) = Long.Parse(SRTWK(j, 19)).ToString("000000000000")
                    NENFS(b_no, 103) = Long.Parse(SRTWK(j, 20)).ToString("000000000000")
                    NENFS(b_no, 104) = Long.Parse(SRTWK(j, 21)).ToString("000000000000")
                    NENFS(b_no, 105) = Long.Parse(SRTWK(j, 22)).ToString("000000000000")
                    NENFS(b_no, 106) = Long.Parse(SRTWK(j, 23)).ToString("000000000000")
                    NENFS(b_no, 107) = Long.Parse(SRTWK(j, 24)).ToString("000000000000")
                    ' The last target column is 108, so the block DNFIS08 fills starts at 109.
                    NENFS(b_no, 108) = Long.Parse(SRTWK(j, 25)).ToString("000000000000")
                End If
            Next
        Catch ex As Exception
            ' The message prefix identifies the code "07" copy.
            Throw New Exception("DNFIS07 " & ex.Message, ex)
        End Try
        Return True
    End Function
    ' ************************************************************************************************
    '   機能：年度推移表の年集計単位の金額を退避させていたデータをNENFSテーブルにコピーする処理 
    '　　　　　　退避客先コード「03」～「13」迄
    '   引数：開始年度、終了年度
    '   戻値： 
    ' ************************************************************************************************
    Public Function DNFIS08(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim tcode As String = "F "
        ' Only rows with code "08" in column 5 are copied here.
        Dim hcode As String = "08"
        Dim b_no As Integer = 0
        Dim WFIELD() As String = {"NENDO", "TCD", "HCD", "TUKI"}
        DNFIS08 = False
        Try
            ' The scan covers every SRTWK row, not just those following earlier matches.
            For j As Integer = 0 To inBufCnt1
                If tcode = SRTWK(j, 4) _
                   AndAlso hcode = SRTWK(j, 5) _
                   AndAlso DSPFLG(SRTWK, j) Then
                    ' 作成年度範囲を超えている場合は、処理をスキップ
                    If (SRTWK(j, 29) < g開始年度) Or _
                        (SRTWK(j, 29) > g終了年度) Then
                        Continue For
                    End If
                    ' NENFSテーブルより該当するレコードのインデックスを取得
                    b_no = HYOU_SEARCH_FPD("SRTWK", j, "NENFS", WFIELD)
                    ' This block has twelve columns, 109 to 120, drawn from SRTWK columns 16 to 27
                    ' at an offset of 93. SRTWK columns 13 to 15 are not read for code "08".
                    NENFS(b_no, 109) = Long.Parse(SRTWK(j, 16)).ToString("000000000000")
                    NENFS(b_no, 110) = Long.Parse(SRTWK(j, 17)).ToString("000000000000")
                    NENFS(b_no, 111) = Long.Parse(SRTWK(j, 18)).ToString("000000000000")
                    NENFS(b_no, 112) = Long.Parse(SRTWK(j, 19)).ToString("000000000000")
                    NENFS(b_no, 113) = Long.Parse(SRTWK(j, 20)).ToString("000000000000")
                    NENFS(b_no, 114) = Long.Parse(SRTWK(j, 21)).ToString("000000000000")
                    NENFS(b_no, 115) = Long.Parse(SRTWK(j, 22)).ToString("000000000000")
                    NENFS(b_no, 116) = Long.Parse(SRTWK(j, 23)).ToString("000000000000")
                    NENFS(b_no, 117) = Long.Parse(SRTWK(j, 24)).ToString("000000000000")
                    NENFS(b_no, 118) = Long.Parse(SRTWK(j, 25)).ToString("000000000000")
                    NENFS(b_no, 119) = Long.Parse(SRTWK(j, 26)).ToString("000000000000")
                    ' Column 120 ends this block; DNFIS09 resumes at 121 with fifteen columns
                    ' starting from SRTWK column 13.
                    NENFS(b_no, 120) = Long.Parse(SRTWK(j, 27)).ToString("000000000000")
                End If
            Next
        Catch ex As Exception
            ' The message prefix identifies the code "08" copy.
            Throw New Exception("DNFIS08 " & ex.Message, ex)
        End Try
        Return True
    End Function
    ' ************************************************************************************************
    '   機能：年度推移表の年集計単位の金額を退避させていたデータをNENFSテーブルにコピーする処理 
    '　　　　　　退避客先コード「03」～「13」迄
    '   引数：開始年度、終了年度
    '   戻値： 
    ' ************************************************************************************************
    Public Function DNFIS09(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim tcode As String = "F "
        ' Only rows with code "09" in column 5 are copied here.
        Dim hcode As String = "09"
        Dim b_no As Integer = 0
        Dim WFIELD() As String = {"NENDO", "TCD", "HCD", "TUKI"}
        DNFIS09 = False
        Try
            For j As Integer = 0 To inBufCnt1
                If tcode = SRTWK(j, 4) _
                   AndAlso hcode = SRTWK(j, 5) _
                   AndAlso DSPFLG(SRTWK, j) Then
                    ' 作成年度範囲を超えている場合は、処理をスキップ
                    If (SRTWK(j, 29) < g開始年度) Or _
                        (SRTWK(j, 29) > g終了年度) Then
                        Continue For
                    End If
                    ' NENFSテーブルより該当するレコードのインデックスを取得
                    b_no = HYOU_SEARCH_FPD("SRTWK", j, "NENFS", WFIELD)
                    ' SRTWK columns 13 to 27 go to NENFS columns 121 to 135, an offset of 108.
                    NENFS(b_no, 121) = Long.Parse(SRTWK(j, 13)).ToString("000000000000")
                    NENFS(b_no, 122) = Long.Parse(SRTWK(j, 14)).ToString("000000000000")
                    NENFS(b_no, 123) = Long.Parse(SRTWK(j, 15)).ToString("000000000000")
                    NENFS(b_no, 124) = Long.Parse(SRTWK(j, 16)).ToString("000000000000")
                    NENFS(b_no, 125) = Long.Parse(SRTWK(j, 17)).ToString("000000000000")
                    NENFS(b_no, 126) = Long.Parse(SRTWK(j, 18)).ToString("000000000000")
                    NENFS(b_no, 127) = Long.Parse(SRTWK(j, 19)).ToString("000000000000")
                    NENFS(b_no, 128) = Long.Parse(SRTWK(j, 20)).ToString("000000000000")
                    NENFS(b_no, 129) = Long.Parse(SRTWK(j, 21)).ToString("000000000000")
                    NENFS(b_no, 130) = Long.Parse(SRTWK(j, 22)).ToString("000000000000")
                    NENFS(b_no, 131) = Long.Parse(SRTWK(j, 23)).ToString("000000000000")
                    NENFS(b_no, 132) = Long.Parse(SRTWK(j, 24)).ToString("000000000000")
                    NENFS(b_no, 133) = Long.Parse(SRTWK(j, 25)).ToString("000000000000")
                    NENFS(b_no, 134) = Long.Parse(SRTWK(j, 26)).ToString("000000000000")
                    ' Column 135 closes this block, and DNFIS10 starts at 136.
                    NENFS(b_no, 135) = Long.Parse(SRTWK(j, 27)).ToString("000000000000")
                End If
            Next
        Catch ex As Exception
            ' The message prefix identifies the code "09" copy.
            Throw New Exception("DNFIS09 " & ex.Message, ex)
        End Try
        Return True
    End Function
    ' ************************************************************************************************
    '   機能：年度推移表の年集計単位の金額を退避させていたデータをNENFSテーブルにコピーする処理 
    '　　　　　　退避客先コード「03」～「13」迄
    '   引数：開始年度、終了年度
    '   戻値： 
    ' ************************************************************************************************
    Public Function DNFIS10(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim tcode As String = "F "
        ' Only rows with code "10" in column 5 are copied here.
        Dim hcode As String = "10"
        Dim b_no As Integer = 0
        Dim WFIELD() As String = {"NENDO", "TCD", "HCD", "TUKI"}
        DNFIS10 = False
        Try
            For j As Integer = 0 To inBufCnt1
                If tcode = SRTWK(j, 4) _
                   AndAlso hcode = SRTWK(j, 5) _
                   AndAlso DSPFLG(SRTWK, j) Then
                    ' 作成年度範囲を超えている場合は、処理をスキップ
                    If (SRTWK(j, 29) < g開始年度) Or _
                        (SRTWK(j, 29) > g終了年度) Then
                        Continue For
                    End If
                    ' NENFSテーブルより該当するレコードのインデックスを取得
                    b_no = HYOU_SEARCH_FPD("SRTWK", j, "NENFS", WFIELD)
                    ' SRTWK columns 13 to 27 go to NENFS columns 136 to 150, an offset of 123. An
                    ' amount of "0" is written as "000000000000".
                    NENFS(b_no, 136) = Long.Parse(SRTWK(j, 13)).ToString("000000000000")
                    NENFS(b_no, 137) = Long.Parse(SRTWK(j, 14)).ToString("000000000000")
                    NENFS(b_no, 138) = Long.Parse(SRTWK(j, 15)).ToString("000000000000")
                    NENFS(b_no, 139) = Long.Parse(SRTWK(j, 16)).ToString("000000000000")
                    NENFS(b_no, 140) = Long.Parse(SRTWK(j, 17)).ToString("000000000000")
                    NENFS(b_no, 141) = Long.Parse(SRTWK(j, 18)).ToString("000000000000")
                    NENFS(b_no, 142) = Long.Parse(SRTWK(j, 19)).ToString("000000000000")
                    NENFS(b_no, 143) = Long.Parse(SRTWK(j, 20)).ToString("000000000000")
                    NENFS(b_no, 144) = Long.Parse(SRTWK(j, 21)).ToString("000000000000")
                    NENFS(b_no, 145) = Long.Parse(SRTWK(j, 22)).ToString("000000000000")
                    NENFS(b_no, 146) = Long.Parse(SRTWK(j, 23)).ToString("000000000000")
                    NENFS(b_no, 147) = Long.Parse(SRTWK(j, 24)).ToString("000000000000")
                    NENFS(b_no, 148) = Long.Parse(SRTWK(j, 25)).ToString("000000000000")
                    NENFS(b_no, 149) = Long.Parse(SRTWK(j, 26)).ToString("000000000000")
                    NENFS(b_no, 150) = Long.Parse(SRTWK(j, 27)).ToString("000000000000")
                End If
            Next
        Catch ex As Exception
            ' The message prefix identifies the code "10" copy.
            Throw New Exception("DNFIS10 " & ex.Message, ex)
        End Try
        Return True
    End Function
    ' ************************************************************************************************
    '   機能：年度推移表の年集計単位の金額を退避させていたデータをNENFSテーブルにコピーする処理 
    '　　　　　　退避客先コード「03」～「13」迄
    '   引数：開始年度、終了年度
    '   戻値： 
    ' ************************************************************************************************
    Public Function DNFIS11(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim tcode As String = "F "
        ' Only rows with code "11" in column 5 are copied here.
        Dim hcode As String = "11"
        Dim b_no As Integer = 0
        Dim WFIELD() As String = {"NENDO", "TCD", "HCD", "TUKI"}
        DNFIS11 = False
        Try
            For j As Integer = 0 To inBufCnt1
                If tcode = SRTWK(j, 4) _
                   AndAlso hcode = SRTWK(j, 5) _
                   AndAlso DSPFLG(SRTWK, j) Then
                    ' 作成年度範囲を超えている場合は、処理をスキップ
                    If (SRTWK(j, 29) < g開始年度) Or _
                        (SRTWK(j, 29) > g終了年度) Then
                        Continue For
                    End If
                    ' NENFSテーブルより該当するレコードのインデックスを取得
                    b_no = HYOU_SEARCH_FPD("SRTWK", j, "NENFS", WFIELD)
                    ' SRTWK columns 13 to 27 go to NENFS columns 151 to 165, an offset of 138.
                    NENFS(b_no, 151) = Long.Parse(SRTWK(j, 13)).ToString("000000000000")
                    NENFS(b_no, 152) = Long.Parse(SRTWK(j, 14)).ToString("000000000000")
                    NENFS(b_no, 153) = Long.Parse(SRTWK(j, 15)).ToString("000000000000")
                    NENFS(b_no, 154) = Long.Parse(SRTWK(j, 16)).ToString("000000000000")
                    NENFS(b_no, 155) = Long.Parse(SRTWK(j, 17)).ToString("000000000000")
                    NENFS(b_no, 156) = Long.Parse(SRTWK(j, 18)).ToString("000000000000")
                    NENFS(b_no, 157) = Long.Parse(SRTWK(j, 19)).ToString("000000000000")
                    NENFS(b_no, 158) = Long.Parse(SRTWK(j, 20)).ToString("000000000000")
                    NENFS(b_no, 159) = Long.Parse(SRTWK(j, 21)).ToString("000000000000")
                    NENFS(b_no, 160) = Long.Parse(SRTWK(j, 22)).ToString("000000000000")
                    NENFS(b_no, 161) = Long.Parse(SRTWK(j, 23)).ToString("000000000000")
                    NENFS(b_no, 162) = Long.Parse(SRTWK(j, 24)).ToString("000000000000")
                    NENFS(b_no, 163) = Long.Parse(SRTWK(j, 25)).ToString("000000000000")
                    NENFS(b_no, 164) = Long.Parse(SRTWK(j, 26)).ToString("000000000000")
                    NENFS(b_no, 165) = Long.Parse(SRTWK(j, 27)).ToString("000000000000")
                End If
            Next
        Catch ex As Exception
            ' The message prefix identifies the code "11" copy.
            Throw New Exception("DNFIS11 " & ex.Message, ex)
        End Try
        Return True
    End Function
    ' ************************************************************************************************
    '   機能：年度推移表の年集計単位の金額を退避させていたデータをNENFSテーブルにコピーする処理 
    '　　　　　　退避客先コード「03」～「13」迄
    '   引数：開始年度、終了年度
    '   戻値： 
    ' ************************************************************************************************
    Public Function DNFIS12(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim tcode As String = "F "
        ' Only rows with code "12" in column 5 are copied here.
        Dim hcode As String = "12"
        Dim b_no As Integer = 0
        Dim WFIELD() As String = {"NENDO", "TCD", "HCD", "TUKI"}
        DNFIS12 = False
        Try
            For j As Integer = 0 To inBufCnt1
                If tcode = SRTWK(j, 4) _
                   AndAlso hcode = SRTWK(j, 5) _
                   AndAlso DSPFLG(SRTWK, j) Then
                    ' 作成年度範囲を超えている場合は、処理をスキップ
                    If (SRTWK(j, 29) < g開始年度) Or _
                        (SRTWK(j, 29) > g終了年度) Then
                        Continue For
                    End If
                    ' NENFSテーブルより該当するレコードのインデックスを取得
                    b_no = HYOU_SEARCH_FPD("SRTWK", j, "NENFS", WFIELD)
                    ' SRTWK columns 13 to 27 go to NENFS columns 166 to 180, an offset of 153.
                    NENFS(b_no, 166) = Long.Parse(SRTWK(j, 13)).ToString("000000000000")
                    NENFS(b_no, 167) = Long.Parse(SRTWK(j, 14)).ToString("000000000000")
                    NENFS(b_no, 168) = Long.Parse(SRTWK(j, 15)).ToString("000000000000")
                    NENFS(b_no, 169) = Long.Parse(SRTWK(j, 16)).ToString("000000000000")
                    NENFS(b_no, 170) = Long.Parse(SRTWK(j, 17)).ToString("000000000000")
                    NENFS(b_no, 171) = Long.Parse(SRTWK(j, 18)).ToString("000000000000")
                    NENFS(b_no, 172) = Long.Parse(SRTWK(j, 19)).ToString("000000000000")
                    NENFS(b_no, 173) = Long.Parse(SRTWK(j, 20)).ToString("000000000000")
                    NENFS(b_no, 174) = Long.Parse(SRTWK(j, 21)).ToString("000000000000")
                    NENFS(b_no, 175) = Long.Parse(SRTWK(j, 22)).ToString("000000000000")
                    NENFS(b_no, 176) = Long.Parse(SRTWK(j, 23)).ToString("000000000000")
                    NENFS(b_no, 177) = Long.Parse(SRTWK(j, 24)).ToString("000000000000")
                    NENFS(b_no, 178) = Long.Parse(SRTWK(j, 25)).ToString("000000000000")
                    NENFS(b_no, 179) = Long.Parse(SRTWK(j, 26)).ToString("000000000000")
                    NENFS(b_no, 180) = Long.Parse(SRTWK(j, 27)).ToString("000000000000")
                End If
            Next
        Catch ex As Exception
            ' The message prefix identifies the code "12" copy.
            Throw New Exception("DNFIS12 " & ex.Message, ex)
        End Try
        Return True
    End Function
    ' ************************************************************************************************
    '   機能：年度推移表の年集計単位の金額を退避させていたデータをNENFSテーブルにコピーする処理 
    '　　　　　　退避客先コード「03」～「13」迄
    '   引数：開始年度、終了年度
    '   戻値： 
    ' ************************************************************************************************
    Public Function DNFIS13(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim tcode As String = "F "
        ' Only rows with code "13" in column 5 are copied here; this is the last code in the
        ' series.
        Dim hcode As String = "13"
        Dim b_no As Integer = 0
        Dim WFIELD() As String = {"NENDO", "TCD", "HCD", "TUKI"}
        DNFIS13 = False
        Try
            For j As Integer = 0 To inBufCnt1
                If tcode = SRTWK(j, 4) _
                   AndAlso hcode = SRTWK(j, 5) _
                   AndAlso DSPFLG(SRTWK, j) Then
                    ' 作成年度範囲を超えている場合は、処理をスキップ
                    If (SRTWK(j, 29) < g開始年度) Or _
                        (SRTWK(j, 29) > g終了年度) Then
                        Continue For
                    End If
                    ' NENFSテーブルより該当するレコードのインデックスを取得
                    b_no = HYOU_SEARCH_FPD("SRTWK", j, "NENFS", WFIELD)
                    ' SRTWK columns 13 to 27 go to NENFS columns 181 to 195, an offset of 168.
                    ' Column 195 is the highest written in this file, so NENFS needs at least 196
                    ' columns.
                    NENFS(b_no, 181) = Long.Parse(SRTWK(j, 13)).ToString("000000000000")
                    NENFS(b_no, 182) = Long.Parse(SRTWK(j, 14)).ToString("000000000000")
                    NENFS(b_no, 183) = Long.Parse(SRTWK(j, 15)).ToString("000000000000")
                    NENFS(b_no, 184) = Long.Parse(SRTWK(j, 16)).ToString("000000000000")
                    NENFS(b_no, 185) = Long.Parse(SRTWK(j, 17)).ToString("000000000000")
                    NENFS(b_no, 186) = Long.Parse(SRTWK(j, 18)).ToString("000000000000")
                    NENFS(b_no, 187) = Long.Parse(SRTWK(j, 19)).ToString("000000000000")
                    NENFS(b_no, 188) = Long.Parse(SRTWK(j, 20)).ToString("000000000000")
                    NENFS(b_no, 189) = Long.Parse(SRTWK(j, 21)).ToString("000000000000")
                    NENFS(b_no, 190) = Long.Parse(SRTWK(j, 22)).ToString("000000000000")
                    NENFS(b_no, 191) = Long.Parse(SRTWK(j, 23)).ToString("000000000000")
                    NENFS(b_no, 192) = Long.Parse(SRTWK(j, 24)).ToString("000000000000")
                    NENFS(b_no, 193) = Long.Parse(SRTWK(j, 25)).ToString("000000000000")
                    NENFS(b_no, 194) = Long.Parse(SRTWK(j, 26)).ToString("000000000000")
                    ' A parse failure on any column stops the copy mid-row: earlier columns of
                    ' this row are already written, and later ones are left as they were.
                    NENFS(b_no, 195) = Long.Parse(SRTWK(j, 27)).ToString("000000000000")
                End If
            Next
        Catch ex As Exception
            ' The message prefix identifies the code "13" copy.
            Throw New Exception("DNFIS13 " & ex.Message, ex)
        End Try
        ' True here means every kept code "13" row has had its block copied.
        Return True
    End Function
End Class
End Namespace
