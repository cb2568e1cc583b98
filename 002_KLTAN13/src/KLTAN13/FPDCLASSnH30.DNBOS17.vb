' Reads yearly rows from NENB02 for one prefecture and a range of NENDO values, and optionally for
' one insurer. It turns each row into a fixed-layout text record. Only insurers listed in 保険者マスタ
' whose 報告マスタ N_FPD is 1 are read, and HCD codes 901 to 914 are left out. Each record goes into
' the shared array ary at index DCNT, and its sort or break keys go into keys1 to keys5 at the
' same index. DCNT is a class-level counter that only ever grows here, so rows from earlier calls
' stay in the arrays unless the caller clears them first.
Imports System.Data.Odbc
Imports System.Web
Imports System
Imports System.Web.HttpServerUtility
Imports System.Globalization


Namespace KLTAN13
Partial Public Class FPDCLASSnH30


    ''' <summary>
    ''' Trims the text, parses it as a whole number that may have a leading sign, and formats it
    ''' again with the invariant culture. So " 007 " becomes "7" and "-5" stays "-5". Blank,
    ''' decimal, grouped or lettered input throws FormatException, and input too large for a Long
    ''' throws OverflowException, before any SQL is built. The result is placed in the WHERE clause
    ''' as an unquoted number.
    ''' </summary>
    Private Shared Function DNBOS17SqlNumber(ByVal value As String) As String
        Return Long.Parse(value.Trim(), NumberStyles.AllowLeadingSign, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Appends one record per matching row to the shared arrays and returns True. Any failure is
    ''' rethrown wrapped, so a caller sees either True or an exception, never False.
    ''' </summary>
    Public Function DNBOS17(ByVal g開始年度 As String,
                          ByVal g終了年度 As String,
                          ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                          ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' Declared outside the Try so the Finally block can dispose it. It stays Nothing if the
        ' query call itself throws.
        Dim dr As OdbcDataReader = Nothing
        Dim s As String = ""
        ' Holds the record being built for the current row; it is reset at the start of every row.
        Dim work As String = ""

        '医療費市町村内訳書データ出力 データセット
        s = "select "
        ' The tb1_ aliases are the names the loop reads through dr(...), so renaming a column here
        ' means changing those lookups too.
        s += " tb1.NENDO as tb1_NENDO"
        s += ",tb1.TCD as tb1_TCD"
        s += ",tb1.HCD as tb1_HCD"
        ' N0B241 through N0B255 are fifteen columns, and the loop appends them as value fields in
        ' exactly this order.
        s += ",tb1.N0B241 as tb1_N0B241"
        s += ",tb1.N0B242 as tb1_N0B242"
        s += ",tb1.N0B243 as tb1_N0B243"
        s += ",tb1.N0B244 as tb1_N0B244"
        s += ",tb1.N0B245 as tb1_N0B245"
        s += ",tb1.N0B246 as tb1_N0B246"
        s += ",tb1.N0B247 as tb1_N0B247"
        s += ",tb1.N0B248 as tb1_N0B248"
        s += ",tb1.N0B249 as tb1_N0B249"
        s += ",tb1.N0B250 as tb1_N0B250"
        s += ",tb1.N0B251 as tb1_N0B251"
        s += ",tb1.N0B252 as tb1_N0B252"
        s += ",tb1.N0B253 as tb1_N0B253"
        s += ",tb1.N0B254 as tb1_N0B254"
        s += ",tb1.N0B255 as tb1_N0B255"
        s += ",tb1.TUKI As tb1_TUKI"


        s += " from NENB02 as tb1 "


        ' The two branches differ only in the HCD filter: an empty insurer number selects every
        ' qualifying insurer of the prefecture. The year bounds go through SqlText as quoted text,
        ' while TCD goes through DNBOS17SqlNumber as a bare number.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            s += " where  tb1.NENDO between '" & SqlText(g開始年度) & "' and '" & SqlText(g終了年度) & "' " &
                        "  and   tb1.TCD=" & DNBOS17SqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) &
                        " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                        " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " &
                        "and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' " &
                        "and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' " &
                        "and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' " &
                        "and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' When an insurer number is given, HCD is also pinned to its parsed numeric value. The
            ' same master-table checks and the 901 to 914 exclusion still apply.
            s += " where  tb1.NENDO between '" & SqlText(g開始年度) & "' and '" & SqlText(g終了年度) & "' " &
                    "  and   tb1.TCD=" & DNBOS17SqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) &
                    "   and   tb1.HCD=" & DNBOS17SqlNumber(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) &
                    " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                    " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " &
                    "and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' " &
                    "and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' " &
                    "and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' " &
                    "and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If

        ' Set before the Try. The Catch always rethrows, so this False is never what the caller
        ' receives.
        DNBOS17 = False

        Try

            ' The reader returned here is owned by this method and released in the Finally block.
            dr = db.ExecuteSql2(s, -1)


            ' With no rows, no arrays are resized, DCNT is unchanged, and the method still returns
            ' True.
            If dr.HasRows = True Then


                Do Until dr.Read <> True
                    ' New Date yields Date.MinValue. It stays that way when tb1_TUKI is null, and
                    ' the year-key choice further down tests for exactly that.
                    Dim TUKI As Date = New Date
                    Dim NENDO As Date

                    '直前の月  データが無かったら 納付年度の 4月
                    'DB（サーバ）に値がない場合のエラートラップ
                    If Not IsDBNull(dr("tb1_TUKI")) = True Then
                        TUKI = dr("tb1_TUKI")
                    End If


                    ' Kept as a Date so that the value fields can compare it as yyyyMMdd text and
                    ' keys1 can fall back to its year.
                    NENDO = dr("tb1_NENDO")


                    'データがあれば
                    '変換後保険者コード取得
                    Dim HCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))

                    '共同設置保険者　対応 BEGIN
                    If HCD = "0" Then
                        ' A mapped code of "0" counts as no mapping, so the next line falls back
                        ' to the row's own HCD. For example, an OLDHCD of "45" is used and later
                        ' written as "045", while an OLDHCD of "0" keeps tb1_HCD.
                        HCD = ""
                    End If
                    '共同設置保険者　対応 END

                    HCD = IIf(HCD <> "", HCD, dr("tb1_HCD"))

                    ' Each array is resized to upper bound DCNT with Preserve, so the slot at DCNT
                    ' exists and earlier entries survive. All of them stay in step with ary.
                    DCNT += 1 'DATAのカウント

                    'キー集成 排他用配列の拡張
                    ReDim Preserve ary(DCNT)

                    'キー集成 KEY0用キー集成用配列拡張
                    ReDim Preserve keys0(DCNT)

                    'キー集成 KEY1年月用キー集成用配列拡張
                    ReDim Preserve keys1(DCNT)

                    'キー集成 KEY2用キー集成用配列拡張
                    ReDim Preserve keys2(DCNT)

                    'キー集成 KEY3用キー集成用配列拡張
                    ReDim Preserve keys3(DCNT)

                    'キー集成 KEY4用キー集成用配列拡張
                    ReDim Preserve keys4(DCNT)

                    'キー集成 KEY5用キー集成用配列拡張
                    ReDim Preserve keys5(DCNT)

                    ' With two-character wareki text, three-digit codes and a one-digit DIV, the
                    ' header below comes to 61 characters. The fifteen value fields that follow
                    ' add 13 characters each, giving 256 in all. Each value field is a sign
                    ' character ("0" or "-") followed by the absolute value padded to 12 digits.
                    ' So -1234 becomes "-000000001234" and 5 becomes "0000000000005". A field
                    ' whose date gate fails is written as thirteen zeros. The gates compare NENDO
                    ' as yyyyMMdd text, which orders correctly because the width is fixed.
                    work = ""

                    '識別文字  1桁目
                    work += GetWareki(dr("tb1_NENDO")).Substring(5, 2)

                    '納付年月  4桁目-7桁目
                    work += "0000"

                    '都道府県番号　８桁目　９桁目  識別文字の２桁目と被保険者証の都道府県番号は一致させる
                    work += Integer.Parse(dr("tb1_TCD")).ToString("00").ToString

                    '保険者番号 15桁目から17桁目
                    work += Integer.Parse(HCD).ToString("000").ToString


                    'データ種別コード  18桁目  B
                    work += "B "

                    '帳票コード　19桁目 20桁目  17
                    work += "17"

                    ' After the creation date and "0000", the DIV digit is appended. HCD 0, 888
                    ' and 999 force "0"; otherwise the 保険者マスタ DIV value plus 0 is formatted with
                    ' no decimals. IIf evaluates both arms, so that DIV lookup runs for every row
                    ' even when its result is discarded.
                    work += "2"

                    'データ識別コード  21桁目  2

                    'データ作成日付  32桁目〜37桁目  年月日
                    work += Date.Today.ToString("yyMMdd").ToString '＊また文字列にもどして格納

                    'レコード番号　 38桁目から41桁目

                    work += "0000"

                    '※新様式の一般データDB（平成28年度概算医療費データベース）作成要綱(1)の別紙2より、
                    '　「市町村国保」と「後期高齢者」についてはＤ2=0、Ｅ2=000なので、それ以外の場合は何もしない

                    work &= IIf(dr("tb1_HCD") = 0 Or dr("tb1_HCD") = 888 Or dr("tb1_HCD") = 999, "0", _
                                (Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0).ToString("0").ToString)

                    '備考      67桁目から79桁目
                    work += "             "

                    '保険者名称    80桁目から119桁目
                    work += "             "

                    'アルファベット変換後数字   120桁目  Uは数字に置き換える
                    work += "        "

                    '帯k給計　１　入院（３１日以上・訪問含む）　金額
                    work &= If(NENDO.ToString("yyyyMMdd") >= "20080101", _
                                IIf(dr("tb1_N0B241") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B241"))).ToString("000000000000"), _
                                    "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B241"))).ToString("000000000000")), _
                                 "0000000000000")

                    '帯k給計　１　療養数量（３１日以上・訪問含む）　　日数
                    work &= If(NENDO.ToString("yyyyMMdd") <= "20170101", _
                                IIf(dr("tb1_N0B242") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B242"))).ToString("000000000000"), _
                                    "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B242"))).ToString("000000000000")), _
                                 "0000000000000")


                    '帯k給計　２　入院外（３１日以上・訪問含む）　金額
                    work &= If(NENDO.ToString("yyyyMMdd") >= "20080101", _
                                IIf(dr("tb1_N0B243") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B243"))).ToString("000000000000"), _
                                    "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B243"))).ToString("000000000000")), _
                                 "0000000000000")


                    '帯k給計　２　療養数量（３１日以上・訪問含む）　　日数
                    work &= If(NENDO.ToString("yyyyMMdd") >= "20080101", _
                                IIf(dr("tb1_N0B244") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B244"))).ToString("000000000000"), _
                                    "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B244"))).ToString("000000000000")), _
                                 "0000000000000")


                    '帯被保険者数　　１　入院（３１日以上）　人数

                    work &= If(NENDO.ToString("yyyyMMdd") >= "20080101", _
                                IIf(dr("tb1_N0B245") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B245"))).ToString("000000000000"), _
                                    "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B245"))).ToString("000000000000")), _
                                 "0000000000000")

                    '帯被保険者数　　２　入院外（３１日以上）　人数

                    work &= If(NENDO.ToString("yyyyMMdd") >= "20080101", _
                                IIf(dr("tb1_N0B246") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B246"))).ToString("000000000000"), _
                                    "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B246"))).ToString("000000000000")), _
                                 "0000000000000")

                    '帯高額分_　１　入院　金額
                    work &= If(NENDO.ToString("yyyyMMdd") >= "20080101", _
                                IIf(dr("tb1_N0B247") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B247"))).ToString("000000000000"), _
                                    "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B247"))).ToString("000000000000")), _
                                 "0000000000000")
                    '帯高額分_　２　入院外　金額

                    work &= If(NENDO.ToString("yyyyMMdd") >= "20080101", _
                                IIf(dr("tb1_N0B248") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B248"))).ToString("000000000000"), _
                                    "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B248"))).ToString("000000000000")), _
                                 "0000000000000")


                    '帯高額分_　１　入院　金額
                    work &= If(NENDO.ToString("yyyyMMdd") >= "20080101", _
                                IIf(dr("tb1_N0B249") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B249"))).ToString("000000000000"), _
                                    "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B249"))).ToString("000000000000")), _
                                 "0000000000000")
                    '帯高額分_　２　入院外　金額

                    work &= If(NENDO.ToString("yyyyMMdd") >= "20080101", _
                                IIf(dr("tb1_N0B250") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B250"))).ToString("000000000000"), _
                                    "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B250"))).ToString("000000000000")), _
                                 "0000000000000")

                    '１、２は国保のみ
                    '帯他法負担額_　１　入院 金額

                    work &= If(NENDO.ToString("yyyyMMdd") >= "20080101", _
                                IIf(dr("tb1_N0B251") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B251"))).ToString("000000000000"), _
                                    "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B251"))).ToString("000000000000")), _
                                 "0000000000000")

                    '帯他法負担額_　２　入院外 金額

                    work &= If(NENDO.ToString("yyyyMMdd") >= "20080101", _
                                IIf(dr("tb1_N0B252") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B252"))).ToString("000000000000"), _
                                    "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B252"))).ToString("000000000000")), _
                                 "0000000000000")

                    '帯他法件数_　１　入院

                    work &= If(NENDO.ToString("yyyyMMdd") >= "20080101", _
                                IIf(dr("tb1_N0B253") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B253"))).ToString("000000000000"), _
                                    "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B253"))).ToString("000000000000")), _
                                 "0000000000000")

                    '帯他法件数_　２　入院外

                    work &= If(NENDO.ToString("yyyyMMdd") >= "20080101", _
                                IIf(dr("tb1_N0B254") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B254"))).ToString("000000000000"), _
                                    "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B254"))).ToString("000000000000")), _
                                 "0000000000000")

                    '再審査件数  N0B255
                    work &= If(NENDO.ToString("yyyyMMdd") >= "20080101", _
                                IIf(dr("tb1_N0B255") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0B255"))).ToString("000000000000"), _
                                    "-" & Math.Abs(Decimal.Parse(dr("tb1_N0B255"))).ToString("000000000000")), _
                                 "0000000000000")

                    '2017年月額改修 写像改修（NO.065) BEGIN
                    '会計年度ブレイクは月データ開始月
                    '月データがない場合は当月
                    If TUKI = Date.MinValue Then
                        ' TUKI keeps Date.MinValue, the default from New Date, when no month was
                        ' read, so the year of NENDO is used. TUKI and NENDO are set from each row,
                        ' so every row gets its own year key.
                        keys1(DCNT) = NENDO.ToString("yyyy")
                    Else
                        ' When a month is present, its year becomes the break key instead of
                        ' NENDO's. For example, NENDO 2016-04-01 with TUKI 2017-01-01 gives
                        ' "2017".
                        keys1(DCNT) = TUKI.ToString("yyyy")
                    End If

                    ' Uses the row's own tb1_HCD, not the mapped HCD: 0 gives "121", 999 gives
                    ' "122", 888 gives "123", and anything else gives "221". These are the same
                    ' three special codes that force DIV to "0".
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "121", _
                                          IIf(dr("tb1_HCD") = 999, "122", _
                                              IIf(dr("tb1_HCD") = 888, "123", "221")))
                    '都道府県番号　８桁目　９桁目  識別文字の２桁目と被保険者証の都道府県番号は一致させる
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    '保険者番号 15桁目から17桁目
                    keys4(DCNT) = Integer.Parse(HCD).ToString("000").ToString
                    ' Matches the form code "17" written into the record header.
                    keys5(DCNT) = "17"

                    '2017年月額改修 写像改修（NO.065) END

                    ary(DCNT) = work

                Loop

            End If

            'norm脱出
            GoTo DNBOS17_END

        Catch ex As Exception
            ' Prefixes the message with the method name and keeps the original exception as the
            ' inner one. The Finally block still disposes the reader before the exception leaves.
            Throw New Exception("DNBOS17 " + ex.Message, ex)
        Finally
            ' Runs on both exits, the normal GoTo out of the Try and the rethrow path, so the
            ' reader is released either way.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If

        End Try

' Reached only through the GoTo after every row has been appended, which is why True here means
' the whole result set was processed.
DNBOS17_END:
        '正常終了
        DNBOS17 = True

    End Function

End Class
End Namespace
