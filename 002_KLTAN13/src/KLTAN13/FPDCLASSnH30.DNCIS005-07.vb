' Builds two tables from rows of the shared SRTWK array whose column 4 is "C " and whose column 5
' holds a two-digit code, keeping only rows for which DSPFLG returns true. DNCIS005 re-creates
' NENCS5 with one row for each code-01 row whose date falls in the range. Each such row gets key
' columns, a stamp of today's date and "0" in columns 6 through 112. DNCIS01 through DNCIS07 each
' take the rows for their own code, 01 to 07, whose month falls in the range. Each finds a NENCS
' row through HYOU_SEARCH_FPD, keyed on NENDO, TCD, HCD and TUKI, and copies numbers from SRTWK
' columns 13 to 27 into its own block of NENCS columns: 6–20, 21–35, 36–50, 51–65, 66–76, 77–91
' and 92–105. All of them walk rows 0 to inBufCnt1, and each one either returns True or throws an
' exception whose message starts with its own name.
Option Strict Off
Imports System.Data.OleDb
Namespace KLTAN13
Partial Public Class FPDCLASSnH30
    '
    '2018/12/11
    '
    '
    '
    Public Function DNCIS005(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        '
        Dim PGID As String = "C "                           '
        ' Code 01 is the same code DNCIS01 filters on, so both walk the same set of SRTWK rows,
        ' though their date tests differ.
        Dim SOC As String = "01"                            '
        ' Counts accepted rows only, so NENCS5 rows are packed from 0 in SRTWK order and i ends as
        ' the number written; rows from i up to inBufCnt1 keep the Nothing left by the ReDim.
        Dim i As Integer = 0
        '
        '
        ReDim NENCS5(inBufCnt1, 260) ' 0 TO 距離計
        '
        DNCIS005 = False
        ' Holds column 29 as a DateTime so its year can be formatted into the key in column 5.
        Dim dtime As DateTime
        ' A bad date or number in any matched row stops the loop here; rows already written stay
        ' in NENCS5.
        Try
            ' Runs from 0 to inBufCnt1 inclusive, the same bound the ReDim used, so NENCS5 has
            ' room even when every row matches. The first three tests short-circuit through
            ' AndAlso, so column 29 and both bounds are parsed only for rows that pass them; bad
            ' bounds throw only once such a row exists.
            For sx = 0 To inBufCnt1                         '
                ' Column 29 and both bounds are parsed and compared as dates, both ends
                ' inclusive.
                If PGID = SRTWK(sx, 4) AndAlso SOC = SRTWK(sx, 5) AndAlso (DSPFLG(SRTWK, sx)) AndAlso (DateTime.Parse(SRTWK(sx, 29)) >= DateTime.Parse(g開始年度) And DateTime.Parse(SRTWK(sx, 29)) <= DateTime.Parse(g終了年度)) Then
                    ' The assignment from a string relies on Option Strict Off and the current
                    ' culture. Example: column 29 "2018/04/01", column 2 "1" and column 3 "5" give
                    ' column 2 "01" and column 3 "005". The column 5 key becomes "2018" & "000000"
                    ' & "1" & "5" & "00" = "20180000001500", because the key uses columns 2 and 3
                    ' as they stand.
                    dtime = SRTWK(sx, 29)
                    '00:レコードX
                    NENCS5(i, 0) = SRTWK(sx, 29)
                    '01:営業所Space
                    NENCS5(i, 1) = ""
                    '02:オフィス
                    NENCS5(i, 2) = Integer.Parse(SRTWK(sx, 2)).ToString("00").ToString
                    '03:年度月
                    NENCS5(i, 3) = Integer.Parse(SRTWK(sx, 3)).ToString("000").ToString
                    '05:レコードキー４
                    NENCS5(i, 5) = dtime.ToString("yyyy").ToString & "000000" & SRTWK(sx, 2) & SRTWK(sx, 3) & "00"       '1+2+3+4
                    ' Columns 4 and 112 are fixed at "0" for every row written here.
                    NENCS5(i, 4) = "0"
                    NENCS5(i, 112) = "0"
                    ' Column 113 records the run day, turned into text with the current culture's
                    ' short date form, so reruns on other days or machines give different text.
                    ' Column 114 below puts "20" before the trimmed column 7, so "19" becomes
                    ' "2019", and stays empty when column 7 is blank.
                    NENCS5(i, 113) = CType(Date.Today, String)
                    '114:明確台数
                    NENCS5(i, 114) = IIf(SRTWK(sx, 7).Trim <> "", "20" & SRTWK(sx, 7).Trim, "")       '運行状況
                    ' Columns 6 to 111 are each set to "0", so no cell from 0 to 114 of a matched
                    ' row is left Nothing. Columns 6 to 105 are the same positions DNCIS01 through
                    ' DNCIS07 fill in NENCS.
                    NENCS5(i, 6) = "0"
                    NENCS5(i, 7) = "0"
                    NENCS5(i, 8) = "0"
                    NENCS5(i, 9) = "0"
                    NENCS5(i, 10) = "0"
                    NENCS5(i, 11) = "0"
                    NENCS5(i, 12) = "0"
                    NENCS5(i, 13) = "0"
                    NENCS5(i, 14) = "0"
                    NENCS5(i, 15) = "0"
                    NENCS5(i, 16) = "0"
                    NENCS5(i, 17) = "0"
                    NENCS5(i, 18) = "0"
                    NENCS5(i, 19) = "0"
                    NENCS5(i, 20) = "0"
                    NENCS5(i, 21) = "0"
                    NENCS5(i, 22) = "0"
                    NENCS5(i, 23) = "0"
                    NENCS5(i, 24) = "0"
                    NENCS5(i, 25) = "0"
                    NENCS5(i, 26) = "0"
                    NENCS5(i, 27) = "0"
                    NENCS5(i, 28) = "0"
                    NENCS5(i, 29) = "0"
                    NENCS5(i, 30) = "0"
                    NENCS5(i, 31) = "0"
                    NENCS5(i, 32) = "0"
                    NENCS5(i, 33) = "0"
                    NENCS5(i, 34) = "0"
                    NENCS5(i, 35) = "0"
                    NENCS5(i, 36) = "0"
                    NENCS5(i, 37) = "0"
                    NENCS5(i, 38) = "0"
                    NENCS5(i, 39) = "0"
                    NENCS5(i, 40) = "0"
                    NENCS5(i, 41) = "0"
                    NENCS5(i, 42) = "0"
                    NENCS5(i, 43) = "0"
                    NENCS5(i, 44) = "0"
                    NENCS5(i, 45) = "0"
                    NENCS5(i, 46) = "0"
                    NENCS5(i, 47) = "0"
                    NENCS5(i, 48) = "0"
                    NENCS5(i, 49) = "0"
                    NENCS5(i, 50) = "0"
                    NENCS5(i, 51) = "0"
                    NENCS5(i, 52) = "0"
                    NENCS5(i, 53) = "0"
                    NENCS5(i, 54) = "0"
                    NENCS5(i, 55) = "0"
                    NENCS5(i, 56) = "0"
                    NENCS5(i, 57) = "0"
                    NENCS5(i, 58) = "0"
                    NENCS5(i, 59) = "0"
                    NENCS5(i, 60) = "0"
                    NENCS5(i, 61) = "0"
                    NENCS5(i, 62) = "0"
                    NENCS5(i, 63) = "0"
                    NENCS5(i, 64) = "0"
                    NENCS5(i, 65) = "0"
                    NENCS5(i, 66) = "0"
                    NENCS5(i, 67) = "0"
                    NENCS5(i, 68) = "0"
                    NENCS5(i, 69) = "0"
                    NENCS5(i, 70) = "0"
                    NENCS5(i, 71) = "0"
                    NENCS5(i, 72) = "0"
                    NENCS5(i, 73) = "0"
                    NENCS5(i, 74) = "0"
                    NENCS5(i, 75) = "0"
                    NENCS5(i, 76) = "0"
                    NENCS5(i, 77) = "0"
                    NENCS5(i, 78) = "0"
                    NENCS5(i, 79) = "0"
                    NENCS5(i, 80) = "0"
                    NENCS5(i, 81) = "0"
                    NENCS5(i, 82) = "0"
                    NENCS5(i, 83) = "0"
                    NENCS5(i, 84) = "0"
                    NENCS5(i, 85) = "0"
                    NENCS5(i, 86) = "0"
                    NENCS5(i, 87) = "0"
                    NENCS5(i, 88) = "0"
                    NENCS5(i, 89) = "0"
                    NENCS5(i, 90) = "0"
                    NENCS5(i, 91) = "0"
                    NENCS5(i, 92) = "0"
                    NENCS5(i, 93) = "0"
                    NENCS5(i, 94) = "0"
                    NENCS5(i, 95) = "0"
                    NENCS5(i, 96) = "0"
                    NENCS5(i, 97) = "0"
                    NENCS5(i, 98) = "0"
                    NENCS5(i, 99) = "0"
                    NENCS5(i, 100) = "0"
                    NENCS5(i, 101) = "0"
                    NENCS5(i, 102) = "0"
                    NENCS5(i, 103) = "0"
                    NENCS5(i, 104) = "0"
                    NENCS5(i, 105) = "0"
                    NENCS5(i, 106) = "0"
                    NENCS5(i, 107) = "0"
                    NENCS5(i, 108) = "0"
                    NENCS5(i, 109) = "0"
                    NENCS5(i, 110) = "0"
                    ' Columns 115 to 260 are never assigned and keep the Nothing left by the
                    ' ReDim.
                    NENCS5(i, 111) = "0"
                    '
                    i += 1
                End If
            Next
        Catch ex As Exception
            ' Puts the method name in front of the message and keeps the original as the inner
            ' exception; NENCS5 keeps whatever rows were written before the failure.
            Throw New Exception("DNCIS005 " & ex.Message, ex)
        End Try
        ' Reached only when the loop finishes, so callers get True or an exception; the False set
        ' before the loop is never returned.
        DNCIS005 = True
        Exit Function
    End Function
    ''' <summary>
    ''' Copies code-01 rows into NENCS columns 6 to 20, taking SRTWK columns 13 to 27 one to one.
    ''' Unlike DNCIS005, the range test compares year-months rather than full dates, and the target
    ''' row comes from HYOU_SEARCH_FPD instead of a running counter. Columns 7 to 11 are padded to
    ''' 13 digits and the rest to 12, so 5 becomes "0000000000005" or "000000000005".
    ''' </summary>
    Public Function DNCIS01(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        '
        Dim PGID As String = "C "                           '
        Dim SOC As String = "01"                            '
        ' Each lookup overwrites i before it is used, so the initial 0 never serves as a row
        ' index.
        Dim i As Integer = 0
        '
        '
        Dim MYKEY(3) As String
        ' These names go to HYOU_SEARCH_FPD as the lookup key; every DNCIS0n method here passes
        ' the same four names in the same order.
        MYKEY(0) = "NENDO"
        MYKEY(1) = "TCD"
        MYKEY(2) = "HCD"
        MYKEY(3) = "TUKI"
        '
        DNCIS01 = False
        Try
            ' Scans every SRTWK row, so several rows with this code can resolve to the same NENCS
            ' row.
            For ix = 0 To inBufCnt1                         '
                ' Program, code and DSPFLG are checked first with AndAlso, so column 29 is parsed
                ' only for rows that pass all three.
                If PGID = SRTWK(ix, 4) AndAlso SOC = SRTWK(ix, 5) AndAlso (DSPFLG(SRTWK, ix)) Then
                    ' An inclusive month-level test on yyyyMM text, which sorts like the dates for
                    ' four-digit years. Example: with start "2018/04/15" and end "2019/03/10", a
                    ' row dated "2018/04/01" gives "201804", which is not below "201804", so it is
                    ' kept, though DNCIS005 would drop it for falling before the 15th. A row dated
                    ' "2019/03/31" is kept too.
                    If Not (DateTime.Parse(SRTWK(ix, 29)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年度).ToString("yyyyMM").ToString Or DateTime.Parse(SRTWK(ix, 29)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年度).ToString("yyyyMM").ToString) Then
                        'SEARCH
                        i = HYOU_SEARCH_FPD("SRTWK", ix, "NENCS", MYKEY)
                        '
                        '60 <= :  実働h
                        NENCS(i, 6) = Long.Parse(SRTWK(ix, 13)).ToString("000000000000")
                        '
                        '61 <= :  実働分
                        NENCS(i, 7) = Long.Parse(SRTWK(ix, 14)).ToString("0000000000000").ToString
                        '
                        '62 <= :  休息h
                        NENCS(i, 8) = Long.Parse(SRTWK(ix, 15)).ToString("0000000000000").ToString
                        '
                        '63 <= :  休息分
                        NENCS(i, 9) = Long.Parse(SRTWK(ix, 16)).ToString("0000000000000").ToString
                        '
                        '64 <= :  残業h
                        NENCS(i, 10) = Long.Parse(SRTWK(ix, 17)).ToString("0000000000000").ToString
                        '
                        '65 <= :  残業分
                        NENCS(i, 11) = Long.Parse(SRTWK(ix, 18)).ToString("0000000000000").ToString
                        '
                        '89 <= : 年間所定時間
                        '
                        '84 <= : 年間休前日数
                        NENCS(i, 12) = Long.Parse(SRTWK(ix, 19)).ToString("000000000000")
                        '
                        '85 <= :   　    h
                        NENCS(i, 13) = Long.Parse(SRTWK(ix, 20)).ToString("000000000000")
                        '
                        '86 <= :   　    分
                        NENCS(i, 14) = Long.Parse(SRTWK(ix, 21)).ToString("000000000000")
                        '
                        '90 <= : 年間日曜日数
                        NENCS(i, 15) = Long.Parse(SRTWK(ix, 22)).ToString("000000000000")
                        '
                        '87 <= :   　    　　    h
                        NENCS(i, 16) = Long.Parse(SRTWK(ix, 23)).ToString("000000000000")
                        '
                        '88 <= :   　    　　    分
                        NENCS(i, 17) = Long.Parse(SRTWK(ix, 24)).ToString("000000000000")
                        ' Column 18 takes SRTWK column 25. Long.Parse throws on blank or
                        ' non-numeric text, which ends the whole run. A negative value keeps its
                        ' sign ahead of the padding, so -5 becomes "-000000000005", and values
                        ' longer than the mask are not cut.
                        NENCS(i, 18) = Long.Parse(SRTWK(ix, 25)).ToString("000000000000")
                        '
                        '91 <= : 年間祝前日数
                        NENCS(i, 19) = Long.Parse(SRTWK(ix, 26)).ToString("000000000000")
                        '
                        '92 <= : 年間祝日数
                        NENCS(i, 20) = Long.Parse(SRTWK(ix, 27)).ToString("000000000000")
                    End If
                End If
            Next
        Catch ex As Exception
            ' Adds the method name to the message and keeps the original as the inner exception;
            ' cells already written for earlier rows remain in NENCS.
            Throw New Exception("DNCIS01 " & ex.Message, ex)
        End Try
        ' The only exit without an exception, so False is never returned.
        DNCIS01 = True
        Exit Function
    End Function
    ''' <summary>
    ''' Same filter and lookup as DNCIS01, but for code 02. Fills NENCS columns 21 to 35 from SRTWK
    ''' columns 13 to 27, one to one. Columns 31 to 35 are padded to 13 digits and the rest to 12.
    ''' </summary>
    Public Function DNCIS02(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        '
        Dim PGID As String = "C "                           '
        Dim SOC As String = "02"                            '
        Dim i As Integer = 0
        '
        Dim MYKEY(3) As String
        MYKEY(0) = "NENDO"
        MYKEY(1) = "TCD"
        MYKEY(2) = "HCD"
        MYKEY(3) = "TUKI"

        '
        DNCIS02 = False
        Try
            For ix = 0 To inBufCnt1                         '
                If PGID = SRTWK(ix, 4) AndAlso SOC = SRTWK(ix, 5) AndAlso (DSPFLG(SRTWK, ix)) Then

                    If Not (DateTime.Parse(SRTWK(ix, 29)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年度).ToString("yyyyMM").ToString Or DateTime.Parse(SRTWK(ix, 29)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年度).ToString("yyyyMM").ToString) Then
                        ' The returned index is used as the NENCS row without any check. Each
                        ' assignment below replaces the cell rather than adding to it, so if two
                        ' matching rows resolve to the same index, the later SRTWK row's values
                        ' are the ones left.
                        i = HYOU_SEARCH_FPD("SRTWK", ix, "NENCS", MYKEY)
                        '   
                        '93 <= : 年間有給日数
                        NENCS(i, 21) = Long.Parse(SRTWK(ix, 13)).ToString("000000000000")
                        '
                        '94 <= :   　    h
                        NENCS(i, 22) = Long.Parse(SRTWK(ix, 14)).ToString("000000000000")
                        '
                        '95 <= :   　    分
                        NENCS(i, 23) = Long.Parse(SRTWK(ix, 15)).ToString("000000000000")
                        '
                        '96 <= : 年間欠勤日数
                        NENCS(i, 24) = Long.Parse(SRTWK(ix, 16)).ToString("000000000000")
                        '
                        '97 <= :   　    h
                        NENCS(i, 25) = Long.Parse(SRTWK(ix, 17)).ToString("000000000000")
                        '88 <= :   　    分
                        NENCS(i, 26) = Long.Parse(SRTWK(ix, 18)).ToString("000000000000")
                        '98 <= : 年間忌引日数
                        NENCS(i, 27) = Long.Parse(SRTWK(ix, 19)).ToString("000000000000")
                        '
                        '99 <= :   　    h
                        NENCS(i, 28) = Long.Parse(SRTWK(ix, 20)).ToString("000000000000")
                        '100<= :   　    分
                        NENCS(i, 29) = Long.Parse(SRTWK(ix, 21)).ToString("000000000000")
                        '101<= : 年間その他日数
                        NENCS(i, 30) = Long.Parse(SRTWK(ix, 22)).ToString("000000000000")
                        '102<= :   　    h
                        NENCS(i, 31) = Long.Parse(SRTWK(ix, 23)).ToString("0000000000000").ToString
                        '103<= :   　    分
                        NENCS(i, 32) = Long.Parse(SRTWK(ix, 24)).ToString("0000000000000").ToString
                        '80 <= : 役員日数
                        NENCS(i, 33) = Long.Parse(SRTWK(ix, 25)).ToString("0000000000000").ToString
                        '81 <= :   　 h
                        NENCS(i, 34) = Long.Parse(SRTWK(ix, 26)).ToString("0000000000000").ToString
                        '82 <= :   　 分
                        NENCS(i, 35) = Long.Parse(SRTWK(ix, 27)).ToString("0000000000000").ToString
                    End If
                End If
            Next
        Catch ex As Exception
            Throw New Exception("DNCIS02 " & ex.Message, ex)
        End Try
        DNCIS02 = True
        Exit Function
    End Function
    ''' <summary>
    ''' Code-03 counterpart: fills NENCS columns 36 to 50 from SRTWK columns 13 to 27, one to one,
    ''' all padded to 12 digits.
    ''' </summary>
    Public Function DNCIS03(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        '
        Dim PGID As String = "C "                           '
        Dim SOC As String = "03"                            '
        Dim i As Integer = 0
        '
        Dim MYKEY(3) As String
        MYKEY(0) = "NENDO"
        MYKEY(1) = "TCD"
        MYKEY(2) = "HCD"
        MYKEY(3) = "TUKI"
        '
        DNCIS03 = False
        Try
            For ix = 0 To inBufCnt1                         '
                If PGID = SRTWK(ix, 4) AndAlso SOC = SRTWK(ix, 5) AndAlso (DSPFLG(SRTWK, ix)) Then

                    If Not (DateTime.Parse(SRTWK(ix, 29)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年度).ToString("yyyyMM").ToString Or DateTime.Parse(SRTWK(ix, 29)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年度).ToString("yyyyMM").ToString) Then
                        i = HYOU_SEARCH_FPD("SRTWK", ix, "NENCS", MYKEY)
                        '
                        ' 66 <= : 深夜h
                        NENCS(i, 36) = Long.Parse(SRTWK(ix, 13)).ToString("000000000000")
                        '
                        ' 67 <= :   　  分
                        NENCS(i, 37) = Long.Parse(SRTWK(ix, 14)).ToString("000000000000")
                        '
                        ' 68 <= :   　  休息h
                        NENCS(i, 38) = Long.Parse(SRTWK(ix, 15)).ToString("000000000000")
                        '
                        ' 69 <= :   　  休息分
                        NENCS(i, 39) = Long.Parse(SRTWK(ix, 16)).ToString("000000000000")
                        '
                        ' 70 <= :   　  残業h
                        NENCS(i, 40) = Long.Parse(SRTWK(ix, 17)).ToString("000000000000")
                        '
                        ' 71 <= :   　  残業分
                        NENCS(i, 41) = Long.Parse(SRTWK(ix, 18)).ToString("000000000000")
                        '
                        ' 78 <= : 法休日　h
                        NENCS(i, 42) = Long.Parse(SRTWK(ix, 19)).ToString("000000000000")
                        '
                        ' 79 <= :   　   分
                        NENCS(i, 43) = Long.Parse(SRTWK(ix, 20)).ToString("000000000000")
                        '
                        ' 80 <= : 所定休日h
                        NENCS(i, 44) = Long.Parse(SRTWK(ix, 21)).ToString("000000000000")
                        '
                        ' 81 <= :   　    分
                        NENCS(i, 45) = Long.Parse(SRTWK(ix, 22)).ToString("000000000000")
                        '
                        ' 72 <= : 総計時間h
                        NENCS(i, 46) = Long.Parse(SRTWK(ix, 23)).ToString("000000000000")
                        '
                        ' 73 <= :   　    分
                        NENCS(i, 47) = Long.Parse(SRTWK(ix, 24)).ToString("000000000000")
                        '
                        ' 74 <= : 実働日数
                        NENCS(i, 48) = Long.Parse(SRTWK(ix, 25)).ToString("000000000000")
                        ' Columns 49 and 50 take SRTWK columns 26 and 27 and close this block at
                        ' 50; the next block, written by DNCIS04, starts at 51.
                        NENCS(i, 49) = Long.Parse(SRTWK(ix, 26)).ToString("000000000000")
                        NENCS(i, 50) = Long.Parse(SRTWK(ix, 27)).ToString("000000000000")
                    End If
                End If
            Next
        Catch ex As Exception
            Throw New Exception("DNCIS03 " & ex.Message, ex)
        End Try
        DNCIS03 = True
        Exit Function
    End Function
    ''' <summary>
    ''' Code-04 counterpart: fills NENCS columns 51 to 65 from SRTWK columns 13 to 27, one to one,
    ''' all padded to 12 digits.
    ''' </summary>
    Public Function DNCIS04(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        '
        Dim PGID As String = "C "                           '
        Dim SOC As String = "04"                            '
        Dim i As Integer = 0

        Dim MYKEY(3) As String
        MYKEY(0) = "NENDO"
        MYKEY(1) = "TCD"
        MYKEY(2) = "HCD"
        MYKEY(3) = "TUKI"
        '
        DNCIS04 = False
        Try
            For ix = 0 To inBufCnt1                         '
                If PGID = SRTWK(ix, 4) AndAlso SOC = SRTWK(ix, 5) AndAlso (DSPFLG(SRTWK, ix)) Then

                    ' The start and end strings are parsed again for each row that reaches this
                    ' test, so an unparseable bound throws only after some row has passed the
                    ' program, code and DSPFLG checks.
                    If Not (DateTime.Parse(SRTWK(ix, 29)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年度).ToString("yyyyMM").ToString Or DateTime.Parse(SRTWK(ix, 29)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年度).ToString("yyyyMM").ToString) Then
                        i = HYOU_SEARCH_FPD("SRTWK", ix, "NENCS", MYKEY)
                        'SEARCH

                        '
                        ' 83 <= :  乗客  h
                        NENCS(i, 51) = Long.Parse(SRTWK(ix, 13)).ToString("000000000000")
                        '
                        ' 84 <= :   　   分
                        NENCS(i, 52) = Long.Parse(SRTWK(ix, 14)).ToString("000000000000")
                        '
                        ' 85 <= :   　   休息h
                        NENCS(i, 53) = Long.Parse(SRTWK(ix, 15)).ToString("000000000000")
                        '
                        ' 86 <= :  　    休息分
                        NENCS(i, 54) = Long.Parse(SRTWK(ix, 16)).ToString("000000000000")
                        '
                        ' 87 <= :   　   残業h
                        NENCS(i, 55) = Long.Parse(SRTWK(ix, 17)).ToString("000000000000")
                        '
                        ' 88 <= :   　   残業分
                        NENCS(i, 56) = Long.Parse(SRTWK(ix, 18)).ToString("000000000000")
                        '
                        ' 89 <= : 乗客所定休日　h
                        NENCS(i, 57) = Long.Parse(SRTWK(ix, 19)).ToString("000000000000")
                        '
                        ' 90 <= :   　    　    分
                        NENCS(i, 58) = Long.Parse(SRTWK(ix, 20)).ToString("000000000000")
                        '
                        ' 91 <= : 乗客日数
                        NENCS(i, 59) = Long.Parse(SRTWK(ix, 21)).ToString("000000000000")
                        '
                        ' 92 <= :   　  回数
                        NENCS(i, 60) = Long.Parse(SRTWK(ix, 22)).ToString("000000000000")
                        '
                        ' 93 <= :   　  昼日数
                        NENCS(i, 61) = Long.Parse(SRTWK(ix, 23)).ToString("000000000000")
                        '
                        ' 94 <= :   　  回数
                        NENCS(i, 62) = Long.Parse(SRTWK(ix, 24)).ToString("000000000000")
                        '
                        ' 95 <= :   　  夜日数
                        NENCS(i, 63) = Long.Parse(SRTWK(ix, 25)).ToString("000000000000")
                        '
                        ' 96 <= :   　  回数
                        NENCS(i, 64) = Long.Parse(SRTWK(ix, 26)).ToString("000000000000")
                        '
                        ' 97 <= :   　  特番
                        NENCS(i, 65) = Long.Parse(SRTWK(ix, 27)).ToString("000000000000")
                    End If
                End If

            Next
        Catch ex As Exception
            Throw New Exception("DNCIS04 " & ex.Message, ex)
        End Try
        DNCIS04 = True
        Exit Function
        '
    End Function
    ''' <summary>
    ''' Code-05 counterpart: fills the 11 NENCS columns 66 to 76 from SRTWK columns 13, 14, 15, 16,
    ''' 18, 20, 21, 23, 25, 26 and 27. Columns 17, 19, 22 and 24 of these rows are not read. All
    ''' values are padded to 12 digits.
    ''' </summary>
    Public Function DNCIS05(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        '
        Dim PGID As String = "C "                           '
        Dim SOC As String = "05"                            '
        Dim i As Integer = 0
        '
        Dim MYKEY(3) As String
        MYKEY(0) = "NENDO"
        MYKEY(1) = "TCD"
        MYKEY(2) = "HCD"
        MYKEY(3) = "TUKI"
        '
        DNCIS05 = False
        Try
            For ix = 0 To inBufCnt1                         '
                If PGID = SRTWK(ix, 4) AndAlso SOC = SRTWK(ix, 5) AndAlso (DSPFLG(SRTWK, ix)) Then

                    If Not (DateTime.Parse(SRTWK(ix, 29)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年度).ToString("yyyyMM").ToString Or DateTime.Parse(SRTWK(ix, 29)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年度).ToString("yyyyMM").ToString) Then
                        ' The numbers in the labels below match neither array index; the index
                        ' pairs in the code decide which source column feeds which target.
                        i = HYOU_SEARCH_FPD("SRTWK", ix, "NENCS", MYKEY)
                        'SEARCH

                        '
                        '105<= : 昼乗務h
                        NENCS(i, 66) = Long.Parse(SRTWK(ix, 13)).ToString("000000000000")
                        '
                        '106<= :   　  分
                        NENCS(i, 67) = Long.Parse(SRTWK(ix, 14)).ToString("000000000000")
                        '
                        '107<= :   　  休息h
                        NENCS(i, 68) = Long.Parse(SRTWK(ix, 15)).ToString("000000000000")
                        '
                        '108<= :   　  休息分
                        NENCS(i, 69) = Long.Parse(SRTWK(ix, 16)).ToString("000000000000")
                        '
                        '110<= :   　  残業分
                        NENCS(i, 70) = Long.Parse(SRTWK(ix, 18)).ToString("000000000000")
                        '
                        '114<= : 夜乗務h
                        NENCS(i, 71) = Long.Parse(SRTWK(ix, 20)).ToString("000000000000")
                        '
                        '115<= :   　  分
                        NENCS(i, 72) = Long.Parse(SRTWK(ix, 21)).ToString("000000000000")
                        '
                        '116<= :   　  休息h
                        NENCS(i, 73) = Long.Parse(SRTWK(ix, 23)).ToString("000000000000")
                        '
                        '118<= :   　  残業h
                        NENCS(i, 74) = Long.Parse(SRTWK(ix, 25)).ToString("000000000000")
                        '
                        '119<= :   　  残業分
                        NENCS(i, 75) = Long.Parse(SRTWK(ix, 26)).ToString("000000000000")
                        ' 29 <= : 明局超
                        NENCS(i, 76) = Long.Parse(SRTWK(ix, 27)).ToString("000000000000")
                    End If
                End If
            Next
        Catch ex As Exception
            Throw New Exception("DNCIS05 " & ex.Message, ex)
        End Try
        DNCIS05 = True
        Exit Function
        '
    End Function
    ''' <summary>
    ''' Code-06 counterpart: fills NENCS columns 77 to 91 from SRTWK columns 13 to 27, one to one.
    ''' Column 87 is padded to 13 digits and the rest to 12.
    ''' </summary>
    Public Function DNCIS06(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        '
        Dim PGID As String = "C "                           '
        Dim SOC As String = "06"                            '
        Dim i As Integer = 0
        '
        Dim MYKEY(3) As String
        MYKEY(0) = "NENDO"
        MYKEY(1) = "TCD"
        MYKEY(2) = "HCD"
        MYKEY(3) = "TUKI"
        '
        DNCIS06 = False
        Try
            For ix = 0 To inBufCnt1                         '
                If PGID = SRTWK(ix, 4) AndAlso SOC = SRTWK(ix, 5) AndAlso (DSPFLG(SRTWK, ix)) Then

                    If Not (DateTime.Parse(SRTWK(ix, 29)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年度).ToString("yyyyMM").ToString Or DateTime.Parse(SRTWK(ix, 29)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年度).ToString("yyyyMM").ToString) Then
                        i = HYOU_SEARCH_FPD("SRTWK", ix, "NENCS", MYKEY)
                        '
                        '120<= : 昼実働　h
                        NENCS(i, 77) = Long.Parse(SRTWK(ix, 13)).ToString("000000000000")
                        '
                        '121<= :   　   分
                        NENCS(i, 78) = Long.Parse(SRTWK(ix, 14)).ToString("000000000000")
                        '
                        '122<= :   　   休息h
                        NENCS(i, 79) = Long.Parse(SRTWK(ix, 15)).ToString("000000000000")
                        '
                        '123<= :   　   休息分
                        NENCS(i, 80) = Long.Parse(SRTWK(ix, 16)).ToString("000000000000")
                        '
                        '124<= :   　   残業h
                        NENCS(i, 81) = Long.Parse(SRTWK(ix, 17)).ToString("000000000000")
                        '
                        '125<= :   　   残業分
                        NENCS(i, 82) = Long.Parse(SRTWK(ix, 18)).ToString("000000000000")
                        '
                        '126<= : 昼所定休日　h
                        NENCS(i, 83) = Long.Parse(SRTWK(ix, 19)).ToString("000000000000")
                        '
                        '127<= :   　  　分
                        NENCS(i, 84) = Long.Parse(SRTWK(ix, 20)).ToString("000000000000")
                        '
                        '128<= : 昼乗車　h
                        NENCS(i, 85) = Long.Parse(SRTWK(ix, 21)).ToString("000000000000")
                        '
                        '129<= :   　   分
                        NENCS(i, 86) = Long.Parse(SRTWK(ix, 22)).ToString("000000000000")
                        '
                        '130<= : 昼所定時間　h
                        NENCS(i, 87) = Long.Parse(SRTWK(ix, 23)).ToString("0000000000000").ToString
                        '
                        '131<= :   　   分
                        NENCS(i, 88) = Long.Parse(SRTWK(ix, 24)).ToString("000000000000")
                        '
                        '132<= : 積残h
                        NENCS(i, 89) = Long.Parse(SRTWK(ix, 25)).ToString("000000000000")
                        '
                        '133<= : 　 　　分
                        NENCS(i, 90) = Long.Parse(SRTWK(ix, 26)).ToString("000000000000")
                        '
                        '134<= : 積超　h
                        NENCS(i, 91) = Long.Parse(SRTWK(ix, 27)).ToString("000000000000")

                    End If
                End If
            Next
        Catch ex As Exception
            Throw New Exception("DNCIS06 " & ex.Message, ex)
        End Try
        DNCIS06 = True
        Exit Function
        '
    End Function
    ''' <summary>
    ''' Code-07 counterpart: fills the 14 NENCS columns 92 to 105 from SRTWK columns 13, 14 and then
    ''' 16 to 27. Column 15 is never read, so from 94 onward each target takes the source one column
    ''' further along; NENCS 94, for example, takes SRTWK 16. Column 93 is padded to 13 digits and
    ''' the rest to 12.
    ''' </summary>
    Public Function DNCIS07(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        '
        Dim PGID As String = "C "                           '
        Dim SOC As String = "07"                            '
        Dim i As Integer = 0
        '
        Dim MYKEY(3) As String
        MYKEY(0) = "NENDO"
        MYKEY(1) = "TCD"
        MYKEY(2) = "HCD"
        MYKEY(3) = "TUKI"
        '
        DNCIS07 = False
        Try
            For ix = 0 To inBufCnt1                         '
                If PGID = SRTWK(ix, 4) AndAlso SOC = SRTWK(ix, 5) AndAlso (DSPFLG(SRTWK, ix)) Then

                    If Not (DateTime.Parse(SRTWK(ix, 29)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年度).ToString("yyyyMM").ToString Or DateTime.Parse(SRTWK(ix, 29)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年度).ToString("yyyyMM").ToString) Then
                        ' Column 105 is the last one any method here writes; NENCS5 columns 106 to
                        ' 111, set to "0" by DNCIS005, have no matching copy in these methods.
                        i = HYOU_SEARCH_FPD("SRTWK", ix, "NENCS", MYKEY)
                        'SEARCH
                        '
                        '135<= : 夜実働　h
                        NENCS(i, 92) = Long.Parse(SRTWK(ix, 13)).ToString("000000000000")
                        '
                        '136<= :   　   分
                        NENCS(i, 93) = Long.Parse(SRTWK(ix, 14)).ToString("0000000000000").ToString
                        '
                        '137<= :   　   休息h
                        NENCS(i, 94) = Long.Parse(SRTWK(ix, 16)).ToString("000000000000")
                        '
                        '138<= :   　   休息分
                        NENCS(i, 95) = Long.Parse(SRTWK(ix, 17)).ToString("000000000000")
                        '
                        '139<= :   　   残業h
                        NENCS(i, 96) = Long.Parse(SRTWK(ix, 18)).ToString("000000000000")
                        '
                        '140<= :   　   残業分
                        NENCS(i, 97) = Long.Parse(SRTWK(ix, 19)).ToString("000000000000")
                        '
                        '141<= : 夜所定休日　h
                        NENCS(i, 98) = Long.Parse(SRTWK(ix, 20)).ToString("000000000000")
                        '
                        '142<= :   　   分
                        NENCS(i, 99) = Long.Parse(SRTWK(ix, 21)).ToString("000000000000")
                        '
                        '143<= : 夜乗車　h
                        NENCS(i, 100) = Long.Parse(SRTWK(ix, 22)).ToString("000000000000")
                        '
                        '144<= :   　   分
                        NENCS(i, 101) = Long.Parse(SRTWK(ix, 23)).ToString("000000000000")
                        '
                        '145<= : 夜所定時間　h
                        NENCS(i, 102) = Long.Parse(SRTWK(ix, 24)).ToString("000000000000")
                        '
                        '146<= :   　   分
                        NENCS(i, 103) = Long.Parse(SRTWK(ix, 25)).ToString("000000000000")
                        '147<= : 積残
                        NENCS(i, 104) = Long.Parse(SRTWK(ix, 26)).ToString("000000000000")
                        '148<= : 積超
                        NENCS(i, 105) = Long.Parse(SRTWK(ix, 27)).ToString("000000000000")
                    End If
                End If
            Next
        Catch ex As Exception
            Throw New Exception("DNCIS07 " & ex.Message, ex)
        End Try
        DNCIS07 = True
        Exit Function
        '
    End Function
End Class
End Namespace
