Imports Microsoft.VisualBasic

Imports System.Data.OleDb
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Builds one fixed-width "22" record per GETUC04 row in the month range, from columns G0C316
    ''' to G0C330, and appends it to ary with its merge keys in keys1 to keys5 at the same index. It
    ''' returns True once every row is added, including when no row matches; any failure comes back
    ''' as an exception instead.
    ''' </summary>
    Function DGCOS22(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim r As OdbcDataReader = Nothing

        Dim SQL As String = ""
        Dim sWork As String = ""

        ' Every column is aliased with a tb1_ prefix, and the loop reads each row only through
        ' those aliases.
        SQL = "select "
        SQL += " tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TUKI as tb1_TUKI"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.G0C316 as tb1_G0C316"
        SQL += ",tb1.G0C317 as tb1_G0C317"
        SQL += ",tb1.G0C318 as tb1_G0C318"
        SQL += ",tb1.G0C319 as tb1_G0C319"
        SQL += ",tb1.G0C320 as tb1_G0C320"
        SQL += ",tb1.G0C321 as tb1_G0C321"
        SQL += ",tb1.G0C322 as tb1_G0C322"
        SQL += ",tb1.G0C323 as tb1_G0C323"
        SQL += ",tb1.G0C324 as tb1_G0C324"
        SQL += ",tb1.G0C325 as tb1_G0C325"
        SQL += ",tb1.G0C326 as tb1_G0C326"
        SQL += ",tb1.G0C327 as tb1_G0C327"
        SQL += ",tb1.G0C328 as tb1_G0C328"
        SQL += ",tb1.G0C329 as tb1_G0C329"
        SQL += ",tb1.G0C330 as tb1_G0C330"
        SQL += " from GETUC04 as tb1 "
        ' Apostrophes in both month bounds are doubled before the bounds go between quotes, and
        ' Nothing is left as it is. The prefecture and insurer numbers are placed unquoted exactly
        ' as given, so they must already be numeric text for the query to parse.
        If g開始年月 IsNot Nothing Then g開始年月 = g開始年月.Replace("'", "''")
        If g終了年月 IsNot Nothing Then g終了年月 = g終了年月.Replace("'", "''")
        ' With an empty insurer number every insurer in the prefecture is selected; otherwise HCD
        ' must also match. Both branches keep a row only when the insurer master has the TCD/HCD
        ' pair, the report master's G_FPD for it is 1, and HCD is not one of 901 to 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL += " where " _
                        & " tb1.TUKI between '" & g開始年月 & "' and '" & g終了年月 & "' " _
                        & "  and " _
                        & " tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & " " _
                        & "and  " _
                        & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                        & " and " _
                        & " (select G_FPD from 報告マスタ where  TCD=tb1.TCD  " _
                        & " and  HCD=tb1.HCD)=1 and " _
                        & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Same filter as the branch above, with an added HCD equality.
            SQL += " where " _
                        & " tb1.TUKI between '" & g開始年月 & "' and '" & g終了年月 & "' " _
                        & "  and " _
                        & " tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() & " " _
                        & "  and " _
                        & " tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() & " " _
                        & "and  " _
                        & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                        & " and " _
                        & " (select G_FPD from 報告マスタ where  TCD=tb1.TCD  " _
                        & " and  HCD=tb1.HCD)=1 and " _
                        & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DGCOS22 = False
        Try

            ' r is assigned only here, so if ExecuteSql2 throws, r stays Nothing and the Finally
            ' block skips Dispose.
            r = db.ExecuteSql2(SQL)

            If r.HasRows Then
                Do While r.Read()

                    Dim kDate As DateTime

                    Dim wDate1 As Date

                    Dim w西暦年 As Date

                    ' wDate1 (TUKI) drives both the period shift and the year key below; w西暦年
                    ' (NENDO) is used only by the year-key branch.
                    wDate1 = r("tb1_TUKI")
                    w西暦年 = r("tb1_NENDO")

                    Dim old_hcd As String
                    ' OLDHCD is looked up for each row. "0" means no old number, so the current
                    ' HCD is used: OLDHCD "0" with HCD 105 gives hcd "105", while OLDHCD "27"
                    ' gives "27". The chosen value feeds both the header's insurer field and
                    ' keys4.
                    old_hcd = Refer("保険者マスタ", "OLDHCD", "TCD=" & r("tb1_TCD") & " and " & "HCD=" & r("tb1_HCD"))
                    If old_hcd = "0" Then
                        old_hcd = ""                        '20170303追加
                    End If

                    Dim hcd As String
                    hcd = IIf(old_hcd <> "", old_hcd, r("tb1_HCD"))


                    ' DCNT and the arrays belong to the class and are not reset here, so this
                    ' call's records follow any already held. Each array is regrown to DCNT so
                    ' that ary(n) and keys1(n) to keys5(n) describe the same record, and index 0
                    ' is never filled.
                    DCNT += 1

                    ReDim Preserve ary(DCNT)


                    ReDim Preserve keys0(DCNT)

                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    sWork = ""
                    ' The header starts with two characters of the fiscal year and four of the
                    ' month, each cut from position 5 of the GetWareki or GetWarekiYM result. Then
                    ' come the two-digit prefecture and three-digit insurer number: TCD 7 with hcd
                    ' "27" gives "07027". Integer.Parse throws if hcd is not numeric.
                    sWork += GetWareki(r("tb1_NENDO")).Substring(5, 2)
                    sWork += GetWarekiYM(r("tb1_TUKI")).Substring(5, 4)
                    sWork += Integer.Parse(r("tb1_TCD")).ToString("00").ToString()
                    sWork += Integer.Parse(hcd).ToString("000").ToString()
                    ' "C ", "22" and "1" are constant fields; "22" must agree with keys5 below.
                    sWork += "C "
                    sWork += "22"
                    sWork += "1"
                    ' kDate.Today is the shared Date.Today, so the creation date is the run date
                    ' as yyMMdd. The period field after it passes -3 to HIdukeWA when TUKI is on
                    ' or after 2002-06-01 and HCD is 1 to 299 or 999, and -2 otherwise. IIf
                    ' evaluates both arms, so both calls run every time.
                    sWork += kDate.Today.ToString("yyMMdd").ToString()
                    '2002.06.01から平成14年夏改正
                    sWork += IIf(wDate1.ToString("yyyyMMdd").ToString() >= "20020601" And (r("tb1_HCD") >= 1 And r("tb1_HCD") <= 299 Or r("tb1_HCD") = 999), GetWarekiYM(HIdukeWA(r("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(r("tb1_TUKI"), -2, "M")).Substring(5, 4))
                    ' The division is looked up only for HCD "001" to "887", compared as text; any
                    ' other HCD gets one space. Because IIf evaluates both arms, Refer still runs
                    ' for every row.
                    sWork += IIf(r("tb1_HCD") >= "001" And r("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & r("tb1_TCD") & " and " & "HCD" & "=" & r("tb1_HCD")), " ")
                    ' Runs of 13, 13 and 8 spaces keep the amount fields at a fixed offset.
                    sWork += "             "
                    sWork += "             "
                    sWork += "        "
                    ' Each of the 15 amounts takes 13 characters: "0" for zero or positive, or "-"
                    ' for negative, followed by the absolute value in twelve digits. For example,
                    ' -1234 gives "-000000001234" and 56 gives "0000000000056".
                    sWork += IIf((r("tb1_G0C316") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(r("tb1_G0C316") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(r("tb1_G0C316") + 0)).ToString("000000000000").ToString())
                    sWork += IIf((r("tb1_G0C317") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(r("tb1_G0C317") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(r("tb1_G0C317") + 0)).ToString("000000000000").ToString())
                    sWork += IIf((r("tb1_G0C318") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(r("tb1_G0C318") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(r("tb1_G0C318") + 0)).ToString("000000000000").ToString())
                    sWork += IIf((r("tb1_G0C319") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(r("tb1_G0C319") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(r("tb1_G0C319") + 0)).ToString("000000000000").ToString())
                    sWork += IIf((r("tb1_G0C320") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(r("tb1_G0C320") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(r("tb1_G0C320") + 0)).ToString("000000000000").ToString())
                    sWork += IIf((r("tb1_G0C321") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(r("tb1_G0C321") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(r("tb1_G0C321") + 0)).ToString("000000000000").ToString())
                    sWork += IIf((r("tb1_G0C322") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(r("tb1_G0C322") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(r("tb1_G0C322") + 0)).ToString("000000000000").ToString())
                    sWork += IIf((r("tb1_G0C323") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(r("tb1_G0C323") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(r("tb1_G0C323") + 0)).ToString("000000000000").ToString())
                    sWork += IIf((r("tb1_G0C324") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(r("tb1_G0C324") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(r("tb1_G0C324") + 0)).ToString("000000000000").ToString())
                    sWork += IIf((r("tb1_G0C325") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(r("tb1_G0C325") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(r("tb1_G0C325") + 0)).ToString("000000000000").ToString())
                    sWork += IIf((r("tb1_G0C326") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(r("tb1_G0C326") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(r("tb1_G0C326") + 0)).ToString("000000000000").ToString())
                    sWork += IIf((r("tb1_G0C327") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(r("tb1_G0C327") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(r("tb1_G0C327") + 0)).ToString("000000000000").ToString())
                    sWork += IIf((r("tb1_G0C328") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(r("tb1_G0C328") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(r("tb1_G0C328") + 0)).ToString("000000000000").ToString())
                    sWork += IIf((r("tb1_G0C329") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(r("tb1_G0C329") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(r("tb1_G0C329") + 0)).ToString("000000000000").ToString())
                    sWork += IIf((r("tb1_G0C330") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(r("tb1_G0C330") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(r("tb1_G0C330") + 0)).ToString("000000000000").ToString())

                    ' wDate1 is a Date, so keys1 takes TUKI's four-digit year: TUKI 2010-05-01
                    ' gives "2010".
                    If IsDBNull(wDate1) Then
                        keys1(DCNT) = w西暦年.ToString("yyyy")
                    Else
                        keys1(DCNT) = wDate1.ToString("yyyy")
                    End If
                    ' The category key is taken from the current HCD, not from the old number,
                    ' whereas keys4 uses hcd. HCD 0 gives 2C1, 999 gives 2C2, 888 gives 2C3, and
                    ' any other HCD gives 2C4.
                    keys2(DCNT) = IIf(r("tb1_HCD") = 0, "2C1", IIf(r("tb1_HCD") = 999, "2C2", IIf(r("tb1_HCD") = 888, "2C3", "2C4")))
                    keys3(DCNT) = Integer.Parse(r("tb1_TCD")).ToString("00").ToString()
                    keys4(DCNT) = Integer.Parse(hcd).ToString("000").ToString()

                    keys5(DCNT) = "22"

                    ary(DCNT) = sWork

                Loop
            End If
        Catch oExcept As Exception
            ' Errors from the query, the lookups, parsing or formatting all arrive here. Records
            ' appended before the failure stay in ary, and DCNT stays advanced.
            Throw New Exception("DGCOS22 " & oExcept.Message, oExcept)
        Finally
            If r IsNot Nothing Then r.Dispose()
        End Try

        ' Reached only after the loop has finished without an exception.
        DGCOS22 = True

    End Function

End Class
End Namespace
