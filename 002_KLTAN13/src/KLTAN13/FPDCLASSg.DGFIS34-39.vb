' Copies monthly amounts from the work table SRTWK into the GETUFS3, GETUFS4 and GETUFS5 tables,
' with one method for each code value "34" to "39" in column 5. Each method scans SRTWK rows 0 to
' inBufCnt1 and keeps rows whose column 4 is "F ", whose DSPFLG check passes, and whose column 30
' date falls in the requested month range. For each kept row it gets a target row index from
' HYOU_SEARCH_FPD and writes columns 13 onward as 12-digit zero-padded strings. Together the
' methods fill GETUFS3 columns 88 to 107, GETUFS4 columns 78 to 105 and GETUFS5 columns 6 to 33,
' and no column is written by two methods, so the order in which they are called does not change
' those columns. SRTWK, the row bound and the target tables are shared fields of the partial class
' and are read and written in place.
Imports KLTAN13.SEIGYO
Imports Microsoft.VisualBasic.FileIO

Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Handles code "34": the fifteen source columns 13 to 27 go to GETUFS3 columns 88 to 102 in
    ''' the same order, so source column 13 lands in column 88 and column 27 in column 102. Both
    ''' arguments must be strings that DateTime.Parse accepts, and only their year and month are
    ''' used.
    ''' </summary>
    Public Function DGFIS34(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        ' Compared with "=", so column 4 must hold the trailing space as well; a cell containing
        ' only "F" does not match.
        Const CFNC As String = "F "
        ' Matched against column 5, so each method picks out only the rows carrying its own code.
        Const CCODE As String = "34"
        Dim WW行 As Integer = 0
        ' Field names passed to HYOU_SEARCH_FPD with every lookup; the same four names are used
        ' for all three target tables.
        Dim WW項目() As String = {"NENDO", "TUKI", "TCD", "HCD"}
        ' Set to False first, but the Catch rethrows, so a caller sees either True or an
        ' exception, never False.
        DGFIS34 = False
        Try
            ' The upper bound is inclusive, so inBufCnt1 is the last row index visited, not a row
            ' count.
            For II = 0 To inBufCnt1
                If CFNC = SRTWK(II, 4) Then
                    If CCODE = SRTWK(II, 5) Then
                        ' DSPFLG receives the whole table and the row index; a False result skips
                        ' the row before any date parsing happens.
                        If DSPFLG(SRTWK, II) Then
                            ' Each date is reduced to a six-digit "yyyyMM" string. Fixed-width
                            ' digit strings sort in the same order as the months they encode, so
                            ' the string comparison is chronological. Both bounds are inclusive,
                            ' so a row whose month string equals the start or the end month
                            ' passes. Or does not short-circuit, so all the dates are parsed on
                            ' every check and an unparsable one throws. DateTime.Parse follows the
                            ' current culture.
                            If Not (DateTime.Parse(SRTWK(II, 30)).ToString("yyyyMM").ToString() < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString() Or DateTime.Parse(SRTWK(II, 30)).ToString("yyyyMM").ToString() > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString()) Then
                                ' The returned value is used directly as the row index into
                                ' GETUFS3. If several matching SRTWK rows yield the same index,
                                ' the later row's values overwrite the earlier ones.
                                WW行 = HYOU_SEARCH_FPD("SRTWK", II, "GETUFS3", WW項目)
                                ' Long.Parse followed by the custom format pads to twelve digits,
                                ' so "1234" becomes "000000001234". A negative value keeps its
                                ' minus sign in front of the padded digits, a value longer than
                                ' twelve digits is written in full, and an empty or non-numeric
                                ' cell throws.
                                GETUFS3(WW行, 88) = Long.Parse(SRTWK(II, 13)).ToString("000000000000").ToString
                                GETUFS3(WW行, 89) = Long.Parse(SRTWK(II, 14)).ToString("000000000000").ToString
                                GETUFS3(WW行, 90) = Long.Parse(SRTWK(II, 15)).ToString("000000000000").ToString
                                GETUFS3(WW行, 91) = Long.Parse(SRTWK(II, 16)).ToString("000000000000").ToString
                                GETUFS3(WW行, 92) = Long.Parse(SRTWK(II, 17)).ToString("000000000000").ToString
                                GETUFS3(WW行, 93) = Long.Parse(SRTWK(II, 18)).ToString("000000000000").ToString
                                GETUFS3(WW行, 94) = Long.Parse(SRTWK(II, 19)).ToString("000000000000").ToString
                                GETUFS3(WW行, 95) = Long.Parse(SRTWK(II, 20)).ToString("000000000000").ToString
                                GETUFS3(WW行, 96) = Long.Parse(SRTWK(II, 21)).ToString("000000000000").ToString
                                GETUFS3(WW行, 97) = Long.Parse(SRTWK(II, 22)).ToString("000000000000").ToString
                                GETUFS3(WW行, 98) = Long.Parse(SRTWK(II, 23)).ToString("000000000000").ToString
                                GETUFS3(WW行, 99) = Long.Parse(SRTWK(II, 24)).ToString("000000000000").ToString
                                GETUFS3(WW行, 100) = Long.Parse(SRTWK(II, 25)).ToString("000000000000").ToString
                                GETUFS3(WW行, 101) = Long.Parse(SRTWK(II, 26)).ToString("000000000000").ToString
                                GETUFS3(WW行, 102) = Long.Parse(SRTWK(II, 27)).ToString("000000000000").ToString
                            End If
                        End If
                    End If
                End If
            Next II

        Catch e As Exception
            ' Prefixes the method name to the message and keeps the original exception as
            ' InnerException, so the failing step can still be traced. A failure ends the scan,
            ' and rows processed before it stay written.
            Throw New Exception("DGFIS34 " & e.Message, e)
        End Try
        ' Reached only when every row was processed without an exception.
        DGFIS34 = True

    End Function
    ''' <summary>
    ''' Handles code "35": source columns 13 to 17 complete GETUFS3 columns 103 to 107, directly
    ''' after the block DGFIS34 writes, and columns 18 to 27 go to GETUFS4 columns 78 to 87.
    ''' </summary>
    Public Function DGFIS35(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        Const CFNC As String = "F "
        Const CCODE As String = "35"
        Dim WW行 As Integer = 0
        Dim WW項目() As String = {"NENDO", "TUKI", "TCD", "HCD"}
        DGFIS35 = False
        Try
            For II = 0 To inBufCnt1
                If CFNC = SRTWK(II, 4) Then
                    If CCODE = SRTWK(II, 5) Then
                        If DSPFLG(SRTWK, II) Then
                            If Not (DateTime.Parse(SRTWK(II, 30)).ToString("yyyyMM").ToString() < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString() Or DateTime.Parse(SRTWK(II, 30)).ToString("yyyyMM").ToString() > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString()) Then
                                WW行 = HYOU_SEARCH_FPD("SRTWK", II, "GETUFS3", WW項目)
                                GETUFS3(WW行, 103) = Long.Parse(SRTWK(II, 13)).ToString("000000000000").ToString
                                GETUFS3(WW行, 104) = Long.Parse(SRTWK(II, 14)).ToString("000000000000").ToString
                                GETUFS3(WW行, 105) = Long.Parse(SRTWK(II, 15)).ToString("000000000000").ToString
                                GETUFS3(WW行, 106) = Long.Parse(SRTWK(II, 16)).ToString("000000000000").ToString
                                GETUFS3(WW行, 107) = Long.Parse(SRTWK(II, 17)).ToString("000000000000").ToString
                                ' The index from the GETUFS3 lookup is not reused; GETUFS4 gets
                                ' its own lookup with the same source row and field names.
                                WW行 = HYOU_SEARCH_FPD("SRTWK", II, "GETUFS4", WW項目)
                                GETUFS4(WW行, 78) = Long.Parse(SRTWK(II, 18)).ToString("000000000000").ToString
                                GETUFS4(WW行, 79) = Long.Parse(SRTWK(II, 19)).ToString("000000000000").ToString
                                GETUFS4(WW行, 80) = Long.Parse(SRTWK(II, 20)).ToString("000000000000").ToString
                                GETUFS4(WW行, 81) = Long.Parse(SRTWK(II, 21)).ToString("000000000000").ToString
                                GETUFS4(WW行, 82) = Long.Parse(SRTWK(II, 22)).ToString("000000000000").ToString
                                GETUFS4(WW行, 83) = Long.Parse(SRTWK(II, 23)).ToString("000000000000").ToString
                                GETUFS4(WW行, 84) = Long.Parse(SRTWK(II, 24)).ToString("000000000000").ToString
                                GETUFS4(WW行, 85) = Long.Parse(SRTWK(II, 25)).ToString("000000000000").ToString
                                GETUFS4(WW行, 86) = Long.Parse(SRTWK(II, 26)).ToString("000000000000").ToString
                                GETUFS4(WW行, 87) = Long.Parse(SRTWK(II, 27)).ToString("000000000000").ToString
                            End If
                        End If
                    End If
                End If
            Next II

        Catch e As Exception
            Throw New Exception("DGFIS35 " & e.Message, e)
        End Try
        DGFIS35 = True

    End Function
    ''' <summary>
    ''' Handles code "36": source columns 13 to 26 fill GETUFS4 columns 88 to 101, continuing from
    ''' DGFIS35, and the last source column 27 starts GETUFS5 at column 6.
    ''' </summary>
    Public Function DGFIS36(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        Const CFNC As String = "F "
        Const CCODE As String = "36"
        Dim WW行 As Integer = 0
        Dim WW項目() As String = {"NENDO", "TUKI", "TCD", "HCD"}
        DGFIS36 = False
        Try
            For II = 0 To inBufCnt1
                If CFNC = SRTWK(II, 4) Then
                    If CCODE = SRTWK(II, 5) Then
                        If DSPFLG(SRTWK, II) Then
                            If Not (DateTime.Parse(SRTWK(II, 30)).ToString("yyyyMM").ToString() < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString() Or DateTime.Parse(SRTWK(II, 30)).ToString("yyyyMM").ToString() > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString()) Then
                                ' Looked up against GETUFS4 instead of GETUFS3, unlike DGFIS34,
                                ' because this code's first fourteen values belong to GETUFS4.
                                WW行 = HYOU_SEARCH_FPD("SRTWK", II, "GETUFS4", WW項目)
                                GETUFS4(WW行, 88) = Long.Parse(SRTWK(II, 13)).ToString("000000000000").ToString
                                GETUFS4(WW行, 89) = Long.Parse(SRTWK(II, 14)).ToString("000000000000").ToString
                                GETUFS4(WW行, 90) = Long.Parse(SRTWK(II, 15)).ToString("000000000000").ToString
                                GETUFS4(WW行, 91) = Long.Parse(SRTWK(II, 16)).ToString("000000000000").ToString
                                GETUFS4(WW行, 92) = Long.Parse(SRTWK(II, 17)).ToString("000000000000").ToString
                                GETUFS4(WW行, 93) = Long.Parse(SRTWK(II, 18)).ToString("000000000000").ToString
                                GETUFS4(WW行, 94) = Long.Parse(SRTWK(II, 19)).ToString("000000000000").ToString
                                GETUFS4(WW行, 95) = Long.Parse(SRTWK(II, 20)).ToString("000000000000").ToString
                                GETUFS4(WW行, 96) = Long.Parse(SRTWK(II, 21)).ToString("000000000000").ToString
                                GETUFS4(WW行, 97) = Long.Parse(SRTWK(II, 22)).ToString("000000000000").ToString
                                GETUFS4(WW行, 98) = Long.Parse(SRTWK(II, 23)).ToString("000000000000").ToString
                                GETUFS4(WW行, 99) = Long.Parse(SRTWK(II, 24)).ToString("000000000000").ToString
                                GETUFS4(WW行, 100) = Long.Parse(SRTWK(II, 25)).ToString("000000000000").ToString
                                GETUFS4(WW行, 101) = Long.Parse(SRTWK(II, 26)).ToString("000000000000").ToString
                                ' Replaces WW行 with the GETUFS5 row index before the single
                                ' GETUFS5 write.
                                WW行 = HYOU_SEARCH_FPD("SRTWK", II, "GETUFS5", WW項目)
                                GETUFS5(WW行, 6) = Long.Parse(SRTWK(II, 27)).ToString("000000000000").ToString
                            End If
                        End If
                    End If
                End If
            Next II

        Catch e As Exception
            Throw New Exception("DGFIS36 " & e.Message, e)
        End Try
        DGFIS36 = True

    End Function
    ''' <summary>
    ''' Handles code "37": all fifteen source columns 13 to 27 go to GETUFS5 columns 7 to 21,
    ''' picking up where DGFIS36 stopped.
    ''' </summary>
    Public Function DGFIS37(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        Const CFNC As String = "F "
        Const CCODE As String = "37"
        Dim WW行 As Integer = 0
        Dim WW項目() As String = {"NENDO", "TUKI", "TCD", "HCD"}
        DGFIS37 = False
        Try
            For II = 0 To inBufCnt1
                If CFNC = SRTWK(II, 4) Then
                    If CCODE = SRTWK(II, 5) Then
                        If DSPFLG(SRTWK, II) Then
                            If Not (DateTime.Parse(SRTWK(II, 30)).ToString("yyyyMM").ToString() < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString() Or DateTime.Parse(SRTWK(II, 30)).ToString("yyyyMM").ToString() > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString()) Then
                                WW行 = HYOU_SEARCH_FPD("SRTWK", II, "GETUFS5", WW項目)
                                GETUFS5(WW行, 7) = Long.Parse(SRTWK(II, 13)).ToString("000000000000").ToString
                                GETUFS5(WW行, 8) = Long.Parse(SRTWK(II, 14)).ToString("000000000000").ToString
                                GETUFS5(WW行, 9) = Long.Parse(SRTWK(II, 15)).ToString("000000000000").ToString
                                GETUFS5(WW行, 10) = Long.Parse(SRTWK(II, 16)).ToString("000000000000").ToString
                                GETUFS5(WW行, 11) = Long.Parse(SRTWK(II, 17)).ToString("000000000000").ToString
                                GETUFS5(WW行, 12) = Long.Parse(SRTWK(II, 18)).ToString("000000000000").ToString
                                GETUFS5(WW行, 13) = Long.Parse(SRTWK(II, 19)).ToString("000000000000").ToString
                                GETUFS5(WW行, 14) = Long.Parse(SRTWK(II, 20)).ToString("000000000000").ToString
                                GETUFS5(WW行, 15) = Long.Parse(SRTWK(II, 21)).ToString("000000000000").ToString
                                GETUFS5(WW行, 16) = Long.Parse(SRTWK(II, 22)).ToString("000000000000").ToString
                                GETUFS5(WW行, 17) = Long.Parse(SRTWK(II, 23)).ToString("000000000000").ToString
                                GETUFS5(WW行, 18) = Long.Parse(SRTWK(II, 24)).ToString("000000000000").ToString
                                GETUFS5(WW行, 19) = Long.Parse(SRTWK(II, 25)).ToString("000000000000").ToString
                                GETUFS5(WW行, 20) = Long.Parse(SRTWK(II, 26)).ToString("000000000000").ToString
                                GETUFS5(WW行, 21) = Long.Parse(SRTWK(II, 27)).ToString("000000000000").ToString
                            End If
                        End If
                    End If
                End If
            Next II

        Catch e As Exception
            Throw New Exception("DGFIS37 " & e.Message, e)
        End Try
        DGFIS37 = True

    End Function
    ''' <summary>
    ''' Handles code "38", which splits one source row across two tables: columns 13 to 22 go to
    ''' GETUFS5 columns 22 to 31, columns 23 to 26 go to GETUFS4 columns 102 to 105, and column 27
    ''' goes back to GETUFS5 column 32.
    ''' </summary>
    Public Function DGFIS38(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        Const CFNC As String = "F "
        Const CCODE As String = "38"
        Dim WW行 As Integer = 0
        Dim WW項目() As String = {"NENDO", "TUKI", "TCD", "HCD"}
        DGFIS38 = False
        Try
            For II = 0 To inBufCnt1
                If CFNC = SRTWK(II, 4) Then
                    If CCODE = SRTWK(II, 5) Then
                        If DSPFLG(SRTWK, II) Then
                            If Not (DateTime.Parse(SRTWK(II, 30)).ToString("yyyyMM").ToString() < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString() Or DateTime.Parse(SRTWK(II, 30)).ToString("yyyyMM").ToString() > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString()) Then
                                WW行 = HYOU_SEARCH_FPD("SRTWK", II, "GETUFS5", WW項目)
                                GETUFS5(WW行, 22) = Long.Parse(SRTWK(II, 13)).ToString("000000000000").ToString
                                GETUFS5(WW行, 23) = Long.Parse(SRTWK(II, 14)).ToString("000000000000").ToString
                                GETUFS5(WW行, 24) = Long.Parse(SRTWK(II, 15)).ToString("000000000000").ToString
                                GETUFS5(WW行, 25) = Long.Parse(SRTWK(II, 16)).ToString("000000000000").ToString
                                GETUFS5(WW行, 26) = Long.Parse(SRTWK(II, 17)).ToString("000000000000").ToString
                                GETUFS5(WW行, 27) = Long.Parse(SRTWK(II, 18)).ToString("000000000000").ToString
                                GETUFS5(WW行, 28) = Long.Parse(SRTWK(II, 19)).ToString("000000000000").ToString
                                GETUFS5(WW行, 29) = Long.Parse(SRTWK(II, 20)).ToString("000000000000").ToString
                                GETUFS5(WW行, 30) = Long.Parse(SRTWK(II, 21)).ToString("000000000000").ToString
                                GETUFS5(WW行, 31) = Long.Parse(SRTWK(II, 22)).ToString("000000000000").ToString
                                ' From here WW行 holds the GETUFS4 index, so the final GETUFS5
                                ' write below has to look its row up again.
                                WW行 = HYOU_SEARCH_FPD("SRTWK", II, "GETUFS4", WW項目)
                                GETUFS4(WW行, 102) = Long.Parse(SRTWK(II, 23)).ToString("000000000000").ToString
                                GETUFS4(WW行, 103) = Long.Parse(SRTWK(II, 24)).ToString("000000000000").ToString
                                GETUFS4(WW行, 104) = Long.Parse(SRTWK(II, 25)).ToString("000000000000").ToString
                                GETUFS4(WW行, 105) = Long.Parse(SRTWK(II, 26)).ToString("000000000000").ToString
                                ' Repeats the earlier GETUFS5 lookup with identical arguments to
                                ' restore the GETUFS5 row index that the GETUFS4 lookup overwrote.
                                WW行 = HYOU_SEARCH_FPD("SRTWK", II, "GETUFS5", WW項目)
                                GETUFS5(WW行, 32) = Long.Parse(SRTWK(II, 27)).ToString("000000000000").ToString
                            End If
                        End If
                    End If
                End If
            Next II

        Catch e As Exception
            Throw New Exception("DGFIS38 " & e.Message, e)
        End Try
        DGFIS38 = True

    End Function
    ''' <summary>
    ''' Handles code "39": only source column 13 is copied, into GETUFS5 column 33, the last column
    ''' in the run that DGFIS36 to DGFIS38 fill; columns 14 to 27 of these rows are not read.
    ''' </summary>
    Public Function DGFIS39(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        Const CFNC As String = "F "
        Const CCODE As String = "39"
        Dim WW行 As Integer = 0
        Dim WW項目() As String = {"NENDO", "TUKI", "TCD", "HCD"}
        DGFIS39 = False
        Try
            For II = 0 To inBufCnt1
                If CFNC = SRTWK(II, 4) Then
                    If CCODE = SRTWK(II, 5) Then
                        If DSPFLG(SRTWK, II) Then
                            If Not (DateTime.Parse(SRTWK(II, 30)).ToString("yyyyMM").ToString() < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString() Or DateTime.Parse(SRTWK(II, 30)).ToString("yyyyMM").ToString() > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString()) Then
                                WW行 = HYOU_SEARCH_FPD("SRTWK", II, "GETUFS5", WW項目)
                                ' Uses the same 12-digit formatting as the other methods, so a
                                ' cell of "0" is stored as "000000000000".
                                GETUFS5(WW行, 33) = Long.Parse(SRTWK(II, 13)).ToString("000000000000").ToString
                            End If
                        End If
                    End If
                End If
            Next II

        Catch e As Exception
            Throw New Exception("DGFIS39 " & e.Message, e)
        End Try
        DGFIS39 = True

    End Function
End Class
End Namespace
