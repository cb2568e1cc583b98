' Builds fixed-width "05" count records from GETUC0 for a month range and one prefecture,
' optionally narrowed to one insurer, and appends them to the shared arrays ary and keys1–keys5 at
' the running index DCNT. The query keeps only rows whose insurer is in 保険者マスタ, whose 報告マスタ G_FPD
' is 1, and whose HCD is not 901–914. Each row becomes a header (year, month, prefecture, insurer,
' fixed markers, today's date, period, DIV), then blank filler, then thirteen-character signed
' amounts. Rows from earlier calls stay in the arrays because DCNT only grows. Errors are rethrown
' with the method name in front.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSg

    '容態別　件数のCSVを作成
    '**********************************************************************
    Public Function DGCOS05(g開始年月 As String,
                            g終了年月 As String,
                            gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' The reader is disposed in the Finally block, so it must start as Nothing in case the
        ' query itself fails.
        Dim rs As OdbcDataReader = Nothing
        Dim SqlSt As String = ""
        Dim wStr As String = ""

        'まず、件数を求める
        SqlSt = "select "
        ' Every column gets a tb1_ alias, and the row-reading code below looks values up by these
        ' aliases.
        SqlSt &= " tb1.NENDO as tb1_NENDO"
        SqlSt &= ",tb1.TUKI as tb1_TUKI"
        SqlSt &= ",tb1.TCD as tb1_TCD"
        SqlSt &= ",tb1.HCD as tb1_HCD"
        ' The amount slots in the record keep a fixed order, and columns that are not in this list
        ' are written as zeros further down.
        SqlSt &= ",tb1.G0C061 as tb1_G0C061"
        SqlSt &= ",tb1.G0C062 as tb1_G0C062"
        SqlSt &= ",tb1.G0C063 as tb1_G0C063"
        SqlSt &= ",tb1.G0C064 as tb1_G0C064"
        SqlSt &= ",tb1.G0C066 as tb1_G0C066"
        SqlSt &= ",tb1.G0C068 as tb1_G0C068"
        SqlSt &= ",tb1.G0C069 as tb1_G0C069"
        SqlSt &= ",tb1.G0C071 as tb1_G0C071"
        SqlSt &= ",tb1.G0C073 as tb1_G0C073"
        SqlSt &= ",tb1.G0C074 as tb1_G0C074"
        SqlSt &= ",tb1.G0C075 as tb1_G0C075"

        SqlSt &= " from GETUC0 as tb1 "

        ' An empty insurer code selects every insurer in the prefecture. The month bounds are
        ' quoted with single quotes doubled. The codes pass through Val, so "13" is embedded as 13
        ' and non-numeric text becomes 0.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            '全件出力 という意味（ShoriTukiFrom、ShoriTukiToは等しい）

            '都道府県内保険者すべて
            SqlSt &= " where " _
                    & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") _
                    & "'" _
                    & " and '" _
                    & Replace(g終了年月, "'", "''") _
                    & "' " _
                    & " " _
                    & " and " _
                    & " " _
                    & " tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() & " and " _
                    & " " _
                    & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and " _
                    & " " _
                    & " (select G_FPD from 報告マスタ" _
                    & " where " _
                    & " TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " _
                     & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"

        Else

            '保険者指定 
            SqlSt &= " where " _
                    & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") _
                    & "'" _
                    & " and '" _
                    & Replace(g終了年月, "'", "''") _
                    & "' " _
                    & " " _
                    & " and " _
                    & " " _
                    & " tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() & "   and " _
                    & "  tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() & " and " _
                    & " " _
                    & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and " _
                    & " " _
                    & " (select G_FPD from 報告マスタ" _
                    & " where " _
                    & " TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " _
                     & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If

        DGCOS05 = False

        Try

            ' Runs the assembled SQL through the shared db object and keeps the reader for the row
            ' loop.
            rs = db.ExecuteSql2(SqlSt)

            If rs.HasRows Then

                Do While rs.Read

                    ' Both month columns are converted to Date here, so the formatting below can
                    ' use ToString patterns on them.
                    Dim nouhin_TUKI As Date = rs("tb1_TUKI")
                    Dim nouhin_NENDO As Date = rs("tb1_NENDO")

                    ' OLDHCD is looked up for this prefecture and insurer, and "0" is treated as
                    ' no old code. For example, OLDHCD "123" makes HHHH "123", while "0" falls
                    ' back to the row's HCD.
                    Dim WORKHCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & rs("tb1_TCD") & " and " & "HCD=" & rs("tb1_HCD"))
                    If WORKHCD = "0" Then
                        WORKHCD = ""
                    End If
                    Dim HHHH As String
                    HHHH = IIf(WORKHCD <> "", WORKHCD, rs("tb1_HCD"))

                    '件数カウント 
                    DCNT += 1
                    ' Each array grows by one so the new row can sit at index DCNT after the
                    ' increment. All arrays stay the same length so the indexes line up.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    wStr = ""
                    ' Two characters at offset 5 of GetWareki's text form the year field. Four
                    ' characters from GetWarekiYM form the month field.
                    wStr += GetWareki(rs("tb1_NENDO")).Substring(5, 2) 'データ年度

                    '最後の１２ケタは処理年月日　西暦６けた

                    wStr += GetWarekiYM(CStr(rs("tb1_TUKI"))).Substring(5, 4)
                    ' Prefecture and insurer are zero-padded, e.g. 7 becomes "07" and 12 becomes
                    ' "012". Integer.Parse throws if HHHH is not numeric.
                    wStr += Integer.Parse(rs("tb1_TCD")).ToString("00").ToString()   '都道府県
                    wStr += Integer.Parse(HHHH).ToString("000").ToString()           '保険者番号　変わったヤツは入れ替え
                    ' The fixed markers "C ", "05" and "1" are followed by today's date as six
                    ' digits, year, month and day.
                    wStr += "C "
                    wStr += "05"
                    wStr += "1"
                    wStr += Date.Today.ToString("yyMMdd").ToString()

                    ' The period field is the row month moved back three months when the month is
                    ' on or after the code's 20020601 cutoff and HCD is 1–299 or 999. Otherwise it
                    ' is moved back two. For example, HCD 150 after the cutoff goes back three
                    ' months and HCD 500 goes back two. IIf evaluates both HIdukeWA calls either
                    ' way.
                    wStr &= IIf(nouhin_TUKI.ToString("yyyyMMdd").ToString >= "20020601" And
                                (rs("tb1_HCD") >= 1 And rs("tb1_HCD") <= 299 Or rs("tb1_HCD") = 999),
                                GetWarekiYM(HIdukeWA(rs("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(
                                HIdukeWA(rs("tb1_TUKI"), -2, "M")).Substring(5, 4))
                    ' DIV from 保険者マスタ is written only when HCD falls between "001" and "887".
                    ' Otherwise a single space is written. IIf still runs the Refer lookup in both
                    ' cases.
                    wStr &= IIf(rs("tb1_HCD") >= "001" And rs("tb1_HCD") <= "887",
                                Refer("保険者マスタ",
                                      "DIV",
                                      "TCD=" & rs("tb1_TCD") & " and " _
                                      & "HCD" & "=" & rs("tb1_HCD")),
                                " ")

                    ' Thirty-four spaces of filler come before the amount fields.
                    wStr += "             "
                    wStr += "             "
                    wStr += "        "

                    ' Each amount takes thirteen characters: "0" for zero or positive, or "-" for
                    ' negative, followed by the absolute value padded to twelve digits. For
                    ' example, 42 becomes "0000000000042" and -42 becomes "-000000000042".
                    wStr &= IIf(rs("tb1_G0C061") >= 0,
                                "0" & Math.Abs(Decimal.Parse(rs("tb1_G0C061"))).ToString("000000000000").ToString(),
                                "-" & Math.Abs(Decimal.Parse(rs("tb1_G0C061"))).ToString("000000000000").ToString())
                    wStr &= IIf(rs("tb1_G0C062") >= 0,
                                "0" & Math.Abs(Decimal.Parse(rs("tb1_G0C062"))).ToString("000000000000").ToString(),
                                "-" & Math.Abs(Decimal.Parse(rs("tb1_G0C062"))).ToString("000000000000").ToString())
                    wStr &= IIf(rs("tb1_G0C063") >= 0,
                                "0" & Math.Abs(Decimal.Parse(rs("tb1_G0C063"))).ToString("000000000000").ToString(),
                                "-" & Math.Abs(Decimal.Parse(rs("tb1_G0C063"))).ToString("000000000000").ToString())
                    wStr &= IIf(rs("tb1_G0C064") >= 0,
                                "0" & Math.Abs(Decimal.Parse(rs("tb1_G0C064"))).ToString("000000000000").ToString(),
                                "-" & Math.Abs(Decimal.Parse(rs("tb1_G0C064"))).ToString("000000000000").ToString())
                    ' A thirteen-zero slot holds the position of a column that is not selected,
                    ' keeping later amounts at fixed offsets.
                    wStr += "0000000000000"

                    wStr &= IIf(rs("tb1_G0C066") >= 0,
                                "0" & Math.Abs(Decimal.Parse(rs("tb1_G0C066"))).ToString("000000000000").ToString(),
                                "-" & Math.Abs(Decimal.Parse(rs("tb1_G0C066"))).ToString("000000000000").ToString())
                    wStr += "0000000000000"

                    wStr &= IIf(rs("tb1_G0C068") >= 0,
                                "0" & Math.Abs(Decimal.Parse(rs("tb1_G0C068"))).ToString("000000000000").ToString(),
                                "-" & Math.Abs(Decimal.Parse(rs("tb1_G0C068"))).ToString("000000000000").ToString())
                    wStr &= IIf(rs("tb1_G0C069") >= 0,
                                "0" & Math.Abs(Decimal.Parse(rs("tb1_G0C069"))).ToString("000000000000").ToString(),
                                "-" & Math.Abs(Decimal.Parse(rs("tb1_G0C069"))).ToString("000000000000").ToString())
                    wStr += "0000000000000"

                    wStr &= IIf(rs("tb1_G0C071") >= 0,
                                "0" & Math.Abs(Decimal.Parse(rs("tb1_G0C071"))).ToString("000000000000").ToString(),
                                "-" & Math.Abs(Decimal.Parse(rs("tb1_G0C071"))).ToString("000000000000").ToString())
                    wStr += "0000000000000"

                    wStr &= IIf(rs("tb1_G0C073") >= 0,
                                "0" & Math.Abs(Decimal.Parse(rs("tb1_G0C073"))).ToString("000000000000").ToString(),
                                "-" & Math.Abs(Decimal.Parse(rs("tb1_G0C073"))).ToString("000000000000").ToString())
                    wStr &= IIf(rs("tb1_G0C074") >= 0,
                                "0" & Math.Abs(Decimal.Parse(rs("tb1_G0C074"))).ToString("000000000000").ToString(),
                                "-" & Math.Abs(Decimal.Parse(rs("tb1_G0C074"))).ToString("000000000000").ToString())
                    wStr &= IIf(rs("tb1_G0C075") >= 0,
                                "0" & Math.Abs(Decimal.Parse(rs("tb1_G0C075"))).ToString("000000000000").ToString(),
                                "-" & Math.Abs(Decimal.Parse(rs("tb1_G0C075"))).ToString("000000000000").ToString())


                    If IsDBNull(nouhin_TUKI) Then
                        keys1(DCNT) = nouhin_NENDO.ToString("yyyy")
                    Else
                        ' keys1 gets the four-digit year of the row month.
                        keys1(DCNT) = nouhin_TUKI.ToString("yyyy")
                    End If
                    ' keys2 classifies the insurer code: 0 gives "2C1", 999 gives "2C2", 888 gives
                    ' "2C3", and anything else gives "2C4". It is based on the row's own HCD, not
                    ' the replaced code.
                    keys2(DCNT) = IIf(rs("tb1_HCD") = 0, "2C1",
                                IIf(rs("tb1_HCD") = 999, "2C2",
                                    IIf(rs("tb1_HCD") = 888, "2C3", "2C4")))

                    ' keys3 and keys4 repeat the padded prefecture and the possibly replaced
                    ' insurer code used in the record text.
                    keys3(DCNT) = Integer.Parse(rs("tb1_TCD")).ToString("00").ToString()
                    keys4(DCNT) = Integer.Parse(HHHH).ToString("000").ToString()
                    ' keys5 matches the "05" marker written into the record.
                    keys5(DCNT) = "05"
                    ' The finished record goes into ary at the same index as its keys.
                    ary(DCNT) = wStr

                Loop

            End If


        Catch ex As Exception
            ' Any failure, including a bad Parse or a lookup error, is rethrown with "DGCOS05 " in
            ' front and the original kept as the inner exception.
            Throw New Exception("DGCOS05 " & ex.Message, ex)
        Finally
            ' The reader is released whether the loop finished or threw.
            If rs IsNot Nothing Then rs.Dispose()
        End Try

        ' True is returned once the query has run and every row has been appended. This includes
        ' the case where there are no rows at all.
        DGCOS05 = True
        Exit Function

    End Function


End Class
End Namespace
