' Builds fixed-layout E13 text records from the GETUE0 table and appends them, with their sort
' keys, to the class's shared arrays. DGEOS13 and DGEOS13_A run the same filtered query for one
' prefecture over a TUKI range, optionally narrowed to one insurer. DGEOS13 writes the four G0E18x
' amounts into each record, while DGEOS13_A writes zeros in their place. Both first pass their
' inputs through ToSqlText and DGEOS13ToSqlNumber. For each row they increment the shared counter
' DCNT, grow ary and keys0 to keys5 to that index, and store the record with its keys; calls
' accumulate from the current DCNT rather than resetting it.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSg
#Region "共通変数"

#End Region

#Region "E13"
    'E13（不当医療費請求）
    Public Function DGEOS13(ByVal g開始年月 As String, _
                            ByVal g終了年月 As String, _
                            ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, _
                            ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' Declared outside the Try so the Finally block can dispose whatever reader ExecuteSql2
        ' returned, even when a later step throws.
        Dim dataReader As OdbcDataReader = Nothing
        Dim selectString As String = ""
        Dim s As String = ""

        '2.必須　●「不当医療費請求..(E13)レコード」が出力できない場合。
        'E-13, 不当医療費請求（E13）レコード
        selectString = "select "
        ' The aliases such as tb1_NENDO are the names the loop below reads columns by, so renaming
        ' one here means renaming it there too.
        selectString += " tb1.NENDO as tb1_NENDO"
        selectString += ",tb1.TUKI as tb1_TUKI"
        selectString += ",tb1.TCD as tb1_TCD"
        selectString += ",tb1.HCD as tb1_HCD"
        selectString += ",tb1.G0E181 as tb1_G0E181"
        selectString += ",tb1.G0E182 as tb1_G0E182"
        selectString += ",tb1.G0E183 as tb1_G0E183"
        selectString += ",tb1.G0E184 as tb1_G0E184"

        ' The months are embedded as quoted SQL literals, so quotes and backslashes are doubled
        ' before concatenation.
        g開始年月 = ToSqlText(g開始年月)
        g終了年月 = ToSqlText(g終了年月)
        ' The prefecture number is parsed as Long and re-rendered, so non-numeric input throws
        ' here and leading zeros are dropped, e.g. "013" becomes "13"; it is then inserted
        ' unquoted.
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = DGEOS13ToSqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        ' An empty insurer number stays empty and selects the prefecture-wide query below; only a
        ' non-empty one is parsed, because parsing "" would throw.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <> "" Then gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = DGEOS13ToSqlNumber(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)

        selectString += " from GETUE0 as tb1 "
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Prefecture-wide filter: TUKI in the inclusive range, the insurer must exist in
            ' 保険者マスタ under the same TCD, its 報告マスタ G_FPD must equal 1, and HCD 901 through 914 are
            ' excluded.
            selectString += " where " & _
                            " tb1.TUKI between '" & g開始年月 & "' and '" & g終了年月 & "' " & _
                            "  and " & _
                            "  tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & _
                            " and " & _
                            "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                            " and " & _
                            "  (select G_FPD from 報告マスタ where " & _
                            " TCD=tb1.TCD  " & _
                            " and " & _
                            "  HCD=tb1.HCD)=1 and " & _
                            " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Same conditions as the prefecture-wide branch, plus an exact match on the requested
            ' insurer's HCD.
            selectString += " where " & _
                            " tb1.TUKI between '" & g開始年月 & "' and '" & g終了年月 & "' " & _
                            "  and " & _
                            "  tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & _
                            "   and " & _
                            "  tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & _
                            " and " & _
                            "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                            " and " & _
                            "  (select G_FPD from 報告マスタ where " & _
                            " TCD=tb1.TCD  " & _
                            " and " & _
                            "  HCD=tb1.HCD)=1 and " & _
                            " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        ' Any failure below is rethrown, so this becomes True whenever the method returns at all;
        ' callers see errors only as exceptions.
        Dim result As Boolean = False

        '■共通処理１：SQL発行
        Try
            ' The statement is built entirely by concatenation, so every inserted value must
            ' already have passed through ToSqlText or DGEOS13ToSqlNumber.
            dataReader = db.ExecuteSql2(selectString)

            ' With no matching rows nothing is appended and DCNT is left unchanged, yet the method
            ' still returns True.
            If dataReader.HasRows Then
                Do While dataReader.Read
                    ' Converting a NULL TUKI or NENDO column to Date throws, which the Catch below
                    ' wraps with the method name.
                    Dim tukidate As Date = dataReader("tb1_TUKI")
                    Dim nendodate As Date = dataReader("tb1_NENDO")

                    ' Looks up OLDHCD for this row's TCD and HCD; when it is non-empty and not
                    ' "0", it replaces HCD in the record and in keys4, e.g. OLDHCD "45" yields
                    ' "045".
                    Dim saisyutouzzHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dataReader("tb1_TCD") & " and " & "HCD" & "=" & dataReader("tb1_HCD"))
                    ' A stored "0" is treated the same as no old code.
                    If saisyutouzzHCD = "0" Then saisyutouzzHCD = ""
                    ' IIf evaluates both arguments and returns Object, which is converted to
                    ' String here.
                    Dim ss As String = IIf(saisyutouzzHCD <> "", saisyutouzzHCD, dataReader("tb1_HCD"))

