' Builds fixed-width text records of data type 36 from yearly NENF04 amounts and appends them,
' with their key parts, to arrays shared across the class. DNFOS36 builds one SQL query from the
' year range, the prefecture code and an optional insurer code, and runs it through db. For each
' row it reads two more values through Refer: the insurer's OLDHCD and the NENF05 N0F540 balance.
' It then raises the shared counter DCNT, grows ary and keys0 to keys5 to that index, and stores
' the record and its keys there. Records from successive calls therefore pile up in call order.
Option Strict Off
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    '' FPD 情報 ''''''''''''''''''''''''''''''''''''''''

    Function DNFOS36(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' Disposed in Finally, whether the loop ends normally or throws.
        Dim w_reader As OdbcDataReader = Nothing
        Dim w_sql As String = ""
        Dim s As String = ""
        ' Every column gets a tb1_ alias, and the loop below reads each value by that alias name,
        ' so renaming an alias here needs the same change in those reads.
        w_sql = "select "
        w_sql += " tb1.NENDO as tb1_NENDO" '年度
        w_sql += ",tb1.TCD as tb1_TCD" '都道府県コード
        w_sql += ",tb1.HCD as tb1_HCD" '保険者コード
        w_sql += ",tb1.N0F526 as tb1_N0F526" '一般分国庫負担額_医療給付費
        w_sql += ",tb1.N0F527 as tb1_N0F527" '一般分国庫負担額_保険料減免額等
        w_sql += ",tb1.N0F528 as tb1_N0F528" '一般分国庫負担額_高額医療費及び長期高額疾病医療費
        w_sql += ",tb1.N0F529 as tb1_N0F529" '一般分国庫負担額_療養費
        w_sql += ",tb1.N0F530 as tb1_N0F530" '一般分国庫負担額_介護納付金
        w_sql += ",tb1.N0F531 as tb1_N0F531" '一般分国庫負担額_後期高齢者支援金等
        w_sql += ",tb1.N0F532 as tb1_N0F532" '一般分国庫負担額_出産育児一時金
        w_sql += ",tb1.N0F533 as tb1_N0F533" '一般分国庫負担額_葬祭費
        w_sql += ",tb1.N0F534 as tb1_N0F534" '一般分国庫負担額_高額介護合算療養費等
        w_sql += ",tb1.N0F535 as tb1_N0F535" '一般分計_医療給付費
        w_sql += ",tb1.N0F536 as tb1_N0F536" '一般分計_保険料減免額等
        w_sql += ",tb1.N0F537 as tb1_N0F537" '一般分計_高額医療費及び長期高額疾病医療費
        w_sql += ",tb1.N0F538 as tb1_N0F538" '一般分計_療養費
        w_sql += ",tb1.N0F539 as tb1_N0F539" '一般分計_介護納付金
        w_sql += ",tb1.TUKI As tb1_TUKI"
        w_sql += " from NENF04 as tb1 "

        ' An empty insurer code selects every insurer of the prefecture; otherwise only that
        ' insurer is selected. Both branches keep only rows whose insurer exists in 保険者マスタ for the
        ' same prefecture, whose 報告マスタ N_FPD is 1, and whose HCD is not one of 901 to 914. Year
        ' bounds are quoted, with single quotes doubled. Codes go through CLng, so a non-numeric
        ' code throws here, before the Try, without the DNFOS36 prefix.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            w_sql += " where " _
                    & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                    & "  and  " _
                    & " tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString _
                    & " and " _
                    & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " _
                    & " tb1.HCD and TCD=tb1.TCD) " _
                    & " and  " _
                    & " (select N_FPD from 報告マスタ where TCD=tb1.TCD" _
                    & " " _
                    & "  and  HCD=tb1.HCD)=1 and " _
                    & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' " _
                    & "and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' " _
                    & "and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' " _
                    & "and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' " _
                    & "and tb1.HCD<>'913' and tb1.HCD<>'914')"

        Else
            ' Same filter as the branch above, plus an exact insurer match. CLng drops leading
            ' zeros, so "012" is sent as 12.
            w_sql += " where " _
                    & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                    & "  and  " _
                    & " tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString _
                    & "  and  " _
                    & " tb1.HCD=" & CLng(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString _
                    & " and " _
                    & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " _
                    & " tb1.HCD and TCD=tb1.TCD) " _
                    & " and  " _
                    & " (select N_FPD from 報告マスタ where TCD=tb1.TCD" _
                    & " " _
                    & "  and  HCD=tb1.HCD)=1 and " _
                    & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' " _
                    & "and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' " _
                    & "and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' " _
                    & "and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' " _
                    & "and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If

        ' A normal return is always True, even when no rows match, because any failure leaves
        ' through the rethrow in Catch.
        DNFOS36 = False
        Try
            w_reader = db.ExecuteSql2(w_sql, -1)
            ' With no rows the loop is skipped, and DCNT and the shared arrays keep their earlier
            ' contents.
            If w_reader.HasRows Then
                While w_reader.Read()
                    Dim w_timw As Date = New Date
                    If Not IsDBNull(w_reader("tb1_TUKI")) Then w_timw = w_reader("tb1_TUKI")
                    ' NENDO is converted to Date implicitly under Option Strict Off; a value that
                    ' cannot convert throws and is rethrown with the DNFOS36 prefix.
                    Dim w_nendo As Date = w_reader("tb1_NENDO")
                    ' When OLDHCD is set for this prefecture and insurer, it replaces HCD in the
                    ' record's insurer field and in keys4. keys2, the municipal field and the
                    ' NENF05 lookup still use the row's own HCD.
                    Dim w_ws As String = Refer("保険者マスタ", _
                             "OLDHCD", "TCD=" & w_reader("tb1_TCD") & " and " & "HCD=" & w_reader("tb1_HCD"))
                    ' An OLDHCD of "0" counts as no old code, so the current HCD is kept.
                    If w_ws = "0" Then
                        w_ws = ""
                    End If
                    Dim w_HCD As String = IIf(w_ws <> "", w_ws, w_reader("tb1_HCD"))


                    '' 貸借の差額.
                    Dim w_Zaisyaku As String = Refer("NENF05", "N0F540", _
                                "NENDO='" & w_reader("tb1_NENDO") & "'" _
                                    & " And " & "TCD" & "=" & w_reader("tb1_TCD") _
                                    & " And " & "HCD" & "=" & w_reader("tb1_HCD")) + 0


                    '' 2016 04 更新処理数.

                    DCNT += 1
                    ' DCNT has just been incremented, so this row's record and keys go at index
                    ' DCNT. ReDim Preserve keeps every earlier entry and grows all seven arrays to
                    ' the same upper bound.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ''１レコード目
                    s = ""

                    'レコード番号
                    s += GetWareki(w_reader("tb1_NENDO")).Substring(5, 2)
                    s += "0000"

                    'スパン番号
                    s += Integer.Parse(w_reader("tb1_TCD")).ToString("00").ToString
                    ' Uses w_HCD, so a mapped old insurer code appears here. Integer.Parse needs a
                    ' numeric code, and the format pads it to three digits, for example 12 becomes
                    ' "012".
                    s += Integer.Parse(w_HCD).ToString("000").ToString
                    ' Together with the preceding fields this fixes the first 13 characters: 2
                    ' year, 4 zeros, 2 prefecture, 3 insurer and 2 for "F ".
                    s += "F "

                    'データ種別番号
                    s += "36"
                    s += "2"

                    '提出年月日
                    s += Date.Today.ToString("yyMMdd").ToString
                    s += "0000"

                    '市町村コード
                    s &= IIf(w_reader("tb1_HCD") = 0 Or w_reader("tb1_HCD") = 888 Or w_reader("tb1_HCD") = 999, "0", (Refer("保険者マスタ", _
                             "DIV", "TCD=" & w_reader("tb1_TCD") _
                             & " And " & "HCD" & "=" & w_reader("tb1_HCD")) + 0).ToString("0").ToString)

                    'レセプト件数
                    s += "             "

                    '外レセ
                    s += "             "

                    '調整額
                    s += "        "


                    '----一般分----
                    '医療給付費 国庫負担金額
                    s &= IIf(w_reader("tb1_N0F526") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(w_reader("tb1_N0F526") + 0)).ToString("000000000000"), _
                             "-" & Math.Abs(Decimal.Parse(w_reader("tb1_N0F526") + 0)).ToString("000000000000"))

                    '保険料減免額等国庫負担額
                    s &= IIf(w_reader("tb1_N0F527") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(w_reader("tb1_N0F527") + 0)).ToString("000000000000"), _
                             "-" & Math.Abs(Decimal.Parse(w_reader("tb1_N0F527") + 0)).ToString("000000000000"))

                    '高額医療費及び長期高額疾病医療費
                    s &= IIf(w_reader("tb1_N0F528") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(w_reader("tb1_N0F528") + 0)).ToString("000000000000"), _
                             "-" & Math.Abs(Decimal.Parse(w_reader("tb1_N0F528") + 0)).ToString("000000000000"))
                    '療養費
                    s &= IIf(w_reader("tb1_N0F529") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(w_reader("tb1_N0F529") + 0)).ToString("000000000000"), _
                             "-" & Math.Abs(Decimal.Parse(w_reader("tb1_N0F529") + 0)).ToString("000000000000"))
                    '介護納付金
                    s &= IIf(w_reader("tb1_N0F530") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(w_reader("tb1_N0F530") + 0)).ToString("000000000000"), _
                             "-" & Math.Abs(Decimal.Parse(w_reader("tb1_N0F530") + 0)).ToString("000000000000"))
                    '後期高齢者支援金
                    s &= IIf(w_reader("tb1_N0F531") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(w_reader("tb1_N0F531") + 0)).ToString("000000000000"), _
                             "-" & Math.Abs(Decimal.Parse(w_reader("tb1_N0F531") + 0)).ToString("000000000000"))
                    '出産育児一時金
                    s &= IIf(w_reader("tb1_N0F532") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(w_reader("tb1_N0F532") + 0)).ToString("000000000000"), _
                             "-" & Math.Abs(Decimal.Parse(w_reader("tb1_N0F532") + 0)).ToString("000000000000"))
                    '葬祭費
                    s &= IIf(w_reader("tb1_N0F533") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(w_reader("tb1_N0F533") + 0)).ToString("000000000000"), _
                             "-" & Math.Abs(Decimal.Parse(w_reader("tb1_N0F533") + 0)).ToString("000000000000"))
                    '高額介護合算療養費等拠出金負担額（一般分）
                    s &= IIf(w_reader("tb1_N0F534") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(w_reader("tb1_N0F534") + 0)).ToString("000000000000"), _
                             "-" & Math.Abs(Decimal.Parse(w_reader("tb1_N0F534") + 0)).ToString("000000000000"))
                    '一般分計
                    '医療給付費
                    s &= IIf(w_reader("tb1_N0F535") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(w_reader("tb1_N0F535") + 0)).ToString("000000000000"), _
                             "-" & Math.Abs(Decimal.Parse(w_reader("tb1_N0F535") + 0)).ToString("000000000000"))

                    '保険料減免額等
                    s &= IIf(w_reader("tb1_N0F536") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(w_reader("tb1_N0F536") + 0)).ToString("000000000000"), _
                             "-" & Math.Abs(Decimal.Parse(w_reader("tb1_N0F536") + 0)).ToString("000000000000"))

                    '高額医療費及び長期高額疾病医療費
                    s &= IIf(w_reader("tb1_N0F537") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(w_reader("tb1_N0F537") + 0)).ToString("000000000000"), _
                             "-" & Math.Abs(Decimal.Parse(w_reader("tb1_N0F537") + 0)).ToString("000000000000"))
                    '療養費
                    s &= IIf(w_reader("tb1_N0F538") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(w_reader("tb1_N0F538") + 0)).ToString("000000000000"), _
                             "-" & Math.Abs(Decimal.Parse(w_reader("tb1_N0F538") + 0)).ToString("000000000000"))
                    '介護納付金
                    s &= IIf(w_reader("tb1_N0F539") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(w_reader("tb1_N0F539") + 0)).ToString("000000000000"), _
                             "-" & Math.Abs(Decimal.Parse(w_reader("tb1_N0F539") + 0)).ToString("000000000000"))
                    '貸借の差額
                    s &= IIf(w_Zaisyaku + 0 >= 0, "0" & Math.Abs(Decimal.Parse(w_Zaisyaku + 0)).ToString("000000000000"), _
                             "-" & Math.Abs(Decimal.Parse(w_Zaisyaku + 0)).ToString("000000000000"))

                    ' A Date equal to New Date means TUKI was null, and then the fiscal year
                    ' supplies keys1. Both dates are read from each row, so every record of
                    ' one call gets its own row's keys1.
                    If w_timw = New Date Then
                        keys1(DCNT) = w_nendo.ToString("yyyy")
                    Else
                        keys1(DCNT) = w_timw.ToString("yyyy")
                    End If
                    ' HCD 0 maps to "161", 999 to "162", 888 to "163" and any other insurer to
                    ' "261". The test uses the row's HCD, not the mapped w_HCD.
                    keys2(DCNT) = IIf(w_reader("tb1_HCD") = 0, "161", IIf(w_reader("tb1_HCD") = 999, "162", IIf(w_reader("tb1_HCD") = 888, "163", "261")))
                    ' Same two-digit prefecture text as the record's own field, so keys and record
                    ' agree.
                    keys3(DCNT) = Integer.Parse(w_reader("tb1_TCD")).ToString("00").ToString
                    ' Same three-digit insurer text as the record, including any OLDHCD mapping.
                    keys4(DCNT) = Integer.Parse(w_HCD).ToString("000").ToString
                    ' Data type number, the same "36" written into the record.
                    keys5(DCNT) = "36"
                    ' The record is stored last, at the same index as its keys, so one index
                    ' always holds one record's full set.
                    ary(DCNT) = s
                End While
            End If
        Catch ex As Exception
            ' Wraps any error from the query, the lookups or the formatting, keeping the original
            ' as InnerException. Entries from earlier rows stay in the arrays. A row that fails
            ' after DCNT was raised leaves a slot whose entries are unset.
            Throw New Exception("DNFOS36 " & ex.Message, ex)
        Finally
            ' Runs on both the normal and the exception path, so the reader is released even when
            ' the error is rethrown.
            If w_reader IsNot Nothing Then w_reader.Dispose()
        End Try
        ' Reached only when the Try completes without an exception.
        DNFOS36 = True

    End Function
End Class
End Namespace
