' Builds a fixed-width export record for each row that joins NENF03 and NENF04 over a range of
' NENDO values, optionally narrowed to one insurer. Each record and its sort keys are appended to
' the shared arrays ary and keys1 through keys5. The shared counter DCNT is the next slot index,
' so repeated calls keep adding after earlier output rather than replacing it. The SQL text is
' built first, then a data reader walks the result, reads the master tables through Refer for each
' row, and assembles the record field by field. Errors are rethrown with the method name prefixed.
Namespace KLTAN13
Partial Public Class FPDCLASSnH30
    ''' <summary>
    ''' g開始年度 and g終了年度 are compared as quoted strings, so the range follows the database's ordering
    ''' of NENDO. The other two arguments pass through Val. An empty gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ selects every
    ''' eligible insurer in the prefecture. The function returns True once all rows are appended; on
    ''' failure it throws instead of returning False.
    ''' </summary>
    Public Function DNFOS35( _
           ByVal g開始年度 As String, _
           ByVal g終了年度 As String, _
           ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, _
           ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String _
        ) As Boolean

        ' The reader is released in the Finally block, whether or not the loop finishes.
        Dim dr As Odbc.OdbcDataReader = Nothing
        Dim s As String = ""
        ' ss is cleared at the start of each row and holds exactly one record when it is stored in
        ' ary.
        Dim ss As String = ""
        'SQL文
        s = "select "
        ' Every column gets a table prefix alias so the reader can fetch it by a unique name.
        ' N0F511 to N0F515 come from NENF03 and N0F516 to N0F525 come from NENF04.
        s += " tb1.NENDO as tb1_NENDO"
        s += ",tb1.TCD as tb1_TCD"
        s += ",tb1.HCD as tb1_HCD"
        s += ",tb1.N0F511 as tb1_N0F511"
        s += ",tb1.N0F512 as tb1_N0F512"
        s += ",tb1.N0F513 as tb1_N0F513"
        s += ",tb1.N0F514 as tb1_N0F514"
        s += ",tb1.N0F515 as tb1_N0F515"
        s += ",tb2.N0F516 as tb2_N0F516"
        s += ",tb2.N0F517 as tb2_N0F517"
        s += ",tb2.N0F518 as tb2_N0F518"
        s += ",tb2.N0F519 as tb2_N0F519"
        s += ",tb2.N0F520 as tb2_N0F520"
        s += ",tb2.N0F521 as tb2_N0F521"
        s += ",tb2.N0F522 as tb2_N0F522"
        s += ",tb2.N0F523 as tb2_N0F523"
        s += ",tb2.N0F524 as tb2_N0F524"
        s += ",tb2.N0F525 as tb2_N0F525"
        s += ",tb1.TUKI As tb1_TUKI"
        s += " from NENF03 as tb1 "
        ' The inner join keeps only the TCD, HCD and NENDO combinations present in both tables, so
        ' a year missing from either table yields no record.
        s += " inner join NENF04 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.NENDO =  tb2.NENDO"

        ' The two WHERE clauses are identical except for the extra HCD equality filter when an
        ' insurer number is given.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Single quotes in the year bounds are doubled so they stay inside the SQL literals.
            ' Val turns the prefecture text into a number, e.g. "13" gives 13 and non-numeric text
            ' gives 0. A row also needs a matching 保険者マスタ entry and N_FPD = 1 in 報告マスタ, and HCD
            ' values 901 to 914 are always excluded.
            s += " where " _
             & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
             & "  and " _
             & "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString _
             & " and " _
             & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
             & " and " _
             & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
             & " and " _
             & "  HCD=tb1.HCD)=1 and " _
             & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906'" _
             & " and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911'" _
             & " and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"


        Else
            ' The insurer number is also passed through Val and compared as a number, so "0123"
            ' filters on HCD=123.
            s += " where " _
             & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
             & "  and " _
             & "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " " _
             & "  and " _
             & "  tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString _
             & " and " _
             & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
             & " and " _
             & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
             & " and " _
             & "  HCD=tb1.HCD)=1 and " _
             & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906'" _
             & " and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911'" _
             & " and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "


        End If

        DNFOS35 = False

        ' A -1 is passed to ExecuteSql2 along with the query text; any exception from execution or
        ' from the row loop goes to the Catch below.
        Try
            'SQLクエリ実行
            dr = db.ExecuteSql2(s, -1)
            ' With no rows nothing is appended, and the function still returns True.
            If dr.HasRows = True Then

                While dr.Read 'ここから始まります
                    '年度対応
                    Dim month As Date = New Date()
                    If Not IsDBNull(dr("tb1_TUKI")) Then
                        month = dr("tb1_TUKI")
                    End If
                    ' NENDO must convert to Date here; if it cannot, the row aborts the whole call
                    ' through the Catch.
                    Dim bnen As Date = dr("tb1_NENDO")


                    Dim wHCD As String
                    ' An OLDHCD of "0" is treated the same as no old number. In both cases the
                    ' current HCD is used for the record and for keys4.
                    wHCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    If wHCD = "0" Then
                        wHCD = ""
                    End If
                    ' IIf picks OLDHCD when one exists, so a renumbered insurer is exported under
                    ' its old number.
                    Dim whhcd As String = IIf(wHCD <> "", wHCD, dr("tb1_HCD"))

                    ' ReDim Preserve grows every array to an upper bound of DCNT and keeps earlier
                    ' entries. This keeps index DCNT aligned across ary and keys1 to keys5 for the
                    ' same row.
                    DCNT = DCNT + 1

                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    '連番(7-12)
                    ss = ""

                    ' Takes the two characters starting at index 5 of GetWareki's result. A result
                    ' shorter than seven characters throws.
                    ss += GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    ss += "0000"

                    ' The prefecture code is padded to two digits and the insurer code to three,
                    ' e.g. 7 gives "07" and 45 gives "045". A wider value is not cut, so every
                    ' following field would shift right.
                    ss += Integer.Parse(dr("tb1_TCD")).ToString("00").ToString()
                    ss += Integer.Parse(whhcd).ToString("000").ToString()
                    'データ識別番号(13)
                    ss += "F "
                    ' After the data type come a record number "2", today's date as yyMMdd and
                    ' "0000". The insurer field follows: "0" for HCD 0, 888 or 999, otherwise the
                    ' DIV value from 保険者マスタ. IIf evaluates both branches, so DIV is looked up on
                    ' every row. Next come three blank areas of 13, 13 and 8 spaces. The record
                    ' ends with fifteen amounts of 13 characters each. Each amount is a sign
                    ' character ("0" or "-") and a 12-digit absolute value, e.g. -1234 gives
                    ' "-000000001234" and 500 gives "0000000000500".
                    ss += "35"
                    'レコード番号(29-30)
                    ss += "2"
                    '作成日付(31-36)
                    ss += System.DateTime.Today.ToString("yyMMdd").ToString()
                    '作成時刻(37-40)
                    ss += "0000"
                    '介護保険者番号(41-46)
                    ss += IIf(dr("tb1_HCD") = 0 Or dr("tb1_HCD") = 888 Or dr("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0) _
                                                                                                                               .ToString("0").ToString())

                    '居宅サービス
                    ss += "             "
                    '地域密着型
                    ss += "             "
                    '介護予防サービス
                    ss += "        "

                    '居宅サービス介護給付費 11-666
                    ss += IIf(((dr("tb1_N0F511") + 0 >= 0)), "0" _
                                                             & Math.Abs(Decimal.Parse(dr("tb1_N0F511") + 0)) _
                                                             .ToString("000000000000"), "-" _
                                                                                        & Math.Abs(Decimal.Parse(dr("tb1_N0F511") + 0)) _
                                                                                        .ToString("000000000000"))
                    '居宅サービス支給件数 11-711
                    ss += IIf(((dr("tb1_N0F512") + 0 >= 0)), "0" _
                                                             & Math.Abs(Decimal.Parse(dr("tb1_N0F512") + 0)) _
                                                             .ToString("000000000000"), "-" _
                                                                                        & Math.Abs(Decimal.Parse(dr("tb1_N0F512") + 0)) _
                                                                                        .ToString("000000000000"))
                    '居宅サービス単位数 11-756
                    ss += IIf(((dr("tb1_N0F513") + 0 >= 0)), "0" _
                                                             & Math.Abs(Decimal.Parse(dr("tb1_N0F513") + 0)) _
                                                             .ToString("000000000000"), "-" _
                                                                                        & Math.Abs(Decimal.Parse(dr("tb1_N0F513") + 0)) _
                                                                                        .ToString("000000000000"))
                    '地域密着型介護給付費 11-801
                    ss += IIf(((dr("tb1_N0F514") + 0 >= 0)), "0" _
                                                             & Math.Abs(Decimal.Parse(dr("tb1_N0F514") + 0)) _
                                                             .ToString("000000000000"), "-" _
                                                                                        & Math.Abs(Decimal.Parse(dr("tb1_N0F514") + 0)) _
                                                                                        .ToString("000000000000"))
                    '地域密着型支給件数 11-846
                    ss += IIf(((dr("tb1_N0F515") + 0 >= 0)), "0" _
                                                             & Math.Abs(Decimal.Parse(dr("tb1_N0F515") + 0)) _
                                                             .ToString("000000000000"), "-" _
                                                                                        & Math.Abs(Decimal.Parse(dr("tb1_N0F515") + 0)) _
                                                                                        .ToString("000000000000"))
                    '地域密着型単位数 11-891
                    ss += IIf(((dr("tb2_N0F516") + 0 >= 0)), "0" _
                                                             & Math.Abs(Decimal.Parse(dr("tb2_N0F516") + 0)) _
                                                             .ToString("000000000000"), "-" _
                                                                                        & Math.Abs(Decimal.Parse(dr("tb2_N0F516") + 0)) _
                                                                                        .ToString("000000000000"))
                    '介護予防サービス介護給付費 11-936
                    ss += IIf(((dr("tb2_N0F517") + 0 >= 0)), "0" _
                                                             & Math.Abs(Decimal.Parse(dr("tb2_N0F517") + 0)) _
                                                             .ToString("000000000000"), "-" _
                                                                                        & Math.Abs(Decimal.Parse(dr("tb2_N0F517") + 0)) _
                                                                                        .ToString("000000000000"))
                    '介護予防サービス支給件数 11-981
                    ss += IIf(((dr("tb2_N0F518") + 0 >= 0)), "0" _
                                                             & Math.Abs(Decimal.Parse(dr("tb2_N0F518") + 0)) _
                                                             .ToString("000000000000"), "-" _
                                                                                        & Math.Abs(Decimal.Parse(dr("tb2_N0F518") + 0)) _
                                                                                        .ToString("000000000000"))
                    '介護予防サービス単位数 11-1026
                    ss += IIf(((dr("tb2_N0F519") + 0 >= 0)), "0" _
                                                             & Math.Abs(Decimal.Parse(dr("tb2_N0F519") + 0)) _
                                                             .ToString("000000000000"), "-" _
                                                                                        & Math.Abs(Decimal.Parse(dr("tb2_N0F519") + 0)) _
                                                                                        .ToString("000000000000"))
                    '地域密着型介護予防介護給付費 11-1071
                    ss += IIf(((dr("tb2_N0F520") + 0 >= 0)), "0" _
                                                             & Math.Abs(Decimal.Parse(dr("tb2_N0F520") + 0)) _
                                                             .ToString("000000000000"), "-" _
                                                                                        & Math.Abs(Decimal.Parse(dr("tb2_N0F520") + 0)) _
                                                                                        .ToString("000000000000"))
                    '地域密着型介護予防支給件数 11-1116
                    ss += IIf(((dr("tb2_N0F521") + 0 >= 0)), "0" _
                                                             & Math.Abs(Decimal.Parse(dr("tb2_N0F521") + 0)) _
                                                             .ToString("000000000000"), "-" _
                                                                                        & Math.Abs(Decimal.Parse(dr("tb2_N0F521") + 0)) _
                                                                                        .ToString("000000000000"))
                    '地域密着型介護予防単位数 11-1161
                    ss += IIf(((dr("tb2_N0F522") + 0 >= 0)), "0" _
                                                             & Math.Abs(Decimal.Parse(dr("tb2_N0F522") + 0)) _
                                                             .ToString("000000000000"), "-" _
                                                                                        & Math.Abs(Decimal.Parse(dr("tb2_N0F522") + 0)) _
                                                                                        .ToString("000000000000"))
                    '居宅介護支援介護給付費 11-1206
                    ss += IIf(((dr("tb2_N0F523") + 0 >= 0)), "0" _
                                                             & Math.Abs(Decimal.Parse(dr("tb2_N0F523") + 0)) _
                                                             .ToString("000000000000"), "-" _
                                                                                        & Math.Abs(Decimal.Parse(dr("tb2_N0F523") + 0)) _
                                                                                        .ToString("000000000000"))
                    '居宅介護支援介護予防給付費 11-1251
                    ss += IIf(((dr("tb2_N0F524") + 0 >= 0)), "0" _
                                                             & Math.Abs(Decimal.Parse(dr("tb2_N0F524") + 0)) _
                                                             .ToString("000000000000"), "-" _
                                                                                        & Math.Abs(Decimal.Parse(dr("tb2_N0F524") + 0)) _
                                                                                        .ToString("000000000000"))
                    '居宅介護支援支給件数 11-1296
                    ss += IIf(((dr("tb2_N0F525") + 0 >= 0)), "0" _
                                                             & Math.Abs(Decimal.Parse(dr("tb2_N0F525") + 0)) _
                                                             .ToString("000000000000"), "-" _
                                                                                        & Math.Abs(Decimal.Parse(dr("tb2_N0F525") + 0)) _
                                                                                        .ToString("000000000000"))

                    ' When TUKI was null or held the default date, keys1 falls back to the year of
                    ' NENDO.
                    If month = Nothing Then
                        keys1(DCNT) = bnen.ToString("yyyy")
                    Else
                        keys1(DCNT) = month.ToString("yyyy")
                    End If
                    ' keys2 is "161" for HCD 0, "162" for 999, "163" for 888 and "261" for any
                    ' other insurer. These are the same three special codes that get "0" in the
                    ' insurer field.
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "161", _
                                 IIf(dr("tb1_HCD") = 999, "162", _
                                 IIf(dr("tb1_HCD") = 888, "163", "261")))
                    ' keys3 and keys4 use the same padding as the record body, so the keys match
                    ' the prefecture and insurer digits inside ary for the same index.
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString()
                    keys4(DCNT) = Integer.Parse(whhcd).ToString("000").ToString()
                    keys5(DCNT) = "35"
                    ' The record is stored last, once all the keys for this index are set.
                    ary(DCNT) = ss

                End While
            End If

            'ここまでで終了します

        Catch ex As Exception
            ' The original exception is kept as InnerException; only the message gets the method
            ' name prefixed.
            Throw New Exception("DNFOS35 " & ex.Message, ex)

        Finally

            'エラーの場合もクローズ処理を実施する
            If dr IsNot Nothing Then
                ' The reader is disposed here on both the success and the error path.
                dr.Dispose()
            End If

        End Try

        ' This line is reached only when no exception escaped the Try block.
        DNFOS35 = True

    End Function
End Class
End Namespace
