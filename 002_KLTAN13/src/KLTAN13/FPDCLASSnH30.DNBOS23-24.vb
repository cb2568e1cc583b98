' Builds fixed-width report records from NENB02 rows and appends them to the shared arrays ary and
' keys1 to keys5, indexed by the shared counter DCNT. DNBOS23 and DNBOS24 run the same query,
' filtered by the NENDO range, the TCD and optionally one HCD. They also build the same header and
' keys. DNBOS23 carries the four N0B331 to N0B334 amounts under type code 23, while DNBOS24 writes
' only zero amounts under code 24. DCNT and the arrays only grow here, so each call appends after
' whatever earlier calls left. The two private helpers escape the year text and normalize the
' numeric codes before they are spliced into SQL.
Imports System.Data.Odbc
Imports System.Globalization
Imports System.Web.UI

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Appends one record per matching NENB02 row to ary and the key arrays. It returns True on
    ''' success and otherwise throws, so a caller never sees the False assigned before the Try.
    ''' </summary>
    Public Function DNBOS23(ByVal g開始年度 As String, ByVal g終了年度 As String,
                            ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                            ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' Doubling single quotes keeps the year text inside the quoted literals of the BETWEEN
        ' clause.
        g開始年度 = DNBOS23QuoteSqlText(g開始年度)
        g終了年度 = DNBOS23QuoteSqlText(g終了年度)
        ' Parsing as Long rejects non-numeric text before it reaches the unquoted TCD comparison.
        ' This runs outside the Try, so a bad value throws FormatException or OverflowException
        ' without the DNBOS23 prefix.
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = FormatSqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        ' An empty HCD means every HCD of the TCD and is not parsed, since Long.Parse would throw
        ' on it. Nothing compares equal to an empty string in Visual Basic and takes the same
        ' path.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <> "" Then
            gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = FormatSqlNumber(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
        End If

        Dim SqlStr As String
        Dim drINPUTCSV As OdbcDataReader = Nothing
        Dim strRECORD As String
        ' *****************************************************************
        ' * 26年度以降 報告書抽出
        ' *****************************************************************
        SqlStr = ""
        strRECORD = ""

        SqlStr = "select "

        ' Columns get a tb1_ prefix because the read loop looks them up by these alias names.
        SqlStr = SqlStr & " tb1.NENDO as tb1_NENDO"
        SqlStr = SqlStr & ",tb1.TCD as tb1_TCD"
        SqlStr = SqlStr & ",tb1.HCD as tb1_HCD"
        SqlStr = SqlStr & ",tb1.N0B331 as tb1_N0B331"
        SqlStr = SqlStr & ",tb1.N0B332 as tb1_N0B332"
        SqlStr = SqlStr & ",tb1.N0B333 as tb1_N0B333"
        SqlStr = SqlStr & ",tb1.N0B334 as tb1_N0B334"
        SqlStr = SqlStr & ",tb1.TUKI As tb1_TUKI"
        SqlStr = SqlStr & " from NENB02 as tb1 "
        ' * ｹﾝ指定あり
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Takes rows for every HCD of the TCD whose pair exists in 保険者マスタ, whose N_FPD in
            ' 報告マスタ is 1, and whose HCD is not 901 through 914. A pair with no 報告マスタ row makes the
            ' subquery NULL, so the row is dropped.
            SqlStr = SqlStr & " where " & " " &
"tb1.NENDO between '" & g開始年度 &
"' and '" & g終了年度 & "' " &
"  and " &
"  tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " and " &
"  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
" and " & " " &
" (select N_FPD from 報告マスタ where TCD=tb1.TCD  " &
" and   HCD=tb1.HCD)=1 and " &
" (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Same conditions, narrowed to the single normalized HCD.
            SqlStr = SqlStr & " where " & " " &
"tb1.NENDO between '" & g開始年度 & "' and '" & g終了年度 & "' " &
"  and " &
"  tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " " &
"  and " &
"  tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " and " &
"  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
" and " & " " &
" (select N_FPD from 報告マスタ where TCD=tb1.TCD  " &
" and " &
"  HCD=tb1.HCD)=1 and " &
" (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DNBOS23 = False
        Try
            ' The reader is read forward once, and the Finally below disposes it whether the loop
            ' completes or throws.
            drINPUTCSV = db.ExecuteSql2(SqlStr, -1)

            If drINPUTCSV.HasRows() Then
                Do While drINPUTCSV.Read()
                    ' Date cannot hold DBNull, so a null TUKI keeps the default Date value, which
                    ' the key step later tests to fall back to NENDO.
                    Dim TUKI As Date = Nothing
                    If Not IsDBNull(drINPUTCSV("tb1_TUKI")) Then
                        TUKI = drINPUTCSV("tb1_TUKI")
                    End If
                    Dim NENDO As Date = drINPUTCSV("tb1_NENDO")

                    ' Looks up OLDHCD for the row's TCD and HCD. A result of "0" is cleared so the
                    ' row's own HCD is used in the record and in keys4.
                    Dim TBLHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & drINPUTCSV("tb1_TCD") & " and " & "HCD=" & drINPUTCSV("tb1_HCD"))
                    If TBLHCD = "0" Then
                        TBLHCD = ""
                    End If

                    Dim HCD_STR As String
                    HCD_STR = IIf(TBLHCD <> "", TBLHCD, drINPUTCSV("tb1_HCD"))

                    ' DCNT is raised before the arrays grow, so the new record sits at the new
                    ' DCNT and all arrays share one upper bound. ReDim Preserve copies each array
                    ' on every row. keys0 is resized but not filled here.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    strRECORD = ""
                    ' The record starts with two characters from index 5 of the GetWareki text for
                    ' NENDO, then four zeros, the TCD as two digits and HCD_STR as three. For
                    ' example, TCD 1 and HCD_STR 12 give "01012".
                    strRECORD = strRECORD & GetWareki(drINPUTCSV("tb1_NENDO")).Substring(5, 2)
                    strRECORD = strRECORD & "0000"
                    strRECORD = strRECORD & Integer.Parse(drINPUTCSV("tb1_TCD")).ToString("00").ToString
                    strRECORD = strRECORD & Integer.Parse(HCD_STR).ToString("000").ToString
                    ' Fixed tokens "B ", type code 23 and "2" come next, then today's date as
                    ' yyMMdd, so the same data yields a different record on another day.
                    strRECORD = strRECORD & "B "
                    strRECORD = strRECORD & "23"
                    strRECORD = strRECORD & "2"
                    strRECORD = strRECORD & Date.Today.ToString("yyMMdd").ToString
                    strRECORD = strRECORD & "0000"
                    ' The division digit is "0" for HCD 0, 888 and 999, and otherwise DIV from
                    ' 保険者マスタ. IIf evaluates both branches, so the DIV lookup and its numeric
                    ' conversion run for every row, including those three.
                    strRECORD = strRECORD & IIf(drINPUTCSV("tb1_HCD") = 0 Or drINPUTCSV("tb1_HCD") = 888 Or drINPUTCSV("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & drINPUTCSV("tb1_TCD") & " And " & "HCD" & "=" & drINPUTCSV("tb1_HCD")) + 0).ToString("0").ToString)
                    ' 34 blanks pad the header, which is 61 characters when the division digit is
                    ' one character.
                    strRECORD = strRECORD & "             "
                    strRECORD = strRECORD & "             "
                    strRECORD = strRECORD & "        "
                    ' Each amount is 13 characters: "0" for zero or positive and "-" for negative,
                    ' then the absolute value in 12 digits. For example, -1234 becomes
                    ' "-000000001234" and 56 becomes "0000000000056".
                    strRECORD = strRECORD & IIf(drINPUTCSV("tb1_N0B331") >= 0, "0" & Math.Abs(Decimal.Parse(drINPUTCSV("tb1_N0B331"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(drINPUTCSV("tb1_N0B331"))).ToString("000000000000"))
                    strRECORD = strRECORD & IIf(drINPUTCSV("tb1_N0B332") >= 0, "0" & Math.Abs(Decimal.Parse(drINPUTCSV("tb1_N0B332"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(drINPUTCSV("tb1_N0B332"))).ToString("000000000000"))
                    strRECORD = strRECORD & IIf(drINPUTCSV("tb1_N0B333") >= 0, "0" & Math.Abs(Decimal.Parse(drINPUTCSV("tb1_N0B333"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(drINPUTCSV("tb1_N0B333"))).ToString("000000000000"))
                    strRECORD = strRECORD & IIf(drINPUTCSV("tb1_N0B334") >= 0, "0" & Math.Abs(Decimal.Parse(drINPUTCSV("tb1_N0B334"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(drINPUTCSV("tb1_N0B334"))).ToString("000000000000"))
                    ' Eleven more zero-filled 13-character fields bring the amounts to fifteen.
                    ' That makes the record 256 characters when every variable part has its
                    ' expected width.
                    strRECORD = strRECORD & "0000000000000"
                    strRECORD = strRECORD & "0000000000000"
                    strRECORD = strRECORD & "0000000000000"
                    strRECORD = strRECORD & "0000000000000"
                    strRECORD = strRECORD & "0000000000000"
                    strRECORD = strRECORD & "0000000000000"
                    strRECORD = strRECORD & "0000000000000"
                    strRECORD = strRECORD & "0000000000000"
                    strRECORD = strRECORD & "0000000000000"
                    strRECORD = strRECORD & "0000000000000"
                    strRECORD = strRECORD & "0000000000000"

                    ' keys1 is the year of TUKI when present, otherwise the year of NENDO.
                    If TUKI = Nothing Then
                        keys1(DCNT) = NENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = TUKI.ToString("yyyy")
                    End If
                    ' keys2 maps HCD 0 to 121, 999 to 122, 888 to 123 and any other HCD to 221. It
                    ' tests the row's HCD, not HCD_STR.
                    keys2(DCNT) = IIf(drINPUTCSV("tb1_HCD") = 0, "121", IIf(drINPUTCSV("tb1_HCD") = 999, "122", IIf(drINPUTCSV("tb1_HCD") = 888, "123", "221")))
                    keys3(DCNT) = Integer.Parse(drINPUTCSV("tb1_TCD")).ToString("00").ToString
                    ' keys3 and keys4 repeat the padded TCD and HCD_STR from the record, and keys5
                    ' repeats its type code, so each key array stays parallel to ary at index
                    ' DCNT.
                    keys4(DCNT) = Integer.Parse(HCD_STR).ToString("000").ToString
                    keys5(DCNT) = "23"

                    ary(DCNT) = strRECORD

                Loop
            End If
        Catch ex As Exception
            ' Wraps any failure with the method name and keeps the original as InnerException.
            ' Rows appended before the failure stay in the arrays and in DCNT.
            Throw New Exception("DNBOS23 " & ex.Message, ex)
        Finally
            If drINPUTCSV IsNot Nothing Then drINPUTCSV.Dispose()
        End Try
        DNBOS23 = True
    End Function
    ''' <summary>
    ''' Works like DNBOS23, but no amount columns are selected and every amount field in the record
    ''' is zero.
    ''' </summary>
    Public Function DNBOS24(ByVal g開始年度 As String, ByVal g終了年度 As String,
                            ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                            ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        g開始年度 = DNBOS23QuoteSqlText(g開始年度)
        g終了年度 = DNBOS23QuoteSqlText(g終了年度)
        ' As in DNBOS23, a non-numeric TCD or HCD throws here, before the Try, without the
        ' method-name prefix.
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = FormatSqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <> "" Then
            gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = FormatSqlNumber(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
        End If

        Dim SqlStr As String
        Dim drINPUTCSV As OdbcDataReader = Nothing
        Dim strRECORD As String
        ' *****************************************************************
        ' * 26年度以降 報告書抽出
        ' *****************************************************************
        SqlStr = ""
        strRECORD = ""

        SqlStr = "select "

        SqlStr = SqlStr & " tb1.NENDO as tb1_NENDO"
        SqlStr = SqlStr & ",tb1.TCD as tb1_TCD"
        SqlStr = SqlStr & ",tb1.HCD as tb1_HCD"
        SqlStr = SqlStr & ",tb1.TUKI As tb1_TUKI"
        SqlStr = SqlStr & " from NENB02 as tb1 "
        ' * ｹﾝ指定あり
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Same filters as DNBOS23, so both methods produce records for the same set of rows.
            SqlStr = SqlStr & " where " & " " &
            "tb1.NENDO between '" & g開始年度 &
            "' and '" & g終了年度 & "' " &
            "  and " &
            "  tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " and " &
            "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
            " and " & " " &
            " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " &
            " and   HCD=tb1.HCD)=1 and " &
            " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            SqlStr = SqlStr & " where " & " " &
            "tb1.NENDO between '" & g開始年度 & "' and '" & g終了年度 & "' " &
            "  and " &
            "  tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " " &
            "  and " &
            "  tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " and " &
            "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
            " and " & " " &
            " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " &
            " and " &
            "  HCD=tb1.HCD)=1 and " &
            " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DNBOS24 = False
        Try
            drINPUTCSV = db.ExecuteSql2(SqlStr, -1)

            If drINPUTCSV.HasRows() Then
                Do While drINPUTCSV.Read()
                    Dim TUKI As Date = Nothing
                    If Not IsDBNull(drINPUTCSV("tb1_TUKI")) Then
                        TUKI = drINPUTCSV("tb1_TUKI")
                    End If
                    Dim NENDO As Date = drINPUTCSV("tb1_NENDO")

                    Dim TBLHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & drINPUTCSV("tb1_TCD") & " and " & "HCD=" & drINPUTCSV("tb1_HCD"))
                    If TBLHCD = "0" Then
                        TBLHCD = ""
                    End If

                    Dim HCD_STR As String
                    HCD_STR = IIf(TBLHCD <> "", TBLHCD, drINPUTCSV("tb1_HCD"))

                    ' Grows the same shared arrays as DNBOS23, so records from both methods
                    ' interleave only in call order.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    strRECORD = ""
                    strRECORD = strRECORD & GetWareki(drINPUTCSV("tb1_NENDO")).Substring(5, 2)
                    strRECORD = strRECORD & "0000"
                    strRECORD = strRECORD & Integer.Parse(drINPUTCSV("tb1_TCD")).ToString("00").ToString
                    strRECORD = strRECORD & Integer.Parse(HCD_STR).ToString("000").ToString
                    strRECORD = strRECORD & "B "
                    ' Type code 24, here and in keys5, is what separates these records from
                    ' DNBOS23's.
                    strRECORD = strRECORD & "24"
                    strRECORD = strRECORD & "2"
                    strRECORD = strRECORD & Date.Today.ToString("yyMMdd").ToString
                    strRECORD = strRECORD & "0000"
                    strRECORD = strRECORD & IIf(drINPUTCSV("tb1_HCD") = 0 Or drINPUTCSV("tb1_HCD") = 888 Or drINPUTCSV("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & drINPUTCSV("tb1_TCD") & " And " & "HCD" & "=" & drINPUTCSV("tb1_HCD")) + 0).ToString("0").ToString)
                    strRECORD = strRECORD & "             "
                    strRECORD = strRECORD & "             "
                    strRECORD = strRECORD & "        "
                    ' Fifteen zero-filled 13-character fields keep the 256-character width of a
                    ' DNBOS23 record.
                    strRECORD = strRECORD & "0000000000000"
                    strRECORD = strRECORD & "0000000000000"
                    strRECORD = strRECORD & "0000000000000"
                    strRECORD = strRECORD & "0000000000000"
                    strRECORD = strRECORD & "0000000000000"
                    strRECORD = strRECORD & "0000000000000"
                    strRECORD = strRECORD & "0000000000000"
                    strRECORD = strRECORD & "0000000000000"
                    strRECORD = strRECORD & "0000000000000"
                    strRECORD = strRECORD & "0000000000000"
                    strRECORD = strRECORD & "0000000000000"
                    strRECORD = strRECORD & "0000000000000"
                    strRECORD = strRECORD & "0000000000000"
                    strRECORD = strRECORD & "0000000000000"
                    strRECORD = strRECORD & "0000000000000"

                    If TUKI = Nothing Then
                        keys1(DCNT) = NENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = TUKI.ToString("yyyy")
                    End If
                    keys2(DCNT) = IIf(drINPUTCSV("tb1_HCD") = 0, "121", IIf(drINPUTCSV("tb1_HCD") = 999, "122", IIf(drINPUTCSV("tb1_HCD") = 888, "123", "221")))
                    keys3(DCNT) = Integer.Parse(drINPUTCSV("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(HCD_STR).ToString("000").ToString
                    keys5(DCNT) = "24"

                    ary(DCNT) = strRECORD

                Loop
            End If
        Catch ex As Exception
            ' Same wrapping as DNBOS23, prefixed with this method's name.
            Throw New Exception("DNBOS24 " & ex.Message, ex)
        Finally
            If drINPUTCSV IsNot Nothing Then drINPUTCSV.Dispose()
        End Try
        DNBOS24 = True
    End Function

    ''' <summary>
    ''' Doubles each single quote so the value cannot close the literal it is placed in, e.g. O'K
    ''' becomes O''K. Nothing is returned as is and concatenates as an empty string.
    ''' </summary>
    Private Shared Function DNBOS23QuoteSqlText(ByVal value As String) As String
        If value Is Nothing Then
            Return value
        End If
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Trims, parses as a 64-bit integer with the invariant culture and prints it back, so " 013"
    ''' becomes "13" and "-5" stays "-5". Empty, non-numeric or out-of-range input throws.
    ''' </summary>
    Private Shared Function FormatSqlNumber(ByVal value As String) As String
        Return Long.Parse(value.Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture)
    End Function

End Class
End Namespace
