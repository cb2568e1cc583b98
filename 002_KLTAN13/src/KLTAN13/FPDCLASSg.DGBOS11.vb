' Builds fixed-width text records for the B11 report from the GETUB0 table and appends each one to
' arrays held by the class. DGBOS11 assembles a filtered SELECT, validating the prefecture and
' insurer numbers through ToSqlIntegerText. It then reads each row and builds one record string in
' buf, along with its sort keys. Records go into ary, and keys1–keys5 at the shared counter DCNT,
' so later calls add to what earlier calls left. Lookups go through Refer and date text through
' GetWareki/GetWarekiYM, all on the same class.
Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' The period bounds are compared as quoted text, with single quotes doubled. The prefecture
    ''' and insurer numbers must pass ToSqlIntegerText or an ArgumentException is thrown. An empty
    ''' insurer number selects every insurer of the prefecture. The method either returns True or
    ''' throws.
    ''' </summary>
    Public Function DGBOS11(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim sqlstr As String = ""
        Dim buf As String = ""

        sqlstr = "select "
        sqlstr = sqlstr & " tb1.NENDO as tb1_NENDO"
        sqlstr = sqlstr & ",tb1.TUKI as tb1_TUKI"
        sqlstr = sqlstr & ",tb1.TCD as tb1_TCD"
        sqlstr = sqlstr & ",tb1.HCD as tb1_HCD"

        ' Columns G0B151–G0B163 are the thirteen amounts written into the record. G0B157 and
        ' G0B158 are written only for fiscal dates before 2000.
        sqlstr = sqlstr & ",tb1.G0B151 as tb1_G0B151"
        sqlstr = sqlstr & ",tb1.G0B152 as tb1_G0B152"
        sqlstr = sqlstr & ",tb1.G0B153 as tb1_G0B153"
        sqlstr = sqlstr & ",tb1.G0B154 as tb1_G0B154"
        sqlstr = sqlstr & ",tb1.G0B155 as tb1_G0B155"
        sqlstr = sqlstr & ",tb1.G0B156 as tb1_G0B156"
        sqlstr = sqlstr & ",tb1.G0B157 as tb1_G0B157"
        sqlstr = sqlstr & ",tb1.G0B158 as tb1_G0B158"
        sqlstr = sqlstr & ",tb1.G0B159 as tb1_G0B159"
        sqlstr = sqlstr & ",tb1.G0B160 as tb1_G0B160"
        sqlstr = sqlstr & ",tb1.G0B161 as tb1_G0B161"
        sqlstr = sqlstr & ",tb1.G0B162 as tb1_G0B162"
        sqlstr = sqlstr & ",tb1.G0B163 as tb1_G0B163"

        sqlstr = sqlstr & " from GETUB0 as tb1 "

        ' Both branches keep only rows with these properties: the month is in range, the insurer
        ' exists in 保険者マスタ for the same TCD, and 報告マスタ has G_FPD = 1 for that pair. HCD 901
        ' through 914 are excluded. The second branch also pins HCD to the given insurer number.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sqlstr = sqlstr & " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'  " & _
                " and   tb1.TCD=" & ToSqlIntegerText(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD" & ")" & _
                "  and " & _
                "  (select G_FPD from 報告マスタ where " & " TCD=tb1.TCD   and   HCD=tb1.HCD" & ")" & _
                "=1 and  " & _
                "(tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"

        Else
            sqlstr = sqlstr & " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'  " & _
                " and   tb1.TCD=" & ToSqlIntegerText(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & "   and   tb1.HCD=" & ToSqlIntegerText(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD" & ")" & _
                "  and " & _
                "  (select G_FPD from 報告マスタ where " & " TCD=tb1.TCD   and   HCD=tb1.HCD" & ")" & _
                "=1 and  " & _
                "(tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If

        DGBOS11 = False
        Try
            ' The reader is disposed in Finally, so it is released even when the query or record
            ' building fails.
            dr = db.ExecuteSql2(sqlstr)

            If dr.HasRows = True Then

                While dr.Read
                    ' Both TUKI and NENDO must convert to Date. A value that doesn't convert
                    ' throws and ends the whole run.
                    Dim tb1_TUKI As Date = CType(dr("tb1_TUKI"), Date)
                    Dim tb1_NENDO As Date = CType(dr("tb1_NENDO"), Date)

                    ' A non-empty old insurer number from 保険者マスタ replaces HCD in the record's HCD
                    ' field and in keys4. The DIV lookup and keys2 still use the row's own HCD.
                    Dim 旧保険者番号 As String
                    '旧保険者番号をセット
                    旧保険者番号 = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    ' Refer returning "0" means no old number is set, so the current HCD is kept.
                    If 旧保険者番号 = "0" Then
                        旧保険者番号 = ""
                    End If
                    Dim tb1_HCD As String =
                        IIf(旧保険者番号 <> "",
                        (旧保険者番号),
                        dr("tb1_HCD")
                        )

                    ' An all-zero 13-character value has the same width as a formatted amount. It
                    ' stands in for fields 17 and 18 from 2000 on.
                    Dim GVV As String = "0000000000000"
                    ' Each amount becomes a sign character plus 12 zero-padded digits of its
                    ' absolute value. For example, 56 gives "0000000000056" and -1234 gives
                    ' "-000000001234". The width is always 13 while the magnitude fits in 12
                    ' digits.
                    Dim G123 As String = IIf((dr("tb1_G0B157") >= 0),
                                                   ("0" & Math.Abs(Decimal.Parse(dr("tb1_G0B157"))).ToString("000000000000").ToString()),
                                                   ("-" & Math.Abs(Decimal.Parse(dr("tb1_G0B157"))).ToString("000000000000").ToString()))

                    Dim GVW As String = "0000000000000"
                    Dim G159 As String = IIf((dr("tb1_G0B158") >= 0),
                                                   ("0" & Math.Abs(Decimal.Parse(dr("tb1_G0B158"))).ToString("000000000000").ToString()),
                                                   ("-" & Math.Abs(Decimal.Parse(dr("tb1_G0B158"))).ToString("000000000000").ToString()))

                    ' DCNT is incremented before resizing, so this row lands at index DCNT. ReDim
                    ' Preserve keeps entries from earlier rows and earlier calls.
                    DCNT += 1

                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    buf = ""
                    ' Header layout: two characters from the fiscal-year era text, then four from
                    ' the month era text. These are followed by TCD as 2 digits, HCD as 3 digits,
                    ' the fixed codes "B ", "11" and "1", today's date as yyMMdd, and the month
                    ' era text again.
                    buf = buf & GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    buf = buf & GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4)
                    buf = buf & Integer.Parse(dr("tb1_TCD")).ToString("00").ToString()
                    ' Integer.Parse of the possibly replaced HCD throws if the old insurer number
                    ' is not numeric.
                    buf = buf & Integer.Parse(tb1_HCD).ToString("000").ToString()
                    buf = buf & "B "
                    buf = buf & "11"
                    buf = buf & "1"
                    buf = buf & Date.Today.ToString("yyMMdd").ToString()
                    buf = buf & GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4)

                    ' Only insurers in the range 001 to 887 get their DIV from 保険者マスタ. Any other
                    ' insurer gets a single space, which keeps the field at one character.
                    buf = buf & IIf((dr("tb1_HCD") >= "001" And dr("tb1_HCD") <= "887"),
                                (Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " and " & "HCD" & "=" & dr("tb1_HCD"))),
                                (" "))
                    ' Three blank fillers of 13, 13 and 8 characters keep the amount fields at
                    ' fixed offsets.
                    buf = buf & "             "
                    buf = buf & "             "
                    buf = buf & "        "

                    '11
                    buf = buf & IIf((dr("tb1_G0B151") >= 0),
                                                           ("0" & Math.Abs(Decimal.Parse(dr("tb1_G0B151"))).ToString("000000000000").ToString()),
                                                           ("-" & Math.Abs(Decimal.Parse(dr("tb1_G0B151"))).ToString("000000000000").ToString()))

                    '12
                    buf = buf & IIf((dr("tb1_G0B152") >= 0),
                                                           ("0" & Math.Abs(Decimal.Parse(dr("tb1_G0B152"))).ToString("000000000000").ToString()),
                                                           ("-" & Math.Abs(Decimal.Parse(dr("tb1_G0B152"))).ToString("000000000000").ToString()))

                    '13
                    buf = buf & IIf((dr("tb1_G0B153") >= 0),
                                                           ("0" & Math.Abs(Decimal.Parse(dr("tb1_G0B153"))).ToString("000000000000").ToString()),
                                                           ("-" & Math.Abs(Decimal.Parse(dr("tb1_G0B153"))).ToString("000000000000").ToString()))

                    '14
                    buf = buf & IIf((dr("tb1_G0B154") >= 0),
                                                           ("0" & Math.Abs(Decimal.Parse(dr("tb1_G0B154"))).ToString("000000000000").ToString()),
                                                           ("-" & Math.Abs(Decimal.Parse(dr("tb1_G0B154"))).ToString("000000000000").ToString()))

                    '15
                    buf = buf & IIf((dr("tb1_G0B155") >= 0),
                                                           ("0" & Math.Abs(Decimal.Parse(dr("tb1_G0B155"))).ToString("000000000000").ToString()),
                                                           ("-" & Math.Abs(Decimal.Parse(dr("tb1_G0B155"))).ToString("000000000000").ToString()))

                    '16
                    buf = buf & IIf((dr("tb1_G0B156") >= 0),
                                                           ("0" & Math.Abs(Decimal.Parse(dr("tb1_G0B156"))).ToString("000000000000").ToString()),
                                                           ("-" & Math.Abs(Decimal.Parse(dr("tb1_G0B156"))).ToString("000000000000").ToString()))

                    '17
                    buf = buf & IIf(tb1_NENDO.ToString("yyyyMMdd") >= "20000101",
                                                    (GVV),
                                                    (G123))

                    '18
                    buf = buf & IIf(tb1_NENDO.ToString("yyyyMMdd") >= "20000101",
                                                    (GVW),
                                                    (G159))

                    '19
                    buf = buf & IIf((dr("tb1_G0B159") >= 0),
                                                           ("0" & Math.Abs(Decimal.Parse(dr("tb1_G0B159"))).ToString("000000000000").ToString()),
                                                           ("-" & Math.Abs(Decimal.Parse(dr("tb1_G0B159"))).ToString("000000000000").ToString()))

                    '20
                    buf = buf & IIf((dr("tb1_G0B160") >= 0),
                                                           ("0" & Math.Abs(Decimal.Parse(dr("tb1_G0B160"))).ToString("000000000000").ToString()),
                                                           ("-" & Math.Abs(Decimal.Parse(dr("tb1_G0B160"))).ToString("000000000000").ToString()))

                    '21
                    buf = buf & IIf((dr("tb1_G0B161") >= 0),
                                                           ("0" & Math.Abs(Decimal.Parse(dr("tb1_G0B161"))).ToString("000000000000").ToString()),
                                                           ("-" & Math.Abs(Decimal.Parse(dr("tb1_G0B161"))).ToString("000000000000").ToString()))


                    '22
                    buf = buf & IIf((dr("tb1_G0B162") >= 0),
                                                           ("0" & Math.Abs(Decimal.Parse(dr("tb1_G0B162"))).ToString("000000000000").ToString()),
                                                           ("-" & Math.Abs(Decimal.Parse(dr("tb1_G0B162"))).ToString("000000000000").ToString()))

                    '23
                    buf = buf & IIf((dr("tb1_G0B163") >= 0),
                                                           ("0" & Math.Abs(Decimal.Parse(dr("tb1_G0B163"))).ToString("000000000000").ToString()),
                                                           ("-" & Math.Abs(Decimal.Parse(dr("tb1_G0B163"))).ToString("000000000000").ToString()))

                    '24
                    buf = buf & "0000000000000"

                    '25 
                    buf = buf & "0000000000000"

                    ' keys1 holds the year of the month date.
                    If IsDBNull(tb1_TUKI) = True Then 'data null
                        keys1(DCNT) = tb1_NENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = tb1_TUKI.ToString("yyyy") ''伝票作成月
                    End If
                    ' The prefix is "1B" when the month is April or May and its year differs from
                    ' the fiscal year; otherwise it is "2B". The last digit comes from HCD: 0
                    ' gives 1, 999 gives 2, 888 gives 3, and anything else gives 4. For example,
                    ' NENDO 2023-04-01 with TUKI 2024-05-01 and HCD 888 gives "1B3".
                    keys2(DCNT) = IIf(((tb1_TUKI.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or tb1_TUKI.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And tb1_NENDO.ToString("yyyyMMdd").ToString.Substring(0, 4) <> tb1_TUKI.ToString("yyyyMMdd").ToString.Substring(0, 4)), _
                                    IIf(dr("tb1_HCD") = 0, "1B1", IIf(dr("tb1_HCD") = 999, "1B2", IIf(dr("tb1_HCD") = 888, "1B3", "1B4"))), _
                                    IIf(dr("tb1_HCD") = 0, "2B1", IIf(dr("tb1_HCD") = 999, "2B2", IIf(dr("tb1_HCD") = 888, "2B3", "2B4"))))
                    ' keys3 and keys4 repeat the TCD and HCD formatting used in the record header,
                    ' so the keys match the record text.
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString()
                    keys4(DCNT) = Integer.Parse(tb1_HCD).ToString("000").ToString()
                    ' "11" matches the fixed code written into the record header.
                    keys5(DCNT) = "11"
                    ary(DCNT) = buf
                End While
            End If

        Catch er As Exception
            ' Any failure, including a parse or conversion error on one row, is rethrown with the
            ' method name prefixed and the original kept as the inner exception. Rows already
            ' appended before the failure stay in the arrays.
            Throw New Exception("DGBOS11 " & er.Message, er)
        Finally
            If dr IsNot Nothing Then
                Call dr.Dispose()
            End If

        End Try

        ' Reached only when no exception occurred, including the case where the query returned no
        ' rows.
        DGBOS11 = True

    End Function

    ''' <summary>
    ''' Checks that the text parses as a 64-bit integer with invariant culture and returns the
    ''' original text unchanged, so only numeric text is placed in the SQL. Surrounding whitespace
    ''' is accepted and kept. Nothing, an empty string or non-numeric text throws an
    ''' ArgumentException that carries the value.
    ''' </summary>
    Private Shared Function ToSqlIntegerText(ByVal value As String) As String
        Dim n As Long
        If value Is Nothing OrElse Not Long.TryParse(value, Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture, n) Then
            Throw New ArgumentException("数値ではありません: " & value)
        End If
        Return value
    End Function

End Class
End Namespace
