' Reads rows from NENF03 over ODBC for a range of years and one prefecture code, and optionally
' one insurer. It turns each row into a text record with data kind "19" and appends it to ary.
' Each record gets keys built from the same row, and these go into keys1 to keys5 at the same DCNT
' index. Rows are kept only when their insurer is in 保険者マスタ, its 報告マスタ N_FPD equals 1, and its HCD
' is not in the excluded list. The counter and arrays are not declared here, so each call adds
' after whatever entries are already there.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' The two year strings bound a BETWEEN on NENDO. The prefecture and insurer numbers must parse
    ''' as integers, so non-numeric text throws FormatException while the SQL is being built, before
    ''' the Try.
    ''' </summary>
    Public Function DNFOS19(g開始年度 As String, g終了年度 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim R As OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim wrk As String = ""
        SQL = "select "
        SQL += " tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.N0F271 as tb1_N0F271"
        SQL += ",tb1.N0F272 as tb1_N0F272"
        SQL += ",tb1.N0F273 as tb1_N0F273"
        SQL += ",tb1.N0F274 as tb1_N0F274"
        SQL += ",tb1.N0F275 as tb1_N0F275"
        SQL += ",tb1.N0F276 as tb1_N0F276"
        SQL += ",tb1.N0F277 as tb1_N0F277"
        SQL += ",tb1.N0F278 as tb1_N0F278"
        SQL += ",tb1.N0F279 as tb1_N0F279"
        SQL += ",tb1.N0F280 as tb1_N0F280"
        SQL += ",tb1.N0F281 as tb1_N0F281"
        SQL += ",tb1.N0F282 as tb1_N0F282"
        SQL += ",tb1.N0F283 as tb1_N0F283"
        SQL += ",tb1.N0F284 as tb1_N0F284"
        SQL += ",tb1.N0F285 as tb1_N0F285"
        SQL += ",tb1.TUKI As tb1_TUKI"
        SQL += " from NENF03 as tb1 "
        ' An empty insurer number means every qualifying insurer in the prefecture is read. Any
        ' other value limits the query to that single HCD.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL &= " where " & _
                              " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " & _
                              "  and " & _
                              "  tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " and " & _
                              "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                              " and " & _
                              "  (select N_FPD from 報告マスタ where TCD=tb1.TCD " & _
                              "  and " & _
                              "  HCD=tb1.HCD)=1 and " & _
                              " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Single quotes in the year strings are doubled, so they stay inside their SQL
            ' literals. The numeric codes are emitted unquoted after Integer.Parse.
            SQL &= " where " & _
                              " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " & _
                              "  and " & _
                              "  tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "  " & _
                              " and " & _
                              "  tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & " and " & _
                              "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
                              " and " & _
                              "  (select N_FPD from 報告マスタ where TCD=tb1.TCD " & _
                              "  and " & _
                              "  HCD=tb1.HCD)=1 and " & _
                              " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' False is set first, but True is only reached when nothing throws. A caller therefore
        ' sees True on success and an exception otherwise.
        DNFOS19 = False
        Try

            ' When the query matches nothing, HasRows is False and the method still returns True
            ' without adding any records.
            R = db.ExecuteSql2(SQL, -1)

            If R.HasRows = True Then
                While R.Read = True
                    ' New Date(0) equals the default Date (Nothing). A null TUKI therefore makes
                    ' the later year key fall back to NENDO.
                    Dim TUKI As Date = New Date(0)
                    If IsDBNull(R("tb1_TUKI")) = False Then
                        TUKI = R("tb1_TUKI")
                    End If
                    Dim NENDO As Date = R("tb1_NENDO")

                    ' A stored OLDHCD of "0" counts as none. Only a nonzero OLDHCD replaces the
                    ' row's HCD in the record and in keys4.
                    Dim OLDHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & R("tb1_TCD") & " and " & "HCD=" & R("tb1_HCD"))
                    If OLDHCD = "0" Then OLDHCD = ""
                    Dim wHCD As String = IIf(OLDHCD <> "", OLDHCD, R("tb1_HCD"))
                    ' DCNT is incremented before the resize, so slot DCNT is the new empty one.
                    ' With DCNT at 3, it becomes 4 and each array is grown to upper bound 4,
                    ' keeping entries 0 to 4.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    wrk = ""
                    ' Only the two characters at index 5 of GetWareki's result are used.
                    wrk &= GetWareki(R("tb1_NENDO")).Substring(5, 2) '市町村ｺｰﾄﾞ
                    wrk &= "0000" 'ﾚｺｰﾄﾞ番号
                    ' The prefecture is zero-padded to two digits and the insurer to three. For
                    ' example, TCD 7 and wHCD "12" give "07012".
                    wrk &= Integer.Parse(R("tb1_TCD")).ToString("00").ToString
                    wrk &= Integer.Parse(wHCD).ToString("000").ToString
                    wrk &= "F " 'データ区分
                    wrk &= "19" '"積立金" 
                    wrk &= "2" '共通項目区分
                    wrk &= Date.Today.ToString("yyMMdd").ToString '処理年月日
                    wrk &= "0000"
                    ' HCD values 0, 888 and 999 always write "0". Any other HCD looks up DIV in
                    ' 保険者マスタ and writes it with no decimals.
                    wrk &= IIf(R("tb1_HCD") = 0 Or R("tb1_HCD") = 888 Or R("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & R("tb1_TCD") & " And " & "HCD" & "=" & R("tb1_HCD")) + 0).ToString("0").ToString) '"0" 保険料区分
                    wrk &= "             " '部局番号
                    wrk &= "             "
                    wrk &= "        " '予備

                    '.............................. 19 積立金 
                    wrk &= IIf((R("tb1_N0F271") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(R("tb1_N0F271") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(R("tb1_N0F271") + 0)).ToString("000000000000")) '１ 当年度繰入額
                    wrk &= IIf((R("tb1_N0F272") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(R("tb1_N0F272") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(R("tb1_N0F272") + 0)).ToString("000000000000")) '２ 繰入金（財政安定化資金）
                    wrk &= IIf((R("tb1_N0F273") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(R("tb1_N0F273") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(R("tb1_N0F273") + 0)).ToString("000000000000")) '３ 繰入金（財政調整基金(２)）
                    wrk &= IIf((R("tb1_N0F274") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(R("tb1_N0F274") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(R("tb1_N0F274") + 0)).ToString("000000000000")) '４ 繰入金（介護従事職員処遇改善臨時特例基金）
                    wrk &= IIf((R("tb1_N0F275") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(R("tb1_N0F275") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(R("tb1_N0F275") + 0)).ToString("000000000000")) '５ 繰入金（国保事業基金）
                    wrk &= IIf((R("tb1_N0F276") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(R("tb1_N0F276") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(R("tb1_N0F276") + 0)).ToString("000000000000")) '６ 繰入金（財政安定化基金）
                    wrk &= IIf((R("tb1_N0F277") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(R("tb1_N0F277") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(R("tb1_N0F277") + 0)).ToString("000000000000")) '７ 繰入金（国保保険料軽減分）
                    wrk &= IIf((R("tb1_N0F278") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(R("tb1_N0F278") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(R("tb1_N0F278") + 0)).ToString("000000000000")) '８ 繰入金（高額療養費資金）
                    wrk &= IIf((R("tb1_N0F279") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(R("tb1_N0F279") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(R("tb1_N0F279") + 0)).ToString("000000000000")) '９ 繰入金（保険財政共同安定化事業）
                    wrk &= IIf((R("tb1_N0F280") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(R("tb1_N0F280") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(R("tb1_N0F280") + 0)).ToString("000000000000")) '10 繰入金（その他の基金）
                    wrk &= IIf((R("tb1_N0F281") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(R("tb1_N0F281") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(R("tb1_N0F281") + 0)).ToString("000000000000")) '11 基金繰入額計（1～10の計）
                    wrk &= IIf((R("tb1_N0F282") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(R("tb1_N0F282") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(R("tb1_N0F282") + 0)).ToString("000000000000")) '12 繰入金計（1＋11）
                    wrk &= IIf((R("tb1_N0F283") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(R("tb1_N0F283") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(R("tb1_N0F283") + 0)).ToString("000000000000")) '13 当年度基金積立額
                    wrk &= IIf((R("tb1_N0F284") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(R("tb1_N0F284") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(R("tb1_N0F284") + 0)).ToString("000000000000")) '14 当年度繰出額
                    ' The fifteen amounts are appended in column order N0F271 to N0F285, so their
                    ' positions in the record follow this order.
                    wrk &= IIf((R("tb1_N0F285") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(R("tb1_N0F285") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(R("tb1_N0F285") + 0)).ToString("000000000000")) '15 合計（12＋13－14）

                    ' The year key comes from TUKI when it was present, and from NENDO otherwise.
                    If TUKI = Nothing Then
                        keys1(DCNT) = NENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = TUKI.ToString("yyyy")
                    End If
                    ' HCD 0, 999 and 888 map to "161", "162" and "163". Every other HCD maps to
                    ' "261".
                    keys2(DCNT) = IIf(R("tb1_HCD") = 0, "161", IIf(R("tb1_HCD") = 999, "162", IIf(R("tb1_HCD") = 888, "163", "261"))) '"連合会分"
                    keys3(DCNT) = Integer.Parse(R("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(wHCD).ToString("000").ToString
                    keys5(DCNT) = "19"

                    ' The record is stored at the same index as its five keys, so entries stay
                    ' paired only while the arrays are grown together.
                    ary(DCNT) = wrk

                End While
            End If
        Catch ex As Exception
            ' Any failure inside the Try is rethrown with "DNFOS19 " added to the front of the
            ' message, and the original exception is kept as InnerException.
            Throw New Exception("DNFOS19 " & ex.Message, ex)
        Finally

            ' The reader is disposed on both success and failure. When ExecuteSql2 throws before
            ' assigning R, R is still Nothing and nothing is disposed.
            If R IsNot Nothing Then R.Dispose()
        End Try

        ' This is reached only when every row has been appended without an exception.
        DNFOS19 = True

    End Function

End Class
End Namespace
