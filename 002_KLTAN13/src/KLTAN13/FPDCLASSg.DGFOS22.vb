' Exports monthly insurer figures as fixed-width text records for the code "22" from rows of
' GETUF03 joined to GETUF04, read over ODBC between a start and an end month for one prefecture
' and optionally one insurer. DGFOS22 builds the SQL text, runs it through db.ExecuteSql2 and
' turns each row into one record string. Each record is appended to the class-level array ary, and
' matching sort keys go into keys1 to keys5 at the same index. DCNT is advanced once per row, so
' these arrays must be in step with DCNT before the call, and several calls keep extending the
' same arrays.
Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Returns True once all rows are appended, including when no rows match; any failure is thrown
    ''' rather than returned as False.
    ''' </summary>
    Public Function DGFOS22(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim sdr_l As Odbc.OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim wRecord As String = ""

        ' Both joined tables must hold a row with the same TCD, HCD and TUKI, or the month is
        ' dropped for that insurer.
        strSQL = "select "
        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.G0F316 as tb1_G0F316"
        strSQL += ",tb1.G0F317 as tb1_G0F317"
        strSQL += ",tb1.G0F318 as tb1_G0F318"
        strSQL += ",tb1.G0F319 as tb1_G0F319"
        strSQL += ",tb1.G0F320 as tb1_G0F320"
        strSQL += ",tb1.G0F321 as tb1_G0F321"
        strSQL += ",tb1.G0F322 as tb1_G0F322"
        strSQL += ",tb1.G0F323 as tb1_G0F323"
        strSQL += ",tb2.G0F324 as tb2_G0F324"
        strSQL += ",tb2.G0F325 as tb2_G0F325"
        strSQL += ",tb2.G0F326 as tb2_G0F326"
        strSQL += ",tb2.G0F327 as tb2_G0F327"
        strSQL += ",tb2.G0F328 as tb2_G0F328"
        strSQL += ",tb2.G0F329 as tb2_G0F329"
        strSQL += ",tb2.G0F330 as tb2_G0F330"

        strSQL += " from GETUF03 as tb1 "
        strSQL += " inner join GETUF04 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.TUKI =  tb2.TUKI"

        ' An empty insurer number selects every insurer in the prefecture. Only this branch is
        ' left unfiltered on HCD, and the rest of the WHERE clause is the same in both branches.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSQL += " where "
            ' Single quotes in the month strings are doubled so they stay inside the SQL literals.
            ' The prefecture number goes through Val, so non-numeric text becomes 0. Rows are kept
            ' only when the insurer exists in 保険者マスタ and its G_FPD flag in 報告マスタ is 1. HCD codes
            ' 901 to 914 are always excluded.
            strSQL += " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'  " _
                    & " and  " _
                    & " tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" _
                    & " and  " _
                    & " EXISTS(SELECT HCD FROM 保険者マスタ" _
                    & " WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                    & " and  " _
                    & " (select G_FPD from 報告マスタ where " _
                    & " TCD=tb1.TCD  " _
                    & " and  " _
                    & " HCD=tb1.HCD)=1" & " and " _
                    & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            strSQL += " where "
            ' The insurer number also goes through Val, so "001" is sent as 1.
            strSQL += " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'  " _
                    & " and  " _
                    & " tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "  " _
                    & " and  " _
                    & " tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & "" _
                    & " and  " _
                    & " EXISTS(SELECT HCD FROM 保険者マスタ" _
                    & " WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                    & " and  " _
                    & " (select G_FPD from 報告マスタ where " _
                    & " TCD=tb1.TCD  " _
                    & " and  " _
                    & " HCD=tb1.HCD)=1" & " and " _
                    & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        ' Stays False only until the Try block finishes; an exception leaves through the Throw
        ' below instead.
        DGFOS22 = False

        Try
            sdr_l = db.ExecuteSql2(strSQL)

            If sdr_l.HasRows Then
                Do While sdr_l.Read
                    ' The TUKI and NENDO columns must convert to Date here, or the row fails and
                    ' the whole call throws.
                    Dim wkTuki As Date = sdr_l("tb1_TUKI")
                    Dim wkNendo As Date = sdr_l("tb1_NENDO")
                    ' An OLDHCD value of "0" counts as no old code, and the current HCD is used
                    ' instead. A non-zero old code replaces the HCD in the record and in keys4,
                    ' but not in the keys2 class.
                    Dim OLD_HCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & sdr_l("tb1_TCD") & " and " & "HCD=" & sdr_l("tb1_HCD"))
                    If OLD_HCD = "0" Then
                        OLD_HCD = ""
                    End If
                    Dim tHCD As String = IIf(OLD_HCD <> "", OLD_HCD, sdr_l("tb1_HCD"))

                    ' Each array is grown to DCNT before writing index DCNT, so the new entry
                    ' always sits at the last slot. keys0 is resized so it keeps the same length
                    ' but is not assigned in this method.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)

                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    wRecord = ""
                    ' The record starts with 2 characters of the fiscal year and 4 of the month,
                    ' both taken from position 5 of the era-formatted strings. These are followed
                    ' by a 2-digit prefecture, a 3-digit insurer, the literals "F ", "22" and "1",
                    ' and today's date as yyMMdd.
                    wRecord += GetWareki(sdr_l("tb1_NENDO")).Substring(5, 2)
                    wRecord += GetWarekiYM(sdr_l("tb1_TUKI")).Substring(5, 4)
                    wRecord += Integer.Parse(sdr_l("tb1_TCD")).ToString("00").ToString()
                    wRecord += Integer.Parse(tHCD).ToString("000").ToString()
                    wRecord += "F "
                    wRecord += "22"
                    wRecord += "1"
                    wRecord += Date.Today.ToString("yyMMdd").ToString()
                    ' The yyyyMMdd strings have a fixed width, so the text comparison follows date
                    ' order. Months from June 2002 on are shifted back 3 months and earlier months
                    ' 2; for example, a TUKI of 2002-07 gives 2002-04.
                    wRecord &= IIf(wkTuki.ToString("yyyyMMdd").ToString >= "20020601", GetWarekiYM(HIdukeWA(sdr_l("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(sdr_l("tb1_TUKI"), -2, "M")).Substring(5, 4))

                    ' This is a text comparison on HCD, so only codes sorting between "001" and
                    ' "887" get the one-character DIV from 保険者マスタ, and others get a blank.
                    wRecord &= IIf(sdr_l("tb1_HCD") >= "001" And sdr_l("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & sdr_l("tb1_TCD") & " and " & "HCD" & "=" & sdr_l("tb1_HCD")), " ")
                    ' These three literals add 34 spaces of filler before the amount fields.
                    wRecord += "             "
                    wRecord += "             "
                    wRecord += "        "
                    ' Each amount takes 13 characters: a sign character ("0" when not negative,
                    ' "-" when negative) and the absolute value padded to 12 digits. For example,
                    ' -1234 becomes "-000000001234" and 567 becomes "0000000000567". There are 15
                    ' amount fields in column order: eight from GETUF03 and then seven from
                    ' GETUF04.
                    wRecord &= IIf(sdr_l("tb1_G0F316") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(sdr_l("tb1_G0F316") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(sdr_l("tb1_G0F316") + 0)).ToString("000000000000").ToString)
                    wRecord &= IIf(sdr_l("tb1_G0F317") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(sdr_l("tb1_G0F317") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(sdr_l("tb1_G0F317") + 0)).ToString("000000000000").ToString)
                    wRecord &= IIf(sdr_l("tb1_G0F318") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(sdr_l("tb1_G0F318") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(sdr_l("tb1_G0F318") + 0)).ToString("000000000000").ToString)
                    wRecord &= IIf(sdr_l("tb1_G0F319") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(sdr_l("tb1_G0F319") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(sdr_l("tb1_G0F319") + 0)).ToString("000000000000").ToString)
                    wRecord &= IIf(sdr_l("tb1_G0F320") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(sdr_l("tb1_G0F320") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(sdr_l("tb1_G0F320") + 0)).ToString("000000000000").ToString)
                    wRecord &= IIf(sdr_l("tb1_G0F321") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(sdr_l("tb1_G0F321") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(sdr_l("tb1_G0F321") + 0)).ToString("000000000000").ToString)
                    wRecord &= IIf(sdr_l("tb1_G0F322") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(sdr_l("tb1_G0F322") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(sdr_l("tb1_G0F322") + 0)).ToString("000000000000").ToString)
                    wRecord &= IIf(sdr_l("tb1_G0F323") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(sdr_l("tb1_G0F323") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(sdr_l("tb1_G0F323") + 0)).ToString("000000000000").ToString)

                    wRecord &= IIf(sdr_l("tb2_G0F324") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(sdr_l("tb2_G0F324") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(sdr_l("tb2_G0F324") + 0)).ToString("000000000000").ToString)
                    wRecord &= IIf(sdr_l("tb2_G0F325") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(sdr_l("tb2_G0F325") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(sdr_l("tb2_G0F325") + 0)).ToString("000000000000").ToString)
                    wRecord &= IIf(sdr_l("tb2_G0F326") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(sdr_l("tb2_G0F326") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(sdr_l("tb2_G0F326") + 0)).ToString("000000000000").ToString)
                    wRecord &= IIf(sdr_l("tb2_G0F327") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(sdr_l("tb2_G0F327") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(sdr_l("tb2_G0F327") + 0)).ToString("000000000000").ToString)
                    wRecord &= IIf(sdr_l("tb2_G0F328") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(sdr_l("tb2_G0F328") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(sdr_l("tb2_G0F328") + 0)).ToString("000000000000").ToString)
                    wRecord &= IIf(sdr_l("tb2_G0F329") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(sdr_l("tb2_G0F329") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(sdr_l("tb2_G0F329") + 0)).ToString("000000000000").ToString)
                    wRecord &= IIf(sdr_l("tb2_G0F330") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(sdr_l("tb2_G0F330") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(sdr_l("tb2_G0F330") + 0)).ToString("000000000000").ToString)
                    ' keys1 takes the four-digit year from the month date, or from the fiscal year
                    ' date in the other branch.
                    If IsDBNull(wkTuki) Then
                        keys1(DCNT) = wkNendo.ToString("yyyy") '年度
                    Else
                        keys1(DCNT) = wkTuki.ToString("yyyy") '年度
                    End If
                    ' Sort class by original HCD: 0 gives "2F1", 999 gives "2F2", 888 gives "2F3",
                    ' and every other code gives "2F4".
                    keys2(DCNT) = IIf(sdr_l("tb1_HCD") = 0, "2F1", IIf(sdr_l("tb1_HCD") = 999, "2F2", IIf(sdr_l("tb1_HCD") = 888, "2F3", "2F4"))) '区分
                    keys3(DCNT) = Integer.Parse(sdr_l("tb1_TCD")).ToString("00").ToString '都道府県番号
                    keys4(DCNT) = Integer.Parse(tHCD).ToString("000").ToString '保険者番号
                    keys5(DCNT) = "22" 'キー

                    ' The record is stored last, after its keys, at the same DCNT index.
                    ary(DCNT) = wRecord
                Loop
            End If

        Catch ex As Exception
            ' The method name is put before the message, and the original exception is kept as the
            ' inner exception.
            Throw New Exception("DGFOS22 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finished or threw.
            If sdr_l IsNot Nothing Then
                sdr_l.Dispose()
            End If
        End Try

        DGFOS22 = True

    End Function

End Class
End Namespace
