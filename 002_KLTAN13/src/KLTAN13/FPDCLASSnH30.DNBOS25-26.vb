' Builds fixed-width detail records for detail numbers 25 and 26 from NENB02 rows and appends them
' to the class's shared record and key arrays. Each public method first checks the numeric codes
' through SqlNumericCode. It then runs one query, either for every insurer of a prefecture code or
' for a single insurer. For each row it looks up a replacement insurer code and a DIV value from
' the insurer master through Refer. Each row adds one record string to ary and matching sort keys
' to keys1 through keys5, all at the same DCNT index; the two methods differ only in the detail
' number written to the record and keys5.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ' 給付
    Public Function DNBOS25(ByVal g開始年度 As String _
                          , ByVal g終了年度 As String _
                          , ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String _
                          , ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim Janelb As Boolean
        Dim myReader As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim strMake As String = ""

        ' The codes are checked before the Try block, so a blank or non-digit prefecture code
        ' raises ArgumentException directly, without the DNBOS25 prefix added in the Catch. An
        ' empty insurer code is left as it is and selects the all-insurers query.
        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = SqlNumericCode(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <> "" Then gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = SqlNumericCode(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)

        ' The loop reads these aliases through myReader!tb1_..., so renaming a column here means
        ' changing it there as well.
        strSQL = "select "
        strSQL &= " tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.TUKI As tb1_TUKI"
        strSQL &= " from NENB02 as tb1 "
        ' Years are quoted, with any single quotes doubled, while the digit-only codes go in
        ' unquoted. The report master subquery must equal 1; when no report master row exists it
        ' yields NULL, so that NENB02 row is dropped.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then '全保険者
            strSQL = strSQL & " where  " _
                & "tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'  " _
                & " and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "" _
                & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 "
            ' Leaves the fourteen insurer codes 901 through 914 out of the output.
            strSQL = strSQL & "and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else '指定保険者
            ' Same conditions as the all-insurers branch, plus an exact match on the given insurer
            ' code.
            strSQL = strSQL & " where  " _
                & "tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'  " _
                & " and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "  " _
                & " and   tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "" _
                & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 "
            strSQL = strSQL & "and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        Janelb = False

        Try
            myReader = db.ExecuteSql2(strSQL, -1)
            ' With no rows nothing is appended and DCNT is unchanged, yet the method still returns
            ' True.
            If myReader.HasRows = True Then

                Do While myReader.Read
                    Dim myDate2 As Date = New Date()
                    ' When TUKI is null, myDate2 keeps the Date default of 1 January of year 1,
                    ' and the year key below treats that default as missing.
                    If Not IsDBNull(myReader!tb1_TUKI) Then myDate2 = myReader!tb1_TUKI
                    Dim myDate As Date = myReader!tb1_NENDO

                    '保険者の変更を加味する
                    Dim MySV As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & myReader!tb1_TCD & " and " & "HCD=" & myReader!tb1_HCD)
                    ' An OLDHCD of "0" means no replacement, so the row's own HCD is used; any
                    ' other non-empty value replaces it in the record and in keys4. For example,
                    ' OLDHCD "0" with HCD 12 gives insurer field "012".
                    If MySV = "0" Then MySV = ""

                    ' 保険者番号
                    Dim gH_HO_NUM As String = IIf(MySV <> "", MySV, myReader!tb1_HCD)

                    ' DCNT and the arrays are class state shared with other methods. Each row
                    ' increments DCNT first and then grows all seven arrays to that upper bound,
                    ' so a record and its keys always share one index. keys0 is resized here but
                    ' never filled.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' レコード区分   /  １  /    １桁  /  数字              /２：印字
                    ' 始点終点区分   /  ２  /    １桁  /  数字              /０：始点　９：終点
                    ' テストデータ識別区分   /  ６  /    １桁  /  数字              /０又は半角スペース：本番用データ　１：テスト用データ
                    ' 自治体コード	/	１０１３０	/ ６桁 / 数字	/ は市町村コード（半角スペース）
                    ' 報告対象内部帳票番号	/	ＢＣＯＳ２６	/ 1 桁 / 英数	/　
                    ' 処理対象月部明細番号  / 2	/ 2 桁 / 英数	/　
                    ' 提供者種別	/	2	/ 1桁 / 英数	/ １：クライア ント事業者、２：提供率検証期間業者
                    ' 作成年月日	/	20100101	/ 8桁 / 数字	/ 2010年1月1日
                    ' 作成対象月（和暦）	/FPD												    / 15  / 英数  / FPD ヨコヅケ＝（自治体コード２桁+半角スペース４桁）
                    ' 自治体コード	/	131032	/ ６桁	/ 数字	/ は市町村コード（半角スペース）
                    ' データ項目フィ ールド		/		/ 4980桁	/ 	/
                    ' 自治体コード①	/	131032	/ 6 桁	/	/ は市町村コード（半角スペース）
                    ' 保険者番号①	/	００７７６５	/ 6 桁	/ 数字	/は てんてん県 れいれい保険者
                    ' 該当者数①③ ⑤　⑦ ⑨ ⑪ ⑬ ⑮	/	12	/ 1 3桁	/ 数字	
                    ' 対象人数___A①②	/	８	/ 1 3桁	/ 数字	
                    ' 対象人数___B①	/	９	/ 1 3桁	/ 数字	
                    ' 対象人数___C①	/	２２	/ 1 3桁	/ 数字	
                    ' 単月累積区分	/ 空白	/ 12桁	

                    strMake = ""    ' データ項目フィールド

                    ' 拡張フォーマットレコード
                    strMake &= GetWareki(myReader!tb1_NENDO).Substring(5, 2)       ' レコード区分 '和暦の年２桁が必要		１０１３０２６２０１９０８０１
                    ' The two characters before this come from index 5 of the GetWareki result, so
                    ' that result must be at least seven characters long or Substring throws.
                    strMake &= "0000"                       ' 始点終点区分,テストデータ識別区分
                    ' Codes are zero-padded to a minimum width: TCD 1 becomes "01" and insurer 7
                    ' becomes "007". A wider value keeps all of its digits and lengthens the
                    ' record. Integer.Parse throws on non-numeric text, and the Catch wraps that
                    ' error.
                    strMake &= Integer.Parse(myReader!tb1_TCD).ToString("00").ToString   ' 都道府県
                    strMake &= Integer.Parse(gH_HO_NUM).ToString("000").ToString   ' 保険者
                    strMake &= "B "                         ' レコード内部帳票番号
                    strMake &= "25"                         ' 処理対象月部明細番号
                    strMake &= "2"                          ' 提供者種別	/	2	/ 1桁 / 英数	/ １：クライア ント事業者、２：提供率検証期間業者
                    ' The creation date is the machine's current date as six digits, for example
                    ' 190401 for 1 April 2019, so runs on different days produce different
                    ' records.
                    strMake &= Date.Today.ToString("yyMMdd").ToString ' 作成年月日	/    2010年1月1日
                    strMake &= "0000"                       ' 始点終点区分,テストデータ識別区分
                    ' Insurer codes 0, 888 and 999 get the fixed value "0" in place of their DIV.
                    ' The same three codes select the special keys2 values below.
                    Dim gF1 As Boolean = myReader!tb1_HCD = 0 Or myReader!tb1_HCD = 888 Or myReader!tb1_HCD = 999
                    Dim gF2 As String = "0"
                    ' DIV is looked up for every row, including the three codes whose value is
                    ' then replaced. Adding 0 turns the looked-up value into a number before it is
                    ' stored as Double.
                    Dim gFMAX As Double = Refer("保険者マスタ", "DIV", "TCD=" _
                                                & myReader!tb1_TCD _
                                                & " And " _
                                                & "HCD" & "=" _
                                                & myReader!tb1_HCD) + 0

                    ' Format "0" rounds DIV to a whole number with no padding, so this field is as
                    ' wide as the number. For example, a row with the "0" field has 26 leading
                    ' characters, 1 here, 34 spaces and fifteen 13-digit zero blocks (195), for
                    ' 256 in total.
                    strMake &= IIf(gF1, gF2, gFMAX.ToString("0").ToString)
                    '給付人数___A②,--------
                    strMake &= "             "
                    '給付人数___B②,--------
                    strMake &= "             "
                    '該当者体制届出施設数④
                    strMake &= "        "
                    '↓各項目値
                    ' データ①
                    strMake &= "0000000000000"
                    ' データ②
                    strMake &= "0000000000000"
                    ' データ③
                    strMake &= "0000000000000"
                    ' データ④
                    strMake &= "0000000000000"
                    ' データ⑤
                    strMake &= "0000000000000"
                    ' データ⑥
                    strMake &= "0000000000000"
                    ' データ⑦
                    strMake &= "0000000000000"
                    ' データ⑧
                    strMake &= "0000000000000"
                    ' データ⑨
                    strMake &= "0000000000000"
                    ' データ⑩
                    strMake &= "0000000000000"
                    ' データ⑪ 
                    strMake &= "0000000000000"
                    ' データ⑫
                    strMake &= "0000000000000"
                    ' データ⑬
                    strMake &= "0000000000000" '⑬
                    ' 単月累積区分
                    strMake &= "0000000000000"
                    ' 年度
                    strMake &= "0000000000000"
                    ' The year key comes from TUKI when it was present and from NENDO otherwise; a
                    ' null TUKI with a NENDO in 2019 gives "2019".
                    If myDate2 = Nothing Then
                        keys1(DCNT) = myDate.ToString("yyyy")
                    Else
                        keys1(DCNT) = myDate2.ToString("yyyy")
                    End If
                    ' Maps HCD 0 to "121", 999 to "122", 888 to "123" and every other code to
                    ' "221". IIf evaluates all of its branches, and here each branch is a
                    ' constant.
                    keys2(DCNT) = IIf(myReader!tb1_HCD = 0, "121", _
                                   IIf(myReader!tb1_HCD = 999, "122", _
                                   IIf(myReader!tb1_HCD = 888, "123", _
                                   "221")))
                    ' keys3 and keys4 repeat the padded prefecture and insurer fields of the
                    ' record, so keys4 holds the replacement insurer code when one exists, not
                    ' HCD.
                    keys3(DCNT) = Integer.Parse(myReader!tb1_TCD).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(gH_HO_NUM).ToString("000").ToString
                    keys5(DCNT) = "25"
                    ary(DCNT) = strMake
                Loop
            End If

        Catch ex As Exception
            ' Any failure in the query, in parsing or in the Refer calls is rethrown with the
            ' method name as a prefix and the original kept as InnerException. Rows appended
            ' before the failure stay in the arrays and in DCNT.
            Throw New Exception("DNBOS25 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both the normal and the exception path; it stays Nothing
            ' if ExecuteSql2 did not return one.
            If myReader IsNot Nothing Then myReader.Dispose()
        End Try
        ' Reached only after the whole loop has finished, so callers see either True or an
        ' exception, never False.
        Janelb = True
        Return Janelb


    End Function


    ' 給付
    Public Function DNBOS26(ByVal g開始年度 As String _
                          , ByVal g終了年度 As String _
                          , ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String _
                          , ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' Follows the same steps as DNBOS25 except for the detail number "26" and the DNBOS26
        ' error prefix, so a change to the query or the record layout usually has to be made in
        ' both methods.
        Dim Janelb As Boolean
        Dim myReader As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim strMake As String = ""

        gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ = SqlNumericCode(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <> "" Then gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = SqlNumericCode(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)

        strSQL = "select "
        strSQL &= " tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.TUKI As tb1_TUKI"
        strSQL &= " from NENB02 as tb1 "
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then '全保険者
            strSQL = strSQL & " where  " _
                & "tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'  " _
                & " and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "" _
                & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 "
            strSQL = strSQL & "and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else '指定保険者
            strSQL = strSQL & " where  " _
                & "tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'  " _
                & " and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "  " _
                & " and   tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & "" _
                & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 "
            strSQL = strSQL & "and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        Janelb = False

        Try
            myReader = db.ExecuteSql2(strSQL, -1)
            If myReader.HasRows = True Then

                Do While myReader.Read
                    Dim myDate2 As Date = New Date()
                    If Not IsDBNull(myReader!tb1_TUKI) Then myDate2 = myReader!tb1_TUKI
                    Dim myDate As Date = myReader!tb1_NENDO

                    '保険者の変更を加味する
                    Dim MySV As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & myReader!tb1_TCD & " and " & "HCD=" & myReader!tb1_HCD)
                    If MySV = "0" Then MySV = ""

                    ' 保険者番号
                    Dim gH_HO_NUM As String = IIf(MySV <> "", MySV, myReader!tb1_HCD)

                    ' DCNT is not reset here, so these rows are appended after anything DNBOS25 or
                    ' other code already placed in the shared arrays.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' レコード区分   /  １  /    １桁  /  数字              /２：印字
                    ' 始点終点区分   /  ２  /    １桁  /  数字              /０：始点　９：終点
                    ' テストデータ識別区分   /  ６  /    １桁  /  数字              /０又は半角スペース：本番用データ　１：テスト用データ
                    ' 自治体コード	/	１０１３０	/ ６桁 / 数字	/ は市町村コード（半角スペース）
                    ' 報告対象内部帳票番号	/	ＢＣＯＳ２６	/ 1 桁 / 英数	/　
                    ' 処理対象月部明細番号  / 2	/ 2 桁 / 英数	/　
                    ' 提供者種別	/	2	/ 1桁 / 英数	/ １：クライア ント事業者、２：提供率検証期間業者
                    ' 作成年月日	/	20100101	/ 8桁 / 数字	/ 2010年1月1日
                    ' 作成対象月（和暦）	/FPD												    / 15  / 英数  / FPD ヨコヅケ＝（自治体コード２桁+半角スペース４桁）
                    ' 自治体コード	/	131032	/ ６桁	/ 数字	/ は市町村コード（半角スペース）
                    ' データ項目フィ ールド		/		/ 4980桁	/ 	/
                    ' 自治体コード①	/	131032	/ 6 桁	/	/ は市町村コード（半角スペース）
                    ' 保険者番号①	/	００７７６５	/ 6 桁	/ 数字	/は てんてん県 れいれい保険者
                    ' 該当者数①③ ⑤　⑦ ⑨ ⑪ ⑬ ⑮	/	12	/ 1 3桁	/ 数字	
                    ' 対象人数___A①②	/	８	/ 1 3桁	/ 数字	
                    ' 対象人数___B①	/	９	/ 1 3桁	/ 数字	
                    ' 対象人数___C①	/	２２	/ 1 3桁	/ 数字	
                    ' 単月累積区分	/ 空白	/ 12桁	

                    strMake = ""    ' データ項目フィールド

                    ' 拡張フォーマットレコード
                    strMake &= GetWareki(myReader!tb1_NENDO).Substring(5, 2)       ' レコード区分 '和暦の年２桁が必要		１０１３０２６２０１９０８０１
                    strMake &= "0000"                       ' 始点終点区分,テストデータ識別区分
                    strMake &= Integer.Parse(myReader!tb1_TCD).ToString("00").ToString   ' 都道府県
                    strMake &= Integer.Parse(gH_HO_NUM).ToString("000").ToString   ' 保険者
                    strMake &= "B "                         ' レコード内部帳票番号
                    ' The detail number field for this method; every other field is built exactly
                    ' as in DNBOS25.
                    strMake &= "26"                         ' 処理対象月部明細番号
                    strMake &= "2"                          ' 提供者種別	/	2	/ 1桁 / 英数	/ １：クライア ント事業者、２：提供率検証期間業者
                    strMake &= Date.Today.ToString("yyMMdd").ToString ' 作成年月日	/    2010年1月1日
                    strMake &= "0000"                       ' 始点終点区分,テストデータ識別区分
                    Dim gF1 As Boolean = myReader!tb1_HCD = 0 Or myReader!tb1_HCD = 888 Or myReader!tb1_HCD = 999
                    Dim gF2 As String = "0"
                    Dim gFMAX As Double = Refer("保険者マスタ", "DIV", "TCD=" _
                                                & myReader!tb1_TCD _
                                                & " And " _
                                                & "HCD" & "=" _
                                                & myReader!tb1_HCD) + 0

                    strMake &= IIf(gF1, gF2, gFMAX.ToString("0").ToString)
                    '給付人数___A②,--------
                    strMake &= "             "
                    '給付人数___B②,--------
                    strMake &= "             "
                    '該当者体制届出施設数④
                    strMake &= "        "
                    '↓各項目値
                    ' データ①
                    strMake &= "0000000000000"
                    ' データ②
                    strMake &= "0000000000000"
                    ' データ③
                    strMake &= "0000000000000"
                    ' データ④
                    strMake &= "0000000000000"
                    ' データ⑤
                    strMake &= "0000000000000"
                    ' データ⑥
                    strMake &= "0000000000000"
                    ' データ⑦
                    strMake &= "0000000000000"
                    ' データ⑧
                    strMake &= "0000000000000"
                    ' データ⑨
                    strMake &= "0000000000000"
                    ' データ⑩
                    strMake &= "0000000000000"
                    ' データ⑪ 
                    strMake &= "0000000000000"
                    ' データ⑫
                    strMake &= "0000000000000"
                    ' データ⑬
                    strMake &= "0000000000000" '⑬
                    ' 単月累積区分
                    strMake &= "0000000000000"
                    ' 年度
                    strMake &= "0000000000000"
                    If myDate2 = Nothing Then
                        keys1(DCNT) = myDate.ToString("yyyy")
                    Else
                        keys1(DCNT) = myDate2.ToString("yyyy")
                    End If
                    keys2(DCNT) = IIf(myReader!tb1_HCD = 0, "121", _
                                   IIf(myReader!tb1_HCD = 999, "122", _
                                   IIf(myReader!tb1_HCD = 888, "123", _
                                   "221")))
                    keys3(DCNT) = Integer.Parse(myReader!tb1_TCD).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(gH_HO_NUM).ToString("000").ToString
                    ' keys5 holds the detail number, which tells records from DNBOS25 and DNBOS26
                    ' apart within the shared arrays.
                    keys5(DCNT) = "26"
                    ary(DCNT) = strMake
                Loop
            End If

        Catch ex As Exception
            ' Same wrapping as in DNBOS25, with this method's name as the prefix.
            Throw New Exception("DNBOS26 " & ex.Message, ex)
        Finally
            If myReader IsNot Nothing Then myReader.Dispose()
        End Try
        Janelb = True
        Return Janelb


    End Function

    ' 数字のみからなるコードか確認する
    Private Shared Function SqlNumericCode(ByVal value As String) As String
        ' Null and surrounding whitespace are handled first, so " 12 " returns "12" and Nothing is
        ' treated as empty.
        Dim s As String = If(value, "").Trim()
        ' Empty input is rejected, because the callers put the result straight into SQL, where an
        ' empty value would leave the condition incomplete.
        If s = "" Then Throw New ArgumentException("コードが数字ではありません。")
        For Each c As Char In s
            ' Only the ASCII digits 0 to 9 pass. Signs, decimal points, full-width digits and
            ' inner spaces all throw; for example, "1 2" and "-5" are rejected.
            If c < "0"c OrElse c > "9"c Then Throw New ArgumentException("コードが数字ではありません。")
        Next
        ' The returned text contains only digits, which is what allows callers to insert it
        ' unquoted into SQL.
        Return s
    End Function

End Class
End Namespace
