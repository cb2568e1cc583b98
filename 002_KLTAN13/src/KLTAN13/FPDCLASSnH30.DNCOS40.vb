' Builds fixed-width "40" records for a dental receipt data layout (per its own summary), one per
' insurer and fiscal-year row. It reads joined totals from NENC05, NENC02, NENC03 and NENC04 and
' filters them by a year range, a prefecture code and an optional insurer code. Each row becomes a
' text line in ary, with matching sort or grouping keys in keys1 to keys5 at the same index. DCNT
' and these arrays live outside the method, so each call appends after whatever earlier calls
' stored. Any failure surfaces as an exception; otherwise the result is True.
Option Explicit On

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>国保：歯科レセプトＣ＠データレイアウト（４０）</summary>
    Public Function DNCOS40(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' Declared outside the Try so the Finally block can dispose the reader even when execution
        ' or reading fails.
        Dim dtr As Odbc.OdbcDataReader = Nothing

        Dim strSQL As String = ""
        Dim buf As String = ""

        ' The column aliases carry a tb1_/tb2_/tb3_/tb4_ prefix so the reader can tell which
        ' joined table each amount came from; the record code below reads them by these exact
        ' alias names.
        strSQL = "select "
        strSQL &= " tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.N0C597 as tb1_N0C597"
        strSQL &= ",tb1.N0C598 as tb1_N0C598"
        strSQL &= ",tb1.N0C599 as tb1_N0C599"
        strSQL &= ",tb1.N0C600 as tb1_N0C600"
        strSQL &= ",tb2.N0C586 as tb2_N0C586"
        strSQL &= ",tb3.N0C587 as tb3_N0C587"
        strSQL &= ",tb3.N0C588 as tb3_N0C588"
        strSQL &= ",tb3.N0C589 as tb3_N0C589"
        strSQL &= ",tb3.N0C590 as tb3_N0C590"
        strSQL &= ",tb3.N0C591 as tb3_N0C591"
        strSQL &= ",tb3.N0C592 as tb3_N0C592"
        strSQL &= ",tb4.N0C593 as tb4_N0C593"
        strSQL &= ",tb4.N0C594 as tb4_N0C594"
        strSQL &= ",tb4.N0C595 as tb4_N0C595"
        strSQL &= ",tb4.N0C596 as tb4_N0C596"
        strSQL &= ",tb1.TUKI As tb1_TUKI"
        strSQL &= " from NENC05 as tb1 "
        ' Inner joins on TCD, HCD and NENDO, so a NENC05 row with no matching row in any one of
        ' the other three tables produces no record at all.
        strSQL &= " inner join NENC02 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.NENDO =  tb2.NENDO"
        strSQL &= " inner join NENC03 as tb3 on tb1.TCD =  tb3.TCD and tb1.HCD =  tb3.HCD and tb1.NENDO =  tb3.NENDO"
        strSQL &= " inner join NENC04 as tb4 on tb1.TCD =  tb4.TCD and tb1.HCD =  tb4.HCD and tb1.NENDO =  tb4.NENDO"
        ' An empty insurer code selects every insurer of the prefecture; otherwise the query adds
        ' an HCD filter.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then

            ' Year bounds are quoted with single quotes doubled. The prefecture goes through Val,
            ' so "13" or "013" both become TCD=13 and non-numeric text becomes 0. Rows need an
            ' insurer-master entry and a report-master N_FPD of exactly 1; a missing report-master
            ' row compares as null and drops the row. HCD 901 through 914 are always excluded.
            strSQL &= " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'  " _
                             & " and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" _
                             & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                             & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
                             & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else

            ' Same filter as the branch above, plus an unquoted numeric HCD produced by Val, so
            ' "0123" becomes HCD=123.
            strSQL &= " where  tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'  " _
                             & " and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "  " _
                             & " and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & "" _
                             & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                             & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
                             & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        Dim returnVal As Boolean = False

        Try
            ' The reader is consumed forward-only in a single pass; nothing is buffered apart from
            ' the arrays filled below.
            dtr = db.ExecuteSql2(strSQL)

            ' With no rows, nothing is appended, DCNT keeps its value, and the method still
            ' returns True.
            If dtr.HasRows Then

                Dim nengetu As Date
                Dim nendo As Date
                Dim oldHCD As String
                Dim hcd As String

                While dtr.Read()

                    ' Resetting to Nothing sets the Date to DateTime.MinValue. This keeps the
                    ' previous row's month from carrying over when TUKI is null, and the check
                    ' before keys1 relies on it.
                    nengetu = Nothing
                    If IsDBNull(dtr.Item("tb1_TUKI")) Then
                    Else
                        nengetu = dtr.Item("tb1_TUKI")
                    End If
                    nendo = dtr.Item("tb1_NENDO")

                    ' Looks up the insurer's OLDHCD. When it is present and not "0", it replaces
                    ' HCD in both the record and keys4, so a renumbered insurer is reported under
                    ' its earlier code.
                    oldHCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & dtr.Item("tb1_TCD") & " and " & "HCD=" & dtr.Item("tb1_HCD"))
                    If oldHCD = "0" Then oldHCD = ""
                    hcd = IIf(oldHCD <> "", oldHCD, dtr.Item("tb1_HCD"))

                    ' Incremented before the ReDim so the new upper bound is exactly the slot this
                    ' row writes; earlier slots are preserved.
                    DCNT += 1

                    ReDim Preserve ary(DCNT)

                    ' All key arrays are resized in step with ary so that one index ties a record
                    ' to its keys.
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)


                    ' The record begins with two characters taken from index 5 of GetWareki's
                    ' string for NENDO. Then come "0000", TCD as 2 digits and the chosen HCD as 3
                    ' digits (e.g. TCD 13 and HCD 45 give "13045"), followed by fixed codes,
                    ' today's yyMMdd, and a one-digit insurer division. That digit is "0" for HCD
                    ' 0, 888 and 999, and the master's DIV otherwise. Blank fields of 13, 13 and 8
                    ' spaces follow.
                    buf = ""

                    ''１～９　レコード番号
                    buf &= GetWareki(dtr.Item("tb1_NENDO")).Substring(5, 2)
                    buf &= "0000"

                    buf &= Integer.Parse(dtr.Item("tb1_TCD")).ToString("00").ToString

                    buf &= Integer.Parse(hcd).ToString("000").ToString

                    ' After the header come 15 amount fields, each 13 characters wide: a sign
                    ' character ("0" for zero or positive, "-" for negative) then the absolute
                    ' value zero-padded to 12 digits. For example, 5678 gives "0000000005678" and
                    ' -1234 gives "-000000001234". Magnitudes over 12 digits print in full and
                    ' lengthen the line.
                    buf &= "C "

                    ''１１～１２　レコード種別コード
                    buf &= "40"

                    ''１３　一連番号
                    buf &= "2"

                    ''１４～１９　処理年月日
                    buf &= Date.Today.ToString("yyMMdd").ToString

                    ''２０～２３　レセプト番号（処理年月＋機能記録区分＋データ区分）
                    buf &= "0000"

                    ''２４～檪１，３　保険者番号区分
                    buf &= IIf(dtr.Item("tb1_HCD") = 0 Or dtr.Item("tb1_HCD") = 888 Or dtr.Item("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & dtr.Item("tb1_TCD") & " And " & "HCD" & "=" & dtr.Item("tb1_HCD")) + 0).ToString("0").ToString)

                    ''檪２～檪１１　保険者番号
                    buf &= "             "

                    ''檪１２～檪１４　保険者授権番号
                    buf &= "             "

                    ''檪１５～檪１８　レセプト種別１
                    ''檪１９～檪２０　保険種別
                    buf &= "        "

                    ''檪２１～檪１　食事療養
                    ''檪２～檪１４　食事療養　件数
                    ''檪１５～晒４　食事療養　費用額
                    buf &= IIf(dtr.Item("tb2_N0C586") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dtr.Item("tb2_N0C586") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dtr.Item("tb2_N0C586") + 0)).ToString("000000000000"))

                    ''晒５～檪１　食事療養標準負担額
                    ''檪２～檪１０　食事療養標準負担額　件数
                    ''檪１１～檪１４　食事療養標準負担額　費用額
                    buf &= IIf(dtr.Item("tb3_N0C587") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dtr.Item("tb3_N0C587") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dtr.Item("tb3_N0C587") + 0)).ToString("000000000000"))

                    ''檪１５～檪１　療養の給付
                    ''檪２～檪１０　療養の給付　件数
                    ''檪１１～檪１４　療養の給付　費用額
                    buf &= IIf(dtr.Item("tb3_N0C588") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dtr.Item("tb3_N0C588") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dtr.Item("tb3_N0C588") + 0)).ToString("000000000000"))

                    ''檪１５～檪１　療養の現金給付
                    ''檪２～檪１０　療養の現金給付　件数
                    ''檪１１～檪１４　療養の現金給付　費用額
                    buf &= IIf(dtr.Item("tb3_N0C589") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dtr.Item("tb3_N0C589") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dtr.Item("tb3_N0C589") + 0)).ToString("000000000000"))

                    ''檪１５～檪１　一部負担金
                    ''檪２～檪１０　一部負担金　件数
                    ''檪１１～檪１４　一部負担金　費用額
                    buf &= IIf(dtr.Item("tb3_N0C590") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dtr.Item("tb3_N0C590") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dtr.Item("tb3_N0C590") + 0)).ToString("000000000000"))

                    ''檪１５～檪３　一部負担金
                    ''檪４　（全額負担）
                    ''檪５～檪１０　件数
                    ''檪１１～檪１４　費用額
                    buf &= IIf(dtr.Item("tb3_N0C591") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dtr.Item("tb3_N0C591") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dtr.Item("tb3_N0C591") + 0)).ToString("000000000000"))

                    ''檪１５～檪１　診療
                    ''檪２～檪１０　診療　件数
                    ''檪１１～檪１４　診療　費用額
                    buf &= IIf(dtr.Item("tb3_N0C592") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dtr.Item("tb3_N0C592") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dtr.Item("tb3_N0C592") + 0)).ToString("000000000000"))

                    ''檪１５～檪１　調剤
                    ''檪２～檪１０　調剤　件数
                    ''檪１１～檪１４　調剤　費用額
                    buf &= IIf(dtr.Item("tb4_N0C593") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dtr.Item("tb4_N0C593") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dtr.Item("tb4_N0C593") + 0)).ToString("000000000000"))

                    ''檪１５～檪１　歯科診療
                    ''檪２～檪１０　歯科診療　件数
                    ''檪１１～檪１４　歯科診療　費用額
                    buf &= IIf(dtr.Item("tb4_N0C594") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dtr.Item("tb4_N0C594") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dtr.Item("tb4_N0C594") + 0)).ToString("000000000000"))


                    ''檪１５～檪１　月遅れ
                    ''檪２～檪１０　月遅れ　件数
                    ''檪１１～檪１４　月遅れ　費用額
                    buf &= IIf(dtr.Item("tb4_N0C595") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dtr.Item("tb4_N0C595") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dtr.Item("tb4_N0C595") + 0)).ToString("000000000000"))

                    ''檪１５～檪１　訪問看護療養
                    ''檪２～檪１０　訪問看護療養　件数
                    ''檪１１～檪１４　訪問看護療養　費用額
                    buf &= IIf(dtr.Item("tb4_N0C596") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dtr.Item("tb4_N0C596") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dtr.Item("tb4_N0C596") + 0)).ToString("000000000000"))


                    ''檪１５～檪１　再審査等の請求
                    ''檪２～檪１０　再審査等の請求　件数
                    ''檪１１～檪１４　再審査等の請求　費用額
                    buf &= IIf(dtr.Item("tb1_N0C597") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dtr.Item("tb1_N0C597") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dtr.Item("tb1_N0C597") + 0)).ToString("000000000000"))

                    ''檪１５～檪１　縦覧分
                    ''檪２～檪１０　縦覧分　件数
                    ''檪１１～檪１４　縦覧分　費用額
                    buf &= IIf(dtr.Item("tb1_N0C598") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dtr.Item("tb1_N0C598") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dtr.Item("tb1_N0C598") + 0)).ToString("000000000000"))

                    ''檪１５～檪１　高額療養費
                    ''檪２～檪１０　高額療養費　件数
                    ''檪１１～檪１４　高額療養費　費用額
                    buf &= IIf(dtr.Item("tb1_N0C599") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dtr.Item("tb1_N0C599") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dtr.Item("tb1_N0C599") + 0)).ToString("000000000000"))

                    ''檪１５～檪１　高額介護合算療養費
                    ''檪２～檪１０　高額介護合算療養費　件数
                    ''檪１１～檪１４　高額介護合算療養費　費用額
                    buf &= IIf(dtr.Item("tb1_N0C600") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dtr.Item("tb1_N0C600") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dtr.Item("tb1_N0C600") + 0)).ToString("000000000000"))

                    ' A null TUKI left nengetu at MinValue, so the year key then comes from NENDO.
                    ' Otherwise it is the year of TUKI.
                    If nengetu = DateTime.MinValue Then
                        keys1(DCNT) = nendo.ToString("yyyy")
                    Else
                        keys1(DCNT) = nengetu.ToString("yyyy")
                    End If
                    ' Category key by the stored HCD, not the old code: 0 gives "131", 999 gives
                    ' "132", 888 gives "133", and any other insurer gives "231".
                    keys2(DCNT) = IIf(dtr.Item("tb1_HCD") = 0, "131", IIf(dtr.Item("tb1_HCD") = 999, "132", IIf(dtr.Item("tb1_HCD") = 888, "133", "231")))
                    keys3(DCNT) = Integer.Parse(dtr.Item("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(hcd).ToString("000").ToString
                    keys5(DCNT) = "40"

                    ' Stored last, so a row that throws partway leaves this slot empty while its
                    ' key slots may already be set; the exception then ends the whole call.
                    ary(DCNT) = buf

                End While

            End If

        Catch ex As Exception
            ' Prefixes the method name and keeps the original exception as InnerException; the
            ' Finally block still disposes the reader before the exception propagates.
            Throw New Exception("DNCOS40 " & ex.Message, ex)
        Finally
            If dtr IsNot Nothing Then dtr.Dispose()
        End Try

        ' Reached only when no exception was thrown. The return value is therefore always True,
        ' and callers learn of failure only through the exception.
        returnVal = True
        Return returnVal

    End Function
End Class
End Namespace
