' Reads monthly insurer totals from GETUE0 for a range of months and one prefecture, optionally
' narrowed to one insurer, and turns each row into a fixed-width text record. Each record is
' appended to the shared array ary, and its sort keys are written to keys1 through keys5 at the
' same index. The shared counter DCNT rises by one per row and is not reset here, so entries build
' up across calls. When the insurer master records an old insurer code, that code replaces the
' current one in both the record and keys4.
Option Strict Off
Option Explicit On


Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Returns True whenever it finishes. Any failure inside the query or the row loop is rethrown
    ''' as an Exception whose message starts with "DGEOS01 ", so False is never seen by the caller.
    ''' </summary>
    Public Function DGEOS01(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim rs As Odbc.OdbcDataReader = Nothing

        Dim sql As String = ""
        Dim stw As String = ""

        ' Each column gets a tb1_ alias, and the row loop reads the reader by these aliased names,
        ' so renaming an alias means changing the matching rs(...) lookup.
        sql = "select "
        sql = sql & " tb1.NENDO as tb1_NENDO"        ' 年度
        sql = sql & ",tb1.TUKI as tb1_TUKI"      ' TUKI  月
        sql = sql & ",tb1.TCD as tb1_TCD"    ' 都道府県 
        sql = sql & ",tb1.HCD as tb1_HCD"    ' 保険者
        sql = sql & ",tb1.G0E001 as tb1_G0E001"     ' 件数  被保険者数(人)   
        sql = sql & ",tb1.G0E002 as tb1_G0E002"    ' 日数  被保険者延日数(日)   
        sql = sql & ",tb1.G0E003 as tb1_G0E003"    ' 金額１   請求金額①(円2)   
        sql = sql & ",tb1.G0E004 as tb1_G0E004"    ' 金額２   請求金額②(円)   
        sql = sql & ",tb1.G0E005 as tb1_G0E005"    ' 金額３   再審査決定減点額(円)   
        sql = sql & ",tb1.G0E006 as tb1_G0E006"    ' 金額４  過誤調整額(円)   
        sql = sql & ",tb1.G0E007 as tb1_G0E007"    ' 金額５   返戻増減減点額(円)   
        sql = sql & ",tb1.G0E008 as tb1_G0E008"    ' 金額６  不支給額(円)   
        sql = sql & ",tb1.G0E009 as tb1_G0E009"    ' 金額７  総額(円)   
        sql = sql & ",tb1.G0E010 as tb1_G0E010"    ' 金額８  一部負担額(円)   
        sql = sql & ",tb1.G0E011 as tb1_G0E011"    ' 金額９  現金給付額(円)   
        sql = sql & ",tb1.G0E012 as tb1_G0E012"    ' 金額10  食事自己（円） 
        sql = sql & ",tb1.G0E013 as tb1_G0E013"    ' 金額11  請求決定額(円)   
        sql = sql & ",tb1.G0E014 as tb1_G0E014"    ' 金額12  患者価格(円)   
        sql = sql & ",tb1.G0E015 as tb1_G0E015"    ' 金額13  助成額(円)   
        sql = sql & " from GETUE0 as tb1 "

        ' An empty insurer number selects every insurer of the prefecture; any other value
        ' restricts the query to that single HCD.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' The month bounds are embedded as quoted literals with single quotes doubled, and
            ' BETWEEN includes both ends.
            sql = sql & " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'"
            ' The prefecture number is parsed as an integer before the Try block, so a non-numeric
            ' value throws FormatException without the DGEOS01 prefix, and a value such as "07" is
            ' written into the SQL as 7.
            sql = sql & "   and   tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString
            sql = sql & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " ' #2921 保険者毎に削除された場合、履歴は出力しない
            ' Rows are kept only when the report master holds exactly 1 in G_FPD for the same
            ' prefecture and insurer.
            sql = sql & " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
            ' READ自保険計を抽出対象外
            sql = sql & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            sql = sql & " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'"
            sql = sql & "   and   tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString
            ' The insurer number is written as an unquoted integer, while the exclusion list below
            ' compares HCD with quoted strings.
            sql = sql & "   and   tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString
            sql = sql & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " ' #2921 保険者毎に削除された場合、履歴は出力しない
            sql = sql & " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
            ' This is the same exclusion of 901 through 914 that the all-insurers branch applies.
            sql = sql & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' False is set first, but only the last line of the method is reached without an
        ' exception, and it sets True.
        DGEOS01 = False

        Try
            ' Finally disposes the reader whether or not the loop throws.
            rs = db.ExecuteSql2(sql)
            If rs.HasRows Then

                Do While rs.Read

                    ' DATE2 holds the row's month (TUKI) and DATE1 its fiscal year (NENDO). Both
                    ' drive the year key and the grouping key below.
                    Dim DATE2 As Date
                    Dim DATE1 As Date

                    DATE2 = rs("tb1_TUKI")
                    DATE1 = rs("tb1_NENDO")  ' #4778 年度開始は年4月開始のためTUKI削除

                    ' Refer is called once per row to look up the old insurer code. A stored "0"
                    ' is treated as meaning that no old code exists.
                    Dim OldHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & rs("tb1_TCD") & " and " & "HCD=" & rs("tb1_HCD"))
                    If OldHCD = "0" Then
                        OldHCD = ""
                    End If

                    ' HOKSKNO is the old code when one exists, otherwise the current HCD. For
                    ' example, HCD 123 with OLDHCD 45 gives "045" in both the record and keys4.
                    Dim HOKSKNO As String = IIf(OldHCD <> "", OldHCD, rs("tb1_HCD"))

                    ' DCNT is raised before the arrays are resized, so each row lands at the new
                    ' index DCNT and the arrays always have DCNT + 1 slots.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    ' The record is built from fixed-width pieces in this order, and every piece
                    ' keeps its length so later fields stay at their offsets.
                    stw = ""
                    ' Takes the two characters at offset 5 of GetWareki's result for the fiscal
                    ' year, then four characters at the same offset of GetWarekiYM's result for
                    ' the month.
                    stw = stw & GetWareki(rs("tb1_NENDO")).Substring(5, 2)

                    stw = stw & GetWarekiYM(rs("tb1_TUKI")).Substring(5, 4)  '和暦年月
                    stw = stw & Integer.Parse(rs("tb1_TCD")).ToString("00").ToString '都道府県CD
                    stw = stw & Integer.Parse(HOKSKNO).ToString("000").ToString  '保険者CD
                    ' Record type "E " (with a trailing space) is followed by the data record
                    ' class "01" and data kind "1", all fixed.
                    stw = stw & "E "
                    stw = stw & "01"  'データレコード区分
                    stw = stw & "1"   'データ種別 1:収録 2:削除  増減区分を措置
                    ' The processing date is today's date as yyMMdd, so records built on different
                    ' days differ in these six characters.
                    stw = stw & DateTime.Today.ToString("yyMMdd").ToString       '処理年月日
                    ' The treatment month repeats the same four wareki characters written after
                    ' the fiscal year.
                    stw = stw & GetWarekiYM(rs("tb1_TUKI")).Substring(5, 4)      '診療年月
                    ' The national health insurance division is looked up in the insurer master
                    ' only for an HCD from "001" to "887"; any other HCD gets a single space.
                    ' Refer is called once more per row in that case.
                    stw = stw & IIf(rs("tb1_HCD") >= "001" And rs("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & rs("tb1_TCD") & " and " & "HCD" & "=" & rs("tb1_HCD")), " ")   '国保区分コード   国保の時のみセットする区分  000:国保組合 001:市町村 002:国保連合会
                    ' The receipt number and first reserve field are 13 spaces each, and the
                    ' layout version is 8 spaces.
                    stw = stw & "             "  'レセプト番号     SPACE
                    stw = stw & "             "  '予備(１)        SPACE
                    stw = stw & "        "  'データレイアウトバージョン
                    ' Each amount is 13 characters: a sign character ("0" or "-") plus a 12-digit
                    ' absolute value. For example, -1234 becomes "-000000001234". From a TUKI of
                    ' 2002-10-01 on (yyyyMMdd strings compare in date order), the field is all
                    ' zeros, and Decimal.Parse runs only for earlier months, where an unparsable
                    ' value fails the row.
                    stw = stw & If(DATE2.ToString("yyyyMMdd").ToString >= "20021001",
                                    "0000000000000",
                                    IIf(rs("tb1_G0E001") >= 0,
                                        "0" & Math.Abs(Decimal.Parse(rs("tb1_G0E001"))).ToString("000000000000").ToString,
                                        "-" & Math.Abs(Decimal.Parse(rs("tb1_G0E001"))).ToString("000000000000").ToString))     '被保険者数　人員

                    stw = stw & If(DATE2.ToString("yyyyMMdd").ToString >= "20021001",
                                    "0000000000000",
                                    IIf(rs("tb1_G0E002") >= 0,
                                        "0" & Math.Abs(Decimal.Parse(rs("tb1_G0E002"))).ToString("000000000000").ToString,
                                        "-" & Math.Abs(Decimal.Parse(rs("tb1_G0E002"))).ToString("000000000000").ToString)) '被保険者延日数　日数

                    stw = stw & If(DATE2.ToString("yyyyMMdd").ToString >= "20021001",
                                    "0000000000000",
                                    IIf(rs("tb1_G0E003") >= 0,
                                        "0" & Math.Abs(Decimal.Parse(rs("tb1_G0E003"))).ToString("000000000000").ToString,
                                        "-" & Math.Abs(Decimal.Parse(rs("tb1_G0E003"))).ToString("000000000000").ToString)) '請求金額①　（金額ⅰ）2

                    ' Unlike most amounts, G0E004 has no 2002-10-01 cutoff and is always parsed
                    ' and written, so a row of any month fails if this value cannot be parsed.
                    stw = stw & IIf(rs("tb1_G0E004") >= 0,
                                        "0" & Math.Abs(Decimal.Parse(rs("tb1_G0E004"))).ToString("000000000000").ToString,
                                        "-" & Math.Abs(Decimal.Parse(rs("tb1_G0E004"))).ToString("000000000000").ToString) '請求金額②　金額ⅰ

                    stw = stw & If(DATE2.ToString("yyyyMMdd").ToString >= "20021001",
                                    "0000000000000",
                                    IIf(rs("tb1_G0E005") >= 0,
                                        "0" & Math.Abs(Decimal.Parse(rs("tb1_G0E005"))).ToString("000000000000").ToString,
                                        "-" & Math.Abs(Decimal.Parse(rs("tb1_G0E005"))).ToString("000000000000").ToString)) '再審査決定減点額　金額①

                    stw = stw & If(DATE2.ToString("yyyyMMdd").ToString >= "20021001",
                                    "0000000000000",
                                    IIf(rs("tb1_G0E006") >= 0,
                                        "0" & Math.Abs(Decimal.Parse(rs("tb1_G0E006"))).ToString("000000000000").ToString,
                                        "-" & Math.Abs(Decimal.Parse(rs("tb1_G0E006"))).ToString("000000000000").ToString)) '過誤調整額　金額③

                    stw = stw & If(DATE2.ToString("yyyyMMdd").ToString >= "20021001",
                                    "0000000000000",
                                    IIf(rs("tb1_G0E007") >= 0,
                                        "0" & Math.Abs(Decimal.Parse(rs("tb1_G0E007"))).ToString("000000000000").ToString,
                                        "-" & Math.Abs(Decimal.Parse(rs("tb1_G0E007"))).ToString("000000000000").ToString)) '返戻増減減点額　金額④

                    ' G0E008 is also written for every month, with no cutoff.
                    stw = stw & IIf(rs("tb1_G0E008") >= 0,
                                        "0" & Math.Abs(Decimal.Parse(rs("tb1_G0E008"))).ToString("000000000000").ToString,
                                        "-" & Math.Abs(Decimal.Parse(rs("tb1_G0E008"))).ToString("000000000000").ToString) '不支給額　金額⑤

                    stw = stw & If(DATE2.ToString("yyyyMMdd").ToString >= "20021001",
                                    "0000000000000",
                                    IIf(rs("tb1_G0E009") >= 0,
                                        "0" & Math.Abs(Decimal.Parse(rs("tb1_G0E009"))).ToString("000000000000").ToString,
                                        "-" & Math.Abs(Decimal.Parse(rs("tb1_G0E009"))).ToString("000000000000").ToString)) '総額　金額⑥

                    stw = stw & If(DATE2.ToString("yyyyMMdd").ToString >= "20021001",
                                    "0000000000000",
                                    IIf(rs("tb1_G0E010") >= 0,
                                        "0" & Math.Abs(Decimal.Parse(rs("tb1_G0E010"))).ToString("000000000000").ToString,
                                        "-" & Math.Abs(Decimal.Parse(rs("tb1_G0E010"))).ToString("000000000000").ToString)) '一部負担額 金額⑦

                    stw = stw & If(DATE2.ToString("yyyyMMdd").ToString >= "20021001",
                                    "0000000000000",
                                    IIf(rs("tb1_G0E011") >= 0,
                                        "0" & Math.Abs(Decimal.Parse(rs("tb1_G0E011"))).ToString("000000000000").ToString,
                                        "-" & Math.Abs(Decimal.Parse(rs("tb1_G0E011"))).ToString("000000000000").ToString)) '現金給付額　金額⑧

                    ' G0E012 is also written for every month, with no cutoff, so G0E004, G0E008
                    ' and G0E012 are the only amounts still filled in from 2002-10-01 on.
                    stw = stw & IIf(rs("tb1_G0E012") >= 0,
                                        "0" & Math.Abs(Decimal.Parse(rs("tb1_G0E012"))).ToString("000000000000").ToString,
                                        "-" & Math.Abs(Decimal.Parse(rs("tb1_G0E012"))).ToString("000000000000").ToString) '食事療養成分

                    stw = stw & If(DATE2.ToString("yyyyMMdd").ToString >= "20021001",
                                    "0000000000000",
                                    IIf(rs("tb1_G0E013") >= 0,
                                        "0" & Math.Abs(Decimal.Parse(rs("tb1_G0E013"))).ToString("000000000000").ToString,
                                        "-" & Math.Abs(Decimal.Parse(rs("tb1_G0E013"))).ToString("000000000000").ToString)) '請求決定額　金額⑨  

                    stw = stw & If(DATE2.ToString("yyyyMMdd").ToString >= "20021001",
                                    "0000000000000",
                                    IIf(rs("tb1_G0E014") >= 0,
                                        "0" & Math.Abs(Decimal.Parse(rs("tb1_G0E014"))).ToString("000000000000").ToString,
                                        "-" & Math.Abs(Decimal.Parse(rs("tb1_G0E014"))).ToString("000000000000").ToString))   '患者負担額　金額⑩

                    stw = stw & If(DATE2.ToString("yyyyMMdd").ToString >= "20021001",
                                    "0000000000000",
                                    IIf(rs("tb1_G0E015") >= 0,
                                        "0" & Math.Abs(Decimal.Parse(rs("tb1_G0E015"))).ToString("000000000000").ToString,
                                        "-" & Math.Abs(Decimal.Parse(rs("tb1_G0E015"))).ToString("000000000000").ToString))   '二部負担額の内市町村助成額　金額⑪


                    If IsDBNull(DATE2) Then
                        keys1(DCNT) = DATE1.ToString("yyyy")
                    Else
                        ' keys1 is the four-digit calendar year of the row's month.
                        keys1(DCNT) = DATE2.ToString("yyyy")
                    End If

                    ' The first character is "1" when the month is April or May and its calendar
                    ' year differs from the fiscal year's; otherwise it is "2". "E" and an insurer
                    ' class follow: HCD 0 gives 1, 999 gives 2, 888 gives 3, and anything else
                    ' gives 4. For example, NENDO 2019-04-01 with TUKI 2020-05-01 and HCD 999
                    ' gives "1E2", while TUKI 2019-06-01 with HCD 500 gives "2E4".
                    keys2(DCNT) = IIf((DATE2.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or DATE2.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And DATE1.ToString("yyyyMMdd").ToString.Substring(0, 4) <> DATE2.ToString("yyyyMMdd").ToString.Substring(0, 4),
                                        IIf(rs("tb1_HCD") = 0, "1E1",
                                            IIf(rs("tb1_HCD") = 999, "1E2",
                                                IIf(rs("tb1_HCD") = 888, "1E3",
                                        "1E4"))),
                                        IIf(rs("tb1_HCD") = 0, "2E1",
                                            IIf(rs("tb1_HCD") = 999, "2E2",
                                                IIf(rs("tb1_HCD") = 888, "2E3",
                                        "2E4"))))

                    ' keys3 and keys4 repeat the prefecture and insurer codes at the same widths
                    ' and values used inside the record.
                    keys3(DCNT) = Integer.Parse(rs("tb1_TCD")).ToString("00").ToString '都道府県CD
                    keys4(DCNT) = Integer.Parse(HOKSKNO).ToString("000").ToString  '保険者CD
                    keys5(DCNT) = "01"  'データレコード区分
                    ' The finished record is stored last, at the same index as its keys.
                    ary(DCNT) = stw

                Loop

            End If
        Catch ex As System.Exception
            ' The original exception is kept as InnerException, and the method name is prefixed to
            ' its message.
            Throw New Exception("DGEOS01 " & ex.Message, ex)
        Finally
            If rs IsNot Nothing Then
                rs.Dispose()
            End If
        End Try

        ' Reached only when the query and every row succeed, including when no rows match and
        ' nothing is appended.
        DGEOS01 = True

    End Function

End Class
End Namespace
