' Copies monthly amounts from the shared sort buffer SRTWK into the year tables NENFS, NENFS2,
' NENFS3 and NENFS4, with one method for each two-digit code from "24" to "33" in column 5. Each
' method walks SRTWK rows 0 to inBufCnt1 and keeps a row only when all of these hold: column 4 is
' "F ", the code matches, DSPFLG accepts the row, and column 29 lies in the given year range. For
' each kept row it locates the target row with HYOU_SEARCH_FPD and writes SRTWK columns 13 to 27
' as 12-digit zero-padded strings into a fixed run of target columns. The runs of the ten methods
' never overlap, so each method fills its own slice of the tables.
Namespace KLTAN13

    Partial Public Class FPDCLASSnH30


        ''' <summary>
        ''' Handles code "24": its fifteen values go to NENFS4 columns 27 to 41, so target column =
        ''' source column + 14. It returns True whenever it returns at all; a failure anywhere in
        ''' the loop reaches the caller as an exception, never as False.
        ''' </summary>
        Public Function DNFIS24(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
            ' The department value includes a trailing space, so a column 4 value of plain "F"
            ' does not match.
            Dim BUMON_WK As String = "F "
            Dim TANAME_WK As String = "24"
            ' Set afresh by each lookup, and only used right after it.
            Dim MEMOPOS As Integer = 0
            ' Key field names passed to every HYOU_SEARCH_FPD call in these methods, whichever
            ' table is the target.
            Dim fld() As String = {"NENDO", "TCD", "HCD", "TUKI"}
            ' The caller never receives this False default. The Catch always rethrows, so the
            ' method only returns after the loop has finished and the result has been set to True.
            DNFIS24 = False

            Try
                ' inBufCnt1 is treated as the last index, inclusive, not as a count. If it lies
                ' past SRTWK's upper bound, an IndexOutOfRangeException is raised and wrapped by
                ' the Catch below.
                For IX As Integer = 0 To inBufCnt1
                    ' AndAlso short-circuits, so DSPFLG only runs for rows that already match both
                    ' the department and the code.
                    If BUMON_WK = SRTWK(IX, 4) AndAlso
                        TANAME_WK = SRTWK(IX, 5) AndAlso
                        DSPFLG(SRTWK, IX) Then
                        ' Not (year < start Or year > end) keeps start <= year <= end, inclusive
                        ' at both ends, using string comparison. With start "2019" and end "2021",
                        ' the years "2019" to "2021" pass and "2022" fails. The ordering only
                        ' matches numeric order for strings of equal length, since "999" sorts
                        ' after "2020".
                        If Not (SRTWK(IX, 29) < g開始年度 Or
                                SRTWK(IX, 29) > g終了年度) Then
                            ' Finds the NENFS4 row for this SRTWK row's NENDO, TCD, HCD and TUKI.
                            ' If two kept rows resolve to the same position, the later row's
                            ' values replace the earlier ones.
                            MEMOPOS = HYOU_SEARCH_FPD(
                                "SRTWK", IX, "NENFS4", fld)
                            ' Long.Parse followed by the twelve-zero format pads on the left, so
                            ' "123" becomes "000000000123". Empty or non-numeric text, or a value
                            ' outside Long range, throws. A value of more than 12 digits is not
                            ' cut short, and a negative value keeps its sign in front: -123
                            ' becomes "-000000000123".
                            NENFS4(MEMOPOS, 27) = Long.Parse(SRTWK(IX, 13)).ToString("000000000000")
                            NENFS4(MEMOPOS, 28) = Long.Parse(SRTWK(IX, 14)).ToString("000000000000")
                            NENFS4(MEMOPOS, 29) = Long.Parse(SRTWK(IX, 15)).ToString("000000000000")
                            NENFS4(MEMOPOS, 30) = Long.Parse(SRTWK(IX, 16)).ToString("000000000000")
                            NENFS4(MEMOPOS, 31) = Long.Parse(SRTWK(IX, 17)).ToString("000000000000")
                            NENFS4(MEMOPOS, 32) = Long.Parse(SRTWK(IX, 18)).ToString("000000000000")
                            NENFS4(MEMOPOS, 33) = Long.Parse(SRTWK(IX, 19)).ToString("000000000000")
                            NENFS4(MEMOPOS, 34) = Long.Parse(SRTWK(IX, 20)).ToString("000000000000")
                            NENFS4(MEMOPOS, 35) = Long.Parse(SRTWK(IX, 21)).ToString("000000000000")
                            NENFS4(MEMOPOS, 36) = Long.Parse(SRTWK(IX, 22)).ToString("000000000000")
                            NENFS4(MEMOPOS, 37) = Long.Parse(SRTWK(IX, 23)).ToString("000000000000")
                            NENFS4(MEMOPOS, 38) = Long.Parse(SRTWK(IX, 24)).ToString("000000000000")
                            NENFS4(MEMOPOS, 39) = Long.Parse(SRTWK(IX, 25)).ToString("000000000000")
                            NENFS4(MEMOPOS, 40) = Long.Parse(SRTWK(IX, 26)).ToString("000000000000")
                            ' Column 27 is the last of the source columns 13 to 27, which every
                            ' method in this file reads in full.
                            NENFS4(MEMOPOS, 41) = Long.Parse(SRTWK(IX, 27)).ToString("000000000000")
                        End If
                    End If
                Next

            Catch ex As Exception
                ' The method name is prefixed to the message and the original exception is kept as
                ' InnerException. Nothing is rolled back: rows written before the failure, and
                ' earlier columns of the failing row, stay in NENFS4.
                Throw New Exception("DNFIS24 " & ex.Message, ex)
            End Try
            DNFIS24 = True
            Return DNFIS24
        End Function

        ''' <summary>
        ''' Handles code "25" with the same selection as DNFIS24. Its fifteen values fill NENFS4
        ''' columns 42 to 56 (offset 29), right after DNFIS24's run ends at 41.
        ''' </summary>
        Public Function DNFIS25(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
            Dim BUMON_WK As String = "F "
            Dim TANAME_WK As String = "25"
            Dim MEMOPOS As Integer = 0
            Dim fld() As String = {"NENDO", "TCD", "HCD", "TUKI"}
            DNFIS25 = False

            Try
                ' The same inclusive bound as in the other methods, so inBufCnt1 must not exceed
                ' SRTWK's last row index.
                For IX As Integer = 0 To inBufCnt1
                    If BUMON_WK = SRTWK(IX, 4) AndAlso
                        TANAME_WK = SRTWK(IX, 5) AndAlso
                        DSPFLG(SRTWK, IX) Then
                        If Not (SRTWK(IX, 29) < g開始年度 Or
                                SRTWK(IX, 29) > g終了年度) Then
                            ' The lookup is repeated for every kept row because each row can
                            ' resolve to a different NENFS4 position.
                            MEMOPOS = HYOU_SEARCH_FPD(
                                "SRTWK", IX, "NENFS4", fld)
                            NENFS4(MEMOPOS, 42) = Long.Parse(SRTWK(IX, 13)).ToString("000000000000")
                            NENFS4(MEMOPOS, 43) = Long.Parse(SRTWK(IX, 14)).ToString("000000000000")
                            NENFS4(MEMOPOS, 44) = Long.Parse(SRTWK(IX, 15)).ToString("000000000000")
                            NENFS4(MEMOPOS, 45) = Long.Parse(SRTWK(IX, 16)).ToString("000000000000")
                            NENFS4(MEMOPOS, 46) = Long.Parse(SRTWK(IX, 17)).ToString("000000000000")
                            NENFS4(MEMOPOS, 47) = Long.Parse(SRTWK(IX, 18)).ToString("000000000000")
                            NENFS4(MEMOPOS, 48) = Long.Parse(SRTWK(IX, 19)).ToString("000000000000")
                            NENFS4(MEMOPOS, 49) = Long.Parse(SRTWK(IX, 20)).ToString("000000000000")
                            NENFS4(MEMOPOS, 50) = Long.Parse(SRTWK(IX, 21)).ToString("000000000000")
                            NENFS4(MEMOPOS, 51) = Long.Parse(SRTWK(IX, 22)).ToString("000000000000")
                            NENFS4(MEMOPOS, 52) = Long.Parse(SRTWK(IX, 23)).ToString("000000000000")
                            NENFS4(MEMOPOS, 53) = Long.Parse(SRTWK(IX, 24)).ToString("000000000000")
                            NENFS4(MEMOPOS, 54) = Long.Parse(SRTWK(IX, 25)).ToString("000000000000")
                            NENFS4(MEMOPOS, 55) = Long.Parse(SRTWK(IX, 26)).ToString("000000000000")
                            NENFS4(MEMOPOS, 56) = Long.Parse(SRTWK(IX, 27)).ToString("000000000000")
                        End If
                    End If
                Next

            Catch ex As Exception
                ' Wraps the failure with this method's name, so the caller can tell which code
                ' failed.
                Throw New Exception("DNFIS25 " & ex.Message, ex)
            End Try
            DNFIS25 = True
            Return DNFIS25
        End Function

        ''' <summary>
        ''' Handles code "26", which splits its values across two tables. SRTWK 13 and 14 go to
        ''' NENFS4 columns 57 and 58; SRTWK 15 to 27 go to NENFS columns 216 to 228.
        ''' </summary>
        Public Function DNFIS26(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
            Dim BUMON_WK As String = "F "
            Dim TANAME_WK As String = "26"
            Dim MEMOPOS As Integer = 0
            Dim fld() As String = {"NENDO", "TCD", "HCD", "TUKI"}
            DNFIS26 = False

            Try
                For IX As Integer = 0 To inBufCnt1
                    If BUMON_WK = SRTWK(IX, 4) AndAlso
                        TANAME_WK = SRTWK(IX, 5) AndAlso
                        DSPFLG(SRTWK, IX) Then
                        If Not (SRTWK(IX, 29) < g開始年度 Or
                                SRTWK(IX, 29) > g終了年度) Then
                            ' This first lookup only serves the two NENFS4 columns below.
                            MEMOPOS = HYOU_SEARCH_FPD(
                                "SRTWK", IX, "NENFS4", fld)
                            NENFS4(MEMOPOS, 57) = Long.Parse(SRTWK(IX, 13)).ToString("000000000000")
                            NENFS4(MEMOPOS, 58) = Long.Parse(SRTWK(IX, 14)).ToString("000000000000")
                            ' NENFS needs its own lookup because a key's row in NENFS4 need not be
                            ' at the same position in NENFS. Reusing the NENFS4 position would
                            ' write into another key's row.
                            MEMOPOS = HYOU_SEARCH_FPD(
                                "SRTWK", IX, "NENFS", fld)
                            ' Offset 201 here: SRTWK 15 maps to NENFS 216 and SRTWK 27 to NENFS
                            ' 228.
                            NENFS(MEMOPOS, 216) = Long.Parse(SRTWK(IX, 15)).ToString("000000000000")
                            NENFS(MEMOPOS, 217) = Long.Parse(SRTWK(IX, 16)).ToString("000000000000")
                            NENFS(MEMOPOS, 218) = Long.Parse(SRTWK(IX, 17)).ToString("000000000000")
                            NENFS(MEMOPOS, 219) = Long.Parse(SRTWK(IX, 18)).ToString("000000000000")
                            NENFS(MEMOPOS, 220) = Long.Parse(SRTWK(IX, 19)).ToString("000000000000")
                            NENFS(MEMOPOS, 221) = Long.Parse(SRTWK(IX, 20)).ToString("000000000000")
                            NENFS(MEMOPOS, 222) = Long.Parse(SRTWK(IX, 21)).ToString("000000000000")
                            NENFS(MEMOPOS, 223) = Long.Parse(SRTWK(IX, 22)).ToString("000000000000")
                            NENFS(MEMOPOS, 224) = Long.Parse(SRTWK(IX, 23)).ToString("000000000000")
                            NENFS(MEMOPOS, 225) = Long.Parse(SRTWK(IX, 24)).ToString("000000000000")
                            NENFS(MEMOPOS, 226) = Long.Parse(SRTWK(IX, 25)).ToString("000000000000")
                            NENFS(MEMOPOS, 227) = Long.Parse(SRTWK(IX, 26)).ToString("000000000000")
                            NENFS(MEMOPOS, 228) = Long.Parse(SRTWK(IX, 27)).ToString("000000000000")
                        End If
                    End If
                Next

            Catch ex As Exception
                ' Any NENFS4 columns already written for the failing row stay in place, even if
                ' the NENFS writes never happened.
                Throw New Exception("DNFIS26 " & ex.Message, ex)
            End Try
            DNFIS26 = True
            Return DNFIS26
        End Function

        ''' <summary>
        ''' Handles code "27". SRTWK 13 to 23 continue NENFS at columns 229 to 239, and SRTWK 24 to
        ''' 27 start NENFS2 at columns 59 to 62.
        ''' </summary>
        Public Function DNFIS27(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
            Dim BUMON_WK As String = "F "
            Dim TANAME_WK As String = "27"
            Dim MEMOPOS As Integer = 0
            Dim fld() As String = {"NENDO", "TCD", "HCD", "TUKI"}
            DNFIS27 = False

            Try
                For IX As Integer = 0 To inBufCnt1
                    If BUMON_WK = SRTWK(IX, 4) AndAlso
                        TANAME_WK = SRTWK(IX, 5) AndAlso
                        DSPFLG(SRTWK, IX) Then
                        If Not (SRTWK(IX, 29) < g開始年度 Or
                                SRTWK(IX, 29) > g終了年度) Then
                            ' The first target here is NENFS, unlike codes 24 and 25, which write
                            ' only NENFS4.
                            MEMOPOS = HYOU_SEARCH_FPD(
                            "SRTWK", IX, "NENFS", fld)
                            ' Offset 216: SRTWK 13 maps to NENFS 229, directly after DNFIS26's
                            ' last column, 228.
                            NENFS(MEMOPOS, 229) = Long.Parse(SRTWK(IX, 13)).ToString("000000000000")
                            NENFS(MEMOPOS, 230) = Long.Parse(SRTWK(IX, 14)).ToString("000000000000")
                            NENFS(MEMOPOS, 231) = Long.Parse(SRTWK(IX, 15)).ToString("000000000000")
                            NENFS(MEMOPOS, 232) = Long.Parse(SRTWK(IX, 16)).ToString("000000000000")
                            NENFS(MEMOPOS, 233) = Long.Parse(SRTWK(IX, 17)).ToString("000000000000")
                            NENFS(MEMOPOS, 234) = Long.Parse(SRTWK(IX, 18)).ToString("000000000000")
                            NENFS(MEMOPOS, 235) = Long.Parse(SRTWK(IX, 19)).ToString("000000000000")
                            NENFS(MEMOPOS, 236) = Long.Parse(SRTWK(IX, 20)).ToString("000000000000")
                            NENFS(MEMOPOS, 237) = Long.Parse(SRTWK(IX, 21)).ToString("000000000000")
                            NENFS(MEMOPOS, 238) = Long.Parse(SRTWK(IX, 22)).ToString("000000000000")
                            NENFS(MEMOPOS, 239) = Long.Parse(SRTWK(IX, 23)).ToString("000000000000")
                            ' A separate lookup for NENFS2, using the same key fields and the same
                            ' SRTWK row.
                            MEMOPOS = HYOU_SEARCH_FPD(
                                "SRTWK", IX, "NENFS2", fld)
                            ' Offset 35: SRTWK 24 to 27 map to NENFS2 59 to 62.
                            NENFS2(MEMOPOS, 59) = Long.Parse(SRTWK(IX, 24)).ToString("000000000000")
                            NENFS2(MEMOPOS, 60) = Long.Parse(SRTWK(IX, 25)).ToString("000000000000")
                            NENFS2(MEMOPOS, 61) = Long.Parse(SRTWK(IX, 26)).ToString("000000000000")
                            NENFS2(MEMOPOS, 62) = Long.Parse(SRTWK(IX, 27)).ToString("000000000000")
                        End If
                    End If
                Next

            Catch ex As Exception
                ' Wraps the failure with this method's name. Earlier NENFS writes for this row
                ' remain.
                Throw New Exception("DNFIS27 " & ex.Message, ex)
            End Try
            DNFIS27 = True
            Return DNFIS27
        End Function

        ''' <summary>
        ''' Handles code "28": all fifteen values go to NENFS2 columns 63 to 77, continuing from
        ''' DNFIS27's 59 to 62.
        ''' </summary>
        Public Function DNFIS28(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
            Dim BUMON_WK As String = "F "
            Dim TANAME_WK As String = "28"
            Dim MEMOPOS As Integer = 0
            Dim fld() As String = {"NENDO", "TCD", "HCD", "TUKI"}
            DNFIS28 = False

            Try
                For IX As Integer = 0 To inBufCnt1
                    If BUMON_WK = SRTWK(IX, 4) AndAlso
                        TANAME_WK = SRTWK(IX, 5) AndAlso
                        DSPFLG(SRTWK, IX) Then
                        If Not (SRTWK(IX, 29) < g開始年度 Or
                                SRTWK(IX, 29) > g終了年度) Then
                            ' Only one lookup is needed, since every column of this code lands in
                            ' NENFS2.
                            MEMOPOS = HYOU_SEARCH_FPD(
                                "SRTWK", IX, "NENFS2", fld)
                            ' Offset 50: SRTWK 13 maps to NENFS2 63, and SRTWK 27 to NENFS2 77.
                            NENFS2(MEMOPOS, 63) = Long.Parse(SRTWK(IX, 13)).ToString("000000000000")
                            NENFS2(MEMOPOS, 64) = Long.Parse(SRTWK(IX, 14)).ToString("000000000000")
                            NENFS2(MEMOPOS, 65) = Long.Parse(SRTWK(IX, 15)).ToString("000000000000")
                            NENFS2(MEMOPOS, 66) = Long.Parse(SRTWK(IX, 16)).ToString("000000000000")
                            NENFS2(MEMOPOS, 67) = Long.Parse(SRTWK(IX, 17)).ToString("000000000000")
                            NENFS2(MEMOPOS, 68) = Long.Parse(SRTWK(IX, 18)).ToString("000000000000")
                            NENFS2(MEMOPOS, 69) = Long.Parse(SRTWK(IX, 19)).ToString("000000000000")
                            NENFS2(MEMOPOS, 70) = Long.Parse(SRTWK(IX, 20)).ToString("000000000000")
                            NENFS2(MEMOPOS, 71) = Long.Parse(SRTWK(IX, 21)).ToString("000000000000")
                            NENFS2(MEMOPOS, 72) = Long.Parse(SRTWK(IX, 22)).ToString("000000000000")
                            NENFS2(MEMOPOS, 73) = Long.Parse(SRTWK(IX, 23)).ToString("000000000000")
                            NENFS2(MEMOPOS, 74) = Long.Parse(SRTWK(IX, 24)).ToString("000000000000")
                            NENFS2(MEMOPOS, 75) = Long.Parse(SRTWK(IX, 25)).ToString("000000000000")
                            NENFS2(MEMOPOS, 76) = Long.Parse(SRTWK(IX, 26)).ToString("000000000000")
                            NENFS2(MEMOPOS, 77) = Long.Parse(SRTWK(IX, 27)).ToString("000000000000")
                        End If
                    End If
                Next

            Catch ex As Exception
                ' Wraps the failure with this method's name.
                Throw New Exception("DNFIS28 " & ex.Message, ex)
            End Try
            DNFIS28 = True
            Return DNFIS28
        End Function

        ''' <summary>
        ''' Handles code "29". SRTWK 13 to 17 finish NENFS2 at columns 78 to 82, and SRTWK 18 to 27
        ''' start NENFS3 at columns 59 to 68.
        ''' </summary>
        Public Function DNFIS29(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
            Dim BUMON_WK As String = "F "
            Dim TANAME_WK As String = "29"
            Dim MEMOPOS As Integer = 0
            Dim fld() As String = {"NENDO", "TCD", "HCD", "TUKI"}
            DNFIS29 = False

            Try
                For IX As Integer = 0 To inBufCnt1
                    If BUMON_WK = SRTWK(IX, 4) AndAlso
                        TANAME_WK = SRTWK(IX, 5) AndAlso
                        DSPFLG(SRTWK, IX) Then
                        If Not (SRTWK(IX, 29) < g開始年度 Or
                                SRTWK(IX, 29) > g終了年度) Then
                            MEMOPOS = HYOU_SEARCH_FPD(
                                "SRTWK", IX, "NENFS2", fld)
                            ' Offset 65 for the NENFS2 part: SRTWK 13 maps to NENFS2 78.
                            NENFS2(MEMOPOS, 78) = Long.Parse(SRTWK(IX, 13)).ToString("000000000000")
                            NENFS2(MEMOPOS, 79) = Long.Parse(SRTWK(IX, 14)).ToString("000000000000")
                            NENFS2(MEMOPOS, 80) = Long.Parse(SRTWK(IX, 15)).ToString("000000000000")
                            NENFS2(MEMOPOS, 81) = Long.Parse(SRTWK(IX, 16)).ToString("000000000000")
                            NENFS2(MEMOPOS, 82) = Long.Parse(SRTWK(IX, 17)).ToString("000000000000")
                            ' NENFS3 gets its own position for the same key before the remaining
                            ' ten values are written.
                            MEMOPOS = HYOU_SEARCH_FPD(
                                "SRTWK", IX, "NENFS3", fld)
                            ' Offset 41: SRTWK 18 maps to NENFS3 59, and SRTWK 27 to NENFS3 68.
                            NENFS3(MEMOPOS, 59) = Long.Parse(SRTWK(IX, 18)).ToString("000000000000")
                            NENFS3(MEMOPOS, 60) = Long.Parse(SRTWK(IX, 19)).ToString("000000000000")
                            NENFS3(MEMOPOS, 61) = Long.Parse(SRTWK(IX, 20)).ToString("000000000000")
                            NENFS3(MEMOPOS, 62) = Long.Parse(SRTWK(IX, 21)).ToString("000000000000")
                            NENFS3(MEMOPOS, 63) = Long.Parse(SRTWK(IX, 22)).ToString("000000000000")
                            NENFS3(MEMOPOS, 64) = Long.Parse(SRTWK(IX, 23)).ToString("000000000000")
                            NENFS3(MEMOPOS, 65) = Long.Parse(SRTWK(IX, 24)).ToString("000000000000")
                            NENFS3(MEMOPOS, 66) = Long.Parse(SRTWK(IX, 25)).ToString("000000000000")
                            NENFS3(MEMOPOS, 67) = Long.Parse(SRTWK(IX, 26)).ToString("000000000000")
                            NENFS3(MEMOPOS, 68) = Long.Parse(SRTWK(IX, 27)).ToString("000000000000")
                        End If
                    End If
                Next

            Catch ex As Exception
                ' Wraps the failure with this method's name. NENFS2 writes already made for the
                ' row remain.
                Throw New Exception("DNFIS29 " & ex.Message, ex)
            End Try
            DNFIS29 = True
            Return DNFIS29
        End Function

        ''' <summary>
        ''' Handles code "30". SRTWK 13 to 26 go to NENFS3 columns 69 to 82. Its last value, SRTWK
        ''' 27, goes alone to NENFS4 column 59, between DNFIS26's columns 57 and 58 and DNFIS31's
        ''' 60.
        ''' </summary>
        Public Function DNFIS30(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
            Dim BUMON_WK As String = "F "
            Dim TANAME_WK As String = "30"
            Dim MEMOPOS As Integer = 0
            Dim fld() As String = {"NENDO", "TCD", "HCD", "TUKI"}
            DNFIS30 = False

            Try
                For IX As Integer = 0 To inBufCnt1
                    If BUMON_WK = SRTWK(IX, 4) AndAlso
                        TANAME_WK = SRTWK(IX, 5) AndAlso
                        DSPFLG(SRTWK, IX) Then
                        If Not (SRTWK(IX, 29) < g開始年度 Or
                                SRTWK(IX, 29) > g終了年度) Then
                            MEMOPOS = HYOU_SEARCH_FPD(
                                "SRTWK", IX, "NENFS3", fld)
                            ' Offset 56: SRTWK 13 maps to NENFS3 69, continuing from DNFIS29's 68.
                            NENFS3(MEMOPOS, 69) = Long.Parse(SRTWK(IX, 13)).ToString("000000000000")
                            NENFS3(MEMOPOS, 70) = Long.Parse(SRTWK(IX, 14)).ToString("000000000000")
                            NENFS3(MEMOPOS, 71) = Long.Parse(SRTWK(IX, 15)).ToString("000000000000")
                            NENFS3(MEMOPOS, 72) = Long.Parse(SRTWK(IX, 16)).ToString("000000000000")
                            NENFS3(MEMOPOS, 73) = Long.Parse(SRTWK(IX, 17)).ToString("000000000000")
                            NENFS3(MEMOPOS, 74) = Long.Parse(SRTWK(IX, 18)).ToString("000000000000")
                            NENFS3(MEMOPOS, 75) = Long.Parse(SRTWK(IX, 19)).ToString("000000000000")
                            NENFS3(MEMOPOS, 76) = Long.Parse(SRTWK(IX, 20)).ToString("000000000000")
                            NENFS3(MEMOPOS, 77) = Long.Parse(SRTWK(IX, 21)).ToString("000000000000")
                            NENFS3(MEMOPOS, 78) = Long.Parse(SRTWK(IX, 22)).ToString("000000000000")
                            NENFS3(MEMOPOS, 79) = Long.Parse(SRTWK(IX, 23)).ToString("000000000000")
                            NENFS3(MEMOPOS, 80) = Long.Parse(SRTWK(IX, 24)).ToString("000000000000")
                            NENFS3(MEMOPOS, 81) = Long.Parse(SRTWK(IX, 25)).ToString("000000000000")
                            NENFS3(MEMOPOS, 82) = Long.Parse(SRTWK(IX, 26)).ToString("000000000000")
                            ' A full lookup is still needed for the single NENFS4 column, because
                            ' the NENFS3 position does not apply to NENFS4.
                            MEMOPOS = HYOU_SEARCH_FPD(
                                "SRTWK", IX, "NENFS4", fld)
                            NENFS4(MEMOPOS, 59) = Long.Parse(SRTWK(IX, 27)).ToString("000000000000")
                        End If
                    End If
                Next

            Catch ex As Exception
                ' Wraps the failure with this method's name.
                Throw New Exception("DNFIS30 " & ex.Message, ex)
            End Try
            DNFIS30 = True
            Return DNFIS30
        End Function

        ''' <summary>
        ''' Handles code "31": all fifteen values go to NENFS4 columns 60 to 74 (offset 47),
        ''' directly after DNFIS30's column 59.
        ''' </summary>
        Public Function DNFIS31(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
            Dim BUMON_WK As String = "F "
            Dim TANAME_WK As String = "31"
            Dim MEMOPOS As Integer = 0
            Dim fld() As String = {"NENDO", "TCD", "HCD", "TUKI"}
            DNFIS31 = False

            Try
                For IX As Integer = 0 To inBufCnt1
                    If BUMON_WK = SRTWK(IX, 4) AndAlso
                        TANAME_WK = SRTWK(IX, 5) AndAlso
                        DSPFLG(SRTWK, IX) Then
                        If Not (SRTWK(IX, 29) < g開始年度 Or
                                SRTWK(IX, 29) > g終了年度) Then
                            ' A single lookup covers this code, since every column lands in
                            ' NENFS4.
                            MEMOPOS = HYOU_SEARCH_FPD(
                                "SRTWK", IX, "NENFS4", fld)
                            NENFS4(MEMOPOS, 60) = Long.Parse(SRTWK(IX, 13)).ToString("000000000000")
                            NENFS4(MEMOPOS, 61) = Long.Parse(SRTWK(IX, 14)).ToString("000000000000")
                            NENFS4(MEMOPOS, 62) = Long.Parse(SRTWK(IX, 15)).ToString("000000000000")
                            NENFS4(MEMOPOS, 63) = Long.Parse(SRTWK(IX, 16)).ToString("000000000000")
                            NENFS4(MEMOPOS, 64) = Long.Parse(SRTWK(IX, 17)).ToString("000000000000")
                            NENFS4(MEMOPOS, 65) = Long.Parse(SRTWK(IX, 18)).ToString("000000000000")
                            NENFS4(MEMOPOS, 66) = Long.Parse(SRTWK(IX, 19)).ToString("000000000000")
                            NENFS4(MEMOPOS, 67) = Long.Parse(SRTWK(IX, 20)).ToString("000000000000")
                            NENFS4(MEMOPOS, 68) = Long.Parse(SRTWK(IX, 21)).ToString("000000000000")
                            NENFS4(MEMOPOS, 69) = Long.Parse(SRTWK(IX, 22)).ToString("000000000000")
                            NENFS4(MEMOPOS, 70) = Long.Parse(SRTWK(IX, 23)).ToString("000000000000")
                            NENFS4(MEMOPOS, 71) = Long.Parse(SRTWK(IX, 24)).ToString("000000000000")
                            NENFS4(MEMOPOS, 72) = Long.Parse(SRTWK(IX, 25)).ToString("000000000000")
                            NENFS4(MEMOPOS, 73) = Long.Parse(SRTWK(IX, 26)).ToString("000000000000")
                            NENFS4(MEMOPOS, 74) = Long.Parse(SRTWK(IX, 27)).ToString("000000000000")
                        End If
                    End If
                Next

            Catch ex As Exception
                ' Wraps the failure with this method's name.
                Throw New Exception("DNFIS31 " & ex.Message, ex)
            End Try
            DNFIS31 = True
            Return DNFIS31
        End Function

        ''' <summary>
        ''' Handles code "32". SRTWK 13 and 14 go to NENFS4 columns 75 and 76, which completes the
        ''' NENFS4 run from 27 to 76. SRTWK 15 to 27 go to NENFS2 columns 83 to 95.
        ''' </summary>
        Public Function DNFIS32(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
            Dim BUMON_WK As String = "F "
            Dim TANAME_WK As String = "32"
            Dim MEMOPOS As Integer = 0
            Dim fld() As String = {"NENDO", "TCD", "HCD", "TUKI"}
            DNFIS32 = False

            Try
                For IX As Integer = 0 To inBufCnt1
                    If BUMON_WK = SRTWK(IX, 4) AndAlso
                        TANAME_WK = SRTWK(IX, 5) AndAlso
                        DSPFLG(SRTWK, IX) Then
                        If Not (SRTWK(IX, 29) < g開始年度 Or
                            SRTWK(IX, 29) > g終了年度) Then
                            MEMOPOS = HYOU_SEARCH_FPD(
                                "SRTWK", IX, "NENFS4", fld)
                            ' Offset 62 for these two NENFS4 columns.
                            NENFS4(MEMOPOS, 75) = Long.Parse(SRTWK(IX, 13)).ToString("000000000000")
                            NENFS4(MEMOPOS, 76) = Long.Parse(SRTWK(IX, 14)).ToString("000000000000")
                            ' NENFS2 needs its own lookup for the same key. Its run resumes at 83,
                            ' after DNFIS29's 82.
                            MEMOPOS = HYOU_SEARCH_FPD(
                                "SRTWK", IX, "NENFS2", fld)
                            ' Offset 68: SRTWK 15 maps to NENFS2 83, and SRTWK 27 to NENFS2 95.
                            NENFS2(MEMOPOS, 83) = Long.Parse(SRTWK(IX, 15)).ToString("000000000000")
                            NENFS2(MEMOPOS, 84) = Long.Parse(SRTWK(IX, 16)).ToString("000000000000")
                            NENFS2(MEMOPOS, 85) = Long.Parse(SRTWK(IX, 17)).ToString("000000000000")
                            NENFS2(MEMOPOS, 86) = Long.Parse(SRTWK(IX, 18)).ToString("000000000000")
                            NENFS2(MEMOPOS, 87) = Long.Parse(SRTWK(IX, 19)).ToString("000000000000")
                            NENFS2(MEMOPOS, 88) = Long.Parse(SRTWK(IX, 20)).ToString("000000000000")
                            NENFS2(MEMOPOS, 89) = Long.Parse(SRTWK(IX, 21)).ToString("000000000000")
                            NENFS2(MEMOPOS, 90) = Long.Parse(SRTWK(IX, 22)).ToString("000000000000")
                            NENFS2(MEMOPOS, 91) = Long.Parse(SRTWK(IX, 23)).ToString("000000000000")
                            NENFS2(MEMOPOS, 92) = Long.Parse(SRTWK(IX, 24)).ToString("000000000000")
                            NENFS2(MEMOPOS, 93) = Long.Parse(SRTWK(IX, 25)).ToString("000000000000")
                            NENFS2(MEMOPOS, 94) = Long.Parse(SRTWK(IX, 26)).ToString("000000000000")
                            NENFS2(MEMOPOS, 95) = Long.Parse(SRTWK(IX, 27)).ToString("000000000000")
                        End If
                    End If
                Next

            Catch ex As Exception
                ' Wraps the failure with this method's name.
                Throw New Exception("DNFIS32 " & ex.Message, ex)
            End Try
            DNFIS32 = True
            Return DNFIS32
        End Function

        ''' <summary>
        ''' Handles code "33". SRTWK 13 to 23 go to NENFS2 columns 96 to 106, closing the NENFS2 run
        ''' from 59 to 106. SRTWK 24 to 27 go to NENFS3 columns 83 to 86, closing the NENFS3 run
        ''' from 59 to 86.
        ''' </summary>
        Public Function DNFIS33(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
            Dim BUMON_WK As String = "F "
            Dim TANAME_WK As String = "33"
            Dim MEMOPOS As Integer = 0
            Dim fld() As String = {"NENDO", "TCD", "HCD", "TUKI"}
            DNFIS33 = False

            Try
                For IX As Integer = 0 To inBufCnt1
                    If BUMON_WK = SRTWK(IX, 4) AndAlso
                        TANAME_WK = SRTWK(IX, 5) AndAlso
                        DSPFLG(SRTWK, IX) Then
                        If Not (SRTWK(IX, 29) < g開始年度 Or
                            SRTWK(IX, 29) > g終了年度) Then
                            MEMOPOS = HYOU_SEARCH_FPD(
                                "SRTWK", IX, "NENFS2", fld)
                            ' Offset 83: SRTWK 13 maps to NENFS2 96, right after DNFIS32's 95.
                            NENFS2(MEMOPOS, 96) = Long.Parse(SRTWK(IX, 13)).ToString("000000000000")
                            NENFS2(MEMOPOS, 97) = Long.Parse(SRTWK(IX, 14)).ToString("000000000000")
                            NENFS2(MEMOPOS, 98) = Long.Parse(SRTWK(IX, 15)).ToString("000000000000")
                            NENFS2(MEMOPOS, 99) = Long.Parse(SRTWK(IX, 16)).ToString("000000000000")
                            NENFS2(MEMOPOS, 100) = Long.Parse(SRTWK(IX, 17)).ToString("000000000000")
                            NENFS2(MEMOPOS, 101) = Long.Parse(SRTWK(IX, 18)).ToString("000000000000")
                            NENFS2(MEMOPOS, 102) = Long.Parse(SRTWK(IX, 19)).ToString("000000000000")
                            NENFS2(MEMOPOS, 103) = Long.Parse(SRTWK(IX, 20)).ToString("000000000000")
                            NENFS2(MEMOPOS, 104) = Long.Parse(SRTWK(IX, 21)).ToString("000000000000")
                            NENFS2(MEMOPOS, 105) = Long.Parse(SRTWK(IX, 22)).ToString("000000000000")
                            NENFS2(MEMOPOS, 106) = Long.Parse(SRTWK(IX, 23)).ToString("000000000000")
                            ' NENFS3 is looked up separately, because its position for the key
                            ' need not match NENFS2's.
                            MEMOPOS = HYOU_SEARCH_FPD(
                                "SRTWK", IX, "NENFS3", fld)
                            ' Offset 59: SRTWK 24 maps to NENFS3 83, after DNFIS30's 82.
                            NENFS3(MEMOPOS, 83) = Long.Parse(SRTWK(IX, 24)).ToString("000000000000")
                            NENFS3(MEMOPOS, 84) = Long.Parse(SRTWK(IX, 25)).ToString("000000000000")
                            NENFS3(MEMOPOS, 85) = Long.Parse(SRTWK(IX, 26)).ToString("000000000000")
                            NENFS3(MEMOPOS, 86) = Long.Parse(SRTWK(IX, 27)).ToString("000000000000")
                        End If
                    End If
                Next

            Catch ex As Exception
                ' Wraps the failure with this method's name. NENFS2 writes already made for the
                ' failing row remain.
                Throw New Exception("DNFIS33 " & ex.Message, ex)
            End Try
            ' Reached only when every selected row has been copied without an exception.
            DNFIS33 = True
            Return DNFIS33
        End Function

    End Class
End Namespace
