' Builds three row-aligned result tables, GETUCS, GETUCS2 and GETUCS3, from the shared work table
' SRTWK, one function per table. Each function resizes its table to inBufCnt1+1 rows by 261
' columns and scans every SRTWK row. It keeps rows whose kind is "C ", whose detail is "01", whose
' DSPFLG is true and whose column 30 lies within the given bounds. For each kept row it writes a
' header, bookkeeping fields and zeroed amount columns into the next free output row, so matches
' are packed from row 0 and later rows stay unset. Each function returns True on completion and
' rethrows any failure with its own name prefixed to the message.
Namespace KLTAN13
Partial Public Class FPDCLASSg
    '
    '総資産取得
    Public Function DGCIS001(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        '
        Dim s科目種類 As String = "C " '科目種類
        Dim s科目詳細 As String = "01" '科目詳細
        ' Next free output row; it advances only on a match, so output rows have no gaps, and its
        ' final value is not returned.
        Dim iCnt As Integer = 0

        '
        ReDim GETUCS(inBufCnt1, 260)
        '
        DGCIS001 = False
        Try
            If g開始年月 <> "" Then
            End If

            If g終了年月 <> "" Then
            End If

            ' The scan runs up to inBufCnt1 inclusive, the same bound given to ReDim, so the
            ' output can never need more rows than the table has.
            For I As Integer = 0 To inBufCnt1
                ' Kind and detail are compared as exact text, so column 4 must carry the trailing
                ' space in "C ".
                If s科目種類 <> SRTWK(I, 4) Then ''科目種類
                    Continue For
                End If
                '
                If s科目詳細 <> SRTWK(I, 5) Then ''科目詳細
                    Continue For
                End If
                '
                If Not CBool(DSPFLG(SRTWK, I)) Then
                    Continue For
                End If
                '
                ''対象データ

                If SRTWK(I, 30) < g開始年月 Or SRTWK(I, 30) > g終了年月 Then
                    ' Column 30 is compared as text against both bounds, inclusive at each end, so
                    ' the bounds must use the column's format; for example "2024/03" passes for
                    ' bounds "2024/01" and "2024/12".
                    Continue For
                Else
                    ' Converting columns 29 and 30 to Date throws if either is not a date, and the
                    ' Catch rethrows it under this function's name.
                    Dim w開始年月 As Date = CType(SRTWK(I, 29), Date)
                    Dim w終了年月 As Date = CType(SRTWK(I, 30), Date)

                    '見出し

                    GETUCS(iCnt, 0) = SRTWK(I, 29)  ''開始年月
                    GETUCS(iCnt, 1) = SRTWK(I, 30)  ''終了年月
                    ' The codes are parsed as integers and zero-padded, so "5" becomes "05" here
                    ' and "005" for the second code; non-numeric text throws.
                    GETUCS(iCnt, 2) = Integer.Parse(SRTWK(I, 2)).ToString("00").ToString     ''科目コード1
                    GETUCS(iCnt, 3) = Integer.Parse(SRTWK(I, 3)).ToString("000").ToString     ''科目コード2
                    ' The key joins the start year, the end year and month, the raw unpadded code
                    ' columns and "00"; start 2023/04, end 2024/03 and codes "1" and "5" give
                    ' "20232024031500".
                    GETUCS(iCnt, 5) = w開始年月.ToString("yyyy").ToString + w終了年月.ToString("yyyyMM").ToString + SRTWK(I, 2) + SRTWK(I, 3) + "00" ''キーコード
                    '金融除外ＦＬＧ
                    GETUCS(iCnt, 4) = "0"
                    '

                    ''-----
                    GETUCS(iCnt, 218) = "0"  ''伝票枚数1
                    ' Today's date carries no time part, so every row written in one call gets the
                    ' same value.
                    GETUCS(iCnt, 219) = System.DateTime.Today ''更新日付 
                    ' A non-blank column 7 is trimmed and prefixed with "20", so "2404" becomes
                    ' "202404"; a blank one stays empty.
                    GETUCS(iCnt, 220) = IIf(SRTWK(I, 7).Trim <> "", "20" + SRTWK(I, 7).Trim, "") ''伝票遡及年月

                    ' Zero-fills columns 6 to 208; columns 209 to 217 are not written.
                    For X As Integer = 0 To 202 Step 1
                        ' 税抜金額
                        GETUCS(iCnt, 6 + X) = "0"
                    Next
                    '
                    iCnt += 1
                    '
                End If
            Next
            '
        Catch ex As Exception
            ' The original exception is kept as the inner exception, so its cause and stack
            ' survive.
            Throw New Exception("DGCIS001 " & ex.Message, ex)
        End Try
        '
        DGCIS001 = True
        '
        '
    End Function
    '
    '売上高取得
    Public Function DGCIS002(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        '
        Dim s科目種類 As String = "C " '科目種類
        Dim s科目詳細 As String = "01" '科目詳細
        ' This is the same packing counter as in DGCIS001, but it fills GETUCS2.
        Dim iCnt As Integer = 0

        '
        ReDim GETUCS2(inBufCnt1, 260)
        '
        DGCIS002 = False
        Try
            If g開始年月 <> "" Then
            End If

            If g終了年月 <> "" Then
            End If

            For I As Integer = 0 To inBufCnt1
                If s科目種類 <> SRTWK(I, 4) Then ''科目種類
                    Continue For
                End If
                '
                If s科目詳細 <> SRTWK(I, 5) Then ''科目詳細
                    Continue For
                End If
                '
                If Not CBool(DSPFLG(SRTWK, I)) Then
                    Continue For
                End If
                '
                ''対象データ

                If SRTWK(I, 30) < g開始年月 Or SRTWK(I, 30) > g終了年月 Then
                    Continue For
                Else
                    Dim w開始年月 As Date = CType(SRTWK(I, 29), Date)
                    Dim w終了年月 As Date = CType(SRTWK(I, 30), Date)

                    '見出し

                    GETUCS2(iCnt, 0) = SRTWK(I, 29)  ''開始年月
                    GETUCS2(iCnt, 1) = SRTWK(I, 30)  ''終了年月
                    GETUCS2(iCnt, 2) = Integer.Parse(SRTWK(I, 2)).ToString("00").ToString     ''科目コード1
                    GETUCS2(iCnt, 3) = Integer.Parse(SRTWK(I, 3)).ToString("000").ToString     ''科目コード2
                    GETUCS2(iCnt, 5) = w開始年月.ToString("yyyy").ToString + w終了年月.ToString("yyyyMM").ToString + SRTWK(I, 2) + SRTWK(I, 3) + "00" ''キーコード
                    '金融除外ＦＬＧ
                    GETUCS2(iCnt, 4) = "0"
                    '

                    ''-----
                    GETUCS2(iCnt, 114) = "0"  ''伝票枚数2
                    ' In this table the count, date and retroactive month sit at columns 114 to
                    ' 116 rather than 218 to 220.
                    GETUCS2(iCnt, 115) = System.DateTime.Today ''更新日付 
                    GETUCS2(iCnt, 116) = IIf(SRTWK(I, 7).Trim <> "", "20" + SRTWK(I, 7).Trim, "") ''伝票遡及年月

                    ' Zero-fills columns 6 to 113, which reaches up to the count at column 114.
                    For X As Integer = 0 To 107 Step 1
                        ' 税抜金額
                        GETUCS2(iCnt, 6 + X) = "0"
                    Next
                    '
                    iCnt += 1
                    '
                End If
            Next
            '
        Catch ex As Exception
            Throw New Exception("DGCIS002 " & ex.Message, ex)
        End Try
        '
        DGCIS002 = True
        '
        '
    End Function
    '
    '経常利益取得
    Public Function DGCIS003(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        '
        Dim s科目種類 As String = "C " '科目種類
        Dim s科目詳細 As String = "01" '科目詳細
        ' The filters and layout match DGCIS002; only the target table, GETUCS3, differs.
        Dim iCnt As Integer = 0

        '
        ReDim GETUCS3(inBufCnt1, 260)
        '
        DGCIS003 = False
        Try
            If g開始年月 <> "" Then
            End If

            If g終了年月 <> "" Then
            End If

            For I As Integer = 0 To inBufCnt1
                If s科目種類 <> SRTWK(I, 4) Then ''科目種類
                    Continue For
                End If
                '
                If s科目詳細 <> SRTWK(I, 5) Then ''科目詳細
                    Continue For
                End If
                '
                If Not CBool(DSPFLG(SRTWK, I)) Then
                    Continue For
                End If
                '
                ''対象データ

                If SRTWK(I, 30) < g開始年月 Or SRTWK(I, 30) > g終了年月 Then
                    Continue For
                Else
                    Dim w開始年月 As Date = CType(SRTWK(I, 29), Date)
                    Dim w終了年月 As Date = CType(SRTWK(I, 30), Date)

                    '見出し

                    GETUCS3(iCnt, 0) = SRTWK(I, 29)  ''開始年月
                    GETUCS3(iCnt, 1) = SRTWK(I, 30)  ''終了年月
                    GETUCS3(iCnt, 2) = Integer.Parse(SRTWK(I, 2)).ToString("00").ToString     ''科目コード1
                    GETUCS3(iCnt, 3) = Integer.Parse(SRTWK(I, 3)).ToString("000").ToString     ''科目コード2
                    GETUCS3(iCnt, 5) = w開始年月.ToString("yyyy").ToString + w終了年月.ToString("yyyyMM").ToString + SRTWK(I, 2) + SRTWK(I, 3) + "00" ''キーコード
                    '金融除外ＦＬＧ
                    GETUCS3(iCnt, 4) = "0"
                    '

                    ''-----
                    GETUCS3(iCnt, 114) = "0"  ''伝票枚数3
                    GETUCS3(iCnt, 115) = System.DateTime.Today ''更新日付 
                    GETUCS3(iCnt, 116) = IIf(SRTWK(I, 7).Trim <> "", "20" + SRTWK(I, 7).Trim, "") ''伝票遡及年月

                    ' Zero-fills columns 6 to 113, the same span as in GETUCS2.
                    For X As Integer = 0 To 107 Step 1
                        ' 税抜金額
                        GETUCS3(iCnt, 6 + X) = "0"
                    Next
                    '
                    iCnt += 1
                    '
                End If
            Next
            '
        Catch ex As Exception
            ' The prefix tells callers which of the three builders failed.
            Throw New Exception("DGCIS003 " & ex.Message, ex)
        End Try
        '
        DGCIS003 = True
        '
        '
    End Function

End Class
End Namespace
