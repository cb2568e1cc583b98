' Builds fixed-width text records from the NENE0 table for a range of fiscal years and one
' prefecture code, optionally narrowed to one insurer code, using ODBC. The method assembles a SQL
' query, reads each matching row, looks up extra insurer data through Refer, and formats a record
' string plus several sort keys. The records and keys are appended to class-level arrays (ary,
' keys0 to keys5) indexed by the shared counter DCNT, so repeated calls add to the same
' collection.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30


    ''' <summary>
    ''' The year bounds are quoted with single quotes doubled, while the prefecture and insurer
    ''' codes keep only their digit characters, so "13a" becomes 13. Callers get either True or an
    ''' exception whose message starts with "DNEOS09 ".
    ''' </summary>
    Public Function DNEOS09(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim fpd As String = ""

        strSQL = "select "
        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.N0E121 as tb1_N0E121"
        strSQL += ",tb1.N0E122 as tb1_N0E122"
        strSQL += ",tb1.N0E123 as tb1_N0E123"
        strSQL += ",tb1.N0E124 as tb1_N0E124"
        strSQL += ",tb1.N0E125 as tb1_N0E125"
        strSQL += ",tb1.N0E126 as tb1_N0E126"
        strSQL += ",tb1.N0E127 as tb1_N0E127"
        strSQL += ",tb1.N0E128 as tb1_N0E128"
        strSQL += ",tb1.N0E129 as tb1_N0E129"
        strSQL += ",tb1.N0E130 as tb1_N0E130"
        strSQL += ",tb1.N0E131 as tb1_N0E131"
        strSQL += ",tb1.N0E132 as tb1_N0E132"
        strSQL += ",tb1.N0E133 as tb1_N0E133"
        strSQL += ",tb1.N0E134 as tb1_N0E134"
        strSQL += ",tb1.N0E135 as tb1_N0E135"
        strSQL += ",tb1.TUKI As tb1_TUKI"
        strSQL += " from NENE0 as tb1 "

        ' An empty insurer code selects every insurer in the prefecture, and any other value
        ' selects just that one. Both branches share the remaining filters: the insurer must exist
        ' in 保険者マスタ, its 報告マスタ row must have N_FPD = 1, and HCD values '901' through '914' are
        ' left out.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSQL += " where " _
                   & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" _
                   & "   and " _
                   & "  tb1.TCD=" & New String(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString().Where(AddressOf Char.IsDigit).ToArray()) & "" _
                   & " and " _
                   & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " _
                   & " tb1.HCD and TCD=tb1.TCD)" _
                   & "" _
                   & "  and " _
                   & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " & _
       " and " _
                   & "  HCD=tb1.HCD)=1" _
                   & " and " _
                   & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            strSQL += " where " _
                   & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" _
                   & "   and " _
                   & "  tb1.TCD=" & New String(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString().Where(AddressOf Char.IsDigit).ToArray()) & "" _
                   & "   and " _
                   & "  tb1.HCD=" & New String(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString().Where(AddressOf Char.IsDigit).ToArray()) _
                   & " and " _
                   & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " _
                   & " tb1.HCD and TCD=tb1.TCD)" _
                   & "" _
                   & "  and " _
                   & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " & _
     " and " _
                   & "  HCD=tb1.HCD)=1" _
                   & " and " _
                   & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        ' The result stays False until the Try block finishes, and any exception is rethrown
        ' wrapped with the method name.
        DNEOS09 = False
        Try
            dr = db.ExecuteSql2(strSQL, -1)
            If dr.HasRows Then
                While dr.Read
                    ' A new Date equals Date.MinValue, and the year-key choice below relies on
                    ' that to detect a null TUKI.
                    Dim n月 As Date = New Date
                    If Not IsDBNull(dr.Item("tb1_TUKI")) Then
                        n月 = dr.Item("tb1_TUKI")

                    End If
                    ' NENDO must convert to a Date, because the amount fields and the year key use
                    ' it.
                    Dim n年度 As Date = dr.Item("tb1_NENDO")
                    ' Looks up OLDHCD for the row's prefecture and insurer. A result of "0" is
                    ' treated the same as no old code.
                    Dim tmpHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr.Item("tb1_TCD") & " and " & "HCD=" & dr.Item("tb1_HCD"))
                    If tmpHCD = "0" Then tmpHCD = ""
                    ' The old insurer code, when present, replaces the current one in both the
                    ' record and keys4. For example, an OLDHCD of 12 gives "012".
                    Dim tmpHCD1 As String = IIf(tmpHCD <> "", tmpHCD, dr.Item("tb1_HCD"))
                    ' DCNT is incremented before the arrays are resized, so each new row is
                    ' written at the new upper bound. All seven arrays are grown together so the
                    ' same index refers to the same row in each.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    fpd = ""
                    ' Takes the two characters at offset 5 of the GetWareki result, so that result
                    ' must be at least 7 characters long.
                    fpd += GetWareki(dr.Item("tb1_NENDO")).Substring(5, 2)
                    fpd += "0000"
                    ' Prefecture code as two digits, for example 3 becomes "03".
                    fpd += Integer.Parse(dr.Item("tb1_TCD")).ToString("00").ToString()
                    fpd += Integer.Parse(tmpHCD1).ToString("000").ToString()
                    fpd += "E "
                    fpd += "09"
                    fpd += "2"
                    ' The record carries today's date as yyMMdd, so the same data produces
                    ' different records on different days.
                    fpd += Date.Today.ToString("yyMMdd").ToString()
                    fpd += "0000"
                    ' For insurer codes 0, 888 and 999 this one-character field is "0". For other
                    ' codes it is the DIV value from 保険者マスタ, converted to a number by adding 0 and
                    ' then formatted.
                    fpd += IIf(dr.Item("tb1_HCD") = 0 Or dr.Item("tb1_HCD") = 888 Or dr.Item("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & dr.Item("tb1_TCD") & " And " & "HCD" & "=" & dr.Item("tb1_HCD")) + 0).ToString("0").ToString())
                    ' These three blocks add 34 spaces. With a two-character era year and a
                    ' one-digit DIV, the header is 2+4+2+3+2+2+1+6+4+1+34 = 61 characters. The
                    ' fifteen 13-character amounts then bring the record to 256 characters.
                    fpd += "             "
                    fpd += "             "
                    fpd += "        "

                    ' Each amount is a 13-character field: a sign character ("0" or "-") and then
                    ' the absolute value padded to 12 digits. For example, -1234 becomes
                    ' "-000000001234" and 56 becomes "0000000000056". A value with more than 12
                    ' digits is not cut off, so it widens the record. When the year is after
                    ' 20010101 the field is 13 zeros and the amount is not read, so a null amount
                    ' throws only for earlier years.
                    fpd += If(n年度.ToString("yyyyMMdd") <= "20010101", IIf(dr.Item("tb1_N0E121") >= 0, "0" + Math.Abs(Decimal.Parse(dr.Item("tb1_N0E121"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr.Item("tb1_N0E121"))).ToString("000000000000")), "0000000000000")
                    fpd += If(n年度.ToString("yyyyMMdd") <= "20010101", IIf(dr.Item("tb1_N0E122") >= 0, "0" + Math.Abs(Decimal.Parse(dr.Item("tb1_N0E122"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr.Item("tb1_N0E122"))).ToString("000000000000")), "0000000000000")
                    fpd += If(n年度.ToString("yyyyMMdd") <= "20010101", IIf(dr.Item("tb1_N0E123") >= 0, "0" + Math.Abs(Decimal.Parse(dr.Item("tb1_N0E123"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr.Item("tb1_N0E123"))).ToString("000000000000")), "0000000000000")
                    fpd += If(n年度.ToString("yyyyMMdd") <= "20010101", IIf(dr.Item("tb1_N0E124") >= 0, "0" + Math.Abs(Decimal.Parse(dr.Item("tb1_N0E124"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr.Item("tb1_N0E124"))).ToString("000000000000")), "0000000000000")
                    fpd += If(n年度.ToString("yyyyMMdd") <= "20010101", IIf(dr.Item("tb1_N0E125") >= 0, "0" + Math.Abs(Decimal.Parse(dr.Item("tb1_N0E125"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr.Item("tb1_N0E125"))).ToString("000000000000")), "0000000000000")
                    fpd += If(n年度.ToString("yyyyMMdd") <= "20010101", IIf(dr.Item("tb1_N0E126") >= 0, "0" + Math.Abs(Decimal.Parse(dr.Item("tb1_N0E126"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr.Item("tb1_N0E126"))).ToString("000000000000")), "0000000000000")
                    fpd += If(n年度.ToString("yyyyMMdd") <= "20010101", IIf(dr.Item("tb1_N0E127") >= 0, "0" + Math.Abs(Decimal.Parse(dr.Item("tb1_N0E127"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr.Item("tb1_N0E127"))).ToString("000000000000")), "0000000000000")
                    fpd += If(n年度.ToString("yyyyMMdd") <= "20010101", IIf(dr.Item("tb1_N0E128") >= 0, "0" + Math.Abs(Decimal.Parse(dr.Item("tb1_N0E128"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr.Item("tb1_N0E128"))).ToString("000000000000")), "0000000000000")
                    fpd += If(n年度.ToString("yyyyMMdd") <= "20010101", IIf(dr.Item("tb1_N0E129") >= 0, "0" + Math.Abs(Decimal.Parse(dr.Item("tb1_N0E129"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr.Item("tb1_N0E129"))).ToString("000000000000")), "0000000000000")
                    fpd += If(n年度.ToString("yyyyMMdd") <= "20010101", IIf(dr.Item("tb1_N0E130") >= 0, "0" + Math.Abs(Decimal.Parse(dr.Item("tb1_N0E130"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr.Item("tb1_N0E130"))).ToString("000000000000")), "0000000000000")
                    fpd += If(n年度.ToString("yyyyMMdd") <= "20010101", IIf(dr.Item("tb1_N0E131") >= 0, "0" + Math.Abs(Decimal.Parse(dr.Item("tb1_N0E131"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr.Item("tb1_N0E131"))).ToString("000000000000")), "0000000000000")
                    fpd += If(n年度.ToString("yyyyMMdd") <= "20010101", IIf(dr.Item("tb1_N0E132") >= 0, "0" + Math.Abs(Decimal.Parse(dr.Item("tb1_N0E132"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr.Item("tb1_N0E132"))).ToString("000000000000")), "0000000000000")
                    fpd += If(n年度.ToString("yyyyMMdd") <= "20010101", IIf(dr.Item("tb1_N0E133") >= 0, "0" + Math.Abs(Decimal.Parse(dr.Item("tb1_N0E133"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr.Item("tb1_N0E133"))).ToString("000000000000")), "0000000000000")
                    fpd += If(n年度.ToString("yyyyMMdd") <= "20010101", IIf(dr.Item("tb1_N0E134") >= 0, "0" + Math.Abs(Decimal.Parse(dr.Item("tb1_N0E134"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr.Item("tb1_N0E134"))).ToString("000000000000")), "0000000000000")
                    fpd += If(n年度.ToString("yyyyMMdd") <= "20010101", IIf(dr.Item("tb1_N0E135") >= 0, "0" + Math.Abs(Decimal.Parse(dr.Item("tb1_N0E135"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr.Item("tb1_N0E135"))).ToString("000000000000")), "0000000000000")

                    ' Uses the year of TUKI when it is present, and otherwise the year of NENDO.
                    ' For example, a null TUKI with NENDO 2005-04-01 gives "2005".
                    If n月 = Date.MinValue Then
                        keys1(DCNT) = n年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = n月.ToString("yyyy")
                    End If


                    ' keys2 depends on the row's own HCD, not on the substituted old code: 0 gives
                    ' "151", 999 gives "152", 888 gives "153", and every other code gives "251".
                    keys2(DCNT) = IIf(dr.Item("tb1_HCD") = 0, "151", IIf(dr.Item("tb1_HCD") = 999, "152", IIf(dr.Item("tb1_HCD") = 888, "153", "251")))
                    keys3(DCNT) = Integer.Parse(dr.Item("tb1_TCD")).ToString("00").ToString()
                    keys4(DCNT) = Integer.Parse(tmpHCD1).ToString("000").ToString()
                    keys5(DCNT) = "09"
                    ' The finished record is stored at the same index as its keys, so callers can
                    ' sort or group the records through the parallel arrays.
                    ary(DCNT) = fpd

                End While
            End If
        Catch ex As Exception
            Throw New Exception("DNEOS09 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both the normal path and the exception path.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        DNEOS09 = True
    End Function
End Class
End Namespace
