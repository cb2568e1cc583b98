Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class FPDCLASSg

    '****************************************************************************************
    'ＧＥＯＳデータ作成　　　 被保険者データー　11/E156～166
    '****************************************************************************************
    Public Function DGEOS11_A(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' KEYNO collects one fixed-width record for each row read. The query below selects one
        ' GETUE0 row per month, TCD and HCD. Each column gets a tb1_ alias, and the loop reads the
        ' columns back through dr(...) by those aliases.
        Dim i As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim selSQL As String = ""
        Dim KEYNO As String = ""

        selSQL = "select "
        selSQL = selSQL & " tb1.NENDO as tb1_NENDO"
        selSQL = selSQL & ",tb1.TUKI as tb1_TUKI"
        selSQL = selSQL & ",tb1.TCD as tb1_TCD"
        selSQL = selSQL & ",tb1.HCD as tb1_HCD"
        selSQL = selSQL & ",tb1.G0E156 as tb1_G0E156"
        selSQL = selSQL & ",tb1.G0E160 as tb1_G0E160"
        selSQL = selSQL & ",tb1.G0E161 as tb1_G0E161"
        selSQL = selSQL & ",tb1.G0E162 as tb1_G0E162"
        selSQL = selSQL & ",tb1.G0E163 as tb1_G0E163"
        selSQL = selSQL & ",tb1.G0E164 as tb1_G0E164"
        selSQL = selSQL & ",tb1.G0E165 as tb1_G0E165"
        selSQL = selSQL & " from GETUE0 as tb1 "
        ' Each single quote in the month bounds is doubled, so every bound stays a single quoted
        ' SQL literal inside the BETWEEN clause.
        If g開始年月 IsNot Nothing Then g開始年月 = g開始年月.Replace("'", "''")
        If g終了年月 IsNot Nothing Then g終了年月 = g終了年月.Replace("'", "''")
        ' With no HCD given, the query takes every HCD of the given TCD within the month range. In
        ' both branches a row must also exist in 保険者マスタ for the same TCD and HCD. Its G_FPD in
        ' 報告マスタ must equal 1, and its HCD must not be any of 901 through 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            selSQL = selSQL & " where " _
        & " tb1.TUKI between '" & g開始年月 & "' and '" & g終了年月 & "' " _
        & "  and  " _
        & " tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() _
        & " and " _
        & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
        & " and  " _
        & " (select G_FPD from 報告マスタ where " _
        & " TCD=tb1.TCD " _
        & "  and  " _
        & " HCD=tb1.HCD)=1 " _
        & "and " _
        & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' This is the same filter as the branch above, narrowed to the single HCD passed in.
            selSQL = selSQL & " where " _
                & " tb1.TUKI between '" & g開始年月 & "' and '" & g終了年月 & "' " _
                & "  and  " _
                & " tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() _
                & "  and  " _
                & " tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() _
                & " and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and " _
                & " (select G_FPD from 報告マスタ where " _
                & "  TCD=tb1.TCD " _
                & "  and  " _
                & " HCD=tb1.HCD)=1 " _
                & " and " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        i = False

        Try

            ' ExecuteSql2 returns an open reader. The Finally block disposes it whether the loop
            ' completes or an exception leaves the Try.
            dr = db.ExecuteSql2(selSQL)
            If dr.HasRows = True Then

                Dim tuki As Date
                Dim Nendo As Date
                Dim OLDHCD As String
                Dim NewHCD As String

                Do While dr.Read = True
                    ' TUKI and NENDO are held as Date values for the date-window tests on the
                    ' amount fields and for keys1 and keys2. The header fields are built from the
                    ' raw column values instead.
                    tuki = CDate(dr("tb1_TUKI"))
                    Nendo = CDate(dr("tb1_NENDO"))

                    ' The OLDHCD column from 保険者マスタ replaces the row's HCD in the header and in
                    ' keys4 whenever it is set. The value "0" counts as unset, so OLDHCD "0" with
                    ' HCD "123" leaves NewHCD as "123".
                    OLDHCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    If OLDHCD = "0" Then
                        OLDHCD = ""
                    End If

                    NewHCD = IIf(OLDHCD <> "", OLDHCD, dr("tb1_HCD"))


                    ' DCNT, ary and keys0 to keys5 are shared with DGEOS12 and DGEOS12_A, so
                    ' records from successive calls pile up in one set of arrays. ReDim Preserve
                    ' grows every array to the same upper bound and keeps the entries already
                    ' there.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)

                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)


                    KEYNO = ""
                    ' The header starts with two characters taken from position 5 of
                    ' GetWareki(NENDO) and four from position 5 of GetWarekiYM(TUKI). TCD is
                    ' padded to 2 digits and NewHCD to 3, so TCD 1 and HCD 7 give "01" and "007".
                    ' Integer.Parse throws on a non-numeric code.
                    KEYNO = KEYNO & GetWareki(CStr(dr("tb1_NENDO"))).Substring(5, 2)
                    KEYNO = KEYNO & GetWarekiYM(CStr(dr("tb1_TUKI"))).Substring(5, 4)
                    KEYNO = KEYNO & Integer.Parse(CStr(dr("tb1_TCD"))).ToString("00").ToString
                    KEYNO = KEYNO & Integer.Parse(NewHCD).ToString("000").ToString


                    ' Next come the marker "E ", the record kind "11", a literal "1", today's date
                    ' as yyMMdd and the TUKI year-month again. Because of today's date, the same
                    ' data built on another day yields a different record.
                    KEYNO = KEYNO & "E "
                    KEYNO = KEYNO & "11"
                    KEYNO = KEYNO & "1"
                    KEYNO = KEYNO & Date.Today.ToString("yyMMdd").ToString
                    KEYNO = KEYNO & GetWarekiYM(CStr(dr("tb1_TUKI"))).Substring(5, 4)
                    ' DIV from 保険者マスタ is written only for HCD 001 through 887; any other HCD gets
                    ' a single space. IIf evaluates both of its branches, so Refer runs for every
                    ' row even when its result is dropped.
                    KEYNO = KEYNO & IIf(dr("tb1_HCD") >= "001" And dr("tb1_HCD") <= "887", _
                                          Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " and " & "HCD" & "=" & dr("tb1_HCD")), _
                                          " ")

                    ' These three literals add 34 spaces of fill between the header and the amount
                    ' fields.
                    KEYNO = KEYNO & "             "
                    KEYNO = KEYNO & "             "
                    KEYNO = KEYNO & "        "


                    ' Each amount field is 13 characters long: a sign character, then 12 digits.
                    ' These first five fields are always zero.
                    KEYNO = KEYNO & "0000000000000"
                    KEYNO = KEYNO & "0000000000000"
                    KEYNO = KEYNO & "0000000000000"
                    KEYNO = KEYNO & "0000000000000"
                    KEYNO = KEYNO & "0000000000000"

                    ' G0E156 is written only when TUKI is on or after the lower cutoff and NENDO
                    ' is before the upper one; otherwise the field is zero. Fixed-width yyyyMMdd
                    ' strings compare in date order, so the string comparison works as a date
                    ' test. For example, 1234 becomes "0000000001234" and -1234 becomes
                    ' "-000000001234".
                    KEYNO = KEYNO & If(tuki.ToString("yyyyMMdd").ToString >= "20021001" And Nendo.ToString("yyyyMMdd") < "20080101", _
                                        IIf(dr("tb1_G0E156") >= 0, "0" & Math.Abs(Decimal.Parse(CStr(dr("tb1_G0E156")))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(CStr(dr("tb1_G0E156")))).ToString("000000000000").ToString), _
                                       "0000000000000")

                    ' Three zero fields fill the slots between the E156 field and the E160 field.
                    KEYNO = KEYNO & "0000000000000"
                    KEYNO = KEYNO & "0000000000000"
                    KEYNO = KEYNO & "0000000000000"

                    ' G0E160, G0E161, G0E163 and G0E164 are zeroed when NENDO formats on or after
                    ' the cutoff literal. G0E162 and G0E165 are written for every row. A magnitude
                    ' longer than 12 digits would widen its field past 13 characters and shift
                    ' every later field.
                    KEYNO = KEYNO & If(Nendo.ToString("yyyyMMdd") >= "20080101", _
                                        "0000000000000", _
                                        IIf(dr("tb1_G0E160") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(CStr(dr("tb1_G0E160") + 0))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(CStr(dr("tb1_G0E160") + 0))).ToString("000000000000").ToString))

                    KEYNO = KEYNO & If(Nendo.ToString("yyyyMMdd") >= "20080101", _
                                        "0000000000000", _
                                        IIf(dr("tb1_G0E161") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(CStr(dr("tb1_G0E161") + 0))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(CStr(dr("tb1_G0E161") + 0))).ToString("000000000000").ToString))

                    KEYNO = KEYNO & IIf(dr("tb1_G0E162") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(CStr(dr("tb1_G0E162") + 0))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(CStr(dr("tb1_G0E162") + 0))).ToString("000000000000").ToString)

                    KEYNO = KEYNO & If(Nendo.ToString("yyyyMMdd") >= "20080101", _
                                        "0000000000000", _
                                        IIf(dr("tb1_G0E163") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(CStr(dr("tb1_G0E163") + 0))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(CStr(dr("tb1_G0E163") + 0))).ToString("000000000000").ToString))

                    KEYNO = KEYNO & If(Nendo.ToString("yyyyMMdd") >= "20080101", _
                                        "0000000000000", _
                                        IIf(dr("tb1_G0E164") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(CStr(dr("tb1_G0E164") + 0))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(CStr(dr("tb1_G0E164") + 0))).ToString("000000000000").ToString))

                    KEYNO = KEYNO & IIf(dr("tb1_G0E165") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(CStr(dr("tb1_G0E165") + 0))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(CStr(dr("tb1_G0E165") + 0))).ToString("000000000000").ToString)


                    ' keys1 takes the four-digit calendar year of TUKI.
                    If IsDBNull(tuki) Then
                        keys1(DCNT) = Nendo.ToString("yyyy")
                    Else
                        keys1(DCNT) = tuki.ToString("yyyy")
                    End If

                    ' The keys2 prefix is "1" when TUKI falls in April or May and its calendar
                    ' year differs from NENDO's year; otherwise it is "2". The suffix is E1 for
                    ' HCD 0, E2 for 999, E3 for 888 and E4 for any other HCD. For example, HCD 123
                    ' with TUKI in May and NENDO in the previous calendar year gives "1E4"; the
                    ' same row in June gives "2E4".
                    keys2(DCNT) = IIf((tuki.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or tuki.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And _
                                                                                                       Nendo.ToString("yyyyMMdd").ToString.Substring(0, 4) <> tuki.ToString("yyyyMMdd").ToString.Substring(0, 4), _
                                          IIf(dr("tb1_HCD") = 0, "1E1", IIf(dr("tb1_HCD") = 999, "1E2", IIf(dr("tb1_HCD") = 888, "1E3", "1E4"))), IIf(dr("tb1_HCD") = 0, "2E1", IIf(dr("tb1_HCD") = 999, "2E2", IIf(dr("tb1_HCD") = 888, "2E3", "2E4"))))

                    ' keys3, keys4 and keys5 repeat the padded TCD, the padded NewHCD and the
                    ' record kind. They sit at the same DCNT index as the record in ary.
                    keys3(DCNT) = Integer.Parse(CStr(dr("tb1_TCD"))).ToString("00").ToString

                    keys4(DCNT) = Integer.Parse(NewHCD).ToString("000").ToString

                    keys5(DCNT) = "11"

                    ary(DCNT) = KEYNO

                Loop


            End If

            GoTo over

        Catch ex As Exception
            ' A failure on any row aborts the whole call. The new message is prefixed with the
            ' method name and keeps the original exception as InnerException. Records appended
            ' before the failure stay in the shared arrays.
            Throw New Exception("DGEOS11_A " + ex.Message, ex)
        Finally
            If dr IsNot Nothing Then dr.Dispose()

        End Try
over:

        ' True is returned whenever no exception escapes, including when the query matched no rows
        ' and nothing was appended.
        Return True
    End Function

End Class
End Namespace
