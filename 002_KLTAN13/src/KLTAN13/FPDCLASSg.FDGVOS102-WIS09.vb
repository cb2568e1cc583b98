' Builds fixed-width statement records and sort keys from the 別表V table, and assembles a table of
' twelve-digit amounts from pre-sorted work rows. FDGVOS102 queries the database directly and
' appends to the shared arrays ary and keys1–keys5, using the shared counter DCNT as the slot
' index. The FDGWIS methods each scan the shared SRTWK buffer for rows with record code "W " and
' one subcode, keep rows whose column 30 month is inside the requested range, and write amounts
' into 入所老人S. FDGWIS01 clears and sizes 入所老人S and creates its rows. The other FDGWIS methods find
' an existing row through HYOU_SEARCH_FPD2 and fill their own columns, so FDGWIS01 has to run
' before them. Each method returns True unless it throws, and a failure is rethrown with the
' method name prefixed.
Imports System.Data.Odbc
Imports Microsoft.Reporting.WebForms
Imports System.Web.UI.WebControls

Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Reads the matching rows and appends one record per row to ary, with parallel keys in
    ''' keys1–keys5. DCNT is incremented before each write, so a caller that starts with DCNT = 0
    ''' gets records in slots 1..DCNT and leaves slot 0 unfilled.
    ''' </summary>
    Public Function FDGVOS102(ByVal g開始年月 As String _
                          , ByVal g終了年月 As String _
                          , ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String _
                          , ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String _
                          ) As Boolean
        Dim rs As OdbcDataReader = Nothing
        Dim SQL, WRK_TUKI As String

        SQL = ""
        SQL = SQL & "select "
        SQL = SQL & " tb1.NENDO as tb1_NENDO"
        SQL = SQL & ",tb1.TUKI as tb1_TUKI"
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.区分 as tb1_区分"
        SQL = SQL & " from 別表V as tb1 "
        ' Both branches keep TUKI within the inclusive start–end range, with single quotes
        ' doubled. Both require the insurer code to exist in 保険者マスタ and exclude codes 901 through
        ' 914. An empty insurer number selects all remaining insurers.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL = SQL & " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' and " _
                      & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD)  and " _
                      & " " _
                      & " " _
                    & " " _
                    & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' A given insurer number goes through Val and then CLng, so it is written unquoted as
            ' a bare integer. For example "012" becomes 12, and text with no leading digits
            ' becomes 0.
            SQL = SQL & " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' and " _
                     & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD)    and  " _
                     & " " _
                     & " " _
             & " " _
             & "  tb1.HCD=" & CLng(Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)).ToString() & " and " _
                    & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        ' The prefecture filter is added only for non-empty input. Val drops leading zeros here
        ' too, so "01" becomes 1.
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            SQL = SQL & " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If
        ' The result starts False but is set True after the Try block, and failures surface as
        ' exceptions instead. A normal return is therefore True, including when no rows match.
        FDGVOS102 = False

        Try
            ' The reader is disposed in the Finally block whether reading succeeds or fails.
            rs = db.ExecuteSql2(SQL)

            If rs.HasRows Then
                While rs.Read
                    ' WARENF holds the row's TUKI and WARENN its NENDO. CDate throws on a non-date
                    ' value, which ends the whole read through the Catch block.
                    Dim WARENF As Date = CDate(rs("tb1_TUKI"))
                    Dim WARENN As Date = CDate(rs("tb1_NENDO"))
                    DCNT = DCNT + 1
                    ' All arrays grow together to upper bound DCNT, so one index addresses a
                    ' record and its keys. keys0 is resized alongside them but is not filled by
                    ' this method.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' GetWarekiYM results are cut at fixed offsets: characters 6–7 of the NENDO
                    ' conversion and characters 6–9 of the TUKI conversion. That call must keep
                    ' returning its parts at those positions, or the Substring calls shift or
                    ' throw.
                    WRK_TUKI = ""
                    WRK_TUKI = WRK_TUKI & GetWarekiYM(rs("tb1_NENDO")).Substring(5, 2)
                    WRK_TUKI = WRK_TUKI & GetWarekiYM(rs("tb1_TUKI")).Substring(5, 4)
                    ' Int32.Parse followed by the "00" and "000" formats pads the codes to width.
                    ' For example TCD "1" becomes "01" and HCD "12" becomes "012"; a wider value
                    ' is kept whole, not truncated.
                    WRK_TUKI = WRK_TUKI & CInt(Int32.Parse(rs("tb1_TCD"))).ToString("00")
                    WRK_TUKI = WRK_TUKI & CInt(Int32.Parse(rs("tb1_HCD"))).ToString("000")
                    ' Kind 2 to 5 gives "V2" to "V5". Any other kind gives "V ", so the field
                    ' stays two characters wide.
                    WRK_TUKI = WRK_TUKI & If(rs("tb1_区分") = 2, "V2", If(rs("tb1_区分") = 3, "V3", If(rs("tb1_区分") = 4, "V4", If(rs("tb1_区分") = 5, "V5", "V "))))
                    WRK_TUKI = WRK_TUKI & "10"
                    WRK_TUKI = WRK_TUKI & "1"

                    ' Appends today's date as six digits (two-digit year, month, day), so the same
                    ' data produces a different record on a different day.
                    WRK_TUKI = WRK_TUKI & System.DateTime.Today.ToString("yyMMdd")
                    ' Both sides are fixed-width digit strings, so the text comparison orders them
                    ' like numbers. A TUKI before 20020601 steps back two months through HIdukeWA
                    ' and a later one steps back three. The shifted month is then cut to four
                    ' characters, the same way as the TUKI field.
                    WRK_TUKI = WRK_TUKI & If(WARENF.ToString("yyyyMMdd") < "20020601", GetWarekiYM(HIdukeWA(rs("tb1_TUKI"), -2, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(rs("tb1_TUKI"), -3, "M")).Substring(5, 4))


                    ' The range check compares text, not numbers. Inside "001"–"887" the record
                    ' gets the DIV value that Refer reads from the 保険者マスタ row for this TCD and
                    ' HCD; otherwise it gets a single space.
                    WRK_TUKI = WRK_TUKI & If((rs("tb1_HCD") >= "001" And rs("tb1_HCD") <= "887"), Refer("保険者マスタ", "DIV", "TCD=" & rs("tb1_TCD") & " and " & "HCD" & "=" & rs("tb1_HCD")), " ")
                    ' Everything from here is constant: 34 spaces (13 + 13 + 8), then fifteen
                    ' blocks of 13 zeros, 195 characters in all.
                    WRK_TUKI = WRK_TUKI & "             "
                    WRK_TUKI = WRK_TUKI & "             "
                    WRK_TUKI = WRK_TUKI & "        "
                    WRK_TUKI = WRK_TUKI & "0000000000000"
                    WRK_TUKI = WRK_TUKI & "0000000000000"
                    WRK_TUKI = WRK_TUKI & "0000000000000"
                    WRK_TUKI = WRK_TUKI & "0000000000000"
                    WRK_TUKI = WRK_TUKI & "0000000000000"
                    WRK_TUKI = WRK_TUKI & "0000000000000"
                    WRK_TUKI = WRK_TUKI & "0000000000000"
                    WRK_TUKI = WRK_TUKI & "0000000000000"
                    WRK_TUKI = WRK_TUKI & "0000000000000"
                    WRK_TUKI = WRK_TUKI & "0000000000000"
                    WRK_TUKI = WRK_TUKI & "0000000000000"
                    WRK_TUKI = WRK_TUKI & "0000000000000"
                    WRK_TUKI = WRK_TUKI & "0000000000000"
                    WRK_TUKI = WRK_TUKI & "0000000000000"
                    WRK_TUKI = WRK_TUKI & "0000000000000"

                    ' WARENF is a Date populated by CDate above, so keys1 receives the four-digit
                    ' year of the row's TUKI.
                    If IsDBNull(WARENF) Then
                        keys1(DCNT) = WARENN.ToString("yyyy")
                    Else
                        keys1(DCNT) = WARENF.ToString("yyyy")
                    End If

                    ' The prefix is "3" when TUKI falls in April or May and its year differs from
                    ' NENDO's year; otherwise it is "5". For example, a TUKI in April 2024 with a
                    ' NENDO in 2023 gives "3V2" for kind 2, while a TUKI in June gives "5V2".
                    ' Kinds outside 2–5 end in "0" here, unlike the space used in the record.
                    If (WARENF.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or WARENF.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And (WARENN.ToString("yyyyMMdd").ToString.Substring(0, 4) <> WARENF.ToString("yyyyMMdd").ToString.Substring(0, 4)) Then
                        keys2(DCNT) = IIf(rs("tb1_区分") = 2, "3V2", If(rs("tb1_区分") = 3, "3V3", If(rs("tb1_区分") = 4, "3V4", If(rs("tb1_区分") = 5, "3V5", "3V0"))))
                    Else
                        keys2(DCNT) = IIf(rs("tb1_区分") = 2, "5V2", If(rs("tb1_区分") = 3, "5V3", If(rs("tb1_区分") = 4, "5V4", If(rs("tb1_区分") = 5, "5V5", "5V0"))))
                    End If

                    ' keys3 and keys4 repeat the padded TCD and HCD written into the record, and
                    ' keys5 repeats its fixed "10".
                    keys3(DCNT) = CInt(Int32.Parse(rs("tb1_TCD"))).ToString("00")
                    keys4(DCNT) = CInt(Int32.Parse(rs("tb1_HCD"))).ToString("000")
                    keys5(DCNT) = "10"

                    ary(DCNT) = WRK_TUKI
                End While
            End If
        Catch ex As Exception
            ' The original exception is kept as the inner exception, and its message is prefixed
            ' with the method name.
            Throw New Exception(" FDGVOS102 " & ex.Message, ex)
        Finally
            If rs IsNot Nothing Then
                rs.Dispose()
            End If
        End Try
ERR1:
        FDGVOS102 = True

    End Function

    ''' <summary>
    ''' Rebuilds 入所老人S and appends one row per matching SRTWK row, filling from index 0 upward. g
    ''' ends as the count of rows written.
    ''' </summary>
    Public Function FDGWIS01(ByVal g開始年月 As String _
                          , ByVal g終了年月 As String _
                             ) As Boolean
        Dim KEY As String = "W "
        Dim KEYSUB As String = "01"
        Dim g = 0
        Dim i As Integer

        ' ReDim without Preserve discards any earlier contents, including columns filled by the
        ' other FDGWIS methods. There is one row per SRTWK row (0..inBufCnt1) and 261 columns, so
        ' g cannot run past the last row, since each input row adds at most one.
        ReDim 入所老人S(inBufCnt1, 260)

        FDGWIS01 = False
        Try
            For i = 0 To inBufCnt1
                ' Only rows whose column 4 is "W ", with its trailing space, and whose column 5 is
                ' "01" are used, and DSPFLG must also accept the row.
                If KEY = SRTWK(i, 4) _
                AndAlso KEYSUB = SRTWK(i, 5) _
                AndAlso DSPFLG(SRTWK, i) Then
                    ' Months are compared as yyyyMM text, inclusive at both ends, and the empty
                    ' Then branch skips rows outside the range. For example, with start 2024/04/01
                    ' and end 2024/06/30, a column 30 of 2024/07/01 gives "202407" > "202406" and
                    ' is skipped. DateTime.Parse throws on text it cannot read, which aborts the
                    ' loop.
                    If System.DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM") < System.DateTime.Parse(g開始年月).ToString("yyyyMM") _
                                Or System.DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM") > System.DateTime.Parse(g終了年月).ToString("yyyyMM") _
                                Then
                    Else
                        ' Each amount is parsed as Int64 and zero-padded to at least 12 digits, so
                        ' "1234" becomes "000000001234". A blank or non-numeric amount throws.
                        ' Columns 6–11 take SRTWK 13–18 and columns 13–20 take SRTWK 19–26; column
                        ' 12 is left for FDGWIS09.
                        Dim WARENF As Date = CDate(SRTWK(i, 29))
                        Dim WARENN As Date = CDate(SRTWK(i, 30))
                        ' Column 5 joins the year of column 29, the yyyyMM of column 30, the
                        ' unpadded codes from columns 2 and 3, and this flag. For example "2023" &
                        ' "202404" & "13" & "101" & "1" gives "2023202404131011". Column 4 is set
                        ' to 1 and column 76 to "0".
                        Dim wk_doukyouflg As String = 1

                        入所老人S(g, 0) = SRTWK(i, 29)
                        入所老人S(g, 1) = SRTWK(i, 30)
                        入所老人S(g, 2) = CInt(Int32.Parse(SRTWK(i, 2))).ToString("00")
                        入所老人S(g, 3) = CInt(Int32.Parse(SRTWK(i, 3))).ToString("000")
                        入所老人S(g, 5) = WARENF.ToString("yyyy") & WARENN.ToString("yyyyMM") & SRTWK(i, 2) & SRTWK(i, 3) & wk_doukyouflg
                        入所老人S(g, 4) = 1

                        入所老人S(g, 76) = "0"
                        入所老人S(g, 6) = CLng(Int64.Parse(SRTWK(i, 13))).ToString("000000000000")
                        入所老人S(g, 7) = CLng(Int64.Parse(SRTWK(i, 14))).ToString("000000000000")
                        入所老人S(g, 8) = CLng(Int64.Parse(SRTWK(i, 15))).ToString("000000000000")
                        入所老人S(g, 9) = CLng(Int64.Parse(SRTWK(i, 16))).ToString("000000000000")
                        入所老人S(g, 10) = CLng(Int64.Parse(SRTWK(i, 17))).ToString("000000000000")
                        入所老人S(g, 11) = CLng(Int64.Parse(SRTWK(i, 18))).ToString("000000000000")
                        'ﾃﾞｰﾀ項目コード９
                        入所老人S(g, 13) = CLng(Int64.Parse(SRTWK(i, 19))).ToString("000000000000")
                        入所老人S(g, 14) = CLng(Int64.Parse(SRTWK(i, 20))).ToString("000000000000")
                        入所老人S(g, 15) = CLng(Int64.Parse(SRTWK(i, 21))).ToString("000000000000")
                        入所老人S(g, 16) = CLng(Int64.Parse(SRTWK(i, 22))).ToString("000000000000")
                        入所老人S(g, 17) = CLng(Int64.Parse(SRTWK(i, 23))).ToString("000000000000")
                        入所老人S(g, 18) = CLng(Int64.Parse(SRTWK(i, 24))).ToString("000000000000")
                        入所老人S(g, 19) = CLng(Int64.Parse(SRTWK(i, 25))).ToString("000000000000")
                        入所老人S(g, 20) = CLng(Int64.Parse(SRTWK(i, 26))).ToString("000000000000")
                        ' g advances only for rows that pass both the code check and the month
                        ' filter.
                        g = g + 1
                    End If
                End If
            Next

        Catch ex As Exception
            ' Wraps any parse or lookup failure with the method name; rows already written stay in
            ' 入所老人S.
            Throw New Exception(" FDGWIS01 " & ex.Message, ex)
        End Try
ERR1:
        FDGWIS01 = True
    End Function
    ''' <summary>
    ''' Adds subcode "02" amounts to rows built by FDGWIS01. Columns 22–27 take SRTWK 13–18, columns
    ''' 29–34 take 20–25 (SRTWK 19 is not read), and columns 36–37 take 26–27. Columns 28 and 35 are
    ''' left for FDGWIS09.
    ''' </summary>
    Public Function FDGWIS02(ByVal g開始年月 As String _
                          , ByVal g終了年月 As String _
                             ) As Boolean
        Dim KEY As String = "W "
        Dim KEYSUB As String = "02"
        Dim g = 0
        Dim i As Integer
        Dim KENZENWORK() As String = New String() {"NENDO", "TUKI", "TCD", "HCD", "区分"}

        FDGWIS02 = False
        Try
            For i = 0 To inBufCnt1
                If KEY = SRTWK(i, 4) _
                AndAlso KEYSUB = SRTWK(i, 5) _
                AndAlso DSPFLG(SRTWK, i) Then
                    ' This is the same inclusive yyyyMM filter on column 30 that FDGWIS01 applies.
                    If System.DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM") < System.DateTime.Parse(g開始年月).ToString("yyyyMM") _
                                Or System.DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM") > System.DateTime.Parse(g終了年月).ToString("yyyyMM") _
                                Then
                    Else
                        ' g is whatever row index HYOU_SEARCH_FPD2 returns for the KENZENWORK key
                        ' fields. The writes below go to that row of the table sized by FDGWIS01.
                        g = HYOU_SEARCH_FPD2("SRTWK", i, "入所老人S", KENZENWORK)
                        'ﾃﾞｰﾀ項目コード１０
                        入所老人S(g, 22) = CLng(Int64.Parse(SRTWK(i, 13))).ToString("000000000000")
                        入所老人S(g, 23) = CLng(Int64.Parse(SRTWK(i, 14))).ToString("000000000000")
                        入所老人S(g, 24) = CLng(Int64.Parse(SRTWK(i, 15))).ToString("000000000000")
                        入所老人S(g, 25) = CLng(Int64.Parse(SRTWK(i, 16))).ToString("000000000000")
                        入所老人S(g, 26) = CLng(Int64.Parse(SRTWK(i, 17))).ToString("000000000000")
                        入所老人S(g, 27) = CLng(Int64.Parse(SRTWK(i, 18))).ToString("000000000000")
                        'ﾃﾞｰﾀ項目コード１２
                        入所老人S(g, 29) = CLng(Int64.Parse(SRTWK(i, 20))).ToString("000000000000")
                        入所老人S(g, 30) = CLng(Int64.Parse(SRTWK(i, 21))).ToString("000000000000")
                        入所老人S(g, 31) = CLng(Int64.Parse(SRTWK(i, 22))).ToString("000000000000")
                        入所老人S(g, 32) = CLng(Int64.Parse(SRTWK(i, 23))).ToString("000000000000")
                        入所老人S(g, 33) = CLng(Int64.Parse(SRTWK(i, 24))).ToString("000000000000")
                        入所老人S(g, 34) = CLng(Int64.Parse(SRTWK(i, 25))).ToString("000000000000")
                        'ﾃﾞｰﾀ項目コード１４
                        入所老人S(g, 36) = CLng(Int64.Parse(SRTWK(i, 26))).ToString("000000000000")
                        入所老人S(g, 37) = CLng(Int64.Parse(SRTWK(i, 27))).ToString("000000000000")

                    End If
                End If
            Next

        Catch ex As Exception
            Throw New Exception(" FDGWIS02 " & ex.Message, ex)
        End Try
