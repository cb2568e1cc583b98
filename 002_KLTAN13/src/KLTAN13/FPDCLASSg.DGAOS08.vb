' Exports monthly adjustment amounts from GETUA0 as fixed-width text records for one prefecture
' code over a month range, optionally narrowed to one insurer code. DGAOS08 builds the query and
' reads each row. For each row it picks the insurer code to write (the OLDHCD from 保険者マスタ when
' set), then builds a key-prefixed record string and its sort-key parts. Results go into
' class-level state shared with the rest of FPDCLASSg: the counter DCNT and the parallel arrays
' ary and keys0 through keys5 grow by one slot per row at the same index. Errors are rethrown with
' the method name prefixed.
Namespace KLTAN13
Partial Public Class FPDCLASSg
    Function DGAOS08(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim dr As System.Data.Odbc.OdbcDataReader = Nothing

        Dim strsql As String = ""
        Dim str As String = ""
        strsql = "select "
        strsql &= " tb1.NENDO as tb1_NENDO"
        strsql &= ",tb1.TUKI as tb1_TUKI"
        strsql &= ",tb1.TCD as tb1_TCD"
        strsql &= ",tb1.HCD as tb1_HCD"
        strsql &= ",tb1.G0A110 as tb1_G0A110"
        strsql &= ",tb1.G0A111 as tb1_G0A111"
        strsql &= ",tb1.G0A112 as tb1_G0A112"
        strsql &= ",tb1.G0A113 as tb1_G0A113"
        strsql &= ",tb1.G0A120 as tb1_G0A120"
        strsql &= " from GETUA0 as tb1 "
        ' An empty insurer code selects every insurer of the prefecture; the two branches differ
        ' only by the tb1.HCD filter. Quotes in the month bounds are doubled so they stay inside
        ' the SQL literals. A non-numeric prefecture or insurer code becomes NULL, and since "=
        ' NULL" is never true in SQL, such input returns no rows. Rows also need a matching 保険者マスタ
        ' entry, a 報告マスタ G_FPD of 1, and an HCD outside 901 to 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strsql &= " where " _
                & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " _
                & "  and  " _
                & " tb1.TCD=" & If(IsNumeric(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ), gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, "NULL") _
                & " and  " _
                & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " _
                & " tb1.HCD and TCD=tb1.TCD) " _
                & " and  " _
                & " (select G_FPD from 報告マスタ where " _
                & " TCD=tb1.TCD  " _
                & " and  " _
                & " HCD=tb1.HCD)=1" _
                & " and " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            strsql &= " where " _
                & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " _
                & "  and  " _
                & " tb1.TCD=" & If(IsNumeric(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ), gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, "NULL") _
                & "   and  " _
                & " tb1.HCD=" & If(IsNumeric(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ), gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, "NULL") _
                & " and  " _
                & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " _
                & " tb1.HCD and TCD=tb1.TCD) " _
                & " and  " _
                & " (select G_FPD from 報告マスタ where " _
                & " TCD=tb1.TCD  " _
                & " and  " _
                & " HCD=tb1.HCD)=1" _
                & " and " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DGAOS08 = False

        Try
            ' The reader is consumed forward only once, and columns are fetched by the tb1_
            ' aliases set in the select list.
            dr = db.ExecuteSql2(strsql)

            If dr.HasRows = True Then
                ' Loops while Read returns True, so an empty result adds nothing and the method
                ' still returns True.
                Do Until dr.Read <> True

                    Dim wsTUKI As DateTime
                    Dim wsNENDO As DateTime
                    Dim HCDMAえ As String

                    wsTUKI = dr("tb1_TUKI")
                    wsNENDO = dr("tb1_NENDO")

                    HCDMAえ = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    ' When OLDHCD is "0" or empty, the row's own HCD is used for the key and
                    ' keys4; otherwise the old code replaces it, e.g. OLDHCD 5 gives "005".
                    If HCDMAえ = "0" Then
                        HCDMAえ = ""
                    End If

                    Dim HCDMAえATO As String
                    HCDMAえATO = IIf(HCDMAえ <> "", HCDMAえ, dr("tb1_HCD"))

                    '//**************
                    DCNT += 1
                    ' DCNT is incremented before the ReDim Preserve calls, so each array gains one
                    ' slot at index DCNT while entries from earlier rows or earlier calls are
                    ' kept; the arrays must stay the same length for the shared index to line up.
                    ReDim Preserve ary(DCNT)

                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    '//キーサプライ**************
                    str = ""
                    '//6
                    str &= GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    '//1+4
                    str &= GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4)
                    '//4
                    str &= Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    '//3
                    str &= Integer.Parse(HCDMAえATO).ToString("000").ToString
                    '//=17
                    '//**************

                    '//21-71戻り**************
                    str &= "A "
                    ' The record begins with an 11-character key: two characters from position 5
                    ' of GetWareki on the fiscal year, four from GetWarekiYM on the month, the
                    ' two-digit prefecture code and the three-digit insurer code. After "A " come
                    ' the record type "08", a "1" and today's date as yyMMdd, so the same data
                    ' yields different output on different days.
                    str &= "08"
                    str &= "1"
                    str &= Date.Today.ToString("yyMMdd").ToString
                    str &= GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4)
                    ' HCD is compared as text here, so only codes from "001" to "887" get the DIV
                    ' value from 保険者マスタ; codes such as 888 or 999 get one space.
                    str &= IIf(dr("tb1_HCD") >= "001" And dr("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " and " & "HCD" & "=" & dr("tb1_HCD")), " ")
                    ' Blank and zero fields keep the record at fixed width: two 13-space fields,
                    ' one 8-space field, then four 13-character zero fields.
                    str &= "             "
                    str &= "             "
                    str &= "        "
                    str &= "0000000000000"
                    str &= "0000000000000"
                    str &= "0000000000000"
                    str &= "0000000000000"
                    '//**************


                    '//182
                    '//調整額
                    str &=
                        If(wsTUKI.ToString("yyyyMMdd").ToString >= "20000401" And wsTUKI.ToString("yyyyMMdd").ToString < "20021001",
                        IIf(dr("tb1_G0A110") >= 0,
                        "0" & Math.Abs(Decimal.Parse(dr("tb1_G0A110"))).ToString("000000000000").ToString,
                        "-" & Math.Abs(Decimal.Parse(dr("tb1_G0A110"))).ToString("000000000000").ToString),
                       "0000000000000")

                    ' G0A110–G0A112 are written only for months from 2000-04 through 2002-09, and
                    ' G0A113 from 2000-04 on; other months get zeros, and the amount is then not
                    ' parsed. Comparing
                    ' yyyyMMdd strings orders dates correctly because the width is fixed.
                    str &=
                       If(wsTUKI.ToString("yyyyMMdd").ToString >= "20000401" And wsTUKI.ToString("yyyyMMdd").ToString < "20021001",
                        IIf(dr("tb1_G0A111") >= 0,
                        "0" & Math.Abs(Decimal.Parse(dr("tb1_G0A111"))).ToString("000000000000").ToString,
                        "-" & Math.Abs(Decimal.Parse(dr("tb1_G0A111"))).ToString("000000000000").ToString),
                       "0000000000000")

                    ' Each amount field is 13 characters: "0" for zero or positive, "-" for
                    ' negative, then the absolute value in 12 digits, e.g. -1234 becomes
                    ' "-000000001234" and 500 becomes "0000000000500".
                    str &=
                           If(wsTUKI.ToString("yyyyMMdd").ToString >= "20000401" And wsTUKI.ToString("yyyyMMdd").ToString < "20021001",
                            IIf(dr("tb1_G0A112") >= 0,
                            "0" & Math.Abs(Decimal.Parse(dr("tb1_G0A112"))).ToString("000000000000").ToString,
                            "-" & Math.Abs(Decimal.Parse(dr("tb1_G0A112"))).ToString("000000000000").ToString),
                           "0000000000000")

                    '//再審査等調整（減点再審査）
                    str &=
                           If(wsTUKI.ToString("yyyyMMdd").ToString >= "20000401",
                                IIf(dr("tb1_G0A113") >= 0,
                                "0" & Math.Abs(Decimal.Parse(dr("tb1_G0A113"))).ToString("000000000000").ToString,
                                "-" & Math.Abs(Decimal.Parse(dr("tb1_G0A113"))).ToString("000000000000").ToString),
                           "0000000000000")

                    ' Six zero fields sit between the G0A113 and G0A120 amounts; G0A120, unlike
                    ' the others, is written for every month.
                    str &= "0000000000000"
                    str &= "0000000000000"
                    str &= "0000000000000"
                    str &= "0000000000000"
                    str &= "0000000000000"
                    str &= "0000000000000"

                    '//再審査等再審査
                    str &=
                        IIf((dr("tb1_G0A120") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0A120") + 0)).ToString("000000000000").ToString _
                                                          , "-" & Math.Abs(Decimal.Parse(dr("tb1_G0A120") + 0)).ToString("000000000000").ToString)
                    '//**************


                    If IsDBNull(wsTUKI) Then
                        keys1(DCNT) = wsNENDO.ToString("yyyy")
                    Else
                        ' keys1 is the four-digit Gregorian year of the month, e.g. a month in May
                        ' 2001 gives "2001".
                        keys1(DCNT) = wsTUKI.ToString("yyyy") '//年度
                    End If
                    ' Maps HCD 0 to "2A1", 999 to "2A2", 888 to "2A3" and any other code to "2A4",
                    ' comparing the HCD as a number.
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "2A1", _
                                  IIf(dr("tb1_HCD") = 999, "2A2", _
                                  IIf(dr("tb1_HCD") = 888, "2A3", "2A4")))
                    ' Codes are parsed as integers and zero-padded, e.g. TCD "3" becomes "03"; a
                    ' non-numeric code throws and ends the loop through the catch below.
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(HCDMAえATO).ToString("000").ToString

                    ' keys5 carries the same record type "08" that is written into the record.
                    keys5(DCNT) = "08"

                    ' The finished record is stored at the same index as its keys.
                    ary(DCNT) = str

                Loop
            End If

        Catch ex As Exception
            ' The original exception is kept as InnerException and the message gets the method
            ' name; rows added before the failure stay in the arrays.
            Throw New Exception("DGAOS08 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then
                ' The reader is disposed whether the loop finishes or throws.
                dr.Dispose()
            End If
        End Try

        ' Reached only when no exception occurred, including when no rows matched.
        DGAOS08 = True

    End Function
End Class
End Namespace
