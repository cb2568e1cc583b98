' Builds fixed-width "C" records with content code 40 for one prefecture, and optionally one
' insurer, over a range of months. DGCOS40 builds a query joining GETUC05 with GETUC02, GETUC03
' and GETUC04, runs it through db.ExecuteSql2, and turns each row into one record string plus its
' key values. The results are appended to the shared arrays ary and keys1 to keys5 at the index
' held in the shared counter DCNT. ToSqlNumber checks the numeric values spliced into that query.
' DCNT and the arrays persist between calls, so each call extends what earlier calls added rather
' than replacing it.
Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' 40:都道府県別 確定資料 Cレコード
    ''' </summary>
    ''' <param name="g開始年月"></param>
    ''' <param name="g終了年月"></param>
    ''' <param name="gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ"></param>
    ''' <param name="gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ"></param>
    ''' <returns></returns>
    Public Function DGCOS40(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        '定義
        Dim rs40 As System.Data.Odbc.OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim swork As String = ""

        '***** Cレコード *****
        'データ取得

        strSQL = "select "
        ' The tb1_ to tb4_ aliases keep columns distinct by source table, and the record-building
        ' loop reads every field back by these alias names, so renaming one here means renaming it
        ' below too.
        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.G0C597 as tb1_G0C597"
        strSQL += ",tb1.G0C598 as tb1_G0C598"
        strSQL += ",tb1.G0C599 as tb1_G0C599"
        strSQL += ",tb1.G0C600 as tb1_G0C600"

        strSQL += ",tb2.G0C586 as tb2_G0C586"

        strSQL += ",tb3.G0C587 as tb3_G0C587"
        strSQL += ",tb3.G0C588 as tb3_G0C588"
        strSQL += ",tb3.G0C589 as tb3_G0C589"
        strSQL += ",tb3.G0C590 as tb3_G0C590"
        strSQL += ",tb3.G0C591 as tb3_G0C591"
        strSQL += ",tb3.G0C592 as tb3_G0C592"

        strSQL += ",tb4.G0C593 as tb4_G0C593"
        strSQL += ",tb4.G0C594 as tb4_G0C594"
        strSQL += ",tb4.G0C595 as tb4_G0C595"
        strSQL += ",tb4.G0C596 as tb4_G0C596"

        strSQL += " from GETUC05 as tb1 "
        ' Inner joins mean a month yields a row only when all four tables hold a row for the same
        ' TCD, HCD and TUKI.
        strSQL += " inner join GETUC02 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.TUKI =  tb2.TUKI"
        strSQL += " inner join GETUC03 as tb3 on tb1.TCD =  tb3.TCD and tb1.HCD =  tb3.HCD and tb1.TUKI =  tb3.TUKI"
        strSQL += " inner join GETUC04 as tb4 on tb1.TCD =  tb4.TCD and tb1.HCD =  tb4.HCD and tb1.TUKI =  tb4.TUKI"

        ' An empty insurer number selects every insurer in the prefecture, and any other value
        ' narrows the query to that one HCD. Both branches keep only insurers that exist in
        ' 保険者マスタ, whose 報告マスタ G_FPD is 1, and whose HCD is not '901' through '914'.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Month bounds go in as quoted strings with single quotes doubled, while TCD and HCD
            ' go in unquoted after ToSqlNumber has confirmed they contain only digits.
            strSQL += " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" &
                "   and" &
                "   tb1.TCD=" & ToSqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, "gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ") & "" &
                " and" &
                "   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)" &
                "  and" &
                "   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                " and" &
                "  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            strSQL += " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" &
                "   and" &
                "   tb1.TCD=" & ToSqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, "gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ") & "" &
                "   and" &
                "   tb1.HCD=" & ToSqlNumber(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, "gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ") & "" &
                " and" &
                "   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)" &
                "  and" &
                "   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                " and" &
                "  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If

        DGCOS40 = False

        Try

            ' The query has no ORDER BY, so records enter ary in whatever order the database
            ' returns the rows.
            rs40 = db.ExecuteSql2(strSQL)
            If rs40.HasRows Then
                Do While (rs40.Read())

                    Dim d受診年月 As Date = rs40("tb1_TUKI")
                    Dim dNENDO As Date = rs40("tb1_NENDO")

                    Dim wHCD As String
                    ' OLDHCD from 保険者マスタ replaces the current HCD in both the record and keys4
                    ' when it is set. A result of "0" or empty falls back to tb1_HCD, so OLDHCD
                    ' "0" with HCD 45 gives "045" once padded below.
                    wHCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & rs40("tb1_TCD") & " and " & "HCD=" & rs40("tb1_HCD"))
                    If wHCD = "0" Then wHCD = ""
                    If wHCD = "" Then wHCD = rs40("tb1_HCD")

                    'カウント
                    DCNT = DCNT + 1
                    ' DCNT is incremented before resizing, so each record lands at the new top
                    ' index and index 0 is never written here. keys0 is grown in step with the
                    ' other arrays but is not assigned.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    'MakeRecord
                    '「C」
                    swork = ""

                    '年度,請求年月
                    swork &= GetWareki(rs40("tb1_NENDO")).Substring(5, 2)
                    ' The header is, in order: two characters from the era form of NENDO, four
                    ' from the era year-month of TUKI, the two-digit TCD, the three-digit insurer
                    ' number, "C ", "40", "1", and today's date as yyMMdd.
                    swork &= GetWarekiYM(rs40("tb1_TUKI")).Substring(5, 4)
                    '都道府県番号
                    swork &= Integer.Parse(rs40("tb1_TCD")).ToString("00").ToString()
                    'OLDHCD
                    swork &= Integer.Parse(wHCD).ToString("000").ToString()
                    'データ識別者
                    swork &= "C "
                    '内容識別番号
                    swork &= "40"
                    'データNo
                    swork &= "1"
                    '作成年月日
                    swork &= CDate(Date.Today).ToString("yyMMdd").ToString()
                    ' The base-month field depends on the insurer and the visit month. If the
                    ' visit month is on or after the fixed cut-off in the comparison and HCD is 1
                    ' to 299 or 999, HIdukeWA is called with -3 and "M"; otherwise it is called
                    ' with -2. Four characters are then taken from the era form of the result. IIf
                    ' evaluates both arguments, so both calls run for every row.
                    swork &= IIf(CDate(d受診年月).ToString("yyyyMMdd").ToString() >= "20020601" And ((rs40("tb1_HCD") >= 1 And rs40("tb1_HCD") <= 299) Or (rs40("tb1_HCD") = 999)), GetWarekiYM(HIdukeWA(rs40("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(rs40("tb1_TUKI"), -2, "M")).Substring(5, 4))
                    ' An HCD between "001" and "887" takes DIV from 保険者マスタ, and any other HCD,
                    ' such as 888 or 999, gets a single space. IIf still runs the Refer lookup for
                    ' every row.
                    swork &= IIf((rs40("tb1_HCD") >= "001") And (rs40("tb1_HCD") <= "887"), Refer("保険者マスタ", "DIV", "TCD=" & rs40("tb1_TCD") & " and " & "HCD" & "=" & rs40("tb1_HCD")), " ")

                    ' Blank fillers of 13, 13 and 8 spaces, 34 characters in all, fix the
                    ' positions of the amount fields that follow.
                    swork &= "             "

                    swork &= "             "

                    ' Fifteen amount fields follow, G0C586 through G0C600 in ascending order
                    ' whatever their source table. Each is 13 characters: a sign character ("0"
                    ' for zero or positive, "-" for negative), then the absolute value padded to
                    ' 12 digits. For example, -1234 becomes "-000000001234" and 567 becomes
                    ' "0000000000567".
                    swork &= "        "

                    'G0C586
                    swork &= IIf(rs40("tb2_G0C586") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs40("tb2_G0C586") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(rs40("tb2_G0C586") + 0)).ToString("000000000000").ToString())

                    'G0C587
                    swork &= IIf(rs40("tb3_G0C587") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs40("tb3_G0C587") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(rs40("tb3_G0C587") + 0)).ToString("000000000000").ToString())

                    'G0C588
                    swork &= IIf(rs40("tb3_G0C588") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs40("tb3_G0C588") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(rs40("tb3_G0C588") + 0)).ToString("000000000000").ToString())

                    'G0C589
                    swork &= IIf(rs40("tb3_G0C589") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs40("tb3_G0C589") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(rs40("tb3_G0C589") + 0)).ToString("000000000000").ToString())

                    'G0C590
                    swork &= IIf(rs40("tb3_G0C590") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs40("tb3_G0C590") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(rs40("tb3_G0C590") + 0)).ToString("000000000000").ToString())

                    'G0C591
                    swork &= IIf(rs40("tb3_G0C591") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs40("tb3_G0C591") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(rs40("tb3_G0C591") + 0)).ToString("000000000000").ToString())

                    'G0C592
                    swork &= IIf(rs40("tb3_G0C592") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs40("tb3_G0C592") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(rs40("tb3_G0C592") + 0)).ToString("000000000000").ToString())

                    'G0C593
                    swork &= IIf(rs40("tb4_G0C593") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs40("tb4_G0C593") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(rs40("tb4_G0C593") + 0)).ToString("000000000000").ToString())

                    'G0C594
                    swork &= IIf(rs40("tb4_G0C594") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs40("tb4_G0C594") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(rs40("tb4_G0C594") + 0)).ToString("000000000000").ToString())

                    'G0C595
                    swork &= IIf(rs40("tb4_G0C595") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs40("tb4_G0C595") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(rs40("tb4_G0C595") + 0)).ToString("000000000000").ToString())

                    'G0C596
                    swork &= IIf(rs40("tb4_G0C596") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs40("tb4_G0C596") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(rs40("tb4_G0C596") + 0)).ToString("000000000000").ToString())

                    'G0C597
                    swork &= IIf(rs40("tb1_G0C597") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs40("tb1_G0C597") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(rs40("tb1_G0C597") + 0)).ToString("000000000000").ToString())

                    'G0C598
                    swork &= IIf(rs40("tb1_G0C598") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs40("tb1_G0C598") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(rs40("tb1_G0C598") + 0)).ToString("000000000000").ToString())

                    'G0C599
                    swork &= IIf(rs40("tb1_G0C599") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs40("tb1_G0C599") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(rs40("tb1_G0C599") + 0)).ToString("000000000000").ToString())

                    'G0C600
                    swork &= IIf(rs40("tb1_G0C600") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(rs40("tb1_G0C600") + 0)).ToString("000000000000").ToString(), "-" & Math.Abs(Decimal.Parse(rs40("tb1_G0C600") + 0)).ToString("000000000000").ToString())

                    '----------------------

                    'キー項目 年月
                    If IsDBNull(d受診年月) = True Then
                        keys1(DCNT) = dNENDO.ToString("yyyy")
                    Else
                        ' keys1 takes the four-digit year of the visit month read from TUKI, not
                        ' the year held in NENDO.
                        keys1(DCNT) = d受診年月.ToString("yyyy")
                    End If

                    'キー項目 名称区分
                    keys2(DCNT) = IIf(rs40("tb1_HCD") = 0, "2C1", IIf(rs40("tb1_HCD") = 999, "2C2", IIf(rs40("tb1_HCD") = 888, "2C3", "2C4")))

                    'キー項目 都道府県番号（２桁）
                    keys3(DCNT) = Integer.Parse(rs40("tb1_TCD")).ToString("00").ToString()
                    'キー項目 保険者番号（３桁）
                    keys4(DCNT) = Integer.Parse(wHCD).ToString("000").ToString()
                    ' keys5 carries content code 40. keys2 maps HCD 0 to "2C1", 999 to "2C2", 888
                    ' to "2C3" and any other value to "2C4". Together with the padded TCD in keys3
                    ' and the insurer number in keys4, they describe the record stored at index
                    ' DCNT.
                    keys5(DCNT) = "40"

                    ' The record string is stored at the same index as its keys, which keeps ary
                    ' and keys1 to keys5 aligned row by row.
                    ary(DCNT) = swork

                Loop
            End If

        Catch ex As Exception
            '例外が発生した時の処理
            Throw New Exception("DGCOS40 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finishes or throws. The catch above prefixes
            ' the message with DGCOS40 and keeps the original exception as the inner exception.
            If rs40 IsNot Nothing Then rs40.Dispose()
        End Try

        ' Every exception is rethrown, so the only normal return is True, and that includes a
        ' query that found no rows.
        DGCOS40 = True

        Exit Function
    End Function

    ''' <summary>
    ''' Returns the value unchanged only if it is non-null and parses as a decimal under
    ''' NumberStyles.None with the invariant culture. That accepts bare digits only: no sign,
    ''' decimal point, spaces or separators, and not the empty string. Any other input raises
    ''' ArgumentException naming the parameter.
    ''' </summary>
    Private Shared Function ToSqlNumber(ByVal value As String, ByVal paramName As String) As String
        Dim n As Decimal
        If value Is Nothing OrElse Not Decimal.TryParse(value, System.Globalization.NumberStyles.None, System.Globalization.CultureInfo.InvariantCulture, n) Then
            Throw New ArgumentException("数値ではありません: " & paramName, paramName)
        End If
        ' The original text is returned rather than the parsed number, so leading zeros survive
        ' and "013" is inserted as 013.
        Return value
    End Function

End Class
End Namespace
