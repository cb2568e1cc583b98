' Reads NENF0 rows for a year range and prefecture, optionally narrowed to one insurer, and turns
' each row into a fixed-width text record held in class-level arrays. DNFOS10 validates the codes,
' builds the SELECT, then walks the reader, calling Refer against 保険者マスタ for each row's old
' insurer number and its DIV value. Each row increments DCNT, grows every array by one, and stores
' the record in ary(DCNT) with its key strings in keys1 to keys5 at the same index. Errors are
' rethrown with the method name prefixed, and the reader is disposed on every path.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    Public Function DNFOS10(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' Starts as Nothing so the Finally block can tell whether ExecuteSql2 ever returned a
        ' reader.
        Dim reader As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim w保険者番号 As String

        ' The prefecture code and any insurer code are later pasted into the SQL without quotes,
        ' so both must be numeric. An empty insurer code is allowed and selects every insurer in
        ' the prefecture.
        If Not IsNumeric(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) OrElse (gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <> "" AndAlso Not IsNumeric(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)) Then
            Throw New ArgumentException("DNFOS10 invalid code")
        End If

        sql += "select "
        sql += " tb1.NENDO as tb1_NENDO" '診療年度'
        sql += ",tb1.TCD as tb1_TCD" '都道府県コード'
        sql += ",tb1.HCD as tb1_HCD" '○保険者番号'

        sql += ",tb1.N0F136 as tb1_N0F136"
        sql += ",tb1.N0F137 as tb1_N0F137"
        sql += ",tb1.N0F138 as tb1_N0F138"
        sql += ",tb1.N0F139 as tb1_N0F139"
        sql += ",tb1.N0F140 as tb1_N0F140"
        sql += ",tb1.N0F141 as tb1_N0F141"
        sql += ",tb1.N0F142 as tb1_N0F142"
        sql += ",tb1.N0F143 as tb1_N0F143"
        sql += ",tb1.N0F144 as tb1_N0F144"
        sql += ",tb1.N0F145 as tb1_N0F145"
        sql += ",tb1.N0F146 as tb1_N0F146"
        sql += ",tb1.N0F147 as tb1_N0F147"
        sql += ",tb1.N0F148 as tb1_N0F148"
        sql += ",tb1.N0F149 as tb1_N0F149"
        sql += ",tb1.N0F150 as tb1_N0F150"


        sql += ",tb1.TUKI As tb1_TUKI"
        sql += " from NENF0 as tb1 "

        ' The two branches differ only in the extra tb1.HCD filter. Both keep rows whose insurer
        ' exists in 保険者マスタ and whose 報告マスタ.N_FPD is 1, and both drop the HCD values 901 to 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' The year bounds are quoted text with single quotes doubled, so a value such as 20'10
            ' stays inside the literal.
            sql += " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'"
            sql += "   and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString
            sql += " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            sql += " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            sql += " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'"
            sql += "   and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString
            sql += "   and   tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString
            sql += " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            sql += " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If



        DNFOS10 = False

        Try
            reader = db.ExecuteSql2(sql, -1)
            If reader.HasRows = True Then

                While reader.Read
                    Dim w過年度 As New Date
                    If Not IsDBNull(reader("tb1_TUKI")) Then
                        w過年度 = CDate(reader("tb1_TUKI"))
                    End If

                    Dim 診療年度開始 As Date = CDate(reader("tb1_NENDO"))


                    '保険者番号'

                    w保険者番号 = Refer("保険者マスタ", "OLDHCD", "TCD=" & reader("tb1_TCD") & " and " & "HCD=" & reader("tb1_HCD"))

                    ' An OLDHCD of "0" counts as no old number, so the row's own HCD is used
                    ' instead.
                    If w保険者番号 = "0" Then
                        w保険者番号 = ""
                    End If

                    ' An example: OLDHCD "0" with HCD 123 gives "123", and OLDHCD "45" gives "45".
                    ' IIf evaluates both branches, but neither one has side effects here.
                    Dim w保険者番号x As String = IIf(w保険者番号 <> "", w保険者番号, reader("tb1_HCD"))

                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' From here the query text is no longer needed, so the sql variable is reused
                    ' to build the output record for this row.
                    sql = ""

                    Dim w出力日 As New Date
                    Dim w枝番 As Double ' 枝番'

                    ' Takes the two characters starting at position 5 of GetWareki's result for
                    ' this row's NENDO. A shorter result throws, and the Catch block wraps that
                    ' error.
                    sql += GetWareki(CStr(reader("tb1_NENDO"))).Substring(5, 2) '診療年度'

                    sql += "0000"

                    ' Integer.Parse followed by "00" gives fixed widths, so TCD 7 becomes "07". On
                    ' the next line the insurer number 5 becomes "005".
                    sql += Integer.Parse(reader("tb1_TCD")).ToString("00").ToString ' 都道府県コード'

                    sql += Integer.Parse(w保険者番号x).ToString("000").ToString '保険者番号'

                    sql += "F " ' 種別'

                    sql += "10" ' 行数'

                    sql += "2"

                    ' Today's date goes into the record, so running the same data on different
                    ' days gives different records.
                    w出力日 = Date.Today()
                    sql += w出力日.ToString("yyMMdd").ToString '出力日'


                    sql += "0000"
                    ' HCD values 0, 888 and 999 always get branch "0". Any other insurer takes its
                    ' DIV from 保険者マスタ; adding 0 turns the Refer result into a number before it is
                    ' formatted with "0".
                    Dim w枝番保険者 As Boolean = reader("tb1_HCD") = 0 Or reader("tb1_HCD") = 888 Or reader("tb1_HCD") = 999
                    Dim w枝番固定 As String = "0" '枝存在しない場合の枝番'
                    w枝番 = Refer("保険者マスタ", "DIV", "TCD=" & reader("tb1_TCD") & " And " & "HCD" & "=" & reader("tb1_HCD")) + 0
                    sql += IIf(w枝番保険者, w枝番固定, w枝番.ToString("0").ToString) ' 枝番'

                    ' There are 13 + 13 + 8 = 34 blank characters before the fifteen 13-character
                    ' amount fields start.
                    sql += "             "
                    sql += "             "
                    sql += "        " ' 空白'

                    '現年度給付総額 開始'

                    sql += If(診療年度開始.ToString("yyyyMMdd") <= "20010101", IIf(reader("tb1_N0F136") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0F136"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0F136"))).ToString("000000000000")), "0000000000000")
                    ' Each amount is 13 characters: a sign ('0' or '-') followed by the 12-digit
                    ' absolute value, so -1234 gives "-000000001234". The yyyyMMdd text compares
                    ' correctly as a string because its width is fixed. For start dates after
                    ' 2001-01-01, all thirteen characters are zeros, and Decimal.Parse does not
                    ' run for them.
                    sql += If(診療年度開始.ToString("yyyyMMdd") <= "20010101", IIf(reader("tb1_N0F137") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0F137"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0F137"))).ToString("000000000000")), "0000000000000")
                    sql += If(診療年度開始.ToString("yyyyMMdd") <= "20010101", IIf(reader("tb1_N0F138") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0F138"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0F138"))).ToString("000000000000")), "0000000000000")
                    sql += If(診療年度開始.ToString("yyyyMMdd") <= "20010101", IIf(reader("tb1_N0F139") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0F139"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0F139"))).ToString("000000000000")), "0000000000000")
                    sql += If(診療年度開始.ToString("yyyyMMdd") <= "20010101", IIf(reader("tb1_N0F140") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0F140"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0F140"))).ToString("000000000000")), "0000000000000")
                    sql += If(診療年度開始.ToString("yyyyMMdd") <= "20010101", IIf(reader("tb1_N0F141") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0F141"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0F141"))).ToString("000000000000")), "0000000000000")
                    sql += If(診療年度開始.ToString("yyyyMMdd") <= "20010101", IIf(reader("tb1_N0F142") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0F142"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0F142"))).ToString("000000000000")), "0000000000000")
                    sql += If(診療年度開始.ToString("yyyyMMdd") <= "20010101", IIf(reader("tb1_N0F143") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0F143"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0F143"))).ToString("000000000000")), "0000000000000")
                    sql += If(診療年度開始.ToString("yyyyMMdd") <= "20010101", IIf(reader("tb1_N0F144") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0F144"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0F144"))).ToString("000000000000")), "0000000000000")
                    sql += If(診療年度開始.ToString("yyyyMMdd") <= "20010101", IIf(reader("tb1_N0F145") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0F145"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0F145"))).ToString("000000000000")), "0000000000000")
                    sql += If(診療年度開始.ToString("yyyyMMdd") <= "20010101", IIf(reader("tb1_N0F146") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0F146"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0F146"))).ToString("000000000000")), "0000000000000")
                    sql += If(診療年度開始.ToString("yyyyMMdd") <= "20010101", IIf(reader("tb1_N0F147") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0F147"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0F147"))).ToString("000000000000")), "0000000000000")
                    sql += If(診療年度開始.ToString("yyyyMMdd") <= "20010101", IIf(reader("tb1_N0F148") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0F148"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0F148"))).ToString("000000000000")), "0000000000000")
                    sql += If(診療年度開始.ToString("yyyyMMdd") <= "20010101", IIf(reader("tb1_N0F149") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0F149"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0F149"))).ToString("000000000000")), "0000000000000")
                    sql += If(診療年度開始.ToString("yyyyMMdd") <= "20010101", IIf(reader("tb1_N0F150") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0F150"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(reader("tb1_N0F150"))).ToString("000000000000")), "0000000000000")

                    '現年度給付総額 終了'


                    '過年度区分'
                    If w過年度 = #12:00:00 AM# Then
                        ' A null TUKI leaves w過年度 at its default of midnight, year 1. That matches
                        ' this test, so the year is taken from the row's NENDO date instead of
                        ' TUKI.
                        keys1(DCNT) = 診療年度開始.ToString("yyyy")
                    Else
                        keys1(DCNT) = w過年度.ToString("yyyy")
                    End If


                    ' The code maps HCD 0 to "161", 999 to "162", 888 to "163", and any other
                    ' insurer to "261". The test order does not matter because the three values
                    ' are distinct.
                    keys2(DCNT) = IIf(reader("tb1_HCD") = 0, "161", IIf(reader("tb1_HCD") = 999, "162", IIf(reader("tb1_HCD") = 888, "163", "261")))
                    keys3(DCNT) = Integer.Parse(reader("tb1_TCD")).ToString("00").ToString 'TCD'

                    ' Uses the same padded number as the record, so a row whose old number
                    ' replaced its HCD gets that old number as its key.
                    keys4(DCNT) = Integer.Parse(w保険者番号x).ToString("000").ToString   'HCD'

                    ' Matches the "10" written into the record's row-count field above.
                    keys5(DCNT) = "10" '行数'

                    ' The record goes into the same slot as its keys, which keeps ary and keys1 to
                    ' keys5 aligned by index.
                    ary(DCNT) = sql

                End While

            End If

        Catch ex As Exception
            ' Wraps the original exception as the inner exception, so the caller keeps the first
            ' stack trace and sees the method name in the message.
            Throw New Exception("DNFOS10 " & ex.Message, ex)
        Finally
            ' Runs after a normal finish or a failure, so the reader is released before the
            ' exception leaves the method.
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
        End Try

        ' The method also returns True when no rows matched. In that case DCNT and the arrays are
        ' left unchanged.
        DNFOS10 = True

    End Function

End Class
End Namespace
