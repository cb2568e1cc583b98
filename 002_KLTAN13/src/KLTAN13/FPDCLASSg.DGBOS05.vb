' Reads monthly figures from GETUB0 for one prefecture code over a range of year-months and turns
' each row into a fixed-width text record. An empty insurer argument takes all insurers; any other
' value narrows the query to one insurer. The query keeps only insurers that appear in 保険者マスタ and
' whose 報告マスタ G_FPD flag is 1, and it drops HCD 901 to 914. Each row's record is appended to ary,
' and its sort keys to keys1–keys5, at index DCNT. DCNT is incremented before each write and never
' reset here, so repeated calls add to earlier results. Refer lookups supply the old insurer code
' and the DIV column.
Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' The method returns no data. It grows the shared arrays as a side effect, and the Boolean
    ''' only reports that the method finished.
    ''' </summary>
    Public Function DGBOS05(ByVal g開始年月 As String, ByVal g終了年月 As String,
                           ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim sSql As String = ""
        Dim RedBuff As String = ""

        ' Every column gets a tb1_ alias, and the reader loop fetches each value by that alias
        ' name.
        sSql = "select "
        sSql += " tb1.NENDO as tb1_NENDO"
        sSql += ",tb1.TUKI as tb1_TUKI"
        sSql += ",tb1.TCD as tb1_TCD"
        sSql += ",tb1.HCD as tb1_HCD"
        sSql += ",tb1.GYB5_1 as tb1_GYB5_1"
        sSql += ",tb1.GYB5_2 as tb1_GYB5_2"
        sSql += ",tb1.G0B061 as tb1_G0B061"
        sSql += ",tb1.G0B062 as tb1_G0B062"
        sSql += ",tb1.G0B063 as tb1_G0B063"
        sSql += ",tb1.G0B064 as tb1_G0B064"
        sSql += ",tb1.G0B065 as tb1_G0B065"
        sSql += ",tb1.G0B066 as tb1_G0B066"
        sSql += ",tb1.G0B067 as tb1_G0B067"
        sSql += ",tb1.G0B068 as tb1_G0B068"
        sSql += ",tb1.G0B069 as tb1_G0B069"
        sSql += ",tb1.G0B070 as tb1_G0B070"
        sSql += ",tb1.G0B071 as tb1_G0B071"
        sSql += ",tb1.G0B072 as tb1_G0B072"
        sSql += ",tb1.G0B073 as tb1_G0B073"
        sSql += ",tb1.G0B074 as tb1_G0B074"
        sSql += ",tb1.G0B075 as tb1_G0B075"
        sSql += " from GETUB0 as tb1 "

        ' Both branches apply the same master-table checks and the same 901–914 exclusion. The
        ' second branch also fixes HCD.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then '全員
            ' Single quotes in the month bounds are doubled before quoting. The prefecture code is
            ' cut down to its digit characters and inserted unquoted, so "13a" becomes 13. BETWEEN
            ' includes both ends.
            sSql += " where " &
                    " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " &
                    "  and " &
                    "  tb1.TCD=" & New String(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString.Where(AddressOf Char.IsDigit).ToArray()) & " " &
                    "and " &
                    "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                    " and " &
                    "  (select G_FPD from 報告マスタ where " &
                    " TCD=tb1.TCD " &
                    "  and " &
                    "  HCD=tb1.HCD)=1 " &
                    "and " &
                    " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and " &
                    "tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and " &
                    "tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and " &
                    "tb1.HCD<>'913' and tb1.HCD<>'914')"

        Else  '個別
            ' The insurer code is stripped to its digits and inserted unquoted, in the same way as
            ' the prefecture code.
            sSql += " where " &
                     " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' " &
                     "and '" & Replace(g終了年月, "'", "''") & "' " &
                     "  and " &
                     "  tb1.TCD=" & New String(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString.Where(AddressOf Char.IsDigit).ToArray()) & " " &
                     "  and " &
                     "  tb1.HCD=" & New String(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString.Where(AddressOf Char.IsDigit).ToArray()) & " " &
                     "and " &
                     "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                     " and " &
                     "  (select G_FPD from 報告マスタ where " &
                     " TCD=tb1.TCD " &
                     "  and " &
                     "  HCD=tb1.HCD)=1 " &
                     "and " &
                     " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and " &
                     "tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and " &
                     "tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and " &
                     "tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If

        Dim ret = False

        Try
            'SQL文の実行
            dr = db.ExecuteSql2(sSql)

            If (dr.HasRows()) Then

                Do While dr.Read() = True


                    ' wNen comes from TUKI and wTuki from NENDO. keys1 and keys2 depend on this
                    ' crossing.
                    Dim wNen As Date = dr("tb1_TUKI")
                    Dim wTuki As Date = dr("tb1_NENDO")

                    ' If Refer returns "0", the row has no old code, and HCD_mae falls back to the
                    ' row's own HCD.
                    Dim wOLDHCD As String

                    'OLDHCD項目変換用
                    wOLDHCD = Refer("保険者マスタ", "OLDHCD",
                                    "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))

                    If wOLDHCD = "0" Then
                        wOLDHCD = ""
                    End If

                    Dim HCD_mae As String
                    HCD_mae = IIf(wOLDHCD <> "", wOLDHCD, dr("tb1_HCD"))
                    ' ReDim Preserve grows ary and every key array to the new DCNT and keeps
                    ' earlier entries, so each record lands one slot after the previous one. keys0
                    ' is resized here but not assigned.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    RedBuff = ""
                    ' The header is built in this order: two characters from position 5 of
                    ' GetWareki(NENDO), then four from position 5 of GetWarekiYM(TUKI), then TCD
                    ' padded to two digits and the effective insurer code padded to three. For TCD
                    ' 7 and HCD_mae 45 the codes read "07045". Then come the literals "B ", "05"
                    ' and "1", and finally today's date as yyMMdd.
                    RedBuff &= GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    RedBuff &= GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4)
                    RedBuff &= Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    RedBuff &= Integer.Parse(HCD_mae).ToString("000").ToString
                    RedBuff &= "B "
                    RedBuff &= "05"
                    RedBuff &= "1"
                    RedBuff &= Date.Today.ToString("yyMMdd").ToString

                    'ｷｰ項目用にも生成
                    RedBuff &= GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4)

                    ' Insurer codes from "001" to "887" take the DIV value from 保険者マスタ. Any other
                    ' code, such as 888 or 999, gets a single space.
                    RedBuff &= IIf((dr("tb1_HCD") >= "001" And dr("tb1_HCD") <= "887"),
                                  Refer("保険者マスタ",
                                        "DIV",
                                        "TCD=" & dr("tb1_TCD") & " and " & "HCD" &
                                        "=" & dr("tb1_HCD")), " ")
                    ' Each amount becomes a 13-character field: a sign character ("0" for zero or
                    ' positive, "-" for negative), then the absolute value padded to 12 digits.
                    ' For example, -1234 gives "-000000001234" and 56 gives "0000000000056". The
                    ' format rounds away any fraction.
                    RedBuff &= IIf(dr("tb1_GYB5_1") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_GYB5_1"))).ToString("000000000000").ToString,
                                   "-" & Math.Abs(Decimal.Parse(dr("tb1_GYB5_1"))).ToString("000000000000").ToString)
                    RedBuff &= IIf(dr("tb1_GYB5_2") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_GYB5_2"))).ToString("000000000000").ToString,
                                   "-" & Math.Abs(Decimal.Parse(dr("tb1_GYB5_2"))).ToString("000000000000").ToString)

                    ' Eight spaces separate the two GYB5 amounts from the fifteen G0B061–G0B075
                    ' amounts, which follow in column order.
                    RedBuff &= "        "
                    RedBuff &= IIf(dr("tb1_G0B061") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B061"))).ToString("000000000000").ToString,
                                   "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B061"))).ToString("000000000000").ToString)
                    RedBuff &= IIf(dr("tb1_G0B062") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B062"))).ToString("000000000000").ToString,
                                   "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B062"))).ToString("000000000000").ToString)
                    RedBuff &= IIf(dr("tb1_G0B063") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B063"))).ToString("000000000000").ToString,
                                   "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B063"))).ToString("000000000000").ToString)
                    RedBuff &= IIf(dr("tb1_G0B064") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B064"))).ToString("000000000000").ToString,
                                   "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B064"))).ToString("000000000000").ToString)
                    RedBuff &= IIf(dr("tb1_G0B065") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B065"))).ToString("000000000000").ToString,
                                   "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B065"))).ToString("000000000000").ToString)
                    RedBuff &= IIf(dr("tb1_G0B066") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B066"))).ToString("000000000000").ToString,
                                   "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B066"))).ToString("000000000000").ToString)
                    RedBuff &= IIf(dr("tb1_G0B067") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B067"))).ToString("000000000000").ToString,
                                   "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B067"))).ToString("000000000000").ToString)
                    RedBuff &= IIf(dr("tb1_G0B068") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B068"))).ToString("000000000000").ToString,
                                   "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B068"))).ToString("000000000000").ToString)
                    RedBuff &= IIf(dr("tb1_G0B069") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B069"))).ToString("000000000000").ToString,
                                   "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B069"))).ToString("000000000000").ToString)
                    RedBuff &= IIf(dr("tb1_G0B070") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B070"))).ToString("000000000000").ToString,
                                   "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B070"))).ToString("000000000000").ToString)
                    RedBuff &= IIf(dr("tb1_G0B071") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B071"))).ToString("000000000000").ToString,
                                   "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B071"))).ToString("000000000000").ToString)
                    RedBuff &= IIf(dr("tb1_G0B072") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B072"))).ToString("000000000000").ToString,
                                   "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B072"))).ToString("000000000000").ToString)
                    RedBuff &= IIf(dr("tb1_G0B073") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B073"))).ToString("000000000000").ToString,
                                   "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B073"))).ToString("000000000000").ToString)
                    RedBuff &= IIf(dr("tb1_G0B074") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B074"))).ToString("000000000000").ToString,
                                   "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B074"))).ToString("000000000000").ToString)
                    RedBuff &= IIf(dr("tb1_G0B075") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B075"))).ToString("000000000000").ToString,
                                   "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B075"))).ToString("000000000000").ToString)

                    ' keys1 receives the four-digit year of wNen, which is the TUKI value.
                    If IsDBNull(wNen) Then
                        keys1(DCNT) = wTuki.ToString("yyyy")
                    Else
                        keys1(DCNT) = wNen.ToString("yyyy")
                    End If
                    ' The prefix is "1" when the TUKI month is 04 or 05 and the NENDO year differs
                    ' from the TUKI year; otherwise it is "2". The suffix is "B1" for HCD 0, "B2"
                    ' for 999, "B3" for 888, and "B4" for any other code. For example, a TUKI in
                    ' month 05 with a different NENDO year and HCD 888 gives "1B3".
                    keys2(DCNT) = IIf((wNen.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or
                                              wNen.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And
                                              wTuki.ToString("yyyyMMdd").ToString.Substring(0, 4) <> wNen.ToString("yyyyMMdd").ToString.Substring(0, 4),
             IIf(dr("tb1_HCD") = 0, "1B1", IIf(dr("tb1_HCD") = 999, "1B2", IIf(dr("tb1_HCD") = 888, "1B3", "1B4"))),
             IIf(dr("tb1_HCD") = 0, "2B1", IIf(dr("tb1_HCD") = 999, "2B2", IIf(dr("tb1_HCD") = 888, "2B3", "2B4"))))
                    ' keys3 and keys4 repeat the padded codes from the record header, so keys4
                    ' holds the old insurer code whenever one exists.
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(HCD_mae).ToString("000").ToString
                    keys5(DCNT) = "05"


                    ' The record is stored at the same index as its keys, which keeps ary and
                    ' keys1–keys5 aligned.
                    ary(DCNT) = RedBuff

                Loop
            End If

            ' True is also returned when no rows matched, and in that case DCNT is left unchanged.
            Return True
        Catch ex As System.Exception
            ' Any failure, including a parse error on a single row, is rethrown with the method
            ' name as a prefix and the original exception as its inner exception. Rows appended
            ' before the failure stay in the arrays.
            Throw New Exception("DGBOS05 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        Return ret

    End Function

End Class
End Namespace
