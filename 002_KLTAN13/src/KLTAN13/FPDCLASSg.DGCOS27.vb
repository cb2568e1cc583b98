' Builds fixed-width text records for one prefecture code, and optionally one insurer code, over a
' range of months, from a join of the monthly tables GETUC02 and GETUC03. The method builds the
' SQL, runs it through db.ExecuteSql2, and reads each row. For each row it maps the insurer code
' through 保険者マスタ and appends a record. The record goes into ary, and its sort keys go into
' keys1–keys5, at the next DCNT index. These arrays and the counter are declared outside this
' method and keep growing across calls, so the caller owns their reset.
Imports KLTAN13.ModuleProc
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Appends one record per matching row and returns True once all rows are read; errors are
    ''' rethrown. The two month arguments feed a string BETWEEN on TUKI. The prefecture and insurer
    ''' codes pass through Val, so a non-numeric code becomes 0. An empty insurer code selects every
    ''' eligible insurer.
    ''' </summary>
    Public Function DGCOS27(ByVal g開始年月 As String,
                       ByVal g終了年月 As String,
                       ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                       ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim Rs1 As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim work As String = ""

        sql = "select "
        sql = sql & " tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.G0C391 as tb1_G0C391"
        sql = sql & ",tb1.G0C392 as tb1_G0C392"
        sql = sql & ",tb1.G0C393 as tb1_G0C393"
        sql = sql & ",tb1.G0C394 as tb1_G0C394"
        sql = sql & ",tb1.G0C395 as tb1_G0C395"
        sql = sql & ",tb2.G0C396 as tb2_G0C396"
        sql = sql & ",tb2.G0C397 as tb2_G0C397"
        sql = sql & ",tb2.G0C398 as tb2_G0C398"
        sql = sql & ",tb2.G0C399 as tb2_G0C399"
        sql = sql & ",tb2.G0C400 as tb2_G0C400"
        sql = sql & ",tb2.G0C401 as tb2_G0C401"
        sql = sql & ",tb2.G0C402 as tb2_G0C402"
        sql = sql & ",tb2.G0C403 as tb2_G0C403"
        sql = sql & ",tb2.G0C404 as tb2_G0C404"
        sql = sql & ",tb2.G0C405 as tb2_G0C405"
        sql = sql & " from GETUC02 as tb1 "
        ' The join on TCD, HCD and TUKI pairs the five GETUC02 amounts with the ten GETUC03
        ' amounts of the same insurer and month, so a month present in only one table produces no
        ' record.
        sql = sql & " inner join GETUC03 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.TUKI =  tb2.TUKI"

        ' Both branches require the insurer to exist in 保険者マスタ, to have G_FPD = 1 in 報告マスタ, and to
        ' have an HCD outside 901–914. The month strings have quotes doubled because they are
        ' spliced into the SQL as literals.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql = sql & " where  tb1.TUKI between '" &
                                       Replace(g開始年月, "'", "''") & "' and '" &
                                       Replace(g終了年月, "'", "''") & "' " &
                                      "  and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString &
                                      " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                                      " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                                      " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Same filter as above, narrowed to the single insurer code given.
            sql = sql & " where  tb1.TUKI between '" &
                                       Replace(g開始年月, "'", "''") & "' and '" &
                                       Replace(g終了年月, "'", "''") & "' " &
                                      "  and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString &
                                      "   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString &
                                      " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                                      " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                                      " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DGCOS27 = False

        Try

            Rs1 = db.ExecuteSql2(sql)

            If Rs1.HasRows Then
                Do While Rs1.Read()
                    ' TUKI and NENDO are read as Date; a value that cannot convert raises an
                    ' error, which the Catch below rewraps.
                    Dim 年月 As Date = Rs1("tb1_TUKI")
                    Dim 年度 As Date = Rs1("tb1_NENDO")
                    '変換
                    Dim HCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & Rs1("tb1_TCD") & " and " & "HCD=" & Rs1("tb1_HCD"))
                    ' A "0" from the lookup counts as no old code, so HCD_HENKAN falls back to the
                    ' current code. For example, OLDHCD "0" for HCD 123 gives 123.
                    If HCD = "0" Then HCD = ""
                    Dim HCD_HENKAN As String = IIf((HCD <> ""), HCD, Rs1("tb1_HCD"))
                    'Adding
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    work = ""
                    ' Record header, in order: two characters of the fiscal-year era string, four
                    ' of the month, the two-digit TCD, the three-digit mapped HCD, "C ", "27",
                    ' "1", and today as yyMMdd. For example, TCD 5 and HCD_HENKAN "42" give
                    ' "05042". Integer.Parse throws if HCD_HENKAN is not an integer.
                    work = work & GetWareki(Rs1("tb1_NENDO")).Substring(5, 2)
                    work = work & GetWarekiYM(Rs1("tb1_TUKI")).Substring(5, 4)
                    work = work & Integer.Parse(Rs1("tb1_TCD")).ToString("00").ToString()
                    work = work & Integer.Parse(HCD_HENKAN).ToString("000").ToString()
                    work = work & "C "
                    work = work & "27"
                    work = work & "1"
                    work = work & Date.Today.ToString("yyMMdd").ToString()

                    ' For months from 20020601 on (a string comparison of yyyyMMdd), with HCD
                    ' 1–299 or 999, the month is offset by -3 through HIdukeWA; all other rows use
                    ' -2. For example, HCD 100 takes -3 and HCD 500 takes -2. IIf evaluates both
                    ' branches, so both lookups always run.
                    work = work & IIf(年月.ToString("yyyyMMdd").ToString >= "20020601" _
                                  And ((Rs1("tb1_HCD") >= 1 And Rs1("tb1_HCD") <= 299) Or Rs1("tb1_HCD") = 999),
                                       GetWarekiYM(HIdukeWA(Rs1("tb1_TUKI"), -3, "M")).Substring(5, 4),
                                       GetWarekiYM(HIdukeWA(Rs1("tb1_TUKI"), -2, "M")).Substring(5, 4))

                    ' Codes from 001 to 887 append the DIV value from 保険者マスタ; any other code, such
                    ' as 888 or 999, appends one space. IIf still performs the Refer call in every
                    ' case.
                    work = work & IIf((Rs1("tb1_HCD") >= "001" And Rs1("tb1_HCD") <= "887"), Refer("保険者マスタ", "DIV", "TCD=" & Rs1("tb1_TCD") & " and " & "HCD" & "=" & Rs1("tb1_HCD")), " ")
                    ' These three fills append 34 blank columns.
                    work = work & Space(13)
                    work = work & Space(13)
                    work = work & Space(8)

                    ' Each amount takes 13 characters: a "0" for zero or positive, or "-" for
                    ' negative, then the absolute value in 12 digits. For example, -1234 gives
                    ' "-000000001234" and 56 gives "0000000000056". A DBNull becomes an empty
                    ' string after & "", and Val turns that into 0.
                    work = work & IIf(Val(Rs1("tb1_G0C391") & "") >= 0, "0" & Math.Abs(Decimal.Parse(Val(Rs1("tb1_G0C391") & ""))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(Val(Rs1("tb1_G0C391") & ""))).ToString("000000000000").ToString)
                    work = work & IIf(Val(Rs1("tb1_G0C392") & "") >= 0, "0" & Math.Abs(Decimal.Parse(Val(Rs1("tb1_G0C392") & ""))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(Val(Rs1("tb1_G0C392") & ""))).ToString("000000000000").ToString)
                    work = work & IIf(Val(Rs1("tb1_G0C393") & "") >= 0, "0" & Math.Abs(Decimal.Parse(Val(Rs1("tb1_G0C393") & ""))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(Val(Rs1("tb1_G0C393") & ""))).ToString("000000000000").ToString)
                    work = work & IIf(Val(Rs1("tb1_G0C394") & "") >= 0, "0" & Math.Abs(Decimal.Parse(Val(Rs1("tb1_G0C394") & ""))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(Val(Rs1("tb1_G0C394") & ""))).ToString("000000000000").ToString)
                    work = work & IIf(Val(Rs1("tb1_G0C395") & "") >= 0, "0" & Math.Abs(Decimal.Parse(Val(Rs1("tb1_G0C395") & ""))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(Val(Rs1("tb1_G0C395") & ""))).ToString("000000000000").ToString)

                    ' The ten GETUC03 amounts use the same 13-character format. Together with the
                    ' five above, this makes 195 amount characters per record.
                    work = work & IIf(Val(Rs1("tb2_G0C396") & "") >= 0, "0" & Math.Abs(Decimal.Parse(Val(Rs1("tb2_G0C396") & ""))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(Val(Rs1("tb2_G0C396") & ""))).ToString("000000000000").ToString)
                    work = work & IIf(Val(Rs1("tb2_G0C397") & "") >= 0, "0" & Math.Abs(Decimal.Parse(Val(Rs1("tb2_G0C397") & ""))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(Val(Rs1("tb2_G0C397") & ""))).ToString("000000000000").ToString)
                    work = work & IIf(Val(Rs1("tb2_G0C398") & "") >= 0, "0" & Math.Abs(Decimal.Parse(Val(Rs1("tb2_G0C398") & ""))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(Val(Rs1("tb2_G0C398") & ""))).ToString("000000000000").ToString)
                    work = work & IIf(Val(Rs1("tb2_G0C399") & "") >= 0, "0" & Math.Abs(Decimal.Parse(Val(Rs1("tb2_G0C399") & ""))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(Val(Rs1("tb2_G0C399") & ""))).ToString("000000000000").ToString)
                    work = work & IIf(Val(Rs1("tb2_G0C400") & "") >= 0, "0" & Math.Abs(Decimal.Parse(Val(Rs1("tb2_G0C400") & ""))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(Val(Rs1("tb2_G0C400") & ""))).ToString("000000000000").ToString)
                    work = work & IIf(Val(Rs1("tb2_G0C401") & "") >= 0, "0" & Math.Abs(Decimal.Parse(Val(Rs1("tb2_G0C401") & ""))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(Val(Rs1("tb2_G0C401") & ""))).ToString("000000000000").ToString)
                    work = work & IIf(Val(Rs1("tb2_G0C402") & "") >= 0, "0" & Math.Abs(Decimal.Parse(Val(Rs1("tb2_G0C402") & ""))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(Val(Rs1("tb2_G0C402") & ""))).ToString("000000000000").ToString)
                    work = work & IIf(Val(Rs1("tb2_G0C403") & "") >= 0, "0" & Math.Abs(Decimal.Parse(Val(Rs1("tb2_G0C403") & ""))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(Val(Rs1("tb2_G0C403") & ""))).ToString("000000000000").ToString)
                    work = work & IIf(Val(Rs1("tb2_G0C404") & "") >= 0, "0" & Math.Abs(Decimal.Parse(Val(Rs1("tb2_G0C404") & ""))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(Val(Rs1("tb2_G0C404") & ""))).ToString("000000000000").ToString)
                    work = work & IIf(Val(Rs1("tb2_G0C405") & "") >= 0, "0" & Math.Abs(Decimal.Parse(Val(Rs1("tb2_G0C405") & ""))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(Val(Rs1("tb2_G0C405") & ""))).ToString("000000000000").ToString)

                    ' keys1 holds a four-digit calendar year taken from the row's dates.
                    If IsDBNull(年月) Then
                        keys1(DCNT) = 年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = 年月.ToString("yyyy")
                    End If

                    ' keys2 classifies the insurer: HCD 0 gives 2C1, 999 gives 2C2, 888 gives 2C3,
                    ' and any other code gives 2C4.
                    keys2(DCNT) = IIf(Rs1("tb1_HCD") = 0, "2C1",
                                  IIf(Rs1("tb1_HCD") = 999, "2C2",
                                  IIf(Rs1("tb1_HCD") = 888, "2C3",
                                 "2C4")))

                    ' keys3 and keys4 repeat the padded TCD and mapped HCD written into the record
                    ' header, so sorting on the keys follows the record text.
                    keys3(DCNT) = Integer.Parse(Rs1("tb1_TCD")).ToString("00").ToString()
                    keys4(DCNT) = Integer.Parse(HCD_HENKAN).ToString("000").ToString()
                    ' "27" matches the fixed field written into the record header above.
                    keys5(DCNT) = "27"

                    ' The record shares its index with its keys, so any reordering must move all
                    ' six arrays together.
                    ary(DCNT) = work

                Loop
            End If

        Catch ex As Exception
            ' The message is prefixed with the method name and the original exception is kept as
            ' the inner one. Rows appended before the failure stay in the arrays, with DCNT
            ' already advanced.
            Throw New Exception("DGCOS27 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both the normal and the error path.
            If Rs1 IsNot Nothing Then Rs1.Dispose()
        End Try

        ' True is reached only without an exception, including when the query returns no rows.
        DGCOS27 = True

    End Function

End Class


End Namespace
