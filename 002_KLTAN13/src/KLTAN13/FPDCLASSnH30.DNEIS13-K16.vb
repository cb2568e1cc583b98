' Fills the string tables NENES and NENES県 from the work records in SRTWK for a range of years.
' Each method scans every SRTWK row and keeps only rows whose column 4 is "E ", whose column 5
' equals the method's own code, that DSPFLG accepts, and whose year in column 29 lies within the
' given start and end years, inclusive. DNEISK01 reallocates NENES県 and appends one header row per
' kept record. The other methods get a target row index from HYOU_SEARCH_FPD and write 12-digit
' zero-padded amounts into fixed columns. DNEISK01 must therefore run before DNEISK02, 04, 15 and
' 16, or its ReDim wipes what they wrote.
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    '************************************************
    '   歳入決算報告書　（年度別）　データ出力　　　　　　
    '************************************************
    Public Function DNEIS13(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        ' The trailing space is part of the key, because the match is an exact string equality
        ' against column 4, so "E" alone would not match.
        Dim key1 As String = "E "                   ' RECORD-KBN 
        Dim key2 As String = "13"                   ' ub-KOMK
        Dim WORK_CNT As Integer = 0                 ' WORKING CNT
        ' These four column titles are passed to HYOU_SEARCH_FPD, which returns the NENES row
        ' index that this record's amounts are written to.
        Dim ITM(3) As String                        ' 検索タイトル

        ITM(0) = "NENDO"
        ITM(1) = "TCD"
        ITM(2) = "HCD"
        ITM(3) = "TUKI"

        ' The False assigned here is never returned: the method either reaches Return True or
        ' throws from the Catch.
        DNEIS13 = False

        Try
            '   全件データ読込　→　項目にセット
            For i As Integer = 0 To inBufCnt1

                ' The three nested tests act as one AND filter, so a row must pass the record
                ' division, the item code and DSPFLG before its year is checked.
                If key1 = SRTWK(i, 4) Then
                    If key2 = SRTWK(i, 5) Then
                        If DSPFLG(SRTWK, i) Then

                            '   対象年度　対象外　は処理をしない
                            If SRTWK(i, 29) < g開始年度 Or SRTWK(i, 29) > g終了年度 Then
                            Else
                                ' The returned index is used directly as the NENES row, so both
                                ' writes below land in the row chosen by the four keys, not in row
                                ' i.
                                WORK_CNT = HYOU_SEARCH_FPD("SRTWK", i, "NENES", ITM)

                                '           生命保険（一般）管理事業
                                NENES(WORK_CNT, 167) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")
                                ' Long.Parse throws on an empty or non-numeric field, and the
                                ' Catch below turns that into an exception for the whole run. The
                                ' format pads to 12 digits, so 12345 becomes "000000012345".
                                NENES(WORK_CNT, 168) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")

                            End If
                        End If
                    End If
                End If
            Next

        Catch ex As Exception
            ' Prefixing the method name tells which pass failed, and passing ex as the inner
            ' exception keeps the original stack trace.
            Throw New Exception("DNEIS13 " & ex.Message, ex)
        End Try

        ' The only outcomes are True or a thrown exception, so callers need the exception, not the
        ' return value, to detect failure.
        Return True

    End Function

    ''' <summary>
    ''' This pass is the same as DNEIS13, except that it matches item code "14" and writes only
    ''' column 27 into NENES column 179.
    ''' </summary>
    Public Function DNEIS14(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim key1 As String = "E "                   ' RECORD-KBN 
        Dim key2 As String = "14"                   ' 項目コード
        Dim WORK_CNT As Integer = 0                 ' WORKING CNT
        Dim ITM(3) As String                        ' 検索タイトル

        ITM(0) = "NENDO"
        ITM(1) = "TCD"
        ITM(2) = "HCD"
        ITM(3) = "TUKI"

        DNEIS14 = False

        Try
            '   全件データ読込　→　項目にセット
            For i As Integer = 0 To inBufCnt1

                If key1 = SRTWK(i, 4) Then
                    If key2 = SRTWK(i, 5) Then
                        If DSPFLG(SRTWK, i) Then

                            '   対象年度　対象外　は処理をしない
                            If SRTWK(i, 29) < g開始年度 Or SRTWK(i, 29) > g終了年度 Then
                            Else

                                '   県事業
                                WORK_CNT = HYOU_SEARCH_FPD("SRTWK", i, "NENES", ITM)
                                ' Column 27 is written to NENES column 179. With several matching
                                ' records for the same key, the last one processed overwrites the
                                ' earlier ones.
                                NENES(WORK_CNT, 179) = Long.Parse(SRTWK(i, 27)).ToString("000000000000")
                            End If
                        End If
                    End If
                End If
            Next

        Catch ex As Exception
            Throw New Exception("DNEIS14 " & ex.Message, ex)
        End Try

        Return True

    End Function

    ''' <summary>
    ''' This pass matches item code "15" and copies SRTWK column 13 into NENES column 180. The
    ''' filter and the error handling are the same as in DNEIS13.
    ''' </summary>
    Public Function DNEIS15(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim key1 As String = "E "                   ' RECORD-KBN 
        Dim key2 As String = "15"                   ' 項目コード
        Dim WORK_CNT As Integer = 0                 ' WORKING CNT
        Dim ITM(3) As String                        ' 検索タイトル

        ITM(0) = "NENDO"
        ITM(1) = "TCD"
        ITM(2) = "HCD"
        ITM(3) = "TUKI"

        DNEIS15 = False

        Try
            '   全件データ読込　→　項目にセット
            For i As Integer = 0 To inBufCnt1

                If key1 = SRTWK(i, 4) Then
                    If key2 = SRTWK(i, 5) Then
                        If DSPFLG(SRTWK, i) Then

                            '   対象年度　対象外　は処理をしない
                            If SRTWK(i, 29) < g開始年度 Or SRTWK(i, 29) > g終了年度 Then
                            Else
                                '   県基金
                                WORK_CNT = HYOU_SEARCH_FPD("SRTWK", i, "NENES", ITM)
                                NENES(WORK_CNT, 180) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")
                            End If
                        End If
                    End If
                End If
            Next

        Catch ex As Exception
            Throw New Exception("DNEIS15 " & ex.Message, ex)
        End Try

        Return True
    End Function


    '************************************************
    '   歳入決算報告書　（年度別・県事業）　データ出力　　　　　　
    '************************************************
    Public Function DNEISK01(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        ' Unlike the other passes, this one has no search keys. It appends rows in scan order
        ' instead of locating existing ones.
        Dim key1 As String = "E "                   ' RECORD-KBN 
        Dim key2 As String = "01"                   ' 項目コード
        Dim WORK_CNT As Integer = 0                 ' 歳入科目表作成カウンター
        Dim WWWDAY As Date

        ' ReDim without Preserve discards any earlier NENES県 contents. It gives inBufCnt1 + 1
        ' rows, enough because at most one row is added per SRTWK record. Rows past the last one
        ' filled stay Nothing.
        ReDim NENES県(inBufCnt1, 260)

        DNEISK01 = False

        Try
            '   全件データ読込　→　項目にセット
            For i2 As Integer = 0 To inBufCnt1

                If key1 = SRTWK(i2, 4) Then
                    If key2 = SRTWK(i2, 5) Then

                        '   最後のページ用　ダミーデータは作らない
                        If DSPFLG(SRTWK, i2) Then

                            '   対象年度　対象外　は処理をしない
                            If SRTWK(i2, 29) < g開始年度 Or SRTWK(i2, 29) > g終了年度 Then
                            Else

                                ' The year string in column 29 is converted implicitly to a Date
                                ' here, so a value that cannot be read as a date throws and aborts
                                ' the pass.
                                WWWDAY = SRTWK(i2, 29)

                                NENES県(WORK_CNT, 0) = SRTWK(i2, 29)                ' 帳票年度
                                NENES県(WORK_CNT, 1) = ""                           ' 会計区分コード
                                ' The round trip through Integer pads the field, so " 3" becomes
                                ' "03" in column 2 and 7 becomes "007" in column 3. Non-numeric
                                ' input throws.
                                NENES県(WORK_CNT, 2) = Integer.Parse(SRTWK(i2, 2)).ToString("00").ToString ' 所管コード
                                NENES県(WORK_CNT, 3) = Integer.Parse(SRTWK(i2, 3)).ToString("000").ToString ' 科目コード
                                ' Column 5 is built from the four-digit year, six zeros, the raw
                                ' unpadded column 2 field and five zeros. With year 2020 and field
                                ' "12" this gives "20200000001200000", so its length depends on
                                ' how wide the raw field is.
                                NENES県(WORK_CNT, 5) = WWWDAY.ToString("yyyy").ToString & "000000" & SRTWK(i2, 2) & "00000"
                                NENES県(WORK_CNT, 4) = "00"                          ' 科細
                                NENES県(WORK_CNT, 33) = "0"                     '   承認不承認　フラグ
                                ' Date.Today goes into a String element, so it is stored as text
                                ' in the current culture's date format.
                                NENES県(WORK_CNT, 34) = Date.Today              '   更新年月日

                                ' A non-blank column 7 gets "20" placed before it ("07" becomes
                                ' "2007"), while a blank one stays empty. IIf evaluates both
                                ' branches, but neither can fail here.
                                NENES県(WORK_CNT, 35) = IIf(SRTWK(i2, 7).Trim <> "", "20" & SRTWK(i2, 7).Trim, "")   '   合計行権利関係確定者区分

                                ' WORK_CNT advances only for kept records, so kept records fill
                                ' consecutive rows from 0 upward in SRTWK order.
                                WORK_CNT += 1

                            End If

                        End If
                    End If
                End If
            Next

        Catch ex As Exception
            Throw New Exception("DNEISK01 " & ex.Message, ex)
        End Try

        Return True

    End Function

    Public Function DNEISK02(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim key1 As String = "E "                   ' RECORD-KBN 
        Dim key2 As String = "02"                   ' 項目コード
        Dim WORK_CNT As Integer = 0                 ' 歳入科目表作成カウンター
        Dim ITM(3) As String                        ' 検索タイトル

        ITM(0) = "NENDO"
        ITM(1) = "TCD"
        ITM(2) = "HCD"
        ITM(3) = "TUKI"

        DNEISK02 = False

        Try
            '   全件データ読込　→　項目にセット
            For i As Integer = 0 To inBufCnt1

                If key1 = SRTWK(i, 4) Then
                    If key2 = SRTWK(i, 5) Then
                        If DSPFLG(SRTWK, i) Then

                            '   対象年度　対象外　は処理をしない
                            If SRTWK(i, 29) < g開始年度 Or SRTWK(i, 29) > g終了年度 Then
                            Else

                                '   県事業
                                WORK_CNT = HYOU_SEARCH_FPD("SRTWK", i, "NENES県", ITM)
                                ' This fills column 6 of the NENES県 row returned by
                                ' HYOU_SEARCH_FPD. It relies on DNEISK01 having already created
                                ' the rows, since running DNEISK01 afterwards would erase this
                                ' write.
                                NENES県(WORK_CNT, 6) = Long.Parse(SRTWK(i, 27)).ToString("000000000000")

                            End If
                        End If
                    End If
                End If
            Next

        Catch ex As Exception
            Throw New Exception("DNEISK02 " & ex.Message, ex)
        End Try

        Return True

    End Function

    Public Function DNEISK04(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim key1 As String = "E "                   ' RECORD-KBN 
        Dim key2 As String = "04"                   ' 項目コード
        Dim WORK_CNT As Integer = 0                 ' 歳入科目表作成カウンター
        Dim ITM(3) As String                        ' 検索タイトル

        ITM(0) = "NENDO"
        ITM(1) = "TCD"
        ITM(2) = "HCD"
        ITM(3) = "TUKI"

        DNEISK04 = False

        Try
            '   全件データ読込　→　項目にセット
            For i As Integer = 0 To inBufCnt1

                If key1 = SRTWK(i, 4) Then
                    If key2 = SRTWK(i, 5) Then
                        If DSPFLG(SRTWK, i) Then

                            '   対象年度　対象外　は処理をしない
                            If SRTWK(i, 29) < g開始年度 Or SRTWK(i, 29) > g終了年度 Then
                            Else

                                ' 県
                                WORK_CNT = HYOU_SEARCH_FPD("SRTWK", i, "NENES県", ITM)
                                ' SRTWK column 14 goes to NENES県 column 7 through the same search
                                ' as DNEISK02, with the same 12-digit padding.
                                NENES県(WORK_CNT, 7) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")

                            End If
                        End If
                    End If
                End If
            Next

        Catch ex As Exception
            Throw New Exception("DNEISK04 " & ex.Message, ex)
        End Try

        Return True

    End Function

    Public Function DNEISK15(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim key1 As String = "E "                   ' RECORD-KBN 
        Dim key2 As String = "15"                   ' 項目コード
        Dim WORK_CNT As Integer = 0                 ' 歳入科目表作成カウンター
        Dim ITM(3) As String                        ' 検索タイトル

        ITM(0) = "NENDO"
        ITM(1) = "TCD"
        ITM(2) = "HCD"
        ITM(3) = "TUKI"

        DNEISK15 = False

        Try
            '   全件データ読込　→　項目にセット
            For i As Integer = 0 To inBufCnt1

                If key1 = SRTWK(i, 4) Then
                    If key2 = SRTWK(i, 5) Then
                        If DSPFLG(SRTWK, i) Then

                            '   対象年度　対象外　は処理をしない
                            If SRTWK(i, 29) < g開始年度 Or SRTWK(i, 29) > g終了年度 Then
                            Else

                                WORK_CNT = HYOU_SEARCH_FPD("SRTWK", i, "NENES県", ITM)

                                ' SRTWK columns 14 to 27 map one-to-one onto NENES県 columns 8 to
                                ' 21. Each target column is the source column minus 6, for example
                                ' 20 to 14.
                                NENES県(WORK_CNT, 8) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")
                                NENES県(WORK_CNT, 9) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")
                                NENES県(WORK_CNT, 10) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")
                                NENES県(WORK_CNT, 11) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")
                                NENES県(WORK_CNT, 12) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")
                                NENES県(WORK_CNT, 13) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")
                                NENES県(WORK_CNT, 14) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")
                                NENES県(WORK_CNT, 15) = Long.Parse(SRTWK(i, 21)).ToString("000000000000")
                                NENES県(WORK_CNT, 16) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")
                                NENES県(WORK_CNT, 17) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")
                                NENES県(WORK_CNT, 18) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")
                                NENES県(WORK_CNT, 19) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")
                                NENES県(WORK_CNT, 20) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")
                                ' If any one of these fourteen fields fails to parse, the
                                ' exception stops the pass. The earlier columns of this row and
                                ' the rows already done keep their new values.
                                NENES県(WORK_CNT, 21) = Long.Parse(SRTWK(i, 27)).ToString("000000000000")

                            End If
                        End If
                    End If
                End If
            Next

        Catch ex As Exception
            Throw New Exception("DNEISK15 " & ex.Message, ex)
        End Try

        Return True

    End Function

    Public Function DNEISK16(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim key1 As String = "E "                   ' RECORD-KBN 
        Dim key2 As String = "16"                   ' 項目コード
        Dim WORK_CNT As Integer = 0                 ' 歳入科目表作成カウンター
        Dim ITM(3) As String                        ' 検索タイトル

        ITM(0) = "NENDO"
        ITM(1) = "TCD"
        ITM(2) = "HCD"
        ITM(3) = "TUKI"

        DNEISK16 = False

        Try
            '   全件データ読込　→　項目にセット
            For i As Integer = 0 To inBufCnt1

                If key1 = SRTWK(i, 4) Then
                    If key2 = SRTWK(i, 5) Then
                        If DSPFLG(SRTWK, i) Then

                            '   対象年度　対象外　は処理をしない
                            If SRTWK(i, 29) < g開始年度 Or SRTWK(i, 29) > g終了年度 Then
                            Else

                                WORK_CNT = HYOU_SEARCH_FPD("SRTWK", i, "NENES県", ITM)

                                ' SRTWK columns 13 to 17 map onto NENES県 columns 22 to 26, so each
                                ' target is the source plus 9. The block starts right after the
                                ' column 21 written by DNEISK15.
                                NENES県(WORK_CNT, 22) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")
                                NENES県(WORK_CNT, 23) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")
                                NENES県(WORK_CNT, 24) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")
                                NENES県(WORK_CNT, 25) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")
                                NENES県(WORK_CNT, 26) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")

                            End If
                        End If
                    End If
                End If
            Next

        Catch ex As Exception
            ' The name prefix matches the other passes, so a failure message shows which item
            ' code's pass stopped.
            Throw New Exception("DNEISK16 " & ex.Message, ex)
        End Try

        Return True

    End Function


End Class
End Namespace
