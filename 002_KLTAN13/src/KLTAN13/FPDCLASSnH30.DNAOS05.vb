' Collects yearly rows from NENA0 for one prefecture, and optionally one insurer, within a
' fiscal-year range, and turns each row into a fixed-width text record. The query keeps only
' insurers present in 保険者マスタ whose 報告マスタ N_FPD flag is 1, and it excludes insurer codes 901
' through 914. Each record is appended to the class-level array ary at index DCNT, and grouping
' fields are written to keys1 through keys5 at the same index. DCNT and the arrays live outside
' the method, so repeated calls append to them rather than replace them.
Imports KLTAN13.KyoutuuModule
Imports System.Data.Odbc

Namespace KLTAN13
    Partial Public Class FPDCLASSnH30


        '制度間保険者間統合
        Public Function DNAOS05(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

            Dim Reader As OdbcDataReader = Nothing

            Dim where As String = ""
            Dim key As String = ""

            Dim W_TUKI As DateTime
            Dim W_NENDO As DateTime

            '//FPD出力条件
            where = "select "
            where &= " tb1.NENDO as tb1_NENDO"
            where &= ",tb1.TCD as tb1_TCD"
            where &= ",tb1.HCD as tb1_HCD"
            where &= ",tb1.N0A062 as tb1_N0A062"
            where &= ",tb1.N0A063 as tb1_N0A063"
            where &= ",tb1.N0A065 as tb1_N0A065"
            where &= ",tb1.N0A067 as tb1_N0A067"
            where &= ",tb1.N0A081 as tb1_N0A081"
            where &= ",tb1.N0A069 as tb1_N0A069"
            where &= ",tb1.N0A071 as tb1_N0A071"
            where &= ",tb1.N0A072 as tb1_N0A072"
            where &= ",tb1.N0A073 as tb1_N0A073"
            where &= ",tb1.N0A074 as tb1_N0A074"
            where &= ",tb1.N0A075 as tb1_N0A075"
            where &= ",tb1.TUKI As tb1_TUKI"
            where &= " from NENA0 as tb1 "

            ' An empty insurer number selects every qualifying insurer in the prefecture;
            ' otherwise an HCD filter is added. The year bounds are quoted with single quotes
            ' doubled, while CLng makes a non-numeric prefecture or insurer number throw here,
            ' before the Try, so that error carries no DNAOS05 prefix.
            If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
                where &= " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " & _
                         "  and   tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & _
                         " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                         " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" & _
                         " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904'" & _
                         " and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908'" & _
                         " and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912'" & _
                         " and tb1.HCD<>'913' and tb1.HCD<>'914')"
            Else
                where &= " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " & _
                         "  and   tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & _
                         "   and   tb1.HCD=" & CLng(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & _
                         " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                         " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" & _
                         " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904'" & _
                         " and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908'" & _
                         " and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912'" & _
                         " and tb1.HCD<>'913' and tb1.HCD<>'914') "
            End If

            DNAOS05 = False

            '//検索実行
            Try
                Dim bw_TCD As Integer
                Reader = db.ExecuteSql2(where, -1)
                ' With no rows nothing is appended, and the method still returns True.
                If Reader.HasRows = True Then
                    While Reader.Read

                        ' W_TUKI is reset for each row so a null TUKI does not reuse the previous
                        ' row's month; the default value is tested later to fall back on NENDO.
                        W_TUKI = Nothing
                        If Not (IsDBNull(Reader("tb1_TUKI"))) Then
                            W_TUKI = Reader("tb1_TUKI")
                        End If
                        W_NENDO = Reader("tb1_NENDO")

                        Dim W_OLDHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & Reader("tb1_TCD") & " and " & "HCD=" & Reader("tb1_HCD"))
                        ' When the master holds a former insurer code (OLDHCD other than 0 or
                        ' empty), that code replaces HCD in the record and in keys4. The current
                        ' HCD still drives the DIV lookup and the category choices below.
                        If W_OLDHCD = "0" Then
                            W_OLDHCD = ""
                        End If
                        Dim wHCD As String = IIf(W_OLDHCD <> "", W_OLDHCD, Reader("tb1_HCD"))

                        ' Every amount uses the same 13-character signed layout: a leading 0 or
                        ' minus sign, then the absolute value padded to 12 digits. For example,
                        ' 1234 becomes 0000000001234 and -56 becomes -000000000056. wrk0 and wrk1
                        ' are both built in advance because the fifth amount picks one of them by
                        ' insurer code.
                        Dim wrk0 As String = IIf(Reader("tb1_N0A081") >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_N0A081"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb1_N0A081"))).ToString("000000000000"))
                        Dim wrk1 As String = IIf(Reader("tb1_N0A069") >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_N0A069"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb1_N0A069"))).ToString("000000000000"))

                        ' DCNT is incremented before use, so a call starting at zero writes its
                        ' first row at index 1. Every array is grown to the same length to keep
                        ' indices aligned.
                        DCNT += 1
                        ReDim Preserve ary(DCNT)
                        ReDim Preserve keys0(DCNT)
                        ReDim Preserve keys1(DCNT)
                        ReDim Preserve keys2(DCNT)
                        ReDim Preserve keys3(DCNT)
                        ReDim Preserve keys4(DCNT)
                        ReDim Preserve keys5(DCNT)

                        key = ""
                        ' The record starts with two characters taken from position 5 of the
                        ' GetWareki result for the fiscal year, followed by a fixed 0000.
                        key &= GetWareki(Reader("tb1_NENDO")).Substring(5, 2)
                        key &= "0000"

                        ' The prefecture is padded to two digits and the insurer code, possibly
                        ' the former one, to three; TCD 7 with HCD 45 gives 07045.
                        bw_TCD = Integer.Parse(Reader("tb1_TCD"))
                        key &= bw_TCD.ToString("00").ToString()
                        bw_TCD = Integer.Parse(wHCD)
                        key &= bw_TCD.ToString("000").ToString()
                        key &= "A "
                        key &= "05"
                        '被保険者群由来
                        key &= "2"
                        '手帳交付ID
                        Dim bw_TODAY = DateTime.Today
                        ' The current date as yyMMdd goes into the record, so the same data yields
                        ' different records on different days.
                        key &= bw_TODAY.ToString("yyMMdd").ToString()
                        key = key & "0000"

                        ' Insurer codes 0, 888 and 999 get a fixed 0 in the DIV position. Other
                        ' codes take DIV from 保険者マスタ, where + 0 forces a numeric conversion and
                        ' ToString("0") writes it without decimals.
                        Dim x_HCD As Boolean = (Reader("tb1_HCD") = 0 Or Reader("tb1_HCD") = 888 Or Reader("tb1_HCD") = 999)
                        Dim Bw_sochi As Double = Refer("保険者マスタ", "DIV", "TCD=" & Reader("tb1_TCD") & " And " & "HCD" & "=" & Reader("tb1_HCD")) + 0

                        key &= IIf(x_HCD, "0", Bw_sochi.ToString("0").ToString())
                        ' Three space runs of 13, 13 and 8 characters keep the 34-character blank
                        ' section at its fixed width.
                        key &= "             "
                        key &= "             "
                        key &= "        "
                        '以下H15.8.1現在
                        '有収点数に対応
                        key &= "0000000000000"
                        key &= IIf(Reader("tb1_N0A062") >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_N0A062"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb1_N0A062"))).ToString("000000000000"))
                        '自己負担分
                        key &= IIf(Reader("tb1_N0A063") >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_N0A063"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb1_N0A063"))).ToString("000000000000"))

                        '無収点数に対応

                        key &= "0000000000000"
                        key &= IIf(Reader("tb1_N0A065") >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_N0A065"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb1_N0A065"))).ToString("000000000000"))

                        key &= "0000000000000"
                        key &= IIf(Reader("tb1_N0A067") >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_N0A067"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb1_N0A067"))).ToString("000000000000"))

                        key &= "0000000000000"
                        ' Insurer codes from 1 to 887 report N0A081 here; any other code reports
                        ' N0A069.
                        key &= IIf((Reader("tb1_HCD") >= 1 And Reader("tb1_HCD") <= 887), wrk0, wrk1)

                        key &= "0000000000000"
                        key &= IIf(Reader("tb1_N0A071") >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_N0A071"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb1_N0A071"))).ToString("000000000000"))
                        key &= IIf(Reader("tb1_N0A072") >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_N0A072"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb1_N0A072"))).ToString("000000000000"))

                        key &= IIf(Reader("tb1_N0A073") >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_N0A073"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb1_N0A073"))).ToString("000000000000"))
                        key &= IIf(Reader("tb1_N0A074") >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_N0A074"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb1_N0A074"))).ToString("000000000000"))
                        key &= IIf(Reader("tb1_N0A075") >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_N0A075"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Reader("tb1_N0A075"))).ToString("000000000000"))

                        ' keys1 holds the four-digit year of TUKI, or of NENDO when TUKI was null.
                        If W_TUKI = Nothing Then
                            keys1(DCNT) = W_NENDO.ToString("yyyy")
                        Else
                            keys1(DCNT) = W_TUKI.ToString("yyyy")
                        End If
                        ' keys2 is a category code based on the current insurer: 0 gives 111, 999
                        ' gives 112, 888 gives 113, and anything else gives 211.
                        keys2(DCNT) = IIf(Reader("tb1_HCD") = 0, "111", IIf(Reader("tb1_HCD") = 999, "112", IIf(Reader("tb1_HCD") = 888, "113", "211")))

                        bw_TCD = Integer.Parse(Reader("tb1_TCD"))
                        keys3(DCNT) = bw_TCD.ToString("00").ToString()

                        bw_TCD = Integer.Parse(wHCD)
                        keys4(DCNT) = bw_TCD.ToString("000").ToString()

                        ' keys5 repeats the 05 that was written into the record.
                        keys5(DCNT) = "05"

                        ary(DCNT) = key
                    End While

                End If

            Catch ex As Exception
                ' Any failure while reading rows is rethrown with the method name prefixed and the
                ' original kept as the inner exception. Rows appended before the failure stay in
                ' the arrays.
                Throw New Exception("DNAOS05 " + ex.Message, ex)
            Finally
                ' The reader is disposed on both success and failure.
                If Reader IsNot Nothing Then Reader.Dispose()
            End Try

            Return True
        End Function

    End Class

End Namespace
