' Builds fixed-width "35" detail records for a month range. It joins the monthly tables GETUF03
' and GETUF04 row for row on prefecture, insurer and month, then formats each joined row into one
' text line. DGFOS35 appends each line to the class array ary and its keys to keys1 through keys5,
' growing them together with the shared counter DCNT. Entries therefore pile up across calls, and
' the arrays stay aligned by index. Refer, GetWareki, GetWarekiYM and HIdukeWA supply the lookups
' and date text for each row.
Imports System.Data.Odbc
Imports Common
Imports Microsoft.AspNet.Identity
Imports System.Web

Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Returns False only when the input check fails. Otherwise it returns True after every
    ''' matching row is appended, including when none match. An empty insurer number selects every
    ''' insurer of the prefecture, and the start and end months are compared as text in the BETWEEN
    ''' clause.
    ''' </summary>
    Public Function DGFOS35(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim READER As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim s As String = ""

        '都道府県番号・保険者番号は数値のみ受け付ける
        If Not IsNumeric(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) OrElse (gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <> "" AndAlso Not IsNumeric(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)) Then
            ' The prefecture and insurer numbers are placed into the SQL unquoted, so this check
            ' is what keeps anything but a number out of the statement.
            Return False
        End If

        '**************************************************
        '明細データ３５項目取得
        'tb1:月次レコード１０項目
        'tb2:月次レコード２０項目
        '**************************************************
        strSQL = "select "

        ' Every column alias is prefixed tb1_ or tb2_ so the reader below can fetch each one by a
        ' unique name.
        strSQL = strSQL & " tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.G0F511 as tb1_G0F511"
        strSQL = strSQL & ",tb1.G0F512 as tb1_G0F512"
        strSQL = strSQL & ",tb1.G0F513 as tb1_G0F513"
        strSQL = strSQL & ",tb1.G0F514 as tb1_G0F514"
        strSQL = strSQL & ",tb1.G0F515 as tb1_G0F515"

        strSQL = strSQL & ",tb2.G0F516 as tb2_G0F516"
        strSQL = strSQL & ",tb2.G0F517 as tb2_G0F517"
        strSQL = strSQL & ",tb2.G0F518 as tb2_G0F518"
        strSQL = strSQL & ",tb2.G0F519 as tb2_G0F519"
        strSQL = strSQL & ",tb2.G0F520 as tb2_G0F520"
        strSQL = strSQL & ",tb2.G0F521 as tb2_G0F521"
        strSQL = strSQL & ",tb2.G0F522 as tb2_G0F522"
        strSQL = strSQL & ",tb2.G0F523 as tb2_G0F523"
        strSQL = strSQL & ",tb2.G0F524 as tb2_G0F524"
        strSQL = strSQL & ",tb2.G0F525 as tb2_G0F525"

        strSQL = strSQL & " from GETUF03 as tb1 "
        ' An inner join drops any month that exists in only one of the two tables, so a record is
        ' written only when both halves are present.
        strSQL = strSQL & " inner join GETUF04 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.TUKI =  tb2.TUKI"

        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' The months are quoted and have single quotes doubled, since they are the only inputs
            ' placed inside text literals.
            strSQL = strSQL & " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'  "
            strSQL = strSQL & " and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString
            ' A row passes only if its insurer exists in 保険者マスタ and 報告マスタ marks it with G_FPD = 1.
            ' The scalar subquery expects at most one 報告マスタ row per TCD and HCD.
            strSQL = strSQL & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            strSQL = strSQL & " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD  "
            strSQL = strSQL & " and   HCD=tb1.HCD)=1"
            ' Insurer codes 901 through 914 are excluded in both branches.
            strSQL = strSQL & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            strSQL = strSQL & " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'  "
            strSQL = strSQL & " and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString
            ' Applies the same filters as the branch above, plus an exact insurer match.
            strSQL = strSQL & "   and   tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            strSQL = strSQL & " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD  "
            strSQL = strSQL & " and   HCD=tb1.HCD)=1"
            strSQL = strSQL & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DGFOS35 = False

        Try
            ' ExecuteSql2 returns an open reader, which Finally disposes whether or not the loop
            ' completes.
            READER = db.ExecuteSql2(strSQL)

            'SQL実行の戻り値がTRUE(1)の場合、レコードセットを取得する
            If READER.HasRows = True Then
                'テーブル全体をカーソルループ
                Do Until READER.Read <> True

                    Dim tb1_TUKI As Date = CDate(READER("tb1_TUKI"))
                    Dim tb1_NENDO As Date = CDate(READER("tb1_NENDO"))
                    Dim HCD2 As String

                    '変換前の実開始時の保険者番号を退避しておく。
                    '20211011 23:37追加　追加行まで
                    HCD2 = Refer("保険者マスタ", "OLDHCD", "TCD=" & READER("tb1_TCD") & " and " & "HCD=" & READER("tb1_HCD"))
                    If HCD2 = "0" Then HCD2 = ""
                    Dim fHCD As String = IIf(HCD2 <> "", HCD2, READER("tb1_HCD"))
                    'カウント
                    DCNT = DCNT + 1
                    ' Each array is grown to DCNT with ReDim Preserve, which keeps earlier
                    ' entries, so ary and the key arrays share one index per record.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' The record is built by position, so each field's width matters. It starts
                    ' with 2 characters taken from GetWareki and 4 from GetWarekiYM. Then come the
                    ' 2-digit prefecture and the 3-digit insurer, followed by the literals "F ",
                    ' "35" and mode "1".
                    s = ""

                    s = s & GetWareki(READER("tb1_NENDO")).Substring(5, 2)
                    s = s & GetWarekiYM(READER("tb1_TUKI")).Substring(5, 4)
                    s = s & Integer.Parse(READER("tb1_TCD")).ToString("00").ToString
                    s = s & Integer.Parse(fHCD).ToString("000").ToString
                    s = s & "F "
                    s = s & "35"
                    s = s & "1"                                                                         'Mode

                    ' Today's date as yyMMdd is followed by a month from HIdukeWA. The offset is
                    ' -3 in unit "M" when the month is June 2002 or later, and -2 otherwise; the
                    ' test compares yyyyMMdd text, so 20020601 itself takes -3. Next comes DIV
                    ' from 保険者マスタ for insurer codes 001 to 887, or one space otherwise. IIf
                    ' evaluates both branches, so every lookup in these lines runs for each row.
                    s = s & Date.Today.ToString("yyMMdd").ToString

                    '20211004
                    s = s & IIf(tb1_TUKI.ToString("yyyyMMdd").ToString >= "20020601", GetWarekiYM(HIdukeWA(READER("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(READER("tb1_TUKI"), -2, "M")).Substring(5, 4))

                    '20211004
                    s = s & IIf(READER("tb1_HCD") >= "001" And READER("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & READER("tb1_TCD") & " and " & "HCD" & "=" & READER("tb1_HCD")), " ")

                    ' These three blank runs fill 34 reserved characters before the amounts.
                    s = s & "             "

                    s = s & "             "
                    s = s & "        "

                    ' Each of the 15 amounts, G0F511 through G0F525 in fixed order, takes 13
                    ' characters. The first is a sign: "0" for zero or positive, "-" for negative.
                    ' The absolute value follows, padded to 12 digits. Example: -1234 becomes
                    ' -000000001234, and 500 becomes 0000000000500.
                    s = s & IIf(READER("tb1_G0F511") + 0 >= 0, "0" & (Math.Abs(Decimal.Parse(READER("tb1_G0F511") + 0))).ToString("000000000000").ToString, "-" & (Math.Abs(Decimal.Parse(READER("tb1_G0F511") + 0))).ToString("000000000000").ToString)
                    '給付費
                    s = s & IIf(READER("tb1_G0F512") + 0 >= 0, "0" & (Math.Abs(Decimal.Parse(READER("tb1_G0F512") + 0))).ToString("000000000000").ToString, "-" & (Math.Abs(Decimal.Parse(READER("tb1_G0F512") + 0))).ToString("000000000000").ToString)
                    '調整金額
                    s = s & IIf(READER("tb1_G0F513") + 0 >= 0, "0" & (Math.Abs(Decimal.Parse(READER("tb1_G0F513") + 0))).ToString("000000000000").ToString, "-" & (Math.Abs(Decimal.Parse(READER("tb1_G0F513") + 0))).ToString("000000000000").ToString)
                    '繰入金
                    s = s & IIf(READER("tb1_G0F514") + 0 >= 0, "0" & (Math.Abs(Decimal.Parse(READER("tb1_G0F514") + 0))).ToString("000000000000").ToString, "-" & (Math.Abs(Decimal.Parse(READER("tb1_G0F514") + 0))).ToString("000000000000").ToString)
                    '償還金
                    s = s & IIf(READER("tb1_G0F515") + 0 >= 0, "0" & (Math.Abs(Decimal.Parse(READER("tb1_G0F515") + 0))).ToString("000000000000").ToString, "-" & (Math.Abs(Decimal.Parse(READER("tb1_G0F515") + 0))).ToString("000000000000").ToString)
                    '返納金
                    s = s & IIf(READER("tb2_G0F516") + 0 >= 0, "0" & (Math.Abs(Decimal.Parse(READER("tb2_G0F516") + 0))).ToString("000000000000").ToString, "-" & (Math.Abs(Decimal.Parse(READER("tb2_G0F516") + 0))).ToString("000000000000").ToString)
                    '給食材料費
                    s = s & IIf(READER("tb2_G0F517") + 0 >= 0, "0" & (Math.Abs(Decimal.Parse(READER("tb2_G0F517") + 0))).ToString("000000000000").ToString, "-" & (Math.Abs(Decimal.Parse(READER("tb2_G0F517") + 0))).ToString("000000000000").ToString)
                    '医療の給付費
                    s = s & IIf(READER("tb2_G0F518") + 0 >= 0, "0" & (Math.Abs(Decimal.Parse(READER("tb2_G0F518") + 0))).ToString("000000000000").ToString, "-" & (Math.Abs(Decimal.Parse(READER("tb2_G0F518") + 0))).ToString("000000000000").ToString)
                    '移送費
                    s = s & IIf(READER("tb2_G0F519") + 0 >= 0, "0" & (Math.Abs(Decimal.Parse(READER("tb2_G0F519") + 0))).ToString("000000000000").ToString, "-" & (Math.Abs(Decimal.Parse(READER("tb2_G0F519") + 0))).ToString("000000000000").ToString)
                    '特別療養費
                    s = s & IIf(READER("tb2_G0F520") + 0 >= 0, "0" & (Math.Abs(Decimal.Parse(READER("tb2_G0F520") + 0))).ToString("000000000000").ToString, "-" & (Math.Abs(Decimal.Parse(READER("tb2_G0F520") + 0))).ToString("000000000000").ToString)
                    '葬祭費
                    s = s & IIf(READER("tb2_G0F521") + 0 >= 0, "0" & (Math.Abs(Decimal.Parse(READER("tb2_G0F521") + 0))).ToString("000000000000").ToString, "-" & (Math.Abs(Decimal.Parse(READER("tb2_G0F521") + 0))).ToString("000000000000").ToString)
                    '出産育児一時金（H18.10～）
                    s = s & IIf(READER("tb2_G0F522") + 0 >= 0, "0" & (Math.Abs(Decimal.Parse(READER("tb2_G0F522") + 0))).ToString("000000000000").ToString, "-" & (Math.Abs(Decimal.Parse(READER("tb2_G0F522") + 0))).ToString("000000000000").ToString)
                    '出産費貸付事業貸付金
                    s = s & IIf(READER("tb2_G0F523") + 0 >= 0, "0" & (Math.Abs(Decimal.Parse(READER("tb2_G0F523") + 0))).ToString("000000000000").ToString, "-" & (Math.Abs(Decimal.Parse(READER("tb2_G0F523") + 0))).ToString("000000000000").ToString)
                    '傷病手当金（H20.4～） 
                    s = s & IIf(READER("tb2_G0F524") + 0 >= 0, "0" & (Math.Abs(Decimal.Parse(READER("tb2_G0F524") + 0))).ToString("000000000000").ToString, "-" & (Math.Abs(Decimal.Parse(READER("tb2_G0F524") + 0))).ToString("000000000000").ToString)
                    '出産事業貸付金
                    s = s & IIf(READER("tb2_G0F525") + 0 >= 0, "0" & (Math.Abs(Decimal.Parse(READER("tb2_G0F525") + 0))).ToString("000000000000").ToString, "-" & (Math.Abs(Decimal.Parse(READER("tb2_G0F525") + 0))).ToString("000000000000").ToString)


                    ' keys1 holds the four-digit year of the month.
                    If IsDBNull(tb1_TUKI) Then   '月のキーが空の時
                        keys1(DCNT) = tb1_NENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = tb1_TUKI.ToString("yyyy")
                    End If
                    ' keys2 groups records by the raw insurer code, not the replaced one. A code
                    ' of 0 gives 2F1, 999 gives 2F2, 888 gives 2F3, and any other code gives 2F4.
                    keys2(DCNT) = IIf(READER("tb1_HCD") = 0, "2F1", IIf(READER("tb1_HCD") = 999, "2F2", IIf(READER("tb1_HCD") = 888, "2F3", "2F4")))
                    keys3(DCNT) = Integer.Parse(READER("tb1_TCD")).ToString("00").ToString
                    ' keys3 and keys4 repeat the padded prefecture and insurer fields of the
                    ' record text, and keys5 holds the record type.
                    keys4(DCNT) = Integer.Parse(fHCD).ToString("000").ToString
                    keys5(DCNT) = "35"
                    ' The line is stored after all its keys, at the same DCNT index.
                    ary(DCNT) = s

                Loop

            End If

        Catch ex As Exception
            ' Errors are rethrown with the method name prefixed and the original kept as the inner
            ' exception, so a database or parse failure reaches the caller as an exception rather
            ' than a False return. Entries appended before the failure stay in the arrays.
            Throw New Exception("DGFOS35 " & ex.Message, ex)
        Finally
            If READER IsNot Nothing Then READER.Dispose()
        End Try

        DGFOS35 = True

    End Function

End Class
End Namespace
