' Builds two kinds of output from class-level tables shared with the rest of FPDCLASSnH30. DNAIS13
' copies three amounts from the work rows in SRTWK into the matching NENAS rows. DNAOS01 reads
' NENA0 over ODBC and appends one fixed-width record per row to ary, with its sort keys in keys1
' to keys5, counted by DCNT. SRTWK, inBufCnt1, NENAS, db, DCNT and these arrays must be set up
' before the calls. Both methods return True only after finishing, and rethrow any error with
' their name prefixed.
Namespace KLTAN13
Partial Public Class FPDCLASSnH30


    ''' <summary>
    ''' Fills NENAS columns 140 to 142 for rows of type "A " and code "13" whose year lies in the
    ''' given range; earlier NENAS columns are left untouched.
    ''' </summary>
    Public Function DNAIS13(ByVal g開始年度 As String, ByVal g終了年度 As String) As Boolean

        Dim UTKARI As String = "A "
        Dim ICD As String = "13"
        Dim IX As Integer = 0
        ' Column names passed to HYOU_SEARCH_FPD, which returns the NENAS row index used for the
        ' copy.
        Dim keys(3) As String
        keys(0) = "NENDO"
        keys(1) = "TCD"
        keys(2) = "HCD"
        keys(3) = "TUKI"

        ' Stays False only until the loop ends; a failure leaves through the rethrow below, so
        ' callers never actually receive False.
        DNAIS13 = False

        Try
            ' The bound is inclusive, so inBufCnt1 is the last row index rather than a count.
            For i = 0 To inBufCnt1 Step 1
                ' Column 4 must be exactly "A " with the trailing space, and column 5 must be
                ' "13".
                If (UTKARI = SRTWK(i, 4)) AndAlso (ICD = SRTWK(i, 5)) Then
                    If DSPFLG(SRTWK, i) Then
                        ' The year in column 29 is compared with both bounds, which are inclusive;
                        ' out-of-range rows are skipped before any NENAS lookup.
                        If SRTWK(i, 29) < g開始年度 Or SRTWK(i, 29) > g終了年度 Then
                            Continue For
                        End If
                        IX = HYOU_SEARCH_FPD("SRTWK", i, "NENAS", keys)
                        '2018/01追加
                        NENAS(IX, 140) = IIf((Date.Parse(NENAS(IX, 0)).ToString("yyyyMMdd") >= "20180101"), Long.Parse(SRTWK(i, 13)).ToString("000000000000"), 0) 'N2A013
                        ' As with column 140, the amount is padded to 12 digits only when the
                        ' NENAS row's date is on or after 2018-01-01, and is 0 otherwise. IIf
                        ' evaluates both branches, so Long.Parse runs, and can throw, even for
                        ' earlier rows.
                        NENAS(IX, 141) = IIf((Date.Parse(NENAS(IX, 0)).ToString("yyyyMMdd") >= "20180101"), Long.Parse(SRTWK(i, 14)).ToString("000000000000"), 0) 'N2A014
                        NENAS(IX, 142) = IIf((Date.Parse(NENAS(IX, 0)).ToString("yyyyMMdd") >= "20180101"), Long.Parse(SRTWK(i, 15)).ToString("000000000000"), 0) 'N2A015
                    End If
                End If
            Next
        Catch ex As Exception
            ' Keeps the original exception as InnerException so its stack trace survives.
            Throw New Exception("DNAIS13 " + ex.Message, ex)
        End Try

        '終端
        DNAIS13 = True
    End Function
    ''' <summary>
    ''' The prefecture and insurer numbers are converted with CLng while the SQL is built, outside
    ''' the Try. A non-numeric value therefore throws without the DNAOS01 prefix.
    ''' </summary>
    Public Function DNAOS01(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim OCD As String = ""
        'SQL文生成

        strSQL = "select "
        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.N0A005 as tb1_N0A005"
        strSQL += ",tb1.N0A006 as tb1_N0A006"
        strSQL += ",tb1.N0A007 as tb1_N0A007"
        strSQL += ",tb1.N0A008 as tb1_N0A008"
        strSQL += ",tb1.N0A013 as tb1_N0A013"
        strSQL += ",tb1.N0A014 as tb1_N0A014"
        strSQL += ",tb1.N0A015 as tb1_N0A015"
        strSQL += ",tb1.TUKI As tb1_TUKI"
        strSQL += " from NENA0 as tb1 "

        ' An empty insurer number selects every insurer in the prefecture; otherwise only that HCD
        ' is read.
        If (gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "") Then
            ' Single quotes in the year bounds are doubled. The row must have an insurer-master
            ' entry and a report-master N_FPD of 1, and HCD 901 to 914 is excluded.
            strSQL += " where  tb1.NENDO between '" + Replace(g開始年度, "'", "''") + "' and '" + Replace(g終了年度, "'", "''") + "' " _
            + "  and   tb1.TCD=" + CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() _
            + " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
            + " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
            + " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"

        Else
            strSQL += " where  tb1.NENDO between '" + Replace(g開始年度, "'", "''") + "' and '" + Replace(g終了年度, "'", "''") + "' " _
            + "  and   tb1.TCD=" + CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() _
            + "   and   tb1.HCD=" + CLng(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() _
            + " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
            + " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
            + " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DNAOS01 = False
        Try
            'SQL実行
            dr = db.ExecuteSql2(strSQL, -1)
            ' No rows leaves DCNT and the arrays unchanged and still returns True.
            If dr.HasRows Then

                While dr.Read()

                    ' New Date(0) marks a null TUKI; the key selection below tests for it.
                    Dim conTUKI As Date = New Date(0)

                    If Not IsDBNull(dr.Item("tb1_TUKI")) Then
                        conTUKI = CDate(dr.Item("tb1_TUKI"))
                    End If
                    Dim conNENDO As Date = CDate(dr.Item("tb1_NENDO"))

                    ' A non-empty OLDHCD, other than "0", replaces the row's HCD in the record and
                    ' in keys4. The reinsurer digit and keys2 still use the row's own HCD.
                    Dim OLDHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr.Item("tb1_TCD") & " and " & "HCD=" & dr.Item("tb1_HCD"))

                    If OLDHCD = "0" Then
                        OLDHCD = ""
                    End If
                    Dim HCD As String = CStr(IIf(OLDHCD <> "", OLDHCD, dr.Item("tb1_HCD")))

                    ' DCNT grows by one per row, and every array is resized to match so that index
                    ' DCNT exists; keys0 is resized but never set here.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' The record is built by position: era digits, system code, TCD, HCD, form
                    ' name, type, pattern, today's date, a data class, and a reinsurer digit.
                    ' Because IIf evaluates both arguments, the DIV lookup and its CDbl run even
                    ' for HCD 0, 888 and 999.
                    OCD = ""
                    '序数
                    OCD += GetWareki(CStr(dr.Item("tb1_NENDO"))).Substring(5, 2)
                    'システムコード
                    OCD += "0000"
                    '保険者コード
                    OCD += Integer.Parse(CStr(dr.Item("tb1_TCD"))).ToString("00").ToString
                    ' TCD 7 with effective HCD 45 gives "07" then "045".
                    OCD += Integer.Parse(HCD).ToString("000").ToString
                    '帳票名称
                    OCD += "A "
                    '帳票種別
                    OCD += "01"
                    '作成パターン
                    OCD += "2"
                    '作成年月日
                    OCD += Date.Today.ToString("yyMMdd").ToString
                    'データ区分
                    OCD += "0000"
                    '再保険者コード
                    OCD &= IIf(dr.Item("tb1_HCD") = 0 Or dr.Item("tb1_HCD") = 888 Or dr.Item("tb1_HCD") = 999, "0", (CDbl(Refer("保険者マスタ", "DIV", "TCD=" & dr.Item("tb1_TCD") & " And " & "HCD" & "=" & dr.Item("tb1_HCD"))) + 0).ToString("0").ToString)
                    '予備項目
                    OCD += "             "
                    OCD += "             "
                    OCD += "        "
                    'データ項目（N0A005～N0A008、N0A013～N0A015）
                    OCD += "0000000000000"
                    OCD += "0000000000000"
                    OCD += "0000000000000"
                    ' Each amount below is 13 characters: "0" for zero or more, "-" for negative,
                    ' then the absolute value in 12 digits (-1234 gives "-000000001234").
                    ' N0A005–007 and N0A013–015 are filled only when NENDO is on or before
                    ' 2001-01-01; otherwise 13 zeros go in. N0A008 is always filled. A null amount
                    ' throws only where the amount is filled.
                    OCD += "0000000000000"
                    'N0A005
                    OCD &= If(conNENDO.ToString("yyyyMMdd") <= "20010101", IIf(dr.Item("tb1_N0A005") >= 0, "0" + Math.Abs(Decimal.Parse(CStr(dr.Item("tb1_N0A005")))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(CStr(dr.Item("tb1_N0A005")))).ToString("000000000000")), "0000000000000")
                    'N0A006
                    OCD &= If(conNENDO.ToString("yyyyMMdd") <= "20010101", IIf(dr.Item("tb1_N0A006") >= 0, "0" + Math.Abs(Decimal.Parse(CStr(dr.Item("tb1_N0A006")))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(CStr(dr.Item("tb1_N0A006")))).ToString("000000000000")), "0000000000000")
                    'N0A007
                    OCD &= If(conNENDO.ToString("yyyyMMdd") <= "20010101", IIf(dr.Item("tb1_N0A007") >= 0, "0" + Math.Abs(Decimal.Parse(CStr(dr.Item("tb1_N0A007")))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(CStr(dr.Item("tb1_N0A007")))).ToString("000000000000")), "0000000000000")
                    'N0A008
                    OCD &= IIf(dr.Item("tb1_N0A008") >= 0, "0" + Math.Abs(Decimal.Parse(CStr(dr.Item("tb1_N0A008")))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(CStr(dr.Item("tb1_N0A008")))).ToString("000000000000"))
                    ' Fields without source data are filled with 13 zeros so that later fields
                    ' keep their offsets.
                    OCD += "0000000000000"
                    'N0A009
                    OCD += "0000000000000"
                    OCD += "0000000000000"
                    OCD += "0000000000000"
                    'N0A013
                    OCD &= If(conNENDO.ToString("yyyyMMdd") <= "20010101", IIf(dr.Item("tb1_N0A013") >= 0, "0" + Math.Abs(Decimal.Parse(CStr(dr.Item("tb1_N0A013")))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(CStr(dr.Item("tb1_N0A013")))).ToString("000000000000")), "0000000000000")
                    'N0A014
                    OCD &= If(conNENDO.ToString("yyyyMMdd") <= "20010101", IIf(dr.Item("tb1_N0A014") >= 0, "0" + Math.Abs(Decimal.Parse(CStr(dr.Item("tb1_N0A014")))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(CStr(dr.Item("tb1_N0A014")))).ToString("000000000000")), "0000000000000")
                    'N0A015
                    OCD &= If(conNENDO.ToString("yyyyMMdd") <= "20010101", IIf(dr.Item("tb1_N0A015") >= 0, "0" + Math.Abs(Decimal.Parse(CStr(dr.Item("tb1_N0A015")))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(CStr(dr.Item("tb1_N0A015")))).ToString("000000000000")), "0000000000000")

                    ' A null TUKI takes the year from NENDO, so NENDO 1999-04-01 gives "1999".
                    If (conTUKI = New DateTime(0)) Then
                        keys1(DCNT) = conNENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = conTUKI.ToString("yyyy")
                    End If
                    ' The row's own HCD is mapped: 0 gives "111", 999 gives "112", 888 gives
                    ' "113", and any other value gives "211".
                    keys2(DCNT) = CStr(IIf(dr.Item("tb1_HCD") = 0, "111", IIf(dr.Item("tb1_HCD") = 999, "112", IIf(dr.Item("tb1_HCD") = 888, "113", "211"))))
                    keys3(DCNT) = Integer.Parse(CStr(dr.Item("tb1_TCD"))).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(HCD).ToString("000").ToString
                    keys5(DCNT) = "01"
                    ' The record is stored at the same index as its keys, which ties them
                    ' together.
                    ary(DCNT) = OCD

                End While
            End If
        Catch ex As Exception
            Throw New Exception("DNAOS01 " + ex.Message, ex)
        Finally
            ' Disposes the reader whether the loop ends normally or throws.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
        '終端
        DNAOS01 = True
    End Function

End Class
End Namespace
