' Reads rows of the 別表U年 table for a range of years, optionally narrowed to one insurer code and
' one prefecture code, and turns each row into a fixed-width text record. FDNUOS04 and FDNUOS05
' follow the same path. Each builds an SQL string and runs it through db.ExecuteSql2, then for
' every row grows the class-level arrays ary and keys0 to keys5 by one slot at index DCNT and
' fills that slot. The two methods differ in the U_ columns they read, the zero-filled placeholder
' fields and the table number written into the record and keys5. Both append to the same counter
' and arrays, so calling one after the other stacks their records in call order instead of
' replacing them.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    '別表U年
    Public Function FDNUOS04(ByVal g開始年度 As String, ByVal g終了年度 As String,
                             ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                             ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean


        ' The reader is opened inside the Try and disposed in Finally. Starting it at Nothing lets
        ' Finally skip disposal when the query call itself throws.
        Dim myReader As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        ' VB names ignore case, so the strData used in the row loop is this same local. It is
        ' cleared for each row before a record is built.
        Dim strDATA As String = ""
        'SQL文の作成
        strSQL = "select "
        ' Each column gets a tb1_ alias, and the row loop reads values only by these aliases.
        ' Renaming one means changing the matching myReader(...) lookup.
        strSQL = strSQL & " tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.U_46 as tb1_U_46"
        strSQL = strSQL & ",tb1.U_47 as tb1_U_47"
        strSQL = strSQL & ",tb1.U_48 as tb1_U_48"
        strSQL = strSQL & ",tb1.U_49 as tb1_U_49"
        strSQL = strSQL & ",tb1.U_50 as tb1_U_50"
        strSQL = strSQL & ",tb1.U_51 as tb1_U_51"
        strSQL = strSQL & ",tb1.U_55 as tb1_U_55"
        strSQL = strSQL & ",tb1.U_56 as tb1_U_56"
        strSQL = strSQL & ",tb1.U_60 as tb1_U_60"
        strSQL = strSQL & " from 別表U年 as tb1 "
        ' Without an insurer code, the query takes every row whose year lies between the two
        ' bounds (inclusive, as BETWEEN is) and whose HCD exists in 保険者マスタ, except HCD 901 through
        ' 914. Single quotes in the year bounds are doubled so they stay inside the SQL string
        ' literals.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSQL = strSQL & " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' and " _
                & "  EXISTS(SELECT " & " HCD " _
                & " FROM " & " 保険者マスタ " _
                & " WHERE " & " HCD " _
                & " =  " & " tb1.HCD" & ") and " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' The insurer code is placed into the SQL without quotes. Any non-digit character
            ' therefore ends the method with False here, before the database is queried or the
            ' shared arrays are touched; this is the only path that returns False.
            If Not gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.All(Function(c) c >= "0"c AndAlso c <= "9"c) Then Return False
            strSQL = strSQL & " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' and " _
                & "  EXISTS(SELECT " _
                & " HCD " & " FROM " & " 保険者マスタ " & " WHERE " & " HCD " & " =  " & " tb1.HCD" & ") " _
                & "  and   tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString _
                & " and " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        ' The prefecture filter is appended after either WHERE branch, so it always joins with
        ' AND. Val takes the leading number of the text: "13" gives 13, "07x" gives 7, and text
        ' with no leading digits gives 0.
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            strSQL = strSQL & " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        ' Callers never receive this False. A failure inside the Try is rethrown, and reaching the
        ' end sets True, even when no row matched.
        FDNUOS04 = False
        Try
            myReader = db.ExecuteSql2(strSQL, -1)

            ' With no rows nothing is appended, DCNT is unchanged, and the method still returns
            ' True.
            If myReader.HasRows = True Then

                ' Each row produces exactly one record in ary and one set of keys at the same
                ' index.
                While myReader.Read()

                    ' NENDO is read as a Date whose four-digit year becomes keys1. DCNT is
                    ' increased before the arrays are resized, so each row fills the slot at the
                    ' new DCNT while Preserve keeps earlier slots. keys0 is resized alongside but
                    ' not set here.
                    Dim KS_NENDO As Date = myReader("tb1_NENDO")
                    '如何でも良いが、集約表に連番を振っておくと、将来、追跡調査が楽
                    '例)	H007777777777TKRA01F	ありと
                    ',	H007777777777TKRA02 c	軽印_1次確認  
                    DCNT += 1: ReDim Preserve ary(DCNT), keys0(DCNT), keys1(DCNT), keys2(DCNT), keys3(DCNT), keys4(DCNT), keys5(DCNT)
                    ' Header order: two characters from position 5 of the GetWarekiYM result, four
                    ' zeros, two-digit TCD, three-digit HCD, "U ", the table number, element
                    ' number 2, today's date as yyMMdd, then four zeros. That is 26 characters
                    ' before the creator field.
                    strData = "" '初期化
                    'ただし、項目間にコンマを入れず、項目幅は10で、連在し、必要に応じ半角スペースをパディングする 

                    '整理番号４（10文字 ※全て英数字文字）
                    strData = strData & GetWarekiYM(Date.Parse(myReader("tb1_NENDO"))).Substring(5, 2) '←s.ﾆﾝﾃｲｻｶｲ:西暦を和暦に変換して和暦の年と月を８文字で返す 
                    strData = strData & "0000" '整理番号−１ 

                    ' The formats pad codes to a fixed width: TCD 7 becomes "07" and HCD 12
                    ' becomes "012". A code wider than the format, such as HCD 1234, still prints
                    ' in full and shifts every later field.
                    strData = strData & Integer.Parse(myReader("tb1_TCD")).ToString("00") 'FIX:2008/10 
                    strData = strData & Integer.Parse(myReader("tb1_HCD")).ToString("000") 'FIX:2008/07/08   999=>000に変更（EXCEL版右詰に合わす） 

                    strData = strData & "U " '区分 
                    strData = strData & "04" '別表番号 
                    strData = strData & "2" '要素番号 

                    ' The creation date is the day the method runs, so output for the same data
                    ' changes from day to day.
                    strData = strData & Date.Today.ToString("yyMMdd") '作成年月日 ←システム日付 
                    strData = strData & "0000" '作成年月日−補足事項 

                    '作成者
                    strData = strData & If(myReader("tb1_HCD") >= "001" And myReader("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & myReader("tb1_TCD") & " AND " & "HCD" & "=" & myReader("tb1_HCD")), " ") 'FIX:2008/10 

                    ' The creator comes from Refer on 保険者マスタ's DIV for the row's TCD and HCD, but
                    ' only when HCD falls within 001 to 887; otherwise it is one space. Its width
                    ' depends on what Refer returns, and fixed blanks of 13, 13 and 8 characters
                    ' follow it.
                    strData = strData & "             " '作成者−１ 
                    strData = strData & "             " '作成者−２ 
                    ' After these blanks each amount takes 13 characters: "0" for zero or
                    ' positive, "-" for negative, then the absolute value padded to 12 digits. For
                    ' example, 5678 gives "0000000005678" and -1234 gives "-000000001234". A value
                    ' of 10^12 or more yields a longer field and shifts everything after it.
                    strData = strData & "        " '提出先 

                    '地方債現在高内訳額
                    '箇所   摘         要
                    '①   居住世帯のない住宅に関する地方債の現在高内訳額 1
                    '②   公営住宅等整備事業に関する地方債の現在高内訳額 1
                    '①   ２「公営住宅等整備事業に関する地方債」以外の地方債の現在高内訳額(A＋B＋C)
                    '②   (A)２「公営住宅等整備事業に関する地方債」以外の地方債のうち10年を超える 

                    '(１計１4行) [U46 居住世帯のない住宅に関する地方債の現在高内訳額]  項目番号４６()
                    strData = strData & If(myReader("tb1_U_46") >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_U_46"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(myReader("tb1_U_46"))).ToString("000000000000")) '地方債現在高内訳額１ 
                    '(２計１4行) [U47 公営住宅等整備事業に関する地方債の現在高内訳額]  項目番号４６()
                    strData = strData & If(myReader("tb1_U_47") >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_U_47"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(myReader("tb1_U_47"))).ToString("000000000000")) '地方債現在高内訳額１ 
                    '(９計１5行) [U48 公営住宅等整備事業に関する地方債の現在高内訳額]  項目番号４６()
                    strData = strData & If(myReader("tb1_U_48") >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_U_48"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(myReader("tb1_U_48"))).ToString("000000000000")) '地方債現在高内訳額１ 
                    '(２計１7行) [U49 公営住宅等整備事業に関する地方債の現在高内訳額]  項目番号４６()
                    strData = strData & If(myReader("tb1_U_49") >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_U_49"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(myReader("tb1_U_49"))).ToString("000000000000")) '地方債現在高内訳額１ 
                    '(９計１8行) [U50 公営住宅等整備事業に関する地方債の現在高内訳額]  項目番号４６()
                    strData = strData & If(myReader("tb1_U_50") >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_U_50"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(myReader("tb1_U_50"))).ToString("000000000000")) '地方債現在高内訳額１ 
                    '(１５計５２行) [U51 公営住宅等整備事業に関する地方債の現在高内訳額]  項目番号４６()
                    strData = strData & If(myReader("tb1_U_51") >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_U_51"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(myReader("tb1_U_51"))).ToString("000000000000")) '地方債現在高内訳額１ 
                    '施設区分 21  施設区分 22
                    '土地の面積 地方債現在高内訳額 土地の面積 地方債現在高内訳額
                    '㎡ ① ㎡ ②
                    strData = strData & "0000000000000"
                    ' Placeholders are written as 13 zeros, the same width and form as an amount
                    ' of zero, so later amounts keep their positions. Table 04 writes 15 such
                    ' fields in all: 9 amounts and 6 placeholders.
                    strData = strData & "0000000000000"
                    strData = strData & "0000000000000"

                    '(１6行) [U55 公営住宅等整備事業に関する地方債の現在高内訳額]  項目番号４６()
                    strData = strData & If(myReader("tb1_U_55") >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_U_55"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(myReader("tb1_U_55"))).ToString("000000000000")) '地方債現在高内訳額１ 
                    '(１8行) [U56 公営住宅等整備事業に関する地方債の現在高内訳額]  項目番号４６()
                    strData = strData & If(myReader("tb1_U_56") >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_U_56"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(myReader("tb1_U_56"))).ToString("000000000000")) '地方債現在高内訳額１ 
                    '施設区分 51  施設区分 52
                    '土地の面積 地方債現在高内訳額 土地の面積 地方債現在高内訳額
                    '㎡①  ㎡②
                    strData = strData & "0000000000000"
                    ' Three more zero placeholders sit between U_56 and U_60.
                    strData = strData & "0000000000000"
                    strData = strData & "0000000000000"
                    '(２１行) [U60 公営住宅等整備事業に関する地方債の現在高内訳額]  項目番号４６()
                    strData = strData & If(myReader("tb1_U_60") >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_U_60"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(myReader("tb1_U_60"))).ToString("000000000000")) '地方債現在高内訳額１ 

                    ' keys1 is the Gregorian year of NENDO, while the record carries the
                    ' GetWarekiYM characters instead. keys2 is "7U0" in both methods, keys3 and
                    ' keys4 repeat the padded TCD and HCD, and keys5 matches the table number
                    ' inside the record.
                    keys1(DCNT) = KS_NENDO.ToString("yyyy")
                    keys2(DCNT) = "7U0"
                    keys3(DCNT) = Integer.Parse(myReader("tb1_TCD")).ToString("00") 'FIX:2008/10 
                    keys4(DCNT) = Integer.Parse(myReader("tb1_HCD")).ToString("000") 'FIX:2008/07/08   999=>000に変更（EXCEL版右詰に合わす） 
                    keys5(DCNT) = "04"
                    ' ary and the key arrays share index DCNT, so slot i of each describes the
                    ' same record.
                    ary(DCNT) = strData


                End While
            End If

        Catch ex As Exception
            ' Any failure in the query, a column lookup, a parse or Refer stops the whole method.
            ' The message gets the method name as a prefix, and the original exception is kept as
            ' InnerException. Rows appended before the failure stay in the shared arrays, and a
            ' row that failed partway leaves its new slot unfilled.
            Throw New Exception("FDNUOS04 " & ex.Message, ex)

        Finally
            'データリーダーは通常の if end if では close されない下記必要
            If myReader IsNot Nothing Then myReader.Dispose()
        End Try

        ' Reached only when the Try finished without an exception.
        FDNUOS04 = True

    End Function   '集約表作成基本データチェック（SQL)

    ''' <summary>
    ''' Uses the same selection rules, reader handling and record header as FDNUOS04, but reads
    ''' U_61, U_66 and U_71 to U_75 and writes table number 05.
    ''' </summary>
    Public Function FDNUOS05(ByVal g開始年度 As String, ByVal g終了年度 As String,
                             ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                             ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean


        Dim myReader As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim strDATA As String = ""
        'SQL文の作成
        strSQL = "select "
        strSQL = strSQL & " tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.U_61 as tb1_U_61"
        strSQL = strSQL & ",tb1.U_66 as tb1_U_66"
        strSQL = strSQL & ",tb1.U_71 as tb1_U_71"
        strSQL = strSQL & ",tb1.U_72 as tb1_U_72"
        strSQL = strSQL & ",tb1.U_73 as tb1_U_73"
        strSQL = strSQL & ",tb1.U_74 as tb1_U_74"
        strSQL = strSQL & ",tb1.U_75 as tb1_U_75"
        strSQL = strSQL & " from 別表U年 as tb1 "
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSQL = strSQL & " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' and " _
                & "  EXISTS(SELECT " & " HCD " _
                & " FROM " & " 保険者マスタ " _
                & " WHERE " & " HCD " _
                & " =  " & " tb1.HCD" & ") and " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' As in FDNUOS04, a non-digit insurer code returns False before the query, leaving
            ' DCNT and the arrays unchanged.
            If Not gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.All(Function(c) c >= "0"c AndAlso c <= "9"c) Then Return False
            strSQL = strSQL & " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' and " _
                & "  EXISTS(SELECT " _
                & " HCD " & " FROM " & " 保険者マスタ " & " WHERE " & " HCD " & " =  " & " tb1.HCD" & ") " _
                & "  and   tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString _
                & " and " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            ' The value is emitted as a bare number, so text such as "abc" filters on TCD=0.
            strSQL = strSQL & " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        FDNUOS05 = False
        Try
            myReader = db.ExecuteSql2(strSQL, -1)

            If myReader.HasRows = True Then

                While myReader.Read()

                    ' DCNT continues from whatever earlier calls left, so these rows follow any
                    ' records already stored, including those from FDNUOS04.
                    Dim KS_NENDO As Date = myReader("tb1_NENDO")
                    '如何でも良いが、集約表に連番を振っておくと、将来、追跡調査が楽
                    '例)	H007777777777TKRA01F	ありと
                    ',	H007777777777TKRA02 c	軽印_1次確認  
                    DCNT += 1: ReDim Preserve ary(DCNT), keys0(DCNT), keys1(DCNT), keys2(DCNT), keys3(DCNT), keys4(DCNT), keys5(DCNT)
                    ' Header fields match FDNUOS04 except the table number, so the first 26
                    ' characters differ only in "05".
                    strData = "" '初期化
                    'ただし、項目間にコンマを入れず、項目幅は10で、連在し、必要に応じ半角スペースをパディングする 

                    '整理番号４（10文字 ※全て英数字文字）
                    strData = strData & GetWarekiYM(Date.Parse(myReader("tb1_NENDO"))).Substring(5, 2) '←s.ﾆﾝﾃｲｻｶｲ:西暦を和暦に変換して和暦の年と月を８文字で返す 
                    strData = strData & "0000" '整理番号−１ 

                    strData = strData & Integer.Parse(myReader("tb1_TCD")).ToString("00") 'FIX:2008/10 
                    strData = strData & Integer.Parse(myReader("tb1_HCD")).ToString("000") 'FIX:2008/07/08   999=>000に変更（EXCEL版右詰に合わす） 

                    strData = strData & "U " '区分 
                    strData = strData & "05" '別表番号 
                    strData = strData & "2" '要素番号 

                    strData = strData & Date.Today.ToString("yyMMdd") '作成年月日 ←システム日付 
                    strData = strData & "0000" '作成年月日−補足事項 

                    '作成者
                    strData = strData & If(myReader("tb1_HCD") >= "001" And myReader("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & myReader("tb1_TCD") & " AND " & "HCD" & "=" & myReader("tb1_HCD")), " ") 'FIX:2008/10 

                    strData = strData & "             " '作成者−１ 
                    strData = strData & "             " '作成者−２ 
                    strData = strData & "        " '提出先 

                    '令和2年度中に支出した地方債償還額に関する内訳
                    '箇所   摘         要
                    '①   居住世帯のない住宅に関する地方債の現在高内訳額 1
                    '②   公営住宅等整備事業に関する地方債の現在高内訳額 1
                    '①   ２「公営住宅等整備事業に関する地方債」以外の地方債の現在高内訳額(A＋B＋C)
                    '②   (A)２「公営住宅等整備事業に関する地方債」以外の地方債のうち10年を超える 

                    '(２７計１4行) [U61 公営住宅等整備事業に関する地方債の現在高内訳額]  項目番号４６()
                    strData = strData & If(myReader("tb1_U_61") >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_U_61"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(myReader("tb1_U_61"))).ToString("000000000000")) '地方債現在高内訳額１ 
                    '施設区分 61  施設区分 62
                    '土地の面積 地方債現在高内訳額 土地の面積 地方債現在高内訳額
                    '㎡①  ㎡②
                    strData = strData & "0000000000000"
                    ' Four zero placeholders follow U_61 and four follow U_66. With the seven
                    ' amounts this again gives 15 fields of 13 characters, the same amount-section
                    ' width as table 04.
                    strData = strData & "0000000000000"
                    strData = strData & "0000000000000"
                    strData = strData & "0000000000000"
                    '(２７計１9行) [U66 公営住宅等整備事業に関する地方債の現在高内訳額]  項目番号４６()
                    strData = strData & If(myReader("tb1_U_66") >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_U_66"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(myReader("tb1_U_66"))).ToString("000000000000")) '地方債現在高内訳額１ 
                    '施設区分 71  施設区分 72
                    '土地の面積 地方債現在高内訳額 土地の面積 地方債現在高内訳額
                    '㎡①  ㎡②
                    strData = strData & "0000000000000"
                    strData = strData & "0000000000000"
                    strData = strData & "0000000000000"
                    strData = strData & "0000000000000"
                    '(１7行) [U71 公営住宅等整備事業に関する地方債の現在高内訳額]  項目番号４６()
                    strData = strData & If(myReader("tb1_U_71") >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_U_71"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(myReader("tb1_U_71"))).ToString("000000000000")) '地方債現在高内訳額１ 
                    '(１8行) [U72 公営住宅等整備事業に関する地方債の現在高内訳額]  項目番号４６()
                    strData = strData & If(myReader("tb1_U_72") >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_U_72"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(myReader("tb1_U_72"))).ToString("000000000000")) '地方債現在高内訳額１ 
                    '(５計２行) [U73 公営住宅等整備事業に関する地方債の現在高内訳額]  項目番号４６()
                    strData = strData & If(myReader("tb1_U_73") >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_U_73"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(myReader("tb1_U_73"))).ToString("000000000000")) '地方債現在高内訳額１ 
                    '(５計３行) [U74 公営住宅等整備事業に関する地方債の現在高内訳額]  項目番号４６()
                    strData = strData & If(myReader("tb1_U_74") >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_U_74"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(myReader("tb1_U_74"))).ToString("000000000000")) '地方債現在高内訳額１ 
                    '(６０計４行) [U75 公営住宅等整備事業に関する地方債の現在高内訳額]  項目番号４６()
                    strData = strData & If(myReader("tb1_U_75") >= 0, "0" & Math.Abs(Decimal.Parse(myReader("tb1_U_75"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(myReader("tb1_U_75"))).ToString("000000000000")) '地方債現在高内訳額１ 

                    ' keys2 stays "7U0" as in FDNUOS04, so records from the two methods differ in
                    ' their keys only through keys5.
                    keys1(DCNT) = KS_NENDO.ToString("yyyy")
                    keys2(DCNT) = "7U0"
                    keys3(DCNT) = Integer.Parse(myReader("tb1_TCD")).ToString("00") 'FIX:2008/10 
                    keys4(DCNT) = Integer.Parse(myReader("tb1_HCD")).ToString("000") 'FIX:2008/07/08   999=>000に変更（EXCEL版右詰に合わす） 
                    keys5(DCNT) = "05"
                    ary(DCNT) = strData


                End While
            End If

        Catch ex As Exception
            ' Same wrapping as FDNUOS04, with this method's name as the prefix.
            Throw New Exception("FDNUOS05 " & ex.Message, ex)

        Finally
            'データリーダーは通常の if end if では close されない下記必要
            If myReader IsNot Nothing Then myReader.Dispose()
        End Try

        ' True also covers the case where no row matched.
        FDNUOS05 = True

    End Function   '集約表作成基本データチェック（SQL)

#Region "メンバー変数"
#End Region

End Class
End Namespace
