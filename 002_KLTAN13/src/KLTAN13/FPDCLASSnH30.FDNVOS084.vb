' Reads rows of 別表V年 for a range of NENDO values, optionally narrowed to one HCD and one TCD, and
' turns each row into a fixed-width text record. Each record and its key parts are appended to the
' shared arrays ary and keys1 to keys5, which grow by one slot per row while DCNT counts the
' entries, so repeated calls keep adding to what earlier calls stored. Each amount column takes
' thirteen characters, a sign character then twelve digits, and is zero-filled when 区分 or the year
' rules exclude it. The function returns True once all rows are read and rethrows any failure with
' its name prefixed.
Option Explicit On

Imports KLTAN13.KoudoData
Imports System.Data.OleDb

Imports System.Data.Odbc
Imports System.Web

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    Public Function FDNVOS084(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim result As Boolean
        Dim rdr As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim rec As String = ""

        ' Each column gets a tb1_ alias, and the loop below reads the values by those aliases.
        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.区分 as tb1_区分"
        sql &= ",tb1.V_304 as tb1_V_304"
        sql &= ",tb1.V_121 as tb1_V_121"
        sql &= ",tb1.V_123 as tb1_V_123"
        sql &= ",tb1.V_127 as tb1_V_127"
        sql &= ",tb1.V_111A as tb1_V_111A"
        sql &= ",tb1.V_112A as tb1_V_112A"
        sql &= ",tb1.V_113A as tb1_V_113A"
        sql &= ",tb1.V_114A as tb1_V_114A"
        sql &= ",tb1.V_115A as tb1_V_115A"
        sql &= ",tb1.V_116A as tb1_V_116A"
        sql &= ",tb1.V_117A as tb1_V_117A"
        sql &= ",tb1.V_118A as tb1_V_118A"
        sql &= " from 別表V年 as tb1 "
        ' Both branches keep only rows whose HCD exists in 保険者マスタ and drop HCD 901 to 914. Single
        ' quotes in the year bounds are doubled so they stay inside the SQL literals.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql = sql & " WHERE tb1.NENDO BETWEEN '" & Replace(g開始年度, "'", "''") & "' AND '" & Replace(g終了年度, "'", "''") & "' AND EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD=tb1.HCD) AND (tb1.HCD<>901 AND tb1.HCD<>902 AND tb1.HCD<>903 AND tb1.HCD<>904 AND tb1.HCD<>905 AND tb1.HCD<>906 AND tb1.HCD<>907 AND tb1.HCD<>908 AND tb1.HCD<>909 AND tb1.HCD<>910 AND tb1.HCD<>911 AND tb1.HCD<>912 AND tb1.HCD<>913 AND tb1.HCD<>914)"
        Else
            ' CLng runs before the Try block, so a non-numeric gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ throws here without
            ' the FDNVOS084 prefix.
            sql = sql & " WHERE tb1.NENDO BETWEEN '" & Replace(g開始年度, "'", "''") & "' AND '" & Replace(g終了年度, "'", "''") & "' AND EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD=tb1.HCD) AND tb1.HCD=" & CLng(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() & " AND (tb1.HCD<>901 AND tb1.HCD<>902 AND tb1.HCD<>903 AND tb1.HCD<>904 AND tb1.HCD<>905 AND tb1.HCD<>906 AND tb1.HCD<>907 AND tb1.HCD<>908 AND tb1.HCD<>909 AND tb1.HCD<>910 AND tb1.HCD<>911 AND tb1.HCD<>912 AND tb1.HCD<>913 AND tb1.HCD<>914) "
        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            ' Val takes the leading digits of gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, so "12ab" filters on TCD=12 and text
            ' with no leading digits filters on TCD=0.
            sql = sql & " AND tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        result = False
        Try
            rdr = db.ExecuteSql2(sql, -1)
            If rdr.HasRows Then
                Do While rdr.Read()
                    ' nendo feeds both the year key and the 2012 cutoff test on the V_111A to
                    ' V_117A columns.
                    Dim nendo As Date = CDate(rdr("tb1_NENDO"))
                    DCNT += 1
                    ' DCNT is incremented before the slot is filled, so each new row lands at the
                    ' new last index and earlier entries are kept.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    rec = ""
                    ' Keeps two characters starting at index 5 of the string GetWarekiYM returns.
                    rec &= GetWarekiYM(CStr(Date.Parse(CStr(rdr("tb1_NENDO"))))).Substring(5, 2)
                    rec &= "0000"
                    ' Codes are zero-padded to fixed width; TCD 5 becomes "05" and HCD 12 becomes
                    ' "012".
                    rec &= Integer.Parse(CStr(rdr("tb1_TCD"))).ToString("00")
                    rec &= Integer.Parse(CStr(rdr("tb1_HCD"))).ToString("000")
                    ' 区分 2 to 5 give "V2" to "V5", and any other value gives "V " so the field
                    ' stays two characters wide.
                    rec &= If(rdr("tb1_区分") = 2, "V2", If(rdr("tb1_区分") = 3, "V3", If(rdr("tb1_区分") = 4, "V4", If(rdr("tb1_区分") = 5, "V5", "V "))))
                    rec &= "08"
                    rec &= "2"
                    ' Today's date as yyMMdd, so the same data yields a different record on
                    ' another day.
                    rec &= DateTime.Today.ToString("yyMMdd")
                    rec &= "0000"
                    ' The DIV lookup in 保険者マスタ runs only for HCD between 001 and 887; any other
                    ' HCD gets one space.
                    rec &= If(rdr("tb1_HCD") >= "001" And rdr("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & rdr("tb1_TCD") & " AND " & "HCD" & "=" & rdr("tb1_HCD")), " ")
                    ' Space padding of 13, 13 and 8 characters keeps the following fields at fixed
                    ' positions.
                    rec &= "             "
                    rec &= "             "
                    rec &= "        "
                    ' Only 区分 0 writes the value; 1234 becomes "0000000001234", -56 becomes
                    ' "-000000000056", and any other 区分 gives thirteen zeros.
                    rec &= If(rdr("tb1_区分") = 0, If(rdr("tb1_V_304") >= 0, "0" & Math.Abs(Decimal.Parse(CStr(rdr("tb1_V_304")))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(CStr(rdr("tb1_V_304")))).ToString("000000000000")), "0000000000000")
                    rec &= If(rdr("tb1_区分") = 0, If(rdr("tb1_V_121") >= 0, "0" & Math.Abs(Decimal.Parse(CStr(rdr("tb1_V_121")))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(CStr(rdr("tb1_V_121")))).ToString("000000000000")), "0000000000000")
                    rec &= If(rdr("tb1_区分") = 0, If(rdr("tb1_V_123") >= 0, "0" & Math.Abs(Decimal.Parse(CStr(rdr("tb1_V_123")))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(CStr(rdr("tb1_V_123")))).ToString("000000000000")), "0000000000000")
                    rec &= "0000000000000"
                    rec &= If(rdr("tb1_区分") = 0, If(rdr("tb1_V_127") >= 0, "0" & Math.Abs(Decimal.Parse(CStr(rdr("tb1_V_127")))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(CStr(rdr("tb1_V_127")))).ToString("000000000000")), "0000000000000")
                    ' The yyyyMMdd strings are fixed-width digits, so comparing them as text
                    ' orders dates correctly. Before 2012 these seven columns are written for 区分
                    ' 0, 2 or 5; from 2012 on they are always zero.
                    rec &= If(nendo.ToString("yyyyMMdd") < "20120101", If(rdr("tb1_区分") = 0 Or rdr("tb1_区分") = 2 Or rdr("tb1_区分") = 5, If(rdr("tb1_V_111A") >= 0, "0" & Math.Abs(Decimal.Parse(CStr(rdr("tb1_V_111A")))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(CStr(rdr("tb1_V_111A")))).ToString("000000000000")), "0000000000000"), "0000000000000")
                    rec &= If(nendo.ToString("yyyyMMdd") < "20120101", If(rdr("tb1_区分") = 0 Or rdr("tb1_区分") = 2 Or rdr("tb1_区分") = 5, If(rdr("tb1_V_112A") >= 0, "0" & Math.Abs(Decimal.Parse(CStr(rdr("tb1_V_112A")))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(CStr(rdr("tb1_V_112A")))).ToString("000000000000")), "0000000000000"), "0000000000000")
                    rec &= If(nendo.ToString("yyyyMMdd") < "20120101", If(rdr("tb1_区分") = 0 Or rdr("tb1_区分") = 2 Or rdr("tb1_区分") = 5, If(rdr("tb1_V_113A") >= 0, "0" & Math.Abs(Decimal.Parse(CStr(rdr("tb1_V_113A")))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(CStr(rdr("tb1_V_113A")))).ToString("000000000000")), "0000000000000"), "0000000000000")
                    rec &= If(nendo.ToString("yyyyMMdd") < "20120101", If(rdr("tb1_区分") = 0 Or rdr("tb1_区分") = 2 Or rdr("tb1_区分") = 5, If(rdr("tb1_V_114A") >= 0, "0" & Math.Abs(Decimal.Parse(CStr(rdr("tb1_V_114A")))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(CStr(rdr("tb1_V_114A")))).ToString("000000000000")), "0000000000000"), "0000000000000")
                    rec &= If(nendo.ToString("yyyyMMdd") < "20120101", If(rdr("tb1_区分") = 0 Or rdr("tb1_区分") = 2 Or rdr("tb1_区分") = 5, If(rdr("tb1_V_115A") >= 0, "0" & Math.Abs(Decimal.Parse(CStr(rdr("tb1_V_115A")))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(CStr(rdr("tb1_V_115A")))).ToString("000000000000")), "0000000000000"), "0000000000000")
                    rec &= If(nendo.ToString("yyyyMMdd") < "20120101", If(rdr("tb1_区分") = 0 Or rdr("tb1_区分") = 2 Or rdr("tb1_区分") = 5, If(rdr("tb1_V_116A") >= 0, "0" & Math.Abs(Decimal.Parse(CStr(rdr("tb1_V_116A")))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(CStr(rdr("tb1_V_116A")))).ToString("000000000000")), "0000000000000"), "0000000000000")
                    rec &= If(nendo.ToString("yyyyMMdd") < "20120101", If(rdr("tb1_区分") = 0 Or rdr("tb1_区分") = 2 Or rdr("tb1_区分") = 5, If(rdr("tb1_V_117A") >= 0, "0" & Math.Abs(Decimal.Parse(CStr(rdr("tb1_V_117A")))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(CStr(rdr("tb1_V_117A")))).ToString("000000000000")), "0000000000000"), "0000000000000")
                    ' V_118A has no year cutoff and, like the first group, is written only for 区分
                    ' 0.
                    rec &= If(rdr("tb1_区分") = 0, If(rdr("tb1_V_118A") >= 0, "0" & Math.Abs(Decimal.Parse(CStr(rdr("tb1_V_118A")))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(CStr(rdr("tb1_V_118A")))).ToString("000000000000")), "0000000000000")
                    rec &= "0000000000000"
                    rec &= "0000000000000"

                    keys1(DCNT) = nendo.ToString("yyyy")
                    ' Same mapping as the record's 区分 field, with "3V0" for any 区分 outside 2 to 5.
                    keys2(DCNT) = If(rdr("tb1_区分") = 2, "3V2", If(rdr("tb1_区分") = 3, "3V3", If(rdr("tb1_区分") = 4, "3V4", If(rdr("tb1_区分") = 5, "3V5", "3V0"))))
                    keys3(DCNT) = Integer.Parse(CStr(rdr("tb1_TCD"))).ToString("00")
                    keys4(DCNT) = Integer.Parse(CStr(rdr("tb1_HCD"))).ToString("000")
                    keys5(DCNT) = "08"
                    ary(DCNT) = rec
                Loop
            End If
        Catch ex As Exception
            ' The inner exception is kept, and the prefix shows which method failed.
            Throw New Exception("FDNVOS084 " & ex.Message, ex)
        Finally
            ' Runs on success or failure, so the reader is disposed even when a row fails to
            ' parse.
            If rdr IsNot Nothing Then
                rdr.Dispose()
            End If
        End Try

        ' Reached only when no exception was thrown, so a query that matches no rows still returns
        ' True.
        result = True
        Return result
    End Function

End Class
End Namespace
