Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' 当処理を行うメソッドの最後で所定のデータのINS/UPD
    ''' </summary>
    Function FDGVIS012(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        '値の設定
        Dim HYOU As String = "01"

        ' This is the next free schedule row. It grows by at most one per SRTWK row, so it stays
        ' within the inBufCnt1 bound set below.
        Dim WRK_RETURN As Integer = 0

        ' The bounds are upper bounds, so this gives inBufCnt1 + 1 rows and 261 columns (0 to
        ' 260). It also discards earlier contents, so this method must run before the other table
        ' methods, which only write into the array as left here.
        ReDim 別表VS(inBufCnt1, 260)

        ' Every exception is rethrown below, so the function either returns True or throws. False
        ' never reaches a caller.
        FDGVIS012 = False
        ' Everything from the ledger scan down to the last column write sits in this Try, so a
        ' failure on any row stops the scan at once and the True assignment below is never
        ' reached.
        Try
            ' mySrtKey holds column 4 of the current ledger row, the kind code that decides
            ' whether the row is looked at any further.
            Dim mySrtKey As String
            ' myHYOU holds column 5 of the current row, the table code; only rows whose code
            ' equals HYOU, "01" here, reach the copy below.
            Dim myHYOU As String

            ' BRW_IDX is both the loop counter and the source row for every SRTWK column read
            ' below, while WRK_RETURN is the target row in 別表VS.
            Dim BRW_IDX As Integer
            ' STM_DATE and EDM_DATE are used only to format KEY_CODE1 and are reassigned for every
            ' kept row.
            Dim STM_DATE As Date
            Dim EDM_DATE As Date

            ' The scan runs from 0 through inBufCnt1 inclusive, the same bound as the first
            ' dimension of the ReDim above, so with inBufCnt1 = 9 ten ledger rows are checked and
            ' at most ten schedule rows are filled.
            For BRW_IDX = 0 To inBufCnt1 Step 1
                ' Column 4 is read as text and matched exactly by the Select below, so a kind code
                ' with different spacing or case falls through with no action.
                mySrtKey = SRTWK(BRW_IDX, 4)
                ' A row whose kind is not in the Case list leaves the Select without touching
                ' 別表VS, and the loop goes on to the next ledger row.
                Select Case mySrtKey
                    ' Kind codes must match exactly, including the trailing space in "V ". Any
                    ' other kind is skipped.
                    Case "V ", "V2", "V3", "V4", "V5"
                        ' The table code is read only after the kind has matched, so rows of other
                        ' kinds are never checked against HYOU.
                        myHYOU = SRTWK(BRW_IDX, 5)
                        ' A row counts only if DSPFLG's result converts to True and the month of
                        ' its end date (column 30) lies within the requested months, both ends
                        ' included. Months compare as six-digit yyyyMM text, which orders like the
                        ' dates: "202304" < "202311". The start date in column 29 is not checked.
                        ' DateTime.Parse follows the current culture and throws on text it cannot
                        ' read.
                        If HYOU = myHYOU Then
                            'フラグが表示なら集計にカウント
                            If CBool(DSPFLG(SRTWK, BRW_IDX)) = True Then
                                '対象月チェック
                                If DateTime.Parse(SRTWK(BRW_IDX, 30)).ToString("yyyyMM") < DateTime.Parse(g開始年月).ToString("yyyyMM") Or
                                    DateTime.Parse(SRTWK(BRW_IDX, 30)).ToString("yyyyMM") > DateTime.Parse(g終了年月).ToString("yyyyMM") Then
                                    ' A skipped row creates no schedule row and does not advance
                                    ' WRK_RETURN.
                                    Continue For
                                End If

                                ' Text is assigned to Date by implicit conversion, so columns 29
                                ' and 30 must hold text that converts to a date.
                                STM_DATE = SRTWK(BRW_IDX, 29)
                                ' Column 30 is converted again here after the month test has
                                ' already parsed it, and EDM_DATE supplies the year and month part
                                ' of the key.
                                EDM_DATE = SRTWK(BRW_IDX, 30)
                                ' KEY_CODE1 is declared inside the loop, so each kept row builds
                                ' its own key from scratch and nothing carries over from the
                                ' previous row.
                                Dim KEY_CODE1 As String
                                ' The key is the start year, the end year-month, the raw text of
                                ' columns 2 and 3, then "00". Start 2023-04-01, end 2023-06-30 and
                                ' columns "1" and "5" give "20232023061500". Columns 2 and 3 go in
                                ' unpadded here, while schedule columns 2 and 3 get padded copies.
                                KEY_CODE1 = STM_DATE.ToString("yyyy") & EDM_DATE.ToString("yyyyMM") & SRTWK(BRW_IDX, 2) & SRTWK(BRW_IDX, 3) & "00"
                                別表VS(WRK_RETURN, 0) = SRTWK(BRW_IDX, 29)
                                別表VS(WRK_RETURN, 1) = SRTWK(BRW_IDX, 30)
                                別表VS(WRK_RETURN, 2) = Integer.Parse(SRTWK(BRW_IDX, 2)).ToString("00")
                                別表VS(WRK_RETURN, 3) = Integer.Parse(SRTWK(BRW_IDX, 3)).ToString("000")
                                別表VS(WRK_RETURN, 6) = KEY_CODE1
                                別表VS(WRK_RETURN, 4) = "00"
                                別表VS(WRK_RETURN, 5) = If(SRTWK(BRW_IDX, 4) = "V2", 2, If(SRTWK(BRW_IDX, 4) = "V3", 3, If(SRTWK(BRW_IDX, 4) = "V4", 4, If(SRTWK(BRW_IDX, 4) = "V5", 5, 0))))
                                別表VS(WRK_RETURN, 160) = "0"
                                別表VS(WRK_RETURN, 7) = Long.Parse(SRTWK(BRW_IDX, 13)).ToString("000000000000")
                                別表VS(WRK_RETURN, 8) = Long.Parse(SRTWK(BRW_IDX, 14)).ToString("000000000000")
                                別表VS(WRK_RETURN, 9) = Long.Parse(SRTWK(BRW_IDX, 15)).ToString("000000000000")
                                別表VS(WRK_RETURN, 10) = Long.Parse(SRTWK(BRW_IDX, 16)).ToString("000000000000")
                                別表VS(WRK_RETURN, 12) = Long.Parse(SRTWK(BRW_IDX, 17)).ToString("000000000000")
                                別表VS(WRK_RETURN, 18) = Long.Parse(SRTWK(BRW_IDX, 18)).ToString("000000000000")
                                別表VS(WRK_RETURN, 19) = Long.Parse(SRTWK(BRW_IDX, 19)).ToString("000000000000")
                                別表VS(WRK_RETURN, 20) = Long.Parse(SRTWK(BRW_IDX, 20)).ToString("000000000000")
                                別表VS(WRK_RETURN, 21) = Long.Parse(SRTWK(BRW_IDX, 21)).ToString("000000000000")
                                別表VS(WRK_RETURN, 23) = Long.Parse(SRTWK(BRW_IDX, 22)).ToString("000000000000")
                                別表VS(WRK_RETURN, 30) = Long.Parse(SRTWK(BRW_IDX, 23)).ToString("000000000000")
                                別表VS(WRK_RETURN, 31) = Long.Parse(SRTWK(BRW_IDX, 24)).ToString("000000000000")
                                別表VS(WRK_RETURN, 32) = Long.Parse(SRTWK(BRW_IDX, 25)).ToString("000000000000")
                                別表VS(WRK_RETURN, 33) = Long.Parse(SRTWK(BRW_IDX, 26)).ToString("000000000000")
                                別表VS(WRK_RETURN, 35) = Long.Parse(SRTWK(BRW_IDX, 27)).ToString("000000000000")
                                ' Column 5 gets 2 to 5 for "V2" to "V5" and 0 for "V ". Amounts
                                ' are stored as 12-digit zero-padded text: 1234 becomes
                                ' "000000001234" and -5 becomes "-000000000005". Wider values keep
                                ' all their digits. Long.Parse throws on empty or non-numeric
                                ' text, which ends the whole batch.
                                WRK_RETURN = WRK_RETURN + 1
                            End If
                        End If
                End Select

            Next BRW_IDX

        Catch ex As Exception
            ' The method name is put in front of the message and the original exception is kept as
            ' inner. Rows already written stay in 別表VS.
            Throw New Exception("FDGVIS012 " + ex.Message, ex)
        End Try
        ' This line is reached only when the whole scan ends without an exception; if no row
        ' matches, the result is still True and 別表VS holds no copied rows.
        FDGVIS012 = True
    End Function

    ''' <summary>
    ''' 当処理を行うメソッドの最後で所定のデータのINS/UPD
    ''' </summary>
    Function FDGVIS022(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        '値の設定
        Dim HYOU As String = "02"

        ' The five key names and both array names are passed as text to HYOU_SEARCH_FPD2. Its
        ' result is used directly as the row index into 別表VS.
        Const K_COUNT As Integer = 5
        ' No running counter is kept here as in FDGVIS012: each kept row gets its target row from
        ' the lookup, so the starting 0 is never used as an index.
        Dim WRK_RETURN As Integer = 0

        ' The key array has K_COUNT slots, indices 0 to 4, one for each key name assigned below.
        Dim WRK_KEYS(K_COUNT - 1) As String
        ' The key names are passed to HYOU_SEARCH_FPD2 in this order, NENDO first and 区分 last,
        ' together with the names of the source and target arrays.
        WRK_KEYS(0) = "NENDO"
        WRK_KEYS(1) = "TUKI"
        WRK_KEYS(2) = "TCD"
        WRK_KEYS(3) = "HCD"
        ' Every later table method builds the same five names in the same order, so each table
        ' looks up its target row with the same key.
        WRK_KEYS(4) = "区分"

        ' As in FDGVIS012, the Catch always rethrows, so this False is never what a caller
        ' receives.
        FDGVIS022 = False
        ' A failed lookup, date parse, flag conversion or amount parse all end up in the Catch
        ' below and stop the scan.
        Try
            Dim mySrtKey As String
            Dim myHYOU As String

            Dim BRW_IDX As Integer

            ' The ledger is scanned in the same order as in FDGVIS012, and each row must pass the
            ' same kind, table code, flag and month tests, here for table code "02".
            For BRW_IDX = 0 To inBufCnt1 Step 1
                mySrtKey = SRTWK(BRW_IDX, 4)
                ' Only the five kinds listed reach the table-code test; any other kind is skipped
                ' without being looked up.
                Select Case mySrtKey
                    Case "V ", "V2", "V3", "V4", "V5"
                        myHYOU = SRTWK(BRW_IDX, 5)
                        ' A row of table "01" is ignored here even though FDGVIS012 used it to
                        ' build a schedule row, because each table method handles only its own
                        ' code.
                        If HYOU = myHYOU Then
                            'フラグが表示なら集計にカウント
                            If CBool(DSPFLG(SRTWK, BRW_IDX)) = True Then
                                '対象月チェック
                                If DateTime.Parse(SRTWK(BRW_IDX, 30)).ToString("yyyyMM") < DateTime.Parse(g開始年月).ToString("yyyyMM") Or
                                    DateTime.Parse(SRTWK(BRW_IDX, 30)).ToString("yyyyMM") > DateTime.Parse(g終了年月).ToString("yyyyMM") Then
                                    ' Because Or evaluates both sides, both month comparisons run
                                    ' for every row that reaches the test, and a row outside the
                                    ' months is skipped before HYOU_SEARCH_FPD2 is called.
                                    Continue For
                                End If

                                ' Amounts 13 to 27 go to columns 42 to 45, 47, 54 to 57, 59, 148
                                ' to 151 and 153. FDGVIS074 and FDGVIS084 fill 46, 58 and 152.
                                ' When two ledger rows give the same index, the later one
                                ' overwrites the earlier.
                                WRK_RETURN = HYOU_SEARCH_FPD2("SRTWK", BRW_IDX, "別表VS", WRK_KEYS)
                                別表VS(WRK_RETURN, 42) = Long.Parse(SRTWK(BRW_IDX, 13)).ToString("000000000000")
                                別表VS(WRK_RETURN, 43) = Long.Parse(SRTWK(BRW_IDX, 14)).ToString("000000000000")
                                別表VS(WRK_RETURN, 44) = Long.Parse(SRTWK(BRW_IDX, 15)).ToString("000000000000")
                                別表VS(WRK_RETURN, 45) = Long.Parse(SRTWK(BRW_IDX, 16)).ToString("000000000000")
                                別表VS(WRK_RETURN, 47) = Long.Parse(SRTWK(BRW_IDX, 17)).ToString("000000000000")
                                別表VS(WRK_RETURN, 54) = Long.Parse(SRTWK(BRW_IDX, 18)).ToString("000000000000")
                                別表VS(WRK_RETURN, 55) = Long.Parse(SRTWK(BRW_IDX, 19)).ToString("000000000000")
                                別表VS(WRK_RETURN, 56) = Long.Parse(SRTWK(BRW_IDX, 20)).ToString("000000000000")
                                別表VS(WRK_RETURN, 57) = Long.Parse(SRTWK(BRW_IDX, 21)).ToString("000000000000")
                                別表VS(WRK_RETURN, 59) = Long.Parse(SRTWK(BRW_IDX, 22)).ToString("000000000000")
                                別表VS(WRK_RETURN, 148) = Long.Parse(SRTWK(BRW_IDX, 23)).ToString("000000000000")
                                別表VS(WRK_RETURN, 149) = Long.Parse(SRTWK(BRW_IDX, 24)).ToString("000000000000")
                                別表VS(WRK_RETURN, 150) = Long.Parse(SRTWK(BRW_IDX, 25)).ToString("000000000000")
                                別表VS(WRK_RETURN, 151) = Long.Parse(SRTWK(BRW_IDX, 26)).ToString("000000000000")
                                別表VS(WRK_RETURN, 153) = Long.Parse(SRTWK(BRW_IDX, 27)).ToString("000000000000")
                            End If
                        End If
                End Select

            Next BRW_IDX

        Catch ex As Exception
            ' The message gets this method's name in front and the original exception is kept as
            ' inner, so the caller can tell that table "02" failed; values already written stay in
            ' place.
            Throw New Exception("FDGVIS022 " + ex.Message, ex)
        End Try
        ' True is set only after every ledger row has been checked without an exception.
        FDGVIS022 = True
    End Function

    ''' <summary>
    ''' 当処理を行うメソッドの最後で所定のデータのINS/UPD
    ''' </summary>
    Function FDGVIS032(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        '値の設定
        Dim HYOU As String = "03"

        ' The key setup repeats the one in FDGVIS022 unchanged, so table "03" rows are placed with
        ' the same lookup key.
        Const K_COUNT As Integer = 5
        Dim WRK_RETURN As Integer = 0

        Dim WRK_KEYS(K_COUNT - 1) As String
        WRK_KEYS(0) = "NENDO"
        WRK_KEYS(1) = "TUKI"
        WRK_KEYS(2) = "TCD"
        WRK_KEYS(3) = "HCD"
        WRK_KEYS(4) = "区分"

        ' The Catch rethrows, so this False never reaches a caller.
        FDGVIS032 = False
        Try
            Dim mySrtKey As String
            Dim myHYOU As String

            Dim BRW_IDX As Integer

            ' This is the same scan again, this time keeping rows whose table code is "03".
            For BRW_IDX = 0 To inBufCnt1 Step 1
                mySrtKey = SRTWK(BRW_IDX, 4)
                Select Case mySrtKey
                    ' The same five kind codes are accepted as in the other table methods, matched
                    ' as exact text.
                    Case "V ", "V2", "V3", "V4", "V5"
                        myHYOU = SRTWK(BRW_IDX, 5)
                        If HYOU = myHYOU Then
                            'フラグが表示なら集計にカウント
                            If CBool(DSPFLG(SRTWK, BRW_IDX)) = True Then
                                '対象月チェック
                                If DateTime.Parse(SRTWK(BRW_IDX, 30)).ToString("yyyyMM") < DateTime.Parse(g開始年月).ToString("yyyyMM") Or
                                        DateTime.Parse(SRTWK(BRW_IDX, 30)).ToString("yyyyMM") > DateTime.Parse(g終了年月).ToString("yyyyMM") Then
                                    ' The start and end months are parsed again for each row that
                                    ' reaches this test, so unreadable month text throws only when
                                    ' the first such row is checked, and does not throw at all if
                                    ' none is.
                                    Continue For
                                End If

                                ' Amounts 13 to 27 go to columns 66 to 93 with gaps. FDGVIS084
                                ' fills 70 and 81. When two ledger rows give the same index, the
                                ' later one overwrites the earlier.
                                WRK_RETURN = HYOU_SEARCH_FPD2("SRTWK", BRW_IDX, "別表VS", WRK_KEYS)
                                別表VS(WRK_RETURN, 66) = Long.Parse(SRTWK(BRW_IDX, 13)).ToString("000000000000")
                                別表VS(WRK_RETURN, 67) = Long.Parse(SRTWK(BRW_IDX, 14)).ToString("000000000000")
                                別表VS(WRK_RETURN, 68) = Long.Parse(SRTWK(BRW_IDX, 15)).ToString("000000000000")
                                別表VS(WRK_RETURN, 69) = Long.Parse(SRTWK(BRW_IDX, 16)).ToString("000000000000")
                                別表VS(WRK_RETURN, 71) = Long.Parse(SRTWK(BRW_IDX, 17)).ToString("000000000000")
                                別表VS(WRK_RETURN, 77) = Long.Parse(SRTWK(BRW_IDX, 18)).ToString("000000000000")
                                別表VS(WRK_RETURN, 78) = Long.Parse(SRTWK(BRW_IDX, 19)).ToString("000000000000")
                                別表VS(WRK_RETURN, 79) = Long.Parse(SRTWK(BRW_IDX, 20)).ToString("000000000000")
                                別表VS(WRK_RETURN, 80) = Long.Parse(SRTWK(BRW_IDX, 21)).ToString("000000000000")
                                別表VS(WRK_RETURN, 82) = Long.Parse(SRTWK(BRW_IDX, 22)).ToString("000000000000")
                                別表VS(WRK_RETURN, 88) = Long.Parse(SRTWK(BRW_IDX, 23)).ToString("000000000000")
                                別表VS(WRK_RETURN, 89) = Long.Parse(SRTWK(BRW_IDX, 24)).ToString("000000000000")
                                別表VS(WRK_RETURN, 90) = Long.Parse(SRTWK(BRW_IDX, 25)).ToString("000000000000")
                                別表VS(WRK_RETURN, 91) = Long.Parse(SRTWK(BRW_IDX, 26)).ToString("000000000000")
                                別表VS(WRK_RETURN, 93) = Long.Parse(SRTWK(BRW_IDX, 27)).ToString("000000000000")
                            End If
                        End If
                End Select

            Next BRW_IDX

        Catch ex As Exception
            ' The prefix names table method FDGVIS032 in the rethrown message; amounts written
            ' before the failing row are not rolled back.
            Throw New Exception("FDGVIS032 " + ex.Message, ex)
        End Try
        ' True means every matching row of table "03" was copied without an exception.
        FDGVIS032 = True
    End Function

    ''' <summary>
    ''' 当処理を行うメソッドの最後で所定のデータのINS/UPD
    ''' </summary>
    Function FDGVIS043(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        '値の設定
        Dim HYOU As String = "04"

        ' The key constants match the other table methods, and the lookup result is again the
        ' target row in 別表VS.
        Const K_COUNT As Integer = 5
        Dim WRK_RETURN As Integer = 0

        Dim WRK_KEYS(K_COUNT - 1) As String
        WRK_KEYS(0) = "NENDO"
        WRK_KEYS(1) = "TUKI"
        WRK_KEYS(2) = "TCD"
        WRK_KEYS(3) = "HCD"
        WRK_KEYS(4) = "区分"

        ' The Catch always rethrows, so this False never reaches a caller.
        FDGVIS043 = False
        Try
            Dim mySrtKey As String
            Dim myHYOU As String

            Dim BRW_IDX As Integer

            ' This scan keeps rows whose table code is "04"; the method's own name and its table
            ' code are set separately.
            For BRW_IDX = 0 To inBufCnt1 Step 1
                mySrtKey = SRTWK(BRW_IDX, 4)
                Select Case mySrtKey
                    Case "V ", "V2", "V3", "V4", "V5"
                        myHYOU = SRTWK(BRW_IDX, 5)
                        ' HYOU is "04" here, so rows of the other tables pass through this method
                        ' untouched.
                        If HYOU = myHYOU Then
                            'フラグが表示なら集計にカウント
                            If CBool(DSPFLG(SRTWK, BRW_IDX)) = True Then
                                '対象月チェック
                                If DateTime.Parse(SRTWK(BRW_IDX, 30)).ToString("yyyyMM") < DateTime.Parse(g開始年月).ToString("yyyyMM") Or
                                        DateTime.Parse(SRTWK(BRW_IDX, 30)).ToString("yyyyMM") > DateTime.Parse(g終了年月).ToString("yyyyMM") Then
                                    ' Months compare as yyyyMM text, so an end date of 2024-01-15
                                    ' becomes "202401" and is kept for a range from "202312" to
                                    ' "202402".
                                    Continue For
                                End If

                                ' Amounts 13 to 27 go to columns 99 to 102, 104 and 131 to 140.
                                ' FDGVIS084 fills 103. When two ledger rows give the same index,
                                ' the later one overwrites the earlier.
                                WRK_RETURN = HYOU_SEARCH_FPD2("SRTWK", BRW_IDX, "別表VS", WRK_KEYS)
                                別表VS(WRK_RETURN, 99) = Long.Parse(SRTWK(BRW_IDX, 13)).ToString("000000000000")
                                別表VS(WRK_RETURN, 100) = Long.Parse(SRTWK(BRW_IDX, 14)).ToString("000000000000")
                                別表VS(WRK_RETURN, 101) = Long.Parse(SRTWK(BRW_IDX, 15)).ToString("000000000000")
                                別表VS(WRK_RETURN, 102) = Long.Parse(SRTWK(BRW_IDX, 16)).ToString("000000000000")
                                別表VS(WRK_RETURN, 104) = Long.Parse(SRTWK(BRW_IDX, 17)).ToString("000000000000")
                                別表VS(WRK_RETURN, 131) = Long.Parse(SRTWK(BRW_IDX, 18)).ToString("000000000000")
                                別表VS(WRK_RETURN, 132) = Long.Parse(SRTWK(BRW_IDX, 19)).ToString("000000000000")
                                別表VS(WRK_RETURN, 133) = Long.Parse(SRTWK(BRW_IDX, 20)).ToString("000000000000")
                                別表VS(WRK_RETURN, 134) = Long.Parse(SRTWK(BRW_IDX, 21)).ToString("000000000000")
                                別表VS(WRK_RETURN, 135) = Long.Parse(SRTWK(BRW_IDX, 22)).ToString("000000000000")
                                別表VS(WRK_RETURN, 136) = Long.Parse(SRTWK(BRW_IDX, 23)).ToString("000000000000")
                                別表VS(WRK_RETURN, 137) = Long.Parse(SRTWK(BRW_IDX, 24)).ToString("000000000000")
                                別表VS(WRK_RETURN, 138) = Long.Parse(SRTWK(BRW_IDX, 25)).ToString("000000000000")
                                別表VS(WRK_RETURN, 139) = Long.Parse(SRTWK(BRW_IDX, 26)).ToString("000000000000")
                                別表VS(WRK_RETURN, 140) = Long.Parse(SRTWK(BRW_IDX, 27)).ToString("000000000000")
                            End If
                        End If
                End Select

            Next BRW_IDX

        Catch ex As Exception
            ' The original exception stays attached as inner, so its type and stack remain
            ' available to the caller.
            Throw New Exception("FDGVIS043 " + ex.Message, ex)
        End Try
        ' True is set only after the scan of table "04" rows has finished.
        FDGVIS043 = True
    End Function

    ''' <summary>
    ''' 当処理を行うメソッドの最後で所定のデータのINS/UPD
    ''' </summary>
    Function FDGVIS052(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        '値の設定
        Dim HYOU As String = "05"

        ' The key array below is built exactly as in the other table methods and is passed
        ' unchanged to each lookup.
        Const K_COUNT As Integer = 5
        Dim WRK_RETURN As Integer = 0

        Dim WRK_KEYS(K_COUNT - 1) As String
        WRK_KEYS(0) = "NENDO"
        WRK_KEYS(1) = "TUKI"
        WRK_KEYS(2) = "TCD"
        WRK_KEYS(3) = "HCD"
        WRK_KEYS(4) = "区分"

        ' The Catch always rethrows, so this False never reaches a caller.
        FDGVIS052 = False
        Try
            Dim mySrtKey As String
            Dim myHYOU As String

            Dim BRW_IDX As Integer

            ' This scan keeps rows whose table code is "05"; each kept row fills only five
            ' columns.
            For BRW_IDX = 0 To inBufCnt1 Step 1
                mySrtKey = SRTWK(BRW_IDX, 4)
                Select Case mySrtKey
                    Case "V ", "V2", "V3", "V4", "V5"
                        myHYOU = SRTWK(BRW_IDX, 5)
                        ' Rows with a matching kind but another table code are skipped here and
                        ' left to that table's method.
                        If HYOU = myHYOU Then
                            'フラグが表示なら集計にカウント
                            If CBool(DSPFLG(SRTWK, BRW_IDX)) = True Then
                                '対象月チェック
                                If DateTime.Parse(SRTWK(BRW_IDX, 30)).ToString("yyyyMM") < DateTime.Parse(g開始年月).ToString("yyyyMM") Or
                                        DateTime.Parse(SRTWK(BRW_IDX, 30)).ToString("yyyyMM") > DateTime.Parse(g終了年月).ToString("yyyyMM") Then
                                    ' A skipped row writes nothing, so columns 141 to 146 of its
                                    ' target row keep whatever was there before.
                                    Continue For
                                End If

                                ' Only amounts 13 to 17 are copied, into columns 141 to 144 and
                                ' 146. FDGVIS084 fills 145.
                                WRK_RETURN = HYOU_SEARCH_FPD2("SRTWK", BRW_IDX, "別表VS", WRK_KEYS)
                                別表VS(WRK_RETURN, 141) = Long.Parse(SRTWK(BRW_IDX, 13)).ToString("000000000000")
                                別表VS(WRK_RETURN, 142) = Long.Parse(SRTWK(BRW_IDX, 14)).ToString("000000000000")
                                別表VS(WRK_RETURN, 143) = Long.Parse(SRTWK(BRW_IDX, 15)).ToString("000000000000")
                                別表VS(WRK_RETURN, 144) = Long.Parse(SRTWK(BRW_IDX, 16)).ToString("000000000000")
                                別表VS(WRK_RETURN, 146) = Long.Parse(SRTWK(BRW_IDX, 17)).ToString("000000000000")
                            End If
                        End If
                End Select

            Next BRW_IDX

        Catch ex As Exception
            ' The rethrown message begins with this method's name; any row written before the
            ' failure stays in 別表VS.
            Throw New Exception("FDGVIS052 " + ex.Message, ex)
        End Try
        ' True means every table "05" row in range was copied without an exception.
        FDGVIS052 = True
    End Function

    ''' <summary>
    ''' 当処理を行うメソッドの最後で所定のデータのINS/UPD
    ''' </summary>
    Function FDGVIS074(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        '値の設定
        Dim HYOU As String = "07"

        ' The same five key names are used, so table "07" rows land on the target rows the earlier
        ' methods used for the same key.
        Const K_COUNT As Integer = 5
        Dim WRK_RETURN As Integer = 0

        Dim WRK_KEYS(K_COUNT - 1) As String
        WRK_KEYS(0) = "NENDO"
        WRK_KEYS(1) = "TUKI"
        WRK_KEYS(2) = "TCD"
        WRK_KEYS(3) = "HCD"
        WRK_KEYS(4) = "区分"

        ' The Catch always rethrows, so this False never reaches a caller.
        FDGVIS074 = False
        Try
            Dim mySrtKey As String
            Dim myHYOU As String

            Dim BRW_IDX As Integer

            ' This scan keeps rows whose table code is "07"; unlike the other tables, its copy
            ' depends on a value already in the target row.
            For BRW_IDX = 0 To inBufCnt1 Step 1
                mySrtKey = SRTWK(BRW_IDX, 4)
                Select Case mySrtKey
                    Case "V ", "V2", "V3", "V4", "V5"
                        myHYOU = SRTWK(BRW_IDX, 5)
                        ' Only table "07" rows get here, and the kind code itself is not read
                        ' again; the branch below relies on column 5 of the target row instead.
                        If HYOU = myHYOU Then
                            'フラグが表示なら集計にカウント
                            If CBool(DSPFLG(SRTWK, BRW_IDX)) = True Then
                                '対象月チェック
                                If DateTime.Parse(SRTWK(BRW_IDX, 30)).ToString("yyyyMM") < DateTime.Parse(g開始年月).ToString("yyyyMM") Or
                                        DateTime.Parse(SRTWK(BRW_IDX, 30)).ToString("yyyyMM") > DateTime.Parse(g終了年月).ToString("yyyyMM") Then
                                    ' Months compare as yyyyMM text, so an end date in "202403" is
                                    ' skipped for a range ending in "202402".
                                    Continue For
                                End If

                                ' Column 5, as set by FDGVIS012, decides columns 126 and 127. For
                                ' 0 ("V "), amount 17 goes to 126 and amount 18 to 127. For 2 to
                                ' 5, column 126 gets 0 and amount 17 moves to 127, so amount 18 is
                                ' not copied. Amount 21 is never copied. Columns 11, 22, 34, 46
                                ' and 58 sit among the columns of tables 01 and 02.
                                WRK_RETURN = HYOU_SEARCH_FPD2("SRTWK", BRW_IDX, "別表VS", WRK_KEYS)
                                別表VS(WRK_RETURN, 122) = Long.Parse(SRTWK(BRW_IDX, 13)).ToString("000000000000")
                                別表VS(WRK_RETURN, 123) = Long.Parse(SRTWK(BRW_IDX, 14)).ToString("000000000000")
                                別表VS(WRK_RETURN, 124) = Long.Parse(SRTWK(BRW_IDX, 15)).ToString("000000000000")
                                別表VS(WRK_RETURN, 125) = Long.Parse(SRTWK(BRW_IDX, 16)).ToString("000000000000")
                                別表VS(WRK_RETURN, 126) = If(別表VS(WRK_RETURN, 5) = 0, Long.Parse(SRTWK(BRW_IDX, 17)).ToString("000000000000"), 0)
                                別表VS(WRK_RETURN, 127) = If(別表VS(WRK_RETURN, 5) = 0, Long.Parse(SRTWK(BRW_IDX, 18)).ToString("000000000000"), Long.Parse(SRTWK(BRW_IDX, 17)).ToString("000000000000"))
                                別表VS(WRK_RETURN, 129) = Long.Parse(SRTWK(BRW_IDX, 19)).ToString("000000000000")
                                別表VS(WRK_RETURN, 130) = Long.Parse(SRTWK(BRW_IDX, 20)).ToString("000000000000")
                                別表VS(WRK_RETURN, 155) = Long.Parse(SRTWK(BRW_IDX, 22)).ToString("000000000000")
                                別表VS(WRK_RETURN, 11) = Long.Parse(SRTWK(BRW_IDX, 23)).ToString("000000000000")
                                別表VS(WRK_RETURN, 22) = Long.Parse(SRTWK(BRW_IDX, 24)).ToString("000000000000")
                                別表VS(WRK_RETURN, 34) = Long.Parse(SRTWK(BRW_IDX, 25)).ToString("000000000000")
                                別表VS(WRK_RETURN, 46) = Long.Parse(SRTWK(BRW_IDX, 26)).ToString("000000000000")
                                別表VS(WRK_RETURN, 58) = Long.Parse(SRTWK(BRW_IDX, 27)).ToString("000000000000")
                            End If
                        End If
                End Select

            Next BRW_IDX

        Catch ex As Exception
            ' The method name goes in front of the message and the original exception is kept as
            ' inner.
            Throw New Exception("FDGVIS074 " + ex.Message, ex)
        End Try
        ' True is set only after the scan of table "07" rows has finished.
        FDGVIS074 = True
    End Function

    ''' <summary>
    ''' 当処理を行うメソッドの最後で所定のデータのINS/UPD
    ''' </summary>
    Function FDGVIS084(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        '値の設定
        Dim HYOU As String = "08"

        ' The key setup matches the other table methods, so table "08" rows go to the target rows
        ' found with the same five names.
        Const K_COUNT As Integer = 5
        Dim WRK_RETURN As Integer = 0

        Dim WRK_KEYS(K_COUNT - 1) As String
        WRK_KEYS(0) = "NENDO"
        WRK_KEYS(1) = "TUKI"
        WRK_KEYS(2) = "TCD"
        WRK_KEYS(3) = "HCD"
        WRK_KEYS(4) = "区分"

        ' The Catch always rethrows, so this False never reaches a caller.
        FDGVIS084 = False
        Try
            Dim mySrtKey As String
            Dim myHYOU As String

            Dim BRW_IDX As Integer

            ' This scan keeps rows whose table code is "08" and spreads their amounts over columns
            ' shared with tables 01 to 05.
            For BRW_IDX = 0 To inBufCnt1 Step 1
                mySrtKey = SRTWK(BRW_IDX, 4)
                Select Case mySrtKey
                    Case "V ", "V2", "V3", "V4", "V5"
                        myHYOU = SRTWK(BRW_IDX, 5)
                        ' Rows of other tables are skipped here even when their kind code matches.
                        If HYOU = myHYOU Then
                            'フラグが表示なら集計にカウント
                            If CBool(DSPFLG(SRTWK, BRW_IDX)) = True Then
                                '対象月チェック
                                If DateTime.Parse(SRTWK(BRW_IDX, 30)).ToString("yyyyMM") < DateTime.Parse(g開始年月).ToString("yyyyMM") Or
                                        DateTime.Parse(SRTWK(BRW_IDX, 30)).ToString("yyyyMM") > DateTime.Parse(g終了年月).ToString("yyyyMM") Then
                                    ' A skipped row causes no lookup, so its target row keeps the
                                    ' values the other table methods wrote.
                                    Continue For
                                End If

                                ' Amounts 16, 26 and 27 are not copied. The rest go to columns
                                ' that the other tables leave free, from 24 up to 154.
                                WRK_RETURN = HYOU_SEARCH_FPD2("SRTWK", BRW_IDX, "別表VS", WRK_KEYS)
                                別表VS(WRK_RETURN, 152) = Long.Parse(SRTWK(BRW_IDX, 13)).ToString("000000000000")
                                別表VS(WRK_RETURN, 70) = Long.Parse(SRTWK(BRW_IDX, 14)).ToString("000000000000")
                                別表VS(WRK_RETURN, 81) = Long.Parse(SRTWK(BRW_IDX, 15)).ToString("000000000000")
                                別表VS(WRK_RETURN, 103) = Long.Parse(SRTWK(BRW_IDX, 17)).ToString("000000000000")
                                別表VS(WRK_RETURN, 24) = Long.Parse(SRTWK(BRW_IDX, 18)).ToString("000000000000")
                                別表VS(WRK_RETURN, 36) = Long.Parse(SRTWK(BRW_IDX, 19)).ToString("000000000000")
                                別表VS(WRK_RETURN, 48) = Long.Parse(SRTWK(BRW_IDX, 20)).ToString("000000000000")
                                別表VS(WRK_RETURN, 60) = Long.Parse(SRTWK(BRW_IDX, 21)).ToString("000000000000")
                                別表VS(WRK_RETURN, 154) = Long.Parse(SRTWK(BRW_IDX, 22)).ToString("000000000000")
                                別表VS(WRK_RETURN, 105) = Long.Parse(SRTWK(BRW_IDX, 23)).ToString("000000000000")
                                別表VS(WRK_RETURN, 128) = Long.Parse(SRTWK(BRW_IDX, 24)).ToString("000000000000")
                                別表VS(WRK_RETURN, 145) = Long.Parse(SRTWK(BRW_IDX, 25)).ToString("000000000000")
                            End If
                        End If
                End Select

            Next BRW_IDX

        Catch ex As Exception
            ' The rethrown message names FDGVIS084; amounts written for earlier rows stay in 別表VS.
            Throw New Exception("FDGVIS084 " + ex.Message, ex)
        End Try
        ' True means the whole ledger was scanned for table "08" rows without an exception.
        FDGVIS084 = True
    End Function

    ''' <summary>
    ''' 当処理を行うメソッドの最後で所定のデータのINS/UPD
    ''' </summary>
    Function FDGVIS091(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        '値の設定
        Dim HYOU As String = "09"

        ' The same five key names are used here as in every other table method.
        Const K_COUNT As Integer = 5
        Dim WRK_RETURN As Integer = 0

        Dim WRK_KEYS(K_COUNT - 1) As String
        WRK_KEYS(0) = "NENDO"
        WRK_KEYS(1) = "TUKI"
        WRK_KEYS(2) = "TCD"
        WRK_KEYS(3) = "HCD"
        WRK_KEYS(4) = "区分"

        ' The Catch always rethrows, so this False never reaches a caller.
        FDGVIS091 = False
        Try
            Dim mySrtKey As String
            Dim myHYOU As String

            Dim BRW_IDX As Integer

            ' This last scan keeps rows whose table code is "09" and fills columns 161 to 170,
            ' which no other method here writes.
            For BRW_IDX = 0 To inBufCnt1 Step 1
                mySrtKey = SRTWK(BRW_IDX, 4)
                Select Case mySrtKey
                    Case "V ", "V2", "V3", "V4", "V5"
                        myHYOU = SRTWK(BRW_IDX, 5)
                        ' Rows with a matching kind but another table code are skipped and left to
                        ' their own table's method.
                        If HYOU = myHYOU Then
                            'フラグが表示なら集計にカウント
                            If CBool(DSPFLG(SRTWK, BRW_IDX)) = True Then
                                '対象月チェック
                                If DateTime.Parse(SRTWK(BRW_IDX, 30)).ToString("yyyyMM") < DateTime.Parse(g開始年月).ToString("yyyyMM") Or
                                        DateTime.Parse(SRTWK(BRW_IDX, 30)).ToString("yyyyMM") > DateTime.Parse(g終了年月).ToString("yyyyMM") Then
                                    ' A row whose end month is outside the range is skipped before
                                    ' the lookup, so it writes nothing to 別表VS.
                                    Continue For
                                End If

                                ' Amounts 13 to 22 go one for one to columns 161 to 170. Amounts
                                ' 23 to 27 are not copied.
                                WRK_RETURN = HYOU_SEARCH_FPD2("SRTWK", BRW_IDX, "別表VS", WRK_KEYS)
                                別表VS(WRK_RETURN, 161) = Long.Parse(SRTWK(BRW_IDX, 13)).ToString("000000000000")
                                別表VS(WRK_RETURN, 162) = Long.Parse(SRTWK(BRW_IDX, 14)).ToString("000000000000")
                                別表VS(WRK_RETURN, 163) = Long.Parse(SRTWK(BRW_IDX, 15)).ToString("000000000000")
                                別表VS(WRK_RETURN, 164) = Long.Parse(SRTWK(BRW_IDX, 16)).ToString("000000000000")
                                別表VS(WRK_RETURN, 165) = Long.Parse(SRTWK(BRW_IDX, 17)).ToString("000000000000")
                                別表VS(WRK_RETURN, 166) = Long.Parse(SRTWK(BRW_IDX, 18)).ToString("000000000000")
                                別表VS(WRK_RETURN, 167) = Long.Parse(SRTWK(BRW_IDX, 19)).ToString("000000000000")
                                別表VS(WRK_RETURN, 168) = Long.Parse(SRTWK(BRW_IDX, 20)).ToString("000000000000")
                                別表VS(WRK_RETURN, 169) = Long.Parse(SRTWK(BRW_IDX, 21)).ToString("000000000000")
                                別表VS(WRK_RETURN, 170) = Long.Parse(SRTWK(BRW_IDX, 22)).ToString("000000000000")
                            End If
                        End If
                End Select

            Next BRW_IDX

        Catch ex As Exception
            ' The method name goes in front of the message and the original exception is kept as
            ' inner, so a failure in table "09" can be told apart from the others.
            Throw New Exception("FDGVIS091 " + ex.Message, ex)
        End Try
        ' True is set only once every ledger row has been checked for table "09" without an
        ' exception.
        FDGVIS091 = True
    End Function

End Class
End Namespace
