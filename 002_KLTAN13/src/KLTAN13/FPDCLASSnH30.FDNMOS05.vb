' Reads yearly rows of the amount columns M_61 through M_75 from 別表M年 for a range of NENDO values,
' optionally narrowed to one TCD and one HCD, and turns each row into a fixed-width text record.
' Records go into the class-level array ary, and the parallel key arrays keys1 to keys5 are filled
' at the same index, while the shared counter DCNT marks the last used slot. Because DCNT is
' incremented here and never reset, repeated calls append after whatever earlier calls or other
' methods of the class left in the arrays.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30


    ''' <summary>
    ''' Returns True once every matching row has been appended; any failure while reading or
    ''' formatting is rethrown instead, so callers see an exception rather than False.
    ''' </summary>
    Public Function FDNMOS05(ByVal g開始年度 As String, g終了年度 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim dtRD As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim RECODE As String = ""
        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.M_61 as tb1_M_61"
        sql &= ",tb1.M_62 as tb1_M_62"
        sql &= ",tb1.M_63 as tb1_M_63"
        sql &= ",tb1.M_64 as tb1_M_64"
        sql &= ",tb1.M_65 as tb1_M_65"
        sql &= ",tb1.M_66 as tb1_M_66"
        sql &= ",tb1.M_67 as tb1_M_67"
        sql &= ",tb1.M_68 as tb1_M_68"
        sql &= ",tb1.M_69 as tb1_M_69"
        sql &= ",tb1.M_70 as tb1_M_70"
        sql &= ",tb1.M_71 as tb1_M_71"
        sql &= ",tb1.M_72 as tb1_M_72"
        sql &= ",tb1.M_73 as tb1_M_73"
        sql &= ",tb1.M_74 as tb1_M_74"
        sql &= ",tb1.M_75 as tb1_M_75"
        sql &= " from 別表M年 as tb1 "
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Without an HCD filter, a row is kept only when its HCD appears in 保険者マスタ and is not
            ' one of the codes 901 to 914; quotes in the year bounds are doubled so they stay
            ' inside the SQL literals.
            sql &= " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' and   EXISTS(SELECT  HCD  FROM  保険者マスタ  WHERE  HCD  =   tb1.HCD) and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' The HCD argument is reduced to its digits and placed unquoted in the SQL, so "12a"
            ' becomes HCD=12; the same 901 to 914 exclusion still applies.
            sql &= " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' and   EXISTS(SELECT  HCD  FROM  保険者マスタ  WHERE  HCD  =   tb1.HCD)   and   tb1.HCD=" + New String(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.Where(Function(c) c >= "0"c AndAlso c <= "9"c).ToArray()) + " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            ' Val reads the leading number of the argument, so "13" and "13x" both yield TCD=13.
            sql &= " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If
        FDNMOS05 = False
        Try
            dtRD = db.ExecuteSql2(sql, -1)
            If (dtRD.HasRows) Then
                Do While (dtRD.Read())
                    Dim tb1_NENDO As Date = CDate(dtRD("tb1_NENDO"))
                    DCNT += 1
                    ' Each row takes the next slot DCNT, so slot 0 is not written by this method;
                    ' all seven arrays are grown together so their indexes stay aligned.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    RECODE = ""
                    ' The record opens with two characters taken from index 5 of what GetWarekiYM
                    ' returns for the NENDO date.
                    RECODE &= GetWarekiYM(CStr(DateTime.Parse(CStr(dtRD("tb1_NENDO"))))).Substring(5, 2)
                    RECODE &= "0000"
                    ' TCD and HCD are zero-padded to 2 and 3 digits, e.g. TCD 5 and HCD 12 give
                    ' "05012".
                    RECODE &= Integer.Parse(CStr(dtRD("tb1_TCD"))).ToString("00")
                    RECODE &= Integer.Parse(CStr(dtRD("tb1_HCD"))).ToString("000")
                    RECODE &= "M "
                    RECODE &= "05"
                    RECODE &= "2"
                    ' Today's date as yyMMdd is stamped into every record, so the same data gives
                    ' different output on different days.
                    RECODE &= DateTime.Today.ToString("yyMMdd")
                    RECODE &= "0000"
                    ' The DIV column of the matching 保険者マスタ row is used only when HCD lies between
                    ' "001" and "887"; any other HCD gets a single blank. IIf evaluates both
                    ' branches, so Refer is called for every row.
                    RECODE &= IIf(dtRD("tb1_HCD") >= "001" And dtRD("tb1_HCD") <= "887",
                                Refer("保険者マスタ", "DIV", "TCD=" & dtRD("tb1_TCD") & " and " & "HCD" & "=" & dtRD("tb1_HCD")), " ")
                    ' Fixed blank padding of 13, 13 and 8 characters comes before the amounts.
                    RECODE &= "             "
                    RECODE &= "             "
                    RECODE &= "        "
                    ' Each amount becomes 13 characters: a sign character ('-' when negative, '0'
                    ' otherwise) followed by the absolute value padded to 12 digits, e.g. -1234
                    ' gives "-000000001234" and 500 gives "0000000000500".
                    RECODE &= If(Not dtRD("tb1_M_61") >= 0, "-" & Math.Abs(Decimal.Parse(CStr(dtRD("tb1_M_61")))).ToString("000000000000"), "0" & Math.Abs(Decimal.Parse(CStr(dtRD("tb1_M_61")))).ToString("000000000000"))
                    RECODE &= If(Not dtRD("tb1_M_62") >= 0, "-" & Math.Abs(Decimal.Parse(CStr(dtRD("tb1_M_62")))).ToString("000000000000"), "0" & Math.Abs(Decimal.Parse(CStr(dtRD("tb1_M_62")))).ToString("000000000000"))
                    RECODE &= If(Not dtRD("tb1_M_63") >= 0, "-" & Math.Abs(Decimal.Parse(CStr(dtRD("tb1_M_63")))).ToString("000000000000"), "0" & Math.Abs(Decimal.Parse(CStr(dtRD("tb1_M_63")))).ToString("000000000000"))
                    RECODE &= If(Not dtRD("tb1_M_64") >= 0, "-" & Math.Abs(Decimal.Parse(CStr(dtRD("tb1_M_64")))).ToString("000000000000"), "0" & Math.Abs(Decimal.Parse(CStr(dtRD("tb1_M_64")))).ToString("000000000000"))
                    RECODE &= If(Not dtRD("tb1_M_65") >= 0, "-" & Math.Abs(Decimal.Parse(CStr(dtRD("tb1_M_65")))).ToString("000000000000"), "0" & Math.Abs(Decimal.Parse(CStr(dtRD("tb1_M_65")))).ToString("000000000000"))
                    RECODE &= If(Not dtRD("tb1_M_66") >= 0, "-" & Math.Abs(Decimal.Parse(CStr(dtRD("tb1_M_66")))).ToString("000000000000"), "0" & Math.Abs(Decimal.Parse(CStr(dtRD("tb1_M_66")))).ToString("000000000000"))
                    RECODE &= If(Not dtRD("tb1_M_67") >= 0, "-" & Math.Abs(Decimal.Parse(CStr(dtRD("tb1_M_67")))).ToString("000000000000"), "0" & Math.Abs(Decimal.Parse(CStr(dtRD("tb1_M_67")))).ToString("000000000000"))
                    RECODE &= If(Not dtRD("tb1_M_68") >= 0, "-" & Math.Abs(Decimal.Parse(CStr(dtRD("tb1_M_68")))).ToString("000000000000"), "0" & Math.Abs(Decimal.Parse(CStr(dtRD("tb1_M_68")))).ToString("000000000000"))
                    RECODE &= If(Not dtRD("tb1_M_69") >= 0, "-" & Math.Abs(Decimal.Parse(CStr(dtRD("tb1_M_69")))).ToString("000000000000"), "0" & Math.Abs(Decimal.Parse(CStr(dtRD("tb1_M_69")))).ToString("000000000000"))
                    RECODE &= If(Not dtRD("tb1_M_70") >= 0, "-" & Math.Abs(Decimal.Parse(CStr(dtRD("tb1_M_70")))).ToString("000000000000"), "0" & Math.Abs(Decimal.Parse(CStr(dtRD("tb1_M_70")))).ToString("000000000000"))
                    RECODE &= If(Not dtRD("tb1_M_71") >= 0, "-" & Math.Abs(Decimal.Parse(CStr(dtRD("tb1_M_71")))).ToString("000000000000"), "0" & Math.Abs(Decimal.Parse(CStr(dtRD("tb1_M_71")))).ToString("000000000000"))
                    RECODE &= If(Not dtRD("tb1_M_72") >= 0, "-" & Math.Abs(Decimal.Parse(CStr(dtRD("tb1_M_72")))).ToString("000000000000"), "0" & Math.Abs(Decimal.Parse(CStr(dtRD("tb1_M_72")))).ToString("000000000000"))
                    RECODE &= If(Not dtRD("tb1_M_73") >= 0, "-" & Math.Abs(Decimal.Parse(CStr(dtRD("tb1_M_73")))).ToString("000000000000"), "0" & Math.Abs(Decimal.Parse(CStr(dtRD("tb1_M_73")))).ToString("000000000000"))
                    RECODE &= If(Not dtRD("tb1_M_74") >= 0, "-" & Math.Abs(Decimal.Parse(CStr(dtRD("tb1_M_74")))).ToString("000000000000"), "0" & Math.Abs(Decimal.Parse(CStr(dtRD("tb1_M_74")))).ToString("000000000000"))
                    RECODE &= If(Not dtRD("tb1_M_75") >= 0, "-" & Math.Abs(Decimal.Parse(CStr(dtRD("tb1_M_75")))).ToString("000000000000"), "0" & Math.Abs(Decimal.Parse(CStr(dtRD("tb1_M_75")))).ToString("000000000000"))

                    ' The keys are written at the same DCNT index as the record: the four-digit
                    ' year of NENDO, the constant "6M0", the padded TCD and HCD, and "05".
                    keys1(DCNT) = tb1_NENDO.ToString("yyyy")
                    keys2(DCNT) = "6M0"
                    keys3(DCNT) = Integer.Parse(CStr(dtRD("tb1_TCD"))).ToString("00")
                    keys4(DCNT) = Integer.Parse(CStr(dtRD("tb1_HCD"))).ToString("000")
                    keys5(DCNT) = "05"
                    ary(DCNT) = RECODE
                Loop
            End If
        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("FDNMOS05 " + ex.Message, ex)
        Finally
            ' The reader is disposed whether rows were read, none matched, or an error was thrown
            ' after it was opened.
            If (Not dtRD Is Nothing) Then
                dtRD.Dispose()
            End If
        End Try
        FDNMOS05 = True
        Exit Function
    End Function
End Class
End Namespace
