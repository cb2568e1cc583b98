' Reads rows of columns M_76 to M_90 from 別表M年 for a NENDO range and turns each row into one
' fixed-width text record. The query is built as a string, run through db.ExecuteSql2 and read
' forward once. Each row appends one record to the shared ary array and sort keys to keys1 to
' keys5, all indexed by the shared counter DCNT. Because these arrays are class state, rows from
' earlier calls are kept and new rows go after them. Failures inside the query and read loop are
' rethrown with the method name prefixed, and a completed read returns True.
Imports System.Data.Odbc
Imports KLTAN13.GlobalMethod
Namespace KLTAN13
Partial Public Class FPDCLASSnH30
    Public Function FDNMOS06(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        '戻り値
        Dim rtn As Boolean
        ' The reader is disposed in the Finally block, so it is released whether the loop finishes
        ' or throws.
        Dim s As OdbcDataReader = Nothing
        Dim buff As String = ""
        Dim buff2 As String = ""
        buff = "select "
        buff &= " tb1.NENDO as tb1_NENDO"
        buff &= ",tb1.TCD as tb1_TCD"
        buff &= ",tb1.HCD as tb1_HCD"
        buff &= ",tb1.M_76 as tb1_M_76"
        buff &= ",tb1.M_77 as tb1_M_77"
        buff &= ",tb1.M_78 as tb1_M_78"
        buff &= ",tb1.M_79 as tb1_M_79"
        buff &= ",tb1.M_80 as tb1_M_80"
        buff &= ",tb1.M_81 as tb1_M_81"
        buff &= ",tb1.M_82 as tb1_M_82"
        buff &= ",tb1.M_83 as tb1_M_83"
        buff &= ",tb1.M_84 as tb1_M_84"
        buff &= ",tb1.M_85 as tb1_M_85"
        buff &= ",tb1.M_86 as tb1_M_86"
        buff &= ",tb1.M_87 as tb1_M_87"
        buff &= ",tb1.M_88 as tb1_M_88"
        buff &= ",tb1.M_89 as tb1_M_89"
        buff &= ",tb1.M_90 as tb1_M_90"

        buff &= " from 別表M年 as tb1 "
        ' With no insurer number, every HCD found in 保険者マスタ qualifies except 901 to 914. Single
        ' quotes in the year bounds are doubled so they stay inside the SQL literals.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            buff += " where " _
         & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' and " _
         & "  EXISTS(SELECT " _
              & " HCD " _
              & " FROM " _
              & " 保険者マスタ " _
              & " WHERE " _
              & " HCD " & " =  " _
              & " tb1.HCD) and " _
         & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Long.Parse allows surrounding spaces and drops leading zeros, so " 012 " becomes
            ' tb1.HCD=12, unquoted. This line runs before the Try, so non-numeric or overflowing
            ' input throws without the FDNMOS06 prefix.
            buff += " where " _
         & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' and " _
         & "  EXISTS(SELECT " _
              & " HCD " _
              & " FROM " _
              & " 保険者マスタ " _
              & " WHERE " _
              & " HCD " & " =  " _
              & " tb1.HCD) " _
         & "  and  " _
         & " tb1.HCD=" & Long.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, Globalization.NumberStyles.AllowLeadingWhite Or Globalization.NumberStyles.AllowTrailingWhite, Globalization.CultureInfo.InvariantCulture).ToString(Globalization.CultureInfo.InvariantCulture) & " and " _
         & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        ' Val reads the leading number and returns 0 for non-numeric text, so "13" filters
        ' tb1.TCD=13 and "abc" filters tb1.TCD=0.
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            buff += " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If
        rtn = False

        Try
            s = db.ExecuteSql2(buff, -1)
            ' When no rows match, DCNT and the arrays are left unchanged and the method still
            ' returns True.
            If s.HasRows Then
                While s.Read()
                    Dim NENDO As Date = s("tb1_NENDO")
                    ' DCNT is increased before the arrays are resized, so the new row lands at the
                    ' new last index and earlier entries are preserved.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ' keys0 is resized with the others so that all arrays keep the same length,
                    ' but this method writes nothing into it.
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    buff2 = ""
                    ' The header holds two characters taken from index 5 of GetWarekiYM's result,
                    ' then "0000", a two-digit TCD and a three-digit HCD. For example, TCD 1 and
                    ' HCD 23 give "01023".
                    buff2 &= GetWarekiYM(Date.Parse(s("tb1_NENDO"))).Substring(5, 2)
                    buff2 &= "0000"
                    buff2 &= Integer.Parse(s("tb1_TCD")).ToString("00")
                    buff2 &= Integer.Parse(s("tb1_HCD")).ToString("000")
                    buff2 &= "M "
                    buff2 &= "06"
                    buff2 &= "2"
                    ' Today's date is embedded, so the same data produces different records on
                    ' different days.
                    buff2 &= DateTime.Today.ToString("yyMMdd")
                    buff2 &= "0000"
                    ' HCD is compared as text from "001" to "887". Inside that range, the DIV
                    ' value from 保険者マスタ for this TCD and HCD is appended. Outside it, a single
                    ' space is appended.
                    buff2 &= IIf(s("tb1_HCD") >= "001" And s("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & s("tb1_TCD") & " and " & "HCD" & "=" & s("tb1_HCD")), " ")
                    ' These three literals add 34 spaces of filler before the amount fields.
                    buff2 &= "             "
                    buff2 &= "             "
                    buff2 &= "        "
                    ' Each amount takes 13 characters: a sign ("0" or "-") followed by 12 digits
                    ' of the absolute value. For example, -1234 gives "-000000001234" and 1234
                    ' gives "0000000001234".
                    buff2 &= If(s("tb1_M_76") >= 0, "0" & (Math.Abs(Decimal.Parse(s("tb1_M_76")))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(s("tb1_M_76")))).ToString("000000000000"))
                    buff2 &= If(s("tb1_M_77") >= 0, "0" & (Math.Abs(Decimal.Parse(s("tb1_M_77")))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(s("tb1_M_77")))).ToString("000000000000"))
                    buff2 &= If(s("tb1_M_78") >= 0, "0" & (Math.Abs(Decimal.Parse(s("tb1_M_78")))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(s("tb1_M_78")))).ToString("000000000000"))
                    buff2 &= If(s("tb1_M_79") >= 0, "0" & (Math.Abs(Decimal.Parse(s("tb1_M_79")))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(s("tb1_M_79")))).ToString("000000000000"))
                    buff2 &= If(s("tb1_M_80") >= 0, "0" & (Math.Abs(Decimal.Parse(s("tb1_M_80")))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(s("tb1_M_80")))).ToString("000000000000"))
                    buff2 &= If(s("tb1_M_81") >= 0, "0" & (Math.Abs(Decimal.Parse(s("tb1_M_81")))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(s("tb1_M_81")))).ToString("000000000000"))
                    buff2 &= If(s("tb1_M_82") >= 0, "0" & (Math.Abs(Decimal.Parse(s("tb1_M_82")))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(s("tb1_M_82")))).ToString("000000000000"))
                    buff2 &= If(s("tb1_M_83") >= 0, "0" & (Math.Abs(Decimal.Parse(s("tb1_M_83")))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(s("tb1_M_83")))).ToString("000000000000"))
                    buff2 &= If(s("tb1_M_84") >= 0, "0" & (Math.Abs(Decimal.Parse(s("tb1_M_84")))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(s("tb1_M_84")))).ToString("000000000000"))
                    buff2 &= If(s("tb1_M_85") >= 0, "0" & (Math.Abs(Decimal.Parse(s("tb1_M_85")))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(s("tb1_M_85")))).ToString("000000000000"))
                    buff2 &= If(s("tb1_M_86") >= 0, "0" & (Math.Abs(Decimal.Parse(s("tb1_M_86")))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(s("tb1_M_86")))).ToString("000000000000"))
                    buff2 &= If(s("tb1_M_87") >= 0, "0" & (Math.Abs(Decimal.Parse(s("tb1_M_87")))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(s("tb1_M_87")))).ToString("000000000000"))
                    buff2 &= If(s("tb1_M_88") >= 0, "0" & (Math.Abs(Decimal.Parse(s("tb1_M_88")))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(s("tb1_M_88")))).ToString("000000000000"))
                    buff2 &= If(s("tb1_M_89") >= 0, "0" & (Math.Abs(Decimal.Parse(s("tb1_M_89")))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(s("tb1_M_89")))).ToString("000000000000"))
                    buff2 &= If(s("tb1_M_90") >= 0, "0" & (Math.Abs(Decimal.Parse(s("tb1_M_90")))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(s("tb1_M_90")))).ToString("000000000000"))
                    ' keys1 holds the four-digit Gregorian year of NENDO. The other keys repeat
                    ' the fixed codes and the padded TCD and HCD, so entries can be sorted
                    ' alongside ary.
                    keys1(DCNT) = NENDO.ToString("yyyy")
                    keys2(DCNT) = "6M0"
                    keys3(DCNT) = Integer.Parse(s("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Integer.Parse(s("tb1_HCD")).ToString("000")
                    keys5(DCNT) = "06"
                    ary(DCNT) = (buff2)
                End While
            End If

        Catch ex As Exception
            ' The original exception is kept as InnerException, and its message is prefixed so the
            ' failing method can be identified.
            Throw New Exception("FDNMOS06 " + ex.Message, ex)
        Finally
            If s IsNot Nothing Then s.Dispose()
        End Try
        rtn = True
        Return rtn
    End Function

End Class
End Namespace
