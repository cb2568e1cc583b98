' Copies numeric values from rows of the work table SRTWK into wide destination rows of GETUCS and
' GETUCS2, with one method for each two-digit code from 06 to 14. Each method scans SRTWK and
' keeps a row only if column 4 is "C ", column 5 equals the method's code, DSPFLG returns True,
' and the column 30 date falls inside the requested months. For each kept row it asks
' HYOU_SEARCH_FPD for a destination row keyed by NENDO, TUKI, TCD and HCD. It then writes source
' columns 13 to 27 as twelve-digit zero-padded strings into a column block owned by that code. The
' blocks of the nine methods do not overlap: GETUCS columns 77 to 184 are filled in code order,
' and GETUCS2 continues from column 6 to 30. All methods read SRTWK and inBufCnt1 as already
' populated shared state.
Namespace KLTAN13
Partial Public Class FPDCLASSg
    ''' <summary>
    ''' Returns True after every qualifying code 06 row has been copied; on failure it throws rather
    ''' than returning False, so a caller sees either True or an exception. Row i1's columns 13 to
    ''' 27 land in GETUCS columns 77 to 91, so source column c goes to column c + 64; for example
    ''' SRTWK(i1, 20) is written to GETUCS(x, 84).
    ''' </summary>
    Public Function DGCIS06(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        ' Column 4 must equal this value exactly, trailing space included, so a cell holding just
        ' "C" is not selected.
        Dim STRAGE As String = "C "
        ' Column 5 is compared with this two-character code, so a cell holding "6" would not match
        ' "06"; in the sibling methods below, this is the only filter value that changes.
        Dim STRGSNO1 As String = "06"
        ' Holds the destination row index returned by the lookup; it is reassigned for every
        ' qualifying row.
        Dim x As Integer = 0
        ' Key column names passed to HYOU_SEARCH_FPD; every GETUCS and GETUCS2 lookup in these
        ' methods uses the same four names.
        Dim strGETUCSKEY() As String = {"NENDO", "TUKI", "TCD", "HCD"}

        ' No caller ever sees this False: the Catch rethrows, and normal completion reaches the
        ' True assignment at the end.
        DGCIS06 = False

        ' Writes already made to GETUCS are not undone when an exception occurs, so a failure on a
        ' later row leaves the earlier rows updated.
        Try
            ' The upper bound is inclusive, so row inBufCnt1 itself is read; with inBufCnt1 = 2,
            ' rows 0, 1 and 2 are examined.
            For i1 As Integer = 0 To Me.inBufCnt1

                ' The nested Ifs form a short-circuit chain: DSPFLG and the date parsing below run
                ' only for rows that already match columns 4 and 5, so rows of other codes never
                ' reach DateTime.Parse and cannot make it throw.
                If STRAGE = Me.SRTWK(i1, 4) Then
                    If STRGSNO1 = Me.SRTWK(i1, 5) Then
                        ' Rows for which DSPFLG returns False are skipped. The month test formats
                        ' the column 30 date and both bounds as yyyyMM and compares them as text;
                        ' with four-digit years, text order matches calendar order. Both bounds
                        ' are inclusive and the day is ignored: a row dated 2023/04/30 gives
                        ' 202304 and passes with a start of 2023/04/01 and an end of 2023/04/15.
                        ' The empty Then branch handles rows outside the range. Parsing uses the
                        ' current culture, and an unreadable value throws.
                        If DSPFLG(SRTWK, i1) Then
                            '対象月判定
                            If (DateTime.Parse(Me.SRTWK(i1, 30)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString) _
                                Or (DateTime.Parse(Me.SRTWK(i1, 30)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString) Then
                            Else


                                ' x is used directly as the GETUCS row index. If two qualifying
                                ' rows return the same x, the row later in loop order overwrites
                                ' the earlier values.
                                x = HYOU_SEARCH_FPD("SRTWK", i1, "GETUCS", strGETUCSKEY)

                                ' Each cell is parsed as a Long and formatted to twelve digits
                                ' with leading zeros, so "1234" becomes "000000001234". A negative
                                ' value keeps its sign in front ("-000000000005"), and a number
                                ' longer than twelve digits is not shortened. An empty or
                                ' non-numeric cell throws and aborts the whole method.
                                GETUCS(x, 77) = (Long.Parse(SRTWK(i1, 13))).ToString("000000000000").ToString                '項目_000001         
                                GETUCS(x, 78) = (Long.Parse(SRTWK(i1, 14))).ToString("000000000000").ToString                '項目_000002         
                                GETUCS(x, 79) = (Long.Parse(SRTWK(i1, 15))).ToString("000000000000").ToString                '項目_000003         
                                GETUCS(x, 80) = (Long.Parse(SRTWK(i1, 16))).ToString("000000000000").ToString                '項目_000004         
                                GETUCS(x, 81) = (Long.Parse(SRTWK(i1, 17))).ToString("000000000000").ToString                '項目_000005         
                                GETUCS(x, 82) = (Long.Parse(SRTWK(i1, 18))).ToString("000000000000").ToString                '項目_000006         
                                GETUCS(x, 83) = (Long.Parse(SRTWK(i1, 19))).ToString("000000000000").ToString                '項目_000007         
                                GETUCS(x, 84) = (Long.Parse(SRTWK(i1, 20))).ToString("000000000000").ToString                '項目_000008         
                                GETUCS(x, 85) = (Long.Parse(SRTWK(i1, 21))).ToString("000000000000").ToString                '項目_000009         
                                GETUCS(x, 86) = (Long.Parse(SRTWK(i1, 22))).ToString("000000000000").ToString                '項目_000010         
                                GETUCS(x, 87) = (Long.Parse(SRTWK(i1, 23))).ToString("000000000000").ToString                '項目_000011         
                                GETUCS(x, 88) = (Long.Parse(SRTWK(i1, 24))).ToString("000000000000").ToString                '項目_000012         
                                GETUCS(x, 89) = (Long.Parse(SRTWK(i1, 25))).ToString("000000000000").ToString                '項目_000013         
                                GETUCS(x, 90) = (Long.Parse(SRTWK(i1, 26))).ToString("000000000000").ToString                '項目_000014         
                                ' Source column 27 closes the block at GETUCS column 91; the next
                                ' code's block begins at column 92.
                                GETUCS(x, 91) = (Long.Parse(SRTWK(i1, 27))).ToString("000000000000").ToString                '項目_000015         

                            End If
                        End If
                    End If
                End If
            Next i1

        Catch ex As Exception
            ' The method name in front of the message shows which code failed, and passing ex as
            ' the inner exception keeps the original exception type and stack trace.
            Throw New Exception("DGCIS06 " + ex.Message, ex)
        End Try
        ' Also reached when no row qualifies, so True does not mean that anything was written.
        DGCIS06 = True
    End Function
    ''' <summary>
    ''' Same selection as DGCIS06 but for code 07. Source columns 13 to 27 go to GETUCS columns 92
    ''' to 106, that is column c + 79, so SRTWK(i1, 13) goes to GETUCS(x, 92) and SRTWK(i1, 27) to
    ''' GETUCS(x, 106).
    ''' </summary>
    Public Function DGCIS07(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        Dim STRAGE As String = "C "
        Dim STRGSNO1 As String = "07"
        Dim x As Integer = 0
        Dim strGETUCSKEY() As String = {"NENDO", "TUKI", "TCD", "HCD"}

        DGCIS07 = False

        Try
            ' Rows are visited in index order, which decides which row wins when two of them share
            ' a destination row.
            For i1 As Integer = 0 To Me.inBufCnt1

                If STRAGE = Me.SRTWK(i1, 4) Then
                    If STRGSNO1 = Me.SRTWK(i1, 5) Then
                        ' The two bounds are joined with Or rather than OrElse, so both the start
                        ' and end strings are parsed for every row that reaches this test. If no
                        ' row gets past the earlier filters, an unreadable start or end month is
                        ' never parsed and the method still returns True.
                        If DSPFLG(SRTWK, i1) Then
                            '対象月判定
                            If (DateTime.Parse(Me.SRTWK(i1, 30)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString) _
                                Or (DateTime.Parse(Me.SRTWK(i1, 30)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString) Then
                            Else


                                ' The lookup runs once per qualifying row, before the fifteen
                                ' writes, so all of them go to the same GETUCS row.
                                x = HYOU_SEARCH_FPD("SRTWK", i1, "GETUCS", strGETUCSKEY)
                                ' Block 92 to 106 starts right after DGCIS06's block 77 to 91, so
                                ' the two codes fill adjacent columns of a shared GETUCS row
                                ' without overwriting each other.
                                GETUCS(x, 92) = (Long.Parse(SRTWK(i1, 13))).ToString("000000000000").ToString                '項目_000001
                                GETUCS(x, 93) = (Long.Parse(SRTWK(i1, 14))).ToString("000000000000").ToString                '項目_000002
                                GETUCS(x, 94) = (Long.Parse(SRTWK(i1, 15))).ToString("000000000000").ToString                '項目_000003
                                GETUCS(x, 95) = (Long.Parse(SRTWK(i1, 16))).ToString("000000000000").ToString                '項目_000004
                                GETUCS(x, 96) = (Long.Parse(SRTWK(i1, 17))).ToString("000000000000").ToString                '項目_000005
                                GETUCS(x, 97) = (Long.Parse(SRTWK(i1, 18))).ToString("000000000000").ToString                '項目_000006
                                GETUCS(x, 98) = (Long.Parse(SRTWK(i1, 19))).ToString("000000000000").ToString                '項目_000007
                                GETUCS(x, 99) = (Long.Parse(SRTWK(i1, 20))).ToString("000000000000").ToString                '項目_000008
                                GETUCS(x, 100) = (Long.Parse(SRTWK(i1, 21))).ToString("000000000000").ToString                '項目_000009
                                GETUCS(x, 101) = (Long.Parse(SRTWK(i1, 22))).ToString("000000000000").ToString                '項目_000010
                                GETUCS(x, 102) = (Long.Parse(SRTWK(i1, 23))).ToString("000000000000").ToString                '項目_000011
                                GETUCS(x, 103) = (Long.Parse(SRTWK(i1, 24))).ToString("000000000000").ToString                '項目_000012
                                GETUCS(x, 104) = (Long.Parse(SRTWK(i1, 25))).ToString("000000000000").ToString                '項目_000013
                                GETUCS(x, 105) = (Long.Parse(SRTWK(i1, 26))).ToString("000000000000").ToString                '項目_000014
                                GETUCS(x, 106) = (Long.Parse(SRTWK(i1, 27))).ToString("000000000000").ToString                '項目_000015

                            End If
                        End If
                    End If
                End If
            Next i1

        Catch ex As Exception
            ' The DGCIS07 prefix separates this failure from the identical code path in the other
            ' methods.
            Throw New Exception("DGCIS07 " + ex.Message, ex)
        End Try
        DGCIS07 = True
    End Function
    ''' <summary>
    ''' Code 08 version: source columns 13 to 27 go to GETUCS columns 107 to 121 (column c + 94), so
    ''' SRTWK(i1, 19) is written to GETUCS(x, 113).
    ''' </summary>
    Public Function DGCIS08(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        Dim STRAGE As String = "C "
        Dim STRGSNO1 As String = "08"
        Dim x As Integer = 0
        Dim strGETUCSKEY() As String = {"NENDO", "TUKI", "TCD", "HCD"}

        DGCIS08 = False

        Try
            For i1 As Integer = 0 To Me.inBufCnt1

                If STRAGE = Me.SRTWK(i1, 4) Then
                    If STRGSNO1 = Me.SRTWK(i1, 5) Then
                        ' The filters and the month window are the same as in DGCIS06; only the
                        ' code compared with column 5 differs.
                        If DSPFLG(SRTWK, i1) Then
                            '対象月判定
                            If (DateTime.Parse(Me.SRTWK(i1, 30)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString) _
                                Or (DateTime.Parse(Me.SRTWK(i1, 30)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString) Then
                            Else


                                ' One lookup per qualifying row; x is not carried over from a
                                ' previous row.
                                x = HYOU_SEARCH_FPD("SRTWK", i1, "GETUCS", strGETUCSKEY)
                                ' Start of block 107 to 121. Each written string is twelve digits
                                ' long for non-negative values that fit, so later readers of these
                                ' columns can rely on that width only under that condition.
                                GETUCS(x, 107) = (Long.Parse(SRTWK(i1, 13))).ToString("000000000000").ToString                '項目_000001
                                GETUCS(x, 108) = (Long.Parse(SRTWK(i1, 14))).ToString("000000000000").ToString                '項目_000002
                                GETUCS(x, 109) = (Long.Parse(SRTWK(i1, 15))).ToString("000000000000").ToString                '項目_000003
                                GETUCS(x, 110) = (Long.Parse(SRTWK(i1, 16))).ToString("000000000000").ToString                '項目_000004
                                GETUCS(x, 111) = (Long.Parse(SRTWK(i1, 17))).ToString("000000000000").ToString                '項目_000005
                                GETUCS(x, 112) = (Long.Parse(SRTWK(i1, 18))).ToString("000000000000").ToString                '項目_000006
                                GETUCS(x, 113) = (Long.Parse(SRTWK(i1, 19))).ToString("000000000000").ToString                '項目_000007
                                GETUCS(x, 114) = (Long.Parse(SRTWK(i1, 20))).ToString("000000000000").ToString                '項目_000008
                                GETUCS(x, 115) = (Long.Parse(SRTWK(i1, 21))).ToString("000000000000").ToString                '項目_000009
                                GETUCS(x, 116) = (Long.Parse(SRTWK(i1, 22))).ToString("000000000000").ToString                '項目_000010
                                GETUCS(x, 117) = (Long.Parse(SRTWK(i1, 23))).ToString("000000000000").ToString                '項目_000011
                                GETUCS(x, 118) = (Long.Parse(SRTWK(i1, 24))).ToString("000000000000").ToString                '項目_000012
                                GETUCS(x, 119) = (Long.Parse(SRTWK(i1, 25))).ToString("000000000000").ToString                '項目_000013
                                GETUCS(x, 120) = (Long.Parse(SRTWK(i1, 26))).ToString("000000000000").ToString                '項目_000014
                                GETUCS(x, 121) = (Long.Parse(SRTWK(i1, 27))).ToString("000000000000").ToString                '項目_000015

                            End If
                        End If
                    End If
                End If
            Next i1

        Catch ex As Exception
            ' Exceptions from Long.Parse, DateTime.Parse, DSPFLG or the lookup all arrive here
            ' wrapped with the DGCIS08 prefix.
            Throw New Exception("DGCIS08 " + ex.Message, ex)
        End Try
        DGCIS08 = True
    End Function
    ''' <summary>
    ''' Code 09 version: source columns 13 to 27 go to GETUCS columns 122 to 136 (column c + 109),
    ''' so SRTWK(i1, 25) is written to GETUCS(x, 134).
    ''' </summary>
    Public Function DGCIS09(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        Dim STRAGE As String = "C "
        Dim STRGSNO1 As String = "09"
        Dim x As Integer = 0
        Dim strGETUCSKEY() As String = {"NENDO", "TUKI", "TCD", "HCD"}

        DGCIS09 = False

        Try
            For i1 As Integer = 0 To Me.inBufCnt1

                If STRAGE = Me.SRTWK(i1, 4) Then
                    If STRGSNO1 = Me.SRTWK(i1, 5) Then
                        If DSPFLG(SRTWK, i1) Then
                            '対象月判定
                            If (DateTime.Parse(Me.SRTWK(i1, 30)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString) _
                                Or (DateTime.Parse(Me.SRTWK(i1, 30)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString) Then
                            Else


                                ' Code 09 rows share the GETUCS row of codes 06 to 08 whenever the
                                ' four key columns agree, and they fill a separate column range of
                                ' it.
                                x = HYOU_SEARCH_FPD("SRTWK", i1, "GETUCS", strGETUCSKEY)
                                ' Start of block 122 to 136, directly after code 08's last column,
                                ' 121.
                                GETUCS(x, 122) = (Long.Parse(SRTWK(i1, 13))).ToString("000000000000").ToString                '項目_000001
                                GETUCS(x, 123) = (Long.Parse(SRTWK(i1, 14))).ToString("000000000000").ToString                '項目_000002
                                GETUCS(x, 124) = (Long.Parse(SRTWK(i1, 15))).ToString("000000000000").ToString                '項目_000003
                                GETUCS(x, 125) = (Long.Parse(SRTWK(i1, 16))).ToString("000000000000").ToString                '項目_000004
                                GETUCS(x, 126) = (Long.Parse(SRTWK(i1, 17))).ToString("000000000000").ToString                '項目_000005
                                GETUCS(x, 127) = (Long.Parse(SRTWK(i1, 18))).ToString("000000000000").ToString                '項目_000006
                                GETUCS(x, 128) = (Long.Parse(SRTWK(i1, 19))).ToString("000000000000").ToString                '項目_000007
                                GETUCS(x, 129) = (Long.Parse(SRTWK(i1, 20))).ToString("000000000000").ToString                '項目_000008
                                GETUCS(x, 130) = (Long.Parse(SRTWK(i1, 21))).ToString("000000000000").ToString                '項目_000009
                                GETUCS(x, 131) = (Long.Parse(SRTWK(i1, 22))).ToString("000000000000").ToString                '項目_000010
                                GETUCS(x, 132) = (Long.Parse(SRTWK(i1, 23))).ToString("000000000000").ToString                '項目_000011
                                GETUCS(x, 133) = (Long.Parse(SRTWK(i1, 24))).ToString("000000000000").ToString                '項目_000012
                                GETUCS(x, 134) = (Long.Parse(SRTWK(i1, 25))).ToString("000000000000").ToString                '項目_000013
                                GETUCS(x, 135) = (Long.Parse(SRTWK(i1, 26))).ToString("000000000000").ToString                '項目_000014
                                ' Source column 27 fills column 136, the last one owned by code
                                ' 09.
                                GETUCS(x, 136) = (Long.Parse(SRTWK(i1, 27))).ToString("000000000000").ToString                '項目_000015

                            End If
                        End If
                    End If
                End If
            Next i1

        Catch ex As Exception
            ' Adds the DGCIS09 prefix; the original exception is kept as the inner exception.
            Throw New Exception("DGCIS09 " + ex.Message, ex)
        End Try
        DGCIS09 = True
    End Function
    ''' <summary>
    ''' Code 10 version: source columns 13 to 27 go to GETUCS columns 137 to 151 (column c + 124),
    ''' so SRTWK(i1, 16) is written to GETUCS(x, 140).
    ''' </summary>
    Public Function DGCIS10(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        Dim STRAGE As String = "C "
        Dim STRGSNO1 As String = "10"
        Dim x As Integer = 0
        Dim strGETUCSKEY() As String = {"NENDO", "TUKI", "TCD", "HCD"}

        DGCIS10 = False

        Try
            For i1 As Integer = 0 To Me.inBufCnt1

                If STRAGE = Me.SRTWK(i1, 4) Then
                    If STRGSNO1 = Me.SRTWK(i1, 5) Then
                        If DSPFLG(SRTWK, i1) Then
                            '対象月判定
                            If (DateTime.Parse(Me.SRTWK(i1, 30)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString) _
                                Or (DateTime.Parse(Me.SRTWK(i1, 30)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString) Then
                            Else


                                ' Destination row lookup for code 10, keyed as in the other
                                ' methods.
                                x = HYOU_SEARCH_FPD("SRTWK", i1, "GETUCS", strGETUCSKEY)
                                ' Start of block 137 to 151.
                                GETUCS(x, 137) = (Long.Parse(SRTWK(i1, 13))).ToString("000000000000").ToString                '項目_000001
                                GETUCS(x, 138) = (Long.Parse(SRTWK(i1, 14))).ToString("000000000000").ToString                '項目_000002
                                GETUCS(x, 139) = (Long.Parse(SRTWK(i1, 15))).ToString("000000000000").ToString                '項目_000003
                                GETUCS(x, 140) = (Long.Parse(SRTWK(i1, 16))).ToString("000000000000").ToString                '項目_000004
                                GETUCS(x, 141) = (Long.Parse(SRTWK(i1, 17))).ToString("000000000000").ToString                '項目_000005
                                GETUCS(x, 142) = (Long.Parse(SRTWK(i1, 18))).ToString("000000000000").ToString                '項目_000006
                                GETUCS(x, 143) = (Long.Parse(SRTWK(i1, 19))).ToString("000000000000").ToString                '項目_000007
                                GETUCS(x, 144) = (Long.Parse(SRTWK(i1, 20))).ToString("000000000000").ToString                '項目_000008
                                GETUCS(x, 145) = (Long.Parse(SRTWK(i1, 21))).ToString("000000000000").ToString                '項目_000009
                                GETUCS(x, 146) = (Long.Parse(SRTWK(i1, 22))).ToString("000000000000").ToString                '項目_000010
                                GETUCS(x, 147) = (Long.Parse(SRTWK(i1, 23))).ToString("000000000000").ToString                '項目_000011
                                GETUCS(x, 148) = (Long.Parse(SRTWK(i1, 24))).ToString("000000000000").ToString                '項目_000012
                                GETUCS(x, 149) = (Long.Parse(SRTWK(i1, 25))).ToString("000000000000").ToString                '項目_000013
                                GETUCS(x, 150) = (Long.Parse(SRTWK(i1, 26))).ToString("000000000000").ToString                '項目_000014
                                GETUCS(x, 151) = (Long.Parse(SRTWK(i1, 27))).ToString("000000000000").ToString                '項目_000015

                            End If
                        End If
                    End If
                End If
            Next i1

        Catch ex As Exception
            ' Adds the DGCIS10 prefix; the original exception is kept as the inner exception.
            Throw New Exception("DGCIS10 " + ex.Message, ex)
        End Try
        DGCIS10 = True
    End Function
    ''' <summary>
    ''' Code 11 version: source columns 13 to 27 go to GETUCS columns 152 to 166 (column c + 139),
    ''' so SRTWK(i1, 22) is written to GETUCS(x, 161).
    ''' </summary>
    Public Function DGCIS11(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        Dim STRAGE As String = "C "
        Dim STRGSNO1 As String = "11"
        Dim x As Integer = 0
        Dim strGETUCSKEY() As String = {"NENDO", "TUKI", "TCD", "HCD"}

        DGCIS11 = False

        Try
            For i1 As Integer = 0 To Me.inBufCnt1

                If STRAGE = Me.SRTWK(i1, 4) Then
                    If STRGSNO1 = Me.SRTWK(i1, 5) Then
                        If DSPFLG(SRTWK, i1) Then
                            '対象月判定
                            If (DateTime.Parse(Me.SRTWK(i1, 30)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString) _
                                Or (DateTime.Parse(Me.SRTWK(i1, 30)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString) Then
                            Else


                                ' Destination row lookup for code 11.
                                x = HYOU_SEARCH_FPD("SRTWK", i1, "GETUCS", strGETUCSKEY)
                                ' Start of block 152 to 166, the last full fifteen-column block
                                ' that fits entirely in GETUCS.
                                GETUCS(x, 152) = (Long.Parse(SRTWK(i1, 13))).ToString("000000000000").ToString                '項目_000001
                                GETUCS(x, 153) = (Long.Parse(SRTWK(i1, 14))).ToString("000000000000").ToString                '項目_000002
                                GETUCS(x, 154) = (Long.Parse(SRTWK(i1, 15))).ToString("000000000000").ToString                '項目_000003
                                GETUCS(x, 155) = (Long.Parse(SRTWK(i1, 16))).ToString("000000000000").ToString                '項目_000004
                                GETUCS(x, 156) = (Long.Parse(SRTWK(i1, 17))).ToString("000000000000").ToString                '項目_000005
                                GETUCS(x, 157) = (Long.Parse(SRTWK(i1, 18))).ToString("000000000000").ToString                '項目_000006
                                GETUCS(x, 158) = (Long.Parse(SRTWK(i1, 19))).ToString("000000000000").ToString                '項目_000007
                                GETUCS(x, 159) = (Long.Parse(SRTWK(i1, 20))).ToString("000000000000").ToString                '項目_000008
                                GETUCS(x, 160) = (Long.Parse(SRTWK(i1, 21))).ToString("000000000000").ToString                '項目_000009
                                GETUCS(x, 161) = (Long.Parse(SRTWK(i1, 22))).ToString("000000000000").ToString                '項目_000010
                                GETUCS(x, 162) = (Long.Parse(SRTWK(i1, 23))).ToString("000000000000").ToString                '項目_000011
                                GETUCS(x, 163) = (Long.Parse(SRTWK(i1, 24))).ToString("000000000000").ToString                '項目_000012
                                GETUCS(x, 164) = (Long.Parse(SRTWK(i1, 25))).ToString("000000000000").ToString                '項目_000013
                                GETUCS(x, 165) = (Long.Parse(SRTWK(i1, 26))).ToString("000000000000").ToString                '項目_000014
                                GETUCS(x, 166) = (Long.Parse(SRTWK(i1, 27))).ToString("000000000000").ToString                '項目_000015

                            End If
                        End If
                    End If
                End If
            Next i1

        Catch ex As Exception
            ' Adds the DGCIS11 prefix; the original exception is kept as the inner exception.
            Throw New Exception("DGCIS11 " + ex.Message, ex)
        End Try
        DGCIS11 = True
    End Function
    ''' <summary>
    ''' Code 12 is split across two tables. Source columns 13 to 24 go to GETUCS columns 167 to 178
    ''' (column c + 154), and source column 27 goes to GETUCS2 column 6 through a second lookup made
    ''' with the same keys.
    ''' </summary>
    Public Function DGCIS12(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        Dim STRAGE As String = "C "
        Dim STRGSNO1 As String = "12"
        Dim x As Integer = 0
        Dim strGETUCSKEY() As String = {"NENDO", "TUKI", "TCD", "HCD"}

        DGCIS12 = False

        Try
            For i1 As Integer = 0 To Me.inBufCnt1

                If STRAGE = Me.SRTWK(i1, 4) Then
                    If STRGSNO1 = Me.SRTWK(i1, 5) Then
                        If DSPFLG(SRTWK, i1) Then
                            '対象月判定
                            If (DateTime.Parse(Me.SRTWK(i1, 30)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString) _
                                Or (DateTime.Parse(Me.SRTWK(i1, 30)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString) Then
                            Else


                                ' First lookup, into GETUCS; its row index must serve every GETUCS
                                ' write below it.
                                x = HYOU_SEARCH_FPD("SRTWK", i1, "GETUCS", strGETUCSKEY)
                                ' GETUCS block 167 to 178 for source columns 13 to 24; SRTWK(i1,
                                ' 24) lands in column 178.
                                GETUCS(x, 167) = (Long.Parse(SRTWK(i1, 13))).ToString("000000000000").ToString                '項目_000001
                                GETUCS(x, 168) = (Long.Parse(SRTWK(i1, 14))).ToString("000000000000").ToString                '項目_000002
                                GETUCS(x, 169) = (Long.Parse(SRTWK(i1, 15))).ToString("000000000000").ToString                '項目_000003
                                GETUCS(x, 170) = (Long.Parse(SRTWK(i1, 16))).ToString("000000000000").ToString                '項目_000004
                                GETUCS(x, 171) = (Long.Parse(SRTWK(i1, 17))).ToString("000000000000").ToString                '項目_000005
                                GETUCS(x, 172) = (Long.Parse(SRTWK(i1, 18))).ToString("000000000000").ToString                '項目_000006
                                GETUCS(x, 173) = (Long.Parse(SRTWK(i1, 19))).ToString("000000000000").ToString                '項目_000007
                                GETUCS(x, 174) = (Long.Parse(SRTWK(i1, 20))).ToString("000000000000").ToString                '項目_000008
                                GETUCS(x, 175) = (Long.Parse(SRTWK(i1, 21))).ToString("000000000000").ToString                '項目_000009
                                GETUCS(x, 176) = (Long.Parse(SRTWK(i1, 22))).ToString("000000000000").ToString                '項目_000010
                                GETUCS(x, 177) = (Long.Parse(SRTWK(i1, 23))).ToString("000000000000").ToString                '項目_000011
                                GETUCS(x, 178) = (Long.Parse(SRTWK(i1, 24))).ToString("000000000000").ToString                '項目_000012
                                ' x is overwritten here with the GETUCS2 row for the same four
                                ' keys, so every GETUCS write has to stay above this line. A
                                ' GETUCS write moved below it would use the GETUCS2 row number.
                                x = HYOU_SEARCH_FPD("SRTWK", i1, "GETUCS2", strGETUCSKEY)
                                ' SRTWK column 27 goes to GETUCS2 column 6, the lowest GETUCS2
                                ' column written in this file; DGCIS13 continues at column 7.
                                GETUCS2(x, 6) = (Long.Parse(SRTWK(i1, 27))).ToString("000000000000").ToString                '項目_000015

                            End If
                        End If
                    End If
                End If
            Next i1

        Catch ex As Exception
            ' Adds the DGCIS12 prefix; a failure in either lookup or any parse ends up here.
            Throw New Exception("DGCIS12 " + ex.Message, ex)
        End Try
        DGCIS12 = True
    End Function

    ''' <summary>
    ''' Code 13 is split across two tables. Source columns 13 to 18 go to GETUCS columns 179 to 184
    ''' (column c + 166), and source columns 19 to 27 go to GETUCS2 columns 7 to 15 (column c - 12),
    ''' so SRTWK(i1, 21) lands in GETUCS2(x, 9).
    ''' </summary>
    Public Function DGCIS13(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        Dim STRAGE As String = "C "
        Dim STRGSNO1 As String = "13"
        Dim x As Integer = 0
        Dim strGETUCSKEY() As String = {"NENDO", "TUKI", "TCD", "HCD"}

        DGCIS13 = False

        Try
            For i1 As Integer = 0 To Me.inBufCnt1

                If STRAGE = Me.SRTWK(i1, 4) Then
                    If STRGSNO1 = Me.SRTWK(i1, 5) Then
                        If DSPFLG(SRTWK, i1) Then
                            '対象月判定
                            If (DateTime.Parse(Me.SRTWK(i1, 30)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString) _
                                Or (DateTime.Parse(Me.SRTWK(i1, 30)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString) Then
                            Else


                                ' GETUCS lookup for the first six values of the row.
                                x = HYOU_SEARCH_FPD("SRTWK", i1, "GETUCS", strGETUCSKEY)
                                ' GETUCS block 179 to 184 directly follows code 12's column 178.
                                GETUCS(x, 179) = (Long.Parse(SRTWK(i1, 13))).ToString("000000000000").ToString                '項目_000001
                                GETUCS(x, 180) = (Long.Parse(SRTWK(i1, 14))).ToString("000000000000").ToString                '項目_000002
                                GETUCS(x, 181) = (Long.Parse(SRTWK(i1, 15))).ToString("000000000000").ToString                '項目_000003
                                GETUCS(x, 182) = (Long.Parse(SRTWK(i1, 16))).ToString("000000000000").ToString                '項目_000004
                                GETUCS(x, 183) = (Long.Parse(SRTWK(i1, 17))).ToString("000000000000").ToString                '項目_000005
                                GETUCS(x, 184) = (Long.Parse(SRTWK(i1, 18))).ToString("000000000000").ToString                '項目_000006
                                ' The second lookup replaces x with the GETUCS2 row, so the six
                                ' GETUCS writes above must come first, as in DGCIS12.
                                x = HYOU_SEARCH_FPD("SRTWK", i1, "GETUCS2", strGETUCSKEY)
                                ' GETUCS2 columns 7 to 15 continue from column 6, which DGCIS12
                                ' fills.
                                GETUCS2(x, 7) = (Long.Parse(SRTWK(i1, 19))).ToString("000000000000").ToString                '項目_000007
                                GETUCS2(x, 8) = (Long.Parse(SRTWK(i1, 20))).ToString("000000000000").ToString                '項目_000008
                                GETUCS2(x, 9) = (Long.Parse(SRTWK(i1, 21))).ToString("000000000000").ToString                '項目_000009
                                GETUCS2(x, 10) = (Long.Parse(SRTWK(i1, 22))).ToString("000000000000").ToString                '項目_000010
                                GETUCS2(x, 11) = (Long.Parse(SRTWK(i1, 23))).ToString("000000000000").ToString                '項目_000011
                                GETUCS2(x, 12) = (Long.Parse(SRTWK(i1, 24))).ToString("000000000000").ToString                '項目_000012
                                GETUCS2(x, 13) = (Long.Parse(SRTWK(i1, 25))).ToString("000000000000").ToString                '項目_000013
                                GETUCS2(x, 14) = (Long.Parse(SRTWK(i1, 26))).ToString("000000000000").ToString                '項目_000014
                                GETUCS2(x, 15) = (Long.Parse(SRTWK(i1, 27))).ToString("000000000000").ToString                '項目_000015

                            End If
                        End If
                    End If
                End If
            Next i1

        Catch ex As Exception
            ' Adds the DGCIS13 prefix; it is raised whether the failure came from the GETUCS phase
            ' or the GETUCS2 phase.
            Throw New Exception("DGCIS13 " + ex.Message, ex)
        End Try
        DGCIS13 = True
    End Function
    ''' <summary>
    ''' Code 14 writes only to GETUCS2. Source columns 13 to 27 go to GETUCS2 columns 16 to 30
    ''' (column c + 3), so SRTWK(i1, 20) is written to GETUCS2(x, 23).
    ''' </summary>
    Public Function DGCIS14(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        Dim STRAGE As String = "C "
        Dim STRGSNO1 As String = "14"
        Dim x As Integer = 0
        Dim strGETUCSKEY() As String = {"NENDO", "TUKI", "TCD", "HCD"}

        DGCIS14 = False

        Try
            For i1 As Integer = 0 To Me.inBufCnt1

                If STRAGE = Me.SRTWK(i1, 4) Then
                    If STRGSNO1 = Me.SRTWK(i1, 5) Then
                        If DSPFLG(SRTWK, i1) Then
                            '対象月判定
                            If (DateTime.Parse(Me.SRTWK(i1, 30)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString) _
                                Or (DateTime.Parse(Me.SRTWK(i1, 30)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString) Then
                            Else


                                ' GETUCS2 is the only table looked up here, so code 14 rows never
                                ' write to GETUCS.
                                x = HYOU_SEARCH_FPD("SRTWK", i1, "GETUCS2", strGETUCSKEY)
                                ' Start of GETUCS2 block 16 to 30, right after DGCIS13's column
                                ' 15.
                                GETUCS2(x, 16) = (Long.Parse(SRTWK(i1, 13))).ToString("000000000000").ToString                '項目_000001
                                GETUCS2(x, 17) = (Long.Parse(SRTWK(i1, 14))).ToString("000000000000").ToString                '項目_000002
                                GETUCS2(x, 18) = (Long.Parse(SRTWK(i1, 15))).ToString("000000000000").ToString                '項目_000003
                                GETUCS2(x, 19) = (Long.Parse(SRTWK(i1, 16))).ToString("000000000000").ToString                '項目_000004
                                GETUCS2(x, 20) = (Long.Parse(SRTWK(i1, 17))).ToString("000000000000").ToString                '項目_000005
                                GETUCS2(x, 21) = (Long.Parse(SRTWK(i1, 18))).ToString("000000000000").ToString                '項目_000006
                                GETUCS2(x, 22) = (Long.Parse(SRTWK(i1, 19))).ToString("000000000000").ToString                '項目_000007
                                GETUCS2(x, 23) = (Long.Parse(SRTWK(i1, 20))).ToString("000000000000").ToString                '項目_000008
                                GETUCS2(x, 24) = (Long.Parse(SRTWK(i1, 21))).ToString("000000000000").ToString                '項目_000009
                                GETUCS2(x, 25) = (Long.Parse(SRTWK(i1, 22))).ToString("000000000000").ToString                '項目_000010
                                GETUCS2(x, 26) = (Long.Parse(SRTWK(i1, 23))).ToString("000000000000").ToString                '項目_000011
                                GETUCS2(x, 27) = (Long.Parse(SRTWK(i1, 24))).ToString("000000000000").ToString                '項目_000012
                                GETUCS2(x, 28) = (Long.Parse(SRTWK(i1, 25))).ToString("000000000000").ToString                '項目_000013
                                GETUCS2(x, 29) = (Long.Parse(SRTWK(i1, 26))).ToString("000000000000").ToString                '項目_000014
                                ' Source column 27 fills GETUCS2 column 30, the highest GETUCS2
                                ' column written by these methods.
                                GETUCS2(x, 30) = (Long.Parse(SRTWK(i1, 27))).ToString("000000000000").ToString                '項目_000015

                            End If
                        End If
                    End If
                End If
            Next i1

        Catch ex As Exception
            ' Adds the DGCIS14 prefix; the original exception is kept as the inner exception.
            Throw New Exception("DGCIS14 " + ex.Message, ex)
        End Try
        ' Reached only after the full scan, whether or not any code 14 row qualified.
        DGCIS14 = True
    End Function

End Class
End Namespace
