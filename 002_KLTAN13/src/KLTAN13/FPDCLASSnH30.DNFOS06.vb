' Builds fixed-width report records for form 06 from NENF0 rows and appends them, with their sort
' keys, to arrays the class shares across calls. DNFOS06 builds one SQL query filtered by a year
' range, a prefecture code and optionally one insurer code, then reads each row. For each row it
' swaps in the insurer's OLDHCD when the insurer master has one, and formats header fields, a
' division digit and fifteen signed amount columns into one string. Each row increments the shared
' counter DCNT and grows ary and keys0 through keys5 together, so entries at the same index belong
' to the same row.
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    Public Function DNFOS06(g開始年度 As String, g終了年度 As String _
    , gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String _
    , gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim r As System.Data.Odbc.OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim ss1 As String = ""

        sql = "select "
        sql += " tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.N0F076 as tb1_N0F076"
        sql += ",tb1.N0F077 as tb1_N0F077"
        sql += ",tb1.N0F078 as tb1_N0F078"
        sql += ",tb1.N0F079 as tb1_N0F079"
        sql += ",tb1.N0F080 as tb1_N0F080"
        sql += ",tb1.N0F081 as tb1_N0F081"
        sql += ",tb1.N0F082 as tb1_N0F082"
        sql += ",tb1.N0F083 as tb1_N0F083"
        sql += ",tb1.N0F084 as tb1_N0F084"
        sql += ",tb1.N0F085 as tb1_N0F085"
        sql += ",tb1.N0F086 as tb1_N0F086"
        sql += ",tb1.N0F087 as tb1_N0F087"
        sql += ",tb1.N0F088 as tb1_N0F088"
        sql += ",tb1.N0F089 as tb1_N0F089"
        sql += ",tb1.N0F090 as tb1_N0F090"
        sql += ",tb1.TUKI As tb1_TUKI"
        sql += " from NENF0 as tb1 "
        ' An empty insurer code selects every insurer of the prefecture; otherwise an HCD filter
        ' is added. Both branches keep only rows whose TCD/HCD pair exists in the insurer master
        ' and whose report master N_FPD is 1, and they drop HCD 901 through 914. Quotes in the
        ' year bounds are doubled. The codes go through Integer.Parse, which throws on non-numeric
        ' input before the Try below, so that error is not prefixed with the method name.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql += " where " _
                & " tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' and '" & g終了年度.Replace("'", "''") & "' " _
                & "  and  " _
                & " tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " " _
                & "and  " _
                & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " _
                & " tb1.HCD and TCD=tb1.TCD) " _
                & " and  " _
                & " (select N_FPD from 報告マスタ where TCD=tb1.TCD " _
                & "  and  " _
                & " HCD=tb1.HCD)=1" _
                & " and " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905'" _
                & " and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910'" _
                & " and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            sql += " where " _
                & " tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' and '" & g終了年度.Replace("'", "''") & "' " _
                & "  and  " _
                & " tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " " _
                & "  and  " _
                & " tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & " " _
                & "and  " _
                & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " _
                & " tb1.HCD and TCD=tb1.TCD) " _
                & " and  " _
                & " (select N_FPD from 報告マスタ where TCD=tb1.TCD " _
                & "  and  " _
                & " HCD=tb1.HCD)=1" _
                & " and " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905'" _
                & " and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910'" _
                & " and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' The result becomes True only after the loop, and the Catch always rethrows, so a normal
        ' return always yields True.
        DNFOS06 = False

        Try

            r = db.ExecuteSql2(sql, -1)

            If r.HasRows Then
                Do While r.Read

                    ' A new Date equals Nothing, so a null TUKI leaves exactly the value that the
                    ' year-key choice below tests for.
                    Dim temp_YYYYMM As Date = New Date
                    If IsDBNull(r("tb1_TUKI")) = False Then
                        temp_YYYYMM = r("tb1_TUKI")
                    End If

                    ' NENDO is read as a Date; it drives the era characters of the header and the
                    ' 2-14 cutoff.
                    Dim ADATE As Date = r("tb1_NENDO")

                    ' An OLDHCD result of "0" counts as no old code, so HCD_WK2 falls back to the
                    ' row's own HCD. The chosen code goes into both the record and keys4.
                    Dim HCD_WK As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & r("tb1_TCD") & " and " & "HCD=" & r("tb1_HCD"))
                    If HCD_WK = "0" Then HCD_WK = ""

                    Dim HCD_WK2 As String = IIf(HCD_WK <> "", HCD_WK, r("tb1_HCD"))

                    ' DCNT persists across calls. It is incremented before the arrays are resized
                    ' to DCNT+1 elements, so the new row's slot exists at index DCNT in every
                    ' parallel array.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)    '保険者（都道府県コード)
                    ReDim Preserve keys1(DCNT)    '保険者（報告年度）
                    ReDim Preserve keys2(DCNT)    '保険者（報告区分）
                    ReDim Preserve keys3(DCNT)    '保険者（都道府県コード)
                    ReDim Preserve keys4(DCNT)    '保険者（保険者コード)
                    ReDim Preserve keys5(DCNT)    '保険者（帳票番号)
                    ' Header layout: characters 5-6 of the GetWareki result, 0000, a two-digit
                    ' prefecture, a three-digit insurer, "F ", form 06, kind 2, the date, then
                    ' 0000. For TCD 13 and insurer code 5 the code part reads 13005.
                    ss1 = ""
                    ss1 += GetWareki(r("tb1_NENDO")).Substring(5, 2)
                    ss1 += "0000"
                    ss1 += Integer.Parse(r("tb1_TCD")).ToString("00").ToString
                    ss1 += Integer.Parse(HCD_WK2).ToString("000").ToString
                    ss1 += "F "
                    ss1 += "06"    '帳票番号
                    ss1 += "2"     '報告種別
                    ' The run date is used, not the data year, so the same data produces a
                    ' different record on another day.
                    ss1 += Date.Today.ToString("yyMMdd").ToString    '報告年月（西暦年下２桁を含む6桁）
                    ss1 += "0000"
                    ' Insurer codes 0, 888 and 999 get division 0 without a lookup. Any other code
                    ' reads DIV from the insurer master, and adding 0 makes the result numeric so
                    ' it can be formatted with pattern 0.
                    ss1 += IIf(r("tb1_HCD") = 0 Or r("tb1_HCD") = 888 Or r("tb1_HCD") = 999, "0" _
                             , (Refer("保険者マスタ", "DIV", "TCD=" & r("tb1_TCD") & " And " _
                                           & "HCD" & "=" & r("tb1_HCD")) + 0).ToString("0").ToString)    '事務センター区分

                    ' These fixed blanks of 13, 13 and 8 spaces keep the amount columns at their
                    ' expected offsets.
                    ss1 += "             "                  '円グラフ５―１
                    ss1 += "             "                  '円グラフ５―２
                    ss1 += "        "                       '（予備）

                    ' Each amount takes 13 characters: a sign character, 0 for zero or positive
                    ' and - for negative, then the absolute value padded to 12 digits. For example
                    ' -1234 becomes -000000001234 and 56 becomes 0000000000056.
                    ss1 += IIf(r("tb1_N0F076") >= 0, "0" & Math.Abs(Decimal.Parse(r("tb1_N0F076"))).ToString("000000000000") _
                        , "-" & Math.Abs(Decimal.Parse(r("tb1_N0F076"))).ToString("000000000000"))          '2-1
                    ss1 += IIf(r("tb1_N0F077") >= 0, "0" & Math.Abs(Decimal.Parse(r("tb1_N0F077"))).ToString("000000000000") _
                        , "-" & Math.Abs(Decimal.Parse(r("tb1_N0F077"))).ToString("000000000000"))          '2-2
                    ss1 += IIf(r("tb1_N0F078") >= 0, "0" & Math.Abs(Decimal.Parse(r("tb1_N0F078"))).ToString("000000000000") _
                        , "-" & Math.Abs(Decimal.Parse(r("tb1_N0F078"))).ToString("000000000000"))          '2-3
                    ss1 += IIf(r("tb1_N0F079") >= 0, "0" & Math.Abs(Decimal.Parse(r("tb1_N0F079"))).ToString("000000000000") _
                        , "-" & Math.Abs(Decimal.Parse(r("tb1_N0F079"))).ToString("000000000000"))          '2-4
                    ss1 += IIf(r("tb1_N0F080") >= 0, "0" & Math.Abs(Decimal.Parse(r("tb1_N0F080"))).ToString("000000000000") _
                        , "-" & Math.Abs(Decimal.Parse(r("tb1_N0F080"))).ToString("000000000000"))          '2-5
                    ss1 += IIf(r("tb1_N0F081") >= 0, "0" & Math.Abs(Decimal.Parse(r("tb1_N0F081"))).ToString("000000000000") _
                        , "-" & Math.Abs(Decimal.Parse(r("tb1_N0F081"))).ToString("000000000000"))          '2-6
                    ss1 += IIf(r("tb1_N0F082") >= 0, "0" & Math.Abs(Decimal.Parse(r("tb1_N0F082"))).ToString("000000000000") _
                        , "-" & Math.Abs(Decimal.Parse(r("tb1_N0F082"))).ToString("000000000000"))          '2-7
                    ss1 += IIf(r("tb1_N0F083") >= 0, "0" & Math.Abs(Decimal.Parse(r("tb1_N0F083"))).ToString("000000000000") _
                        , "-" & Math.Abs(Decimal.Parse(r("tb1_N0F083"))).ToString("000000000000"))          '2-8
                    ss1 += IIf(r("tb1_N0F084") >= 0, "0" & Math.Abs(Decimal.Parse(r("tb1_N0F084"))).ToString("000000000000") _
                        , "-" & Math.Abs(Decimal.Parse(r("tb1_N0F084"))).ToString("000000000000"))          '2-9
                    ss1 += IIf(r("tb1_N0F085") >= 0, "0" & Math.Abs(Decimal.Parse(r("tb1_N0F085"))).ToString("000000000000") _
                        , "-" & Math.Abs(Decimal.Parse(r("tb1_N0F085"))).ToString("000000000000"))          '2-10
                    ss1 += IIf(r("tb1_N0F086") >= 0, "0" & Math.Abs(Decimal.Parse(r("tb1_N0F086"))).ToString("000000000000") _
                        , "-" & Math.Abs(Decimal.Parse(r("tb1_N0F086"))).ToString("000000000000"))          '2-11
                    ss1 += IIf(r("tb1_N0F087") >= 0, "0" & Math.Abs(Decimal.Parse(r("tb1_N0F087"))).ToString("000000000000") _
                        , "-" & Math.Abs(Decimal.Parse(r("tb1_N0F087"))).ToString("000000000000"))          '2-12
                    ss1 += IIf(r("tb1_N0F088") >= 0, "0" & Math.Abs(Decimal.Parse(r("tb1_N0F088"))).ToString("000000000000") _
                        , "-" & Math.Abs(Decimal.Parse(r("tb1_N0F088"))).ToString("000000000000"))          '2-13
                    ' Column 2-14 is filled only for fiscal years up to 2001-01-01. The
                    ' fixed-width yyyyMMdd strings compare in date order. Later years get thirteen
                    ' zeros so the field keeps its width, and N0F089 is then not read, so it must
                    ' be a valid number only for the earlier years.
                    ss1 += If(ADATE.ToString("yyyyMMdd") <= "20010101",
                               IIf(r("tb1_N0F089") >= 0, "0" & Math.Abs(Decimal.Parse(r("tb1_N0F089"))).ToString("000000000000") _
                        , "-" & Math.Abs(Decimal.Parse(r("tb1_N0F089"))).ToString("000000000000")), "0000000000000") '2-14（H13年度まで）
                    ' Column 2-15 is written for every year, unlike the year-limited 2-14 above.
                    ss1 += IIf(r("tb1_N0F090") >= 0, "0" & Math.Abs(Decimal.Parse(r("tb1_N0F090"))).ToString("000000000000") _
                        , "-" & Math.Abs(Decimal.Parse(r("tb1_N0F090"))).ToString("000000000000"))          '2-15

                    ' The report-year key comes from TUKI when present and from NENDO otherwise;
                    ' for a TUKI of 2005-03-01 the key is 2005.
                    If temp_YYYYMM = Nothing Then
                        keys1(DCNT) = ADATE.ToString("yyyy")     '保険者（報告年度）
                    Else
                        keys1(DCNT) = temp_YYYYMM.ToString("yyyy")     '保険者（報告年度）
                    End If

                    ' Report category: insurer 0 maps to 161, 999 to 162, 888 to 163, and any
                    ' other code to 261.
                    keys2(DCNT) = IIf(r("tb1_HCD") = 0, "161", IIf(r("tb1_HCD") = 999, "162", IIf(r("tb1_HCD") = 888, "163", "261"))) '保険者（報告区分）
                    keys3(DCNT) = Integer.Parse(r("tb1_TCD")).ToString("00").ToString   '保険者（都道府県コード)
                    keys4(DCNT) = Integer.Parse(HCD_WK2).ToString("000").ToString  '保険者（保険者コード)
                    keys5(DCNT) = "06"                                           '保険者（帳票番号)
                    ' The record is stored last, at the same index as its keys.
                    ary(DCNT) = ss1

                Loop

            End If

        Catch ex As Exception
            ' Any failure while reading or formatting is rethrown with the method name prefixed
            ' and the original kept as inner exception. Rows already appended before the failure
            ' stay in the shared arrays, and DCNT stays advanced.
            Throw New Exception("DNFOS06 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure, including when no rows were
            ' returned.
            If r IsNot Nothing Then r.Dispose()
        End Try

        DNFOS06 = True

    End Function


End Class
End Namespace
