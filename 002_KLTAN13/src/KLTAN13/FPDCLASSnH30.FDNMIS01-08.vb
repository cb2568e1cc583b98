' Builds the shared table 別表MS from the work rows in SRTWK. Each of eight methods handles one code
' in column 5 ("01" to "08") and takes only rows whose column 4 is "M ", for which DSPFLG returns
' True, and whose column 29 lies between the start and end bounds. FDNMIS01 must run first: it
' re-dimensions 別表MS, discarding earlier contents, and appends one keyed row per match. FDNMIS02
' to FDNMIS08 never resize the table; they ask HYOU_SEARCH_FPD2 for a row index and fill their own
' column block in that row. Each method either returns True or throws an exception whose message
' starts with its name.
Option Strict Off
Imports System.Data.SqlClient
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Creates the rows that FDNMIS02 to FDNMIS08 later write into. Matching rows are packed from
    ''' row 0 upward in SRTWK order, so unmatched SRTWK rows leave no gaps in 別表MS.
    ''' </summary>
    Public Function FDNMIS01(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        '決算整理前残高試算表データセット
        Dim KBN As String = "M "
        ' Selects which SRTWK rows feed the base columns 7 to 21. Each later method uses its own
        ' code for its own block.
        Dim TCD As String = "01"
        Dim i As Integer
        ' Next free output row, advanced only when a row is actually written.
        Dim wMIC As Integer = 0
        ' Sized to inBufCnt1 + 1 rows and 261 columns (0 to 260), so every SRTWK row could match
        ' without overflow. ReDim without Preserve clears anything earlier calls left, which is
        ' why this method must precede FDNMIS02 to FDNMIS08.
        ReDim 別表MS(inBufCnt1, 260)
        ' Stays False only until the Try ends; a failure leaves through the rethrow below, so
        ' callers see either True or an exception.
        FDNMIS01 = False

        Try
            ' Scans every buffered work row, using inBufCnt1 as an inclusive upper index.
            For i = 0 To inBufCnt1
                ' AndAlso skips the DSPFLG call for rows whose category or code already differ.
                If KBN = SRTWK(i, 4) AndAlso TCD = SRTWK(i, 5) Then
                    If DSPFLG(SRTWK, i) = True Then
                        ' Compares column 29 and the bounds as raw text, unlike the later methods,
                        ' which reformat both sides as yyyyMMdd first. The result is chronological
                        ' only when all three strings share one layout. For example, "2021/4/1"
                        ' sorts after "2021/10/1". The GoTo skips the row without writing or
                        ' advancing wMIC.
                        If SRTWK(i, 29) < g開始年度 Or SRTWK(i, 29) > g終了年度 Then GoTo FDNMIS01_NEXT
                        ' Under Option Strict Off the string converts implicitly to Date. Text
                        ' that cannot be read as a date throws, and the Catch below reports it
                        ' under this method's name.
                        Dim NENDO As Date = SRTWK(i, 29)
                        ' Six zeros between the year and the codes in the key built in column 6.
                        ' Column layout for the row: 0 holds column 29 as given; 2 is the type
                        ' code padded to two digits ("7" gives "07"); 3 is the product code padded
                        ' to three digits; 1, 4, 5 and 102 are fixed fillers; 7 to 21 copy SRTWK
                        ' columns 13 to 27 in order. The key concatenates the SRTWK codes
                        ' unpadded. With a 2021 date, "03" and "012" it becomes
                        ' "20210000000301200". Each amount is a Long padded to 12 digits, so 45
                        ' gives "000000000045" and a negative value keeps its minus sign in front.
                        Dim PRD As String = "000000"

                        別表MS(wMIC, 0) = SRTWK(i, 29)  '年度（１月～１２月データ）
                        別表MS(wMIC, 1) = ""
                        別表MS(wMIC, 2) = Integer.Parse(SRTWK(i, 2)).ToString("00")    '種類コード
                        別表MS(wMIC, 3) = Integer.Parse(SRTWK(i, 3)).ToString("000")    '品名コード
                        別表MS(wMIC, 4) = "00"
                        別表MS(wMIC, 5) = "0"
                        別表MS(wMIC, 102) = "0"
                        別表MS(wMIC, 6) = NENDO.ToString("yyyy").ToString & PRD & SRTWK(i, 2) & SRTWK(i, 3) & "00" '種類コード～コード末
                        別表MS(wMIC, 7) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")        '月計　数量
                        別表MS(wMIC, 8) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")        '月計　単価
                        別表MS(wMIC, 9) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")        '月計　金額

                        別表MS(wMIC, 10) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")        '累計　数量
                        別表MS(wMIC, 11) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")        '累計　単価
                        別表MS(wMIC, 12) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")        '累計　金額

                        別表MS(wMIC, 13) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")        '前年度消費　数量
                        別表MS(wMIC, 14) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")        '前年度消費　単価
                        別表MS(wMIC, 15) = Long.Parse(SRTWK(i, 21)).ToString("000000000000")        '前年度消費　金額

                        別表MS(wMIC, 16) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")        '月計　差在高数量
                        別表MS(wMIC, 17) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")        '月計　差在高単価
                        別表MS(wMIC, 18) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")        '月計　差在高金額

                        別表MS(wMIC, 19) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")        '累計　差在高数量
                        別表MS(wMIC, 20) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")        '累計　差在高単価
                        別表MS(wMIC, 21) = Long.Parse(SRTWK(i, 27)).ToString("000000000000")        '累計　差在高金額

                        ' Advancing only after a full write keeps rows contiguous, so the number
                        ' of rows created equals the final wMIC.
                        wMIC = wMIC + 1
                    End If
                End If
' Jump target for filtered-out rows, so the loop continues with the next i.
FDNMIS01_NEXT:
            Next
        Catch ex As Exception
            ' Wraps any failure, such as Long.Parse on a blank or non-numeric amount, with the
            ' method name prefixed and the original exception kept as InnerException.
            Throw New Exception("FDNMIS01 " & ex.Message, ex)
        End Try

        ' Reached only when every matching row has been processed without an exception.
        FDNMIS01 = True

    End Function
    ''' <summary>
    ''' Adds the code "02" figures to the rows FDNMIS01 created. It writes columns 22 to 36, which
    ''' follow the base block 7 to 21 and copy SRTWK columns 13 to 27 in the same order.
    ''' </summary>
    Public Function FDNMIS02(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        '決算整理前残高試算表データセット
        Dim KBN As String = "M "
        ' Source code for this method's block, columns 22 to 36.
        Dim TCD As String = "02"
        Dim i As Integer
        ' Declared to mirror FDNMIS01; rows here are located through HYOU_SEARCH_FPD2 instead.
        Dim wMIC As Integer = 0

        '転記先項目
        Dim hyouMTitle() As String = {"NENDO", "TUKI", "TCD", "HCD", "区分"}
        ' Row of 別表MS returned by HYOU_SEARCH_FPD2, used directly as the first subscript of every
        ' write below.
        Dim Index As Integer

        ' As in FDNMIS01, the function returns True or throws; it never returns False.
        FDNMIS02 = False

        Try
            ' Same inclusive scan over SRTWK rows 0 to inBufCnt1 as FDNMIS01.
            For i = 0 To inBufCnt1
                If KBN = SRTWK(i, 4) AndAlso TCD = SRTWK(i, 5) Then
                    If DSPFLG(SRTWK, i) = True Then
                        ' Both sides are parsed as dates and reformatted as fixed-width yyyyMMdd
                        ' text, so string order matches date order. For example, "20210401" >
                        ' "20210331". Bounds are inclusive. An unparseable date in column 29 or in
                        ' either bound throws and is reported through the Catch.
                        If DateTime.Parse(SRTWK(i, 29)).ToString("yyyyMMdd") < DateTime.Parse(g開始年度).ToString("yyyyMMdd") Or DateTime.Parse(SRTWK(i, 29)).ToString("yyyyMMdd") > DateTime.Parse(g終了年度).ToString("yyyyMMdd") Then GoTo FDNMIS02_NEXT
                        ' The key names in hyouMTitle and the row number i are passed along with
                        ' the table names as strings. The returned index is not checked here
                        ' before use.
                        Index = HYOU_SEARCH_FPD2("SRTWK", i, "別表MS", hyouMTitle)
                        別表MS(Index, 22) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")      '月計　数量
                        別表MS(Index, 23) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")      '月計　単価
                        別表MS(Index, 24) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")      '月計　金額

                        別表MS(Index, 25) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")        '累計　数量
                        別表MS(Index, 26) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")        '累計　単価
                        別表MS(Index, 27) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")        '累計　金額
                        別表MS(Index, 28) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")        '前年度　数量
                        別表MS(Index, 29) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")        '前年度　単価
                        別表MS(Index, 30) = Long.Parse(SRTWK(i, 21)).ToString("000000000000")        '前年度　金額

                        別表MS(Index, 31) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")      '月計　差在高　数量
                        別表MS(Index, 32) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")      '月計　差在高　単価
                        別表MS(Index, 33) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")      '月計　差在高　金額

                        別表MS(Index, 34) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")        '累計　差在高　数量
                        別表MS(Index, 35) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")        '累計　差在高　単価
                        別表MS(Index, 36) = Long.Parse(SRTWK(i, 27)).ToString("000000000000")        '累計　差在高　金額
                    End If
                End If
' Jump target for rows outside the date range.
FDNMIS02_NEXT:
            Next
        Catch ex As Exception
            ' Rethrows with "FDNMIS02 " prefixed so the failing step can be identified.
            Throw New Exception("FDNMIS02 " & ex.Message, ex)
        End Try

        FDNMIS02 = True

    End Function
    ''' <summary>
    ''' Adds the code "03" figures, writing columns 37 to 51, which map to SRTWK columns 13 to 27
    ''' like the earlier blocks.
    ''' </summary>
    Public Function FDNMIS03(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        '決算整理前残高試算表データセット
        Dim KBN As String = "M "
        ' Source code for columns 37 to 51.
        Dim TCD As String = "03"
        Dim i As Integer
        Dim wMIC As Integer = 0

        '転記先項目
        Dim hyouMTitle() As String = {"NENDO", "TUKI", "TCD", "HCD", "区分"}
        ' Row returned by HYOU_SEARCH_FPD2 for the current SRTWK row.
        Dim Index As Integer

        FDNMIS03 = False

        Try
            ' Inclusive scan over every buffered work row.
            For i = 0 To inBufCnt1
                If KBN = SRTWK(i, 4) AndAlso TCD = SRTWK(i, 5) Then
                    If DSPFLG(SRTWK, i) = True Then
                        ' Inclusive date range check on yyyyMMdd text, identical to FDNMIS02.
                        If DateTime.Parse(SRTWK(i, 29)).ToString("yyyyMMdd") < DateTime.Parse(g開始年度).ToString("yyyyMMdd") Or DateTime.Parse(SRTWK(i, 29)).ToString("yyyyMMdd") > DateTime.Parse(g終了年度).ToString("yyyyMMdd") Then GoTo FDNMIS03_NEXT
                        ' Every write below goes to this one row, so the row returned must exist
                        ' within the bounds set by FDNMIS01.
                        Index = HYOU_SEARCH_FPD2("SRTWK", i, "別表MS", hyouMTitle)
                        別表MS(Index, 37) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")       '月計　数量
                        別表MS(Index, 38) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")       '月計　単価
                        別表MS(Index, 39) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")       '月計　金額

                        別表MS(Index, 40) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")        '累計　数量
                        別表MS(Index, 41) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")        '累計　単価
                        別表MS(Index, 42) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")        '累計　金額
                        別表MS(Index, 43) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")        '前年度　数量
                        別表MS(Index, 44) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")        '前年度　単価
                        別表MS(Index, 45) = Long.Parse(SRTWK(i, 21)).ToString("000000000000")        '前年度　金額

                        別表MS(Index, 46) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")     '月計　差在高　数量
                        別表MS(Index, 47) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")     '月計　差在高　単価
                        別表MS(Index, 48) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")     '月計　差在高　金額

                        別表MS(Index, 49) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")        '累計　差在高　数量
                        別表MS(Index, 50) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")        '累計　差在高　単価
                        別表MS(Index, 51) = Long.Parse(SRTWK(i, 27)).ToString("000000000000")        '累計　差在高　金額
                    End If
                End If
FDNMIS03_NEXT:
            Next
        Catch ex As Exception
            ' Prefixes the method name to the wrapped failure.
            Throw New Exception("FDNMIS03 " & ex.Message, ex)
        End Try

        FDNMIS03 = True

    End Function
    ''' <summary>
    ''' Adds only the code "04" monthly quantity, in the single column 52. The next block therefore
    ''' starts at 53, not 67.
    ''' </summary>
    Public Function FDNMIS04(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        '決算整理前残高試算表データセット
        Dim KBN As String = "M "
        ' Source code for column 52.
        Dim TCD As String = "04"
        Dim i As Integer
        Dim wMIC As Integer = 0

        '転記先項目
        Dim hyouMTitle() As String = {"NENDO", "TUKI", "TCD", "HCD", "区分"}
        Dim Index As Integer

        FDNMIS04 = False

        Try
            ' Inclusive scan over every buffered work row.
            For i = 0 To inBufCnt1
                If KBN = SRTWK(i, 4) AndAlso TCD = SRTWK(i, 5) Then
                    If DSPFLG(SRTWK, i) = True Then
                        ' Same inclusive yyyyMMdd range test as the other lookup methods.
                        If DateTime.Parse(SRTWK(i, 29)).ToString("yyyyMMdd") < DateTime.Parse(g開始年度).ToString("yyyyMMdd") Or DateTime.Parse(SRTWK(i, 29)).ToString("yyyyMMdd") > DateTime.Parse(g終了年度).ToString("yyyyMMdd") Then GoTo FDNMIS04_NEXT
                        ' Locates the target row; only SRTWK column 13 is read afterwards.
                        Index = HYOU_SEARCH_FPD2("SRTWK", i, "別表MS", hyouMTitle)
                        別表MS(Index, 52) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")       '月計　数量
                    End If
                End If
FDNMIS04_NEXT:
            Next
        Catch ex As Exception
            ' Prefixes the method name to the wrapped failure.
            Throw New Exception("FDNMIS04 " & ex.Message, ex)
        End Try

        FDNMIS04 = True

    End Function
    ''' <summary>
    ''' Adds the code "05" figures, writing columns 53 to 67 from SRTWK columns 13 to 27 in order.
    ''' </summary>
    Public Function FDNMIS05(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        '決算整理前残高試算表データセット
        Dim KBN As String = "M "
        ' Source code for columns 53 to 67.
        Dim TCD As String = "05"
        Dim i As Integer
        Dim wMIC As Integer = 0

        '転記先項目
        Dim hyouMTitle() As String = {"NENDO", "TUKI", "TCD", "HCD", "区分"}
        Dim Index As Integer

        FDNMIS05 = False

        Try
            ' Inclusive scan over every buffered work row.
            For i = 0 To inBufCnt1
                If KBN = SRTWK(i, 4) AndAlso TCD = SRTWK(i, 5) Then
                    If DSPFLG(SRTWK, i) = True Then
                        ' Inclusive date filter; a skipped row leaves columns 53 to 67 of its
                        ' target row as they were.
                        If DateTime.Parse(SRTWK(i, 29)).ToString("yyyyMMdd") < DateTime.Parse(g開始年度).ToString("yyyyMMdd") Or DateTime.Parse(SRTWK(i, 29)).ToString("yyyyMMdd") > DateTime.Parse(g終了年度).ToString("yyyyMMdd") Then GoTo FDNMIS05_NEXT
                        ' Target row for the fifteen values written below.
                        Index = HYOU_SEARCH_FPD2("SRTWK", i, "別表MS", hyouMTitle)
                        別表MS(Index, 53) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")      '月計　数量
                        別表MS(Index, 54) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")      '月計　単価
                        別表MS(Index, 55) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")      '月計　金額

                        別表MS(Index, 56) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")        '累計　数量
                        別表MS(Index, 57) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")        '累計　単価
                        別表MS(Index, 58) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")        '累計　金額
                        別表MS(Index, 59) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")        '前年度　数量
                        別表MS(Index, 60) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")        '前年度　単価
                        別表MS(Index, 61) = Long.Parse(SRTWK(i, 21)).ToString("000000000000")        '前年度　金額

                        別表MS(Index, 62) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")     '月計　差在高　数量
                        別表MS(Index, 63) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")     '月計　差在高　単価
                        別表MS(Index, 64) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")     '月計　差在高　金額

                        別表MS(Index, 65) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")        '累計　差在高　数量
                        別表MS(Index, 66) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")        '累計　差在高　単価
                        別表MS(Index, 67) = Long.Parse(SRTWK(i, 27)).ToString("000000000000")        '累計　差在高　金額
                    End If
                End If
FDNMIS05_NEXT:
            Next
        Catch ex As Exception
            ' Prefixes the method name to the wrapped failure.
            Throw New Exception("FDNMIS05 " & ex.Message, ex)
        End Try

        FDNMIS05 = True

    End Function
    ''' <summary>
    ''' Adds the code "06" figures, writing columns 68 to 82, 15 columns after the code "05" block.
    ''' </summary>
    Public Function FDNMIS06(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        '決算整理前残高試算表データセット
        Dim KBN As String = "M "
        ' Source code for columns 68 to 82.
        Dim TCD As String = "06"
        Dim i As Integer
        Dim wMIC As Integer = 0

        '転記先項目
        Dim hyouMTitle() As String = {"NENDO", "TUKI", "TCD", "HCD", "区分"}
        Dim Index As Integer

        FDNMIS06 = False

        Try
            ' Inclusive scan over every buffered work row.
            For i = 0 To inBufCnt1
                If KBN = SRTWK(i, 4) AndAlso TCD = SRTWK(i, 5) Then
                    If DSPFLG(SRTWK, i) = True Then
                        ' Inclusive yyyyMMdd range test against the start and end bounds.
                        If DateTime.Parse(SRTWK(i, 29)).ToString("yyyyMMdd") < DateTime.Parse(g開始年度).ToString("yyyyMMdd") Or DateTime.Parse(SRTWK(i, 29)).ToString("yyyyMMdd") > DateTime.Parse(g終了年度).ToString("yyyyMMdd") Then GoTo FDNMIS06_NEXT
                        ' Target row for the fifteen values written below.
                        Index = HYOU_SEARCH_FPD2("SRTWK", i, "別表MS", hyouMTitle)
                        別表MS(Index, 68) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")       '月計　数量
                        別表MS(Index, 69) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")       '月計　単価
                        別表MS(Index, 70) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")       '月計　金額

                        別表MS(Index, 71) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")          '累計　数量
                        別表MS(Index, 72) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")          '累計　単価
                        別表MS(Index, 73) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")          '累計　金額
                        別表MS(Index, 74) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")          '前年度　数量
                        別表MS(Index, 75) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")          '前年度　単価
                        別表MS(Index, 76) = Long.Parse(SRTWK(i, 21)).ToString("000000000000")          '前年度　金額

                        別表MS(Index, 77) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")     '月計　差在高　数量
                        別表MS(Index, 78) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")     '月計　差在高　単価
                        別表MS(Index, 79) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")     '月計　差在高　金額

                        別表MS(Index, 80) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")        '累計　差在高　数量
                        別表MS(Index, 81) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")        '累計　差在高　単価
                        別表MS(Index, 82) = Long.Parse(SRTWK(i, 27)).ToString("000000000000")        '累計　差在高　金額
                    End If
                End If
FDNMIS06_NEXT:
            Next
        Catch ex As Exception
            ' Prefixes the method name to the wrapped failure.
            Throw New Exception("FDNMIS06 " & ex.Message, ex)
        End Try

        FDNMIS06 = True

    End Function
    ''' <summary>
    ''' Adds the code "07" figures, writing columns 83 to 97 from SRTWK columns 13 to 27.
    ''' </summary>
    Public Function FDNMIS07(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        '決算整理前残高試算表データセット
        Dim KBN As String = "M "
        ' Source code for columns 83 to 97.
        Dim TCD As String = "07"
        Dim i As Integer
        Dim wMIC As Integer = 0

        '転記先項目
        Dim hyouMTitle() As String = {"NENDO", "TUKI", "TCD", "HCD", "区分"}
        Dim Index As Integer

        FDNMIS07 = False

        Try
            ' Inclusive scan over every buffered work row.
            For i = 0 To inBufCnt1
                If KBN = SRTWK(i, 4) AndAlso TCD = SRTWK(i, 5) Then
                    If DSPFLG(SRTWK, i) = True Then
                        ' Inclusive yyyyMMdd range test against the start and end bounds.
                        If DateTime.Parse(SRTWK(i, 29)).ToString("yyyyMMdd") < DateTime.Parse(g開始年度).ToString("yyyyMMdd") Or DateTime.Parse(SRTWK(i, 29)).ToString("yyyyMMdd") > DateTime.Parse(g終了年度).ToString("yyyyMMdd") Then GoTo FDNMIS07_NEXT
                        ' Target row for the fifteen values written below.
                        Index = HYOU_SEARCH_FPD2("SRTWK", i, "別表MS", hyouMTitle)
                        別表MS(Index, 83) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")      '月計　数量
                        別表MS(Index, 84) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")      '月計　単価
                        別表MS(Index, 85) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")      '月計　金額

                        別表MS(Index, 86) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")          '累計　数量
                        別表MS(Index, 87) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")          '累計　単価
                        別表MS(Index, 88) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")          '累計　金額
                        別表MS(Index, 89) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")          '前年度　数量
                        別表MS(Index, 90) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")          '前年度　単価
                        別表MS(Index, 91) = Long.Parse(SRTWK(i, 21)).ToString("000000000000")          '前年度　金額

                        別表MS(Index, 92) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")     '月計　差在高　数量
                        別表MS(Index, 93) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")     '月計　差在高　単価
                        別表MS(Index, 94) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")     '月計　差在高　金額

                        別表MS(Index, 95) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")        '累計　差在高　数量
                        別表MS(Index, 96) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")        '累計　差在高　単価
                        別表MS(Index, 97) = Long.Parse(SRTWK(i, 27)).ToString("000000000000")        '累計　差在高　金額
                    End If
                End If
FDNMIS07_NEXT:
            Next
        Catch ex As Exception
            ' Prefixes the method name to the wrapped failure.
            Throw New Exception("FDNMIS07 " & ex.Message, ex)
        End Try

        FDNMIS07 = True

    End Function
    ''' <summary>
    ''' Adds only the code "08" monthly quantity, in column 98. That is the highest column filled by
    ''' these methods apart from the filler FDNMIS01 writes at 102.
    ''' </summary>
    Public Function FDNMIS08(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        '決算整理前残高試算表データセット
        Dim KBN As String = "M "
        ' Source code for column 98.
        Dim TCD As String = "08"
        Dim i As Integer
        Dim wMIC As Integer = 0

        '転記先項目
        Dim hyouMTitle() As String = {"NENDO", "TUKI", "TCD", "HCD", "区分"}
        Dim Index As Integer

        FDNMIS08 = False

        Try
            ' Inclusive scan over every buffered work row.
            For i = 0 To inBufCnt1
                If KBN = SRTWK(i, 4) AndAlso TCD = SRTWK(i, 5) Then
                    If DSPFLG(SRTWK, i) = True Then
                        ' Inclusive yyyyMMdd range test against the start and end bounds.
                        If DateTime.Parse(SRTWK(i, 29)).ToString("yyyyMMdd") < DateTime.Parse(g開始年度).ToString("yyyyMMdd") Or DateTime.Parse(SRTWK(i, 29)).ToString("yyyyMMdd") > DateTime.Parse(g終了年度).ToString("yyyyMMdd") Then GoTo FDNMIS08_NEXT
                        ' Target row; only SRTWK column 13 is read afterwards.
                        Index = HYOU_SEARCH_FPD2("SRTWK", i, "別表MS", hyouMTitle)
                        別表MS(Index, 98) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")       '月計　数量
                    End If
                End If
FDNMIS08_NEXT:
            Next
        Catch ex As Exception
            ' Prefixes the method name to the wrapped failure.
            Throw New Exception("FDNMIS08 " & ex.Message, ex)
        End Try

        ' Reached only when every matching row has been processed without an exception.
        FDNMIS08 = True

    End Function
End Class
End Namespace