#Region "データ行列設定"

                    '登録件数カウント
                    DCNT += 1

                    ' DCNT was incremented first, so this row lands at index DCNT; all seven
                    ' arrays are resized to the same upper bound to stay aligned, though keys0 is
                    ' not assigned in this method.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
#End Region

#Region "ファイル出力"

                    ' s is reused across rows, so it is cleared before each record is assembled.
                    s = ""
                    'レコード識別番号：1
                    s += GetWareki(dataReader("tb1_NENDO")).Substring(5, 2)
                    ' Substring(5, 4) takes four characters starting at index 5 of GetWarekiYM's
                    ' result, so that result must be at least nine characters long or this throws.
                    s += GetWarekiYM(dataReader("tb1_TUKI")).Substring(5, 4)

                    '都道府県番号（2 ）：2 - 3
                    s += Integer.Parse(dataReader("tb1_TCD")).ToString("00").ToString

                    '保険者番号（6 ）：4 - 6
                    s += Integer.Parse(ss).ToString("000").ToString
                    'ｼｽﾃﾑ識別コード（2 ）：7 - 8
                    s += "E "
                    '帳票種類（2 ）：9 - 10
                    s += "13"
                    '様式番号（1 ）：11
                    s += "1"
                    '処理年月日（6 ）：12 - 17
                    s += Date.Today.ToString("yyMMdd").ToString
                    '処理年月（4 ）：18 - 21
                    s += GetWarekiYM(dataReader("tb1_TUKI")).Substring(5, 4)
                    '保険者種別コード（1 ）：22
                    s &= IIf(dataReader("tb1_HCD") >= "001" And dataReader("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & dataReader("tb1_TCD") & " and " & "HCD" & "=" & dataReader("tb1_HCD")), " ")
                    '診療年月（6 ）：23 - 28
                    s += "             "
                    '入院外レセプト枚数①（8 ）：29 - 44

                    s += "             "
                    '入院外総決定点数②（8 ）：45 - 60
                    s += "        "
                    '入院外標準負担額計③（8 ） 61 - 76

                    '保険医療費③（3 6 ）： 77 - 148
                    s &= IIf(dataReader("tb1_G0E181") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dataReader("tb1_G0E181") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dataReader("tb1_G0E181") + 0)).ToString("000000000000").ToString)
                    '調剤④（3 6 ）： 149 - 220
                    s &= IIf(dataReader("tb1_G0E182") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dataReader("tb1_G0E182") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dataReader("tb1_G0E182") + 0)).ToString("000000000000").ToString)
                    '入院補食⑤（3～ 4 ）： 221 - 288
                    s &= If(nendodate.ToString("yyyyMMdd") >= "20180101", IIf(dataReader("tb1_G0E183") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dataReader("tb1_G0E183") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dataReader("tb1_G0E183") + 0)).ToString("000000000000").ToString), "0000000000000")
                    '食事生活療養標準負担額⑥（3 6 ）： 289 - 360
                    s &= If(nendodate.ToString("yyyyMMdd") >= "20180101", IIf(dataReader("tb1_G0E184") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dataReader("tb1_G0E184") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dataReader("tb1_G0E184") + 0)).ToString("000000000000").ToString), "0000000000000")
                    'その他⑦（3 6 ）： 361 - 432
                    s += "0000000000000"
                    '転帰月日（8 ） ： 433
                    s += "0000000000000"
                    '計（4 ）： 441 - 452
                    s += "0000000000000"
                    '患者一部負担額（4 ） ： 453 - 464
                    s += "0000000000000"
                    '食事生活療養負担額（2 8 ） ： 465 - 492
                    s += "0000000000000"
                    '平成26年6月診療以下再掲患者一部負担額計（4 ） ： 493 - 504
                    s += "0000000000000"
                    '入院外再掲一部負担額④（8 ）： 505 - 520
                    s += "0000000000000"
                    '入院外再掲負担額⑤（8 ）： 521 - 536
                    s += "0000000000000"
                    '入院食事生活療養再掲負担額（4 ）： 537 - 548
                    s += "0000000000000"
                    ' The G0E18x amounts above are written as a sign character ("0" for zero or
                    ' positive, "-" for negative) plus a 12-digit absolute value, e.g. 1234 gives
                    ' "0000000001234" and -56 gives "-000000000056". G0E183 and G0E184 are written
                    ' only when NENDO is on or after 2018-01-01 by yyyyMMdd string comparison,
                    ' otherwise 13 zeros. These two final zero fields close the record.
                    s += "0000000000000"
                    s += "0000000000000"
