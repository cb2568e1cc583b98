' Copies amounts from the work rows in SRTWK into the monthly table GETUES for aggregation code "E
' " and column numbers 12 and 13. Each method scans SRTWK rows up to inBufCnt1 and keeps rows that
' match the code and column number, pass DSPFLG, and have a month in column 30 within the given
' range. For each kept row it finds the GETUES row keyed by NENDO, TUKI, TCD and HCD, then writes
' amounts as 12-digit text. The two methods write to different GETUES columns.
Imports System.Data.SqlClient

Namespace KLTAN13
Partial Public Class FPDCLASSg

    Public Function DGEIS12(g開始年月 As String, g終了年月 As String) As Boolean
        ' The trailing space is part of the code, so SRTWK column 4 must equal "E " exactly; a
        ' bare "E" would not match.
        Dim C_TOKUSIN As String = "E "          '特定集計コードー"E"
        Dim C_COLNO As String = "12"            'SRTWK列№ー” 12”
        Dim cnt As Integer = 0

        Dim GETUES列() As String = {"NENDO", "TUKI", "TCD", "HCD"}

        DGEIS12 = False
        Try
            ' The bound is inclusive, so inBufCnt1 acts as the last row index rather than a count.
            For ix = 0 To inBufCnt1
                ' Months are compared as yyyyMM strings. Because the width is fixed, string order
                ' matches calendar order (for example 202403 < 202404), so both ends of the range
                ' are included.
                If C_TOKUSIN = SRTWK(ix, 4) AndAlso
                    C_COLNO = SRTWK(ix, 5) AndAlso
                        DSPFLG(SRTWK, ix) Then
                    '作表月＜開始作表月、または作表月＞終了作表月＝＞スキップ
                    If Date.Parse(SRTWK(ix, 30)).ToString("yyyyMM").ToString() < Date.Parse(g開始年月).ToString("yyyyMM").ToString() Or
                             Date.Parse(SRTWK(ix, 30)).ToString("yyyyMM").ToString() > Date.Parse(g終了年月).ToString("yyyyMM").ToString Then
                        Continue For
                    End If

                    '今回の処理対象のデータの集計項目行を検索'
                    cnt = HYOU_SEARCH_FPD("SRTWK", ix, "GETUES", GETUES列)

                    ' Each value goes through Long.Parse and comes back as 12 zero-padded digits,
                    ' so "1234" becomes "000000001234". Non-numeric text throws and stops the
                    ' whole scan.
                    GETUES(cnt, 121) = Long.Parse(SRTWK(ix, 13)).ToString("000000000000").ToString                        'SRT→GETUES
                    GETUES(cnt, 122) = Long.Parse(SRTWK(ix, 14)).ToString("000000000000").ToString                        'SRT→GETUES
                    GETUES(cnt, 123) = Long.Parse(SRTWK(ix, 24)).ToString("000000000000").ToString                        'SRT→GETUES
                    GETUES(cnt, 124) = Long.Parse(SRTWK(ix, 25)).ToString("000000000000").ToString                        'SRT→GETUES
                    GETUES(cnt, 125) = Long.Parse(SRTWK(ix, 26)).ToString("000000000000").ToString                        'SRT→GETUES
                    GETUES(cnt, 126) = Long.Parse(SRTWK(ix, 27)).ToString("000000000000").ToString                        'SRT→GETUES
                End If
            Next
        Catch ex As Exception
            ' The original error is kept as the inner exception and the message gets the method
            ' name as a prefix. Callers therefore get True or an exception, never the earlier
            ' False.
            Throw New Exception("DGEIS12 " + ex.Message, ex)
        End Try
        DGEIS12 = True
    End Function

    Public Function DGEIS13(g開始年月 As String, g終了年月 As String) As Boolean
        Dim C_TOKUSIN As String = "E "          '特定集計コードー"E"
        ' The column number is the only filter that differs from DGEIS12.
        Dim C_COLNO As String = "13"            'SRTWK列№ー” 13”
        Dim cnt As Integer = 0

        Dim GETUES列() As String = {"NENDO", "TUKI", "TCD", "HCD"}

        DGEIS13 = False
        Try
            For ix = 0 To inBufCnt1
                If C_TOKUSIN = SRTWK(ix, 4) AndAlso
                    C_COLNO = SRTWK(ix, 5) AndAlso
                        DSPFLG(SRTWK, ix) Then
                    '作表月＜開始作表月、または作表月＞終了作表月＝＞スキップ
                    If Date.Parse(SRTWK(ix, 30)).ToString("yyyyMM").ToString() < Date.Parse(g開始年月).ToString("yyyyMM").ToString() Or
                             Date.Parse(SRTWK(ix, 30)).ToString("yyyyMM").ToString() > Date.Parse(g終了年月).ToString("yyyyMM").ToString Then
                        Continue For
                    End If

                    '今回の処理対象のデータの集計項目行を検索'
                    cnt = HYOU_SEARCH_FPD("SRTWK", ix, "GETUES", GETUES列)

                    ' SRTWK columns 13 to 16 go into GETUES columns 127, 128, 138 and 139.
                    GETUES(cnt, 127) = Long.Parse(SRTWK(ix, 13)).ToString("000000000000").ToString                        'SRT→GETUES
                    GETUES(cnt, 128) = Long.Parse(SRTWK(ix, 14)).ToString("000000000000").ToString                        'SRT→GETUES
                    GETUES(cnt, 138) = Long.Parse(SRTWK(ix, 15)).ToString("000000000000").ToString                        'SRT→GETUES
                    GETUES(cnt, 139) = Long.Parse(SRTWK(ix, 16)).ToString("000000000000").ToString                        'SRT→GETUES
                End If
            Next
        Catch ex As Exception
            Throw New Exception("DGEIS13 " + ex.Message, ex)
        End Try
        DGEIS13 = True
    End Function
End Class
End Namespace
