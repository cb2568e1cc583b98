' Reads NENB0 figures for a range of NENDO values, one prefecture code and optionally one insurer
' code, and turns each matching row into a fixed-width text record. The SQL keeps only insurers
' that exist in 保険者マスタ, are flagged N_FPD = 1 in 報告マスタ and are not codes 901 to 914. Each record
' and its keys are appended to the class-level arrays ary and keys1 to keys5, which grow through
' the shared counter DCNT, so repeated calls add to earlier results instead of replacing them. The
' method returns True once the reader is exhausted, and any failure surfaces as an exception whose
' message starts with DNBOS01.
Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class FPDCLASSnH30
    ''' <summary>
    ''' Year bounds are spliced in as quoted strings with single quotes doubled, while both codes go
    ''' through Val, so a non-numeric code becomes 0 and "13x" becomes 13. An empty insurer code
    ''' selects every qualifying insurer of the prefecture.
    ''' </summary>
    Public Function DNBOS01(g開始年度 As String, g終了年度 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim r1 As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim data As String = ""

        ' Each column is aliased with a tb1_ prefix, and the loop below reads fields only by these
        ' aliases, so renaming an alias means changing both places.
        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.NYB011 as tb1_NYB011"
        sql &= ",tb1.NYB012 as tb1_NYB012"
        sql &= ",tb1.N0B001 as tb1_N0B001"
        sql &= ",tb1.N0B002 as tb1_N0B002"
        sql &= ",tb1.N0B003 as tb1_N0B003"
        sql &= ",tb1.N0B004 as tb1_N0B004"
        sql &= ",tb1.N0B005 as tb1_N0B005"
        sql &= ",tb1.N0B006 as tb1_N0B006"
        sql &= ",tb1.N0B007 as tb1_N0B007"
        sql &= ",tb1.N0B008 as tb1_N0B008"
        sql &= ",tb1.N0B009 as tb1_N0B009"
        sql &= ",tb1.N0B010 as tb1_N0B010"
        sql &= ",tb1.N0B011 as tb1_N0B011"
        sql &= ",tb1.N0B012 as tb1_N0B012"
        sql &= ",tb1.N0B013 as tb1_N0B013"
        sql &= ",tb1.N0B014 as tb1_N0B014"
        sql &= ",tb1.N0B015 as tb1_N0B015"
        sql &= ",tb1.TUKI As tb1_TUKI"
        sql &= " from NENB0 as tb1 "

        ' The two branches differ only in the extra tb1.HCD filter. The exclusion list compares
        ' HCD with quoted text, while the TCD and HCD filters use bare numbers from Val.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql &= " where " & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " & "  and  " & " tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " and " & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & " and " & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " & "and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            sql &= " where " & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " & "  and  " & " tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "   and  " & " tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & " and " & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & " and " & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " & "and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If

        ' Callers never receive this False. Success falls through to pass and sets True, and every
        ' failure leaves through the rethrow in Catch.
        DNBOS01 = False
        Try
            r1 = db.ExecuteSql2(sql, -1)
            ' When the query returns no rows, nothing is appended and the method still returns
            ' True.
            If (r1.HasRows) Then

                While r1.Read
                    ' Taken from each row, so every record from this call gets its own row's
                    ' creation date and fiscal-year start. A null TUKI leaves Date.MinValue, which is
                    ' tested further down.
                    Dim 都道府県作成年月日 As Date = New DateTime()
                    If (IsDBNull(r1.Item("tb1_TUKI")) = False) Then
                        都道府県作成年月日 = CType(r1.Item("tb1_TUKI"), Date)
                    End If

                    ' NENDO is read as a date, so a null or non-date value throws here and is
                    ' reported through the Catch.
                    Dim 年度開始 As Date = CType(r1.Item("tb1_NENDO"), Date)

                    ' The OLDHCD lookup is keyed by this row's raw TCD and HCD.
                    Dim 旧保険者番号 As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & r1.Item("tb1_TCD") & " and " & "HCD=" & r1.Item("tb1_HCD"))

                    ' An OLDHCD of "0" counts as having no old number, so the current HCD is used
                    ' instead.
                    If (旧保険者番号 = "0") Then
                        旧保険者番号 = ""
                    End If

                    ' The chosen number feeds both the record's insurer field and keys4. For
                    ' example, HCD 45 with OLDHCD 12 puts "012" in both.
                    Dim 保険者番号 As String = IIf(旧保険者番号 <> "", 旧保険者番号, r1.Item("tb1_HCD"))
                    ' DCNT is raised before writing, so this row lands at the new top index while
                    ' ReDim Preserve keeps earlier entries from this and previous calls. keys0 is
                    ' resized to stay the same length but is not written in this method.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    ' data is rebuilt for every row. Its field order and widths define the output
                    ' layout, so inserting or widening a field shifts everything after it.
                    data = ""
                    ' Takes two characters starting at index 5 of GetWareki's result; a shorter
                    ' result throws ArgumentOutOfRangeException.
                    data &= GetWareki(r1.Item("tb1_NENDO")).Substring(5, 2)
                    data &= "0000"
                    ' Format "00" pads to at least two digits, so TCD 7 gives "07". Integer.Parse
                    ' throws if the value is not an integer.
                    data &= Integer.Parse(r1.Item("tb1_TCD")).ToString("00").ToString
                    ' Writes three digits for the insurer number chosen above, so 12 gives "012";
                    ' a value above 999 widens the field.
                    data &= Integer.Parse(保険者番号).ToString("000").ToString
                    data &= "B " '業種
                    data &= "01" '計上区分
                    data &= "2" 'データ区分
                    ' Stamps the record with the run day in yyMMdd form, so the same data produces
                    ' different text on different days.
                    data &= Date.Today.ToString("yyMMdd").ToString
                    ' After these zeros comes a marker field. It is "0" for HCD 0, 888 or 999;
                    ' otherwise it is the insurer's DIV from 保険者マスタ, made numeric by adding 0R and
                    ' written with format "0", so a DIV of 2 gives "2".
                    data &= "0000"
                    '訂正回数（手入力などで訂正をかけた場合は、変更しない。
                    'So,反映で訂正がかかった場合は、2019/09/09現在は、全て「0」でＯＫ！）
                    data &= IIf(r1.Item("tb1_HCD") = 0 _
                                Or r1.Item("tb1_HCD") = 888 _
                                Or r1.Item("tb1_HCD") = 999, _
                                 "0", (Refer("保険者マスタ", "DIV", "TCD=" & r1.Item("tb1_TCD") & " And " &
                                                                   "HCD" & "=" & r1.Item("tb1_HCD")) + 0R).ToString("0").ToString)

                    'NYB011
                    data &= IIf(00 <= r1.Item("tb1_NYB011"),
                                     "0" & Math.Abs(Decimal.Parse(r1.Item("tb1_NYB011"))).ToString("000000000000"),
                                     "-" & Math.Abs(Decimal.Parse(r1.Item("tb1_NYB011"))).ToString("000000000000"))

                    'NYB012
                    data &= IIf(00 <= r1.Item("tb1_NYB012"),
                                 "0" & Math.Abs(Decimal.Parse(r1.Item("tb1_NYB012"))).ToString("000000000000"),
                                 "-" & Math.Abs(Decimal.Parse(r1.Item("tb1_NYB012"))).ToString("000000000000"))

                    ' The NYB fields above and the N0B fields below share one 13-character signed
                    ' form: "0" or "-" followed by the absolute value in twelve digits. So 1234
                    ' gives "0000000001234", -1234 gives "-000000001234", and zero counts as
                    ' non-negative. Each N0B field is filled only when 年度開始 as yyyyMMdd is not
                    ' later than the cutoff in the code, and is thirteen zeros otherwise. Because
                    ' the width is fixed, this string comparison follows calendar order.
                    data &= "        "

                    'N0B001
                    data &= If(年度開始.ToString("yyyyMMdd") <= "20010101", IIf(00 <= r1.Item("tb1_N0B001"),
                                 "0" & Math.Abs(Decimal.Parse(r1.Item("tb1_N0B001"))).ToString("000000000000"),
                                 "-" & Math.Abs(Decimal.Parse(r1.Item("tb1_N0B001"))).ToString("000000000000")), "0000000000000")

                    'N0B002
                    data &= If(年度開始.ToString("yyyyMMdd") <= "20010101", IIf(00 <= r1.Item("tb1_N0B002"),
                                 "0" & Math.Abs(Decimal.Parse(r1.Item("tb1_N0B002"))).ToString("000000000000"),
                                 "-" & Math.Abs(Decimal.Parse(r1.Item("tb1_N0B002"))).ToString("000000000000")), "0000000000000")

                    'N0B003
                    data &= If(年度開始.ToString("yyyyMMdd") <= "20010101", IIf(00 <= r1.Item("tb1_N0B003"),
                                 "0" & Math.Abs(Decimal.Parse(r1.Item("tb1_N0B003"))).ToString("000000000000"),
                                 "-" & Math.Abs(Decimal.Parse(r1.Item("tb1_N0B003"))).ToString("000000000000")), "0000000000000")

                    'N0B004
                    data &= If(年度開始.ToString("yyyyMMdd") <= "20010101", IIf(00 <= r1.Item("tb1_N0B004"),
                                 "0" & Math.Abs(Decimal.Parse(r1.Item("tb1_N0B004"))).ToString("000000000000"),
                                 "-" & Math.Abs(Decimal.Parse(r1.Item("tb1_N0B004"))).ToString("000000000000")), "0000000000000")

                    'N0B005
                    data &= If(年度開始.ToString("yyyyMMdd") <= "20010101", IIf(00 <= r1.Item("tb1_N0B005"),
                                 "0" & Math.Abs(Decimal.Parse(r1.Item("tb1_N0B005"))).ToString("000000000000"),
                                 "-" & Math.Abs(Decimal.Parse(r1.Item("tb1_N0B005"))).ToString("000000000000")), "0000000000000")

                    'N0B006
                    data &= If(年度開始.ToString("yyyyMMdd") <= "20010101", IIf(00 <= r1.Item("tb1_N0B006"),
                                 "0" & Math.Abs(Decimal.Parse(r1.Item("tb1_N0B006"))).ToString("000000000000"),
                                 "-" & Math.Abs(Decimal.Parse(r1.Item("tb1_N0B006"))).ToString("000000000000")), "0000000000000")

                    'N0B007
                    data &= If(年度開始.ToString("yyyyMMdd") <= "20010101", IIf(00 <= r1.Item("tb1_N0B007"),
                                 "0" & Math.Abs(Decimal.Parse(r1.Item("tb1_N0B007"))).ToString("000000000000"),
                                 "-" & Math.Abs(Decimal.Parse(r1.Item("tb1_N0B007"))).ToString("000000000000")), "0000000000000")

                    'N0B008
                    data &= If(年度開始.ToString("yyyyMMdd") <= "20010101", IIf(00 <= r1.Item("tb1_N0B008"),
                                 "0" & Math.Abs(Decimal.Parse(r1.Item("tb1_N0B008"))).ToString("000000000000"),
                                 "-" & Math.Abs(Decimal.Parse(r1.Item("tb1_N0B008"))).ToString("000000000000")), "0000000000000")

                    'N0B009
                    data &= If(年度開始.ToString("yyyyMMdd") <= "20010101", IIf(00 <= r1.Item("tb1_N0B009"),
                                 "0" & Math.Abs(Decimal.Parse(r1.Item("tb1_N0B009"))).ToString("000000000000"),
                                 "-" & Math.Abs(Decimal.Parse(r1.Item("tb1_N0B009"))).ToString("000000000000")), "0000000000000")

                    'N0B010
                    data &= If(年度開始.ToString("yyyyMMdd") <= "20010101", IIf(00 <= r1.Item("tb1_N0B010"),
                                 "0" & Math.Abs(Decimal.Parse(r1.Item("tb1_N0B010"))).ToString("000000000000"),
                                 "-" & Math.Abs(Decimal.Parse(r1.Item("tb1_N0B010"))).ToString("000000000000")), "0000000000000")

                    'N0B011
                    data &= If(年度開始.ToString("yyyyMMdd") <= "20010101", IIf(00 <= r1.Item("tb1_N0B011"),
                                 "0" & Math.Abs(Decimal.Parse(r1.Item("tb1_N0B011"))).ToString("000000000000"),
                                 "-" & Math.Abs(Decimal.Parse(r1.Item("tb1_N0B011"))).ToString("000000000000")), "0000000000000")

                    'N0B012
                    data &= If(年度開始.ToString("yyyyMMdd") <= "20010101", IIf(00 <= r1.Item("tb1_N0B012"),
                                 "0" & Math.Abs(Decimal.Parse(r1.Item("tb1_N0B012"))).ToString("000000000000"),
                                 "-" & Math.Abs(Decimal.Parse(r1.Item("tb1_N0B012"))).ToString("000000000000")), "0000000000000")

                    'N0B013
                    data &= If(年度開始.ToString("yyyyMMdd") <= "20010101", IIf(00 <= r1.Item("tb1_N0B013"),
                                 "0" & Math.Abs(Decimal.Parse(r1.Item("tb1_N0B013"))).ToString("000000000000"),
                                 "-" & Math.Abs(Decimal.Parse(r1.Item("tb1_N0B013"))).ToString("000000000000")), "0000000000000")

                    'N0B014
                    data &= If(年度開始.ToString("yyyyMMdd") <= "20010101", IIf(00 <= r1.Item("tb1_N0B014"),
                                 "0" & Math.Abs(Decimal.Parse(r1.Item("tb1_N0B014"))).ToString("000000000000"),
                                 "-" & Math.Abs(Decimal.Parse(r1.Item("tb1_N0B014"))).ToString("000000000000")), "0000000000000")

                    'N0B015
                    data &= If(年度開始.ToString("yyyyMMdd") <= "20010101", IIf(00 <= r1.Item("tb1_N0B015"),
                                 "0" & Math.Abs(Decimal.Parse(r1.Item("tb1_N0B015"))).ToString("000000000000"),
                                 "-" & Math.Abs(Decimal.Parse(r1.Item("tb1_N0B015"))).ToString("000000000000")), "0000000000000")

                    ' With no TUKI, the fiscal-year start supplies keys1, so keys1 always holds a
                    ' four-digit year.
                    If (都道府県作成年月日 = Date.MinValue) Then
                        keys1(DCNT) = 年度開始.ToString("yyyy")
                    Else
                        keys1(DCNT) = 都道府県作成年月日.ToString("yyyy")
                    End If
                    ' Special insurer codes get their own category: HCD 0 maps to "121", 999 to
                    ' "122", 888 to "123", and every other code to "221".
                    keys2(DCNT) = IIf(r1.Item("tb1_HCD") = 0, "121", IIf(r1.Item("tb1_HCD") = 999, "122", IIf(r1.Item("tb1_HCD") = 888, "123", "221")))
                    ' keys3 and keys4 repeat the record's prefecture and insurer fields with the
                    ' same padding, so keys4 also carries the old insurer number when one exists.
                    keys3(DCNT) = Integer.Parse(r1.Item("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(保険者番号).ToString("000").ToString
                    keys5(DCNT) = "01" '計上区分
                    ' The record is stored at the same DCNT index as its keys, which keeps ary and
                    ' keys1 to keys5 aligned entry by entry.
                    ary(DCNT) = data
                End While
            End If

            ' Leaving the Try by GoTo still runs Finally, so the reader is disposed before pass
            ' sets the result.
            GoTo pass

        Catch ex As Exception
            ' The original exception is kept as InnerException, and the method name is put in
            ' front of its message.
            Throw New Exception("DNBOS01 " + ex.Message, ex)
        Finally
            ' r1 is still Nothing if ExecuteSql2 threw, which is why it is checked before Dispose.
            If r1 IsNot Nothing Then r1.Dispose()
        End Try
pass:
        ' Only the GoTo reaches this label, because the Catch always rethrows.
        DNBOS01 = True
    End Function
End Class
End Namespace
