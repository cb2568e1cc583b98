' Reads joined yearly amounts from NENC02 and NENC03 for one prefecture code (and optionally one
' insurer code) and turns each row into a fixed-width text record. Each record is appended to the
' class-level array ary, with its sort keys in keys1 to keys5, at the slot given by the shared
' counter DCNT. Repeated calls keep appending after the previous entries. Any failure is rethrown,
' so a normal return is always True.
Imports KLTAN13.FPDCLASS
Imports KLTAN13.CALCLASS
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Drawing.Printing
Namespace KLTAN13
Partial Public Class FPDCLASSnH30
    Function DNCOS27(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim rs As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim value As String = ""
        ' Single quotes are doubled so the year values can sit inside the quoted SQL literals
        ' built below.
        Dim nendoFrom As String = Replace(g開始年度, "'", "''")
        Dim nendoTo As String = Replace(g終了年度, "'", "''")
        ' Only an all-digit string is put into the SQL. Nothing, an empty string or anything else
        ' becomes the literal NULL, and TCD=NULL matches no row under standard SQL comparison, so
        ' the query returns nothing.
        Dim tcdText As String = If(System.Text.RegularExpressions.Regex.IsMatch(If(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, ""), "^[0-9]+$"), gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, "NULL")
        ' Same digit-only rule as above; hcdText is used only in the branch that filters by
        ' insurer.
        Dim hcdText As String = If(System.Text.RegularExpressions.Regex.IsMatch(If(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, ""), "^[0-9]+$"), gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, "NULL")
        sql = "select "
        sql = sql & " tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.N0C391 as tb1_N0C391"
        sql = sql & ",tb1.N0C392 as tb1_N0C392"
        sql = sql & ",tb1.N0C393 as tb1_N0C393"
        sql = sql & ",tb1.N0C394 as tb1_N0C394"
        sql = sql & ",tb1.N0C395 as tb1_N0C395"

        sql = sql & ",tb2.N0C396 as tb2_N0C396"
        sql = sql & ",tb2.N0C397 as tb2_N0C397"
        sql = sql & ",tb2.N0C398 as tb2_N0C398"
        sql = sql & ",tb2.N0C399 as tb2_N0C399"
        sql = sql & ",tb2.N0C400 as tb2_N0C400"
        sql = sql & ",tb2.N0C401 as tb2_N0C401"
        sql = sql & ",tb2.N0C402 as tb2_N0C402"
        sql = sql & ",tb2.N0C403 as tb2_N0C403"
        sql = sql & ",tb2.N0C404 as tb2_N0C404"
        sql = sql & ",tb2.N0C405 as tb2_N0C405"

        sql = sql & ",tb1.TUKI As tb1_TUKI"

        sql = sql & " from NENC02 as tb1 "

        ' The inner join drops any NENC02 row with no NENC03 row for the same TCD, HCD and NENDO.
        sql = sql & " inner join NENC03 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.NENDO =  tb2.NENDO"

        ' An empty insurer argument takes every insurer in the prefecture. In VB, Nothing = "" is
        ' True, so Nothing also takes this branch.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql = sql & " where "
            sql = sql & " tb1.NENDO between '" & nendoFrom & "' and '" & nendoTo & "' " & "  and  "
            sql = sql & " tb1.TCD=" & tcdText & " and  "
            sql = sql & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            sql = sql & " and  "
            ' If 報告マスタ has no row for the pair, the subquery yields NULL and the row is excluded,
            ' as it is for any N_FPD other than 1.
            sql = sql & " (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
            sql = sql & " and "
            ' Codes 901 to 914 are excluded by string comparison against quoted literals.
            sql = sql & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"

        Else
            sql = sql & " where "
            sql = sql & " tb1.NENDO between '" & nendoFrom & "' and '" & nendoTo & "' " & "  and  "
            sql = sql & " tb1.TCD=" & tcdText & "   and  "
            sql = sql & " tb1.HCD=" & hcdText & " and  "
            sql = sql & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            sql = sql & " and  "
            sql = sql & " (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
            sql = sql & " and "
            sql = sql & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' This False is never seen by callers: the Catch always throws, and otherwise the function
        ' reaches the final True.
        DNCOS27 = False

        Try
            rs = db.ExecuteSql2(sql, -1)
            If rs.HasRows Then
                While rs.Read
                    ' A null TUKI leaves DTTUKI at the default Date. That default equals Nothing
                    ' in the later check, so the year key then falls back to NENDO.
                    Dim DTTUKI As Date = New Date()
                    If IsDBNull(rs("tb1_TUKI")) = False Then
                        DTTUKI = CDate(rs("tb1_TUKI"))
                    End If
                    Dim DTNENDO As Date = CDate(rs("tb1_NENDO"))
                    ' TCD and HCD are concatenated into the condition without quotes. A returned
                    ' "0" is treated like an empty result.
                    Dim index As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & rs("tb1_TCD") & " and " & "HCD=" & rs("tb1_HCD"))
                    If index = "0" Then
                        index = ""
                    End If
                    ' NEWHCD is the looked-up OLDHCD when there is one, otherwise the row's own
                    ' HCD. It feeds both the record and keys4.
                    Dim NEWHCD As String = IIf(index <> "", index, rs("tb1_HCD"))
                    ' DCNT is advanced first, so the new row goes at index DCNT. ReDim Preserve
                    ' grows every array to that upper bound while keeping earlier entries, so all
                    ' seven stay aligned.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    value = ""
                    ' Takes the two characters starting at index 5 of the GetWareki result; a
                    ' shorter result throws here.
                    value = value & GetWareki(rs("tb1_NENDO")).Substring(5, 2)
                    value = value & "0000"
                    ' Zero-pads TCD to two digits, e.g. 7 becomes "07". A non-numeric value
                    ' throws.
                    value = value & Integer.Parse(rs("tb1_TCD")).ToString("00").ToString
                    value = value & Integer.Parse(NEWHCD).ToString("000").ToString
                    value = value & "C "
                    value = value & "27"
                    value = value & "2"
                    ' The run date goes into every record, so the same data produces different
                    ' text on different days.
                    value = value & Date.Today.ToString("yyMMdd").ToString
                    value = value & "0000"
                    ' HCD 0, 888 and 999 give "0". Other codes use DIV rounded to a whole number,
                    ' e.g. 2.6 becomes "3". IIf evaluates both branches, so the DIV lookup and
                    ' CDbl run for every row, and a non-numeric DIV throws even for 0, 888 or 999.
                    value = value & IIf((rs("tb1_HCD") = 0) Or (rs("tb1_HCD") = 888) Or (rs("tb1_HCD") = 999), "0", (CDbl(Refer("保険者マスタ", "DIV", "TCD=" & rs("tb1_TCD") & " And " & "HCD" & "=" & rs("tb1_HCD"))) + 0).ToString("0").ToString)
                    ' These three pieces add 34 blank characters of fixed padding.
                    value = value & "             "
                    value = value & "             "
                    value = value & "        "
                    ' Each amount field is a sign character, "0" or "-", followed by the 12-digit
                    ' absolute value. For example, -345 becomes "-000000000345" and 1200 becomes
                    ' "0000000001200". Any fraction is rounded, and more than 12 digits widens the
                    ' field.
                    value = value & IIf(rs("tb1_N0C391") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0C391") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0C391") + 0)).ToString("000000000000"))
                    value = value & IIf(rs("tb1_N0C392") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0C392") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0C392") + 0)).ToString("000000000000"))
                    value = value & IIf(rs("tb1_N0C393") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0C393") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0C393") + 0)).ToString("000000000000"))
                    value = value & IIf(rs("tb1_N0C394") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0C394") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0C394") + 0)).ToString("000000000000"))
                    value = value & IIf(rs("tb1_N0C395") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0C395") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0C395") + 0)).ToString("000000000000"))

                    ' The ten NENC03 amounts use the same 13-character layout, giving 15 amount
                    ' fields per record.
                    value = value & IIf(rs("tb2_N0C396") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb2_N0C396") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb2_N0C396") + 0)).ToString("000000000000"))
                    value = value & IIf(rs("tb2_N0C397") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb2_N0C397") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb2_N0C397") + 0)).ToString("000000000000"))
                    value = value & IIf(rs("tb2_N0C398") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb2_N0C398") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb2_N0C398") + 0)).ToString("000000000000"))
                    value = value & IIf(rs("tb2_N0C399") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb2_N0C399") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb2_N0C399") + 0)).ToString("000000000000"))
                    value = value & IIf(rs("tb2_N0C400") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb2_N0C400") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb2_N0C400") + 0)).ToString("000000000000"))
                    value = value & IIf(rs("tb2_N0C401") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb2_N0C401") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb2_N0C401") + 0)).ToString("000000000000"))
                    value = value & IIf(rs("tb2_N0C402") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb2_N0C402") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb2_N0C402") + 0)).ToString("000000000000"))
                    value = value & IIf(rs("tb2_N0C403") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb2_N0C403") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb2_N0C403") + 0)).ToString("000000000000"))
                    value = value & IIf(rs("tb2_N0C404") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb2_N0C404") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb2_N0C404") + 0)).ToString("000000000000"))
                    value = value & IIf(rs("tb2_N0C405") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb2_N0C405") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb2_N0C405") + 0)).ToString("000000000000"))

                    ' Uses the TUKI year when TUKI was present, otherwise the year of NENDO.
                    If DTTUKI = Nothing Then
                        keys1(DCNT) = DTNENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = DTTUKI.ToString("yyyy")
                    End If
                    ' Maps HCD 0 to "131", 999 to "132", 888 to "133", and every other code to
                    ' "231".
                    keys2(DCNT) = IIf(rs("tb1_HCD") = 0, "131", IIf(rs("tb1_HCD") = 999, "132", IIf(rs("tb1_HCD") = 888, "133", "231")))
                    keys3(DCNT) = Integer.Parse(rs("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(NEWHCD).ToString("000").ToString
                    keys5(DCNT) = "27"
                    ary(DCNT) = value

                End While
            End If
        Catch ex As Exception
            ' Keeps the original exception as InnerException and prefixes its message with the
            ' function name.
            Throw New Exception("DNCOS27 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both the success and the failure path.
            If rs IsNot Nothing Then
                rs.Dispose()
            End If
        End Try
        DNCOS27 = True
    End Function

End Class
End Namespace
