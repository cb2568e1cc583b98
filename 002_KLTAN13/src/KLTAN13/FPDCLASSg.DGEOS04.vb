' Reads monthly rows from GETUE0 for one prefecture code and a range of TUKI values, optionally
' narrowed to one insurer code, and turns each row into a fixed-width text record with matching
' sort keys. The query drops rows whose insurer is absent from 保険者マスタ, whose 報告マスタ G_FPD flag is
' not 1, or whose HCD is one of '901' to '914'. Records and keys go into class-level arrays shared
' with the rest of FPDCLASSg at the index given by the shared counter DCNT, so repeated calls add
' to earlier results rather than replacing them. Queries go through db.ExecuteSql2 and per-row
' lookups through Refer.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Returns True whenever it finishes; failures surface as exceptions instead, so a caller never
    ''' sees False from this method.
    ''' </summary>
    Public Function DGEOS04(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                          ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim sqlstr As String = ""
        Dim ret As Boolean
        Dim dr As OdbcDataReader = Nothing

        Dim Buff As String = ""

        sqlstr = "select "
        sqlstr += " tb1.NENDO as tb1_NENDO"
        sqlstr += ",tb1.TUKI as tb1_TUKI"
        sqlstr += ",tb1.TCD as tb1_TCD"
        sqlstr += ",tb1.HCD as tb1_HCD"
        sqlstr += ",tb1.G0E153 as tb1_G0E153"
        sqlstr += ",tb1.G0E046 as tb1_G0E046"
        sqlstr += ",tb1.G0E047 as tb1_G0E047"
        sqlstr += ",tb1.G0E048 as tb1_G0E048"
        sqlstr += ",tb1.G0E049 as tb1_G0E049"
        sqlstr += ",tb1.G0E050 as tb1_G0E050"
        sqlstr += ",tb1.G0E051 as tb1_G0E051"
        sqlstr += ",tb1.G0E052 as tb1_G0E052"
        sqlstr += ",tb1.G0E054 as tb1_G0E054"
        sqlstr += ",tb1.G0E055 as tb1_G0E055"
        sqlstr += ",tb1.G0E056 as tb1_G0E056"
        sqlstr += ",tb1.G0E057 as tb1_G0E057"
        sqlstr += ",tb1.G0E058 as tb1_G0E058"
        sqlstr += ",tb1.G0E060 as tb1_G0E060"

        sqlstr += " from GETUE0 as tb1 "
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' An empty insurer argument selects every insurer in the prefecture; otherwise HCD
            ' must equal the parsed integer. Both TUKI bounds have single quotes doubled before
            ' being quoted. The Int32.Parse calls run before the Try block, so a non-numeric code
            ' raises a FormatException without the DGEOS04 prefix.
            sqlstr += " where " _
& " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'   and   tb1.TCD=" & Int32.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString _
& " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
& " and   (select G_FPD from 報告マスタ where " _
& " TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " _
& "and " _
& " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' " _
& "and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' " _
& "and tb1.HCD<>'913' and tb1.HCD<>'914')"

        Else
            sqlstr += " where " _
& " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'   and   tb1.TCD=" & Int32.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "   and   tb1.HCD=" & Int32.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString _
& " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
& " and   (select G_FPD from 報告マスタ where " _
& " TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " _
& "and " _
& " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' " _
& "and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' " _
& "and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If
        ret = False
        Try
            ' Refer lookups run for each row while this reader is still open.
            dr = db.ExecuteSql2(sqlstr)
            If dr.HasRows Then
                While dr.Read = True
                    Dim g審査年月 As Date = dr("tb1_TUKI")
                    Dim g適用年月 As Date = dr("tb1_NENDO")
                    ' A former code in OLDHCD replaces HCD in the record and in keys4, so the row
                    ' is filed under that code; "0" is treated as having no former code.
                    Dim wHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    If wHCD = "0" Then
                        wHCD = ""
                    End If
                    Dim wHCD1 As String = IIf(wHCD <> "", wHCD, dr("tb1_HCD"))

                    ' DCNT is raised before storing, and each array is resized to DCNT with
                    ' Preserve so records from earlier rows and earlier calls survive.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    Buff = ""

                    ' The record starts with two characters from index 5 of the NENDO era string
                    ' and four from index 5 of the TUKI era year-month string; Substring throws if
                    ' either string is shorter.
                    Buff += GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    Buff += GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4)

                    ' Codes are zero-padded to a fixed width: TCD 7 becomes "07" and HCD 12
                    ' becomes "012".
                    Buff += Int32.Parse(dr("tb1_TCD")).ToString("00").ToString

                    Buff += Int32.Parse(wHCD1).ToString("000").ToString
                    Buff += "E "
                    Buff += "04"
                    Buff += "1"
                    ' Today's date as yyMMdd, so identical data yields different records on
                    ' different days.
                    Buff += Date.Today.ToString("yyMMdd").ToString
                    Buff += GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4)

                    ' HCD is compared as text, so the three-digit codes "001" to "887" get the DIV
                    ' value and others get one space. IIf evaluates both branches, so Refer runs
                    ' for every row.
                    Buff += IIf(dr("tb1_HCD") >= "001" And dr("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " and " & "HCD" & "=" & dr("tb1_HCD")), " ")

                    ' Both dates are compared as yyyyMMdd strings, which sort like dates because
                    ' the width is fixed. NENDO 2001-04-01 with TUKI 2002-09-01 writes the G0E153
                    ' amount; with TUKI 2002-10-01 the field becomes 13 spaces.
                    Dim wdate = (g適用年月.ToString("yyyyMMdd") >= "20000101" And g審査年月.ToString("yyyyMMdd").ToString < "20021001")

                    Buff += IIf(wdate, IIf(dr("tb1_G0E153") >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_G0E153"))).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(dr("tb1_G0E153"))).ToString("000000000000").ToString), "             ")

                    ' Blank runs of 13 and 8 characters keep the amounts that follow at fixed
                    ' positions.
                    Buff += "             "
                    Buff += "        "

                    ' Each amount takes 13 characters: a sign character, "0" for zero or positive
                    ' and "-" for negative, then the absolute value padded to 12 digits. So -1234
                    ' becomes "-000000001234" and 560 becomes "0000000000560"; values over 12
                    ' digits widen the field and shift everything after it.
                    Buff += IIf(dr("tb1_G0E046") >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_G0E046"))).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(dr("tb1_G0E046"))).ToString("000000000000").ToString)
                    Buff += IIf(dr("tb1_G0E047") >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_G0E047"))).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(dr("tb1_G0E047"))).ToString("000000000000").ToString)
                    Buff += IIf(dr("tb1_G0E048") >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_G0E048"))).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(dr("tb1_G0E048"))).ToString("000000000000").ToString)
                    Buff += IIf(dr("tb1_G0E049") >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_G0E049"))).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(dr("tb1_G0E049"))).ToString("000000000000").ToString)
                    Buff += IIf(dr("tb1_G0E050") >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_G0E050"))).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(dr("tb1_G0E050"))).ToString("000000000000").ToString)
                    Buff += IIf(dr("tb1_G0E051") >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_G0E051"))).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(dr("tb1_G0E051"))).ToString("000000000000").ToString)
                    Buff += IIf(dr("tb1_G0E052") >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_G0E052"))).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(dr("tb1_G0E052"))).ToString("000000000000").ToString)
                    ' A zero-filled 13-character field with no selected column keeps later amounts
                    ' aligned; the same is done before G0E060.
                    Buff += "0000000000000"
                    Buff += IIf(dr("tb1_G0E054") >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_G0E054"))).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(dr("tb1_G0E054"))).ToString("000000000000").ToString)
                    Buff += IIf(dr("tb1_G0E055") >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_G0E055"))).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(dr("tb1_G0E055"))).ToString("000000000000").ToString)
                    Buff += IIf(dr("tb1_G0E056") >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_G0E056"))).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(dr("tb1_G0E056"))).ToString("000000000000").ToString)
                    Buff += IIf(dr("tb1_G0E057") >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_G0E057"))).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(dr("tb1_G0E057"))).ToString("000000000000").ToString)
                    Buff += IIf(dr("tb1_G0E058") >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_G0E058"))).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(dr("tb1_G0E058"))).ToString("000000000000").ToString)
                    Buff += "0000000000000"
                    Buff += IIf(dr("tb1_G0E060") >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_G0E060"))).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(dr("tb1_G0E060"))).ToString("000000000000").ToString)

                    If IsDBNull(g審査年月) Then
                        keys1(DCNT) = g適用年月.ToString("yyyy")
                    Else
                        keys1(DCNT) = g審査年月.ToString("yyyy")
                    End If

                    ' keys2 joins a period prefix and an insurer-group suffix. The prefix is "1"
                    ' when TUKI falls in April or May and its year differs from NENDO's year,
                    ' otherwise "2"; the suffix is E1 for HCD 0, E2 for 999, E3 for 888 and E4 for
                    ' any other code. NENDO 2019 with TUKI 2020-05 and HCD 888 gives "1E3"; the
                    ' same row with TUKI 2020-06 gives "2E3".
                    keys2(DCNT) = IIf((g審査年月.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or g審査年月.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And
                                                       g適用年月.ToString("yyyyMMdd").ToString.Substring(0, 4) <> g審査年月.ToString("yyyyMMdd").ToString.Substring(0, 4),
                                                       IIf(dr("tb1_HCD") = 0, "1E1", IIf(dr("tb1_HCD") = 999, "1E2", IIf(dr("tb1_HCD") = 888, "1E3", "1E4"))),
                                                       IIf(dr("tb1_HCD") = 0, "2E1", IIf(dr("tb1_HCD") = 999, "2E2", IIf(dr("tb1_HCD") = 888, "2E3", "2E4"))))
                    keys3(DCNT) = Int32.Parse(dr("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Int32.Parse(wHCD1).ToString("000").ToString
                    keys5(DCNT) = "04"
                    ' The record shares index DCNT with its keys, so all arrays must stay in step.
                    ary(DCNT) = Buff
                End While
            End If

        Catch ex As Exception
            ' The message gets the method name as prefix and the original exception is kept as the
            ' inner one; rows stored before the failure remain in the arrays and in DCNT.
            Throw New Exception("DGEOS04 " + ex.Message, ex)
        Finally
            If dr IsNot Nothing Then
                ' Disposing here closes the reader on every exit path, including after an
                ' exception.
                dr.Dispose()
            End If

        End Try
        Return True
    End Function
End Class
End Namespace
