' Reads monthly rows from GETUB0 for one prefecture code (TCD), and optionally one insurer code
' (HCD), within a month range, and turns each row into a fixed-width text record. Each record goes
' into the class-level array ary at index DCNT, and its sort keys go into keys1–keys5 at the same
' index. The method depends on shared members: db runs the query, Refer looks values up in 保険者マスタ,
' and GetWareki/GetWarekiYM supply era-date text. Each row read raises DCNT by one and grows every
' array, so entries already stored are kept.
Option Strict Off
Imports System
Imports System.Data.Odbc


Namespace KLTAN13
Partial Public Class FPDCLASSg

#Region "DGBOS13----------------------------------------------------------------"
    Public Function DGBOS13(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim rr As OdbcDataReader = Nothing
        Dim str As String = ""
        Dim x As String = ""

        ' The prefecture code is placed in the SQL without quotes, so it must pass IsNumeric. An
        ' empty string fails this check and the method returns False.
        If Not IsNumeric(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) Then Return False
        ' An empty insurer code means all insurers are read. Any other value must be numeric,
        ' because it is also placed in the SQL without quotes.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <> "" AndAlso Not IsNumeric(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) Then Return False
        ' Doubling single quotes lets the month text sit inside a single-quoted SQL literal.
        If g開始年月 IsNot Nothing Then g開始年月 = g開始年月.Replace("'", "''")
        If g終了年月 IsNot Nothing Then g終了年月 = g終了年月.Replace("'", "''")

        str = "select "
        str = str & " tb1.NENDO as tb1_NENDO"
        str = str & ",tb1.TUKI as tb1_TUKI"
        str = str & ",tb1.TCD as tb1_TCD"
        str = str & ",tb1.HCD as tb1_HCD"
        str = str & ",tb1.G0B181 as tb1_G0B181"
        str = str & ",tb1.G0B182 as tb1_G0B182"
        str = str & ",tb1.G0B184 as tb1_G0B184"
        str = str & ",tb1.G0B185 as tb1_G0B185"
        str = str & ",tb1.G0B186 as tb1_G0B186"
        str = str & ",tb1.G0B187 as tb1_G0B187"
        str = str & ",tb1.G0B188 as tb1_G0B188"
        str = str & ",tb1.G0B189 as tb1_G0B189"
        str = str & ",tb1.G0B190 as tb1_G0B190"
        str = str & ",tb1.G0B191 as tb1_G0B191"
        str = str & ",tb1.G0B192 as tb1_G0B192"
        str = str & ",tb1.G0B193 as tb1_G0B193"
        str = str & ",tb1.G0B194 as tb1_G0B194"
        str = str & ",tb1.G0B195 as tb1_G0B195"
        str = str & " from GETUB0 as tb1 "

        ' The two branches differ only in the extra HCD filter. Both keep rows that have a
        ' matching 保険者マスタ entry and whose 報告マスタ G_FPD equals 1. If 報告マスタ has no matching row, the
        ' subquery yields null and the row is dropped. HCD values '901' through '914' are
        ' excluded.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            str = str & " where " _
& " tb1.TUKI between '" & g開始年月 & "' and '" & g終了年月 & "'  " _
 & " and " _
  & "  tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "" _
 & " and " _
 & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
 & " and " _
 & "  (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
 & " and " _
 & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"


        Else
            str = str & " where " _
& " tb1.TUKI between '" & g開始年月 & "' and '" & g終了年月 & "'  " _
 & " and " _
  & "  tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "" _
 & "   and   tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString _
 & " and " _
 & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
 & " and " _
 & "  (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
 & " and " _
 & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If


        DGBOS13 = False

        Try
            rr = db.ExecuteSql2(str)

            ' When no rows come back, the arrays and DCNT stay unchanged.
            If rr.HasRows = True Then

                While rr.Read
                    Dim w対象年月 As Date = rr("tb1_TUKI")
                    Dim w作成年 As Date = rr("tb1_NENDO")
                    ' An OLDHCD of "0" is treated as no old code, so the row's own HCD is used for
                    ' the record and for keys4.
                    Dim whHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & rr("tb1_TCD") & " and " & "HCD=" & rr("tb1_HCD"))
                    If whHCD = "0" Then
                        whHCD = ""
                    End If
                    Dim wHCD As String = IIf(whHCD <> "", whHCD, rr("tb1_HCD"))

                    ' Amounts become 13 characters: a sign character ("0" for zero or more, "-"
                    ' for negative) and then the absolute value padded to 12 digits. For example,
                    ' 1234 gives "0000000001234" and -1234 gives "-000000001234".
                    Dim wG0B181 As String = IIf(rr("tb1_G0B181") >= 0, "0" & Math.Abs(Decimal.Parse(rr("tb1_G0B181"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rr("tb1_G0B181"))).ToString("000000000000").ToString)
                    Dim wG0B181Zero As String = "0000000000000"
                    Dim wG0B182 As String = IIf(rr("tb1_G0B182") >= 0, "0" & Math.Abs(Decimal.Parse(rr("tb1_G0B182"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rr("tb1_G0B182"))).ToString("000000000000").ToString)
                    Dim wG0B182Zero As String = "0000000000000"

                    ' The row is stored at the index DCNT holds after this increment. ReDim
                    ' Preserve keeps earlier entries. keys0 is resized here but is not assigned.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    x = ""

                    ' The era strings are cut at fixed offsets, so shorter text throws
                    ' ArgumentOutOfRangeException, which the Catch block wraps.
                    x = x & GetWareki(rr("tb1_NENDO")).Substring(5, 2)
                    x = x & GetWarekiYM(rr("tb1_TUKI")).Substring(5, 4)
                    ' TCD is padded to 2 digits and the chosen HCD to 3 digits, so 7 becomes "07"
                    ' and 12 becomes "012".
                    x = x & Integer.Parse(rr("tb1_TCD")).ToString("00").ToString
                    x = x & Integer.Parse(wHCD).ToString("000").ToString
                    x = x & "B "
                    x = x & "13"
                    x = x & "1"
                    ' Today's date goes into the record, so the same data produces different text
                    ' on different days.
                    x = x & Date.Today.ToString("yyMMdd").ToString
                    x = x & GetWarekiYM(rr("tb1_TUKI")).Substring(5, 4)
                    ' This is a string comparison on HCD, so only codes ordering between "001" and
                    ' "887" get the DIV lookup. All other codes get a single space.
                    x = x & IIf(rr("tb1_HCD") >= "001" And rr("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & rr("tb1_TCD") & " and " & "HCD" & "=" & rr("tb1_HCD")), " ")

                    ' These three blank fields add 34 spaces of filler.
                    x = x & "             "
                    x = x & "             "
                    x = x & "        "
                    '①当月給付額(1要介護者当たり)
                    x = x & IIf(w作成年.ToString("yyyyMMdd") >= "20000101", wG0B181, wG0B181Zero)
                    '②給付対象認定者当たりの単位数
                    x = x & IIf(w作成年.ToString("yyyyMMdd") >= "20000101", wG0B182, wG0B182Zero)
                    ' This field is always 13 zeros. It sits between the G0B182 and G0B184 fields,
                    ' and G0B183 is never selected.
                    x = x & "0000000000000"
                    ' Under Option Strict Off, adding 0 makes the field go through late-bound
                    ' numeric addition before the sign test. The value then gets the same
                    ' 13-character sign-and-digits layout used for G0B181.
                    x = x & IIf((rr("tb1_G0B184") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(rr("tb1_G0B184") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rr("tb1_G0B184") + 0)).ToString("000000000000").ToString)
                    x = x & IIf((rr("tb1_G0B185") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(rr("tb1_G0B185") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rr("tb1_G0B185") + 0)).ToString("000000000000").ToString)
                    x = x & IIf((rr("tb1_G0B186") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(rr("tb1_G0B186") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rr("tb1_G0B186") + 0)).ToString("000000000000").ToString)
                    x = x & IIf((rr("tb1_G0B187") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(rr("tb1_G0B187") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rr("tb1_G0B187") + 0)).ToString("000000000000").ToString)
                    x = x & IIf((rr("tb1_G0B188") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(rr("tb1_G0B188") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rr("tb1_G0B188") + 0)).ToString("000000000000").ToString)
                    x = x & IIf((rr("tb1_G0B189") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(rr("tb1_G0B189") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rr("tb1_G0B189") + 0)).ToString("000000000000").ToString)
                    x = x & IIf((rr("tb1_G0B190") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(rr("tb1_G0B190") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rr("tb1_G0B190") + 0)).ToString("000000000000").ToString)
                    x = x & IIf((rr("tb1_G0B191") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(rr("tb1_G0B191") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rr("tb1_G0B191") + 0)).ToString("000000000000").ToString)
                    x = x & IIf((rr("tb1_G0B192") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(rr("tb1_G0B192") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rr("tb1_G0B192") + 0)).ToString("000000000000").ToString)
                    x = x & IIf((rr("tb1_G0B193") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(rr("tb1_G0B193") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rr("tb1_G0B193") + 0)).ToString("000000000000").ToString)
                    x = x & IIf((rr("tb1_G0B194") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(rr("tb1_G0B194") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rr("tb1_G0B194") + 0)).ToString("000000000000").ToString)
                    x = x & IIf((rr("tb1_G0B195") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(rr("tb1_G0B195") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rr("tb1_G0B195") + 0)).ToString("000000000000").ToString)

                    If IsDBNull(w対象年月) Then
                        keys1(DCNT) = w作成年.ToString("yyyy")
                    Else
                        keys1(DCNT) = w対象年月.ToString("yyyy")
                    End If

                    ' The first character is "1" when TUKI falls in April or May and its year
                    ' differs from NENDO's year; otherwise it is "2". The rest depends on the
                    ' row's own HCD: 0 gives "B1", 999 gives "B2", 888 gives "B3", and anything
                    ' else gives "B4". For example, TUKI 2021-04 with NENDO 2020 and HCD 999 gives
                    ' "1B2".
                    keys2(DCNT) = IIf((w対象年月.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or w対象年月.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And w作成年.ToString("yyyyMMdd").ToString.Substring(0, 4) <> w対象年月.ToString("yyyyMMdd").ToString.Substring(0, 4), IIf(rr("tb1_HCD") = 0, "1B1", IIf(rr("tb1_HCD") = 999, "1B2", IIf(rr("tb1_HCD") = 888, "1B3", "1B4"))), IIf(rr("tb1_HCD") = 0, "2B1", IIf(rr("tb1_HCD") = 999, "2B2", IIf(rr("tb1_HCD") = 888, "2B3", "2B4"))))

                    keys3(DCNT) = Integer.Parse(rr("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(wHCD).ToString("000").ToString
                    ' "13" is also written into the record text, as shown above.
                    keys5(DCNT) = "13"

                    ' The record shares its index with keys1–keys5, which lets the two be matched
                    ' later.
                    ary(DCNT) = x

                End While
            End If


        Catch ex As Exception
            ' The original exception is kept as the inner exception, and the message gains the
            ' method name as a prefix.
            Throw New Exception("DGBOS13 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finishes or throws.
            If rr IsNot Nothing Then
                rr.Dispose()
            End If
        End Try
        ' True is returned even when the query finds no rows. False comes only from the input
        ' checks at the top.
        DGBOS13 = True
    End Function
#End Region

End Class
End Namespace
