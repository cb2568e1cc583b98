' Copies amounts from the work table SRTWK into the output tables NENBS and NENBS2. There is one
' method per value of SRTWK column 5: "15" to "23", "30" and "31". Each method scans SRTWK and
' keeps rows whose column 4 is "B ", whose column 5 is its own code, that DSPFLG accepts, and
' whose year in column 29 lies in the given range. For each kept row it asks HYOU_SEARCH_FPD for a
' target row, then writes parsed amounts from SRTWK columns 13–27 into a fixed block of target
' columns; no two NENBS2 blocks overlap. SRTWK and inBufCnt1 must be filled before any method
' runs, and failures reach the caller as exceptions naming the method.
Imports System.Data.SqlClient

Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' 費目別一般会計総括額（構造分析含む）
    ''' </summary>
    ''' <param name="g開始年度"></param>
    ''' <param name="g終了年度"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DNBIS15(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean

        ' Column 4 must equal this text exactly, trailing space included, so a cell holding just
        ' "B" does not match.
        Dim w科目名称 As String = "B "
        ' This method's code for column 5. DNBIS15_2 uses the same "15", so rows with this code
        ' feed both NENBS, here, and NENBS2, there.
        Dim w事業名称 As String = "15"      '特別会計以外のWKに見つかった場合() HCD
        Dim w行 As Integer = 0       'ワーク配列のカウンター
        Dim n行 As Integer = 0       'NENBS配列のカウンター
        ' Key column names handed to HYOU_SEARCH_FPD. Every method in this class passes the same
        ' four names.
        Dim sKEY() As String = {"NENDO", "TCD", "HCD", "TUKI"}

        ' Callers never actually see this False. Any error inside the Try is rethrown, so the
        ' result is either True or an exception.
        DNBIS15 = False

        Try
            ' The loop bound is inclusive, so the row at index inBufCnt1 itself is processed.
            For w行 = 0 To inBufCnt1
                ' AndAlso means column 5 is only read once column 4 has matched.
                If w科目名称 = SRTWK(w行, 4) AndAlso w事業名称 = SRTWK(w行, 5) Then
                    ' DSPFLG receives the whole array and the row index. A row it rejects is
                    ' skipped before its year is examined.
                    If DSPFLG(SRTWK, w行) Then
                        ' Both bounds are inclusive. With start "2019" and end "2021", "2020"
                        ' passes and "2018" is skipped. When the cells hold text, the comparison
                        ' goes by character, so years must have the same width as the bounds:
                        ' "999" sorts after "1000".
                        If SRTWK(w行, 29) < g開始年度 Or SRTWK(w行, 29) > g終了年度 Then Continue For

                        ' The returned index is used directly as the target row. Values below are
                        ' assigned, not added, so if two source rows yield the same index, the
                        ' later row's amounts replace the earlier ones.
                        n行 = HYOU_SEARCH_FPD("SRTWK", w行, "NENBS", sKEY)

                        ' Each amount goes through Long.Parse and is padded to 12 digits: "4500"
                        ' becomes "000000004500". Empty or non-numeric text throws, as does a
                        ' number beyond Long's range. A negative value such as -5 becomes
                        ' "-000000000005", and values longer than 12 digits are written in full.
                        ' Source columns 13–21 land in NENBS columns 206–214.
                        NENBS(n行, 206) = Long.Parse(SRTWK(w行, 13)).ToString("000000000000") '当初予算額
                        NENBS(n行, 207) = Long.Parse(SRTWK(w行, 14)).ToString("000000000000") '執行額
                        NENBS(n行, 208) = Long.Parse(SRTWK(w行, 15)).ToString("000000000000") '生活関連社会資本整備
                        NENBS(n行, 209) = Long.Parse(SRTWK(w行, 16)).ToString("000000000000") '教育
                        NENBS(n行, 210) = Long.Parse(SRTWK(w行, 17)).ToString("000000000000") '産業
                        NENBS(n行, 211) = Long.Parse(SRTWK(w行, 18)).ToString("000000000000") '国土保全及び開発
                        NENBS(n行, 212) = Long.Parse(SRTWK(w行, 19)).ToString("000000000000") '行政
                        NENBS(n行, 213) = Long.Parse(SRTWK(w行, 20)).ToString("000000000000") '公債費
                        NENBS(n行, 214) = Long.Parse(SRTWK(w行, 21)).ToString("000000000000") '予備費

                    End If
                End If
            Next w行

        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner exception. A parse failure on any row stops the whole scan, and rows already
            ' written stay written.
            Throw New Exception("DNBIS15 " & ex.Message, ex)
        End Try

        ' Reached only when every row up to inBufCnt1 has been handled without error.
        DNBIS15 = True

    End Function

    ''' <summary>
    ''' 目的別一般会計総括額（構造別集計結果表その2）
    ''' </summary>
    ''' <param name="g開始年度"></param>
    ''' <param name="g終了年度"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DNBIS15_2(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean

        ' Same subject filter as DNBIS15. The two methods differ in their target table and source
        ' columns.
        Dim w科目名称 As String = "B "
        ' The same code "15" as DNBIS15. That method reads columns 13–21 and this one reads 22–27,
        ' so together they consume columns 13–27 of the same rows.
        Dim w事業名称 As String = "15"      '特別会計以外のWKに見つかった場合() HCD
        Dim w行 As Integer = 0       'ワーク配列のカウンター
        Dim n行 As Integer = 0       'NENBS2配列のカウンター
        Dim sKEY() As String = {"NENDO", "TCD", "HCD", "TUKI"}

        DNBIS15_2 = False

        Try
            For w行 = 0 To inBufCnt1
                If w科目名称 = SRTWK(w行, 4) AndAlso w事業名称 = SRTWK(w行, 5) Then
                    If DSPFLG(SRTWK, w行) Then
                        ' Same inclusive year filter as in DNBIS15, checked only after DSPFLG has
                        ' accepted the row.
                        If SRTWK(w行, 29) < g開始年度 Or SRTWK(w行, 29) > g終了年度 Then Continue For

                        ' The lookup targets NENBS2 rather than NENBS. The row index it returns is
                        ' for that table.
                        n行 = HYOU_SEARCH_FPD("SRTWK", w行, "NENBS2", sKEY)

                        ' Source columns 22–27 map to NENBS2 columns 6–11, an offset of −16:
                        ' column 22 goes to 6 and column 27 to 11.
                        NENBS2(n行, 6) = Long.Parse(SRTWK(w行, 22)).ToString("000000000000") '行政運営
                        NENBS2(n行, 7) = Long.Parse(SRTWK(w行, 23)).ToString("000000000000") '徴税業務
                        NENBS2(n行, 8) = Long.Parse(SRTWK(w行, 24)).ToString("000000000000") '戸籍・住民・外国人登録
                        NENBS2(n行, 9) = Long.Parse(SRTWK(w行, 25)).ToString("000000000000") '選挙
                        NENBS2(n行, 10) = Long.Parse(SRTWK(w行, 26)).ToString("000000000000") '統計調査
                        NENBS2(n行, 11) = Long.Parse(SRTWK(w行, 27)).ToString("000000000000") '監査委員

                    End If
                End If
            Next w行

        Catch ex As Exception
            ' The prefix names this variant, so a failure here can be told apart from one in
            ' DNBIS15 even though both read code-15 rows.
            Throw New Exception("DNBIS15_2 " & ex.Message, ex)
        End Try

        DNBIS15_2 = True

    End Function


    ''' <summary>
    ''' 目的分類（款）別一般会計総括額
    ''' </summary>
    ''' <param name="g開始年度"></param>
    ''' <param name="g終了年度"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DNBIS16(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean

        Dim w科目名称 As String = "B "
        ' Rows with code "16" in column 5 are the only ones this method reads.
        Dim w事業名称 As String = "16"      '特別会計以外のWKに見つかった場合() HCD
        Dim w行 As Integer = 0       'ワーク配列のカウンター
        Dim n行 As Integer = 0       'NENBS2配列のカウンター
        Dim sKEY() As String = {"NENDO", "TCD", "HCD", "TUKI"}

        DNBIS16 = False

        Try
            For w行 = 0 To inBufCnt1
                If w科目名称 = SRTWK(w行, 4) AndAlso w事業名称 = SRTWK(w行, 5) Then
                    If DSPFLG(SRTWK, w行) Then
                        If SRTWK(w行, 29) < g開始年度 Or SRTWK(w行, 29) > g終了年度 Then Continue For

                        ' The NENBS2 row for this source row. Block 12–26 below is written only by
                        ' this method.
                        n行 = HYOU_SEARCH_FPD("SRTWK", w行, "NENBS2", sKEY)

                        ' This cell is padded to 13 digits, not 12: 4500 becomes "0000000004500".
                        ' The trailing ToString on a String returns the same text.
                        NENBS2(n行, 12) = Long.Parse(SRTWK(w行, 13)).ToString("0000000000000").ToString() '当初予算額
                        ' From here on, the offset is −1. Source columns 14–27 land in NENBS2
                        ' columns 13–26, each padded to 12 digits.
                        NENBS2(n行, 13) = Long.Parse(SRTWK(w行, 14)).ToString("000000000000") '議会費
                        NENBS2(n行, 14) = Long.Parse(SRTWK(w行, 15)).ToString("000000000000") '総務管理費
                        NENBS2(n行, 15) = Long.Parse(SRTWK(w行, 16)).ToString("000000000000") '戸籍・住民・外国人登録
                        NENBS2(n行, 16) = Long.Parse(SRTWK(w行, 17)).ToString("000000000000") '選挙
                        NENBS2(n行, 17) = Long.Parse(SRTWK(w行, 18)).ToString("000000000000") '統計調査
                        NENBS2(n行, 18) = Long.Parse(SRTWK(w行, 19)).ToString("000000000000") '監査委員
                        NENBS2(n行, 19) = Long.Parse(SRTWK(w行, 20)).ToString("000000000000") '徴税費
                        NENBS2(n行, 20) = Long.Parse(SRTWK(w行, 21)).ToString("000000000000") '公債費
                        NENBS2(n行, 21) = Long.Parse(SRTWK(w行, 22)).ToString("000000000000") '諸支出金
                        NENBS2(n行, 22) = Long.Parse(SRTWK(w行, 23)).ToString("000000000000") '予備費
                        NENBS2(n行, 23) = Long.Parse(SRTWK(w行, 24)).ToString("000000000000") '社会保障関係費
                        NENBS2(n行, 24) = Long.Parse(SRTWK(w行, 25)).ToString("000000000000") '災害復旧費
                        NENBS2(n行, 25) = Long.Parse(SRTWK(w行, 26)).ToString("000000000000") '産業経済費
                        NENBS2(n行, 26) = Long.Parse(SRTWK(w行, 27)).ToString("000000000000") '教育費

                    End If
                End If
            Next w行

        Catch ex As Exception
            ' Wraps with the method name and keeps the original exception as the inner one.
            Throw New Exception("DNBIS16 " & ex.Message, ex)
        End Try

        DNBIS16 = True

    End Function


    ''' <summary>
    ''' 目的分類（款）別一般会計総括額（その2）
    ''' </summary>
    ''' <param name="g開始年度"></param>
    ''' <param name="g終了年度"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DNBIS17(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean

        Dim w科目名称 As String = "B "
        ' Code "17" rows only. They fill the NENBS2 block that starts right after DNBIS16's.
        Dim w事業名称 As String = "17"      '特別会計以外のWKに見つかった場合() HCD
        Dim w行 As Integer = 0       'ワーク配列のカウンター
        Dim n行 As Integer = 0       'NENBS2配列のカウンター
        Dim sKEY() As String = {"NENDO", "TCD", "HCD", "TUKI"}

        DNBIS17 = False

        Try
            For w行 = 0 To inBufCnt1
                If w科目名称 = SRTWK(w行, 4) AndAlso w事業名称 = SRTWK(w行, 5) Then
                    If DSPFLG(SRTWK, w行) Then
                        If SRTWK(w行, 29) < g開始年度 Or SRTWK(w行, 29) > g終了年度 Then Continue For

                        ' Same lookup as the other NENBS2 methods. Only the column block differs.
                        n行 = HYOU_SEARCH_FPD("SRTWK", w行, "NENBS2", sKEY)

                        ' Offset +14: source column 13 goes to NENBS2 column 27, and source 27
                        ' goes to 41. All 15 amounts are padded to 12 digits.
                        NENBS2(n行, 27) = Long.Parse(SRTWK(w行, 13)).ToString("000000000000") '当初予算額
                        NENBS2(n行, 28) = Long.Parse(SRTWK(w行, 14)).ToString("000000000000") '農林水産業費
                        NENBS2(n行, 29) = Long.Parse(SRTWK(w行, 15)).ToString("000000000000") '商工費
                        NENBS2(n行, 30) = Long.Parse(SRTWK(w行, 16)).ToString("000000000000") '土木費
                        NENBS2(n行, 31) = Long.Parse(SRTWK(w行, 17)).ToString("000000000000") '消防費
                        NENBS2(n行, 32) = Long.Parse(SRTWK(w行, 18)).ToString("000000000000") '社会福祉費
                        NENBS2(n行, 33) = Long.Parse(SRTWK(w行, 19)).ToString("000000000000") '司法警察費
                        NENBS2(n行, 34) = Long.Parse(SRTWK(w行, 20)).ToString("000000000000") '防衛費
                        NENBS2(n行, 35) = Long.Parse(SRTWK(w行, 21)).ToString("000000000000") '災害事業費
                        NENBS2(n行, 36) = Long.Parse(SRTWK(w行, 22)).ToString("000000000000") '環境衛生費
                        NENBS2(n行, 37) = Long.Parse(SRTWK(w行, 23)).ToString("000000000000") '高等学校費
                        NENBS2(n行, 38) = Long.Parse(SRTWK(w行, 24)).ToString("000000000000") '高等教育費
                        NENBS2(n行, 39) = Long.Parse(SRTWK(w行, 25)).ToString("000000000000") '社会教育費
                        NENBS2(n行, 40) = Long.Parse(SRTWK(w行, 26)).ToString("000000000000") '保健体育費
                        NENBS2(n行, 41) = Long.Parse(SRTWK(w行, 27)).ToString("000000000000") '特殊教育費

                    End If
                End If
            Next w行

        Catch ex As Exception
            ' Any parse or lookup error on any code-17 row ends up here with this method's name in
            ' front.
            Throw New Exception("DNBIS17 " & ex.Message, ex)
        End Try

        DNBIS17 = True

    End Function

    ''' <summary>
    ''' 目的別一般会計総括額（その3）
    ''' </summary>
    ''' <param name="g開始年度"></param>
    ''' <param name="g終了年度"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DNBIS18(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean

        Dim w科目名称 As String = "B "
        ' Code "18" rows only.
        Dim w事業名称 As String = "18"      '特別会計以外のWKに見つかった場合() HCD
        Dim w行 As Integer = 0       'ワーク配列のカウンター
        Dim n行 As Integer = 0       'NENBS2配列のカウンター
        Dim sKEY() As String = {"NENDO", "TCD", "HCD", "TUKI"}

        DNBIS18 = False

        Try
            For w行 = 0 To inBufCnt1
                If w科目名称 = SRTWK(w行, 4) AndAlso w事業名称 = SRTWK(w行, 5) Then
                    If DSPFLG(SRTWK, w行) Then
                        If SRTWK(w行, 29) < g開始年度 Or SRTWK(w行, 29) > g終了年度 Then Continue For

                        n行 = HYOU_SEARCH_FPD("SRTWK", w行, "NENBS2", sKEY)

                        ' Like the first cell of DNBIS16, this one is padded to 13 digits, while
                        ' columns 43–56 get 12.
                        NENBS2(n行, 42) = Long.Parse(SRTWK(w行, 13)).ToString("0000000000000").ToString() '当初予算額
                        ' Offset +29: source column 14 goes to NENBS2 column 43, and source 27
                        ' goes to 56.
                        NENBS2(n行, 43) = Long.Parse(SRTWK(w行, 14)).ToString("000000000000") '警察費
                        NENBS2(n行, 44) = Long.Parse(SRTWK(w行, 15)).ToString("000000000000") '消防費
                        NENBS2(n行, 45) = Long.Parse(SRTWK(w行, 16)).ToString("000000000000") '恩給費
                        NENBS2(n行, 46) = Long.Parse(SRTWK(w行, 17)).ToString("000000000000") '社会福祉費
                        NENBS2(n行, 47) = Long.Parse(SRTWK(w行, 18)).ToString("000000000000") '施設等災害復旧費
                        NENBS2(n行, 48) = Long.Parse(SRTWK(w行, 19)).ToString("000000000000") '中小企業対策費
                        NENBS2(n行, 49) = Long.Parse(SRTWK(w行, 20)).ToString("000000000000") '地域開発費
                        NENBS2(n行, 50) = Long.Parse(SRTWK(w行, 21)).ToString("000000000000") '水産業農業振興費
                        NENBS2(n行, 51) = Long.Parse(SRTWK(w行, 22)).ToString("000000000000") '食料需給安定化対策費
                        NENBS2(n行, 52) = Long.Parse(SRTWK(w行, 23)).ToString("000000000000") '食生活改善対策費
                        NENBS2(n行, 53) = Long.Parse(SRTWK(w行, 24)).ToString("000000000000") '生発部門合理化対策費
                        NENBS2(n行, 54) = Long.Parse(SRTWK(w行, 25)).ToString("000000000000") '水産業振興費
                        NENBS2(n行, 55) = Long.Parse(SRTWK(w行, 26)).ToString("000000000000") '配当教育費
                        NENBS2(n行, 56) = Long.Parse(SRTWK(w行, 27)).ToString("000000000000") '社会教育費

                    End If
                End If
            Next w行

        Catch ex As Exception
            ' Same wrapping as the other methods, tagged with this method's name.
            Throw New Exception("DNBIS18 " & ex.Message, ex)
        End Try

        DNBIS18 = True

    End Function

    ''' <summary>
    ''' 目的別一般会計総括額（その4）
    ''' </summary>
    ''' <param name="g開始年度"></param>
    ''' <param name="g終了年度"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DNBIS19(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean

        Dim w科目名称 As String = "B "
        ' Code "19" rows only.
        Dim w事業名称 As String = "19"      '特別会計以外のWKに見つかった場合() HCD
        Dim w行 As Integer = 0       'ワーク配列のカウンター
        Dim n行 As Integer = 0       'NENBS2配列のカウンター
        Dim sKEY() As String = {"NENDO", "TCD", "HCD", "TUKI"}

        DNBIS19 = False

        Try
            For w行 = 0 To inBufCnt1
                If w科目名称 = SRTWK(w行, 4) AndAlso w事業名称 = SRTWK(w行, 5) Then
                    If DSPFLG(SRTWK, w行) Then
                        If SRTWK(w行, 29) < g開始年度 Or SRTWK(w行, 29) > g終了年度 Then Continue For

                        n行 = HYOU_SEARCH_FPD("SRTWK", w行, "NENBS2", sKEY)

                        ' Offset +44 for the whole block: source 13 goes to NENBS2 57, and source
                        ' 27 goes to 71. Every value is padded to 12 digits.
                        NENBS2(n行, 57) = Long.Parse(SRTWK(w行, 13)).ToString("000000000000") '当初予算額
                        NENBS2(n行, 58) = Long.Parse(SRTWK(w行, 14)).ToString("000000000000") '文化財保護費
                        NENBS2(n行, 59) = Long.Parse(SRTWK(w行, 15)).ToString("000000000000") '教育施設災害復旧費
                        NENBS2(n行, 60) = Long.Parse(SRTWK(w行, 16)).ToString("000000000000") '保健対策費
                        NENBS2(n行, 61) = Long.Parse(SRTWK(w行, 17)).ToString("000000000000") '租税徴収費
                        NENBS2(n行, 62) = Long.Parse(SRTWK(w行, 18)).ToString("000000000000") '地方特例交付金
                        NENBS2(n行, 63) = Long.Parse(SRTWK(w行, 19)).ToString("000000000000") '小中学校費
                        NENBS2(n行, 64) = Long.Parse(SRTWK(w行, 20)).ToString("000000000000") 'その他の教育費
                        NENBS2(n行, 65) = Long.Parse(SRTWK(w行, 21)).ToString("000000000000") '社会科学研究化費
                        NENBS2(n行, 66) = Long.Parse(SRTWK(w行, 22)).ToString("000000000000") '教育研究費
                        NENBS2(n行, 67) = Long.Parse(SRTWK(w行, 23)).ToString("000000000000") '図書館費
                        NENBS2(n行, 68) = Long.Parse(SRTWK(w行, 24)).ToString("000000000000") '給与処理作業費
                        NENBS2(n行, 69) = Long.Parse(SRTWK(w行, 25)).ToString("000000000000") '調査研究事業対策費
                        NENBS2(n行, 70) = Long.Parse(SRTWK(w行, 26)).ToString("000000000000") 'バス運営事業対策費
                        NENBS2(n行, 71) = Long.Parse(SRTWK(w行, 27)).ToString("000000000000") '雇用促進対策費

                    End If
                End If
            Next w行

        Catch ex As Exception
            ' Same wrapping, tagged with this method's name.
            Throw New Exception("DNBIS19 " & ex.Message, ex)
        End Try

        DNBIS19 = True

    End Function

    ''' <summary>
    ''' 目的別一般会計総括額（その5）
    ''' </summary>
    ''' <param name="g開始年度"></param>
    ''' <param name="g終了年度"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DNBIS20(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean

        Dim w科目名称 As String = "B "
        ' Code "20" rows only. This is the one method whose target block has a gap.
        Dim w事業名称 As String = "20"      '特別会計以外のWKに見つかった場合() HCD
        Dim w行 As Integer = 0       'ワーク配列のカウンター
        Dim n行 As Integer = 0       'NENBS2配列のカウンター
        Dim sKEY() As String = {"NENDO", "TCD", "HCD", "TUKI"}

        DNBIS20 = False

        Try
            For w行 = 0 To inBufCnt1
                If w科目名称 = SRTWK(w行, 4) AndAlso w事業名称 = SRTWK(w行, 5) Then
                    If DSPFLG(SRTWK, w行) Then
                        If SRTWK(w行, 29) < g開始年度 Or SRTWK(w行, 29) > g終了年度 Then Continue For

                        n行 = HYOU_SEARCH_FPD("SRTWK", w行, "NENBS2", sKEY)

                        ' The first seven amounts, source 13–19, go to NENBS2 72–78 at an offset
                        ' of +59.
                        NENBS2(n行, 72) = Long.Parse(SRTWK(w行, 13)).ToString("000000000000") '当初予算額
                        NENBS2(n行, 73) = Long.Parse(SRTWK(w行, 14)).ToString("000000000000") '環境住宅費
                        NENBS2(n行, 74) = Long.Parse(SRTWK(w行, 15)).ToString("000000000000") '区画整理費
                        NENBS2(n行, 75) = Long.Parse(SRTWK(w行, 16)).ToString("000000000000") 'その他港湾事業対策費
                        NENBS2(n行, 76) = Long.Parse(SRTWK(w行, 17)).ToString("000000000000") '保健所費
                        NENBS2(n行, 77) = Long.Parse(SRTWK(w行, 18)).ToString("000000000000") '農山漁村伝導総合事業費
                        NENBS2(n行, 78) = Long.Parse(SRTWK(w行, 19)).ToString("000000000000") 'その他環境生活費


                        ' The offset jumps to +62 here: source 20–27 go to NENBS2 82–89. Columns
                        ' 79–81 are not written by this method and keep whatever they already
                        ' held.
                        NENBS2(n行, 82) = Long.Parse(SRTWK(w行, 20)).ToString("000000000000") '電源地域振興費
                        NENBS2(n行, 83) = Long.Parse(SRTWK(w行, 21)).ToString("000000000000") '天降地域振興費
                        NENBS2(n行, 84) = Long.Parse(SRTWK(w行, 22)).ToString("000000000000") '施設整備費及び災害復旧費
                        NENBS2(n行, 85) = Long.Parse(SRTWK(w行, 23)).ToString("000000000000") '道路橋梁費
                        NENBS2(n行, 86) = Long.Parse(SRTWK(w行, 24)).ToString("000000000000") '道路橋梁維持修繕費
                        NENBS2(n行, 87) = Long.Parse(SRTWK(w行, 25)).ToString("000000000000") '都市計画費
                        NENBS2(n行, 88) = Long.Parse(SRTWK(w行, 26)).ToString("000000000000") '河川港湾費
                        NENBS2(n行, 89) = Long.Parse(SRTWK(w行, 27)).ToString("000000000000") 'その他の土木費

                    End If
                End If
            Next w行

        Catch ex As Exception
            ' Same wrapping, tagged with this method's name.
            Throw New Exception("DNBIS20 " & ex.Message, ex)
        End Try

        DNBIS20 = True

    End Function


    ''' <summary>
    ''' 目的別一般会計総括額（その6）
    ''' </summary>
    ''' <param name="g開始年度"></param>
    ''' <param name="g終了年度"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DNBIS21(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean

        Dim w科目名称 As String = "B "
        ' Code "21" rows only.
        Dim w事業名称 As String = "21"      '特別会計以外のWKに見つかった場合() HCD
        Dim w行 As Integer = 0       'ワーク配列のカウンター
        Dim n行 As Integer = 0       'NENBS2配列のカウンター
        Dim sKEY() As String = {"NENDO", "TCD", "HCD", "TUKI"}

        DNBIS21 = False

        Try
            For w行 = 0 To inBufCnt1
                If w科目名称 = SRTWK(w行, 4) AndAlso w事業名称 = SRTWK(w行, 5) Then
                    If DSPFLG(SRTWK, w行) Then
                        If SRTWK(w行, 29) < g開始年度 Or SRTWK(w行, 29) > g終了年度 Then Continue For

                        n行 = HYOU_SEARCH_FPD("SRTWK", w行, "NENBS2", sKEY)

                        ' Offset +77: source 13 goes to NENBS2 90, and source 27 goes to 104. The
                        ' 15 values fill the block contiguously.
                        NENBS2(n行, 90) = Long.Parse(SRTWK(w行, 13)).ToString("000000000000") '当初予算額
                        NENBS2(n行, 91) = Long.Parse(SRTWK(w行, 14)).ToString("000000000000") '救急医療費
                        NENBS2(n行, 92) = Long.Parse(SRTWK(w行, 15)).ToString("000000000000") '医務費
                        NENBS2(n行, 93) = Long.Parse(SRTWK(w行, 16)).ToString("000000000000") '感染症対策費
                        NENBS2(n行, 94) = Long.Parse(SRTWK(w行, 17)).ToString("000000000000") 'その他の衛生費
                        NENBS2(n行, 95) = Long.Parse(SRTWK(w行, 18)).ToString("000000000000") '環境衛生施設整備費
                        NENBS2(n行, 96) = Long.Parse(SRTWK(w行, 19)).ToString("000000000000") '生活衛生対策費
                        NENBS2(n行, 97) = Long.Parse(SRTWK(w行, 20)).ToString("000000000000") 'その他の労働諸費
                        NENBS2(n行, 98) = Long.Parse(SRTWK(w行, 21)).ToString("000000000000") 'と畜場費
                        NENBS2(n行, 99) = Long.Parse(SRTWK(w行, 22)).ToString("000000000000") '教職員住宅費
                        NENBS2(n行, 100) = Long.Parse(SRTWK(w行, 23)).ToString("000000000000") '寄憎等災害復旧費
                        NENBS2(n行, 101) = Long.Parse(SRTWK(w行, 24)).ToString("000000000000") '沿岸漁業地域復興費
                        NENBS2(n行, 102) = Long.Parse(SRTWK(w行, 25)).ToString("000000000000") '予防対策費
                        NENBS2(n行, 103) = Long.Parse(SRTWK(w行, 26)).ToString("000000000000") 'その他の警察費
                        NENBS2(n行, 104) = Long.Parse(SRTWK(w行, 27)).ToString("000000000000") '防災対策費

                    End If
                End If
            Next w行

        Catch ex As Exception
            ' Same wrapping, tagged with this method's name.
            Throw New Exception("DNBIS21 " & ex.Message, ex)
        End Try

        DNBIS21 = True

    End Function

    ''' <summary>
    ''' 目的別一般会計総括額（その7）
    ''' </summary>
    ''' <param name="g開始年度"></param>
    ''' <param name="g終了年度"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DNBIS22(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean

        Dim w科目名称 As String = "B "
        ' Code "22" rows only.
        Dim w事業名称 As String = "22"      '特別会計以外のWKに見つかった場合() HCD
        Dim w行 As Integer = 0       'ワーク配列のカウンター
        Dim n行 As Integer = 0       'NENBS2配列のカウンター
        Dim sKEY() As String = {"NENDO", "TCD", "HCD", "TUKI"}

        DNBIS22 = False

        Try
            For w行 = 0 To inBufCnt1
                If w科目名称 = SRTWK(w行, 4) AndAlso w事業名称 = SRTWK(w行, 5) Then
                    If DSPFLG(SRTWK, w行) Then
                        If SRTWK(w行, 29) < g開始年度 Or SRTWK(w行, 29) > g終了年度 Then Continue For

                        n行 = HYOU_SEARCH_FPD("SRTWK", w行, "NENBS2", sKEY)

                        ' Offset +92: source 13 goes to NENBS2 105, and source 27 goes to 119,
                        ' padded to 12 digits.
                        NENBS2(n行, 105) = Long.Parse(SRTWK(w行, 13)).ToString("000000000000") '当初予算額
                        NENBS2(n行, 106) = Long.Parse(SRTWK(w行, 14)).ToString("000000000000") '常任委員会費
                        NENBS2(n行, 107) = Long.Parse(SRTWK(w行, 15)).ToString("000000000000") '議員年金制度負担金
                        NENBS2(n行, 108) = Long.Parse(SRTWK(w行, 16)).ToString("000000000000") '税務総務費
                        NENBS2(n行, 109) = Long.Parse(SRTWK(w行, 17)).ToString("000000000000") '納税対策費
                        NENBS2(n行, 110) = Long.Parse(SRTWK(w行, 18)).ToString("000000000000") '賦課徴収費
                        NENBS2(n行, 111) = Long.Parse(SRTWK(w行, 19)).ToString("000000000000") '法人事業税交付金
                        NENBS2(n行, 112) = Long.Parse(SRTWK(w行, 20)).ToString("000000000000") '地下事業特別会計公債費
                        NENBS2(n行, 113) = Long.Parse(SRTWK(w行, 21)).ToString("000000000000") '流通機構改善事業特別会計繰出金
                        NENBS2(n行, 114) = Long.Parse(SRTWK(w行, 22)).ToString("000000000000") '社会保障係費 
                        NENBS2(n行, 115) = Long.Parse(SRTWK(w行, 23)).ToString("000000000000") '災害復旧費
                        NENBS2(n行, 116) = Long.Parse(SRTWK(w行, 24)).ToString("000000000000") '産業経済費
                        NENBS2(n行, 117) = Long.Parse(SRTWK(w行, 25)).ToString("000000000000") 'その他の教育費
                        NENBS2(n行, 118) = Long.Parse(SRTWK(w行, 26)).ToString("000000000000") '自治振興費
                        NENBS2(n行, 119) = Long.Parse(SRTWK(w行, 27)).ToString("000000000000") 'その他の諸支出金

                    End If
                End If
            Next w行

        Catch ex As Exception
            ' Same wrapping, tagged with this method's name.
            Throw New Exception("DNBIS22 " & ex.Message, ex)
        End Try

        DNBIS22 = True

    End Function

    ''' <summary>
    ''' 目的別一般会計総括額（その8）
    ''' </summary>
    ''' <param name="g開始年度"></param>
    ''' <param name="g終了年度"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DNBIS23(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean

        Dim w科目名称 As String = "B "
        ' Code "23" rows only.
        Dim w事業名称 As String = "23"      '特別会計以外のWKに見つかった場合() HCD
        Dim w行 As Integer = 0       'ワーク配列のカウンター
        Dim n行 As Integer = 0       'NENBS2配列のカウンター
        Dim sKEY() As String = {"NENDO", "TCD", "HCD", "TUKI"}

        DNBIS23 = False

        Try
            For w行 = 0 To inBufCnt1
                If w科目名称 = SRTWK(w行, 4) AndAlso w事業名称 = SRTWK(w行, 5) Then
                    If DSPFLG(SRTWK, w行) Then
                        If SRTWK(w行, 29) < g開始年度 Or SRTWK(w行, 29) > g終了年度 Then Continue For

                        n行 = HYOU_SEARCH_FPD("SRTWK", w行, "NENBS2", sKEY)

                        ' Only source columns 13–16 are read, into NENBS2 120–123 at an offset of
                        ' +107. Columns 17–27 of code-23 rows are ignored.
                        NENBS2(n行, 120) = Long.Parse(SRTWK(w行, 13)).ToString("000000000000") '適正化支援交付金 
                        NENBS2(n行, 121) = Long.Parse(SRTWK(w行, 14)).ToString("000000000000") '合併特例債償還金
                        NENBS2(n行, 122) = Long.Parse(SRTWK(w行, 15)).ToString("000000000000") '新市建設事業債償還金
                        NENBS2(n行, 123) = Long.Parse(SRTWK(w行, 16)).ToString("000000000000") '建設事業への準備金

                    End If
                End If
            Next w行

        Catch ex As Exception
            ' Same wrapping, tagged with this method's name.
            Throw New Exception("DNBIS23 " & ex.Message, ex)
        End Try

        DNBIS23 = True

    End Function

    ''' <summary>
    ''' 目的別一般会計総括額（その9）
    ''' </summary>
    ''' <param name="g開始年度"></param>
    ''' <param name="g終了年度"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DNBIS30(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean

        Dim w科目名称 As String = "B "
        ' Code "30" rows only.
        Dim w事業名称 As String = "30"      '特別会計以外のWKに見つかった場合() HCD
        Dim w行 As Integer = 0       'ワーク配列のカウンター
        Dim n行 As Integer = 0       'NENBS2配列のカウンター
        Dim sKEY() As String = {"NENDO", "TCD", "HCD", "TUKI"}

        DNBIS30 = False

        Try
            For w行 = 0 To inBufCnt1
                If w科目名称 = SRTWK(w行, 4) AndAlso w事業名称 = SRTWK(w行, 5) Then
                    If DSPFLG(SRTWK, w行) Then
                        If SRTWK(w行, 29) < g開始年度 Or SRTWK(w行, 29) > g終了年度 Then Continue For

                        ' The block this method fills, 124–134, follows directly after DNBIS23's
                        ' 120–123.
                        n行 = HYOU_SEARCH_FPD("SRTWK", w行, "NENBS2", sKEY)

                        ' Reading starts at source column 17, not 13, so columns 13–16 of these
                        ' rows go unused. The mapping is 17 to 124 through 27 to 134. Here the
                        ' padded text is divided by 100, and VB's "/" converts it to a number and
                        ' yields a Double. The stored value therefore loses the padding: 12345
                        ' gives "000000012345", then 123.45.
                        NENBS2(n行, 124) = Long.Parse(SRTWK(w行, 17)).ToString("000000000000") / 100 '含む不動産取得額（単位億円）
                        NENBS2(n行, 125) = Long.Parse(SRTWK(w行, 18)).ToString("000000000000") / 100 '含む備品購入費（単位億円）
                        ' Cells without "/ 100" keep the 12-digit padded text, so this block holds
                        ' a mix of padded strings and plain quotients.
                        NENBS2(n行, 126) = Long.Parse(SRTWK(w行, 19)).ToString("000000000000") '人件費
                        NENBS2(n行, 127) = Long.Parse(SRTWK(w行, 20)).ToString("000000000000") '物件費
                        ' Divided by 100 like column 124. A source value of 500 is stored as 5.
                        NENBS2(n行, 128) = Long.Parse(SRTWK(w行, 21)).ToString("000000000000") / 100 '維持補修費（単位億円）
                        NENBS2(n行, 129) = Long.Parse(SRTWK(w行, 22)).ToString("000000000000") / 100 '扶助費（単位億円）
                        NENBS2(n行, 130) = Long.Parse(SRTWK(w行, 23)).ToString("000000000000") '補助費等
                        NENBS2(n行, 131) = Long.Parse(SRTWK(w行, 24)).ToString("000000000000") '普通建設費((う)を除く)
                        ' Also divided. An amount such as 7 becomes 0.07, not a rounded whole
                        ' number.
                        NENBS2(n行, 132) = Long.Parse(SRTWK(w行, 25)).ToString("000000000000") / 100 '公債費(単位億円)
                        NENBS2(n行, 133) = Long.Parse(SRTWK(w行, 26)).ToString("000000000000") / 100 '貸付金(単位億円)
                        NENBS2(n行, 134) = Long.Parse(SRTWK(w行, 27)).ToString("000000000000") '出資金

                    End If
                End If
            Next w行

        Catch ex As Exception
            ' Same wrapping, tagged with this method's name.
            Throw New Exception("DNBIS30 " & ex.Message, ex)
        End Try

        DNBIS30 = True

    End Function

    ''' <summary>
    ''' 目的別一般会計総括額（その10）
    ''' </summary>
    ''' <param name="g開始年度"></param>
    ''' <param name="g終了年度"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DNBIS31(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean

        Dim w科目名称 As String = "B "
        ' Code "31" rows only.
        Dim w事業名称 As String = "31"      '特別会計以外のWKに見つかった場合() HCD
        Dim w行 As Integer = 0       'ワーク配列のカウンター
        Dim n行 As Integer = 0       'NENBS2配列のカウンター
        Dim sKEY() As String = {"NENDO", "TCD", "HCD", "TUKI"}

        DNBIS31 = False

        Try
            For w行 = 0 To inBufCnt1
                If w科目名称 = SRTWK(w行, 4) AndAlso w事業名称 = SRTWK(w行, 5) Then
                    If DSPFLG(SRTWK, w行) Then
                        If SRTWK(w行, 29) < g開始年度 Or SRTWK(w行, 29) > g終了年度 Then Continue For

                        n行 = HYOU_SEARCH_FPD("SRTWK", w行, "NENBS2", sKEY)

                        ' A single value: source column 13 goes to NENBS2 column 135, the highest
                        ' column any method here writes.
                        NENBS2(n行, 135) = Long.Parse(SRTWK(w行, 13)).ToString("000000000000") '要約性質別分類

                    End If
                End If
            Next w行

        Catch ex As Exception
            ' Same wrapping, tagged with this method's name.
            Throw New Exception("DNBIS31 " & ex.Message, ex)
        End Try

        ' True means every matching code-31 row in range has been copied.
        DNBIS31 = True

    End Function

End Class
End Namespace
