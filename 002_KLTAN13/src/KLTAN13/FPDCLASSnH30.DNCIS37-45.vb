' Copies numeric values from the shared work table SRTWK into the result tables NENCS2 to NENCS5,
' with one public function per column-5 code from "36" to "43"; code "40" is split over two
' functions. Each function scans rows 0 to inBufCnt1 and keeps a row only when column 4 is "C ",
' column 5 is its code, DSPFLG accepts it and the month in column 29 lies in the inclusive
' start-to-end range. HYOU_SEARCH_FPD gives the target row for the four key names, and columns
' from 13 onward are stored as 12-digit zero-padded strings. The functions write disjoint columns,
' so their relative call order does not change the results.
Imports Microsoft.VisualBasic
Imports System.Math
Imports System.Data.SqlClient

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Handles column-5 code "36" by copying SRTWK columns 13 to 27 of each qualifying row into
    ''' NENCS5 columns 22 to 36, so source column k lands in target column k + 9. The result is set
    ''' to False first, but a caller only ever sees True, because any failure leaves through the
    ''' rethrow in the Catch block instead of returning.
    ''' </summary>
    Public Function DNCIS37(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        ' The trailing space is part of the match, so a column-4 value of "C" without it does not
        ' qualify. JKT27 holds the code that sets each function in this file apart from the
        ' others.
        Dim JKT26 As String = "C "
        Dim JKT27 As String = "36"
        ' Row index into whichever target table was looked up last; it is reassigned before each
        ' block of writes.
        Dim inI As Integer = 0
        ' Key column names passed to HYOU_SEARCH_FPD with each qualifying row; every function here
        ' passes the same four names.
        Dim bikou0() As String = {"NENDO", "TCD", "HCD", "TUKI"}
        '初期設定
        DNCIS37 = False
        ' Date.Parse reads column 29 and both bounds under the current culture, and Long.Parse
        ' rejects empty text, decimals and values beyond the Long range. Any such error, or an
        ' index outside the arrays, ends up in the Catch below.
        Try
            ' The upper bound is inclusive, so SRTWK must hold a row at index inBufCnt1. A
            ' negative inBufCnt1 skips the loop, and the function returns True without writing
            ' anything.
            For J As Integer = 0 To inBufCnt1
                ' The two string checks come before DSPFLG and the date parsing, so rows with
                ' other codes never reach Date.Parse and cannot fail on a bad date.
                If JKT26 = SRTWK(J, 4) Then
                    If JKT27 = SRTWK(J, 5) Then
                        '表示対象チェック   ////////////////////////////////////////////////
                        If DSPFLG(SRTWK, J) Then
                            '表示対象データ
                            If Date.Parse(SRTWK(J, 29)).ToString("yyyyMM").ToString < Date.Parse(g開始年度).ToString("yyyyMM").ToString Or
                               Date.Parse(SRTWK(J, 29)).ToString("yyyyMM").ToString > Date.Parse(g終了年度).ToString("yyyyMM").ToString Then
                            Else
                                ' Reaching here means the row's yyyyMM lies within the range, ends
                                ' included, because fixed six-digit strings compare in date order.
                                ' With a start in April 2023 and an end in March 2024, "202304"
                                ' and "202403" are kept, and "202404" falls into the empty Then
                                ' branch. If two rows resolve to the same inI, the later row in
                                ' SRTWK order overwrites the earlier one.
                                inI = HYOU_SEARCH_FPD("SRTWK", J, "NENCS5", bikou0)
                                ' Each value is rewritten as a fixed 12-digit string: "1234"
                                ' becomes "000000001234" and "-1234" becomes "-000000001234". A
                                ' value with more than 12 digits keeps all of its digits.
                                NENCS5(inI, 22) = Long.Parse(SRTWK(J, 13)).ToString("000000000000")
                                NENCS5(inI, 23) = Long.Parse(SRTWK(J, 14)).ToString("000000000000")
                                NENCS5(inI, 24) = Long.Parse(SRTWK(J, 15)).ToString("000000000000")
                                NENCS5(inI, 25) = Long.Parse(SRTWK(J, 16)).ToString("000000000000")
                                NENCS5(inI, 26) = Long.Parse(SRTWK(J, 17)).ToString("000000000000")
                                NENCS5(inI, 27) = Long.Parse(SRTWK(J, 18)).ToString("000000000000")
                                NENCS5(inI, 28) = Long.Parse(SRTWK(J, 19)).ToString("000000000000")
                                NENCS5(inI, 29) = Long.Parse(SRTWK(J, 20)).ToString("000000000000")
                                NENCS5(inI, 30) = Long.Parse(SRTWK(J, 21)).ToString("000000000000")
                                NENCS5(inI, 31) = Long.Parse(SRTWK(J, 22)).ToString("000000000000")
                                NENCS5(inI, 32) = Long.Parse(SRTWK(J, 23)).ToString("000000000000")
                                NENCS5(inI, 33) = Long.Parse(SRTWK(J, 24)).ToString("000000000000")
                                NENCS5(inI, 34) = Long.Parse(SRTWK(J, 25)).ToString("000000000000")
                                NENCS5(inI, 35) = Long.Parse(SRTWK(J, 26)).ToString("000000000000")
                                NENCS5(inI, 36) = Long.Parse(SRTWK(J, 27)).ToString("000000000000")
                            End If
                        End If
                    End If
                End If
            Next J
        Catch ex As Exception
            ' The function name is put in front of the message, and the original exception is kept
            ' as the inner one. Cells already written for earlier rows stay in NENCS5, because
            ' nothing is rolled back.
            Throw New Exception("DNCIS37 " + ex.Message, ex)
        End Try
        ' Reached only after every row up to inBufCnt1 has been checked.
        DNCIS37 = True
    End Function
    ''' <summary>
    ''' Follows the same flow as DNCIS37 for code "37". Columns 13 to 27 go to NENCS5 columns 37 to
    ''' 51, continuing right after DNCIS37's block, with source column k landing in column k + 24.
    ''' </summary>
    Public Function DNCIS38(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim JKT26 As String = "C "
        Dim JKT27 As String = "37"
        Dim inI As Integer = 0
        Dim bikou0() As String = {"NENDO", "TCD", "HCD", "TUKI"}
        '初期設定
        DNCIS38 = False
        Try
            ' Each function rescans all of SRTWK, so a call costs one full pass over the rows no
            ' matter how many of them carry this code.
            For J As Integer = 0 To inBufCnt1
                If JKT26 = SRTWK(J, 4) Then
                    If JKT27 = SRTWK(J, 5) Then
                        '表示対象チェック   ////////////////////////////////////////////////
                        If DSPFLG(SRTWK, J) Then
                            '表示対象データ
                            If Date.Parse(SRTWK(J, 29)).ToString("yyyyMM").ToString < Date.Parse(g開始年度).ToString("yyyyMM").ToString Or
                               Date.Parse(SRTWK(J, 29)).ToString("yyyyMM").ToString > Date.Parse(g終了年度).ToString("yyyyMM").ToString Then
                            Else
                                inI = HYOU_SEARCH_FPD("SRTWK", J, "NENCS5", bikou0)
                                NENCS5(inI, 37) = Long.Parse(SRTWK(J, 13)).ToString("000000000000")
                                NENCS5(inI, 38) = Long.Parse(SRTWK(J, 14)).ToString("000000000000")
                                NENCS5(inI, 39) = Long.Parse(SRTWK(J, 15)).ToString("000000000000")
                                NENCS5(inI, 40) = Long.Parse(SRTWK(J, 16)).ToString("000000000000")
                                NENCS5(inI, 41) = Long.Parse(SRTWK(J, 17)).ToString("000000000000")
                                NENCS5(inI, 42) = Long.Parse(SRTWK(J, 18)).ToString("000000000000")
                                NENCS5(inI, 43) = Long.Parse(SRTWK(J, 19)).ToString("000000000000")
                                NENCS5(inI, 44) = Long.Parse(SRTWK(J, 20)).ToString("000000000000")
                                NENCS5(inI, 45) = Long.Parse(SRTWK(J, 21)).ToString("000000000000")
                                NENCS5(inI, 46) = Long.Parse(SRTWK(J, 22)).ToString("000000000000")
                                NENCS5(inI, 47) = Long.Parse(SRTWK(J, 23)).ToString("000000000000")
                                NENCS5(inI, 48) = Long.Parse(SRTWK(J, 24)).ToString("000000000000")
                                NENCS5(inI, 49) = Long.Parse(SRTWK(J, 25)).ToString("000000000000")
                                NENCS5(inI, 50) = Long.Parse(SRTWK(J, 26)).ToString("000000000000")
                                NENCS5(inI, 51) = Long.Parse(SRTWK(J, 27)).ToString("000000000000")
                            End If
                        End If
                    End If
                End If
            Next J
        Catch ex As Exception
            ' The function-name prefix lets the failing block be told apart from the others in the
            ' file, which all raise the same exception type.
            Throw New Exception("DNCIS38 " + ex.Message, ex)
        End Try
        DNCIS38 = True
    End Function
    ''' <summary>
    ''' Code "38" fills NENCS5 columns 52 to 66 from columns 13 to 27 (column k + 39). This is the
    ''' third consecutive block of fifteen, after those of DNCIS37 and DNCIS38.
    ''' </summary>
    Public Function DNCIS39(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim JKT26 As String = "C "
        Dim JKT27 As String = "38"
        Dim inI As Integer = 0
        Dim bikou0() As String = {"NENDO", "TCD", "HCD", "TUKI"}
        '初期設定
        DNCIS39 = False
        Try
            For J As Integer = 0 To inBufCnt1
                If JKT26 = SRTWK(J, 4) Then
                    If JKT27 = SRTWK(J, 5) Then
                        '表示対象チェック   ////////////////////////////////////////////////
                        If DSPFLG(SRTWK, J) Then
                            '表示対象データ
                            If Date.Parse(SRTWK(J, 29)).ToString("yyyyMM").ToString < Date.Parse(g開始年度).ToString("yyyyMM").ToString Or
                               Date.Parse(SRTWK(J, 29)).ToString("yyyyMM").ToString > Date.Parse(g終了年度).ToString("yyyyMM").ToString Then
                            Else
                                inI = HYOU_SEARCH_FPD("SRTWK", J, "NENCS5", bikou0)
                                NENCS5(inI, 52) = Long.Parse(SRTWK(J, 13)).ToString("000000000000")
                                NENCS5(inI, 53) = Long.Parse(SRTWK(J, 14)).ToString("000000000000")
                                NENCS5(inI, 54) = Long.Parse(SRTWK(J, 15)).ToString("000000000000")
                                NENCS5(inI, 55) = Long.Parse(SRTWK(J, 16)).ToString("000000000000")
                                NENCS5(inI, 56) = Long.Parse(SRTWK(J, 17)).ToString("000000000000")
                                NENCS5(inI, 57) = Long.Parse(SRTWK(J, 18)).ToString("000000000000")
                                NENCS5(inI, 58) = Long.Parse(SRTWK(J, 19)).ToString("000000000000")
                                NENCS5(inI, 59) = Long.Parse(SRTWK(J, 20)).ToString("000000000000")
                                NENCS5(inI, 60) = Long.Parse(SRTWK(J, 21)).ToString("000000000000")
                                NENCS5(inI, 61) = Long.Parse(SRTWK(J, 22)).ToString("000000000000")
                                NENCS5(inI, 62) = Long.Parse(SRTWK(J, 23)).ToString("000000000000")
                                NENCS5(inI, 63) = Long.Parse(SRTWK(J, 24)).ToString("000000000000")
                                NENCS5(inI, 64) = Long.Parse(SRTWK(J, 25)).ToString("000000000000")
                                NENCS5(inI, 65) = Long.Parse(SRTWK(J, 26)).ToString("000000000000")
                                NENCS5(inI, 66) = Long.Parse(SRTWK(J, 27)).ToString("000000000000")
                            End If
                        End If
                    End If
                End If
            Next J
        Catch ex As Exception
            Throw New Exception("DNCIS39 " + ex.Message, ex)
        End Try
        DNCIS39 = True
    End Function
    ''' <summary>
    ''' Code "39" is split across two tables. Columns 13 to 22 go to NENCS5 columns 67 to 76, and
    ''' the remaining columns 23 to 27 go to NENCS2 columns 107 to 111.
    ''' </summary>
    Public Function DNCIS40(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim JKT26 As String = "C "
        Dim JKT27 As String = "39"
        Dim inI As Integer = 0
        Dim bikou0() As String = {"NENDO", "TCD", "HCD", "TUKI"}
        '初期設定
        DNCIS40 = False
        Try
            For J As Integer = 0 To inBufCnt1
                If JKT26 = SRTWK(J, 4) Then
                    If JKT27 = SRTWK(J, 5) Then
                        '表示対象チェック   ////////////////////////////////////////////////
                        If DSPFLG(SRTWK, J) Then
                            '表示対象データ
                            If Date.Parse(SRTWK(J, 29)).ToString("yyyyMM").ToString < Date.Parse(g開始年度).ToString("yyyyMM").ToString Or
                               Date.Parse(SRTWK(J, 29)).ToString("yyyyMM").ToString > Date.Parse(g終了年度).ToString("yyyyMM").ToString Then
                            Else
                                inI = HYOU_SEARCH_FPD("SRTWK", J, "NENCS5", bikou0)
                                NENCS5(inI, 67) = Long.Parse(SRTWK(J, 13)).ToString("000000000000")
                                NENCS5(inI, 68) = Long.Parse(SRTWK(J, 14)).ToString("000000000000")
                                NENCS5(inI, 69) = Long.Parse(SRTWK(J, 15)).ToString("000000000000")
                                NENCS5(inI, 70) = Long.Parse(SRTWK(J, 16)).ToString("000000000000")
                                NENCS5(inI, 71) = Long.Parse(SRTWK(J, 17)).ToString("000000000000")
                                NENCS5(inI, 72) = Long.Parse(SRTWK(J, 18)).ToString("000000000000")
                                NENCS5(inI, 73) = Long.Parse(SRTWK(J, 19)).ToString("000000000000")
                                NENCS5(inI, 74) = Long.Parse(SRTWK(J, 20)).ToString("000000000000")
                                NENCS5(inI, 75) = Long.Parse(SRTWK(J, 21)).ToString("000000000000")
                                NENCS5(inI, 76) = Long.Parse(SRTWK(J, 22)).ToString("000000000000")
                                ' Each target table gets its own lookup. inI is overwritten here,
                                ' so from this line on it indexes NENCS2 rather than NENCS5.
                                inI = HYOU_SEARCH_FPD("SRTWK", J, "NENCS2", bikou0)
                                ' Source column 23 maps to NENCS2 column 107, an offset of 84 for
                                ' these five values.
                                NENCS2(inI, 107) = Long.Parse(SRTWK(J, 23)).ToString("000000000000")
                                NENCS2(inI, 108) = Long.Parse(SRTWK(J, 24)).ToString("000000000000")
                                NENCS2(inI, 109) = Long.Parse(SRTWK(J, 25)).ToString("000000000000")
                                NENCS2(inI, 110) = Long.Parse(SRTWK(J, 26)).ToString("000000000000")
                                NENCS2(inI, 111) = Long.Parse(SRTWK(J, 27)).ToString("000000000000")
                            End If
                        End If
                    End If
                End If
            Next J
        Catch ex As Exception
            Throw New Exception("DNCIS40 " + ex.Message, ex)
        End Try
        ' True here also covers the case where no row carried code "39".
        DNCIS40 = True
    End Function
    ''' <summary>
    ''' Handles the first part of code "40". Column 13 goes to NENCS2 column 112, right after the
    ''' 107 to 111 written by DNCIS40, and columns 14 to 19 go to NENCS3 columns 107 to 112. Columns
    ''' 20 to 27 of the same rows are left to DNCIS42.
    ''' </summary>
    Public Function DNCIS41(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim JKT26 As String = "C "
        Dim JKT27 As String = "40"
        Dim inI As Integer = 0
        Dim bikou0() As String = {"NENDO", "TCD", "HCD", "TUKI"}
        '初期設定
        DNCIS41 = False
        Try
            For J As Integer = 0 To inBufCnt1
                If JKT26 = SRTWK(J, 4) Then
                    If JKT27 = SRTWK(J, 5) Then
                        '表示対象チェック   ////////////////////////////////////////////////
                        If DSPFLG(SRTWK, J) Then
                            '表示対象データ
                            If Date.Parse(SRTWK(J, 29)).ToString("yyyyMM").ToString < Date.Parse(g開始年度).ToString("yyyyMM").ToString Or
                               Date.Parse(SRTWK(J, 29)).ToString("yyyyMM").ToString > Date.Parse(g終了年度).ToString("yyyyMM").ToString Then
                            Else
                                inI = HYOU_SEARCH_FPD("SRTWK", J, "NENCS2", bikou0)
                                NENCS2(inI, 112) = Long.Parse(SRTWK(J, 13)).ToString("000000000000")
                                ' A separate lookup for NENCS3 replaces the index found in NENCS2.
                                inI = HYOU_SEARCH_FPD("SRTWK", J, "NENCS3", bikou0)
                                NENCS3(inI, 107) = Long.Parse(SRTWK(J, 14)).ToString("000000000000")
                                NENCS3(inI, 108) = Long.Parse(SRTWK(J, 15)).ToString("000000000000")
                                NENCS3(inI, 109) = Long.Parse(SRTWK(J, 16)).ToString("000000000000")
                                NENCS3(inI, 110) = Long.Parse(SRTWK(J, 17)).ToString("000000000000")
                                NENCS3(inI, 111) = Long.Parse(SRTWK(J, 18)).ToString("000000000000")
                                NENCS3(inI, 112) = Long.Parse(SRTWK(J, 19)).ToString("000000000000")
                            End If
                        End If
                    End If
                End If
            Next J
        Catch ex As Exception
            Throw New Exception("DNCIS41 " + ex.Message, ex)
        End Try
        DNCIS41 = True
    End Function
    ''' <summary>
    ''' Selects code "40" just as DNCIS41 does, and takes the columns that function leaves. Columns
    ''' 20 to 23 go to NENCS4 columns 101 to 104, and columns 24 to 27 go to NENCS5 columns 77 to
    ''' 80, filling the gap between DNCIS40's 76 and DNCIS43's 81. Together the two functions copy
    ''' columns 13 to 27 of each "40" row.
    ''' </summary>
    Public Function DNCIS42(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim JKT26 As String = "C "
        ' Same value as in DNCIS41: the two functions read the same rows but write different
        ' cells.
        Dim JKT27 As String = "40"
        Dim inI As Integer = 0
        Dim bikou0() As String = {"NENDO", "TCD", "HCD", "TUKI"}
        '初期設定
        DNCIS42 = False
        Try
            For J As Integer = 0 To inBufCnt1
                If JKT26 = SRTWK(J, 4) Then
                    If JKT27 = SRTWK(J, 5) Then
                        '表示対象チェック   ////////////////////////////////////////////////
                        If DSPFLG(SRTWK, J) Then
                            '表示対象データ
                            If Date.Parse(SRTWK(J, 29)).ToString("yyyyMM").ToString < Date.Parse(g開始年度).ToString("yyyyMM").ToString Or
                               Date.Parse(SRTWK(J, 29)).ToString("yyyyMM").ToString > Date.Parse(g終了年度).ToString("yyyyMM").ToString Then
                            Else
                                inI = HYOU_SEARCH_FPD("SRTWK", J, "NENCS4", bikou0)
                                NENCS4(inI, 101) = Long.Parse(SRTWK(J, 20)).ToString("000000000000")
                                NENCS4(inI, 102) = Long.Parse(SRTWK(J, 21)).ToString("000000000000")
                                NENCS4(inI, 103) = Long.Parse(SRTWK(J, 22)).ToString("000000000000")
                                NENCS4(inI, 104) = Long.Parse(SRTWK(J, 23)).ToString("000000000000")
                                ' From here on inI indexes NENCS5 instead of NENCS4.
                                inI = HYOU_SEARCH_FPD("SRTWK", J, "NENCS5", bikou0)
                                NENCS5(inI, 77) = Long.Parse(SRTWK(J, 24)).ToString("000000000000")
                                NENCS5(inI, 78) = Long.Parse(SRTWK(J, 25)).ToString("000000000000")
                                NENCS5(inI, 79) = Long.Parse(SRTWK(J, 26)).ToString("000000000000")
                                NENCS5(inI, 80) = Long.Parse(SRTWK(J, 27)).ToString("000000000000")
                            End If
                        End If
                    End If
                End If
            Next J
        Catch ex As Exception
            Throw New Exception("DNCIS42 " + ex.Message, ex)
        End Try
        DNCIS42 = True
    End Function
    ''' <summary>
    ''' Code "41" fills NENCS5 columns 81 to 95 from columns 13 to 27, with source column k landing
    ''' in column k + 68.
    ''' </summary>
    Public Function DNCIS43(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim JKT26 As String = "C "
        Dim JKT27 As String = "41"
        Dim inI As Integer = 0
        Dim bikou0() As String = {"NENDO", "TCD", "HCD", "TUKI"}
        '初期設定
        DNCIS43 = False
        Try
            For J As Integer = 0 To inBufCnt1
                If JKT26 = SRTWK(J, 4) Then
                    If JKT27 = SRTWK(J, 5) Then
                        '表示対象チェック   ////////////////////////////////////////////////
                        If DSPFLG(SRTWK, J) Then
                            '表示対象データ
                            If Date.Parse(SRTWK(J, 29)).ToString("yyyyMM").ToString < Date.Parse(g開始年度).ToString("yyyyMM").ToString Or
                               Date.Parse(SRTWK(J, 29)).ToString("yyyyMM").ToString > Date.Parse(g終了年度).ToString("yyyyMM").ToString Then
                            Else
                                inI = HYOU_SEARCH_FPD("SRTWK", J, "NENCS5", bikou0)
                                NENCS5(inI, 81) = Long.Parse(SRTWK(J, 13)).ToString("000000000000")
                                NENCS5(inI, 82) = Long.Parse(SRTWK(J, 14)).ToString("000000000000")
                                NENCS5(inI, 83) = Long.Parse(SRTWK(J, 15)).ToString("000000000000")
                                NENCS5(inI, 84) = Long.Parse(SRTWK(J, 16)).ToString("000000000000")
                                NENCS5(inI, 85) = Long.Parse(SRTWK(J, 17)).ToString("000000000000")
                                NENCS5(inI, 86) = Long.Parse(SRTWK(J, 18)).ToString("000000000000")
                                NENCS5(inI, 87) = Long.Parse(SRTWK(J, 19)).ToString("000000000000")
                                NENCS5(inI, 88) = Long.Parse(SRTWK(J, 20)).ToString("000000000000")
                                NENCS5(inI, 89) = Long.Parse(SRTWK(J, 21)).ToString("000000000000")
                                NENCS5(inI, 90) = Long.Parse(SRTWK(J, 22)).ToString("000000000000")
                                NENCS5(inI, 91) = Long.Parse(SRTWK(J, 23)).ToString("000000000000")
                                NENCS5(inI, 92) = Long.Parse(SRTWK(J, 24)).ToString("000000000000")
                                NENCS5(inI, 93) = Long.Parse(SRTWK(J, 25)).ToString("000000000000")
                                NENCS5(inI, 94) = Long.Parse(SRTWK(J, 26)).ToString("000000000000")
                                NENCS5(inI, 95) = Long.Parse(SRTWK(J, 27)).ToString("000000000000")
                            End If
                        End If
                    End If
                End If
            Next J
        Catch ex As Exception
            Throw New Exception("DNCIS43 " + ex.Message, ex)
        End Try
        DNCIS43 = True
    End Function
    ''' <summary>
    ''' Code "42" fills NENCS5 columns 96 to 110 from columns 13 to 27 (column k + 83).
    ''' </summary>
    Public Function DNCIS44(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim JKT26 As String = "C "
        Dim JKT27 As String = "42"
        Dim inI As Integer = 0
        Dim bikou0() As String = {"NENDO", "TCD", "HCD", "TUKI"}
        '初期設定
        DNCIS44 = False
        Try
            For J As Integer = 0 To inBufCnt1
                If JKT26 = SRTWK(J, 4) Then
                    If JKT27 = SRTWK(J, 5) Then
                        '表示対象チェック   ////////////////////////////////////////////////
                        If DSPFLG(SRTWK, J) Then
                            '表示対象データ
                            If Date.Parse(SRTWK(J, 29)).ToString("yyyyMM").ToString < Date.Parse(g開始年度).ToString("yyyyMM").ToString Or
                               Date.Parse(SRTWK(J, 29)).ToString("yyyyMM").ToString > Date.Parse(g終了年度).ToString("yyyyMM").ToString Then
                            Else
                                inI = HYOU_SEARCH_FPD("SRTWK", J, "NENCS5", bikou0)
                                NENCS5(inI, 96) = Long.Parse(SRTWK(J, 13)).ToString("000000000000")
                                NENCS5(inI, 97) = Long.Parse(SRTWK(J, 14)).ToString("000000000000")
                                NENCS5(inI, 98) = Long.Parse(SRTWK(J, 15)).ToString("000000000000")
                                NENCS5(inI, 99) = Long.Parse(SRTWK(J, 16)).ToString("000000000000")
                                NENCS5(inI, 100) = Long.Parse(SRTWK(J, 17)).ToString("000000000000")
                                NENCS5(inI, 101) = Long.Parse(SRTWK(J, 18)).ToString("000000000000")
                                NENCS5(inI, 102) = Long.Parse(SRTWK(J, 19)).ToString("000000000000")
                                NENCS5(inI, 103) = Long.Parse(SRTWK(J, 20)).ToString("000000000000")
                                NENCS5(inI, 104) = Long.Parse(SRTWK(J, 21)).ToString("000000000000")
                                NENCS5(inI, 105) = Long.Parse(SRTWK(J, 22)).ToString("000000000000")
                                NENCS5(inI, 106) = Long.Parse(SRTWK(J, 23)).ToString("000000000000")
                                NENCS5(inI, 107) = Long.Parse(SRTWK(J, 24)).ToString("000000000000")
                                NENCS5(inI, 108) = Long.Parse(SRTWK(J, 25)).ToString("000000000000")
                                NENCS5(inI, 109) = Long.Parse(SRTWK(J, 26)).ToString("000000000000")
                                NENCS5(inI, 110) = Long.Parse(SRTWK(J, 27)).ToString("000000000000")
                            End If
                        End If
                    End If
                End If
            Next J
        Catch ex As Exception
            Throw New Exception("DNCIS44 " + ex.Message, ex)
        End Try
        DNCIS44 = True
    End Function
    ''' <summary>
    ''' Code "43" contributes only column 13, written to NENCS5 column 111. That is the last cell of
    ''' the run that starts at column 22 in DNCIS37, and columns 14 to 27 of these rows are not
    ''' read.
    ''' </summary>
    Public Function DNCIS45(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim JKT26 As String = "C "
        Dim JKT27 As String = "43"
        Dim inI As Integer = 0
        Dim bikou0() As String = {"NENDO", "TCD", "HCD", "TUKI"}
        '初期設定
        DNCIS45 = False
        Try
            For J As Integer = 0 To inBufCnt1
                If JKT26 = SRTWK(J, 4) Then
                    If JKT27 = SRTWK(J, 5) Then
                        '表示対象チェック   ////////////////////////////////////////////////
                        If DSPFLG(SRTWK, J) Then
                            '表示対象データ
                            If Date.Parse(SRTWK(J, 29)).ToString("yyyyMM").ToString < Date.Parse(g開始年度).ToString("yyyyMM").ToString Or
                               Date.Parse(SRTWK(J, 29)).ToString("yyyyMM").ToString > Date.Parse(g終了年度).ToString("yyyyMM").ToString Then
                            Else
                                inI = HYOU_SEARCH_FPD("SRTWK", J, "NENCS5", bikou0)
                                ' Only this single value is parsed, so a bad entry in columns 14
                                ' to 27 of a "43" row cannot make this function fail.
                                NENCS5(inI, 111) = Long.Parse(SRTWK(J, 13)).ToString("000000000000")
                            End If
                        End If
                    End If
                End If
            Next J
        Catch ex As Exception
            Throw New Exception("DNCIS45 " + ex.Message, ex)
        End Try
        DNCIS45 = True
    End Function
End Class
End Namespace
