' Copies monthly amount columns from selected rows of the SRTWK work table into fixed column
' blocks of the GETUFS table, and for the last two blocks partly into GETUFS2. The DGFIS07 to
' DGFIS15 methods all use the same filter: column 4 must be "F ", column 5 must be the method's
' two-digit code, DSPFLG must accept the row, and column 30's year-month must fall inside the
' given range. For each kept row, HYOU_SEARCH_FPD finds the target row from the NENDO, TUKI, TCD
' and HCD names, and the amounts are written as 12-digit zero-padded strings. Each method writes
' only its own columns, so the methods can run in any order, but SRTWK, inBufCnt1 and the target
' tables must already be filled.
Imports Microsoft.Reporting.WebForms
Imports Microsoft.VisualBasic.FileIO
Namespace KLTAN13
Partial Public Class FPDCLASSg


    '(UFSﾌｧｲﾙ)

    Public Function DGFIS07(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        ' DGFIS07 copies the 13 amounts in SRTWK columns 13 to 25 into GETUFS columns 96 to 108
        ' for rows coded "F "/"07". The two parameters are date strings that DateTime.Parse must
        ' accept, and only their year and month are used.
        Dim kbn1 As String = "F "
        Dim kbn2 As String = "07"
        ' Row index in the target table, reset by each search; it is meaningful only for the row
        ' currently being copied.
        Dim ptr As Integer = 0
        ' Column names passed to HYOU_SEARCH_FPD to match a SRTWK row to its target row; every
        ' method passes the same four names.
        Dim tblName() As String = {"NENDO", "TUKI", "TCD", "HCD"}
        ' Set to False first, but the method only ends normally by reaching the final True
        ' assignment, because any failure leaves through the rethrow in the Catch.
        DGFIS07 = False

        ' A parse or lookup failure on any row stops the whole scan; rows already copied stay
        ' written in GETUFS.
        Try
            '合計行
            For i = 0 To inBufCnt1 Step 1
                ' inBufCnt1 is used as the last index, since the loop bound is inclusive: a value
                ' of 4 visits rows 0 to 4, and a negative value skips the loop and returns True.
                ' The trailing space in "F " is part of the match, so a column 4 holding just "F"
                ' is skipped; a Nothing cell compares as an empty string and is skipped without an
                ' error.
                If kbn1 = SRTWK(i, 4) AndAlso kbn2 = SRTWK(i, 5) Then
                    ' DSPFLG's result goes through CBool, so a value CBool cannot convert throws
                    ' InvalidCastException. Next, column 30 and both bounds are cut to "yyyyMM"
                    ' strings, which sort like dates for four-digit years, and the range test is
                    ' inclusive. With start "2023/04/01", end "2024/03/31" and a row dated
                    ' "2024/03/15", "202403" is neither below "202304" nor above "202403", so the
                    ' row is kept. Because Or evaluates both sides, all three dates are parsed for
                    ' every candidate row.
                    If (CBool(DSPFLG(SRTWK, i))) Then
                        '対象ﾚｺｰﾄﾞの場合
                        '期間の比較
                        If System.DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString < System.DateTime.Parse(g開始年月).ToString("yyyyMM").ToString Or System.DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString > System.DateTime.Parse(g終了年月).ToString("yyyyMM").ToString Then
                        Else
                            '対象期間に含まれる場合
                            ptr = HYOU_SEARCH_FPD("SRTWK", i, "GETUFS", tblName)
                            ' Long.Parse throws on an empty or non-numeric cell, so one bad amount
                            ' aborts the method. The "000000000000" format pads to 12 digits, so
                            ' 4500 becomes "000000004500", while -4500 becomes "-000000004500" and
                            ' larger values are not cut. This is a plain assignment: if two SRTWK
                            ' rows resolve to the same ptr, the later row's value replaces the
                            ' earlier one.
                            GETUFS(ptr, 96) = Long.Parse(SRTWK(i, 13)).ToString("000000000000").ToString() '(UFS)1月売リ上ゲ金額
                            GETUFS(ptr, 97) = Long.Parse(SRTWK(i, 14)).ToString("000000000000").ToString() '(UFS)2月売リ上ゲ金額
                            GETUFS(ptr, 98) = Long.Parse(SRTWK(i, 15)).ToString("000000000000").ToString() '(UFS)3月売リ上ゲ金額
                            GETUFS(ptr, 99) = Long.Parse(SRTWK(i, 16)).ToString("000000000000").ToString() '(UFS)4月売リ上ゲ金額
                            GETUFS(ptr, 100) = Long.Parse(SRTWK(i, 17)).ToString("000000000000").ToString() '(UFS)5月売リ上ゲ金額
                            GETUFS(ptr, 101) = Long.Parse(SRTWK(i, 18)).ToString("000000000000").ToString() '(UFS)6月売リ上ゲ金額
                            GETUFS(ptr, 102) = Long.Parse(SRTWK(i, 19)).ToString("000000000000").ToString() '(UFS)7月売リ上ゲ金額
                            GETUFS(ptr, 103) = Long.Parse(SRTWK(i, 20)).ToString("000000000000").ToString() '(UFS)8月売リ上ゲ金額
                            GETUFS(ptr, 104) = Long.Parse(SRTWK(i, 21)).ToString("000000000000").ToString() '(UFS)9月売リ上ゲ金額
                            GETUFS(ptr, 105) = Long.Parse(SRTWK(i, 22)).ToString("000000000000").ToString() '(UFS)10月売リ上ゲ金額
                            GETUFS(ptr, 106) = Long.Parse(SRTWK(i, 23)).ToString("000000000000").ToString() '(UFS)11月売リ上ゲ金額
                            GETUFS(ptr, 107) = Long.Parse(SRTWK(i, 24)).ToString("000000000000").ToString() '(UFS)12月売リ上ゲ金額
                            ' The 13th value, from source column 25, ends this block at column
                            ' 108; DGFIS08's block starts at 109.
                            GETUFS(ptr, 108) = Long.Parse(SRTWK(i, 25)).ToString("000000000000").ToString() '(UFS)13月売リ上ゲ金額
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' Adds the method name to the message and keeps the original exception as
            ' InnerException, so the failing block can be told apart from the others in the log.
            Throw New Exception("DGFIS07 " + ex.Message, ex)
        End Try
        ' Reached only when every selected row was copied.
        DGFIS07 = True
    End Function

    ''' <summary>
    ''' DGFIS08 selects rows coded "08" and copies 13 amounts into GETUFS columns 109 to 121, but it
    ''' reads SRTWK columns 15 to 27 instead of 13 to 25.
    ''' </summary>
    Public Function DGFIS08(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        Dim kbn1 As String = "F "
        ' Only this code and the target columns set this method apart from the others in the file.
        Dim kbn2 As String = "08"
        Dim ptr As Integer = 0
        Dim tblName() As String = {"NENDO", "TUKI", "TCD", "HCD"}
        DGFIS08 = False

        Try
            '合計行
            For i = 0 To inBufCnt1 Step 1
                ' Same row filter as DGFIS07 with code "08".
                If kbn1 = SRTWK(i, 4) AndAlso kbn2 = SRTWK(i, 5) Then
                    ' The date range test that follows is the same as in DGFIS07.
                    If (CBool(DSPFLG(SRTWK, i))) Then
                        '対象ﾚｺｰﾄﾞの場合
                        '期間の比較
                        If System.DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString < System.DateTime.Parse(g開始年月).ToString("yyyyMM").ToString Or System.DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString > System.DateTime.Parse(g終了年月).ToString("yyyyMM").ToString Then
                        Else
                            '対象期間に含まれる場合
                            ptr = HYOU_SEARCH_FPD("SRTWK", i, "GETUFS", tblName)
                            ' The source starts at column 15, so target = source + 94 here: source
                            ' 15 goes to 109 and source 27 goes to 121. Columns 13 and 14 of these
                            ' rows are not copied.
                            GETUFS(ptr, 109) = Long.Parse(SRTWK(i, 15)).ToString("000000000000").ToString() '(UFS)3月売リ上ゲ金額
                            GETUFS(ptr, 110) = Long.Parse(SRTWK(i, 16)).ToString("000000000000").ToString() '(UFS)4月売リ上ゲ金額
                            GETUFS(ptr, 111) = Long.Parse(SRTWK(i, 17)).ToString("000000000000").ToString() '(UFS)5月売リ上ゲ金額
                            GETUFS(ptr, 112) = Long.Parse(SRTWK(i, 18)).ToString("000000000000").ToString() '(UFS)6月売リ上ゲ金額
                            GETUFS(ptr, 113) = Long.Parse(SRTWK(i, 19)).ToString("000000000000").ToString() '(UFS)7月売リ上ゲ金額
                            GETUFS(ptr, 114) = Long.Parse(SRTWK(i, 20)).ToString("000000000000").ToString() '(UFS)8月売リ上ゲ金額
                            GETUFS(ptr, 115) = Long.Parse(SRTWK(i, 21)).ToString("000000000000").ToString() '(UFS)9月売リ上ゲ金額
                            GETUFS(ptr, 116) = Long.Parse(SRTWK(i, 22)).ToString("000000000000").ToString() '(UFS)10月売リ上ゲ金額
                            GETUFS(ptr, 117) = Long.Parse(SRTWK(i, 23)).ToString("000000000000").ToString() '(UFS)11月売リ上ゲ金額
                            GETUFS(ptr, 118) = Long.Parse(SRTWK(i, 24)).ToString("000000000000").ToString() '(UFS)12月売リ上ゲ金額
                            GETUFS(ptr, 119) = Long.Parse(SRTWK(i, 25)).ToString("000000000000").ToString() '(UFS)13月売リ上ゲ金額
                            GETUFS(ptr, 120) = Long.Parse(SRTWK(i, 26)).ToString("000000000000").ToString() '(UFS)14月売リ上ゲ金額
                            ' Ends this block at 121; DGFIS09's block begins at 122.
                            GETUFS(ptr, 121) = Long.Parse(SRTWK(i, 27)).ToString("000000000000").ToString() '(UFS)15月売リ上ゲ金額
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' Same wrapping as the other methods, tagged "DGFIS08".
            Throw New Exception("DGFIS08 " + ex.Message, ex)
        End Try
        ' Returned only after the loop has finished without an exception.
        DGFIS08 = True
    End Function

    ''' <summary>
    ''' DGFIS09 copies all 15 amounts, SRTWK columns 13 to 27, for rows coded "09" into GETUFS
    ''' columns 122 to 136. The same 15-column width is used by DGFIS10 to DGFIS13.
    ''' </summary>
    Public Function DGFIS09(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        Dim kbn1 As String = "F "
        Dim kbn2 As String = "09"
        Dim ptr As Integer = 0
        Dim tblName() As String = {"NENDO", "TUKI", "TCD", "HCD"}
        DGFIS09 = False

        Try
            '合計行
            For i = 0 To inBufCnt1 Step 1
                ' Same filter as the other methods, with code "09".
                If kbn1 = SRTWK(i, 4) AndAlso kbn2 = SRTWK(i, 5) Then
                    If (CBool(DSPFLG(SRTWK, i))) Then
                        '対象ﾚｺｰﾄﾞの場合
                        '期間の比較
                        If System.DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString < System.DateTime.Parse(g開始年月).ToString("yyyyMM").ToString Or System.DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString > System.DateTime.Parse(g終了年月).ToString("yyyyMM").ToString Then
                        Else
                            '対象期間に含まれる場合
                            ptr = HYOU_SEARCH_FPD("SRTWK", i, "GETUFS", tblName)
                            ' The mapping here is target = source + 109: source 13 goes to 122 and
                            ' source 27 goes to 136. From DGFIS09 to DGFIS15 each block's offset
                            ' is 15 higher than the one before.
                            GETUFS(ptr, 122) = Long.Parse(SRTWK(i, 13)).ToString("000000000000").ToString() '(UFS)1月売リ上ゲ金額
                            GETUFS(ptr, 123) = Long.Parse(SRTWK(i, 14)).ToString("000000000000").ToString() '(UFS)2月売リ上ゲ金額
                            GETUFS(ptr, 124) = Long.Parse(SRTWK(i, 15)).ToString("000000000000").ToString() '(UFS)3月売リ上ゲ金額
                            GETUFS(ptr, 125) = Long.Parse(SRTWK(i, 16)).ToString("000000000000").ToString() '(UFS)4月売リ上ゲ金額
                            GETUFS(ptr, 126) = Long.Parse(SRTWK(i, 17)).ToString("000000000000").ToString() '(UFS)5月売リ上ゲ金額
                            GETUFS(ptr, 127) = Long.Parse(SRTWK(i, 18)).ToString("000000000000").ToString() '(UFS)6月売リ上ゲ金額
                            GETUFS(ptr, 128) = Long.Parse(SRTWK(i, 19)).ToString("000000000000").ToString() '(UFS)7月売リ上ゲ金額
                            GETUFS(ptr, 129) = Long.Parse(SRTWK(i, 20)).ToString("000000000000").ToString() '(UFS)8月売リ上ゲ金額
                            GETUFS(ptr, 130) = Long.Parse(SRTWK(i, 21)).ToString("000000000000").ToString() '(UFS)9月売リ上ゲ金額
                            GETUFS(ptr, 131) = Long.Parse(SRTWK(i, 22)).ToString("000000000000").ToString() '(UFS)10月売リ上ゲ金額
                            GETUFS(ptr, 132) = Long.Parse(SRTWK(i, 23)).ToString("000000000000").ToString() '(UFS)11月売リ上ゲ金額
                            GETUFS(ptr, 133) = Long.Parse(SRTWK(i, 24)).ToString("000000000000").ToString() '(UFS)12月売リ上ゲ金額
                            GETUFS(ptr, 134) = Long.Parse(SRTWK(i, 25)).ToString("000000000000").ToString() '(UFS)13月売リ上ゲ金額
                            GETUFS(ptr, 135) = Long.Parse(SRTWK(i, 26)).ToString("000000000000").ToString() '(UFS)14月売リ上ゲ金額
                            ' Ends this block at 136, directly before DGFIS10's first column.
                            GETUFS(ptr, 136) = Long.Parse(SRTWK(i, 27)).ToString("000000000000").ToString() '(UFS)15月売リ上ゲ金額
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' Failures are rethrown tagged "DGFIS09".
            Throw New Exception("DGFIS09 " + ex.Message, ex)
        End Try
        DGFIS09 = True
    End Function

    ''' <summary>
    ''' DGFIS10 copies the 15 amounts of rows coded "10" into GETUFS columns 137 to 151.
    ''' </summary>
    Public Function DGFIS10(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        Dim kbn1 As String = "F "
        Dim kbn2 As String = "10"
        Dim ptr As Integer = 0
        Dim tblName() As String = {"NENDO", "TUKI", "TCD", "HCD"}
        DGFIS10 = False

        Try
            '合計行
            For i = 0 To inBufCnt1 Step 1
                ' Only rows coded "F "/"10" are considered.
                If kbn1 = SRTWK(i, 4) AndAlso kbn2 = SRTWK(i, 5) Then
                    If (CBool(DSPFLG(SRTWK, i))) Then
                        '対象ﾚｺｰﾄﾞの場合
                        '期間の比較
                        If System.DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString < System.DateTime.Parse(g開始年月).ToString("yyyyMM").ToString Or System.DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString > System.DateTime.Parse(g終了年月).ToString("yyyyMM").ToString Then
                        Else
                            '対象期間に含まれる場合
                            ptr = HYOU_SEARCH_FPD("SRTWK", i, "GETUFS", tblName)
                            ' Offset 124: a row with 120 in column 13 and 80 in column 27 sets
                            ' column 137 to "000000000120" and column 151 to "000000000080".
                            GETUFS(ptr, 137) = Long.Parse(SRTWK(i, 13)).ToString("000000000000").ToString() '(UFS)1月売リ上ゲ金額
                            GETUFS(ptr, 138) = Long.Parse(SRTWK(i, 14)).ToString("000000000000").ToString() '(UFS)2月売リ上ゲ金額
                            GETUFS(ptr, 139) = Long.Parse(SRTWK(i, 15)).ToString("000000000000").ToString() '(UFS)3月売リ上ゲ金額
                            GETUFS(ptr, 140) = Long.Parse(SRTWK(i, 16)).ToString("000000000000").ToString() '(UFS)4月売リ上ゲ金額
                            GETUFS(ptr, 141) = Long.Parse(SRTWK(i, 17)).ToString("000000000000").ToString() '(UFS)5月売リ上ゲ金額
                            GETUFS(ptr, 142) = Long.Parse(SRTWK(i, 18)).ToString("000000000000").ToString() '(UFS)6月売リ上ゲ金額
                            GETUFS(ptr, 143) = Long.Parse(SRTWK(i, 19)).ToString("000000000000").ToString() '(UFS)7月売リ上ゲ金額
                            GETUFS(ptr, 144) = Long.Parse(SRTWK(i, 20)).ToString("000000000000").ToString() '(UFS)8月売リ上ゲ金額
                            GETUFS(ptr, 145) = Long.Parse(SRTWK(i, 21)).ToString("000000000000").ToString() '(UFS)9月売リ上ゲ金額
                            GETUFS(ptr, 146) = Long.Parse(SRTWK(i, 22)).ToString("000000000000").ToString() '(UFS)10月売リ上ゲ金額
                            GETUFS(ptr, 147) = Long.Parse(SRTWK(i, 23)).ToString("000000000000").ToString() '(UFS)11月売リ上ゲ金額
                            GETUFS(ptr, 148) = Long.Parse(SRTWK(i, 24)).ToString("000000000000").ToString() '(UFS)12月売リ上ゲ金額
                            GETUFS(ptr, 149) = Long.Parse(SRTWK(i, 25)).ToString("000000000000").ToString() '(UFS)13月売リ上ゲ金額
                            GETUFS(ptr, 150) = Long.Parse(SRTWK(i, 26)).ToString("000000000000").ToString() '(UFS)14月売リ上ゲ金額
                            ' Last column of this block; DGFIS11 continues at 152.
                            GETUFS(ptr, 151) = Long.Parse(SRTWK(i, 27)).ToString("000000000000").ToString() '(UFS)15月売リ上ゲ金額
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' Failures are rethrown tagged "DGFIS10".
            Throw New Exception("DGFIS10 " + ex.Message, ex)
        End Try
        DGFIS10 = True
    End Function

    ''' <summary>
    ''' DGFIS11 copies the 15 amounts of rows coded "11" into GETUFS columns 152 to 166.
    ''' </summary>
    Public Function DGFIS11(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        Dim kbn1 As String = "F "
        Dim kbn2 As String = "11"
        Dim ptr As Integer = 0
        Dim tblName() As String = {"NENDO", "TUKI", "TCD", "HCD"}
        DGFIS11 = False

        Try
            '合計行
            For i = 0 To inBufCnt1 Step 1
                ' Row filter for code "11".
                If kbn1 = SRTWK(i, 4) AndAlso kbn2 = SRTWK(i, 5) Then
                    If (CBool(DSPFLG(SRTWK, i))) Then
                        '対象ﾚｺｰﾄﾞの場合
                        '期間の比較
                        If System.DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString < System.DateTime.Parse(g開始年月).ToString("yyyyMM").ToString Or System.DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString > System.DateTime.Parse(g終了年月).ToString("yyyyMM").ToString Then
                        Else
                            '対象期間に含まれる場合
                            ptr = HYOU_SEARCH_FPD("SRTWK", i, "GETUFS", tblName)
                            ' Offset 139: source column 13 goes to 152 and each later source
                            ' column moves one target column along.
                            GETUFS(ptr, 152) = Long.Parse(SRTWK(i, 13)).ToString("000000000000").ToString() '(UFS)1月売リ上ゲ金額
                            GETUFS(ptr, 153) = Long.Parse(SRTWK(i, 14)).ToString("000000000000").ToString() '(UFS)2月売リ上ゲ金額
                            GETUFS(ptr, 154) = Long.Parse(SRTWK(i, 15)).ToString("000000000000").ToString() '(UFS)3月売リ上ゲ金額
                            GETUFS(ptr, 155) = Long.Parse(SRTWK(i, 16)).ToString("000000000000").ToString() '(UFS)4月売リ上ゲ金額
                            GETUFS(ptr, 156) = Long.Parse(SRTWK(i, 17)).ToString("000000000000").ToString() '(UFS)5月売リ上ゲ金額
                            GETUFS(ptr, 157) = Long.Parse(SRTWK(i, 18)).ToString("000000000000").ToString() '(UFS)6月売リ上ゲ金額
                            GETUFS(ptr, 158) = Long.Parse(SRTWK(i, 19)).ToString("000000000000").ToString() '(UFS)7月売リ上ゲ金額
                            GETUFS(ptr, 159) = Long.Parse(SRTWK(i, 20)).ToString("000000000000").ToString() '(UFS)8月売リ上ゲ金額
                            GETUFS(ptr, 160) = Long.Parse(SRTWK(i, 21)).ToString("000000000000").ToString() '(UFS)9月売リ上ゲ金額
                            GETUFS(ptr, 161) = Long.Parse(SRTWK(i, 22)).ToString("000000000000").ToString() '(UFS)10月売リ上ゲ金額
                            GETUFS(ptr, 162) = Long.Parse(SRTWK(i, 23)).ToString("000000000000").ToString() '(UFS)11月売リ上ゲ金額
                            GETUFS(ptr, 163) = Long.Parse(SRTWK(i, 24)).ToString("000000000000").ToString() '(UFS)12月売リ上ゲ金額
                            GETUFS(ptr, 164) = Long.Parse(SRTWK(i, 25)).ToString("000000000000").ToString() '(UFS)13月売リ上ゲ金額
                            GETUFS(ptr, 165) = Long.Parse(SRTWK(i, 26)).ToString("000000000000").ToString() '(UFS)14月売リ上ゲ金額
                            ' Source 27 goes to 166, ending this block.
                            GETUFS(ptr, 166) = Long.Parse(SRTWK(i, 27)).ToString("000000000000").ToString() '(UFS)15月売リ上ゲ金額
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' Failures are rethrown tagged "DGFIS11".
            Throw New Exception("DGFIS11 " + ex.Message, ex)
        End Try
        DGFIS11 = True
    End Function

    ''' <summary>
    ''' DGFIS12 copies the 15 amounts of rows coded "12" into GETUFS columns 167 to 181.
    ''' </summary>
    Public Function DGFIS12(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        Dim kbn1 As String = "F "
        Dim kbn2 As String = "12"
        Dim ptr As Integer = 0
        Dim tblName() As String = {"NENDO", "TUKI", "TCD", "HCD"}
        DGFIS12 = False

        Try
            '合計行
            For i = 0 To inBufCnt1 Step 1
                ' Row filter for code "12".
                If kbn1 = SRTWK(i, 4) AndAlso kbn2 = SRTWK(i, 5) Then
                    If (CBool(DSPFLG(SRTWK, i))) Then
                        '対象ﾚｺｰﾄﾞの場合
                        '期間の比較
                        If System.DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString < System.DateTime.Parse(g開始年月).ToString("yyyyMM").ToString Or System.DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString > System.DateTime.Parse(g終了年月).ToString("yyyyMM").ToString Then
                        Else
                            '対象期間に含まれる場合
                            ptr = HYOU_SEARCH_FPD("SRTWK", i, "GETUFS", tblName)
                            ' Offset 154: source 13 goes to 167.
                            GETUFS(ptr, 167) = Long.Parse(SRTWK(i, 13)).ToString("000000000000").ToString() '(UFS)1月売リ上ゲ金額
                            GETUFS(ptr, 168) = Long.Parse(SRTWK(i, 14)).ToString("000000000000").ToString() '(UFS)2月売リ上ゲ金額
                            GETUFS(ptr, 169) = Long.Parse(SRTWK(i, 15)).ToString("000000000000").ToString() '(UFS)3月売リ上ゲ金額
                            GETUFS(ptr, 170) = Long.Parse(SRTWK(i, 16)).ToString("000000000000").ToString() '(UFS)4月売リ上ゲ金額
                            GETUFS(ptr, 171) = Long.Parse(SRTWK(i, 17)).ToString("000000000000").ToString() '(UFS)5月売リ上ゲ金額
                            GETUFS(ptr, 172) = Long.Parse(SRTWK(i, 18)).ToString("000000000000").ToString() '(UFS)6月売リ上ゲ金額
                            GETUFS(ptr, 173) = Long.Parse(SRTWK(i, 19)).ToString("000000000000").ToString() '(UFS)7月売リ上ゲ金額
                            GETUFS(ptr, 174) = Long.Parse(SRTWK(i, 20)).ToString("000000000000").ToString() '(UFS)8月売リ上ゲ金額
                            GETUFS(ptr, 175) = Long.Parse(SRTWK(i, 21)).ToString("000000000000").ToString() '(UFS)9月売リ上ゲ金額
                            GETUFS(ptr, 176) = Long.Parse(SRTWK(i, 22)).ToString("000000000000").ToString() '(UFS)10月売リ上ゲ金額
                            GETUFS(ptr, 177) = Long.Parse(SRTWK(i, 23)).ToString("000000000000").ToString() '(UFS)11月売リ上ゲ金額
                            GETUFS(ptr, 178) = Long.Parse(SRTWK(i, 24)).ToString("000000000000").ToString() '(UFS)12月売リ上ゲ金額
                            GETUFS(ptr, 179) = Long.Parse(SRTWK(i, 25)).ToString("000000000000").ToString() '(UFS)13月売リ上ゲ金額
                            GETUFS(ptr, 180) = Long.Parse(SRTWK(i, 26)).ToString("000000000000").ToString() '(UFS)14月売リ上ゲ金額
                            ' Source 27 goes to 181; DGFIS13 starts at 182.
                            GETUFS(ptr, 181) = Long.Parse(SRTWK(i, 27)).ToString("000000000000").ToString() '(UFS)15月売リ上ゲ金額
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' Failures are rethrown tagged "DGFIS12".
            Throw New Exception("DGFIS12 " + ex.Message, ex)
        End Try
        DGFIS12 = True
    End Function

    ''' <summary>
    ''' DGFIS13 copies the 15 amounts of rows coded "13" into GETUFS columns 182 to 196.
    ''' </summary>
    Public Function DGFIS13(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        Dim kbn1 As String = "F "
        Dim kbn2 As String = "13"
        Dim ptr As Integer = 0
        Dim tblName() As String = {"NENDO", "TUKI", "TCD", "HCD"}
        DGFIS13 = False

        Try
            '合計行
            For i = 0 To inBufCnt1 Step 1
                ' Row filter for code "13".
                If kbn1 = SRTWK(i, 4) AndAlso kbn2 = SRTWK(i, 5) Then
                    If (CBool(DSPFLG(SRTWK, i))) Then
                        '対象ﾚｺｰﾄﾞの場合
                        '期間の比較
                        If System.DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString < System.DateTime.Parse(g開始年月).ToString("yyyyMM").ToString Or System.DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString > System.DateTime.Parse(g終了年月).ToString("yyyyMM").ToString Then
                        Else
                            '対象期間に含まれる場合
                            ptr = HYOU_SEARCH_FPD("SRTWK", i, "GETUFS", tblName)
                            ' Offset 169: source 13 goes to 182.
                            GETUFS(ptr, 182) = Long.Parse(SRTWK(i, 13)).ToString("000000000000").ToString() '(UFS)1月売リ上ゲ金額
                            GETUFS(ptr, 183) = Long.Parse(SRTWK(i, 14)).ToString("000000000000").ToString() '(UFS)2月売リ上ゲ金額
                            GETUFS(ptr, 184) = Long.Parse(SRTWK(i, 15)).ToString("000000000000").ToString() '(UFS)3月売リ上ゲ金額
                            GETUFS(ptr, 185) = Long.Parse(SRTWK(i, 16)).ToString("000000000000").ToString() '(UFS)4月売リ上ゲ金額
                            GETUFS(ptr, 186) = Long.Parse(SRTWK(i, 17)).ToString("000000000000").ToString() '(UFS)5月売リ上ゲ金額
                            GETUFS(ptr, 187) = Long.Parse(SRTWK(i, 18)).ToString("000000000000").ToString() '(UFS)6月売リ上ゲ金額
                            GETUFS(ptr, 188) = Long.Parse(SRTWK(i, 19)).ToString("000000000000").ToString() '(UFS)7月売リ上ゲ金額
                            GETUFS(ptr, 189) = Long.Parse(SRTWK(i, 20)).ToString("000000000000").ToString() '(UFS)8月売リ上ゲ金額
                            GETUFS(ptr, 190) = Long.Parse(SRTWK(i, 21)).ToString("000000000000").ToString() '(UFS)9月売リ上ゲ金額
                            GETUFS(ptr, 191) = Long.Parse(SRTWK(i, 22)).ToString("000000000000").ToString() '(UFS)10月売リ上ゲ金額
                            GETUFS(ptr, 192) = Long.Parse(SRTWK(i, 23)).ToString("000000000000").ToString() '(UFS)11月売リ上ゲ金額
                            GETUFS(ptr, 193) = Long.Parse(SRTWK(i, 24)).ToString("000000000000").ToString() '(UFS)12月売リ上ゲ金額
                            GETUFS(ptr, 194) = Long.Parse(SRTWK(i, 25)).ToString("000000000000").ToString() '(UFS)13月売リ上ゲ金額
                            GETUFS(ptr, 195) = Long.Parse(SRTWK(i, 26)).ToString("000000000000").ToString() '(UFS)14月売リ上ゲ金額
                            ' Source 27 goes to 196, the last column of this block.
                            GETUFS(ptr, 196) = Long.Parse(SRTWK(i, 27)).ToString("000000000000").ToString() '(UFS)15月売リ上ゲ金額
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' Failures are rethrown tagged "DGFIS13".
            Throw New Exception("DGFIS13 " + ex.Message, ex)
        End Try
        DGFIS13 = True
    End Function

    ''' <summary>
    ''' DGFIS14 writes rows coded "14" across two tables: source columns 13 to 26 go to GETUFS
    ''' columns 197 to 210, and source column 27 goes to column 6 of GETUFS2.
    ''' </summary>
    Public Function DGFIS14(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        Dim kbn1 As String = "F "
        Dim kbn2 As String = "14"
        Dim ptr As Integer = 0
        Dim tblName() As String = {"NENDO", "TUKI", "TCD", "HCD"}
        DGFIS14 = False

        Try
            '合計行
            For i = 0 To inBufCnt1 Step 1
                ' Row filter for code "14".
                If kbn1 = SRTWK(i, 4) AndAlso kbn2 = SRTWK(i, 5) Then
                    If (CBool(DSPFLG(SRTWK, i))) Then
                        '対象ﾚｺｰﾄﾞの場合
                        '期間の比較
                        If System.DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString < System.DateTime.Parse(g開始年月).ToString("yyyyMM").ToString Or System.DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString > System.DateTime.Parse(g終了年月).ToString("yyyyMM").ToString Then
                        Else
                            '対象期間に含まれる場合
                            ptr = HYOU_SEARCH_FPD("SRTWK", i, "GETUFS", tblName)
                            ' Offset 184: source 13 goes to 197.
                            GETUFS(ptr, 197) = Long.Parse(SRTWK(i, 13)).ToString("000000000000").ToString() '(UFS)1月売リ上ゲ金額
                            GETUFS(ptr, 198) = Long.Parse(SRTWK(i, 14)).ToString("000000000000").ToString() '(UFS)2月売リ上ゲ金額
                            GETUFS(ptr, 199) = Long.Parse(SRTWK(i, 15)).ToString("000000000000").ToString() '(UFS)3月売リ上ゲ金額
                            GETUFS(ptr, 200) = Long.Parse(SRTWK(i, 16)).ToString("000000000000").ToString() '(UFS)4月売リ上ゲ金額
                            GETUFS(ptr, 201) = Long.Parse(SRTWK(i, 17)).ToString("000000000000").ToString() '(UFS)5月売リ上ゲ金額
                            GETUFS(ptr, 202) = Long.Parse(SRTWK(i, 18)).ToString("000000000000").ToString() '(UFS)6月売リ上ゲ金額
                            GETUFS(ptr, 203) = Long.Parse(SRTWK(i, 19)).ToString("000000000000").ToString() '(UFS)7月売リ上ゲ金額
                            GETUFS(ptr, 204) = Long.Parse(SRTWK(i, 20)).ToString("000000000000").ToString() '(UFS)8月売リ上ゲ金額
                            GETUFS(ptr, 205) = Long.Parse(SRTWK(i, 21)).ToString("000000000000").ToString() '(UFS)9月売リ上ゲ金額
                            GETUFS(ptr, 206) = Long.Parse(SRTWK(i, 22)).ToString("000000000000").ToString() '(UFS)10月売リ上ゲ金額
                            GETUFS(ptr, 207) = Long.Parse(SRTWK(i, 23)).ToString("000000000000").ToString() '(UFS)11月売リ上ゲ金額
                            GETUFS(ptr, 208) = Long.Parse(SRTWK(i, 24)).ToString("000000000000").ToString() '(UFS)12月売リ上ゲ金額
                            GETUFS(ptr, 209) = Long.Parse(SRTWK(i, 25)).ToString("000000000000").ToString() '(UFS)13月売リ上ゲ金額
                            ' Column 210 is the last GETUFS column this method writes; the 15th
                            ' amount goes to GETUFS2.
                            GETUFS(ptr, 210) = Long.Parse(SRTWK(i, 26)).ToString("000000000000").ToString() '(UFS)14月売リ上ゲ金額
                            ' The search is repeated against GETUFS2 because a row index from
                            ' GETUFS does not have to point to the matching row in GETUFS2;
                            ' reusing the old ptr could write into a different key's row. This
                            ' line replaces ptr, so any later GETUFS write in this iteration would
                            ' need a new search.
                            ptr = HYOU_SEARCH_FPD("SRTWK", i, "GETUFS2", tblName)
                            ' GETUFS2 column 6 holds the 15th amount for code "14"; DGFIS15
                            ' continues in that table from column 7.
                            GETUFS2(ptr, 6) = Long.Parse(SRTWK(i, 27)).ToString("000000000000").ToString() '(UFS)15月売リ上ゲ金額
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' Failures in either table are rethrown tagged "DGFIS14".
            Throw New Exception("DGFIS14 " + ex.Message, ex)
        End Try
        DGFIS14 = True
    End Function

    ''' <summary>
    ''' DGFIS15 writes rows coded "15" across two tables: source columns 13 to 18 go to GETUFS
    ''' columns 211 to 216, and source columns 19 to 27 go to GETUFS2 columns 7 to 15.
    ''' </summary>
    Public Function DGFIS15(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        Dim kbn1 As String = "F "
        Dim kbn2 As String = "15"
        Dim ptr As Integer = 0
        Dim tblName() As String = {"NENDO", "TUKI", "TCD", "HCD"}
        DGFIS15 = False

        Try
            '合計行
            For i = 0 To inBufCnt1 Step 1
                ' Row filter for code "15".
                If kbn1 = SRTWK(i, 4) AndAlso kbn2 = SRTWK(i, 5) Then
                    If (CBool(DSPFLG(SRTWK, i))) Then
                        '対象ﾚｺｰﾄﾞの場合
                        '期間の比較
                        If System.DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString < System.DateTime.Parse(g開始年月).ToString("yyyyMM").ToString Or System.DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString > System.DateTime.Parse(g終了年月).ToString("yyyyMM").ToString Then
                        Else
                            '対象期間に含まれる場合
                            ptr = HYOU_SEARCH_FPD("SRTWK", i, "GETUFS", tblName)
                            ' Offset 198: source 13 goes to 211.
                            GETUFS(ptr, 211) = Long.Parse(SRTWK(i, 13)).ToString("000000000000").ToString() '(UFS)1月売リ上ゲ金額
                            GETUFS(ptr, 212) = Long.Parse(SRTWK(i, 14)).ToString("000000000000").ToString() '(UFS)2月売リ上ゲ金額
                            GETUFS(ptr, 213) = Long.Parse(SRTWK(i, 15)).ToString("000000000000").ToString() '(UFS)3月売リ上ゲ金額
                            GETUFS(ptr, 214) = Long.Parse(SRTWK(i, 16)).ToString("000000000000").ToString() '(UFS)4月売リ上ゲ金額
                            GETUFS(ptr, 215) = Long.Parse(SRTWK(i, 17)).ToString("000000000000").ToString() '(UFS)5月売リ上ゲ金額
                            ' Column 216 is the highest GETUFS column written anywhere in these
                            ' methods.
                            GETUFS(ptr, 216) = Long.Parse(SRTWK(i, 18)).ToString("000000000000").ToString() '(UFS)6月売リ上ゲ金額
                            ' A separate GETUFS2 search, as in DGFIS14, gives the row index for
                            ' the remaining nine amounts.
                            ptr = HYOU_SEARCH_FPD("SRTWK", i, "GETUFS2", tblName)
                            ' In GETUFS2, target = source − 12: source 19 goes to 7 and source 27
                            ' goes to 15, right after column 6 written by DGFIS14.
                            GETUFS2(ptr, 7) = Long.Parse(SRTWK(i, 19)).ToString("000000000000").ToString() '(UFS)7月売リ上ゲ金額
                            GETUFS2(ptr, 8) = Long.Parse(SRTWK(i, 20)).ToString("000000000000").ToString() '(UFS)8月売リ上ゲ金額
                            GETUFS2(ptr, 9) = Long.Parse(SRTWK(i, 21)).ToString("000000000000").ToString() '(UFS)9月売リ上ゲ金額
                            GETUFS2(ptr, 10) = Long.Parse(SRTWK(i, 22)).ToString("000000000000").ToString() '(UFS)10月売リ上ゲ金額
                            GETUFS2(ptr, 11) = Long.Parse(SRTWK(i, 23)).ToString("000000000000").ToString() '(UFS)11月売リ上ゲ金額
                            GETUFS2(ptr, 12) = Long.Parse(SRTWK(i, 24)).ToString("000000000000").ToString() '(UFS)12月売リ上ゲ金額
                            GETUFS2(ptr, 13) = Long.Parse(SRTWK(i, 25)).ToString("000000000000").ToString() '(UFS)13月売リ上ゲ金額
                            GETUFS2(ptr, 14) = Long.Parse(SRTWK(i, 26)).ToString("000000000000").ToString() '(UFS)14月売リ上ゲ金額
                            ' Column 15 holds the last of the nine amounts moved to GETUFS2.
                            GETUFS2(ptr, 15) = Long.Parse(SRTWK(i, 27)).ToString("000000000000").ToString() '(UFS)15月売リ上ゲ金額
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' Failures in either table are rethrown tagged "DGFIS15".
            Throw New Exception("DGFIS15 " + ex.Message, ex)
        End Try
        ' Returned only after every selected row has been written to both tables.
        DGFIS15 = True
    End Function
End Class
End Namespace
