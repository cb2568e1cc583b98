' Builds one fixed-width text record per matching row of GETUF03 and appends it to the class's
' shared arrays for the requested month range and prefecture, optionally narrowed to one insurer.
' For each row read, the method increments DCNT, grows ary and keys0 to keys5 with ReDim Preserve,
' and fills the new slot. The record text goes into ary, and the sort or lookup keys go into keys1
' to keys5. Nothing is reset, so repeated calls append after earlier results. Formatting depends
' on Refer, GetWareki, GetWarekiYM, HIdukeWA and db from elsewhere in the class.
Namespace KLTAN13
Partial Public Class FPDCLASSg

    '取得データ

    Public Function DGFOS34(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' strSQL accumulates the query text, and strWRK is cleared for each row before that row's
        ' record is built.
        Dim strSQL As String = ""
        Dim strWRK As String = ""
        ' The reader is declared outside the Try so that the Finally block can dispose it even
        ' when the query or a row fails.
        Dim reader As Odbc.OdbcDataReader = Nothing '2016/2/5

        '請求単位ごとの明細
        strSQL = "select "
        ' The key columns come first, followed by the fifteen columns G0F496 to G0F510, which
        ' become the count and amount fields of each record in this order.
        strSQL &= " tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TUKI as tb1_TUKI"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        '★2017/01/10 依頼者府県の取得データの内容はすべて請求内訳書の金額を取得するよう変更
        strSQL &= ",tb1.G0F496 as tb1_G0F496"
        strSQL &= ",tb1.G0F497 as tb1_G0F497"
        strSQL &= ",tb1.G0F498 as tb1_G0F498"
        strSQL &= ",tb1.G0F499 as tb1_G0F499"
        strSQL &= ",tb1.G0F500 as tb1_G0F500"
        strSQL &= ",tb1.G0F501 as tb1_G0F501"
        strSQL &= ",tb1.G0F502 as tb1_G0F502"
        strSQL &= ",tb1.G0F503 as tb1_G0F503"
        strSQL &= ",tb1.G0F504 as tb1_G0F504"
        strSQL &= ",tb1.G0F505 as tb1_G0F505"
        strSQL &= ",tb1.G0F506 as tb1_G0F506"
        strSQL &= ",tb1.G0F507 as tb1_G0F507"
        strSQL &= ",tb1.G0F508 as tb1_G0F508"
        strSQL &= ",tb1.G0F509 as tb1_G0F509"
        strSQL &= ",tb1.G0F510 as tb1_G0F510"
        strSQL &= " from GETUF03 as tb1 "


        ' An empty insurer number selects every insurer in the prefecture. Otherwise the two
        ' branches differ only by the extra HCD condition.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' The BETWEEN bounds are inclusive string literals, and doubling any single quote
            ' keeps the value inside the literal.
            strSQL = strSQL & " where " & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'  "
            ' Integer.Parse normalises the prefecture number, so "07" becomes 7. A non-numeric
            ' value throws here, before the Try, so that error is not wrapped with the method
            ' name.
            strSQL = strSQL & " and   tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString
            ' A row is kept only when its prefecture and insurer pair exists in the insurer
            ' master.
            strSQL = strSQL & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            ' The subquery must yield 1. When the report master has no matching row, the
            ' comparison is with NULL, is not true, and the row is dropped.
            strSQL = strSQL & " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD  " & _
                              " and   HCD=tb1.HCD)=1"
            ' Insurer codes 901 to 914 are excluded by string comparison, while codes such as 888
            ' or 999 still pass.
            strSQL = strSQL & " and  " & _
                            "(tb1.HCD<>'901'" & _
                            " and tb1.HCD<>'902'" & _
                            " and tb1.HCD<>'903'" & _
                            " and tb1.HCD<>'904'" & _
                            " and tb1.HCD<>'905'" & _
                            " and tb1.HCD<>'906'" & _
                            " and tb1.HCD<>'907'" & _
                            " and tb1.HCD<>'908'" & _
                            " and tb1.HCD<>'909'" & _
                            " and tb1.HCD<>'910'" & _
                            " and tb1.HCD<>'911'" & _
                            " and tb1.HCD<>'912'" & _
                            " and tb1.HCD<>'913'" & _
                            " and tb1.HCD<>'914')"
        Else
            strSQL = strSQL & " where " & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'  "
            strSQL = strSQL & " and   tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "  "
            ' The insurer number is parsed the same way as the prefecture number, so "012" becomes
            ' 12.
            strSQL = strSQL & " and   tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString
            strSQL = strSQL & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            strSQL = strSQL & " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD  " & _
                              " and   HCD=tb1.HCD)=1"
            strSQL = strSQL & " and  " & _
                            "(tb1.HCD<>'901'" & _
                            " and tb1.HCD<>'902'" & _
                            " and tb1.HCD<>'903'" & _
                            " and tb1.HCD<>'904'" & _
                            " and tb1.HCD<>'905'" & _
                            " and tb1.HCD<>'906'" & _
                            " and tb1.HCD<>'907'" & _
                            " and tb1.HCD<>'908'" & _
                            " and tb1.HCD<>'909'" & _
                            " and tb1.HCD<>'910'" & _
                            " and tb1.HCD<>'911'" & _
                            " and tb1.HCD<>'912'" & _
                            " and tb1.HCD<>'913'" & _
                            " and tb1.HCD<>'914') "
        End If

        DGFOS34 = False
        Try
            ' The rows are read forward only, one record per row.
            reader = db.ExecuteSql2(strSQL) ' データ取得
            Dim wCHK As String
            ' With no rows, the arrays and DCNT are left untouched and the method still returns
            ' True.
            If reader.HasRows = True Then           ' データが存在する場合の処理

                While reader.Read = True

                    Dim DD01 As Date                      'データの更新日時
                    DD01 = reader("tb1_TUKI")
                    Dim NNDD01 As Date                      '年度の更新日時
                    NNDD01 = reader("tb1_NENDO")
                    '2016/4/8 
                    wCHK = Refer("保険者マスタ", "OLDHCD", "TCD=" & reader("tb1_TCD") & " and " & "HCD=" & reader("tb1_HCD"))
                    If wCHK = "0" Then
                        wCHK = ""
                    End If
                    Dim wHCD As String

                    wHCD = IIf(wCHK <> "", wCHK, reader("tb1_HCD"))


                    ' DCNT is incremented before the resize, so the new slot is index DCNT and
                    ' earlier entries are preserved. keys0 is resized but never assigned by this
                    ' method.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)        ' キーの配列を１つ増やす
                    ReDim Preserve keys0(DCNT)        ' 元号配列を１つ増やす
                    ReDim Preserve keys1(DCNT)        ' 年の配列を１つ増やす
                    ReDim Preserve keys2(DCNT)        '  の配列を１つ増やす
                    ReDim Preserve keys3(DCNT)        ' 都道府県番号の配列を１つ増やす
                    ReDim Preserve keys4(DCNT)        ' 保険者番号の配列を１つ増やす
                    ReDim Preserve keys5(DCNT)        ' 文字列の配列を１つ増やす
                    strWRK = ""

                    '年月
                    strWRK &= GetWareki(reader("tb1_NENDO")).Substring(5, 2)
                    strWRK &= GetWarekiYM(reader("tb1_TUKI")).Substring(5, 4)

                    '都道府県番号
                    strWRK &= Integer.Parse(reader("tb1_TCD")).ToString("00").ToString

                    '保険者番号
                    strWRK &= Integer.Parse(wHCD).ToString("000").ToString
                    ' Fixed literals follow, then today's date as six digits yyMMdd, so the record
                    ' changes with the run date.
                    strWRK &= "F "
                    strWRK &= "34"
                    strWRK &= "1"
                    strWRK &= Date.Today.ToString("yyMMdd").ToString

                    '請求年月を施術月の月遅れ
                    '★2016/12/21 2002年6月診療分よりオンレセデータの提供月を施術月の1か月遅れから2か月遅れに変更 
                    strWRK &= IIf(DD01.ToString("yyyyMMdd").ToString >= "20020601", GetWarekiYM(HIdukeWA(reader("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(reader("tb1_TUKI"), -2, "M")).Substring(5, 4))

                    '事業主体（府県番号と都道府県名）のセット
                    strWRK &= IIf(reader("tb1_HCD") >= "001" And reader("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & reader("tb1_TCD") & " and " & "HCD" & "=" & reader("tb1_HCD")), " ")

                    '空白（ダミー）のセット
                    strWRK &= "             "  ' １３桁
                    strWRK &= "             "  ' １３桁
                    strWRK &= "        "      '  ８桁

                    '右詰で0がセット
                    '★2017/01/10 上記L009の金額項目は、請求内訳書と同じ金額を指定する
                    '医科（件数）
                    strWRK &= IIf(reader("tb1_G0F496") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_G0F496") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(reader("tb1_G0F496") + 0)).ToString("000000000000").ToString)
                    '医科（金額）
                    strWRK &= IIf(reader("tb1_G0F497") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_G0F497") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(reader("tb1_G0F497") + 0)).ToString("000000000000").ToString)
                    '入院（件数）
                    strWRK &= IIf(reader("tb1_G0F498") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_G0F498") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(reader("tb1_G0F498") + 0)).ToString("000000000000").ToString)
                    '入院（金額）
                    strWRK &= IIf(reader("tb1_G0F499") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_G0F499") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(reader("tb1_G0F499") + 0)).ToString("000000000000").ToString)
                    '通院（件数）
                    strWRK &= IIf(reader("tb1_G0F500") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_G0F500") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(reader("tb1_G0F500") + 0)).ToString("000000000000").ToString)
                    '通院（金額）
                    strWRK &= IIf(reader("tb1_G0F501") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_G0F501") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(reader("tb1_G0F501") + 0)).ToString("000000000000").ToString)
                    '訪問診療及び
                    '往診（件数）
                    strWRK &= IIf(reader("tb1_G0F502") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_G0F502") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(reader("tb1_G0F502") + 0)).ToString("000000000000").ToString)
                    '訪問診療及び
                    '往診（金額）
                    strWRK &= IIf(reader("tb1_G0F503") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_G0F503") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(reader("tb1_G0F503") + 0)).ToString("000000000000").ToString)

                    '歯科（件数）
                    strWRK &= IIf(reader("tb1_G0F504") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_G0F504") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(reader("tb1_G0F504") + 0)).ToString("000000000000").ToString)
                    '歯科（金額）
                    strWRK &= IIf(reader("tb1_G0F505") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_G0F505") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(reader("tb1_G0F505") + 0)).ToString("000000000000").ToString)
                    '歯科（訪問件数）
                    strWRK &= IIf(reader("tb1_G0F506") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_G0F506") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(reader("tb1_G0F506") + 0)).ToString("000000000000").ToString)
                    '歯科（訪問金額）
                    strWRK &= IIf(reader("tb1_G0F507") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_G0F507") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(reader("tb1_G0F507") + 0)).ToString("000000000000").ToString)

                    '保険外（件数）
                    strWRK &= IIf(reader("tb1_G0F508") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_G0F508") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(reader("tb1_G0F508") + 0)).ToString("000000000000").ToString)
                    '保険外（金額）
                    strWRK &= IIf(reader("tb1_G0F509") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_G0F509") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(reader("tb1_G0F509") + 0)).ToString("000000000000").ToString)

                    '保険内容等（件数）
                    strWRK &= IIf(reader("tb1_G0F510") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(reader("tb1_G0F510") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(reader("tb1_G0F510") + 0)).ToString("000000000000").ToString)

                    ' keys1 takes the four-digit year of the month column. The NENDO branch is
                    ' reached only if that test is true.
                    If IsDBNull(DD01) = True Then
                        keys1(DCNT) = NNDD01.ToString("yyyy") '年度
                    Else
                        keys1(DCNT) = DD01.ToString("yyyy") '年度
                    End If

                    ' keys2 is chosen from the row's own HCD. 0 gives "2F1", 999 gives "2F2", 888
                    ' gives "2F3", and any other value gives "2F4", so "888" yields "2F3".
                    keys2(DCNT) = IIf(reader("tb1_HCD") = 0, "2F1", IIf(reader("tb1_HCD") = 999, "2F2", IIf(reader("tb1_HCD") = 888, "2F3", "2F4")))

                    '保険者都道府県報告データRef001

                    '都道府県番号
                    keys3(DCNT) = Integer.Parse(reader("tb1_TCD")).ToString("00").ToString
                    '保険者番号
                    keys4(DCNT) = Integer.Parse(wHCD).ToString("000").ToString
                    ' keys5 carries the same "34" that is written into the record body.
                    keys5(DCNT) = "34" '文字列
                    ' The finished record is stored at the same index as its keys, keeping all the
                    ' arrays aligned.
                    ary(DCNT) = strWRK

                End While
            End If

        Catch ex As Exception
            ' The error is rethrown with the method name prepended, and the original is kept as
            ' the inner exception.
            Throw New Exception("DGFOS34 " & ex.Message, ex)
        Finally
            ' Disposing in Finally closes the reader whether the loop finished or threw.
            If Not reader Is Nothing Then
                reader.Dispose()
            End If
        End Try
        ' The method reaches this line only without an exception, so callers see either True or an
        ' exception and never False.
        DGFOS34 = True
    End Function
End Class
End Namespace
