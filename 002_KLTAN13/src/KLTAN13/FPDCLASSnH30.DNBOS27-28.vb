' Builds fixed-width text records, one for each NENB02 row the query returns, for a year range and
' a prefecture, optionally narrowed to one insurer. Each record is appended with its sort keys to
' the class's shared arrays ary and keys0–keys5 at the shared index DCNT. DNBOS27 and DNBOS28 run
' the same query and build the same layout. They differ only in the code "27" or "28" written into
' the record and into keys5, and in the exception prefix. Both methods advance the same DCNT and
' never reset it, so calling one after the other appends the second method's records after the
' first's.
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    '---------------------------------------------------------------------------
    Function DNBOS27(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                     ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' The reader is declared outside the Try so the Finally block can dispose it, and it is
        ' still Nothing if the query itself throws.
        Dim rs As Odbc.OdbcDataReader = Nothing
        Dim SqlMain As String = ""
        Dim wVal As String = ""

        ' Every column is aliased with a tb1_ prefix, and the loop below reads values only through
        ' these aliases.
        SqlMain = "select "
        SqlMain += " tb1.NENDO as tb1_NENDO"
        SqlMain += ",tb1.TCD as tb1_TCD"
        SqlMain += ",tb1.HCD as tb1_HCD"
        SqlMain += ",tb1.TUKI As tb1_TUKI"
        SqlMain += " from NENB02 as tb1 "
        ' An empty insurer number selects every insurer of the prefecture; any other value takes
        ' the second branch, which adds an HCD filter. In both branches the years are quoted with
        ' single quotes doubled. A non-numeric prefecture or insurer number becomes the literal
        ' NULL, which in SQL equals no value, so the query then returns no rows.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Both branches also require the TCD/HCD pair to exist in 保険者マスタ and its N_FPD in
            ' 報告マスタ to equal 1, and they exclude HCD '901' through '914'.
            SqlMain = SqlMain & " where  tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' and '" & g終了年度.Replace("'", "''") & "'  " &
                 " and   tb1.TCD=" & If(IsNumeric(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ), gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString, "NULL") &
                 " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                 " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                 " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Numbers go in as typed, unquoted and unpadded: prefecture "13" and insurer "5" give
            ' "tb1.TCD=13 and tb1.HCD=5".
            SqlMain = SqlMain & " where  tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' and '" & g終了年度.Replace("'", "''") & "'  " &
                 " and   tb1.TCD=" & If(IsNumeric(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ), gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString, "NULL") &
                  "   and   tb1.HCD=" & If(IsNumeric(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ), gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString, "NULL") &
                " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                 " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        DNBOS27 = False
        Try
            rs = db.ExecuteSql2(SqlMain, -1)
            ' HasRows guards the loop, so an empty result appends nothing and leaves DCNT
            ' unchanged.
            If rs.HasRows Then
                '年度（西暦） YYYY <A28> （04:2016、05:2017、06:2018、・・・）
                Do While rs.Read
                    ' A new DateTime has zero ticks and stays that way when TUKI is NULL, which
                    ' the comparison with New DateTime(0) further down detects.
                    Dim TUKIDATE As New DateTime
                    If Not IsDBNull(rs.Item("tb1_TUKI")) Then
                        TUKIDATE = CDate(rs.Item("tb1_TUKI"))
                    End If

                    '年度表記 20161020 timpl1.xls A28
                    Dim 年度表記 As DateTime = CDate(rs.Item("tb1_NENDO"))

                    ' TCD and HCD are pasted unquoted into the lookup condition, and a returned
                    ' "0" is treated like an empty result.
                    Dim oldHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & rs.Item("tb1_TCD") & " and " & "HCD=" & rs.Item("tb1_HCD"))
                    If oldHCD = "0" Then oldHCD = ""
                    ' When an old number exists, it replaces HCD in the record and in keys4, while
                    ' the DIV lookup and keys2 still use the row's own HCD. Example: HCD 15 with
                    ' OLDHCD 7 writes "007".
                    Dim hcd As String = IIf(oldHCD <> "", oldHCD, rs.Item("tb1_HCD"))  '旧県外データは変換
                    ' DCNT is incremented before resizing, so this row's entries land at the new
                    ' DCNT. ReDim Preserve keeps earlier entries, and keys0 is resized too so all
                    ' seven arrays keep one length, though keys0 gets no value here.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    wVal = ""
                    ' Characters 5–6 (zero-based) of GetWareki's result start the record. A result
                    ' shorter than seven characters makes Substring throw, and the Catch below
                    ' rethrows it.
                    wVal &= GetWareki(rs.Item("tb1_NENDO")).Substring(5, 2)
                    '年度（年度の西暦下二桁） YY <A30>（04:16年度～15:27年度）
                    '２．集計種別データ
                    wVal &= "0000"    '<*A30> COLUMN1
                    '      <A31> COLUMN2～3 都道府県番号01～47・・・（北海道、青森、秋田、・・・）
                    wVal &= Integer.Parse(rs.Item("tb1_TCD")).ToString("00").ToString
                    '      <A32> COLUMN4～6 保険者番号○○○
                    wVal &= Integer.Parse(hcd).ToString("000").ToString  '保険者番号
                    ' Fixed literals follow, "B ", "27" and "2", five characters in all.
                    wVal &= "B "
                    wVal &= "27" '<*A34>（27）
                    ' Next come today's date as yyMMdd, so runs on different days give different
                    ' records, then "0000", then a DIV digit. HCD 0, 888 or 999 gives "0"; any
                    ' other HCD gives the 保険者マスタ DIV value, made numeric by adding 0 and formatted
                    ' with "0". IIf evaluates both branches, so the DIV lookup and its conversion
                    ' run for every row, and a non-numeric DIV throws even when "0" would be
                    ' chosen.
                    wVal &= "2"
                    '元データ作成年月日 yymmdd <A35>基準日現在の作成年月日
                    wVal &= DateTime.Today.ToString("yyMMdd").ToString
                    '利用データ作成年月日 yymmdd <A36>基準日現在の作成年月日
                    wVal &= "0000"  '<*A36> COLUMN1～4 -
                    '          <A37> 国保集計区分番号 2=国保（1以外） or 3=後期高齢
                    wVal &= IIf(rs.Item("tb1_HCD") = 0 Or rs.Item("tb1_HCD") = 888 Or rs.Item("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & rs.Item("tb1_TCD") & " And " & "HCD" & "=" & rs.Item("tb1_HCD")) + 0).ToString("0").ToString)
                    '予備 23バイト -
                    wVal &= "             "  '<*A37> COLUMN2～10 <*A38> COLUMN1～10
                    ' The two 13-space blocks and the following 8 spaces are blank filler, 34
                    ' characters in all.
                    wVal &= "             "  '<*A38> COLUMN11～23
                    '後期高齢者広域連合のみ   後期高齢者広域連合コード <A201>
                    '41バイト   （※<A37>が"3"のとき以外はスペーサ）
                    '<*A201> COLUMN1～41 -
                    wVal &= "        "  '<*A210> COLUMN1～8
                    '項番1:集計対象 金額<A211>
                    '統計数　　　　　　　　 件数<A212>
                    '項番1:国保旧ただし書 適用前金額<A213>
                    '適用前件数<A214>
                    '適用後金額<A215>
                    '適用後件数<A216>
                    '減額　　　　　　　　　 金額<A217>
                    wVal &= "0000000000000"  '<*A11-A27> 項目毎 13byte （総金額＝５～６byte件数７～９）
                    ' Fifteen 13-digit zero fields (195 characters) fill the amount and count
                    ' columns, and no query value reaches them. With a one-digit DIV the record
                    ' length is 2+4+2+3+2+2+1+6+4+1+13+13+8+195 = 256.
                    wVal &= "0000000000000"
                    wVal &= "0000000000000"
                    wVal &= "0000000000000"
                    wVal &= "0000000000000"
                    wVal &= "0000000000000"
                    wVal &= "0000000000000"
                    wVal &= "0000000000000"
                    wVal &= "0000000000000"
                    wVal &= "0000000000000"
                    wVal &= "0000000000000"
                    wVal &= "0000000000000"
                    wVal &= "0000000000000"
                    wVal &= "0000000000000"
                    wVal &= "0000000000000"
                    ' A present TUKI gives the keys1 year; otherwise the year comes from NENDO.
                    ' Example: TUKI NULL and NENDO 2017-04-01 give "2017".
                    If TUKIDATE = New DateTime(0) Then   '入力対象月
                        keys1(DCNT) = 年度表記.ToString("yyyy")  '<*A7>
                    Else
                        keys1(DCNT) = TUKIDATE.ToString("yyyy")  '<*A7>
                    End If

                    '集計対象区分
                    keys2(DCNT) = IIf(rs.Item("tb1_HCD") = 0, "121", IIf(rs.Item("tb1_HCD") = 999, "122", IIf(rs.Item("tb1_HCD") = 888, "123", "221")))
                    ' The keys2 line above uses the row's own HCD: 0 gives "121", 999 gives "122",
                    ' 888 gives "123", and any other value gives "221". keys3 and keys4 repeat the
                    ' padded numbers from the record, so TCD 1 gives "01" and hcd "7" gives "007".
                    ' Integer.Parse throws on non-numeric text.
                    keys3(DCNT) = Integer.Parse(rs.Item("tb1_TCD")).ToString("00").ToString '都道府県番号４後期高齢者広域連合の場合
                    keys4(DCNT) = Integer.Parse(hcd).ToString("000").ToString  '保険者番号
                    keys5(DCNT) = "27"
                    ' The record is stored at the same index as its keys, so one position links a
                    ' record to its keys across all the arrays.
                    ary(DCNT) = wVal
                Loop
            End If
        Catch ex As Exception
            ' Any failure, from the query, a lookup or a conversion, is rethrown with the method
            ' name in front and the original as InnerException. Entries appended for earlier rows
            ' stay in the arrays, and DCNT keeps its advanced value.
            Throw New Exception("DNBOS27 " & ex.Message, ex)
        Finally
            If rs IsNot Nothing Then rs.Dispose()
        End Try
        ' Reaching this point always returns True; errors leave only by the exception above.
        Return True
    End Function
    '---------------------------------------------------------------------------
    Function DNBOS28(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                     ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' The query, row layout and key rules match DNBOS27; only "28" and the exception prefix
        ' differ, so a layout change has to be made in both methods.
        Dim rs As Odbc.OdbcDataReader = Nothing
        Dim SqlMain As String = ""
        Dim wVal As String = ""

        SqlMain = "select "
        SqlMain += " tb1.NENDO as tb1_NENDO"
        SqlMain += ",tb1.TCD as tb1_TCD"
        SqlMain += ",tb1.HCD as tb1_HCD"
        SqlMain += ",tb1.TUKI As tb1_TUKI"
        SqlMain += " from NENB02 as tb1 "
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SqlMain = SqlMain & " where  tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' and '" & g終了年度.Replace("'", "''") & "'  " &
                 " and   tb1.TCD=" & If(IsNumeric(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ), gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString, "NULL") &
                 " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                 " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                 " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            SqlMain = SqlMain & " where  tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' and '" & g終了年度.Replace("'", "''") & "'  " &
                 " and   tb1.TCD=" & If(IsNumeric(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ), gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString, "NULL") &
                  "   and   tb1.HCD=" & If(IsNumeric(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ), gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString, "NULL") &
                " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                 " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        DNBOS28 = False
        Try
            ' Rows are appended after whatever DCNT already counts, for example after records from
            ' DNBOS27, since the counter is not reset here.
            rs = db.ExecuteSql2(SqlMain, -1)
            If rs.HasRows Then
                '年度（西暦） YYYY <A28> （04:2016、05:2017、06:2018、・・・）
                Do While rs.Read
                    Dim TUKIDATE As New DateTime
                    If Not IsDBNull(rs.Item("tb1_TUKI")) Then
                        TUKIDATE = CDate(rs.Item("tb1_TUKI"))
                    End If
                    '年度表記 20161020 timpl1.xls A28
                    Dim 年度表記 As DateTime = CDate(rs.Item("tb1_NENDO"))

                    '旧県外データは変換
                    Dim oldHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & rs.Item("tb1_TCD") & " and " & "HCD=" & rs.Item("tb1_HCD"))
                    If oldHCD = "0" Then oldHCD = ""
                    Dim hcd As String = IIf(oldHCD <> "", oldHCD, rs.Item("tb1_HCD"))  '旧県外データは変換

                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    wVal = ""
                    wVal &= GetWareki(rs.Item("tb1_NENDO")).Substring(5, 2)
                    '年度（年度の西暦下二桁） YY <A30>（04:16年度～15:27年度）
                    '２．集計種別データ
                    wVal &= "0000"    '<*A30> COLUMN1
                    '      <A31> COLUMN2～3 都道府県番号01～47・・・（北海道、青森、秋田、・・・）
                    wVal &= Integer.Parse(rs.Item("tb1_TCD")).ToString("00").ToString
                    '      <A32> COLUMN4～6 保険者番号○○○
                    wVal &= Integer.Parse(hcd).ToString("000").ToString  '保険者番号
                    wVal &= "B "
                    ' "28" sits at the same record offset as "27" in DNBOS27, characters 13–14
                    ' zero-based, after the 2+4+2+3+2 characters before it.
                    wVal &= "28" '<*A34>（28）
                    wVal &= "2"
                    '元データ作成年月日 yymmdd <A35>基準日現在の作成年月日
                    wVal &= DateTime.Today.ToString("yyMMdd").ToString
                    '利用データ作成年月日 yymmdd <A36>基準日現在の作成年月日
                    wVal &= "0000"  '<*A36> COLUMN1～4 -
                    '          <A37> 国保集計区分番号 2=国保（1以外） or 3=後期高齢
                    wVal &= IIf(rs.Item("tb1_HCD") = 0 Or rs.Item("tb1_HCD") = 888 Or rs.Item("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & rs.Item("tb1_TCD") & " And " & "HCD" & "=" & rs.Item("tb1_HCD")) + 0).ToString("0").ToString)
                    '予備 23バイト -
                    wVal &= "             "  '<*A37> COLUMN2～10 <*A38> COLUMN1～10
                    wVal &= "             "  '<*A38> COLUMN11～23
                    '後期高齢者広域連合のみ   後期高齢者広域連合コード <A201>
                    '41バイト   （※<A37>が"3"のとき以外はスペーサ）
                    '<*A201> COLUMN1～41 -
                    wVal &= "        "  '<*A210> COLUMN1～8
                    '項番1:集計対象 金額<A211>
                    '統計数　　　　　　　　 件数<A212>
                    '項番1:国保旧ただし書 適用前金額<A213>
                    '適用前件数<A214>
                    '適用後金額<A215>
                    '適用後件数<A216>
                    '減額　　　　　　　　　 金額<A217>
                    wVal &= "0000000000000"  '<*A11-A27> 項目毎 13byte （総金額＝５～６byte件数７～９）
                    wVal &= "0000000000000"
                    wVal &= "0000000000000"
                    wVal &= "0000000000000"
                    wVal &= "0000000000000"
                    wVal &= "0000000000000"
                    wVal &= "0000000000000"
                    wVal &= "0000000000000"
                    wVal &= "0000000000000"
                    wVal &= "0000000000000"
                    wVal &= "0000000000000"
                    wVal &= "0000000000000"
                    wVal &= "0000000000000"
                    wVal &= "0000000000000"
                    wVal &= "0000000000000"
                    If TUKIDATE = New DateTime(0) Then   '入力対象月
                        keys1(DCNT) = 年度表記.ToString("yyyy")  '<*A7>
                    Else
                        keys1(DCNT) = TUKIDATE.ToString("yyyy")  '<*A7>
                    End If

                    '集計対象区分
                    keys2(DCNT) = IIf(rs.Item("tb1_HCD") = 0, "121", IIf(rs.Item("tb1_HCD") = 999, "122", IIf(rs.Item("tb1_HCD") = 888, "123", "221")))
                    keys3(DCNT) = Integer.Parse(rs.Item("tb1_TCD")).ToString("00").ToString '都道府県番号４後期高齢者広域連合の場合
                    keys4(DCNT) = Integer.Parse(hcd).ToString("000").ToString  '保険者番号
                    ' keys5 is the only key that differs from DNBOS27's entries for the same row.
                    keys5(DCNT) = "28"
                    ary(DCNT) = wVal
                Loop
            End If
        Catch ex As Exception
            ' The "DNBOS28 " prefix tells which of the two methods failed.
            Throw New Exception("DNBOS28 " & ex.Message, ex)
        Finally
            If rs IsNot Nothing Then rs.Dispose()
        End Try
        Return True
    End Function

End Class
End Namespace
