' Loads a fixed-width annual text file into the SRTWK work array and then runs a long, fixed chain
' of table builders over it. FPD_IN resets the shared counters, connects to the "kokuho" data
' source and calls DIWKTXT to parse and filter lines. When KEN is "0", it runs every builder in
' the listed order, then calls SRTWKDSP_CRT and disconnects. DIWKTXT also derives date columns,
' remaps codes through the insurer master and builds the deduplicated SRTWKDSP list. DNAIS01
' resizes and fills NENAS, and DNAIS02 fills further columns of rows located in NENAS, so DNAIS02
' must run after DNAIS01.
Imports System.IO
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Returns True only when DCNT, the count of kept SRTWK rows, is nonzero at the end. Any
    ''' failure is rethrown with "FPD_IN " prefixed to the message and the original as the inner
    ''' exception. g事業 picks the page code passed to DIWKTXT: "月報" gives "1", "年報" gives "2", and
    ''' anything else leaves it empty. The file is read only for "年報", so other values reach the
    ''' DCNT test without DIWKTXT having run.
    ''' </summary>
    Public Function FPD_IN(ByVal g事業 As String, ByVal KEN As String, ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean
        Dim semnnki As String = ""

        Try
            ReDim ary(0)
            ' Resetting DCNT here matters because DIWKTXT writes at SRTWK(DCNT, …) and counts up
            ' from whatever value it finds.
            DCNT = 0
            WORK_SET()

            ' DIWKTXT's queries through db.ExecuteSql2 use this connection, which stays open until
            ' after SRTWKDSP_CRT.
            db.Connect("kokuho")

            Select Case g事業
                Case "月報"
                    semnnki = "1"
                Case "年報"
                    semnnki = "2"
            End Select

            ' An empty gPath falls back to the application's base directory and an empty gFname to
            ' "\DATA". The two are joined by plain concatenation, so gFname has to supply the
            ' leading separator.
            If gPath = "" Then
                gPath = System.AppDomain.CurrentDomain.BaseDirectory
            End If

            If gFname = "" Then
                gFname = "\DATA"
            End If
            '.txtファイルの読み込み
            If g事業 = "年報" Then
                DIWKTXT(gPath & gFname, semnnki)
                ' KEN "0" runs every builder in the listed order. DNAIS01 must come before DNAIS02
                ' because it re-dimensions NENAS, discarding anything already there, and DNAIS02
                ' writes into rows it finds in NENAS.
                If KEN = "0" Then
                    SRTWKYM()
                    SRTDPYM()
                    DNAIS01(g開始年度, g終了年度)
                    DNAIS02(g開始年度, g終了年度)
                    DNAIS03(g開始年度, g終了年度)
                    DNAIS04(g開始年度, g終了年度)
                    DNAIS05(g開始年度, g終了年度)
                    DNAIS06(g開始年度, g終了年度)
                    DNAIS07(g開始年度, g終了年度)
                    DNAIS08(g開始年度, g終了年度)
                    DNAIS09(g開始年度, g終了年度)
                    DNAIS10(g開始年度, g終了年度)
                    DNAIS11(g開始年度, g終了年度)
                    DNAIS12(g開始年度, g終了年度)
                    DNAIS13(g開始年度, g終了年度)
                    DNASIA0()

                    DNBIS01(g開始年度, g終了年度)
                    DNBIS012(g開始年度, g終了年度)
                    DNBIS02(g開始年度, g終了年度)
                    DNBIS03(g開始年度, g終了年度)
                    DNBIS04(g開始年度, g終了年度)
                    DNBIS05(g開始年度, g終了年度)
                    DNBIS06(g開始年度, g終了年度)
                    DNBIS07(g開始年度, g終了年度)
                    DNBIS08(g開始年度, g終了年度)
                    DNBIS09(g開始年度, g終了年度)
                    DNBIS10(g開始年度, g終了年度)
                    DNBIS11(g開始年度, g終了年度)
                    DNBIS12(g開始年度, g終了年度)
                    DNBIS13(g開始年度, g終了年度)
                    DNBIS14(g開始年度, g終了年度)
                    DNBIS15(g開始年度, g終了年度)
                    DNBIS15_2(g開始年度, g終了年度)
                    DNBIS16(g開始年度, g終了年度)
                    DNBIS17(g開始年度, g終了年度)
                    DNBIS18(g開始年度, g終了年度)
                    DNBIS19(g開始年度, g終了年度)
                    DNBIS20(g開始年度, g終了年度)
                    DNBIS21(g開始年度, g終了年度)
                    DNBIS22(g開始年度, g終了年度)
                    DNBIS23(g開始年度, g終了年度)
                    DNBIS30(g開始年度, g終了年度)
                    DNBIS31(g開始年度, g終了年度)
                    DNBIS32(g開始年度, g終了年度)
                    DNBSIB0()
                    DNBSIB02()

                    DNBISK01(g開始年度, g終了年度)
                    DNBISK03(g開始年度, g終了年度)
                    DNBISK07(g開始年度, g終了年度)
                    DNBISK12(g開始年度, g終了年度)
                    DNBISK13(g開始年度, g終了年度)
                    DNBISK14(g開始年度, g終了年度)
                    DNBISK16(g開始年度, g終了年度)
                    DNBISK17(g開始年度, g終了年度)
                    DNBISK18(g開始年度, g終了年度)
                    DNBISK19(g開始年度, g終了年度)
                    DNBISK20(g開始年度, g終了年度)
                    DNBISK23(g開始年度, g終了年度)
                    DNBISK24(g開始年度, g終了年度)
                    DNBISK25(g開始年度, g終了年度)
                    DNBISK26(g開始年度, g終了年度)
                    DNBISK27(g開始年度, g終了年度)
                    DNBISK28(g開始年度, g終了年度)
                    DNBISK29(g開始年度, g終了年度)
                    DNBISK30(g開始年度, g終了年度)
                    DNBISK31(g開始年度, g終了年度)
                    DNBISK32(g開始年度, g終了年度)
                    DNBSIB0K()

                    DNB2IS01(g開始年度, g終了年度)
                    DNB2IS02(g開始年度, g終了年度)
                    DNB2IS03(g開始年度, g終了年度)
                    DNB2IS04(g開始年度, g終了年度)
                    DNB2SIB2()

                    DNB3IS01(g開始年度, g終了年度)
                    DNB3IS02(g開始年度, g終了年度)
                    DNB3IS03(g開始年度, g終了年度)
                    DNB3IS04(g開始年度, g終了年度)
                    DNB3SIB3()

                    DNB4IS01(g開始年度, g終了年度)
                    DNB4IS02(g開始年度, g終了年度)
                    DNB4IS03(g開始年度, g終了年度)
                    DNB4IS04(g開始年度, g終了年度)
                    DNB4SIB3()

                    DNCIS001(g開始年度, g終了年度)
                    DNCIS002(g開始年度, g終了年度)
                    DNCIS003(g開始年度, g終了年度)
                    DNCIS004(g開始年度, g終了年度)
                    DNCIS005(g開始年度, g終了年度)
                    DNCIS01(g開始年度, g終了年度)
                    DNCIS02(g開始年度, g終了年度)
                    DNCIS03(g開始年度, g終了年度)
                    DNCIS04(g開始年度, g終了年度)
                    DNCIS05(g開始年度, g終了年度)
                    DNCIS06(g開始年度, g終了年度)
                    DNCIS07(g開始年度, g終了年度)
                    DNCIS08(g開始年度, g終了年度)
                    DNCIS09(g開始年度, g終了年度)
                    DNCIS10(g開始年度, g終了年度)
                    DNCIS11(g開始年度, g終了年度)
                    DNCIS12(g開始年度, g終了年度)
                    DNCIS13(g開始年度, g終了年度)
                    DNCIS14(g開始年度, g終了年度)
                    DNCIS15(g開始年度, g終了年度)
                    DNCIS16(g開始年度, g終了年度)
                    DNCIS17(g開始年度, g終了年度)
                    DNCIS18(g開始年度, g終了年度)
                    DNCIS19(g開始年度, g終了年度)
                    DNCIS20(g開始年度, g終了年度)
                    DNCIS21(g開始年度, g終了年度)
                    DNCIS22(g開始年度, g終了年度)
                    DNCIS23(g開始年度, g終了年度)
                    DNCIS24(g開始年度, g終了年度)
                    DNCIS25(g開始年度, g終了年度)
                    DNCIS26(g開始年度, g終了年度)
                    DNCIS27(g開始年度, g終了年度)
                    DNCIS28(g開始年度, g終了年度)
                    DNCIS29(g開始年度, g終了年度)
                    DNCIS30(g開始年度, g終了年度)
                    DNCIS31(g開始年度, g終了年度)
                    DNCIS32(g開始年度, g終了年度)
                    DNCIS33(g開始年度, g終了年度)
                    DNCIS34(g開始年度, g終了年度)
                    DNCIS35(g開始年度, g終了年度)
                    DNCIS36(g開始年度, g終了年度)
                    DNCIS37(g開始年度, g終了年度)
                    DNCIS38(g開始年度, g終了年度)
                    DNCIS39(g開始年度, g終了年度)
                    DNCIS40(g開始年度, g終了年度)
                    DNCIS41(g開始年度, g終了年度)
                    DNCIS42(g開始年度, g終了年度)
                    DNCIS43(g開始年度, g終了年度)
                    DNCIS44(g開始年度, g終了年度)
                    DNCIS45(g開始年度, g終了年度)
                    DNCSIC0()
                    DNCSIC2()
                    DNCSIC3()
                    DNCSIC4()
                    DNCSIC5()

                    DNEIS01(g開始年度, g終了年度)
                    DNEIS02(g開始年度, g終了年度)
                    DNEIS03(g開始年度, g終了年度)
                    DNEIS04(g開始年度, g終了年度)
                    DNEIS05(g開始年度, g終了年度)
                    DNEIS06(g開始年度, g終了年度)
                    DNEIS07(g開始年度, g終了年度)
                    DNEIS08(g開始年度, g終了年度)
                    DNEIS09(g開始年度, g終了年度)
                    DNEIS10(g開始年度, g終了年度)
                    DNEIS11(g開始年度, g終了年度)
                    DNEIS12(g開始年度, g終了年度)
                    DNEIS13(g開始年度, g終了年度)
                    DNEIS14(g開始年度, g終了年度)
                    DNEIS15(g開始年度, g終了年度)
                    DNESIE0()

                    DNEISK01(g開始年度, g終了年度)
                    DNEISK02(g開始年度, g終了年度)
                    DNEISK04(g開始年度, g終了年度)
                    DNEISK15(g開始年度, g終了年度)
                    DNEISK16(g開始年度, g終了年度)
                    DNESIE0K()

                    DNE2IS01(g開始年度, g終了年度)
                    DNE2IS07(g開始年度, g終了年度)
                    DNE2IS08(g開始年度, g終了年度)
                    DNE2IS09(g開始年度, g終了年度)
                    DNE2IS12(g開始年度, g終了年度)
                    DNE2SIE2()

                    DNE3IS01(g開始年度, g終了年度)
                    DNE3IS07(g開始年度, g終了年度)
                    DNE3IS08(g開始年度, g終了年度)
                    DNE3IS09(g開始年度, g終了年度)
                    DNE3IS13(g開始年度, g終了年度)
                    DNE3IS14(g開始年度, g終了年度)
                    DNE3SIE3()

                    DNFIS001(g開始年度, g終了年度)
                    DNFIS002(g開始年度, g終了年度)
                    DNFIS003(g開始年度, g終了年度)
                    DNFIS004(g開始年度, g終了年度)
                    DNFIS005(g開始年度, g終了年度)
                    DNFIS01(g開始年度, g終了年度)
                    DNFIS02(g開始年度, g終了年度)
                    DNFIS03(g開始年度, g終了年度)
                    DNFIS04(g開始年度, g終了年度)
                    DNFIS05(g開始年度, g終了年度)
                    DNFIS06(g開始年度, g終了年度)
                    DNFIS07(g開始年度, g終了年度)
                    DNFIS08(g開始年度, g終了年度)
                    DNFIS09(g開始年度, g終了年度)
                    DNFIS10(g開始年度, g終了年度)
                    DNFIS11(g開始年度, g終了年度)
                    DNFIS12(g開始年度, g終了年度)
                    DNFIS13(g開始年度, g終了年度)
                    DNFIS14(g開始年度, g終了年度)
                    DNFIS15(g開始年度, g終了年度)
                    DNFIS16(g開始年度, g終了年度)
                    DNFIS17(g開始年度, g終了年度)
                    DNFIS18(g開始年度, g終了年度)
                    DNFIS19(g開始年度, g終了年度)
                    DNFIS20(g開始年度, g終了年度)
                    DNFIS21(g開始年度, g終了年度)
                    DNFIS22(g開始年度, g終了年度)
                    DNFIS23(g開始年度, g終了年度)
                    DNFIS24(g開始年度, g終了年度)
                    DNFIS25(g開始年度, g終了年度)
                    DNFIS26(g開始年度, g終了年度)
                    DNFIS27(g開始年度, g終了年度)
                    DNFIS28(g開始年度, g終了年度)
                    DNFIS29(g開始年度, g終了年度)
                    DNFIS30(g開始年度, g終了年度)
                    DNFIS31(g開始年度, g終了年度)
                    DNFIS32(g開始年度, g終了年度)
                    DNFIS33(g開始年度, g終了年度)
                    DNFIS34(g開始年度, g終了年度)
                    DNFIS35(g開始年度, g終了年度)
                    DNFIS36(g開始年度, g終了年度)
                    DNFIS37(g開始年度, g終了年度)
                    DNFIS38(g開始年度, g終了年度)
                    DNFIS39(g開始年度, g終了年度)
                    DNFIS40(g開始年度, g終了年度)
                    DNFSIF0()
                    DNFSIF2()
                    DNFSIF3()
                    DNFSIF4()
                    DNFSIF5()
                End If
                If KEN = "1" Then
                    '県とりまとめ資料
                End If
            End If

            ' Runs for every g事業 and KEN value once the optional file read is done.
            SRTWKDSP_CRT()

            db.Disconnect()


            If DCNT = 0 Then
                FPD_IN = False
            Else
                FPD_IN = True
            End If

        Catch ex As Exception
            Throw New Exception("FPD_IN " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Reads the whole file as code page 932 (Shift_JIS), splits it on CRLF and cuts each line into
    ''' fixed-width fields. Only lines whose page code at offset 15 equals gKBN are kept in SRTWK.
    ''' It then adds date columns, remaps the column 3 code and builds SRTWKDSP with one row per
    ''' distinct key. Returns True whenever it finishes; a failure, such as a line shorter than 256
    ''' characters, is rethrown prefixed with "DIWKTXT ".
    ''' </summary>
    Public Function DIWKTXT(ByVal gFILE As String, ByVal gKBN As String) As Boolean
        Dim DIWKTXT_RET As Boolean = False

        Try
            Dim aryDATA() As String = Nothing
            Dim strBUF() As String = Nothing
            Dim strLINE As String = ""
            Dim i As Integer = 0
            Dim SCNT As Integer = 0
            Dim intF As Integer = 0

            ' テキストを読み込む(配列形式読み込み)
            Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(932)
            Dim sr As New System.IO.StreamReader(gFILE, enc)
            Dim strALL As String = sr.ReadToEnd()
            sr.Close()

            '固定レングス txtファイルレングス
            inBufCnt2 = 32

            '固定レングス txtファイルレングス
            ReDim strBUF(32)

            ' inBufCnt1 is the index of the last piece after the split, and the loop stops one
            ' short of it, so the piece after the final CRLF is never parsed. Example: "L1" CRLF
            ' "L2" CRLF splits into three pieces, inBufCnt1 is 2, and only pieces 0 and 1 are
            ' read.
            aryDATA = Split(strALL, vbCrLf)
            inBufCnt1 = UBound(aryDATA)
            ' SRTWK gets inBufCnt1 + 1 rows and 33 columns: 0 to 27 for parsed fields, and 29 and
            ' 30 for the dates derived below.
            ReDim SRTWK(inBufCnt1, inBufCnt2)

            For i = 0 To inBufCnt1 - 1
                strLINE = aryDATA(i)

                ' The layout is 13 text fields ending at offset 61, then fifteen 13-character
                ' amounts ending at offset 256. Every line the loop reaches must therefore be at
                ' least 256 characters, or Substring throws.
                strBUF(0) = strLINE.Substring(0, 2)
                strBUF(1) = strLINE.Substring(2, 4)
                strBUF(2) = strLINE.Substring(6, 2)
                strBUF(3) = strLINE.Substring(8, 3)
                strBUF(4) = strLINE.Substring(11, 2)
                strBUF(5) = strLINE.Substring(13, 2)
                strBUF(6) = strLINE.Substring(15, 1)
                strBUF(7) = strLINE.Substring(16, 6)
                strBUF(8) = strLINE.Substring(22, 4)
                strBUF(9) = strLINE.Substring(26, 1)
                strBUF(10) = strLINE.Substring(27, 13)
                strBUF(11) = strLINE.Substring(40, 13)
                strBUF(12) = strLINE.Substring(53, 8)
                ' Val turns each amount into a number that is stored back as text, so spaces
                ' vanish and a blank field becomes 0. Example: "        12345" becomes "12345".
                strBUF(13) = Val(strLINE.Substring(61, 13))
                strBUF(14) = Val(strLINE.Substring(74, 13))
                strBUF(15) = Val(strLINE.Substring(87, 13))
                strBUF(16) = Val(strLINE.Substring(100, 13))
                strBUF(17) = Val(strLINE.Substring(113, 13))
                strBUF(18) = Val(strLINE.Substring(126, 13))
                strBUF(19) = Val(strLINE.Substring(139, 13))
                strBUF(20) = Val(strLINE.Substring(152, 13))
                strBUF(21) = Val(strLINE.Substring(165, 13))
                strBUF(22) = Val(strLINE.Substring(178, 13))
                strBUF(23) = Val(strLINE.Substring(191, 13))
                strBUF(24) = Val(strLINE.Substring(204, 13))
                strBUF(25) = Val(strLINE.Substring(217, 13))
                strBUF(26) = Val(strLINE.Substring(230, 13))
                strBUF(27) = Val(strLINE.Substring(243, 13))

                'ページ区分
                If gKBN = strBUF(6) Then
                    ' Kept rows are packed from index DCNT upward, so only rows 0 to DCNT - 1 hold
                    ' data and the rest stay unfilled.
                    SRTWK(DCNT, 0) = strBUF(0)
                    SRTWK(DCNT, 1) = strBUF(1)
                    SRTWK(DCNT, 2) = strBUF(2)
                    SRTWK(DCNT, 3) = strBUF(3)
                    SRTWK(DCNT, 4) = strBUF(4)
                    SRTWK(DCNT, 5) = strBUF(5)
                    SRTWK(DCNT, 6) = strBUF(6)
                    SRTWK(DCNT, 7) = strBUF(7)
                    SRTWK(DCNT, 8) = strBUF(8)
                    SRTWK(DCNT, 9) = strBUF(9)
                    ' Blank values in fields 10 to 12 are stored as "0"; the other text fields
                    ' keep their padding as read.
                    If strBUF(10).Trim = "" Then strBUF(10) = "0"
                    SRTWK(DCNT, 10) = strBUF(10)
                    If strBUF(11).Trim = "" Then strBUF(11) = "0"
                    SRTWK(DCNT, 11) = strBUF(11)
                    If strBUF(12).Trim = "" Then strBUF(12) = "0"
                    SRTWK(DCNT, 12) = strBUF(12)
                    SRTWK(DCNT, 13) = strBUF(13)
                    SRTWK(DCNT, 14) = strBUF(14)
                    SRTWK(DCNT, 15) = strBUF(15)
                    SRTWK(DCNT, 16) = strBUF(16)
                    SRTWK(DCNT, 17) = strBUF(17)
                    SRTWK(DCNT, 18) = strBUF(18)
                    SRTWK(DCNT, 19) = strBUF(19)
                    SRTWK(DCNT, 20) = strBUF(20)
                    SRTWK(DCNT, 21) = strBUF(21)
                    SRTWK(DCNT, 22) = strBUF(22)
                    SRTWK(DCNT, 23) = strBUF(23)
                    SRTWK(DCNT, 24) = strBUF(24)
                    SRTWK(DCNT, 25) = strBUF(25)
                    SRTWK(DCNT, 26) = strBUF(26)
                    SRTWK(DCNT, 27) = strBUF(27)

                    DCNT = DCNT + 1

                End If

            Next i

            Dim odrREADER4 As OdbcDataReader = Nothing
            Dim odrREADER5 As OdbcDataReader = Nothing
            Dim j As Integer = 0
            Dim strSQL As String = ""
            Dim ga和暦西暦変換 As Integer = 0
            Dim ga和暦西暦変数月用 As Integer = 0
            Dim gCNT As Integer = 0

            ' Only the first row of WORK変数 is read, and it supplies the two offsets added to the
            ' year and year-month fields. If the table has no rows, no dates are derived and
            ' SRTWKDSP stays empty.
            strSQL = "Select 和暦西暦変換変数,和暦西暦変数月用 FROM WORK変数;"
            ' SRTWKDSP is rebuilt on every call, with room for one row per SRTWK row and 11
            ' columns.
            ReDim SRTWKDSP(inBufCnt1, 10)

            odrREADER4 = db.ExecuteSql2(strSQL, -1)

            If odrREADER4.HasRows = True Then
                odrREADER4.Read()
                ga和暦西暦変換 = odrREADER4("和暦西暦変換変数")
                ga和暦西暦変数月用 = odrREADER4("和暦西暦変数月用")

                For j = 0 To inBufCnt1
                    ' Unfilled rows at the tail of SRTWK fail this test and are skipped.
                    If SRTWK(j, 0) <> "" Then

                        'v18 年月追加
                        SRTWK(j, 29) = Integer.Parse(SRTWK(j, 0)) + ga和暦西暦変換
                        ' Column 29 becomes a January 1 date string: the year field plus the year
                        ' offset, with "0101" appended, then formatted through Long with
                        ' "0000/00/00". Example: field "05" with an offset of 2000 gives 2005,
                        ' then "20050101", then "2005/01/01".
                        SRTWK(j, 29) = SRTWK(j, 29) & "0101"
                        SRTWK(j, 29) = Long.Parse(SRTWK(j, 29)).ToString("0000/00/00")
                        ' Column 30 is built the same way from the four-character field 1 and the
                        ' month offset, with "01" as the day; "0000" or an empty field leaves it
                        ' blank. Example: "0504" with an offset of 200000 gives 200504, then
                        ' "20050401", then "2005/04/01".
                        If SRTWK(j, 1) <> "0000" And SRTWK(j, 1) <> "" Then
                            SRTWK(j, 30) = Integer.Parse(SRTWK(j, 1)) + ga和暦西暦変数月用
                            SRTWK(j, 30) = SRTWK(j, 30) & "01"
                            SRTWK(j, 30) = Long.Parse(SRTWK(j, 30)).ToString("0000/00/00")
                        Else
                            SRTWK(j, 30) = ""
                        End If

                        strSQL = ""
                        ' The column 3 code is looked up as OLDHCD in 保険者マスタ. A non-null HCD
                        ' replaces it as three digits (7 becomes "007"); otherwise the original
                        ' code stays. Val and CLng reduce the value to a number before it is put
                        ' into the SQL text.
                        strSQL = "Select HCD FROM 保険者マスタ WHERE OLDHCD=" & CLng(Val(SRTWK(j, 3)))
                        odrREADER5 = db.ExecuteSql2(strSQL, -1)
                        If odrREADER5.HasRows = True Then
                            odrREADER5.Read()
                            If IsDBNull(odrREADER5("HCD")) = False Then
                                '年度テーブルに支所コード追加(001固定)
                                SRTWK(j, 3) = Integer.Parse(odrREADER5("HCD")).ToString("000")

                            End If

                        End If
                        ' Each row issues its own lookup, so its reader is closed before the next
                        ' row's query.
                        odrREADER5.Close()

                        intF = 0

                        ' SRTWKDSP is filled contiguously from row 0, so the scan can stop at the
                        ' first empty row. A row matching columns 0 to 3 (after remapping) and the
                        ' page code marks this SRTWK row as a duplicate.
                        For gCNT = 0 To UBound(SRTWKDSP)

                            If SRTWKDSP(gCNT, 0) = "" Then
                                Exit For
                            End If

                            If SRTWKDSP(gCNT, 0) = SRTWK(j, 0) And SRTWKDSP(gCNT, 1) = SRTWK(j, 1) And SRTWKDSP(gCNT, 2) = SRTWK(j, 2) And SRTWKDSP(gCNT, 3) = SRTWK(j, 3) And SRTWKDSP(gCNT, 5) = SRTWK(j, 6) Then
                                intF = 1
                                Exit For
                            End If

                        Next

                        If intF = 0 Then
                            ' A new key is appended at SCNT. Column 4 is a single space and column
                            ' 6 comes from SRTWK column 9. Column 7 is the NetRefer result
                            ' filtered on this row's columns 2 and 3, the column 29 date as NENDO,
                            ' and DIV 'N'. Columns 8 and 9 repeat the two derived dates.
                            SRTWKDSP(SCNT, 0) = SRTWK(j, 0)
                            SRTWKDSP(SCNT, 1) = SRTWK(j, 1)
                            SRTWKDSP(SCNT, 2) = SRTWK(j, 2)
                            SRTWKDSP(SCNT, 3) = SRTWK(j, 3)
                            SRTWKDSP(SCNT, 4) = " "
                            SRTWKDSP(SCNT, 5) = SRTWK(j, 6)
                            SRTWKDSP(SCNT, 6) = SRTWK(j, 9)
                            SRTWKDSP(SCNT, 7) = NetRefer("ﾈｯﾄﾜｰｸＦ", "読込Ｆ", "TCD=" & SRTWK(j, 2) & " AND HCD=" & SRTWK(j, 3) & " AND NENDO='" & SRTWK(j, 29) & "' AND DIV='N'")
                            SRTWKDSP(SCNT, 8) = SRTWK(j, 29)
                            SRTWKDSP(SCNT, 9) = SRTWK(j, 30)

                            SCNT = SCNT + 1

                        End If

                    End If

                Next j

            End If
            odrREADER4.Close()


        Catch ex As System.Exception
            Throw New System.Exception("DIWKTXT " & ex.Message, ex)

        Finally
        End Try

        DIWKTXT_RET = True

        Return DIWKTXT_RET
    End Function

    ''' <summary>
    ''' ファイル創成２_集計表０１
    ''' </summary>
    ''' <param name="g開始年度"></param>
    ''' <param name="g終了年度"></param>
    ''' <returns></returns>
    Public Function DNAIS01(g開始年度 As String, g終了年度 As String) As Boolean

        '表番号により集計する
        Dim STR1 As String = "A "
        ' STR1 and STR2 are compared with SRTWK columns 4 and 5, so only rows tagged "A " and "01"
        ' are taken; the trailing space has to match the two-character field exactly.
        Dim STR2 As String = "01"

        Dim gCNT As Integer = 0

        ' NENAS gets one row per SRTWK row and 261 columns, which clears whatever it held. Rows
        ' are then appended from index 0 in SRTWK order.
        ReDim NENAS(inBufCnt1, 260)

        DNAIS01 = False

        Try

            '前期高齢者納付金等、拠出金等（総括表）
            For i = 0 To inBufCnt1

                ' The date test compares the "yyyy/MM/dd" text in column 29 with the bounds as
                ' strings, so both bounds are inclusive and must use the same format to order
                ' correctly. Example: "2005/01/01" passes with bounds "2004/01/01" and
                ' "2005/01/01". The row must also pass DSPFLG.
                If STR1 = SRTWK(i, 4) AndAlso STR2 = SRTWK(i, 5) AndAlso DSPFLG(SRTWK, i) AndAlso
                    Not (SRTWK(i, 29) < g開始年度 Or SRTWK(i, 29) > g終了年度) Then

                    ' Column 29 is converted to Date only to take its four-digit year for the key
                    ' in column 5.
                    Dim gDate As Date = SRTWK(i, 29)

                    NENAS(gCNT, 0) = SRTWK(i, 29)
                    NENAS(gCNT, 1) = ""
                    ' Columns 2 and 3 are normalized to two and three digits, and Integer.Parse
                    ' throws if either field is not an integer.
                    NENAS(gCNT, 2) = Integer.Parse(SRTWK(i, 2)).ToString("00").ToString

                    NENAS(gCNT, 3) = Integer.Parse(SRTWK(i, 3)).ToString("000").ToString
                    ' The key is the year, six zeros, the raw column 2, the column 3 code and
                    ' "00". Example: year 2005, "01" and "007" give "20050000000100700".
                    NENAS(gCNT, 5) = gDate.ToString("yyyy").ToString & "000000" & SRTWK(i, 2) & SRTWK(i, 3) & "00"

                    NENAS(gCNT, 4) = "00"
                    NENAS(gCNT, 162) = "0"
                    ' Column 163 takes today's date. Column 164 gets "20" in front of the trimmed
                    ' field 7 ("050401" becomes "20050401"), or stays blank when that field is
                    ' blank.
                    NENAS(gCNT, 163) = Date.Today
                    NENAS(gCNT, 164) = IIf(SRTWK(i, 7).Trim <> "", "20" & SRTWK(i, 7).Trim, "")
                    ' Amounts from SRTWK columns 17 to 20 and 25 to 27 go to columns 10 to 16 as
                    ' twelve-digit zero-padded text, so "12345" becomes "000000012345". A
                    ' fractional amount such as "12.5" makes Long.Parse throw.
                    NENAS(gCNT, 10) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")
                    NENAS(gCNT, 11) = Long.Parse(SRTWK(i, 18)).ToString("000000000000")
                    NENAS(gCNT, 12) = Long.Parse(SRTWK(i, 19)).ToString("000000000000")
                    NENAS(gCNT, 13) = Long.Parse(SRTWK(i, 20)).ToString("000000000000")
                    NENAS(gCNT, 14) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")
                    NENAS(gCNT, 15) = Long.Parse(SRTWK(i, 26)).ToString("000000000000")
                    NENAS(gCNT, 16) = Long.Parse(SRTWK(i, 27)).ToString("000000000000")

                    gCNT = gCNT + 1

                End If

            Next i

        Catch ex As System.Exception
            Throw New System.Exception("DNAIS01 " & ex.Message, ex)
        End Try

        ' Reached whenever the loop finishes, so the method returns True; errors surface as
        ' exceptions prefixed with the method name, never as False.
        DNAIS01 = True

        Return DNAIS01

    End Function

    ''' <summary>
    ''' ファイル創成２_集計表０２
    ''' </summary>
    ''' <param name="g開始年度"></param>
    ''' <param name="g終了年度"></param>
    ''' <returns></returns>
    Public Function DNAIS02(g開始年度 As String, g終了年度 As String) As Boolean

        '表番号により集計する
        Dim STR1 As String = "A "
        ' Uses the same filter as DNAIS01 but for table "02". Matching rows add columns to
        ' existing NENAS rows instead of appending new ones.
        Dim STR2 As String = "02"

        Dim gCNT2 As Integer = 0

        ' These key names are handed to HYOU_SEARCH_FPD together with the SRTWK row index and the
        ' name "NENAS", and the row index it returns is the one written below.
        Dim hYCD() As String = {"NENDO", "TCD", "HCD", "TUKI"}

        DNAIS02 = False

        Try

            '前期高齢者納付金等、拠出金等（総括表）
            For i = 0 To inBufCnt1

                If STR1 = SRTWK(i, 4) AndAlso STR2 = SRTWK(i, 5) AndAlso DSPFLG(SRTWK, i) AndAlso
                    Not (SRTWK(i, 29) < g開始年度 Or SRTWK(i, 29) > g終了年度) Then

                    gCNT2 = HYOU_SEARCH_FPD("SRTWK", i, "NENAS", hYCD)

                    ' SRTWK amount columns 13 to 17 and 22 to 25 go to NENAS columns 17 to 25 as
                    ' twelve-digit zero-padded text. These do not overlap columns 10 to 16, which
                    ' DNAIS01 fills.
                    NENAS(gCNT2, 17) = Long.Parse(SRTWK(i, 13)).ToString("000000000000")
                    NENAS(gCNT2, 18) = Long.Parse(SRTWK(i, 14)).ToString("000000000000")
                    NENAS(gCNT2, 19) = Long.Parse(SRTWK(i, 15)).ToString("000000000000")
                    NENAS(gCNT2, 20) = Long.Parse(SRTWK(i, 16)).ToString("000000000000")
                    NENAS(gCNT2, 21) = Long.Parse(SRTWK(i, 17)).ToString("000000000000")
                    NENAS(gCNT2, 22) = Long.Parse(SRTWK(i, 22)).ToString("000000000000")
                    NENAS(gCNT2, 23) = Long.Parse(SRTWK(i, 23)).ToString("000000000000")
                    NENAS(gCNT2, 24) = Long.Parse(SRTWK(i, 24)).ToString("000000000000")
                    NENAS(gCNT2, 25) = Long.Parse(SRTWK(i, 25)).ToString("000000000000")

                End If

            Next i

        Catch ex As System.Exception
            Throw New System.Exception("DNAIS02 " & ex.Message, ex)
        End Try

        DNAIS02 = True

        Return DNAIS02

    End Function

End Class
End Namespace
