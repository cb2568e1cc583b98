Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Copies item codes "B " and "26" into columns 90-104 of NENBS県, one block of 15 columns per
    ''' code. The year bounds are inclusive and are compared as strings, so "2019" &lt; "2020" holds
    ''' only when the stored year and both bounds have the same width and format.
    ''' </summary>
    Public Function DNBISK26(g開始年度 As String, g終了年度 As String) As Boolean
        ' The trailing space is part of the code. The value in column 4 must match exactly,
        ' including that space, or the row is skipped.
        Dim hcd As String = "B "
        ' The item code is compared with source column 5 as an exact string, so a padded or
        ' zero-led value such as "026" does not match and the row is skipped.
        Dim tcd As String = "26"
        ' Set again for each accepted row before any write, so its starting 0 is never used as a
        ' target row.
        Dim i As Integer = 0
        ' These key names go to HYOU_SEARCH_FPD together with the source row. The returned index
        ' is used as a row of NENBS県 without any check.
        Dim findcol(3) As String
        '
        DNBISK26 = False
        '
        findcol(0) = "NENDO"
        ' Key order is NENDO, TCD, HCD, TUKI, and every DNBISK method here passes the same four
        ' names in the same order.
        findcol(1) = "TCD"
        findcol(2) = "HCD"
        findcol(3) = "TUKI"
        '
        Try
            '
            For j = 0 To inBufCnt1
                '
                If Not hcd = SRTWK(j, 4) Then Continue For
                ' Rows are skipped when CBool of DSPFLG's result is False. If several matching
                ' rows map to the same target row, the last one in SRTWK order overwrites the
                ' earlier ones.
                If Not tcd = SRTWK(j, 5) Then Continue For
                '
                If Not CBool(DSPFLG(SRTWK, j)) Then Continue For
                '
                If SRTWK(j, 29) < g開始年度 Or SRTWK(j, 29) > g終了年度 Then Continue For
                '
                i = HYOU_SEARCH_FPD("SRTWK", j, "NENBS県", findcol)
                '
                NENBS県(i, 90) = Long.Parse(SRTWK(j, 13)).ToString("000000000000")
                ' Long.Parse throws on an empty or non-numeric cell, which aborts the whole pass.
                ' The "000000000000" format pads to at least 12 digits but never truncates. For
                ' example, 345 becomes "000000000345" and -5 becomes "-000000000005".
                NENBS県(i, 91) = Long.Parse(SRTWK(j, 14)).ToString("000000000000")
                ' Target column is source column plus 77. For example, source 15 lands in 92 and
                ' source 27 lands in 104.
                NENBS県(i, 92) = Long.Parse(SRTWK(j, 15)).ToString("000000000000")
                NENBS県(i, 93) = Long.Parse(SRTWK(j, 16)).ToString("000000000000")
                NENBS県(i, 94) = Long.Parse(SRTWK(j, 17)).ToString("000000000000")
                NENBS県(i, 95) = Long.Parse(SRTWK(j, 18)).ToString("000000000000")
                NENBS県(i, 96) = Long.Parse(SRTWK(j, 19)).ToString("000000000000")
                NENBS県(i, 97) = Long.Parse(SRTWK(j, 20)).ToString("000000000000")
                NENBS県(i, 98) = Long.Parse(SRTWK(j, 21)).ToString("000000000000")
                NENBS県(i, 99) = Long.Parse(SRTWK(j, 22)).ToString("000000000000")
                NENBS県(i, 100) = Long.Parse(SRTWK(j, 23)).ToString("000000000000")
                NENBS県(i, 101) = Long.Parse(SRTWK(j, 24)).ToString("000000000000")
                NENBS県(i, 102) = Long.Parse(SRTWK(j, 25)).ToString("000000000000")
                NENBS県(i, 103) = Long.Parse(SRTWK(j, 26)).ToString("000000000000")
                ' Column 104 closes this block of fifteen. DNBISK27 starts at 105, so widening
                ' this block would overwrite its first column.
                NENBS県(i, 104) = Long.Parse(SRTWK(j, 27)).ToString("000000000000")
            Next
        Catch ex As Exception
            ' The method name is added in front of the message and the original error is kept as
            ' the inner exception. Columns written before the failure stay written.
            Throw New Exception("DNBISK26 " + ex.Message, ex)
        End Try
        '
        DNBISK26 = True
    End Function
    ''' <summary>
    ''' Same filter as DNBISK26 for code "27", written to columns 105-119. Each code's block must
    ''' not overlap the blocks of the other codes.
    ''' </summary>
    Public Function DNBISK27(g開始年度 As String, g終了年度 As String) As Boolean
        ' Same filter as DNBISK26. Only the item code and the target columns differ.
        Dim hcd As String = "B "
        Dim tcd As String = "27"
        Dim i As Integer = 0
        ' Upper bound 3 gives four slots, and all four are filled before the loop starts.
        Dim findcol(3) As String
        '
        DNBISK27 = False
        '
        findcol(0) = "NENDO"
        ' Same key list as DNBISK26, so both methods locate their target row from identical key
        ' names.
        findcol(1) = "TCD"
        findcol(2) = "HCD"
        findcol(3) = "TUKI"
        '
        Try
            '
            For j = 0 To inBufCnt1
                '
                If Not hcd = SRTWK(j, 4) Then Continue For
                ' Both code checks run before DSPFLG, so DSPFLG is called only for rows whose
                ' columns 4 and 5 hold "B " and "27".
                If Not tcd = SRTWK(j, 5) Then Continue For
                '
                If Not CBool(DSPFLG(SRTWK, j)) Then Continue For
                '
                If SRTWK(j, 29) < g開始年度 Or SRTWK(j, 29) > g終了年度 Then Continue For
                '
                i = HYOU_SEARCH_FPD("SRTWK", j, "NENBS県", findcol)
                '
                NENBS県(i, 105) = Long.Parse(SRTWK(j, 13)).ToString("000000000000")
                ' Offset is 92 here. Source 14 goes to 106 and source 27 goes to 119.
                NENBS県(i, 106) = Long.Parse(SRTWK(j, 14)).ToString("000000000000")
                NENBS県(i, 107) = Long.Parse(SRTWK(j, 15)).ToString("000000000000")
                NENBS県(i, 108) = Long.Parse(SRTWK(j, 16)).ToString("000000000000")
                NENBS県(i, 109) = Long.Parse(SRTWK(j, 17)).ToString("000000000000")
                NENBS県(i, 110) = Long.Parse(SRTWK(j, 18)).ToString("000000000000")
                NENBS県(i, 111) = Long.Parse(SRTWK(j, 19)).ToString("000000000000")
                NENBS県(i, 112) = Long.Parse(SRTWK(j, 20)).ToString("000000000000")
                NENBS県(i, 113) = Long.Parse(SRTWK(j, 21)).ToString("000000000000")
                NENBS県(i, 114) = Long.Parse(SRTWK(j, 22)).ToString("000000000000")
                NENBS県(i, 115) = Long.Parse(SRTWK(j, 23)).ToString("000000000000")
                NENBS県(i, 116) = Long.Parse(SRTWK(j, 24)).ToString("000000000000")
                NENBS県(i, 117) = Long.Parse(SRTWK(j, 25)).ToString("000000000000")
                NENBS県(i, 118) = Long.Parse(SRTWK(j, 26)).ToString("000000000000")
                ' Column 119 ends this block, and DNBISK28 writes from 120 onward.
                NENBS県(i, 119) = Long.Parse(SRTWK(j, 27)).ToString("000000000000")
            Next
        Catch ex As Exception
            ' Because the error is rethrown, the False assigned above is never returned. A caller
            ' sees either True or an exception.
            Throw New Exception("DNBISK27 " + ex.Message, ex)
        End Try
        '
        DNBISK27 = True
    End Function

    ''' <summary>
    ''' Code "28" fills columns 120-134 from source columns 13-27.
    ''' </summary>
    Public Function DNBISK28(g開始年度 As String, g終了年度 As String) As Boolean
        ' Filter and keys match DNBISK26. Only the code "28" and the column range change.
        Dim hcd As String = "B "
        Dim tcd As String = "28"
        Dim i As Integer = 0
        ' The four key names are the same as in the other DNBISK methods.
        Dim findcol(3) As String
        '
        DNBISK28 = False
        '
        findcol(0) = "NENDO"
        ' Keeping this order the same in every method keeps the lookup consistent across blocks.
        findcol(1) = "TCD"
        findcol(2) = "HCD"
        findcol(3) = "TUKI"
        '
        Try
            '
            For j = 0 To inBufCnt1
                '
                If Not hcd = SRTWK(j, 4) Then Continue For
                ' Rows of other codes are skipped before the year test, so their year cells are
                ' never compared.
                If Not tcd = SRTWK(j, 5) Then Continue For
                '
                If Not CBool(DSPFLG(SRTWK, j)) Then Continue For
                '
                If SRTWK(j, 29) < g開始年度 Or SRTWK(j, 29) > g終了年度 Then Continue For
                '
                i = HYOU_SEARCH_FPD("SRTWK", j, "NENBS県", findcol)
                '
                NENBS県(i, 120) = Long.Parse(SRTWK(j, 13)).ToString("000000000000")
                ' Offset is 107. For example, source 14 goes to 121 and source 27 goes to 134.
                NENBS県(i, 121) = Long.Parse(SRTWK(j, 14)).ToString("000000000000")
                NENBS県(i, 122) = Long.Parse(SRTWK(j, 15)).ToString("000000000000")
                NENBS県(i, 123) = Long.Parse(SRTWK(j, 16)).ToString("000000000000")
                NENBS県(i, 124) = Long.Parse(SRTWK(j, 17)).ToString("000000000000")
                NENBS県(i, 125) = Long.Parse(SRTWK(j, 18)).ToString("000000000000")
                NENBS県(i, 126) = Long.Parse(SRTWK(j, 19)).ToString("000000000000")
                NENBS県(i, 127) = Long.Parse(SRTWK(j, 20)).ToString("000000000000")
                NENBS県(i, 128) = Long.Parse(SRTWK(j, 21)).ToString("000000000000")
                NENBS県(i, 129) = Long.Parse(SRTWK(j, 22)).ToString("000000000000")
                NENBS県(i, 130) = Long.Parse(SRTWK(j, 23)).ToString("000000000000")
                NENBS県(i, 131) = Long.Parse(SRTWK(j, 24)).ToString("000000000000")
                NENBS県(i, 132) = Long.Parse(SRTWK(j, 25)).ToString("000000000000")
                NENBS県(i, 133) = Long.Parse(SRTWK(j, 26)).ToString("000000000000")
                ' Column 134 is the last of this block. DNBISK29 begins at 135.
                NENBS県(i, 134) = Long.Parse(SRTWK(j, 27)).ToString("000000000000")
            Next
        Catch ex As Exception
            ' The message prefix tells this failure apart from the same parse error in the sibling
            ' methods.
            Throw New Exception("DNBISK28 " + ex.Message, ex)
        End Try
        '
        DNBISK28 = True
    End Function
    ''' <summary>
    ''' Code "29" fills columns 135-149 from source columns 13-27.
    ''' </summary>
    Public Function DNBISK29(g開始年度 As String, g終了年度 As String) As Boolean
        ' Code "29" uses the same filters as the blocks before it.
        Dim hcd As String = "B "
        Dim tcd As String = "29"
        Dim i As Integer = 0
        ' The same four key names are passed to HYOU_SEARCH_FPD as in every sibling method.
        Dim findcol(3) As String
        '
        DNBISK29 = False
        '
        findcol(0) = "NENDO"
        findcol(1) = "TCD"
        findcol(2) = "HCD"
        ' TUKI is the last key name, at index 3, matching the array bound.
        findcol(3) = "TUKI"
        '
        Try
            '
            For j = 0 To inBufCnt1
                '
                If Not hcd = SRTWK(j, 4) Then Continue For
                ' Column 29 is compared against the year bounds only after both code checks pass.
                If Not tcd = SRTWK(j, 5) Then Continue For
                '
                If Not CBool(DSPFLG(SRTWK, j)) Then Continue For
                '
                If SRTWK(j, 29) < g開始年度 Or SRTWK(j, 29) > g終了年度 Then Continue For
                '
                i = HYOU_SEARCH_FPD("SRTWK", j, "NENBS県", findcol)
                '
                NENBS県(i, 135) = Long.Parse(SRTWK(j, 13)).ToString("000000000000")
                ' Offset is 122. Source 14 goes to 136 and source 27 goes to 149.
                NENBS県(i, 136) = Long.Parse(SRTWK(j, 14)).ToString("000000000000")
                NENBS県(i, 137) = Long.Parse(SRTWK(j, 15)).ToString("000000000000")
                NENBS県(i, 138) = Long.Parse(SRTWK(j, 16)).ToString("000000000000")
                NENBS県(i, 139) = Long.Parse(SRTWK(j, 17)).ToString("000000000000")
                NENBS県(i, 140) = Long.Parse(SRTWK(j, 18)).ToString("000000000000")
                NENBS県(i, 141) = Long.Parse(SRTWK(j, 19)).ToString("000000000000")
                NENBS県(i, 142) = Long.Parse(SRTWK(j, 20)).ToString("000000000000")
                NENBS県(i, 143) = Long.Parse(SRTWK(j, 21)).ToString("000000000000")
                NENBS県(i, 144) = Long.Parse(SRTWK(j, 22)).ToString("000000000000")
                NENBS県(i, 145) = Long.Parse(SRTWK(j, 23)).ToString("000000000000")
                NENBS県(i, 146) = Long.Parse(SRTWK(j, 24)).ToString("000000000000")
                NENBS県(i, 147) = Long.Parse(SRTWK(j, 25)).ToString("000000000000")
                NENBS県(i, 148) = Long.Parse(SRTWK(j, 26)).ToString("000000000000")
                ' Column 149 ends the block. DNBISK30 starts at 150.
                NENBS県(i, 149) = Long.Parse(SRTWK(j, 27)).ToString("000000000000")
            Next
        Catch ex As Exception
            ' Columns already written for earlier rows stay as they are when a later row throws.
            Throw New Exception("DNBISK29 " + ex.Message, ex)
        End Try
        '
        DNBISK29 = True
    End Function
    ''' <summary>
    ''' Code "30" writes columns 150-153 from source columns 13-16.
    ''' </summary>
    Public Function DNBISK30(g開始年度 As String, g終了年度 As String) As Boolean
        ' Code "30" fills a shorter block than the codes before it.
        Dim hcd As String = "B "
        Dim tcd As String = "30"
        Dim i As Integer = 0
        ' The key array matches the other methods, so only the item code and the columns set this
        ' method apart.
        Dim findcol(3) As String
        '
        DNBISK30 = False
        '
        findcol(0) = "NENDO"
        findcol(1) = "TCD"
        findcol(2) = "HCD"
        findcol(3) = "TUKI"
        '
        Try
            '
            For j = 0 To inBufCnt1
                '
                If Not hcd = SRTWK(j, 4) Then Continue For
                ' Source columns 17 to 27 of matching rows are never read here, so text in them
                ' cannot make this method throw.
                If Not tcd = SRTWK(j, 5) Then Continue For
                '
                If Not CBool(DSPFLG(SRTWK, j)) Then Continue For
                '
                If SRTWK(j, 29) < g開始年度 Or SRTWK(j, 29) > g終了年度 Then Continue For
                '
                i = HYOU_SEARCH_FPD("SRTWK", j, "NENBS県", findcol)
                '
                NENBS県(i, 150) = Long.Parse(SRTWK(j, 13)).ToString("000000000000")
                ' Offset is 137. Source 14 goes to 151.
                NENBS県(i, 151) = Long.Parse(SRTWK(j, 14)).ToString("000000000000")
                NENBS県(i, 152) = Long.Parse(SRTWK(j, 15)).ToString("000000000000")
                ' Column 153 is the last one written. DNBISK31 starts at 154, so the blocks do not
                ' overlap.
                NENBS県(i, 153) = Long.Parse(SRTWK(j, 16)).ToString("000000000000")

            Next
        Catch ex As Exception
            ' As in the other methods, the method name is added in front of the message.
            Throw New Exception("DNBISK30 " + ex.Message, ex)
        End Try
        '
        DNBISK30 = True
    End Function
    ''' <summary>
    ''' Code "31" writes columns 154-167, reading source columns 14-27.
    ''' </summary>
    Public Function DNBISK31(g開始年度 As String, g終了年度 As String) As Boolean
        ' Code "31" reads from source column 14 onward instead of 13.
        Dim hcd As String = "B "
        Dim tcd As String = "31"
        Dim i As Integer = 0
        ' Same four key names as in the other methods.
        Dim findcol(3) As String
        '
        DNBISK31 = False
        '
        findcol(0) = "NENDO"
        findcol(1) = "TCD"
        findcol(2) = "HCD"
        findcol(3) = "TUKI"
        '
        Try
            '
            For j = 0 To inBufCnt1
                '
                If Not hcd = SRTWK(j, 4) Then Continue For
                ' Only rows with code "31" reach the DSPFLG test.
                If Not tcd = SRTWK(j, 5) Then Continue For
                '
                If Not CBool(DSPFLG(SRTWK, j)) Then Continue For
                '
                If SRTWK(j, 29) < g開始年度 Or SRTWK(j, 29) > g終了年度 Then Continue For
                '
                i = HYOU_SEARCH_FPD("SRTWK", j, "NENBS県", findcol)
                '
                NENBS県(i, 154) = Long.Parse(SRTWK(j, 14)).ToString("000000000000")
                ' Offset is 140. For example, source 14 lands in 154 and source 27 lands in 167.
                ' Source column 13 is never parsed, so an empty or non-numeric value there does
                ' not throw.
                NENBS県(i, 155) = Long.Parse(SRTWK(j, 15)).ToString("000000000000")
                NENBS県(i, 156) = Long.Parse(SRTWK(j, 16)).ToString("000000000000")
                NENBS県(i, 157) = Long.Parse(SRTWK(j, 17)).ToString("000000000000")
                NENBS県(i, 158) = Long.Parse(SRTWK(j, 18)).ToString("000000000000")
                NENBS県(i, 159) = Long.Parse(SRTWK(j, 19)).ToString("000000000000")
                NENBS県(i, 160) = Long.Parse(SRTWK(j, 20)).ToString("000000000000")
                NENBS県(i, 161) = Long.Parse(SRTWK(j, 21)).ToString("000000000000")
                NENBS県(i, 162) = Long.Parse(SRTWK(j, 22)).ToString("000000000000")
                NENBS県(i, 163) = Long.Parse(SRTWK(j, 23)).ToString("000000000000")
                NENBS県(i, 164) = Long.Parse(SRTWK(j, 24)).ToString("000000000000")
                NENBS県(i, 165) = Long.Parse(SRTWK(j, 25)).ToString("000000000000")
                NENBS県(i, 166) = Long.Parse(SRTWK(j, 26)).ToString("000000000000")
                ' Column 167 ends this block. DNBISK32 starts at 168.
                NENBS県(i, 167) = Long.Parse(SRTWK(j, 27)).ToString("000000000000")
            Next
        Catch ex As Exception
            ' The original exception is kept as the inner exception, so its stack trace stays
            ' available.
            Throw New Exception("DNBISK31 " + ex.Message, ex)
        End Try
        '
        DNBISK31 = True
    End Function

    ''' <summary>
    ''' Code "32" writes columns 168-174. Even-numbered target columns hold padded figures, and
    ''' odd-numbered ones hold the amount divided by 100.
    ''' </summary>
    Public Function DNBISK32(g開始年度 As String, g終了年度 As String) As Boolean
        ' Code "32" mixes padded figures with divided amounts in one block.
        Dim hcd As String = "B "
        Dim tcd As String = "32"
        Dim i As Integer = 0
        ' Same key list as in every sibling method.
        Dim findcol(3) As String
        '
        DNBISK32 = False
        '
        findcol(0) = "NENDO"
        findcol(1) = "TCD"
        findcol(2) = "HCD"
        findcol(3) = "TUKI"
        '
        Try
            '
            For j = 0 To inBufCnt1
                '
                If Not hcd = SRTWK(j, 4) Then Continue For
                ' Non-matching rows are skipped before DSPFLG or the year test runs.
                If Not tcd = SRTWK(j, 5) Then Continue For
                '
                If Not CBool(DSPFLG(SRTWK, j)) Then Continue For
                '
                If SRTWK(j, 29) < g開始年度 Or SRTWK(j, 29) > g終了年度 Then Continue For
                '
                i = HYOU_SEARCH_FPD("SRTWK", j, "NENBS県", findcol)
                '
                NENBS県(i, 168) = Long.Parse(SRTWK(j, 13)).ToString("000000000000")
                ' The padding does not change the value here. For example, "12345" becomes
                ' "000000012345", CDbl turns that into 12345, and the result is 123.45. Trailing
                ' zeros are dropped, so 1200 gives "12", and CStr writes the decimal separator of
                ' the current culture.
                NENBS県(i, 169) = CStr(CDbl(Long.Parse(SRTWK(j, 14)).ToString("000000000000")) / 100)
                ' Source 15 goes to 170 with the same 12-digit padding as column 168.
                NENBS県(i, 170) = Long.Parse(SRTWK(j, 15)).ToString("000000000000")
                ' Source 16 divided by 100. For example, 500 is written as "5" and 1234 as
                ' "12.34".
                NENBS県(i, 171) = CStr(CDbl(Long.Parse(SRTWK(j, 16)).ToString("000000000000")) / 100)
                ' Source 17 is written padded to column 172.
                NENBS県(i, 172) = Long.Parse(SRTWK(j, 17)).ToString("000000000000")
                ' Source 18 divided by 100 into column 173. A negative value stays negative, so
                ' -250 gives "-2.5".
                NENBS県(i, 173) = CStr(CDbl(Long.Parse(SRTWK(j, 18)).ToString("000000000000")) / 100)
                ' Column 174 takes source 19. Source columns 20 to 27 are not read for this code.
                NENBS県(i, 174) = Long.Parse(SRTWK(j, 19)).ToString("000000000000")
            Next
        Catch ex As Exception
            ' The message prefix names this method, like the other DNBISK methods do.
            Throw New Exception("DNBISK32 " + ex.Message, ex)
        End Try
        '
        DNBISK32 = True
    End Function
End Class
End Namespace
