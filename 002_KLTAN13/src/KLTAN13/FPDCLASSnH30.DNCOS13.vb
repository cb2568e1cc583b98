' Turns a year-range query over NENC0 joined to NENC02 into fixed-width text records and appends
' each record and its key fields to class-level arrays. The query is filtered by prefecture number
' and, optionally, one insurer number. It keeps only insurers found in 保険者マスタ whose 報告マスタ N_FPD is
' 1, and it drops HCD 901 through 914. For each row, the function works out an insurer code
' through Refer, builds the record string, and grows ary and keys0 to keys5 in step with the
' shared counter DCNT. Because DCNT and the arrays are shared class state, each call extends
' whatever earlier calls left in them.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30
    '公費負担者番号レコード作成
    Public Function DNCOS13(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                              ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim outrec As String = ""
        ' Each column is aliased with its table prefix, so the reader lookups below use
        ' unambiguous names across the join.
        strSQL = "select "
        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.N0C181 as tb1_N0C181"
        strSQL += ",tb1.N0C182 as tb1_N0C182"
        strSQL += ",tb1.N0C183 as tb1_N0C183"
        strSQL += ",tb1.N0C184 as tb1_N0C184"
        strSQL += ",tb1.N0C185 as tb1_N0C185"
        strSQL += ",tb1.N0C186 as tb1_N0C186"
        strSQL += ",tb2.N0C187 as tb2_N0C187"
        strSQL += ",tb2.N0C188 as tb2_N0C188"
        strSQL += ",tb2.N0C189 as tb2_N0C189"
        strSQL += ",tb2.N0C190 as tb2_N0C190"
        strSQL += ",tb2.N0C191 as tb2_N0C191"
        strSQL += ",tb2.N0C192 as tb2_N0C192"
        strSQL += ",tb2.N0C193 as tb2_N0C193"
        strSQL += ",tb2.N0C194 as tb2_N0C194"
        strSQL += ",tb2.N0C195 as tb2_N0C195"
        strSQL += ",tb1.TUKI As tb1_TUKI"
        strSQL += " from NENC0 as tb1 "
        ' The join uses all three keys, so each NENC0 row pairs only with the NENC02 row for the
        ' same prefecture, insurer and year.
        strSQL += " inner join NENC02 as tb2 on " _
               & "tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and " _
               & "tb1.NENDO =  tb2.NENDO"
        ' An empty insurer number selects every insurer in the prefecture. The years are quoted
        ' with their single quotes doubled, while the prefecture number goes through Val, so text
        ' such as "31x" becomes 31 and non-numeric text becomes 0.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSQL = strSQL & " where " _
               & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
               & "  and " _
               & "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " and " _
               & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " _
               & " tb1.HCD and TCD=tb1.TCD) " _
               & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
               & " and   HCD=tb1.HCD)=1 and " _
               & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and " _
               & "tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and " _
               & "tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and " _
               & "tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and " _
               & "tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' This filter is the same as above, plus an exact match on the given insurer number,
            ' which is also passed through Val.
            strSQL = strSQL & " where " _
               & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
               & "  and " _
               & "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "   and " _
               & "  tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & " and " _
               & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " _
               & " tb1.HCD and TCD=tb1.TCD) " _
               & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
               & " and   HCD=tb1.HCD)=1 and " _
               & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and " _
               & "tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and " _
               & "tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and " _
               & "tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and " _
               & "tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If


        ' Any failure inside the Try is rethrown, so the caller either gets True or an exception.
        DNCOS13 = False

        Try
            dr = db.ExecuteSql2(strSQL, -1)
            If dr.HasRows = True Then
                Dim aryHCD As String
                Dim YYMM As Date  'レセプト年月
                Dim nendo As Date
                Dim wString As String = "0"
                '二次受診率  公費　レコード作成を行います。
                While dr.Read
                    ' YYMM is reset for every row so that a row with a null TUKI does not reuse
                    ' the month from the previous row. The Nothing test further down depends on
                    ' this reset.
                    YYMM = Nothing
                    If Not IsDBNull(dr("tb1_TUKI")) Then
                        YYMM = CDate(dr("tb1_TUKI"))
                    End If
                    ' NENDO must convert with CDate, or the whole run stops at this row.
                    nendo = CDate(dr("tb1_NENDO"))
                    '二次受診率テーブルではＨＣＤが数値で設定されている
                    '入力画面で旧ＨＣＤが設定されている場合は保険者番号が設定されているはず
                    aryHCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    If aryHCD = "0" Then
                        aryHCD = ""
                    End If
                    aryHCD = IIf(aryHCD <> "", aryHCD, dr("tb1_HCD"))

                    '「〜」配列に追加する
                    DCNT = DCNT + 1
                    ' Every array is grown by one with Preserve on each row, which keeps them
                    ' aligned on the same index.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    outrec = ""
                    '1	行番号　	2	Ｎ
                    '1	都道府県番号　	2	Ｎ		鳥取県の都道府県番号は31とする。
                    '2	保険者番号　	6	Ｎ
                    '3	記録区分　	1	Ｎ		1:二次保険者票 2:実績表　3:登録申出時　C:主治医意見書時に記録
                    '4	帳票種別　	1	Ｎ
                    '5	報告年月　 	4	Ｎ


                    outrec += GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    outrec += "0000"
                    outrec += Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    outrec += Integer.Parse(aryHCD).ToString("000").ToString
                    outrec += "C "
                    outrec += "13"
                    outrec += "2"
                    ' Because the record holds today's date, rerunning on another day gives
                    ' different record text for the same data.
                    outrec += Date.Today.ToString("yyMMdd").ToString
                    outrec += "0000"
                    '8	公費負担者番号		保険者番号が２種の場合「0」、１種の場合は１種側略号がはいる
                    '9	予備　				全てスペース

                    outrec &= IIf(dr("tb1_HCD") = 0 Or dr("tb1_HCD") = 888 Or dr("tb1_HCD") = 999, _
                                 wString, _
                                 CDbl(Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " And " & _
                                       "HCD" & "=" & dr("tb1_HCD")) + 0).ToString("0").ToString)
                    ' These three fills add 34 spaces of padding before the amounts.
                    outrec += "             "
                    outrec += "             "
                    outrec += "        "
                    '10	合　　　計　　　　　　　　　　　　　　　　　　							123-180        123-180-----54/01/06 Add----
                    outrec &= IIf(dr("tb1_N0C181") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_N0C181") + 0)).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb1_N0C181") + 0)).ToString("000000000000"))
                    outrec &= IIf(dr("tb1_N0C182") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_N0C182") + 0)).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb1_N0C182") + 0)).ToString("000000000000"))
                    outrec &= IIf(dr("tb1_N0C183") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_N0C183") + 0)).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb1_N0C183") + 0)).ToString("000000000000"))
                    outrec &= IIf(dr("tb1_N0C184") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_N0C184") + 0)).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb1_N0C184") + 0)).ToString("000000000000"))
                    outrec &= IIf(dr("tb1_N0C185") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_N0C185") + 0)).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb1_N0C185") + 0)).ToString("000000000000"))
                    outrec &= IIf(dr("tb1_N0C186") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_N0C186") + 0)).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb1_N0C186") + 0)).ToString("000000000000"))

                    ' The nine NENC02 amounts use the same encoding, so the record ends with 15
                    ' amounts, 195 characters in total.
                    outrec &= IIf(dr("tb2_N0C187") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb2_N0C187") + 0)).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb2_N0C187") + 0)).ToString("000000000000"))
                    outrec &= IIf(dr("tb2_N0C188") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb2_N0C188") + 0)).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb2_N0C188") + 0)).ToString("000000000000"))
                    outrec &= IIf(dr("tb2_N0C189") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb2_N0C189") + 0)).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb2_N0C189") + 0)).ToString("000000000000"))
                    outrec &= IIf(dr("tb2_N0C190") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb2_N0C190") + 0)).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb2_N0C190") + 0)).ToString("000000000000"))
                    outrec &= IIf(dr("tb2_N0C191") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb2_N0C191") + 0)).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb2_N0C191") + 0)).ToString("000000000000"))
                    outrec &= IIf(dr("tb2_N0C192") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb2_N0C192") + 0)).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb2_N0C192") + 0)).ToString("000000000000"))
                    outrec &= IIf(dr("tb2_N0C193") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb2_N0C193") + 0)).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb2_N0C193") + 0)).ToString("000000000000"))
                    outrec &= IIf(dr("tb2_N0C194") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb2_N0C194") + 0)).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb2_N0C194") + 0)).ToString("000000000000"))
                    outrec &= IIf(dr("tb2_N0C195") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb2_N0C195") + 0)).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb2_N0C195") + 0)).ToString("000000000000"))

                    '最初の配列にレコードとKey項目を格納する

                    '1年度	2	Ｎ			処理年度 西暦2桁目から4桁目
                    '西暦4桁目は元号
                    '集計で読み込み時に先頭の3文字をカットすること
                    If YYMM = Nothing Then
                        ' The key year comes from TUKI when it is present and falls back to NENDO
                        ' otherwise, always as four digits.
                        keys1(DCNT) = nendo.ToString("yyyy")

                    Else
                        keys1(DCNT) = YYMM.ToString("yyyy")

                    End If
                    '2帳表票	20	Ａ
                    '帳票名１	全コピー

                    '6保険者種別 	1	Ｎ
                    'Ｈ15.1.27時点で予定されているのは331のみ

                    '都道府県番号＋入力（保険者マスター）保険者種別コード
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "131", IIf(dr("tb1_HCD") = 999, "132", IIf(dr("tb1_HCD") = 888, "133", "231")))

                    '7委託者コード	2	Ｎ			鳥取　都道府県コード＝３１
                    ' 計算入力　集計　　３１
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    '8保険者コード	3	Ｎ			計算入力　集計　東京　９１３

                    keys4(DCNT) = Integer.Parse(aryHCD).ToString("000").ToString
                    'Ｎ　計算・入力　１固定
                    keys5(DCNT) = "13"
                    ' At this point keys2 holds 131, 132 or 133 for HCD 0, 999 or 888, and 231 for
                    ' any other HCD. keys3 holds the two-digit prefecture and keys4 the same
                    ' three-digit insurer code used in the record. Storing outrec last at the same
                    ' index completes one aligned entry.
                    ary(DCNT) = outrec

                End While

            End If

        Catch ex As Exception
            ' The function name is added to the message, and the original exception is kept as the
            ' inner exception.
            Throw New Exception("DNCOS13 " + ex.Message, ex)
        Finally
            ' dr is still Nothing if the query itself failed, so it is disposed only when it
            ' exists.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
        ' True is returned even when no rows matched. How many records were added shows only in
        ' the change to DCNT.
        DNCOS13 = True

    End Function

End Class
End Namespace
