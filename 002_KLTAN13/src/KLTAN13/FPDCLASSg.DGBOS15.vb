' Reads monthly figures for one prefecture code, and optionally one insurer code, and turns each
' matching row into a fixed-width text record of kind "15". Each record goes into the shared ary
' array, with sort keys in keys1 to keys5 at the same index. The shared counter DCNT is advanced
' once per row, so repeated calls keep appending after earlier results. The query joins GETUB0 to
' GETUB02 on all four key columns, so a month present in only one table produces no record.
Option Strict Off

Namespace KLTAN13
Partial Public Class FPDCLASSg


    'B15
    Public Function DGBOS15(ByVal g開始年月 As String,
                            ByVal g終了年月 As String,
                            ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                            ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim SQL As String = ""

        ' Accumulates the record text for the current row; it is cleared before each row is built.
        Dim WK As String = ""

        SQL = "select "
        SQL &= " tb1.NENDO as tb1_NENDO"
        SQL &= ",tb1.TUKI as tb1_TUKI"
        SQL &= ",tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"

        SQL &= ",tb1.G0B211 as tb1_G0B211"
        SQL &= ",tb1.G0B212 as tb1_G0B212"
        SQL &= ",tb1.G0B213 as tb1_G0B213"
        SQL &= ",tb1.G0B214 as tb1_G0B214"
        SQL &= ",tb1.G0B215 as tb1_G0B215"
        SQL &= ",tb1.G0B216 as tb1_G0B216"
        SQL &= ",tb1.G0B217 as tb1_G0B217"
        SQL &= ",tb1.G0B218 as tb1_G0B218"

        SQL &= ",tb1.G0B219 as tb1_G0B219"

        SQL &= ",tb2.G0B220 as tb2_G0B220"
        SQL &= ",tb2.G0B221 as tb2_G0B221"
        SQL &= ",tb2.G0B222 as tb2_G0B222"
        SQL &= ",tb2.G0B223 as tb2_G0B223"
        SQL &= ",tb2.G0B224 as tb2_G0B224"
        SQL &= ",tb2.G0B225 as tb2_G0B225"
        SQL &= " from GETUB0 as tb1 "
        SQL &= " inner join GETUB02 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.NENDO =  tb2.NENDO and tb1.TUKI =  tb2.TUKI"

        ' The two branches differ only in the extra HCD filter when an insurer code is given. Both
        ' keep rows whose insurer exists in 保険者マスタ and whose 報告マスタ row has G_FPD = 1. Both drop
        ' insurer codes 901 to 914 and NENDO values before 2008/01/01.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Month bounds go in as quoted literals with single quotes doubled, while TCD and HCD
            ' go in unquoted after passing the digits-only check.
            SQL &= " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" _
            & "   and   tb1.TCD=" & DGBOS15DigitsOnly(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString) _
            & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
            & " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD  " _
            & " and   HCD=tb1.HCD)=1" _
            & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905'" _
            & " and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910'" _
            & " and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')  " _
            & " and tb1.NENDO >= '" & "2008/01/01" & "'"
        Else
            SQL &= " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" _
            & "   and   tb1.TCD=" & DGBOS15DigitsOnly(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString) _
            & "   and   tb1.HCD=" & DGBOS15DigitsOnly(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString) _
            & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
            & " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD  " _
            & " and   HCD=tb1.HCD)=1" _
            & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905'" _
            & " and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910'" _
            & " and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')  " _
            & " and tb1.NENDO >= '" & "2008/01/01" & "'"
        End If

        ' The function returns True whenever it finishes; failures reach the caller only as the
        ' wrapped exception thrown below.
        DGBOS15 = False
        Try
            dr = db.ExecuteSql2(SQL)
            If dr.HasRows = True Then
                ' Reads until Read returns False, so every row of the result set becomes one
                ' record.
                Do Until dr.Read <> True
                    Dim wbUkeireTsuki As Date = dr("tb1_TUKI")
                    Dim wbUkeireNendo As Date = dr("tb1_NENDO")

                    ' A stored old insurer code of "0" counts as none. When there is none, the
                    ' record and keys4 fall back to the row's own HCD.
                    Dim w旧保険者コード As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    If w旧保険者コード = "0" Then
                        w旧保険者コード = ""
                    End If
                    Dim wHCD As String = IIf(w旧保険者コード <> "", w旧保険者コード, dr("tb1_HCD"))

                    ' DCNT is incremented before use, so the new slot is index DCNT. All arrays
                    ' are resized together to keep their indexes aligned.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    WK = ""
                    ' The record starts with two characters from offset 5 of GetWareki(NENDO) and
                    ' four from offset 5 of GetWarekiYM(TUKI). These are followed by the 2-digit
                    ' prefecture code and the 3-digit insurer code.
                    WK &= GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    WK &= GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4)
                    WK &= Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    WK &= Integer.Parse(wHCD).ToString("000").ToString

                    WK &= "B "       'ファイル
                    WK &= "15"       'DC
                    WK &= "1"        'レコード
                    ' Embeds the run date as yyMMdd, so output from the same data changes from day
                    ' to day.
                    WK &= Date.Today.ToString("yyMMdd").ToString
                    WK &= GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4)
                    ' The comparison is on strings, so only HCD values from "001" through "887"
                    ' get the DIV value from 保険者マスタ; others get one space. IIf evaluates both
                    ' branches, so the lookup runs for every row.
                    WK &= IIf(dr("tb1_HCD") >= "001" And dr("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " and " & "HCD" & "=" & dr("tb1_HCD")), " ")
                    ' Fixed blank filler of 13, 13 and 8 characters, 34 in total, keeps the amount
                    ' fields at fixed offsets.
                    WK &= "             "           'ダミー
                    WK &= "             "           'ダミー
                    WK &= "        "                'ダミー
                    ' Each amount takes 13 characters: a sign character, "0" or "-", then the
                    ' absolute value padded to 12 digits. For example, -1234 becomes
                    ' "-000000001234" and 1234 becomes "0000000001234". Nine amounts come from
                    ' GETUB0, G0B211 to G0B219, and six from GETUB02, G0B220 to G0B225.
                    WK &= IIf(dr("tb1_G0B211") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B211") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B211") + 0)).ToString("000000000000").ToString)
                    WK &= IIf(dr("tb1_G0B212") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B212") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B212") + 0)).ToString("000000000000").ToString)
                    WK &= IIf(dr("tb1_G0B213") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B213") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B213") + 0)).ToString("000000000000").ToString)
                    WK &= IIf(dr("tb1_G0B214") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B214") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B214") + 0)).ToString("000000000000").ToString)
                    WK &= IIf(dr("tb1_G0B215") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B215") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B215") + 0)).ToString("000000000000").ToString)
                    WK &= IIf(dr("tb1_G0B216") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B216") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B216") + 0)).ToString("000000000000").ToString)
                    WK &= IIf(dr("tb1_G0B217") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B217") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B217") + 0)).ToString("000000000000").ToString)
                    WK &= IIf(dr("tb1_G0B218") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B218") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B218") + 0)).ToString("000000000000").ToString)

                    WK &= IIf(dr("tb1_G0B219") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_G0B219") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb1_G0B219") + 0)).ToString("000000000000").ToString)

                    WK &= IIf(dr("tb2_G0B220") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb2_G0B220") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb2_G0B220") + 0)).ToString("000000000000").ToString)
                    WK &= IIf(dr("tb2_G0B221") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb2_G0B221") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb2_G0B221") + 0)).ToString("000000000000").ToString)
                    WK &= IIf(dr("tb2_G0B222") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb2_G0B222") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb2_G0B222") + 0)).ToString("000000000000").ToString)
                    WK &= IIf(dr("tb2_G0B223") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb2_G0B223") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb2_G0B223") + 0)).ToString("000000000000").ToString)
                    WK &= IIf(dr("tb2_G0B224") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb2_G0B224") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb2_G0B224") + 0)).ToString("000000000000").ToString)
                    WK &= IIf(dr("tb2_G0B225") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb2_G0B225") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dr("tb2_G0B225") + 0)).ToString("000000000000").ToString)
                    If IsDBNull(wbUkeireTsuki) = True Then
                        ' keys1 holds the four-digit year used as the first sort key.
                        keys1(DCNT) = wbUkeireNendo.ToString("yyyy")      '年度
                    Else
                        keys1(DCNT) = wbUkeireTsuki.ToString("yyyy")      '年度
                    End If
                    ' The prefix is "1" when TUKI falls in April or May and its year differs from
                    ' NENDO's year, otherwise "2". The suffix is B1 for HCD 0, B2 for 999, B3 for
                    ' 888 and B4 for any other code. For example, NENDO 2019/04/01 with TUKI
                    ' 2020/05 and HCD 888 gives "1B3".
                    keys2(DCNT) = IIf((wbUkeireTsuki.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or wbUkeireTsuki.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And wbUkeireNendo.ToString("yyyyMMdd").ToString.Substring(0, 4) <> wbUkeireTsuki.ToString("yyyyMMdd").ToString.Substring(0, 4),
                          IIf(dr("tb1_HCD") = 0, "1B1", IIf(dr("tb1_HCD") = 999, "1B2", IIf(dr("tb1_HCD") = 888, "1B3", "1B4"))),
                          IIf(dr("tb1_HCD") = 0, "2B1", IIf(dr("tb1_HCD") = 999, "2B2", IIf(dr("tb1_HCD") = 888, "2B3", "2B4"))))
                    ' keys3 and keys4 repeat the padded prefecture and insurer codes written into
                    ' the record, so sorting by them matches the record content.
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(wHCD).ToString("000").ToString
                    keys5(DCNT) = "15"
                    ary(DCNT) = WK

                Loop
            End If

        Catch ex As Exception
            ' Prefixes the method name to the message and keeps the original exception as the
            ' inner exception.
            Throw New Exception("DGBOS15 " & ex.Message, ex)
        Finally
            ' The null check covers a failure before ExecuteSql2 returned a reader.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Guards values that are concatenated unquoted into the SQL text. It throws ArgumentException
    ''' for Nothing, blank input or any character outside 0 to 9.
    ''' </summary>
    Private Shared Function DGBOS15DigitsOnly(ByVal value As String) As String
        Dim trimmed As String = If(value, "").Trim()
        If trimmed.Length = 0 Then
            Throw New ArgumentException("numeric code expected: " & value)
        End If
        For Each c As Char In trimmed
            If c < "0"c OrElse c > "9"c Then
                Throw New ArgumentException("numeric code expected: " & value)
            End If
        Next
        ' Only the trimmed text is checked; the original string is returned unchanged, so
        ' surrounding spaces reach the SQL as given.
        Return value
    End Function

End Class
End Namespace
