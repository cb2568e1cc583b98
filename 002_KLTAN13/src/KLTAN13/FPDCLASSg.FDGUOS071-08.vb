' Builds fixed-width 別表U records for 健保組合 insurers and appends them to the class's shared output
' arrays. FDGUOS071 and FDGUOS08 each build a SQL query over 別表U from the period and the optional
' prefecture and insurer filters. They read the result through db.ExecuteSql2 and, for every row,
' grow ary and keys0–keys5 by one at index DCNT. FDGUOS071 carries the six U_91–U_96 amounts into
' its record, while FDGUOS08 writes the same header with every amount field zero. Each tags its
' rows with its own sub-code, 07 or 08. Because DCNT and the arrays persist across calls, calling
' both stacks their records in call order.
Option Explicit On
Imports KLTAN13.FPDCLASS
Imports KLTAN13.FPDCLASSS
Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class FPDCLASSg
    '集計取得用キーバック　年度・月・都道府県番号・保険者番号
    '集計取得用キーバック　西暦年度
    '集計取得用キーバック　報告書コード
    '集計取得用キーバック　都道府県
    '集計取得用キーバック　保険者番号
    '集計取得用キーバック　法別


    '********************************************************************************
    '別表Uデータ作成（健保組合）
    '【引数】   g開始年月      : 開始年月
    '　　　     g終了年月　　　: 集計期間　終了年月
    '【戻値】   True:処理終了　False:エラー終了
    Public Function FDGUOS071(g開始年月 As String, g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim PrdR As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim strslt As String = ""

        ' The tb1_* aliases are the names the read loop passes to PrdR.Item, so renaming a column
        ' here means renaming it there too.
        strSQL = "select "
        strSQL = strSQL & " tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.U_91 as tb1_U_91"
        strSQL = strSQL & ",tb1.U_92 as tb1_U_92"
        strSQL = strSQL & ",tb1.U_93 as tb1_U_93"
        strSQL = strSQL & ",tb1.U_94 as tb1_U_94"
        strSQL = strSQL & ",tb1.U_95 as tb1_U_95"
        strSQL = strSQL & ",tb1.U_96 as tb1_U_96"

        strSQL = strSQL & " from 別表U as tb1 "

        ' An empty insurer number selects every 別表U row in the TUKI range whose HCD exists in
        ' 保険者マスタ. Both branches exclude codes 901–914. Quotes in the period strings are doubled so
        ' they stay inside the SQL literals.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSQL = strSQL & " where " _
            & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" _
            & " and " _
            & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) " _
            & " and " _
            & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"

        Else
            ' A given insurer number is parsed to an integer and compared unquoted, so "012"
            ' becomes HCD=12. A non-numeric value throws from Int32.Parse here, before the Try, so
            ' it reaches the caller without the function-name prefix.
            strSQL = strSQL & " where" _
            & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" _
            & " and " _
            & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) " _
            & "   and  " _
            & "  tb1.HCD=" & Int32.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() _
            & " and " _
            & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        ' The prefecture filter is optional and is appended after either branch. Val turns "13"
        ' into 13, and a string with no leading digits into 0.
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            strSQL = strSQL & " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        ' False is only the initial value: a completed run returns True, and any failure inside
        ' the Try is rethrown wrapped, so a caller gets True or an exception.
        FDGUOS071 = False
        Try
            ' When no row matches, nothing is appended and the function still returns True.
            PrdR = db.ExecuteSql2(strSQL)
            If PrdR.HasRows Then
                While PrdR.Read
                    Dim w年月 As Date = PrdR.Item("tb1_TUKI")
                    Dim w年度 As Date = PrdR.Item("tb1_NENDO")
                    ' DCNT is incremented before use, so each new record lands at the next index
                    ' and these functions never write index 0. Each ReDim Preserve grows the array
                    ' to DCNT and keeps the earlier entries.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)    '出力データ配列

                    ReDim Preserve keys0(DCNT)  '集計年度・月(見出し用)
                    ReDim Preserve keys1(DCNT)  '集計年度
                    ReDim Preserve keys2(DCNT)  '報告書コード
                    ReDim Preserve keys3(DCNT)  '都道府県番号
                    ReDim Preserve keys4(DCNT)  '保険者番号
                    ReDim Preserve keys5(DCNT)  '法別（国・健保組合・後期高齢者）
                    strslt = ""
                    ' The key prefix is 2 characters of the fiscal year's wareki string, then 4 of
                    ' the month's, both taken from position 5 of GetWarekiYM's result. TCD follows
                    ' as two digits and HCD as three, so TCD 1 and HCD 12 give "01012".
                    strslt = strslt & GetWarekiYM(Date.Parse(PrdR.Item("tb1_NENDO"))).Substring(5, 2) 'キーバック

                    strslt = strslt & GetWarekiYM(Date.Parse(PrdR.Item("tb1_TUKI"))).Substring(5, 4)

                    strslt = strslt & Int32.Parse(PrdR.Item("tb1_TCD")).ToString("00") '都道府県番号
                    strslt = strslt & Int32.Parse(PrdR.Item("tb1_HCD")).ToString("000") '保険者番号

                    ' The record identifier is "U", a space, sub-code 07 and the digit 1; FDGUOS08
                    ' writes 08 in the same place.
                    strslt = strslt & "U " _
                    & "07" _
                    & "1"    '作成年月日
                    ' The creation date is the run date, so rerunning on another day changes these
                    ' six characters.
                    strslt = strslt & Date.Today.ToString("yyMMdd")
                    ' Takes four characters from position 5 of the wareki form of TUKI after
                    ' HIdukeWA shifts it with -2 and "M".
                    strslt = strslt & GetWarekiYM(HIdukeWA(PrdR.Item("tb1_TUKI"), -2, "M")).Substring(5, 4) 'レコード1に合わせて
                    ' 法別 is looked up in 保険者マスタ.DIV by the row's TCD and HCD only for insurer
                    ' numbers 001 through 887. Any other HCD gets a single space instead.
                    strslt = strslt & If(PrdR.Item("tb1_HCD") >= "001" And PrdR.Item("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & PrdR.Item("tb1_TCD") & " and " & "HCD" & "=" & PrdR.Item("tb1_HCD")), " ") '法別　保険者マスタより取得
                    ' Three blank fields of 13, 13 and 8 spaces pad the header before the amount
                    ' area.
                    strslt = strslt & "             " '保険者パターン

                    strslt = strslt & "             " '組合コード

                    ' Each amount that follows is 13 characters: a sign character, "0" for zero or
                    ' positive and "-" for negative, then the absolute value in 12 digits. For
                    ' example, -1234 becomes "-000000001234" and 5678 becomes "0000000005678". The
                    ' nine fields after U_96 are constant zeros.
                    strslt = strslt & "        " '空項目

                    '当月保険料
                    strslt = strslt & If(PrdR.Item("tb1_U_91") >= 0, "0" & Math.Abs(Decimal.Parse(PrdR.Item("tb1_U_91"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(PrdR.Item("tb1_U_91"))).ToString("000000000000"))

                    '当月収入額
                    strslt = strslt & If(PrdR.Item("tb1_U_92") >= 0, "0" & Math.Abs(Decimal.Parse(PrdR.Item("tb1_U_92"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(PrdR.Item("tb1_U_92"))).ToString("000000000000"))

                    '累計保険料
                    strslt = strslt & If(PrdR.Item("tb1_U_93") >= 0, "0" & Math.Abs(Decimal.Parse(PrdR.Item("tb1_U_93"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(PrdR.Item("tb1_U_93"))).ToString("000000000000"))

                    '累計収入額
                    strslt = strslt & If(PrdR.Item("tb1_U_94") >= 0, "0" & Math.Abs(Decimal.Parse(PrdR.Item("tb1_U_94"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(PrdR.Item("tb1_U_94"))).ToString("000000000000"))

                    '余裕金の前月繰越額（当月収入額）
                    strslt = strslt & If(PrdR.Item("tb1_U_95") >= 0, "0" & Math.Abs(Decimal.Parse(PrdR.Item("tb1_U_95"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(PrdR.Item("tb1_U_95"))).ToString("000000000000"))

                    '資格喪失後の未納付保険料
                    strslt = strslt & If(PrdR.Item("tb1_U_96") >= 0, "0" & Math.Abs(Decimal.Parse(PrdR.Item("tb1_U_96"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(PrdR.Item("tb1_U_96"))).ToString("000000000000"))

                    '被扶養者に係る６５歳以上７０歳未満の前期高齢者納付金　ゼロ
                    strslt = strslt & "0000000000000"

                    '被扶養者に係る７５歳以上の後期高齢者支援金額　ゼロ
                    strslt = strslt & "0000000000000"

                    '被扶養者数　ゼロ
                    strslt = strslt & "0000000000000"

                    '前年度からの繰入額　ゼロ
                    strslt = strslt & "0000000000000"

                    '小計額　ゼロ
                    strslt = strslt & "0000000000000"

                    '保険料准用繰入額　ゼロ
                    strslt = strslt & "0000000000000"

                    '繰入金合計額　ゼロ
                    strslt = strslt & "0000000000000"

                    '任意給付費等の繰入金　ゼロ
                    strslt = strslt & "0000000000000"

                    '介護納付金相当額　ゼロ
                    strslt = strslt & "0000000000000"


                    '集計年度・月（見出しブレーク用）
                    If IsDBNull(w年月) Then
                        ' keys1 gets the four-digit year used as the heading break key.
                        keys1(DCNT) = w年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = w年月.ToString("yyyy")
                    End If
                    ' keys2 through keys5 hold the report code, prefecture, insurer and sub-code
                    ' at the same index as the record, so callers can sort or break on them
                    ' alongside ary.
                    keys2(DCNT) = "8U0"
                    keys3(DCNT) = Int32.Parse(PrdR.Item("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Int32.Parse(PrdR.Item("tb1_HCD")).ToString("000")
                    keys5(DCNT) = "07"
                    ' Storing the record at the same DCNT index as its keys keeps all the arrays
                    ' aligned.
                    ary(DCNT) = strslt          '内容
                End While
            End If
        Catch ex As Exception
            ' The original exception is kept as InnerException, and the prefix shows which builder
            ' failed.
            Throw New Exception("FDGUOS071 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finishes or throws.
            If PrdR IsNot Nothing Then PrdR.Dispose()
        End Try
        FDGUOS071 = True
    End Function
    '********************************************************************************
    '別表Uデータ作成（健保組合）
    '【引数】   g開始年月      : 開始年月
    '　　　     g終了年月　　　: 集計期間　終了年月
    '　　　     gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ　: 対象保険者  （未指定の時は全件）
    '【戻値】   True:処理終了　False:エラー終了
    Public Function FDGUOS08(g開始年月 As String, g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' Uses the same filters and header as FDGUOS071 but selects only the key columns, since
        ' every amount field in this record is written as zero.
        Dim PrdR As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim strslt As String = ""

        strSQL = "select "
        strSQL = strSQL & " tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & " from 別表U as tb1 "

        ' These filters match FDGUOS071 exactly, so both functions emit one record each for the
        ' same set of 別表U rows.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSQL = strSQL & " where " _
            & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" _
            & " and " _
            & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) " _
            & " and " _
            & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"

        Else
            strSQL = strSQL & " where" _
            & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" _
            & " and " _
            & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) " _
            & "   and  " _
            & "  tb1.HCD=" & Int32.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() _
            & " and " _
            & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            strSQL = strSQL & " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        ' As in FDGUOS071, the function returns True on completion and rethrows on failure.
        FDGUOS08 = False
        Try
            PrdR = db.ExecuteSql2(strSQL)
            If PrdR.HasRows Then
                While PrdR.Read
                    Dim w年月 As Date = PrdR.Item("tb1_TUKI")
                    Dim w年度 As Date = PrdR.Item("tb1_NENDO")
                    ' Appends after whatever FDGUOS071 or earlier calls left in DCNT and the
                    ' arrays.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)    '出力データ配列

                    ReDim Preserve keys0(DCNT)  '集計年度・月(見出し用)
                    ReDim Preserve keys1(DCNT)  '集計年度
                    ReDim Preserve keys2(DCNT)  '報告書コード
                    ReDim Preserve keys3(DCNT)  '都道府県番号
                    ReDim Preserve keys4(DCNT)  '保険者番号
                    ReDim Preserve keys5(DCNT)  '法別（国・健保組合・後期高齢者）
                    strslt = ""
                    strslt = strslt & GetWarekiYM(Date.Parse(PrdR.Item("tb1_NENDO"))).Substring(5, 2) 'キーバック

                    strslt = strslt & GetWarekiYM(Date.Parse(PrdR.Item("tb1_TUKI"))).Substring(5, 4)

                    strslt = strslt & Int32.Parse(PrdR.Item("tb1_TCD")).ToString("00") '都道府県番号
                    strslt = strslt & Int32.Parse(PrdR.Item("tb1_HCD")).ToString("000") '保険者番号

                    ' Sub-code 08 sets these records apart from FDGUOS071's 07, both here and in
                    ' keys5.
                    strslt = strslt & "U " _
                    & "08" _
                    & "1"    '作成年月日
                    strslt = strslt & Date.Today.ToString("yyMMdd")
                    ' The shifted month matches FDGUOS071's record, so paired records share this
                    ' field.
                    strslt = strslt & GetWarekiYM(HIdukeWA(PrdR.Item("tb1_TUKI"), -2, "M")).Substring(5, 4) 'レコード1に合わせて
                    strslt = strslt & If(PrdR.Item("tb1_HCD") >= "001" And PrdR.Item("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & PrdR.Item("tb1_TCD") & " and " & "HCD" & "=" & PrdR.Item("tb1_HCD")), " ") '法別　保険者マスタより取得
                    strslt = strslt & "             " '保険者パターン

                    strslt = strslt & "             " '組合コード

                    ' Fifteen 13-character zero fields follow, the same tail length as FDGUOS071's
                    ' six amounts plus nine zeros.
                    strslt = strslt & "        " '空項目

                    ' 退職保険料・・・ゼロ
                    strslt = strslt & "0000000000000"

                    ' Ｎ収入額（退職分）・・・ゼロ
                    strslt = strslt & "0000000000000"

                    ' 退職保険料（累計）・・・ゼロ
                    strslt = strslt & "0000000000000"

                    ' Ｎ収入額（退職分）（累計）・・・ゼロ
                    strslt = strslt & "0000000000000"

                    ' 余裕金の前月繰越額（当月収入額）・・・ゼロ
                    strslt = strslt & "0000000000000"

                    ' 雇用関連の後期高齢者支援金相当額・・・ゼロ
                    strslt = strslt & "0000000000000"

                    ' 雇用保険被保険者数（雇用関連の後期高齢者支援金相当額）・・・ゼロ
                    strslt = strslt & "0000000000000"

                    ' 雇用関連に係る前期高齢者納付金相当額・・・ゼロ
                    strslt = strslt & "0000000000000"

                    ' 雇用保険被保険者数（雇用関連付年者納付金相当額）・・・ゼロ
                    strslt = strslt & "0000000000000"

                    ' 介護納付金相当額・・・ゼロ
                    strslt = strslt & "0000000000000"

                    ' 雇用関連の介護納付金相当額・・・ゼロ
                    strslt = strslt & "0000000000000"

                    ' 雇用保険被保険者数（雇用関連の後期高齢者支援金相当額・前年者納付金相当額）・・・ゼロ
                    strslt = strslt & "0000000000000"

                    ' 資格喪失後の未納付保険料額・・・ゼロ
                    strslt = strslt & "0000000000000"

                    ' 任意給付費等の繰入金・・・ゼロ
                    strslt = strslt & "0000000000000"

                    ' 介護納付金相当額（前年度より繰入額）・・・ゼロ
                    strslt = strslt & "0000000000000"

                    '集計年度・月（見出しブレーク用）
                    If IsDBNull(w年月) Then
                        keys1(DCNT) = w年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = w年月.ToString("yyyy")
                    End If
                    ' keys2 stays "8U0" as in FDGUOS071, so records from both functions group
                    ' under one report code.
                    keys2(DCNT) = "8U0"
                    keys3(DCNT) = Int32.Parse(PrdR.Item("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Int32.Parse(PrdR.Item("tb1_HCD")).ToString("000")
                    ' keys5 "08" matches the header sub-code.
                    keys5(DCNT) = "08"
                    ary(DCNT) = strslt          '内容
                End While
            End If
        Catch ex As Exception
            ' The original exception is kept as InnerException, and the prefix names this builder.
            Throw New Exception("FDGUOS08 " & ex.Message, ex)
        Finally
            ' The reader is released on every exit path from the Try.
            If PrdR IsNot Nothing Then PrdR.Dispose()
        End Try
        FDGUOS08 = True
    End Function

End Class
End Namespace
