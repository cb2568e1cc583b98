' Reads rows of NENB0 for one prefecture, and optionally one insurer, and turns each row into a
' fixed-width text record stored in the class-level array ary. The parallel arrays keys1 to keys5
' are filled at the same index. DCNT is shared state that this method never resets, so its rows
' follow whatever the arrays already hold. Refer supplies the OLDHCD replacement insurer number
' and the DIV code from 保険者マスタ. The function returns True after all rows are appended, or throws
' with its name prefixed to the message.
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    '保険者情報

    '生保帳票
    Public Function DNBOS11(g開始年度 As String, g終了年度 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim DR As System.Data.Odbc.OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim WNG As String = ""

        'データレコード
        SQL = "select "
        ' The tb1_ aliases are the names DR(...) reads below, so renaming a column means changing
        ' both places.
        SQL += " tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.N0B151 as tb1_N0B151"
        SQL += ",tb1.N0B152 as tb1_N0B152"
        SQL += ",tb1.N0B153 as tb1_N0B153"
        SQL += ",tb1.N0B154 as tb1_N0B154"
        SQL += ",tb1.N0B155 as tb1_N0B155"
        SQL += ",tb1.N0B156 as tb1_N0B156"
        SQL += ",tb1.N0B157 as tb1_N0B157"
        SQL += ",tb1.N0B158 as tb1_N0B158"
        SQL += ",tb1.N0B159 as tb1_N0B159"
        SQL += ",tb1.N0B160 as tb1_N0B160"
        SQL += ",tb1.N0B161 as tb1_N0B161"
        SQL += ",tb1.N0B162 as tb1_N0B162"
        SQL += ",tb1.N0B163 as tb1_N0B163"
        SQL += ",tb1.TUKI As tb1_TUKI"
        SQL += " from NENB0 as tb1 "
        ' An empty insurer number selects every qualifying insurer in the prefecture, and the Else
        ' branch adds an HCD match. Both branches require a 保険者マスタ row, N_FPD = 1 in 報告マスタ, and
        ' HCD outside 901 to 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Apostrophes in the year bounds are doubled inside the quoted literals. The
            ' prefecture passes through Val, so a non-numeric value becomes 0 and filters on TCD=0
            ' instead of failing.
            SQL += " where " _
                 & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                 & "  and " _
                 & " tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " and " _
                 & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                 & " and " _
                 & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
                 & " and " _
                 & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' The insurer number is also converted by Val, so "012" is written as HCD=12.
            SQL += " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                & "  and " _
                & " tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "  " _
                & " and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString _
                & " and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and " _
                & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
                & " and " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If


        ' The Catch always rethrows, so callers get either True or an exception, never this False.
        DNBOS11 = False

        Try
            DR = db.ExecuteSql2(SQL, -1)

            '取得データをカーソルにセットする
            If DR.HasRows = True Then

                Do While DR.Read
                    ' Nothing gives a DateTime its default value, so a null TUKI leaves GUKBJBI at
                    ' that default, which the keys1 choice further down tests.
                    Dim GUKBJBI As DateTime = Nothing
                    If IsDBNull(DR("tb1_TUKI")) = False Then
                        GUKBJBI = DR("tb1_TUKI")
                    End If

                    Dim W_NENNDO As DateTime = DR("tb1_NENDO")

                    Dim 旧提出先保険者番号 As String
                    旧提出先保険者番号 = Refer("保険者マスタ", "OLDHCD", "TCD=" & DR("tb1_TCD") & " and " & "HCD=" & DR("tb1_HCD"))
                    ' OLDHCD "0" counts as no old number.
                    If 旧提出先保険者番号 = "0" Then
                        旧提出先保険者番号 = ""
                    End If


                    Dim tmp_HCD As String
                    ' When set, the old number replaces HCD in the record's insurer field and in
                    ' keys4. The DIV lookup and keys2 still use the current HCD.
                    tmp_HCD = IIf(旧提出先保険者番号 <> "", 旧提出先保険者番号, DR("tb1_HCD"))

                    ' DCNT is incremented before the ReDim, so the new row lands at index DCNT in
                    ' all seven arrays. keys0 is resized but not assigned here.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)


                    WNG = ""
                    ' Takes the two characters at offset 5 of GetWareki's result.
                    WNG += GetWareki(DR("tb1_NENDO")).Substring(5, 2)     '提出年度

                    WNG += "0000"     '提出年度

                    ' For example, TCD 3 becomes "03". Integer.Parse throws on a non-numeric
                    ' value, so tmp_HCD and therefore OLDHCD must be numeric.
                    WNG += Integer.Parse(DR("tb1_TCD")).ToString("00").ToString     '都道府県番号

                    WNG += Integer.Parse(tmp_HCD).ToString("000").ToString     '保険者番号

                    WNG += "B "     '様式コード(A)
                    WNG += "11"     '様式コード(A)
                    WNG += "2"     '様式コード(A)


                    ' The run date is written, so rerunning the same data yields a different
                    ' record.
                    WNG += Date.Today.ToString("yyMMdd").ToString     '作成年月日

                    WNG += "0000"     '処理年月

                    ' IIf evaluates both branches, so the DIV lookup runs even for HCD 0, 888 and
                    ' 999, and its result is then discarded. Adding 0 makes the value numeric, and
                    ' format "0" writes it without decimals.
                    WNG += IIf(DR("tb1_HCD") = 0 Or DR("tb1_HCD") = 888 Or DR("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & DR("tb1_TCD") & " And " & "HCD" & "=" & DR("tb1_HCD")) + 0).ToString("0").ToString)     '統合コード

                    WNG += "             "     '空欄（４）(68-80)

                    WNG += "             "     '空欄（13) (81-93)

                    WNG += "        "     '空欄（８) (117-124)

                    ' Each amount field is 13 characters: a sign character "0" or "-" followed by
                    ' the 12-digit absolute value. For example, -1234 becomes "-000000001234".
                    ' This field is filled only when NENDO formatted as yyyyMMdd is at most
                    ' "20010101". With eight digits on both sides, string order matches date
                    ' order: 2000-04-01 gives "20000401" and is filled, while 2001-04-01 writes
                    ' thirteen zeros.
                    WNG += If(W_NENNDO.ToString("yyyyMMdd") <= "20010101",
                               IIf(DR("tb1_N0B151") >= 0, "0" + Math.Abs(Decimal.Parse(DR("tb1_N0B151"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(DR("tb1_N0B151"))).ToString("000000000000")), "0000000000000")

                    ' N0B152, N0B154 and N0B156 are written for every year, alternating with the
                    ' year-gated fields.
                    WNG += IIf(DR("tb1_N0B152") >= 0, "0" + Math.Abs(Decimal.Parse(DR("tb1_N0B152"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(DR("tb1_N0B152"))).ToString("000000000000"))

                    WNG += If(W_NENNDO.ToString("yyyyMMdd") <= "20010101",
                                IIf(DR("tb1_N0B153") >= 0, "0" + Math.Abs(Decimal.Parse(DR("tb1_N0B153"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(DR("tb1_N0B153"))).ToString("000000000000")), "0000000000000")

                    WNG += IIf(DR("tb1_N0B154") >= 0, "0" + Math.Abs(Decimal.Parse(DR("tb1_N0B154"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(DR("tb1_N0B154"))).ToString("000000000000"))

                    WNG += If(W_NENNDO.ToString("yyyyMMdd") <= "20010101",
                               IIf(DR("tb1_N0B155") >= 0, "0" + Math.Abs(Decimal.Parse(DR("tb1_N0B155"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(DR("tb1_N0B155"))).ToString("000000000000")), "0000000000000")

                    WNG += IIf(DR("tb1_N0B156") >= 0, "0" + Math.Abs(Decimal.Parse(DR("tb1_N0B156"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(DR("tb1_N0B156"))).ToString("000000000000"))

                    WNG += If(W_NENNDO.ToString("yyyyMMdd") <= "20010101",
                               IIf(DR("tb1_N0B157") >= 0, "0" + Math.Abs(Decimal.Parse(DR("tb1_N0B157"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(DR("tb1_N0B157"))).ToString("000000000000")), "0000000000000")

                    ' N0B157 and N0B158 are both year-gated, the only two gated fields in a row.
                    WNG += If(W_NENNDO.ToString("yyyyMMdd") <= "20010101",
                               IIf(DR("tb1_N0B158") >= 0, "0" + Math.Abs(Decimal.Parse(DR("tb1_N0B158"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(DR("tb1_N0B158"))).ToString("000000000000")), "0000000000000")

                    ' N0B159 through N0B163 are written for every year.
                    WNG += IIf(DR("tb1_N0B159") >= 0, "0" + Math.Abs(Decimal.Parse(DR("tb1_N0B159"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(DR("tb1_N0B159"))).ToString("000000000000"))

                    WNG += IIf(DR("tb1_N0B160") >= 0, "0" + Math.Abs(Decimal.Parse(DR("tb1_N0B160"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(DR("tb1_N0B160"))).ToString("000000000000"))

                    WNG += IIf(DR("tb1_N0B161") >= 0, "0" + Math.Abs(Decimal.Parse(DR("tb1_N0B161"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(DR("tb1_N0B161"))).ToString("000000000000"))

                    WNG += IIf(DR("tb1_N0B162") >= 0, "0" + Math.Abs(Decimal.Parse(DR("tb1_N0B162"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(DR("tb1_N0B162"))).ToString("000000000000"))

                    WNG += IIf(DR("tb1_N0B163") >= 0, "0" + Math.Abs(Decimal.Parse(DR("tb1_N0B163"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(DR("tb1_N0B163"))).ToString("000000000000"))


                    ' Two trailing 13-character zero fields complete the record.
                    WNG += "0000000000000"     '空欄（13) 

                    WNG += "0000000000000"     '空欄（9) (292-304)

                    ' keys1 takes its year from TUKI when TUKI was present, otherwise from NENDO.
                    If GUKBJBI = Nothing Then
                        keys1(DCNT) = W_NENNDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = GUKBJBI.ToString("yyyy")
                    End If
                    ' The special HCDs map 0 to "121", 999 to "122" and 888 to "123", and every
                    ' other insurer maps to "221". This uses the current HCD, not tmp_HCD.
                    keys2(DCNT) = IIf(DR("tb1_HCD") = 0, "121", IIf(DR("tb1_HCD") = 999, "122", IIf(DR("tb1_HCD") = 888, "123", "221")))
                    keys3(DCNT) = Integer.Parse(DR("tb1_TCD")).ToString("00").ToString     '都道府県番号
                    keys4(DCNT) = Integer.Parse(tmp_HCD).ToString("000").ToString     '保険者番号
                    keys5(DCNT) = "11"     '様式番号

                    ary(DCNT) = WNG

                Loop
            End If

        Catch ex As Exception

            ' The original exception is kept as the inner exception. Rows appended before the
            ' failure stay in the arrays and in DCNT.
            Throw New Exception("DNBOS11 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure.
            If DR IsNot Nothing Then
                DR.Dispose()
            End If
        End Try

        DNBOS11 = True

    End Function

End Class
End Namespace
