' Copies figures from the SRTWK table into the NENES result table, one method per code "02" to
' "12" under major class "E ". Each method scans SRTWK rows 0 through inBufCnt1. It keeps a row
' only when columns 4 and 5 match its class and code, DSPFLG accepts it, and column 29 lies within
' the given start and end years. It then takes a NENES row index from HYOU_SEARCH_FPD, using the
' NENDO, TCD, HCD and TUKI key names, and writes each amount as 12-digit zero-padded text. Writes
' replace rather than add, so when several source rows map to one index, the last one wins. The
' methods write separate NENES column ranges between 21 and 166, except column 150, which DNEIS06
' and DNEIS11 share under date conditions that do not overlap.
Namespace KLTAN13
Partial Public Class FPDCLASSnH30


    '2.02 } 直接固定費（人件費を除く）
    Public Function DNEIS02(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        ' The class code includes a trailing space, so SRTWK column 4 must hold exactly "E " to
        ' match under the plain = comparison. In this method matched rows fill NENES columns 21 to
        ' 35.
        Dim MSC As String = "E " '大区分
        Dim key As String = "02"
        Dim mkey As String = "NENES" '最終データを検索するキー
        Dim i As Integer = 0
        ' These key names go to HYOU_SEARCH_FPD unchanged, and every method in the class passes
        ' the same four names.
        Dim KEY_ARY() As String = {"NENDO", "TCD", "HCD", "TUKI"}

        ' Any exception is rethrown, so the function never returns False to a caller. The only
        ' value a caller can receive is the True set at the end.
        DNEIS02 = False
        Try
            ' The upper bound is inclusive, so inBufCnt1 is the last row index read. A value of -1
            ' makes the loop run zero times and the method returns True without writing anything.
            For i1 As Integer = 0 To inBufCnt1
                If MSC = SRTWK(i1, 4) And key = SRTWK(i1, 5) Then
                    If DSPFLG(SRTWK, i1) Then
                        ' The year check is a text comparison. For example, with start "2008" and
                        ' end "2010", a row holding "2009" is kept and "2011" is skipped. Values
                        ' of unequal width compare character by character, so "999" counts as
                        ' later than "2010", and both bounds need the same width as column 29.
                        If g開始年度 > SRTWK(i1, 29) Or g終了年度 < SRTWK(i1, 29) Then
                            Continue For
                        End If
                        ' The returned index is used unchanged as the NENES row for every write
                        ' below. Nothing here checks it, so the mapping from source row to result
                        ' row rests entirely on HYOU_SEARCH_FPD.
                        i = HYOU_SEARCH_FPD("SRTWK", i1, mkey, KEY_ARY)
                        ' Each amount goes through Long.Parse and the twelve-zero custom format.
                        ' For example, "4500" becomes "000000004500" and "-12" becomes
                        ' "-000000000012". Longer numbers are kept in full, not cut to 12 digits.
                        ' Empty or non-numeric text throws, which ends the whole scan through the
                        ' Catch below. Source columns 13 to 27 map to NENES columns 21 to 35, an
                        ' offset of 8.
                        NENES(i, 21) = Long.Parse(SRTWK(i1, 13)).ToString("000000000000")  '間接直接固定費（人件費を除く）
                        NENES(i, 22) = Long.Parse(SRTWK(i1, 14)).ToString("000000000000")  '間接直接固定費（人件費を除く）
                        NENES(i, 23) = Long.Parse(SRTWK(i1, 15)).ToString("000000000000")  '間接直接固定費（人件費を除く）
                        NENES(i, 24) = Long.Parse(SRTWK(i1, 16)).ToString("000000000000")  '間接直接固定費（人件費を除く）
                        NENES(i, 25) = Long.Parse(SRTWK(i1, 17)).ToString("000000000000")  '間接直接固定費（人件費を除く）
                        NENES(i, 26) = Long.Parse(SRTWK(i1, 18)).ToString("000000000000")  '間接直接固定費（人件費を除く）
                        NENES(i, 27) = Long.Parse(SRTWK(i1, 19)).ToString("000000000000")  '間接直接固定費（人件費を除く）
                        NENES(i, 28) = Long.Parse(SRTWK(i1, 20)).ToString("000000000000")  '間接直接固定費（人件費を除く）
                        NENES(i, 29) = Long.Parse(SRTWK(i1, 21)).ToString("000000000000")  '間接直接固定費（人件費を除く）
                        NENES(i, 30) = Long.Parse(SRTWK(i1, 22)).ToString("000000000000")  '間接直接固定費（人件費を除く）
                        NENES(i, 31) = Long.Parse(SRTWK(i1, 23)).ToString("000000000000")  '間接直接固定費（人件費を除く）
                        NENES(i, 32) = Long.Parse(SRTWK(i1, 24)).ToString("000000000000")  '間接直接固定費（人件費を除く）
                        NENES(i, 33) = Long.Parse(SRTWK(i1, 25)).ToString("000000000000")  '間接直接固定費（人件費を除く）
                        NENES(i, 34) = Long.Parse(SRTWK(i1, 26)).ToString("000000000000")  '間接直接固定費（人件費を除く）
                        NENES(i, 35) = Long.Parse(SRTWK(i1, 27)).ToString("000000000000")  '間接直接固定費（人件費を除く）
                    End If
                End If
            Next

        Catch ex As Exception
            ' The method name is put in front of the message and the original exception is kept as
            ' the inner exception. Rows already written before the failure stay changed in NENES.
            Throw New Exception("DNEIS02 " + ex.Message, ex)
        End Try


        DNEIS02 = True
    End Function
    '2.03 } Ⅳ 固定費
    Public Function DNEIS03(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        ' In this method matched rows fill NENES columns 36 to 50, plus 145 and 146.
        Dim MSC As String = "E " '大区分
        Dim key As String = "03"
        Dim mkey As String = "NENES" '最終データを検索するキー
        Dim i As Integer = 0
        Dim KEY_ARY() As String = {"NENDO", "TCD", "HCD", "TUKI"}

        DNEIS03 = False
        Try
            For i1 As Integer = 0 To inBufCnt1
                If MSC = SRTWK(i1, 4) And key = SRTWK(i1, 5) Then
                    If DSPFLG(SRTWK, i1) Then
                        If g開始年度 > SRTWK(i1, 29) Or g終了年度 < SRTWK(i1, 29) Then
                            Continue For
                        End If
                        i = HYOU_SEARCH_FPD("SRTWK", i1, mkey, KEY_ARY)
                        ' Source columns 10 and 11 go outside this method's main block, into NENES
                        ' columns 145 and 146.
                        NENES(i, 145) = Long.Parse(SRTWK(i1, 10)).ToString("000000000000")
                        NENES(i, 146) = Long.Parse(SRTWK(i1, 11)).ToString("000000000000")
                        ' Source columns 13 to 27 map to NENES columns 36 to 50, an offset of 23.
                        NENES(i, 36) = Long.Parse(SRTWK(i1, 13)).ToString("000000000000")  'Ⅳ 固定費
                        NENES(i, 37) = Long.Parse(SRTWK(i1, 14)).ToString("000000000000")  'Ⅳ 固定費
                        NENES(i, 38) = Long.Parse(SRTWK(i1, 15)).ToString("000000000000")  'Ⅳ 固定費
                        NENES(i, 39) = Long.Parse(SRTWK(i1, 16)).ToString("000000000000")  'Ⅳ 固定費
                        NENES(i, 40) = Long.Parse(SRTWK(i1, 17)).ToString("000000000000")  'Ⅳ 固定費
                        NENES(i, 41) = Long.Parse(SRTWK(i1, 18)).ToString("000000000000")  'Ⅳ 固定費
                        NENES(i, 42) = Long.Parse(SRTWK(i1, 19)).ToString("000000000000")  'Ⅳ 固定費
                        NENES(i, 43) = Long.Parse(SRTWK(i1, 20)).ToString("000000000000")  'Ⅳ 固定費
                        NENES(i, 44) = Long.Parse(SRTWK(i1, 21)).ToString("000000000000")  'Ⅳ 固定費
                        NENES(i, 45) = Long.Parse(SRTWK(i1, 22)).ToString("000000000000")  'Ⅳ 固定費
                        NENES(i, 46) = Long.Parse(SRTWK(i1, 23)).ToString("000000000000")  'Ⅳ 固定費
                        NENES(i, 47) = Long.Parse(SRTWK(i1, 24)).ToString("000000000000")  'Ⅳ 固定費
                        NENES(i, 48) = Long.Parse(SRTWK(i1, 25)).ToString("000000000000")  'Ⅳ 固定費
                        NENES(i, 49) = Long.Parse(SRTWK(i1, 26)).ToString("000000000000")  'Ⅳ 固定費
                        NENES(i, 50) = Long.Parse(SRTWK(i1, 27)).ToString("000000000000")  'Ⅳ 固定費
                    End If
                End If
            Next

        Catch ex As Exception
            ' This wraps the exception in the same way as DNEIS02, with this method's name in
            ' front of the message.
            Throw New Exception("DNEIS03 " + ex.Message, ex)
        End Try


        DNEIS03 = True
    End Function
    '2.04 } Ⅳ 給与
    Public Function DNEIS04(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        ' In this method matched rows fill NENES columns 51 to 65, except 58 and 64, plus 147 and
        ' 152.
        Dim MSC As String = "E " '大区分
        Dim key As String = "04"
        Dim mkey As String = "NENES" '最終データを検索するキー
        Dim i As Integer = 0
        Dim KEY_ARY() As String = {"NENDO", "TCD", "HCD", "TUKI"}

        DNEIS04 = False
        Try
            For i1 As Integer = 0 To inBufCnt1
                If MSC = SRTWK(i1, 4) And key = SRTWK(i1, 5) Then
                    If DSPFLG(SRTWK, i1) Then
                        If g開始年度 > SRTWK(i1, 29) Or g終了年度 < SRTWK(i1, 29) Then
                            Continue For
                        End If
                        i = HYOU_SEARCH_FPD("SRTWK", i1, mkey, KEY_ARY)
                        ' Source column 10 goes to NENES 147 and column 11 goes to NENES 152.
                        ' Columns 148 and 149 in between belong to DNEIS05.
                        NENES(i, 147) = Long.Parse(SRTWK(i1, 10)).ToString("000000000000")
                        NENES(i, 152) = Long.Parse(SRTWK(i1, 11)).ToString("000000000000")
                        ' The offset is 38 throughout, so column 13 maps to 51 and column 27 maps
                        ' to 65. Source columns 20 and 26 are not read, so NENES columns 58 and 64
                        ' are not written by this method.
                        NENES(i, 51) = Long.Parse(SRTWK(i1, 13)).ToString("000000000000")  'Ⅳ 給与
                        NENES(i, 52) = Long.Parse(SRTWK(i1, 14)).ToString("000000000000")  'Ⅳ 給与
                        NENES(i, 53) = Long.Parse(SRTWK(i1, 15)).ToString("000000000000")  'Ⅳ 給与
                        NENES(i, 54) = Long.Parse(SRTWK(i1, 16)).ToString("000000000000")  'Ⅳ 給与
                        NENES(i, 55) = Long.Parse(SRTWK(i1, 17)).ToString("000000000000")  'Ⅳ 給与
                        NENES(i, 56) = Long.Parse(SRTWK(i1, 18)).ToString("000000000000")  'Ⅳ 給与
                        NENES(i, 57) = Long.Parse(SRTWK(i1, 19)).ToString("000000000000")  'Ⅳ 給与
                        NENES(i, 59) = Long.Parse(SRTWK(i1, 21)).ToString("000000000000")  'Ⅳ 給与
                        NENES(i, 60) = Long.Parse(SRTWK(i1, 22)).ToString("000000000000")  'Ⅳ 給与
                        NENES(i, 61) = Long.Parse(SRTWK(i1, 23)).ToString("000000000000")  'Ⅳ 給与
                        NENES(i, 62) = Long.Parse(SRTWK(i1, 24)).ToString("000000000000")  'Ⅳ 給与
                        NENES(i, 63) = Long.Parse(SRTWK(i1, 25)).ToString("000000000000")  'Ⅳ 給与
                        NENES(i, 65) = Long.Parse(SRTWK(i1, 27)).ToString("000000000000")  'Ⅳ 給与
                    End If
                End If
            Next

        Catch ex As Exception
            Throw New Exception("DNEIS04 " + ex.Message, ex)
        End Try


        DNEIS04 = True
    End Function
    '2.05 } Ⅴ 賞与
    Public Function DNEIS05(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        ' In this method matched rows fill NENES columns 66 to 80, except 70, plus 148 and 149.
        Dim MSC As String = "E " '大区分
        Dim key As String = "05"
        Dim mkey As String = "NENES" '最終データを検索するキー
        Dim i As Integer = 0
        Dim KEY_ARY() As String = {"NENDO", "TCD", "HCD", "TUKI"}

        DNEIS05 = False
        Try
            For i1 As Integer = 0 To inBufCnt1
                If MSC = SRTWK(i1, 4) And key = SRTWK(i1, 5) Then
                    If DSPFLG(SRTWK, i1) Then
                        If g開始年度 > SRTWK(i1, 29) Or g終了年度 < SRTWK(i1, 29) Then
                            Continue For
                        End If
                        i = HYOU_SEARCH_FPD("SRTWK", i1, mkey, KEY_ARY)
                        ' Source columns 10 and 11 go to NENES columns 148 and 149.
                        NENES(i, 148) = Long.Parse(SRTWK(i1, 10)).ToString("000000000000")
                        NENES(i, 149) = Long.Parse(SRTWK(i1, 11)).ToString("000000000000")
                        ' The offset is 53 throughout. Source column 17 is not read, so NENES
                        ' column 70 is not written by this method.
                        NENES(i, 66) = Long.Parse(SRTWK(i1, 13)).ToString("000000000000")  'Ⅴ 賞与
                        NENES(i, 67) = Long.Parse(SRTWK(i1, 14)).ToString("000000000000")  'Ⅴ 賞与
                        NENES(i, 68) = Long.Parse(SRTWK(i1, 15)).ToString("000000000000")  'Ⅴ 賞与
                        NENES(i, 69) = Long.Parse(SRTWK(i1, 16)).ToString("000000000000")  'Ⅴ 賞与
                        NENES(i, 71) = Long.Parse(SRTWK(i1, 18)).ToString("000000000000")  'Ⅴ 賞与
                        NENES(i, 72) = Long.Parse(SRTWK(i1, 19)).ToString("000000000000")  'Ⅴ 賞与
                        NENES(i, 73) = Long.Parse(SRTWK(i1, 20)).ToString("000000000000")  'Ⅴ 賞与
                        NENES(i, 74) = Long.Parse(SRTWK(i1, 21)).ToString("000000000000")  'Ⅴ 賞与
                        NENES(i, 75) = Long.Parse(SRTWK(i1, 22)).ToString("000000000000")  'Ⅴ 賞与
                        NENES(i, 76) = Long.Parse(SRTWK(i1, 23)).ToString("000000000000")  'Ⅴ 賞与
                        NENES(i, 77) = Long.Parse(SRTWK(i1, 24)).ToString("000000000000")  'Ⅴ 賞与
                        NENES(i, 78) = Long.Parse(SRTWK(i1, 25)).ToString("000000000000")  'Ⅴ 賞与
                        NENES(i, 79) = Long.Parse(SRTWK(i1, 26)).ToString("000000000000")  'Ⅴ 賞与
                        NENES(i, 80) = Long.Parse(SRTWK(i1, 27)).ToString("000000000000")  'Ⅴ 賞与
                    End If
                End If
            Next

        Catch ex As Exception
            Throw New Exception("DNEIS05 " + ex.Message, ex)
        End Try


        DNEIS05 = True
    End Function
    '2.06 } Ⅵ 退職給付費用
    Public Function DNEIS06(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        ' In this method matched rows fill NENES columns 81 to 95. They also fill 150 and 151, but
        ' only for early dates.
        Dim MSC As String = "E " '大区分
        Dim key As String = "06"
        Dim mkey As String = "NENES" '最終データを検索するキー
        Dim i As Integer = 0
        Dim KEY_ARY() As String = {"NENDO", "TCD", "HCD", "TUKI"}

        DNEIS06 = False
        Try
            For i1 As Integer = 0 To inBufCnt1
                If MSC = SRTWK(i1, 4) And key = SRTWK(i1, 5) Then
                    If DSPFLG(SRTWK, i1) Then
                        If g開始年度 > SRTWK(i1, 29) Or g終了年度 < SRTWK(i1, 29) Then
                            Continue For
                        End If
                        i = HYOU_SEARCH_FPD("SRTWK", i1, mkey, KEY_ARY)
                        ' IIf keeps the existing NENES value unless column 0 of the target row is
                        ' at most "20010101" as text. For example, "20000401" takes the new value
                        ' and "20020401" keeps the old one. IIf evaluates both arguments, so
                        ' column 10 is parsed, and can throw, even when its result is not used.
                        ' DNEIS11 writes column 150 only from "20020101" onward, so the two
                        ' methods never overwrite each other there.
                        NENES(i, 150) = IIf(NENES(i, 0) <= "20010101", Long.Parse(SRTWK(i1, 10)).ToString("000000000000"), NENES(i, 150))
                        ' This uses the same date rule as the line above, for source column 11
                        ' into NENES column 151.
                        NENES(i, 151) = IIf(NENES(i, 0) <= "20010101", Long.Parse(SRTWK(i1, 11)).ToString("000000000000"), NENES(i, 151))
                        ' Source columns 13 to 27 map to NENES columns 81 to 95, an offset of 68.
                        NENES(i, 81) = Long.Parse(SRTWK(i1, 13)).ToString("000000000000")  'Ⅵ 退職給付費用
                        NENES(i, 82) = Long.Parse(SRTWK(i1, 14)).ToString("000000000000")  'Ⅵ 退職給付費用
                        NENES(i, 83) = Long.Parse(SRTWK(i1, 15)).ToString("000000000000")  'Ⅵ 退職給付費用
                        NENES(i, 84) = Long.Parse(SRTWK(i1, 16)).ToString("000000000000")  'Ⅵ 退職給付費用
                        NENES(i, 85) = Long.Parse(SRTWK(i1, 17)).ToString("000000000000")  'Ⅵ 退職給付費用
                        NENES(i, 86) = Long.Parse(SRTWK(i1, 18)).ToString("000000000000")  'Ⅵ 退職給付費用
                        NENES(i, 87) = Long.Parse(SRTWK(i1, 19)).ToString("000000000000")  'Ⅵ 退職給付費用
                        NENES(i, 88) = Long.Parse(SRTWK(i1, 20)).ToString("000000000000")  'Ⅵ 退職給付費用
                        NENES(i, 89) = Long.Parse(SRTWK(i1, 21)).ToString("000000000000")  'Ⅵ 退職給付費用
                        NENES(i, 90) = Long.Parse(SRTWK(i1, 22)).ToString("000000000000")  'Ⅵ 退職給付費用
                        NENES(i, 91) = Long.Parse(SRTWK(i1, 23)).ToString("000000000000")  'Ⅵ 退職給付費用
                        NENES(i, 92) = Long.Parse(SRTWK(i1, 24)).ToString("000000000000")  'Ⅵ 退職給付費用
                        NENES(i, 93) = Long.Parse(SRTWK(i1, 25)).ToString("000000000000")  'Ⅵ 退職給付費用
                        NENES(i, 94) = Long.Parse(SRTWK(i1, 26)).ToString("000000000000")  'Ⅵ 退職給付費用
                        NENES(i, 95) = Long.Parse(SRTWK(i1, 27)).ToString("000000000000")  'Ⅵ 退職給付費用
                    End If
                End If
            Next

        Catch ex As Exception
            Throw New Exception("DNEIS06 " + ex.Message, ex)
        End Try


        DNEIS06 = True
    End Function
    '2.07 } Ⅶ 法定福利費
    Public Function DNEIS07(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        ' In this method matched rows fill NENES columns 96 to 104.
        Dim MSC As String = "E " '大区分
        Dim key As String = "07"
        Dim mkey As String = "NENES" '最終データを検索するキー
        Dim i As Integer = 0
        Dim KEY_ARY() As String = {"NENDO", "TCD", "HCD", "TUKI"}

        DNEIS07 = False
        Try
            For i1 As Integer = 0 To inBufCnt1
                If MSC = SRTWK(i1, 4) And key = SRTWK(i1, 5) Then
                    If DSPFLG(SRTWK, i1) Then
                        If g開始年度 > SRTWK(i1, 29) Or g終了年度 < SRTWK(i1, 29) Then
                            Continue For
                        End If
                        i = HYOU_SEARCH_FPD("SRTWK", i1, mkey, KEY_ARY)
                        ' Only source columns 19 to 27 are read, mapping to NENES columns 96 to
                        ' 104 with an offset of 77. Columns 13 to 18 of these rows are ignored.
                        NENES(i, 96) = Long.Parse(SRTWK(i1, 19)).ToString("000000000000")  'Ⅶ 法定福利費
                        NENES(i, 97) = Long.Parse(SRTWK(i1, 20)).ToString("000000000000")  'Ⅶ 法定福利費
                        NENES(i, 98) = Long.Parse(SRTWK(i1, 21)).ToString("000000000000")  'Ⅶ 法定福利費
                        NENES(i, 99) = Long.Parse(SRTWK(i1, 22)).ToString("000000000000")  'Ⅶ 法定福利費
                        NENES(i, 100) = Long.Parse(SRTWK(i1, 23)).ToString("000000000000")  'Ⅶ 法定福利費
                        NENES(i, 101) = Long.Parse(SRTWK(i1, 24)).ToString("000000000000")  'Ⅶ 法定福利費
                        NENES(i, 102) = Long.Parse(SRTWK(i1, 25)).ToString("000000000000")  'Ⅶ 法定福利費
                        NENES(i, 103) = Long.Parse(SRTWK(i1, 26)).ToString("000000000000")  'Ⅶ 法定福利費
                        NENES(i, 104) = Long.Parse(SRTWK(i1, 27)).ToString("000000000000")  'Ⅶ 法定福利費
                    End If
                End If
            Next

        Catch ex As Exception
            Throw New Exception("DNEIS07 " + ex.Message, ex)
        End Try


        DNEIS07 = True
    End Function
    '2.08 } Ⅷ 福利厚生費
    Public Function DNEIS08(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        ' In this method matched rows fill NENES columns 105 to 119.
        Dim MSC As String = "E " '大区分
        Dim key As String = "08"
        Dim mkey As String = "NENES" '最終データを検索するキー
        Dim i As Integer = 0
        Dim KEY_ARY() As String = {"NENDO", "TCD", "HCD", "TUKI"}

        DNEIS08 = False
        Try
            For i1 As Integer = 0 To inBufCnt1
                If MSC = SRTWK(i1, 4) And key = SRTWK(i1, 5) Then
                    If DSPFLG(SRTWK, i1) Then
                        If g開始年度 > SRTWK(i1, 29) Or g終了年度 < SRTWK(i1, 29) Then
                            Continue For
                        End If
                        i = HYOU_SEARCH_FPD("SRTWK", i1, mkey, KEY_ARY)
                        ' Source columns 13 to 27 map to NENES columns 105 to 119, an offset of
                        ' 92.
                        NENES(i, 105) = Long.Parse(SRTWK(i1, 13)).ToString("000000000000")  'Ⅷ 福利厚生費
                        NENES(i, 106) = Long.Parse(SRTWK(i1, 14)).ToString("000000000000")  'Ⅷ 福利厚生費
                        NENES(i, 107) = Long.Parse(SRTWK(i1, 15)).ToString("000000000000")  'Ⅷ 福利厚生費
                        NENES(i, 108) = Long.Parse(SRTWK(i1, 16)).ToString("000000000000")  'Ⅷ 福利厚生費
                        NENES(i, 109) = Long.Parse(SRTWK(i1, 17)).ToString("000000000000")  'Ⅷ 福利厚生費
                        NENES(i, 110) = Long.Parse(SRTWK(i1, 18)).ToString("000000000000")  'Ⅷ 福利厚生費
                        NENES(i, 111) = Long.Parse(SRTWK(i1, 19)).ToString("000000000000")  'Ⅷ 福利厚生費
                        ' For source columns 20 to 23, the padded text is converted to a number
                        ' and divided by 100, which reverses the rate being stored multiplied by
                        ' 100. For example, "000000012345" gives 123.45. These four cells
                        ' therefore hold the quotient, not 12-digit padded text like the others.
                        NENES(i, 112) = (Long.Parse(SRTWK(i1, 20)).ToString("000000000000") / 100)  'Ⅷ 福利厚生費 H21 1.01 率は100をかけていれる
                        NENES(i, 113) = (Long.Parse(SRTWK(i1, 21)).ToString("000000000000") / 100)  'Ⅷ 福利厚生費 H21 1.01 率は100をかけていれる
                        NENES(i, 114) = (Long.Parse(SRTWK(i1, 22)).ToString("000000000000") / 100)  'Ⅷ 福利厚生費 H21 1.01 率は100をかけていれる
                        NENES(i, 115) = (Long.Parse(SRTWK(i1, 23)).ToString("000000000000") / 100)  'Ⅷ 福利厚生費 H21 1.01 率は100をかけていれる
                        NENES(i, 116) = Long.Parse(SRTWK(i1, 24)).ToString("000000000000")  'Ⅷ 福利厚生費
                        NENES(i, 117) = Long.Parse(SRTWK(i1, 25)).ToString("000000000000")  'Ⅷ 福利厚生費
                        NENES(i, 118) = Long.Parse(SRTWK(i1, 26)).ToString("000000000000")  'Ⅷ 福利厚生費
                        NENES(i, 119) = Long.Parse(SRTWK(i1, 27)).ToString("000000000000")  'Ⅷ 福利厚生費
                    End If
                End If
            Next


        Catch ex As Exception
            Throw New Exception("DNEIS08 " + ex.Message, ex)
        End Try


        DNEIS08 = True
    End Function
    '2.09 } Ⅸ 教育研修費
    Public Function DNEIS09(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        ' In this method matched rows fill NENES columns 120 to 134.
        Dim MSC As String = "E " '大区分
        Dim key As String = "09"
        Dim mkey As String = "NENES" '最終データを検索するキー
        Dim i As Integer = 0
        Dim KEY_ARY() As String = {"NENDO", "TCD", "HCD", "TUKI"}


        DNEIS09 = False
        Try
            For i1 As Integer = 0 To inBufCnt1
                If MSC = SRTWK(i1, 4) And key = SRTWK(i1, 5) Then
                    If DSPFLG(SRTWK, i1) Then
                        If g開始年度 > SRTWK(i1, 29) Or g終了年度 < SRTWK(i1, 29) Then
                            Continue For
                        End If
                        i = HYOU_SEARCH_FPD("SRTWK", i1, mkey, KEY_ARY)
                        ' Source columns 13 to 27 map to NENES columns 120 to 134, an offset of
                        ' 107.
                        NENES(i, 120) = Long.Parse(SRTWK(i1, 13)).ToString("000000000000")  'Ⅸ 教育研修費
                        NENES(i, 121) = Long.Parse(SRTWK(i1, 14)).ToString("000000000000")  'Ⅸ 教育研修費
                        NENES(i, 122) = Long.Parse(SRTWK(i1, 15)).ToString("000000000000")  'Ⅸ 教育研修費
                        NENES(i, 123) = Long.Parse(SRTWK(i1, 16)).ToString("000000000000")  'Ⅸ 教育研修費
                        NENES(i, 124) = Long.Parse(SRTWK(i1, 17)).ToString("000000000000")  'Ⅸ 教育研修費
                        NENES(i, 125) = Long.Parse(SRTWK(i1, 18)).ToString("000000000000")  'Ⅸ 教育研修費
                        NENES(i, 126) = Long.Parse(SRTWK(i1, 19)).ToString("000000000000")  'Ⅸ 教育研修費
                        NENES(i, 127) = Long.Parse(SRTWK(i1, 20)).ToString("000000000000")  'Ⅸ 教育研修費
                        NENES(i, 128) = Long.Parse(SRTWK(i1, 21)).ToString("000000000000")  'Ⅸ 教育研修費
                        NENES(i, 129) = Long.Parse(SRTWK(i1, 22)).ToString("000000000000")  'Ⅸ 教育研修費
                        NENES(i, 130) = Long.Parse(SRTWK(i1, 23)).ToString("000000000000")  'Ⅸ 教育研修費
                        NENES(i, 131) = Long.Parse(SRTWK(i1, 24)).ToString("000000000000")  'Ⅸ 教育研修費
                        NENES(i, 132) = Long.Parse(SRTWK(i1, 25)).ToString("000000000000")  'Ⅸ 教育研修費
                        NENES(i, 133) = Long.Parse(SRTWK(i1, 26)).ToString("000000000000")  'Ⅸ 教育研修費
                        NENES(i, 134) = Long.Parse(SRTWK(i1, 27)).ToString("000000000000")  'Ⅸ 教育研修費
                    End If
                End If
            Next

        Catch ex As Exception
            Throw New Exception("DNEIS09 " + ex.Message, ex)
        End Try


        DNEIS09 = True
    End Function
    '2.10 } Ⅹ 業務委託費
    Public Function DNEIS10(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        ' In this method matched rows fill NENES columns 135 to 144.
        Dim MSC As String = "E " '大区分
        Dim key As String = "10"
        Dim mkey As String = "NENES" '最終データを検索するキー
        Dim i As Integer = 0
        Dim KEY_ARY() As String = {"NENDO", "TCD", "HCD", "TUKI"}


        DNEIS10 = False
        Try
            For i1 As Integer = 0 To inBufCnt1
                If MSC = SRTWK(i1, 4) And key = SRTWK(i1, 5) Then
                    If DSPFLG(SRTWK, i1) Then
                        If g開始年度 > SRTWK(i1, 29) Or g終了年度 < SRTWK(i1, 29) Then
                            Continue For
                        End If
                        i = HYOU_SEARCH_FPD("SRTWK", i1, mkey, KEY_ARY)
                        ' Source columns 13 to 21 map to NENES columns 135 to 143, an offset of
                        ' 122.
                        NENES(i, 135) = Long.Parse(SRTWK(i1, 13)).ToString("000000000000")  'Ⅹ 業務委託費
                        NENES(i, 136) = Long.Parse(SRTWK(i1, 14)).ToString("000000000000")  'Ⅹ 業務委託費
                        NENES(i, 137) = Long.Parse(SRTWK(i1, 15)).ToString("000000000000")  'Ⅹ 業務委託費
                        NENES(i, 138) = Long.Parse(SRTWK(i1, 16)).ToString("000000000000")  'Ⅹ 業務委託費
                        NENES(i, 139) = Long.Parse(SRTWK(i1, 17)).ToString("000000000000")  'Ⅹ 業務委託費
                        NENES(i, 140) = Long.Parse(SRTWK(i1, 18)).ToString("000000000000")  'Ⅹ 業務委託費
                        NENES(i, 141) = Long.Parse(SRTWK(i1, 19)).ToString("000000000000")  'Ⅹ 業務委託費
                        NENES(i, 142) = Long.Parse(SRTWK(i1, 20)).ToString("000000000000")  'Ⅹ 業務委託費
                        NENES(i, 143) = Long.Parse(SRTWK(i1, 21)).ToString("000000000000")  'Ⅹ 業務委託費
                        ' After column 21 the mapping jumps: source column 27 fills NENES 144, and
                        ' columns 22 to 26 are not read.
                        NENES(i, 144) = Long.Parse(SRTWK(i1, 27)).ToString("000000000000")  'Ⅹ 業務委託費
                    End If
                End If
            Next

        Catch ex As Exception
            Throw New Exception("DNEIS10 " + ex.Message, ex)
        End Try


        DNEIS10 = True
    End Function
    '2.11 } 諸経費
    Public Function DNEIS11(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        ' In this method matched rows fill NENES columns 153 to 158. They also fill column 150,
        ' but only for later dates.
        Dim MSC As String = "E " '大区分
        Dim key As String = "11"
        Dim mkey As String = "NENES" '最終データを検索するキー
        Dim i As Integer = 0
        Dim KEY_ARY() As String = {"NENDO", "TCD", "HCD", "TUKI"}


        DNEIS11 = False
        Try
            For i1 As Integer = 0 To inBufCnt1
                If MSC = SRTWK(i1, 4) And key = SRTWK(i1, 5) Then
                    If DSPFLG(SRTWK, i1) Then
                        If g開始年度 > SRTWK(i1, 29) Or g終了年度 < SRTWK(i1, 29) Then
                            Continue For
                        End If
                        i = HYOU_SEARCH_FPD("SRTWK", i1, mkey, KEY_ARY)
                        ' Column 150 takes source column 18 only when NENES column 0 is "20020101"
                        ' or later as text. Otherwise it keeps its value. Together with DNEIS06's
                        ' "20010101" or earlier rule, a date such as "20010401" is written by
                        ' neither method. As with any IIf, column 18 is parsed even when the old
                        ' value is kept.
                        NENES(i, 150) = IIf(NENES(i, 0) >= "20020101", Long.Parse(SRTWK(i1, 18)).ToString("000000000000"), NENES(i, 150))
                        ' Only source columns 22 to 27 are copied here, into NENES columns 153 to
                        ' 158, an offset of 131.
                        NENES(i, 153) = Long.Parse(SRTWK(i1, 22)).ToString("000000000000")  '諸経費
                        NENES(i, 154) = Long.Parse(SRTWK(i1, 23)).ToString("000000000000")  '諸経費
                        NENES(i, 155) = Long.Parse(SRTWK(i1, 24)).ToString("000000000000")  '諸経費
                        NENES(i, 156) = Long.Parse(SRTWK(i1, 25)).ToString("000000000000")  '諸経費
                        NENES(i, 157) = Long.Parse(SRTWK(i1, 26)).ToString("000000000000")  '諸経費
                        NENES(i, 158) = Long.Parse(SRTWK(i1, 27)).ToString("000000000000")  '諸経費
                    End If
                End If
            Next

        Catch ex As Exception
            Throw New Exception("DNEIS11 " + ex.Message, ex)
        End Try


        DNEIS11 = True
    End Function
    '2.12 } 直接経費計
    Public Function DNEIS12(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        ' In this method matched rows fill NENES columns 159 to 166.
        Dim MSC As String = "E " '大区分
        Dim key As String = "12"
        Dim mkey As String = "NENES" '最終データを検索するキー
        Dim i As Integer = 0
        Dim KEY_ARY() As String = {"NENDO", "TCD", "HCD", "TUKI"}


        DNEIS12 = False
        Try
            For i1 As Integer = 0 To inBufCnt1
                If MSC = SRTWK(i1, 4) And key = SRTWK(i1, 5) Then
                    If DSPFLG(SRTWK, i1) Then
                        If g開始年度 > SRTWK(i1, 29) Or g終了年度 < SRTWK(i1, 29) Then
                            Continue For
                        End If
                        i = HYOU_SEARCH_FPD("SRTWK", i1, mkey, KEY_ARY)
                        ' Source columns 13 and 14 go to NENES columns 159 and 160.
                        NENES(i, 159) = Long.Parse(SRTWK(i1, 13)).ToString("000000000000")  '直接経費計
                        NENES(i, 160) = Long.Parse(SRTWK(i1, 14)).ToString("000000000000")  '直接経費計
                        ' After 160 the mapping jumps: source columns 22 to 27 fill NENES columns
                        ' 161 to 166, and columns 15 to 21 are not read.
                        NENES(i, 161) = Long.Parse(SRTWK(i1, 22)).ToString("000000000000")  '直接経費計
                        NENES(i, 162) = Long.Parse(SRTWK(i1, 23)).ToString("000000000000")  '直接経費計
                        NENES(i, 163) = Long.Parse(SRTWK(i1, 24)).ToString("000000000000")  '直接経費計
                        NENES(i, 164) = Long.Parse(SRTWK(i1, 25)).ToString("000000000000")  '直接経費計
                        NENES(i, 165) = Long.Parse(SRTWK(i1, 26)).ToString("000000000000")  '直接経費計
                        NENES(i, 166) = Long.Parse(SRTWK(i1, 27)).ToString("000000000000")  '直接経費計
                    End If
                End If
            Next

        Catch ex As Exception
            ' This wraps the exception with this method's name, in the same way as the other
            ' methods.
            Throw New Exception("DNEIS12 " + ex.Message, ex)
        End Try


        ' Reaching this line means every matching row was parsed and written without error.
        DNEIS12 = True
    End Function
End Class
End Namespace
