' Builds fixed-width B4 text records for system codes 04 and 05 from NENB4 rows of one prefecture
' and a fiscal-year range, optionally narrowed to one insurer. Each function builds its SQL
' filter, reads rows through db.ExecuteSql2, and for each row appends one record to ary with its
' sort keys in keys1 to keys5. Every array is written at the same index, DCNT, which is
' incremented first. Both functions share this class state, so each call appends after whatever
' earlier calls left, and the arrays stay aligned only because they are all grown together.
' DNB4OS04 writes amounts from N0Q046 and N0Q056 to N0Q059, while DNB4OS05 writes the same header
' with every amount zero.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30
#Region "ファイルアウトプット用"
#End Region
#Region "レコード種別04 保険者群（訂正がない場合）"
    ''' <summary>
    ''' Returns True once every matching row has been appended. A query or formatting failure is
    ''' rethrown wrapped with the function name instead, so False is never returned.
    ''' </summary>
    Public Function DNB4OS04(ByVal g開始年度 As String, ByVal g終了年度 As String, _
                 ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, _
                 ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim reader As OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim JBUF As String = ""

        ' The tb1_ aliases are the names the loop reads columns by; renaming one means changing
        ' its reader lookups too.
        SQL = "select "
        SQL += " tb1.NENDO as tb1_NENDO"                            '①データ作成年度
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.N0Q046 as tb1_N0Q046"
        SQL += ",tb1.N0Q056 as tb1_N0Q056"
        SQL += ",tb1.N0Q057 as tb1_N0Q057"
        SQL += ",tb1.N0Q058 as tb1_N0Q058"
        SQL += ",tb1.N0Q059 as tb1_N0Q059"
        SQL += ",tb1.TUKI As tb1_TUKI"                                '②基準年次

        SQL += " from NENB4 as tb1 "

        ' An empty insurer number selects every insurer of the prefecture; otherwise an HCD
        ' equality is added. Both branches keep the same checks: the insurer must exist in 保険者マスタ,
        ' its 報告マスタ N_FPD must equal 1, and HCD 901 to 914 are left out.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' The year bounds are quoted as text through QuoteSqlText, while TCD goes through
            ' Integer.Parse. A non-numeric or empty prefecture number therefore throws before any
            ' query runs, outside the Try and so without the function-name prefix, and "07" is
            ' sent as 7.
            SQL += " where  tb1.NENDO between '" & QuoteSqlText(g開始年度) & "' and '" & QuoteSqlText(g終了年度) & "' "
            SQL += "  and   tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString()
            SQL += " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            ' The scalar subquery must equal 1, so a row whose insurer has no 報告マスタ row, or a
            ' different N_FPD, is dropped.
            SQL += " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
            SQL += " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' "
            SQL += "and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' "
            SQL += "and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            SQL += " where  tb1.NENDO between '" & QuoteSqlText(g開始年度) & "' and '" & QuoteSqlText(g終了年度) & "' "
            SQL += "  and   tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString()
            SQL += "   and   tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString()
            SQL += " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            SQL += " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
            SQL += " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' "
            SQL += "and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' "
            SQL += "and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If


        Dim ret As Boolean = False

        Try

            ' The reader is disposed in Finally whether the loop finishes or throws.
            reader = db.ExecuteSql2(SQL, -1)

            ' With no matching rows nothing is appended, and the function still returns True.
            If reader.HasRows = True Then

                While reader.Read

                    ' New Date(0) equals the default Date, which the later "= Nothing" test
                    ' detects, so a null TUKI leaves the record keyed by the NENDO year.
                    Dim wKijyunNendo As Date = New Date(0)
                    If IsDBNull(reader("tb1_TUKI")) = False Then
                        wKijyunNendo = reader("tb1_TUKI")
                    End If

                    ' NENDO is converted to Date without a null check, so a null value throws.
                    Dim wDataNendo As Date = reader("tb1_NENDO")

                    ' Looks up the insurer's old number, treating a result of "0" as none, and
                    ' hcode2 then falls back to the current HCD. Example: OLDHCD 45 makes field ④
                    ' "045", while OLDHCD 0 with HCD 123 gives "123".
                    Dim hcode As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & reader("tb1_TCD") & " and " & "HCD=" & reader("tb1_HCD"))       '旧保険者番号取得
                    If hcode = "0" Then
                        hcode = ""
                    End If

                    Dim hcode2 As String = IIf(hcode <> "", hcode, reader("tb1_HCD"))
                    ' The counter is raised before growing, so the new record goes to the new last
                    ' index DCNT. All seven arrays are resized in the same step so that one index
                    ' identifies a record across them; keys0 is resized but not assigned here.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    JBUF = ""
                    ' Takes two characters starting at position 5 of the GetWareki result; a
                    ' result shorter than seven characters throws.
                    JBUF += GetWareki(reader("tb1_NENDO")).Substring(5, 2)         '①データ作成年度
                    JBUF += "0000"                                        '②基準月
                    JBUF += Integer.Parse(reader("tb1_TCD")).ToString("00").ToString    '③都道府県番号
                    JBUF += Integer.Parse(hcode2).ToString("000").ToString         '④保険者番号
                    JBUF += "B4"                                          '⑤レコード種別
                    JBUF += "04"                                          '⑥系統区分
                    JBUF += "2"                                           '⑦業務区分
                    ' Uses today's date, so the same data produces different records on different
                    ' days.
                    JBUF += DateTime.Today.ToString("yyMMdd").ToString          '⑧処理年月日
                    ' Field ⑩ follows: HCD 0, 888 or 999 give "0", and any other insurer gets its
                    ' DIV from 保険者マスタ formatted with no decimals. IIf evaluates both branches, so
                    ' the DIV lookup runs, and must convert, for every row.
                    JBUF += "0000"                                        '⑨２次医療圏番号

                    '⑩後期高齢都道府県内広域連合比率
                    JBUF += IIf(reader("tb1_HCD") = 0 Or reader("tb1_HCD") = 888 Or reader("tb1_HCD") = 999, _
                    "0", (Refer("保険者マスタ", "DIV", "TCD=" & reader("tb1_TCD") & " And " & _
                                                             "HCD" & "=" & reader("tb1_HCD")) + 0).ToString("0").ToString)


                    ' The runs of blanks and zeros are fixed-width padding for fields not filled
                    ' here; their lengths keep every later field at its position.
                    JBUF += "             "   '⑪～⑫クッション
                    JBUF += "             "   '⑬素点対象_被保険者数
                    JBUF += "        "   '⑭一件あたり旧_外レセ件数
                    ' Each amount is a 13-character field: a sign character, "0" for zero or more
                    ' and "-" for negative, then the absolute value padded to twelve digits.
                    ' Example: -1234 becomes "-000000001234" and 5678 becomes "0000000005678". A
                    ' value over twelve digits widens the field and shifts everything after it.
                    JBUF += IIf(reader("tb1_N0Q046") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0Q046"))).ToString("000000000000"),
                           "-" & Math.Abs(Decimal.Parse(reader("tb1_N0Q046"))).ToString("000000000000")) '⑮総医療費等（再掲）_診療報酬分（包括）
                    JBUF += "0000000000000"   '⑯〃	食事分	】（包括）
                    JBUF += "0000000000000"   '⑰〃	生活分	】（包括）
                    JBUF += "0000000000000"   '⑱総医療費（再掲）_食事分	（出来高）
                    JBUF += "0000000000000"   '⑲〃	生活分	（出来高）
                    JBUF += "0000000000000"   '⑳〃	食事分	入院時_標準負担額（国保のみ）
                    JBUF += "0000000000000"   '㉑〃	生活分 〃	（国保のみ）
                    JBUF += "0000000000000"   '㉒〃	食事分	入院外	（国保のみ）
                    JBUF += "0000000000000"   '㉓〃	生活分 〃 （国保のみ）
                    ' This unlabeled zero field sits between ㉓ and ㉔; removing it would shift
                    ' every later field.
                    JBUF += "0000000000000"
                    JBUF += IIf(reader("tb1_N0Q056") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0Q056"))).ToString("000000000000"),
                           "-" & Math.Abs(Decimal.Parse(reader("tb1_N0Q056"))).ToString("000000000000")) '㉔訪問看護療養費（平成20年3月診療分より）
                    JBUF += IIf(reader("tb1_N0Q057") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0Q057"))).ToString("000000000000"),
                           "-" & Math.Abs(Decimal.Parse(reader("tb1_N0Q057"))).ToString("000000000000")) '㉗柔整	（総医療費等　包括）
                    ' N0Q058 is read and parsed only for years from the cutoff, where a null or
                    ' non-numeric value throws.
                    ' The cutoff compares yyyyMMdd strings, which sort like the dates because
                    ' every part has a fixed width. Before the cutoff the field is thirteen zeros.
                    JBUF += If(wDataNendo.ToString("yyyyMMdd") >= "20220101",
                           IIf(reader("tb1_N0Q058") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0Q058"))).ToString("000000000000"),
                           "-" & Math.Abs(Decimal.Parse(reader("tb1_N0Q058"))).ToString("000000000000")), "0000000000000") '㉙療養費（あはき）（令和4年1月診療分より）	【総医療費等　包括】
                    JBUF += If(wDataNendo.ToString("yyyyMMdd") >= "20220101",
                           IIf(reader("tb1_N0Q059") >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_N0Q059"))).ToString("000000000000"),
                           "-" & Math.Abs(Decimal.Parse(reader("tb1_N0Q059"))).ToString("000000000000")), "0000000000000") '㉚	療養費（ｱん摩・はり・きゅう）（令和4年1月診療分より）	【総医療費等　出来高】
                    JBUF += "0000000000000"   '㉛高額療養費(国保のみ)

                    ' keys1 takes the year of TUKI when present, otherwise the NENDO year. keys3
                    ' and keys4 repeat fields ③ and ④ with the same padding, and keys5 repeats the
                    ' system code.
                    If wKijyunNendo = Nothing Then
                        keys1(DCNT) = wDataNendo.ToString("yyyy")
                    Else
                        keys1(DCNT) = wKijyunNendo.ToString("yyyy")
                    End If
                    keys2(DCNT) = "224"
                    keys3(DCNT) = Integer.Parse(reader("tb1_TCD")).ToString("00").ToString() '都道府県
                    keys4(DCNT) = Integer.Parse(hcode2).ToString("000").ToString()     '保険者
                    keys5(DCNT) = "04"
                    ary(DCNT) = JBUF

                End While
            End If

            ' Control leaves the Try through Finally, so the reader is disposed before ret is set.
            GoTo Proc_End1
        Catch ex As Exception
            ' Wraps any failure inside the Try with the function name and keeps the original as
            ' the inner exception.
            Throw New Exception("DNB4OS04 " & ex.Message, ex)
        Finally
            If reader IsNot Nothing Then
                reader.Dispose()
            End If

        End Try
