' Copies amount columns from matching rows of the shared SRTWK work table into wide rows of the
' NENFS, NENFS2, NENFS3 and NENFS4 tables, with one public function for each item code from 14
' through 23. Each function scans SRTWK from row 0 to inBufCnt1. It keeps rows whose column 4 is
' "F ", whose column 5 equals its code, that DSPFLG accepts, and whose column 29 lies within the
' given start and end strings. For each kept row it asks HYOU_SEARCH_FPD for the target row that
' matches on the four key columns in KEY1. Source columns from 13 onward are parsed as Long and
' stored as 12-digit zero-padded text in fixed target columns. Consecutive codes fill adjacent,
' non-overlapping column blocks, so no function overwrites another's values: codes 15 to 18 fill
' NENFS2 columns 6 to 58, codes 19 to 22 fill NENFS3 columns 6 to 58, and codes 22 and 23 fill
' NENFS4 columns 6 to 26. SRTWK and inBufCnt1 are class-level state and must already be loaded
' before any of these functions is called.
Imports System.Data.SqlClient
Imports Microsoft.Reporting.WebForms

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    '旧財務諸表ソートワーク

    Public Function DNFIS14(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        ' Handles item code 14 by copying source columns 13 to 26 into NENFS columns 196 to 209, a
        ' fixed offset of 183 (for example, source column 20 lands in column 203). Source column
        ' 27 is not read here. The function returns True only after the whole scan; any failure
        ' leaves through the rethrow below, so a caller sees either True or an exception.
        DNFIS14 = False

        ' The trailing space is part of the value, so a row whose column 4 holds just "F" does not
        ' match. Rows that fail either the header test or the code test are skipped without
        ' notice.
        Dim HEAD As String = "F "      'HEADER部
        Dim KMKCD As String = "14"     'KAMOKU CODE 
        Dim swDSPFLG As Boolean

        ' Holds the target row index returned by HYOU_SEARCH_FPD. The initial 0 is never used for
        ' a write, because every write follows a search on the same row.
        Dim HEADCNT As Integer = 0      'HEADER CNT FROM BUF3 
        ' Names the four columns passed to HYOU_SEARCH_FPD as the lookup key. Every function here
        ' uses the same four names, so the NENFS, NENFS2, NENFS3 and NENFS4 rows are all located
        ' by the same key values.
        Dim KEY1(3) As String

        KEY1(0) = "NENDO"     '年度
        KEY1(1) = "TCD"       '取引先CD
        KEY1(2) = "HCD"       '補助科目CD
        KEY1(3) = "TUKI"      '月

        Try

            ' The upper bound is inclusive, so inBufCnt1 is the last row index, not a count. If it
            ' is -1, the loop body never runs and the function returns True with nothing written.
            ' Rows past inBufCnt1 are ignored even if SRTWK has more.
            For i As Integer = 0 To inBufCnt1

                If HEAD = SRTWK(i, 4) AndAlso KMKCD = SRTWK(i, 5) Then
                    ' DSPFLG receives the whole array and the row index and decides whether this
                    ' row is used. It is called only for rows that already passed the cheaper
                    ' header and code test.
                    swDSPFLG = DSPFLG(SRTWK, i) '表示・印刷フラグ
                    If swDSPFLG Then
                        ' This is an inclusive range test on text, not numbers. With start "2019"
                        ' and end "2021", a column 29 value of "2021" passes and "2022" fails,
                        ' because "2022" > "2021". The bounds and the column need the same digit
                        ' count for text order to match numeric order; for example, "999" sorts
                        ' after "1000" as text.
                        If Not (SRTWK(i, 29) < g開始年度 Or SRTWK(i, 29) > g終了年度) Then
                            HEADCNT = HYOU_SEARCH_FPD("SRTWK", i, "NENFS", KEY1)
                            ' Long.Parse accepts surrounding spaces and a sign. The format pads to
                            ' 12 digits, so "1234" becomes "000000001234" and "-5" becomes
                            ' "-000000000005". Empty or non-numeric text throws FormatException,
                            ' and a value outside the Long range throws OverflowException. Each
                            ' assignment replaces the old value, so when two kept rows map to the
                            ' same target row, the later one wins and nothing is summed.
                            NENFS(HEADCNT, 196) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")           '前期繰越 
                            NENFS(HEADCNT, 197) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")           '期首 
                            NENFS(HEADCNT, 198) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")           '土地建物
                            NENFS(HEADCNT, 199) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")           '機械器具
                            NENFS(HEADCNT, 200) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")           '備品車両
                            NENFS(HEADCNT, 201) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")           '工具図書
                            NENFS(HEADCNT, 202) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")           '車両車検
                            NENFS(HEADCNT, 203) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")           '建設仮勘定
                            NENFS(HEADCNT, 204) = Long.Parse(SRTWK(i, 21)).ToString("000000000000")           '布設水道管
                            NENFS(HEADCNT, 205) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")           '送水管敷設
                            NENFS(HEADCNT, 206) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")           '配水管敷設
                            NENFS(HEADCNT, 207) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")           '引込管布設
                            NENFS(HEADCNT, 208) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")           'メーター器具
                            NENFS(HEADCNT, 209) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")           'その他資産
                        End If
                    End If
                End If
            Next i
        Catch ex As Exception
            ' Prefixes the message with the function name and keeps the original as the inner
            ' exception. Values already written for earlier rows stay in NENFS, so a failure
            ' midway leaves a partial update behind.
            Throw New Exception("DNFIS14 " + ex.Message, ex)
        End Try

        ' Reached only when every kept row converted without error.
        DNFIS14 = True

    End Function

    ''' <summary>
    ''' Handles item code 15, which is split across two tables. Source columns 13 to 18 go into
    ''' NENFS columns 210 to 215, directly after DNFIS14's block of 196 to 209. Source columns 19 to
    ''' 27 go into NENFS2 columns 6 to 14, an offset of -13 (for example, source column 19 lands in
    ''' column 6).
    ''' </summary>
    Public Function DNFIS15(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        DNFIS15 = False

        Dim HEAD As String = "F "      'HEADER部
        Dim KMKCD As String = "15"     'KAMOKU CODE 
        Dim swDSPFLG As Boolean

        Dim HEADCNT As Integer = 0      'HEADER CNT FROM BUF3 
        Dim KEY1(3) As String

        KEY1(0) = "NENDO"     '年度
        KEY1(1) = "TCD"       '取引先CD
        KEY1(2) = "HCD"       '補助科目CD
        KEY1(3) = "TUKI"      '月

        Try

            For i As Integer = 0 To inBufCnt1

                ' Both conditions use AndAlso, so column 5 is compared only when column 4 already
                ' matches.
                If HEAD = SRTWK(i, 4) AndAlso KMKCD = SRTWK(i, 5) Then
                    swDSPFLG = DSPFLG(SRTWK, i) '表示・印刷フラグ
                    If swDSPFLG Then
                        ' Or evaluates both comparisons even when the first is already true. Not
                        ' then keeps only values from g開始年度 through g終了年度, with both ends
                        ' included.
                        If Not (SRTWK(i, 29) < g開始年度 Or SRTWK(i, 29) > g終了年度) Then
                            ' This lookup is for the NENFS table, so HEADCNT is valid only for the
                            ' six NENFS writes that follow it.
                            HEADCNT = HYOU_SEARCH_FPD("SRTWK", i, "NENFS", KEY1)
                            NENFS(HEADCNT, 210) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")           '減価償却
                            NENFS(HEADCNT, 211) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")           '減価償却
                            NENFS(HEADCNT, 212) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")           '減価償却
                            NENFS(HEADCNT, 213) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")           '減価償却
                            NENFS(HEADCNT, 214) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")           '減価償却
                            NENFS(HEADCNT, 215) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")           '減価償却
                            ' HEADCNT is reused for a second lookup in NENFS2, which can return a
                            ' different row index than the NENFS lookup did. All NENFS writes must
                            ' stay above this line, because moving one below it would send the
                            ' value to the wrong NENFS row.
                            HEADCNT = HYOU_SEARCH_FPD("SRTWK", i, "NENFS2", KEY1)
                            NENFS2(HEADCNT, 6) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")           '減価償却計
                            NENFS2(HEADCNT, 7) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")           '土地建物
                            NENFS2(HEADCNT, 8) = Long.Parse(SRTWK(i, 21)).ToString("000000000000")           '機械器具
                            NENFS2(HEADCNT, 9) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")           '備品車両
                            NENFS2(HEADCNT, 10) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")          '工具図書
                            NENFS2(HEADCNT, 11) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")          '車両車検
                            NENFS2(HEADCNT, 12) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")          '送水管敷設
                            NENFS2(HEADCNT, 13) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")          '配水管敷設
                            NENFS2(HEADCNT, 14) = Long.Parse(SRTWK(i, 27)).ToString("000000000000")          '引込管布設
                            'ｸﾞﾙｰﾌﾟﾌｧｲﾙ無
                        End If
                    End If
                End If
            Next i
        Catch ex As Exception
            ' Any exception from either lookup or from any parse surfaces here under this
            ' function's name. Rows processed before the failure keep their NENFS and NENFS2
            ' values.
            Throw New Exception("DNFIS15 " + ex.Message, ex)
        End Try

        DNFIS15 = True

    End Function

    ''' <summary>
    ''' Handles item code 16 by copying source columns 13 to 27 into NENFS2 columns 15 to 29, an
    ''' offset of +2 (for example, source column 20 lands in column 22). This block starts right
    ''' after DNFIS15's NENFS2 columns 6 to 14.
    ''' </summary>
    Public Function DNFIS16(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        DNFIS16 = False

        Dim HEAD As String = "F "      'HEADER部
        Dim KMKCD As String = "16"     'KAMOKU CODE 
        Dim swDSPFLG As Boolean

        Dim HEADCNT As Integer = 0      'HEADER CNT FROM BUF3 
        Dim KEY1(3) As String

        KEY1(0) = "NENDO"     '年度
        KEY1(1) = "TCD"       '取引先CD
        KEY1(2) = "HCD"       '補助科目CD
        KEY1(3) = "TUKI"      '月

        Try

            For i As Integer = 0 To inBufCnt1

                ' Only rows tagged with code "16" reach the copy below. A row is handled by
                ' exactly one of these functions, chosen by its column 5 code.
                If HEAD = SRTWK(i, 4) AndAlso KMKCD = SRTWK(i, 5) Then
                    swDSPFLG = DSPFLG(SRTWK, i) '表示・印刷フラグ
                    If swDSPFLG Then
                        If Not (SRTWK(i, 29) < g開始年度 Or SRTWK(i, 29) > g終了年度) Then
                            ' All 15 writes below target the single NENFS2 row returned here.
                            HEADCNT = HYOU_SEARCH_FPD("SRTWK", i, "NENFS2", KEY1)
                            NENFS2(HEADCNT, 15) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")          '送水管台帳
                            NENFS2(HEADCNT, 16) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")          '送水管台帳
                            NENFS2(HEADCNT, 17) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")          '送水管台帳
                            NENFS2(HEADCNT, 18) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")          '送水管台帳
                            NENFS2(HEADCNT, 19) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")          '送水管台帳
                            NENFS2(HEADCNT, 20) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")          '送水管台帳

                            ' The blank lines around this group only break up the listing. The
                            ' mapping keeps the same +2 offset throughout, with source column 19
                            ' going to column 21.
                            NENFS2(HEADCNT, 21) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")          '送水管台帳
                            NENFS2(HEADCNT, 22) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")          '送水管台帳
                            NENFS2(HEADCNT, 23) = Long.Parse(SRTWK(i, 21)).ToString("000000000000")          '送水管台帳
                            NENFS2(HEADCNT, 24) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")          '送水管台帳
                            NENFS2(HEADCNT, 25) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")          '送水管台帳
                            NENFS2(HEADCNT, 26) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")          '送水管台帳
                            NENFS2(HEADCNT, 27) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")          '送水管台帳
                            NENFS2(HEADCNT, 28) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")          '送水管台帳

                            NENFS2(HEADCNT, 29) = Long.Parse(SRTWK(i, 27)).ToString("000000000000")          '送水管台帳
                        End If
                    End If
                End If
            Next i
        Catch ex As Exception
            ' Exceptions are wrapped with this function's name; NENFS2 values already written
            ' remain in place.
            Throw New Exception("DNFIS16 " + ex.Message, ex)
        End Try

        DNFIS16 = True

    End Function

    ''' <summary>
    ''' Handles item code 17 by copying source columns 13 to 27 into NENFS2 columns 30 to 44, an
    ''' offset of +17 (for example, source column 27 lands in column 44). This block starts right
    ''' after DNFIS16's columns ending at 29.
    ''' </summary>
    Public Function DNFIS17(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        DNFIS17 = False

        Dim HEAD As String = "F "      'HEADER部
        Dim KMKCD As String = "17"     'KAMOKU CODE 
        Dim swDSPFLG As Boolean

        Dim HEADCNT As Integer = 0      'HEADER CNT FROM BUF3 
        Dim KEY1(3) As String

        KEY1(0) = "NENDO"     '年度
        KEY1(1) = "TCD"       '取引先CD
        KEY1(2) = "HCD"       '補助科目CD
        KEY1(3) = "TUKI"      '月

        Try

            For i As Integer = 0 To inBufCnt1

                If HEAD = SRTWK(i, 4) AndAlso KMKCD = SRTWK(i, 5) Then
                    swDSPFLG = DSPFLG(SRTWK, i) '表示・印刷フラグ
                    If swDSPFLG Then
                        ' Uses the same inclusive text range as the other functions, so a row
                        ' dated exactly at the end bound is still copied.
                        If Not (SRTWK(i, 29) < g開始年度 Or SRTWK(i, 29) > g終了年度) Then
                            ' Lookup uses the NENFS2 table with the shared four-column key.
                            HEADCNT = HYOU_SEARCH_FPD("SRTWK", i, "NENFS2", KEY1)
                            NENFS2(HEADCNT, 30) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")          '送水管台帳
                            NENFS2(HEADCNT, 31) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")          '送水管台帳
                            NENFS2(HEADCNT, 32) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")          '送水管台帳
                            NENFS2(HEADCNT, 33) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")          '送水管台帳
                            NENFS2(HEADCNT, 34) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")          '送水管台帳
                            NENFS2(HEADCNT, 35) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")          '送水管台帳

                            ' Continues the +17 mapping, with source column 19 going to column 36.
                            NENFS2(HEADCNT, 36) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")          '送水管台帳
                            NENFS2(HEADCNT, 37) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")          '送水管台帳
                            NENFS2(HEADCNT, 38) = Long.Parse(SRTWK(i, 21)).ToString("000000000000")          '送水管台帳
                            NENFS2(HEADCNT, 39) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")          '送水管台帳
                            NENFS2(HEADCNT, 40) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")          '送水管台帳
                            NENFS2(HEADCNT, 41) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")          '送水管台帳
                            NENFS2(HEADCNT, 42) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")          '送水管台帳
                            NENFS2(HEADCNT, 43) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")          '送水管台帳

                            NENFS2(HEADCNT, 44) = Long.Parse(SRTWK(i, 27)).ToString("000000000000")          '送水管台帳
                        End If
                    End If
                End If
            Next i
        Catch ex As Exception
            ' Wraps any failure with this function's name and keeps the cause as the inner
            ' exception.
            Throw New Exception("DNFIS17 " + ex.Message, ex)
        End Try

        ' True means every matching code 17 row converted successfully.
        DNFIS17 = True

    End Function

    ''' <summary>
    ''' Handles item code 18 by copying source columns 13 to 26 into NENFS2 columns 45 to 58, an
    ''' offset of +32. Source column 27 is not read, so the NENFS2 run that codes 15 to 18 build
    ''' ends at column 58.
    ''' </summary>
    Public Function DNFIS18(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        DNFIS18 = False

        Dim HEAD As String = "F "      'HEADER部
        Dim KMKCD As String = "18"     'KAMOKU CODE 
        Dim swDSPFLG As Boolean

        Dim HEADCNT As Integer = 0      'HEADER CNT FROM BUF3 
        Dim KEY1(3) As String

        KEY1(0) = "NENDO"     '年度
        KEY1(1) = "TCD"       '取引先CD
        KEY1(2) = "HCD"       '補助科目CD
        KEY1(3) = "TUKI"      '月

        Try

            For i As Integer = 0 To inBufCnt1

                If HEAD = SRTWK(i, 4) AndAlso KMKCD = SRTWK(i, 5) Then
                    swDSPFLG = DSPFLG(SRTWK, i) '表示・印刷フラグ
                    If swDSPFLG Then
                        If Not (SRTWK(i, 29) < g開始年度 Or SRTWK(i, 29) > g終了年度) Then
                            ' Locates the NENFS2 row for this SRTWK row; its 14 writes complete
                            ' the NENFS2 block begun by DNFIS15.
                            HEADCNT = HYOU_SEARCH_FPD("SRTWK", i, "NENFS2", KEY1)
                            NENFS2(HEADCNT, 45) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")          '送水管台帳
                            NENFS2(HEADCNT, 46) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")          '送水管台帳
                            NENFS2(HEADCNT, 47) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")          '送水管台帳
                            NENFS2(HEADCNT, 48) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")          '送水管台帳
                            NENFS2(HEADCNT, 49) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")          '送水管台帳
                            NENFS2(HEADCNT, 50) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")          '送水管台帳

                            ' Continues the +32 mapping, with source column 19 going to column 51
                            ' and source column 26 going to column 58.
                            NENFS2(HEADCNT, 51) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")          '送水管台帳
                            NENFS2(HEADCNT, 52) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")          '送水管台帳
                            NENFS2(HEADCNT, 53) = Long.Parse(SRTWK(i, 21)).ToString("000000000000")          '送水管台帳
                            NENFS2(HEADCNT, 54) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")          '送水管台帳
                            NENFS2(HEADCNT, 55) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")          '送水管台帳
                            NENFS2(HEADCNT, 56) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")          '送水管台帳
                            NENFS2(HEADCNT, 57) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")          '送水管台帳
                            NENFS2(HEADCNT, 58) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")          '送水管台帳
                            'ｸﾞﾙｰﾌﾟﾌｧｲﾙ無
                        End If
                    End If
                End If
            Next i
        Catch ex As Exception
            ' Prefixes failures with this function's name; earlier rows' writes are not undone.
            Throw New Exception("DNFIS18 " + ex.Message, ex)
        End Try

        DNFIS18 = True

    End Function

    ''' <summary>
    ''' Handles item code 19 by copying source columns 13 to 27 into NENFS3 columns 6 to 20, an
    ''' offset of -7 (for example, source column 13 lands in column 6). This begins the NENFS3 block
    ''' that codes 19 to 22 fill.
    ''' </summary>
    Public Function DNFIS19(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        DNFIS19 = False

        Dim HEAD As String = "F "      'HEADER部
        Dim KMKCD As String = "19"     'KAMOKU CODE 
        Dim swDSPFLG As Boolean

        Dim HEADCNT As Integer = 0      'HEADER CNT FROM BUF3 
        Dim KEY1(3) As String

        KEY1(0) = "NENDO"     '年度
        KEY1(1) = "TCD"       '取引先CD
        KEY1(2) = "HCD"       '補助科目CD
        KEY1(3) = "TUKI"      '月

        Try

            For i As Integer = 0 To inBufCnt1

                If HEAD = SRTWK(i, 4) AndAlso KMKCD = SRTWK(i, 5) Then
                    swDSPFLG = DSPFLG(SRTWK, i) '表示・印刷フラグ
                    If swDSPFLG Then
                        ' Rows outside the year range are skipped before any lookup, so no target
                        ' row is requested for them.
                        If Not (SRTWK(i, 29) < g開始年度 Or SRTWK(i, 29) > g終了年度) Then
                            ' From here on, the target is NENFS3.
                            HEADCNT = HYOU_SEARCH_FPD("SRTWK", i, "NENFS3", KEY1)
                            NENFS3(HEADCNT, 6) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")           '機械及び設備
                            NENFS3(HEADCNT, 7) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")           '機械及び設備
                            NENFS3(HEADCNT, 8) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")           '機械及び設備
                            NENFS3(HEADCNT, 9) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")           '機械及び設備
                            NENFS3(HEADCNT, 10) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")          '機械及び設備
                            NENFS3(HEADCNT, 11) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")          '機械及び設備
                            NENFS3(HEADCNT, 12) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")          '機械及び設備
                            NENFS3(HEADCNT, 13) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")          '機械及び設備
                            NENFS3(HEADCNT, 14) = Long.Parse(SRTWK(i, 21)).ToString("000000000000")          '機械及び設備
                            NENFS3(HEADCNT, 15) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")          '機械及び設備
                            NENFS3(HEADCNT, 16) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")          '機械及び設備
                            NENFS3(HEADCNT, 17) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")          '機械及び設備
                            NENFS3(HEADCNT, 18) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")          '機械及び設備
                            NENFS3(HEADCNT, 19) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")          '機械及び設備
                            ' Source column 27, the last one copied, lands in column 20.
                            NENFS3(HEADCNT, 20) = Long.Parse(SRTWK(i, 27)).ToString("000000000000")          '機械及び設備
                        End If
                    End If
                End If
            Next i
        Catch ex As Exception
            ' Wraps failures with this function's name.
            Throw New Exception("DNFIS19 " + ex.Message, ex)
        End Try

        DNFIS19 = True

    End Function

    ''' <summary>
    ''' Handles item code 20 by copying source columns 13 to 27 into NENFS3 columns 21 to 35, an
    ''' offset of +8 (for example, source column 22 lands in column 30). This block follows
    ''' DNFIS19's columns ending at 20.
    ''' </summary>
    Public Function DNFIS20(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        DNFIS20 = False

        Dim HEAD As String = "F "      'HEADER部
        Dim KMKCD As String = "20"     'KAMOKU CODE 
        Dim swDSPFLG As Boolean

        Dim HEADCNT As Integer = 0      'HEADER CNT FROM BUF3 
        Dim KEY1(3) As String

        KEY1(0) = "NENDO"     '年度
        KEY1(1) = "TCD"       '取引先CD
        KEY1(2) = "HCD"       '補助科目CD
        KEY1(3) = "TUKI"      '月

        Try

            For i As Integer = 0 To inBufCnt1

                If HEAD = SRTWK(i, 4) AndAlso KMKCD = SRTWK(i, 5) Then
                    swDSPFLG = DSPFLG(SRTWK, i) '表示・印刷フラグ
                    If swDSPFLG Then
                        If Not (SRTWK(i, 29) < g開始年度 Or SRTWK(i, 29) > g終了年度) Then
                            ' All 15 writes use this one NENFS3 row index.
                            HEADCNT = HYOU_SEARCH_FPD("SRTWK", i, "NENFS3", KEY1)
                            NENFS3(HEADCNT, 21) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")          '機械及び設備
                            NENFS3(HEADCNT, 22) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")          '機械及び設備
                            NENFS3(HEADCNT, 23) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")          '機械及び設備
                            NENFS3(HEADCNT, 24) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")          '機械及び設備
                            NENFS3(HEADCNT, 25) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")          '機械及び設備
                            NENFS3(HEADCNT, 26) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")          '機械及び設備
                            NENFS3(HEADCNT, 27) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")          '機械及び設備
                            NENFS3(HEADCNT, 28) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")          '機械及び設備
                            NENFS3(HEADCNT, 29) = Long.Parse(SRTWK(i, 21)).ToString("000000000000")          '機械及び設備

                            ' Continues the +8 offset after the visual break.
                            NENFS3(HEADCNT, 30) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")          '機械及び設備
                            NENFS3(HEADCNT, 31) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")          '機械及び設備
                            NENFS3(HEADCNT, 32) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")          '機械及び設備
                            NENFS3(HEADCNT, 33) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")          '機械及び設備
                            NENFS3(HEADCNT, 34) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")          '機械及び設備
                            NENFS3(HEADCNT, 35) = Long.Parse(SRTWK(i, 27)).ToString("000000000000")          '機械及び設備
                        End If
                    End If
                End If
            Next i
        Catch ex As Exception
            ' Wraps failures with this function's name and keeps the original exception inside.
            Throw New Exception("DNFIS20 " + ex.Message, ex)
        End Try

        DNFIS20 = True

    End Function

    ''' <summary>
    ''' Handles item code 21 by copying source columns 13 to 27 into NENFS3 columns 36 to 50, an
    ''' offset of +23 (for example, source column 27 lands in column 50).
    ''' </summary>
    Public Function DNFIS21(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        DNFIS21 = False

        Dim HEAD As String = "F "      'HEADER部
        Dim KMKCD As String = "21"     'KAMOKU CODE 
        Dim swDSPFLG As Boolean

        Dim HEADCNT As Integer = 0      'HEADER CNT FROM BUF3 
        Dim KEY1(3) As String

        KEY1(0) = "NENDO"     '年度
        KEY1(1) = "TCD"       '取引先CD
        KEY1(2) = "HCD"       '補助科目CD
        KEY1(3) = "TUKI"      '月

        Try

            For i As Integer = 0 To inBufCnt1

                If HEAD = SRTWK(i, 4) AndAlso KMKCD = SRTWK(i, 5) Then
                    swDSPFLG = DSPFLG(SRTWK, i) '表示・印刷フラグ
                    If swDSPFLG Then
                        If Not (SRTWK(i, 29) < g開始年度 Or SRTWK(i, 29) > g終了年度) Then
                            ' Looks up the NENFS3 row with the same key columns as DNFIS19 and
                            ' DNFIS20, so the three codes fill different columns of whichever row
                            ' each lookup returns.
                            HEADCNT = HYOU_SEARCH_FPD("SRTWK", i, "NENFS3", KEY1)
                            NENFS3(HEADCNT, 36) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")          '機械及び設備
                            NENFS3(HEADCNT, 37) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")          '機械及び設備
                            NENFS3(HEADCNT, 38) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")          '機械及び設備
                            NENFS3(HEADCNT, 39) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")          '機械及び設備
                            NENFS3(HEADCNT, 40) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")          '機械及び設備
                            NENFS3(HEADCNT, 41) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")          '機械及び設備
                            NENFS3(HEADCNT, 42) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")          '機械及び設備
                            NENFS3(HEADCNT, 43) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")          '機械及び設備
                            NENFS3(HEADCNT, 44) = Long.Parse(SRTWK(i, 21)).ToString("000000000000")          '機械及び設備
                            NENFS3(HEADCNT, 45) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")          '機械及び設備
                            NENFS3(HEADCNT, 46) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")          '機械及び設備
                            NENFS3(HEADCNT, 47) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")          '機械及び設備
                            NENFS3(HEADCNT, 48) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")          '機械及び設備
                            NENFS3(HEADCNT, 49) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")          '機械及び設備

                            ' Closes this function's block at column 50; DNFIS22 continues from
                            ' column 51.
                            NENFS3(HEADCNT, 50) = Long.Parse(SRTWK(i, 27)).ToString("000000000000")          '機械及び設備
                        End If
                    End If
                End If
            Next i
        Catch ex As Exception
            ' Wraps failures with this function's name.
            Throw New Exception("DNFIS21 " + ex.Message, ex)
        End Try

        DNFIS21 = True

    End Function

    ''' <summary>
    ''' Handles item code 22, which is split across two tables. Source columns 13 to 20 go into
    ''' NENFS3 columns 51 to 58, an offset of +38, which completes NENFS3 up to column 58. Source
    ''' columns 22 to 27 go into NENFS4 columns 6 to 11, an offset of -16. Source column 21 is not
    ''' read.
    ''' </summary>
    Public Function DNFIS22(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        DNFIS22 = False

        Dim HEAD As String = "F "      'HEADER部
        Dim KMKCD As String = "22"     'KAMOKU CODE 
        Dim swDSPFLG As Boolean

        Dim HEADCNT As Integer = 0      'HEADER CNT FROM BUF3 
        Dim KEY1(3) As String

        KEY1(0) = "NENDO"     '年度
        KEY1(1) = "TCD"       '取引先CD
        KEY1(2) = "HCD"       '補助科目CD
        KEY1(3) = "TUKI"      '月

        Try

            For i As Integer = 0 To inBufCnt1

                If HEAD = SRTWK(i, 4) AndAlso KMKCD = SRTWK(i, 5) Then
                    swDSPFLG = DSPFLG(SRTWK, i) '表示・印刷フラグ
                    If swDSPFLG Then
                        If Not (SRTWK(i, 29) < g開始年度 Or SRTWK(i, 29) > g終了年度) Then
                            ' This index serves only the eight NENFS3 writes below.
                            HEADCNT = HYOU_SEARCH_FPD("SRTWK", i, "NENFS3", KEY1)
                            NENFS3(HEADCNT, 51) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")          '機械及び設備
                            NENFS3(HEADCNT, 52) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")          '機械及び設備
                            NENFS3(HEADCNT, 53) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")          '機械及び設備
                            NENFS3(HEADCNT, 54) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")          '機械及び設備
                            NENFS3(HEADCNT, 55) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")          '機械及び設備
                            NENFS3(HEADCNT, 56) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")          '機械及び設備
                            NENFS3(HEADCNT, 57) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")          '機械及び設備
                            NENFS3(HEADCNT, 58) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")          '機械及び設備

                            ' HEADCNT is replaced by the NENFS4 lookup, so every NENFS3 write must
                            ' come before this line. For example, source column 22 lands in NENFS4
                            ' column 6.
                            HEADCNT = HYOU_SEARCH_FPD("SRTWK", i, "NENFS4", KEY1)
                            NENFS4(HEADCNT, 6) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")          '機械及び設備
                            NENFS4(HEADCNT, 7) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")          '機械及び設備
                            NENFS4(HEADCNT, 8) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")          '機械及び設備
                            NENFS4(HEADCNT, 9) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")          '機械及び設備
                            NENFS4(HEADCNT, 10) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")         '機械及び設備
                            NENFS4(HEADCNT, 11) = Long.Parse(SRTWK(i, 27)).ToString("000000000000")         '機械及び設備

                            'ｸﾞﾙｰﾌﾟﾌｧｲﾙ無
                        End If
                    End If
                End If
            Next i
        Catch ex As Exception
            ' A failure here can leave the NENFS3 columns written and the NENFS4 columns not yet
            ' written for the same source row.
            Throw New Exception("DNFIS22 " + ex.Message, ex)
        End Try

        DNFIS22 = True

    End Function

    ''' <summary>
    ''' Handles item code 23 by copying source columns 13 to 27 into NENFS4 columns 12 to 26, an
    ''' offset of -1 (for example, source column 13 lands in column 12). This block follows
    ''' DNFIS22's NENFS4 columns 6 to 11.
    ''' </summary>
    Public Function DNFIS23(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        DNFIS23 = False

        Dim HEAD As String = "F "      'HEADER部
        Dim KMKCD As String = "23"     'KAMOKU CODE 
        Dim swDSPFLG As Boolean

        Dim HEADCNT As Integer = 0      'HEADER CNT FROM BUF3 
        Dim KEY1(3) As String

        KEY1(0) = "NENDO"     '年度
        KEY1(1) = "TCD"       '取引先CD
        KEY1(2) = "HCD"       '補助科目CD
        KEY1(3) = "TUKI"      '月

        Try

            For i As Integer = 0 To inBufCnt1

                If HEAD = SRTWK(i, 4) AndAlso KMKCD = SRTWK(i, 5) Then
                    swDSPFLG = DSPFLG(SRTWK, i) '表示・印刷フラグ
                    If swDSPFLG Then
                        If Not (SRTWK(i, 29) < g開始年度 Or SRTWK(i, 29) > g終了年度) Then
                            ' Looks up the NENFS4 row; all 15 writes below go to it.
                            HEADCNT = HYOU_SEARCH_FPD("SRTWK", i, "NENFS4", KEY1)
                            NENFS4(HEADCNT, 12) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")          '機械及び設備その他
                            NENFS4(HEADCNT, 13) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")          '機械及び設備その他
                            NENFS4(HEADCNT, 14) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")          '機械及び設備その他
                            NENFS4(HEADCNT, 15) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")          '機械及び設備その他
                            NENFS4(HEADCNT, 16) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")          '機械及び設備その他
                            NENFS4(HEADCNT, 17) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")          '機械及び設備その他
                            NENFS4(HEADCNT, 18) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")          '機械及び設備その他
                            NENFS4(HEADCNT, 19) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")          '機械及び設備その他
                            NENFS4(HEADCNT, 20) = Long.Parse(SRTWK(i, 21)).ToString("000000000000")          '機械及び設備その他
                            NENFS4(HEADCNT, 21) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")          '機械及び設備その他
                            NENFS4(HEADCNT, 22) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")          '機械及び設備その他
                            NENFS4(HEADCNT, 23) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")          '機械及び設備その他
                            NENFS4(HEADCNT, 24) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")          '機械及び設備その他
                            NENFS4(HEADCNT, 25) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")          '機械及び設備その他
                            ' Source column 27, the last one copied, lands in column 26.
                            NENFS4(HEADCNT, 26) = Long.Parse(SRTWK(i, 27)).ToString("000000000000")          '機械及び設備その他
                        End If
                    End If
                End If
            Next i
        Catch ex As Exception
            ' Wraps failures with this function's name; rows handled earlier keep their NENFS4
            ' values.
            Throw New Exception("DNFIS23 " + ex.Message, ex)
        End Try

        ' Returns True only when the scan of rows 0 to inBufCnt1 finished without an exception.
        DNFIS23 = True

    End Function

End Class
End Namespace
