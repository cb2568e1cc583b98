' Turns monthly amounts from GETUF04 joined to GETUF0 into fixed-width text records with the code
' "26", one per row. The rows cover a month range and one TCD, and optionally one HCD. Each record
' and its sort keys go into the arrays ary and keys1–keys5 at index DCNT. DCNT and these arrays
' are not declared here, so records from earlier calls are kept and new ones are added after them.
' Callers get True after all rows are read, and any failure is rethrown with the method name in
' front.
Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class FPDCLASSg
    ''' <summary>
    ''' The month strings are compared with BETWEEN as text, with their quotes doubled. The TCD and
    ''' HCD values go into the SQL without quotes. An empty HCD selects every HCD under the TCD.
    ''' </summary>
    Public Function DGFOS26(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim strSQL, Buf As String
        strSQL = ""
        Buf = ""
        strSQL = "select "
        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.G0F376 as tb1_G0F376"
        strSQL += ",tb1.G0F377 as tb1_G0F377"
        strSQL += ",tb2.G0F37801 as tb2_G0F37801"
        strSQL += ",tb2.G0F37802 as tb2_G0F37802"
        strSQL += ",tb2.G0F37803 as tb2_G0F37803"
        strSQL += ",tb2.G0F38101 as tb2_G0F38101"
        strSQL += ",tb2.G0F38102 as tb2_G0F38102"
        strSQL += ",tb2.G0F38103 as tb2_G0F38103"
        strSQL += ",tb2.G0F38401 as tb2_G0F38401"
        strSQL += ",tb2.G0F38402 as tb2_G0F38402"
        strSQL += ",tb2.G0F38403 as tb2_G0F38403"
        strSQL += ",tb2.G0F387 as tb2_G0F387"
        strSQL += ",tb2.G0F388 as tb2_G0F388"
        strSQL += ",tb2.G0F389 as tb2_G0F389"
        strSQL += ",tb2.G0F390 as tb2_G0F390"
        strSQL += " from GETUF04 as tb1 "
        ' The join matches on TCD, HCD and TUKI, so each row pairs a month's GETUF04 amounts with
        ' the GETUF0 amounts for the same key.
        strSQL += " inner join GETUF0 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.TUKI =  tb2.TUKI"
        ' The two branches differ only in the HCD filter. Both keep only HCDs that exist in
        ' 保険者マスタ, whose 報告マスタ G_FPD is 1, and that are not 901 through 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSQL += " where " _
                                & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " _
                                & "  and " _
                                & "  tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "" _
                                & " and " _
                                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                                & " and " _
                                & "  (select G_FPD from 報告マスタ where  TCD=tb1.TCD " _
                                & "  and " _
                                & "  HCD=tb1.HCD)=1" _
                                & " and " _
                                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            strSQL += " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " _
                                & "  and " _
                                & "  tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " " _
                                & "  and " _
                                & "  tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "" _
                                & " and " _
                                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                                & " and " _
                                & "  (select G_FPD from 報告マスタ where  TCD=tb1.TCD " _
                                & "  and " _
                                & "  HCD=tb1.HCD)=1" _
                                & " and " _
                                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' The result stays False until the loop ends, but the Catch rethrows, so a caller sees
        ' either True or an exception.
        DGFOS26 = False
        Try
            dr = db.ExecuteSql2(strSQL)
            If (dr.HasRows) Then
                While dr.Read
                    Dim G_受付年月 As Date = dr("tb1_TUKI")
                    Dim G_年度 As Date = dr("tb1_NENDO")

                    ' An OLDHCD of "0" counts as absent. strHCD then uses OLDHCD when one exists
                    ' and otherwise falls back to the row's own HCD.
                    Dim G_HCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    If G_HCD = "0" Then G_HCD = ""
                    Dim strHCD As String = IIf(G_HCD <> "", G_HCD, dr("tb1_HCD"))
                    ' DCNT is raised first so that ReDim Preserve gives each array an upper bound
                    ' of DCNT. That keeps earlier entries and leaves slot DCNT for this row. keys0
                    ' is resized but never assigned here.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    Buf = ""
                    ' The Substring offsets need the GetWareki result to be at least 7 characters
                    ' and the GetWarekiYM result at least 9. Otherwise Substring throws.
                    Buf &= GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    Buf &= GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4)
                    ' TCD is padded to 2 digits and strHCD to 3, for example 7 becomes "07" and 12
                    ' becomes "012". Integer.Parse throws if either value is not numeric.
                    Buf &= Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    Buf &= Integer.Parse(strHCD).ToString("000").ToString
                    Buf &= "F "
                    Buf &= "26" '様式
                    Buf &= "1" '作成情報    
                    ' The creation date is today's date in six characters, so the same data yields
                    ' a different record on another day.
                    Buf &= Date.Today.ToString("yyMMdd").ToString '作成年月日
                    ' The yyyyMMdd text can be compared as a string because it has a fixed width.
                    ' For months from 20020601 onward, HIdukeWA shifts TUKI back 3 months, and for
                    ' earlier months back 2.
                    Buf &= IIf(G_受付年月.ToString("yyyyMMdd").ToString >= "20020601", GetWarekiYM(HIdukeWA(dr("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(dr("tb1_TUKI"), -2, "M")).Substring(5, 4))
                    ' The comparison is by string, so only HCDs "001" to "887" take DIV from
                    ' 保険者マスタ, and all others get one space. IIf evaluates both branches, so Refer
                    ' runs for every row.
                    Buf &= IIf(dr("tb1_HCD") >= "001" And dr("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " and " & "HCD" & "=" & dr("tb1_HCD")), " ")
                    ' These three literals add 34 spaces of fixed padding.
                    Buf &= "             "
                    Buf &= "             "
                    Buf &= "        "

                    ' Each amount becomes a 13-character field: a sign character ("0" or "-")
                    ' followed by a 12-digit absolute value. For example, 1234 gives
                    ' "0000000001234" and -1234 gives "-000000001234". A value above 12 digits
                    ' widens the field and shifts every field after it.
                    Buf &= IIf(dr("tb1_G0F376") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F376") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F376") + 0)).ToString("000000000000").ToString)
                    ' G0F377 is written as 13 zeros only for the month 20080601 when HCD is 1–299
                    ' or 999. Otherwise it uses the same signed format as the other amounts.
                    Buf &= IIf(G_受付年月.ToString("yyyyMMdd").ToString = "20080601" And (dr("tb1_HCD") >= 1 And dr("tb1_HCD") <= 299 Or dr("tb1_HCD") = 999), "0000000000000", IIf(dr("tb1_G0F377") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F377") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F377") + 0)).ToString("000000000000").ToString))
                    Buf &= IIf(dr("tb2_G0F37801") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb2_G0F37801") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb2_G0F37801") + 0)).ToString("000000000000").ToString)
                    Buf &= IIf(dr("tb2_G0F37802") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb2_G0F37802") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb2_G0F37802") + 0)).ToString("000000000000").ToString)
                    Buf &= IIf(dr("tb2_G0F37803") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb2_G0F37803") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb2_G0F37803") + 0)).ToString("000000000000").ToString)
                    Buf &= IIf(dr("tb2_G0F38101") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb2_G0F38101") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb2_G0F38101") + 0)).ToString("000000000000").ToString)
                    Buf &= IIf(dr("tb2_G0F38102") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb2_G0F38102") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb2_G0F38102") + 0)).ToString("000000000000").ToString)
                    Buf &= IIf(dr("tb2_G0F38103") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb2_G0F38103") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb2_G0F38103") + 0)).ToString("000000000000").ToString)
                    Buf &= IIf(dr("tb2_G0F38401") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb2_G0F38401") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb2_G0F38401") + 0)).ToString("000000000000").ToString)
                    Buf &= IIf(dr("tb2_G0F38402") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb2_G0F38402") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb2_G0F38402") + 0)).ToString("000000000000").ToString)
                    Buf &= IIf(dr("tb2_G0F38403") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb2_G0F38403") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb2_G0F38403") + 0)).ToString("000000000000").ToString)
                    Buf &= IIf(dr("tb2_G0F387") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb2_G0F387") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb2_G0F387") + 0)).ToString("000000000000").ToString)
                    Buf &= IIf(dr("tb2_G0F388") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb2_G0F388") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb2_G0F388") + 0)).ToString("000000000000").ToString)
                    Buf &= IIf(dr("tb2_G0F389") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb2_G0F389") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb2_G0F389") + 0)).ToString("000000000000").ToString)
                    Buf &= IIf(dr("tb2_G0F390") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb2_G0F390") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb2_G0F390") + 0)).ToString("000000000000").ToString)
                    ' keys1 holds the year as four digits, taken from the receipt date, or from
                    ' NENDO in the other branch.
                    If IsDBNull(G_受付年月) Then
                        keys1(DCNT) = G_年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = G_受付年月.ToString("yyyy")
                    End If
                    ' The group key comes from the row's own HCD, not strHCD: 0 gives "2F1", 999
                    ' gives "2F2", 888 gives "2F3", and any other value gives "2F4".
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "2F1", IIf(dr("tb1_HCD") = 999, "2F2", IIf(dr("tb1_HCD") = 888, "2F3", "2F4")))
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(strHCD).ToString("000").ToString
                    keys5(DCNT) = "26" '様式
                    ' The record is stored at the same index as its keys, so ary(i) and
                    ' keys1(i)–keys5(i) always describe one row.
                    ary(DCNT) = Buf
                End While
            End If
        Catch ex As Exception
            ' The original exception is kept as the inner exception, and its message gets the
            ' method name in front.
            Throw New Exception("DGFOS26 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finished or threw.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
        ' This line is reached only without an exception, and it returns True even when no rows
        ' matched.
        DGFOS26 = True
    End Function
End Class
End Namespace
