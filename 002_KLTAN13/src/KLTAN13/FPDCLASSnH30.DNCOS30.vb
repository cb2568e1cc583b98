' Reads income and expenditure amounts for one prefecture, and optionally one insurer, by joining
' NENC04 with NENC02, and turns each row into a fixed-width text record for form code 30. Each
' record is appended to the class-level array ary. The arrays keys1 to keys5 get the year, name
' code, prefecture code, insurer code and form code at the same index. DCNT is the shared counter,
' so repeated calls extend these arrays rather than replace them. Each row also calls Refer
' against 保険者マスタ, once for a substitute old insurer number and, for most rows, again for the
' account code.
Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' 平成30年度収支報告書
    ''' </summary>
    Public Function DNCOS30(g開始年度 As String, g終了年度 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim DR As OdbcDataReader = Nothing
        Dim SQL As String = ""
        ' Holds the record for the current row; it is reset to empty at the start of every row.
        Dim cwk As String = ""

        'SQL文の設定
        SQL = "select "
        SQL &= " tb1.NENDO as tb1_NENDO"
        SQL &= ",tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"
        SQL &= ",tb1.N0C436 as tb1_N0C436"
        SQL &= ",tb1.N0C437 as tb1_N0C437"
        SQL &= ",tb2.N0C438 as tb2_N0C438"
        SQL &= ",tb2.N0C439 as tb2_N0C439"
        SQL &= ",tb2.N0C440 as tb2_N0C440"
        SQL &= ",tb2.N0C441 as tb2_N0C441"
        SQL &= ",tb2.N0C442 as tb2_N0C442"
        SQL &= ",tb2.N0C443 as tb2_N0C443"
        SQL &= ",tb2.N0C444 as tb2_N0C444"
        SQL &= ",tb2.N0C445 as tb2_N0C445"
        SQL &= ",tb2.N0C446 as tb2_N0C446"
        SQL &= ",tb2.N0C447 as tb2_N0C447"
        SQL &= ",tb2.N0C448 as tb2_N0C448"
        SQL &= ",tb2.N0C449 as tb2_N0C449"
        SQL &= ",tb2.N0C450 as tb2_N0C450"
        SQL &= ",tb1.TUKI As tb1_TUKI"

        SQL &= " from NENC04 as tb1 "
        ' The join pairs rows on prefecture, insurer and year together, so each result row carries
        ' the NENC04 amounts and the NENC02 amounts of the same insurer and year.
        SQL &= " inner join NENC02 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.NENDO =  tb2.NENDO"
        ' An empty insurer number selects every insurer in the prefecture; otherwise the extra HCD
        ' condition limits the rows to that one insurer. The other conditions are the same in both
        ' branches.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then '2019/12/17
            ' The years are compared as quoted text; doubling each single quote keeps a quote in
            ' the input from ending the literal.
            SQL &= " where " & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'"
            ' Val takes only the leading number of the text, so "07" becomes 7 and text with no
            ' leading digits becomes 0.
            SQL &= "   and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString
            ' A row is kept only when its insurer exists in 保険者マスタ and its 報告マスタ entry has N_FPD
            ' equal to 1.
            SQL &= " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            SQL &= " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD "
            SQL &= "  and   HCD=tb1.HCD)=1"
            ' Insurer codes 901 through 914 are always left out of the result.
            SQL &= " and  (tb1.HCD<>'901'"
            SQL &= " and tb1.HCD<>'902'"
            SQL &= " and tb1.HCD<>'903'"
            SQL &= " and tb1.HCD<>'904'"
            SQL &= " and tb1.HCD<>'905'"
            SQL &= " and tb1.HCD<>'906'"
            SQL &= " and tb1.HCD<>'907'"
            SQL &= " and tb1.HCD<>'908'"
            SQL &= " and tb1.HCD<>'909'"
            SQL &= " and tb1.HCD<>'910'"
            SQL &= " and tb1.HCD<>'911'"
            SQL &= " and tb1.HCD<>'912'"
            SQL &= " and tb1.HCD<>'913'"
            SQL &= " and tb1.HCD<>'914')"
        Else
            SQL &= " where " & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'"
            SQL &= "   and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString
            SQL &= "   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString
            SQL &= " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            SQL &= " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD "
            SQL &= "  and   HCD=tb1.HCD)=1"
            SQL &= " and  (tb1.HCD<>'901'"
            SQL &= " and tb1.HCD<>'902'"
            SQL &= " and tb1.HCD<>'903'"
            SQL &= " and tb1.HCD<>'904'"
            SQL &= " and tb1.HCD<>'905'"
            SQL &= " and tb1.HCD<>'906'"
            SQL &= " and tb1.HCD<>'907'"
            SQL &= " and tb1.HCD<>'908'"
            SQL &= " and tb1.HCD<>'909'"
            SQL &= " and tb1.HCD<>'910'"
            SQL &= " and tb1.HCD<>'911'"
            SQL &= " and tb1.HCD<>'912'"
            SQL &= " and tb1.HCD<>'913'"
            SQL &= " and tb1.HCD<>'914') "
        End If

        ' False is never returned: any error leaves through the rethrow below, and a normal finish
        ' sets True.
        DNCOS30 = False

        Try
            DR = db.ExecuteSql2(SQL, -1)

            If DR.HasRows Then
                While DR.Read
                    ' A DateTime set to Nothing holds the default date, and the year choice below
                    ' tests for that value.
                    Dim Tsuki As DateTime = Nothing
                    If Not IsDBNull(DR("tb1_TUKI")) Then
                        Tsuki = CType(DR("tb1_TUKI"), Date)
                    End If
                    Dim wNENDO As DateTime = CType(DR("tb1_NENDO"), Date)
                    ' When the master holds an old insurer number for this row, that number is
                    ' written to the record and to keys4 in place of the current HCD. A stored "0"
                    ' counts as no old number.
                    Dim TBLCHK As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & DR("tb1_TCD") & " and " & "HCD=" & DR("tb1_HCD"))
                    If TBLCHK = "0" Then TBLCHK = ""
                    Dim wHCD As String = IIf(TBLCHK <> "", TBLCHK, DR("tb1_HCD"))

                    ' The counter is raised before the resize, so the new row goes at index DCNT,
                    ' the new upper bound of every array.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    cwk = ""
                    ' Two characters are taken from position 5 of the era-year text for the
                    ' record's year field.
                    cwk &= GetWareki(DR("tb1_NENDO")).Substring(5, 2)
                    cwk &= "0000"                                       '基準月（99）固定
                    ' The prefecture is padded to two digits, so 1 becomes "01"; the insurer below
                    ' is padded to three, so 12 becomes "012".
                    cwk &= Integer.Parse(DR("tb1_TCD")).ToString("00").ToString             '都道府県番号
                    cwk &= Integer.Parse(wHCD).ToString("000").ToString            '保険者番号
                    cwk &= "C "                                         '空白
                    cwk &= "30"                                         '様式コード
                    cwk &= "2"                                          '保険・国保区分コード
                    cwk &= Date.Today.ToString("yyMMdd").ToString       '出力処理年月日
                    cwk &= "0000"                                       '空白
                    ' Insurer codes 0, 888 and 999 get account code "0" without a lookup; other
                    ' codes take DIV from 保険者マスタ, converted to a number and printed without
                    ' decimals.
                    cwk &= IIf(DR("tb1_HCD") = 0 Or DR("tb1_HCD") = 888 Or DR("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & DR("tb1_TCD") & " And " & "HCD" & "=" & DR("tb1_HCD")) + 0).ToString("0").ToString)      '会計コード
                    cwk &= "             "                              '空白
                    cwk &= "             "                              '空白
                    ' With a one-character account code, the header comes to 61 characters:
                    ' 2+4+2+3+2+2+1+6+4+1+13+13+8.
                    cwk &= "        "                                   '空白（セパレータ"CR LF"）
                    ' Each amount takes 13 characters: a sign character, "0" for zero or more and
                    ' "-" for less, then the absolute value padded to 12 digits. 1234 becomes
                    ' "0000000001234" and -1234 becomes "-000000001234". The fifteen amounts add
                    ' 195 characters, for 256 in all.
                    cwk &= IIf(DR("tb1_N0C436") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(DR("tb1_N0C436") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DR("tb1_N0C436") + 0)).ToString("000000000000")) '国庫補助金等収入(N0C0436)
                    cwk &= IIf(DR("tb1_N0C437") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(DR("tb1_N0C437") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DR("tb1_N0C437") + 0)).ToString("000000000000")) '都道府県負担金収入(N0C0437)
                    cwk &= IIf(DR("tb2_N0C438") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(DR("tb2_N0C438") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DR("tb2_N0C438") + 0)).ToString("000000000000")) '会費収入(N0C0438)
                    cwk &= IIf(DR("tb2_N0C439") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(DR("tb2_N0C439") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DR("tb2_N0C439") + 0)).ToString("000000000000")) '繰入金収入(N0C0439)
                    cwk &= IIf(DR("tb2_N0C440") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(DR("tb2_N0C440") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DR("tb2_N0C440") + 0)).ToString("000000000000")) '雑収入(N0C0440)
                    cwk &= IIf(DR("tb2_N0C441") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(DR("tb2_N0C441") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DR("tb2_N0C441") + 0)).ToString("000000000000")) '貸付金元金償還金(N0C0441)
                    cwk &= IIf(DR("tb2_N0C442") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(DR("tb2_N0C442") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DR("tb2_N0C442") + 0)).ToString("000000000000")) '還付金収入(N0C0442)
                    cwk &= IIf(DR("tb2_N0C443") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(DR("tb2_N0C443") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DR("tb2_N0C443") + 0)).ToString("000000000000")) '繰越金(N0C0443)
                    cwk &= IIf(DR("tb2_N0C444") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(DR("tb2_N0C444") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DR("tb2_N0C444") + 0)).ToString("000000000000")) '収入合計額(N0C0444)
                    cwk &= IIf(DR("tb2_N0C445") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(DR("tb2_N0C445") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DR("tb2_N0C445") + 0)).ToString("000000000000")) '事務費支出(N0C0445)
                    cwk &= IIf(DR("tb2_N0C446") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(DR("tb2_N0C446") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DR("tb2_N0C446") + 0)).ToString("000000000000")) '事業費支出(N0C0446)
                    cwk &= IIf(DR("tb2_N0C447") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(DR("tb2_N0C447") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DR("tb2_N0C447") + 0)).ToString("000000000000")) '諸費支出(N0C0447)
                    cwk &= IIf(DR("tb2_N0C448") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(DR("tb2_N0C448") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DR("tb2_N0C448") + 0)).ToString("000000000000")) '貸付金(N0C0448)
                    cwk &= IIf(DR("tb2_N0C449") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(DR("tb2_N0C449") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DR("tb2_N0C449") + 0)).ToString("000000000000")) '基金積立支出(N0C0449)
                    cwk &= IIf(DR("tb2_N0C450") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(DR("tb2_N0C450") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DR("tb2_N0C450") + 0)).ToString("000000000000")) '支出合計額(N0C0450)
                    If Tsuki = CType(Nothing, Date) Then
                        ' The year comes from TUKI when it was set, otherwise from NENDO. Both are
                        ' read from each row, so every row of this call gets its own row's year.
                        keys1(DCNT) = wNENDO.ToString("yyyy")           '計算式期をセット_年(平成31年作成)
                    Else
                        keys1(DCNT) = Tsuki.ToString("yyyy")           '計算式期をセット_年(平成31年作成)
                    End If

                    ' Insurer code 0 maps to "131", 999 to "132" and 888 to "133"; every other
                    ' code maps to "231".
                    keys2(DCNT) = IIf(DR("tb1_HCD") = 0, "131", IIf(DR("tb1_HCD") = 999, "132", IIf(DR("tb1_HCD") = 888, "133", "231"))) '計算式名称コード
                    ''2019/12/17
                    keys3(DCNT) = Integer.Parse(DR("tb1_TCD")).ToString("00").ToString  '都道府県コード
                    ' This uses the old insurer number when one was found, the same value as the
                    ' record's insurer field.
                    keys4(DCNT) = Integer.Parse(wHCD).ToString("000").ToString '保険者コード
                    ''ここまで
                    keys5(DCNT) = "30" '様式コード'2019/12/2

                    ' The record goes in at the same index as its keys, so ary and keys1 to keys5
                    ' stay aligned row for row.
                    ary(DCNT) = cwk
                End While
            End If
        Catch ex As Exception
            ' The original exception stays attached as the inner exception, and its message gets
            ' the method name in front.
            Throw New Exception("DNCOS30 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure, and also when the query returned
            ' no rows.
            If DR IsNot Nothing Then DR.Dispose()
        End Try

        ' This is reached after every row has been read, or at once when the query returned no
        ' rows.
        DNCOS30 = True
    End Function
End Class
End Namespace
