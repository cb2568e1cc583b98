' Copies numeric fields from the shared two-dimensional work array SRTWK into the shared table
' NENAS, with one function for each record code "03" through "12" under the common first key "A ".
' Each function scans SRTWK rows 0 through inBufCnt1 and keeps a row when both codes match, DSPFLG
' returns True and column 29 lies between the two bound arguments. For each kept row it asks
' HYOU_SEARCH_FPD which NENAS row to use, then writes each value as a twelve-digit zero-padded
' string. The ten functions write disjoint NENAS columns between 26 and 139, so running one never
' overwrites another's output. DNAIS05, DNAIS07 and DNAIS12 also read column 3 or column 0 of the
' destination row, and that value decides which columns get the data or whether they get it at
' all.
Imports System.Globalization.DateTimeFormatInfo
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Copies SRTWK columns 15 through 27 into NENAS columns 26 through 38, keeping a constant
    ''' offset of 11. For example, if SRTWK(r, 15) holds "42", NENAS(row, 26) becomes
    ''' "000000000042". SRTWK columns 13 and 14 are not read here.
    ''' </summary>
    Function DNAIS03(g開始年度 As String, g終了年度 As String) As Boolean
        '応援部隊指定校獲得人員(実人員)用 Matrix に データをセットする
        Dim ckey1 As String = "A "
        ' A row is kept only when column 4 equals ckey1 and column 5 equals ckey2. Because ckey1
        ' includes a trailing space, a column 4 value of just "A" without the space does not
        ' match.
        Dim ckey2 As String = "03"
        ' Integer Nothing is 0. The value is replaced by the HYOU_SEARCH_FPD result before every
        ' use, so this initial 0 is never used as a row index.
        Dim int_gyo As Integer = Nothing
        ' Key column names handed to HYOU_SEARCH_FPD along with the source row. Each function
        ' passes the same four names, so every record code resolves its NENAS row the same way.
        Dim HYOU_NM() As String = {"NENDO", "TCD", "HCD", "TUKI"}
        ' The False set here is overwritten by the True at the end whenever the loop finishes.
        ' When the loop fails, the Catch throws instead of returning, so callers see either True
        ' or an exception.
        DNAIS03 = False

        '-----------
        'データセット
        '-----------
        Try
            ' The upper bound is inclusive, so SRTWK must have a row at index inBufCnt1. If
            ' inBufCnt1 is -1, the loop body never runs and the function returns True having
            ' written nothing.
            For r As Integer = 0 To inBufCnt1
                ' The checks are nested so that cheaper string equality tests reject most rows
                ' before DSPFLG is called.
                If ckey1 = SRTWK(r, 4) Then
                    If ckey2 = SRTWK(r, 5) Then
                        ' DSPFLG receives the whole array and the row index. Rows for which it
                        ' returns False are skipped even when both codes match.
                        If DSPFLG(SRTWK, r) Then
                            ' The empty Then branch skips rows outside the bounds, and the Else
                            ' branch handles the rest. Both ends are inclusive string comparisons.
                            ' With bounds "2019" and "2021", a value of "2020" or "2021" is kept
                            ' and "2018" is skipped. The ordering matches numeric order only when
                            ' all values are the same width.
                            If SRTWK(r, 29) < g開始年度 Or SRTWK(r, 29) > g終了年度 Then
                            Else
                                '表の行設定をする。名称が入ってるシートと,行を求める為に参照する配列名も。
                                int_gyo = HYOU_SEARCH_FPD("SRTWK", r, "NENAS", HYOU_NM)
                                '項目名5
                                NENAS(int_gyo, 26) = Long.Parse(SRTWK(r, 15)).ToString("000000000000")
                                '項目名6
                                NENAS(int_gyo, 27) = Long.Parse(SRTWK(r, 16)).ToString("000000000000")
                                '項目名7
                                NENAS(int_gyo, 28) = Long.Parse(SRTWK(r, 17)).ToString("000000000000")
                                '項目名8
                                NENAS(int_gyo, 29) = Long.Parse(SRTWK(r, 18)).ToString("000000000000")
                                '項目名9
                                NENAS(int_gyo, 30) = Long.Parse(SRTWK(r, 19)).ToString("000000000000")
                                '項目名10
                                NENAS(int_gyo, 31) = Long.Parse(SRTWK(r, 20)).ToString("000000000000")
                                '項目名11
                                NENAS(int_gyo, 32) = Long.Parse(SRTWK(r, 21)).ToString("000000000000")
                                '項目名12
                                NENAS(int_gyo, 33) = Long.Parse(SRTWK(r, 22)).ToString("000000000000")
                                '項目名13
                                NENAS(int_gyo, 34) = Long.Parse(SRTWK(r, 23)).ToString("000000000000")
                                '項目名14
                                NENAS(int_gyo, 35) = Long.Parse(SRTWK(r, 24)).ToString("000000000000")
                                '項目名15
                                NENAS(int_gyo, 36) = Long.Parse(SRTWK(r, 25)).ToString("000000000000")
                                '項目名16
                                NENAS(int_gyo, 37) = Long.Parse(SRTWK(r, 26)).ToString("000000000000")
                                '項目名17
                                NENAS(int_gyo, 38) = Long.Parse(SRTWK(r, 27)).ToString("000000000000")
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' The original exception is kept as InnerException, and its message is prefixed with
            ' the function name. A bad number in SRTWK therefore reaches the caller as "DNAIS03 "
            ' followed by the FormatException text. Rows written before the failure stay in NENAS.
            Throw New Exception("DNAIS03 " + ex.Message, ex)
        End Try
        ' Reached only after every row has been examined without an exception.
        DNAIS03 = True

    End Function
    ''' <summary>
    ''' Copies SRTWK columns 13 through 25 into NENAS columns 39 through 51, then copies column 27
    ''' into column 52, so SRTWK column 26 is skipped. For example, if SRTWK(r, 27) holds "7",
    ''' NENAS(row, 52) becomes "000000000007".
    ''' </summary>
    Function DNAIS04(g開始年度 As String, g終了年度 As String) As Boolean
        '応援部隊指定校獲得人員(現夜商)用 Matrix に データをセットする
        Dim ckey1 As String = "A "
        ' Same first key as the other functions. Only the second code changes from one function to
        ' the next, and it alone decides which NENAS columns a row fills.
        Dim ckey2 As String = "04"
        Dim int_gyo As Integer = Nothing
        Dim HYOU_NM() As String = {"NENDO", "TCD", "HCD", "TUKI"}
        DNAIS04 = False

        '-----------
        'データセット
        '-----------
        Try
            For r As Integer = 0 To inBufCnt1
                If ckey1 = SRTWK(r, 4) Then
                    If ckey2 = SRTWK(r, 5) Then
                        If DSPFLG(SRTWK, r) Then
                            ' Because both ends are inclusive, passing the same value as start and
                            ' end (for example "2020" twice) keeps exactly the rows whose column
                            ' 29 equals that value.
                            If SRTWK(r, 29) < g開始年度 Or SRTWK(r, 29) > g終了年度 Then
                            Else
                                '表の行設定をする。名称が入ってるシートと,行を求める為に参照する配列名も。
                                int_gyo = HYOU_SEARCH_FPD("SRTWK", r, "NENAS", HYOU_NM)
                                '項目名5
                                NENAS(int_gyo, 39) = Long.Parse(SRTWK(r, 13)).ToString("000000000000")
                                '項目名6
                                NENAS(int_gyo, 40) = Long.Parse(SRTWK(r, 14)).ToString("000000000000")
                                '項目名7
                                NENAS(int_gyo, 41) = Long.Parse(SRTWK(r, 15)).ToString("000000000000")
                                '項目名8
                                NENAS(int_gyo, 42) = Long.Parse(SRTWK(r, 16)).ToString("000000000000")
                                '項目名9
                                NENAS(int_gyo, 43) = Long.Parse(SRTWK(r, 17)).ToString("000000000000")
                                '項目名10
                                NENAS(int_gyo, 44) = Long.Parse(SRTWK(r, 18)).ToString("000000000000")
                                '項目名11
                                NENAS(int_gyo, 45) = Long.Parse(SRTWK(r, 19)).ToString("000000000000")
                                '項目名12
                                NENAS(int_gyo, 46) = Long.Parse(SRTWK(r, 20)).ToString("000000000000")
                                '項目名13
                                NENAS(int_gyo, 47) = Long.Parse(SRTWK(r, 21)).ToString("000000000000")
                                '項目名14
                                NENAS(int_gyo, 48) = Long.Parse(SRTWK(r, 22)).ToString("000000000000")
                                '項目名15
                                NENAS(int_gyo, 49) = Long.Parse(SRTWK(r, 23)).ToString("000000000000")
                                '項目名16
                                NENAS(int_gyo, 50) = Long.Parse(SRTWK(r, 24)).ToString("000000000000")
                                '項目名17
                                NENAS(int_gyo, 51) = Long.Parse(SRTWK(r, 25)).ToString("000000000000")
                                '項目名19
                                NENAS(int_gyo, 52) = Long.Parse(SRTWK(r, 27)).ToString("000000000000")
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' If HYOU_SEARCH_FPD returns an index outside NENAS, the IndexOutOfRangeException is
            ' wrapped here in the same way, with the "DNAIS04 " prefix.
            Throw New Exception("DNAIS04 " + ex.Message, ex)
        End Try
        DNAIS04 = True

    End Function
    ''' <summary>
    ''' The mapping here is not contiguous. SRTWK columns 14, 15, 17 and 19 go to NENAS 53 through
    ''' 56, column 21 is split between 67 and 57, and columns 23 through 27 go to 58 through 62.
    ''' SRTWK columns 16, 18, 20 and 22 are not read.
    ''' </summary>
    Function DNAIS05(g開始年度 As String, g終了年度 As String) As Boolean
        '人材開発プログラム（一般常勤）用 Matrix に データをセットする
        Dim ckey1 As String = "A "
        Dim ckey2 As String = "05"
        Dim int_gyo As Integer = Nothing
        Dim HYOU_NM() As String = {"NENDO", "TCD", "HCD", "TUKI"}
        DNAIS05 = False

        '-----------
        'データセット
        '-----------
        Try
            ' A kept row assigns its values rather than adding them. If two SRTWK rows resolve to
            ' the same NENAS row, the later row's values replace the earlier ones in these
            ' columns.
            For r As Integer = 0 To inBufCnt1
                If ckey1 = SRTWK(r, 4) Then
                    If ckey2 = SRTWK(r, 5) Then
                        If DSPFLG(SRTWK, r) Then
                            If SRTWK(r, 29) < g開始年度 Or SRTWK(r, 29) > g終了年度 Then
                            Else
                                '表の行設定をする。名称が入ってるシートと,行を求める為に参照する配列名も。
                                int_gyo = HYOU_SEARCH_FPD("SRTWK", r, "NENAS", HYOU_NM)
                                '項目名5
                                NENAS(int_gyo, 53) = Long.Parse(SRTWK(r, 14)).ToString("000000000000")
                                '項目名6
                                NENAS(int_gyo, 54) = Long.Parse(SRTWK(r, 15)).ToString("000000000000")
                                '項目名7
                                NENAS(int_gyo, 55) = Long.Parse(SRTWK(r, 17)).ToString("000000000000")
                                '項目名8
                                NENAS(int_gyo, 56) = Long.Parse(SRTWK(r, 19)).ToString("000000000000")
                                '項目名9
                                NENAS(int_gyo, 67) = IIf((NENAS(int_gyo, 3) >= 1 And NENAS(int_gyo, 3) <= 887), Long.Parse(SRTWK(r, 21)).ToString("000000000000"), 0)
                                ' Together with the line above, this routes SRTWK column 21 by the
                                ' number in column 3 of the destination row. For 500, which lies
                                ' within 1 to 887, the padded value goes to column 67 and column
                                ' 57 gets 0. For 900 or 0, the value goes to 57 and 67 gets 0. IIf
                                ' evaluates both branches, so Long.Parse runs on column 21
                                ' whichever branch is chosen. The zero branch stores a plain 0,
                                ' not a twelve-digit string.
                                NENAS(int_gyo, 57) = IIf((NENAS(int_gyo, 3) >= 1 And NENAS(int_gyo, 3) <= 887), 0, Long.Parse(SRTWK(r, 21)).ToString("000000000000"))
                                '項目名10
                                NENAS(int_gyo, 58) = Long.Parse(SRTWK(r, 23)).ToString("000000000000")
                                '項目名11
                                NENAS(int_gyo, 59) = Long.Parse(SRTWK(r, 24)).ToString("000000000000")
                                '項目名12
                                NENAS(int_gyo, 60) = Long.Parse(SRTWK(r, 25)).ToString("000000000000")
                                '項目名13
                                NENAS(int_gyo, 61) = Long.Parse(SRTWK(r, 26)).ToString("000000000000")
                                '項目名14
                                NENAS(int_gyo, 62) = Long.Parse(SRTWK(r, 27)).ToString("000000000000")
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            Throw New Exception("DNAIS05 " + ex.Message, ex)
        End Try
        DNAIS05 = True

    End Function
    ''' <summary>
    ''' Copies SRTWK columns 13 through 15 into NENAS columns 63 through 65, then columns 20 through
    ''' 27 into 68 through 75. SRTWK columns 16 through 19 are not read. NENAS columns 66 and 67 are
    ''' filled by DNAIS07 and DNAIS05 instead.
    ''' </summary>
    Function DNAIS06(g開始年度 As String, g終了年度 As String) As Boolean
        '人材開発プログラム（一般常勤以外）用 Matrix に データをセットする
        Dim ckey1 As String = "A "
        Dim ckey2 As String = "06"
        Dim int_gyo As Integer = Nothing
        Dim HYOU_NM() As String = {"NENDO", "TCD", "HCD", "TUKI"}
        DNAIS06 = False

        '-----------
        'データセット
        '-----------
        Try
            For r As Integer = 0 To inBufCnt1
                If ckey1 = SRTWK(r, 4) Then
                    If ckey2 = SRTWK(r, 5) Then
                        If DSPFLG(SRTWK, r) Then
                            ' Long.Parse with default settings accepts surrounding whitespace and
                            ' a leading sign. So " 12 " becomes "000000000012", and "-5" becomes
                            ' "-000000000005" because the sign precedes the padded digits. A value
                            ' with more than twelve digits is written in full, not truncated.
                            ' Empty, null or non-numeric text throws, and the Catch below wraps
                            ' it.
                            If SRTWK(r, 29) < g開始年度 Or SRTWK(r, 29) > g終了年度 Then
                            Else
                                '表の行設定をする。名称が入ってるシートと,行を求める為に参照する配列名も。
                                int_gyo = HYOU_SEARCH_FPD("SRTWK", r, "NENAS", HYOU_NM)
                                '項目名5
                                NENAS(int_gyo, 63) = Long.Parse(SRTWK(r, 13)).ToString("000000000000")
                                '項目名6
                                NENAS(int_gyo, 64) = Long.Parse(SRTWK(r, 14)).ToString("000000000000")
                                '項目名7
                                NENAS(int_gyo, 65) = Long.Parse(SRTWK(r, 15)).ToString("000000000000")
                                ''項目名8
                                NENAS(int_gyo, 68) = Long.Parse(SRTWK(r, 20)).ToString("000000000000")
                                ''項目名9
                                NENAS(int_gyo, 69) = Long.Parse(SRTWK(r, 21)).ToString("000000000000")
                                ''項目名10
                                NENAS(int_gyo, 70) = Long.Parse(SRTWK(r, 22)).ToString("000000000000")
                                ''項目名11
                                NENAS(int_gyo, 71) = Long.Parse(SRTWK(r, 23)).ToString("000000000000")
                                ''項目名12
                                NENAS(int_gyo, 72) = Long.Parse(SRTWK(r, 24)).ToString("000000000000")
                                ''項目名13
                                NENAS(int_gyo, 73) = Long.Parse(SRTWK(r, 25)).ToString("000000000000")
                                ''項目名14
                                NENAS(int_gyo, 74) = Long.Parse(SRTWK(r, 26)).ToString("000000000000")
                                ''項目名15
                                NENAS(int_gyo, 75) = Long.Parse(SRTWK(r, 27)).ToString("000000000000")
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            Throw New Exception("DNAIS06 " + ex.Message, ex)
        End Try
        DNAIS06 = True

    End Function
    ''' <summary>
    ''' Copies SRTWK columns 13 through 23 into NENAS columns 76 through 86, keeping an offset of
    ''' 63. SRTWK column 24 is then split between column 66 and column 87, using the same column 3
    ''' test as DNAIS05.
    ''' </summary>
    Function DNAIS07(g開始年度 As String, g終了年度 As String) As Boolean
        '学校独自の人材開発プログラム（一般常勤以外）用 Matrix に データをセットする
        Dim ckey1 As String = "A "
        Dim ckey2 As String = "07"
        Dim int_gyo As Integer = Nothing
        Dim HYOU_NM() As String = {"NENDO", "TCD", "HCD", "TUKI"}
        DNAIS07 = False

        '-----------
        'データセット
        '-----------
        Try
            For r As Integer = 0 To inBufCnt1
                If ckey1 = SRTWK(r, 4) Then
                    If ckey2 = SRTWK(r, 5) Then
                        If DSPFLG(SRTWK, r) Then
                            ' In the last two assignments below, column 3 of the destination row
                            ' chooses the target. A value from 1 through 887, such as 10, puts the
                            ' padded column 24 value in 66 and 0 in 87. A value outside that
                            ' range, such as 888, does the reverse. Both IIf branches are
                            ' evaluated, so column 24 is parsed either way.
                            If SRTWK(r, 29) < g開始年度 Or SRTWK(r, 29) > g終了年度 Then
                            Else
                                '表の行設定をする。名称が入ってるシートと,行を求める為に参照する配列名も。
                                int_gyo = HYOU_SEARCH_FPD("SRTWK", r, "NENAS", HYOU_NM)
                                '項目名5
                                NENAS(int_gyo, 76) = Long.Parse(SRTWK(r, 13)).ToString("000000000000")
                                '項目名6
                                NENAS(int_gyo, 77) = Long.Parse(SRTWK(r, 14)).ToString("000000000000")
                                '項目名7
                                NENAS(int_gyo, 78) = Long.Parse(SRTWK(r, 15)).ToString("000000000000")
                                ''項目名8
                                NENAS(int_gyo, 79) = Long.Parse(SRTWK(r, 16)).ToString("000000000000")
                                ''項目名9
                                NENAS(int_gyo, 80) = Long.Parse(SRTWK(r, 17)).ToString("000000000000")
                                ''項目名10
                                NENAS(int_gyo, 81) = Long.Parse(SRTWK(r, 18)).ToString("000000000000")
                                ''項目名11
                                NENAS(int_gyo, 82) = Long.Parse(SRTWK(r, 19)).ToString("000000000000")
                                ''項目名12
                                NENAS(int_gyo, 83) = Long.Parse(SRTWK(r, 20)).ToString("000000000000")
                                ''項目名13
                                NENAS(int_gyo, 84) = Long.Parse(SRTWK(r, 21)).ToString("000000000000")
                                ''項目名14
                                NENAS(int_gyo, 85) = Long.Parse(SRTWK(r, 22)).ToString("000000000000")
                                ''項目名15
                                NENAS(int_gyo, 86) = Long.Parse(SRTWK(r, 23)).ToString("000000000000")
                                '項目名16
                                NENAS(int_gyo, 66) = IIf((NENAS(int_gyo, 3) >= 1 And NENAS(int_gyo, 3) <= 887), Long.Parse(SRTWK(r, 24)).ToString("000000000000"), 0)
                                '項目名17
                                NENAS(int_gyo, 87) = IIf((NENAS(int_gyo, 3) >= 1 And NENAS(int_gyo, 3) <= 887), 0, Long.Parse(SRTWK(r, 24)).ToString("000000000000"))
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            Throw New Exception("DNAIS07 " + ex.Message, ex)
        End Try
        DNAIS07 = True

    End Function
    ''' <summary>
    ''' Copies SRTWK columns 17 through 21 into NENAS columns 88 through 92, then column 27 into
    ''' column 93. SRTWK columns 13 through 16 and 22 through 26 are not read here.
    ''' </summary>
    Function DNAIS08(g開始年度 As String, g終了年度 As String) As Boolean
        '進路イベント用 Matrix に データをセットする
        Dim ckey1 As String = "A "
        Dim ckey2 As String = "08"
        Dim int_gyo As Integer = Nothing
        Dim HYOU_NM() As String = {"NENDO", "TCD", "HCD", "TUKI"}
        DNAIS08 = False

        '-----------
        'データセット
        '-----------
        Try
            For r As Integer = 0 To inBufCnt1
                If ckey1 = SRTWK(r, 4) Then
                    If ckey2 = SRTWK(r, 5) Then
                        If DSPFLG(SRTWK, r) Then
                            ' For a kept row, each listed column is parsed independently. A
                            ' failure on a later column leaves the earlier columns of that row
                            ' already written.
                            If SRTWK(r, 29) < g開始年度 Or SRTWK(r, 29) > g終了年度 Then
                            Else
                                '表の行設定をする。名称が入ってるシートと,行を求める為に参照する配列名も。
                                int_gyo = HYOU_SEARCH_FPD("SRTWK", r, "NENAS", HYOU_NM)
                                '項目名5
                                NENAS(int_gyo, 88) = Long.Parse(SRTWK(r, 17)).ToString("000000000000")
                                '項目名6
                                NENAS(int_gyo, 89) = Long.Parse(SRTWK(r, 18)).ToString("000000000000")
                                '項目名7
                                NENAS(int_gyo, 90) = Long.Parse(SRTWK(r, 19)).ToString("000000000000")
                                ''項目名8
                                NENAS(int_gyo, 91) = Long.Parse(SRTWK(r, 20)).ToString("000000000000")
                                ''項目名9
                                NENAS(int_gyo, 92) = Long.Parse(SRTWK(r, 21)).ToString("000000000000")
                                ''項目名10
                                NENAS(int_gyo, 93) = Long.Parse(SRTWK(r, 27)).ToString("000000000000")
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            Throw New Exception("DNAIS08 " + ex.Message, ex)
        End Try
        DNAIS08 = True

    End Function
    ''' <summary>
    ''' Copies SRTWK columns 13 through 24 into NENAS columns 94 through 105, keeping an offset of
    ''' 81. For example, SRTWK(r, 24) lands in NENAS(row, 105). SRTWK columns 25 through 27 are not
    ''' read.
    ''' </summary>
    Function DNAIS09(g開始年度 As String, g終了年度 As String) As Boolean
        '本学公開講座（新規給付）用 Matrix に データをセットする
        Dim ckey1 As String = "A "
        Dim ckey2 As String = "09"
        Dim int_gyo As Integer = Nothing
        Dim HYOU_NM() As String = {"NENDO", "TCD", "HCD", "TUKI"}
        DNAIS09 = False

        '-----------
        'データセット
        '-----------
        Try
            For r As Integer = 0 To inBufCnt1
                If ckey1 = SRTWK(r, 4) Then
                    If ckey2 = SRTWK(r, 5) Then
                        If DSPFLG(SRTWK, r) Then
                            If SRTWK(r, 29) < g開始年度 Or SRTWK(r, 29) > g終了年度 Then
                            Else
                                '表の行設定をする。名称が入ってるシートと,行を求める為に参照する配列名も。
                                int_gyo = HYOU_SEARCH_FPD("SRTWK", r, "NENAS", HYOU_NM)
                                '項目名5
                                NENAS(int_gyo, 94) = Long.Parse(SRTWK(r, 13)).ToString("000000000000")
                                '項目名6
                                NENAS(int_gyo, 95) = Long.Parse(SRTWK(r, 14)).ToString("000000000000")
                                '項目名7
                                NENAS(int_gyo, 96) = Long.Parse(SRTWK(r, 15)).ToString("000000000000")
                                ''項目名8
                                NENAS(int_gyo, 97) = Long.Parse(SRTWK(r, 16)).ToString("000000000000")
                                ''項目名9
                                NENAS(int_gyo, 98) = Long.Parse(SRTWK(r, 17)).ToString("000000000000")
                                ''項目名10
                                NENAS(int_gyo, 99) = Long.Parse(SRTWK(r, 18)).ToString("000000000000")
                                ''項目名11
                                NENAS(int_gyo, 100) = Long.Parse(SRTWK(r, 19)).ToString("000000000000")
                                ''項目名12
                                NENAS(int_gyo, 101) = Long.Parse(SRTWK(r, 20)).ToString("000000000000")
                                ''項目名13
                                NENAS(int_gyo, 102) = Long.Parse(SRTWK(r, 21)).ToString("000000000000")
                                ''項目名14
                                NENAS(int_gyo, 103) = Long.Parse(SRTWK(r, 22)).ToString("000000000000")
                                ''項目名15
                                NENAS(int_gyo, 104) = Long.Parse(SRTWK(r, 23)).ToString("000000000000")
                                '項目名16
                                NENAS(int_gyo, 105) = Long.Parse(SRTWK(r, 24)).ToString("000000000000")

                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            Throw New Exception("DNAIS09 " + ex.Message, ex)
        End Try
        DNAIS09 = True

    End Function
    ''' <summary>
    ''' Copies only SRTWK columns 24 through 27, into NENAS columns 106 through 109, keeping an
    ''' offset of 82. For example, SRTWK(r, 25) holding "3" gives NENAS(row, 107) = "000000000003".
    ''' </summary>
    Function DNAIS10(g開始年度 As String, g終了年度 As String) As Boolean
        '本学公開講座（継続給付）公開講座開催状況用 Matrix に データをセットする
        Dim ckey1 As String = "A "
        Dim ckey2 As String = "10"
        Dim int_gyo As Integer = Nothing
        Dim HYOU_NM() As String = {"NENDO", "TCD", "HCD", "TUKI"}
        DNAIS10 = False

        '-----------
        'データセット
        '-----------
        Try
            For r As Integer = 0 To inBufCnt1
                If ckey1 = SRTWK(r, 4) Then
                    If ckey2 = SRTWK(r, 5) Then
                        If DSPFLG(SRTWK, r) Then
                            ' Rows outside the bounds leave columns 106 through 109 untouched, so
                            ' any values already in those columns of NENAS remain.
                            If SRTWK(r, 29) < g開始年度 Or SRTWK(r, 29) > g終了年度 Then
                            Else
                                '表の行設定をする。名称が入ってるシートと,行を求める為に参照する配列名も。
                                int_gyo = HYOU_SEARCH_FPD("SRTWK", r, "NENAS", HYOU_NM)
                                '項目名5
                                NENAS(int_gyo, 106) = Long.Parse(SRTWK(r, 24)).ToString("000000000000")
                                '項目名6
                                NENAS(int_gyo, 107) = Long.Parse(SRTWK(r, 25)).ToString("000000000000")
                                '項目名7
                                NENAS(int_gyo, 108) = Long.Parse(SRTWK(r, 26)).ToString("000000000000")
                                ''項目名8
                                NENAS(int_gyo, 109) = Long.Parse(SRTWK(r, 27)).ToString("000000000000")
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            Throw New Exception("DNAIS10 " + ex.Message, ex)
        End Try
        DNAIS10 = True

    End Function
    ''' <summary>
    ''' Copies the full SRTWK range 13 through 27 into NENAS columns 110 through 124, keeping an
    ''' offset of 97. For example, SRTWK(r, 27) lands in NENAS(row, 124).
    ''' </summary>
    Function DNAIS11(g開始年度 As String, g終了年度 As String) As Boolean
        '本学公開講座（継続給付）公開講座参加状況用 Matrix に データをセットする
        Dim ckey1 As String = "A "
        Dim ckey2 As String = "11"
        Dim int_gyo As Integer = Nothing
        Dim HYOU_NM() As String = {"NENDO", "TCD", "HCD", "TUKI"}
        DNAIS11 = False

        '-----------
        'データセット
        '-----------
        Try
            For r As Integer = 0 To inBufCnt1
                If ckey1 = SRTWK(r, 4) Then
                    If ckey2 = SRTWK(r, 5) Then
                        If DSPFLG(SRTWK, r) Then
                            If SRTWK(r, 29) < g開始年度 Or SRTWK(r, 29) > g終了年度 Then
                            Else
                                '表の行設定をする。名称が入ってるシートと,行を求める為に参照する配列名も。
                                int_gyo = HYOU_SEARCH_FPD("SRTWK", r, "NENAS", HYOU_NM)
                                '項目名5
                                NENAS(int_gyo, 110) = Long.Parse(SRTWK(r, 13)).ToString("000000000000")
                                '項目名6
                                NENAS(int_gyo, 111) = Long.Parse(SRTWK(r, 14)).ToString("000000000000")
                                '項目名7
                                NENAS(int_gyo, 112) = Long.Parse(SRTWK(r, 15)).ToString("000000000000")
                                ''項目名8
                                NENAS(int_gyo, 113) = Long.Parse(SRTWK(r, 16)).ToString("000000000000")
                                ''項目名9
                                NENAS(int_gyo, 114) = Long.Parse(SRTWK(r, 17)).ToString("000000000000")
                                ''項目名10
                                NENAS(int_gyo, 115) = Long.Parse(SRTWK(r, 18)).ToString("000000000000")
                                ''項目名11
                                NENAS(int_gyo, 116) = Long.Parse(SRTWK(r, 19)).ToString("000000000000")
                                ''項目名12
                                NENAS(int_gyo, 117) = Long.Parse(SRTWK(r, 20)).ToString("000000000000")
                                ''項目名13
                                NENAS(int_gyo, 118) = Long.Parse(SRTWK(r, 21)).ToString("000000000000")
                                ''項目名14
                                NENAS(int_gyo, 119) = Long.Parse(SRTWK(r, 22)).ToString("000000000000")
                                ''項目名15
                                NENAS(int_gyo, 120) = Long.Parse(SRTWK(r, 23)).ToString("000000000000")
                                '項目名16
                                NENAS(int_gyo, 121) = Long.Parse(SRTWK(r, 24)).ToString("000000000000")
                                ''項目名14
                                NENAS(int_gyo, 122) = Long.Parse(SRTWK(r, 25)).ToString("000000000000")
                                ''項目名15
                                NENAS(int_gyo, 123) = Long.Parse(SRTWK(r, 26)).ToString("000000000000")
                                ''項目名16
                                NENAS(int_gyo, 124) = Long.Parse(SRTWK(r, 27)).ToString("000000000000")

                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' The "DNAIS11 " prefix, together with the kept inner exception, lets a caller tell
            ' which record code failed when several of these functions run in sequence.
            Throw New Exception("DNAIS11 " + ex.Message, ex)
        End Try
        DNAIS11 = True

    End Function
    ''' <summary>
    ''' Copies SRTWK columns 13 through 18 into NENAS columns 125 through 130 unconditionally.
    ''' Columns 19 through 27 go into 131 through 139 only when the date in column 0 of the
    ''' destination row passes a fixed cutoff; otherwise those nine columns get 0.
    ''' </summary>
    Function DNAIS12(g開始年度 As String, g終了年度 As String) As Boolean
        '本学公開講座（継続給付）公開講座実施講座用 Matrix に データをセットする
        Dim ckey1 As String = "A "
        Dim ckey2 As String = "12"
        Dim int_gyo As Integer = Nothing
        Dim HYOU_NM() As String = {"NENDO", "TCD", "HCD", "TUKI"}
        DNAIS12 = False

        '-----------
        'データセット
        '-----------
        Try
            For r As Integer = 0 To inBufCnt1
                If ckey1 = SRTWK(r, 4) Then
                    If ckey2 = SRTWK(r, 5) Then
                        If DSPFLG(SRTWK, r) Then
                            ' For the gated columns, NENAS(row, 0) is parsed with DateTime.Parse
                            ' under the current culture and reformatted as an eight-digit yyyyMMdd
                            ' string. That string is then compared as text with the cutoff, and
                            ' for equal-width digit strings this follows date order. A column 0
                            ' value that cannot be parsed as a date throws, and the Catch wraps
                            ' it. Both IIf branches are evaluated, so each gated SRTWK column is
                            ' parsed even when 0 is stored.
                            If SRTWK(r, 29) < g開始年度 Or SRTWK(r, 29) > g終了年度 Then
                            Else
                                '表の行設定をする。名称が入ってるシートと,行を求める為に参照する配列名も。
                                int_gyo = HYOU_SEARCH_FPD("SRTWK", r, "NENAS", HYOU_NM)
                                '項目名5
                                NENAS(int_gyo, 125) = Long.Parse(SRTWK(r, 13)).ToString("000000000000")
                                '項目名6
                                NENAS(int_gyo, 126) = Long.Parse(SRTWK(r, 14)).ToString("000000000000")
                                '項目名7
                                NENAS(int_gyo, 127) = Long.Parse(SRTWK(r, 15)).ToString("000000000000")
                                ''項目名8
                                NENAS(int_gyo, 128) = Long.Parse(SRTWK(r, 16)).ToString("000000000000")
                                ''項目名9
                                NENAS(int_gyo, 129) = Long.Parse(SRTWK(r, 17)).ToString("000000000000")
                                ''項目名10
                                NENAS(int_gyo, 130) = Long.Parse(SRTWK(r, 18)).ToString("000000000000")
                                ''項目名11
                                NENAS(int_gyo, 131) = IIf(DateTime.Parse(NENAS(int_gyo, 0)).ToString("yyyyMMdd") >= "20180101", Long.Parse(SRTWK(r, 19)).ToString("000000000000"), 0)
                                ''項目名12
                                NENAS(int_gyo, 132) = IIf(DateTime.Parse(NENAS(int_gyo, 0)).ToString("yyyyMMdd") >= "20180101", Long.Parse(SRTWK(r, 20)).ToString("000000000000"), 0)
                                ''項目名13
                                NENAS(int_gyo, 133) = IIf(DateTime.Parse(NENAS(int_gyo, 0)).ToString("yyyyMMdd") >= "20180101", Long.Parse(SRTWK(r, 21)).ToString("000000000000"), 0)
                                ''項目名14
                                NENAS(int_gyo, 134) = IIf(DateTime.Parse(NENAS(int_gyo, 0)).ToString("yyyyMMdd") >= "20180101", Long.Parse(SRTWK(r, 22)).ToString("000000000000"), 0)
                                ''項目名15
                                NENAS(int_gyo, 135) = IIf(DateTime.Parse(NENAS(int_gyo, 0)).ToString("yyyyMMdd") >= "20180101", Long.Parse(SRTWK(r, 23)).ToString("000000000000"), 0)
                                ''項目名16
                                NENAS(int_gyo, 136) = IIf(DateTime.Parse(NENAS(int_gyo, 0)).ToString("yyyyMMdd") >= "20180101", Long.Parse(SRTWK(r, 24)).ToString("000000000000"), 0)
                                ''項目名16
                                NENAS(int_gyo, 137) = IIf(DateTime.Parse(NENAS(int_gyo, 0)).ToString("yyyyMMdd") >= "20180101", Long.Parse(SRTWK(r, 25)).ToString("000000000000"), 0)
                                ''項目名16
                                NENAS(int_gyo, 138) = IIf(DateTime.Parse(NENAS(int_gyo, 0)).ToString("yyyyMMdd") >= "20180101", Long.Parse(SRTWK(r, 26)).ToString("000000000000"), 0)
                                ''項目名16
                                NENAS(int_gyo, 139) = IIf(DateTime.Parse(NENAS(int_gyo, 0)).ToString("yyyyMMdd") >= "20180101", Long.Parse(SRTWK(r, 27)).ToString("000000000000"), 0)

                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' Like the others, this throws a new Exception with the function name in front of the
            ' message, so a date-parsing failure in column 0 is reported as "DNAIS12 " followed by
            ' its message.
            Throw New Exception("DNAIS12 " + ex.Message, ex)
        End Try
        ' Reaching this line means every row in 0 through inBufCnt1 was examined. It does not mean
        ' any row matched code "12".
        DNAIS12 = True

    End Function

End Class
End Namespace
