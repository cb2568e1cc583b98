' Reads yearly NENB0 figures for one prefecture code, and optionally one insurer code, and turns
' each matching row into a fixed-width text record plus five key strings. DNBOS05 builds the query
' and runs it through db.ExecuteSql2. It looks up substitute insurer codes and DIV values through
' Refer, and appends each result to the shared arrays ary and keys1 to keys5, growing them
' together with the counter DCNT. DNBOS05SqlNumber checks the numeric codes that are pasted
' unquoted into the SQL. Results pile up across calls, since nothing here resets DCNT or the
' arrays.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Returns True once every row has been appended. Any failure during the query or record
    ''' building is rethrown with a "DNBOS05 " prefix, so False is never actually returned.
    ''' </summary>
    Public Function DNBOS05(ByVal g開始年度 As String, ByVal g終了年度 As String, _
                            ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim dr As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim wstr As String = ""
        sql = "select "
        sql = sql & " tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.NYB5_1 as tb1_NYB5_1"
        sql = sql & ",tb1.NYB5_2 as tb1_NYB5_2"
        sql = sql & ",tb1.N0B061 as tb1_N0B061"
        sql = sql & ",tb1.N0B062 as tb1_N0B062"
        sql = sql & ",tb1.N0B063 as tb1_N0B063"
        sql = sql & ",tb1.N0B064 as tb1_N0B064"
        sql = sql & ",tb1.N0B065 as tb1_N0B065"
        sql = sql & ",tb1.N0B066 as tb1_N0B066"
        sql = sql & ",tb1.N0B067 as tb1_N0B067"
        sql = sql & ",tb1.N0B068 as tb1_N0B068"
        sql = sql & ",tb1.N0B069 as tb1_N0B069"
        sql = sql & ",tb1.N0B070 as tb1_N0B070"
        sql = sql & ",tb1.N0B071 as tb1_N0B071"
        sql = sql & ",tb1.N0B072 as tb1_N0B072"
        sql = sql & ",tb1.N0B073 as tb1_N0B073"
        sql = sql & ",tb1.N0B074 as tb1_N0B074"
        sql = sql & ",tb1.N0B075 as tb1_N0B075"
        sql = sql & ",tb1.TUKI As tb1_TUKI"
        sql = sql & " from NENB0 as tb1 "
        ' Nothing compares equal to "" in VB, so an empty or missing insurer code takes this
        ' branch and selects every insurer in the prefecture; a code made only of spaces takes the
        ' other branch and is rejected by DNBOS05SqlNumber.
        If (gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "") Then
            ' Rows must exist in 保険者マスタ for the same TCD and HCD and be flagged N_FPD=1 in 報告マスタ;
            ' insurer codes 901 through 914 are left out.
            sql = sql & " where  tb1.NENDO between '" & SqlText(g開始年度) & "' and '" & SqlText(g終了年度) & "' " _
                    & "  and   tb1.TCD=" & DNBOS05SqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) _
                    & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                    & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
                    & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903'" _
                    & " and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906'" _
                    & " and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909'" _
                    & " and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912'" _
                    & " and tb1.HCD<>'913' and tb1.HCD<>'914')"

        Else
            ' Same filters as above, narrowed to the one insurer code given.
            sql = sql & " where  tb1.NENDO between '" & SqlText(g開始年度) & "' and '" & SqlText(g終了年度) & "' " _
                    & "  and   tb1.TCD=" & DNBOS05SqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) _
                    & "   and   tb1.HCD=" & DNBOS05SqlNumber(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) _
                    & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                    & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
                    & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903'" _
                    & " and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906'" _
                    & " and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909'" _
                    & " and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912'" _
                    & " and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If

        DNBOS05 = False
        Try
            dr = db.ExecuteSql2(sql, -1)
            If dr.HasRows = True Then
                While dr.Read
                    ' New DateTime(0) equals the #12:00:00 AM# literal tested below, so a null
                    ' TUKI makes the year key fall back to NENDO.
                    Dim ldate As DateTime = New DateTime(0)
                    If IsDBNull(dr("tb1_TUKI")) = False Then
                        ldate = dr("tb1_TUKI")
                    End If
                    Dim NENDO As DateTime = dr("tb1_NENDO")
                    ' An OLDHCD of "0" counts as none; otherwise the old code replaces HCD in the
                    ' record and in keys4, while the query filters and the special-code tests
                    ' below still use the row's own HCD.
                    Dim wOLDHCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    If wOLDHCD = "0" Then
                        wOLDHCD = ""
                    End If
                    Dim wHCD As String = IIf(wOLDHCD <> "", CStr(wOLDHCD), dr("tb1_HCD"))
                    ' DCNT is incremented before use, so each row lands at the newly added last
                    ' index, and all seven arrays keep the same length; ReDim Preserve copies each
                    ' array once per row.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    wstr = ""
                    ' Record header: two characters from position 5 of GetWareki's result, TCD
                    ' padded to two digits, the possibly substituted insurer code padded to three,
                    ' fixed markers, then today's date as yyMMdd. For example TCD 7 and HCD 42
                    ' give "07" and "042".
                    wstr = wstr & GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    wstr = wstr & "0000"
                    wstr = wstr & Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    wstr = wstr & Integer.Parse(wHCD).ToString("000").ToString
                    wstr = wstr & "B "
                    wstr = wstr & "05"
                    wstr = wstr & "2"
                    wstr = wstr & DateTime.Today.ToString("yyMMdd").ToString
                    wstr = wstr & "0000"
                    Dim 特例地域コード As String
                    ' Insurer codes 0, 888 and 999 get the fixed area code "0"; any other code
                    ' gets its DIV from 保険者マスタ, rounded to a whole number by the "0" format.
                    ' Because IIf evaluates both arms, DIV is looked up for every row.
                    Dim bol As Boolean = (dr("tb1_HCD") = 0 Or dr("tb1_HCD") = 888 Or dr("tb1_HCD") = 999)
                    特例地域コード = "0"
                    Dim wDIV As Double = CDbl(Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD"))) + 0
                    wstr = wstr & IIf(bol, 特例地域コード, wDIV.ToString("0").ToString)
                    ' Each amount is 13 characters: a sign ("0" for zero or more, "-" for
                    ' negative) followed by the absolute value in 12 digits, so -1234 becomes
                    ' "-000000001234" and 5678 becomes "0000000005678". The 8-digit yyyyMMdd
                    ' strings compare in date order, so a NENDO of 2000-04-01 ("20000401") writes
                    ' NYB5_1, while 2001-04-01 writes 13 spaces; If() short-circuits, so the
                    ' column is not read for later years.
                    wstr = wstr & If(NENDO.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_NYB5_1") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_NYB5_1"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_NYB5_1"))).ToString("000000000000")), "             ")
                    wstr = wstr & IIf(dr("tb1_NYB5_2") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_NYB5_2"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_NYB5_2"))).ToString("000000000000"))
                    ' Eight spaces between NYB5_2 and the N0B06x block keep the later fields at
                    ' fixed offsets.
                    wstr = wstr & "        "

                    ' N0B061 through N0B070 use the same date cut-off but fill later years with 13
                    ' zeros instead of spaces.
                    wstr = wstr & If(NENDO.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_N0B061") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B061"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B061"))).ToString("000000000000")), "0000000000000")
                    wstr = wstr & If(NENDO.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_N0B062") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B062"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B062"))).ToString("000000000000")), "0000000000000")
                    wstr = wstr & If(NENDO.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_N0B063") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B063"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B063"))).ToString("000000000000")), "0000000000000")
                    wstr = wstr & If(NENDO.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_N0B064") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B064"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B064"))).ToString("000000000000")), "0000000000000")
                    wstr = wstr & If(NENDO.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_N0B065") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B065"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B065"))).ToString("000000000000")), "0000000000000")
                    wstr = wstr & If(NENDO.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_N0B066") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B066"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B066"))).ToString("000000000000")), "0000000000000")
                    wstr = wstr & If(NENDO.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_N0B067") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B067"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B067"))).ToString("000000000000")), "0000000000000")
                    wstr = wstr & If(NENDO.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_N0B068") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B068"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B068"))).ToString("000000000000")), "0000000000000")
                    wstr = wstr & If(NENDO.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_N0B069") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B069"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B069"))).ToString("000000000000")), "0000000000000")
                    wstr = wstr & If(NENDO.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_N0B070") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B070"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B070"))).ToString("000000000000")), "0000000000000")
                    ' N0B071 through N0B075 are written for every year.
                    wstr = wstr & IIf(dr("tb1_N0B071") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B071"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B071"))).ToString("000000000000"))
                    wstr = wstr & IIf(dr("tb1_N0B072") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B072"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B072"))).ToString("000000000000"))
                    wstr = wstr & IIf(dr("tb1_N0B073") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B073"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B073"))).ToString("000000000000"))
                    wstr = wstr & IIf(dr("tb1_N0B074") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B074"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B074"))).ToString("000000000000"))
                    wstr = wstr & IIf(dr("tb1_N0B075") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B075"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B075"))).ToString("000000000000"))
                    ' keys1 is the four-digit year of TUKI when present, otherwise of NENDO.
                    If ldate = #12:00:00 AM# Then
                        keys1(DCNT) = CDate(NENDO).ToString("yyyy")
                    Else
                        keys1(DCNT) = CDate(ldate).ToString("yyyy")
                    End If
                    ' keys2 groups rows by the row's own HCD: 0 gives "121", 999 gives "122", 888
                    ' gives "123", and everything else gives "221".
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "121", IIf(dr("tb1_HCD") = 999, "122", IIf(dr("tb1_HCD") = 888, "123", "221")))
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(wHCD).ToString("000").ToString
                    keys5(DCNT) = "05"

                    ' The record is stored only after all keys are set; if a conversion above
                    ' throws, the arrays have already grown and this slot holds Nothing.
                    ary(DCNT) = wstr
                End While
            End If

        Catch ex As Exception
            ' Wrapping keeps the original exception as InnerException while tagging the message
            ' with this routine's name.
            Throw New Exception("DNBOS05 " & ex.Message, ex)
        Finally
            ' Disposes the reader on both success and failure; dr stays Nothing if ExecuteSql2
            ' itself throws.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        DNBOS05 = True
    End Function


    ''' <summary>
    ''' Returns the trimmed value when it is one or more digits, so only digits are spliced unquoted
    ''' into the SQL. Empty, whitespace-only or any other character raises ArgumentException; for
    ''' example " 13 " returns "13" and "1a" throws. A Nothing value fails at Trim with
    ''' NullReferenceException.
    ''' </summary>
    Private Shared Function DNBOS05SqlNumber(ByVal value As String) As String
        Dim v As String = value.Trim()
        If v.Length = 0 Then
            Throw New ArgumentException("数値ではありません: " & value)
        End If
        For Each c As Char In v
            ' Char comparison is by code point, so full-width digits and signs such as '-' or '+'
            ' are rejected.
            If c < "0"c OrElse c > "9"c Then
                Throw New ArgumentException("数値ではありません: " & value)
            End If
        Next
        Return v
    End Function
End Class
End Namespace
