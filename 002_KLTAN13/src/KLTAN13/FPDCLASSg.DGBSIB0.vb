Namespace KLTAN13
Partial Public Class FPDCLASSg


    ''' <summary>
    ''' Copies each prepared row of the two-dimensional GETUBS array into table GETUB0. For each row
    ''' that passes the year check, it first runs an UPDATE matched on CHKKEY. When the result of
    ''' that call, converted by CInt, is not above zero, it runs an INSERT with the same values
    ''' instead. The three RITU values are computed from other columns of the same row rather than
    ''' read from the array. Each statement runs on its own as soon as it is built.
    ''' </summary>
    Public Function DGBSIB0() As Boolean
        ' Assigning to the function name sets the pending return value. The Catch below always
        ' rethrows, so a caller never receives this False: it gets either True or an exception.
        DGBSIB0 = False
        ' One Try covers the whole loop, so the first failure stops every later row. Statements
        ' already run for earlier rows stay in effect, because nothing here undoes them.
        Try
            ' Declared once and cleared before the UPDATE and again before the INSERT, so no text
            ' from the previous row or statement carries into the next one.
            Dim SQL As String = ""
            ' Walks the first dimension as rows. Columns up to index 233 are read, so the second
            ' dimension must have at least 234 entries or indexing throws, and the error is
            ' wrapped by the Catch.
            For I As Integer = 0 To GETUBS.GetLength(0) - 1
                '**
                '* 変数に保存
                '**
                Dim GYO_TAISYO_FLG As Integer = CInt(GETUBS(I, 3))
                ' The inputs for the three ratios are converted here, before the end-of-data check
                ' below. Entries that are Nothing convert to 0, but an empty or non-numeric string
                ' throws. So columns 3 and 99 to 116 must hold numbers or Nothing, even on the row
                ' that ends the loop.
                Dim GIN_KINGAKU1 As Long = CLng(GETUBS(I, 99))
                ' Column 104 is subtracted from column 99 to form the first ratio's denominator.
                ' Both values are also written unchanged, as G0B101 and G0B096.
                Dim GIN_KINGAKU1_RUISEKI As Long = CLng(GETUBS(I, 104))
                ' Column 100 is the first ratio's numerator, and it is also written unchanged as
                ' G0B097.
                Dim TKIN_KINGAKU1 As Long = CLng(GETUBS(I, 100))
                ' The second ratio uses columns 105, 110 and 106 in the same roles. These are also
                ' written as G0B102, G0B107 and G0B103.
                Dim GIN_KINGAKU2 As Long = CLng(GETUBS(I, 105))
                Dim GIN_KINGAKU2_RUISEKI As Long = CLng(GETUBS(I, 110))
                Dim TKIN_KINGAKU2 As Long = CLng(GETUBS(I, 106))
                ' The third ratio uses columns 111, 116 and 112 in the same roles. These are also
                ' written as G0B108, G0B113 and G0B109.
                Dim GIN_KINGAKU3 As Long = CLng(GETUBS(I, 111))
                Dim GIN_KINGAKU3_RUISEKI As Long = CLng(GETUBS(I, 116))
                Dim TKIN_KINGAKU3 As Long = CLng(GETUBS(I, 112))
                '**
                '* 最終行の場合
                '**
                If GETUBS(I, 0) = "" Then
                    ' The first row whose column 0 is empty ends the whole loop, so later rows are
                    ' never written even if they hold data. In VB a Nothing string also equals the
                    ' empty string, so an unfilled row stops the loop too.
                    Exit For
                End If
                '**
                '* 年月が一致する間
                '**
                Dim FPRINT = DateTime.Parse(GETUBS(I, 1)).ToString("yyyyMMdd").ToString
                ' Only rows passing this check are written; the others are skipped silently.
                ' FPRINT's characters 4 and 5 are the two-digit month of column 1, and VB converts
                ' that text to a number for the comparison, so "04" >= 4. The row passes when the
                ' month is April or later and column 0 has the same year as column 1. It also
                ' passes when the month is before June and column 0's year equals the year of the
                ' date HIdukeWA returns for column 1 with -1 and "Y". For example, column 0
                ' 2023/04/01 with column 1 2023/09/01 gives month 9 and equal years, so the row
                ' passes. Because And and Or evaluate both sides, columns 0 and 1 must both parse
                ' as dates.
                If (FPRINT.Substring(4, 2) >= 4 And DateTime.Parse(GETUBS(I, 0)).ToString("yyyy").ToString = DateTime.Parse(GETUBS(I, 1)).ToString("yyyy").ToString) Or (FPRINT.Substring(4, 2) < 6 And DateTime.Parse(GETUBS(I, 0)).ToString("yyyy").ToString = DateTime.Parse(HIdukeWA(DateTime.Parse(GETUBS(I, 1)), -1, "Y")).ToString("yyyy").ToString) Then
                    '**
                    '* 初期化
                    '**
                    SQL = ""
                    '**
                    '* UPDATE
                    '**
                    SQL &= "UPDATE GETUB0"
                    ' The SET clause writes the same columns as the INSERT column list below, and
                    ' each column takes the same array index in both. A column added or moved here
                    ' must be changed in the INSERT column list and its VALUES list too.
                    SQL &= "   SET "
                    ' An entry that is blank or "0" after trimming is written as SQL null. Any
                    ' other text is put between single quotes as it stands, with no reformatting.
                    ' Column 0 has already been parsed as a date by the year check, so a blank
                    ' here would have thrown earlier.
                    SQL &= "NENDO = " & If(GETUBS(I, 0).Trim = "" Or GETUBS(I, 0).Trim = "0", "null", "'" & GETUBS(I, 0) & "'")
                    ' Same null rule as NENDO, applied to column 1. That column too must already
                    ' have parsed as a date in the year check.
                    SQL &= ",TUKI = " & If(GETUBS(I, 1).Trim = "" Or GETUBS(I, 1).Trim = "0", "null", "'" & GETUBS(I, 1) & "'")
                    ' Written without quotes, so column 2 must be numeric text. An empty entry
                    ' would leave "TCD = ," and the statement would fail.
                    SQL &= ",TCD = " & GETUBS(I, 2)
                    ' Column 3 is also GYO_TAISYO_FLG. Its values 0, 888 and 999 force all three
                    ' RITU values to 0.
                    SQL &= ",HCD = " & GETUBS(I, 3)
                    SQL &= ",DIV = " & GETUBS(I, 4)
                    ' CHKKEY is also the WHERE key. The UPDATE therefore rewrites it with the
                    ' value it was matched on.
                    SQL &= ",CHKKEY =  '" & GETUBS(I, 5) & "'"
                    ' SEL comes from column 231, out of sequence with the neighbouring columns. It
                    ' is written without quotes.
                    SQL &= ",SEL = " & GETUBS(I, 231)
                    ' CDATE uses column 232 and FDATE uses column 233, with the same blank-or-"0"
                    ' null rule as NENDO.
                    SQL &= ",CDATE = " & If(GETUBS(I, 232).Trim = "" Or GETUBS(I, 232).Trim = "0", "null", "'" & GETUBS(I, 232) & "'")
                    SQL &= ",FDATE = " & If(GETUBS(I, 233).Trim = "" Or GETUBS(I, 233).Trim = "0", "null", "'" & GETUBS(I, 233) & "'")
                    ' From here each G0B column takes an array index. G0B001 to G0B049 use columns
                    ' 6 to 54, so the index is the column number plus 5.
                    SQL &= ",G0B001 = " & GETUBS(I, 6)
                    SQL &= ",G0B002 = " & GETUBS(I, 7)
                    SQL &= ",G0B003 = " & GETUBS(I, 8)
                    SQL &= ",G0B004 = " & GETUBS(I, 9)
                    SQL &= ",G0B005 = " & GETUBS(I, 10)
                    SQL &= ",G0B006 = " & GETUBS(I, 11)
                    SQL &= ",G0B007 = " & GETUBS(I, 12)
                    SQL &= ",G0B008 = " & GETUBS(I, 13)
                    SQL &= ",G0B009 = " & GETUBS(I, 14)
                    SQL &= ",G0B010 = " & GETUBS(I, 15)
                    SQL &= ",G0B011 = " & GETUBS(I, 16)
                    SQL &= ",G0B012 = " & GETUBS(I, 17)
                    SQL &= ",G0B013 = " & GETUBS(I, 18)
                    SQL &= ",G0B014 = " & GETUBS(I, 19)
                    SQL &= ",G0B015 = " & GETUBS(I, 20)
                    SQL &= ",G0B016 = " & GETUBS(I, 21)
                    SQL &= ",G0B017 = " & GETUBS(I, 22)
                    SQL &= ",G0B018 = " & GETUBS(I, 23)
                    SQL &= ",G0B019 = " & GETUBS(I, 24)
                    SQL &= ",G0B020 = " & GETUBS(I, 25)
                    SQL &= ",G0B021 = " & GETUBS(I, 26)
                    SQL &= ",G0B022 = " & GETUBS(I, 27)
                    SQL &= ",G0B023 = " & GETUBS(I, 28)
                    SQL &= ",G0B024 = " & GETUBS(I, 29)
                    SQL &= ",G0B025 = " & GETUBS(I, 30)
                    SQL &= ",G0B026 = " & GETUBS(I, 31)
                    SQL &= ",G0B027 = " & GETUBS(I, 32)
                    SQL &= ",G0B028 = " & GETUBS(I, 33)
                    SQL &= ",G0B029 = " & GETUBS(I, 34)
                    SQL &= ",G0B030 = " & GETUBS(I, 35)
                    SQL &= ",G0B031 = " & GETUBS(I, 36)
                    SQL &= ",G0B032 = " & GETUBS(I, 37)
                    SQL &= ",G0B033 = " & GETUBS(I, 38)
                    SQL &= ",G0B034 = " & GETUBS(I, 39)
                    SQL &= ",G0B035 = " & GETUBS(I, 40)
                    SQL &= ",G0B036 = " & GETUBS(I, 41)
                    SQL &= ",G0B037 = " & GETUBS(I, 42)
                    SQL &= ",G0B038 = " & GETUBS(I, 43)
                    SQL &= ",G0B039 = " & GETUBS(I, 44)
                    SQL &= ",G0B040 = " & GETUBS(I, 45)
                    SQL &= ",G0B041 = " & GETUBS(I, 46)
                    SQL &= ",G0B042 = " & GETUBS(I, 47)
                    SQL &= ",G0B043 = " & GETUBS(I, 48)
                    SQL &= ",G0B044 = " & GETUBS(I, 49)
                    SQL &= ",G0B045 = " & GETUBS(I, 50)
                    SQL &= ",G0B046 = " & GETUBS(I, 51)
                    SQL &= ",G0B047 = " & GETUBS(I, 52)
                    SQL &= ",G0B048 = " & GETUBS(I, 53)
                    SQL &= ",G0B049 = " & GETUBS(I, 54)
                    ' No G0B050 is written, so the offset drops to 4. For example, G0B051 takes
                    ' column 55.
                    SQL &= ",G0B051 = " & GETUBS(I, 55)
                    SQL &= ",G0B052 = " & GETUBS(I, 56)
                    SQL &= ",G0B053 = " & GETUBS(I, 57)
                    SQL &= ",G0B054 = " & GETUBS(I, 58)
                    SQL &= ",G0B055 = " & GETUBS(I, 59)
                    SQL &= ",G0B056 = " & GETUBS(I, 60)
                    SQL &= ",G0B057 = " & GETUBS(I, 61)
                    SQL &= ",G0B058 = " & GETUBS(I, 62)
                    SQL &= ",G0B059 = " & GETUBS(I, 63)
                    SQL &= ",G0B060 = " & GETUBS(I, 64)
                    SQL &= ",G0B061 = " & GETUBS(I, 65)
                    SQL &= ",G0B062 = " & GETUBS(I, 66)
                    SQL &= ",G0B063 = " & GETUBS(I, 67)
                    SQL &= ",G0B064 = " & GETUBS(I, 68)
                    SQL &= ",G0B065 = " & GETUBS(I, 69)
                    SQL &= ",G0B066 = " & GETUBS(I, 70)
                    SQL &= ",G0B067 = " & GETUBS(I, 71)
                    SQL &= ",G0B068 = " & GETUBS(I, 72)
                    SQL &= ",G0B069 = " & GETUBS(I, 73)
                    SQL &= ",G0B070 = " & GETUBS(I, 74)
                    SQL &= ",G0B071 = " & GETUBS(I, 75)
                    SQL &= ",G0B072 = " & GETUBS(I, 76)
                    SQL &= ",G0B073 = " & GETUBS(I, 77)
                    SQL &= ",G0B074 = " & GETUBS(I, 78)
                    SQL &= ",G0B075 = " & GETUBS(I, 79)
                    ' No G0B076 is written, so the offset drops to 3. G0B077 takes column 80, and
                    ' G0B096 takes column 99.
                    SQL &= ",G0B077 = " & GETUBS(I, 80)
                    SQL &= ",G0B078 = " & GETUBS(I, 81)
                    SQL &= ",G0B079 = " & GETUBS(I, 82)
                    SQL &= ",G0B080 = " & GETUBS(I, 83)
                    SQL &= ",G0B081 = " & GETUBS(I, 84)
                    SQL &= ",G0B082 = " & GETUBS(I, 85)
                    SQL &= ",G0B083 = " & GETUBS(I, 86)
                    SQL &= ",G0B084 = " & GETUBS(I, 87)
                    SQL &= ",G0B085 = " & GETUBS(I, 88)
                    SQL &= ",G0B086 = " & GETUBS(I, 89)
                    SQL &= ",G0B087 = " & GETUBS(I, 90)
                    SQL &= ",G0B088 = " & GETUBS(I, 91)
                    SQL &= ",G0B089 = " & GETUBS(I, 92)
                    SQL &= ",G0B090 = " & GETUBS(I, 93)
                    SQL &= ",G0B091 = " & GETUBS(I, 94)
                    SQL &= ",G0B092 = " & GETUBS(I, 95)
                    SQL &= ",G0B093 = " & GETUBS(I, 96)
                    SQL &= ",G0B094 = " & GETUBS(I, 97)
                    SQL &= ",G0B095 = " & GETUBS(I, 98)
                    ' Columns 99 and 100 written here are the same values that feed RITU01's
                    ' denominator and numerator.
                    SQL &= ",G0B096 = " & GETUBS(I, 99)
                    SQL &= ",G0B097 = " & GETUBS(I, 100)
                    SQL &= ",G0B098 = " & GETUBS(I, 101)
                    SQL &= ",G0B099 = " & GETUBS(I, 102)
                    SQL &= ",G0B100 = " & GETUBS(I, 103)
                    ' Column 104, written as G0B101, is the amount subtracted from column 99 in
                    ' RITU01.
                    SQL &= ",G0B101 = " & GETUBS(I, 104)
                    ' Columns 105 and 106 are the second ratio's first denominator term and its
                    ' numerator.
                    SQL &= ",G0B102 = " & GETUBS(I, 105)
                    SQL &= ",G0B103 = " & GETUBS(I, 106)
                    SQL &= ",G0B104 = " & GETUBS(I, 107)
                    SQL &= ",G0B105 = " & GETUBS(I, 108)
                    SQL &= ",G0B106 = " & GETUBS(I, 109)
                    ' Column 110 is subtracted from column 105 in RITU02.
                    SQL &= ",G0B107 = " & GETUBS(I, 110)
                    ' Columns 111 and 112 are the third ratio's first denominator term and its
                    ' numerator.
                    SQL &= ",G0B108 = " & GETUBS(I, 111)
                    SQL &= ",G0B109 = " & GETUBS(I, 112)
                    SQL &= ",G0B110 = " & GETUBS(I, 113)
                    SQL &= ",G0B111 = " & GETUBS(I, 114)
                    SQL &= ",G0B112 = " & GETUBS(I, 115)
                    ' Column 116 is subtracted from column 111 in RITU03.
                    SQL &= ",G0B113 = " & GETUBS(I, 116)
                    SQL &= ",G0B114 = " & GETUBS(I, 117)
                    SQL &= ",G0B115 = " & GETUBS(I, 118)
                    SQL &= ",G0B116 = " & GETUBS(I, 119)
                    SQL &= ",G0B117 = " & GETUBS(I, 120)
                    SQL &= ",G0B118 = " & GETUBS(I, 121)
                    SQL &= ",G0B119 = " & GETUBS(I, 122)
                    SQL &= ",G0B120 = " & GETUBS(I, 123)
                    SQL &= ",G0B121 = " & GETUBS(I, 124)
                    SQL &= ",G0B122 = " & GETUBS(I, 125)
                    SQL &= ",G0B123 = " & GETUBS(I, 126)
                    SQL &= ",G0B124 = " & GETUBS(I, 127)
                    SQL &= ",G0B125 = " & GETUBS(I, 128)
                    SQL &= ",G0B126 = " & GETUBS(I, 129)
                    SQL &= ",G0B127 = " & GETUBS(I, 130)
                    SQL &= ",G0B128 = " & GETUBS(I, 131)
                    SQL &= ",G0B129 = " & GETUBS(I, 132)
                    SQL &= ",G0B130 = " & GETUBS(I, 133)
                    SQL &= ",G0B131 = " & GETUBS(I, 134)
                    SQL &= ",G0B132 = " & GETUBS(I, 135)
                    SQL &= ",G0B133 = " & GETUBS(I, 136)
                    SQL &= ",G0B134 = " & GETUBS(I, 137)
                    SQL &= ",G0B135 = " & GETUBS(I, 138)
                    SQL &= ",G0B136 = " & GETUBS(I, 139)
                    SQL &= ",G0B137 = " & GETUBS(I, 140)
                    SQL &= ",G0B138 = " & GETUBS(I, 141)
                    SQL &= ",G0B139 = " & GETUBS(I, 142)
                    SQL &= ",G0B140 = " & GETUBS(I, 143)
                    SQL &= ",G0B141 = " & GETUBS(I, 144)
                    SQL &= ",G0B142 = " & GETUBS(I, 145)
                    SQL &= ",G0B143 = " & GETUBS(I, 146)
                    SQL &= ",G0B144 = " & GETUBS(I, 147)
                    SQL &= ",G0B145 = " & GETUBS(I, 148)
                    SQL &= ",G0B146 = " & GETUBS(I, 149)
                    SQL &= ",G0B147 = " & GETUBS(I, 150)
                    SQL &= ",G0B148 = " & GETUBS(I, 151)
                    ' No G0B149 or G0B150 is written, so the offset becomes 1. G0B151 takes column
                    ' 152.
                    SQL &= ",G0B151 = " & GETUBS(I, 152)
                    SQL &= ",G0B152 = " & GETUBS(I, 153)
                    SQL &= ",G0B153 = " & GETUBS(I, 154)
                    SQL &= ",G0B154 = " & GETUBS(I, 155)
                    SQL &= ",G0B155 = " & GETUBS(I, 156)
                    SQL &= ",G0B156 = " & GETUBS(I, 157)
                    SQL &= ",G0B157 = " & GETUBS(I, 158)
                    SQL &= ",G0B158 = " & GETUBS(I, 159)
                    SQL &= ",G0B159 = " & GETUBS(I, 160)
                    SQL &= ",G0B160 = " & GETUBS(I, 161)
                    SQL &= ",G0B161 = " & GETUBS(I, 162)
                    SQL &= ",G0B162 = " & GETUBS(I, 163)
                    SQL &= ",G0B163 = " & GETUBS(I, 164)
                    ' G0B164 to G0B169 are not written, so the offset becomes -5. G0B170 takes
                    ' column 165.
                    SQL &= ",G0B170 = " & GETUBS(I, 165)
                    SQL &= ",G0B171 = " & GETUBS(I, 166)
                    SQL &= ",G0B172 = " & GETUBS(I, 167)
                    SQL &= ",G0B173 = " & GETUBS(I, 168)
                    SQL &= ",G0B174 = " & GETUBS(I, 169)
                    SQL &= ",G0B175 = " & GETUBS(I, 170)
                    SQL &= ",G0B176 = " & GETUBS(I, 171)
                    SQL &= ",G0B177 = " & GETUBS(I, 172)
                    SQL &= ",G0B178 = " & GETUBS(I, 173)
                    SQL &= ",G0B179 = " & GETUBS(I, 174)
                    SQL &= ",G0B180 = " & GETUBS(I, 175)
                    SQL &= ",G0B181 = " & GETUBS(I, 176)
                    SQL &= ",G0B182 = " & GETUBS(I, 177)
                    ' No G0B183 is written, so the offset becomes -6. G0B184 takes column 178.
                    SQL &= ",G0B184 = " & GETUBS(I, 178)
                    SQL &= ",G0B185 = " & GETUBS(I, 179)
                    SQL &= ",G0B186 = " & GETUBS(I, 180)
                    SQL &= ",G0B187 = " & GETUBS(I, 181)
                    SQL &= ",G0B188 = " & GETUBS(I, 182)
                    SQL &= ",G0B189 = " & GETUBS(I, 183)
                    SQL &= ",G0B190 = " & GETUBS(I, 184)
                    SQL &= ",G0B191 = " & GETUBS(I, 185)
                    SQL &= ",G0B192 = " & GETUBS(I, 186)
                    SQL &= ",G0B193 = " & GETUBS(I, 187)
                    SQL &= ",G0B194 = " & GETUBS(I, 188)
                    SQL &= ",G0B195 = " & GETUBS(I, 189)
                    SQL &= ",G0B196 = " & GETUBS(I, 190)
                    SQL &= ",G0B197 = " & GETUBS(I, 191)
                    SQL &= ",G0B198 = " & GETUBS(I, 192)
                    SQL &= ",G0B199 = " & GETUBS(I, 193)
                    SQL &= ",G0B200 = " & GETUBS(I, 194)
                    SQL &= ",G0B201 = " & GETUBS(I, 195)
                    SQL &= ",G0B202 = " & GETUBS(I, 196)
                    ' G0B203 and G0B204 are not written, so the offset becomes -8. G0B205 takes
                    ' column 197, and the run ends with G0B219 at column 211.
                    SQL &= ",G0B205 = " & GETUBS(I, 197)
                    SQL &= ",G0B206 = " & GETUBS(I, 198)
                    SQL &= ",G0B207 = " & GETUBS(I, 199)
                    SQL &= ",G0B208 = " & GETUBS(I, 200)
                    SQL &= ",G0B209 = " & GETUBS(I, 201)
                    SQL &= ",G0B210 = " & GETUBS(I, 202)
                    SQL &= ",G0B211 = " & GETUBS(I, 203)
                    SQL &= ",G0B212 = " & GETUBS(I, 204)
                    SQL &= ",G0B213 = " & GETUBS(I, 205)
                    SQL &= ",G0B214 = " & GETUBS(I, 206)
                    SQL &= ",G0B215 = " & GETUBS(I, 207)
                    SQL &= ",G0B216 = " & GETUBS(I, 208)
                    SQL &= ",G0B217 = " & GETUBS(I, 209)
                    SQL &= ",G0B218 = " & GETUBS(I, 210)
                    SQL &= ",G0B219 = " & GETUBS(I, 211)
                    ' The GYB columns take indices 212 to 224 in order. They run from GYB3_1 up to
                    ' GYB9_1 at column 224.
                    SQL &= ",GYB3_1 = " & GETUBS(I, 212)
                    SQL &= ",GYB3_2 = " & GETUBS(I, 213)
                    SQL &= ",GYB4_1 = " & GETUBS(I, 214)
                    SQL &= ",GYB4_2 = " & GETUBS(I, 215)
                    SQL &= ",GYB5_1 = " & GETUBS(I, 216)
                    SQL &= ",GYB5_2 = " & GETUBS(I, 217)
                    SQL &= ",GYB6_1 = " & GETUBS(I, 218)
                    SQL &= ",GYB6_2 = " & GETUBS(I, 219)
                    SQL &= ",GYB7_1 = " & GETUBS(I, 220)
                    SQL &= ",GYB7_2 = " & GETUBS(I, 221)
                    SQL &= ",GYB8_1 = " & GETUBS(I, 222)
                    SQL &= ",GYB8_2 = " & GETUBS(I, 223)
                    SQL &= ",GYB9_1 = " & GETUBS(I, 224)
                    ' HCD values 0, 888 and 999 give 0. Otherwise the denominator is column 99
                    ' minus column 104, and a zero denominator gives 0. Otherwise the ratio times
                    ' 100 is formatted with twelve integer digits and two decimals, and its
                    ' absolute value is compared with 999.99: larger values become 999.99 or
                    ' -999.99 by sign. For example, 250 over 1000 minus 200 gives 31.25, written
                    ' as 000000000031.25, while 5000 over 400 gives 1250, written as 999.99. IIf
                    ' evaluates every argument, so the divisions run even when a 0 branch is
                    ' chosen. The decimal separator comes from the current culture.
                    SQL &= ",RITU01 = " & IIf(GYO_TAISYO_FLG = 0 Or GYO_TAISYO_FLG = 888 Or GYO_TAISYO_FLG = 999, 0, IIf((GIN_KINGAKU1 - GIN_KINGAKU1_RUISEKI) = 0, 0, IIf(Math.Abs(TKIN_KINGAKU1 / (GIN_KINGAKU1 - GIN_KINGAKU1_RUISEKI) * 100).ToString("000000000000.00").ToString > 999.99, IIf(TKIN_KINGAKU1 / (GIN_KINGAKU1 - GIN_KINGAKU1_RUISEKI) < 0, -999.99, 999.99), (TKIN_KINGAKU1 / (GIN_KINGAKU1 - GIN_KINGAKU1_RUISEKI) * 100).ToString("000000000000.00"))))
                    ' Same rule as RITU01, using columns 105, 110 and 106. For example, -5000 over
                    ' 400 gives -1250 and is written as -999.99.
                    SQL &= ",RITU02 = " & IIf(GYO_TAISYO_FLG = 0 Or GYO_TAISYO_FLG = 888 Or GYO_TAISYO_FLG = 999, 0, IIf((GIN_KINGAKU2 - GIN_KINGAKU2_RUISEKI) = 0, 0, IIf(Math.Abs(TKIN_KINGAKU2 / (GIN_KINGAKU2 - GIN_KINGAKU2_RUISEKI) * 100).ToString("000000000000.00").ToString > 999.99, IIf(TKIN_KINGAKU2 / (GIN_KINGAKU2 - GIN_KINGAKU2_RUISEKI) < 0, -999.99, 999.99), (TKIN_KINGAKU2 / (GIN_KINGAKU2 - GIN_KINGAKU2_RUISEKI) * 100).ToString("000000000000.00"))))
                    ' Same rule as RITU01, using columns 111, 116 and 112.
                    SQL &= ",RITU03 = " & IIf(GYO_TAISYO_FLG = 0 Or GYO_TAISYO_FLG = 888 Or GYO_TAISYO_FLG = 999, 0, IIf((GIN_KINGAKU3 - GIN_KINGAKU3_RUISEKI) = 0, 0, IIf(Math.Abs(TKIN_KINGAKU3 / (GIN_KINGAKU3 - GIN_KINGAKU3_RUISEKI) * 100).ToString("000000000000.00").ToString > 999.99, IIf(TKIN_KINGAKU3 / (GIN_KINGAKU3 - GIN_KINGAKU3_RUISEKI) < 0, -999.99, 999.99), (TKIN_KINGAKU3 / (GIN_KINGAKU3 - GIN_KINGAKU3_RUISEKI) * 100).ToString("000000000000.00"))))
                    SQL &= " WHERE "
                    ' Matches on CHKKEY alone, so every GETUB0 row with that key receives the same
                    ' values. The result of the call below decides whether an INSERT follows.
                    SQL &= "CHKKEY = '" & GETUBS(I, 5) & "'"
                    '**
                    '* UPDATE実行
                    '**
                    If CInt(db.ExecuteSql5(SQL)) > 0 Then
                    Else
                        '**
                        '* データが存在しない場合 INSERT
                        '**
                        '**
                        '* 初期化
                        '**
                        SQL = ""
                        '**
                        '* INSERT
                        '**
                        SQL &= "Insert Into GETUB0"
                        ' The INSERT runs only when the UPDATE's result is not above zero. Its
                        ' column list pairs by position with the VALUES list, so the two must stay
                        ' in the same order.
                        SQL &= "  ("
                        ' The first nine columns are NENDO, TUKI, TCD, HCD, DIV, CHKKEY, SEL,
                        ' CDATE and FDATE, which match the first nine values in the VALUES list.
                        SQL &= "NENDO"
                        SQL &= ",TUKI"
                        SQL &= ",TCD"
                        SQL &= ",HCD"
                        SQL &= ",DIV"
                        SQL &= ",CHKKEY"
                        ' SEL is listed seventh, matching the seventh value, which is read from
                        ' column 231.
                        SQL &= ",SEL"
                        SQL &= ",CDATE"
                        SQL &= ",FDATE"
                        ' The G0B list skips the same numbers as the SET clause, so positions stay
                        ' aligned with array indices 6 to 211.
                        SQL &= ",G0B001"
                        SQL &= ",G0B002"
                        SQL &= ",G0B003"
                        SQL &= ",G0B004"
                        SQL &= ",G0B005"
                        SQL &= ",G0B006"
                        SQL &= ",G0B007"
                        SQL &= ",G0B008"
                        SQL &= ",G0B009"
                        SQL &= ",G0B010"
                        SQL &= ",G0B011"
                        SQL &= ",G0B012"
                        SQL &= ",G0B013"
                        SQL &= ",G0B014"
                        SQL &= ",G0B015"
                        SQL &= ",G0B016"
                        SQL &= ",G0B017"
                        SQL &= ",G0B018"
                        SQL &= ",G0B019"
                        SQL &= ",G0B020"
                        SQL &= ",G0B021"
                        SQL &= ",G0B022"
                        SQL &= ",G0B023"
                        SQL &= ",G0B024"
                        SQL &= ",G0B025"
                        SQL &= ",G0B026"
                        SQL &= ",G0B027"
                        SQL &= ",G0B028"
                        SQL &= ",G0B029"
                        SQL &= ",G0B030"
                        SQL &= ",G0B031"
                        SQL &= ",G0B032"
                        SQL &= ",G0B033"
                        SQL &= ",G0B034"
                        SQL &= ",G0B035"
                        SQL &= ",G0B036"
                        SQL &= ",G0B037"
                        SQL &= ",G0B038"
                        SQL &= ",G0B039"
                        SQL &= ",G0B040"
                        SQL &= ",G0B041"
                        SQL &= ",G0B042"
                        SQL &= ",G0B043"
                        SQL &= ",G0B044"
                        SQL &= ",G0B045"
                        SQL &= ",G0B046"
                        SQL &= ",G0B047"
                        SQL &= ",G0B048"
                        SQL &= ",G0B049"
                        ' G0B051 follows G0B049 directly, which is the same gap as in the SET
                        ' clause.
                        SQL &= ",G0B051"
                        SQL &= ",G0B052"
                        SQL &= ",G0B053"
                        SQL &= ",G0B054"
                        SQL &= ",G0B055"
                        SQL &= ",G0B056"
                        SQL &= ",G0B057"
                        SQL &= ",G0B058"
                        SQL &= ",G0B059"
                        SQL &= ",G0B060"
                        SQL &= ",G0B061"
                        SQL &= ",G0B062"
                        SQL &= ",G0B063"
                        SQL &= ",G0B064"
                        SQL &= ",G0B065"
                        SQL &= ",G0B066"
                        SQL &= ",G0B067"
                        SQL &= ",G0B068"
                        SQL &= ",G0B069"
                        SQL &= ",G0B070"
                        SQL &= ",G0B071"
                        SQL &= ",G0B072"
                        SQL &= ",G0B073"
                        SQL &= ",G0B074"
                        SQL &= ",G0B075"
                        ' G0B077 follows G0B075, matching the SET clause.
                        SQL &= ",G0B077"
                        SQL &= ",G0B078"
                        SQL &= ",G0B079"
                        SQL &= ",G0B080"
                        SQL &= ",G0B081"
                        SQL &= ",G0B082"
                        SQL &= ",G0B083"
                        SQL &= ",G0B084"
                        SQL &= ",G0B085"
                        SQL &= ",G0B086"
                        SQL &= ",G0B087"
                        SQL &= ",G0B088"
                        SQL &= ",G0B089"
                        SQL &= ",G0B090"
                        SQL &= ",G0B091"
                        SQL &= ",G0B092"
                        SQL &= ",G0B093"
                        SQL &= ",G0B094"
                        SQL &= ",G0B095"
                        SQL &= ",G0B096"
                        SQL &= ",G0B097"
                        SQL &= ",G0B098"
                        SQL &= ",G0B099"
                        SQL &= ",G0B100"
                        SQL &= ",G0B101"
                        SQL &= ",G0B102"
                        SQL &= ",G0B103"
                        SQL &= ",G0B104"
                        SQL &= ",G0B105"
                        SQL &= ",G0B106"
                        SQL &= ",G0B107"
                        SQL &= ",G0B108"
                        SQL &= ",G0B109"
                        SQL &= ",G0B110"
                        SQL &= ",G0B111"
                        SQL &= ",G0B112"
                        SQL &= ",G0B113"
                        SQL &= ",G0B114"
                        SQL &= ",G0B115"
                        SQL &= ",G0B116"
                        SQL &= ",G0B117"
                        SQL &= ",G0B118"
                        SQL &= ",G0B119"
                        SQL &= ",G0B120"
                        SQL &= ",G0B121"
                        SQL &= ",G0B122"
                        SQL &= ",G0B123"
                        SQL &= ",G0B124"
                        SQL &= ",G0B125"
                        SQL &= ",G0B126"
                        SQL &= ",G0B127"
                        SQL &= ",G0B128"
                        SQL &= ",G0B129"
                        SQL &= ",G0B130"
                        SQL &= ",G0B131"
                        SQL &= ",G0B132"
                        SQL &= ",G0B133"
                        SQL &= ",G0B134"
                        SQL &= ",G0B135"
                        SQL &= ",G0B136"
                        SQL &= ",G0B137"
                        SQL &= ",G0B138"
                        SQL &= ",G0B139"
                        SQL &= ",G0B140"
                        SQL &= ",G0B141"
                        SQL &= ",G0B142"
                        SQL &= ",G0B143"
                        SQL &= ",G0B144"
                        SQL &= ",G0B145"
                        SQL &= ",G0B146"
                        SQL &= ",G0B147"
                        SQL &= ",G0B148"
                        ' G0B151 follows G0B148, matching the SET clause.
                        SQL &= ",G0B151"
                        SQL &= ",G0B152"
                        SQL &= ",G0B153"
                        SQL &= ",G0B154"
                        SQL &= ",G0B155"
                        SQL &= ",G0B156"
                        SQL &= ",G0B157"
                        SQL &= ",G0B158"
                        SQL &= ",G0B159"
                        SQL &= ",G0B160"
                        SQL &= ",G0B161"
                        SQL &= ",G0B162"
                        SQL &= ",G0B163"
                        ' G0B170 follows G0B163, matching the SET clause.
                        SQL &= ",G0B170"
                        SQL &= ",G0B171"
                        SQL &= ",G0B172"
                        SQL &= ",G0B173"
                        SQL &= ",G0B174"
                        SQL &= ",G0B175"
                        SQL &= ",G0B176"
                        SQL &= ",G0B177"
                        SQL &= ",G0B178"
                        SQL &= ",G0B179"
                        SQL &= ",G0B180"
                        SQL &= ",G0B181"
                        SQL &= ",G0B182"
                        ' G0B184 follows G0B182, matching the SET clause.
                        SQL &= ",G0B184"
                        SQL &= ",G0B185"
                        SQL &= ",G0B186"
                        SQL &= ",G0B187"
                        SQL &= ",G0B188"
                        SQL &= ",G0B189"
                        SQL &= ",G0B190"
                        SQL &= ",G0B191"
                        SQL &= ",G0B192"
                        SQL &= ",G0B193"
                        SQL &= ",G0B194"
                        SQL &= ",G0B195"
                        SQL &= ",G0B196"
                        SQL &= ",G0B197"
                        SQL &= ",G0B198"
                        SQL &= ",G0B199"
                        SQL &= ",G0B200"
                        SQL &= ",G0B201"
                        SQL &= ",G0B202"
                        ' G0B205 follows G0B202, matching the SET clause.
                        SQL &= ",G0B205"
                        SQL &= ",G0B206"
                        SQL &= ",G0B207"
                        SQL &= ",G0B208"
                        SQL &= ",G0B209"
                        SQL &= ",G0B210"
                        SQL &= ",G0B211"
                        SQL &= ",G0B212"
                        SQL &= ",G0B213"
                        SQL &= ",G0B214"
                        SQL &= ",G0B215"
                        SQL &= ",G0B216"
                        SQL &= ",G0B217"
                        SQL &= ",G0B218"
                        SQL &= ",G0B219"
                        ' The GYB columns pair with array indices 212 to 224.
                        SQL &= ",GYB3_1"
                        SQL &= ",GYB3_2"
                        SQL &= ",GYB4_1"
                        SQL &= ",GYB4_2"
                        SQL &= ",GYB5_1"
                        SQL &= ",GYB5_2"
                        SQL &= ",GYB6_1"
                        SQL &= ",GYB6_2"
                        SQL &= ",GYB7_1"
                        SQL &= ",GYB7_2"
                        SQL &= ",GYB8_1"
                        SQL &= ",GYB8_2"
                        SQL &= ",GYB9_1"
                        ' The three RITU columns come last and pair with the three computed values
                        ' at the end of the VALUES list.
                        SQL &= ",RITU01"
                        SQL &= ",RITU02"
                        SQL &= ",RITU03"
                        ' From here the values are appended in the same order as the column list
                        ' above.
                        SQL &= ") Values  ("
                        ' Same blank-or-"0" null rule as in the UPDATE, so both paths store
                        ' identical NENDO values.
                        SQL &= If(GETUBS(I, 0).Trim = "" Or GETUBS(I, 0).Trim = "0", "null", "'" & GETUBS(I, 0) & "'")
                        SQL &= "," & If(GETUBS(I, 1).Trim = "" Or GETUBS(I, 1).Trim = "0", "null", "'" & GETUBS(I, 1) & "'")
                        ' Numeric values are written without quotes, as in the UPDATE. An empty
                        ' entry would leave two adjacent commas and the statement would fail.
                        SQL &= "," & GETUBS(I, 2)
                        SQL &= "," & GETUBS(I, 3)
                        SQL &= "," & GETUBS(I, 4)
                        ' CHKKEY is quoted, so the inserted row can be found by the next UPDATE's
                        ' WHERE clause.
                        SQL &= ", '" & GETUBS(I, 5) & "'"
                        ' Column 231 fills the seventh position, SEL, rather than following the
                        ' index order.
                        SQL &= "," & GETUBS(I, 231)
                        ' CDATE and FDATE follow the same null rule as in the UPDATE.
                        SQL &= "," & If(GETUBS(I, 232).Trim = "" Or GETUBS(I, 232).Trim = "0", "null", "'" & GETUBS(I, 232) & "'")
                        SQL &= "," & If(GETUBS(I, 233).Trim = "" Or GETUBS(I, 233).Trim = "0", "null", "'" & GETUBS(I, 233) & "'")
                        ' Array indices 6 onward are appended in index order. The column list
                        ' above decides which G0B column each one lands in.
                        SQL &= "," & GETUBS(I, 6)
                        SQL &= "," & GETUBS(I, 7)
                        SQL &= "," & GETUBS(I, 8)
                        SQL &= "," & GETUBS(I, 9)
                        SQL &= "," & GETUBS(I, 10)
                        SQL &= "," & GETUBS(I, 11)
                        SQL &= "," & GETUBS(I, 12)
                        SQL &= "," & GETUBS(I, 13)
                        SQL &= "," & GETUBS(I, 14)
                        SQL &= "," & GETUBS(I, 15)
                        SQL &= "," & GETUBS(I, 16)
                        SQL &= "," & GETUBS(I, 17)
                        SQL &= "," & GETUBS(I, 18)
                        SQL &= "," & GETUBS(I, 19)
                        SQL &= "," & GETUBS(I, 20)
                        SQL &= "," & GETUBS(I, 21)
                        SQL &= "," & GETUBS(I, 22)
                        SQL &= "," & GETUBS(I, 23)
                        SQL &= "," & GETUBS(I, 24)
                        SQL &= "," & GETUBS(I, 25)
                        SQL &= "," & GETUBS(I, 26)
                        SQL &= "," & GETUBS(I, 27)
                        SQL &= "," & GETUBS(I, 28)
                        SQL &= "," & GETUBS(I, 29)
                        SQL &= "," & GETUBS(I, 30)
                        SQL &= "," & GETUBS(I, 31)
                        SQL &= "," & GETUBS(I, 32)
                        SQL &= "," & GETUBS(I, 33)
                        SQL &= "," & GETUBS(I, 34)
                        SQL &= "," & GETUBS(I, 35)
                        SQL &= "," & GETUBS(I, 36)
                        SQL &= "," & GETUBS(I, 37)
                        SQL &= "," & GETUBS(I, 38)
                        SQL &= "," & GETUBS(I, 39)
                        SQL &= "," & GETUBS(I, 40)
                        SQL &= "," & GETUBS(I, 41)
                        SQL &= "," & GETUBS(I, 42)
                        SQL &= "," & GETUBS(I, 43)
                        SQL &= "," & GETUBS(I, 44)
                        SQL &= "," & GETUBS(I, 45)
                        SQL &= "," & GETUBS(I, 46)
                        SQL &= "," & GETUBS(I, 47)
                        SQL &= "," & GETUBS(I, 48)
                        SQL &= "," & GETUBS(I, 49)
                        SQL &= "," & GETUBS(I, 50)
                        SQL &= "," & GETUBS(I, 51)
                        SQL &= "," & GETUBS(I, 52)
                        SQL &= "," & GETUBS(I, 53)
                        SQL &= "," & GETUBS(I, 54)
                        ' Column 55 lands in G0B051, matching the UPDATE.
                        SQL &= "," & GETUBS(I, 55)
                        SQL &= "," & GETUBS(I, 56)
                        SQL &= "," & GETUBS(I, 57)
                        SQL &= "," & GETUBS(I, 58)
                        SQL &= "," & GETUBS(I, 59)
                        SQL &= "," & GETUBS(I, 60)
                        SQL &= "," & GETUBS(I, 61)
                        SQL &= "," & GETUBS(I, 62)
                        SQL &= "," & GETUBS(I, 63)
                        SQL &= "," & GETUBS(I, 64)
                        SQL &= "," & GETUBS(I, 65)
                        SQL &= "," & GETUBS(I, 66)
                        SQL &= "," & GETUBS(I, 67)
                        SQL &= "," & GETUBS(I, 68)
                        SQL &= "," & GETUBS(I, 69)
                        SQL &= "," & GETUBS(I, 70)
                        SQL &= "," & GETUBS(I, 71)
                        SQL &= "," & GETUBS(I, 72)
                        SQL &= "," & GETUBS(I, 73)
                        SQL &= "," & GETUBS(I, 74)
                        SQL &= "," & GETUBS(I, 75)
                        SQL &= "," & GETUBS(I, 76)
                        SQL &= "," & GETUBS(I, 77)
                        SQL &= "," & GETUBS(I, 78)
                        SQL &= "," & GETUBS(I, 79)
                        ' Column 80 lands in G0B077.
                        SQL &= "," & GETUBS(I, 80)
                        SQL &= "," & GETUBS(I, 81)
                        SQL &= "," & GETUBS(I, 82)
                        SQL &= "," & GETUBS(I, 83)
                        SQL &= "," & GETUBS(I, 84)
                        SQL &= "," & GETUBS(I, 85)
                        SQL &= "," & GETUBS(I, 86)
                        SQL &= "," & GETUBS(I, 87)
                        SQL &= "," & GETUBS(I, 88)
                        SQL &= "," & GETUBS(I, 89)
                        SQL &= "," & GETUBS(I, 90)
                        SQL &= "," & GETUBS(I, 91)
                        SQL &= "," & GETUBS(I, 92)
                        SQL &= "," & GETUBS(I, 93)
                        SQL &= "," & GETUBS(I, 94)
                        SQL &= "," & GETUBS(I, 95)
                        SQL &= "," & GETUBS(I, 96)
                        SQL &= "," & GETUBS(I, 97)
                        SQL &= "," & GETUBS(I, 98)
                        ' Columns 99 and 100 land in G0B096 and G0B097, the same values that feed
                        ' RITU01.
                        SQL &= "," & GETUBS(I, 99)
                        SQL &= "," & GETUBS(I, 100)
                        SQL &= "," & GETUBS(I, 101)
                        SQL &= "," & GETUBS(I, 102)
                        SQL &= "," & GETUBS(I, 103)
                        SQL &= "," & GETUBS(I, 104)
                        SQL &= "," & GETUBS(I, 105)
                        SQL &= "," & GETUBS(I, 106)
                        SQL &= "," & GETUBS(I, 107)
                        SQL &= "," & GETUBS(I, 108)
                        SQL &= "," & GETUBS(I, 109)
                        SQL &= "," & GETUBS(I, 110)
                        SQL &= "," & GETUBS(I, 111)
                        SQL &= "," & GETUBS(I, 112)
                        SQL &= "," & GETUBS(I, 113)
                        SQL &= "," & GETUBS(I, 114)
                        SQL &= "," & GETUBS(I, 115)
                        SQL &= "," & GETUBS(I, 116)
                        SQL &= "," & GETUBS(I, 117)
                        SQL &= "," & GETUBS(I, 118)
                        SQL &= "," & GETUBS(I, 119)
                        SQL &= "," & GETUBS(I, 120)
                        SQL &= "," & GETUBS(I, 121)
                        SQL &= "," & GETUBS(I, 122)
                        SQL &= "," & GETUBS(I, 123)
                        SQL &= "," & GETUBS(I, 124)
                        SQL &= "," & GETUBS(I, 125)
                        SQL &= "," & GETUBS(I, 126)
                        SQL &= "," & GETUBS(I, 127)
                        SQL &= "," & GETUBS(I, 128)
                        SQL &= "," & GETUBS(I, 129)
                        SQL &= "," & GETUBS(I, 130)
                        SQL &= "," & GETUBS(I, 131)
                        SQL &= "," & GETUBS(I, 132)
                        SQL &= "," & GETUBS(I, 133)
                        SQL &= "," & GETUBS(I, 134)
                        SQL &= "," & GETUBS(I, 135)
                        SQL &= "," & GETUBS(I, 136)
                        SQL &= "," & GETUBS(I, 137)
                        SQL &= "," & GETUBS(I, 138)
                        SQL &= "," & GETUBS(I, 139)
                        SQL &= "," & GETUBS(I, 140)
                        SQL &= "," & GETUBS(I, 141)
                        SQL &= "," & GETUBS(I, 142)
                        SQL &= "," & GETUBS(I, 143)
                        SQL &= "," & GETUBS(I, 144)
                        SQL &= "," & GETUBS(I, 145)
                        SQL &= "," & GETUBS(I, 146)
                        SQL &= "," & GETUBS(I, 147)
                        SQL &= "," & GETUBS(I, 148)
                        SQL &= "," & GETUBS(I, 149)
                        SQL &= "," & GETUBS(I, 150)
                        SQL &= "," & GETUBS(I, 151)
                        ' Column 152 lands in G0B151.
                        SQL &= "," & GETUBS(I, 152)
                        SQL &= "," & GETUBS(I, 153)
                        SQL &= "," & GETUBS(I, 154)
                        SQL &= "," & GETUBS(I, 155)
                        SQL &= "," & GETUBS(I, 156)
                        SQL &= "," & GETUBS(I, 157)
                        SQL &= "," & GETUBS(I, 158)
                        SQL &= "," & GETUBS(I, 159)
                        SQL &= "," & GETUBS(I, 160)
                        SQL &= "," & GETUBS(I, 161)
                        SQL &= "," & GETUBS(I, 162)
                        SQL &= "," & GETUBS(I, 163)
                        SQL &= "," & GETUBS(I, 164)
                        ' Column 165 lands in G0B170.
                        SQL &= "," & GETUBS(I, 165)
                        SQL &= "," & GETUBS(I, 166)
                        SQL &= "," & GETUBS(I, 167)
                        SQL &= "," & GETUBS(I, 168)
                        SQL &= "," & GETUBS(I, 169)
                        SQL &= "," & GETUBS(I, 170)
                        SQL &= "," & GETUBS(I, 171)
                        SQL &= "," & GETUBS(I, 172)
                        SQL &= "," & GETUBS(I, 173)
                        SQL &= "," & GETUBS(I, 174)
                        SQL &= "," & GETUBS(I, 175)
                        SQL &= "," & GETUBS(I, 176)
                        SQL &= "," & GETUBS(I, 177)
                        ' Column 178 lands in G0B184.
                        SQL &= "," & GETUBS(I, 178)
                        SQL &= "," & GETUBS(I, 179)
                        SQL &= "," & GETUBS(I, 180)
                        SQL &= "," & GETUBS(I, 181)
                        SQL &= "," & GETUBS(I, 182)
                        SQL &= "," & GETUBS(I, 183)
                        SQL &= "," & GETUBS(I, 184)
                        SQL &= "," & GETUBS(I, 185)
                        SQL &= "," & GETUBS(I, 186)
                        SQL &= "," & GETUBS(I, 187)
                        SQL &= "," & GETUBS(I, 188)
                        SQL &= "," & GETUBS(I, 189)
                        SQL &= "," & GETUBS(I, 190)
                        SQL &= "," & GETUBS(I, 191)
                        SQL &= "," & GETUBS(I, 192)
                        SQL &= "," & GETUBS(I, 193)
                        SQL &= "," & GETUBS(I, 194)
                        SQL &= "," & GETUBS(I, 195)
                        SQL &= "," & GETUBS(I, 196)
                        ' Column 197 lands in G0B205.
                        SQL &= "," & GETUBS(I, 197)
                        SQL &= "," & GETUBS(I, 198)
                        SQL &= "," & GETUBS(I, 199)
                        SQL &= "," & GETUBS(I, 200)
                        SQL &= "," & GETUBS(I, 201)
                        SQL &= "," & GETUBS(I, 202)
                        SQL &= "," & GETUBS(I, 203)
                        SQL &= "," & GETUBS(I, 204)
                        SQL &= "," & GETUBS(I, 205)
                        SQL &= "," & GETUBS(I, 206)
                        SQL &= "," & GETUBS(I, 207)
                        SQL &= "," & GETUBS(I, 208)
                        SQL &= "," & GETUBS(I, 209)
                        SQL &= "," & GETUBS(I, 210)
                        SQL &= "," & GETUBS(I, 211)
                        ' Column 212 lands in GYB3_1, the first GYB column.
                        SQL &= "," & GETUBS(I, 212)
                        SQL &= "," & GETUBS(I, 213)
                        SQL &= "," & GETUBS(I, 214)
                        SQL &= "," & GETUBS(I, 215)
                        SQL &= "," & GETUBS(I, 216)
                        SQL &= "," & GETUBS(I, 217)
                        SQL &= "," & GETUBS(I, 218)
                        SQL &= "," & GETUBS(I, 219)
                        SQL &= "," & GETUBS(I, 220)
                        SQL &= "," & GETUBS(I, 221)
                        SQL &= "," & GETUBS(I, 222)
                        SQL &= "," & GETUBS(I, 223)
                        ' Column 224 lands in GYB9_1, the last array-sourced value before the
                        ' computed ratios.
                        SQL &= "," & GETUBS(I, 224)
                        ' Must stay identical to the RITU01 expression in the UPDATE. Otherwise a
                        ' row would get different ratios depending on whether it was updated or
                        ' inserted.
                        SQL &= "," & IIf(GYO_TAISYO_FLG = 0 Or GYO_TAISYO_FLG = 888 Or GYO_TAISYO_FLG = 999, 0, IIf((GIN_KINGAKU1 - GIN_KINGAKU1_RUISEKI) = 0, 0, IIf(Math.Abs(TKIN_KINGAKU1 / (GIN_KINGAKU1 - GIN_KINGAKU1_RUISEKI) * 100).ToString("000000000000.00").ToString > 999.99, IIf(TKIN_KINGAKU1 / (GIN_KINGAKU1 - GIN_KINGAKU1_RUISEKI) < 0, -999.99, 999.99), (TKIN_KINGAKU1 / (GIN_KINGAKU1 - GIN_KINGAKU1_RUISEKI) * 100).ToString("000000000000.00"))))
                        ' Same as the RITU02 expression in the UPDATE.
                        SQL &= "," & IIf(GYO_TAISYO_FLG = 0 Or GYO_TAISYO_FLG = 888 Or GYO_TAISYO_FLG = 999, 0, IIf((GIN_KINGAKU2 - GIN_KINGAKU2_RUISEKI) = 0, 0, IIf(Math.Abs(TKIN_KINGAKU2 / (GIN_KINGAKU2 - GIN_KINGAKU2_RUISEKI) * 100).ToString("000000000000.00").ToString > 999.99, IIf(TKIN_KINGAKU2 / (GIN_KINGAKU2 - GIN_KINGAKU2_RUISEKI) < 0, -999.99, 999.99), (TKIN_KINGAKU2 / (GIN_KINGAKU2 - GIN_KINGAKU2_RUISEKI) * 100).ToString("000000000000.00"))))
                        ' Same as the RITU03 expression in the UPDATE.
                        SQL &= "," & IIf(GYO_TAISYO_FLG = 0 Or GYO_TAISYO_FLG = 888 Or GYO_TAISYO_FLG = 999, 0, IIf((GIN_KINGAKU3 - GIN_KINGAKU3_RUISEKI) = 0, 0, IIf(Math.Abs(TKIN_KINGAKU3 / (GIN_KINGAKU3 - GIN_KINGAKU3_RUISEKI) * 100).ToString("000000000000.00").ToString > 999.99, IIf(TKIN_KINGAKU3 / (GIN_KINGAKU3 - GIN_KINGAKU3_RUISEKI) < 0, -999.99, 999.99), (TKIN_KINGAKU3 / (GIN_KINGAKU3 - GIN_KINGAKU3_RUISEKI) * 100).ToString("000000000000.00"))))
                        ' The INSERT's result is not checked. A failure shows only as an exception
                        ' from ExecuteSql5.
                        SQL &= ")"
                        '**
                        '* INSERT実行
                        '**
                        db.ExecuteSql5(SQL)
                    End If
                End If
            Next
        Catch ex As Exception
            ' Adds the method name in front of the message and keeps the original exception as the
            ' inner exception. Rows written before the failure remain.
            Throw New Exception("DGBSIB0 " & ex.Message, ex)
        End Try
        ' Reached only after the loop ends normally or exits at the empty row, so True means no
        ' statement threw. It does not mean any row was written.
        DGBSIB0 = True
    End Function

End Class
End Namespace
