' Reads yearly benefit totals from NENE3 for one prefecture, and optionally one insurer, over a
' year range, and turns each row into a fixed-width text record. Each record is appended to the
' class-level ary array, with its key parts in keys1 to keys5 at the same DCNT index. The query
' keeps only insurers that exist in 保険者マスタ, whose 報告マスタ N_FPD flag is 1, and whose code is not 901
' to 914. For each row, an old insurer number from 保険者マスタ, when one is set, replaces the current
' number in both the record and the key. DCNT and the arrays are not reset here, so each call
' appends after whatever earlier calls left.
Imports System.Data.Odbc
Imports CLASSLIB
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Returns True once every selected row has been appended. Errors surface as exceptions rather
    ''' than as a False result.
    ''' </summary>
    Function DNE3OS08(ByVal g開始年度 As String, ByVal g終了年度 As String, _
                      ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim reader As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim dtno As Date
        Dim hk As String = "" '保険者番号新
        Dim hid As String

        '条件値の整形
        Dim tcdValue As Long
        Dim hcdValue As Long
        ' Codes are parsed to numbers, so only digits reach the SQL text and leading zeros drop;
        ' for example, 013 becomes 13. Text that does not parse becomes the literal NULL, and
        ' TCD=NULL matches no row under standard SQL comparison rules.
        Dim tcdText As String = If(Long.TryParse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, tcdValue), tcdValue.ToString, "NULL")
        Dim hcdText As String = If(Long.TryParse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, hcdValue), hcdValue.ToString, "NULL")
        ' Years go inside quoted literals, so any single quote is doubled to stay inside the
        ' literal.
        Dim startYear As String = Replace(g開始年度, "'", "''")
        Dim endYear As String = Replace(g終了年度, "'", "''")

        '集計日付をセットする
        sql = "select "
        sql = sql & " tb1.NENDO as tb1_NENDO"       '年度
        sql = sql & ",tb1.TCD as tb1_TCD"           '都道府県コード
        sql = sql & ",tb1.HCD as tb1_HCD"           '保険者コード
        sql = sql & ",tb1.N0R106 as tb1_N0R106"       'A01給付費費用額(計)
        sql = sql & ",tb1.N0R107 as tb1_N0R107"       'A0101給付費費用額(生活保護)
        sql = sql & ",tb1.N0R108 as tb1_N0R108"       'A02保険者負担額(計)
        sql = sql & ",tb1.N0R109 as tb1_N0R109"       'A0201保険者負担額(公費)
        sql = sql & ",tb1.N0R110 as tb1_N0R110"       'A0202保険者負担額(現金:計)
        sql = sql & ",tb1.N0R111 as tb1_N0R111"       'A020201保険者負担額(現金:基金からの給付費等充当分)
        sql = sql & ",tb1.N0R112 as tb1_N0R112"       'A020202保険者負担額(現金:一般会計からの給付費等充当分)
        sql = sql & ",tb1.N0R113 as tb1_N0R113"       'A03受給者負担額(計)
        sql = sql & ",tb1.N0R114 as tb1_N0R114"       'A04食費負担額
        sql = sql & ",tb1.N0R115 as tb1_N0R115"       'A05居住費負担額
        sql = sql & ",tb1.N0R116 as tb1_N0R116"       'A06訪問看護ステーション訪問看護療養費費用額
        sql = sql & ",tb1.N0R117 as tb1_N0R117"       'A0601訪問看護ステーション訪問看護療養費費用額(生活保護)
        sql = sql & ",tb1.N0R118 as tb1_N0R118"       'A07訪問看護ステーション保険者訪問看護療養費負担額
        sql = sql & ",tb1.N0R119 as tb1_N0R119"       'A0701訪問看護ステーション保険者訪問看護療養費負担額（公費）
        sql = sql & ",tb1.N0R120 as tb1_N0R120"       'A0702訪問看護ステーション保険者訪問看護療養費負担額（現金）
        sql = sql & ",tb1.TUKI As tb1_TUKI"          '集計日付
        sql = sql & " from NENE3 as tb1 "
        ' An empty insurer number selects every insurer in the prefecture. Any other value
        ' restricts the query to that HCD through hcdText.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' The 報告マスタ subquery must equal 1, so a TCD and HCD pair with no 報告マスタ row gives NULL
            ' and is left out. Codes 901 to 914 are compared as strings and left out.
            sql = sql & " where " & " tb1.NENDO between '" & startYear & "' and " & "'" & endYear & "'" & "   and  " & " tb1.TCD=" & tcdText & "" & " and  " & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & " and  " & " (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" & " and  " & "(tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            sql = sql & " where " & " tb1.NENDO between '" & startYear & "' and " & "'" & endYear & "'" & "   and  " & " tb1.TCD=" & tcdText & "" & "   and  " & " tb1.HCD=" & hcdText & "" & " and  " & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & " and  " & " (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" & " and  " & "(tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DNE3OS08 = False

        Try
            reader = db.ExecuteSql2(sql, -1)

            'データが存在する場合
            If reader.HasRows = True Then
                ' The HasRows check only skips the loop for an empty result, which leaves DCNT and
                ' the arrays untouched.
                Do Until reader.Read = False

                    ' Reset on every row so that a NULL TUKI never reuses the previous row's date.
                    ' MinValue marks that there is no date, for the key choice below.
                    dtno = Date.MinValue
                    If Not IsDBNull(reader("tb1_TUKI")) = True Then
                        dtno = CDate(reader("tb1_TUKI"))
                    End If

                    ' NENDO is converted to Date here and is used for the key year when TUKI is
                    ' NULL.
                    Dim aメイン年度 As Date = reader("tb1_NENDO")

                    '変換IDが設定されている場合（旧保険者番号を設定する）
                    hid = Refer("保険者マスタ", "OLDHCD", "TCD=" & reader("tb1_TCD") & " and " & "HCD=" & reader("tb1_HCD"))
                    If hid = "0" Then hid = ""
                    hk = IIf(hid <> "", hid, reader("tb1_HCD"))

                    ' DCNT is incremented before use, so the first row of a call lands one past
                    ' the previous count. ary and keys0 to keys5 grow together with ReDim
                    ' Preserve, so earlier entries keep their values and every index stays
                    ' aligned.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    '共通項目の設定
                    sql = ""
                    ' Takes two characters starting at index 5 of GetWareki's text for NENDO.
                    ' Every piece below has a fixed position, so changing one width shifts all
                    ' later fields.
                    sql = sql & GetWareki(reader("tb1_NENDO")).Substring(5, 2)      'レコード作成基準日(年)
                    sql = sql & "0000"                                              'レコード作成月日
                    ' Zero padding turns TCD 1 into 01 and insurer 12 into 012. A value wider than
                    ' the pattern is written in full and lengthens the record.
                    sql = sql & Integer.Parse(reader("tb1_TCD")).ToString("00").ToString   '都道府県コード
                    sql = sql & Integer.Parse(hk).ToString("000").ToString          '保険者番号
                    sql = sql & "E3"                                                '審査支払機関コード
                    sql = sql & "08"                                                'データ区分
                    sql = sql & "2"                                                 '作成担当
                    ' The creation date is today as yyMMdd, so the same data gives different
                    ' record text on different days.
                    sql = sql & DateTime.Today.ToString("yyMMdd").ToString          '作成日
                    sql = sql & "0000"                                              '作成時間

                    'データ項目1 - 33
                    sql = sql & IIf(reader("tb1_HCD") = 0 Or reader("tb1_HCD") = 888 Or reader("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & reader("tb1_TCD") & " And " & "HCD" & "=" & reader("tb1_HCD")) + 0).ToString("0").ToString)
                    ' Blank fields of 13, 13 and 8 spaces keep the positions of the amounts fixed.
                    sql = sql & "             "                                     '広域複合管理番号
                    sql = sql & "             "                                     '事業所記号
                    sql = sql & "        "                                          '（予備）
                    ' Each amount takes 13 characters: 0 for zero or positive or - for negative,
                    ' then the absolute value padded to 12 digits. For example, -1234 gives
                    ' -000000001234 and 500 gives 0000000000500.
                    sql = sql & IIf(reader("tb1_N0R106") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0R106"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0R106"))).ToString("000000000000"))      'A01給付費費用額_計
                    sql = sql & IIf(reader("tb1_N0R107") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0R107"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0R107"))).ToString("000000000000"))      'A0101給付費費用額
                    sql = sql & IIf(reader("tb1_N0R108") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0R108"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0R108"))).ToString("000000000000"))      'A02保険者負担額_計
                    sql = sql & IIf(reader("tb1_N0R109") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0R109"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0R109"))).ToString("000000000000"))      'A0201保険者負担額_公費
                    sql = sql & IIf(reader("tb1_N0R110") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0R110"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0R110"))).ToString("000000000000"))      'A0202保険者負担額_現金
                    sql = sql & IIf(reader("tb1_N0R111") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0R111"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0R111"))).ToString("000000000000"))      'A020201保険者負担額_現金
                    sql = sql & IIf(reader("tb1_N0R112") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0R112"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0R112"))).ToString("000000000000"))      'A020202保険者負担額_現金
                    ' N0R113 to N0R116 are multiplied by 100 before formatting, so 12.34 is
                    ' written as 0000000001234. The other amounts are written unscaled.
                    sql = sql & IIf(reader("tb1_N0R113") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0R113") * 100)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0R113") * 100)).ToString("000000000000"))      'A03受給者負担額_計
                    sql = sql & IIf(reader("tb1_N0R114") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0R114") * 100)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0R114") * 100)).ToString("000000000000"))      'A04食費負担額
                    sql = sql & IIf(reader("tb1_N0R115") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0R115") * 100)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0R115") * 100)).ToString("000000000000"))      'A05居住費負担額
                    sql = sql & IIf(reader("tb1_N0R116") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0R116") * 100)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0R116") * 100)).ToString("000000000000"))      'A06訪問看護ステーション訪問看護療養費費用額
                    sql = sql & IIf(reader("tb1_N0R117") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0R117"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0R117"))).ToString("000000000000"))      'A0601訪問看護ステーション訪問看護療養費費用額
                    sql = sql & IIf(reader("tb1_N0R118") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0R118"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0R118"))).ToString("000000000000"))      'A07訪問看護ステーション訪問看護療養費負担額
                    sql = sql & IIf(reader("tb1_N0R119") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0R119"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0R119"))).ToString("000000000000"))      'A0701訪問看護ステーション訪問看護療養費負担額
                    sql = sql & IIf(reader("tb1_N0R120") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0R120"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0R120"))).ToString("000000000000"))      'A0702訪問看護ステーション訪問看護療養費負担額


                    'メインキーの生成
                    If dtno = Date.MinValue Then
                        keys1(DCNT) = aメイン年度.ToString("yyyy")              '作成年
                    Else
                        keys1(DCNT) = dtno.ToString("yyyy")                     '作成年
                    End If

                    ' 253 and 08 are constant for every record from this method. TCD and the
                    ' insurer number are padded exactly as in the record, so the key and the
                    ' record agree.
                    keys2(DCNT) = "253"                                         '共通レコード識別コード
                    keys3(DCNT) = Integer.Parse(reader("tb1_TCD")).ToString("00").ToString     '都道府県
                    keys4(DCNT) = Integer.Parse(hk).ToString("000").ToString    '保険者番号
                    keys5(DCNT) = "08"                                          'データ区分

                    ' The finished record is stored at the same index as its key parts.
                    ary(DCNT) = sql
                Loop

            End If

        Catch ex As Exception
            ' Prefixes the method name and keeps the original error as the inner exception. Rows
            ' appended before the failure stay in the arrays and in DCNT.
            Throw New Exception("DNE3OS08 " & ex.Message, ex)
        Finally
            ' Runs on both success and failure, so the reader is always released.
            If reader IsNot Nothing Then reader.Dispose()
        End Try

        DNE3OS08 = True
    End Function


End Class
End Namespace
