' Builds the 02 summary records for the benefit-cost breakdown from NENA0 rows for one prefecture,
' a range of fiscal years and either one insurer or all of them. Each row becomes one fixed-width
' text record. The record is appended to the class-level ary array, and its sort keys go into
' keys1 through keys5 at the same DCNT index. DCNT keeps growing across calls, so records from
' earlier calls stay in place. DNAOS02SqlNumber checks the prefecture and insurer numbers before
' they are placed in the SQL text.
Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class FPDCLASSnH30
    '[FPD] DNAOS02 : 給付費分内訳情報_総括レコード

    '02  給付費分内訳情報_総括レコード
    Public Function DNAOS02(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' The reader starts as Nothing so the Finally block can tell whether the query ever
        ' returned one.
        Dim w_read As OdbcDataReader = Nothing

        Dim w_SQL As String = ""
        Dim fpd_data As String = ""

        ' The aliases (tb1_...) are the names the loop below reads columns by, so any renamed
        ' alias must also be changed in every w_read(...) lookup.
        w_SQL = "select "
        w_SQL = w_SQL & " tb1.NENDO as tb1_NENDO"
        w_SQL = w_SQL & ",tb1.TCD as tb1_TCD"
        w_SQL = w_SQL & ",tb1.HCD as tb1_HCD"
        w_SQL = w_SQL & ",tb1.N0A016 as tb1_N0A016"
        w_SQL = w_SQL & ",tb1.N0A017 as tb1_N0A017"
        w_SQL = w_SQL & ",tb1.N0A018 as tb1_N0A018"
        w_SQL = w_SQL & ",tb1.N0A019 as tb1_N0A019"
        w_SQL = w_SQL & ",tb1.N0A020 as tb1_N0A020"
        w_SQL = w_SQL & ",tb1.N0A025 as tb1_N0A025"
        w_SQL = w_SQL & ",tb1.N0A026 as tb1_N0A026"
        w_SQL = w_SQL & ",tb1.N0A027 as tb1_N0A027"
        w_SQL = w_SQL & ",tb1.N0A028 as tb1_N0A028"
        w_SQL = w_SQL & ",tb1.TUKI As tb1_TUKI"
        w_SQL = w_SQL & " from NENA0 as tb1 "

        ' An empty insurer number selects every insurer in the prefecture, and a non-empty one
        ' adds an HCD equality test. Both branches require a matching 保険者マスタ row and N_FPD = 1 in
        ' 報告マスタ, and both exclude HCD 901 through 914. If no 報告マスタ row exists, the scalar subquery
        ' yields NULL and the row is dropped.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            w_SQL = w_SQL & " where " &
                      " tb1.NENDO between '" & SqlText(g開始年度) & "'" &
                      " and '" & SqlText(g終了年度) & "'" &
                      "   and   tb1.TCD=" & DNAOS02SqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " and " &
                      "  EXISTS(SELECT HCD FROM 保険者マスタ" &
                                   " WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                      " and  " &
                      " (select N_FPD from 報告マスタ" &
                        " where TCD=tb1.TCD  " &
                        " and   HCD=tb1.HCD)=1 and " &
                     " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            w_SQL = w_SQL & " where " &
                      " tb1.NENDO between '" & SqlText(g開始年度) & "'" &
                      " and '" & SqlText(g終了年度) & "'" &
                      "   and   tb1.TCD=" & DNAOS02SqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & "   and   " &
                      "tb1.HCD=" & DNAOS02SqlNumber(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and " &
                      "  EXISTS(SELECT HCD FROM 保険者マスタ" &
                                   " WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                      " and  " &
                      " (select N_FPD from 報告マスタ" &
                        " where TCD=tb1.TCD  " &
                        " and   HCD=tb1.HCD)=1 and" &
                    "  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DNAOS02 = False

        Try
            w_read = db.ExecuteSql2(w_SQL, -1)

            If w_read.HasRows = True Then
                Do While w_read.Read = True
                    '１．総括レコード
                    Dim t As Date = #1/1/1#
                    ' A NULL TUKI leaves t at the #1/1/1# sentinel, which the key step near the
                    ' end tests for.
                    If Not IsDBNull(w_read("tb1_TUKI")) Then
                        t = w_read("tb1_TUKI")
                    End If

                    ' DT is read from each row, so every row's 2001 cutoff below is judged by that
                    ' row's own NENDO.
                    Dim DT As Date = w_read("tb1_NENDO")
                    Dim ws_OLDHCD_分割前の保険者番号 As String
                    Dim ws_HCD_分割後の保険者番号 As String
                    ' The previous (pre-split) insurer number is looked up with TCD and HCD
                    ' written straight into the condition text.
                    ws_OLDHCD_分割前の保険者番号 = Refer("保険者マスタ", "OLDHCD", "TCD=" & w_read("tb1_TCD") & " and " & "HCD=" & w_read("tb1_HCD"))
                    ' A stored "0" means no earlier number, so it is blanked and the row's own HCD
                    ' is used. For example, OLDHCD "0" with HCD 12 gives a field value of "012".
                    If ws_OLDHCD_分割前の保険者番号 = "0" Then
                        ws_OLDHCD_分割前の保険者番号 = ""
                    End If
                    ws_HCD_分割後の保険者番号 = IIf(ws_OLDHCD_分割前の保険者番号 <> "", ws_OLDHCD_分割前の保険者番号, w_read("tb1_HCD"))

                    ' DCNT is advanced before the ReDim so the new top index exists for ary and
                    ' the keys arrays.
                    DCNT = DCNT + 1
                    ' ReDim Preserve copies the whole array on each row, keeping all earlier
                    ' records.
                    ReDim Preserve ary(DCNT) 'FPDデータ格納エリア
                    '総括レコードキー項目（年度(請求年度),都道府県番号,保険者番号,事業所整理番号,レコード種別,データ作成日
                    ReDim Preserve keys0(DCNT)
                    ' keys0 through keys5 are all resized to DCNT so every key array keeps the
                    ' same upper bound as ary.
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT) '2015/12

                    fpd_data = ""
                    'FPD用データ作成処理 
                    fpd_data = fpd_data & GetWareki(w_read("tb1_NENDO")).Substring(5, 2)                     '1.年度 
                    ' Takes the two characters starting at index 5 of the GetWareki text for
                    ' NENDO, so that text must be at least seven characters long or Substring
                    ' throws.
                    fpd_data = fpd_data & "0000"                                        '2.都道府県内整理番号(予備) 
                    ' Integer.Parse then "00" pads the prefecture number, so TCD 1 becomes "01".
                    fpd_data = fpd_data & Integer.Parse(w_read("tb1_TCD")).ToString("00").ToString                                     '3.都道府県番号 
                    fpd_data = fpd_data & Integer.Parse(ws_HCD_分割後の保険者番号).ToString("000").ToString '4.保険者番号
                    fpd_data = fpd_data & "A "                                          '5.事業所整理番号 
                    fpd_data = fpd_data & "02"                                          '6.レコード種別 
                    fpd_data = fpd_data & "2"
                    fpd_data = fpd_data & System.DateTime.Today.ToString("yyMMdd").ToString()                                     '7.データ作成日 
                    fpd_data = fpd_data & "0000"                                        '8.都道府県内整理番号(予備) 
                    '----------9.保険者を区分します。
                    fpd_data = fpd_data & IIf(w_read("tb1_HCD") = 0 Or w_read("tb1_HCD") = 888 Or w_read("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & w_read("tb1_TCD") & " And " & "HCD" & "=" & w_read("tb1_HCD")) + 0).ToString("0").ToString())
                    fpd_data = fpd_data & "             "
                    fpd_data = fpd_data & "             "
                    ' Each amount field that follows is 13 characters: a sign character ("0" or
                    ' "-") plus the absolute value padded to 12 digits. For example, 1234 gives
                    ' "0000000001234" and -1234 gives "-000000001234". A value longer than 12
                    ' digits is not cut, so it lengthens the record. Fields gated on DT compare
                    ' the yyyyMMdd text against the cutoff string. Because both strings are eight
                    ' digits, text order equals date order. Later years get thirteen zeros instead
                    ' of the value.
                    fpd_data = fpd_data & "        "
                    '----------1. 給付費分／一部負担金等 総数（金額）
                    fpd_data = fpd_data & IIf(w_read("tb1_N0A016") >= 0, "0" & System.Math.Abs(Decimal.Parse(w_read("tb1_N0A016"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(w_read("tb1_N0A016"))).ToString("000000000000"))
                    '----------2. 給付費分／一部負担金等 総数（回数）・２００１年４月１日以降の情報については 指定文字（0000000）を設定
                    fpd_data = fpd_data & If(DT.ToString("yyyyMMdd") <= "20010101", IIf(w_read("tb1_N0A017") >= 0, "0" & System.Math.Abs(Decimal.Parse(w_read("tb1_N0A017"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(w_read("tb1_N0A017"))).ToString("000000000000")), "0000000000000")
                    '----------3. 給付費分／食事療養費 総数（金額）
                    fpd_data = fpd_data & If(DT.ToString("yyyyMMdd") <= "20010101", IIf(w_read("tb1_N0A018") >= 0, "0" & System.Math.Abs(Decimal.Parse(w_read("tb1_N0A018"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(w_read("tb1_N0A018"))).ToString("000000000000")), "0000000000000")
                    '----------4. 給付費分／食事療養費 総数（件数）
                    fpd_data = fpd_data & If(DT.ToString("yyyyMMdd") <= "20010101", IIf(w_read("tb1_N0A019") >= 0, "0" & System.Math.Abs(Decimal.Parse(w_read("tb1_N0A019"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(w_read("tb1_N0A019"))).ToString("000000000000")), "0000000000000")
                    '----------5. 給付費／計（金額）
                    fpd_data = fpd_data & IIf(w_read("tb1_N0A020") >= 0, "0" & System.Math.Abs(Decimal.Parse(w_read("tb1_N0A020"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(w_read("tb1_N0A020"))).ToString("000000000000"))

                    '----------6. 給付費分／４５歳以上７０歳未満の方（特例措置）総数（金額）(2002.5.11 追加)
                    fpd_data = fpd_data & "0000000000000"
                    '----------7. 給付費分／４５歳以上７０歳未満の方（特例措置）総数（回数）
                    fpd_data = fpd_data & "0000000000000"
                    '----------8. 給付費分／外来療養日数（指定患者除く） 都道府県番号「9801」：総数（金額）(2002.5.11 追加)
                    fpd_data = fpd_data & "0000000000000"
                    '----------9. 給付費分／外来療養日数（指定患者除く） 都道府県番号「9801」：総数（件数）
                    fpd_data = fpd_data & "0000000000000"

                    '9. 給付費分／外来療養日数（指定患者除く） 
                    fpd_data = fpd_data & If(DT.ToString("yyyyMMdd") <= "20010101", IIf(w_read("tb1_N0A025") >= 0, "0" & System.Math.Abs(Decimal.Parse(w_read("tb1_N0A025"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(w_read("tb1_N0A025"))).ToString("000000000000")), "0000000000000")
                    '----------10. 給付費分／入院療養日数（指定患者除く） 総数（金額）
                    fpd_data = fpd_data & If(DT.ToString("yyyyMMdd") <= "20010101", IIf(w_read("tb1_N0A026") >= 0, "0" & System.Math.Abs(Decimal.Parse(w_read("tb1_N0A026"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(w_read("tb1_N0A026"))).ToString("000000000000")), "0000000000000")
                    '----------11. 給付費分／入院療養日数（指定患者除く） 総数（件数）
                    fpd_data = fpd_data & If(DT.ToString("yyyyMMdd") <= "20010101", IIf(w_read("tb1_N0A027") >= 0, "0" & System.Math.Abs(Decimal.Parse(w_read("tb1_N0A027"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(w_read("tb1_N0A027"))).ToString("000000000000")), "0000000000000")

                    '----------12. 給付費分／入院療養日数（指定患者） 対象者の件数(2002.5.11 追加)
                    fpd_data = fpd_data & IIf(w_read("tb1_N0A028") >= 0, "0" & System.Math.Abs(Decimal.Parse(w_read("tb1_N0A028"))).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(w_read("tb1_N0A028"))).ToString("000000000000"))
                    '----------13. 給付費分／入院療養日数（指定患者） 対象者の保険分日数の累計(2002.5.11 追加)
                    fpd_data = fpd_data & "0000000000000"

                    '----------14. スペース
                    fpd_data = fpd_data & "0000000000000"

                    'キー項目（年度(請求年度),都道府県番号,保険者番号,事業所整理番号,レコード種別）
                    If t = #1/1/1# Then
                        ' A NULL TUKI falls back to the NENDO year. Otherwise the key year comes
                        ' from TUKI.
                        keys1(DCNT) = DT.ToString("yyyy")
                    Else
                        keys1(DCNT) = t.ToString("yyyy")
                    End If
                    ' Maps HCD 0 to "111", 999 to "112" and 888 to "113", and every other insurer
                    ' to "211". For example, HCD 999 gives "112".
                    keys2(DCNT) = IIf(w_read("tb1_HCD") = 0, "111", IIf(w_read("tb1_HCD") = 999, "112", IIf(w_read("tb1_HCD") = 888, "113", "211")))   '保険者番号　2015/12 03は02と設定
                    keys3(DCNT) = Integer.Parse(w_read("tb1_TCD")).ToString("00").ToString() '都道府県
                    ' Uses the same pre-split number as record field 4, so the key and the record
                    ' body agree.
                    keys4(DCNT) = Integer.Parse(ws_HCD_分割後の保険者番号).ToString("000").ToString '保険者2015/12
                    ' Matches the "02" record type written into field 6.
                    keys5(DCNT) = "02" '2015/12

                    ary(DCNT) = fpd_data
                Loop

            End If

        Catch ex As Exception
            ' Prefixes the method name and keeps the original as the inner exception. The Finally
            ' block still disposes the reader before the exception propagates.
            Throw New Exception("DNAOS02 " & ex.Message, ex)
        Finally
            If Not w_read Is Nothing Then
                w_read.Dispose()
            End If
        End Try
        ' Reached whenever no exception escapes, including when the query returns no rows, so True
        ' means the method completed, not that any record was added.
        DNAOS02 = True '作成あり
    End Function


    ''' <summary>
    ''' Returns the canonical text of a whole number so only digits and an optional sign reach the
    ''' SQL.
    ''' </summary>
    Private Shared Function DNAOS02SqlNumber(ByVal value As String) As String
        Dim n As Long
        ' NumberStyles.Integer allows only surrounding whitespace and a leading sign. So " 7" and
        ' "007" both give "7", while "7a" or an empty string throws. This runs while the SQL is
        ' built, outside the Try, so the ArgumentException reaches the caller without the Catch
        ' wrapper.
        If Not Long.TryParse(value, Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture, n) Then
            Throw New ArgumentException("DNAOS02 " & value)
        End If
        Return n.ToString(Globalization.CultureInfo.InvariantCulture)
    End Function
End Class
End Namespace
