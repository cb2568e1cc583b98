' Builds fixed-width report records from the yearly table NENE県 and appends them, with their sort
' keys, to arrays shared across the partial class. DNEOSK14 and DNEOSK15 run the same filtered
' query. It filters on a year range, a prefecture code and an optional insurer code, and keeps
' only insurers listed in 保険者マスタ whose 報告マスタ entry has N_FPD = 1. For each row, both methods grow
' ary and keys0–keys5 by one slot at index DCNT and fill that slot. DNEOSK14 writes record code 14
' with every amount field zero, while DNEOSK15 writes code 15 with fourteen signed amounts.
' Numeric query parameters pass through DNEOSK14ToSqlInteger before being spliced into the SQL
' text.
Imports System.Data.Odbc
'impoet文の順番を間違うとソースリストの順番が狂います

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    '**************************************************
    '***受診率状況
    '**************************************************
    Public Function DNEOSK14(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim dr As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim fpdDATA As String = ""
        ' Only year, prefecture code and month are read, since the code 14 record takes no amounts
        ' from the table.
        strSQL = "select "
        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.TUKI As tb1_TUKI"
        strSQL += " from NENE県 as tb1 "
        ' An empty insurer code selects every qualifying insurer of the prefecture; any other
        ' value narrows to one insurer, and the two branches differ only in that HCD condition.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Year bounds are compared as quoted text with BETWEEN, so both ends are included;
            ' doubling single quotes keeps a quote inside a value from ending the literal.
            strSQL += " where " & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' "
            ' The prefecture code is parsed to a whole number here, before the Try, so a blank or
            ' non-numeric value throws without the method-name prefix added below.
            strSQL += "  and   tb1.TCD=" & DNEOSK14ToSqlInteger(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
            ' A row counts only if its insurer exists in 保険者マスタ and its 報告マスタ entry has N_FPD = 1;
            ' when no 報告マスタ row matches, the subquery yields NULL and the row is dropped.
            strSQL += " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            strSQL += " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD  "
            strSQL += " and   HCD=tb1.HCD)=1"
        Else
            strSQL += " where " & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' "
            strSQL += "  and   tb1.TCD=" & DNEOSK14ToSqlInteger(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
            strSQL += "   and   tb1.HCD=" & DNEOSK14ToSqlInteger(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
            strSQL += " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            strSQL += " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD  "
            strSQL += " and   HCD=tb1.HCD)=1 "
        End If

        ' The function returns True whenever it returns normally; every failure inside Try is
        ' rethrown, so False is never handed back to a caller.
        DNEOSK14 = False
        Try
            dr = db.ExecuteSql2(strSQL, -1)
            If dr.HasRows Then
                While dr.Read
                    ' A new Date equals Date.MinValue, which later marks a NULL month.
                    Dim wTuki As Date = New Date
                    If IsDBNull(dr.Item("tb1_TUKI")) = False Then
                        wTuki = dr.Item("tb1_TUKI")
                    End If
                    ' NENDO must hold a non-null, date-convertible value or the row fails here.
                    Dim wNendo As Date = dr.Item("tb1_NENDO")
                    ' The insurer part of the record and of keys4 is fixed at 777 rather than
                    ' taken from HCD.
                    Dim sOs As String = "777"

                    ' DCNT is the shared last-used index: each row bumps it and resizes all seven
                    ' arrays, so index DCNT is the new row's slot in every array; keys0 is resized
                    ' but not filled here.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    fpdDATA = ""
                    ' Two characters starting at index 5 of GetWareki's result form positions 1–2;
                    ' a result shorter than seven characters throws.
                    fpdDATA += GetWareki(dr.Item("tb1_NENDO")).Substring(5, 2)  'H1~2(2)
                    fpdDATA += "0000"                                             'H3~6(4)
                    ' The prefecture code is padded to two digits, e.g. 5 becomes 05.
                    fpdDATA += Integer.Parse(dr.Item("tb1_TCD")).ToString("00").ToString         'HC7~8(2)
                    fpdDATA += "777"                                              'SHC9~11(3)
                    fpdDATA += "E "                                               'NO13~14(2)
                    fpdDATA += "14"                                               'RC15~16(2)
                    fpdDATA += "2"                                                'SBT17~17(1)
                    ' Positions 18–23 carry the run date, not a date from the data.
                    fpdDATA += Date.Today.ToString("yyMMdd").ToString            'ID18~23(6)   YYMMDD
                    fpdDATA += "0000"                                             '空白24~27(4)
                    fpdDATA += "0"                                                '空白28~28(1)
                    fpdDATA += "             "                                    '空白28~28(13)
                    fpdDATA += "             "                                    '空白28~28(13)
                    ' The header totals 61 characters; with fifteen 13-character value fields
                    ' after it, the record is 256 characters long.
                    fpdDATA += "        "                                         '空白28~28(8)

                    ' For code 14 all fifteen value fields are zero-filled.
                    fpdDATA += "0000000000000"
                    fpdDATA += "0000000000000"
                    fpdDATA += "0000000000000"
                    fpdDATA += "0000000000000"
                    fpdDATA += "0000000000000"
                    fpdDATA += "0000000000000"
                    fpdDATA += "0000000000000"
                    fpdDATA += "0000000000000"
                    fpdDATA += "0000000000000"
                    fpdDATA += "0000000000000"
                    fpdDATA += "0000000000000"
                    fpdDATA += "0000000000000"
                    fpdDATA += "0000000000000"
                    fpdDATA += "0000000000000"
                    fpdDATA += "0000000000000"

                    ' keys1 takes the year of TUKI when present, otherwise the year of NENDO; a
                    ' stored TUKI equal to Date.MinValue would also fall back to NENDO.
                    If wTuki = Date.MinValue Then
                        keys1(DCNT) = wNendo.ToString("yyyy")
                    Else
                        keys1(DCNT) = wTuki.ToString("yyyy")
                    End If
                    ' keys2 is the same constant for every row of both record codes.
                    keys2(DCNT) = "154"      'Rec_No
                    keys3(DCNT) = Integer.Parse(dr.Item("tb1_TCD")).ToString("00").ToString
                    ' Formatting with "000" pads the constant to three digits, giving 777.
                    keys4(DCNT) = Integer.Parse(sOs).ToString("000").ToString
                    ' keys5 matches the record code written at positions 15–16.
                    keys5(DCNT) = "14"

                    ' The finished record goes in the same slot as its keys, so ary and the key
                    ' arrays stay aligned by index.
                    ary(DCNT) = fpdDATA
                End While
            End If
        Catch ex As Exception
            ' Any query or formatting error is rethrown with the method name prepended, keeping
            ' the original as the inner exception.
            Throw New Exception("DNEOSK14 " + ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finishes or throws.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
        DNEOSK14 = True
    End Function

    '**************************************************
    '***各年度の医療費等の状況（その１〔一般〕－１．療養諸費）
    '(保健事業勘定のみ)２．訪問看護療養費
    '**************************************************
    Public Function DNEOSK15(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim dr As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim fpdDATA As String = ""
        ' Besides the key columns, the fourteen amount columns N0E212 to N0E225 are read in order.
        strSQL = "select "
        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.N0E212 as tb1_N0E212"
        strSQL += ",tb1.N0E213 as tb1_N0E213"
        strSQL += ",tb1.N0E214 as tb1_N0E214"
        strSQL += ",tb1.N0E215 as tb1_N0E215"
        strSQL += ",tb1.N0E216 as tb1_N0E216"
        strSQL += ",tb1.N0E217 as tb1_N0E217"
        strSQL += ",tb1.N0E218 as tb1_N0E218"
        strSQL += ",tb1.N0E219 as tb1_N0E219"
        strSQL += ",tb1.N0E220 as tb1_N0E220"
        strSQL += ",tb1.N0E221 as tb1_N0E221"
        strSQL += ",tb1.N0E222 as tb1_N0E222"
        strSQL += ",tb1.N0E223 as tb1_N0E223"
        strSQL += ",tb1.N0E224 as tb1_N0E224"
        strSQL += ",tb1.N0E225 as tb1_N0E225"
        strSQL += ",tb1.TUKI As tb1_TUKI"
        strSQL += " from NENE県 as tb1 "
        ' The filter is identical to the one in DNEOSK14, including the empty-insurer rule.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSQL += " where " & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' "
            strSQL += "  and   tb1.TCD=" & DNEOSK14ToSqlInteger(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
            strSQL += " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            strSQL += " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD  "
            strSQL += " and   HCD=tb1.HCD)=1"
        Else
            strSQL += " where " & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' "
            strSQL += "  and   tb1.TCD=" & DNEOSK14ToSqlInteger(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
            strSQL += "   and   tb1.HCD=" & DNEOSK14ToSqlInteger(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
            strSQL += " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            strSQL += " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD  "
            strSQL += " and   HCD=tb1.HCD)=1 "
        End If

        DNEOSK15 = False
        Try
            dr = db.ExecuteSql2(strSQL, -1)
            If dr.HasRows Then
                While dr.Read
                    Dim wTuki As Date = New Date
                    If IsDBNull(dr.Item("tb1_TUKI")) = False Then
                        wTuki = dr.Item("tb1_TUKI")
                    End If
                    Dim wNendo As Date = dr.Item("tb1_NENDO")
                    Dim sOs As String = "777"

                    ' Rows are appended after whatever earlier calls left in the shared arrays,
                    ' because DCNT is not reset here.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    fpdDATA = ""
                    fpdDATA += GetWareki(dr.Item("tb1_NENDO")).Substring(5, 2)  'H1~2(2)
                    fpdDATA += "0000"                                             'H3~6(4)
                    fpdDATA += Integer.Parse(dr.Item("tb1_TCD")).ToString("00").ToString         'HC7~8(2)
                    fpdDATA += "777"                                              'SHC9~11(3)
                    fpdDATA += "E "                                               'NO13~14(2)
                    ' Record code 15 distinguishes these rows from DNEOSK14's code 14 rows, which
                    ' share the same header layout.
                    fpdDATA += "15"                                               'RC15~16(2)
                    fpdDATA += "2"                                                'SBT17~17(1)
                    fpdDATA += Date.Today.ToString("yyMMdd").ToString            'ID18~23(6)   YYMMDD
                    fpdDATA += "0000"                                             '空白24~27(4)
                    fpdDATA += "0"                                                '空白28~28(1)
                    fpdDATA += "             "                                    '空白28~28(13)
                    fpdDATA += "             "                                    '空白28~28(13)
                    fpdDATA += "        "                                         '空白28~28(8)

                    ' The first value field stays zero; the fourteen amounts fill fields 2 to 15
                    ' in column order.
                    fpdDATA += "0000000000000"
                    ' Each amount becomes a sign character plus twelve digits of its absolute
                    ' value: 5 gives 0000000000005 and -1234 gives -000000001234. A value of 10^12
                    ' or more yields extra digits and lengthens the record.
                    fpdDATA &= IIf(dr.Item("tb1_N0E212") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0E212"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0E212"))).ToString("000000000000"))
                    fpdDATA &= IIf(dr.Item("tb1_N0E213") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0E213"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0E213"))).ToString("000000000000"))
                    fpdDATA &= IIf(dr.Item("tb1_N0E214") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0E214"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0E214"))).ToString("000000000000"))
                    fpdDATA &= IIf(dr.Item("tb1_N0E215") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0E215"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0E215"))).ToString("000000000000"))
                    fpdDATA &= IIf(dr.Item("tb1_N0E216") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0E216"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0E216"))).ToString("000000000000"))
                    fpdDATA &= IIf(dr.Item("tb1_N0E217") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0E217"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0E217"))).ToString("000000000000"))
                    fpdDATA &= IIf(dr.Item("tb1_N0E218") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0E218"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0E218"))).ToString("000000000000"))
                    fpdDATA &= IIf(dr.Item("tb1_N0E219") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0E219"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0E219"))).ToString("000000000000"))
                    fpdDATA &= IIf(dr.Item("tb1_N0E220") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0E220"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0E220"))).ToString("000000000000"))
                    fpdDATA &= IIf(dr.Item("tb1_N0E221") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0E221"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0E221"))).ToString("000000000000"))
                    fpdDATA &= IIf(dr.Item("tb1_N0E222") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0E222"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0E222"))).ToString("000000000000"))
                    fpdDATA &= IIf(dr.Item("tb1_N0E223") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0E223"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0E223"))).ToString("000000000000"))
                    fpdDATA &= IIf(dr.Item("tb1_N0E224") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0E224"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0E224"))).ToString("000000000000"))
                    fpdDATA &= IIf(dr.Item("tb1_N0E225") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0E225"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_N0E225"))).ToString("000000000000"))
                    ' keys1 uses the same month-then-year fallback as DNEOSK14.
                    If wTuki = Date.MinValue Then
                        keys1(DCNT) = wNendo.ToString("yyyy")
                    Else
                        keys1(DCNT) = wTuki.ToString("yyyy")
                    End If
                    keys2(DCNT) = "154"      'Rec_No
                    keys3(DCNT) = Integer.Parse(dr.Item("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(sOs).ToString("000").ToString
                    ' keys5 matches the record code written at positions 15–16.
                    keys5(DCNT) = "15"

                    ary(DCNT) = fpdDATA
                End While
            End If
        Catch ex As Exception
            ' Errors are wrapped with this method's name, as in DNEOSK14.
            Throw New Exception("DNEOSK15 " + ex.Message, ex)
        Finally
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
        ' Reached only when no exception escaped, so a normal return is always True.
        DNEOSK15 = True
    End Function

    ''' <summary>
    ''' Both query builders use this helper. It parses the text as a 64-bit integer with invariant
    ''' culture and writes it back, so only digits and an optional leading minus reach the SQL.
    ''' Surrounding spaces and a plus sign are accepted and dropped, e.g. " +13 " gives 13. Empty or
    ''' non-numeric text throws FormatException, and values beyond the Long range throw
    ''' OverflowException.
    ''' </summary>
    Private Shared Function DNEOSK14ToSqlInteger(ByVal value As String) As String
        Return Long.Parse(value, System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function


End Class
End Namespace
