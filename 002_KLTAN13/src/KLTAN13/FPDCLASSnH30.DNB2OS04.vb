' Reads NENB2 rows for a range of fiscal years and one prefecture code, optionally narrowed to one
' insurer code, and turns each row into a fixed-width text record. Each record is appended to the
' class's shared arrays ary, keys1 to keys5 and keys0, with DCNT counting the entries. The query
' keeps only insurers that exist in 保険者マスタ and whose 報告マスタ N_FPD is 1, and it drops HCD 901
' through 914. For each row, the insurer code is replaced by OLDHCD when 保険者マスタ holds one, and
' amounts N0P046 to N0P059 become signed 13-character fields.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ' データ格納部分()




    Function DNB2OS04(g開始年度 As String, g終了年度 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' The reader is disposed in Finally, so it must start as Nothing for the check there.
        Dim r As OdbcDataReader = Nothing
        Dim sqlstr As String = ""
        Dim rec As String = ""

        ' The column aliases built here are the names the loop reads back through r("tb1_...").
        sqlstr = "select "
        sqlstr += " tb1.NENDO as tb1_NENDO"
        sqlstr += ",tb1.TCD as tb1_TCD"
        sqlstr += ",tb1.HCD as tb1_HCD"
        sqlstr += ",tb1.N0P046 as tb1_N0P046"
        sqlstr += ",tb1.N0P047 as tb1_N0P047"
        sqlstr += ",tb1.N0P048 as tb1_N0P048"
        sqlstr += ",tb1.N0P049 as tb1_N0P049"
        sqlstr += ",tb1.N0P050 as tb1_N0P050"
        sqlstr += ",tb1.N0P051 as tb1_N0P051"
        sqlstr += ",tb1.N0P052 as tb1_N0P052"
        sqlstr += ",tb1.N0P053 as tb1_N0P053"
        sqlstr += ",tb1.N0P054 as tb1_N0P054"
        sqlstr += ",tb1.N0P055 as tb1_N0P055"
        sqlstr += ",tb1.N0P056 as tb1_N0P056"
        sqlstr += ",tb1.N0P057 as tb1_N0P057"
        sqlstr += ",tb1.N0P058 as tb1_N0P058"
        sqlstr += ",tb1.N0P059 as tb1_N0P059"
        sqlstr += ",tb1.TUKI As tb1_TUKI"
        sqlstr += " from NENB2 as tb1 "
        ' An empty insurer code selects every insurer of the prefecture, and any other value adds
        ' an HCD filter. CLng runs before Try, so a non-numeric code throws without the
        ' method-name prefix.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sqlstr += " where " _
        & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" _
        & "   and   tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString _
        & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
        & "  and   (select N_FPD from 報告マスタ where TCD=tb1.TCD" _
        & "   and   HCD=tb1.HCD)=1 " _
        & "and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910'" _
        & " and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"

        Else
            sqlstr += " where " _
        & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" _
        & "   and   tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString _
        & "   and   tb1.HCD=" & CLng(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString _
        & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
        & "  and   (select N_FPD from 報告マスタ where TCD=tb1.TCD" _
        & "   and   HCD=tb1.HCD)=1 " _
        & "and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910'" _
        & " and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If

        Dim KSNGP As Date
        Dim NENDO As Date

        ' Exceptions inside Try are rethrown, so a normal return always reaches the True below.
        DNB2OS04 = False
        Try
            r = db.ExecuteSql2(sqlstr, -1)
            ' KSNGP and NENDO are read from each row, and each record in this call uses its own.
            If r.HasRows Then
                While r.Read ' レコードの取得
                    ' Resetting to the default Date keeps a null TUKI from inheriting the previous
                    ' row's month, and the default value later sends keys1 to NENDO.
                    KSNGP = New Date
                    If IsDBNull(r("tb1_TUKI")) = False Then
                        KSNGP = CDate(r("tb1_TUKI"))
                    End If
                    ' NENDO has no null check, so a null or unconvertible year fails the whole
                    ' call.
                    NENDO = CDate(r("tb1_NENDO"))

                    Dim OLDHCD As String
                    OLDHCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & r("tb1_TCD") & " and " & "HCD=" & r("tb1_HCD"))
                    ' An OLDHCD of "0" counts as no old code, so the current HCD is used.
                    If OLDHCD = "0" Then
                        OLDHCD = ""
                    End If
                    Dim HCD1Str As String
                    ' For example, HCD 123 with OLDHCD 45 writes "045" into both the record and
                    ' keys4.
                    HCD1Str = IIf(OLDHCD <> "", OLDHCD, r("tb1_HCD"))
                    ' DCNT is incremented first, so the new record sits at the new index. All
                    ' seven arrays are resized together to stay parallel.
                    DCNT += 1 ' データ数の更新
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    rec = ""
                    ' Two characters from index 5 of GetWareki's result begin the record.
                    rec += GetWareki(r("tb1_NENDO")).Substring(5, 2)
                    rec += "0000"
                    ' 連番
                    rec += Integer.Parse(r("tb1_TCD")).ToString("00").ToString
                    ' 内部コード
                    rec += Integer.Parse(HCD1Str).ToString("000").ToString
                    rec += "B2"
                    rec += "04"
                    rec += "2"
                    ' The run date, not the data year, goes into the record as yyMMdd.
                    rec += Date.Today.ToString("yyMMdd").ToString
                    rec += "0000"
                    ' HCD 0, 888 and 999 write "0", and any other HCD writes the DIV value from
                    ' 保険者マスタ with at least one digit.
                    rec &= IIf(r("tb1_HCD") = 0 Or r("tb1_HCD") = 888 Or r("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & r("tb1_TCD") & " And " & "HCD" & "=" & r("tb1_HCD")) + 0).ToString("0").ToString)
                    ' Together with the two fields below, this pads 34 blanks before the amounts.
                    rec += Space(13)
                    ' 2017/03追加
                    rec += Space(13)
                    rec += Space(8)
                    ' Each amount takes a sign character ("0" for zero or more, "-" for negative)
                    ' followed by 12 digits of its absolute value. For example, -1234 becomes
                    ' "-000000001234". A value with more than 12 integer digits widens the field
                    ' and shifts every later column.
                    rec &= IIf(r("tb1_N0P046") >= 0, "0" & Math.Abs(Decimal.Parse(r("tb1_N0P046"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(r("tb1_N0P046"))).ToString("000000000000"))
                    rec &= IIf(r("tb1_N0P047") >= 0, "0" & Math.Abs(Decimal.Parse(r("tb1_N0P047"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(r("tb1_N0P047"))).ToString("000000000000"))
                    rec &= IIf(r("tb1_N0P048") >= 0, "0" & Math.Abs(Decimal.Parse(r("tb1_N0P048"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(r("tb1_N0P048"))).ToString("000000000000"))
                    rec &= IIf(r("tb1_N0P049") >= 0, "0" & Math.Abs(Decimal.Parse(r("tb1_N0P049"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(r("tb1_N0P049"))).ToString("000000000000"))
                    rec &= IIf(r("tb1_N0P050") >= 0, "0" & Math.Abs(Decimal.Parse(r("tb1_N0P050"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(r("tb1_N0P050"))).ToString("000000000000"))
                    rec &= IIf(r("tb1_N0P051") >= 0, "0" & Math.Abs(Decimal.Parse(r("tb1_N0P051"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(r("tb1_N0P051"))).ToString("000000000000"))
                    rec &= IIf(r("tb1_N0P052") >= 0, "0" & Math.Abs(Decimal.Parse(r("tb1_N0P052"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(r("tb1_N0P052"))).ToString("000000000000"))
                    rec &= IIf(r("tb1_N0P053") >= 0, "0" & Math.Abs(Decimal.Parse(r("tb1_N0P053"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(r("tb1_N0P053"))).ToString("000000000000"))
                    rec &= IIf(r("tb1_N0P054") >= 0, "0" & Math.Abs(Decimal.Parse(r("tb1_N0P054"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(r("tb1_N0P054"))).ToString("000000000000"))
                    rec &= IIf(r("tb1_N0P055") >= 0, "0" & Math.Abs(Decimal.Parse(r("tb1_N0P055"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(r("tb1_N0P055"))).ToString("000000000000"))
                    ' The yyyyMMdd text compares correctly as a string because it has a fixed
                    ' width. Years before the 20020101 threshold get 13 zeros for N0P056 and
                    ' N0P057.
                    rec &= If(NENDO.ToString("yyyyMMdd") >= "20020101", IIf(r("tb1_N0P056") >= 0, "0" & Math.Abs(Decimal.Parse(r("tb1_N0P056"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(r("tb1_N0P056"))).ToString("000000000000")), "0000000000000")
                    rec &= If(NENDO.ToString("yyyyMMdd") >= "20020101", IIf(r("tb1_N0P057") >= 0, "0" & Math.Abs(Decimal.Parse(r("tb1_N0P057"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(r("tb1_N0P057"))).ToString("000000000000")), "0000000000000")
                    ' N0P058 and N0P059 are filled only from the 20220101 threshold on, and
                    ' earlier years get 13 zeros.
                    rec &= If(NENDO.ToString("yyyyMMdd") >= "20220101", IIf(r("tb1_N0P058") >= 0, "0" & Math.Abs(Decimal.Parse(r("tb1_N0P058"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(r("tb1_N0P058"))).ToString("000000000000")), "0000000000000")
                    rec &= If(NENDO.ToString("yyyyMMdd") >= "20220101", IIf(r("tb1_N0P059") >= 0, "0" & Math.Abs(Decimal.Parse(r("tb1_N0P059"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(r("tb1_N0P059"))).ToString("000000000000")), "0000000000000")
                    ' A final 13-zero field closes the record.
                    rec += "0000000000000"


                    ' Comparing with Nothing tests for the default Date, so keys1 takes its year
                    ' from TUKI when present and from NENDO otherwise.
                    If KSNGP = Nothing Then
                        keys1(DCNT) = NENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = KSNGP.ToString("yyyy")
                    End If

                    ' keys2 and keys5 are constants for every record this method adds.
                    keys2(DCNT) = "222"
                    ' 内部コード
                    keys3(DCNT) = Integer.Parse(r("tb1_TCD")).ToString("00").ToString
                    ' 内部コード
                    keys4(DCNT) = Integer.Parse(HCD1Str).ToString("000").ToString
                    keys5(DCNT) = "04"
                    ' The record is stored at the same index as its keys.
                    ary(DCNT) = rec
                End While
            End If

        Catch ex As Exception
            ' Records added before the failure stay in the arrays and in DCNT, and the inner
            ' exception is kept.
            Throw New Exception("DNB2OS04 " + ex.Message, ex)
        Finally
            If r IsNot Nothing Then
                r.Dispose()
            End If
        End Try

        ' Reached only after every row has been appended.
        DNB2OS04 = True

    End Function


End Class
End Namespace
