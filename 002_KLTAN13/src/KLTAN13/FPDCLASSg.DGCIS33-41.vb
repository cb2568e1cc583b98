' Copies the fifteen monthly amounts of selected SRTWK rows into fixed columns of the grids
' GETUCS2 to GETUCS5, with one routine for each code from 33 to 41. Each routine keeps rows whose
' column 4 is "C ", whose column 5 is its code and whose DSPFLG result converts to True. It then
' drops rows whose column-30 month falls outside the inclusive start and end months. For each kept
' row, HYOU_SEARCH_FPD picks the target row in each grid, and columns 13 to 27 are written there
' as twelve-digit zero-padded text. SRTWK, inBufCnt1 and the grids are shared class state, so they
' must be filled and sized before any routine runs.
Imports System.Data.SqlClient
Imports KLTAN13.FPDCALC
Imports KLTAN13.APCOMMON
Imports KLTAN13.KARIBA
Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Code 33 routine: the first five source values go to GETUCS3 columns 103 to 107 and the other
    ''' ten go to GETUCS4 columns 78 to 87. A caller either gets True or an exception, because every
    ''' failure inside the Try is rethrown.
    ''' </summary>
    Public Function DGCIS33(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean

        ' Matched exactly against column 4 with the trailing space included, so a cell holding "C"
        ' alone does not match.
        Dim G1placeF5 As String = "C "
        ' Compared with column 5 as text, so "33" matches but " 33" or "033" does not.
        Dim G2placeF5 As String = "33" 'F5
        ' Holds the row index returned by HYOU_SEARCH_FPD. It is used as the first index of the
        ' target grid, not as a column, and it is refreshed before each change of grid.
        Dim sCol As Integer = 0         'シートカラムカウンタ
        ' The four key names passed unchanged to every HYOU_SEARCH_FPD call in this routine, in
        ' the order set on the next line.
        Dim tableCol(3) As String         'シートカラム
        tableCol(0) = "NENDO" : tableCol(1) = "TUKI" : tableCol(2) = "TCD" : tableCol(3) = "HCD"

        '初期化
        DGCIS33 = False
        ' The loop bound inBufCnt1 is inclusive. If it is below zero, the body never runs and the
        ' routine still returns True.
        Try

            '施設営業保険料、給与手当　セット
            For i6 = 0 To inBufCnt1
                '得意先Ｃ 33  保険料、給与手当　セット
                If SRTWK(i6, 4) = G1placeF5 AndAlso SRTWK(i6, 5) = G2placeF5 AndAlso CBool(DSPFLG(SRTWK, i6)) Then
                    ' Both sides are reduced to six-digit year-month text, so day and time are
                    ' ignored, and string comparison orders them as numbers would. A row dated on
                    ' the last day of the end month is kept because its key equals the end key,
                    ' and a row one month later is skipped. The bounds are parsed again for every
                    ' row that passes the code check.
                    If DateTime.Parse(SRTWK(i6, 30)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString Or DateTime.Parse(SRTWK(i6, 30)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString Then
                        Continue For
                    End If

                    ' The call receives the source grid name, the source row, the target grid name
                    ' and the key names. Its result selects the GETUCS3 row that receives this
                    ' source row's values.
                    sCol = HYOU_SEARCH_FPD("SRTWK", i6, "GETUCS3", tableCol)
                    '表示
                    GETUCS3(sCol, 103) = Long.Parse(SRTWK(i6, 13)).ToString("000000000000").ToString '保険料 - 4月
                    GETUCS3(sCol, 104) = Long.Parse(SRTWK(i6, 14)).ToString("000000000000").ToString '保険料 - 5月
                    GETUCS3(sCol, 105) = Long.Parse(SRTWK(i6, 15)).ToString("000000000000").ToString '保険料 - 6月
                    GETUCS3(sCol, 106) = Long.Parse(SRTWK(i6, 16)).ToString("000000000000").ToString '保険料 - 7月
                    GETUCS3(sCol, 107) = Long.Parse(SRTWK(i6, 17)).ToString("000000000000").ToString '保険料 - 8月

                    ' The lookup is repeated because it is made for a named target grid, so the
                    ' GETUCS3 row index cannot be assumed to fit GETUCS4.
                    sCol = HYOU_SEARCH_FPD("SRTWK", i6, "GETUCS4", tableCol)
                    ' Source columns 18 to 27 map to GETUCS4 columns 78 to 87, an offset of 60.
                    ' DGCIS34 continues this GETUCS4 run at column 88.
                    GETUCS4(sCol, 78) = Long.Parse(SRTWK(i6, 18)).ToString("000000000000").ToString() ' 給与手当 - 4月
                    GETUCS4(sCol, 79) = Long.Parse(SRTWK(i6, 19)).ToString("000000000000").ToString() ' 給与手当 - 5月
                    GETUCS4(sCol, 80) = Long.Parse(SRTWK(i6, 20)).ToString("000000000000").ToString() ' 給与手当 - 6月
                    GETUCS4(sCol, 81) = Long.Parse(SRTWK(i6, 21)).ToString("000000000000").ToString() ' 給与手当 - 7月
                    GETUCS4(sCol, 82) = Long.Parse(SRTWK(i6, 22)).ToString("000000000000").ToString() ' 給与手当 - 8月
                    GETUCS4(sCol, 83) = Long.Parse(SRTWK(i6, 23)).ToString("000000000000").ToString() ' 給与手当 - 9月
                    GETUCS4(sCol, 84) = Long.Parse(SRTWK(i6, 24)).ToString("000000000000").ToString() ' 給与手当 - 10月
                    GETUCS4(sCol, 85) = Long.Parse(SRTWK(i6, 25)).ToString("000000000000").ToString() ' 給与手当 - 11月
                    GETUCS4(sCol, 86) = Long.Parse(SRTWK(i6, 26)).ToString("000000000000").ToString() ' 給与手当 - 12月
                    GETUCS4(sCol, 87) = Long.Parse(SRTWK(i6, 27)).ToString("000000000000").ToString() ' 給与手当 - 1月

                End If
            Next i6

        Catch ex As Exception
            ' Putting the routine name in front of the message identifies which code failed, and
            ' passing ex as the inner exception keeps the original exception type and stack trace.
            Throw New Exception("DGCIS33 " + ex.Message.ToString(), ex)
        End Try
        ' Reached only when the loop finishes without an exception.
        DGCIS33 = True    '終了
    End Function
    ''' <summary>
    ''' Code 34 routine: fourteen values continue GETUCS4 from column 88 to 101, and the last value
    ''' opens the GETUCS5 run at column 6. Filtering and the return value behave as in DGCIS33.
    ''' </summary>
    Public Function DGCIS34(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean

        Dim G1placeF5 As String = "C "
        ' This routine's code. Each routine from 33 to 41 has its own literal here and otherwise
        ' uses the same filter.
        Dim G2placeF5 As String = "34" 'F5
        Dim sCol As Integer = 0             'シートカラムカウンタ
        Dim tableCol(3) As String         'シートカラム
        tableCol(0) = "NENDO" : tableCol(1) = "TUKI" : tableCol(2) = "TCD" : tableCol(3) = "HCD"

        '初期化
        DGCIS34 = False
        ' AndAlso stops at the first False, so DSPFLG is called only for rows whose two code
        ' columns already match. If its result cannot be converted to Boolean, CBool throws, and
        ' the Catch below rethrows that exception.
        Try

            '給与手当　セット
            For i6 = 0 To inBufCnt1
                '得意先Ｃ 34  給与手当　セット
                If SRTWK(i6, 4) = G1placeF5 AndAlso SRTWK(i6, 5) = G2placeF5 AndAlso CBool(DSPFLG(SRTWK, i6)) Then
                    ' The bounds go through DateTime.Parse under the current culture, so g開始年月 and
                    ' g終了年月 must be in a form it accepts. A bad bound throws only once some row
                    ' passes the code check, and is never noticed if no row does.
                    If DateTime.Parse(SRTWK(i6, 30)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString Or DateTime.Parse(SRTWK(i6, 30)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString Then
                        Continue For
                    End If

                    ' An offset of 75 maps source column 13 to GETUCS4 column 88 and source column
                    ' 26 to column 101.
                    sCol = HYOU_SEARCH_FPD("SRTWK", i6, "GETUCS4", tableCol)
                    '表示

                    GETUCS4(sCol, 88) = Long.Parse(SRTWK(i6, 13)).ToString("000000000000").ToString() ' 給与手当 - 9月
                    GETUCS4(sCol, 89) = Long.Parse(SRTWK(i6, 14)).ToString("000000000000").ToString() ' 給与手当 - 10月
                    GETUCS4(sCol, 90) = Long.Parse(SRTWK(i6, 15)).ToString("000000000000").ToString() ' 給与手当 - 11月
                    GETUCS4(sCol, 91) = Long.Parse(SRTWK(i6, 16)).ToString("000000000000").ToString() ' 給与手当 - 12月
                    GETUCS4(sCol, 92) = Long.Parse(SRTWK(i6, 17)).ToString("000000000000").ToString() ' 給与手当 - 1月
                    GETUCS4(sCol, 93) = Long.Parse(SRTWK(i6, 18)).ToString("000000000000").ToString() ' 給与手当 - 2月
                    GETUCS4(sCol, 94) = Long.Parse(SRTWK(i6, 19)).ToString("000000000000").ToString() ' 給与手当 - 3月
                    GETUCS4(sCol, 95) = Long.Parse(SRTWK(i6, 20)).ToString("000000000000").ToString() ' 給与手当 - 4月
                    GETUCS4(sCol, 96) = Long.Parse(SRTWK(i6, 21)).ToString("000000000000").ToString() ' 給与手当 - 5月
                    GETUCS4(sCol, 97) = Long.Parse(SRTWK(i6, 22)).ToString("000000000000").ToString() ' 給与手当 - 6月
                    GETUCS4(sCol, 98) = Long.Parse(SRTWK(i6, 23)).ToString("000000000000").ToString() ' 給与手当 - 7月
                    GETUCS4(sCol, 99) = Long.Parse(SRTWK(i6, 24)).ToString("000000000000").ToString() ' 給与手当 - 8月
                    GETUCS4(sCol, 100) = Long.Parse(SRTWK(i6, 25)).ToString("000000000000").ToString() ' 給与手当 - 9月
                    GETUCS4(sCol, 101) = Long.Parse(SRTWK(i6, 26)).ToString("000000000000").ToString() ' 給与手当 - 10月

                    ' A second lookup is needed for GETUCS5 because only source column 27 spills
                    ' over. It lands in column 6, which DGCIS35 follows at column 7.
                    sCol = HYOU_SEARCH_FPD("SRTWK", i6, "GETUCS5", tableCol)
                    GETUCS5(sCol, 6) = Long.Parse(SRTWK(i6, 27)).ToString("000000000000").ToString() ' 給与手当 - 11月

                End If
            Next i6

        Catch ex As Exception
            ' Wraps the error the same way as DGCIS33, so the message names code 34.
            Throw New Exception("DGCIS34 " + ex.Message.ToString(), ex)
        End Try
        ' True means every matching row in range was copied. Rows of other codes are untouched.
        DGCIS34 = True    '終了
    End Function
    ''' <summary>
    ''' Code 35 routine: all fifteen values fit in GETUCS5 columns 7 to 21, directly after the
    ''' column written by DGCIS34, so one lookup per row is enough.
    ''' </summary>
    Public Function DGCIS35(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean

        Dim G1placeF5 As String = "C "
        Dim G2placeF5 As String = "35" 'F5
        Dim sCol As Integer = 0         '集計シートカラムカウンタ
        Dim tableCol(3) As String         'シートカラム
        tableCol(0) = "NENDO" : tableCol(1) = "TUKI" : tableCol(2) = "TCD" : tableCol(3) = "HCD"

        '初期化
        DGCIS35 = False
        ' Any failure for one row abandons the rest of the loop. Rows already written stay in
        ' GETUCS5 when the exception leaves.
        Try

            '修繕費　セット
            For i6 = 0 To inBufCnt1
                '得意先Ｃ 35  修繕費　点検　保守　費用　セット
                If SRTWK(i6, 4) = G1placeF5 AndAlso SRTWK(i6, 5) = G2placeF5 AndAlso CBool(DSPFLG(SRTWK, i6)) Then
                    ' The code check runs before this date check, so column 30 is parsed only for
                    ' rows of code 35. A row of another code with a blank or odd date never causes
                    ' an exception here.
                    If DateTime.Parse(SRTWK(i6, 30)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString Or DateTime.Parse(SRTWK(i6, 30)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString Then
                        Continue For
                    End If

                    ' For this block the target column is the source column minus 6. For example,
                    ' source 20 lands in column 14 and source 27 lands in column 21.
                    sCol = HYOU_SEARCH_FPD("SRTWK", i6, "GETUCS5", tableCol)
                    '表示
                    GETUCS5(sCol, 7) = Long.Parse(SRTWK(i6, 13)).ToString("000000000000").ToString                 '4月（Ｇ９）合計11ヶ月
                    GETUCS5(sCol, 8) = Long.Parse(SRTWK(i6, 14)).ToString("000000000000").ToString                  '5月（Ｇ１０）合計10ヶ月
                    GETUCS5(sCol, 9) = Long.Parse(SRTWK(i6, 15)).ToString("000000000000").ToString                 '6月（Ｇ１１）点検口空調機　合計9ヶ月
                    GETUCS5(sCol, 10) = Long.Parse(SRTWK(i6, 16)).ToString("000000000000").ToString                '7月（Ｇ１２）合計8ヶ月
                    GETUCS5(sCol, 11) = Long.Parse(SRTWK(i6, 17)).ToString("000000000000").ToString                '8月（Ｇ２２）合計7ヶ月
                    GETUCS5(sCol, 12) = Long.Parse(SRTWK(i6, 18)).ToString("000000000000").ToString                '9月  Ｈ２２　合計6ヶ月
                    GETUCS5(sCol, 13) = Long.Parse(SRTWK(i6, 19)).ToString("000000000000").ToString                '10月Ｉ２２　 合計5ヶ月
                    GETUCS5(sCol, 14) = Long.Parse(SRTWK(i6, 20)).ToString("000000000000").ToString               '11月Ｊ２２　点検口空調機　合計4ヶ月
                    GETUCS5(sCol, 15) = Long.Parse(SRTWK(i6, 21)).ToString("000000000000").ToString                '12月Ｋ２２ 合計3ヶ月
                    GETUCS5(sCol, 16) = Long.Parse(SRTWK(i6, 22)).ToString("000000000000").ToString                '1月 Ｌ２２ 合計２ヶ月
                    GETUCS5(sCol, 17) = Long.Parse(SRTWK(i6, 23)).ToString("000000000000").ToString               '2月Ｍ２２   合計１ヶ月
                    GETUCS5(sCol, 18) = Long.Parse(SRTWK(i6, 24)).ToString("000000000000").ToString                '3月Ｎ２２  空調設備　合計１ヶ月ずつ2回
                    GETUCS5(sCol, 19) = Long.Parse(SRTWK(i6, 25)).ToString("000000000000").ToString               '修繕　合計１ヶ月ずつ2回       4月Ｏ２２
                    GETUCS5(sCol, 20) = Long.Parse(SRTWK(i6, 26)).ToString("000000000000").ToString                '5月Ｐ２２  修繕　合計１ヶ月ずつ2回
                    GETUCS5(sCol, 21) = Long.Parse(SRTWK(i6, 27)).ToString("000000000000").ToString                '6月Ｑ２２　空調機　珊瑚　　12月交換
                End If
            Next i6

        Catch ex As Exception
            ' The original exception is kept as the inner exception so the failing parse can still
            ' be traced.
            Throw New Exception("DGCIS35 " + ex.Message.ToString(), ex)
        End Try
        DGCIS35 = True    '終了
    End Function
    ''' <summary>
    ''' Code 36 routine: source columns 13 to 27 fill GETUCS5 columns 22 to 36, continuing where
    ''' DGCIS35 stopped.
    ''' </summary>
    Public Function DGCIS36(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean

        Dim G1placeF5 As String = "C "
        Dim G2placeF5 As String = "36" 'F5
        Dim sCol As Integer = 0            '集計シートカラムカウンタ
        Dim tableCol(3) As String         'シートカラム
        tableCol(0) = "NENDO" : tableCol(1) = "TUKI" : tableCol(2) = "TCD" : tableCol(3) = "HCD"

        '初期化
        DGCIS36 = False
        Try


            '修繕費　セット
            For i6 = 0 To inBufCnt1
                '得意先Ｃ 36  点検　保守　費用　セット
                If SRTWK(i6, 4) = G1placeF5 AndAlso SRTWK(i6, 5) = G2placeF5 AndAlso CBool(DSPFLG(SRTWK, i6)) Then
                    ' Or evaluates both comparisons, so column 30 is parsed twice and the end
                    ' bound is parsed even for a row already before the start. Any of the three
                    ' parses can throw.
                    If DateTime.Parse(SRTWK(i6, 30)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString Or DateTime.Parse(SRTWK(i6, 30)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString Then
                        Continue For
                    End If
                    ' Only GETUCS5 is written, so one lookup covers all fifteen values.
                    sCol = HYOU_SEARCH_FPD("SRTWK", i6, "GETUCS5", tableCol)
                    '表示
                    GETUCS5(sCol, 22) = Long.Parse(SRTWK(i6, 13)).ToString("000000000000").ToString               '4月（３）合計11ヶ月
                    GETUCS5(sCol, 23) = Long.Parse(SRTWK(i6, 14)).ToString("000000000000").ToString                '5月（Ｇ）合計10ヶ月
                    GETUCS5(sCol, 24) = Long.Parse(SRTWK(i6, 15)).ToString("000000000000").ToString               '6月（I３４）点検口空調機合計9ヶ月
                    GETUCS5(sCol, 25) = Long.Parse(SRTWK(i6, 16)).ToString("000000000000").ToString               '7月（３５）合計8ヶ月
                    GETUCS5(sCol, 26) = Long.Parse(SRTWK(i6, 17)).ToString("000000000000").ToString               '8月（３８）合計7ヶ月
                    GETUCS5(sCol, 27) = Long.Parse(SRTWK(i6, 18)).ToString("000000000000").ToString               '9月  ４５　合計6ヶ月
                    GETUCS5(sCol, 28) = Long.Parse(SRTWK(i6, 19)).ToString("000000000000").ToString               '10月Ｇ４５　 合計5ヶ月
                    GETUCS5(sCol, 29) = Long.Parse(SRTWK(i6, 20)).ToString("000000000000").ToString               '11月I４５　点検口空調機　合計4ヶ月
                    GETUCS5(sCol, 30) = Long.Parse(SRTWK(i6, 21)).ToString("000000000000").ToString               '12月４５ 合計3ヶ月
                    GETUCS5(sCol, 31) = Long.Parse(SRTWK(i6, 22)).ToString("000000000000").ToString               '1月 ４３ 合計２ヶ月
                    GETUCS5(sCol, 32) = Long.Parse(SRTWK(i6, 23)).ToString("000000000000").ToString                '2月  ４３   合計１ヶ月
                    GETUCS5(sCol, 33) = Long.Parse(SRTWK(i6, 24)).ToString("000000000000").ToString                '3月４３  空調設備　合計１ヶ月ずつ2回
                    GETUCS5(sCol, 34) = Long.Parse(SRTWK(i6, 25)).ToString("000000000000").ToString               '４6 修繕　合計１ヶ月ずつ2回
                    GETUCS5(sCol, 35) = Long.Parse(SRTWK(i6, 26)).ToString("000000000000").ToString                '４６  修繕　合計１ヶ月ずつ2回
                    GETUCS5(sCol, 36) = Long.Parse(SRTWK(i6, 27)).ToString("000000000000").ToString               '47　空調機　珊瑚　点検口各フロア全点検　年１回　　4月（G43)
                End If
            Next i6

        Catch ex As Exception
            Throw New Exception("DGCIS36 " + ex.Message.ToString(), ex)
        End Try
        ' The result is True only after the loop ends without an exception.
        DGCIS36 = True    '終了
    End Function
    ''' <summary>
    ''' Code 37 routine: source columns 13 to 27 fill GETUCS5 columns 37 to 51, an offset of 24,
    ''' right after the block written by DGCIS36.
    ''' </summary>
    Public Function DGCIS37(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean

        Dim G1placeF5 As String = "C "
        Dim G2placeF5 As String = "37" 'F5
        Dim sCol As Integer = 0                    '集計シートカラムカウンタ
        Dim tableCol(3) As String         'シートカラム
        tableCol(0) = "NENDO" : tableCol(1) = "TUKI" : tableCol(2) = "TCD" : tableCol(3) = "HCD"

        '初期化
        DGCIS37 = False
        Try


            '修繕費　セット
            For i6 = 0 To inBufCnt1
                '得意先Ｃ 37  点検　保守　費用　セット
                If SRTWK(i6, 4) = G1placeF5 AndAlso SRTWK(i6, 5) = G2placeF5 AndAlso CBool(DSPFLG(SRTWK, i6)) Then
                    If DateTime.Parse(SRTWK(i6, 30)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString Or DateTime.Parse(SRTWK(i6, 30)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString Then
                        Continue For
                    End If
                    ' Same single-grid lookup as DGCIS35 and DGCIS36, using the same four key
                    ' names.
                    sCol = HYOU_SEARCH_FPD("SRTWK", i6, "GETUCS5", tableCol)
                    '表示
                    GETUCS5(sCol, 37) = Long.Parse(SRTWK(i6, 13)).ToString("000000000000").ToString               '4月（３）
                    GETUCS5(sCol, 38) = Long.Parse(SRTWK(i6, 14)).ToString("000000000000").ToString                '5月（Ｇ）
                    GETUCS5(sCol, 39) = Long.Parse(SRTWK(i6, 15)).ToString("000000000000").ToString               '6月（I３４）
                    GETUCS5(sCol, 40) = Long.Parse(SRTWK(i6, 16)).ToString("000000000000").ToString               '7月（３５）
                    GETUCS5(sCol, 41) = Long.Parse(SRTWK(i6, 17)).ToString("000000000000").ToString               '8月（３８）
                    GETUCS5(sCol, 42) = Long.Parse(SRTWK(i6, 18)).ToString("000000000000").ToString               '9月  ４５
                    GETUCS5(sCol, 43) = Long.Parse(SRTWK(i6, 19)).ToString("000000000000").ToString               '10月Ｇ４５
                    GETUCS5(sCol, 44) = Long.Parse(SRTWK(i6, 20)).ToString("000000000000").ToString              '11月I４５
                    GETUCS5(sCol, 45) = Long.Parse(SRTWK(i6, 21)).ToString("000000000000").ToString              '12月４５
                    GETUCS5(sCol, 46) = Long.Parse(SRTWK(i6, 22)).ToString("000000000000").ToString             '1月 ４３
                    GETUCS5(sCol, 47) = Long.Parse(SRTWK(i6, 23)).ToString("000000000000").ToString             '2月  ４３
                    GETUCS5(sCol, 48) = Long.Parse(SRTWK(i6, 24)).ToString("000000000000").ToString              '3月４３
                    GETUCS5(sCol, 49) = Long.Parse(SRTWK(i6, 25)).ToString("000000000000").ToString              '４6 修繕
                    GETUCS5(sCol, 50) = Long.Parse(SRTWK(i6, 26)).ToString("000000000000").ToString                '４6
                    GETUCS5(sCol, 51) = Long.Parse(SRTWK(i6, 27)).ToString("000000000000").ToString                 '4月（G43)
                End If
            Next i6

        Catch ex As Exception
            Throw New Exception("DGCIS37 " + ex.Message.ToString(), ex)
        End Try
        ' Finishing with True does not mean any row matched. A run with no code-37 rows in range
        ' also ends here.
        DGCIS37 = True    '終了
    End Function
    ''' <summary>
    ''' Code 38 routine: source columns 13 to 27 fill GETUCS5 columns 52 to 66, an offset of 39,
    ''' continuing the GETUCS5 run after DGCIS37.
    ''' </summary>
    Public Function DGCIS38(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean

        Dim G1placeF5 As String = "C "
        Dim G2placeF5 As String = "38" 'F5
        Dim sCol As Integer = 0                     '集計シートカラムカウンタ
        Dim tableCol(3) As String         'シートカラム
        tableCol(0) = "NENDO" : tableCol(1) = "TUKI" : tableCol(2) = "TCD" : tableCol(3) = "HCD"

        '初期化
        DGCIS38 = False
        Try


            '修繕費　セット
            For i6 = 0 To inBufCnt1
                '得意先Ｃ 38  点検　保守　費用　セット
                If SRTWK(i6, 4) = G1placeF5 AndAlso SRTWK(i6, 5) = G2placeF5 AndAlso CBool(DSPFLG(SRTWK, i6)) Then
                    ' Rows outside the month range are skipped before any lookup, so they leave no
                    ' trace in the grids.
                    If DateTime.Parse(SRTWK(i6, 30)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString Or DateTime.Parse(SRTWK(i6, 30)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString Then
                        Continue For
                    End If
                    ' One lookup per kept row. If two kept rows resolve to the same GETUCS5 row,
                    ' the later row's values overwrite the earlier ones.
                    sCol = HYOU_SEARCH_FPD("SRTWK", i6, "GETUCS5", tableCol)
                    '表示
                    GETUCS5(sCol, 52) = Long.Parse(SRTWK(i6, 13)).ToString("000000000000").ToString                 '4月（３）
                    GETUCS5(sCol, 53) = Long.Parse(SRTWK(i6, 14)).ToString("000000000000").ToString                '5月（Ｇ）
                    GETUCS5(sCol, 54) = Long.Parse(SRTWK(i6, 15)).ToString("000000000000").ToString               '6月（I３４）
                    GETUCS5(sCol, 55) = Long.Parse(SRTWK(i6, 16)).ToString("000000000000").ToString               '7月（３５）
                    GETUCS5(sCol, 56) = Long.Parse(SRTWK(i6, 17)).ToString("000000000000").ToString                '８月（３８）
                    GETUCS5(sCol, 57) = Long.Parse(SRTWK(i6, 18)).ToString("000000000000").ToString               '9月  ４５
                    GETUCS5(sCol, 58) = Long.Parse(SRTWK(i6, 19)).ToString("000000000000").ToString               '10月Ｇ４５
                    GETUCS5(sCol, 59) = Long.Parse(SRTWK(i6, 20)).ToString("000000000000").ToString               '11月I４５
                    GETUCS5(sCol, 60) = Long.Parse(SRTWK(i6, 21)).ToString("000000000000").ToString               '12月４５
                    GETUCS5(sCol, 61) = Long.Parse(SRTWK(i6, 22)).ToString("000000000000").ToString               '1月 ４３
                    GETUCS5(sCol, 62) = Long.Parse(SRTWK(i6, 23)).ToString("000000000000").ToString               '2月  ４３
                    GETUCS5(sCol, 63) = Long.Parse(SRTWK(i6, 24)).ToString("000000000000").ToString               '3月４３
                    GETUCS5(sCol, 64) = Long.Parse(SRTWK(i6, 25)).ToString("000000000000").ToString               '４6 修繕
                    GETUCS5(sCol, 65) = Long.Parse(SRTWK(i6, 26)).ToString("000000000000").ToString                '４6
                    GETUCS5(sCol, 66) = Long.Parse(SRTWK(i6, 27)).ToString("000000000000").ToString                 '4月（G43)
                End If
            Next i6

        Catch ex As Exception
            Throw New Exception("DGCIS38 " + ex.Message.ToString(), ex)
        End Try
        DGCIS38 = True    '終了
    End Function
    ''' <summary>
    ''' Code 39 routine: the first ten values fill GETUCS5 columns 67 to 76, and the last five start
    ''' GETUCS2 at columns 108 to 112.
    ''' </summary>
    Public Function DGCIS39(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean

        Dim G1placeF5 As String = "C "
        Dim G2placeF5 As String = "39" 'F5
        Dim sCol As Integer = 0                  '集計シートカラムカウンタ
        Dim tableCol(3) As String         'シートカラム
        tableCol(0) = "NENDO" : tableCol(1) = "TUKI" : tableCol(2) = "TCD" : tableCol(3) = "HCD"

        '初期化
        DGCIS39 = False
        Try


            '修繕費　セット
            For i6 = 0 To inBufCnt1
                '得意先Ｃ 39  点検　保守　費用　セット
                If SRTWK(i6, 4) = G1placeF5 AndAlso SRTWK(i6, 5) = G2placeF5 AndAlso CBool(DSPFLG(SRTWK, i6)) Then
                    If DateTime.Parse(SRTWK(i6, 30)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString Or DateTime.Parse(SRTWK(i6, 30)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString Then
                        Continue For
                    End If
                    ' The first lookup, for GETUCS5, serves source columns 13 to 22 at an offset
                    ' of 54.
                    sCol = HYOU_SEARCH_FPD("SRTWK", i6, "GETUCS5", tableCol)
                    '表示
                    GETUCS5(sCol, 67) = Long.Parse(SRTWK(i6, 13)).ToString("000000000000").ToString                 '4月（３）
                    GETUCS5(sCol, 68) = Long.Parse(SRTWK(i6, 14)).ToString("000000000000").ToString                '5月（Ｇ）
                    GETUCS5(sCol, 69) = Long.Parse(SRTWK(i6, 15)).ToString("000000000000").ToString              '6月（I３４）
                    GETUCS5(sCol, 70) = Long.Parse(SRTWK(i6, 16)).ToString("000000000000").ToString             '7月（３５）
                    GETUCS5(sCol, 71) = Long.Parse(SRTWK(i6, 17)).ToString("000000000000").ToString             '8月（３８）
                    GETUCS5(sCol, 72) = Long.Parse(SRTWK(i6, 18)).ToString("000000000000").ToString               '9月  ４５
                    GETUCS5(sCol, 73) = Long.Parse(SRTWK(i6, 19)).ToString("000000000000").ToString               '10月Ｇ４５
                    GETUCS5(sCol, 74) = Long.Parse(SRTWK(i6, 20)).ToString("000000000000").ToString               '11月I４５
                    GETUCS5(sCol, 75) = Long.Parse(SRTWK(i6, 21)).ToString("000000000000").ToString               '12月４５
                    GETUCS5(sCol, 76) = Long.Parse(SRTWK(i6, 22)).ToString("000000000000").ToString               '1月 ４３

                    ' A new lookup is made because the target grid changes. Source columns 23 to
                    ' 27 map to GETUCS2 columns 108 to 112, an offset of 85.
                    sCol = HYOU_SEARCH_FPD("SRTWK", i6, "GETUCS2", tableCol)
                    GETUCS2(sCol, 108) = Long.Parse(SRTWK(i6, 23)).ToString("000000000000").ToString             '2月  ４３
                    GETUCS2(sCol, 109) = Long.Parse(SRTWK(i6, 24)).ToString("000000000000").ToString              '3月４３
                    GETUCS2(sCol, 110) = Long.Parse(SRTWK(i6, 25)).ToString("000000000000").ToString              '４6 修繕
                    GETUCS2(sCol, 111) = Long.Parse(SRTWK(i6, 26)).ToString("000000000000").ToString                '４6
                    GETUCS2(sCol, 112) = Long.Parse(SRTWK(i6, 27)).ToString("000000000000").ToString                 '4月（G43)
                End If
            Next i6

        Catch ex As Exception
            Throw New Exception("DGCIS39 " + ex.Message.ToString(), ex)
        End Try
        ' True is returned only after both grids have been written for every kept row.
        DGCIS39 = True    '終了
    End Function
    ''' <summary>
    ''' Code 40 routine: the values are spread over all four grids. One goes to GETUCS2 column 113,
    ''' six go to GETUCS3 columns 108 to 113, four go to GETUCS4 columns 102 to 105, and four go to
    ''' GETUCS5 columns 77 to 80. Each of these continues the run left by an earlier code.
    ''' </summary>
    Public Function DGCIS40(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean

        Dim G1placeF5 As String = "C "
        Dim G2placeF5 As String = "40" 'F5
        Dim sCol As Integer = 0                      '集計シートカラムカウンタ
        Dim tableCol(3) As String         'シートカラム
        tableCol(0) = "NENDO" : tableCol(1) = "TUKI" : tableCol(2) = "TCD" : tableCol(3) = "HCD"

        '初期化
        DGCIS40 = False
        Try


            '修繕費　セット
            For i6 = 0 To inBufCnt1
                '得意先Ｃ 40  点検　保守　費用　セット
                If SRTWK(i6, 4) = G1placeF5 AndAlso SRTWK(i6, 5) = G2placeF5 AndAlso CBool(DSPFLG(SRTWK, i6)) Then
                    If DateTime.Parse(SRTWK(i6, 30)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString Or DateTime.Parse(SRTWK(i6, 30)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString Then
                        Continue For
                    End If
                    ' This is the first of four lookups per kept row, one for each target grid.
                    ' Each result is used only for the writes that follow it.
                    sCol = HYOU_SEARCH_FPD("SRTWK", i6, "GETUCS2", tableCol)
                    '表示
                    GETUCS2(sCol, 113) = Long.Parse(SRTWK(i6, 13)).ToString("000000000000").ToString
                    ' Source columns 14 to 19 map to GETUCS3 columns 108 to 113, an offset of 94,
                    ' which extends the GETUCS3 run begun by DGCIS33 at column 103.
                    sCol = HYOU_SEARCH_FPD("SRTWK", i6, "GETUCS3", tableCol)
                    GETUCS3(sCol, 108) = Long.Parse(SRTWK(i6, 14)).ToString("000000000000").ToString               '4月（３）
                    GETUCS3(sCol, 109) = Long.Parse(SRTWK(i6, 15)).ToString("000000000000").ToString                '5月（Ｇ）
                    GETUCS3(sCol, 110) = Long.Parse(SRTWK(i6, 16)).ToString("000000000000").ToString               '6月（I３４）
                    GETUCS3(sCol, 111) = Long.Parse(SRTWK(i6, 17)).ToString("000000000000").ToString               '7月（３５）
                    GETUCS3(sCol, 112) = Long.Parse(SRTWK(i6, 18)).ToString("000000000000").ToString               '８月（３８）
                    GETUCS3(sCol, 113) = Long.Parse(SRTWK(i6, 19)).ToString("000000000000").ToString               '9月  ４５
                    ' Source columns 20 to 23 map to GETUCS4 columns 102 to 105, an offset of 82,
                    ' right after the block written by DGCIS34.
                    sCol = HYOU_SEARCH_FPD("SRTWK", i6, "GETUCS4", tableCol)
                    GETUCS4(sCol, 102) = Long.Parse(SRTWK(i6, 20)).ToString("000000000000").ToString               '10月Ｇ４５
                    GETUCS4(sCol, 103) = Long.Parse(SRTWK(i6, 21)).ToString("000000000000").ToString               '11月I４５
                    GETUCS4(sCol, 104) = Long.Parse(SRTWK(i6, 22)).ToString("000000000000").ToString               '12月４５
                    GETUCS4(sCol, 105) = Long.Parse(SRTWK(i6, 23)).ToString("000000000000").ToString               '1月 ４３

                    ' Source columns 24 to 27 map to GETUCS5 columns 77 to 80, an offset of 53,
                    ' filling the gap between the blocks of DGCIS39 and DGCIS41.
                    sCol = HYOU_SEARCH_FPD("SRTWK", i6, "GETUCS5", tableCol)
                    GETUCS5(sCol, 77) = Long.Parse(SRTWK(i6, 24)).ToString("000000000000").ToString               '2月  ４３
                    GETUCS5(sCol, 78) = Long.Parse(SRTWK(i6, 25)).ToString("000000000000").ToString               '3月４３
                    GETUCS5(sCol, 79) = Long.Parse(SRTWK(i6, 26)).ToString("000000000000").ToString               '４6 修繕
                    GETUCS5(sCol, 80) = Long.Parse(SRTWK(i6, 27)).ToString("000000000000").ToString                '４6

                End If
            Next i6

        Catch ex As Exception
            ' An exception partway through a row leaves the grids written before it in place. Only
            ' the rest of that row and the following rows are skipped.
            Throw New Exception("DGCIS40 " + ex.Message.ToString(), ex)
        End Try
        DGCIS40 = True    '終了
    End Function
    ''' <summary>
    ''' Code 41 routine: source columns 13 to 27 fill GETUCS5 columns 81 to 95, an offset of 68.
    ''' With DGCIS34 to DGCIS40, this leaves GETUCS5 columns 6 to 95 written without gaps.
    ''' </summary>
    Public Function DGCIS41(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean

        Dim G1placeF5 As String = "C "
        Dim G2placeF5 As String = "41" 'F5
        Dim sCol As Integer = 0                       '集計シートカラムカウンタ
        Dim tableCol(3) As String         'シートカラム
        tableCol(0) = "NENDO" : tableCol(1) = "TUKI" : tableCol(2) = "TCD" : tableCol(3) = "HCD"

        '初期化
        DGCIS41 = False
        Try


            '修繕費　セット
            For i6 = 0 To inBufCnt1
                '得意先Ｃ 41  点検　保守　費用　セット
                If SRTWK(i6, 4) = G1placeF5 AndAlso SRTWK(i6, 5) = G2placeF5 AndAlso CBool(DSPFLG(SRTWK, i6)) Then
                    ' The same inclusive year-month filter as the other routines, compared on the
                    ' six-digit keys of column 30 and the two bounds.
                    If DateTime.Parse(SRTWK(i6, 30)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString Or DateTime.Parse(SRTWK(i6, 30)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString Then
                        Continue For
                    End If
                    ' One lookup is enough because every value of this code lands in GETUCS5.
                    sCol = HYOU_SEARCH_FPD("SRTWK", i6, "GETUCS5", tableCol)
                    '表示
                    GETUCS5(sCol, 81) = Long.Parse(SRTWK(i6, 13)).ToString("000000000000").ToString                 '4月（３）
                    GETUCS5(sCol, 82) = Long.Parse(SRTWK(i6, 14)).ToString("000000000000").ToString                '5月（Ｇ）
                    GETUCS5(sCol, 83) = Long.Parse(SRTWK(i6, 15)).ToString("000000000000").ToString               '6月（I３４）
                    GETUCS5(sCol, 84) = Long.Parse(SRTWK(i6, 16)).ToString("000000000000").ToString             '7月（３５）
                    GETUCS5(sCol, 85) = Long.Parse(SRTWK(i6, 17)).ToString("000000000000").ToString             '8月（３８）
                    GETUCS5(sCol, 86) = Long.Parse(SRTWK(i6, 18)).ToString("000000000000").ToString              '9月  ４５
                    GETUCS5(sCol, 87) = Long.Parse(SRTWK(i6, 19)).ToString("000000000000").ToString               '10月Ｇ４５
                    GETUCS5(sCol, 88) = Long.Parse(SRTWK(i6, 20)).ToString("000000000000").ToString               '11月I４５
                    GETUCS5(sCol, 89) = Long.Parse(SRTWK(i6, 21)).ToString("000000000000").ToString               '12月４５
                    GETUCS5(sCol, 90) = Long.Parse(SRTWK(i6, 22)).ToString("000000000000").ToString               '1月 ４３
                    GETUCS5(sCol, 91) = Long.Parse(SRTWK(i6, 23)).ToString("000000000000").ToString               '2月  ４３
                    GETUCS5(sCol, 92) = Long.Parse(SRTWK(i6, 24)).ToString("000000000000").ToString               '3月４３
                    GETUCS5(sCol, 93) = Long.Parse(SRTWK(i6, 25)).ToString("000000000000").ToString              '４6 修繕
                    GETUCS5(sCol, 94) = Long.Parse(SRTWK(i6, 26)).ToString("000000000000").ToString                '４6
                    GETUCS5(sCol, 95) = Long.Parse(SRTWK(i6, 27)).ToString("000000000000").ToString               '4月（G43)（48)
                End If
            Next i6

        Catch ex As Exception
            Throw New Exception("DGCIS41 " + ex.Message.ToString(), ex)
        End Try
        ' Reached only when every kept code-41 row has been copied without an exception.
        DGCIS41 = True    '終了


    End Function
End Class
End Namespace
