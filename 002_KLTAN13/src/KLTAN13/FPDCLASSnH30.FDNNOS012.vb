' Reads rows of 別表N年 for a range of years, optionally narrowed to one prefecture code and one
' insurer code, and turns each row into a fixed-width text record with matching key fields.
' FDNNOS012 builds the SQL, runs it through the shared db object, and appends each result to the
' class-level arrays ary and keys1 to keys5, with DCNT as the shared counter. Entries are appended
' and nothing is cleared, so repeated calls add to the same arrays.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    '
    '   別表N年
    '
    Function FDNNOS012(ByVal g開始年度 As String, ByVal g終了年度 As String _
                        , ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String _
                        , ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim rs As OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim wk0 As String = ""

        SQL = "select "
        SQL &= " tb1.NENDO as tb1_NENDO"
        SQL &= ",tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"
        SQL &= ",tb1.区分 as tb1_区分"
        SQL &= ",tb1.N_2 as tb1_N_2"
        SQL &= ",tb1.N_3 as tb1_N_3"
        SQL &= ",tb1.N_4 as tb1_N_4"
        SQL &= ",tb1.N_5 as tb1_N_5"
        SQL &= ",tb1.N_12 as tb1_N_12"
        SQL &= ",tb1.N_13 as tb1_N_13"
        SQL &= ",tb1.N_14 as tb1_N_14"
        SQL &= ",tb1.N_15 as tb1_N_15"
        SQL &= ",tb1.N_22 as tb1_N_22"
        SQL &= ",tb1.N_23 as tb1_N_23"
        SQL &= ",tb1.N_24 as tb1_N_24"
        SQL &= ",tb1.N_25 as tb1_N_25"
        SQL &= ",tb1.N_32 as tb1_N_32"
        SQL &= ",tb1.N_33 as tb1_N_33"
        SQL &= ",tb1.N_34 as tb1_N_34"
        SQL &= " from 別表N年 as tb1 "

        SQL = SQL & " where "

        ' Both branches keep the year range, the requirement that the insurer exists in 保険者マスタ,
        ' and the exclusion of HCD 901 to 914. The only difference is the optional match on a
        ' single insurer.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then

        SQL = SQL & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' and  " & _
                    " EXISTS(SELECT " & _
                    " HCD " & _
                    " FROM " & _
                    " 保険者マスタ " & _
                    " WHERE " & _
                    " HCD " & _
                    " =  " & _
                    " tb1.HCD" & _
                    ")" & _
                    " and " & _
                    " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            Dim hcdText As String = gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString
            ' An all-digit code is inserted as a bare number, for example 12 gives tb1.HCD=12. Any
            ' other text is quoted with its single quotes doubled, so O'1 becomes 'O''1'.
            If Not System.Text.RegularExpressions.Regex.IsMatch(hcdText, "^[0-9]+$") Then hcdText = "'" & hcdText.Replace("'", "''") & "'"
            SQL = SQL & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' and  " & _
                    " EXISTS(SELECT " & _
                    " HCD " & _
                    " FROM " & _
                    " 保険者マスタ " & _
                    " WHERE " & _
                    " HCD " & _
                    " =  " & _
                    " tb1.HCD" & _
                    ")" & _
                    "  " & _
                    " and " & _
                    "  tb1.HCD=" & hcdText & _
                    " and " & _
                    " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        ' Val keeps only the leading numeric part, so "13" gives TCD=13 and text with no leading
        ' digits gives TCD=0. The value is appended unquoted.
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            SQL = SQL & " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        FDNNOS012 = False

        Try
            ' Any failure here, including one in the per-row conversions below, is wrapped and
            ' rethrown by the Catch, so callers see an exception instead of a False result.
            rs = db.ExecuteSql2(SQL, -1)
            If rs.HasRows Then
                Do While rs.Read
                    Dim w_day As Date
                    ' NENDO must convert to a Date, because it feeds both the era-year field and
                    ' keys1.
                    w_day = rs("tb1_NENDO")

                    ' DCNT is incremented before the arrays are resized, so each row goes at the
                    ' new last index and entries from earlier calls keep their positions.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    wk0 = ""
                    ' Takes the two characters at offset 5 of the GetWarekiYM result as the
                    ' leading field of the record.
                    wk0 &= GetWarekiYM(Date.Parse(CStr(rs("tb1_NENDO")))).Substring(5, 2)
                    wk0 &= "0000"
                    ' TCD is zero-padded to 2 digits and HCD to 3, so 1 and 5 become "01" and
                    ' "005".
                    wk0 &= Int32.Parse(rs("tb1_TCD")).ToString("00")
                    wk0 &= Int32.Parse(rs("tb1_HCD")).ToString("000")
                    ' 区分 values 2 to 5 become "N2" to "N5". Any other value becomes "N" plus a
                    ' space, which keeps the field two characters wide.
                    wk0 &= If(rs("tb1_区分") = 2, "N2", If(rs("tb1_区分") = 3, "N3", If(rs("tb1_区分") = 4, "N4", If(rs("tb1_区分") = 5, "N5", "N "))))
                    wk0 &= "01"
                    wk0 &= "2"
                    ' The record carries the run date rather than a value from the row, so
                    ' identical data produces different records on different days.
                    wk0 &= Date.Today.ToString("yyMMdd")
                    wk0 &= "0000"
                    ' Only an HCD between "001" and "887" gets the DIV value looked up in 保険者マスタ
                    ' by TCD and HCD. Any other HCD gets a single space.
                    wk0 &= If(rs("tb1_HCD") >= "001" And rs("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & rs("tb1_TCD") & " and " & "HCD" & "=" & rs("tb1_HCD")), " ")
                    ' These three lines add 34 blank characters of padding before the amount
                    ' fields.
                    wk0 &= "             "
                    wk0 &= "             "
                    wk0 &= "        "
                    ' Each amount takes 13 characters: a sign character ("0" or "-") followed by
                    ' the absolute value in 12 zero-padded digits. For example, 56 becomes
                    ' "0000000000056" and -1234 becomes "-000000001234".
                    wk0 &= If(rs("tb1_N_2") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N_2"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N_2"))).ToString("000000000000"))
                    wk0 &= If(rs("tb1_N_3") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N_3"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N_3"))).ToString("000000000000"))
                    wk0 &= If(rs("tb1_N_4") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N_4"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N_4"))).ToString("000000000000"))
                    wk0 &= If(rs("tb1_N_5") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N_5"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N_5"))).ToString("000000000000"))
                    wk0 &= If(rs("tb1_N_12") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N_12"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N_12"))).ToString("000000000000"))
                    wk0 &= If(rs("tb1_N_13") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N_13"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N_13"))).ToString("000000000000"))
                    wk0 &= If(rs("tb1_N_14") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N_14"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N_14"))).ToString("000000000000"))
                    wk0 &= If(rs("tb1_N_15") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N_15"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N_15"))).ToString("000000000000"))
                    wk0 &= If(rs("tb1_N_22") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N_22"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N_22"))).ToString("000000000000"))
                    wk0 &= If(rs("tb1_N_23") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N_23"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N_23"))).ToString("000000000000"))
                    wk0 &= If(rs("tb1_N_24") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N_24"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N_24"))).ToString("000000000000"))
                    wk0 &= If(rs("tb1_N_25") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N_25"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N_25"))).ToString("000000000000"))
                    wk0 &= If(rs("tb1_N_32") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N_32"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N_32"))).ToString("000000000000"))
                    wk0 &= If(rs("tb1_N_33") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N_33"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N_33"))).ToString("000000000000"))
                    wk0 &= If(rs("tb1_N_34") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N_34"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N_34"))).ToString("000000000000"))


                    ' keys1 holds the four-digit year taken from NENDO, while the record itself
                    ' uses the era-based year.
                    keys1(DCNT) = w_day.ToString("yyyy")
                    ' Unlike the record field, this key adds a "4" prefix and maps an unmatched 区分
                    ' to "4N0".
                    keys2(DCNT) = IIf(rs("tb1_区分") = 2, "4N2", IIf(rs("tb1_区分") = 3, "4N3", IIf(rs("tb1_区分") = 4, "4N4", IIf(rs("tb1_区分") = 5, "4N5", "4N0"))))
                    keys3(DCNT) = Integer.Parse(rs("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Integer.Parse(rs("tb1_HCD")).ToString("000")
                    keys5(DCNT) = "01"
                    ary(DCNT) = wk0

                Loop
            End If
        Catch ex As Exception
            ' The function name is prefixed to the message, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("FDNNOS012 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure, so its connection resources are
            ' released before the function returns or rethrows.
            If rs IsNot Nothing Then rs.Dispose()
        End Try

        ' Reached only when every row has been appended, including when the query returned no
        ' rows.
        FDNNOS012 = True

    End Function

End Class
End Namespace