#End Region

#Region "2次キー設定"
                    ' keys1 receives the four-digit year of the TUKI date.
                    If IsDBNull(tukidate) = True Then
                        keys1(DCNT) = nendodate.ToString("yyyy")
                    Else

                        keys1(DCNT) = tukidate.ToString("yyyy")
                    End If

                    ' Prefix "1" when TUKI falls in April or May of a year other than NENDO's
                    ' year, otherwise "2"; the suffix is E1 for HCD 0, E2 for 999, E3 for 888 and
                    ' E4 for any other value, compared numerically. E.g. TUKI 2019-04-10 with
                    ' NENDO in 2018 and HCD 888 gives "1E3", while TUKI 2019-06-01 with HCD 123
                    ' gives "2E4".
                    keys2(DCNT) = IIf((tukidate.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or tukidate.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And nendodate.ToString("yyyyMMdd").ToString.Substring(0, 4) <> tukidate.ToString("yyyyMMdd").ToString.Substring(0, 4), IIf(dataReader("tb1_HCD") = 0, "1E1", IIf(dataReader("tb1_HCD") = 999, "1E2", IIf(dataReader("tb1_HCD") = 888, "1E3", "1E4"))), IIf(dataReader("tb1_HCD") = 0, "2E1", IIf(dataReader("tb1_HCD") = 999, "2E2", IIf(dataReader("tb1_HCD") = 888, "2E3", "2E4"))))
                    ' Two-digit prefecture key, e.g. TCD 1 becomes "01"; this matches the record's
                    ' own prefecture field.
                    keys3(DCNT) = Integer.Parse(dataReader("tb1_TCD")).ToString("00").ToString
                    ' Uses ss, so the key follows the old insurer code whenever one was found;
                    ' Integer.Parse throws if ss is not numeric.
                    keys4(DCNT) = Integer.Parse(ss).ToString("000").ToString
                    ' keys5 marks every entry from this method as form 13.
                    keys5(DCNT) = "13"

                    ' The record is stored at the same index as its keys, so ary and keys1 to
                    ' keys5 stay parallel.
                    ary(DCNT) = s

#End Region


                Loop
            End If
        Catch ex As Exception
            ' The original exception is kept as InnerException, and the method name is prefixed to
            ' the message so the failing form can be identified.
            Throw New Exception("DGEOS13 " & ex.Message, ex)
        Finally
            ' Runs on success and on failure, so the reader is released before the exception
            ' propagates.
            If dataReader IsNot Nothing Then dataReader.Dispose()
        End Try

        ' Reached only when no exception occurred.
        result = True
        Return result

    End Function
    'E13（不当医療費請求）
    Public Function DGEOS13_A(ByVal g開始年月 As String, _
                            ByVal g終了年月 As String, _
                            ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, _
                            ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' Declared outside the Try so the Finally block can dispose it.
        Dim dataReader As OdbcDataReader = Nothing
        Dim selectString As String = ""
        Dim s As String = ""

        'E-13, 不当医療費請求（E13）レコード

        selectString = "select "
        ' Only the key columns are selected, because this variant writes zeros for every amount
        ' field instead of reading the G0E18x columns.
        selectString += " tb1.NENDO as tb1_NENDO"
        selectString += ",tb1.TUKI as tb1_TUKI"
        selectString += ",tb1.TCD as tb1_TCD"
        selectString += ",tb1.HCD as tb1_HCD"

        ' Same input preparation as in DGEOS13: quotes doubled for the month literals and numbers
        ' re-rendered through Long.
        g開始年月 = ToSqlText(g開始年月)
        g終了年月 = ToSqlText(g終了年月)
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = DGEOS13ToSqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        ' An empty insurer number is left empty, which selects the prefecture-wide filter.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <> "" Then gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = DGEOS13ToSqlNumber(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)

        selectString += " from GETUE0 as tb1 "
        ' The WHERE clauses are identical to DGEOS13's, so both methods pick out the same rows.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            selectString += " where " & _
                            " tb1.TUKI between '" & g開始年月 & "' and '" & g終了年月 & "' " & _
                            "  and " & _
                            "  tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & _
                            " and " & _
                            "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                            " and " & _
                            "  (select G_FPD from 報告マスタ where " & _
                            " TCD=tb1.TCD  " & _
                            " and " & _
                            "  HCD=tb1.HCD)=1 and " & _
                            " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            selectString += " where " & _
                            " tb1.TUKI between '" & g開始年月 & "' and '" & g終了年月 & "' " & _
                            "  and " & _
                            "  tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & _
                            "   and " & _
                            "  tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & _
                            " and " & _
                            "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                            " and " & _
                            "  (select G_FPD from 報告マスタ where " & _
                            " TCD=tb1.TCD  " & _
                            " and " & _
                            "  HCD=tb1.HCD)=1 and " & _
                            " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        ' Becomes True whenever the method returns, since errors are rethrown.
        Dim result As Boolean = False

        '■共通処理１：SQL発行
        Try
            ' The statement is concatenated text, so its inserted values rely on the escaping done
            ' above.
            dataReader = db.ExecuteSql2(selectString)

            ' With no rows, nothing is appended and DCNT is unchanged.
            If dataReader.HasRows Then
                Do While dataReader.Read
                    ' A NULL TUKI or NENDO throws on conversion to Date.
                    Dim tukidate As Date = dataReader("tb1_TUKI")
                    Dim nendodate As Date = dataReader("tb1_NENDO")

                    ' Same OLDHCD substitution as in DGEOS13: a non-empty value other than "0"
                    ' replaces HCD in the record and in keys4.
                    Dim saisyutouzzHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dataReader("tb1_TCD") & " and " & "HCD" & "=" & dataReader("tb1_HCD"))
                    If saisyutouzzHCD = "0" Then saisyutouzzHCD = ""
                    Dim ss As String = IIf(saisyutouzzHCD <> "", saisyutouzzHCD, dataReader("tb1_HCD"))

#Region "データ行列設定"

                    '登録件数カウント
                    DCNT += 1

                    ' Keeps all seven arrays at the same upper bound as DCNT.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
#End Region

#Region "ファイル出力"

                    ' Cleared per row because s is shared across loop iterations.
                    s = ""
                    'レコード識別番号：1
                    s += GetWareki(dataReader("tb1_NENDO")).Substring(5, 2)
                    ' Needs at least nine characters from GetWarekiYM.
                    s += GetWarekiYM(dataReader("tb1_TUKI")).Substring(5, 4)

                    '都道府県番号（2 ）：2 - 3
                    s += Integer.Parse(dataReader("tb1_TCD")).ToString("00").ToString

                    '保険者番号（6 ）：4 - 6
                    s += Integer.Parse(ss).ToString("000").ToString
                    'ｼｽﾃﾑ識別コード（2 ）：7 - 8
                    s += "E "
                    '帳票種類（2 ）：9 - 10
                    s += "13"
                    '様式番号（1 ）：11
                    s += "1"
                    '処理年月日（6 ）：12 - 17
                    s += Date.Today.ToString("yyMMdd").ToString
                    '処理年月（4 ）：18 - 21
                    s += GetWarekiYM(dataReader("tb1_TUKI")).Substring(5, 4)
                    '保険者種別コード（1 ）：22
                    s &= IIf(dataReader("tb1_HCD") >= "001" And dataReader("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & dataReader("tb1_TCD") & " and " & "HCD" & "=" & dataReader("tb1_HCD")), " ")
                    '診療年月（6 ）：23 - 28
                    s += "             "
                    '入院外レセプト枚数①（8 ）：29 - 44

                    s += "             "
                    '入院外総決定点数②（8 ）：45 - 60
                    s += "        "
                    '入院外標準負担額計③（8 ） 61 - 76

                    '保険医療費③（3 6 ）： 77 - 148
                    s += "0000000000000"
                    '調剤④（3 6 ）： 149 - 220
                    s += "0000000000000"
                    '入院補食⑤（3～ 4 ）： 221 - 288
                    s += "0000000000000"
                    '食事生活療養標準負担額⑥（3 6 ）： 289 - 360
                    s += "0000000000000"
                    'その他⑦（3 6 ）： 361 - 432
                    s += "0000000000000"
                    '転帰月日（8 ） ： 433
                    s += "0000000000000"
                    '計（4 ）： 441 - 452
                    s += "0000000000000"
                    '患者一部負担額（4 ） ： 453 - 464
                    s += "0000000000000"
                    '食事生活療養負担額（2 8 ） ： 465 - 492
                    s += "0000000000000"
                    '平成26年6月診療以下再掲患者一部負担額計（4 ） ： 493 - 504
                    s += "0000000000000"
                    '入院外再掲一部負担額④（8 ）： 505 - 520
                    s += "0000000000000"
                    '入院外再掲負担額⑤（8 ）： 521 - 536
                    s += "0000000000000"
                    '入院食事生活療養再掲負担額（4 ）： 537 - 548
                    s += "0000000000000"
                    ' Every amount field in this variant is 13 zeros regardless of the row's data;
                    ' these two close the record.
                    s += "0000000000000"
                    s += "0000000000000"
#End Region

#Region "2次キー設定"
                    ' keys1 holds the TUKI year, as in DGEOS13.
                    If IsDBNull(tukidate) = True Then
                        keys1(DCNT) = nendodate.ToString("yyyy")
                    Else

                        keys1(DCNT) = tukidate.ToString("yyyy")
                    End If

                    ' Same grouping rule as in DGEOS13, so records from both methods sort
                    ' together.
                    keys2(DCNT) = IIf((tukidate.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or tukidate.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And nendodate.ToString("yyyyMMdd").ToString.Substring(0, 4) <> tukidate.ToString("yyyyMMdd").ToString.Substring(0, 4), IIf(dataReader("tb1_HCD") = 0, "1E1", IIf(dataReader("tb1_HCD") = 999, "1E2", IIf(dataReader("tb1_HCD") = 888, "1E3", "1E4"))), IIf(dataReader("tb1_HCD") = 0, "2E1", IIf(dataReader("tb1_HCD") = 999, "2E2", IIf(dataReader("tb1_HCD") = 888, "2E3", "2E4"))))
                    ' Prefecture key in two digits.
                    keys3(DCNT) = Integer.Parse(dataReader("tb1_TCD")).ToString("00").ToString
                    ' Insurer key from ss, padded to three digits.
                    keys4(DCNT) = Integer.Parse(ss).ToString("000").ToString
                    ' keys5 uses the same form code as DGEOS13.
                    keys5(DCNT) = "13"

                    ' The record is stored at the same index as its keys.
                    ary(DCNT) = s

#End Region


                Loop
            End If
        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' InnerException.
            Throw New Exception("DGEOS13_A " & ex.Message, ex)
        Finally
            ' The reader is released on both paths.
            If dataReader IsNot Nothing Then dataReader.Dispose()
        End Try

        ' Reached only when no exception occurred.
        result = True
        Return result

    End Function

    ''' <summary>
    ''' Returns "" for Nothing; otherwise each backslash and single quote is doubled, e.g. O'Neil
    ''' becomes O''Neil, so the value can sit inside a quoted SQL literal.
    ''' </summary>
    Private Shared Function ToSqlText(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Return value.Replace("\", "\\").Replace("'", "''")
    End Function

    ''' <summary>
    ''' Long.Parse throws on empty, non-numeric or out-of-range input, which is why both callers
    ''' check the insurer number for "" before calling it.
    ''' </summary>
    Private Shared Function DGEOS13ToSqlNumber(ByVal value As String) As String
        Return Long.Parse(value).ToString()
    End Function
#End Region
End Class
End Namespace
