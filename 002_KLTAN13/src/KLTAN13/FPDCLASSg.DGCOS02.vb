' Builds fixed-width text records from the monthly totals in GETUC0 for one prefecture number, and
' optionally one insurer number, over a range of provision months. A SQL string is assembled with
' its inputs passed through the two literal helpers, then each reader row becomes one record. Each
' record holds a header, date fields and a run of signed thirteen-character count fields. Each
' record and its grouping keys are appended to the shared arrays at index DCNT. Each call adds to
' those arrays, so the caller owns their starting size and the DCNT counter.
Imports System.Data.Odbc
Imports System.Security.AccessControl

Namespace KLTAN13
Partial Public Class FPDCLASSg    'CLASS

    ''' <summary>
    ''' The two month strings are compared as text against TUKI with BETWEEN, so they must use the
    ''' column's format. The number inputs are parsed while the SQL is built, before the Try, so a
    ''' non-numeric prefecture or insurer number raises its parse exception unwrapped.
    ''' </summary>
    Public Function DGCOS02(ByVal g開始年月 As String,
                            ByVal g終了年月 As String,
                            ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                            ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean 'GCOS02作成 

        ' Only the reader needs cleanup, which the Finally block does even when formatting fails
        ' partway.
        Dim dt As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim Buf As String = ""

        ' Every selected column gets a tb1_ alias, and the row loop reads fields only by those
        ' aliases, so an alias change must be made in both places.
        sql = "select "
        sql += " tb1.NENDO as tb1_NENDO"
        sql += ",tb1.TUKI as tb1_TUKI"
        sql += ",tb1.TCD as tb1_TCD"
        sql += ",tb1.HCD as tb1_HCD"
        sql += ",tb1.G0C016 as tb1_G0C016"
        sql += ",tb1.G0C017 as tb1_G0C017"
        sql += ",tb1.G0C018 as tb1_G0C018"
        sql += ",tb1.G0C019 as tb1_G0C019"
        sql += ",tb1.G0C020 as tb1_G0C020"
        sql += ",tb1.G0C021 as tb1_G0C021"
        sql += ",tb1.G0C022 as tb1_G0C022"
        sql += ",tb1.G0C023 as tb1_G0C023"
        sql += ",tb1.G0C024 as tb1_G0C024"
        sql += ",tb1.G0C025 as tb1_G0C025"
        sql += ",tb1.G0C026 as tb1_G0C026"
        sql += ",tb1.G0C027 as tb1_G0C027"
        sql += ",tb1.G0C028 as tb1_G0C028"
        sql += ",tb1.G0C029 as tb1_G0C029"
        sql += ",tb1.G0C030 as tb1_G0C030"
        sql += " from GETUC0 as tb1 "

        ' An empty insurer number selects all insurers of the prefecture. Both branches also
        ' require a matching row in the insurer master, a report-master G_FPD of 1, and an insurer
        ' code outside 901 to 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql = sql & " where " &
                " tb1.TUKI between '" & DGCOS02SqlTextLiteral(g開始年月) & "' and '" & DGCOS02SqlTextLiteral(g終了年月) & "'   and " &
                "  tb1.TCD=" & DGCOS02SqlNumberLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " and " & _
                "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " & _
                " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            sql = sql & " where " &
                " tb1.TUKI between '" & DGCOS02SqlTextLiteral(g開始年月) & "' and '" & DGCOS02SqlTextLiteral(g終了年月) & "'   and " &
                "  tb1.TCD=" & DGCOS02SqlNumberLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & "   and " &
                "  tb1.HCD=" & DGCOS02SqlNumberLiteral(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and " & _
                "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " & _
                " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DGCOS02 = False

        Try '0219
            dt = db.ExecuteSql2(sql) '0219

            ' With no rows nothing is appended and the method still returns True.
            If dt.HasRows Then
                While dt.Read
                    ' NENDO and TUKI are converted straight to DateTime, so a NULL or non-date
                    ' value ends the call through the Catch.
                    Dim a提供年月 As DateTime = dt("tb1_TUKI")
                    Dim a年度 As DateTime = dt("tb1_NENDO")

                    ' An OLDHCD of "0" counts as none. Otherwise the old code replaces tb1_HCD as
                    ' the insurer number in the header and key 4. For example, OLDHCD "0" with HCD
                    ' 12 gives "012", while OLDHCD "345" gives "345".
                    Dim a保険者OLDHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dt("tb1_TCD") & " and " & "HCD=" & dt("tb1_HCD"))
                    If a保険者OLDHCD = "0" Then a保険者OLDHCD = ""

                    Dim a保険者番号 As String
                    a保険者番号 = IIf(a保険者OLDHCD <> "", a保険者OLDHCD, dt("tb1_HCD"))

                    ' The counter is raised before the arrays are resized, so after ReDim Preserve
                    ' the upper bound equals DCNT and the new slot exists while earlier entries
                    ' are kept.
                    DCNT += 1

                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' The header is two characters of the era year, four of the era year-month,
                    ' and the two-digit prefecture number. Then come the three-digit insurer
                    ' number, "C " and the style number "02".
                    Buf = ""
                    '０２-1-02レセプト共通－１－000２総件数情報
                    Buf = Buf & GetWareki(dt("tb1_NENDO")).Substring(5, 2)
                    Buf = Buf & GetWarekiYM(dt("tb1_TUKI")).Substring(5, 4)
                    Buf = Buf & Integer.Parse(dt("tb1_TCD")).ToString("00").ToString
                    ' Integer.Parse throws if the chosen insurer number is not numeric. For
                    ' example, "7" becomes "007".
                    Buf = Buf & Integer.Parse(a保険者番号).ToString("000").ToString
                    Buf = Buf & "C "     '半角ブランク
                    Buf = Buf & "02"    '様式番号

                    '１レセプト共通－１－000２総件数情報
                    Buf = Buf & "1"    'レセ数
                    ' The creation date takes six digits from today. The next field is the
                    ' provision month moved back three months when that month text is at least
                    ' 20020601 and HCD is 1 to 299 or 999, and back two months otherwise. IIf
                    ' evaluates both branches, so both date shifts always run.
                    Buf = Buf & Date.Today.ToString("yyMMdd").ToString
                    '　　（７）　　件数（請求） ４６～５７
                    '(1)21～27,31～37
                    Buf = Buf & IIf(a提供年月.ToString("yyyyMMdd").ToString >= "20020601" And ((dt("tb1_HCD") >= 1 And dt("tb1_HCD") <= 299) Or dt("tb1_HCD") = 999), GetWarekiYM(HIdukeWA(dt("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(dt("tb1_TUKI"), -2, "M")).Substring(5, 4))

                    '３レセプト共通－１－000３請求情報
                    Buf = Buf & IIf(dt("tb1_HCD") >= "001" And dt("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & dt("tb1_TCD") & " and " & "HCD" & "=" & dt("tb1_HCD")), " ")     '395
                    ' These blank runs keep the later fields at their fixed character positions,
                    ' so their lengths must not change.
                    Buf = Buf & "             "
                    '１件数（請求）－１－003３件数（請求）
                    Buf = Buf & "             "
                    ' Each count is written as a sign character, "0" for zero or positive and "-"
                    ' for negative, followed by the twelve-digit absolute value. For example, 45
                    ' gives "0000000000045" and -45 gives "-000000000045". For G0C025 to G0C028
                    ' and G0C030, a provision month of exactly 20080601 with HCD 1 to 299 or 999
                    ' gives thirteen zeros instead. Decimal.Parse still runs, because IIf
                    ' evaluates both arms.
                    Buf = Buf & "        "      '440-453
                    '　　（１）　　件数（請求）   数量      ５８～７０
                    '(1)21～29,62,64
                    '　　（１）　　件数（請求）   点数      ７１～８３
                    '(1)21～29,72,74

                    'G0C016(PD1_COM2_LCNT2)
                    Buf = Buf & IIf(dt("tb1_G0C016") >= 0, "0" & Math.Abs(Decimal.Parse(dt("tb1_G0C016"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dt("tb1_G0C016"))).ToString("000000000000").ToString)
                    'G0C017(PD1_COM2_LCNT3)
                    Buf = Buf & IIf(dt("tb1_G0C017") >= 0, "0" & Math.Abs(Decimal.Parse(dt("tb1_G0C017"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dt("tb1_G0C017"))).ToString("000000000000").ToString)
                    'G0C018(PD1_COM2_LCNT4)
                    Buf = Buf & IIf(dt("tb1_G0C018") >= 0, "0" & Math.Abs(Decimal.Parse(dt("tb1_G0C018"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dt("tb1_G0C018"))).ToString("000000000000").ToString)
                    'G0C019(PD1_COM2_LCNT5)
                    Buf = Buf & IIf(dt("tb1_G0C019") >= 0, "0" & Math.Abs(Decimal.Parse(dt("tb1_G0C019"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dt("tb1_G0C019"))).ToString("000000000000").ToString)
                    'G0C020(PD1_COM2_LCNT6)
                    Buf = Buf & IIf(dt("tb1_G0C020") >= 0, "0" & Math.Abs(Decimal.Parse(dt("tb1_G0C020"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dt("tb1_G0C020"))).ToString("000000000000").ToString)
                    'G0C021(PD1_COM2_LCNT7)
                    Buf = Buf & IIf(dt("tb1_G0C021") >= 0, "0" & Math.Abs(Decimal.Parse(dt("tb1_G0C021"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dt("tb1_G0C021"))).ToString("000000000000").ToString)
                    'G0C022(PD1_COM2_LCNT8)
                    Buf = Buf & IIf(dt("tb1_G0C022") >= 0, "0" & Math.Abs(Decimal.Parse(dt("tb1_G0C022"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dt("tb1_G0C022"))).ToString("000000000000").ToString)
                    'G0C023(PD1_COM2_LCNT9)
                    Buf = Buf & IIf(dt("tb1_G0C023") >= 0, "0" & Math.Abs(Decimal.Parse(dt("tb1_G0C023"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dt("tb1_G0C023"))).ToString("000000000000").ToString)
                    'G0C024(PD1_COM2_LCNT10)
                    Buf = Buf & IIf(dt("tb1_G0C024") >= 0, "0" & Math.Abs(Decimal.Parse(dt("tb1_G0C024"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dt("tb1_G0C024"))).ToString("000000000000").ToString)

                    'G0C025(PD1_COM2_PNT2)    　　（１）件数（請求）  点数   … 9AH-1 ２０２２年６月分～　「71～83」，「166～178」
                    Buf = Buf &
                        IIf(a提供年月.ToString("yyyyMMdd").ToString = "20080601" And
                                    ((dt("tb1_HCD") >= 1 And dt("tb1_HCD") <= 299) Or dt("tb1_HCD") = 999),
                            "0000000000000",
                            IIf(dt("tb1_G0C025") >= 0,
                                "0" & Math.Abs(Decimal.Parse(dt("tb1_G0C025"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dt("tb1_G0C025"))).ToString("000000000000").ToString))

                    'G0C026(PD1_COM2_PNT3)    　　（１）件数（請求）  点数   … 9AH-1 ２０２２年６月分～　「71～83」，「166～178」
                    Buf = Buf &
                        IIf(a提供年月.ToString("yyyyMMdd").ToString = "20080601" And
                                    ((dt("tb1_HCD") >= 1 And dt("tb1_HCD") <= 299) Or dt("tb1_HCD") = 999),
                            "0000000000000",
                            IIf(dt("tb1_G0C026") >= 0,
                                "0" & Math.Abs(Decimal.Parse(dt("tb1_G0C026"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dt("tb1_G0C026"))).ToString("000000000000").ToString))

                    'G0C027(PD1_COM2_PNT4)    　　（１）件数（請求）  点数   … 9AH-1 ２０２２年６月分～　「71～83」，「166～178」
                    Buf = Buf &
                        IIf(a提供年月.ToString("yyyyMMdd").ToString = "20080601" And
                                    ((dt("tb1_HCD") >= 1 And dt("tb1_HCD") <= 299) Or dt("tb1_HCD") = 999),
                            "0000000000000",
                            IIf(dt("tb1_G0C027") >= 0,
                                "0" & Math.Abs(Decimal.Parse(dt("tb1_G0C027"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dt("tb1_G0C027"))).ToString("000000000000").ToString))

                    'G0C028(PD1_COM2_PNT5)    　　（１）件数（請求）  点数   … 9AH-1 ２０２２年６月分～　「71～83」，「166～178」
                    Buf = Buf &
                        IIf(a提供年月.ToString("yyyyMMdd").ToString = "20080601" And
                                    ((dt("tb1_HCD") >= 1 And dt("tb1_HCD") <= 299) Or dt("tb1_HCD") = 999),
                            "0000000000000",
                            IIf(dt("tb1_G0C028") >= 0,
                                "0" & Math.Abs(Decimal.Parse(dt("tb1_G0C028"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dt("tb1_G0C028"))).ToString("000000000000").ToString))

                    'G0C029(PD1_COM2_PNT6)    　　（１）件数（請求）  数量（金額）
                    Buf = Buf & IIf(dt("tb1_G0C029") >= 0, "0" & Math.Abs(Decimal.Parse(dt("tb1_G0C029"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dt("tb1_G0C029"))).ToString("000000000000").ToString)

                    'G0C030(PD1_COM2_PNT7)    　　（１）件数（請求）  内服・調剤   … 9AH-1 ２０２２年６月分～　「71～83」，「166～178」
                    Buf = Buf &
                        IIf(a提供年月.ToString("yyyyMMdd").ToString = "20080601" And
                                    ((dt("tb1_HCD") >= 1 And dt("tb1_HCD") <= 299) Or dt("tb1_HCD") = 999),
                            "0000000000000",
                            IIf(dt("tb1_G0C030") >= 0,
                                "0" & Math.Abs(Decimal.Parse(dt("tb1_G0C030"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(dt("tb1_G0C030"))).ToString("000000000000").ToString))

                    ' Key 1 is the four-digit year of the provision month. The next key maps HCD 0
                    ' to 2C1, 999 to 2C2, 888 to 2C3 and any other code to 2C4.
                    keys1(DCNT) = If(IsDBNull(a提供年月), a年度.ToString("yyyy"), a提供年月.ToString("yyyy"))
                    'tb1_HCD
                    keys2(DCNT) = IIf(dt("tb1_HCD") = 0, "2C1", IIf(dt("tb1_HCD") = 999, "2C2", IIf(dt("tb1_HCD") = 888, "2C3", "2C4")))
                    ' The prefecture and insurer keys use the same padding as the header, so keys
                    ' and record text agree.
                    keys3(DCNT) = Integer.Parse(dt("tb1_TCD")).ToString("00").ToString   '都道府県番号
                    keys4(DCNT) = Integer.Parse(a保険者番号).ToString("000").ToString   '実施機関番号
                    ' The classification matches the style number "02" written in the header.
                    keys5(DCNT) = "02"   '分類

                    ' The record is stored in the same slot as its keys, so index DCNT ties them
                    ' together.
                    ary(DCNT) = Buf
                End While
            End If

        Catch ex As Exception
            ' The message is prefixed with the method name, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("DGCOS02 " & ex.Message, ex)

        Finally
            ' Runs on success and on failure, so the reader is released before the exception
            ' leaves.
            If dt IsNot Nothing Then dt.Dispose()

        End Try

        ' This line is reached only when the query and every row have been processed without an
        ' exception.
        DGCOS02 = True
    End Function

    ''' <summary>
    ''' Doubles each single quote so the value stays inside its quoted SQL literal, and Nothing
    ''' becomes an empty literal. For example, a'b becomes a''b.
    ''' </summary>
    Private Shared Function DGCOS02SqlTextLiteral(ByVal value As String) As String
        Return If(value, "").Replace("'", "''")
    End Function

    ''' <summary>
    ''' Parses as a signed whole number with the invariant culture and writes it back in canonical
    ''' form, so only digits and an optional minus sign reach the SQL. For example, " 07" becomes
    ''' "7". Text that is not a number raises FormatException, and a value beyond the Long range
    ''' raises OverflowException.
    ''' </summary>
    Private Shared Function DGCOS02SqlNumberLiteral(ByVal value As String) As String
        Return Long.Parse(value, Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture).ToString(Globalization.CultureInfo.InvariantCulture)
    End Function

End Class
End Namespace
