' Copies amount columns from the shared work table SRTWK into the shared year tables NENCS2,
' NENCS3, NENCS4 and NENCS5. Each function scans SRTWK rows 0 through inBufCnt1 and keeps a row
' only if column 4 is "C ", column 5 equals the function's code, DSPFLG returns True and the
' column 29 date falls in the yyyyMM range of the two parameters. For each kept row,
' HYOU_SEARCH_FPD returns the destination row index, and source columns 13 to 27 are written there
' as twelve-digit strings. The functions write disjoint destination columns, so together they fill
' contiguous blocks of each NENCS table.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Handles rows with code "27". Columns 13-17 go to NENCS2 columns 78-82, and columns 18-27 go
    ''' to NENCS3 columns 59-68. The function returns True when the scan finishes. Any failure is
    ''' rethrown, so a caller gets an exception instead of a False result.
    ''' </summary>
    Public Function DNCIS27(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean              'NATEN 一般業務3
        '検索条件設定 項目名 ,水道事業
        Dim swork_fild As String = "C "
        ' The category code checked against SRTWK column 5. Together with column 4, it decides
        ' which rows this function copies.
        Dim swork_bunkasabun As String = "27"
        Dim irecCnt As Integer = 0

        ' Key column names passed to HYOU_SEARCH_FPD. The same four names are used for every
        ' destination table, including NENCS3, NENCS4 and NENCS5.
        Dim sSecS2FieldKeys() As String = {"NENDO", "TCD", "HCD", "TUKI"}

        ' Default result. It becomes True only after the whole loop completes without an
        ' exception.
        DNCIS27 = False

        ' One bad row, such as an unparsable date or amount, stops the scan. Writes already made
        ' to the shared NENCS arrays for earlier rows stay in place because nothing is undone.
        Try
            'NENCS2ameのデータ作成
            For i As Integer = 0 To inBufCnt1

                ' The loop bound is inclusive, so inBufCnt1 is treated as the last filled row
                ' index. A value of -1 means no rows are scanned.
                If swork_fild = SRTWK(i, 4) Then

                    If swork_bunkasabun = SRTWK(i, 5) Then

                        ' The date check below turns column 29 and both parameters into yyyyMM
                        ' strings. Six-digit yyyyMM strings sort in month order, so the string
                        ' comparison gives an inclusive month range and ignores the day. Example:
                        ' with 2023/04/01 and 2024/03/31 the range is 202304 to 202403. A row
                        ' dated 2024/03/31 is kept, and one dated 2024/04/01 falls into the empty
                        ' Then branch and is skipped.
                        If DSPFLG(SRTWK, i) Then
                            '抽出年度内の場合
                            If DateTime.Parse(SRTWK(i, 29)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年度).ToString("yyyyMM").ToString Or _
                                    DateTime.Parse(SRTWK(i, 29)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年度).ToString("yyyyMM").ToString Then
                            Else


                                'SunSEC2F_と比較して同一年月があればレコードなしと判断し新規データ作成
                                irecCnt = HYOU_SEARCH_FPD("SRTWK", i, "NENCS2", sSecS2FieldKeys)

                                ' irecCnt is the NENCS2 row index that HYOU_SEARCH_FPD returned
                                ' for this SRTWK row. Each amount is parsed as a Long and
                                ' rewritten with at least twelve digits. For example, "4500"
                                ' becomes "000000004500", -7 becomes "-000000000007", and a longer
                                ' value keeps all its digits. An empty or non-numeric cell throws
                                ' and ends the scan.
                                NENCS2(irecCnt, 78) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")
                                NENCS2(irecCnt, 79) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")
                                NENCS2(irecCnt, 80) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")
                                NENCS2(irecCnt, 81) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")
                                NENCS2(irecCnt, 82) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")

                                'SunSEC3F_と比較して同一年月があればレコードなしと判断し新規データ作成
                                irecCnt = HYOU_SEARCH_FPD("SRTWK", i, "NENCS3", sSecS2FieldKeys)


                                ' irecCnt was just reassigned by the NENCS3 lookup, so these
                                ' writes must come after that call. If they were moved above it,
                                ' NENCS3 would be written at the row index found for NENCS2.
                                NENCS3(irecCnt, 59) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")
                                NENCS3(irecCnt, 60) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")
                                NENCS3(irecCnt, 61) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")
                                NENCS3(irecCnt, 62) = Long.Parse(SRTWK(i, 21)).ToString("000000000000")
                                NENCS3(irecCnt, 63) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")
                                NENCS3(irecCnt, 64) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")
                                NENCS3(irecCnt, 65) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")
                                NENCS3(irecCnt, 66) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")
                                NENCS3(irecCnt, 67) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")
                                NENCS3(irecCnt, 68) = Long.Parse(SRTWK(i, 27)).ToString("000000000000")

                            End If
                        End If
                    End If
                End If
            Next i

        Catch ex As Exception
            ' Prefixes the function name to the message and keeps the original exception as the
            ' inner exception. Callers can then see which function failed without losing the parse
            ' error's details.
            Throw New Exception("DNCIS27 " & ex.Message, ex)

        End Try
        ' Reached only after every selected row has been copied.
        DNCIS27 = True

    End Function
    ''' <summary>
    ''' Same selection as DNCIS27 but for code "28". Columns 13-26 fill NENCS3 columns 69-82, right
    ''' after the 59-68 block from DNCIS27. Column 27 fills NENCS4 column 59.
    ''' </summary>
    Public Function DNCIS28(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean              'NATEN 一般業務3 上水道
        '検索条件設定 項目名 ,水道事業
        Dim swork_fild As String = "C "
        Dim swork_bunkasabun As String = "28"
        Dim irecCnt As Integer = 0

        Dim sSecS2FieldKeys() As String = {"NENDO", "TCD", "HCD", "TUKI"}


        DNCIS28 = False

        Try
            ' These are plain assignments, not sums. If HYOU_SEARCH_FPD returns the same index for
            ' two selected rows, the later row's values replace the earlier ones.
            For i As Integer = 0 To inBufCnt1

                If swork_fild = SRTWK(i, 4) Then


                    If swork_bunkasabun = SRTWK(i, 5) Then


                        ' The date test uses Or, which does not short-circuit, so both the start
                        ' and end comparisons are parsed for every row that reaches it.
                        ' DateTime.Parse follows the current culture, so the parameters and column
                        ' 29 must be in a form that culture accepts. Otherwise a FormatException
                        ' is raised and wrapped below.
                        If DSPFLG(SRTWK, i) Then
                            '抽出年度内の場合
                            If DateTime.Parse(SRTWK(i, 29)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年度).ToString("yyyyMM").ToString Or _
                                    DateTime.Parse(SRTWK(i, 29)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年度).ToString("yyyyMM").ToString Then
                            Else


                                'SunSEC3F_と比較して同一年月があればレコードなしと判断し新規データ作成
                                irecCnt = HYOU_SEARCH_FPD("SRTWK", i, "NENCS3", sSecS2FieldKeys)

                                ' Fourteen source columns, 13 to 26, map one to one onto NENCS3
                                ' columns 69 to 82. The destination is always the source plus 56.
                                NENCS3(irecCnt, 69) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")
                                NENCS3(irecCnt, 70) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")
                                NENCS3(irecCnt, 71) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")
                                NENCS3(irecCnt, 72) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")
                                NENCS3(irecCnt, 73) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")

                                NENCS3(irecCnt, 74) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")
                                NENCS3(irecCnt, 75) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")
                                NENCS3(irecCnt, 76) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")
                                NENCS3(irecCnt, 77) = Long.Parse(SRTWK(i, 21)).ToString("000000000000")
                                NENCS3(irecCnt, 78) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")
                                NENCS3(irecCnt, 79) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")
                                NENCS3(irecCnt, 80) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")
                                NENCS3(irecCnt, 81) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")
                                NENCS3(irecCnt, 82) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")

                                'Suncd4F_と比較して同一年月があればレコードなしと判断し新規データ作成
                                irecCnt = HYOU_SEARCH_FPD("SRTWK", i, "NENCS4", sSecS2FieldKeys)

                                ' irecCnt now points into NENCS4, not NENCS3. Only column 27 is
                                ' copied to that table here.
                                NENCS4(irecCnt, 59) = Long.Parse(SRTWK(i, 27)).ToString("000000000000")


                            End If

                        End If
                    End If

                End If
            Next i

        Catch ex As Exception
            ' Same wrapping as in DNCIS27, tagged with this function's name.
            Throw New Exception("DNCIS28 " & ex.Message, ex)

        End Try

        DNCIS28 = True

    End Function

    ''' <summary>
    ''' Handles code "29". All fifteen source columns go into one table, NENCS4 columns 60-74, right
    ''' after the column 59 filled by DNCIS28, so a single lookup is enough.
    ''' </summary>
    Public Function DNCIS29(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean              'NATEN 一般業務3 上水道
        '検索条件設定 項目名 ,水道事業
        Dim swork_fild As String = "C "
        Dim swork_bunkasabun As String = "29"
        Dim irecCnt As Integer = 0

        Dim sSecS2FieldKeys() As String = {"NENDO", "TCD", "HCD", "TUKI"}


        DNCIS29 = False

        Try
            'NENCS4_ameのデータ作成
            For i As Integer = 0 To inBufCnt1

                If swork_fild = SRTWK(i, 4) Then


                    If swork_bunkasabun = SRTWK(i, 5) Then


                        ' The month-range test works as in the other functions. For example, with
                        ' start 2022/10/15 and end 2022/12/01, any date in October, November or
                        ' December 2022 passes, including 2022/10/01 and 2022/12/31.
                        If DSPFLG(SRTWK, i) Then
                            '抽出年度内の場合
                            If DateTime.Parse(SRTWK(i, 29)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年度).ToString("yyyyMM").ToString Or _
                                    DateTime.Parse(SRTWK(i, 29)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年度).ToString("yyyyMM").ToString Then
                            Else


                                'Suncd4F_と比較して同一年月があればレコードなしと判断し新規データ作成
                                irecCnt = HYOU_SEARCH_FPD("SRTWK", i, "NENCS4", sSecS2FieldKeys)

                                ' Every line below uses destination = source + 47. For example,
                                ' source 20 lands in NENCS4 column 67, and source 27 lands in 74.
                                NENCS4(irecCnt, 60) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")
                                NENCS4(irecCnt, 61) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")
                                NENCS4(irecCnt, 62) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")
                                NENCS4(irecCnt, 63) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")
                                NENCS4(irecCnt, 64) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")
                                NENCS4(irecCnt, 65) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")
                                NENCS4(irecCnt, 66) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")
                                NENCS4(irecCnt, 67) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")
                                NENCS4(irecCnt, 68) = Long.Parse(SRTWK(i, 21)).ToString("000000000000")
                                NENCS4(irecCnt, 69) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")
                                NENCS4(irecCnt, 70) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")
                                NENCS4(irecCnt, 71) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")
                                NENCS4(irecCnt, 72) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")
                                NENCS4(irecCnt, 73) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")
                                NENCS4(irecCnt, 74) = Long.Parse(SRTWK(i, 27)).ToString("000000000000")
                            End If

                        End If
                    End If

                End If
            Next i

        Catch ex As Exception
            ' Same wrapping as the other functions, tagged DNCIS30's sibling name DNCIS29.
            Throw New Exception("DNCIS29 " & ex.Message, ex)

        End Try

        ' Reached only when no selected row failed to parse.
        DNCIS29 = True

    End Function

    ''' <summary>
    ''' Handles code "30". Columns 13-14 finish the NENCS4 run at 75-76, after DNCIS29's 60-74.
    ''' Columns 15-27 continue NENCS2 at 83-95, after DNCIS27's 78-82. Each destination table gets
    ''' its own lookup.
    ''' </summary>
    Public Function DNCIS30(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean              'NATEN 一般業務3 上水道
        '検索条件設定 項目名 ,水道事業
        Dim swork_fild As String = "C "
        Dim swork_bunkasabun As String = "30"
        Dim irecCnt As Integer = 0

        Dim sSecS2FieldKeys() As String = {"NENDO", "TCD", "HCD", "TUKI"}

        DNCIS30 = False

        Try
            'NENCS4ameのデータ作成
            For i As Integer = 0 To inBufCnt1

                If swork_fild = SRTWK(i, 4) Then


                    If swork_bunkasabun = SRTWK(i, 5) Then


                        If DSPFLG(SRTWK, i) Then
                            '抽出年度内の場合
                            If DateTime.Parse(SRTWK(i, 29)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年度).ToString("yyyyMM").ToString Or _
                                    DateTime.Parse(SRTWK(i, 29)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年度).ToString("yyyyMM").ToString Then
                            Else


                                'Suncd4F_と比較して同一年月があればレコードなしと判断し新規データ作成
                                irecCnt = HYOU_SEARCH_FPD("SRTWK", i, "NENCS4", sSecS2FieldKeys)

                                ' The offset here is +62, so 13 goes to 75 and 14 goes to 76.
                                NENCS4(irecCnt, 75) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")
                                NENCS4(irecCnt, 76) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")

                                'SunSEC2F_と比較して同一年月があればレコードなしと判断し新規データ作成
                                irecCnt = HYOU_SEARCH_FPD("SRTWK", i, "NENCS2", sSecS2FieldKeys)

                                ' irecCnt now holds the NENCS2 index from the second lookup. The
                                ' offset is +68, so source 15 lands in 83 and source 27 lands in
                                ' 95.
                                NENCS2(irecCnt, 83) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")
                                NENCS2(irecCnt, 84) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")
                                NENCS2(irecCnt, 85) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")
                                NENCS2(irecCnt, 86) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")
                                NENCS2(irecCnt, 87) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")
                                NENCS2(irecCnt, 88) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")
                                NENCS2(irecCnt, 89) = Long.Parse(SRTWK(i, 21)).ToString("000000000000")
                                NENCS2(irecCnt, 90) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")
                                NENCS2(irecCnt, 91) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")
                                NENCS2(irecCnt, 92) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")
                                NENCS2(irecCnt, 93) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")
                                NENCS2(irecCnt, 94) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")
                                NENCS2(irecCnt, 95) = Long.Parse(SRTWK(i, 27)).ToString("000000000000")
                            End If

                        End If
                    End If

                End If
            Next i

        Catch ex As Exception
            ' Same wrapping as the other functions, tagged with this function's name.
            Throw New Exception("DNCIS30 " & ex.Message, ex)

        End Try

        DNCIS30 = True

    End Function
    ''' <summary>
    ''' Handles code "31". Columns 13-23 fill NENCS2 columns 96-106, the last NENCS2 block these
    ''' functions write. Columns 24-27 fill NENCS3 83-86, after DNCIS28's 69-82.
    ''' </summary>
    Public Function DNCIS31(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean              'NATEN 一般業務3 上水道
        '検索条件設定 項目名 ,水道事業
        Dim swork_fild As String = "C "
        Dim swork_bunkasabun As String = "31"
        Dim irecCnt As Integer = 0

        Dim sSecS2FieldKeys() As String = {"NENDO", "TCD", "HCD", "TUKI"}

        DNCIS31 = False

        Try
            'NENCS2ameのデータ作成
            For i As Integer = 0 To inBufCnt1

                If swork_fild = SRTWK(i, 4) Then


                    If swork_bunkasabun = SRTWK(i, 5) Then


                        If DSPFLG(SRTWK, i) Then
                            '抽出年度内の場合
                            If DateTime.Parse(SRTWK(i, 29)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年度).ToString("yyyyMM").ToString Or _
                                    DateTime.Parse(SRTWK(i, 29)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年度).ToString("yyyyMM").ToString Then
                            Else


                                'SunSEC2F_と比較して同一年月があればレコードなしと判断し新規データ作成
                                irecCnt = HYOU_SEARCH_FPD("SRTWK", i, "NENCS2", sSecS2FieldKeys)

                                ' The offset is +83, so source 13 lands in 96 and source 23 lands
                                ' in 106.
                                NENCS2(irecCnt, 96) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")
                                NENCS2(irecCnt, 97) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")
                                NENCS2(irecCnt, 98) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")
                                NENCS2(irecCnt, 99) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")
                                NENCS2(irecCnt, 100) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")
                                NENCS2(irecCnt, 101) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")
                                NENCS2(irecCnt, 102) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")
                                NENCS2(irecCnt, 103) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")
                                NENCS2(irecCnt, 104) = Long.Parse(SRTWK(i, 21)).ToString("000000000000")
                                NENCS2(irecCnt, 105) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")
                                NENCS2(irecCnt, 106) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")

                                'SunSEC3F_と比較して同一年月があればレコードなしと判断し新規データ作成
                                irecCnt = HYOU_SEARCH_FPD("SRTWK", i, "NENCS3", sSecS2FieldKeys)


                                ' irecCnt is the index from the NENCS3 lookup. The offset is +59,
                                ' so source 24 lands in 83 and source 27 lands in 86.
                                NENCS3(irecCnt, 83) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")
                                NENCS3(irecCnt, 84) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")
                                NENCS3(irecCnt, 85) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")
                                NENCS3(irecCnt, 86) = Long.Parse(SRTWK(i, 27)).ToString("000000000000")

                            End If
                        End If

                    End If
                End If
            Next i

        Catch ex As Exception
            Throw New Exception("DNCIS31 " & ex.Message, ex)

        End Try

        DNCIS31 = True

    End Function
    ''' <summary>
    ''' Handles code "32". All fifteen source columns go into NENCS3 columns 87-101, after DNCIS31's
    ''' 83-86.
    ''' </summary>
    Public Function DNCIS32(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean              'NATEN 一般業務3 上水道
        '検索条件設定 項目名 ,水道事業
        Dim swork_fild As String = "C "
        Dim swork_bunkasabun As String = "32"
        Dim irecCnt As Integer = 0

        Dim sSecS2FieldKeys() As String = {"NENDO", "TCD", "HCD", "TUKI"}


        DNCIS32 = False

        Try
            'NENCS3ameのデータ作成
            For i As Integer = 0 To inBufCnt1


                If swork_fild = SRTWK(i, 4) Then


                    If swork_bunkasabun = SRTWK(i, 5) Then


                        If DSPFLG(SRTWK, i) Then
                            '抽出年度内の場合
                            If DateTime.Parse(SRTWK(i, 29)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年度).ToString("yyyyMM").ToString Or _
                                    DateTime.Parse(SRTWK(i, 29)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年度).ToString("yyyyMM").ToString Then
                            Else


                                'SunSEC3F_と比較して同一年月があればレコードなしと判断し新規データ作成
                                irecCnt = HYOU_SEARCH_FPD("SRTWK", i, "NENCS3", sSecS2FieldKeys)

                                ' The offset is +74 throughout, so source 13 lands in 87 and
                                ' source 27 lands in 101.
                                NENCS3(irecCnt, 87) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")
                                NENCS3(irecCnt, 88) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")
                                NENCS3(irecCnt, 89) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")
                                NENCS3(irecCnt, 90) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")
                                NENCS3(irecCnt, 91) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")
                                NENCS3(irecCnt, 92) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")
                                NENCS3(irecCnt, 93) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")
                                NENCS3(irecCnt, 94) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")
                                NENCS3(irecCnt, 95) = Long.Parse(SRTWK(i, 21)).ToString("000000000000")
                                NENCS3(irecCnt, 96) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")
                                NENCS3(irecCnt, 97) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")
                                NENCS3(irecCnt, 98) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")
                                NENCS3(irecCnt, 99) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")
                                NENCS3(irecCnt, 100) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")
                                NENCS3(irecCnt, 101) = Long.Parse(SRTWK(i, 27)).ToString("000000000000")

                            End If
                        End If

                    End If
                End If

            Next i

        Catch ex As Exception
            ' Same wrapping as the other functions, tagged with this function's name.
            Throw New Exception("DNCIS32 " & ex.Message, ex)

        End Try
        DNCIS32 = True

    End Function

    ''' <summary>
    ''' Handles code "33". Columns 13-17 close the NENCS3 run at 102-106. Columns 18-27 fill NENCS4
    ''' 77-86, after DNCIS30's 75-76.
    ''' </summary>
    Public Function DNCIS33(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean              'NATEN 一般業務3 上水道
        '検索条件設定 項目名 ,水道事業
        Dim swork_fild As String = "C "
        Dim swork_bunkasabun As String = "33"
        Dim irecCnt As Integer = 0

        Dim sSecS2FieldKeys() As String = {"NENDO", "TCD", "HCD", "TUKI"}



        DNCIS33 = False

        Try
            'NENCS4ameのデータ作成
            For i As Integer = 0 To inBufCnt1

                If swork_fild = SRTWK(i, 4) Then


                    If swork_bunkasabun = SRTWK(i, 5) Then


                        If DSPFLG(SRTWK, i) Then
                            '抽出年度内の場合
                            If DateTime.Parse(SRTWK(i, 29)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年度).ToString("yyyyMM").ToString Or _
                                    DateTime.Parse(SRTWK(i, 29)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年度).ToString("yyyyMM").ToString Then
                            Else


                                'SunSEC3F_と比較して同一年月があればレコードなしと判断し新規データ作成
                                irecCnt = HYOU_SEARCH_FPD("SRTWK", i, "NENCS3", sSecS2FieldKeys)

                                ' The offset is +89, so source 13 lands in 102 and source 17 lands
                                ' in 106.
                                NENCS3(irecCnt, 102) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")
                                NENCS3(irecCnt, 103) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")
                                NENCS3(irecCnt, 104) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")
                                NENCS3(irecCnt, 105) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")
                                NENCS3(irecCnt, 106) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")

                                'Suncd4F_と比較して同一年月があればレコードなしと判断し新規データ作成
                                irecCnt = HYOU_SEARCH_FPD("SRTWK", i, "NENCS4", sSecS2FieldKeys)

                                ' irecCnt was replaced by the NENCS4 lookup. The offset is +59, so
                                ' source 18 lands in 77 and source 27 lands in 86.
                                NENCS4(irecCnt, 77) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")
                                NENCS4(irecCnt, 78) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")
                                NENCS4(irecCnt, 79) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")
                                NENCS4(irecCnt, 80) = Long.Parse(SRTWK(i, 21)).ToString("000000000000")
                                NENCS4(irecCnt, 81) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")
                                NENCS4(irecCnt, 82) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")
                                NENCS4(irecCnt, 83) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")
                                NENCS4(irecCnt, 84) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")
                                NENCS4(irecCnt, 85) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")
                                NENCS4(irecCnt, 86) = Long.Parse(SRTWK(i, 27)).ToString("000000000000")
                            End If

                        End If
                    End If

                End If
            Next i

        Catch ex As Exception
            ' Same wrapping as the other functions, tagged with this function's name.
            Throw New Exception("DNCIS33 " & ex.Message, ex)

        End Try
        DNCIS33 = True

    End Function
    ''' <summary>
    ''' Handles code "34". Source columns 13 to 26 fill NENCS4 columns 87-100, after DNCIS33's
    ''' 77-86. Column 27 is not read by this function.
    ''' </summary>
    Public Function DNCIS34(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean              'NATEN 一般業務3 上水道
        '検索条件設定 項目名 ,水道事業
        Dim swork_fild As String = "C "
        Dim swork_bunkasabun As String = "34"
        Dim irecCnt As Integer = 0

        Dim sSecS2FieldKeys() As String = {"NENDO", "TCD", "HCD", "TUKI"}

        DNCIS34 = False

        Try
            'Suncd4_tameのデータ作成
            For i As Integer = 0 To inBufCnt1

                If swork_fild = SRTWK(i, 4) Then


                    If swork_bunkasabun = SRTWK(i, 5) Then


                        If DSPFLG(SRTWK, i) Then
                            '抽出年度内の場合
                            If DateTime.Parse(SRTWK(i, 29)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年度).ToString("yyyyMM").ToString Or _
                                    DateTime.Parse(SRTWK(i, 29)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年度).ToString("yyyyMM").ToString Then
                            Else
                                'Suncd4F_と比較して同一年月があればレコードなしと判断し新規データ作成
                                irecCnt = HYOU_SEARCH_FPD("SRTWK", i, "NENCS4", sSecS2FieldKeys)

                                ' The offset is +74, so source 13 lands in 87 and source 26 lands
                                ' in 100.
                                NENCS4(irecCnt, 87) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")
                                NENCS4(irecCnt, 88) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")
                                NENCS4(irecCnt, 89) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")
                                NENCS4(irecCnt, 90) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")
                                NENCS4(irecCnt, 91) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")
                                NENCS4(irecCnt, 92) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")
                                NENCS4(irecCnt, 93) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")
                                NENCS4(irecCnt, 94) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")
                                NENCS4(irecCnt, 95) = Long.Parse(SRTWK(i, 21)).ToString("000000000000")
                                NENCS4(irecCnt, 96) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")
                                NENCS4(irecCnt, 97) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")
                                NENCS4(irecCnt, 98) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")
                                NENCS4(irecCnt, 99) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")
                                NENCS4(irecCnt, 100) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")
                            End If

                        End If
                    End If

                End If
            Next i

        Catch ex As Exception
            ' Same wrapping as the other functions, tagged with this function's name.
            Throw New Exception("DNCIS34 " & ex.Message, ex)

        End Try
        DNCIS34 = True

    End Function
    ''' <summary>
    ''' Copies one amount, SRTWK column 27, into NENCS5 column 6 using a single NENCS5 lookup.
    ''' NENCS5 columns 6 to 21 are filled by this function and DNCIS36 together.
    ''' </summary>
    Public Function DNCIS35(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean              'NATEN 一般業務3 工業
        '検索条件設定 項目名 ,水道事業
        Dim swork_fild As String = "C "
        Dim swork_bunkasabun As String = "34"
        Dim irecCnt As Integer = 0

        Dim sSecS2FieldKeys() As String = {"NENDO", "TCD", "HCD", "TUKI"}


        DNCIS35 = False

        Try
            'NENCS5ameのデータ作成
            For i As Integer = 0 To inBufCnt1

                If swork_fild = SRTWK(i, 4) Then


                    If swork_bunkasabun = SRTWK(i, 5) Then


                        If DSPFLG(SRTWK, i) Then
                            '抽出年度内の場合
                            If DateTime.Parse(SRTWK(i, 29)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年度).ToString("yyyyMM").ToString Or _
                                    DateTime.Parse(SRTWK(i, 29)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年度).ToString("yyyyMM").ToString Then
                            Else


                                ' irecCnt is the NENCS5 row index that HYOU_SEARCH_FPD returns for
                                ' this SRTWK row and the four key names.
                                irecCnt = HYOU_SEARCH_FPD("SRTWK", i, "NENCS5", sSecS2FieldKeys)

                                ' Long.Parse accepts surrounding whitespace by default, so a cell
                                ' holding " 12 " is stored as "000000000012". A cell with a
                                ' decimal point such as "12.0" throws instead.
                                NENCS5(irecCnt, 6) = Long.Parse(SRTWK(i, 27)).ToString("000000000000")
                            End If

                        End If
                    End If

                End If
            Next i

        Catch ex As Exception
            ' Same wrapping as the other functions, tagged with this function's name.
            Throw New Exception("DNCIS35 " & ex.Message, ex)

        End Try
        DNCIS35 = True

    End Function
    ''' <summary>
    ''' Handles code "35". All fifteen source columns go to NENCS5 columns 7-21, right after the
    ''' column 6 written by DNCIS35.
    ''' </summary>
    Public Function DNCIS36(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean              'NATEN 一般業務3 工業
        '検索条件設定 項目名 ,水道事業
        Dim swork_fild As String = "C "
        Dim swork_bunkasabun As String = "35"
        Dim irecCnt As Integer = 0

        Dim sSecS2FieldKeys() As String = {"NENDO", "TCD", "HCD", "TUKI"}


        DNCIS36 = False

        Try
            'NENCS5ameのデータ作成
            For i As Integer = 0 To inBufCnt1

                If swork_fild = SRTWK(i, 4) Then


                    If swork_bunkasabun = SRTWK(i, 5) Then


                        If DSPFLG(SRTWK, i) Then
                            '抽出年度内の場合
                            If DateTime.Parse(SRTWK(i, 29)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年度).ToString("yyyyMM").ToString Or _
                                    DateTime.Parse(SRTWK(i, 29)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年度).ToString("yyyyMM").ToString Then
                            Else


                                irecCnt = HYOU_SEARCH_FPD("SRTWK", i, "NENCS5", sSecS2FieldKeys)

                                ' The offset is -6, so source 13 lands in column 7 and source 27
                                ' lands in column 21.
                                NENCS5(irecCnt, 7) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")
                                NENCS5(irecCnt, 8) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")
                                NENCS5(irecCnt, 9) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")
                                NENCS5(irecCnt, 10) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")
                                NENCS5(irecCnt, 11) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")
                                NENCS5(irecCnt, 12) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")
                                NENCS5(irecCnt, 13) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")
                                NENCS5(irecCnt, 14) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")
                                NENCS5(irecCnt, 15) = Long.Parse(SRTWK(i, 21)).ToString("000000000000")
                                NENCS5(irecCnt, 16) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")
                                NENCS5(irecCnt, 17) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")
                                NENCS5(irecCnt, 18) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")
                                NENCS5(irecCnt, 19) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")
                                NENCS5(irecCnt, 20) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")
                                NENCS5(irecCnt, 21) = Long.Parse(SRTWK(i, 27)).ToString("000000000000")

                            End If

                        End If
                    End If

                End If
            Next i

        Catch ex As Exception
            ' Same wrapping as the other functions, tagged with this function's name.
            Throw New Exception("DNCIS36 " & ex.Message, ex)

        End Try
        ' Reached only when every selected row parsed and was written.
        DNCIS36 = True

    End Function

End Class
End Namespace
