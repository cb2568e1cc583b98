' Builds four output tables, NENCS, NENCS2, NENCS3 and NENCS4, from the shared work table SRTWK.
' It copies only the rows whose code columns 4 and 5 match fixed values, that DSPFLG accepts, and
' whose column-29 date lies between a caller-given start and end. Each DNCIS function owns one
' target array: it ReDims it to inBufCnt1 + 1 rows by 261 columns, walks SRTWK rows 0 to inBufCnt1
' in order, and packs each accepted row into the next free output row. All four build the same
' leading columns: the date, two zero-padded codes and a composite key. Each then fills a run of
' "0" columns and three trailing columns whose positions differ per target. Every call discards
' its target's earlier contents.
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Fills NENCS with the SRTWK rows that pass the filters, using the widest layout: "0" in
    ''' columns 6 to 207, and the status, today's date and change date in columns 217 to 219.
    ''' Callers get True, or an exception whose message starts with "DNCIS001 ". The accepted-row
    ''' count CH1 is local and not returned, so filled rows are rows 0 to CH1 - 1, and later rows
    ''' keep the defaults left by the ReDim.
    ''' </summary>
    Public Function DNCIS001(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean

        Dim SRSRW As String = "C "          '文字項目値
        ' Column 5 must equal this text exactly, so "1" or " 01" is not accepted as "01".
        Dim DRCD01 As String = "01"
        ' CH1 is both the number of accepted rows and the index of the next output row to write.
        ' At most one output row is written per input row, so CH1 never passes inBufCnt1 and the
        ' output bound is always large enough.
        Dim CH1 As Integer = 0              '対象件数

        ' ReDim without Preserve throws away whatever NENCS held, so every call starts from a
        ' fresh table. Upper bounds are inclusive, giving inBufCnt1 + 1 rows (one per possible
        ' input row) and 261 columns. Columns 208 to 216 and 220 to 260 are never assigned here
        ' and keep their default value.
        ReDim NENCS(inBufCnt1, 260)
        ' On a normal run this False is replaced by True at the end, and any failure leaves
        ' through the rethrow in the Catch, so a caller sees either True or an exception.
        DNCIS001 = False

        Try
            '該当するデータのみコピー
            For I = 0 To inBufCnt1
                ' The trailing space in "C " is part of the match, so a bare "C" is skipped.
                ' AndAlso stops at the first failed test, so DSPFLG runs only for rows that pass
                ' both code checks. Column 29 and both bounds are then parsed and compared as
                ' dates, inclusive at both ends.
                If SRSRW = SRTWK(I, 4) AndAlso DRCD01 = SRTWK(I, 5) AndAlso DSPFLG(SRTWK, I) = True Then

                    '収穫販売年度　確定時点(-- if 来年度の確定データが入っている時)
                    If (Not (DateTime.Parse(SRTWK(I, 29)) < DateTime.Parse(g開始年度) Or DateTime.Parse(SRTWK(I, 29)) > DateTime.Parse(g終了年度))) Then
                        ' This implicit String-to-Date conversion follows the current culture, as
                        ' does the range test above, where text it cannot read already throws and
                        ' aborts the whole call.
                        Dim DTWRK1 As Date = SRTWK(I, 29)
                        ' Column 0 keeps the date text exactly as it stands in SRTWK rather than
                        ' the parsed Date, so its format follows the source row.
                        NENCS(CH1, 0) = SRTWK(I, 29)
                        NENCS(CH1, 1) = ""
                        ' Integer.Parse followed by a fixed-width format normalises the code: "7"
                        ' becomes "07", while a wider value such as "123" stays "123". Text that
                        ' is not an integer throws and aborts the whole call.
                        NENCS(CH1, 2) = Integer.Parse(SRTWK(I, 2)).ToString("00").ToString
                        ' The same normalisation to three digits: "5" becomes "005" and "12"
                        ' becomes "012".
                        NENCS(CH1, 3) = Integer.Parse(SRTWK(I, 3)).ToString("000").ToString
                        ' The key joins the four-digit year of the column-29 date, six zeros, the
                        ' raw unpadded text of columns 2 and 3, and a closing "00". For a date in
                        ' 2023 with column 2 "05" and column 3 "012", this gives
                        ' "2023"+"000000"+"05"+"012"+"00" = "20230000000501200". With "5" and "12"
                        ' it gives "202300000051200", because the raw text is used, not columns 2
                        ' and 3 above.
                        NENCS(CH1, 5) = DTWRK1.ToString("yyyy").ToString & "000000" & SRTWK(I, 2) & SRTWK(I, 3) & "00"
                        ' Column 4, like the empty column 1 above, is a constant for every
                        ' accepted row and takes nothing from SRTWK.
                        NENCS(CH1, 4) = "0"                                                                        '口座種別
                        NENCS(CH1, 217) = "0"                                         '復場消去
                        ' Date.Today is the local date at midnight, so rows written in one run
                        ' share it, and rerunning on another day changes this column even for
                        ' unchanged input.
                        NENCS(CH1, 218) = Date.Today                                  '登録年月日
                        ' A non-blank column 7 is trimmed and prefixed with "20", so "230415"
                        ' becomes "20230415". Blank or all-space text gives an empty string. IIf
                        ' evaluates both branches before choosing, which does no harm here because
                        ' neither has side effects.
                        NENCS(CH1, 219) = IIf(SRTWK(I, 7).Trim <> "", "20" & SRTWK(I, 7).Trim, "")                  '変更年月日

                        '畑のみコピー
                        NENCS(CH1, 6) = "0"
                        ' Together with the column-6 line above, this run writes "0" into every
                        ' column from 6 through 207 (202 columns). Only columns 0 to 5 and the
                        ' trailing 217 to 219 carry row-specific data in NENCS.
                        NENCS(CH1, 7) = "0"
                        NENCS(CH1, 8) = "0"
                        NENCS(CH1, 9) = "0"
                        NENCS(CH1, 10) = "0"
                        NENCS(CH1, 11) = "0"
                        NENCS(CH1, 12) = "0"
                        NENCS(CH1, 13) = "0"
                        NENCS(CH1, 14) = "0"
                        NENCS(CH1, 15) = "0"
                        NENCS(CH1, 16) = "0"
                        NENCS(CH1, 17) = "0"
                        NENCS(CH1, 18) = "0"
                        NENCS(CH1, 19) = "0"
                        NENCS(CH1, 20) = "0"
                        NENCS(CH1, 21) = "0"
                        NENCS(CH1, 22) = "0"
                        NENCS(CH1, 23) = "0"
                        NENCS(CH1, 24) = "0"
                        NENCS(CH1, 25) = "0"
                        NENCS(CH1, 26) = "0"
                        NENCS(CH1, 27) = "0"
                        NENCS(CH1, 28) = "0"
                        NENCS(CH1, 29) = "0"
                        NENCS(CH1, 30) = "0"
                        NENCS(CH1, 31) = "0"
                        NENCS(CH1, 32) = "0"
                        NENCS(CH1, 33) = "0"
                        NENCS(CH1, 34) = "0"
                        NENCS(CH1, 35) = "0"
                        NENCS(CH1, 36) = "0"
                        NENCS(CH1, 37) = "0"
                        NENCS(CH1, 38) = "0"
                        NENCS(CH1, 39) = "0"
                        NENCS(CH1, 40) = "0"
                        NENCS(CH1, 41) = "0"
                        NENCS(CH1, 42) = "0"
                        NENCS(CH1, 43) = "0"
                        NENCS(CH1, 44) = "0"
                        NENCS(CH1, 45) = "0"
                        NENCS(CH1, 46) = "0"
                        NENCS(CH1, 47) = "0"
                        NENCS(CH1, 48) = "0"
                        NENCS(CH1, 49) = "0"
                        NENCS(CH1, 50) = "0"
                        NENCS(CH1, 51) = "0"
                        NENCS(CH1, 52) = "0"
                        NENCS(CH1, 53) = "0"
                        NENCS(CH1, 54) = "0"
                        NENCS(CH1, 55) = "0"
                        NENCS(CH1, 56) = "0"
                        NENCS(CH1, 57) = "0"
                        NENCS(CH1, 58) = "0"
                        NENCS(CH1, 59) = "0"
                        NENCS(CH1, 60) = "0"
                        NENCS(CH1, 61) = "0"
                        NENCS(CH1, 62) = "0"
                        NENCS(CH1, 63) = "0"
                        NENCS(CH1, 64) = "0"
                        NENCS(CH1, 65) = "0"
                        NENCS(CH1, 66) = "0"
                        NENCS(CH1, 67) = "0"
                        NENCS(CH1, 68) = "0"
                        NENCS(CH1, 69) = "0"
                        NENCS(CH1, 70) = "0"
                        NENCS(CH1, 71) = "0"
                        NENCS(CH1, 72) = "0"
                        NENCS(CH1, 73) = "0"
                        NENCS(CH1, 74) = "0"
                        NENCS(CH1, 75) = "0"
                        NENCS(CH1, 76) = "0"
                        NENCS(CH1, 77) = "0"
                        NENCS(CH1, 78) = "0"
                        NENCS(CH1, 79) = "0"
                        NENCS(CH1, 80) = "0"
                        NENCS(CH1, 81) = "0"
                        NENCS(CH1, 82) = "0"
                        NENCS(CH1, 83) = "0"
                        NENCS(CH1, 84) = "0"
                        NENCS(CH1, 85) = "0"
                        NENCS(CH1, 86) = "0"
                        NENCS(CH1, 87) = "0"
                        NENCS(CH1, 88) = "0"
                        NENCS(CH1, 89) = "0"
                        NENCS(CH1, 90) = "0"
                        NENCS(CH1, 91) = "0"
                        NENCS(CH1, 92) = "0"
                        NENCS(CH1, 93) = "0"
                        NENCS(CH1, 94) = "0"
                        NENCS(CH1, 95) = "0"
                        NENCS(CH1, 96) = "0"
                        NENCS(CH1, 97) = "0"
                        NENCS(CH1, 98) = "0"
                        NENCS(CH1, 99) = "0"
                        NENCS(CH1, 100) = "0"
                        NENCS(CH1, 101) = "0"
                        NENCS(CH1, 102) = "0"
                        NENCS(CH1, 103) = "0"
                        NENCS(CH1, 104) = "0"
                        NENCS(CH1, 105) = "0"
                        NENCS(CH1, 106) = "0"
                        NENCS(CH1, 107) = "0"
                        NENCS(CH1, 108) = "0"
                        NENCS(CH1, 109) = "0"
                        NENCS(CH1, 110) = "0"
                        NENCS(CH1, 111) = "0"
                        NENCS(CH1, 112) = "0"
                        NENCS(CH1, 113) = "0"
                        NENCS(CH1, 114) = "0"
                        NENCS(CH1, 115) = "0"
                        NENCS(CH1, 116) = "0"
                        NENCS(CH1, 117) = "0"
                        NENCS(CH1, 118) = "0"
                        NENCS(CH1, 119) = "0"
                        NENCS(CH1, 120) = "0"
                        NENCS(CH1, 121) = "0"
                        NENCS(CH1, 122) = "0"
                        NENCS(CH1, 123) = "0"
                        NENCS(CH1, 124) = "0"
                        NENCS(CH1, 125) = "0"
                        NENCS(CH1, 126) = "0"
                        NENCS(CH1, 127) = "0"
                        NENCS(CH1, 128) = "0"
                        NENCS(CH1, 129) = "0"
                        NENCS(CH1, 130) = "0"
                        NENCS(CH1, 131) = "0"
                        NENCS(CH1, 132) = "0"
                        NENCS(CH1, 133) = "0"
                        NENCS(CH1, 134) = "0"
                        NENCS(CH1, 135) = "0"
                        NENCS(CH1, 136) = "0"
                        NENCS(CH1, 137) = "0"
                        NENCS(CH1, 138) = "0"
                        NENCS(CH1, 139) = "0"
                        NENCS(CH1, 140) = "0"
                        NENCS(CH1, 141) = "0"
                        NENCS(CH1, 142) = "0"
                        NENCS(CH1, 143) = "0"
                        NENCS(CH1, 144) = "0"
                        NENCS(CH1, 145) = "0"
                        NENCS(CH1, 146) = "0"
                        NENCS(CH1, 147) = "0"
                        NENCS(CH1, 148) = "0"
                        NENCS(CH1, 149) = "0"
                        NENCS(CH1, 150) = "0"
                        NENCS(CH1, 151) = "0"
                        NENCS(CH1, 152) = "0"
                        NENCS(CH1, 153) = "0"
                        NENCS(CH1, 154) = "0"
                        NENCS(CH1, 155) = "0"
                        NENCS(CH1, 156) = "0"
                        NENCS(CH1, 157) = "0"
                        NENCS(CH1, 158) = "0"
                        NENCS(CH1, 159) = "0"
                        NENCS(CH1, 160) = "0"
                        NENCS(CH1, 161) = "0"
                        NENCS(CH1, 162) = "0"
                        NENCS(CH1, 163) = "0"
                        NENCS(CH1, 164) = "0"
                        NENCS(CH1, 165) = "0"
                        NENCS(CH1, 166) = "0"
                        NENCS(CH1, 167) = "0"
                        NENCS(CH1, 168) = "0"
                        NENCS(CH1, 169) = "0"
                        NENCS(CH1, 170) = "0"
                        NENCS(CH1, 171) = "0"
                        NENCS(CH1, 172) = "0"
                        NENCS(CH1, 173) = "0"
                        NENCS(CH1, 174) = "0"
                        NENCS(CH1, 175) = "0"
                        NENCS(CH1, 176) = "0"
                        NENCS(CH1, 177) = "0"
                        NENCS(CH1, 178) = "0"
                        NENCS(CH1, 179) = "0"
                        NENCS(CH1, 180) = "0"
                        NENCS(CH1, 181) = "0"
                        NENCS(CH1, 182) = "0"
                        NENCS(CH1, 183) = "0"
                        NENCS(CH1, 184) = "0"
                        NENCS(CH1, 185) = "0"
                        NENCS(CH1, 186) = "0"
                        NENCS(CH1, 187) = "0"
                        NENCS(CH1, 188) = "0"
                        NENCS(CH1, 189) = "0"
                        NENCS(CH1, 190) = "0"
                        NENCS(CH1, 191) = "0"
                        NENCS(CH1, 192) = "0"
                        NENCS(CH1, 193) = "0"
                        NENCS(CH1, 194) = "0"
                        NENCS(CH1, 195) = "0"
                        NENCS(CH1, 196) = "0"
                        NENCS(CH1, 197) = "0"
                        NENCS(CH1, 198) = "0"
                        NENCS(CH1, 199) = "0"
                        NENCS(CH1, 200) = "0"
                        NENCS(CH1, 201) = "0"
                        NENCS(CH1, 202) = "0"
                        NENCS(CH1, 203) = "0"
                        NENCS(CH1, 204) = "0"
                        NENCS(CH1, 205) = "0"
                        NENCS(CH1, 206) = "0"
                        NENCS(CH1, 207) = "0"

                        ' CH1 advances only after the whole row is written. If a parse fails
                        ' partway through a row, that partial row is left at index CH1 in the new
                        ' array when the exception leaves.
                        CH1 = CH1 + 1
                    End If
                End If
            Next

        Catch ex As Exception
            ' Every failure inside the loop, including date and integer parse errors, is rethrown
            ' with the function name in front of the original message, and the original kept as
            ' InnerException. NENCS has already been replaced by the ReDim, so it holds only the
            ' rows written before the failure.
            Throw New Exception("DNCIS001 " & ex.Message, ex)
        End Try
        ' This is reached only when the loop completes. An input with no matching rows still
        ' returns True and leaves every NENCS row at its defaults.
        DNCIS001 = True
    End Function

    ''' <summary>
    ''' Uses the same selection and leading columns as DNCIS001, written to NENCS2 with a shorter
    ''' layout: "0" in columns 6 to 112, and the status, today's date and change date moved to 113
    ''' to 115. Columns 116 to 260 are allocated but never assigned.
    ''' </summary>
    Public Function DNCIS002(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean

        ' These filter values repeat those in DNCIS001. Changing which rows are selected means
        ' changing the copy in each of the four functions.
        Dim SRSRW As String = "C "          '文字項目値
        Dim DRCD01 As String = "01"
        Dim CH1 As Integer = 0              '対象件数

        ' Each call replaces NENCS2 outright. It has the same 261 columns as NENCS, of which this
        ' layout assigns 0 to 115.
        ReDim NENCS2(inBufCnt1, 260)
        DNCIS002 = False

        Try
            '該当するデータのみコピー
            For I = 0 To inBufCnt1
                If SRSRW = SRTWK(I, 4) AndAlso DRCD01 = SRTWK(I, 5) AndAlso DSPFLG(SRTWK, I) = True Then

                    '収穫販売年度　確定時点(-- if 来年度の確定データが入っている時
                    If (Not (DateTime.Parse(SRTWK(I, 29)) < DateTime.Parse(g開始年度) Or DateTime.Parse(SRTWK(I, 29)) > DateTime.Parse(g終了年度))) Then
                        ' DTWRK1 only supplies the year used in the column-5 key below.
                        Dim DTWRK1 As Date = SRTWK(I, 29)
                        NENCS2(CH1, 0) = SRTWK(I, 29)
                        NENCS2(CH1, 1) = ""
                        NENCS2(CH1, 2) = Integer.Parse(SRTWK(I, 2)).ToString("00").ToString
                        NENCS2(CH1, 3) = Integer.Parse(SRTWK(I, 3)).ToString("000").ToString
                        ' This key is built exactly as in DNCIS001 from the raw column 2 and 3
                        ' text, so NENCS2 and NENCS get the same key for the same source row.
                        NENCS2(CH1, 5) = DTWRK1.ToString("yyyy").ToString & "000000" & SRTWK(I, 2) & SRTWK(I, 3) & "00"

                        NENCS2(CH1, 4) = "0"                                                                        '口座種別
                        NENCS2(CH1, 113) = "0"                                         '復場消去
                        ' The trailing columns sit at 113 to 115 here, directly after the zero
                        ' run, rather than at 217 to 219 as in NENCS. Code reading these tables
                        ' must use the offsets of the matching array.
                        NENCS2(CH1, 114) = Date.Today                                  '登録年月日

                        ' This uses the same "20" prefixing as DNCIS001: "230415" becomes
                        ' "20230415", and blank text stays empty.
                        NENCS2(CH1, 115) = IIf(SRTWK(I, 7).Trim <> "", "20" & SRTWK(I, 7).Trim, "")                 '変更年月日
                        '畑のみコピー
                        NENCS2(CH1, 6) = "0"
                        ' Starting from column 6 above, "0" fills columns 6 through 112 (107
                        ' columns).
                        NENCS2(CH1, 7) = "0"
                        NENCS2(CH1, 8) = "0"
                        NENCS2(CH1, 9) = "0"
                        NENCS2(CH1, 10) = "0"
                        NENCS2(CH1, 11) = "0"
                        NENCS2(CH1, 12) = "0"
                        NENCS2(CH1, 13) = "0"
                        NENCS2(CH1, 14) = "0"
                        NENCS2(CH1, 15) = "0"
                        NENCS2(CH1, 16) = "0"
                        NENCS2(CH1, 17) = "0"
                        NENCS2(CH1, 18) = "0"
                        NENCS2(CH1, 19) = "0"
                        NENCS2(CH1, 20) = "0"
                        NENCS2(CH1, 21) = "0"
                        NENCS2(CH1, 22) = "0"
                        NENCS2(CH1, 23) = "0"
                        NENCS2(CH1, 24) = "0"
                        NENCS2(CH1, 25) = "0"
                        NENCS2(CH1, 26) = "0"
                        NENCS2(CH1, 27) = "0"
                        NENCS2(CH1, 28) = "0"
                        NENCS2(CH1, 29) = "0"
                        NENCS2(CH1, 30) = "0"
                        NENCS2(CH1, 31) = "0"
                        NENCS2(CH1, 32) = "0"
                        NENCS2(CH1, 33) = "0"
                        NENCS2(CH1, 34) = "0"
                        NENCS2(CH1, 35) = "0"
                        NENCS2(CH1, 36) = "0"
                        NENCS2(CH1, 37) = "0"
                        NENCS2(CH1, 38) = "0"
                        NENCS2(CH1, 39) = "0"
                        NENCS2(CH1, 40) = "0"
                        NENCS2(CH1, 41) = "0"
                        NENCS2(CH1, 42) = "0"
                        NENCS2(CH1, 43) = "0"
                        NENCS2(CH1, 44) = "0"
                        NENCS2(CH1, 45) = "0"
                        NENCS2(CH1, 46) = "0"
                        NENCS2(CH1, 47) = "0"
                        NENCS2(CH1, 48) = "0"
                        NENCS2(CH1, 49) = "0"
                        NENCS2(CH1, 50) = "0"
                        NENCS2(CH1, 51) = "0"
                        NENCS2(CH1, 52) = "0"
                        NENCS2(CH1, 53) = "0"
                        NENCS2(CH1, 54) = "0"
                        NENCS2(CH1, 55) = "0"
                        NENCS2(CH1, 56) = "0"
                        NENCS2(CH1, 57) = "0"
                        NENCS2(CH1, 58) = "0"
                        NENCS2(CH1, 59) = "0"
                        NENCS2(CH1, 60) = "0"
                        NENCS2(CH1, 61) = "0"
                        NENCS2(CH1, 62) = "0"
                        NENCS2(CH1, 63) = "0"
                        NENCS2(CH1, 64) = "0"
                        NENCS2(CH1, 65) = "0"
                        NENCS2(CH1, 66) = "0"
                        NENCS2(CH1, 67) = "0"
                        NENCS2(CH1, 68) = "0"
                        NENCS2(CH1, 69) = "0"
                        NENCS2(CH1, 70) = "0"
                        NENCS2(CH1, 71) = "0"
                        NENCS2(CH1, 72) = "0"
                        NENCS2(CH1, 73) = "0"
                        NENCS2(CH1, 74) = "0"
                        NENCS2(CH1, 75) = "0"
                        NENCS2(CH1, 76) = "0"
                        NENCS2(CH1, 77) = "0"
                        NENCS2(CH1, 78) = "0"
                        NENCS2(CH1, 79) = "0"
                        NENCS2(CH1, 80) = "0"
                        NENCS2(CH1, 81) = "0"
                        NENCS2(CH1, 82) = "0"
                        NENCS2(CH1, 83) = "0"
                        NENCS2(CH1, 84) = "0"
                        NENCS2(CH1, 85) = "0"
                        NENCS2(CH1, 86) = "0"
                        NENCS2(CH1, 87) = "0"
                        NENCS2(CH1, 88) = "0"
                        NENCS2(CH1, 89) = "0"
                        NENCS2(CH1, 90) = "0"
                        NENCS2(CH1, 91) = "0"
                        NENCS2(CH1, 92) = "0"
                        NENCS2(CH1, 93) = "0"
                        NENCS2(CH1, 94) = "0"
                        NENCS2(CH1, 95) = "0"
                        NENCS2(CH1, 96) = "0"
                        NENCS2(CH1, 97) = "0"
                        NENCS2(CH1, 98) = "0"
                        NENCS2(CH1, 99) = "0"
                        NENCS2(CH1, 100) = "0"
                        NENCS2(CH1, 101) = "0"
                        NENCS2(CH1, 102) = "0"
                        NENCS2(CH1, 103) = "0"
                        NENCS2(CH1, 104) = "0"
                        NENCS2(CH1, 105) = "0"
                        NENCS2(CH1, 106) = "0"
                        NENCS2(CH1, 107) = "0"
                        NENCS2(CH1, 108) = "0"
                        NENCS2(CH1, 109) = "0"
                        NENCS2(CH1, 110) = "0"
                        NENCS2(CH1, 111) = "0"
                        NENCS2(CH1, 112) = "0"

                        ' CH1 increments only after the row is complete, so when the loop ends
                        ' rows 0 to CH1 - 1 are filled.
                        CH1 = CH1 + 1
                    End If
                End If
            Next

        Catch ex As Exception
            ' Wrapped as in DNCIS001, but the "DNCIS002 " prefix tells a failure here apart from
            ' the other three functions in the message.
            Throw New Exception("DNCIS002 " & ex.Message, ex)
        End Try
        ' Returns True even when no row matched, in which case NENCS2 is all defaults.
        DNCIS002 = True
    End Function

    ''' <summary>
    ''' Writes to NENCS3 the same rows and columns that DNCIS002 writes to NENCS2 for the same SRTWK
    ''' contents and bounds. The filter, the leading columns, the "0" run from 6 to 112 and the
    ''' trailing columns 113 to 115 all match. The two differ only in the target array and the
    ''' exception prefix.
    ''' </summary>
    Public Function DNCIS003(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean

        Dim SRSRW As String = "C "          '文字項目値
        Dim DRCD01 As String = "01"
        Dim CH1 As Integer = 0              '対象件数

        ' Sized inBufCnt1 + 1 by 261 like the other targets, so writing row CH1 can never exceed
        ' the bound.
        ReDim NENCS3(inBufCnt1, 260)
        DNCIS003 = False

        Try
            '該当するデータのみコピー
            For I = 0 To inBufCnt1
                ' The range test below keeps both ends. With bounds 2022/04/01 and 2023/03/31, a
                ' row dated 2023/03/31 is kept and one dated 2023/04/01 is skipped. A row carrying
                ' a time after midnight on 2023/03/31 is also skipped, because the end bound
                ' parses to midnight.
                If SRSRW = SRTWK(I, 4) AndAlso DRCD01 = SRTWK(I, 5) AndAlso DSPFLG(SRTWK, I) = True Then

                    '収穫販売年度　確定時点(-- if 来年度の確定データが入っている時
                    If (Not (DateTime.Parse(SRTWK(I, 29)) < DateTime.Parse(g開始年度) Or DateTime.Parse(SRTWK(I, 29)) > DateTime.Parse(g終了年度))) Then
                        ' As in the other functions, this converted date feeds only the year in
                        ' the column-5 key.
                        Dim DTWRK1 As Date = SRTWK(I, 29)
                        NENCS3(CH1, 0) = SRTWK(I, 29)
                        NENCS3(CH1, 1) = ""
                        NENCS3(CH1, 2) = Integer.Parse(SRTWK(I, 2)).ToString("00").ToString
                        NENCS3(CH1, 3) = Integer.Parse(SRTWK(I, 3)).ToString("000").ToString
                        ' The key is identical in form to NENCS and NENCS2, with the year, six
                        ' zeros, raw columns 2 and 3, and "00".
                        NENCS3(CH1, 5) = DTWRK1.ToString("yyyy").ToString & "000000" & SRTWK(I, 2) & SRTWK(I, 3) & "00"

                        NENCS3(CH1, 4) = "0"                                                                        '口座種別
                        ' The trailing group starts here at 113, matching NENCS2's offsets rather
                        ' than NENCS's.
                        NENCS3(CH1, 113) = "0"                                         '復場消去
                        NENCS3(CH1, 114) = Date.Today                                  '登録年月日
                        ' Column 115 gets the "20"-prefixed change date from column 7, or an empty
                        ' string when that column is blank.
                        NENCS3(CH1, 115) = IIf(SRTWK(I, 7).Trim <> "", "20" & SRTWK(I, 7).Trim, "")                  '変更年月日
                        '畑のみコピー
                        NENCS3(CH1, 6) = "0"
                        ' This run, begun at column 6 above, ends at column 112, the same zero
                        ' range as NENCS2.
                        NENCS3(CH1, 7) = "0"
                        NENCS3(CH1, 8) = "0"
                        NENCS3(CH1, 9) = "0"
                        NENCS3(CH1, 10) = "0"
                        NENCS3(CH1, 11) = "0"
                        NENCS3(CH1, 12) = "0"
                        NENCS3(CH1, 13) = "0"
                        NENCS3(CH1, 14) = "0"
                        NENCS3(CH1, 15) = "0"
                        NENCS3(CH1, 16) = "0"
                        NENCS3(CH1, 17) = "0"
                        NENCS3(CH1, 18) = "0"
                        NENCS3(CH1, 19) = "0"
                        NENCS3(CH1, 20) = "0"
                        NENCS3(CH1, 21) = "0"
                        NENCS3(CH1, 22) = "0"
                        NENCS3(CH1, 23) = "0"
                        NENCS3(CH1, 24) = "0"
                        NENCS3(CH1, 25) = "0"
                        NENCS3(CH1, 26) = "0"
                        NENCS3(CH1, 27) = "0"
                        NENCS3(CH1, 28) = "0"
                        NENCS3(CH1, 29) = "0"
                        NENCS3(CH1, 30) = "0"
                        NENCS3(CH1, 31) = "0"
                        NENCS3(CH1, 32) = "0"
                        NENCS3(CH1, 33) = "0"
                        NENCS3(CH1, 34) = "0"
                        NENCS3(CH1, 35) = "0"
                        NENCS3(CH1, 36) = "0"
                        NENCS3(CH1, 37) = "0"
                        NENCS3(CH1, 38) = "0"
                        NENCS3(CH1, 39) = "0"
                        NENCS3(CH1, 40) = "0"
                        NENCS3(CH1, 41) = "0"
                        NENCS3(CH1, 42) = "0"
                        NENCS3(CH1, 43) = "0"
                        NENCS3(CH1, 44) = "0"
                        NENCS3(CH1, 45) = "0"
                        NENCS3(CH1, 46) = "0"
                        NENCS3(CH1, 47) = "0"
                        NENCS3(CH1, 48) = "0"
                        NENCS3(CH1, 49) = "0"
                        NENCS3(CH1, 50) = "0"
                        NENCS3(CH1, 51) = "0"
                        NENCS3(CH1, 52) = "0"
                        NENCS3(CH1, 53) = "0"
                        NENCS3(CH1, 54) = "0"
                        NENCS3(CH1, 55) = "0"
                        NENCS3(CH1, 56) = "0"
                        NENCS3(CH1, 57) = "0"
                        NENCS3(CH1, 58) = "0"
                        NENCS3(CH1, 59) = "0"
                        NENCS3(CH1, 60) = "0"
                        NENCS3(CH1, 61) = "0"
                        NENCS3(CH1, 62) = "0"
                        NENCS3(CH1, 63) = "0"
                        NENCS3(CH1, 64) = "0"
                        NENCS3(CH1, 65) = "0"
                        NENCS3(CH1, 66) = "0"
                        NENCS3(CH1, 67) = "0"
                        NENCS3(CH1, 68) = "0"
                        NENCS3(CH1, 69) = "0"
                        NENCS3(CH1, 70) = "0"
                        NENCS3(CH1, 71) = "0"
                        NENCS3(CH1, 72) = "0"
                        NENCS3(CH1, 73) = "0"
                        NENCS3(CH1, 74) = "0"
                        NENCS3(CH1, 75) = "0"
                        NENCS3(CH1, 76) = "0"
                        NENCS3(CH1, 77) = "0"
                        NENCS3(CH1, 78) = "0"
                        NENCS3(CH1, 79) = "0"
                        NENCS3(CH1, 80) = "0"
                        NENCS3(CH1, 81) = "0"
                        NENCS3(CH1, 82) = "0"
                        NENCS3(CH1, 83) = "0"
                        NENCS3(CH1, 84) = "0"
                        NENCS3(CH1, 85) = "0"
                        NENCS3(CH1, 86) = "0"
                        NENCS3(CH1, 87) = "0"
                        NENCS3(CH1, 88) = "0"
                        NENCS3(CH1, 89) = "0"
                        NENCS3(CH1, 90) = "0"
                        NENCS3(CH1, 91) = "0"
                        NENCS3(CH1, 92) = "0"
                        NENCS3(CH1, 93) = "0"
                        NENCS3(CH1, 94) = "0"
                        NENCS3(CH1, 95) = "0"
                        NENCS3(CH1, 96) = "0"
                        NENCS3(CH1, 97) = "0"
                        NENCS3(CH1, 98) = "0"
                        NENCS3(CH1, 99) = "0"
                        NENCS3(CH1, 100) = "0"
                        NENCS3(CH1, 101) = "0"
                        NENCS3(CH1, 102) = "0"
                        NENCS3(CH1, 103) = "0"
                        NENCS3(CH1, 104) = "0"
                        NENCS3(CH1, 105) = "0"
                        NENCS3(CH1, 106) = "0"
                        NENCS3(CH1, 107) = "0"
                        NENCS3(CH1, 108) = "0"
                        NENCS3(CH1, 109) = "0"
                        NENCS3(CH1, 110) = "0"
                        NENCS3(CH1, 111) = "0"
                        NENCS3(CH1, 112) = "0"

                        ' CH1 increments after the row is fully written, so the filled rows stay
                        ' contiguous from row 0.
                        CH1 = CH1 + 1
                    End If
                End If
            Next

        Catch ex As Exception
            ' The "DNCIS003 " prefix identifies this function in the rethrown message, and the
            ' inner exception keeps the original error.
            Throw New Exception("DNCIS003 " & ex.Message, ex)
        End Try
        ' Returns True whenever the loop finishes, whether or not any row was copied.
        DNCIS003 = True
    End Function

    ''' <summary>
    ''' Uses the same selection and leading columns, written to NENCS4 with the narrowest layout:
    ''' "0" in columns 6 to 104 and the three trailing values at 105 to 107. Columns 108 to 260 stay
    ''' at their defaults.
    ''' </summary>
    Public Function DNCIS004(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean

        Dim SRSRW As String = "C "          '文字項目値
        Dim DRCD01 As String = "01"
        Dim CH1 As Integer = 0              '対象件数

        ' Replaces NENCS4 on every call, and rows not reached by CH1 keep their defaults.
        ReDim NENCS4(inBufCnt1, 260)
        DNCIS004 = False

        Try
            '該当するデータのみコピー
            For I = 0 To inBufCnt1
                ' The bounds g開始年度 and g終了年度 are parsed again for every row that reaches the date
                ' test. Bound text that cannot be parsed throws only if some row passes this first
                ' test. With no such row, the call returns True without checking them.
                If SRSRW = SRTWK(I, 4) AndAlso DRCD01 = SRTWK(I, 5) AndAlso DSPFLG(SRTWK, I) = True Then

                    '収穫販売年度　確定時点(-- if 来年度の確定データが入っている時
                    If (Not (DateTime.Parse(SRTWK(I, 29)) < DateTime.Parse(g開始年度) Or DateTime.Parse(SRTWK(I, 29)) > DateTime.Parse(g終了年度))) Then
                        Dim DTWRK1 As Date = SRTWK(I, 29)
                        NENCS4(CH1, 0) = SRTWK(I, 29)
                        NENCS4(CH1, 1) = ""
                        NENCS4(CH1, 2) = Integer.Parse(SRTWK(I, 2)).ToString("00").ToString
                        NENCS4(CH1, 3) = Integer.Parse(SRTWK(I, 3)).ToString("000").ToString
                        ' The key uses the same rule as the other three targets, so one source row
                        ' yields the same key in all four arrays.
                        NENCS4(CH1, 5) = DTWRK1.ToString("yyyy").ToString & "000000" & SRTWK(I, 2) & SRTWK(I, 3) & "00"

                        NENCS4(CH1, 4) = "0"                                                              '口座種別
                        NENCS4(CH1, 105) = "0"                                         '復場消去
                        ' The registration date sits in column 106 here, so the trailing group is
                        ' 105 to 107, immediately after the zero run.
                        NENCS4(CH1, 106) = Date.Today                                  '登録年月日
                        NENCS4(CH1, 107) = IIf(SRTWK(I, 7).Trim <> "", "20" & SRTWK(I, 7).Trim, "")                                         '変更年月日
                        '畑のみコピー
                        NENCS4(CH1, 6) = "0"
                        ' Starting from column 6 above, "0" fills columns 6 through 104 (99
                        ' columns), the shortest run of the four targets.
                        NENCS4(CH1, 7) = "0"
                        NENCS4(CH1, 8) = "0"
                        NENCS4(CH1, 9) = "0"
                        NENCS4(CH1, 10) = "0"
                        NENCS4(CH1, 11) = "0"
                        NENCS4(CH1, 12) = "0"
                        NENCS4(CH1, 13) = "0"
                        NENCS4(CH1, 14) = "0"
                        NENCS4(CH1, 15) = "0"
                        NENCS4(CH1, 16) = "0"
                        NENCS4(CH1, 17) = "0"
                        NENCS4(CH1, 18) = "0"
                        NENCS4(CH1, 19) = "0"
                        NENCS4(CH1, 20) = "0"
                        NENCS4(CH1, 21) = "0"
                        NENCS4(CH1, 22) = "0"
                        NENCS4(CH1, 23) = "0"
                        NENCS4(CH1, 24) = "0"
                        NENCS4(CH1, 25) = "0"
                        NENCS4(CH1, 26) = "0"
                        NENCS4(CH1, 27) = "0"
                        NENCS4(CH1, 28) = "0"
                        NENCS4(CH1, 29) = "0"
                        NENCS4(CH1, 30) = "0"
                        NENCS4(CH1, 31) = "0"
                        NENCS4(CH1, 32) = "0"
                        NENCS4(CH1, 33) = "0"
                        NENCS4(CH1, 34) = "0"
                        NENCS4(CH1, 35) = "0"
                        NENCS4(CH1, 36) = "0"
                        NENCS4(CH1, 37) = "0"
                        NENCS4(CH1, 38) = "0"
                        NENCS4(CH1, 39) = "0"
                        NENCS4(CH1, 40) = "0"
                        NENCS4(CH1, 41) = "0"
                        NENCS4(CH1, 42) = "0"
                        NENCS4(CH1, 43) = "0"
                        NENCS4(CH1, 44) = "0"
                        NENCS4(CH1, 45) = "0"
                        NENCS4(CH1, 46) = "0"
                        NENCS4(CH1, 47) = "0"
                        NENCS4(CH1, 48) = "0"
                        NENCS4(CH1, 49) = "0"
                        NENCS4(CH1, 50) = "0"
                        NENCS4(CH1, 51) = "0"
                        NENCS4(CH1, 52) = "0"
                        NENCS4(CH1, 53) = "0"
                        NENCS4(CH1, 54) = "0"
                        NENCS4(CH1, 55) = "0"
                        NENCS4(CH1, 56) = "0"
                        NENCS4(CH1, 57) = "0"
                        NENCS4(CH1, 58) = "0"
                        NENCS4(CH1, 59) = "0"
                        NENCS4(CH1, 60) = "0"
                        NENCS4(CH1, 61) = "0"
                        NENCS4(CH1, 62) = "0"
                        NENCS4(CH1, 63) = "0"
                        NENCS4(CH1, 64) = "0"
                        NENCS4(CH1, 65) = "0"
                        NENCS4(CH1, 66) = "0"
                        NENCS4(CH1, 67) = "0"
                        NENCS4(CH1, 68) = "0"
                        NENCS4(CH1, 69) = "0"
                        NENCS4(CH1, 70) = "0"
                        NENCS4(CH1, 71) = "0"
                        NENCS4(CH1, 72) = "0"
                        NENCS4(CH1, 73) = "0"
                        NENCS4(CH1, 74) = "0"
                        NENCS4(CH1, 75) = "0"
                        NENCS4(CH1, 76) = "0"
                        NENCS4(CH1, 77) = "0"
                        NENCS4(CH1, 78) = "0"
                        NENCS4(CH1, 79) = "0"
                        NENCS4(CH1, 80) = "0"
                        NENCS4(CH1, 81) = "0"
                        NENCS4(CH1, 82) = "0"
                        NENCS4(CH1, 83) = "0"
                        NENCS4(CH1, 84) = "0"
                        NENCS4(CH1, 85) = "0"
                        NENCS4(CH1, 86) = "0"
                        NENCS4(CH1, 87) = "0"
                        NENCS4(CH1, 88) = "0"
                        NENCS4(CH1, 89) = "0"
                        NENCS4(CH1, 90) = "0"
                        NENCS4(CH1, 91) = "0"
                        NENCS4(CH1, 92) = "0"
                        NENCS4(CH1, 93) = "0"
                        NENCS4(CH1, 94) = "0"
                        NENCS4(CH1, 95) = "0"
                        NENCS4(CH1, 96) = "0"
                        NENCS4(CH1, 97) = "0"
                        NENCS4(CH1, 98) = "0"
                        NENCS4(CH1, 99) = "0"
                        NENCS4(CH1, 100) = "0"
                        NENCS4(CH1, 101) = "0"
                        NENCS4(CH1, 102) = "0"
                        NENCS4(CH1, 103) = "0"
                        NENCS4(CH1, 104) = "0"

                        ' CH1 increments only after the row is complete, leaving accepted rows
                        ' packed from row 0 in SRTWK order.
                        CH1 = CH1 + 1
                    End If
                End If
            Next

        Catch ex As Exception
            ' The "DNCIS004 " prefix marks this function in the rethrown message, and the caught
            ' exception stays available as InnerException.
            Throw New Exception("DNCIS004 " & ex.Message, ex)
        End Try
        ' Reached only after every SRTWK row up to inBufCnt1 has been examined without an
        ' exception.
        DNCIS004 = True
    End Function

End Class
End Namespace
