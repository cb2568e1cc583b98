' Reads rows of 別表N年 for a year range, filtered optionally by prefecture and insurer code, and
' turns each row into one fixed-width text record. Only rows whose HCD exists in 保険者マスタ and is not
' one of 901–914 are read. Each record is appended to the shared array ary, with its sort keys in
' keys1–keys5 at the same index. The shared counter DCNT is advanced once per row, so the record
' and its keys stay aligned.
Imports Microsoft.VisualBasic
Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace KLTAN13
Partial Public Class FPDCLASSnH30


    ''' <summary>
    ''' Returns True once every row has been appended. Any failure is rethrown instead of being
    ''' returned as False.
    ''' </summary>
    Public Function FDNNOS033(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim RS As System.Data.Odbc.OdbcDataReader = Nothing

        Dim SQL As String = ""
        Dim buf As String = ""
        SQL = "select "
        SQL &= " tb1.NENDO as tb1_NENDO"
        SQL &= ",tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"
        SQL &= ",tb1.区分 as tb1_区分"
        SQL &= ",tb1.N_64 as tb1_N_64"
        SQL &= ",tb1.N_65 as tb1_N_65"
        SQL &= ",tb1.N_82 as tb1_N_82"
        SQL &= ",tb1.N_83 as tb1_N_83"
        SQL &= ",tb1.N_84 as tb1_N_84"
        SQL &= ",tb1.N_85 as tb1_N_85"
        SQL &= ",tb1.N_41A as tb1_N_41A"
        SQL &= ",tb1.N_42A as tb1_N_42A"
        SQL &= ",tb1.N_43A as tb1_N_43A"
        SQL &= ",tb1.N_44A as tb1_N_44A"
        SQL &= ",tb1.N_45A as tb1_N_45A"

        SQL &= " from 別表N年 as tb1 "
        ' An empty insurer code selects every insurer in the year range. Single quotes in the year
        ' bounds are doubled before they are embedded in the SQL text.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL &= " where " & " tb1.NENDO" & " between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' and" & "   EXISTS(SELECT  HCD " & " FROM  保険者マスタ " & " WHERE " & " HCD " & " =  " & " tb1.HCD)" & " and " & " (tb1.HCD" & "<>'901' and tb1.HCD" & "<>'902' and tb1.HCD" & "<>'903' and tb1.HCD" & "<>'904' and tb1.HCD" & "<>'905' and tb1.HCD" & "<>'906' and tb1.HCD" & "<>'907' and tb1.HCD" & "<>'908' and tb1.HCD" & "<>'909' and tb1.HCD" & "<>'910' and tb1.HCD" & "<>'911' and tb1.HCD" & "<>'912' and tb1.HCD" & "<>'913' and tb1.HCD" & "<>'914')"
        Else
            ' An insurer code with any non-digit character is quoted, with its quotes doubled. An
            ' all-digit code is inserted as a bare number, so "12" gives HCD=12 and "A1" gives
            ' HCD='A1'.
            SQL &= " where " & " tb1.NENDO" & " between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' and" & "   EXISTS(SELECT  HCD " & " FROM  保険者マスタ " & " WHERE " & " HCD " & " =  " & " tb1.HCD)" & "  " & " and " & " tb1.HCD" & "=" & If(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ Like "*[!0-9]*", "'" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.Replace("'", "''") & "'", gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString) & " and " & " (tb1.HCD" & "<>'901' and tb1.HCD" & "<>'902' and tb1.HCD" & "<>'903' and tb1.HCD" & "<>'904' and tb1.HCD" & "<>'905' and tb1.HCD" & "<>'906' and tb1.HCD" & "<>'907' and tb1.HCD" & "<>'908' and tb1.HCD" & "<>'909' and tb1.HCD" & "<>'910' and tb1.HCD" & "<>'911' and tb1.HCD" & "<>'912' and tb1.HCD" & "<>'913' and tb1.HCD" & "<>'914') "
        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            ' Val keeps only the leading numeric part, so "13" gives TCD=13 and text with no
            ' leading digits gives TCD=0.
            SQL &= " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        FDNNOS033 = False
        Try
            RS = db.ExecuteSql2(SQL, -1)
            If RS.HasRows Then
                While RS.Read
                    ' NENDO is read as a Date here only for building keys1 below.
                    Dim 年度 As Date = RS("tb1_NENDO")
                    ' DCNT is incremented before the resize, so each new record sits at the last
                    ' index. All arrays grow together to stay parallel, and keys0 is resized but
                    ' not assigned here.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    buf = ""
                    ' Takes the two characters at positions 5–6 of the GetWarekiYM result for the
                    ' record's leading field.
                    buf &= GetWarekiYM(Date.Parse(RS("tb1_NENDO"))).Substring(5, 2)
                    buf &= "0000"
                    buf &= Integer.Parse(RS("tb1_TCD")).ToString("00")
                    buf &= Integer.Parse(RS("tb1_HCD")).ToString("000")
                    ' 区分 values 2–5 become N2–N5, and any other value becomes "N " so the field
                    ' stays two characters wide.
                    buf &= If(RS("tb1_区分") = 2, "N2", If(RS("tb1_区分") = 3, "N3", If(RS("tb1_区分") = 4, "N4", If(RS("tb1_区分") = 5, "N5", "N "))))
                    buf &= "03"
                    buf &= "2"
                    ' The record carries the run date as yyMMdd, so output differs from day to
                    ' day.
                    buf &= Date.Today.ToString("yyMMdd")
                    buf &= "0000"
                    ' When HCD lies between "001" and "887" as a text comparison, DIV is looked up
                    ' in 保険者マスタ for this TCD and HCD. Otherwise a single space is written.
                    buf &= If(RS("tb1_HCD") >= "001" And RS("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & RS("tb1_TCD") & " AND " & "HCD" & "=" & RS("tb1_HCD")), " ")


                    ' These three lines write 34 blank characters (13 + 13 + 8).
                    buf &= "             "
                    buf &= "             "
                    buf &= "        "


                    ' Each amount takes 13 characters: a sign character ("0" when not negative,
                    ' "-" when negative) followed by the absolute value padded to 12 digits. For
                    ' example, -1234 becomes "-000000001234".
                    buf &= If(RS("tb1_N_64") >= 0, "0" & Math.Abs(Decimal.Parse(RS("tb1_N_64"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RS("tb1_N_64"))).ToString("000000000000"))
                    buf &= If(RS("tb1_N_65") >= 0, "0" & Math.Abs(Decimal.Parse(RS("tb1_N_65"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RS("tb1_N_65"))).ToString("000000000000"))

                    ' Four 13-character zero fields keep later amounts at their fixed positions.
                    buf &= "0000000000000"
                    buf &= "0000000000000"
                    buf &= "0000000000000"
                    buf &= "0000000000000"

                    buf &= If(RS("tb1_N_82") >= 0, "0" & Math.Abs(Decimal.Parse(RS("tb1_N_82"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RS("tb1_N_82"))).ToString("000000000000"))
                    buf &= If(RS("tb1_N_83") >= 0, "0" & Math.Abs(Decimal.Parse(RS("tb1_N_83"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RS("tb1_N_83"))).ToString("000000000000"))
                    buf &= If(RS("tb1_N_84") >= 0, "0" & Math.Abs(Decimal.Parse(RS("tb1_N_84"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RS("tb1_N_84"))).ToString("000000000000"))
                    buf &= If(RS("tb1_N_85") >= 0, "0" & Math.Abs(Decimal.Parse(RS("tb1_N_85"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RS("tb1_N_85"))).ToString("000000000000"))


                    ' The 41A–45A amounts use the same 13-character sign-and-digits encoding.
                    buf &= If(RS("tb1_N_41A") >= 0, "0" & Math.Abs(Decimal.Parse(RS("tb1_N_41A"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RS("tb1_N_41A"))).ToString("000000000000"))
                    buf &= If(RS("tb1_N_42A") >= 0, "0" & Math.Abs(Decimal.Parse(RS("tb1_N_42A"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RS("tb1_N_42A"))).ToString("000000000000"))
                    buf &= If(RS("tb1_N_43A") >= 0, "0" & Math.Abs(Decimal.Parse(RS("tb1_N_43A"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RS("tb1_N_43A"))).ToString("000000000000"))
                    buf &= If(RS("tb1_N_44A") >= 0, "0" & Math.Abs(Decimal.Parse(RS("tb1_N_44A"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RS("tb1_N_44A"))).ToString("000000000000"))
                    buf &= If(RS("tb1_N_45A") >= 0, "0" & Math.Abs(Decimal.Parse(RS("tb1_N_45A"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RS("tb1_N_45A"))).ToString("000000000000"))


                    ' keys1 is the four-digit year of NENDO.
                    keys1(DCNT) = 年度.ToString("yyyy")
                    ' keys2 follows the 区分 mapping used in the record, with a "4N" prefix and
                    ' "4N0" for any other value.
                    keys2(DCNT) = If(RS("tb1_区分") = 2, "4N2", If(RS("tb1_区分") = 3, "4N3", If(RS("tb1_区分") = 4, "4N4", If(RS("tb1_区分") = 5, "4N5", "4N0"))))
                    keys3(DCNT) = Integer.Parse(RS("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Integer.Parse(RS("tb1_HCD")).ToString("000")
                    keys5(DCNT) = "03"

                    ' The record is stored at the same index as its keys.
                    ary(DCNT) = buf


                End While
            End If


        Catch ex As Exception
            ' The error is rethrown with the function name prefixed and the original exception
            ' kept as the inner exception.
            Throw New Exception("FDNNOS033 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finished or threw.
            If RS IsNot Nothing Then
                RS.Dispose()
            End If

        End Try

        FDNNOS033 = True

    End Function


End Class
End Namespace
