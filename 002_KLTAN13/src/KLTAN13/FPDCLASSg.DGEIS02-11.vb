' Copies amounts from rows of the SRTWK work table into columns of the GETUES table, with one
' method for each input category code: 02, 03, 04, 05, 06, 09, 10 and 11. Each method scans SRTWK
' rows 0 through inBufCnt1 and keeps a row only if four tests pass: column 4 is "E ", column 5
' matches its code, DSPFLG accepts the row, and the column 30 date falls in the requested month
' range. For each kept row it asks HYOU_SEARCH_FPD for a GETUES row index and writes source
' columns 10 to 27 into a column range specific to its category, as 12-digit zero-padded text.
' GETUES columns 104, 105 and 113 are assigned by more than one method, so their final contents
' depend on date tests and on which method ran first. Each method returns True when its loop
' completes; any failure leaves as an exception whose message starts with the method name.
Imports System.Data.SqlClient
Imports System.Web

Namespace KLTAN13
Partial Public Class FPDCLASSg
#Region "宣言"
    ''画面表示データ
    ''画面表示データ
#End Region
#Region "特別損耗費"
    ''' <summary>
    ''' 特別損耗費
    ''' </summary>
    ''' <param name="g開始年月">開始年月</param>
    ''' <param name="g終了年月">終了年月</param>
    ''' <returns></returns>
    Public Function DGEIS02(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        ' Only rows whose column 4 equals "E " exactly, including the trailing space, and whose
        ' column 5 equals "02" are processed. The other methods repeat this same loop with another
        ' code and other target columns.
        Dim ColData As String = "E "
        Dim skInKbn As String = "02"   ''入力区分
        Dim dtcnt As Integer = 0
        ' Key names passed to HYOU_SEARCH_FPD together with the source row. The same four names
        ' are used by all eight methods in this class.
        Dim MdataKey() As String = {"NENDO", "TUKI", "TCD", "HCD"}
        ' The result starts as False and becomes True only after the loop finishes. A failure
        ' exits through the Catch block as an exception, so callers receive an exception rather
        ' than a False result.
        DGEIS02 = False
        Try
            ' The upper bound is inclusive, so inBufCnt1 must be the last valid row index, not the
            ' row count. Rows beyond it are never read.
            For i As Integer = 0 To inBufCnt1
                ' A row is written only if it passes these tests in order: the category check,
                ' then DSPFLG, then the month range. For rows of other categories, AndAlso and the
                ' nested If stop before DSPFLG is called.
                If ColData = SRTWK(i, 4) AndAlso
                    skInKbn = SRTWK(i, 5) Then
                    ''表示対象レコードか判定
                    If DSPFLG(SRTWK, i) Then
                        'データ部を設定
                        If (Date.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString >= Date.Parse(g開始年月).ToString("yyyyMM").ToString And
                            Date.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString <= Date.Parse(g終了年月).ToString("yyyyMM").ToString) = False Then
                            ' All three dates are reduced to "yyyyMM" text and compared as
                            ' strings, which orders correctly because each has a four-digit year
                            ' followed by a two-digit month. Days are ignored. For example, with a
                            ' range of 2021/01/15 to 2021/03/01, a row dated 2021/03/31 is kept
                            ' because "202103" <= "202103", and so is a row dated 2021/01/02
                            ' because "202101" >= "202101". A date that cannot be parsed throws
                            ' and aborts the whole method.
                            Continue For
                        End If
                        ' The returned index selects which GETUES row receives this SRTWK row's
                        ' values. Every assignment below writes to that index directly, so it must
                        ' be a valid GETUES row.
                        dtcnt = HYOU_SEARCH_FPD("SRTWK", i, "GETUES", MdataKey)
                        ''≪特別損耗費≫
                        GETUES(dtcnt, 21) = Long.Parse(SRTWK(i, 13)).ToString("000000000000").ToString ''今期取替高-06.針金－今期
                        ' Source columns 13 to 27 map one-to-one onto GETUES columns 21 to 35
                        ' (destination = source + 8). Each value goes through Long.Parse and a
                        ' 12-digit zero pad: "1234" becomes "000000001234", "-5" becomes
                        ' "-000000000005", and empty or non-numeric text throws.
                        GETUES(dtcnt, 22) = Long.Parse(SRTWK(i, 14)).ToString("000000000000").ToString ''今期取替高-11.計装－今期
                        GETUES(dtcnt, 23) = Long.Parse(SRTWK(i, 15)).ToString("000000000000").ToString ''今期取替高-12.電線－今期
                        GETUES(dtcnt, 24) = Long.Parse(SRTWK(i, 16)).ToString("000000000000").ToString ''今期取替高-13.周辺－今期
                        GETUES(dtcnt, 25) = Long.Parse(SRTWK(i, 17)).ToString("000000000000").ToString ''今期取替高-14.ドアーエンジン－今期
                        GETUES(dtcnt, 26) = Long.Parse(SRTWK(i, 18)).ToString("000000000000").ToString ''今期取替高-15.ｶｰﾃﾝｳｨｰﾙ－今期
                        GETUES(dtcnt, 27) = Long.Parse(SRTWK(i, 19)).ToString("000000000000").ToString ''今期取替高-16.ｽｲｯﾁ継電器－今期
                        GETUES(dtcnt, 28) = Long.Parse(SRTWK(i, 20)).ToString("000000000000").ToString ''今期取替高-17.警報装置－今期
                        GETUES(dtcnt, 29) = Long.Parse(SRTWK(i, 21)).ToString("000000000000").ToString ''今期取替高-18.ケーブル－今期
                        GETUES(dtcnt, 30) = Long.Parse(SRTWK(i, 22)).ToString("000000000000").ToString ''今期取替高-19.起動装置－今期
                        GETUES(dtcnt, 31) = Long.Parse(SRTWK(i, 23)).ToString("000000000000").ToString ''今期取替高-20.安定器－今期
                        GETUES(dtcnt, 32) = Long.Parse(SRTWK(i, 24)).ToString("000000000000").ToString ''今期取替高-21.補助灯－今期
                        GETUES(dtcnt, 33) = Long.Parse(SRTWK(i, 25)).ToString("000000000000").ToString ''今期取替高-22.照明器具－今期
                        GETUES(dtcnt, 34) = Long.Parse(SRTWK(i, 26)).ToString("000000000000").ToString ''今期取替高-23.ジャンクション－今期
                        ' This is the last column of the block. Destination 35 is the top of this
                        ' category's range, and DGEIS03 starts at 36.
                        GETUES(dtcnt, 35) = Long.Parse(SRTWK(i, 27)).ToString("000000000000").ToString ''今期取替高-24.油コンデンサー－今期
                    End If
                End If
            Next i
        Catch ex As Exception
            ' The original exception is kept as InnerException, and the prefix names the category
            ' that failed. The message does not include the row index i.
            Throw New Exception("DGEIS02 " & ex.Message, ex)
        End Try
        ' Reached only when every selected row was written without an exception.
        DGEIS02 = True
    End Function
#End Region
#Region "附属設備工事費"
    ''' <summary>
    '''附属設備工事費
    ''' </summary>
    ''' <param name="g開始年月">開始年月</param>
    ''' <param name="g終了年月">終了年月</param>
    ''' <returns></returns>
    Public Function DGEIS03(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        ' Same scan as DGEIS02, but for input code "03". It writes GETUES columns 36 to 50
        ' (destination = source + 23) and, under a date test, columns 108 and 109.
        Dim ColData As String = "E "
        Dim skInKbn As String = "03"   ''入力区分
        Dim dtcnt As Integer = 0
        Dim MdataKey() As String = {"NENDO", "TUKI", "TCD", "HCD"}
        DGEIS03 = False
        Try
            For i As Integer = 0 To inBufCnt1
                If ColData = SRTWK(i, 4) AndAlso
                    skInKbn = SRTWK(i, 5) Then
                    ''表示対象レコードか判定
                    If DSPFLG(SRTWK, i) Then
                        'データ部を設定
                        If (Date.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString >= Date.Parse(g開始年月).ToString("yyyyMM").ToString And
                            Date.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString <= Date.Parse(g終了年月).ToString("yyyyMM").ToString) = False Then
                            Continue For
                        End If
                        dtcnt = HYOU_SEARCH_FPD("SRTWK", i, "GETUES", MdataKey)
                        ''≪附属設備工事費≫
                        GETUES(dtcnt, 36) = Long.Parse(SRTWK(i, 13)).ToString("000000000000").ToString ''当期増加高-06.針金－今期
                        ' Source 13 went to 36 on the line above. The same offset of 23 continues
                        ' through source 27 to column 50.
                        GETUES(dtcnt, 37) = Long.Parse(SRTWK(i, 14)).ToString("000000000000").ToString ''当期増加高-11.計装－今期
                        GETUES(dtcnt, 38) = Long.Parse(SRTWK(i, 15)).ToString("000000000000").ToString ''当期増加高-12.電線－今期
                        GETUES(dtcnt, 39) = Long.Parse(SRTWK(i, 16)).ToString("000000000000").ToString ''当期増加高-13.周辺－今期
                        GETUES(dtcnt, 40) = Long.Parse(SRTWK(i, 17)).ToString("000000000000").ToString ''当期増加高-14.ドアーエンジン－今期
                        GETUES(dtcnt, 41) = Long.Parse(SRTWK(i, 18)).ToString("000000000000").ToString ''当期増加高-15.ｶｰﾃﾝｳｨｰﾙ－今期
                        GETUES(dtcnt, 42) = Long.Parse(SRTWK(i, 19)).ToString("000000000000").ToString ''当期増加高-16.ｽｲｯﾁ継電器－今期
                        GETUES(dtcnt, 43) = Long.Parse(SRTWK(i, 20)).ToString("000000000000").ToString ''当期増加高-17.警報装置－今期
                        GETUES(dtcnt, 44) = Long.Parse(SRTWK(i, 21)).ToString("000000000000").ToString ''当期増加高-18.ケーブル－今期
                        GETUES(dtcnt, 45) = Long.Parse(SRTWK(i, 22)).ToString("000000000000").ToString ''当期増加高-19.起動装置－今期
                        GETUES(dtcnt, 46) = Long.Parse(SRTWK(i, 23)).ToString("000000000000").ToString ''当期増加高-20.安定器－今期
                        GETUES(dtcnt, 47) = Long.Parse(SRTWK(i, 24)).ToString("000000000000").ToString ''当期増加高-21.補助灯－今期
                        GETUES(dtcnt, 48) = Long.Parse(SRTWK(i, 25)).ToString("000000000000").ToString ''当期増加高-22.照明器具－今期
                        GETUES(dtcnt, 49) = Long.Parse(SRTWK(i, 26)).ToString("000000000000").ToString ''当期増加高-23.ジャンクション－今期
                        GETUES(dtcnt, 50) = Long.Parse(SRTWK(i, 27)).ToString("000000000000").ToString ''当期増加高-24.油コンデンサー－今期
                        ''2000.01.01 ～ 2002.10.01
                        GETUES(dtcnt, 108) = IIf(GETUES(dtcnt, 0) >= "20000101" And GETUES(dtcnt, 1) < "20021001",
                                                 Long.Parse(SRTWK(i, 10)).ToString("000000000000").ToString, 0) ''分割対象固定資産の帳簿価額(外数)
                        ' Columns 108 and 109 both apply the same string test to GETUES columns 0
                        ' and 1, using the eight-digit literals "20000101" and "20021001". For
                        ' example, column 0 "20010401" with column 1 "20020331" passes, so source
                        ' column 10 or 11 is copied. Column 1 "20021001" fails, and the integer 0
                        ' is stored instead of a 12-digit string. IIf evaluates both branches, so
                        ' source columns 10 and 11 are parsed even when 0 is chosen.
                        GETUES(dtcnt, 109) = IIf(GETUES(dtcnt, 0) >= "20000101" And GETUES(dtcnt, 1) < "20021001",
                                                 Long.Parse(SRTWK(i, 11)).ToString("000000000000").ToString, 0)  ''分割対象固定資産の割賦未経過利息
                    End If
                End If
            Next i
        Catch ex As Exception
            ' Same wrapping as DGEIS02: the method name is prefixed and the original exception is
            ' kept inside.
            Throw New Exception("DGEIS03 " & ex.Message, ex)
        End Try
        DGEIS03 = True
    End Function
#End Region
#Region "撤去資産売却額の処理"
    ''' <summary>
    '''撤去資産売却額の処理
    ''' </summary>
    ''' <param name="g開始年月">開始年月</param>
    ''' <param name="g終了年月">終了年月</param>
    ''' <returns></returns>
    Public Function DGEIS04(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        ' Scan for input code "04". It writes 13 values to GETUES columns 51 to 63, plus column
        ' 110 under a date test.
        Dim ColData As String = "E "
        Dim skInKbn As String = "04"   ''入力区分
        Dim dtcnt As Integer = 0
        Dim MdataKey() As String = {"NENDO", "TUKI", "TCD", "HCD"}
        DGEIS04 = False
        Try
            For i As Integer = 0 To inBufCnt1
                If ColData = SRTWK(i, 4) AndAlso
                    skInKbn = SRTWK(i, 5) Then
                    ''表示対象レコードか判定
                    If DSPFLG(SRTWK, i) Then
                        'データ部を設定
                        If (Date.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString >= Date.Parse(g開始年月).ToString("yyyyMM").ToString And
                            Date.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString <= Date.Parse(g終了年月).ToString("yyyyMM").ToString) = False Then
                            Continue For
                        End If
                        dtcnt = HYOU_SEARCH_FPD("SRTWK", i, "GETUES", MdataKey)
                        ''≪撤去資産売却額の処理≫
                        GETUES(dtcnt, 51) = Long.Parse(SRTWK(i, 13)).ToString("000000000000").ToString ''当期首残高-06.針金－今期
                        GETUES(dtcnt, 52) = Long.Parse(SRTWK(i, 14)).ToString("000000000000").ToString ''当期首残高-11.計装－今期
                        GETUES(dtcnt, 53) = Long.Parse(SRTWK(i, 15)).ToString("000000000000").ToString ''当期首残高-12.電線－今期
                        GETUES(dtcnt, 54) = Long.Parse(SRTWK(i, 16)).ToString("000000000000").ToString ''当期首残高-13.周辺－今期
                        GETUES(dtcnt, 55) = Long.Parse(SRTWK(i, 17)).ToString("000000000000").ToString ''当期首残高-14.ドアーエンジン－今期
                        GETUES(dtcnt, 56) = Long.Parse(SRTWK(i, 18)).ToString("000000000000").ToString ''当期首残高-15.ｶｰﾃﾝｳｨｰﾙ－今期
                        GETUES(dtcnt, 57) = Long.Parse(SRTWK(i, 19)).ToString("000000000000").ToString ''当期首残高-16.ｽｲｯﾁ継電器－今期
                        ' Source column 20 is not read in this block. From this line on,
                        ' destination = source + 37 instead of + 38, so 21 goes to 58 and 25 goes
                        ' to 62.
                        GETUES(dtcnt, 58) = Long.Parse(SRTWK(i, 21)).ToString("000000000000").ToString ''当期首残高-18.ケーブル－今期
                        GETUES(dtcnt, 59) = Long.Parse(SRTWK(i, 22)).ToString("000000000000").ToString ''当期首残高-19.起動装置－今期
                        GETUES(dtcnt, 60) = Long.Parse(SRTWK(i, 23)).ToString("000000000000").ToString ''当期首残高-20.安定器－今期
                        GETUES(dtcnt, 61) = Long.Parse(SRTWK(i, 24)).ToString("000000000000").ToString ''当期首残高-21.補助灯－今期
                        GETUES(dtcnt, 62) = Long.Parse(SRTWK(i, 25)).ToString("000000000000").ToString ''当期首残高-22.照明器具－今期
                        ' Source column 26 is also skipped, so 27 lands on 63, the last of the 13
                        ' columns. The column 110 test that follows compares columns 0 and 1 as
                        ' text against the slash-separated literals "2000/01/01" and "2002/10/01",
                        ' stores 0 when false, and parses source column 10 in either case.
                        GETUES(dtcnt, 63) = Long.Parse(SRTWK(i, 27)).ToString("000000000000").ToString ''当期首残高-24.油コンデンサー－今期
                        ''2000.01.01 ～ 2002.10.01
                        GETUES(dtcnt, 110) = IIf(GETUES(dtcnt, 0) >= "2000/01/01" And GETUES(dtcnt, 1) < "2002/10/01",
                                                Long.Parse(SRTWK(i, 10)).ToString("000000000000").ToString, 0) ''分割対象固定資産の帳簿価額(外数)
                    End If
                End If
            Next i
        Catch ex As Exception
            ' Same wrapping as the other methods, with "DGEIS04 " as the prefix.
            Throw New Exception("DGEIS04 " & ex.Message, ex)
        End Try
        DGEIS04 = True
    End Function
#End Region
#Region "処分損の処理"
    ''' <summary>
    '''処分損の処理
    ''' </summary>
    ''' <param name="g開始年月">開始年月</param>
    ''' <param name="g終了年月">終了年月</param>
    ''' <returns></returns>
    Public Function DGEIS05(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        ' Scan for input code "05". It writes 14 values to GETUES columns 64 to 77, plus columns
        ' 111 and 112 under a date test.
        Dim ColData As String = "E "
        Dim skInKbn As String = "05"   ''入力区分
        Dim dtcnt As Integer = 0
        Dim MdataKey() As String = {"NENDO", "TUKI", "TCD", "HCD"}
        DGEIS05 = False
        Try
            For i As Integer = 0 To inBufCnt1
                If ColData = SRTWK(i, 4) AndAlso
                    skInKbn = SRTWK(i, 5) Then
                    ''表示対象レコードか判定
                    If DSPFLG(SRTWK, i) Then
                        'データ部を設定
                        If (Date.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString >= Date.Parse(g開始年月).ToString("yyyyMM").ToString And
                            Date.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString <= Date.Parse(g終了年月).ToString("yyyyMM").ToString) = False Then
                            Continue For
                        End If
                        dtcnt = HYOU_SEARCH_FPD("SRTWK", i, "GETUES", MdataKey)
                        ''≪処分損の処理≫
                        GETUES(dtcnt, 64) = Long.Parse(SRTWK(i, 13)).ToString("000000000000").ToString ''当期除却高-06.針金－今期
                        GETUES(dtcnt, 65) = Long.Parse(SRTWK(i, 14)).ToString("000000000000").ToString ''当期除却高-11.計装－今期
                        GETUES(dtcnt, 66) = Long.Parse(SRTWK(i, 15)).ToString("000000000000").ToString ''当期除却高-12.電線－今期
                        GETUES(dtcnt, 67) = Long.Parse(SRTWK(i, 16)).ToString("000000000000").ToString ''当期除却高-13.周辺－今期
                        ' Source column 17 is not read. Columns 13 to 16 went to 64 to 67 (+ 51);
                        ' from here destination = source + 50, so 18 goes to 68 and 27 goes to 77.
                        GETUES(dtcnt, 68) = Long.Parse(SRTWK(i, 18)).ToString("000000000000").ToString ''当期除却高-15.ｶｰﾃﾝｳｨｰﾙ－今期
                        GETUES(dtcnt, 69) = Long.Parse(SRTWK(i, 19)).ToString("000000000000").ToString ''当期除却高-16.ｽｲｯﾁ継電器－今期
                        GETUES(dtcnt, 70) = Long.Parse(SRTWK(i, 20)).ToString("000000000000").ToString ''当期除却高-17.警報装置－今期
                        GETUES(dtcnt, 71) = Long.Parse(SRTWK(i, 21)).ToString("000000000000").ToString ''当期除却高-18.ケーブル－今期
                        GETUES(dtcnt, 72) = Long.Parse(SRTWK(i, 22)).ToString("000000000000").ToString ''当期除却高-19.起動装置－今期
                        GETUES(dtcnt, 73) = Long.Parse(SRTWK(i, 23)).ToString("000000000000").ToString ''当期除却高-20.安定器－今期
                        GETUES(dtcnt, 74) = Long.Parse(SRTWK(i, 24)).ToString("000000000000").ToString ''当期除却高-21.補助灯－今期
                        GETUES(dtcnt, 75) = Long.Parse(SRTWK(i, 25)).ToString("000000000000").ToString ''当期除却高-22.照明器具－今期
                        GETUES(dtcnt, 76) = Long.Parse(SRTWK(i, 26)).ToString("000000000000").ToString ''当期除却高-23.ジャンクション－今期
                        GETUES(dtcnt, 77) = Long.Parse(SRTWK(i, 27)).ToString("000000000000").ToString ''当期除却高-24.油コンデンサー－今期
                        ''2000.01.01 ～ 2002.10.01
                        GETUES(dtcnt, 111) = IIf(GETUES(dtcnt, 0) >= "2000/01/01" And GETUES(dtcnt, 1) < "2002/10/01",
                                                Long.Parse(SRTWK(i, 10)).ToString("000000000000").ToString, 0) ''分割対象固定資産の帳簿価額(外数)
                        ' Uses the same slash-literal test as column 111 above. When it fails, the
                        ' integer 0 is stored; source columns 10 and 11 are parsed either way,
                        ' because IIf evaluates both branches.
                        GETUES(dtcnt, 112) = IIf(GETUES(dtcnt, 0) >= "2000/01/01" And GETUES(dtcnt, 1) < "2002/10/01",
                                                Long.Parse(SRTWK(i, 11)).ToString("000000000000").ToString, 0) ''分割対象固定資産の割賦未経過利息
                    End If
                End If
            Next i
        Catch ex As Exception
            ' Same wrapping as the other methods, with "DGEIS05 " as the prefix.
            Throw New Exception("DGEIS05 " & ex.Message, ex)
        End Try
        DGEIS05 = True
    End Function
#End Region
#Region "固定資産の移動"
    ''' <summary>
    ''' 固定資産の移動
    ''' </summary>
    ''' <param name="g開始年月">開始年月</param>
    ''' <param name="g終了年月">終了年月</param>
    ''' <returns></returns>
    Public Function DGEIS06(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        ' Scan for input code "06". It writes GETUES columns 78 to 92 (source 13 to 27,
        ' destination = source + 65), plus columns 113 and 114 under a date test.
        Dim ColData As String = "E "
        Dim skInKbn As String = "06"   ''入力区分
        Dim dtcnt As Integer = 0
        Dim MdataKey() As String = {"NENDO", "TUKI", "TCD", "HCD"}
        DGEIS06 = False
        Try
            For i As Integer = 0 To inBufCnt1
                If ColData = SRTWK(i, 4) AndAlso
                    skInKbn = SRTWK(i, 5) Then
                    ''表示対象レコードか判定
                    If DSPFLG(SRTWK, i) Then
                        'データ部を設定
                        If (Date.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString >= Date.Parse(g開始年月).ToString("yyyyMM").ToString And
                            Date.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString <= Date.Parse(g終了年月).ToString("yyyyMM").ToString) = False Then
                            Continue For
                        End If
                        dtcnt = HYOU_SEARCH_FPD("SRTWK", i, "GETUES", MdataKey)
                        ''≪固定資産の移動≫
                        GETUES(dtcnt, 78) = Long.Parse(SRTWK(i, 13)).ToString("000000000000").ToString ''減価償却累計額-06.針金－今期
                        GETUES(dtcnt, 79) = Long.Parse(SRTWK(i, 14)).ToString("000000000000").ToString ''減価償却累計額-11.計装－今期
                        GETUES(dtcnt, 80) = Long.Parse(SRTWK(i, 15)).ToString("000000000000").ToString ''減価償却累計額-12.電線－今期
                        GETUES(dtcnt, 81) = Long.Parse(SRTWK(i, 16)).ToString("000000000000").ToString ''減価償却累計額-13.周辺－今期
                        GETUES(dtcnt, 82) = Long.Parse(SRTWK(i, 17)).ToString("000000000000").ToString ''減価償却累計額-14.ドアーエンジン－今期
                        GETUES(dtcnt, 83) = Long.Parse(SRTWK(i, 18)).ToString("000000000000").ToString ''減価償却累計額-15.ｶｰﾃﾝｳｨｰﾙ－今期
                        GETUES(dtcnt, 84) = Long.Parse(SRTWK(i, 19)).ToString("000000000000").ToString ''減価償却累計額-16.ｽｲｯﾁ継電器－今期
                        GETUES(dtcnt, 85) = Long.Parse(SRTWK(i, 20)).ToString("000000000000").ToString ''減価償却累計額-17.警報装置－今期
                        GETUES(dtcnt, 86) = Long.Parse(SRTWK(i, 21)).ToString("000000000000").ToString ''減価償却累計額-18.ケーブル－今期
                        GETUES(dtcnt, 87) = Long.Parse(SRTWK(i, 22)).ToString("000000000000").ToString ''減価償却累計額-19.起動装置－今期
                        GETUES(dtcnt, 88) = Long.Parse(SRTWK(i, 23)).ToString("000000000000").ToString ''減価償却累計額-20.安定器－今期
                        GETUES(dtcnt, 89) = Long.Parse(SRTWK(i, 24)).ToString("000000000000").ToString ''減価償却累計額-21.補助灯－今期
                        GETUES(dtcnt, 90) = Long.Parse(SRTWK(i, 25)).ToString("000000000000").ToString ''減価償却累計額-22.照明器具－今期
                        GETUES(dtcnt, 91) = Long.Parse(SRTWK(i, 26)).ToString("000000000000").ToString ''減価償却累計額-23.ジャンクション－今期
                        GETUES(dtcnt, 92) = Long.Parse(SRTWK(i, 27)).ToString("000000000000").ToString ''減価償却累計額-24.油コンデンサー－今期
                        ''2000.01.01 ～ 2002.10.01
                        GETUES(dtcnt, 113) = IIf(GETUES(dtcnt, 0) >= "2000/01/01" And GETUES(dtcnt, 1) < "2002/10/01",
                                                Long.Parse(SRTWK(i, 10)).ToString("000000000000").ToString, 0) ''分割対象固定資産の帳簿価額(外数)
                        ' Columns 113 and 114 take source columns 10 and 11 when column 0 >=
                        ' "2000/01/01" and column 1 < "2002/10/01" as text; otherwise they take
                        ' the integer 0. Column 114 is assigned only here, while DGEIS11 also
                        ' assigns column 113.
                        GETUES(dtcnt, 114) = IIf(GETUES(dtcnt, 0) >= "2000/01/01" And GETUES(dtcnt, 1) < "2002/10/01",
                                                Long.Parse(SRTWK(i, 11)).ToString("000000000000").ToString, 0) ''分割対象固定資産の割賦未経過利息
                    End If
                End If
            Next i
        Catch ex As Exception
            ' Same wrapping as the other methods, with "DGEIS06 " as the prefix.
            Throw New Exception("DGEIS06 " & ex.Message, ex)
        End Try
        DGEIS06 = True
    End Function
#End Region
#Region "無償譲渡資産"
    ''' <summary>
    ''' 無償譲渡資産
    ''' </summary>
    ''' <param name="g開始年月">開始年月</param>
    ''' <param name="g終了年月">終了年月</param>
    ''' <returns></returns>
    Public Function DGEIS09(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        ' Scan for input code "09". It writes GETUES column 93 and shares columns 104 and 105 with
        ' DGEIS10.
        Dim ColData As String = "E "
        Dim skInKbn As String = "09"   ''入力区分
        Dim dtcnt As Integer = 0
        Dim MdataKey() As String = {"NENDO", "TUKI", "TCD", "HCD"}
        DGEIS09 = False
        Try
            For i As Integer = 0 To inBufCnt1
                If ColData = SRTWK(i, 4) AndAlso
                    skInKbn = SRTWK(i, 5) Then
                    ''表示対象レコードか判定
                    If DSPFLG(SRTWK, i) Then
                        'データ部を設定
                        If (Date.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString >= Date.Parse(g開始年月).ToString("yyyyMM").ToString And
                            Date.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString <= Date.Parse(g終了年月).ToString("yyyyMM").ToString) = False Then
                            Continue For
                        End If
                        ' In column 93, the returned row gets padded source column 27, unless
                        ' column 1 is at or after "20021001" as text; in that case it gets the
                        ' integer 0. Source column 27 is parsed in both cases.
                        dtcnt = HYOU_SEARCH_FPD("SRTWK", i, "GETUES", MdataKey)
                        ''≪無償譲渡資産≫
                        GETUES(dtcnt, 93) = IIf(GETUES(dtcnt, 1) >= "20021001",
                                                0, Long.Parse(SRTWK(i, 27)).ToString("000000000000").ToString) ''当期除却高-24.油コンデンサー
                        ''2000.01.01 ～
                        GETUES(dtcnt, 104) = IIf(GETUES(dtcnt, 0) >= "2000/01/01",
                                                 Long.Parse(SRTWK(i, 10)).ToString("000000000000").ToString, GETUES(dtcnt, 104)) ''分割対象固定資産の帳簿価額(外数)
                        ' Columns 104 and 105 take source columns 10 and 11 when column 0 >=
                        ' "2000/01/01" as text; otherwise they keep their current value. DGEIS10
                        ' applies the same test with the branches reversed. For a given GETUES
                        ' row, each column is therefore replaced by only one of the two methods,
                        ' whichever runs first, as long as column 0 does not change in between.
                        GETUES(dtcnt, 105) = IIf(GETUES(dtcnt, 0) >= "2000/01/01",
                                                 Long.Parse(SRTWK(i, 11)).ToString("000000000000").ToString, GETUES(dtcnt, 105)) ''分割対象固定資産の割賦未経過利息
                    End If
                End If
            Next i
        Catch ex As Exception
            ' Same wrapping as the other methods, with "DGEIS09 " as the prefix.
            Throw New Exception("DGEIS09 " & ex.Message, ex)
        End Try
        DGEIS09 = True
    End Function
#End Region
#Region "その他"
    ''' <summary>
    ''' その他
    ''' </summary>
    ''' <param name="g開始年月">開始年月</param>
    ''' <param name="g終了年月">終了年月</param>
    ''' <returns></returns>
    Public Function DGEIS10(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        ' Scan for input code "10". It writes GETUES columns 94 to 102 from source 13 to 21
        ' (destination = source + 81) with no date test. For columns 103 to 107, it picks the
        ' source according to whether column 0 >= "2000/01/01" as text.
        Dim ColData As String = "E "
        Dim skInKbn As String = "10"   ''入力区分
        Dim dtcnt As Integer = 0
        Dim MdataKey() As String = {"NENDO", "TUKI", "TCD", "HCD"}
        DGEIS10 = False
        Try
            For i As Integer = 0 To inBufCnt1
                If ColData = SRTWK(i, 4) AndAlso
                    skInKbn = SRTWK(i, 5) Then
                    ''表示対象レコードか判定
                    If DSPFLG(SRTWK, i) Then
                        'データ部を設定
                        If (Date.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString >= Date.Parse(g開始年月).ToString("yyyyMM").ToString And
                            Date.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString <= Date.Parse(g終了年月).ToString("yyyyMM").ToString) = False Then
                            Continue For
                        End If
                        dtcnt = HYOU_SEARCH_FPD("SRTWK", i, "GETUES", MdataKey)
                        ''≪その他≫
                        GETUES(dtcnt, 94) = Long.Parse(SRTWK(i, 13)).ToString("000000000000").ToString ''計装
                        GETUES(dtcnt, 95) = Long.Parse(SRTWK(i, 14)).ToString("000000000000").ToString ''電　話
                        GETUES(dtcnt, 96) = Long.Parse(SRTWK(i, 15)).ToString("000000000000").ToString ''通　信
                        GETUES(dtcnt, 97) = Long.Parse(SRTWK(i, 16)).ToString("000000000000").ToString ''救　済
                        GETUES(dtcnt, 98) = Long.Parse(SRTWK(i, 17)).ToString("000000000000").ToString ''車両16～17年3月
                        GETUES(dtcnt, 99) = Long.Parse(SRTWK(i, 18)).ToString("000000000000").ToString ''車両18～19年3月
                        GETUES(dtcnt, 100) = Long.Parse(SRTWK(i, 19)).ToString("000000000000").ToString ''工具器具備品
                        GETUES(dtcnt, 101) = Long.Parse(SRTWK(i, 20)).ToString("000000000000").ToString ''一時差異等
                        ' This is the last unconditional assignment, from source 21. Source
                        ' columns 22 and 23 are not read by this method.
                        GETUES(dtcnt, 102) = Long.Parse(SRTWK(i, 21)).ToString("000000000000").ToString ''連結平成19年3月
                        ''結平成19年4月～
                        GETUES(dtcnt, 103) = IIf(GETUES(dtcnt, 0) >= "2000/01/01",
                                                Long.Parse(SRTWK(i, 11)).ToString("000000000000").ToString, Long.Parse(SRTWK(i, 24)).ToString("000000000000").ToString) ''平成19年3月
                        ' Column 103 above takes source 11 when the test is true and source 24
                        ' when false. For 104 here and 105 below, a true result keeps the existing
                        ' value, possibly the one DGEIS09 stored, and a false result takes source
                        ' 25 or 26.
                        GETUES(dtcnt, 104) = IIf(GETUES(dtcnt, 0) >= "2000/01/01",
                                                 GETUES(dtcnt, 104), Long.Parse(SRTWK(i, 25)).ToString("000000000000").ToString) ''20年合計
                        GETUES(dtcnt, 105) = IIf(GETUES(dtcnt, 0) >= "2000/01/01",
                                                 GETUES(dtcnt, 105), Long.Parse(SRTWK(i, 26)).ToString("000000000000").ToString) ''平成21年3月以降
                        ''2000.01.01 ～
                        GETUES(dtcnt, 106) = IIf(GETUES(dtcnt, 0) >= "2000/01/01",
                                                Long.Parse(SRTWK(i, 10)).ToString("000000000000").ToString, Long.Parse(SRTWK(i, 27)).ToString("000000000000").ToString) ''分割対象固定資産の帳簿価額(外数)
                        ' Column 106 above takes source 10 when true and source 27 when false;
                        ' column 107 here takes source 27 when true and the integer 0 when false.
                        ' Because IIf evaluates both branches, source columns 10, 11 and 24 to 27
                        ' must all parse as Long for every selected row, whichever branch is used.
                        GETUES(dtcnt, 107) = IIf(GETUES(dtcnt, 0) >= "2000/01/01",
                                                 Long.Parse(SRTWK(i, 27)).ToString("000000000000").ToString, 0)
                    End If
                End If
            Next i
        Catch ex As Exception
            ' Same wrapping as the other methods, with "DGEIS10 " as the prefix.
            Throw New Exception("DGEIS10 " & ex.Message, ex)
        End Try
        DGEIS10 = True
    End Function
#End Region
#Region "ISON減価償却累計額"
    ''' <summary>
    ''' ISOF減価償却累計額
    ''' </summary>
    ''' <param name="g開始年月">開始年月</param>
    ''' <param name="g終了年月">終了年月</param>
    ''' <returns></returns>
    Public Function DGEIS11(ByVal g開始年月 As String, ByVal g終了年月 As String) As Boolean
        ' Scan for input code "11". It writes GETUES column 113 under a date test and columns 115
        ' to 120 unconditionally. It never assigns column 114 and never reads source column 21.
        Dim ColData As String = "E "
        Dim skInKbn As String = "11"   ''入力区分
        Dim dtcnt As Integer = 0
        Dim MdataKey() As String = {"NENDO", "TUKI", "TCD", "HCD"}
        DGEIS11 = False
        Try
            For i As Integer = 0 To inBufCnt1
                If ColData = SRTWK(i, 4) AndAlso
                    skInKbn = SRTWK(i, 5) Then
                    ''表示対象レコードか判定
                    If DSPFLG(SRTWK, i) Then
                        'データ部を設定
                        If (Date.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString >= Date.Parse(g開始年月).ToString("yyyyMM").ToString And
                            Date.Parse(SRTWK(i, 30)).ToString("yyyyMM").ToString <= Date.Parse(g終了年月).ToString("yyyyMM").ToString) = False Then
                            Continue For
                        End If
                        ' In the column 113 assignment below, IIf parses source column 20 even
                        ' when the existing value is kept, so non-numeric text there throws either
                        ' way.
                        dtcnt = HYOU_SEARCH_FPD("SRTWK", i, "GETUES", MdataKey)
                        ''≪ISOF減価償却累計額≫
                        GETUES(dtcnt, 113) = IIf(GETUES(dtcnt, 1) >= "20021001",
                                                 Long.Parse(SRTWK(i, 20)).ToString("000000000000").ToString, GETUES(dtcnt, 113)) ''減価償却累計額-17.警報装置－今期
                        ' Column 113 above is replaced, from source column 20, only when column 1
                        ' is at or after "20021001". Otherwise it keeps its existing value,
                        ' possibly the one from DGEIS06, so the result depends on which method ran
                        ' earlier.
                        GETUES(dtcnt, 115) = Long.Parse(SRTWK(i, 22)).ToString("000000000000").ToString ''減価償却累計額-19.起動装置－今期
                        ' Source 22 went to 115 on the line above. The offset of 93 continues here
                        ' through source 27 to column 120.
                        GETUES(dtcnt, 116) = Long.Parse(SRTWK(i, 23)).ToString("000000000000").ToString ''減価償却累計額-20.安定器－今期
                        GETUES(dtcnt, 117) = Long.Parse(SRTWK(i, 24)).ToString("000000000000").ToString ''減価償却累計額-21.補助灯－今期
                        GETUES(dtcnt, 118) = Long.Parse(SRTWK(i, 25)).ToString("000000000000").ToString ''減価償却累計額-22.照明器具－今期
                        GETUES(dtcnt, 119) = Long.Parse(SRTWK(i, 26)).ToString("000000000000").ToString ''減価償却累計額-23.ジャンクション－今期
                        GETUES(dtcnt, 120) = Long.Parse(SRTWK(i, 27)).ToString("000000000000").ToString ''減価償却累計額-24.油コンデンサー－今期
                    End If
                End If
            Next i
        Catch ex As Exception
            ' Same wrapping as the other methods, with "DGEIS11 " as the prefix.
            Throw New Exception("DGEIS11 " & ex.Message, ex)
        End Try
        ' Reached only when the loop finishes with no exception.
        DGEIS11 = True
    End Function
#End Region
End Class
End Namespace
