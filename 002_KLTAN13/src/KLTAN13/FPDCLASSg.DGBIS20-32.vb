' Copies monthly figures from the SRTWK work table into the GETUBS2 table for five item codes of
' record type "B ", with one method per code. Each method scans SRTWK and keeps rows that match
' its type and code, pass DSPFLG, and have a column 30 month inside the requested range. For each
' kept row it asks HYOU_SEARCH_FPD for the GETUBS2 row to fill, then writes 12-digit zero-padded
' numbers into that method's own block of columns. The blocks (52-54 with 58-65, 66-80, 81-92,
' 93-96, 97-99) do not overlap, so these methods can run in any order without overwriting one
' another.
Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Fills GETUBS2 columns 52-54 from SRTWK columns 13-15 and columns 58-65 from SRTWK columns
    ''' 20-27, leaving columns 55-57 as they are. Returns True whenever it finishes, because any
    ''' failure is rethrown rather than returned as False.
    ''' </summary>
    Public Function DGBIS20(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        'ＥＧ：新規取得
        Dim TYP As String = "B "
        Dim KMK As String = "20"
        Dim i As Integer = 0
        ' Key names passed to HYOU_SEARCH_FPD with each matching row; all five methods pass the
        ' same four names.
        Dim PRW() As String = {"NENDO", "TUKI", "TCD", "HCD"}

        DGBIS20 = False

        Try
            ' inBufCnt1 is treated as the last row index to process, inclusive, not as a row
            ' count.
            For row As Integer = 0 To inBufCnt1
                ' Column 4 is compared with "B " including its trailing space, and column 5 with
                ' the two-character code, so both must match exactly as stored.
                If TYP = SRTWK(row, 4) AndAlso KMK = SRTWK(row, 5) Then
                    ' Rows that pass DSPFLG are then limited by month. Column 30 and both bounds
                    ' are parsed as dates with the current culture and reduced to yyyyMM text,
                    ' which compares correctly as a string because it has a fixed width. Both ends
                    ' are inclusive: with bounds 2019/04/01 and 2020/03/31, a row dated 2019/12/15
                    ' gives 201912 and is kept, while 2020/04/01 gives 202004 and is skipped. An
                    ' unparsable date throws and ends the scan.
                    If DSPFLG(SRTWK, row) Then
                        '2020.01.14 期間指定で情報を取得できるように改善
                        If Not (System.DateTime.Parse(SRTWK(row, 30)).ToString("yyyyMM").ToString < System.DateTime.Parse(g開始年月).ToString("yyyyMM").ToString Or System.DateTime.Parse(SRTWK(row, 30)).ToString("yyyyMM").ToString > System.DateTime.Parse(g終了年月).ToString("yyyyMM").ToString) Then
                            ' The returned index selects the GETUBS2 row that receives this row's
                            ' values. If several SRTWK rows yield the same index, the last one in
                            ' scan order wins for each column written.
                            i = HYOU_SEARCH_FPD("SRTWK", row, "GETUBS2", PRW)
                            ' Each value goes through Long.Parse and back to text padded to 12
                            ' digits, so "1234" is stored as "000000001234"; an empty or
                            ' non-numeric cell throws.
                            GETUBS2(i, 52) = Long.Parse(SRTWK(row, 13)).ToString("000000000000").ToString
                            GETUBS2(i, 53) = Long.Parse(SRTWK(row, 14)).ToString("000000000000").ToString
                            GETUBS2(i, 54) = Long.Parse(SRTWK(row, 15)).ToString("000000000000").ToString
                            ' Columns 58-65 are copied only when column 0 of the target row is at
                            ' or after "2018/01/01" by string comparison; otherwise 0 is stored,
                            ' so "2017/12/01" yields 0. IIf evaluates both branches, so Long.Parse
                            ' still runs on columns 20-27 for earlier rows and can throw there.
                            GETUBS2(i, 58) = IIf(GETUBS2(i, 0) >= "2018/01/01", Long.Parse(SRTWK(row, 20)).ToString("000000000000").ToString, 0)
                            GETUBS2(i, 59) = IIf(GETUBS2(i, 0) >= "2018/01/01", Long.Parse(SRTWK(row, 21)).ToString("000000000000").ToString, 0)
                            GETUBS2(i, 60) = IIf(GETUBS2(i, 0) >= "2018/01/01", Long.Parse(SRTWK(row, 22)).ToString("000000000000").ToString, 0)

                            GETUBS2(i, 61) = IIf(GETUBS2(i, 0) >= "2018/01/01", Long.Parse(SRTWK(row, 23)).ToString("000000000000").ToString, 0)
                            GETUBS2(i, 62) = IIf(GETUBS2(i, 0) >= "2018/01/01", Long.Parse(SRTWK(row, 24)).ToString("000000000000").ToString, 0)

                            GETUBS2(i, 63) = IIf(GETUBS2(i, 0) >= "2018/01/01", Long.Parse(SRTWK(row, 25)).ToString("000000000000").ToString, 0)
                            GETUBS2(i, 64) = IIf(GETUBS2(i, 0) >= "2018/01/01", Long.Parse(SRTWK(row, 26)).ToString("000000000000").ToString, 0)
                            GETUBS2(i, 65) = IIf(GETUBS2(i, 0) >= "2018/01/01", Long.Parse(SRTWK(row, 27)).ToString("000000000000").ToString, 0)

                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original exception as
            ' InnerException, so the caller can tell which item code failed.
            Throw New Exception("DGBIS20 " & ex.Message, ex)
        End Try
        DGBIS20 = True
    End Function

    ''' <summary>
    ''' Fills GETUBS2 columns 66-80 from SRTWK columns 13-27 one to one, with no date condition on
    ''' the target row.
    ''' </summary>
    Public Function DGBIS21(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        'ＥＧ：新規取得
        Dim TYP As String = "B "
        Dim KMK As String = "21"
        Dim i As Integer = 0
        Dim PRW() As String = {"NENDO", "TUKI", "TCD", "HCD"}

        DGBIS21 = False

        Try
            For row As Integer = 0 To inBufCnt1
                If TYP = SRTWK(row, 4) AndAlso KMK = SRTWK(row, 5) Then
                    If DSPFLG(SRTWK, row) Then
                        '2020.01.14 期間指定で情報を取得できるように改善
                        If Not (System.DateTime.Parse(SRTWK(row, 30)).ToString("yyyyMM").ToString < System.DateTime.Parse(g開始年月).ToString("yyyyMM").ToString Or System.DateTime.Parse(SRTWK(row, 30)).ToString("yyyyMM").ToString > System.DateTime.Parse(g終了年月).ToString("yyyyMM").ToString) Then
                            i = HYOU_SEARCH_FPD("SRTWK", row, "GETUBS2", PRW)
                            GETUBS2(i, 66) = Long.Parse(SRTWK(row, 13)).ToString("000000000000").ToString
                            GETUBS2(i, 67) = Long.Parse(SRTWK(row, 14)).ToString("000000000000").ToString
                            GETUBS2(i, 68) = Long.Parse(SRTWK(row, 15)).ToString("000000000000").ToString
                            GETUBS2(i, 69) = Long.Parse(SRTWK(row, 16)).ToString("000000000000").ToString
                            GETUBS2(i, 70) = Long.Parse(SRTWK(row, 17)).ToString("000000000000").ToString
                            GETUBS2(i, 71) = Long.Parse(SRTWK(row, 18)).ToString("000000000000").ToString
                            GETUBS2(i, 72) = Long.Parse(SRTWK(row, 19)).ToString("000000000000").ToString
                            GETUBS2(i, 73) = Long.Parse(SRTWK(row, 20)).ToString("000000000000").ToString
                            GETUBS2(i, 74) = Long.Parse(SRTWK(row, 21)).ToString("000000000000").ToString

                            GETUBS2(i, 75) = Long.Parse(SRTWK(row, 22)).ToString("000000000000").ToString
                            GETUBS2(i, 76) = Long.Parse(SRTWK(row, 23)).ToString("000000000000").ToString
                            GETUBS2(i, 77) = Long.Parse(SRTWK(row, 24)).ToString("000000000000").ToString
                            GETUBS2(i, 78) = Long.Parse(SRTWK(row, 25)).ToString("000000000000").ToString
                            GETUBS2(i, 79) = Long.Parse(SRTWK(row, 26)).ToString("000000000000").ToString
                            GETUBS2(i, 80) = Long.Parse(SRTWK(row, 27)).ToString("000000000000").ToString
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            Throw New Exception("DGBIS21 " & ex.Message, ex)
        End Try
        DGBIS21 = True
    End Function

    ''' <summary>
    ''' Fills GETUBS2 columns 81-88 from SRTWK columns 13-20, then column 89 from 22, column 90 from
    ''' 25, and columns 91-92 from 26-27; SRTWK columns 21, 23 and 24 are not copied.
    ''' </summary>
    Public Function DGBIS22(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        'ＥＧ：新規取得
        Dim TYP As String = "B "
        Dim KMK As String = "22"
        Dim i As Integer = 0
        Dim PRW() As String = {"NENDO", "TUKI", "TCD", "HCD"}

        DGBIS22 = False

        Try
            For row As Integer = 0 To inBufCnt1
                If TYP = SRTWK(row, 4) AndAlso KMK = SRTWK(row, 5) Then
                    If DSPFLG(SRTWK, row) Then
                        '2020.01.14 期間指定で情報を取得できるように改善
                        If Not (System.DateTime.Parse(SRTWK(row, 30)).ToString("yyyyMM").ToString < System.DateTime.Parse(g開始年月).ToString("yyyyMM").ToString Or System.DateTime.Parse(SRTWK(row, 30)).ToString("yyyyMM").ToString > System.DateTime.Parse(g終了年月).ToString("yyyyMM").ToString) Then
                            i = HYOU_SEARCH_FPD("SRTWK", row, "GETUBS2", PRW)
                            GETUBS2(i, 81) = Long.Parse(SRTWK(row, 13)).ToString("000000000000").ToString
                            GETUBS2(i, 82) = Long.Parse(SRTWK(row, 14)).ToString("000000000000").ToString
                            GETUBS2(i, 83) = Long.Parse(SRTWK(row, 15)).ToString("000000000000").ToString
                            GETUBS2(i, 84) = Long.Parse(SRTWK(row, 16)).ToString("000000000000").ToString
                            GETUBS2(i, 85) = Long.Parse(SRTWK(row, 17)).ToString("000000000000").ToString
                            GETUBS2(i, 86) = Long.Parse(SRTWK(row, 18)).ToString("000000000000").ToString
                            GETUBS2(i, 87) = Long.Parse(SRTWK(row, 19)).ToString("000000000000").ToString
                            GETUBS2(i, 88) = Long.Parse(SRTWK(row, 20)).ToString("000000000000").ToString

                            ' From here the source index no longer tracks the target index, so any
                            ' new column must be placed by its SRTWK position rather than by
                            ' counting on.
                            GETUBS2(i, 89) = Long.Parse(SRTWK(row, 22)).ToString("000000000000").ToString
                            GETUBS2(i, 90) = Long.Parse(SRTWK(row, 25)).ToString("000000000000").ToString

                            GETUBS2(i, 91) = Long.Parse(SRTWK(row, 26)).ToString("000000000000").ToString
                            GETUBS2(i, 92) = Long.Parse(SRTWK(row, 27)).ToString("000000000000").ToString
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            Throw New Exception("DGBIS22 " & ex.Message, ex)
        End Try
        DGBIS22 = True
    End Function

    ''' <summary>
    ''' Fills GETUBS2 columns 93-96 from SRTWK columns 13-16.
    ''' </summary>
    Public Function DGBIS23(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        'ＥＧ：新規取得
        Dim TYP As String = "B "
        Dim KMK As String = "23"
        Dim i As Integer = 0
        Dim PRW() As String = {"NENDO", "TUKI", "TCD", "HCD"}

        DGBIS23 = False

        Try
            For row As Integer = 0 To inBufCnt1
                If TYP = SRTWK(row, 4) AndAlso KMK = SRTWK(row, 5) Then
                    If DSPFLG(SRTWK, row) Then
                        '2020.01.14 期間指定で情報を取得できるように改善
                        If Not (System.DateTime.Parse(SRTWK(row, 30)).ToString("yyyyMM").ToString < System.DateTime.Parse(g開始年月).ToString("yyyyMM").ToString Or System.DateTime.Parse(SRTWK(row, 30)).ToString("yyyyMM").ToString > System.DateTime.Parse(g終了年月).ToString("yyyyMM").ToString) Then
                            i = HYOU_SEARCH_FPD("SRTWK", row, "GETUBS2", PRW)
                            GETUBS2(i, 93) = Long.Parse(SRTWK(row, 13)).ToString("000000000000").ToString
                            GETUBS2(i, 94) = Long.Parse(SRTWK(row, 14)).ToString("000000000000").ToString
                            GETUBS2(i, 95) = Long.Parse(SRTWK(row, 15)).ToString("000000000000").ToString
                            GETUBS2(i, 96) = Long.Parse(SRTWK(row, 16)).ToString("000000000000").ToString
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            Throw New Exception("DGBIS23 " & ex.Message, ex)
        End Try
        DGBIS23 = True
    End Function

    ''' <summary>
    ''' Fills GETUBS2 columns 97-99 from SRTWK columns 20-22, the highest block written by these
    ''' methods.
    ''' </summary>
    Public Function DGBIS32(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        'ＥＧ：新規取得
        '種:B,科目:32
        Dim TYP As String = "B "
        Dim KMK As String = "32"
        Dim i As Integer = 0
        Dim PRW() As String = {"NENDO", "TUKI", "TCD", "HCD"}

        DGBIS32 = False

        Try
            For row As Integer = 0 To inBufCnt1
                If TYP = SRTWK(row, 4) AndAlso KMK = SRTWK(row, 5) Then
                    If DSPFLG(SRTWK, row) Then
                        '2020.01.14 期間指定で情報を取得できるように改善
                        If Not (System.DateTime.Parse(SRTWK(row, 30)).ToString("yyyyMM").ToString < System.DateTime.Parse(g開始年月).ToString("yyyyMM").ToString Or System.DateTime.Parse(SRTWK(row, 30)).ToString("yyyyMM").ToString > System.DateTime.Parse(g終了年月).ToString("yyyyMM").ToString) Then
                            i = HYOU_SEARCH_FPD("SRTWK", row, "GETUBS2", PRW)
                            GETUBS2(i, 97) = Long.Parse(SRTWK(row, 20)).ToString("000000000000").ToString
                            GETUBS2(i, 98) = Long.Parse(SRTWK(row, 21)).ToString("000000000000").ToString
                            GETUBS2(i, 99) = Long.Parse(SRTWK(row, 22)).ToString("000000000000").ToString
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            Throw New Exception("DGBIS32 " & ex.Message, ex)
        End Try
        DGBIS32 = True
    End Function

End Class
End Namespace
