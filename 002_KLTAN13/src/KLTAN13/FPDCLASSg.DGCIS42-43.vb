' Copies numeric columns from SRTWK work rows with sort code "C " into the GETUCS5 table, with one
' method per classification code. Both methods follow the same path: they scan SRTWK rows and keep
' those whose classification matches, whose display flag is set and whose update month lies in the
' given range. For each kept row, HYOU_SEARCH_FPD finds the GETUCS5 row with the same NENDO, TUKI,
' TCD and HCD, and the values are written there as twelve-digit zero-padded text. DGCIS42 fills
' GETUCS5 columns 96 to 110 from SRTWK columns 13 to 27, and DGCIS43 fills column 111 from column
' 13.
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls

Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Returns True once the whole scan finishes; any exception is rethrown wrapped with the method
    ''' name, so a failure reaches the caller as an exception rather than as False.
    ''' </summary>
    Public Function DGCIS42(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        Dim SC As String = "C "
        Dim DCS42 As String = "42" '仕分区分

        Dim Idx As Integer = 0
        ' Key column names that HYOU_SEARCH_FPD uses to pair the SRTWK row with its GETUCS5 row.
        Dim aryHYOU() As String = {"NENDO", "TUKI", "TCD", "HCD"}



        DGCIS42 = False
        Try
            ' inBufCnt1 is treated as the last row index, inclusive.
            For R1 As Integer = 0 To inBufCnt1
                '① | SRTWK.SC="C "、SRTWK.DCS="42"、 SRTWK.DSPFLG=1 の場合
                If SC = SRTWK(R1, 4) AndAlso DCS42 = SRTWK(R1, 5) AndAlso CType(DSPFLG(SRTWK, R1), Boolean) Then
                    '1)SRTWK.UPDYMD日付<g開始日~g終了日の場合は対象外
                    If DateTime.Parse(SRTWK(R1, 30)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString Or DateTime.Parse(SRTWK(R1, 30)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString Then

                    Else
                        ' The range test above compares "yyyyMM" strings, which sort in the same
                        ' order as the months they stand for; both ends are inclusive, so a row
                        ' updated in the start month or the end month is kept.
                        Idx = HYOU_SEARCH_FPD("SRTWK", R1, "GETUCS5", aryHYOU)
                        ' The value is parsed as Long and padded to twelve digits, so 1234 becomes
                        ' "000000001234"; an empty or non-numeric cell throws and is caught below.
                        GETUCS5(Idx, 96) = Long.Parse(SRTWK(R1, 13)).ToString("000000000000").ToString
                        GETUCS5(Idx, 97) = Long.Parse(SRTWK(R1, 14)).ToString("000000000000").ToString

                        GETUCS5(Idx, 98) = Long.Parse(SRTWK(R1, 15)).ToString("000000000000").ToString

                        GETUCS5(Idx, 99) = Long.Parse(SRTWK(R1, 16)).ToString("000000000000").ToString

                        GETUCS5(Idx, 100) = Long.Parse(SRTWK(R1, 17)).ToString("000000000000").ToString
                        GETUCS5(Idx, 101) = Long.Parse(SRTWK(R1, 18)).ToString("000000000000").ToString

                        GETUCS5(Idx, 102) = Long.Parse(SRTWK(R1, 19)).ToString("000000000000").ToString
                        GETUCS5(Idx, 103) = Long.Parse(SRTWK(R1, 20)).ToString("000000000000").ToString

                        GETUCS5(Idx, 104) = Long.Parse(SRTWK(R1, 21)).ToString("000000000000").ToString
                        GETUCS5(Idx, 105) = Long.Parse(SRTWK(R1, 22)).ToString("000000000000").ToString

                        GETUCS5(Idx, 106) = Long.Parse(SRTWK(R1, 23)).ToString("000000000000").ToString

                        GETUCS5(Idx, 107) = Long.Parse(SRTWK(R1, 24)).ToString("000000000000").ToString
                        GETUCS5(Idx, 108) = Long.Parse(SRTWK(R1, 25)).ToString("000000000000").ToString

                        GETUCS5(Idx, 109) = Long.Parse(SRTWK(R1, 26)).ToString("000000000000").ToString
                        GETUCS5(Idx, 110) = Long.Parse(SRTWK(R1, 27)).ToString("000000000000").ToString

                    End If
                End If
            Next

        Catch ex As Exception
            ' Keeps the original exception as the inner exception so the underlying cause is
            ' preserved.
            Throw New Exception("DGCIS42 " + ex.Message, ex)
        End Try

        DGCIS42 = True
    End Function
    ''' <summary>
    ''' Same filter and lookup as DGCIS42, but for classification "43".
    ''' </summary>
    Public Function DGCIS43(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        Dim SC As String = "C "
        Dim DCS43 As String = "43" '仕分区分 

        Dim Idx As Integer = 0
        Dim aryHYOU() As String = {"NENDO", "TUKI", "TCD", "HCD"}

        DGCIS43 = False
        Try
            For R1 As Integer = 0 To inBufCnt1
                '① | SRTWK.SC="C "、SRTWK.DCS="43"、 SRTWK.DSPFLG=1 の場合
                If SC = SRTWK(R1, 4) AndAlso DCS43 = SRTWK(R1, 5) AndAlso CType(DSPFLG(SRTWK, R1), Boolean) Then
                    '1)SRTWK.UPDYMD日付<g開始日~g終了日の場合は対象外
                    If DateTime.Parse(SRTWK(R1, 30)).ToString("yyyyMM").ToString < DateTime.Parse(g開始年月).ToString("yyyyMM").ToString Or DateTime.Parse(SRTWK(R1, 30)).ToString("yyyyMM").ToString > DateTime.Parse(g終了年月).ToString("yyyyMM").ToString Then

                    Else
                        Idx = HYOU_SEARCH_FPD("SRTWK", R1, "GETUCS5", aryHYOU)
                        ' Only SRTWK column 13 is copied, into GETUCS5 column 111, which directly
                        ' follows the 96 to 110 range that DGCIS42 fills.
                        GETUCS5(Idx, 111) = Long.Parse(SRTWK(R1, 13)).ToString("000000000000").ToString

                    End If
                End If
            Next

        Catch ex As Exception
            Throw New Exception("DGCIS43 " + ex.Message, ex)
        End Try

        DGCIS43 = True
    End Function

End Class
End Namespace
