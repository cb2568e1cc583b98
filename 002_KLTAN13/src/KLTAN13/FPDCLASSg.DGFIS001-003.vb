' Builds three work tables (GETUFS, GETUFS2, GETUFS3) from the class-level buffer SRTWK. Each
' keeps only rows whose columns 4 and 5 are "F " and "01", that DSPFLG accepts, and whose column
' 30 lies within a caller-given range. The three functions select rows and build keys in the same
' way. They differ in the array they rebuild and in its layout: DGFIS001 zero-fills columns 6 to
' 240 and writes trailing fields at 250 to 252, while the other two zero-fill 6 to 107 and use 108
' to 110. SRTWK and inBufCnt1 must be filled before any call, and any failure is rethrown with the
' function name prefixed.
Imports System.Data.SqlClient
Imports Microsoft.Reporting.WebForms

Namespace KLTAN13
Partial Public Class FPDCLASSg
    ''' <summary>
    ''' Rebuilds GETUFS from SRTWK rows 0 to inBufCnt1, copying each accepted row into the next free
    ''' GETUFS row, and returns True when the scan finishes; failures leave the method as an
    ''' exception rather than a False result.
    ''' </summary>
    Public Function DGFIS001(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean

        ' The trailing space is part of the key, so an SRTWK column 4 holding just "F" does not
        ' match; together with strKEY2 this fixes which rows are considered at all.
        Dim strKEY1 As String = "F "    '車種
        Dim strKEY2 As String = "01"    '車種
        ' Output row cursor, separate from the input index j, so accepted rows are packed into
        ' GETUFS from row 0 with no gaps; it is local and not returned, so the filled count is not
        ' kept after the call.
        Dim i As Integer = 0

        ' ReDim without Preserve discards whatever an earlier call left in GETUFS. Sizing it to
        ' inBufCnt1 rows is enough because at most one output row is written per input row. Rows
        ' past the last accepted one, and unassigned columns such as 241 to 249 and 253 to 260,
        ' stay at their default value.
        ReDim GETUFS(inBufCnt1, 260)        '全体
        ' This False is only visible while the body runs: every exit is either the True at the end
        ' or a rethrown exception, so a caller never receives False.
        DGFIS001 = False                    'リターン値初期化　False=キャンセルされた

        Try
            If g開始年月 = "" Then
            End If
            If g終了年月 = "" Then
            End If
            ' Scans every buffer row up to inBufCnt1 inclusive, so SRTWK must have at least
            ' inBufCnt1 + 1 rows and 31 columns. Otherwise an index error is raised and surfaces
            ' through the Catch below.
            For j As Integer = 0 To inBufCnt1
                ' AndAlso short-circuits, so DSPFLG is only called for rows that already match
                ' both key columns.
                If (strKEY1 = SRTWK(j, 4) AndAlso strKEY2 = SRTWK(j, 5) AndAlso DSPFLG(SRTWK, j)) Then
                    ' Rows whose column 30 falls before the start value or after the end value
                    ' fall into the empty Then branch and are skipped. Both bounds are inclusive.
                    ' When column 30 and the bounds are compared as strings, the comparison is by
                    ' characters, so the bounds must use the same format and width as column 30 to
                    ' give a correct range.
                    If SRTWK(j, 30) < g開始年月 Or SRTWK(j, 30) > g終了年月 Then
                    Else
                        ' Both conversions are implicit. If column 29 or column 30 cannot be
                        ' turned into a Date, the exception ends the whole scan, and rows already
                        ' written remain in GETUFS.
                        Dim 年 As Date = SRTWK(j, 29)
                        Dim 年月 As Date = SRTWK(j, 30)

                        ' Columns 0 and 1 keep the source values of SRTWK columns 29 and 30
                        ' unchanged; the Date forms above are used only to build the key in column
                        ' 5.
                        GETUFS(i, 0) = SRTWK(j, 29)
                        GETUFS(i, 1) = SRTWK(j, 30)

                        ' Integer.Parse tolerates surrounding blanks but throws on empty or
                        ' non-numeric text. The "00" format pads to two digits, so "5" becomes
                        ' "05", while values of 100 or more keep all their digits.
                        GETUFS(i, 2) = Integer.Parse(SRTWK(j, 2)).ToString("00").ToString
                        ' Same parsing as column 2 but padded to three digits, so "42" becomes
                        ' "042".
                        GETUFS(i, 3) = Integer.Parse(SRTWK(j, 3)).ToString("000").ToString
                        ' The key is the four-digit year of column 29, then column 30 as year and
                        ' month, then the raw, unpadded SRTWK columns 2 and 3, then "00". With
                        ' columns 2 and 3 holding "5" and "42", the key ends in "54200" rather
                        ' than "0504200", so its length depends on how wide the source values are.
                        GETUFS(i, 5) = 年.ToString("yyyy").ToString & 年月.ToString("yyyyMM").ToString & SRTWK(j, 2) & SRTWK(j, 3) & "00"
                        GETUFS(i, 4) = "0"
                        ' Columns 250 to 252 are the trailing fields of this layout; the range
                        ' between them and column 240 is left unassigned.
                        GETUFS(i, 250) = "0"
                        ' Today's date is stored, not the current time. If GETUFS holds strings,
                        ' the value is stored as text in the current culture's format.
                        GETUFS(i, 251) = DateTime.Today
                        ' A non-blank column 7 gets "20" prefixed to its trimmed value, so "15"
                        ' becomes "2015", and a blank one gives "". IIf evaluates both branches,
                        ' so a Nothing in column 7 raises an error either way.
                        GETUFS(i, 252) = IIf(SRTWK(j, 7).Trim <> "", "20" & SRTWK(j, 7).Trim(), "")
                        ' Every numeric slot from 6 through 240 starts as "0", so later steps can
                        ' treat each of them as a number without checking for an unset cell.
                        GETUFS(i, 6) = "0"
                        GETUFS(i, 7) = "0"
                        GETUFS(i, 8) = "0"
                        GETUFS(i, 9) = "0"
                        GETUFS(i, 10) = "0"
                        GETUFS(i, 11) = "0"
                        GETUFS(i, 12) = "0"
                        GETUFS(i, 13) = "0"
                        GETUFS(i, 14) = "0"
                        GETUFS(i, 15) = "0"
                        GETUFS(i, 16) = "0"
                        GETUFS(i, 17) = "0"
                        GETUFS(i, 18) = "0"
                        GETUFS(i, 19) = "0"
                        GETUFS(i, 20) = "0"
                        GETUFS(i, 21) = "0"
                        GETUFS(i, 22) = "0"
                        GETUFS(i, 23) = "0"
                        GETUFS(i, 24) = "0"
                        GETUFS(i, 25) = "0"
                        GETUFS(i, 26) = "0"
                        GETUFS(i, 27) = "0"
                        GETUFS(i, 28) = "0"
                        GETUFS(i, 29) = "0"
                        GETUFS(i, 30) = "0"
                        GETUFS(i, 31) = "0"
                        GETUFS(i, 32) = "0"
                        GETUFS(i, 33) = "0"
                        GETUFS(i, 34) = "0"
                        GETUFS(i, 35) = "0"
                        GETUFS(i, 36) = "0"
                        GETUFS(i, 37) = "0"
                        GETUFS(i, 38) = "0"
                        GETUFS(i, 39) = "0"
                        GETUFS(i, 40) = "0"
                        GETUFS(i, 41) = "0"
                        GETUFS(i, 42) = "0"
                        GETUFS(i, 43) = "0"
                        GETUFS(i, 44) = "0"
                        GETUFS(i, 45) = "0"
                        GETUFS(i, 46) = "0"
                        GETUFS(i, 47) = "0"
                        GETUFS(i, 48) = "0"
                        GETUFS(i, 49) = "0"
                        GETUFS(i, 50) = "0"
                        GETUFS(i, 51) = "0"
                        GETUFS(i, 52) = "0"
                        GETUFS(i, 53) = "0"
                        GETUFS(i, 54) = "0"
                        GETUFS(i, 55) = "0"
                        GETUFS(i, 56) = "0"
                        GETUFS(i, 57) = "0"
                        GETUFS(i, 58) = "0"
                        GETUFS(i, 59) = "0"
                        GETUFS(i, 60) = "0"
                        GETUFS(i, 61) = "0"
                        GETUFS(i, 62) = "0"
                        GETUFS(i, 63) = "0"
                        GETUFS(i, 64) = "0"
                        GETUFS(i, 65) = "0"
                        GETUFS(i, 66) = "0"
                        GETUFS(i, 67) = "0"
                        GETUFS(i, 68) = "0"
                        GETUFS(i, 69) = "0"
                        GETUFS(i, 70) = "0"
                        GETUFS(i, 71) = "0"
                        GETUFS(i, 72) = "0"
                        GETUFS(i, 73) = "0"
                        GETUFS(i, 74) = "0"
                        GETUFS(i, 75) = "0"
                        GETUFS(i, 76) = "0"
                        GETUFS(i, 77) = "0"
                        GETUFS(i, 78) = "0"
                        GETUFS(i, 79) = "0"
                        GETUFS(i, 80) = "0"
                        GETUFS(i, 81) = "0"
                        GETUFS(i, 82) = "0"
                        GETUFS(i, 83) = "0"
                        GETUFS(i, 84) = "0"
                        GETUFS(i, 85) = "0"
                        GETUFS(i, 86) = "0"
                        GETUFS(i, 87) = "0"
                        GETUFS(i, 88) = "0"
                        GETUFS(i, 89) = "0"
                        GETUFS(i, 90) = "0"
                        GETUFS(i, 91) = "0"
                        GETUFS(i, 92) = "0"
                        GETUFS(i, 93) = "0"
                        GETUFS(i, 94) = "0"
                        GETUFS(i, 95) = "0"
                        GETUFS(i, 96) = "0"
                        GETUFS(i, 97) = "0"
                        GETUFS(i, 98) = "0"
                        GETUFS(i, 99) = "0"
                        GETUFS(i, 100) = "0"
                        GETUFS(i, 101) = "0"
                        GETUFS(i, 102) = "0"
                        GETUFS(i, 103) = "0"
                        GETUFS(i, 104) = "0"
                        GETUFS(i, 105) = "0"
                        GETUFS(i, 106) = "0"
                        GETUFS(i, 107) = "0"
                        GETUFS(i, 108) = "0"
                        GETUFS(i, 109) = "0"
                        GETUFS(i, 110) = "0"
                        GETUFS(i, 111) = "0"
                        GETUFS(i, 112) = "0"
                        GETUFS(i, 113) = "0"
                        GETUFS(i, 114) = "0"
                        GETUFS(i, 115) = "0"
                        GETUFS(i, 116) = "0"
                        GETUFS(i, 117) = "0"
                        GETUFS(i, 118) = "0"
                        GETUFS(i, 119) = "0"
                        GETUFS(i, 120) = "0"
                        GETUFS(i, 121) = "0"
                        GETUFS(i, 122) = "0"
                        GETUFS(i, 123) = "0"
                        GETUFS(i, 124) = "0"
                        GETUFS(i, 125) = "0"
                        GETUFS(i, 126) = "0"
                        GETUFS(i, 127) = "0"
                        GETUFS(i, 128) = "0"
                        GETUFS(i, 129) = "0"
                        GETUFS(i, 130) = "0"
                        GETUFS(i, 131) = "0"
                        GETUFS(i, 132) = "0"
                        GETUFS(i, 133) = "0"
                        GETUFS(i, 134) = "0"
                        GETUFS(i, 135) = "0"
                        GETUFS(i, 136) = "0"
                        GETUFS(i, 137) = "0"
                        GETUFS(i, 138) = "0"
                        GETUFS(i, 139) = "0"
                        GETUFS(i, 140) = "0"
                        GETUFS(i, 141) = "0"
                        GETUFS(i, 142) = "0"
                        GETUFS(i, 143) = "0"
                        GETUFS(i, 144) = "0"
                        GETUFS(i, 145) = "0"
                        GETUFS(i, 146) = "0"
                        GETUFS(i, 147) = "0"
                        GETUFS(i, 148) = "0"
                        GETUFS(i, 149) = "0"
                        GETUFS(i, 150) = "0"
                        GETUFS(i, 151) = "0"
                        GETUFS(i, 152) = "0"
                        GETUFS(i, 153) = "0"
                        GETUFS(i, 154) = "0"
                        GETUFS(i, 155) = "0"
                        GETUFS(i, 156) = "0"
                        GETUFS(i, 157) = "0"
                        GETUFS(i, 158) = "0"
                        GETUFS(i, 159) = "0"
                        GETUFS(i, 160) = "0"
                        GETUFS(i, 161) = "0"
                        GETUFS(i, 162) = "0"
                        GETUFS(i, 163) = "0"
                        GETUFS(i, 164) = "0"
                        GETUFS(i, 165) = "0"
                        GETUFS(i, 166) = "0"
                        GETUFS(i, 167) = "0"
                        GETUFS(i, 168) = "0"
                        GETUFS(i, 169) = "0"
                        GETUFS(i, 170) = "0"
                        GETUFS(i, 171) = "0"
                        GETUFS(i, 172) = "0"
                        GETUFS(i, 173) = "0"
                        GETUFS(i, 174) = "0"
                        GETUFS(i, 175) = "0"
                        GETUFS(i, 176) = "0"
                        GETUFS(i, 177) = "0"
                        GETUFS(i, 178) = "0"
                        GETUFS(i, 179) = "0"
                        GETUFS(i, 180) = "0"
                        GETUFS(i, 181) = "0"
                        GETUFS(i, 182) = "0"
                        GETUFS(i, 183) = "0"
                        GETUFS(i, 184) = "0"
                        GETUFS(i, 185) = "0"
                        GETUFS(i, 186) = "0"
                        GETUFS(i, 187) = "0"
                        GETUFS(i, 188) = "0"
                        GETUFS(i, 189) = "0"
                        GETUFS(i, 190) = "0"
                        GETUFS(i, 191) = "0"
                        GETUFS(i, 192) = "0"
                        GETUFS(i, 193) = "0"
                        GETUFS(i, 194) = "0"
                        GETUFS(i, 195) = "0"
                        GETUFS(i, 196) = "0"
                        GETUFS(i, 197) = "0"
                        GETUFS(i, 198) = "0"
                        GETUFS(i, 199) = "0"
                        GETUFS(i, 200) = "0"
                        GETUFS(i, 201) = "0"
                        GETUFS(i, 202) = "0"
                        GETUFS(i, 203) = "0"
                        GETUFS(i, 204) = "0"
                        GETUFS(i, 205) = "0"
                        GETUFS(i, 206) = "0"
                        GETUFS(i, 207) = "0"
                        GETUFS(i, 208) = "0"
                        GETUFS(i, 209) = "0"
                        GETUFS(i, 210) = "0"
                        GETUFS(i, 211) = "0"
                        GETUFS(i, 212) = "0"
                        GETUFS(i, 213) = "0"
                        GETUFS(i, 214) = "0"
                        GETUFS(i, 215) = "0"
                        GETUFS(i, 216) = "0"
                        GETUFS(i, 217) = "0"
                        GETUFS(i, 218) = "0"
                        GETUFS(i, 219) = "0"
                        GETUFS(i, 220) = "0"
                        GETUFS(i, 221) = "0"
                        GETUFS(i, 222) = "0"
                        GETUFS(i, 223) = "0"
                        GETUFS(i, 224) = "0"
                        GETUFS(i, 225) = "0"
                        GETUFS(i, 226) = "0"
                        GETUFS(i, 227) = "0"
                        GETUFS(i, 228) = "0"
                        GETUFS(i, 229) = "0"
                        GETUFS(i, 230) = "0"
                        GETUFS(i, 231) = "0"
                        GETUFS(i, 232) = "0"
                        GETUFS(i, 233) = "0"
                        GETUFS(i, 234) = "0"
                        GETUFS(i, 235) = "0"
                        GETUFS(i, 236) = "0"
                        GETUFS(i, 237) = "0"
                        GETUFS(i, 238) = "0"
                        GETUFS(i, 239) = "0"
                        GETUFS(i, 240) = "0"

                        ' Only advanced after a row is written, so i always points at the next
                        ' free GETUFS row.
                        i = i + 1
                    End If

                End If
            Next
        Catch ex As Exception
            ' Wraps the original exception with the method name prefixed to its message and keeps
            ' it as InnerException. The caller can tell which of the three builders failed without
            ' losing the original stack.
            Throw New Exception("DGFIS001 " & ex.Message, ex)
        End Try
        ' Only reached after the loop has visited every row without error.
        DGFIS001 = True
    End Function

    ''' <summary>
    ''' Same selection and key rules as DGFIS001, but writes into GETUFS2 with a shorter layout. It
    ''' zero-fills columns 6 to 107 and puts the status, date and year-prefixed fields at 108 to 110
    ''' instead of 250 to 252.
    ''' </summary>
    Public Function DGFIS002(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean

        ' Matched exactly, including the trailing space; these keys are the same as in DGFIS001,
        ' so both tables draw from the same set of SRTWK rows.
        Dim strKEY1 As String = "F "    '車種
        Dim strKEY2 As String = "01"    '車種
        Dim i As Integer = 0

        ' Still allocated 261 columns wide even though only columns 0 to 110 are assigned, so
        ' columns 111 to 260 of every row keep their default value.
        ReDim GETUFS2(inBufCnt1, 260)        '全体
        DGFIS002 = False                    'リターン値初期化　False=キャンセルされた

        Try
            If g開始年月 = "" Then
            End If
            If g終了年月 = "" Then
            End If
            ' Same inclusive scan over rows 0 to inBufCnt1; i only moves when a row passes both
            ' filters.
            For j As Integer = 0 To inBufCnt1
                If (strKEY1 = SRTWK(j, 4) AndAlso strKEY2 = SRTWK(j, 5) AndAlso DSPFLG(SRTWK, j)) Then
                    ' Inclusive range on column 30; a row equal to either bound is kept.
                    If SRTWK(j, 30) < g開始年月 Or SRTWK(j, 30) > g終了年月 Then
                    Else
                        ' A conversion failure here aborts the scan and is reported with the
                        ' DGFIS002 prefix.
                        Dim 年 As Date = SRTWK(j, 29)
                        Dim 年月 As Date = SRTWK(j, 30)

                        GETUFS2(i, 0) = SRTWK(j, 29)
                        GETUFS2(i, 1) = SRTWK(j, 30)

                        ' Padding of columns 2 and 3 matches DGFIS001, but the key in column 5
                        ' still uses the unpadded source text.
                        GETUFS2(i, 2) = Integer.Parse(SRTWK(j, 2)).ToString("00").ToString
                        GETUFS2(i, 3) = Integer.Parse(SRTWK(j, 3)).ToString("000").ToString
                        ' Year of column 29, then year and month of column 30, then raw columns 2
                        ' and 3, then "00", the same key construction as DGFIS001.
                        GETUFS2(i, 5) = 年.ToString("yyyy").ToString & 年月.ToString("yyyyMM").ToString & SRTWK(j, 2) & SRTWK(j, 3) & "00"
                        GETUFS2(i, 4) = "0"
                        ' These three fields sit directly after the zero-filled block, so the last
                        ' used column is 110.
                        GETUFS2(i, 108) = "0"
                        ' Stores today's date in this layout's date slot.
                        GETUFS2(i, 109) = DateTime.Today
                        ' Blank column 7 gives ""; otherwise "20" is prefixed to the trimmed text.
                        GETUFS2(i, 110) = IIf(SRTWK(j, 7).Trim <> "", "20" & SRTWK(j, 7).Trim(), "")
                        ' Zero-fills columns 6 to 107, fewer numeric slots than the 6 to 240 used
                        ' by DGFIS001.
                        GETUFS2(i, 6) = "0"
                        GETUFS2(i, 7) = "0"
                        GETUFS2(i, 8) = "0"
                        GETUFS2(i, 9) = "0"
                        GETUFS2(i, 10) = "0"
                        GETUFS2(i, 11) = "0"
                        GETUFS2(i, 12) = "0"
                        GETUFS2(i, 13) = "0"
                        GETUFS2(i, 14) = "0"
                        GETUFS2(i, 15) = "0"
                        GETUFS2(i, 16) = "0"
                        GETUFS2(i, 17) = "0"
                        GETUFS2(i, 18) = "0"
                        GETUFS2(i, 19) = "0"
                        GETUFS2(i, 20) = "0"
                        GETUFS2(i, 21) = "0"
                        GETUFS2(i, 22) = "0"
                        GETUFS2(i, 23) = "0"
                        GETUFS2(i, 24) = "0"
                        GETUFS2(i, 25) = "0"
                        GETUFS2(i, 26) = "0"
                        GETUFS2(i, 27) = "0"
                        GETUFS2(i, 28) = "0"
                        GETUFS2(i, 29) = "0"
                        GETUFS2(i, 30) = "0"
                        GETUFS2(i, 31) = "0"
                        GETUFS2(i, 32) = "0"
                        GETUFS2(i, 33) = "0"
                        GETUFS2(i, 34) = "0"
                        GETUFS2(i, 35) = "0"
                        GETUFS2(i, 36) = "0"
                        GETUFS2(i, 37) = "0"
                        GETUFS2(i, 38) = "0"
                        GETUFS2(i, 39) = "0"
                        GETUFS2(i, 40) = "0"
                        GETUFS2(i, 41) = "0"
                        GETUFS2(i, 42) = "0"
                        GETUFS2(i, 43) = "0"
                        GETUFS2(i, 44) = "0"
                        GETUFS2(i, 45) = "0"
                        GETUFS2(i, 46) = "0"
                        GETUFS2(i, 47) = "0"
                        GETUFS2(i, 48) = "0"
                        GETUFS2(i, 49) = "0"
                        GETUFS2(i, 50) = "0"
                        GETUFS2(i, 51) = "0"
                        GETUFS2(i, 52) = "0"
                        GETUFS2(i, 53) = "0"
                        GETUFS2(i, 54) = "0"
                        GETUFS2(i, 55) = "0"
                        GETUFS2(i, 56) = "0"
                        GETUFS2(i, 57) = "0"
                        GETUFS2(i, 58) = "0"
                        GETUFS2(i, 59) = "0"
                        GETUFS2(i, 60) = "0"
                        GETUFS2(i, 61) = "0"
                        GETUFS2(i, 62) = "0"
                        GETUFS2(i, 63) = "0"
                        GETUFS2(i, 64) = "0"
                        GETUFS2(i, 65) = "0"
                        GETUFS2(i, 66) = "0"
                        GETUFS2(i, 67) = "0"
                        GETUFS2(i, 68) = "0"
                        GETUFS2(i, 69) = "0"
                        GETUFS2(i, 70) = "0"
                        GETUFS2(i, 71) = "0"
                        GETUFS2(i, 72) = "0"
                        GETUFS2(i, 73) = "0"
                        GETUFS2(i, 74) = "0"
                        GETUFS2(i, 75) = "0"
                        GETUFS2(i, 76) = "0"
                        GETUFS2(i, 77) = "0"
                        GETUFS2(i, 78) = "0"
                        GETUFS2(i, 79) = "0"
                        GETUFS2(i, 80) = "0"
                        GETUFS2(i, 81) = "0"
                        GETUFS2(i, 82) = "0"
                        GETUFS2(i, 83) = "0"
                        GETUFS2(i, 84) = "0"
                        GETUFS2(i, 85) = "0"
                        GETUFS2(i, 86) = "0"
                        GETUFS2(i, 87) = "0"
                        GETUFS2(i, 88) = "0"
                        GETUFS2(i, 89) = "0"
                        GETUFS2(i, 90) = "0"
                        GETUFS2(i, 91) = "0"
                        GETUFS2(i, 92) = "0"
                        GETUFS2(i, 93) = "0"
                        GETUFS2(i, 94) = "0"
                        GETUFS2(i, 95) = "0"
                        GETUFS2(i, 96) = "0"
                        GETUFS2(i, 97) = "0"
                        GETUFS2(i, 98) = "0"
                        GETUFS2(i, 99) = "0"
                        GETUFS2(i, 100) = "0"
                        GETUFS2(i, 101) = "0"
                        GETUFS2(i, 102) = "0"
                        GETUFS2(i, 103) = "0"
                        GETUFS2(i, 104) = "0"
                        GETUFS2(i, 105) = "0"
                        GETUFS2(i, 106) = "0"
                        GETUFS2(i, 107) = "0"

                        ' Advances to the next free row of GETUFS2.
                        i = i + 1
                    End If

                End If
            Next
        Catch ex As Exception
            ' The prefix names DGFIS002 so the caller can tell this failure apart from the other
            ' builders.
            Throw New Exception("DGFIS002 " & ex.Message, ex)
        End Try
        ' Normal completion; as in DGFIS001, any failure leaves by exception instead of returning
        ' False.
        DGFIS002 = True
    End Function

    ''' <summary>
    ''' Builds GETUFS3 with exactly the filters, key construction and layout of DGFIS002. Only the
    ''' target array differs, so a change to one of these two layouts must be repeated in the other
    ''' to keep them matching.
    ''' </summary>
    Public Function DGFIS003(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean

        Dim strKEY1 As String = "F "    '車種
        Dim strKEY2 As String = "01"    '車種
        Dim i As Integer = 0

        ' Recreated on each call, so results from a previous DGFIS003 run are lost; the size bound
        ' and default-filled tail behave as for the other two arrays.
        ReDim GETUFS3(inBufCnt1, 260)        '全体
        DGFIS003 = False                    'リターン値初期化　False=キャンセルされた

        Try
            If g開始年月 = "" Then
            End If
            If g終了年月 = "" Then
            End If
            For j As Integer = 0 To inBufCnt1
                ' Key match and DSPFLG gate are the same as the other builders, so all three
                ' tables see the same candidate rows.
                If (strKEY1 = SRTWK(j, 4) AndAlso strKEY2 = SRTWK(j, 5) AndAlso DSPFLG(SRTWK, j)) Then
                    ' The same inclusive bounds on column 30; with identical arguments, GETUFS2
                    ' and GETUFS3 receive the same rows in the same order.
                    If SRTWK(j, 30) < g開始年月 Or SRTWK(j, 30) > g終了年月 Then
                    Else
                        ' Implicit Date conversions feeding the key; bad source text ends the scan
                        ' through the Catch.
                        Dim 年 As Date = SRTWK(j, 29)
                        Dim 年月 As Date = SRTWK(j, 30)

                        GETUFS3(i, 0) = SRTWK(j, 29)
                        GETUFS3(i, 1) = SRTWK(j, 30)

                        GETUFS3(i, 2) = Integer.Parse(SRTWK(j, 2)).ToString("00").ToString
                        GETUFS3(i, 3) = Integer.Parse(SRTWK(j, 3)).ToString("000").ToString
                        ' Same key layout: year, then year and month, then raw columns 2 and 3,
                        ' then "00".
                        GETUFS3(i, 5) = 年.ToString("yyyy").ToString & 年月.ToString("yyyyMM").ToString & SRTWK(j, 2) & SRTWK(j, 3) & "00"
                        GETUFS3(i, 4) = "0"
                        ' Status, date and year-prefixed fields occupy 108 to 110, matching
                        ' GETUFS2.
                        GETUFS3(i, 108) = "0"
                        GETUFS3(i, 109) = DateTime.Today
                        ' The year-prefixed value is "" when column 7 is blank.
                        GETUFS3(i, 110) = IIf(SRTWK(j, 7).Trim <> "", "20" & SRTWK(j, 7).Trim(), "")
                        ' The "0" defaults cover columns 6 to 107.
                        GETUFS3(i, 6) = "0"
                        GETUFS3(i, 7) = "0"
                        GETUFS3(i, 8) = "0"
                        GETUFS3(i, 9) = "0"
                        GETUFS3(i, 10) = "0"
                        GETUFS3(i, 11) = "0"
                        GETUFS3(i, 12) = "0"
                        GETUFS3(i, 13) = "0"
                        GETUFS3(i, 14) = "0"
                        GETUFS3(i, 15) = "0"
                        GETUFS3(i, 16) = "0"
                        GETUFS3(i, 17) = "0"
                        GETUFS3(i, 18) = "0"
                        GETUFS3(i, 19) = "0"
                        GETUFS3(i, 20) = "0"
                        GETUFS3(i, 21) = "0"
                        GETUFS3(i, 22) = "0"
                        GETUFS3(i, 23) = "0"
                        GETUFS3(i, 24) = "0"
                        GETUFS3(i, 25) = "0"
                        GETUFS3(i, 26) = "0"
                        GETUFS3(i, 27) = "0"
                        GETUFS3(i, 28) = "0"
                        GETUFS3(i, 29) = "0"
                        GETUFS3(i, 30) = "0"
                        GETUFS3(i, 31) = "0"
                        GETUFS3(i, 32) = "0"
                        GETUFS3(i, 33) = "0"
                        GETUFS3(i, 34) = "0"
                        GETUFS3(i, 35) = "0"
                        GETUFS3(i, 36) = "0"
                        GETUFS3(i, 37) = "0"
                        GETUFS3(i, 38) = "0"
                        GETUFS3(i, 39) = "0"
                        GETUFS3(i, 40) = "0"
                        GETUFS3(i, 41) = "0"
                        GETUFS3(i, 42) = "0"
                        GETUFS3(i, 43) = "0"
                        GETUFS3(i, 44) = "0"
                        GETUFS3(i, 45) = "0"
                        GETUFS3(i, 46) = "0"
                        GETUFS3(i, 47) = "0"
                        GETUFS3(i, 48) = "0"
                        GETUFS3(i, 49) = "0"
                        GETUFS3(i, 50) = "0"
                        GETUFS3(i, 51) = "0"
                        GETUFS3(i, 52) = "0"
                        GETUFS3(i, 53) = "0"
                        GETUFS3(i, 54) = "0"
                        GETUFS3(i, 55) = "0"
                        GETUFS3(i, 56) = "0"
                        GETUFS3(i, 57) = "0"
                        GETUFS3(i, 58) = "0"
                        GETUFS3(i, 59) = "0"
                        GETUFS3(i, 60) = "0"
                        GETUFS3(i, 61) = "0"
                        GETUFS3(i, 62) = "0"
                        GETUFS3(i, 63) = "0"
                        GETUFS3(i, 64) = "0"
                        GETUFS3(i, 65) = "0"
                        GETUFS3(i, 66) = "0"
                        GETUFS3(i, 67) = "0"
                        GETUFS3(i, 68) = "0"
                        GETUFS3(i, 69) = "0"
                        GETUFS3(i, 70) = "0"
                        GETUFS3(i, 71) = "0"
                        GETUFS3(i, 72) = "0"
                        GETUFS3(i, 73) = "0"
                        GETUFS3(i, 74) = "0"
                        GETUFS3(i, 75) = "0"
                        GETUFS3(i, 76) = "0"
                        GETUFS3(i, 77) = "0"
                        GETUFS3(i, 78) = "0"
                        GETUFS3(i, 79) = "0"
                        GETUFS3(i, 80) = "0"
                        GETUFS3(i, 81) = "0"
                        GETUFS3(i, 82) = "0"
                        GETUFS3(i, 83) = "0"
                        GETUFS3(i, 84) = "0"
                        GETUFS3(i, 85) = "0"
                        GETUFS3(i, 86) = "0"
                        GETUFS3(i, 87) = "0"
                        GETUFS3(i, 88) = "0"
                        GETUFS3(i, 89) = "0"
                        GETUFS3(i, 90) = "0"
                        GETUFS3(i, 91) = "0"
                        GETUFS3(i, 92) = "0"
                        GETUFS3(i, 93) = "0"
                        GETUFS3(i, 94) = "0"
                        GETUFS3(i, 95) = "0"
                        GETUFS3(i, 96) = "0"
                        GETUFS3(i, 97) = "0"
                        GETUFS3(i, 98) = "0"
                        GETUFS3(i, 99) = "0"
                        GETUFS3(i, 100) = "0"
                        GETUFS3(i, 101) = "0"
                        GETUFS3(i, 102) = "0"
                        GETUFS3(i, 103) = "0"
                        GETUFS3(i, 104) = "0"
                        GETUFS3(i, 105) = "0"
                        GETUFS3(i, 106) = "0"
                        GETUFS3(i, 107) = "0"

                        ' Moves to the next free row of GETUFS3.
                        i = i + 1
                    End If

                End If
            Next
        Catch ex As Exception
            ' The prefix identifies DGFIS003 as the source; the original exception is kept as
            ' InnerException.
            Throw New Exception("DGFIS003 " & ex.Message, ex)
        End Try
        ' Reached only when every buffer row has been processed.
        DGFIS003 = True
    End Function


End Class
End Namespace