ERR1:
        FDGWIS02 = True
    End Function
    ''' <summary>
    ''' Adds subcode "03" amounts. Columns 38–42 take SRTWK 13–17, columns 44–50 take 18–24, and
    ''' columns 52–54 take 25–27. Columns 43 and 51 are left for FDGWIS09.
    ''' </summary>
    Public Function FDGWIS03(ByVal g開始年月 As String _
                          , ByVal g終了年月 As String _
                             ) As Boolean
        Dim KEY As String = "W "
        Dim KEYSUB As String = "03"
        Dim g = 0
        Dim i As Integer
        Dim KENZENWORK() As String = New String() {"NENDO", "TUKI", "TCD", "HCD", "区分"}

        FDGWIS03 = False
        Try
            For i = 0 To inBufCnt1
                If KEY = SRTWK(i, 4) _
                AndAlso KEYSUB = SRTWK(i, 5) _
                AndAlso DSPFLG(SRTWK, i) Then
                    If System.DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM") < System.DateTime.Parse(g開始年月).ToString("yyyyMM") _
                                Or System.DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM") > System.DateTime.Parse(g終了年月).ToString("yyyyMM") _
                                Then
                    Else
                        ' The row is located the same way as in FDGWIS02, so a row found here may
                        ' already carry that method's columns, and those are left untouched.
                        g = HYOU_SEARCH_FPD2("SRTWK", i, "入所老人S", KENZENWORK)
                        'ﾃﾞｰﾀ項目コード１６
                        入所老人S(g, 38) = CLng(Int64.Parse(SRTWK(i, 13))).ToString("000000000000")
                        入所老人S(g, 39) = CLng(Int64.Parse(SRTWK(i, 14))).ToString("000000000000")
                        入所老人S(g, 40) = CLng(Int64.Parse(SRTWK(i, 15))).ToString("000000000000")
                        入所老人S(g, 41) = CLng(Int64.Parse(SRTWK(i, 16))).ToString("000000000000")
                        入所老人S(g, 42) = CLng(Int64.Parse(SRTWK(i, 17))).ToString("000000000000")
                        'ﾃﾞｰﾀ項目コード１７
                        入所老人S(g, 44) = CLng(Int64.Parse(SRTWK(i, 18))).ToString("000000000000")
                        入所老人S(g, 45) = CLng(Int64.Parse(SRTWK(i, 19))).ToString("000000000000")
                        入所老人S(g, 46) = CLng(Int64.Parse(SRTWK(i, 20))).ToString("000000000000")
                        入所老人S(g, 47) = CLng(Int64.Parse(SRTWK(i, 21))).ToString("000000000000")
                        入所老人S(g, 48) = CLng(Int64.Parse(SRTWK(i, 22))).ToString("000000000000")
                        入所老人S(g, 49) = CLng(Int64.Parse(SRTWK(i, 23))).ToString("000000000000")
                        入所老人S(g, 50) = CLng(Int64.Parse(SRTWK(i, 24))).ToString("000000000000")
                        'ﾃﾞｰﾀ項目コード２０
                        入所老人S(g, 52) = CLng(Int64.Parse(SRTWK(i, 25))).ToString("000000000000")
                        入所老人S(g, 53) = CLng(Int64.Parse(SRTWK(i, 26))).ToString("000000000000")
                        入所老人S(g, 54) = CLng(Int64.Parse(SRTWK(i, 27))).ToString("000000000000")

                    End If
                End If
            Next

        Catch ex As Exception
            Throw New Exception(" FDGWIS03 " & ex.Message, ex)
        End Try
