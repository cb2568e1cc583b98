Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' A表(GETUAS)を作り直し、項目 "01" を列 6～12 に写す（1レコード1行、キー・CHKKEY・SEL・作成日もここで設定）。
    ''' DGAIS02～13 はこの行へ書くので、最初に呼ぶこと。
    ''' </summary>
    Public Function DGAIS01(g開始年月 As String, g終了年月 As String) As Boolean
        Dim F科目 As String = "A "
        Dim C項目 As String = "01"
        Dim gCNT As Integer = 0
        ' ReDim without Preserve clears GETUAS and sizes it to one row per SRTWK row (0 to
        ' inBufCnt1) and columns 0 to 260. Any values that DGAIS02 to DGAIS07 wrote before this
        ' call are lost.
        ReDim GETUAS(inBufCnt1, 260)
        DGAIS01 = False
        Try
            For I As Integer = 0 To inBufCnt1
                ' Only SRTWK rows with report code "A ", item "01" and a true DSPFLG are copied.
                If F科目 = SRTWK(I, 4) AndAlso
                                C項目 = SRTWK(I, 5) AndAlso
                                DSPFLG(SRTWK, I) Then

                    ' This compares yyyyMM text, and fixed-width digits sort in date order. For
                    ' example, with a range of 202304 to 202306, a row dated 202307 is skipped. An
                    ' unparsable date throws, and the error is rethrown with the DGAIS01 prefix.
                    If DateTime.Parse(SRTWK(I, 30)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString Or DateTime.Parse(SRTWK(I, 30)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString Then
                        Continue For
                    End If

                    Dim wkDate As Date = SRTWK(I, 29)
                    Dim wkDate2 As Date = SRTWK(I, 30)
                    GETUAS(gCNT, 0) = SRTWK(I, 29)
                    GETUAS(gCNT, 1) = SRTWK(I, 30)
                    ' The value is zero-padded, so 5 becomes "05" and 7 becomes "007" on the next
                    ' line.
                    GETUAS(gCNT, 2) = Integer.Parse(SRTWK(I, 2)).ToString("00").ToString
                    GETUAS(gCNT, 3) = Integer.Parse(SRTWK(I, 3)).ToString("000").ToString
                    GETUAS(gCNT, 4) = "00"
                    ' The key joins the yyyy of column 29, the yyyyMM of column 30 and the raw,
                    ' unpadded columns 2 and 3, then adds "00". For example, 2023, 202305, "13"
                    ' and "101" give "20232023051310100".
                    GETUAS(gCNT, 5) = wkDate.ToString("yyyy") & wkDate2.ToString("yyyyMM") & SRTWK(I, 2) & SRTWK(I, 3) & "00"
                    ' Columns 13 to 105 start as "0", so any item that DGAIS02 to DGAIS07 find no
                    ' record for still shows zero.
                    For X As Integer = 13 To 105
                        GETUAS(gCNT, X) = "0"
                    Next
                    GETUAS(gCNT, 106) = "0"
                    GETUAS(gCNT, 107) = Date.Today
                    ' "20" is put in front of the trimmed column 7, so "15" becomes "2015". A
                    ' blank value stays empty.
                    GETUAS(gCNT, 108) = IIf(SRTWK(I, 7).Trim <> "", "20" & SRTWK(I, 7).Trim, "")

                    ' Long.Parse throws on blank or non-numeric text. The value is padded to 12
                    ' digits, so 1234 becomes "000000001234" and -5 becomes "-000000000005".
                    GETUAS(gCNT, 6) = Long.Parse(SRTWK(I, 17)).ToString("000000000000").ToString
                    GETUAS(gCNT, 7) = Long.Parse(SRTWK(I, 18)).ToString("000000000000").ToString
                    GETUAS(gCNT, 8) = Long.Parse(SRTWK(I, 19)).ToString("000000000000").ToString
                    GETUAS(gCNT, 9) = Long.Parse(SRTWK(I, 20)).ToString("000000000000").ToString
                    GETUAS(gCNT, 10) = Long.Parse(SRTWK(I, 25)).ToString("000000000000").ToString
                    GETUAS(gCNT, 11) = Long.Parse(SRTWK(I, 26)).ToString("000000000000").ToString
                    GETUAS(gCNT, 12) = Long.Parse(SRTWK(I, 27)).ToString("000000000000").ToString
                    ' gCNT counts the matched records. Rows from gCNT up to inBufCnt1 stay
                    ' unfilled.
                    gCNT = gCNT + 1
                End If
            Next

        Catch ex As Exception
            Throw New Exception("DGAIS01 " & ex.Message, ex)
        End Try
        DGAIS01 = True
    End Function

    ''' <summary>
    ''' 項目 "02" を GETUAS 列 13～21 に写す
    ''' </summary>
    Public Function DGAIS02(g開始年月 As String, g終了年月 As String) As Boolean
        ' The nine values fill columns 13 to 21 in order, taken from the SRTWK columns listed.
        DGAIS02 = GETUAS写し("02", 13, New Integer() {13, 14, 15, 16, 17, 22, 23, 24, 25}, g開始年月, g終了年月)
    End Function

    ''' <summary>
    ''' 項目 "03" を GETUAS 列 22～34 に写す
    ''' </summary>
    Public Function DGAIS03(g開始年月 As String, g終了年月 As String) As Boolean
        DGAIS03 = GETUAS写し("03", 22, New Integer() {15, 16, 17, 18, 19, 20, 21, 22, 23, 24, 25, 26, 27}, g開始年月, g終了年月)
    End Function

    ''' <summary>
    ''' 項目 "04" を GETUAS 列 35～47 に写す
    ''' </summary>
    Public Function DGAIS04(g開始年月 As String, g終了年月 As String) As Boolean
        DGAIS04 = GETUAS写し("04", 35, New Integer() {13, 14, 15, 16, 17, 18, 19, 20, 21, 22, 23, 24, 25}, g開始年月, g終了年月)
    End Function

    ''' <summary>
    ''' 項目 "05" を GETUAS 列 48～52 に写す
    ''' </summary>
    Public Function DGAIS05(g開始年月 As String, g終了年月 As String) As Boolean
        DGAIS05 = GETUAS写し("05", 48, New Integer() {13, 14, 15, 16, 21}, g開始年月, g終了年月)
    End Function

    ''' <summary>
    ''' 項目 "06" を GETUAS 列 53～58 に写す
    ''' </summary>
    Public Function DGAIS06(g開始年月 As String, g終了年月 As String) As Boolean
        DGAIS06 = GETUAS写し("06", 53, New Integer() {22, 23, 24, 25, 26, 27}, g開始年月, g終了年月)
    End Function

    ''' <summary>
    ''' 項目 "07" を GETUAS 列 59～70 に写す
    ''' </summary>
    Public Function DGAIS07(g開始年月 As String, g終了年月 As String) As Boolean
        DGAIS07 = GETUAS写し("07", 59, New Integer() {13, 14, 15, 16, 17, 18, 19, 20, 21, 22, 23, 24}, g開始年月, g終了年月)
    End Function

    ''' <summary>
    ''' "A " 項目 pKMK のレコードの SRTWK 列 pSRT() を、DGAIS01 が作った同じ年度・年月・都道府県・保険者の
    ''' GETUAS 行の列 pCOL から順に写す（12桁ゼロ詰め）
    ''' </summary>
    Private Function GETUAS写し(ByVal pKMK As String, ByVal pCOL As Integer, ByVal pSRT() As Integer,
                               ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        ' NO holds the GETUAS row for each matched record.
        Dim NO As Integer = 0
        Dim KEY1() As String = {"NENDO", "TUKI", "TCD", "HCD"}
        Try
            For I As Integer = 0 To inBufCnt1
                If "A " = SRTWK(I, 4) AndAlso
                                pKMK = SRTWK(I, 5) AndAlso
                                DSPFLG(SRTWK, I) Then

                    If DateTime.Parse(SRTWK(I, 30)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString Or DateTime.Parse(SRTWK(I, 30)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString Then
                        Continue For
                    End If

                    ' The result of HYOU_SEARCH_FPD with keys NENDO, TUKI, TCD and HCD is used
                    ' directly as a GETUAS row index. A value outside 0 to inBufCnt1 throws and is
                    ' rethrown with the DGAIS prefix.
                    NO = HYOU_SEARCH_FPD("SRTWK", I, "GETUAS", KEY1)
                    ' Copies pSRT.Length values starting at pCOL. For example, DGAIS05 passes 48
                    ' and five columns, so it fills 48 to 52, and the last value comes from SRTWK
                    ' column 21.
                    For X As Integer = 0 To pSRT.Length - 1
                        GETUAS(NO, pCOL + X) = Long.Parse(SRTWK(I, pSRT(X))).ToString("000000000000").ToString
                    Next
                End If
            Next

        Catch ex As Exception
            ' pKMK gives the caller's name, so DGAIS05 failures read "DGAIS05 …".
            Throw New Exception("DGAIS" & pKMK & " " & ex.Message, ex)
        End Try
        ' Returns only True. Failures reach the caller as exceptions.
        Return True
    End Function

End Class
End Namespace
