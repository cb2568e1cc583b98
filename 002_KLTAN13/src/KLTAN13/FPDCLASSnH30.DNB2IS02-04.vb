' Copies figures from selected SRTWK rows into matching NENB2S rows, with one function for each
' sub-code under "B2", and each function fills its own block of NENB2S columns. Each function
' scans SRTWK and keeps a row only if columns 4 and 5 match its codes, DSPFLG is true, and column
' 29 lies between the given start and end years. For each kept row it gets a target NENB2S row
' from HYOU_SEARCH_FPD using the keys NENDO, TCD, HCD and TUKI. It then parses source columns from
' 13 onward as Long and writes them as 12-digit zero-padded text. The column blocks do not
' overlap, so the three functions can run in any order without overwriting one another.
Imports System.Math
Imports iTextSharp

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Handles "02" rows, writing SRTWK columns 13–27 into NENB2S columns 21–35.
    ''' </summary>
    Function DNB2IS02(ByVal g開始年度 As String _
                    , ByVal g終了年度 As String) As Boolean
        Const PROC_NAME As String = "DNB2IS02"

        Dim jCD1 As String = "B2"
        Dim jCD2 As String = "02"
        Dim i1 As Integer = 0
        Dim NBKEY() As String = {"NENDO", "TCD", "HCD", "TUKI"}

        ' The function either reaches the final True or throws from the Catch, so a caller never
        ' sees this False returned.
        DNB2IS02 = False

        Try
            ' The upper bound is inclusive, so inBufCnt1 is used as the last row index read, not
            ' as a row count.
            For i As Integer = 0 To inBufCnt1
                If jCD1 = SRTWK(i, 4) AndAlso jCD2 = SRTWK(i, 5) AndAlso _
                   DSPFLG(SRTWK, i) = True Then

                    '開始年度より小さい場合の・・・
                    If SRTWK(i, 29) < g開始年度 Or SRTWK(i, 29) > g終了年度 Then
                        ' Both limits are inclusive: a row whose year equals the start or end year
                        ' is kept.
                        Continue For
                    End If
                    ' If two kept SRTWK rows give the same i1, the later row's values overwrite
                    ' the earlier row's in these columns.
                    i1 = HYOU_SEARCH_FPD("SRTWK", i, "NENB2S", NBKEY)

                    ' Long.Parse throws on empty or non-numeric text, which ends the whole scan
                    ' through the Catch. For example, "123" becomes "000000000123".
                    NENB2S(i1, 21) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")
                    NENB2S(i1, 22) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")
                    NENB2S(i1, 23) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")
                    NENB2S(i1, 24) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")
                    NENB2S(i1, 25) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")
                    NENB2S(i1, 26) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")
                    ' Dividing the padded string turns it back into a number, so columns 27–32 get
                    ' the value divided by 100 instead of padded text. For example, "12345"
                    ' becomes "000000012345" and then 123.45.
                    NENB2S(i1, 27) = Long.Parse(SRTWK(i, 19)).ToString("000000000000") / 100
                    NENB2S(i1, 28) = Long.Parse(SRTWK(i, 20)).ToString("000000000000") / 100
                    NENB2S(i1, 29) = Long.Parse(SRTWK(i, 21)).ToString("000000000000") / 100
                    NENB2S(i1, 30) = Long.Parse(SRTWK(i, 22)).ToString("000000000000") / 100
                    NENB2S(i1, 31) = Long.Parse(SRTWK(i, 23)).ToString("000000000000") / 100
                    NENB2S(i1, 32) = Long.Parse(SRTWK(i, 24)).ToString("000000000000") / 100
                    ' From column 33 onward the values are again plain padded copies.
                    NENB2S(i1, 33) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")
                    NENB2S(i1, 34) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")
                    NENB2S(i1, 35) = Long.Parse(SRTWK(i, 27)).ToString("000000000000")

                End If
            Next
        Catch ex As Exception
            ' The new message starts with the procedure name followed by a space and the original
            ' message, and the original exception is kept as the inner exception.
            Throw New Exception(PROC_NAME & " " & ex.Message, ex)
        End Try

        DNB2IS02 = True

    End Function

    ''' <summary>
    ''' Uses the same filter and lookup for "03" rows and copies SRTWK columns 13–27 into NENB2S
    ''' columns 36–50. All of them are padded text, with no division by 100.
    ''' </summary>
    Function DNB2IS03(ByVal g開始年度 As String _
                    , ByVal g終了年度 As String) As Boolean
        Const PROC_NAME As String = "DNB2IS03"

        Dim jCD1 As String = "B2"
        Dim jCD2 As String = "03"
        Dim i1 As Integer = 0
        Dim NBKEY() As String = {"NENDO", "TCD", "HCD", "TUKI"}

        DNB2IS03 = False

        Try
            For i As Integer = 0 To inBufCnt1
                If jCD1 = SRTWK(i, 4) AndAlso jCD2 = SRTWK(i, 5) AndAlso _
                   DSPFLG(SRTWK, i) = True Then

                    '開始年度より小さい場合の・・・
                    If SRTWK(i, 29) < g開始年度 Or SRTWK(i, 29) > g終了年度 Then
                        Continue For
                    End If
                    i1 = HYOU_SEARCH_FPD("SRTWK", i, "NENB2S", NBKEY)

                    NENB2S(i1, 36) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")
                    NENB2S(i1, 37) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")
                    NENB2S(i1, 38) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")
                    NENB2S(i1, 39) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")
                    NENB2S(i1, 40) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")
                    NENB2S(i1, 41) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")
                    NENB2S(i1, 42) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")
                    NENB2S(i1, 43) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")
                    NENB2S(i1, 44) = Long.Parse(SRTWK(i, 21)).ToString("000000000000")
                    NENB2S(i1, 45) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")
                    NENB2S(i1, 46) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")
                    NENB2S(i1, 47) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")
                    NENB2S(i1, 48) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")
                    NENB2S(i1, 49) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")
                    NENB2S(i1, 50) = Long.Parse(SRTWK(i, 27)).ToString("000000000000")

                End If
            Next
        Catch ex As Exception
            Throw New Exception(PROC_NAME & " " & ex.Message, ex)
        End Try

        DNB2IS03 = True

    End Function

    ''' <summary>
    ''' Uses the same filter and lookup for "04" rows but copies only SRTWK columns 13–26, into
    ''' NENB2S columns 51–64. Source column 27 is not read here.
    ''' </summary>
    Function DNB2IS04(ByVal g開始年度 As String _
                    , ByVal g終了年度 As String) As Boolean
        Const PROC_NAME As String = "DNB2IS04"

        Dim jCD1 As String = "B2"
        Dim jCD2 As String = "04"
        Dim i1 As Integer = 0
        Dim NBKEY() As String = {"NENDO", "TCD", "HCD", "TUKI"}

        DNB2IS04 = False

        Try
            For i As Integer = 0 To inBufCnt1
                If jCD1 = SRTWK(i, 4) AndAlso jCD2 = SRTWK(i, 5) AndAlso _
                   DSPFLG(SRTWK, i) = True Then

                    '開始年度より小さい場合の・・・
                    If SRTWK(i, 29) < g開始年度 Or SRTWK(i, 29) > g終了年度 Then
                        Continue For
                    End If
                    i1 = HYOU_SEARCH_FPD("SRTWK", i, "NENB2S", NBKEY)

                    NENB2S(i1, 51) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")
                    NENB2S(i1, 52) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")
                    NENB2S(i1, 53) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")
                    NENB2S(i1, 54) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")
                    NENB2S(i1, 55) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")
                    NENB2S(i1, 56) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")
                    NENB2S(i1, 57) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")
                    NENB2S(i1, 58) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")
                    NENB2S(i1, 59) = Long.Parse(SRTWK(i, 21)).ToString("000000000000")
                    NENB2S(i1, 60) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")
                    NENB2S(i1, 61) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")
                    NENB2S(i1, 62) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")
                    NENB2S(i1, 63) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")
                    NENB2S(i1, 64) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")

                End If
            Next
        Catch ex As Exception
            Throw New Exception(PROC_NAME & " " & ex.Message, ex)
        End Try

        DNB2IS04 = True

    End Function

End Class
End Namespace
