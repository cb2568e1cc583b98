' Builds fixed-width export records from table 別表N for a month range, one record per matching row,
' and appends them to arrays held by the class. FDGNOS074 and FDGNOS083 use the same filter, the
' same header layout and the same key arrays. They differ in record type ("07" or "08") and in
' which amount columns they fill. Each row increments DCNT and grows ary and keys0 through keys5
' together, so a given index refers to the same record in every array. Successive calls therefore
' add to the records already collected instead of replacing them.
Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Emits type "07" records carrying the meal and living-care amounts N_91A to N_94A and the
    ''' local-unit amounts N_101A to N_105A. It returns True once every row is appended, including
    ''' when no row matches. On failure it throws instead of returning False.
    ''' </summary>
    Public Function FDGNOS074(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim reader As Odbc.OdbcDataReader = Nothing
        Dim SQLs As String = ""
        Dim wks As String = ""

        SQLs = "select "
        SQLs += " tb1.NENDO as tb1_NENDO"
        SQLs += ",tb1.TUKI as tb1_TUKI"
        SQLs += ",tb1.TCD as tb1_TCD"
        SQLs += ",tb1.HCD as tb1_HCD"
        SQLs += ",tb1.区分 as tb1_区分"
        SQLs += ",tb1.N_91A as tb1_N_91A"
        SQLs += ",tb1.N_92A as tb1_N_92A"
        SQLs += ",tb1.N_93A as tb1_N_93A"
        SQLs += ",tb1.N_94A as tb1_N_94A"
        SQLs += ",tb1.N_101A as tb1_N_101A"
        SQLs += ",tb1.N_102A as tb1_N_102A"
        SQLs += ",tb1.N_103A as tb1_N_103A"
        SQLs += ",tb1.N_104A as tb1_N_104A"
        SQLs += ",tb1.N_105A as tb1_N_105A"
        SQLs += " from 別表N as tb1 "
        ' Without an insurer number, every insurer present in 保険者マスタ is taken except codes 901 to
        ' 914. The month bounds are compared as text with BETWEEN, so both ends are inclusive.
        ' Single quotes in the bounds are doubled so they stay inside the literal.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQLs = SQLs & " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD)  and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Only the digits of the insurer number are kept, so "0 12" becomes "012", and the
            ' result goes into the SQL without quotes. The 901 to 914 exclusion still applies, so
            ' asking for 905 yields no rows.
            SQLs = SQLs & " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD)    and   tb1.HCD=" & New String(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.Where(Function(c) Char.IsDigit(c)).ToArray()) & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            ' Val reads the leading number of the prefecture text, so "13" and "13abc" both filter
            ' on TCD=13. An empty text skips this filter entirely.
            SQLs += " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If
        ' This False never reaches a caller: failures leave through the rethrow below, and normal
        ' completion overwrites it with True.
        FDGNOS074 = False
        Try
            ' The reader from db.ExecuteSql2 is released in Finally whether the loop finishes or
            ' throws.
            reader = db.ExecuteSql2(SQLs)
            If reader.HasRows Then
                Do While reader.Read()
                    Dim wkTUKI As Date
                    ' TUKI and NENDO are converted to Date here. A NULL in either column makes the
                    ' assignment throw, which ends the whole call through the Catch.
                    wkTUKI = reader.Item("tb1_TUKI")
                    Dim wkNENDO As Date
                    wkNENDO = reader.Item("tb1_NENDO")

                    ' DCNT is advanced before anything is stored, so index DCNT of every array
                    ' holds the new record, and ReDim Preserve keeps all earlier entries. keys0 is
                    ' resized but not written by this method.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    wks = ""
                    ' The record starts with two characters taken from position 5 of GetWarekiYM
                    ' for NENDO, then four from the same position for TUKI.
                    wks += GetWarekiYM(Date.Parse(reader.Item("tb1_NENDO"))).Substring(5, 2)
                    wks += GetWarekiYM(Date.Parse(reader.Item("tb1_TUKI"))).Substring(5, 4)
                    ' TCD and HCD are zero-padded to 2 and 3 digits, so 7 and 12 become "07" and
                    ' "012". Integer.Parse throws on non-numeric codes.
                    wks += Integer.Parse(reader.Item("tb1_TCD")).ToString("00")                                     '06
                    wks += Integer.Parse(reader.Item("tb1_HCD")).ToString("000")                                    '09
                    ' 区分 values 2 to 5 become "N2" to "N5". Any other value, including 0 and 1,
                    ' becomes "N" followed by a space, which keeps the field two characters wide.
                    wks += If(reader.Item("tb1_区分") = 2, "N2", If(reader.Item("tb1_区分") = 3, "N3", If(reader.Item("tb1_区分") = 4, "N4", If(reader.Item("tb1_区分") = 5, "N5", "N "))))    '12
                    ' Record type. FDGNOS083 writes "08" here, and keys5 repeats the same value.
                    wks += "07"                                                                                     '14
                    wks += "1"                                                                                      '15
                    ' Today's date as yyMMdd, so rerunning the same months on another day produces
                    ' different record text.
                    wks += Date.Today.ToString("yyMMdd")                                                            '21
                    ' Months are compared as yyyyMMdd text, which orders like dates because both
                    ' sides have eight digits. 20020515 sorts below 20020601 and uses TUKI's own
                    ' month. 20020601 and later use GetWarekiYM of what HIdukeWA returns for TUKI
                    ' with -3 and "M".
                    wks += If(wkTUKI.ToString("yyyyMMdd") < "20020601", GetWarekiYM(Date.Parse(reader.Item("tb1_TUKI"))).Substring(5, 4), GetWarekiYM(HIdukeWA(reader.Item("tb1_TUKI"), -3, "M")).Substring(5, 4))   '25
                    ' For HCD between "001" and "887", DIV is looked up in 保険者マスタ by TCD and HCD.
                    ' Any other HCD writes a single space.
                    wks += If(reader.Item("tb1_HCD") >= "001" And reader.Item("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & reader.Item("tb1_TCD") & " and " & "HCD" & "=" & reader.Item("tb1_HCD")), " ")   '28
                    ' The two hot-spring fields and the right-aligned area are left blank at fixed
                    ' widths of 13, 13 and 8 characters.
                    wks += "             "          '温泉熱量 40
                    wks += "             "          '温泉水量 53
                    wks += "        "               '右詰欄 61
                    ' Each amount is 13 characters: a sign character, "-" when negative and "0"
                    ' otherwise, followed by the absolute value zero-padded to 12 digits. For
                    ' example, -1234 gives "-000000001234" and 5678 gives "0000000005678".
                    wks += If(reader.Item("tb1_N_91A") < 0, "-" & (Math.Abs(Decimal.Parse(reader.Item("tb1_N_91A")))).ToString("000000000000"), "0" & (Math.Abs(Decimal.Parse(reader.Item("tb1_N_91A")))).ToString("000000000000"))          '入院診療食事標準負担額'解約差金YES:マイナス
                    wks += If(reader.Item("tb1_N_92A") < 0, "-" & (Math.Abs(Decimal.Parse(reader.Item("tb1_N_92A")))).ToString("000000000000"), "0" & (Math.Abs(Decimal.Parse(reader.Item("tb1_N_92A")))).ToString("000000000000"))          '食事療養
                    wks += If(reader.Item("tb1_N_93A") < 0, "-" & (Math.Abs(Decimal.Parse(reader.Item("tb1_N_93A")))).ToString("000000000000"), "0" & (Math.Abs(Decimal.Parse(reader.Item("tb1_N_93A")))).ToString("000000000000"))          '食事療養－標準負担額
                    wks += If(reader.Item("tb1_N_94A") < 0, "-" & (Math.Abs(Decimal.Parse(reader.Item("tb1_N_94A")))).ToString("000000000000"), "0" & (Math.Abs(Decimal.Parse(reader.Item("tb1_N_94A")))).ToString("000000000000"))          '生活療養
                    ' Type 07 records always carry zero in these six amount positions.
                    wks += "0000000000000"          '生活療養-標準負担額
                    wks += "0000000000000"          '全単位系3割給付分
                    wks += "0000000000000"          '全単位系　７割給付分
                    wks += "0000000000000"          '全単位系　療養給付の額
                    wks += "0000000000000"          '全単位系　費用の額
                    wks += "0000000000000"          '全単位系　保険外併用療養費の額
                    ' Local-unit amounts are reported only when 区分 is 0. Any other 区分 writes the
                    ' zero field "0000000000000", so the record length stays the same.
                    wks += If(reader.Item("tb1_区分") <> 0, "0000000000000", If(reader.Item("tb1_N_101A") < 0, "-" & (Math.Abs(Decimal.Parse(reader.Item("tb1_N_101A")))).ToString("000000000000"), "0" & (Math.Abs(Decimal.Parse(reader.Item("tb1_N_101A")))).ToString("000000000000")))    '地方単位系１割給付分
                    wks += If(reader.Item("tb1_区分") <> 0, "0000000000000", If(reader.Item("tb1_N_102A") < 0, "-" & (Math.Abs(Decimal.Parse(reader.Item("tb1_N_102A")))).ToString("000000000000"), "0" & (Math.Abs(Decimal.Parse(reader.Item("tb1_N_102A")))).ToString("000000000000")))    '地方単位系８割給付分
                    wks += If(reader.Item("tb1_区分") <> 0, "0000000000000", If(reader.Item("tb1_N_103A") < 0, "-" & (Math.Abs(Decimal.Parse(reader.Item("tb1_N_103A")))).ToString("000000000000"), "0" & (Math.Abs(Decimal.Parse(reader.Item("tb1_N_103A")))).ToString("000000000000")))    '地方単位系療養給付の額
                    wks += If(reader.Item("tb1_区分") <> 0, "0000000000000", If(reader.Item("tb1_N_104A") < 0, "-" & (Math.Abs(Decimal.Parse(reader.Item("tb1_N_104A")))).ToString("000000000000"), "0" & (Math.Abs(Decimal.Parse(reader.Item("tb1_N_104A")))).ToString("000000000000")))    '地方単位系　費用の額
                    wks += If(reader.Item("tb1_区分") <> 0, "0000000000000", If(reader.Item("tb1_N_105A") < 0, "-" & (Math.Abs(Decimal.Parse(reader.Item("tb1_N_105A")))).ToString("000000000000"), "0" & (Math.Abs(Decimal.Parse(reader.Item("tb1_N_105A")))).ToString("000000000000")))    '地方単位系　保険外併用療養費の額
                    ' keys1 receives the four-digit year of TUKI, for example "2019" for any month
                    ' in 2019.
                    If IsDBNull(wkTUKI) Then
                        keys1(DCNT) = wkNENDO.ToString("yyyy") '82
                    Else
                        keys1(DCNT) = wkTUKI.ToString("yyyy") '82
                    End If

                    ' Key form of 区分: "6N2" to "6N5" for values 2 to 5 and "6N0" for every other
                    ' value. These are the same cases that produce "N " in the record body.
                    keys2(DCNT) = If(reader.Item("tb1_区分") = 2, "6N2", If(reader.Item("tb1_区分") = 3, "6N3", If(reader.Item("tb1_区分") = 4, "6N4", If(reader.Item("tb1_区分") = 5, "6N5", "6N0")))) '86
                    keys3(DCNT) = Integer.Parse(reader.Item("tb1_TCD")).ToString("00") '88
                    keys4(DCNT) = Integer.Parse(reader.Item("tb1_HCD")).ToString("000") '91
                    keys5(DCNT) = "07"
                    ' The record text is stored after its keys, at the same index DCNT.
                    ary(DCNT) = wks
                Loop
            End If
        Catch ex As Exception
            ' The original exception is kept as the inner exception, and its message is prefixed
            ' with the method name. Records appended before the failure stay in the arrays, and
            ' DCNT keeps its advanced value.
            Throw New Exception("FDGNOS074 " & ex.Message, ex)
        Finally
            If reader IsNot Nothing Then reader.Dispose()
        End Try

        ' Reached only when the loop finishes without an exception, which includes the case where
        ' the query returns no rows.
        FDGNOS074 = True
    End Function
    ''' <summary>
    ''' Emits type "08" records using the same filter, header and keys as FDGNOS074, carrying the
    ''' late-stage elderly amounts N_106A and N_107A. The thirteen amount fields after them are
    ''' always zero.
    ''' </summary>
    Public Function FDGNOS083(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim reader As Odbc.OdbcDataReader = Nothing
        Dim SQLs As String = ""
        Dim wks As String = ""

        SQLs = "select "
        SQLs += " tb1.NENDO as tb1_NENDO"
        SQLs += ",tb1.TUKI as tb1_TUKI"
        SQLs += ",tb1.TCD as tb1_TCD"
        SQLs += ",tb1.HCD as tb1_HCD"
        SQLs += ",tb1.区分 as tb1_区分"
        ' Only the two amount columns written into type 08 records are selected, beside the key
        ' columns shared with FDGNOS074.
        SQLs += ",tb1.N_106A as tb1_N_106A"
        SQLs += ",tb1.N_107A as tb1_N_107A"
        SQLs += " from 別表N as tb1 "
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQLs = SQLs & " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD)  and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            SQLs = SQLs & " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD)    and   tb1.HCD=" & New String(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.Where(Function(c) Char.IsDigit(c)).ToArray()) & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            SQLs += " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If
        FDGNOS083 = False
        Try
            reader = db.ExecuteSql2(SQLs)
            If reader.HasRows Then
                Do While reader.Read()
                    Dim wkTUKI As Date
                    wkTUKI = reader.Item("tb1_TUKI")
                    Dim wkNENDO As Date
                    wkNENDO = reader.Item("tb1_NENDO")

                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    wks = ""
                    wks += GetWarekiYM(Date.Parse(reader.Item("tb1_NENDO"))).Substring(5, 2)
                    wks += GetWarekiYM(Date.Parse(reader.Item("tb1_TUKI"))).Substring(5, 4)
                    wks += Integer.Parse(reader.Item("tb1_TCD")).ToString("00")                                     '06
                    wks += Integer.Parse(reader.Item("tb1_HCD")).ToString("000")                                    '09
                    wks += If(reader.Item("tb1_区分") = 2, "N2", If(reader.Item("tb1_区分") = 3, "N3", If(reader.Item("tb1_区分") = 4, "N4", If(reader.Item("tb1_区分") = 5, "N5", "N "))))    '12
                    wks += "08"                                                                                     '14
                    wks += "1"                                                                                      '15
                    wks += Date.Today.ToString("yyMMdd")                                                            '21
                    wks += If(wkTUKI.ToString("yyyyMMdd") < "20020601", GetWarekiYM(Date.Parse(reader.Item("tb1_TUKI"))).Substring(5, 4), GetWarekiYM(HIdukeWA(reader.Item("tb1_TUKI"), -3, "M")).Substring(5, 4))   '25
                    wks += If(reader.Item("tb1_HCD") >= "001" And reader.Item("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & reader.Item("tb1_TCD") & " and " & "HCD" & "=" & reader.Item("tb1_HCD")), " ")   '28
                    wks += "             "          '温泉熱量 40
                    wks += "             "          '温泉水量 53
                    wks += "        "               '右詰欄 61
                    ' As with the local-unit amounts in FDGNOS074, these two are filled only when
                    ' 区分 is 0. For 区分 2, for example, both become "0000000000000". Negative values
                    ' start with "-".
                    wks += If(reader.Item("tb1_区分") <> 0, "0000000000000", If(reader.Item("tb1_N_106A") < 0, "-" & (Math.Abs(Decimal.Parse(reader.Item("tb1_N_106A")))).ToString("000000000000"), "0" & (Math.Abs(Decimal.Parse(reader.Item("tb1_N_106A")))).ToString("000000000000")))    '後期高齢者医療給付
                    wks += If(reader.Item("tb1_区分") <> 0, "0000000000000", If(reader.Item("tb1_N_107A") < 0, "-" & (Math.Abs(Decimal.Parse(reader.Item("tb1_N_107A")))).ToString("000000000000"), "0" & (Math.Abs(Decimal.Parse(reader.Item("tb1_N_107A")))).ToString("000000000000")))    '後期高齢者医療標準負担額
                    ' Thirteen fixed zero amounts follow, each 13 characters wide, so every type
                    ' 08 record has the same length.
                    wks += "0000000000000"          '高額療養費　住民税非課税対象
                    wks += "0000000000000"          '高額入院時食事療養費　標準負担額
                    wks += "0000000000000"          '特定疾病入院時食事標準負担額
                    wks += "0000000000000"          '居宅療養管理指導
                    wks += "0000000000000"          '特定入院時健康管理統計
                    wks += "0000000000000"          '訪問看護療養費
                    wks += "0000000000000"          '高額医療合算療養給付額
                    wks += "0000000000000"          '高額医療合算療養費（後期+国保）
                    wks += "0000000000000"          '高額医療合算療養費（後期+国保＋後期）
                    wks += "0000000000000"          '限度額適用差額認定額
                    wks += "0000000000000"          '療養の給付と直接関連しない
                    wks += "0000000000000"          '入院時食事療養費　標準負担差額額
                    wks += "0000000000000"          '入院時生活療養費　標準負担差額額
                    If IsDBNull(wkTUKI) Then
                        keys1(DCNT) = wkNENDO.ToString("yyyy") '82
                    Else
                        keys1(DCNT) = wkTUKI.ToString("yyyy") '82
                    End If

                    keys2(DCNT) = If(reader.Item("tb1_区分") = 2, "6N2", If(reader.Item("tb1_区分") = 3, "6N3", If(reader.Item("tb1_区分") = 4, "6N4", If(reader.Item("tb1_区分") = 5, "6N5", "6N0")))) '86
                    keys3(DCNT) = Integer.Parse(reader.Item("tb1_TCD")).ToString("00") '88
                    keys4(DCNT) = Integer.Parse(reader.Item("tb1_HCD")).ToString("000") '91
                    ' keys5 matches the record type "08" written into the record body.
                    keys5(DCNT) = "08"
                    ary(DCNT) = wks
                Loop
            End If
        Catch ex As Exception
            ' Same wrapping as in FDGNOS074, but prefixed with FDGNOS083, so the failing record
            ' type shows in the message.
            Throw New Exception("FDGNOS083 " & ex.Message, ex)
        Finally
            If reader IsNot Nothing Then reader.Dispose()
        End Try

        ' Reached only after the loop completes. Rows appended by earlier calls remain in front of
        ' this call's rows.
        FDGNOS083 = True
    End Function
End Class
End Namespace
