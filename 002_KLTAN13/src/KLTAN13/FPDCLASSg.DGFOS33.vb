' Reads monthly summary rows from two joined tables for a month range and a prefecture code,
' optionally narrowed to one insurer, and turns each row into a fixed-width text record for form
' 33. Each record is appended to the class-level array ary at index DCNT, and the grouping keys
' keys1 to keys5 are filled at the same index so a caller can later group the records. DCNT is
' raised before each write, so successive calls add to what earlier calls stored and index 0 is
' never written here. When the insurer master holds an old code for an insurer, that code replaces
' the current one in both the record and its grouping key.
Imports KLTAN13.MenuCommon
Imports KLTAN13.CA
Namespace KLTAN13
Partial Public Class FPDCLASSg
    Public Function DGFOS33(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, _
                         ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim fstr As String = ""

        ' Selects year, month, prefecture and insurer codes, eleven amount columns from tb1 and
        ' four from tb2; each alias carries its table prefix so the reader's column names stay
        ' distinct.
        sql = "select "     '総括表・社
        sql = sql & " tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.G0F481 as tb1_G0F481"
        sql = sql & ",tb1.G0F482 as tb1_G0F482"
        sql = sql & ",tb1.G0F483 as tb1_G0F483"
        sql = sql & ",tb1.G0F484 as tb1_G0F484"
        sql = sql & ",tb1.G0F485 as tb1_G0F485"
        sql = sql & ",tb1.G0F486 as tb1_G0F486"
        sql = sql & ",tb1.G0F487 as tb1_G0F487"
        sql = sql & ",tb1.G0F488 as tb1_G0F488"
        sql = sql & ",tb1.G0F489 as tb1_G0F489"
        sql = sql & ",tb1.G0F490 as tb1_G0F490"
        sql = sql & ",tb1.G0F491 as tb1_G0F491"
        sql = sql & ",tb2.G0F492 as tb2_G0F492"
        sql = sql & ",tb2.G0F493 as tb2_G0F493"
        sql = sql & ",tb2.G0F494 as tb2_G0F494"
        sql = sql & ",tb2.G0F495 as tb2_G0F495"
        sql = sql & " from GETUF02 as tb1 "
        ' The join matches on prefecture, insurer and month, so a tb1 row with no matching tb2 row
        ' for that month produces no record.
        sql = sql & " inner join GETUF03 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.TUKI =  tb2.TUKI"
        ' An empty insurer number selects every insurer of the prefecture; otherwise the next
        ' branch adds an exact insurer filter.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            '主に保険者番号毎に作成、FPDチェックの場合は保険者番号毎行わない
            sql = sql & " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'   and " & _
                 "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" & _
                 " and  " & _
                 " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                 " and " & _
                 "  (select G_FPD from 報告マスタ where  TCD=tb1.TCD  " & _
                 " and  " & _
                 " HCD=tb1.HCD)=1" & _
                 " and  " & _
                 "(tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905'" & _
                 " and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910'" & _
                 " and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Both branches double single quotes in the month bounds before placing them inside
            ' literals, and pass the codes through Val, so "012" becomes 12 and non-numeric text
            ' becomes 0. Both also require the insurer to exist in the insurer master, require its
            ' G_FPD in the report master to be 1, and drop insurer codes 901 to 914.
            sql = sql & " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'   and " & _
                 "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" & _
                 "   and " & _
                 "  tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & "" & _
                 " and  " & _
                 " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                 " and " & _
                 "  (select G_FPD from 報告マスタ where  TCD=tb1.TCD  " & _
                 " and  " & _
                 " HCD=tb1.HCD)=1" & _
                 " and  " & _
                 "(tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905'" & _
                 " and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910'" & _
                 " and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "      '新全健データは除く
        End If
        'ここまでが条件
        Try
            ' The reader is disposed in the Finally block whether or not the loop completes.
            dr = db.ExecuteSql2(sql)
            If dr.HasRows = True Then
                Do While dr.Read
                    ' The column values are converted implicitly to Date, so a null month or year
                    ' column throws here and is wrapped by the Catch below.
                    Dim wbbDATE As Date = dr("tb1_TUKI")                                'WBB用月DATE
                    Dim wbbYDATE As Date = dr("tb1_NENDO")                              'WBB用年度DATE
                    Dim wDHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD")) '2017データ移行時 保険者番号
                    ' A stored old code of "0" means no old code, so the current insurer code is
                    ' kept.
                    If wDHCD = "0" Then
                        wDHCD = ""
                    End If
                    Dim wSHCD As String
                    wSHCD = IIf(wDHCD <> "", wDHCD, dr("tb1_HCD"))                      '2017データ移行時 保険者番号
                    DCNT = DCNT + 1
                    ' Because DCNT is raised first, the arrays grow to DCNT+1 slots and the new
                    ' record lands at the last one; Preserve keeps every earlier record. keys0 is
                    ' resized in step but not written in this method.
                    ReDim Preserve ary(DCNT)                                            '一件目からスタートするので先にサイズ拡張
                    ReDim Preserve keys0(DCNT)                                          'Group判断用キー
                    ReDim Preserve keys1(DCNT)                                          'Group判断用キー
                    ReDim Preserve keys2(DCNT)                                          'Group判断用キー
                    ReDim Preserve keys3(DCNT)                                          'Group判断用キー
                    ReDim Preserve keys4(DCNT)                                          'Group判断用キー
                    ReDim Preserve keys5(DCNT)                                          'Group判断用キー
                    fstr = ""
                    ' The record begins with two characters of the Japanese-era fiscal year and
                    ' four of the era month, each taken from index 5 of the formatted text.
                    fstr = fstr & GetWareki(dr("tb1_NENDO")).Substring(5, 2)                '和暦年度
                    fstr = fstr & GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4)               '2回処理和暦
                    ' The prefecture code is padded to two digits and the insurer code to three,
                    ' e.g. 7 becomes "07" and 12 becomes "012"; a non-numeric code makes
                    ' Integer.Parse throw.
                    fstr = fstr & Integer.Parse(dr("tb1_TCD")).ToString("00").ToString       'センターコード
                    fstr = fstr & Integer.Parse(wSHCD).ToString("000").ToString               '保険者コード
                    fstr = fstr & "F "                                                      'Ｆチェック
                    fstr = fstr & "33"                                                      '帳票№
                    fstr = fstr & "1"                                                       'レコード№
                    ' Today's date as six digits, e.g. 25 March 2024 gives "240325".
                    fstr = fstr & Date.Today.ToString("yyMMdd").ToString                    '処理日付
                    ' The applicable month is the data month moved back three months from June
                    ' 2002 onward and two months before that. Because both dates are eight-digit
                    ' yyyyMMdd text, the string comparison matches date order: a 2002-06 month
                    ' gives "20020601" and takes three, a 2002-05 month takes two. IIf evaluates
                    ' both branches, so both era conversions run for every row.
                    fstr = fstr & _
                        IIf(wbbDATE.ToString("yyyyMMdd").ToString >= "20020601", _
                            GetWarekiYM(HIdukeWA(dr("tb1_TUKI"), -3, "M")).Substring(5, 4),
                            GetWarekiYM(HIdukeWA(dr("tb1_TUKI"), -2, "M")).Substring(5, 4)) '適用年月
                    ' For insurer codes from 001 to 887 the DIV value is read from the insurer
                    ' master; any other code gets a single space. IIf still evaluates the lookup
                    ' for every row.
                    fstr = fstr & _
                    IIf((dr("tb1_HCD") >= "001" And dr("tb1_HCD") <= "887"), _
                        Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " and " & "HCD" & "=" & dr("tb1_HCD")), _
                         " ")
                    ' Fixed blank runs of 13, 13 and 8 spaces keep the following amount fields at
                    ' constant offsets.
                    fstr = fstr & "             "                                           '台帳種別
                    fstr = fstr & "             "                                           '染色体異常
                    fstr = fstr & "        "                                                '予備
                    ' Each amount becomes 13 characters: "0" for zero or positive, "-" for
                    ' negative, then the absolute value padded to 12 digits, e.g. 500 gives
                    ' "0000000000500" and -1234 gives "-000000001234". Adding 0 forces numeric
                    ' conversion of the column value, the format rounds away any fraction, and a
                    ' magnitude of 10^12 or more yields a longer field.
                    fstr = fstr & _
                    IIf((dr("tb1_G0F481") + 0 >= 0), _
                        "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F481") + 0)).ToString("000000000000").ToString, _
                         "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F481") + 0)).ToString("000000000000").ToString)   '該当①
                    fstr = fstr & _
                    IIf((dr("tb1_G0F482") + 0 >= 0), _
                        "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F482") + 0)).ToString("000000000000").ToString, _
                         "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F482") + 0)).ToString("000000000000").ToString)   '該当②
                    fstr = fstr & _
                    IIf((dr("tb1_G0F483") + 0 >= 0), _
                        "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F483") + 0)).ToString("000000000000").ToString, _
                         "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F483") + 0)).ToString("000000000000").ToString)   '該当③
                    fstr = fstr & _
                    IIf((dr("tb1_G0F484") + 0 >= 0), _
                        "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F484") + 0)).ToString("000000000000").ToString, _
                         "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F484") + 0)).ToString("000000000000").ToString)   '該当④
                    fstr = fstr & _
                    IIf((dr("tb1_G0F485") + 0 >= 0), _
                        "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F485") + 0)).ToString("000000000000").ToString, _
                         "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F485") + 0)).ToString("000000000000").ToString)   '該当⑤
                    fstr = fstr & _
                    IIf((dr("tb1_G0F486") + 0 >= 0), _
                        "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F486") + 0)).ToString("000000000000").ToString, _
                         "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F486") + 0)).ToString("000000000000").ToString)   '該当 4-4
                    fstr = fstr & _
                    IIf((dr("tb1_G0F487") + 0 >= 0), _
                        "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F487") + 0)).ToString("000000000000").ToString, _
                         "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F487") + 0)).ToString("000000000000").ToString)   '積立 4-7
                    fstr = fstr & _
                    IIf((dr("tb1_G0F488") + 0 >= 0), _
                        "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F488") + 0)).ToString("000000000000").ToString, _
                         "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F488") + 0)).ToString("000000000000").ToString)   '該当 4-5
                    fstr = fstr & _
                    IIf((dr("tb1_G0F489") + 0 >= 0), _
                        "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F489") + 0)).ToString("000000000000").ToString, _
                         "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F489") + 0)).ToString("000000000000").ToString)   '積立 4-8
                    fstr = fstr & _
                   IIf((dr("tb1_G0F490") + 0 >= 0), _
                        "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F490") + 0)).ToString("000000000000").ToString, _
                         "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F490") + 0)).ToString("000000000000").ToString)   '該当 4-6
                    fstr = fstr & _
                   IIf((dr("tb1_G0F491") + 0 >= 0), _
                        "0" & Math.Abs(Decimal.Parse(dr("tb1_G0F491") + 0)).ToString("000000000000").ToString, _
                         "-" & Math.Abs(Decimal.Parse(dr("tb1_G0F491") + 0)).ToString("000000000000").ToString)   '積立⑩
                    ' The last four amounts come from tb2 in the same 13-character layout, giving
                    ' fifteen amount fields per record.
                    fstr = fstr & _
                   IIf((dr("tb2_G0F492") + 0 >= 0), _
                        "0" & Math.Abs(Decimal.Parse(dr("tb2_G0F492") + 0)).ToString("000000000000").ToString, _
                         "-" & Math.Abs(Decimal.Parse(dr("tb2_G0F492") + 0)).ToString("000000000000").ToString)   '総額
                    fstr = fstr & _
                   IIf((dr("tb2_G0F493") + 0 >= 0), _
                        "0" & Math.Abs(Decimal.Parse(dr("tb2_G0F493") + 0)).ToString("000000000000").ToString, _
                         "-" & Math.Abs(Decimal.Parse(dr("tb2_G0F493") + 0)).ToString("000000000000").ToString)   '一般
                    fstr = fstr & _
                   IIf((dr("tb2_G0F494") + 0 >= 0), _
                        "0" & Math.Abs(Decimal.Parse(dr("tb2_G0F494") + 0)).ToString("000000000000").ToString, _
                         "-" & Math.Abs(Decimal.Parse(dr("tb2_G0F494") + 0)).ToString("000000000000").ToString)   '退職
                    fstr = fstr & _
                   IIf((dr("tb2_G0F495") + 0 >= 0), _
                        "0" & Math.Abs(Decimal.Parse(dr("tb2_G0F495") + 0)).ToString("000000000000").ToString, _
                         "-" & Math.Abs(Decimal.Parse(dr("tb2_G0F495") + 0)).ToString("000000000000").ToString)   '出産
                    If IsDBNull(wbbDATE) = True Then
                        keys1(DCNT) = wbbYDATE.ToString("yyyy")                               'Group判断用キー年度
                    Else
                        ' The group key year is the calendar year of the data month, e.g. a month
                        ' in April 2019 gives "2019".
                        keys1(DCNT) = wbbDATE.ToString("yyyy")                               'Group判断用キー年度
                    End If
                    ' Insurer code 0 maps to "2F1", 999 to "2F2", 888 to "2F3" and any other code
                    ' to "2F4".
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "2F1", IIf(dr("tb1_HCD") = 999, "2F2", IIf(dr("tb1_HCD") = 888, "2F3", "2F4"))) 'Group判断用キー予備
                    ' Prefecture and insurer keys use the same padding and the same old-code
                    ' substitution as the record text, so grouping agrees with what the record
                    ' shows.
                    keys3(DCNT) = (Integer.Parse(dr("tb1_TCD"))).ToString("00").ToString   'Group判断用キーセンターコード
                    keys4(DCNT) = (Integer.Parse(wSHCD)).ToString("000").ToString           'Group判断用保険者コード
                    ' The form number key matches the "33" written into the record.
                    keys5(DCNT) = "33"                                                      'Group判断用キー処理名
                    ary(DCNT) = fstr
                Loop
            End If
        Catch ex As Exception
            ' The message is prefixed with the method name and the original exception kept as the
            ' inner one; records stored before the failure remain in the arrays.
            Throw New Exception("DGFOS33 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        ' True is returned whenever no exception occurs, including when no rows match; how many
        ' records were added shows only in the change to DCNT.
        Return True
    End Function
End Class
End Namespace
