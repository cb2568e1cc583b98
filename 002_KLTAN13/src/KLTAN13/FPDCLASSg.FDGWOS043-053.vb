' Turns rows of 入所老人 into fixed-width text records and appends them to the class-level arrays:
' FDGWOS043 writes form "04" records and FDGWOS053 writes form "05" records. Each method builds a
' filtered SQL query, reads it through db.ExecuteSql2, and formats one record per row into
' ary(DCNT). It also fills keys1 to keys5 at the same index with year, group, prefecture, insurer
' and form values. Neither method resets DCNT, so records from successive calls pile up one after
' another in the same shared arrays.
Namespace KLTAN13
Partial Public Class FPDCLASSg

    '保険者コード

    '2009.02.23
    '--------------------------------------------------
    Public Function FDGWOS043(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' Returns True once every selected row has been appended. An empty result also returns
        ' True, with DCNT and the arrays left untouched.
        Dim myReader As Odbc.OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim out As String = ""

        'select()
        sql = ""
        ' Each column is aliased with a tb1_ prefix, and the loop below reads fields only by these
        ' aliases.
        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.W51 as tb1_W51"
        sql &= ",tb1.W52 as tb1_W52"
        sql &= ",tb1.W53 as tb1_W53"
        sql &= ",tb1.W54 as tb1_W54"
        sql &= ",tb1.W55 as tb1_W55"
        sql &= ",tb1.W56 as tb1_W56"
        sql &= ",tb1.W57 as tb1_W57"
        sql &= ",tb1.W59 as tb1_W59"
        sql &= ",tb1.W60 as tb1_W60"

        'from
        sql &= " from 入所老人 as tb1 "

        'where
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Both branches share the same filters: the TUKI range, the insurer existing in
            ' 保険者マスタ, insurer codes 901 to 914 excluded, DIV=1, and NENDO from 2008/01/01 on. The
            ' Else branch only adds the insurer equality.
            sql &= " where "
            ' Doubling single quotes keeps a quote typed in either month inside its string
            ' literal. The values are compared exactly as given, so they must be in a form the
            ' TUKI column compares correctly.
            sql &= " " & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'"
            sql &= " and " & " " & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) "
            ' The codes are listed one by one as quoted strings, so none of 901 to 914 ever
            ' reaches the output.
            sql &= " and " & " " & " " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
            sql &= " " & " and  " & " " & " " & "  tb1.DIV=1"
            sql &= "   and tb1.NENDO >= '2008/01/01'"
        Else
            sql &= " where "
            sql &= " " & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'"
            sql &= " and " & " " & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) "
            ' Every non-digit is stripped and the rest is appended unquoted. For example, "12a3"
            ' becomes tb1.HCD=123.
            sql &= "   and " & " " & " tb1.HCD=" & New String(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.Where(Function(c) Char.IsDigit(c)).ToArray())
            sql &= " and " & " " & " " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
            sql &= " " & " and  " & " " & " " & "  tb1.DIV=1"
            sql &= "   and tb1.NENDO >= '2008/01/01'"
        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            ' Val reads leading digits as a number: "13" and "13abc" both give 13, while "abc"
            ' gives 0.
            sql &= " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        ' Any exception below is rethrown, so a failure reaches the caller as an exception and
        ' never as a False return.
        FDGWOS043 = False
        Try
            myReader = db.ExecuteSql2(sql)
            If myReader.HasRows = True Then
                While myReader.Read
                    Dim nendo1 As Date
                    Dim nendo2 As Date

                    ' TUKI and NENDO must both convert to dates; a NULL or unparsable value throws
                    ' and aborts the whole call.
                    nendo1 = CDate(myReader("tb1_TUKI"))
                    nendo2 = CDate(myReader("tb1_NENDO"))

                    ' The counter rises before the record is built, so the new record's index is
                    ' the new DCNT. If formatting later in this row throws, that slot stays empty.
                    ' keys0 grows in step with the others but is not filled here.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    out = ""
                    ' A fixed slice of the era-style string is taken: two characters for the year
                    ' of NENDO and four for the month of TUKI.
                    out &= GetWarekiYM(myReader("tb1_NENDO")).Substring(5, 2) '年度
                    out &= GetWarekiYM(myReader("tb1_TUKI")).Substring(5, 4) '月
                    out &= Integer.Parse(myReader("tb1_TCD")).ToString("00") '都道府県コード
                    out &= Integer.Parse(myReader("tb1_HCD")).ToString("000") '保険者コード
                    out &= "W " '帳票種別
                    out &= "04" '帳票番号
                    out &= "1" '所番号
                    out &= DateTime.Today.ToString("yyMMdd")   'データ作成年月日
                    ' The yyyyMMdd strings are compared as text, which orders them like dates. For
                    ' example, a TUKI of 2002-05-01 gives "20020501", which is below the cutoff,
                    ' so an offset of -2 is passed; a TUKI of 2015-04-01 passes -3.
                    out &= If(nendo1.ToString("yyyyMMdd") < "20020601", GetWarekiYM(HIdukeWA(myReader("tb1_TUKI"), CStr(-2), "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(myReader("tb1_TUKI"), CStr(-3), "M")).Substring(5, 4)) '調査年月
                    ' The DIV column of 保険者マスタ is looked up only for insurer codes between "001"
                    ' and "887". Any other code writes a single space in its place.
                    out &= If(myReader("tb1_HCD") >= "001" And myReader("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & myReader("tb1_TCD") & " and " & "HCD" & "=" & myReader("tb1_HCD")), " ")
                    out &= "             "  '空白
                    out &= "             " '空白
                    out &= "        " '措置年月日 2014/08/26
                    ' Five all-zero 13-character fields come first. With the ten amount fields
                    ' after them, this method writes fifteen 13-character fields after the blanks.
                    out &= "0000000000000"  '合計
                    out &= "0000000000000"  '身上①
                    out &= "0000000000000"  '身上②
                    out &= "0000000000000"  '生活①
                    out &= "0000000000000"  '生活②
                    '---↓↓2015/02/27↓↓-------------------------------------------------
                    If myReader("tb1_W51") >= 0 Then
                        ' Each amount becomes one sign character, "0" or "-", followed by its
                        ' absolute value padded to 12 digits. For example, -1234 gives
                        ' "-000000001234" and 500 gives "0000000000500". Fractions are rounded to
                        ' a whole number, and a value with more than 12 digits makes the field,
                        ' and so the record, longer.
                        out &= "0" & (Math.Abs(Decimal.Parse(myReader("tb1_W51")))).ToString("000000000000")  '合計
                    Else
                        out &= "-" & (Math.Abs(Decimal.Parse(myReader("tb1_W51")))).ToString("000000000000")  '合計
                    End If

                    If myReader("tb1_W52") >= 0 Then
                        out &= "0" & (Math.Abs(Decimal.Parse(myReader("tb1_W52")))).ToString("000000000000")    '身上①
                    Else
                        out &= "-" & (Math.Abs(Decimal.Parse(myReader("tb1_W52")))).ToString("000000000000")    '身上①
                    End If

                    If myReader("tb1_W53") >= 0 Then
                        out &= "0" & (Math.Abs(Decimal.Parse(myReader("tb1_W53")))).ToString("000000000000")    '身上②
                    Else
                        out &= "-" & (Math.Abs(Decimal.Parse(myReader("tb1_W53")))).ToString("000000000000")    '身上②
                    End If

                    If myReader("tb1_W54") >= 0 Then
                        out &= "0" & (Math.Abs(Decimal.Parse(myReader("tb1_W54")))).ToString("000000000000")    '生活①
                    Else
                        out &= "-" & (Math.Abs(Decimal.Parse(myReader("tb1_W54")))).ToString("000000000000")    '生活①
                    End If

                    If myReader("tb1_W55") >= 0 Then
                        out &= "0" & (Math.Abs(Decimal.Parse(myReader("tb1_W55")))).ToString("000000000000")    '生活②
                    Else
                        out &= "-" & (Math.Abs(Decimal.Parse(myReader("tb1_W55")))).ToString("000000000000")    '生活②
                    End If

                    If myReader("tb1_W56") >= 0 Then
                        out &= "0" & (Math.Abs(Decimal.Parse(myReader("tb1_W56")))).ToString("000000000000")  '浴槽が整備されていない　
                    Else
                        out &= "-" & (Math.Abs(Decimal.Parse(myReader("tb1_W56")))).ToString("000000000000")  '浴槽が整備されていない　
                    End If

                    If myReader("tb1_W57") >= 0 Then
                        out &= "0" & (Math.Abs(Decimal.Parse(myReader("tb1_W57")))).ToString("000000000000")  '居室以上　防火対象建物と認められる
                    Else
                        out &= "-" & (Math.Abs(Decimal.Parse(myReader("tb1_W57")))).ToString("000000000000")  '居室以上　防火対象建物と認められる
                    End If

                    ' A zero field sits between W57 and W59; no column is read for it.
                    out &= "0000000000000"

                    If myReader("tb1_W59") >= 0 Then
                        out &= "0" & (Math.Abs(Decimal.Parse(myReader("tb1_W59")))).ToString("000000000000")
                    Else
                        out &= "-" & (Math.Abs(Decimal.Parse(myReader("tb1_W59")))).ToString("000000000000")
                    End If

                    If myReader("tb1_W60") >= 0 Then
                        out &= "0" & (Math.Abs(Decimal.Parse(myReader("tb1_W60")))).ToString("000000000000")
                    Else
                        out &= "-" & (Math.Abs(Decimal.Parse(myReader("tb1_W60")))).ToString("000000000000")
                    End If

                    '---↑↑2015/02/27↑↑-------------------------------------------------
                    'PGID+YYYY

                    If IsDBNull(nendo1) Then
                        ' Because nendo1 is a Date, the check is false, so keys1 gets the
                        ' four-digit calendar year of TUKI.
                        keys1(DCNT) = nendo2.ToString("yyyy")
                    Else
                        keys1(DCNT) = nendo1.ToString("yyyy")
                    End If

                    'PGID+MM+GG SS
                    Dim dbMM As String = nendo1.ToString("yyyyMMdd").ToString.Substring(4, 2)
                    Dim ckMM As String = "04"

                    ' "4W0" is chosen only when TUKI falls in April or May and its year differs
                    ' from NENDO's year. For example, TUKI 2015-04-01 with NENDO 2014-04-01 gives
                    ' "4W0", while TUKI 2015-06-01 gives "7W0".
                    If (dbMM = ckMM Or dbMM = "05") And nendo2.ToString("yyyyMMdd").ToString.Substring(0, 4) <> nendo1.ToString("yyyyMMdd").ToString.Substring(0, 4) Then
                        '年度マスタの０４
                        keys2(DCNT) = "4W0"
                    Else
                        keys2(DCNT) = "7W0"
                    End If

                    '都道府県コード
                    keys3(DCNT) = Integer.Parse(myReader("tb1_TCD")).ToString("00")

                    '保険者コード
                    keys4(DCNT) = Integer.Parse(myReader("tb1_HCD")).ToString("000")
                    '帳票番号
                    keys5(DCNT) = "04"

                    ' The finished record shares index DCNT with its key values, which keeps the
                    ' arrays aligned position by position.
                    ary(DCNT) = out
                End While
            End If

        Catch ex As Exception
            ' Any error, from the query or from parsing a row, is rethrown with the method name in
            ' front and the original exception kept as the inner exception.
            Throw New Exception(" FDGWOS043 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finishes or throws.
            If myReader IsNot Nothing Then myReader.Dispose()
        End Try

        ' Reached only when no exception escaped.
        FDGWOS043 = True
    End Function

    '2009.02.23
    Public Function FDGWOS053(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' Follows the same query, filter, header and key steps as FDGWOS043, but writes form "05".
        ' Its amount fields come from W61, W62, W63 and W65 instead of W51 to W60.
        Dim myReader As Odbc.OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim out As String = ""

        'select()
        sql = ""
        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        ' Only four amount columns are read; the remaining amount positions are written as zero
        ' fields below.
        sql &= ",tb1.W61 as tb1_W61"
        sql &= ",tb1.W62 as tb1_W62"
        sql &= ",tb1.W63 as tb1_W63"
        sql &= ",tb1.W65 as tb1_W65"

        'from
        sql &= " from 入所老人 as tb1 "

        'where
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql &= " where "
            sql &= " " & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'"
            sql &= " and " & " " & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) "
            sql &= " and " & " " & " " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
            sql &= " " & " and  " & " " & " " & "  tb1.DIV=1"
            sql &= "   and tb1.NENDO >= '2008/01/01'"
        Else
            sql &= " where "
            sql &= " " & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'"
            sql &= " and " & " " & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) "
            ' As in FDGWOS043, digits are kept and appended unquoted, and Val turns the prefecture
            ' text into a number.
            sql &= "   and " & " " & " tb1.HCD=" & New String(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.Where(Function(c) Char.IsDigit(c)).ToArray())
            sql &= " and " & " " & " " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
            sql &= " " & " and  " & " " & " " & "  tb1.DIV=1"
            sql &= "   and tb1.NENDO >= '2008/01/01'"
        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            sql &= " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        FDGWOS053 = False
        Try
            myReader = db.ExecuteSql2(sql)
            If myReader.HasRows = True Then
                While myReader.Read
                    Dim nendo1 As Date
                    Dim nendo2 As Date

                    nendo1 = CDate(myReader("tb1_TUKI"))
                    nendo2 = CDate(myReader("tb1_NENDO"))

                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    out = ""
                    out &= GetWarekiYM(myReader("tb1_NENDO")).Substring(5, 2) '年度
                    out &= GetWarekiYM(myReader("tb1_TUKI")).Substring(5, 4) '月
                    out &= Integer.Parse(myReader("tb1_TCD")).ToString("00") '都道府県コード
                    out &= Integer.Parse(myReader("tb1_HCD")).ToString("000") '保険者コード
                    out &= "W " '帳票種別
                    out &= "05" '帳票番号
                    out &= "1" '所番号
                    out &= DateTime.Today.ToString("yyMMdd")   'データ作成年月日
                    ' Uses the same cutoff rule as FDGWOS043: TUKI before 2002-06-01 passes an
                    ' offset of -2, and any later TUKI passes -3.
                    out &= If(nendo1.ToString("yyyyMMdd") < "20020601", GetWarekiYM(HIdukeWA(myReader("tb1_TUKI"), CStr(-2), "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(myReader("tb1_TUKI"), CStr(-3), "M")).Substring(5, 4)) '調査年月
                    out &= If(myReader("tb1_HCD") >= "001" And myReader("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & myReader("tb1_TCD") & " and " & "HCD" & "=" & myReader("tb1_HCD")), " ")
                    out &= "             "  '空白
                    out &= "             " '空白
                    out &= "        " '措置年月日 2014/08/26
                    '---↓↓2015/02/27↓↓-------------------------------------------------
                    If myReader("tb1_W61") >= 0 Then
                        out &= "0" & (Math.Abs(Decimal.Parse(myReader("tb1_W61")))).ToString("000000000000")  '合計
                    Else
                        out &= "-" & (Math.Abs(Decimal.Parse(myReader("tb1_W61")))).ToString("000000000000")  '合計
                    End If

                    If myReader("tb1_W62") >= 0 Then
                        out &= "0" & (Math.Abs(Decimal.Parse(myReader("tb1_W62")))).ToString("000000000000")    '身上①
                    Else
                        out &= "-" & (Math.Abs(Decimal.Parse(myReader("tb1_W62")))).ToString("000000000000")    '身上①
                    End If

                    If myReader("tb1_W63") >= 0 Then
                        out &= "0" & (Math.Abs(Decimal.Parse(myReader("tb1_W63")))).ToString("000000000000")    '身上②
                    Else
                        out &= "-" & (Math.Abs(Decimal.Parse(myReader("tb1_W63")))).ToString("000000000000")    '身上②
                    End If

                    ' A zero field sits between W63 and W65; no column is read for it.
                    out &= "0000000000000"
                    If myReader("tb1_W65") >= 0 Then
                        out &= "0" & (Math.Abs(Decimal.Parse(myReader("tb1_W65")))).ToString("000000000000")    '生活②
                    Else
                        out &= "-" & (Math.Abs(Decimal.Parse(myReader("tb1_W65")))).ToString("000000000000")    '生活②
                    End If


                    '---↑↑2015/02/27↑↑-------------------------------------------------

                    out &= "0000000000000"  '変更あり
                    ' Together with the four read amounts, one zero field and the zero field
                    ' above, this makes fifteen 13-character fields after the blanks, matching
                    ' FDGWOS043's count.
                    out &= "0000000000000"  '変更なし
                    out &= "0000000000000"  '居室面積
                    out &= "0000000000000"  '共同生活面積
                    out &= "0000000000000"  '便所面積
                    out &= "0000000000000"  '食堂面積
                    out &= "0000000000000"  '浴槽面積
                    out &= "0000000000000"  '衛生材料費
                    out &= "0000000000000"  '介護材料費
                    out &= "0000000000000"  '日常生活品費

                    'PGID+YYYY
                    If IsDBNull(nendo1) Then
                        keys1(DCNT) = nendo2.ToString("yyyy")
                    Else
                        keys1(DCNT) = nendo1.ToString("yyyy")
                    End If

                    'PGID+MM+GG SS
                    Dim dbMM As String = nendo1.ToString("yyyyMMdd").ToString.Substring(4, 2)
                    Dim ckMM As String = "04"

                    ' Uses the same April/May year-mismatch rule as FDGWOS043 to choose "4W0" or
                    ' "7W0".
                    If (dbMM = ckMM Or dbMM = "05") And nendo2.ToString("yyyyMMdd").ToString.Substring(0, 4) <> nendo1.ToString("yyyyMMdd").ToString.Substring(0, 4) Then
                        '年度マスタの０４
                        keys2(DCNT) = "4W0"
                    Else
                        keys2(DCNT) = "7W0"
                    End If

                    '都道府県コード
                    keys3(DCNT) = Integer.Parse(myReader("tb1_TCD")).ToString("00")

                    '保険者コード
                    keys4(DCNT) = Integer.Parse(myReader("tb1_HCD")).ToString("000")
                    '帳票番号
                    keys5(DCNT) = "05"

                    ' Stored at the same DCNT index as keys1 to keys5, which here carry form
                    ' number "05".
                    ary(DCNT) = out
                End While
            End If

        Catch ex As Exception
            ' Error messages carry this method's name, so a caller can tell which form failed.
            Throw New Exception(" FDGWOS053 " & ex.Message, ex)
        Finally
            If myReader IsNot Nothing Then myReader.Dispose()
        End Try

        ' Completion with zero or more appended rows is reported as True.
        FDGWOS053 = True
    End Function

End Class
End Namespace
