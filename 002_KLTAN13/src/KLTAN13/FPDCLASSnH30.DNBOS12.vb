' Builds one fixed-width text record per NENB0 row for a fiscal-year range and one prefecture
' code, optionally narrowed to one insurer code. Each record goes into the class's shared arrays
' ary and keys0–keys5, at the index held in DCNT. The query keeps only rows whose insurer exists
' in 保険者マスタ, whose 報告マスタ N_FPD equals 1, and whose HCD is not 901–914. For each row, the function
' looks up an old insurer number, assembles the record from codes, today's date, a division digit
' and eleven signed amounts, then stores grouping keys beside it.
Imports KLTAN13.APPENV
Imports System.Text.RegularExpressions
Imports KLTAN13.FUNCTION1
Imports System.Data.Odbc
Imports System.Web.UI.WebControls

Namespace KLTAN13
Partial Public Class FPDCLASSnH30


    '十二ファイルの作成 
    Public Function DNBOS12(ByVal g開始年度 As String, ByVal g終了年度 As String,
                             ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String
                             ) As Boolean
        Dim DR As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim strWk As String = ""
        ' Each column gets a tb1_ alias because the reader loop below reads the values by those
        ' alias names.
        strSQL = "select "
        strSQL &= " tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.N0B170 as tb1_N0B170"
        strSQL &= ",tb1.N0B171 as tb1_N0B171"
        strSQL &= ",tb1.N0B172 as tb1_N0B172"
        strSQL &= ",tb1.N0B173 as tb1_N0B173"
        strSQL &= ",tb1.N0B174 as tb1_N0B174"
        strSQL &= ",tb1.N0B175 as tb1_N0B175"
        strSQL &= ",tb1.N0B176 as tb1_N0B176"
        strSQL &= ",tb1.N0B177 as tb1_N0B177"
        strSQL &= ",tb1.N0B178 as tb1_N0B178"
        strSQL &= ",tb1.N0B179 as tb1_N0B179"
        strSQL &= ",tb1.N0B180 as tb1_N0B180"
        strSQL &= ",tb1.TUKI As tb1_TUKI"
        strSQL &= " from NENB0 as tb1 "
        ' An empty insurer code selects every qualifying insurer in the prefecture. Otherwise the
        ' other branch adds an HCD equality filter.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Year bounds are quoted with apostrophes doubled. The prefecture code is stripped of
            ' every non-digit character and inserted unquoted, so "13a" becomes 13.
            strSQL &= " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                & "  and " _
                & "  tb1.TCD=" & Regex.Replace(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString(), "[^0-9]", "") & " and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " " _
                & "  and  " _
                & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                & "  and  " _
                & "  HCD=tb1.HCD)=1" _
                & " and " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Same filters as the all-insurers branch, plus HCD equal to the digits-only insurer
            ' code.
            strSQL &= " where " _
               & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
               & "  and " _
               & "  tb1.TCD=" & Regex.Replace(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString(), "[^0-9]", "") & " " _
               & "  and " _
               & "  tb1.HCD=" & Regex.Replace(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString(), "[^0-9]", "") & " and " _
               & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
               & " " _
               & "  and  " _
               & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
               & "  and  " _
               & "  HCD=tb1.HCD)=1" _
               & " and " _
               & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' The initial False is overwritten by the Return True at the end. Failures surface as
        ' exceptions, not as a False result.
        DNBOS12 = False
        Try
            'Query実行
            DR = db.ExecuteSql2(strSQL, -1)
            If DR.HasRows Then
                Do Until DR.Read = False
                    ' A new Date equals Date.MinValue. That value stays in wT when TUKI is null
                    ' and is checked when keys1 is chosen.
                    Dim wT As Date = New Date
                    If Not IsDBNull(DR.Item("tb1_TUKI")) Then
                        wT = DR.Item("tb1_TUKI")
                    End If

                    Dim wNendo As Date = DR.Item("tb1_NENDO")

                    ' An OLDHCD of "0" is treated as no old number, so the current HCD is used
                    ' instead.
                    Dim 保険者マスタの旧保険者番号 As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & DR.Item("tb1_TCD") & " and " & "HCD=" & DR.Item("tb1_HCD"))
                    If 保険者マスタの旧保険者番号 = "0" Then
                        保険者マスタの旧保険者番号 = ""
                    End If
                    ' For example, OLDHCD "45" gives 保険者番号 "45", and OLDHCD "0" falls back to
                    ' tb1_HCD.
                    Dim 保険者番号 As String = IIf(保険者マスタの旧保険者番号 <> "", 保険者マスタの旧保険者番号, DR.Item("tb1_HCD"))
                    ' DCNT is incremented first, so this record's index is the new DCNT. ReDim
                    ' Preserve grows all seven arrays to DCNT+1 elements and keeps earlier
                    ' records, so the arrays stay aligned by index.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    strWk = ""
                    ' Takes the two characters at positions 5 and 6 of GetWareki's result for this
                    ' fiscal-year value.
                    strWk &= GetWareki(DR.Item("tb1_NENDO")).Substring(5, 2)
                    strWk &= "0000"
                    ' Prefecture code padded to two digits (5 gives "05"), then insurer number
                    ' padded to three digits (7 gives "007").
                    strWk &= Integer.Parse(DR.Item("tb1_TCD")).ToString("00").ToString
                    strWk &= Integer.Parse(保険者番号).ToString("000").ToString
                    strWk &= "B "
                    strWk &= "12"
                    strWk &= "2"
                    ' Today's date as yyMMdd, so the same data produces different records on
                    ' different days.
                    strWk &= Date.Today.ToString("yyMMdd").ToString
                    strWk &= "0000"
                    ' HCD 0, 888 or 999 writes "0"; other insurers write 保険者マスタ DIV as a number.
                    ' IIf evaluates both branches, so the Refer lookup and numeric conversion run
                    ' for every row.
                    strWk &= IIf(DR.Item("tb1_HCD") = 0 Or DR.Item("tb1_HCD") = 888 Or DR.Item("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & DR.Item("tb1_TCD") & " And " & "HCD" & "=" & DR.Item("tb1_HCD")) + 0).ToString("0").ToString)
                    ' Fixed-width blank and zero filler fields keep the later amounts at fixed
                    ' offsets.
                    strWk &= "             "       '共同処理支払基金掛金XXXXXXXXXXXXX
                    strWk &= "             "       '共同処理国保連合会掛金XXXXXXXXXXXXX
                    strWk &= "        "            '共同処理支払基金月XXXXXXXX
                    strWk &= "0000000000000"        '共同処理支払基金月XXXXXXXXXXXXX
                    strWk &= "0000000000000"        '共同処理支払基金月XXXXXXXXXXXXX
                    strWk &= "0000000000000"        '共同処理支払基金月XXXXXXXXXXXXX
                    strWk &= "0000000000000"        '共同処理支払基金月XXXXXXXXXXXXX

                    ' The dates are compared as yyyyMMdd strings, so only fiscal years dated on or
                    ' before 20010101 output N0B170–N0B173; later years get thirteen zeros. Each
                    ' amount is a sign character plus a 12-digit rounded magnitude: 1234 gives
                    ' "0000000001234" and -1234 gives "-000000001234".
                    strWk &= If(wNendo.ToString("yyyyMMdd") <= "20010101", IIf(DR.Item("tb1_N0B170") >= 0, "0" & Math.Abs(Decimal.Parse(DR.Item("tb1_N0B170"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DR.Item("tb1_N0B170"))).ToString("000000000000")), "0000000000000")
                    strWk &= If(wNendo.ToString("yyyyMMdd") <= "20010101", IIf(DR.Item("tb1_N0B171") >= 0, "0" & Math.Abs(Decimal.Parse(DR.Item("tb1_N0B171"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DR.Item("tb1_N0B171"))).ToString("000000000000")), "0000000000000")
                    strWk &= If(wNendo.ToString("yyyyMMdd") <= "20010101", IIf(DR.Item("tb1_N0B172") >= 0, "0" & Math.Abs(Decimal.Parse(DR.Item("tb1_N0B172"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DR.Item("tb1_N0B172"))).ToString("000000000000")), "0000000000000")
                    strWk &= If(wNendo.ToString("yyyyMMdd") <= "20010101", IIf(DR.Item("tb1_N0B173") >= 0, "0" & Math.Abs(Decimal.Parse(DR.Item("tb1_N0B173"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DR.Item("tb1_N0B173"))).ToString("000000000000")), "0000000000000")

                    ' N0B174–N0B177 are written in the same signed 13-character form for every
                    ' year.
                    strWk &= IIf(DR.Item("tb1_N0B174") >= 0, "0" & Math.Abs(Decimal.Parse(DR.Item("tb1_N0B174"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DR.Item("tb1_N0B174"))).ToString("000000000000"))
                    strWk &= IIf(DR.Item("tb1_N0B175") >= 0, "0" & Math.Abs(Decimal.Parse(DR.Item("tb1_N0B175"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DR.Item("tb1_N0B175"))).ToString("000000000000"))
                    strWk &= IIf(DR.Item("tb1_N0B176") >= 0, "0" & Math.Abs(Decimal.Parse(DR.Item("tb1_N0B176"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DR.Item("tb1_N0B176"))).ToString("000000000000"))
                    strWk &= IIf(DR.Item("tb1_N0B177") >= 0, "0" & Math.Abs(Decimal.Parse(DR.Item("tb1_N0B177"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DR.Item("tb1_N0B177"))).ToString("000000000000"))

                    ' N0B178 follows the same year cutoff as N0B170–N0B173. N0B179 and N0B180
                    ' below are written unconditionally.
                    strWk &= If(wNendo.ToString("yyyyMMdd") <= "20010101", IIf(DR.Item("tb1_N0B178") >= 0, "0" & Math.Abs(Decimal.Parse(DR.Item("tb1_N0B178"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DR.Item("tb1_N0B178"))).ToString("000000000000")), "0000000000000")
                    strWk &= IIf(DR.Item("tb1_N0B179") >= 0, "0" & Math.Abs(Decimal.Parse(DR.Item("tb1_N0B179"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DR.Item("tb1_N0B179"))).ToString("000000000000"))
                    strWk &= IIf(DR.Item("tb1_N0B180") >= 0, "0" & Math.Abs(Decimal.Parse(DR.Item("tb1_N0B180"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DR.Item("tb1_N0B180"))).ToString("000000000000"))

                    ' keys1 takes its year from TUKI when present, otherwise from NENDO.
                    If wT = Date.MinValue Then
                        keys1(DCNT) = wNendo.ToString("yyyy") '年度(西暦)
                    Else
                        keys1(DCNT) = wT.ToString("yyyy") '年度(西暦)
                    End If
                    ' Maps HCD 0 to "121", 999 to "122", 888 to "123", and every other insurer to
                    ' "221".
                    keys2(DCNT) = IIf(DR.Item("tb1_HCD") = 0, "121", IIf(DR.Item("tb1_HCD") = 999, "122", IIf(DR.Item("tb1_HCD") = 888, "123", "221"))) '保険者
                    keys3(DCNT) = Integer.Parse(DR.Item("tb1_TCD")).ToString("00").ToString
                    ' Uses the same padded insurer number as the record body, so keys4 reflects
                    ' OLDHCD when one exists.
                    keys4(DCNT) = Integer.Parse(保険者番号).ToString("000").ToString
                    keys5(DCNT) = "12"
                    ' The finished record shares index DCNT with keys1–keys5.
                    ary(DCNT) = strWk
                Loop
            End If
        Catch ex As Exception
            ' Prefixes the message with the function name and keeps the original exception as the
            ' inner exception.
            Throw New Exception("DNBOS12 " + ex.Message, ex)
        Finally
            ' The reader is disposed on success and on failure.
            If DR IsNot Nothing Then DR.Dispose()
        End Try
        ' Also reached when the query returns no rows; in that case DCNT and the arrays are
        ' unchanged.
        Return True
    End Function

End Class
End Namespace
