' Builds per-month output grids from the work table SRTWK, keeping only rows whose 請求先区分 is "F ",
' whose 基軸区分 matches the method, for which DSPFLG is True and whose column 30 falls inside the
' start/end period. DGFIS004 and DGFIS005 reallocate GETUFS4 and GETUFS5, then pack one key row
' per kept SRTWK row, with key values and zero-filled amount slots. DGFIS01 to DGFIS06 do not
' allocate anything. They ask HYOU_SEARCH_FPD for a GETUFS row and copy fifteen amounts from SRTWK
' columns 13 to 27 into a fifteen-column band chosen by 基軸区分. GETUFS must therefore already be
' sized before those six run. Every method either returns True or throws an exception whose
' message starts with the method's name.
Imports KLTAN13.CMNPRC
Imports KLTAN13.BASPRC.clsCOMMON
Imports KLTAN13.Common.DBClass_FPD
Imports KLTAN13.Utility
Imports System.Math

Namespace KLTAN13
Partial Public Class FPDCLASSg

    '建設機械

    '構内

    '建機既設
    Public Function DGFIS004(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean

        ' Builds GETUFS4 from 基軸区分 "01" rows. The match is exact text, so the trailing space in "F
        ' " matters: a stored "F" without the space is not selected.
        Const 請求先区分 As String = "F "
        Const 基軸区分 As String = "01"

        ' Next free output row in GETUFS4. It only moves forward when a row passes every filter,
        ' so kept rows are packed from index 0 with no gaps.
        Dim Row As Integer = 0

        ' ReDim without Preserve throws away whatever GETUFS4 held before, so each call starts
        ' from an empty grid. The row bound equals the loop's upper index, and Row can never pass
        ' r, so every write stays in range. Columns 0 to 260 are allocated, but only 0 to 101 and
        ' 106 to 108 are written below.
        ReDim GETUFS4(inBufCnt1, 260)

        DGFIS004 = False

        Try

            If g開始年月 = "" Then
            End If
            If g終了年月 = "" Then
            End If
            ' The bound is inclusive, so inBufCnt1 is the last SRTWK index, not a row count.
            For r As Integer = 0 To inBufCnt1

                ' The three nested tests must all hold before the period check runs. A row failing
                ' any of them is skipped and uses no output row.
                If 請求先区分 = SRTWK(r, 4) Then     '請求先区分
                    If 基軸区分 = SRTWK(r, 5) Then    '基軸区分
                        ' Rows for which DSPFLG returns False are left out even when both codes
                        ' match.
                        If DSPFLG(SRTWK, r) Then  '表示対象かどうか
                            ' Plain text comparison, not a date comparison. It only follows
                            ' calendar order when column 30 and both bounds share the same text
                            ' layout. With an empty end bound, any non-empty column 30 compares
                            ' greater and the row is skipped.
                            If (SRTWK(r, 30) < g開始年月 Or SRTWK(r, 30) > g終了年月) Then
                                Continue For
                            End If
                            '------------------------------:
                            'GETWKにあり　SRTWKにあり　DSPFLG=True：
                            'GETWKにあり　SRTWKにあり　DSPFLG=False
                            '------------------------------:
                            Dim dt As DateTime = CType(SRTWK(r, 29), DateTime)
                            ' Both CType conversions throw on text that is not a date. The Catch
                            ' below turns that into a DGFIS004 exception, leaving GETUFS4 partly
                            ' filled.
                            Dim dt2 As DateTime = CType(SRTWK(r, 30), DateTime)
                            'レコードの場所指定
                            GETUFS4(Row, 0) = SRTWK(r, 29)
                            ' Columns 0 and 1 keep the raw SRTWK text. The parsed dt and dt2 are
                            ' only used to build the key in column 5.
                            GETUFS4(Row, 1) = SRTWK(r, 30)
                            ' Pads to a minimum width: "7" becomes "07" and "123" stays "123".
                            ' Integer.Parse throws on empty or non-numeric text. Column 3 does the
                            ' same with three digits, so "12" becomes "012".
                            GETUFS4(Row, 2) = Integer.Parse(SRTWK(r, 2)).ToString("00").ToString
                            GETUFS4(Row, 3) = Integer.Parse(SRTWK(r, 3)).ToString("000").ToString
                            ' Key is the year of column 29, then the yyyyMM of column 30, then the
                            ' raw, unpadded texts of columns 2 and 3, then "00". For example,
                            ' 2023/04/01, 2023/05/01, "7" and "12" give "2023" & "202305" & "7" &
                            ' "12" & "00" = "202320230571200".
                            GETUFS4(Row, 5) = dt.ToString("yyyy").ToString & dt2.ToString("yyyyMM").ToString & SRTWK(r, 2) & SRTWK(r, 3) & "00"
                            GETUFS4(Row, 4) = "0"       '新車起票区分
                            GETUFS4(Row, 106) = "0"       '削除フラグ
                            ' Stamps the run date on the row, so rebuilding on another day gives a
                            ' different column 107.
                            GETUFS4(Row, 107) = Date.Today
                            ' A non-blank column 7 is trimmed and prefixed with "20", so " 12345 "
                            ' becomes "2012345". A blank or all-space value gives "". IIf
                            ' evaluates both branches, which is harmless here because both are
                            ' plain string expressions.
                            GETUFS4(Row, 108) = IIf(SRTWK(r, 7).Trim <> "", "20" & SRTWK(r, 7).Trim, "") '契約№

                            '月度ごとに1レコードを作ろう
                            GETUFS4(Row, 6) = "0"
                            ' Together with column 6 just above, this run sets every column from 6
                            ' through 101 to "0". Columns 102 to 105 and those after 108 keep the
                            ' default the ReDim gave them.
                            GETUFS4(Row, 7) = "0"
                            GETUFS4(Row, 8) = "0"
                            GETUFS4(Row, 9) = "0"
                            GETUFS4(Row, 10) = "0"
                            GETUFS4(Row, 11) = "0"
                            GETUFS4(Row, 12) = "0"
                            GETUFS4(Row, 13) = "0"
                            GETUFS4(Row, 14) = "0"
                            GETUFS4(Row, 15) = "0"
                            GETUFS4(Row, 16) = "0"
                            GETUFS4(Row, 17) = "0"
                            GETUFS4(Row, 18) = "0"
                            GETUFS4(Row, 19) = "0"
                            GETUFS4(Row, 20) = "0"
                            GETUFS4(Row, 21) = "0"
                            GETUFS4(Row, 22) = "0"
                            GETUFS4(Row, 23) = "0"
                            GETUFS4(Row, 24) = "0"
                            GETUFS4(Row, 25) = "0"
                            GETUFS4(Row, 26) = "0"
                            GETUFS4(Row, 27) = "0"
                            GETUFS4(Row, 28) = "0"

                            GETUFS4(Row, 29) = "0"
                            GETUFS4(Row, 30) = "0"
                            GETUFS4(Row, 31) = "0"
                            GETUFS4(Row, 32) = "0"
                            GETUFS4(Row, 33) = "0"
                            GETUFS4(Row, 34) = "0"
                            GETUFS4(Row, 35) = "0"
                            GETUFS4(Row, 36) = "0"
                            GETUFS4(Row, 37) = "0"
                            GETUFS4(Row, 38) = "0"
                            GETUFS4(Row, 39) = "0"
                            GETUFS4(Row, 40) = "0"
                            GETUFS4(Row, 41) = "0"
                            GETUFS4(Row, 42) = "0"
                            GETUFS4(Row, 43) = "0"
                            GETUFS4(Row, 44) = "0"
                            GETUFS4(Row, 45) = "0"
                            GETUFS4(Row, 46) = "0"
                            GETUFS4(Row, 47) = "0"
                            GETUFS4(Row, 48) = "0"
                            GETUFS4(Row, 49) = "0"
                            GETUFS4(Row, 50) = "0"

                            GETUFS4(Row, 51) = "0"
                            GETUFS4(Row, 52) = "0"
                            GETUFS4(Row, 53) = "0"
                            GETUFS4(Row, 54) = "0"
                            GETUFS4(Row, 55) = "0"
                            GETUFS4(Row, 56) = "0"
                            GETUFS4(Row, 57) = "0"
                            GETUFS4(Row, 58) = "0"
                            GETUFS4(Row, 59) = "0"
                            GETUFS4(Row, 60) = "0"
                            GETUFS4(Row, 61) = "0"
                            GETUFS4(Row, 62) = "0"
                            GETUFS4(Row, 63) = "0"
                            GETUFS4(Row, 64) = "0"
                            GETUFS4(Row, 65) = "0"

                            GETUFS4(Row, 66) = "0"
                            GETUFS4(Row, 67) = "0"
                            GETUFS4(Row, 68) = "0"
                            GETUFS4(Row, 69) = "0"
                            GETUFS4(Row, 70) = "0"
                            GETUFS4(Row, 71) = "0"
                            GETUFS4(Row, 72) = "0"
                            GETUFS4(Row, 73) = "0"
                            GETUFS4(Row, 74) = "0"
                            GETUFS4(Row, 75) = "0"
                            GETUFS4(Row, 76) = "0"
                            GETUFS4(Row, 77) = "0"
                            GETUFS4(Row, 78) = "0"
                            GETUFS4(Row, 79) = "0"
                            GETUFS4(Row, 80) = "0"

                            GETUFS4(Row, 81) = "0"
                            GETUFS4(Row, 82) = "0"
                            GETUFS4(Row, 83) = "0"
                            GETUFS4(Row, 84) = "0"
                            GETUFS4(Row, 85) = "0"
                            GETUFS4(Row, 86) = "0"
                            GETUFS4(Row, 87) = "0"
                            GETUFS4(Row, 88) = "0"
                            GETUFS4(Row, 89) = "0"
                            GETUFS4(Row, 90) = "0"
                            GETUFS4(Row, 91) = "0"
                            GETUFS4(Row, 92) = "0"
                            GETUFS4(Row, 93) = "0"
                            GETUFS4(Row, 94) = "0"
                            GETUFS4(Row, 95) = "0"

                            GETUFS4(Row, 96) = "0"
                            GETUFS4(Row, 97) = "0"
                            GETUFS4(Row, 98) = "0"
                            GETUFS4(Row, 99) = "0"
                            GETUFS4(Row, 100) = "0"
                            GETUFS4(Row, 101) = "0"

                            ' Row is advanced only after the whole row is written. After the loop
                            ' it equals the number of kept rows, and GETUFS4 rows from Row to
                            ' inBufCnt1 stay at their defaults.
                            Row += 1
                        End If
                    End If
                End If

            Next

        Catch ex As Exception
            ' The original exception is kept as InnerException. The prefix tells which builder
            ' failed, since all of them share the same filter code.
            Throw New Exception("DGFIS004" & " " & ex.Message, ex)
        End Try

        ' Reached only when nothing threw. Because the Catch always rethrows, the caller sees
        ' either True or an exception, never the initial False.
        DGFIS004 = True

        Return DGFIS004

    End Function

    ''' <summary>
    ''' Same selection and key layout as DGFIS004, still for 基軸区分 "01", but it fills GETUFS5 with a
    ''' narrower record. Zero slots run from 6 to 33, and the delete flag, run date and contract
    ''' number sit in 34, 35 and 36 instead of 106 to 108.
    ''' </summary>
    Public Function DGFIS005(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean

        Const 請求先区分 As String = "F "
        Const 基軸区分 As String = "01"

        Dim Row As Integer = 0

        ' Discards the previous GETUFS5 contents on every call. Rows 0 to inBufCnt1 match the loop
        ' range, so the packed Row index never goes out of bounds.
        ReDim GETUFS5(inBufCnt1, 260)

        DGFIS005 = False

        Try

            If g開始年月 = "" Then
            End If
            If g終了年月 = "" Then
            End If
            For r As Integer = 0 To inBufCnt1

                If 請求先区分 = SRTWK(r, 4) Then     '請求先区分
                    If 基軸区分 = SRTWK(r, 5) Then    '基軸区分
                        If DSPFLG(SRTWK, r) Then  '表示対象かどうか
                            ' Same text-order period check as DGFIS004. Column 30 and both bounds
                            ' must share one layout for the filter to follow dates.
                            If (SRTWK(r, 30) < g開始年月 Or SRTWK(r, 30) > g終了年月) Then
                                Continue For
                            End If
                            '------------------------------:
                            'GETWKにあり　SRTWKにあり　DSPFLG=True：
                            'GETWKにあり　SRTWKにあり　DSPFLG=False
                            '------------------------------:
                            Dim dt As DateTime = CType(SRTWK(r, 29), DateTime)
                            Dim dt2 As DateTime = CType(SRTWK(r, 30), DateTime)
                            'レコードの場所指定
                            GETUFS5(Row, 0) = SRTWK(r, 29)
                            ' Columns 0 and 1 keep the raw SRTWK date texts. A column 29 or 30
                            ' value that cannot convert to DateTime has already thrown on the
                            ' lines above.
                            GETUFS5(Row, 1) = SRTWK(r, 30)
                            GETUFS5(Row, 2) = Integer.Parse(SRTWK(r, 2)).ToString("00").ToString
                            GETUFS5(Row, 3) = Integer.Parse(SRTWK(r, 3)).ToString("000").ToString
                            ' Same key rule as GETUFS4 column 5: year of column 29, yyyyMM of
                            ' column 30, raw columns 2 and 3, then "00".
                            GETUFS5(Row, 5) = dt.ToString("yyyy").ToString & dt2.ToString("yyyyMM").ToString & SRTWK(r, 2) & SRTWK(r, 3) & "00"
                            GETUFS5(Row, 4) = "0"       '新車起票区分
                            ' Column 34 is set here and is outside the zero-fill run below (6 to
                            ' 33), so it keeps "0" as the delete flag.
                            GETUFS5(Row, 34) = "0"       '削除フラグ
                            GETUFS5(Row, 35) = Date.Today
                            ' Blank contract text gives "", otherwise the trimmed text prefixed by
                            ' "20", as in GETUFS4 column 108.
                            GETUFS5(Row, 36) = IIf(SRTWK(r, 7).Trim <> "", "20" & SRTWK(r, 7).Trim, "") '契約№

                            '月度ごとに1レコードを作ろう
                            GETUFS5(Row, 6) = "0"
                            ' With column 6 above, every column from 6 through 33 becomes "0".
                            ' Columns after 36 keep their ReDim default.
                            GETUFS5(Row, 7) = "0"
                            GETUFS5(Row, 8) = "0"
                            GETUFS5(Row, 9) = "0"
                            GETUFS5(Row, 10) = "0"
                            GETUFS5(Row, 11) = "0"
                            GETUFS5(Row, 12) = "0"
                            GETUFS5(Row, 13) = "0"
                            GETUFS5(Row, 14) = "0"
                            GETUFS5(Row, 15) = "0"
                            GETUFS5(Row, 16) = "0"
                            GETUFS5(Row, 17) = "0"
                            GETUFS5(Row, 18) = "0"
                            GETUFS5(Row, 19) = "0"
                            GETUFS5(Row, 20) = "0"
                            GETUFS5(Row, 21) = "0"
                            GETUFS5(Row, 22) = "0"
                            GETUFS5(Row, 23) = "0"
                            GETUFS5(Row, 24) = "0"
                            GETUFS5(Row, 25) = "0"
                            GETUFS5(Row, 26) = "0"
                            GETUFS5(Row, 27) = "0"
                            GETUFS5(Row, 28) = "0"

                            GETUFS5(Row, 29) = "0"
                            GETUFS5(Row, 30) = "0"
                            GETUFS5(Row, 31) = "0"
                            GETUFS5(Row, 32) = "0"
                            GETUFS5(Row, 33) = "0"

                            ' Row only advances for kept rows, so GETUFS5 is packed from 0 and its
                            ' tail rows stay empty.
                            Row += 1
                        End If
                    End If
                End If

            Next

        Catch ex As Exception
            ' Wraps any conversion or parse failure with the DGFIS005 prefix. Rows written before
            ' the failure stay in GETUFS5.
            Throw New Exception("DGFIS005" & " " & ex.Message, ex)
        End Try

        DGFIS005 = True

        Return DGFIS005

    End Function

    '基軸
    Public Function DGFIS01(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean

        Const 請求先区分 As String = "F "
        ' 基軸区分 "01" fills GETUFS columns 6 to 20. Each builder's band starts at 6 + 15 × (n − 1)
        ' for code n, so "01" starts at 6 and "06" at 81.
        Const 基軸区分 As String = "01"

        ' Overwritten for each kept SRTWK row by the result of HYOU_SEARCH_FPD, not counted up as
        ' in DGFIS004.
        Dim Row As Integer = 0
        ' Key names passed to HYOU_SEARCH_FPD to pick the GETUFS row. This list orders them NENDO,
        ' TCD, HCD, TUKI, while DGFIS02 to DGFIS06 use NENDO, TUKI, TCD, HCD.
        Dim KEYITEM() As String = New String() {
            "NENDO", '年度
            "TCD", '機番上２桁
            "HCD", '機種ｺｰﾄﾞ
            "TUKI" '月度
            }

        ' GETUFS is never allocated here. It must already have a row for every index
        ' HYOU_SEARCH_FPD can return and at least 96 columns, because DGFIS06 writes up to column
        ' 95.
        DGFIS01 = False

        Try

            ' One pass over all SRTWK rows. Several SRTWK rows may resolve to the same GETUFS row.
            For r As Integer = 0 To inBufCnt1

                If 請求先区分 = SRTWK(r, 4) Then     '請求先区分
                    If 基軸区分 = SRTWK(r, 5) Then    '基軸区分
                        If DSPFLG(SRTWK, r) Then  '表示対象かどうか
                            ' All three values are parsed as dates and reduced to yyyyMM text, so
                            ' the period check works at month level and ignores days. Column 30
                            ' "2023/05/31" with both bounds "2023/05/01" gives "202305" on every
                            ' side and is kept. An empty or unparsable bound or column 30 throws
                            ' FormatException, which the Catch wraps.
                            If (System.DateTime.Parse(SRTWK(r, 30)).ToString("yyyyMM").ToString < System.DateTime.Parse(g開始年月).ToString("yyyyMM").ToString) Or (System.DateTime.Parse(SRTWK(r, 30)).ToString("yyyyMM").ToString > System.DateTime.Parse(g終了年月).ToString("yyyyMM").ToString) Then
                                Continue For
                            End If
                            '------------------------------:
                            'GETWKにあり　SRTWKにあり　DSPFLG=True：
                            'GETWKにあり　SRTWKにあり　DSPFLG=False
                            '------------------------------:
                            'GETWKに存在しない場合
                            Row = HYOU_SEARCH_FPD("SRTWK", r, "GETUFS", KEYITEM)

                            'レコードの場所指定

                            GETUFS(Row, 6) = Long.Parse(SRTWK(r, 13)).ToString("000000000000").ToString
                            ' Each amount is parsed as Long and padded to twelve digits, so "1234"
                            ' becomes "000000001234". Longer values keep all their digits, and a
                            ' negative one keeps its minus sign ahead of the zeros. These are
                            ' plain assignments, so when two SRTWK rows map to one GETUFS row, the
                            ' later one overwrites the earlier.
                            GETUFS(Row, 7) = Long.Parse(SRTWK(r, 14)).ToString("000000000000").ToString
                            GETUFS(Row, 8) = Long.Parse(SRTWK(r, 15)).ToString("000000000000").ToString
                            GETUFS(Row, 9) = Long.Parse(SRTWK(r, 16)).ToString("000000000000").ToString
                            GETUFS(Row, 10) = Long.Parse(SRTWK(r, 17)).ToString("000000000000").ToString
                            GETUFS(Row, 11) = Long.Parse(SRTWK(r, 18)).ToString("000000000000").ToString
                            GETUFS(Row, 12) = Long.Parse(SRTWK(r, 19)).ToString("000000000000").ToString
                            GETUFS(Row, 13) = Long.Parse(SRTWK(r, 20)).ToString("000000000000").ToString
                            GETUFS(Row, 14) = Long.Parse(SRTWK(r, 21)).ToString("000000000000").ToString
                            GETUFS(Row, 15) = Long.Parse(SRTWK(r, 22)).ToString("000000000000").ToString
                            GETUFS(Row, 16) = Long.Parse(SRTWK(r, 23)).ToString("000000000000").ToString
                            GETUFS(Row, 17) = Long.Parse(SRTWK(r, 24)).ToString("000000000000").ToString
                            GETUFS(Row, 18) = Long.Parse(SRTWK(r, 25)).ToString("000000000000").ToString
                            GETUFS(Row, 19) = Long.Parse(SRTWK(r, 26)).ToString("000000000000").ToString
                            GETUFS(Row, 20) = Long.Parse(SRTWK(r, 27)).ToString("000000000000").ToString

                        End If
                    End If
                End If

            Next

        Catch ex As Exception
            ' Any parse or index failure reaches the caller with a DGFIS01 prefix. Bands already
            ' written for earlier rows stay in GETUFS.
            Throw New Exception("DGFIS01" & " " & ex.Message, ex)
        End Try

        DGFIS01 = True

        Return DGFIS01

    End Function
    '品種
    Public Function DGFIS02(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean

        Const 請求先区分 As String = "F "
        ' 基軸区分 "02" writes the band 6 + 15 × 1 = 21 through 35, next to the "01" band, so both can
        ' share one GETUFS row.
        Const 基軸区分 As String = "02"

        Dim Row As Integer = 0
        ' Same four key names as DGFIS03 to DGFIS06, in the same order, so all five pass one
        ' identical key list to HYOU_SEARCH_FPD.
        Dim KEYITEM() As String = New String() {
            "NENDO", '年度
            "TUKI", '月度
            "TCD", '機番上２桁
            "HCD" '機種ｺｰﾄﾞ
            }

        DGFIS02 = False

        Try

            For r As Integer = 0 To inBufCnt1

                If 請求先区分 = SRTWK(r, 4) Then     '請求先区分
                    If 基軸区分 = SRTWK(r, 5) Then    '基軸区分
                        If DSPFLG(SRTWK, r) Then  '表示対象かどうか
                            ' Same month-level check as DGFIS01. Bounds and column 30 must all
                            ' parse with DateTime.Parse, otherwise the row loop stops with an
                            ' exception.
                            If (System.DateTime.Parse(SRTWK(r, 30)).ToString("yyyyMM").ToString < System.DateTime.Parse(g開始年月).ToString("yyyyMM").ToString) Or (System.DateTime.Parse(SRTWK(r, 30)).ToString("yyyyMM").ToString > System.DateTime.Parse(g終了年月).ToString("yyyyMM").ToString) Then
                                Continue For
                            End If
                            '------------------------------:
                            'GETWKにあり　SRTWKにあり　DSPFLG=True：
                            'GETWKにあり　SRTWKにあり　DSPFLG=False
                            '------------------------------:
                            'GETWKに存在しない場合
                            Row = HYOU_SEARCH_FPD("SRTWK", r, "GETUFS", KEYITEM)

                            'レコードの場所指定

                            GETUFS(Row, 21) = Long.Parse(SRTWK(r, 13)).ToString("000000000000").ToString
                            ' SRTWK columns 13 to 27 map in order to GETUFS 21 to 35, one to one.
                            ' Column 13 lands in 21 on the line above, and column 27 in 35.
                            GETUFS(Row, 22) = Long.Parse(SRTWK(r, 14)).ToString("000000000000").ToString
                            GETUFS(Row, 23) = Long.Parse(SRTWK(r, 15)).ToString("000000000000").ToString
                            GETUFS(Row, 24) = Long.Parse(SRTWK(r, 16)).ToString("000000000000").ToString
                            GETUFS(Row, 25) = Long.Parse(SRTWK(r, 17)).ToString("000000000000").ToString
                            GETUFS(Row, 26) = Long.Parse(SRTWK(r, 18)).ToString("000000000000").ToString
                            GETUFS(Row, 27) = Long.Parse(SRTWK(r, 19)).ToString("000000000000").ToString
                            GETUFS(Row, 28) = Long.Parse(SRTWK(r, 20)).ToString("000000000000").ToString
                            GETUFS(Row, 29) = Long.Parse(SRTWK(r, 21)).ToString("000000000000").ToString
                            GETUFS(Row, 30) = Long.Parse(SRTWK(r, 22)).ToString("000000000000").ToString
                            GETUFS(Row, 31) = Long.Parse(SRTWK(r, 23)).ToString("000000000000").ToString
                            GETUFS(Row, 32) = Long.Parse(SRTWK(r, 24)).ToString("000000000000").ToString
                            GETUFS(Row, 33) = Long.Parse(SRTWK(r, 25)).ToString("000000000000").ToString
                            GETUFS(Row, 34) = Long.Parse(SRTWK(r, 26)).ToString("000000000000").ToString
                            GETUFS(Row, 35) = Long.Parse(SRTWK(r, 27)).ToString("000000000000").ToString

                        End If
                    End If
                End If

            Next

        Catch ex As Exception
            ' Failures are rethrown with the DGFIS02 prefix, and GETUFS keeps what was written
            ' before the failure.
            Throw New Exception("DGFIS02" & " " & ex.Message, ex)
        End Try

        DGFIS02 = True

        Return DGFIS02

    End Function

    '部品
    Public Function DGFIS03(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean

        Const 請求先区分 As String = "F "
        ' 基軸区分 "03" writes the band 6 + 15 × 2 = 36 through 50.
        Const 基軸区分 As String = "03"

        Dim Row As Integer = 0
        Dim KEYITEM() As String = New String() {
            "NENDO", '年度
            "TUKI", '月度
            "TCD", '機番上２桁
            "HCD" '機種ｺｰﾄﾞ
            }

        DGFIS03 = False

        Try

            For r As Integer = 0 To inBufCnt1

                If 請求先区分 = SRTWK(r, 4) Then     '請求先区分
                    If 基軸区分 = SRTWK(r, 5) Then    '基軸区分
                        If DSPFLG(SRTWK, r) Then  '表示対象かどうか
                            ' Keeps rows whose column 30 month lies from the start month to the
                            ' end month inclusive. Equal yyyyMM text on either side still passes.
                            If (System.DateTime.Parse(SRTWK(r, 30)).ToString("yyyyMM").ToString < System.DateTime.Parse(g開始年月).ToString("yyyyMM").ToString) Or (System.DateTime.Parse(SRTWK(r, 30)).ToString("yyyyMM").ToString > System.DateTime.Parse(g終了年月).ToString("yyyyMM").ToString) Then
                                Continue For
                            End If
                            '------------------------------:
                            'GETWKにあり　SRTWKにあり　DSPFLG=True：
                            'GETWKにあり　SRTWKにあり　DSPFLG=False
                            '------------------------------:
                            'GETWKに存在しない場合
                            Row = HYOU_SEARCH_FPD("SRTWK", r, "GETUFS", KEYITEM)

                            'レコードの場所指定

                            GETUFS(Row, 36) = Long.Parse(SRTWK(r, 13)).ToString("000000000000").ToString
                            ' Column 13 went to 36 above. From here, columns 14 to 27 fill 37 to
                            ' 50, each as twelve-digit zero-padded text.
                            GETUFS(Row, 37) = Long.Parse(SRTWK(r, 14)).ToString("000000000000").ToString
                            GETUFS(Row, 38) = Long.Parse(SRTWK(r, 15)).ToString("000000000000").ToString
                            GETUFS(Row, 39) = Long.Parse(SRTWK(r, 16)).ToString("000000000000").ToString
                            GETUFS(Row, 40) = Long.Parse(SRTWK(r, 17)).ToString("000000000000").ToString
                            GETUFS(Row, 41) = Long.Parse(SRTWK(r, 18)).ToString("000000000000").ToString
                            GETUFS(Row, 42) = Long.Parse(SRTWK(r, 19)).ToString("000000000000").ToString
                            GETUFS(Row, 43) = Long.Parse(SRTWK(r, 20)).ToString("000000000000").ToString
                            GETUFS(Row, 44) = Long.Parse(SRTWK(r, 21)).ToString("000000000000").ToString
                            GETUFS(Row, 45) = Long.Parse(SRTWK(r, 22)).ToString("000000000000").ToString
                            GETUFS(Row, 46) = Long.Parse(SRTWK(r, 23)).ToString("000000000000").ToString
                            GETUFS(Row, 47) = Long.Parse(SRTWK(r, 24)).ToString("000000000000").ToString
                            GETUFS(Row, 48) = Long.Parse(SRTWK(r, 25)).ToString("000000000000").ToString
                            GETUFS(Row, 49) = Long.Parse(SRTWK(r, 26)).ToString("000000000000").ToString
                            GETUFS(Row, 50) = Long.Parse(SRTWK(r, 27)).ToString("000000000000").ToString

                        End If
                    End If
                End If

            Next

        Catch ex As Exception
            ' Rethrown with the DGFIS03 prefix. A Long.Parse failure on one amount leaves the
            ' earlier columns of that same row already overwritten.
            Throw New Exception("DGFIS03" & " " & ex.Message, ex)
        End Try

        DGFIS03 = True

        Return DGFIS03

    End Function

    '溶接部品
    Public Function DGFIS04(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean

        Const 請求先区分 As String = "F "
        ' 基軸区分 "04" writes the band 6 + 15 × 3 = 51 through 65.
        Const 基軸区分 As String = "04"

        Dim Row As Integer = 0
        Dim KEYITEM() As String = New String() {
            "NENDO", '年度
            "TUKI", '月度
            "TCD", '機番上２桁
            "HCD" '機種ｺｰﾄﾞ
            }

        DGFIS04 = False

        Try

            For r As Integer = 0 To inBufCnt1

                If 請求先区分 = SRTWK(r, 4) Then     '請求先区分
                    If 基軸区分 = SRTWK(r, 5) Then    '基軸区分
                        If DSPFLG(SRTWK, r) Then  '表示対象かどうか
                            ' Month-level period filter, identical to the other band builders, so
                            ' the same parse rules apply to both bounds.
                            If (System.DateTime.Parse(SRTWK(r, 30)).ToString("yyyyMM").ToString < System.DateTime.Parse(g開始年月).ToString("yyyyMM").ToString) Or (System.DateTime.Parse(SRTWK(r, 30)).ToString("yyyyMM").ToString > System.DateTime.Parse(g終了年月).ToString("yyyyMM").ToString) Then
                                Continue For
                            End If
                            '------------------------------:
                            'GETWKにあり　SRTWKにあり　DSPFLG=True：
                            'GETWKにあり　SRTWKにあり　DSPFLG=False
                            '------------------------------:
                            'GETWKに存在しない場合
                            Row = HYOU_SEARCH_FPD("SRTWK", r, "GETUFS", KEYITEM)

                            'レコードの場所指定

                            GETUFS(Row, 51) = Long.Parse(SRTWK(r, 13)).ToString("000000000000").ToString
                            ' Column 13 went to 51 above. Columns 14 to 27 fill 52 to 65 in order,
                            ' and a blank amount makes Long.Parse throw.
                            GETUFS(Row, 52) = Long.Parse(SRTWK(r, 14)).ToString("000000000000").ToString
                            GETUFS(Row, 53) = Long.Parse(SRTWK(r, 15)).ToString("000000000000").ToString
                            GETUFS(Row, 54) = Long.Parse(SRTWK(r, 16)).ToString("000000000000").ToString
                            GETUFS(Row, 55) = Long.Parse(SRTWK(r, 17)).ToString("000000000000").ToString
                            GETUFS(Row, 56) = Long.Parse(SRTWK(r, 18)).ToString("000000000000").ToString
                            GETUFS(Row, 57) = Long.Parse(SRTWK(r, 19)).ToString("000000000000").ToString
                            GETUFS(Row, 58) = Long.Parse(SRTWK(r, 20)).ToString("000000000000").ToString
                            GETUFS(Row, 59) = Long.Parse(SRTWK(r, 21)).ToString("000000000000").ToString
                            GETUFS(Row, 60) = Long.Parse(SRTWK(r, 22)).ToString("000000000000").ToString
                            GETUFS(Row, 61) = Long.Parse(SRTWK(r, 23)).ToString("000000000000").ToString
                            GETUFS(Row, 62) = Long.Parse(SRTWK(r, 24)).ToString("000000000000").ToString
                            GETUFS(Row, 63) = Long.Parse(SRTWK(r, 25)).ToString("000000000000").ToString
                            GETUFS(Row, 64) = Long.Parse(SRTWK(r, 26)).ToString("000000000000").ToString
                            GETUFS(Row, 65) = Long.Parse(SRTWK(r, 27)).ToString("000000000000").ToString

                        End If
                    End If
                End If

            Next

        Catch ex As Exception
            ' Rethrown with the DGFIS04 prefix, keeping the original as InnerException.
            Throw New Exception("DGFIS04" & " " & ex.Message, ex)
        End Try

        DGFIS04 = True

        Return DGFIS04

    End Function

    '基軸　旧
    Public Function DGFIS05(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean

        Const 請求先区分 As String = "F "
        ' 基軸区分 "05" writes the band 6 + 15 × 4 = 66 through 80.
        Const 基軸区分 As String = "05"

        Dim Row As Integer = 0
        Dim KEYITEM() As String = New String() {
            "NENDO", '年度
            "TUKI", '月度
            "TCD", '機番上２桁
            "HCD" '機種ｺｰﾄﾞ
            }

        DGFIS05 = False

        Try

            For r As Integer = 0 To inBufCnt1

                If 請求先区分 = SRTWK(r, 4) Then     '請求先区分
                    If 基軸区分 = SRTWK(r, 5) Then    '基軸区分
                        If DSPFLG(SRTWK, r) Then  '表示対象かどうか
                            ' Keeps rows whose column 30 month is within the inclusive start and
                            ' end months. Unparsable text in any of the three values ends the pass
                            ' with an exception.
                            If (System.DateTime.Parse(SRTWK(r, 30)).ToString("yyyyMM").ToString < System.DateTime.Parse(g開始年月).ToString("yyyyMM").ToString) Or (System.DateTime.Parse(SRTWK(r, 30)).ToString("yyyyMM").ToString > System.DateTime.Parse(g終了年月).ToString("yyyyMM").ToString) Then
                                Continue For
                            End If
                            '------------------------------:
                            'GETWKにあり　SRTWKにあり　DSPFLG=True：
                            'GETWKにあり　SRTWKにあり　DSPFLG=False
                            '------------------------------:
                            'GETWKに存在しない場合
                            Row = HYOU_SEARCH_FPD("SRTWK", r, "GETUFS", KEYITEM)

                            'レコードの場所指定

                            GETUFS(Row, 66) = Long.Parse(SRTWK(r, 13)).ToString("000000000000").ToString
                            ' Column 13 went to 66 above. Columns 14 to 27 fill 67 to 80,
                            ' overwriting whatever that GETUFS row held there.
                            GETUFS(Row, 67) = Long.Parse(SRTWK(r, 14)).ToString("000000000000").ToString
                            GETUFS(Row, 68) = Long.Parse(SRTWK(r, 15)).ToString("000000000000").ToString
                            GETUFS(Row, 69) = Long.Parse(SRTWK(r, 16)).ToString("000000000000").ToString
                            GETUFS(Row, 70) = Long.Parse(SRTWK(r, 17)).ToString("000000000000").ToString
                            GETUFS(Row, 71) = Long.Parse(SRTWK(r, 18)).ToString("000000000000").ToString
                            GETUFS(Row, 72) = Long.Parse(SRTWK(r, 19)).ToString("000000000000").ToString
                            GETUFS(Row, 73) = Long.Parse(SRTWK(r, 20)).ToString("000000000000").ToString
                            GETUFS(Row, 74) = Long.Parse(SRTWK(r, 21)).ToString("000000000000").ToString
                            GETUFS(Row, 75) = Long.Parse(SRTWK(r, 22)).ToString("000000000000").ToString
                            GETUFS(Row, 76) = Long.Parse(SRTWK(r, 23)).ToString("000000000000").ToString
                            GETUFS(Row, 77) = Long.Parse(SRTWK(r, 24)).ToString("000000000000").ToString
                            GETUFS(Row, 78) = Long.Parse(SRTWK(r, 25)).ToString("000000000000").ToString
                            GETUFS(Row, 79) = Long.Parse(SRTWK(r, 26)).ToString("000000000000").ToString
                            GETUFS(Row, 80) = Long.Parse(SRTWK(r, 27)).ToString("000000000000").ToString

                        End If
                    End If
                End If

            Next

        Catch ex As Exception
            ' Rethrown with the DGFIS05 prefix after any failure in the loop.
            Throw New Exception("DGFIS05" & " " & ex.Message, ex)
        End Try

        DGFIS05 = True

        Return DGFIS05

    End Function

    '品種　旧
    Public Function DGFIS06(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean

        Const 請求先区分 As String = "F "
        ' 基軸区分 "06" writes the last band, 6 + 15 × 5 = 81 through 95, the highest GETUFS column
        ' any of these builders touch.
        Const 基軸区分 As String = "06"

        Dim Row As Integer = 0
        Dim KEYITEM() As String = New String() {
            "NENDO", '年度
            "TUKI", '月度
            "TCD", '機番上２桁
            "HCD" '機種ｺｰﾄﾞ
            }

        DGFIS06 = False

        Try

            For r As Integer = 0 To inBufCnt1

                If 請求先区分 = SRTWK(r, 4) Then     '請求先区分
                    If 基軸区分 = SRTWK(r, 5) Then    '基軸区分
                        If DSPFLG(SRTWK, r) Then  '表示対象かどうか
                            ' Same inclusive month-level filter as the other band builders. Days
                            ' within the month do not affect selection.
                            If (System.DateTime.Parse(SRTWK(r, 30)).ToString("yyyyMM").ToString < System.DateTime.Parse(g開始年月).ToString("yyyyMM").ToString) Or (System.DateTime.Parse(SRTWK(r, 30)).ToString("yyyyMM").ToString > System.DateTime.Parse(g終了年月).ToString("yyyyMM").ToString) Then
                                Continue For
                            End If
                            '------------------------------:
                            'GETWKにあり　SRTWKにあり　DSPFLG=True：
                            'GETWKにあり　SRTWKにあり　DSPFLG=False
                            '------------------------------:
                            'GETWKに存在しない場合
                            Row = HYOU_SEARCH_FPD("SRTWK", r, "GETUFS", KEYITEM)

                            'レコードの場所指定

                            GETUFS(Row, 81) = Long.Parse(SRTWK(r, 13)).ToString("000000000000").ToString
                            ' Column 13 went to 81 above. Columns 14 to 27 fill 82 to 95, and the
                            ' later of two SRTWK rows sharing a GETUFS row wins.
                            GETUFS(Row, 82) = Long.Parse(SRTWK(r, 14)).ToString("000000000000").ToString
                            GETUFS(Row, 83) = Long.Parse(SRTWK(r, 15)).ToString("000000000000").ToString
                            GETUFS(Row, 84) = Long.Parse(SRTWK(r, 16)).ToString("000000000000").ToString
                            GETUFS(Row, 85) = Long.Parse(SRTWK(r, 17)).ToString("000000000000").ToString
                            GETUFS(Row, 86) = Long.Parse(SRTWK(r, 18)).ToString("000000000000").ToString
                            GETUFS(Row, 87) = Long.Parse(SRTWK(r, 19)).ToString("000000000000").ToString
                            GETUFS(Row, 88) = Long.Parse(SRTWK(r, 20)).ToString("000000000000").ToString
                            GETUFS(Row, 89) = Long.Parse(SRTWK(r, 21)).ToString("000000000000").ToString
                            GETUFS(Row, 90) = Long.Parse(SRTWK(r, 22)).ToString("000000000000").ToString
                            GETUFS(Row, 91) = Long.Parse(SRTWK(r, 23)).ToString("000000000000").ToString
                            GETUFS(Row, 92) = Long.Parse(SRTWK(r, 24)).ToString("000000000000").ToString
                            GETUFS(Row, 93) = Long.Parse(SRTWK(r, 25)).ToString("000000000000").ToString
                            GETUFS(Row, 94) = Long.Parse(SRTWK(r, 26)).ToString("000000000000").ToString
                            GETUFS(Row, 95) = Long.Parse(SRTWK(r, 27)).ToString("000000000000").ToString

                        End If
                    End If
                End If

            Next

        Catch ex As Exception
            ' Rethrown with the DGFIS06 prefix. GETUFS keeps any bands written before the failure.
            Throw New Exception("DGFIS06" & " " & ex.Message, ex)
        End Try

        DGFIS06 = True

        Return DGFIS06

    End Function
End Class
End Namespace
