' Builds the work tables GETUBS and GETUBS2 from SRTWK and then fills amount blocks in GETUBS.
' Rows are taken from SRTWK only when column 4 is "B ", column 5 holds the wanted category, DSPFLG
' is true and the column 30 date falls within the given start and end period. DGBIS001 and
' DGBIS002 resize GETUBS and GETUBS2 and add one seeded row per category "01" source row: key
' columns 0 to 5, today's date, a year derived from column 7, and zero-filled amount columns.
' DGBIS01, DGBIS02 and DGBIS03 then take category "01", "02" and "03" rows, locate a GETUBS row
' through HYOU_SEARCH_FPD with the keys NENDO, TUKI, TCD and HCD, and overwrite the blocks 6-20,
' 21-35 and 36-50 with twelve-digit amounts from SRTWK columns 13 to 27. DGBIS001's ReDim discards
' earlier contents, so it has to run before the three fill methods, not after them. Every method
' reports failure by throwing an exception prefixed with its own name, so a normal return is
' always True.
Namespace KLTAN13
Partial Public Class FPDCLASSg

    '
    '

    Public Function DGBIS001(ByVal g開始年月 As String, _
                          ByVal g終了年月 As String) As Boolean
        '
        ' ****************************************************************************************
        '　処理概要：累積後出荷累計額対象ワーク内容編集
        ' ****************************************************************************************

        '------------------------------------------------------------------------------
        ' 定数
        '------------------------------------------------------------------------------
        Dim KBN1 As String = "B "
        ' Column 4 is compared against "B " including its trailing space, so an unpadded "B" does
        ' not match; column 5 must equal "01".
        Dim KBN2 As String = "01"
        '
        Dim I As Integer

        '------------------------------------------------------------------------------
        ' ワーク変数定義
        '------------------------------------------------------------------------------
        Dim wkDate As System.DateTime
        ' Both date variables exist only to format the composite key in column 5 below.
        Dim wkDate2 As System.DateTime
        '------------------------------------------------------------------------------
        Dim c = 0
        '---------------------------------------------------------------------
        ' データ　あり　時　の　処理　始まり　（ループ　始まり）
        '---------------------------------------------------------------------
        ReDim GETUBS(inBufCnt1, 260)
        ' ReDim without Preserve replaces GETUBS with an empty (inBufCnt1 + 1) by 261 array and
        ' discards anything written earlier, including values from DGBIS01-03. The array is sized
        ' for the case where every SRTWK row qualifies, so accepted rows occupy 0 to c - 1 and the
        ' rest stay unset.
        DGBIS001 = False

        ' Any exception inside the loop is rethrown with the method name prepended, so the False
        ' set above is never returned; rows already written before the failing row remain in
        ' GETUBS.
        Try
            ' These checks on the period bounds have empty bodies, so an empty bound gets no
            ' special handling; with an empty start, no string compares less than it, so every row
            ' passes the lower bound.
            If g開始年月 <> "" Then
            End If

            ' With an empty end bound, any non-empty column 30 value compares greater than it, so
            ' every row is skipped.
            If g終了年月 <> "" Then
            End If

            ' The inclusive bound matches the first dimension of the ReDim above and treats
            ' inBufCnt1 as the last SRTWK row index to read.
            For I = 0 To inBufCnt1

                ' AndAlso short-circuits, so DSPFLG runs only for rows that already match both
                ' category columns; its result goes through CBool, and a value CBool cannot
                ' convert throws and aborts the pass.
                If KBN1 = SRTWK(I, 4) _
                   AndAlso KBN2 = SRTWK(I, 5) _
                   AndAlso CBool(DSPFLG(SRTWK, I)) Then

                    ' The range test compares raw strings, not dates, so it follows calendar order
                    ' only when column 30 and both bounds share the same zero-padded layout. A row
                    ' is kept when start <= column 30 <= end, both ends inclusive. For example,
                    ' with bounds "2023/04/01" and "2023/06/30", "2023/05/15" is kept and
                    ' "2023/07/01" is skipped.
                    If SRTWK(I, 30) < g開始年月 Or
                        SRTWK(I, 30) > g終了年月 Then

                    Else
                        ' The cell is implicitly converted to DateTime; a value that is not a
                        ' valid date for the current culture throws, and the Catch turns that into
                        ' an exception prefixed with DGBIS001.
                        wkDate = SRTWK(I, 29)
                        wkDate2 = SRTWK(I, 30)

                        ' Columns 0 and 1 keep the source text of SRTWK columns 29 and 30
                        ' unchanged.
                        GETUBS(c, 0) = SRTWK(I, 29)
                        GETUBS(c, 1) = SRTWK(I, 30)
                        ' Parsing and reformatting zero-pads the code to at least two digits, so
                        ' "7" becomes "07"; longer values such as "123" are not cut, and blank or
                        ' non-numeric text throws FormatException.
                        GETUBS(c, 2) = Integer.Parse(SRTWK(I, 2)).ToString("00").ToString()
                        ' The same normalisation with three digits: "5" becomes "005", and " 12"
                        ' becomes "012" because Integer.Parse accepts surrounding spaces.
                        GETUBS(c, 3) = Integer.Parse(SRTWK(I, 3)).ToString("000").ToString()
                        ' Column 5 is built in three steps: the four-digit year of column 29, then
                        ' year and month of column 30, then the raw column 2 and 3 text plus "00".
                        ' Example: column 29 = 2023-04-01, column 30 = 2023-05-01, column 2 = "07"
                        ' and column 3 = "012" give "2023" + "202305" + "07" + "012" + "00" =
                        ' "20232023050701200".
                        GETUBS(c, 5) = wkDate.ToString("yyyy").ToString()
                        GETUBS(c, 5) = GETUBS(c, 5) + wkDate2.ToString("yyyyMM").ToString()
                        ' Unlike columns 2 and 3 above, this step uses the source text as it
                        ' stands, so a column 2 value of "7" yields a key one character shorter
                        ' than "07" would.
                        GETUBS(c, 5) = GETUBS(c, 5) + SRTWK(I, 2) + SRTWK(I, 3) + "00"
                        ' Column 4 is fixed at "00" for every seeded row.
                        GETUBS(c, 4) = "00"
                        ' Columns 231 to 233 hold a "0" flag, the run date and the column 7 year;
                        ' DGBIS002 puts the same three values at 55 to 57.
                        GETUBS(c, 231) = "0"
                        ' The date comes from the clock at run time, not from SRTWK, so running
                        ' again on another day changes this column.
                        GETUBS(c, 232) = Date.Today
                        ' A value in column 7 is trimmed and prefixed with "20", so " 23 " becomes
                        ' "2023"; a blank or all-space value gives "". IIf evaluates both
                        ' branches, so Trim always runs and column 7 must not be Nothing.
                        GETUBS(c, 233) = IIf(SRTWK(I, 7).Trim <> "", "20" + SRTWK(I, 7).Trim, "")
                        ' Columns 6 through 227 start as "0", so the blocks that DGBIS01, DGBIS02
                        ' and DGBIS03 fill (6-20, 21-35, 36-50, plus 212-213) read as zero when no
                        ' source row of that category matches.
                        GETUBS(c, 6) = "0"
                        GETUBS(c, 7) = "0"
                        GETUBS(c, 8) = "0"
                        GETUBS(c, 9) = "0"
                        GETUBS(c, 10) = "0"
                        GETUBS(c, 11) = "0"
                        GETUBS(c, 12) = "0"
                        GETUBS(c, 13) = "0"
                        GETUBS(c, 14) = "0"
                        GETUBS(c, 15) = "0"
                        GETUBS(c, 16) = "0"
                        GETUBS(c, 17) = "0"
                        GETUBS(c, 18) = "0"
                        GETUBS(c, 19) = "0"
                        GETUBS(c, 20) = "0"
                        GETUBS(c, 21) = "0"
                        GETUBS(c, 22) = "0"
                        GETUBS(c, 23) = "0"
                        GETUBS(c, 24) = "0"
                        GETUBS(c, 25) = "0"
                        GETUBS(c, 26) = "0"
                        GETUBS(c, 27) = "0"
                        GETUBS(c, 28) = "0"
                        GETUBS(c, 29) = "0"
                        GETUBS(c, 30) = "0"
                        GETUBS(c, 31) = "0"
                        GETUBS(c, 32) = "0"
                        GETUBS(c, 33) = "0"
                        GETUBS(c, 34) = "0"
                        GETUBS(c, 35) = "0"
                        GETUBS(c, 36) = "0"
                        GETUBS(c, 37) = "0"
                        GETUBS(c, 38) = "0"
                        GETUBS(c, 39) = "0"
                        GETUBS(c, 40) = "0"
                        GETUBS(c, 41) = "0"
                        GETUBS(c, 42) = "0"
                        GETUBS(c, 43) = "0"
                        GETUBS(c, 44) = "0"
                        GETUBS(c, 45) = "0"
                        GETUBS(c, 46) = "0"
                        GETUBS(c, 47) = "0"
                        GETUBS(c, 48) = "0"
                        GETUBS(c, 49) = "0"
                        GETUBS(c, 50) = "0"
                        GETUBS(c, 51) = "0"
                        GETUBS(c, 52) = "0"
                        GETUBS(c, 53) = "0"
                        GETUBS(c, 54) = "0"
                        GETUBS(c, 55) = "0"
                        GETUBS(c, 56) = "0"
                        GETUBS(c, 57) = "0"
                        GETUBS(c, 58) = "0"
                        GETUBS(c, 59) = "0"
                        GETUBS(c, 60) = "0"
                        GETUBS(c, 61) = "0"
                        GETUBS(c, 62) = "0"
                        GETUBS(c, 63) = "0"
                        GETUBS(c, 64) = "0"
                        GETUBS(c, 65) = "0"
                        GETUBS(c, 66) = "0"
                        GETUBS(c, 67) = "0"
                        GETUBS(c, 68) = "0"
                        GETUBS(c, 69) = "0"
                        GETUBS(c, 70) = "0"
                        GETUBS(c, 71) = "0"
                        GETUBS(c, 72) = "0"
                        GETUBS(c, 73) = "0"
                        GETUBS(c, 74) = "0"
                        GETUBS(c, 75) = "0"
                        GETUBS(c, 76) = "0"
                        GETUBS(c, 77) = "0"
                        GETUBS(c, 78) = "0"
                        GETUBS(c, 79) = "0"
                        GETUBS(c, 80) = "0"
                        GETUBS(c, 81) = "0"
                        GETUBS(c, 82) = "0"
                        GETUBS(c, 83) = "0"
                        GETUBS(c, 84) = "0"
                        GETUBS(c, 85) = "0"
                        GETUBS(c, 86) = "0"
                        GETUBS(c, 87) = "0"
                        GETUBS(c, 88) = "0"
                        GETUBS(c, 89) = "0"
                        GETUBS(c, 90) = "0"
                        GETUBS(c, 91) = "0"
                        GETUBS(c, 92) = "0"
                        GETUBS(c, 93) = "0"
                        GETUBS(c, 94) = "0"
                        GETUBS(c, 95) = "0"
                        GETUBS(c, 96) = "0"
                        GETUBS(c, 97) = "0"
                        GETUBS(c, 98) = "0"
                        GETUBS(c, 99) = "0"
                        GETUBS(c, 100) = "0"
                        GETUBS(c, 101) = "0"
                        GETUBS(c, 102) = "0"
                        GETUBS(c, 103) = "0"
                        GETUBS(c, 104) = "0"
                        GETUBS(c, 105) = "0"
                        GETUBS(c, 106) = "0"
                        GETUBS(c, 107) = "0"
                        GETUBS(c, 108) = "0"
                        GETUBS(c, 109) = "0"
                        GETUBS(c, 110) = "0"
                        GETUBS(c, 111) = "0"
                        GETUBS(c, 112) = "0"
                        GETUBS(c, 113) = "0"
                        GETUBS(c, 114) = "0"
                        GETUBS(c, 115) = "0"
                        GETUBS(c, 116) = "0"
                        GETUBS(c, 117) = "0"
                        GETUBS(c, 118) = "0"
                        GETUBS(c, 119) = "0"
                        GETUBS(c, 120) = "0"
                        GETUBS(c, 121) = "0"
                        GETUBS(c, 122) = "0"
                        GETUBS(c, 123) = "0"
                        GETUBS(c, 124) = "0"
                        GETUBS(c, 125) = "0"
                        GETUBS(c, 126) = "0"
                        GETUBS(c, 127) = "0"
                        GETUBS(c, 128) = "0"
                        GETUBS(c, 129) = "0"
                        GETUBS(c, 130) = "0"
                        GETUBS(c, 131) = "0"
                        GETUBS(c, 132) = "0"
                        GETUBS(c, 133) = "0"
                        GETUBS(c, 134) = "0"
                        GETUBS(c, 135) = "0"
                        GETUBS(c, 136) = "0"
                        GETUBS(c, 137) = "0"
                        GETUBS(c, 138) = "0"
                        GETUBS(c, 139) = "0"
                        GETUBS(c, 140) = "0"
                        GETUBS(c, 141) = "0"
                        GETUBS(c, 142) = "0"
                        GETUBS(c, 143) = "0"
                        GETUBS(c, 144) = "0"
                        GETUBS(c, 145) = "0"
                        GETUBS(c, 146) = "0"
                        GETUBS(c, 147) = "0"
                        GETUBS(c, 148) = "0"
                        GETUBS(c, 149) = "0"
                        GETUBS(c, 150) = "0"
                        GETUBS(c, 151) = "0"
                        GETUBS(c, 152) = "0"
                        GETUBS(c, 153) = "0"
                        GETUBS(c, 154) = "0"
                        GETUBS(c, 155) = "0"
                        GETUBS(c, 156) = "0"
                        GETUBS(c, 157) = "0"
                        GETUBS(c, 158) = "0"
                        GETUBS(c, 159) = "0"
                        GETUBS(c, 160) = "0"
                        GETUBS(c, 161) = "0"
                        GETUBS(c, 162) = "0"
                        GETUBS(c, 163) = "0"
                        GETUBS(c, 164) = "0"
                        GETUBS(c, 165) = "0"
                        GETUBS(c, 166) = "0"
                        GETUBS(c, 167) = "0"
                        GETUBS(c, 168) = "0"
                        GETUBS(c, 169) = "0"
                        GETUBS(c, 170) = "0"
                        GETUBS(c, 171) = "0"
                        GETUBS(c, 172) = "0"
                        GETUBS(c, 173) = "0"
                        GETUBS(c, 174) = "0"
                        GETUBS(c, 175) = "0"
                        GETUBS(c, 176) = "0"
                        GETUBS(c, 177) = "0"
                        GETUBS(c, 178) = "0"
                        GETUBS(c, 179) = "0"
                        GETUBS(c, 180) = "0"
                        GETUBS(c, 181) = "0"
                        GETUBS(c, 182) = "0"
                        GETUBS(c, 183) = "0"
                        GETUBS(c, 184) = "0"
                        GETUBS(c, 185) = "0"
                        GETUBS(c, 186) = "0"
                        GETUBS(c, 187) = "0"
                        GETUBS(c, 188) = "0"
                        GETUBS(c, 189) = "0"
                        GETUBS(c, 190) = "0"
                        GETUBS(c, 191) = "0"
                        GETUBS(c, 192) = "0"
                        GETUBS(c, 193) = "0"
                        GETUBS(c, 194) = "0"
                        GETUBS(c, 195) = "0"
                        GETUBS(c, 196) = "0"
                        GETUBS(c, 197) = "0"
                        GETUBS(c, 198) = "0"
                        GETUBS(c, 199) = "0"
                        GETUBS(c, 200) = "0"
                        GETUBS(c, 201) = "0"
                        GETUBS(c, 202) = "0"
                        GETUBS(c, 203) = "0"
                        GETUBS(c, 204) = "0"
                        GETUBS(c, 205) = "0"
                        GETUBS(c, 206) = "0"
                        GETUBS(c, 207) = "0"
                        GETUBS(c, 208) = "0"
                        GETUBS(c, 209) = "0"
                        GETUBS(c, 210) = "0"
                        GETUBS(c, 211) = "0"
                        GETUBS(c, 212) = "0"
                        GETUBS(c, 213) = "0"
                        GETUBS(c, 214) = "0"
                        GETUBS(c, 215) = "0"
                        GETUBS(c, 216) = "0"
                        GETUBS(c, 217) = "0"
                        GETUBS(c, 218) = "0"
                        GETUBS(c, 219) = "0"
                        GETUBS(c, 220) = "0"
                        GETUBS(c, 221) = "0"
                        GETUBS(c, 222) = "0"
                        GETUBS(c, 223) = "0"
                        GETUBS(c, 224) = "0"
                        GETUBS(c, 225) = "0"
                        GETUBS(c, 226) = "0"
                        GETUBS(c, 227) = "0"
                        ' Columns 228 to 230 start as empty strings rather than "0"; columns 234
                        ' to 260 are not set at all.
                        GETUBS(c, 228) = ""
                        GETUBS(c, 229) = ""
                        GETUBS(c, 230) = ""

                        ' c advances only for accepted rows, so GETUBS rows are packed without
                        ' gaps in SRTWK order; c is local, so the count of filled rows is not
                        ' passed back to the caller.
                        c = c + 1

                    End If
                End If

            Next

            '---------------------------------------------------------------------
            ' データ　あり　時　の　処理　終わり　（ループ　終わり）
            '---------------------------------------------------------------------
        Catch ex As Exception
            ' Wrapping keeps the original exception as InnerException and prefixes the message, so
            ' callers can see which pass failed.
            Throw New Exception("DGBIS001 " & ex.Message, ex)
        End Try
        '---------------------------------------------------------------------
        ' 終了処理
        '---------------------------------------------------------------------
        '［システム予約］
        DGBIS001 = True
        ' Reached only after the loop finishes without an exception, so the function returns True
        ' whenever it returns normally.
        Exit Function
    End Function

    ''' <summary>
    ''' Builds the second work table GETUBS2 with the same filter and the same key columns 0 to 5 as
    ''' DGBIS001, but with a 100-column seed. The flag, today's date and the column 7 year sit in
    ''' columns 55 to 57 instead of 231 to 233, and columns 100 to 260 of each row stay unset.
    ''' </summary>
    Public Function DGBIS002(ByVal g開始年月 As String, _
                          ByVal g終了年月 As String) As Boolean
        '
        ' ****************************************************************************************
        '　処理概要：累積後出荷累計額対象ワーク内容編集
        ' ****************************************************************************************

        '------------------------------------------------------------------------------
        ' 定数
        '------------------------------------------------------------------------------
        Dim KBN1 As String = "B "
        ' This is the same category filter as DGBIS001: "B " with its trailing space, and "01".
        Dim KBN2 As String = "01"
        '
        Dim I As Integer

        '------------------------------------------------------------------------------
        ' ワーク変数定義
        '------------------------------------------------------------------------------
        Dim wkDate As System.DateTime
        ' As in DGBIS001, these date variables serve only the column 5 key.
        Dim wkDate2 As System.DateTime
        '------------------------------------------------------------------------------
        Dim c = 0
        '---------------------------------------------------------------------
        ' データ　あり　時　の　処理　始まり　（ループ　始まり）
        '---------------------------------------------------------------------
        ReDim GETUBS2(inBufCnt1, 260)
        ' ReDim discards any earlier GETUBS2 contents and sizes it for every SRTWK row; GETUBS is
        ' not touched, so DGBIS001 and DGBIS002 do not depend on each other's order.
        DGBIS002 = False

        Try
            ' These checks have empty bodies, as in DGBIS001: an empty start admits every row at
            ' the lower bound, and an empty end rejects every row whose column 30 is non-empty.
            If g開始年月 <> "" Then
            End If
            If g終了年月 <> "" Then
            End If
            For I = 0 To inBufCnt1

                ' AndAlso means DSPFLG is evaluated only for rows that already match both category
                ' columns.
                If KBN1 = SRTWK(I, 4) _
                   AndAlso KBN2 = SRTWK(I, 5) _
                   AndAlso CBool(DSPFLG(SRTWK, I)) Then


                    ' This raw string range check is inclusive at both ends and identical to
                    ' DGBIS001's, so with the same SRTWK and DSPFLG results GETUBS2 receives the
                    ' same rows in the same order as GETUBS.
                    If SRTWK(I, 30) < g開始年月 Or
                        SRTWK(I, 30) > g終了年月 Then

                    Else
                        ' Converting a non-date cell throws, which aborts the pass with a
                        ' DGBIS002-prefixed exception.
                        wkDate = SRTWK(I, 29)
                        wkDate2 = SRTWK(I, 30)
                        GETUBS2(c, 0) = SRTWK(I, 29)
                        GETUBS2(c, 1) = SRTWK(I, 30)
                        ' Columns 2, 3 and 5 get the same padding and composite key as in
                        ' DGBIS001.
                        GETUBS2(c, 2) = Integer.Parse(SRTWK(I, 2)).ToString("00").ToString()
                        GETUBS2(c, 3) = Integer.Parse(SRTWK(I, 3)).ToString("000").ToString()
                        GETUBS2(c, 5) = wkDate.ToString("yyyy").ToString()
                        GETUBS2(c, 5) = GETUBS2(c, 5) + wkDate2.ToString("yyyyMM").ToString()
                        GETUBS2(c, 5) = GETUBS2(c, 5) + SRTWK(I, 2) + SRTWK(I, 3) + "00"
                        GETUBS2(c, 4) = "00"
                        ' Columns 55 to 57 fall inside the zeroed range 6-99, which is why the
                        ' zero list below skips them.
                        GETUBS2(c, 55) = "0"
                        GETUBS2(c, 56) = Date.Today
                        GETUBS2(c, 57) = IIf(SRTWK(I, 7).Trim <> "", "20" + SRTWK(I, 7).Trim, "")
                        GETUBS2(c, 6) = "0"
                        GETUBS2(c, 7) = "0"
                        GETUBS2(c, 8) = "0"
                        GETUBS2(c, 9) = "0"
                        GETUBS2(c, 10) = "0"
                        GETUBS2(c, 11) = "0"
                        GETUBS2(c, 12) = "0"
                        GETUBS2(c, 13) = "0"
                        GETUBS2(c, 14) = "0"
                        GETUBS2(c, 15) = "0"
                        GETUBS2(c, 16) = "0"
                        GETUBS2(c, 17) = "0"
                        GETUBS2(c, 18) = "0"
                        GETUBS2(c, 19) = "0"
                        GETUBS2(c, 20) = "0"
                        GETUBS2(c, 21) = "0"
                        GETUBS2(c, 22) = "0"
                        GETUBS2(c, 23) = "0"
                        GETUBS2(c, 24) = "0"
                        GETUBS2(c, 25) = "0"
                        GETUBS2(c, 26) = "0"
                        GETUBS2(c, 27) = "0"
                        GETUBS2(c, 28) = "0"
                        GETUBS2(c, 29) = "0"
                        GETUBS2(c, 30) = "0"
                        GETUBS2(c, 31) = "0"
                        GETUBS2(c, 32) = "0"
                        GETUBS2(c, 33) = "0"
                        GETUBS2(c, 34) = "0"
                        GETUBS2(c, 35) = "0"
                        GETUBS2(c, 36) = "0"
                        GETUBS2(c, 37) = "0"
                        GETUBS2(c, 38) = "0"
                        GETUBS2(c, 39) = "0"
                        GETUBS2(c, 40) = "0"
                        GETUBS2(c, 41) = "0"
                        GETUBS2(c, 42) = "0"
                        GETUBS2(c, 43) = "0"
                        GETUBS2(c, 44) = "0"
                        GETUBS2(c, 45) = "0"
                        GETUBS2(c, 46) = "0"
                        GETUBS2(c, 47) = "0"
                        GETUBS2(c, 48) = "0"
                        GETUBS2(c, 49) = "0"
                        GETUBS2(c, 50) = "0"
                        GETUBS2(c, 51) = "0"
                        GETUBS2(c, 52) = "0"
                        GETUBS2(c, 53) = "0"
                        GETUBS2(c, 54) = "0"
                        ' The zero list resumes at 58, leaving the values just written to 55-57
                        ' intact.
                        GETUBS2(c, 58) = "0"
                        GETUBS2(c, 59) = "0"
                        GETUBS2(c, 60) = "0"
                        GETUBS2(c, 61) = "0"
                        GETUBS2(c, 62) = "0"
                        GETUBS2(c, 63) = "0"
                        GETUBS2(c, 64) = "0"
                        GETUBS2(c, 65) = "0"
                        GETUBS2(c, 66) = "0"
                        GETUBS2(c, 67) = "0"
                        GETUBS2(c, 68) = "0"
                        GETUBS2(c, 69) = "0"
                        GETUBS2(c, 70) = "0"
                        GETUBS2(c, 71) = "0"
                        GETUBS2(c, 72) = "0"
                        GETUBS2(c, 73) = "0"
                        GETUBS2(c, 74) = "0"
                        GETUBS2(c, 75) = "0"
                        GETUBS2(c, 76) = "0"
                        GETUBS2(c, 77) = "0"
                        GETUBS2(c, 78) = "0"
                        GETUBS2(c, 79) = "0"
                        GETUBS2(c, 80) = "0"
                        GETUBS2(c, 81) = "0"
                        GETUBS2(c, 82) = "0"
                        GETUBS2(c, 83) = "0"
                        GETUBS2(c, 84) = "0"
                        GETUBS2(c, 85) = "0"
                        GETUBS2(c, 86) = "0"
                        GETUBS2(c, 87) = "0"
                        GETUBS2(c, 88) = "0"
                        GETUBS2(c, 89) = "0"
                        GETUBS2(c, 90) = "0"
                        GETUBS2(c, 91) = "0"
                        GETUBS2(c, 92) = "0"
                        GETUBS2(c, 93) = "0"
                        GETUBS2(c, 94) = "0"
                        GETUBS2(c, 95) = "0"
                        GETUBS2(c, 96) = "0"
                        GETUBS2(c, 97) = "0"
                        GETUBS2(c, 98) = "0"
                        GETUBS2(c, 99) = "0"
                        ' c counts accepted rows only, so GETUBS2 rows 0 to c - 1 are filled and
                        ' later rows stay unset.
                        c = c + 1
                    End If
                End If
            Next

            '---------------------------------------------------------------------
            ' データ　あり　時　の　処理　終わり　（ループ　終わり）
            '---------------------------------------------------------------------
        Catch ex As Exception
            ' Rethrown with the method name; GETUBS2 rows filled before the failure remain.
            Throw New Exception("DGBIS002 " & ex.Message, ex)
        End Try
        '---------------------------------------------------------------------
        ' 終了処理
        '---------------------------------------------------------------------
        '［システム予約］
        DGBIS002 = True
        Exit Function
    End Function

    ''' <summary>
    ''' Copies the fifteen amount columns of each in-period category "01" SRTWK row into columns 6
    ''' to 20 of the GETUBS row that HYOU_SEARCH_FPD returns. GETUBS must already be sized and
    ''' seeded by DGBIS001, and a DGBIS001 call afterwards would erase these values.
    ''' </summary>
    Public Function DGBIS01(ByVal g開始年月 As String, _
                   ByVal g終了年月 As String) As Boolean
        '
        ' ****************************************************************************************
        '　処理概要：告知書対象ワーク内容編集
        ' ****************************************************************************************

        '------------------------------------------------------------------------------
        ' 定数
        '------------------------------------------------------------------------------
        Dim KBN1 As String = "B "
        ' The category filter is the same as DGBIS001's, but the period test below works on parsed
        ' year-month values instead of raw strings.
        Dim KBN2 As String = "01"
        '
        Dim I As Integer

        ' Each D offset is read at SRTWK column D + 12, so D1 maps to column 13 and D18 to column
        ' 27, a run of fifteen source columns taken in order.
        Const D1 As Integer = 1
        Const D3 As Integer = 2
        Const D4 As Integer = 3
        Const D6 As Integer = 4
        Const D8 As Integer = 5
        Const D9 As Integer = 6
        Const D10 As Integer = 7
        Const D11 As Integer = 8
        Const D12 As Integer = 9
        Const D13 As Integer = 10
        Const D14 As Integer = 11
        Const D15 As Integer = 12
        Const D16 As Integer = 13
        Const D17 As Integer = 14
        Const D18 As Integer = 15

        '---------------------------------------------------------------------
        ' データ　あり　時　の　処理　始まり　（ループ　始まり）
        '---------------------------------------------------------------------
        Dim keyVal1 As String = "NENDO"
        Dim keyVal2 As String = "TUKI"
        Dim keyVal3 As String = "TCD"
        Dim keyVal4 As String = "HCD"
        ' These four key names go to HYOU_SEARCH_FPD together with the table names "SRTWK" and
        ' "GETUBS"; the index it returns is used directly as the GETUBS row to write.
        Dim keyList As String() = {keyVal1, keyVal2, keyVal3, keyVal4}
        Dim rIDX As Integer = 0
        ' Only True can come back normally; errors surface as exceptions from the Catch below.
        DGBIS01 = False

        Try
            ' GETUBS is not resized here, so rows are updated in place and the columns outside
            ' 6-20 keep what DGBIS001 wrote.
            For I = 0 To inBufCnt1

                ' AndAlso keeps DSPFLG from running for rows of other categories.
                If KBN1 = SRTWK(I, 4) _
                   AndAlso KBN2 = SRTWK(I, 5) _
                   AndAlso CBool(DSPFLG(SRTWK, I)) Then

                    ' Both sides are parsed with Date.Parse and reduced to "yyyyMM", so only year
                    ' and month count. With start 2023-04-15 and end 2023-06-01, a column 30 date
                    ' of 2023-04-02 gives "202304", which is not below "202304", so the row is
                    ' kept. The bounds must be text Date.Parse accepts, or the first row that
                    ' reaches this test throws FormatException.
                    If Date.Parse(SRTWK(I, 30)).ToString("yyyyMM").ToString < Date.Parse(g開始年月).ToString("yyyyMM").ToString Or
                         Date.Parse(SRTWK(I, 30)).ToString("yyyyMM").ToString > Date.Parse(g終了年月).ToString("yyyyMM").ToString Then
                    Else
                        ' rIDX addresses GETUBS directly; an index outside its bounds raises
                        ' IndexOutOfRangeException, which is rethrown with the DGBIS01 prefix.
                        rIDX = HYOU_SEARCH_FPD("SRTWK", I, "GETUBS", keyList)
                        ' Each amount is parsed as Long and written as twelve zero-padded digits,
                        ' so "1234" becomes "000000001234" and "-5" becomes "-000000000005";
                        ' blank, decimal or comma-grouped text throws FormatException. Assignment
                        ' overwrites, so when two SRTWK rows resolve to the same rIDX the later
                        ' row's amounts replace the earlier ones rather than being added.
                        GETUBS(rIDX, 6) = Long.Parse(SRTWK(I, D1 + 12)).ToString("000000000000").ToString()
                        GETUBS(rIDX, 7) = Long.Parse(SRTWK(I, D3 + 12)).ToString("000000000000").ToString()
                        GETUBS(rIDX, 8) = Long.Parse(SRTWK(I, D4 + 12)).ToString("000000000000").ToString()
                        GETUBS(rIDX, 9) = Long.Parse(SRTWK(I, D6 + 12)).ToString("000000000000").ToString()
                        GETUBS(rIDX, 10) = Long.Parse(SRTWK(I, D8 + 12)).ToString("000000000000").ToString()
                        GETUBS(rIDX, 11) = Long.Parse(SRTWK(I, D9 + 12)).ToString("000000000000").ToString()
                        GETUBS(rIDX, 12) = Long.Parse(SRTWK(I, D10 + 12)).ToString("000000000000").ToString()
                        GETUBS(rIDX, 13) = Long.Parse(SRTWK(I, D11 + 12)).ToString("000000000000").ToString()
                        GETUBS(rIDX, 14) = Long.Parse(SRTWK(I, D12 + 12)).ToString("000000000000").ToString()
                        GETUBS(rIDX, 15) = Long.Parse(SRTWK(I, D13 + 12)).ToString("000000000000").ToString()
                        GETUBS(rIDX, 16) = Long.Parse(SRTWK(I, D14 + 12)).ToString("000000000000").ToString()
                        GETUBS(rIDX, 17) = Long.Parse(SRTWK(I, D15 + 12)).ToString("000000000000").ToString()
                        GETUBS(rIDX, 18) = Long.Parse(SRTWK(I, D16 + 12)).ToString("000000000000").ToString()
                        GETUBS(rIDX, 19) = Long.Parse(SRTWK(I, D17 + 12)).ToString("000000000000").ToString()
                        ' D18 + 12 = 27 is the last source column; GETUBS column 20 closes the
                        ' first block, and DGBIS02 continues at column 21.
                        GETUBS(rIDX, 20) = Long.Parse(SRTWK(I, D18 + 12)).ToString("000000000000").ToString()
                    End If
                End If
            Next

            '---------------------------------------------------------------------
            ' データ　あり　時　の　処理　終わり　（ループ　終わり）
            '---------------------------------------------------------------------
        Catch ex As Exception
            ' A parse or index failure stops the pass mid-loop, and GETUBS rows updated before it
            ' keep their new values.
            Throw New Exception("DGBIS01 " & ex.Message, ex)
        End Try
        '---------------------------------------------------------------------
        ' 終了処理
        '---------------------------------------------------------------------
        '［システム予約］
        DGBIS01 = True
        Exit Function
    End Function

    ''' <summary>
    ''' Same procedure as DGBIS01 for category "02" rows: SRTWK columns 13 to 27 go into the second
    ''' block, GETUBS columns 21 to 35.
    ''' </summary>
    Public Function DGBIS02(ByVal g開始年月 As String, _
                  ByVal g終了年月 As String) As Boolean
        '
        ' ****************************************************************************************
        '　処理概要：告知書対象ワーク内容編集
        ' ****************************************************************************************

        '------------------------------------------------------------------------------
        ' 定数
        '------------------------------------------------------------------------------
        Dim KBN1 As String = "B "
        ' Category "02" is the only difference in filtering from DGBIS01.
        Dim KBN2 As String = "02"
        '
        Dim I As Integer

        ' Same offsets as DGBIS01: source column D + 12, so D1 reads column 13 and D18 reads
        ' column 27.
        Const D1 As Integer = 1
        Const D3 As Integer = 2
        Const D4 As Integer = 3
        Const D6 As Integer = 4
        Const D8 As Integer = 5
        Const D9 As Integer = 6
        Const D10 As Integer = 7
        Const D11 As Integer = 8
        Const D12 As Integer = 9
        Const D13 As Integer = 10
        Const D14 As Integer = 11
        Const D15 As Integer = 12
        Const D16 As Integer = 13
        Const D17 As Integer = 14
        Const D18 As Integer = 15

        Dim keyVal1 As String = "NENDO"
        Dim keyVal2 As String = "TUKI"
        Dim keyVal3 As String = "TCD"
        Dim keyVal4 As String = "HCD"
        Dim keyList As String() = {keyVal1, keyVal2, keyVal3, keyVal4}
        Dim rIDX As Integer = 0

        '---------------------------------------------------------------------
        ' データ　あり　時　の　処理　始まり　（ループ　始まり）
        '---------------------------------------------------------------------
        DGBIS02 = False

        Try
            ' GETUBS keeps its size and contents; only columns 21 to 35 of the rows found change.
            For I = 0 To inBufCnt1

                ' DSPFLG is consulted only for "B "/"02" rows because of AndAlso.
                If KBN1 = SRTWK(I, 4) _
                   AndAlso KBN2 = SRTWK(I, 5) _
                   AndAlso CBool(DSPFLG(SRTWK, I)) Then

                    ' This is a month-level comparison on parsed dates, inclusive at both ends, as
                    ' in DGBIS01.
                    If Date.Parse(SRTWK(I, 30)).ToString("yyyyMM").ToString < Date.Parse(g開始年月).ToString("yyyyMM").ToString Or
                        Date.Parse(SRTWK(I, 30)).ToString("yyyyMM").ToString > Date.Parse(g終了年月).ToString("yyyyMM").ToString Then
                    Else
                        ' rIDX indexes GETUBS directly; an out-of-range value throws and is
                        ' rethrown with the DGBIS02 prefix.
                        rIDX = HYOU_SEARCH_FPD("SRTWK", I, "GETUBS", keyList)
                        ' The target is DGBIS01's columns shifted by 15: source column 13 goes to
                        ' GETUBS 21 and column 27 to 35, each as twelve zero-padded digits; a
                        ' later row with the same rIDX overwrites rather than adds.
                        GETUBS(rIDX, 21) = Long.Parse(SRTWK(I, D1 + 12)).ToString("000000000000").ToString()
                        GETUBS(rIDX, 22) = Long.Parse(SRTWK(I, D3 + 12)).ToString("000000000000").ToString()
                        GETUBS(rIDX, 23) = Long.Parse(SRTWK(I, D4 + 12)).ToString("000000000000").ToString()
                        GETUBS(rIDX, 24) = Long.Parse(SRTWK(I, D6 + 12)).ToString("000000000000").ToString()
                        GETUBS(rIDX, 25) = Long.Parse(SRTWK(I, D8 + 12)).ToString("000000000000").ToString()
                        GETUBS(rIDX, 26) = Long.Parse(SRTWK(I, D9 + 12)).ToString("000000000000").ToString()
                        GETUBS(rIDX, 27) = Long.Parse(SRTWK(I, D10 + 12)).ToString("000000000000").ToString()
                        GETUBS(rIDX, 28) = Long.Parse(SRTWK(I, D11 + 12)).ToString("000000000000").ToString()
                        GETUBS(rIDX, 29) = Long.Parse(SRTWK(I, D12 + 12)).ToString("000000000000").ToString()
                        GETUBS(rIDX, 30) = Long.Parse(SRTWK(I, D13 + 12)).ToString("000000000000").ToString()
                        GETUBS(rIDX, 31) = Long.Parse(SRTWK(I, D14 + 12)).ToString("000000000000").ToString()
                        GETUBS(rIDX, 32) = Long.Parse(SRTWK(I, D15 + 12)).ToString("000000000000").ToString()
                        GETUBS(rIDX, 33) = Long.Parse(SRTWK(I, D16 + 12)).ToString("000000000000").ToString()
                        GETUBS(rIDX, 34) = Long.Parse(SRTWK(I, D17 + 12)).ToString("000000000000").ToString()
                        GETUBS(rIDX, 35) = Long.Parse(SRTWK(I, D18 + 12)).ToString("000000000000").ToString()
                    End If
                End If
            Next


            '---------------------------------------------------------------------
            ' データ　あり　時　の　処理　終わり　（ループ　終わり）
            '---------------------------------------------------------------------
        Catch ex As Exception
            ' The message gets the DGBIS02 prefix, and the original exception is kept as
            ' InnerException.
            Throw New Exception("DGBIS02 " & ex.Message, ex)
        End Try
        '---------------------------------------------------------------------
        ' 終了処理
        '---------------------------------------------------------------------
        '［システム予約］
        DGBIS02 = True
        Exit Function
    End Function

    ''' <summary>
    ''' Category "03" counterpart of DGBIS01 and DGBIS02: it fills the third block, GETUBS columns
    ''' 36 to 50, and also copies SRTWK columns 10 and 11 into GETUBS columns 212 and 213.
    ''' </summary>
    Public Function DGBIS03(ByVal g開始年月 As String, _
                ByVal g終了年月 As String) As Boolean

        '
        ' ****************************************************************************************
        '　処理概要：告知書対象ワーク内容編集
        ' ****************************************************************************************

        '------------------------------------------------------------------------------
        ' 定数
        '------------------------------------------------------------------------------
        Dim KBN1 As String = "B "
        ' Only rows with category "03" in column 5 are used.
        Dim KBN2 As String = "03"
        '
        Dim I As Integer

        ' These offsets again read SRTWK columns 13 to 27.
        Const D1 As Integer = 1
        Const D3 As Integer = 2
        Const D4 As Integer = 3
        Const D6 As Integer = 4
        Const D8 As Integer = 5
        Const D9 As Integer = 6
        Const D10 As Integer = 7
        Const D11 As Integer = 8
        Const D12 As Integer = 9
        Const D13 As Integer = 10
        Const D14 As Integer = 11
        Const D15 As Integer = 12
        Const D16 As Integer = 13
        Const D17 As Integer = 14
        Const D18 As Integer = 15

        Dim keyVal1 As String = "NENDO"
        Dim keyVal2 As String = "TUKI"
        Dim keyVal3 As String = "TCD"
        Dim keyVal4 As String = "HCD"
        Dim keyList As String() = {keyVal1, keyVal2, keyVal3, keyVal4}
        Dim rIDX As Integer = 0

        '---------------------------------------------------------------------
        ' データ　あり　時　の　処理　始まり　（ループ　始まり）
        '---------------------------------------------------------------------
        DGBIS03 = False

        Try
            ' There is no resize; writes go into the GETUBS rows that DGBIS001 allocated.
            For I = 0 To inBufCnt1

                ' AndAlso limits DSPFLG calls to "B "/"03" rows.
                If KBN1 = SRTWK(I, 4) _
                   AndAlso KBN2 = SRTWK(I, 5) _
                   AndAlso CBool(DSPFLG(SRTWK, I)) Then

                    ' The comparison is by year and month as in DGBIS01, so a row dated any day
                    ' within the end month is still included.
                    If Date.Parse(SRTWK(I, 30)).ToString("yyyyMM").ToString < Date.Parse(g開始年月).ToString("yyyyMM").ToString Or
                        Date.Parse(SRTWK(I, 30)).ToString("yyyyMM").ToString > Date.Parse(g終了年月).ToString("yyyyMM").ToString Then
                    Else
                        ' The index from HYOU_SEARCH_FPD is used directly as the GETUBS row; an
                        ' out-of-range value throws.
                        rIDX = HYOU_SEARCH_FPD("SRTWK", I, "GETUBS", keyList)

                        ' Third block: source column 13 goes to GETUBS 36, through column 27 to
                        ' GETUBS 50, so for example "42" becomes "000000000042".
                        GETUBS(rIDX, 36) = Long.Parse(SRTWK(I, D1 + 12)).ToString("000000000000").ToString()
                        GETUBS(rIDX, 37) = Long.Parse(SRTWK(I, D3 + 12)).ToString("000000000000").ToString()
                        GETUBS(rIDX, 38) = Long.Parse(SRTWK(I, D4 + 12)).ToString("000000000000").ToString()
                        GETUBS(rIDX, 39) = Long.Parse(SRTWK(I, D6 + 12)).ToString("000000000000").ToString()
                        GETUBS(rIDX, 40) = Long.Parse(SRTWK(I, D8 + 12)).ToString("000000000000").ToString()
                        GETUBS(rIDX, 41) = Long.Parse(SRTWK(I, D9 + 12)).ToString("000000000000").ToString()
                        GETUBS(rIDX, 42) = Long.Parse(SRTWK(I, D10 + 12)).ToString("000000000000").ToString()
                        GETUBS(rIDX, 43) = Long.Parse(SRTWK(I, D11 + 12)).ToString("000000000000").ToString()
                        GETUBS(rIDX, 44) = Long.Parse(SRTWK(I, D12 + 12)).ToString("000000000000").ToString()
                        GETUBS(rIDX, 45) = Long.Parse(SRTWK(I, D13 + 12)).ToString("000000000000").ToString()
                        GETUBS(rIDX, 46) = Long.Parse(SRTWK(I, D14 + 12)).ToString("000000000000").ToString()
                        GETUBS(rIDX, 47) = Long.Parse(SRTWK(I, D15 + 12)).ToString("000000000000").ToString()
                        GETUBS(rIDX, 48) = Long.Parse(SRTWK(I, D16 + 12)).ToString("000000000000").ToString()
                        GETUBS(rIDX, 49) = Long.Parse(SRTWK(I, D17 + 12)).ToString("000000000000").ToString()
                        GETUBS(rIDX, 50) = Long.Parse(SRTWK(I, D18 + 12)).ToString("000000000000").ToString()

                        ' Two extra values come from SRTWK columns 10 and 11 into columns 212 and
                        ' 213, which DGBIS001 seeded with "0"; like the block above, they are
                        ' padded to twelve digits and overwritten, not summed, on a repeated rIDX.
                        GETUBS(rIDX, 212) = Long.Parse(SRTWK(I, 10)).ToString("000000000000").ToString()
                        GETUBS(rIDX, 213) = Long.Parse(SRTWK(I, 11)).ToString("000000000000").ToString()
                    End If
                End If
            Next
            '---------------------------------------------------------------------
            ' データ　あり　時　の　処理　終わり　（ループ　終わり）
            '---------------------------------------------------------------------
        Catch ex As Exception
            ' Rethrown with the DGBIS03 prefix; GETUBS rows updated before the failure keep their
            ' new values.
            Throw New Exception("DGBIS03 " & ex.Message, ex)
        End Try
        '---------------------------------------------------------------------
        ' 終了処理
        '---------------------------------------------------------------------
        '［システム予約］
        DGBIS03 = True
        Exit Function
    End Function
End Class
End Namespace