ERR1:
        FDGWIS03 = True
    End Function
    ''' <summary>
    ''' Adds subcode "04" amounts. Columns 55–56 take SRTWK 13–14, column 58 takes 15, columns 59–65
    ''' take 18–24, and columns 66–67 take 26–27. SRTWK 16, 17 and 25 are not read, and column 57 is
    ''' left for FDGWIS09.
    ''' </summary>
    Public Function FDGWIS04(ByVal g開始年月 As String _
                          , ByVal g終了年月 As String _
                             ) As Boolean
        Dim KEY As String = "W "
        Dim KEYSUB As String = "04"
        Dim g = 0
        Dim i As Integer
        Dim KENZENWORK() As String = New String() {"NENDO", "TUKI", "TCD", "HCD", "区分"}

        FDGWIS04 = False
        Try
            For i = 0 To inBufCnt1
                If KEY = SRTWK(i, 4) _
                AndAlso KEYSUB = SRTWK(i, 5) _
                AndAlso DSPFLG(SRTWK, i) Then
                    If System.DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM") < System.DateTime.Parse(g開始年月).ToString("yyyyMM") _
                                Or System.DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM") > System.DateTime.Parse(g終了年月).ToString("yyyyMM") _
                                Then
                    Else
                        g = HYOU_SEARCH_FPD2("SRTWK", i, "入所老人S", KENZENWORK)
                        'ﾃﾞｰﾀ項目コード２３
                        入所老人S(g, 55) = CLng(Int64.Parse(SRTWK(i, 13))).ToString("000000000000")
                        入所老人S(g, 56) = CLng(Int64.Parse(SRTWK(i, 14))).ToString("000000000000")
                        'ﾃﾞｰﾀ項目コード２５
                        入所老人S(g, 58) = CLng(Int64.Parse(SRTWK(i, 15))).ToString("000000000000")
                        'ﾃﾞｰﾀ項目コード２６
                        入所老人S(g, 59) = CLng(Int64.Parse(SRTWK(i, 18))).ToString("000000000000")
                        入所老人S(g, 60) = CLng(Int64.Parse(SRTWK(i, 19))).ToString("000000000000")
                        入所老人S(g, 61) = CLng(Int64.Parse(SRTWK(i, 20))).ToString("000000000000")
                        入所老人S(g, 62) = CLng(Int64.Parse(SRTWK(i, 21))).ToString("000000000000")
                        入所老人S(g, 63) = CLng(Int64.Parse(SRTWK(i, 22))).ToString("000000000000")
                        入所老人S(g, 64) = CLng(Int64.Parse(SRTWK(i, 23))).ToString("000000000000")
                        入所老人S(g, 65) = CLng(Int64.Parse(SRTWK(i, 24))).ToString("000000000000")
                        '日常４(4)
                        入所老人S(g, 66) = CLng(Int64.Parse(SRTWK(i, 26))).ToString("000000000000")
                        入所老人S(g, 67) = CLng(Int64.Parse(SRTWK(i, 27))).ToString("000000000000")

                    End If
                End If
            Next

        Catch ex As Exception
            Throw New Exception(" FDGWIS04 " & ex.Message, ex)
        End Try
ERR1:
        FDGWIS04 = True
    End Function
    ''' <summary>
    ''' Handles subcode "05". Columns 68–70 take SRTWK 13–15 and column 71 takes SRTWK 17; SRTWK 16
    ''' is not read.
    ''' </summary>
    Public Function FDGWIS061(ByVal g開始年月 As String _
                         , ByVal g終了年月 As String _
                            ) As Boolean
        Dim KEY As String = "W "
        Dim KEYSUB As String = "05"
        Dim g = 0
        Dim i As Integer
        Dim KENZENWORK() As String = New String() {"NENDO", "TUKI", "TCD", "HCD", "区分"}

        FDGWIS061 = False
        Try
            For i = 0 To inBufCnt1
                If KEY = SRTWK(i, 4) _
                AndAlso KEYSUB = SRTWK(i, 5) _
                AndAlso DSPFLG(SRTWK, i) Then
                    If System.DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM") < System.DateTime.Parse(g開始年月).ToString("yyyyMM") _
                                Or System.DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM") > System.DateTime.Parse(g終了年月).ToString("yyyyMM") _
                                Then
                    Else
                        g = HYOU_SEARCH_FPD2("SRTWK", i, "入所老人S", KENZENWORK)
                        '日常４(4)
                        入所老人S(g, 68) = CLng(Int64.Parse(SRTWK(i, 13))).ToString("000000000000")
                        入所老人S(g, 69) = CLng(Int64.Parse(SRTWK(i, 14))).ToString("000000000000")

                        入所老人S(g, 70) = CLng(Int64.Parse(SRTWK(i, 15))).ToString("000000000000")
                        入所老人S(g, 71) = CLng(Int64.Parse(SRTWK(i, 17))).ToString("000000000000")
                    End If
                End If
            Next

        Catch ex As Exception
            Throw New Exception(" FDGWIS061 " & ex.Message, ex)
        End Try
ERR1:
        FDGWIS061 = True
    End Function
    ''' <summary>
    ''' Handles subcode "07" and fills the single columns the other methods leave open. Columns 12,
    ''' 21, 28, 35, 43, 51 and 57 take SRTWK 19 and 21–26 in that order.
    ''' </summary>
    Public Function FDGWIS09(ByVal g開始年月 As String _
                         , ByVal g終了年月 As String _
                            ) As Boolean
        Dim KEY As String = "W "
        Dim KEYSUB As String = "07"
        Dim g = 0
        Dim i As Integer
        Dim KENZENWORK() As String = New String() {"NENDO", "TUKI", "TCD", "HCD", "区分"}

        FDGWIS09 = False
        Try
            For i = 0 To inBufCnt1
                If KEY = SRTWK(i, 4) _
                AndAlso KEYSUB = SRTWK(i, 5) _
                AndAlso DSPFLG(SRTWK, i) Then
                    If System.DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM") < System.DateTime.Parse(g開始年月).ToString("yyyyMM") _
                                Or System.DateTime.Parse(SRTWK(i, 30)).ToString("yyyyMM") > System.DateTime.Parse(g終了年月).ToString("yyyyMM") _
                                Then
                    Else
                        ' Each value overwrites only its one column, so running this before or
                        ' after FDGWIS02–FDGWIS061 gives the same row contents, provided FDGWIS01
                        ' ran first.
                        g = HYOU_SEARCH_FPD2("SRTWK", i, "入所老人S", KENZENWORK)
                        'ﾃﾞｰﾀ項目コード３８
                        入所老人S(g, 12) = CLng(Int64.Parse(SRTWK(i, 19))).ToString("000000000000")

                        'ﾃﾞｰﾀ項目コード４１
                        入所老人S(g, 21) = CLng(Int64.Parse(SRTWK(i, 21))).ToString("000000000000")

                        'ﾃﾞｰﾀ項目コード４８
                        入所老人S(g, 28) = CLng(Int64.Parse(SRTWK(i, 22))).ToString("000000000000")

                        'ﾃﾞｰﾀ項目コード５５
                        入所老人S(g, 35) = CLng(Int64.Parse(SRTWK(i, 23))).ToString("000000000000")

                        'ﾃﾞｰﾀ項目コード６２
                        入所老人S(g, 43) = CLng(Int64.Parse(SRTWK(i, 24))).ToString("000000000000")

                        'ﾃﾞｰﾀ項目コード６９
                        入所老人S(g, 51) = CLng(Int64.Parse(SRTWK(i, 25))).ToString("000000000000")

                        '日常７３
                        入所老人S(g, 57) = CLng(Int64.Parse(SRTWK(i, 26))).ToString("000000000000")

                    End If
                End If
            Next

        Catch ex As Exception
            Throw New Exception(" FDGWIS09 " & ex.Message, ex)
        End Try
ERR1:
        FDGWIS09 = True
    End Function
End Class
End Namespace
