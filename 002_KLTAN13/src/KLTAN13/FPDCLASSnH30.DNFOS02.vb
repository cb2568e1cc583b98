Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    '平成30年以降用（データ形式が変わった）
    'NENF0 → FPD02

    Function DNFOS02(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' The reader is declared outside the Try so the Finally block can dispose of it whether
        ' the query succeeds or fails.
        Dim RS As System.Data.Odbc.OdbcDataReader = Nothing
        Dim s As String = ""
        Dim st As String = ""

        ' This query selects the same NENF0 columns as DNFOS01, including TUKI for the year key,
        ' except that the counts are N0F016 to N0F030 instead of N0F001 to N0F015.
        s = "select "
        s &= " tb1.NENDO as tb1_NENDO"
        s &= ",tb1.TCD as tb1_TCD"
        s &= ",tb1.HCD as tb1_HCD"

        s &= ",tb1.N0F016 as tb1_N0F016"
        s &= ",tb1.N0F017 as tb1_N0F017"
        s &= ",tb1.N0F018 as tb1_N0F018"
        s &= ",tb1.N0F019 as tb1_N0F019"
        s &= ",tb1.N0F020 as tb1_N0F020"
        s &= ",tb1.N0F021 as tb1_N0F021"
        s &= ",tb1.N0F022 as tb1_N0F022"
        s &= ",tb1.N0F023 as tb1_N0F023"
        s &= ",tb1.N0F024 as tb1_N0F024"
        s &= ",tb1.N0F025 as tb1_N0F025"
        s &= ",tb1.N0F026 as tb1_N0F026"
        s &= ",tb1.N0F027 as tb1_N0F027"
        s &= ",tb1.N0F028 as tb1_N0F028"
        s &= ",tb1.N0F029 as tb1_N0F029"
        s &= ",tb1.N0F030 as tb1_N0F030"
        s &= ",tb1.TUKI As tb1_TUKI"
        s &= " from NENF0 as tb1 "

        ' Quotes are doubled only in the ByVal copies, so the caller's strings stay unchanged. The
        ' Nothing checks avoid calling Replace on a missing year, and a Nothing year then joins
        ' the SQL as an empty string.
        If g開始年度 IsNot Nothing Then g開始年度 = g開始年度.Replace("'", "''")
        If g終了年度 IsNot Nothing Then g終了年度 = g終了年度.Replace("'", "''")
        ' An empty insurer number selects every insurer of the prefecture, and any other value
        ' selects only that HCD. Both branches apply the same master, N_FPD and 901 to 914
        ' filters.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            s &= " where " _
                & " tb1.NENDO between '" & g開始年度 & "' and '" & g終了年度 & "' " _
                & "  and " _
                & "  tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " " _
                & "and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "  '支所がある場合は本所を優先的に表示する為、支所コードは除く
            s &= " and " _
                & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " _
                & "and " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906'" _
                & " and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            s &= " where " _
                & " tb1.NENDO between '" & g開始年度 & "' and '" & g終了年度 & "' " _
                & "  and " _
                & "  tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " " _
                & "  and " _
               & "  tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " " _
               & "and " _
               & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "  '支所がある場合は本所を優先的に表示する為、支所コードは除く
            s &= " and " _
                & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " _
                & "and " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906'" _
                & " and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' Every path out of this method either sets True at L_END or throws, so a caller never
        ' receives this False.
        DNFOS02 = False

        Try
            RS = db.ExecuteSql2(s, -1)
            If RS.HasRows Then

                Do While RS.Read()

                    Dim changeDate As Date = Nothing
                    ' A missing TUKI leaves the default Date, which equals Nothing, and the key
                    ' choice below relies on that.
                    If Not IsDBNull(RS("tb1_TUKI")) Then changeDate = RS("tb1_TUKI")
                    ' Assigning the field directly fails with a cast exception when NENDO is null,
                    ' and the Catch then ends the whole run.
                    Dim NENDOdate As Date = RS("tb1_NENDO")

                    Dim NEWHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & RS("tb1_TCD") & " and " & "HCD=" & RS("tb1_HCD"))
                    If NEWHCD = "0" Then NEWHCD = ""
                    ' HCD is the number written to the record and to keys4. The raw tb1_HCD is
                    ' still used for the DIV lookup and for keys2.
                    Dim HCD As String = IIf(NEWHCD <> "", NEWHCD, RS("tb1_HCD"))

                    ' DCNT and the arrays are the same ones DNFOS01 fills, so records from both
                    ' methods collect in one sequence, in the order the methods are called.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)

                    ' All six key arrays grow together with ary, so one index gives a record and
                    ' its keys. keys0 is resized here but never assigned.
                    ReDim Preserve keys0(DCNT), keys1(DCNT), keys2(DCNT), keys3(DCNT), keys4(DCNT), keys5(DCNT)

                    Dim iCnt As Integer
                    Dim wDate As DateTime
                    Dim wSyou As Double
                    Dim wkno As Decimal

                    ' s is reused here: the query has already been executed, so the variable now
                    ' builds the fixed-width record.
                    s = ""
                    ' For TCD 5, HCD 12 and a one-digit DIV, the header is the two era-year
                    ' digits, 0000, 05, 012, "F ", 02, 2, today's yyMMdd, 0000 and the DIV digit,
                    ' which makes 27 characters.
                    s &= GetWareki(RS("tb1_NENDO")).Substring(5, 2)
                    s &= "0000"
                    s &= Integer.Parse(RS("tb1_TCD")).ToString("00").ToString
                    s &= Integer.Parse(HCD).ToString("000").ToString
                    s &= "F "
                    s &= "02"
                    s &= "2"
                    wDate = Date.Today : s &= wDate.ToString("yyMMdd").ToString
                    s &= "0000"
                    ' IIf evaluates both arguments, so Refer looks up DIV even for insurers 0, 888
                    ' and 999, whose output is always 0.
                    s &= IIf(RS("tb1_HCD") = 0 Or RS("tb1_HCD") = 888 Or RS("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & RS("tb1_TCD") & " And " & "HCD" & "=" & RS("tb1_HCD")) + 0).ToString("0").ToString)
                    ' The three fillers bring the record to 61 characters, so the first count
                    ' starts at offset 61 in both record types.
                    s &= "             "
                    s &= "             "
                    s &= "        "

                    ' These fifteen 13-character counts fill the same slots that DNFOS01 fills
                    ' with N0F001 to N0F015. When every value fits in 12 digits, the record is 256
                    ' characters long. For example, -7 becomes "-000000000007".
                    s &= IIf(RS("tb1_N0F016") >= 0, "0" & Math.Abs(Decimal.Parse(RS("tb1_N0F016"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RS("tb1_N0F016"))).ToString("000000000000"))
                    s &= IIf(RS("tb1_N0F017") >= 0, "0" & Math.Abs(Decimal.Parse(RS("tb1_N0F017"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RS("tb1_N0F017"))).ToString("000000000000"))
                    s &= IIf(RS("tb1_N0F018") >= 0, "0" & Math.Abs(Decimal.Parse(RS("tb1_N0F018"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RS("tb1_N0F018"))).ToString("000000000000"))
                    s &= IIf(RS("tb1_N0F019") >= 0, "0" & Math.Abs(Decimal.Parse(RS("tb1_N0F019"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RS("tb1_N0F019"))).ToString("000000000000"))
                    s &= IIf(RS("tb1_N0F020") >= 0, "0" & Math.Abs(Decimal.Parse(RS("tb1_N0F020"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RS("tb1_N0F020"))).ToString("000000000000"))
                    s &= IIf(RS("tb1_N0F021") >= 0, "0" & Math.Abs(Decimal.Parse(RS("tb1_N0F021"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RS("tb1_N0F021"))).ToString("000000000000"))
                    s &= IIf(RS("tb1_N0F022") >= 0, "0" & Math.Abs(Decimal.Parse(RS("tb1_N0F022"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RS("tb1_N0F022"))).ToString("000000000000"))
                    s &= IIf(RS("tb1_N0F023") >= 0, "0" & Math.Abs(Decimal.Parse(RS("tb1_N0F023"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RS("tb1_N0F023"))).ToString("000000000000"))
                    s &= IIf(RS("tb1_N0F024") >= 0, "0" & Math.Abs(Decimal.Parse(RS("tb1_N0F024"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RS("tb1_N0F024"))).ToString("000000000000"))
                    s &= IIf(RS("tb1_N0F025") >= 0, "0" & Math.Abs(Decimal.Parse(RS("tb1_N0F025"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RS("tb1_N0F025"))).ToString("000000000000"))
                    s &= IIf(RS("tb1_N0F026") >= 0, "0" & Math.Abs(Decimal.Parse(RS("tb1_N0F026"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RS("tb1_N0F026"))).ToString("000000000000"))
                    s &= IIf(RS("tb1_N0F027") >= 0, "0" & Math.Abs(Decimal.Parse(RS("tb1_N0F027"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RS("tb1_N0F027"))).ToString("000000000000"))
                    s &= IIf(RS("tb1_N0F028") >= 0, "0" & Math.Abs(Decimal.Parse(RS("tb1_N0F028"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RS("tb1_N0F028"))).ToString("000000000000"))
                    s &= IIf(RS("tb1_N0F029") >= 0, "0" & Math.Abs(Decimal.Parse(RS("tb1_N0F029"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RS("tb1_N0F029"))).ToString("000000000000"))
                    s &= IIf(RS("tb1_N0F030") >= 0, "0" & Math.Abs(Decimal.Parse(RS("tb1_N0F030"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(RS("tb1_N0F030"))).ToString("000000000000"))

                    ' Comparing with Nothing tests for Date.MinValue, so a TUKI actually stored as
                    ' that value also falls back to the NENDO year.
                    If changeDate = Nothing Then
                        keys1(DCNT) = NENDOdate.ToString("yyyy")
                    Else
                        keys1(DCNT) = changeDate.ToString("yyyy")
                    End If

                    ' HCD 0 maps to 161, 999 to 162, 888 to 163, and any other insurer to 261. The
                    ' comparison uses tb1_HCD, not the old insurer number.
                    keys2(DCNT) = IIf(RS("tb1_HCD") = 0, "161", IIf(RS("tb1_HCD") = 999, "162", IIf(RS("tb1_HCD") = 888, "163", "261")))
                    keys3(DCNT) = Integer.Parse(RS("tb1_TCD")).ToString("00").ToString '支所がある場合は通番の振り方が異なってくる
                    keys4(DCNT) = Integer.Parse(HCD).ToString("000").ToString
                    ' This "02" matches the record type in the header and separates these keys
                    ' from the "01" rows that DNFOS01 writes.
                    keys5(DCNT) = "02"
                    ary(DCNT) = s

                Loop
            End If
            ' Leaving the Try with GoTo still runs the Finally, so the reader is disposed of
            ' before L_END. An exception never reaches L_END because the Catch rethrows it.
            GoTo L_END
        Catch ex As Exception
            Throw New Exception("DNFOS02 " & ex.Message, ex)
        Finally
            If RS IsNot Nothing Then RS.Dispose()
        End Try
L_END:
        DNFOS02 = True
    End Function
End Class
End Namespace