Proc_End1:
        ret = True

        Return ret

    End Function
#End Region
#Region "レコード種別05 保険者群（訂正がない場合）"
    ''' <summary>
    ''' Same row selection and header as DNB4OS04, but with system code 05 and every amount field
    ''' zero, so only NENDO, TCD, HCD and TUKI are read.
    ''' </summary>
    Public Function DNB4OS05(ByVal g開始年度 As String, ByVal g終了年度 As String, _
                 ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, _
                 ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim reader As OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim JBUF As String = ""

        SQL = "select "
        SQL += " tb1.NENDO as tb1_NENDO"                            '①データ作成年度
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.TUKI As tb1_TUKI"                                '②基準年次

        SQL += " from NENB4 as tb1 "
        ' These filters repeat DNB4OS04's; both must be changed together for the two record types
        ' to cover the same rows.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL += " where  tb1.NENDO between '" & QuoteSqlText(g開始年度) & "' and '" & QuoteSqlText(g終了年度) & "' "
            SQL += "  and   tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString()
            SQL += " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            SQL += " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
            SQL += " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' "
            SQL += "and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' "
            SQL += "and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else

            SQL += " where  tb1.NENDO between '" & QuoteSqlText(g開始年度) & "' and '" & QuoteSqlText(g終了年度) & "' "
            SQL += "  and   tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString()
            SQL += "   and   tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString()
            SQL += " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            SQL += " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1"
            SQL += " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' "
            SQL += "and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' "
            SQL += "and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If


        Dim ret As Boolean = False

        Try

            reader = db.ExecuteSql2(SQL, -1)

            If reader.HasRows = True Then

                While reader.Read

                    Dim wKijyunNendo As Date = New Date(0)
                    If IsDBNull(reader("tb1_TUKI")) = False Then
                        wKijyunNendo = reader("tb1_TUKI")
                    End If

                    Dim wDataNendo As Date = reader("tb1_NENDO")

                    ' Same old-number fallback as DNB4OS04: "0" counts as none and the current HCD
                    ' is used.
                    Dim hcode As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & reader("tb1_TCD") & " and " & "HCD=" & reader("tb1_HCD"))       '旧保険者番号取得
                    If hcode = "0" Then
                        hcode = ""
                    End If

                    Dim hcode2 As String = IIf(hcode <> "", hcode, reader("tb1_HCD"))
                    ' Appends to the same counter and arrays as DNB4OS04, so calling both
                    ' functions leaves their records in call order.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    JBUF = ""
                    JBUF += GetWareki(reader("tb1_NENDO")).Substring(5, 2)         '①データ作成年度
                    JBUF += "0000"                                        '②基準月
                    JBUF += Integer.Parse(reader("tb1_TCD")).ToString("00").ToString    '③都道府県番号
                    JBUF += Integer.Parse(hcode2).ToString("000").ToString         '④保険者番号
                    JBUF += "B4"                                          '⑤レコード種別
                    JBUF += "05"                                          '⑥系統区分
                    JBUF += "2"                                           '⑦業務区分
                    JBUF += DateTime.Today.ToString("yyMMdd").ToString          '⑧処理年月日
                    JBUF += "0000"                                        '⑨２次医療圏番号

                    '⑩後期高齢都道府県内広域連合比率
                    JBUF += IIf(reader("tb1_HCD") = 0 Or reader("tb1_HCD") = 888 Or reader("tb1_HCD") = 999, _
                    "0", (Refer("保険者マスタ", "DIV", "TCD=" & reader("tb1_TCD") & " And " & _
                                                             "HCD" & "=" & reader("tb1_HCD")) + 0).ToString("0").ToString)

                    JBUF += "             "   '⑪～⑫クッション
                    JBUF += "             "   '⑬素点対象_被保険者数
                    JBUF += "        "   '⑭一件あたり旧_外レセ件数
                    ' Every amount is a fixed thirteen zeros, which keeps this record as wide as a
                    ' type 04 record whose amounts fit in twelve digits.
                    JBUF += "0000000000000"   '⑮総医療費等（再掲）_診療報酬分（包括）
                    JBUF += "0000000000000"   '⑯〃	食事分	】（包括）
                    JBUF += "0000000000000"   '⑰〃	生活分	】（包括）
                    JBUF += "0000000000000"   '⑱総医療費（再掲）_食事分	（出来高）
                    JBUF += "0000000000000"   '⑲〃	生活分	（出来高）
                    JBUF += "0000000000000"   '⑳〃	食事分	入院時_標準負担額（国保のみ）
                    JBUF += "0000000000000"   '㉑〃	生活分 〃	（国保のみ）
                    JBUF += "0000000000000"   '㉒〃	食事分	入院外	（国保のみ）
                    JBUF += "0000000000000"   '㉓〃	生活分 〃 （国保のみ）
                    JBUF += "0000000000000"
                    JBUF += "0000000000000"   '㉔訪問看護療養費（平成20年3月診療分より）
                    JBUF += "0000000000000"   '㉗柔整	（総医療費等　包括）
                    JBUF += "0000000000000"   '㉙療養費（あはき）（令和4年1月診療分より）	【総医療費等　包括】
                    JBUF += "0000000000000"   '㉚	療養費（ｱん摩・はり・きゅう）（令和4年1月診療分より）	【総医療費等　出来高】
                    JBUF += "0000000000000"   '㉛高額療養費(国保のみ)

                    ' Same year-key rule as DNB4OS04; keys5 "05" tells these records apart from
                    ' type 04 ones.
                    If wKijyunNendo = Nothing Then
                        keys1(DCNT) = wDataNendo.ToString("yyyy")
                    Else
                        keys1(DCNT) = wKijyunNendo.ToString("yyyy")
                    End If
                    keys2(DCNT) = "224"
                    keys3(DCNT) = Integer.Parse(reader("tb1_TCD")).ToString("00").ToString() '都道府県
                    keys4(DCNT) = Integer.Parse(hcode2).ToString("000").ToString()     '保険者
                    keys5(DCNT) = "05"
                    ary(DCNT) = JBUF

                End While
            End If

            GoTo Proc_End1
        Catch ex As Exception
            Throw New Exception("DNB4OS05 " & ex.Message, ex)
        Finally
            If reader IsNot Nothing Then
                reader.Dispose()
            End If

        End Try
Proc_End1:
        ret = True

        Return ret

    End Function
#End Region

    ''' <summary>
    ''' Doubles each single quote so the value stays inside a SQL string literal, for example "a'b"
    ''' becomes "a''b". Nothing yields an empty string.
    ''' </summary>
    Private Shared Function QuoteSqlText(ByVal value As String) As String
        If value Is Nothing Then
            Return ""
        End If
        Return value.Replace("'", "''")
    End Function
End Class
End Namespace
