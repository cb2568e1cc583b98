' Copies amounts from sorted work rows into the GETUAS table, one method per item code "08" to
' "13". Each method scans SRTWK from index 0 through inBufCnt1 and keeps rows whose column 4 is "A
' ", whose column 5 is its code and which pass DSPFLG. It also drops rows whose column-30 month
' falls outside the given range. For each kept row, HYOU_SEARCH_FPD gives the GETUAS row number,
' and the method writes twelve-digit zero-padded amounts into its own block of GETUAS columns.
' These blocks don't overlap, so one method never overwrites another's output.
Imports System.Math
Imports System.Data.OleDb
Imports System.Data.SqlClient
Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Fills GETUAS columns 71 to 75. Columns 71 to 74 get a value only when the target row's
    ''' column 1 is at or after the 2000/04/01 cutoff; otherwise they get 0. Column 75 is always
    ''' filled.
    ''' </summary>
    Public Function DGAIS08(g開始年月 As String, g終了年月 As String) As Boolean
        ' The match is exact, so SRTWK column 4 must hold the trailing space too.
        Dim F科目 As String = "A "
        Dim C項目 As String = "08"
        Dim NO As Integer = 0
        ' These key column names go to HYOU_SEARCH_FPD, which uses them to find the GETUAS row
        ' that matches the SRTWK row.
        Dim KEY1(3) As String
        DGAIS08 = False
        Try
            KEY1(0) = "NENDO"
            KEY1(1) = "TUKI"
            KEY1(2) = "TCD"           '勘定科目CD
            KEY1(3) = "HCD"           '補助科目CD

            ' The upper bound is inclusive, so inBufCnt1 must be the last valid index, not the row
            ' count. If several rows resolve to the same GETUAS row, the later row overwrites the
            ' earlier one's values.
            For I As Integer = 0 To inBufCnt1
                If F科目 = SRTWK(I, 4) AndAlso
                                C項目 = SRTWK(I, 5) AndAlso
                                DSPFLG(SRTWK, I) Then

                    ' Both sides become six-digit "yyyyMM" text, so comparing them as text follows
                    ' calendar order. For example, a row dated 2023/03/15 gives "202303", which is
                    ' less than a start of "202304", so that row is skipped. Or does not
                    ' short-circuit, so every date is parsed, and a date that can't be parsed
                    ' throws.
                    If DateTime.Parse(SRTWK(I, 30)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString Or DateTime.Parse(SRTWK(I, 30)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString Then

                        Continue For
                    End If


                    ' The returned index is used directly as the GETUAS row for all writes below.
                    NO = HYOU_SEARCH_FPD("SRTWK", I, "GETUAS", KEY1)

                    ' The cutoff test compares text, so it follows date order only if column 1
                    ' holds zero-padded yyyy/MM/dd text. IIf evaluates both branches, so
                    ' Long.Parse runs even before the cutoff, and a non-numeric amount throws
                    ' either way. The else value is the number 0, not a padded string.
                    GETUAS(NO, 71) = IIf(GETUAS(NO, 1) >= "2000/04/01", Long.Parse(SRTWK(I, 17)).ToString("000000000000").ToString, 0)
                    GETUAS(NO, 72) = IIf(GETUAS(NO, 1) >= "2000/04/01", Long.Parse(SRTWK(I, 18)).ToString("000000000000").ToString, 0)
                    GETUAS(NO, 73) = IIf(GETUAS(NO, 1) >= "2000/04/01", Long.Parse(SRTWK(I, 19)).ToString("000000000000").ToString, 0)
                    GETUAS(NO, 74) = IIf(GETUAS(NO, 1) >= "2000/04/01", Long.Parse(SRTWK(I, 20)).ToString("000000000000").ToString, 0)
                    ' The format pads to twelve digits, so "1234" becomes "000000001234". A
                    ' negative amount keeps its minus sign in front, and a value longer than
                    ' twelve digits is not cut.
                    GETUAS(NO, 75) = Long.Parse(SRTWK(I, 27)).ToString("000000000000").ToString
                End If
            Next

        Catch ex As Exception
            ' Wraps the failure with the method name as a prefix and keeps the original as the
            ' inner exception. Callers therefore see an exception rather than a False result.
            Throw New Exception("DGAIS08 " & ex.Message, ex)
        End Try
        ' Reached only when every kept row was processed without an exception.
        DGAIS08 = True
    End Function

    ''' <summary>
    ''' Copies SRTWK columns 13 to 24 into GETUAS columns 76 to 87, one to one, with no date cutoff.
    ''' </summary>
    Public Function DGAIS09(g開始年月 As String, g終了年月 As String) As Boolean

        Dim F科目 As String = "A "
        Dim C項目 As String = "09"
        Dim NO As Integer = 0
        Dim KEY1(3) As String
        DGAIS09 = False
        Try
            KEY1(0) = "NENDO"
            KEY1(1) = "TUKI"
            KEY1(2) = "TCD"           '勘定科目CD
            KEY1(3) = "HCD"           '補助科目CD

            For I As Integer = 0 To inBufCnt1
                If F科目 = SRTWK(I, 4) AndAlso
                                C項目 = SRTWK(I, 5) AndAlso
                                DSPFLG(SRTWK, I) Then

                    If DateTime.Parse(SRTWK(I, 30)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString Or DateTime.Parse(SRTWK(I, 30)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString Then

                        Continue For
                    End If


                    NO = HYOU_SEARCH_FPD("SRTWK", I, "GETUAS", KEY1)
                    ' Any value that is empty or not a whole number makes Long.Parse throw, and
                    ' the whole method stops at that row.
                    GETUAS(NO, 76) = Long.Parse(SRTWK(I, 13)).ToString("000000000000").ToString
                    GETUAS(NO, 77) = Long.Parse(SRTWK(I, 14)).ToString("000000000000").ToString
                    GETUAS(NO, 78) = Long.Parse(SRTWK(I, 15)).ToString("000000000000").ToString
                    GETUAS(NO, 79) = Long.Parse(SRTWK(I, 16)).ToString("000000000000").ToString
                    GETUAS(NO, 80) = Long.Parse(SRTWK(I, 17)).ToString("000000000000").ToString
                    GETUAS(NO, 81) = Long.Parse(SRTWK(I, 18)).ToString("000000000000").ToString
                    GETUAS(NO, 82) = Long.Parse(SRTWK(I, 19)).ToString("000000000000").ToString
                    GETUAS(NO, 83) = Long.Parse(SRTWK(I, 20)).ToString("000000000000").ToString
                    GETUAS(NO, 84) = Long.Parse(SRTWK(I, 21)).ToString("000000000000").ToString
                    GETUAS(NO, 85) = Long.Parse(SRTWK(I, 22)).ToString("000000000000").ToString
                    GETUAS(NO, 86) = Long.Parse(SRTWK(I, 23)).ToString("000000000000").ToString
                    GETUAS(NO, 87) = Long.Parse(SRTWK(I, 24)).ToString("000000000000").ToString
                End If
            Next

        Catch ex As Exception
            Throw New Exception("DGAIS09 " & ex.Message, ex)
        End Try
        DGAIS09 = True
    End Function

    ''' <summary>
    ''' Copies SRTWK columns 24 to 27 into GETUAS columns 88 to 91. Source column 24 is also read by
    ''' DGAIS09 for its own rows.
    ''' </summary>
    Public Function DGAIS10(g開始年月 As String, g終了年月 As String) As Boolean

        Dim F科目 As String = "A "
        Dim C項目 As String = "10"
        Dim NO As Integer = 0
        Dim KEY1(3) As String
        DGAIS10 = False
        Try
            KEY1(0) = "NENDO"
            KEY1(1) = "TUKI"
            KEY1(2) = "TCD"           '勘定科目CD
            KEY1(3) = "HCD"           '補助科目CD

            For I As Integer = 0 To inBufCnt1
                If F科目 = SRTWK(I, 4) AndAlso
                                C項目 = SRTWK(I, 5) AndAlso
                                DSPFLG(SRTWK, I) Then

                    If DateTime.Parse(SRTWK(I, 30)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString Or DateTime.Parse(SRTWK(I, 30)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString Then

                        Continue For
                    End If


                    NO = HYOU_SEARCH_FPD("SRTWK", I, "GETUAS", KEY1)
                    ' The mapping is sequential, so source column 24 goes to target 88 and 27 goes
                    ' to 91.
                    GETUAS(NO, 88) = Long.Parse(SRTWK(I, 24)).ToString("000000000000").ToString
                    GETUAS(NO, 89) = Long.Parse(SRTWK(I, 25)).ToString("000000000000").ToString
                    GETUAS(NO, 90) = Long.Parse(SRTWK(I, 26)).ToString("000000000000").ToString
                    GETUAS(NO, 91) = Long.Parse(SRTWK(I, 27)).ToString("000000000000").ToString

                End If
            Next

        Catch ex As Exception
            Throw New Exception("DGAIS10 " & ex.Message, ex)
        End Try
        DGAIS10 = True
    End Function

    ''' <summary>
    ''' Copies SRTWK columns 13 to 15 into GETUAS columns 92 to 94, with no date cutoff.
    ''' </summary>
    Public Function DGAIS11(g開始年月 As String, g終了年月 As String) As Boolean

        Dim F科目 As String = "A "
        Dim C項目 As String = "11"
        Dim NO As Integer = 0
        Dim KEY1(3) As String
        DGAIS11 = False
        Try
            KEY1(0) = "NENDO"
            KEY1(1) = "TUKI"
            KEY1(2) = "TCD"           '勘定科目CD
            KEY1(3) = "HCD"           '補助科目CD

            For I As Integer = 0 To inBufCnt1
                If F科目 = SRTWK(I, 4) AndAlso
                                C項目 = SRTWK(I, 5) AndAlso
                                DSPFLG(SRTWK, I) Then

                    If DateTime.Parse(SRTWK(I, 30)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString Or DateTime.Parse(SRTWK(I, 30)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString Then

                        Continue For
                    End If

                    NO = HYOU_SEARCH_FPD("SRTWK", I, "GETUAS", KEY1)

                    ' Rows written here are those with item code "11". A GETUAS row reached by no
                    ' such row keeps whatever these columns held before.
                    GETUAS(NO, 92) = Long.Parse(SRTWK(I, 13)).ToString("000000000000").ToString
                    GETUAS(NO, 93) = Long.Parse(SRTWK(I, 14)).ToString("000000000000").ToString
                    GETUAS(NO, 94) = Long.Parse(SRTWK(I, 15)).ToString("000000000000").ToString
                End If
            Next

        Catch ex As Exception
            Throw New Exception("DGAIS11 " & ex.Message, ex)
        End Try
        DGAIS11 = True
    End Function

    ''' <summary>
    ''' Fills GETUAS columns 95 to 102. Columns 95 and 96 are copied always, and the rest only when
    ''' the target row's column 1 is at or after 2018/04/01.
    ''' </summary>
    Public Function DGAIS12(g開始年月 As String, g終了年月 As String) As Boolean

        Dim F科目 As String = "A "
        Dim C項目 As String = "12"
        Dim NO As Integer = 0
        Dim KEY1(3) As String
        DGAIS12 = False
        Try
            KEY1(0) = "NENDO"
            KEY1(1) = "TUKI"
            KEY1(2) = "TCD"           '勘定科目CD
            KEY1(3) = "HCD"           '補助科目CD

            For I As Integer = 0 To inBufCnt1
                If F科目 = SRTWK(I, 4) AndAlso
                                C項目 = SRTWK(I, 5) AndAlso
                                DSPFLG(SRTWK, I) Then

                    If DateTime.Parse(SRTWK(I, 30)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString Or DateTime.Parse(SRTWK(I, 30)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString Then

                        Continue For
                    End If

                    NO = HYOU_SEARCH_FPD("SRTWK", I, "GETUAS", KEY1)
                    GETUAS(NO, 95) = Long.Parse(SRTWK(I, 17)).ToString("000000000000").ToString
                    GETUAS(NO, 96) = Long.Parse(SRTWK(I, 18)).ToString("000000000000").ToString
                    ' The source columns skip 20, 22 and 24: sources 19, 21, 23, 25, 26 and 27 map
                    ' to targets 97 to 102. As in DGAIS08, IIf still parses the amount before the
                    ' cutoff and then stores 0.
                    GETUAS(NO, 97) = IIf(GETUAS(NO, 1) >= "2018/04/01", Long.Parse(SRTWK(I, 19)).ToString("000000000000").ToString, 0)
                    GETUAS(NO, 98) = IIf(GETUAS(NO, 1) >= "2018/04/01", Long.Parse(SRTWK(I, 21)).ToString("000000000000").ToString, 0)
                    GETUAS(NO, 99) = IIf(GETUAS(NO, 1) >= "2018/04/01", Long.Parse(SRTWK(I, 23)).ToString("000000000000").ToString, 0)
                    GETUAS(NO, 100) = IIf(GETUAS(NO, 1) >= "2018/04/01", Long.Parse(SRTWK(I, 25)).ToString("000000000000").ToString, 0)
                    GETUAS(NO, 101) = IIf(GETUAS(NO, 1) >= "2018/04/01", Long.Parse(SRTWK(I, 26)).ToString("000000000000").ToString, 0)
                    GETUAS(NO, 102) = IIf(GETUAS(NO, 1) >= "2018/04/01", Long.Parse(SRTWK(I, 27)).ToString("000000000000").ToString, 0)
                End If
            Next

        Catch ex As Exception
            Throw New Exception("DGAIS12 " & ex.Message, ex)
        End Try
        DGAIS12 = True
    End Function

    ''' <summary>
    ''' Copies SRTWK columns 13 to 15 into GETUAS columns 103 to 105, gated by the same 2018/04/01
    ''' test as DGAIS12.
    ''' </summary>
    Public Function DGAIS13(g開始年月 As String, g終了年月 As String) As Boolean

        Dim F科目 As String = "A "
        Dim C項目 As String = "13"
        Dim NO As Integer = 0
        Dim KEY1(3) As String
        DGAIS13 = False
        Try
            KEY1(0) = "NENDO"
            KEY1(1) = "TUKI"
            KEY1(2) = "TCD"           '勘定科目CD
            KEY1(3) = "HCD"           '補助科目CD

            For I As Integer = 0 To inBufCnt1
                If F科目 = SRTWK(I, 4) AndAlso
                                C項目 = SRTWK(I, 5) AndAlso
                                DSPFLG(SRTWK, I) Then

                    If DateTime.Parse(SRTWK(I, 30)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString Or DateTime.Parse(SRTWK(I, 30)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString Then

                        Continue For
                    End If

                    NO = HYOU_SEARCH_FPD("SRTWK", I, "GETUAS", KEY1)
                    ' For a target row whose column 1 is "2017/06/01", the text is below
                    ' "2018/04/01", so 0 is stored, though column 13 must still parse as a number.
                    GETUAS(NO, 103) = IIf(GETUAS(NO, 1) >= "2018/04/01", Long.Parse(SRTWK(I, 13)).ToString("000000000000").ToString, 0)
                    GETUAS(NO, 104) = IIf(GETUAS(NO, 1) >= "2018/04/01", Long.Parse(SRTWK(I, 14)).ToString("000000000000").ToString, 0)
                    GETUAS(NO, 105) = IIf(GETUAS(NO, 1) >= "2018/04/01", Long.Parse(SRTWK(I, 15)).ToString("000000000000").ToString, 0)
                End If
            Next

        Catch ex As Exception
            ' The "DGAIS13 " prefix tells this failure apart from the sibling methods, which share
            ' the same structure.
            Throw New Exception("DGAIS13 " & ex.Message, ex)
        End Try
        DGAIS13 = True
    End Function

End Class
End Namespace
