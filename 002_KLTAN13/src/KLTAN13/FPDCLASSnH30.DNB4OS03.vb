' Reads yearly NENB4 rows for one prefecture code, and optionally one insurer code, and turns each
' row into a fixed-width text record with a matching set of keys. DNB4OS03 builds the query,
' passing numeric parameters through DNB4OS03ToSqlNumber. For every returned row it then appends
' the record to the shared array ary and its keys to the keys arrays, all at the shared index
' DCNT. The arrays grow with ReDim Preserve and DCNT is only incremented here, so repeated calls
' add to the rows gathered by earlier calls rather than replacing them.
Imports System.Data.Odbc

Namespace KLTAN13
    Partial Public Class FPDCLASSnH30

        ''' <summary>
        ''' Returns True once every matching row has been appended, including when no row matches. A
        ''' failure in the query or in formatting any row reaches the caller only as an exception.
        ''' </summary>
        Function DNB4OS03(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean         '国健費
            Dim Rs As OdbcDataReader = Nothing
            Dim SQL As String = ""
            Dim sWk As String = ""

            '年月集計       ※決算年で締めた月別分のデータが存在する場合は決算年度の件数・点数・日数・診療費も加える

            SQL = "select "
            SQL = SQL & " tb1.NENDO as tb1_NENDO"
            SQL = SQL & ",tb1.TCD as tb1_TCD"
            SQL = SQL & ",tb1.HCD as tb1_HCD"
            SQL = SQL & ",tb1.N0Q031 as tb1_N0Q031"
            SQL = SQL & ",tb1.N0Q032 as tb1_N0Q032"
            SQL = SQL & ",tb1.N0Q033 as tb1_N0Q033"
            SQL = SQL & ",tb1.N0Q034 as tb1_N0Q034"
            SQL = SQL & ",tb1.N0Q035 as tb1_N0Q035"
            SQL = SQL & ",tb1.N0Q036 as tb1_N0Q036"
            SQL = SQL & ",tb1.N0Q037 as tb1_N0Q037"
            SQL = SQL & ",tb1.N0Q038 as tb1_N0Q038"
            SQL = SQL & ",tb1.N0Q039 as tb1_N0Q039"
            SQL = SQL & ",tb1.N0Q040 as tb1_N0Q040"
            SQL = SQL & ",tb1.N0Q041 as tb1_N0Q041"
            SQL = SQL & ",tb1.N0Q042 as tb1_N0Q042"
            SQL = SQL & ",tb1.N0Q043 as tb1_N0Q043"
            SQL = SQL & ",tb1.N0Q044 as tb1_N0Q044"
            SQL = SQL & ",tb1.N0Q045 as tb1_N0Q045"
            SQL = SQL & ",tb1.TUKI As tb1_TUKI"
            SQL = SQL & " from NENB4 as tb1 "
            ' In VB a Nothing string also equals "", so an omitted insurer code selects every
            ' eligible insurer in the prefecture.
            If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
                ' Year bounds are compared as quoted strings with single quotes doubled. TCD goes
                ' in unquoted after being reduced to its digits. Rows must also exist in 保険者マスタ,
                ' have N_FPD = 1 in 報告マスタ and have an HCD outside the listed string codes.
                SQL = SQL & " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " & _
                      "  and   tb1.TCD=" & DNB4OS03ToSqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " " & _
                      "and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                      " " & _
                      "and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " & _
                      "and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
            Else
                ' Same filter as the branch above, narrowed to the one insurer whose digits-only
                ' code is given.
                SQL = SQL & " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " & _
                      "  and   tb1.TCD=" & DNB4OS03ToSqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " " & _
                      "  and   tb1.HCD=" & DNB4OS03ToSqlNumber(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & " " & _
                      "and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                      " " & _
                      "and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " & _
                      "and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
            End If

            DNB4OS03 = False
            Try
                ' The reader is disposed in the Finally block whichever way the Try is left.
                Rs = db.ExecuteSql2(SQL, -1)
                If Rs.HasRows = True Then
                    While Rs.Read

                        Dim wYMD As Date = New Date
                        If IsDBNull(Rs("tb1_TUKI")) = False Then
                            wYMD = Rs("tb1_TUKI")
                        End If
                        ' NENDO must convert to Date here; it supplies the keys1 year when TUKI is
                        ' NULL.
                        Dim nendo As Date = Rs("tb1_NENDO")    '★H28.1課応急処置

                        '保険者で編集
                        Dim wHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & Rs("tb1_TCD") & " and " & "HCD=" & Rs("tb1_HCD"))
                        ' An OLDHCD of "0" is treated as having no old code.
                        If wHCD = "0" Then
                            wHCD = ""
                        End If
                        ' The record and keys4 use the old code when one exists, for example
                        ' OLDHCD "123" gives "123", otherwise the row's HCD. The DIV lookup below
                        ' still uses the current HCD.
                        Dim sHCD As String = IIf(wHCD <> "", wHCD, Rs("tb1_HCD"))

                        '旧データ削除キー
                        DCNT = DCNT + 1
                        ReDim Preserve ary(DCNT)
                        ReDim Preserve keys0(DCNT)
                        ReDim Preserve keys1(DCNT)
                        ReDim Preserve keys2(DCNT)
                        ReDim Preserve keys3(DCNT)
                        ReDim Preserve keys4(DCNT)
                        ReDim Preserve keys5(DCNT)

                        sWk = ""
                        ' Takes the two characters at position 5 of the GetWareki result for
                        ' NENDO.
                        sWk = sWk & GetWareki(Rs("tb1_NENDO")).Substring(5, 2)      '⑥提供年月

                        sWk = sWk & "0000"                                          '⑦提供月日
                        ' TCD is padded to two digits (5 becomes "05") and the insurer code to
                        ' three (42 becomes "042").
                        sWk = sWk & Integer.Parse(Rs("tb1_TCD")).ToString("00").ToString           '⑧構成
                        sWk = sWk & Integer.Parse(sHCD).ToString("000").ToString                   '⑨⑩

                        sWk = sWk & "B4"                                'レコード種別
                        sWk = sWk & "03"                                'データ種別
                        sWk = sWk & "2"                                 'レコード番号

                        ' The run date is embedded, so output from the same data differs on
                        ' different days.
                        sWk = sWk & Date.Today.ToString("yyMMdd").ToString()
                        sWk = sWk & "0000"

                        ' HCD 0, 888 or 999 writes "0"; any other HCD writes its DIV from 保険者マスタ
                        ' rounded to a whole number. IIf evaluates both arguments, so the DIV
                        ' lookup and CDbl run even when "0" is chosen.
                        sWk = sWk & IIf(Rs("tb1_HCD") = 0 Or Rs("tb1_HCD") = 888 Or Rs("tb1_HCD") = 999, "0", CDbl(Refer("保険者マスタ", "DIV", "TCD=" & Rs("tb1_TCD") & " And " & "HCD" & "=" & Rs("tb1_HCD")) + 0).ToString("0").ToString)

                        ' Three blank fields of 13, 13 and 8 characters keep the later amounts at
                        ' fixed positions.
                        sWk = sWk & "             "     '⑳       介護分父項目（金額）
                        sWk = sWk & "             "     '       (順次読み替えてください)
                        sWk = sWk & "        "     '       (順次読み替えてください)
                        ' Each amount is a sign character, "0" or "-", followed by its absolute
                        ' value in 12 zero-padded digits. For example -1234 gives "-000000001234"
                        ' and 5678 gives "0000000005678". The format rounds away fractions, and a
                        ' value of 10^12 or more prints extra digits and lengthens the record.
                        sWk = sWk & IIf(Rs("tb1_N0Q031") >= 0, "0" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0Q031"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0Q031"))).ToString("000000000000"))     '28.5費用総額（入院）
                        sWk = sWk & IIf(Rs("tb1_N0Q032") >= 0, "0" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0Q032"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0Q032"))).ToString("000000000000"))     '28.6費用総額（入院外）
                        sWk = sWk & IIf(Rs("tb1_N0Q033") >= 0, "0" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0Q033"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0Q033"))).ToString("000000000000"))     '28.7費用総額（歯科）
                        sWk = sWk & IIf(Rs("tb1_N0Q034") >= 0, "0" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0Q034"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0Q034"))).ToString("000000000000"))     '28.8全計　費用総額
                        sWk = sWk & IIf(Rs("tb1_N0Q035") >= 0, "0" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0Q035"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0Q035"))).ToString("000000000000"))     '28.9給付額（入院）
                        sWk = sWk & IIf(Rs("tb1_N0Q036") >= 0, "0" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0Q036"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0Q036"))).ToString("000000000000"))     '28.10給付額（入院外）
                        sWk = sWk & IIf(Rs("tb1_N0Q037") >= 0, "0" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0Q037"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0Q037"))).ToString("000000000000"))     '28.11給付額（歯科）
                        sWk = sWk & IIf(Rs("tb1_N0Q038") >= 0, "0" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0Q038"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0Q038"))).ToString("000000000000"))     '28.12全計　給付額
                        sWk = sWk & IIf(Rs("tb1_N0Q039") >= 0, "0" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0Q039"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0Q039"))).ToString("000000000000"))     '28.13一部負担金（入院）
                        sWk = sWk & IIf(Rs("tb1_N0Q040") >= 0, "0" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0Q040"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0Q040"))).ToString("000000000000"))     '28.14一部負担金（入院外）
                        sWk = sWk & IIf(Rs("tb1_N0Q041") >= 0, "0" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0Q041"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0Q041"))).ToString("000000000000"))     '28.15一部負担金（歯科）
                        sWk = sWk & IIf(Rs("tb1_N0Q042") >= 0, "0" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0Q042"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0Q042"))).ToString("000000000000"))     '28.16全計　一部負担金
                        sWk = sWk & IIf(Rs("tb1_N0Q043") >= 0, "0" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0Q043"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0Q043"))).ToString("000000000000"))     '28.17保険者負担（入院）
                        sWk = sWk & IIf(Rs("tb1_N0Q044") >= 0, "0" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0Q044"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0Q044"))).ToString("000000000000"))     '28.18保険者負担（入院外）
                        sWk = sWk & IIf(Rs("tb1_N0Q045") >= 0, "0" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0Q045"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(Rs("tb1_N0Q045"))).ToString("000000000000"))     '28.19保険者負担（歯科）

                        ' wYMD and nendo are read from each row, so every row gets its own
                        ' keys1 year. A NULL TUKI leaves wYMD at the Date default, and the year
                        ' then comes from NENDO.
                        keys1(DCNT) = If(wYMD = #12:00:00 AM#, nendo.ToString("yyyy"), wYMD.ToString("yyyy"))

                        ' keys2 and keys5 are constants for every row. keys5 matches the data type
                        ' "03" written into the record.
                        keys2(DCNT) = "224"
                        ' keys3 and keys4 use the same padding as the record's TCD and insurer
                        ' fields, so keys and record agree.
                        keys3(DCNT) = Integer.Parse(Rs("tb1_TCD")).ToString("00").ToString
                        keys4(DCNT) = Integer.Parse(sHCD).ToString("000").ToString
                        keys5(DCNT) = "03"

                        ary(DCNT) = sWk

                    End While
                End If

                ' Jumping out of the Try still runs Finally before the result is set.
                GoTo RTN
            Catch ex As Exception
                ' The original exception is kept as the inner exception, and its message is
                ' prefixed with the method name.
                Throw New Exception("DNB4OS03 " + ex.Message, ex)
            Finally
                If Rs IsNot Nothing Then Rs.Dispose()
            End Try
RTN:
            DNB4OS03 = True
        End Function

        ''' <summary>
        ''' Keeps only the digit characters, so " 13 " gives "13" and "1a2" gives "12". Nothing
        ''' stays Nothing, and a string with no digits gives "".
        ''' </summary>
        Private Shared Function DNB4OS03ToSqlNumber(ByVal value As String) As String
            If value Is Nothing Then Return Nothing
            Return New String(value.Where(Function(c) Char.IsDigit(c)).ToArray())
        End Function

    End Class
End Namespace
