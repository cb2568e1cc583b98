' Four builders, one each for form ids 07 to 10, query NENB県 for one prefecture over a fiscal-year
' range, optionally narrowed to one insurer. Only insurers listed in 保険者マスタ whose 報告マスタ N_FPD is 1
' are kept. Every returned row becomes one fixed-width text record appended to the shared array
' ary, with its keys written to keys1 to keys5 at the same index. The shared counter DCNT is
' raised before each append, so calling several of these methods in turn builds up their records
' in call order. Only DNBOSK07 copies amounts from the table; the other three write zeros in every
' amount field.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Builds form 07 records, where each row's N0B094 and N0B095 become the fourth and fifth
    ''' 13-character amount fields and every other amount is zero. It returns True once every row is
    ''' appended, including when the query matches nothing, and any failure is rethrown with the
    ''' method name in front of the message.
    ''' </summary>
    Public Function DNBOSK07(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim DR As OdbcDataReader = Nothing
        Dim SQLStr As String = ""
        Dim str行G As String = ""

        ' NENDO and TUKI are read back as dates, and TUKI may be NULL, which the loop handles.
        SQLStr = "select "
        SQLStr += " tb1.NENDO as tb1_NENDO"
        SQLStr += ",tb1.TCD as tb1_TCD"
        SQLStr += ",tb1.N0B094 as tb1_N0B094"
        SQLStr += ",tb1.N0B095 as tb1_N0B095"
        SQLStr += ",tb1.TUKI As tb1_TUKI"
        SQLStr += " from NENB県 as tb1 "

        ' An empty insurer number selects every qualifying insurer of the prefecture; otherwise
        ' tb1.HCD is also fixed. The year bounds are quoted with any single quote doubled. The
        ' prefecture and insurer numbers pass through Val, which keeps only the leading number:
        ' "13" and "13x" both give 13, and an empty or non-numeric value gives 0.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' EXISTS keeps only HCD/TCD pairs listed in 保険者マスタ. If 報告マスタ has no row for the pair,
            ' the subquery is NULL, fails =1, and the row is dropped.
            SQLStr += " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                & "  " _
                & " and  " _
                & " tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" _
                & " and  " _
                & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and  " _
                & " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                & " and  " _
                & " HCD=tb1.HCD)=1"
        Else
            SQLStr += " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                & "  " _
                & " and  " _
                & " tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" _
                & "  " _
                & " and  " _
                & " tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & "" _
                & " and  " _
                & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and  " _
                & " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                & " and  " _
                & " HCD=tb1.HCD)=1 "
        End If

        DNBOSK07 = False

        Try

            DR = db.ExecuteSql2(SQLStr, -1)

            ' An empty result leaves DCNT and all arrays unchanged, and the method still returns
            ' True.
            If DR.HasRows = True Then
                Do While DR.Read

                    ' New Date(0) equals Date.MinValue, which the keys1 step later tests to tell a
                    ' NULL TUKI from a real one.
                    Dim keyTUKI As Date = New Date(0)
                    If (IsDBNull(DR("tb1_TUKI")) = False) Then
                        keyTUKI = DR("tb1_TUKI")
                    End If
                    Dim keyNENDO As Date = DR("tb1_NENDO")

                    Dim key0 As String = "777"

                    '合計データ書込
                    DCNT += 1
                    ' DCNT is raised first, so the new record lands at the new upper bound. All
                    ' seven arrays grow together, keeping ary(i) aligned with keys0 to keys5 at i.
                    ' Each ReDim Preserve copies the whole array, so the cost grows with the
                    ' number of records so far. keys0 is grown but not filled by these methods.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' GetWareki's text supplies characters 5 and 6, so it must be at least seven
                    ' characters long or Substring throws. With a two-digit TCD the header is 61
                    ' characters: 2 + "0000" + 2 prefecture digits + 3 for key0 + "B " + 2 form
                    ' digits + 1 + 6 date digits + "0000" + "0" + 34 spaces. Fifteen 13-character
                    ' fields follow, giving 256 characters per record.
                    str行G = ""
                    '"000000"
                    str行G += GetWareki(DR("tb1_NENDO")).ToString.Substring(5, 2) & "0000"     '170901 西暦→和暦
                    '都道府県番号
                    str行G += Integer.Parse(DR("tb1_TCD")).ToString("00").ToString
                    '処理方式
                    str行G += key0
                    ' "B " is a letter plus a space; dropping the space would shift every later
                    ' field by one.
                    str行G += "B "
                    '帳票識別
                    str行G += "07"
                    '上乗せ区分
                    str行G += "2"
                    '作成年月日
                    str行G += Date.Today.ToString("yyMMdd").ToString
                    '改行
                    str行G += "0000"
                    '該当行数
                    str行G += "0"
                    '空き
                    str行G += Space(13)
                    str行G += Space(13)
                    str行G += Space(8)
                    ' Every amount field is 13 characters. N0B094 is written as "0" or "-" plus
                    ' the absolute value in 12 digits, and N0B095 as 13 digits or "-" plus 12, so
                    ' both come out the same width: 1234 becomes "0000000001234" and -1234 becomes
                    ' "-000000001234". The Decimal format prints no decimal places, and absolute
                    ' values of 10^12 or more widen the field and shift every later one.
                    str行G += "0000000000000"
                    str行G += "0000000000000"
                    '保険給付費
                    str行G += "0000000000000"

                    '1 審
                    '21;  '一般被保険者－療養諸費
                    str行G += IIf(DR("tb1_N0B094") >= 0, "0" & Math.Abs(Decimal.Parse(DR("tb1_N0B094"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(DR("tb1_N0B094"))).ToString("000000000000"))

                    '22; 
                    str行G += IIf(DR("tb1_N0B095") >= 0, Math.Abs(Decimal.Parse(DR("tb1_N0B095"))).ToString("0000000000000").ToString, "-" & Math.Abs(Decimal.Parse(DR("tb1_N0B095"))).ToString("000000000000"))

                    '23; '一般被保険者－移送費
                    str行G += "0000000000000"
                    '24;  '退職被保険者等-療養諸費
                    str行G += "0000000000000"
                    '25;  '退職被保険者等-補装具費
                    str行G += "0000000000000"
                    '26;  '退職被保険者等-訪問看護療養費
                    str行G += "0000000000000"
                    '27; '退職被保険者等-療養費
                    str行G += "0000000000000"
                    '28; '退職被保険者等-療養費（再掲）
                    str行G += "0000000000000"
                    '29; '退職被保険者等-移送費
                    str行G += "0000000000000"

                    '30;
                    str行G += "0000000000000"

                    '31; 
                    str行G += "0000000000000"
                    ' This is the fifteenth amount field and closes the record.
                    str行G += "0000000000000"

                    '"777"
                    If keyTUKI = Date.MinValue Then
                        ' keys1 is the year of TUKI, or of NENDO when TUKI is NULL. Both are read
                        ' from each row, so every record gets its own row's keys1.
                        keys1(DCNT) = keyNENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = keyTUKI.ToString("yyyy")
                    End If

                    ' keys2 and keys5 are fixed per method, and keys3 repeats the record's
                    ' two-digit prefecture code. keys4 round-trips key0 through Integer.Parse and
                    ' "000" padding, so a key0 of "7" would become "007".
                    keys2(DCNT) = "124"
                    keys3(DCNT) = Integer.Parse(DR("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(key0).ToString("000").ToString    '777
                    keys5(DCNT) = "07"

                    ' The record is stored after its keys, at the same index.
                    ary(DCNT) = str行G
                Loop


            End If

            ' On completion the caller gets True; on failure it gets an exception rather than a
            ' return value.
            Return True

        Catch oExcept As Exception
            ' The original exception is kept as InnerException, and the method-name prefix shows
            ' which DNBOSK method failed when several run in sequence.
            Throw New Exception("DNBOSK07 " & oExcept.Message, oExcept)
        Finally
            ' The reader is disposed whether the loop finishes or throws; it is still Nothing if
            ' the query call itself failed.
            If DR IsNot Nothing Then DR.Dispose()
        End Try

    End Function
    ''' <summary>
    ''' Builds form 08 records from the same filtered rows as DNBOSK07. Only NENDO, TCD and TUKI are
    ''' read, and all fifteen amount fields a1 to a15 are zeros, so each record carries only the
    ''' header and keys.
    ''' </summary>
    Public Function DNBOSK08(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim DR As OdbcDataReader = Nothing
        Dim SQLStr As String = ""
        Dim str行G As String = ""

        SQLStr = "select "
        SQLStr += " tb1.NENDO as tb1_NENDO"
        SQLStr += ",tb1.TCD as tb1_TCD"
        SQLStr += ",tb1.TUKI As tb1_TUKI"
        SQLStr += " from NENB県 as tb1 "

        ' The WHERE clauses match DNBOSK07 word for word, so a change to the row selection must be
        ' made in all four methods to keep the forms consistent.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQLStr += " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                & "  " _
                & " and  " _
                & " tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" _
                & " and  " _
                & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and  " _
                & " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                & " and  " _
                & " HCD=tb1.HCD)=1"
        Else
            SQLStr += " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                & "  " _
                & " and  " _
                & " tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" _
                & "  " _
                & " and  " _
                & " tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & "" _
                & " and  " _
                & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and  " _
                & " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                & " and  " _
                & " HCD=tb1.HCD)=1 "
        End If

        DNBOSK08 = False

        Try
            DR = db.ExecuteSql2(SQLStr, -1)

            If DR.HasRows = True Then
                Do While DR.Read
                    ' When TUKI is present it decides keys1: a TUKI in 2021 with a NENDO in 2020
                    ' gives keys1 "2021".
                    Dim keyTUKI As Date = New Date(0)
                    If (IsDBNull(DR("tb1_TUKI")) = False) Then
                        keyTUKI = DR("tb1_TUKI")
                    End If
                    Dim keyNENDO As Date = DR("tb1_NENDO")

                    Dim key0 As String = "777"

                    '合計データ書込
                    DCNT += 1
                    ' As in DNBOSK07, the arrays grow in step, and these records are appended
                    ' after whatever earlier calls left.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' Date.Today is read for each row, so records from one call can carry
                    ' different creation dates if the run crosses midnight.
                    str行G = ""
                    '"000000"
                    str行G += GetWareki(DR("tb1_NENDO")).ToString.Substring(5, 2) & "0000"     '170901 西暦→和暦
                    '都道府県番号
                    str行G += Integer.Parse(DR("tb1_TCD")).ToString("00").ToString
                    '処理方式
                    str行G += key0
                    str行G += "B "
                    '帳票識別
                    str行G += "08"
                    '上乗せ区分
                    str行G += "2"
                    '作成年月日
                    str行G += Date.Today.ToString("yyMMdd").ToString
                    '改行
                    str行G += "0000"
                    '該当行数
                    str行G += "0"
                    '空き
                    str行G += Space(13)
                    str行G += Space(13)
                    ' The header ends here at 61 characters, before the zero fields a1 to a15.
                    str行G += Space(8)
                    'a1 １ 同上（再掲）－一般診療分－入件費 (38)
                    str行G += "0000000000000"
                    'a2 ２ 同上（再掲）－一般診療分－材料費 (39)
                    str行G += "0000000000000"
                    'a3 ３ 同上（再掲）－一般診療分－経費 (40)
                    str行G += "0000000000000"
                    'a4 ４ 同上（再掲）－歯科診療分－人件費 (41)
                    str行G += "0000000000000"
                    'a5 ５ 同上（再掲）－歯科診療分－材料費 (42)
                    str行G += "0000000000000"
                    'a6 ６  同上（再掲）－歯科診療分－経費 (43)
                    str行G += "0000000000000"
                    'a7 ７ 同上（再掲）－施設診療分－人件費 (44)
                    str行G += "0000000000000"
                    'a8 ８ 同上（再掲）－施設診療分－材料費 (45)
                    str行G += "0000000000000"
                    'a9 ９ 同上（再掲）－施設診療分－経費 (46)
                    str行G += "0000000000000"
                    'a10 １ 同上（再掲）－訪問看護療養分－人件費 (47)
                    str行G += "0000000000000"
                    'a11 １１ 同上（再掲）－訪問看護療養分－材料費 (48)
                    str行G += "0000000000000"
                    'a12 １２ 同上（再掲）－訪問看護療養分－経費 (49)
                    str行G += "0000000000000"
                    'a13 １３ 薬剤給付費－一般診療分－薬剤給付費用 (50)
                    str行G += "0000000000000"
                    'a14 １４ 薬剤給付費－一般診療分－調剤報酬明細費用 (51)
                    str行G += "0000000000000"
                    'a15 １５ 薬剤給付費－歯科診療分－薬剤給付費用 (52)
                    str行G += "0000000000000"

                    '"777"
                    If keyTUKI = Date.MinValue Then
                        keys1(DCNT) = keyNENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = keyTUKI.ToString("yyyy")
                    End If

                    ' Only keys5 differs from DNBOSK07's keys; "08" tells these records apart from
                    ' the other forms.
                    keys2(DCNT) = "124"
                    keys3(DCNT) = Integer.Parse(DR("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(key0).ToString("000").ToString    '777
                    keys5(DCNT) = "08"

                    ary(DCNT) = str行G
                Loop

            End If

            Return True

        Catch oExcept As Exception
            ' The prefix "DNBOSK08" identifies this method in the rethrown message.
            Throw New Exception("DNBOSK08 " & oExcept.Message, oExcept)
        Finally
            ' Disposal here also covers a throw partway through the row loop.
            If DR IsNot Nothing Then DR.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Builds form 09 records from the same query and header as DNBOSK08, with form id "09" and
    ''' fifteen zero fields b1 to b15.
    ''' </summary>
    Public Function DNBOSK09(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim DR As OdbcDataReader = Nothing
        Dim SQLStr As String = ""
        Dim str行G As String = ""

        SQLStr = "select "
        SQLStr += " tb1.NENDO as tb1_NENDO"
        SQLStr += ",tb1.TCD as tb1_TCD"
        SQLStr += ",tb1.TUKI As tb1_TUKI"
        SQLStr += " from NENB県 as tb1 "

        ' Val also drops leading zeros, so an insurer argument of "0012" compares tb1.HCD with 12.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQLStr += " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                & "  " _
                & " and  " _
                & " tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" _
                & " and  " _
                & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and  " _
                & " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                & " and  " _
                & " HCD=tb1.HCD)=1"
        Else
            SQLStr += " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                & "  " _
                & " and  " _
                & " tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" _
                & "  " _
                & " and  " _
                & " tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & "" _
                & " and  " _
                & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and  " _
                & " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                & " and  " _
                & " HCD=tb1.HCD)=1 "
        End If

        DNBOSK09 = False

        Try
            DR = db.ExecuteSql2(SQLStr, -1)

            If DR.HasRows = True Then
                Do While DR.Read


                    ' keyTUKI must start at Date.MinValue for the NULL check below to work; any
                    ' other starting value would make a NULL TUKI look like a real date.
                    Dim keyTUKI As Date = New Date(0)
                    If (IsDBNull(DR("tb1_TUKI")) = False) Then
                        keyTUKI = DR("tb1_TUKI")
                    End If
                    Dim keyNENDO As Date = DR("tb1_NENDO")

                    Dim key0 As String = "777"

                    '合計データ書込
                    DCNT += 1
                    ' Each row adds one slot to every array, so after n rows DCNT is n higher than
                    ' before the call.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    str行G = ""
                    '"000000"
                    str行G += GetWareki(DR("tb1_NENDO")).ToString.Substring(5, 2) & "0000"     '170901 西暦→和暦
                    '都道府県番号
                    str行G += Integer.Parse(DR("tb1_TCD")).ToString("00").ToString
                    '処理方式
                    str行G += key0
                    ' The form id written next must match keys5 so that the record and its keys
                    ' name the same form.
                    str行G += "B "
                    '帳票識別
                    str行G += "09"
                    '上乗せ区分
                    str行G += "2"
                    '作成年月日
                    str行G += Date.Today.ToString("yyMMdd").ToString
                    '改行
                    str行G += "0000"
                    '該当行数
                    str行G += "0"
                    '空き
                    str行G += Space(13)
                    str行G += Space(13)
                    ' These 34 spaces bring the header to 61 characters, provided the era and
                    ' prefecture parts have their expected widths.
                    str行G += Space(8)
                    'b1 １ 療養の給付－一般診療分－入院－給付費 (54)
                    str行G += "0000000000000"
                    'b2 ２ 療養の給付－歯科診療分－入院－給付費 (55)
                    str行G += "0000000000000"
                    'b3 ３ 入院時食事療養費費用－一般診療分－給付費 (56)
                    str行G += "0000000000000"
                    'b4 ４ 入院時食事療養費費用－歯科診療分－給付費 (57)
                    str行G += "0000000000000"
                    'b5 ５ 療養の給付－一般診療分－入院外－給付費 (58)
                    str行G += "0000000000000"
                    'b6 ６ 療養の給付－歯科診療分－入院外－給付費 (59)
                    str行G += "0000000000000"
                    'b7 ７ 歯科訪問診療料－歯科診療分－入院－給付費 (60)
                    str行G += "0000000000000"
                    'b8 ８ 歯科訪問診療料－歯科診療分－入院外－給付費 (61)
                    str行G += "0000000000000"
                    'b9 ９ 施設療養費－一般診療分－給付費 (62)
                    str行G += "0000000000000"
                    'b10 １ 施設療養費－歯科診療分－給付費 (63)
                    str行G += "0000000000000"
                    'b11 １１ 訪問看護療養費等－一般診療分－給付費 (64)
                    str行G += "0000000000000"
                    'b12 １２ 訪問看護療養費等－歯科診療分－給付費 (65)
                    str行G += "0000000000000"
                    'b13 １３ 移送費等－一般診療分－給付費 (66)
                    str行G += "0000000000000"
                    'b14 １４ 移送費等－歯科診療分－給付費 (67)
                    str行G += "0000000000000"

                    'b15 １５  （再掲）患者負担額相当－一般診療分－金額 (68)
                    str行G += "0000000000000"

                    '"777"
                    If keyTUKI = Date.MinValue Then
                        ' With a NULL TUKI the year comes from NENDO: a NENDO of 2019-04-01 gives
                        ' "2019".
                        keys1(DCNT) = keyNENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = keyTUKI.ToString("yyyy")
                    End If

                    keys2(DCNT) = "124"
                    keys3(DCNT) = Integer.Parse(DR("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(key0).ToString("000").ToString    '777
                    ' keys5 "09" matches the form id written into the record header.
                    keys5(DCNT) = "09"

                    ary(DCNT) = str行G
                Loop

            End If

            ' An empty result also reaches here, so True does not mean that any record was added.
            Return True

        Catch oExcept As Exception
            ' The inner exception keeps the original stack trace for the caller.
            Throw New Exception("DNBOSK09 " & oExcept.Message, oExcept)
        Finally
            ' The reader is released before the exception, if any, leaves the method.
            If DR IsNot Nothing Then DR.Dispose()
        End Try

    End Function
    ''' <summary>
    ''' Builds form 10 records in the same shape as DNBOSK09, with form id "10" and fifteen zero
    ''' fields b1 to b15.
    ''' </summary>
    Public Function DNBOSK10(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim DR As OdbcDataReader = Nothing
        Dim SQLStr As String = ""
        Dim str行G As String = ""

        SQLStr = "select "
        SQLStr += " tb1.NENDO as tb1_NENDO"
        SQLStr += ",tb1.TCD as tb1_TCD"
        SQLStr += ",tb1.TUKI As tb1_TUKI"
        SQLStr += " from NENB県 as tb1 "

        ' NENDO is compared with BETWEEN against the two strings, so both the start and end years
        ' are included.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQLStr += " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                & "  " _
                & " and  " _
                & " tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" _
                & " and  " _
                & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and  " _
                & " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                & " and  " _
                & " HCD=tb1.HCD)=1"
        Else
            SQLStr += " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                & "  " _
                & " and  " _
                & " tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "" _
                & "  " _
                & " and  " _
                & " tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & "" _
                & " and  " _
                & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and  " _
                & " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                & " and  " _
                & " HCD=tb1.HCD)=1 "
        End If

        DNBOSK10 = False

        Try
            DR = db.ExecuteSql2(SQLStr, -1)

            If DR.HasRows = True Then
                Do While DR.Read


                    ' A NULL TUKI is replaced by Date.MinValue; reading it straight into a Date
                    ' would fail on DBNull.
                    Dim keyTUKI As Date = New Date(0)
                    If (IsDBNull(DR("tb1_TUKI")) = False) Then
                        keyTUKI = DR("tb1_TUKI")
                    End If
                    Dim keyNENDO As Date = DR("tb1_NENDO")

                    Dim key0 As String = "777"

                    '合計データ書込
                    DCNT += 1
                    ' keys0 to keys5 and ary must all be grown together; leaving one out would
                    ' make the index assignments below throw.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    str行G = ""
                    '"000000"
                    str行G += GetWareki(DR("tb1_NENDO")).ToString.Substring(5, 2) & "0000"     '170901 西暦→和暦
                    '都道府県番号
                    str行G += Integer.Parse(DR("tb1_TCD")).ToString("00").ToString
                    '処理方式
                    str行G += key0
                    ' The three characters from key0 and "B " together take header positions 9 to
                    ' 13.
                    str行G += "B "
                    '帳票識別
                    str行G += "10"
                    '上乗せ区分
                    str行G += "2"
                    '作成年月日
                    str行G += Date.Today.ToString("yyMMdd").ToString
                    '改行
                    str行G += "0000"
                    '該当行数
                    str行G += "0"
                    '空き
                    str行G += Space(13)
                    str行G += Space(13)
                    ' After these spaces come fifteen 13-character zero fields, 195 characters in
                    ' all.
                    str行G += Space(8)
                    'b1 １ 入院外－診察延－老人 (70)
                    str行G += "0000000000000"
                    'b2 ２ 入院外－初診－－老人 (71)
                    str行G += "0000000000000"
                    'b3 ３ 入院外－再診－－老人 (72)
                    str行G += "0000000000000"
                    'b4 ４ 入院外－老人訪問－老人 (73)
                    str行G += "0000000000000"
                    'b5 ５ 入院外－投薬－老人 (74)
                    str行G += "0000000000000"
                    'b6 ６ 入院外－注射－老人 (75)
                    str行G += "0000000000000"
                    'b7 ７ 入院外－歯科診療－－老人 (76)
                    str行G += "0000000000000"
                    'b8 ８ 入院－診察延－老人 (77)
                    str行G += "0000000000000"
                    'b9 ９ 入院－初診－－老人 (78)
                    str行G += "0000000000000"
                    'b10 １ 入院－再診－－老人 (79)
                    str行G += "0000000000000"
                    'b11 １１ 入院－老人訪問－老人 (80)
                    str行G += "0000000000000"
                    'b12 １２ 入院－投薬－老人 (81)
                    str行G += "0000000000000"
                    'b13 １３ 入院－注射－老人 (82)
                    str行G += "0000000000000"
                    'b14 １４ 入院－歯科診療－－老人 (83)
                    str行G += "0000000000000"
                    'b15 １５ 調剤－－老人 (84)
                    str行G += "0000000000000"
                    '"777"
                    If keyTUKI = Date.MinValue Then
                        ' keys1 holds only the four-digit year, so records from different months
                        ' of one year share it.
                        keys1(DCNT) = keyNENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = keyTUKI.ToString("yyyy")
                    End If

                    ' keys3 uses the same two-digit TCD padding as the record, so a TCD of 5 gives
                    ' "05" in both.
                    keys2(DCNT) = "124"
                    keys3(DCNT) = Integer.Parse(DR("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(key0).ToString("000").ToString    '777
                    keys5(DCNT) = "10"

                    ' ary(DCNT) is set last, after every key for this index is in place.
                    ary(DCNT) = str行G
                Loop

            End If

            ' Reaching here means every row read was turned into a record.
            Return True

        Catch oExcept As Exception
            ' The prefix "DNBOSK10" identifies this method in the rethrown message.
            Throw New Exception("DNBOSK10 " & oExcept.Message, oExcept)
        Finally
            ' Disposal runs on both the normal and the exception paths.
            If DR IsNot Nothing Then DR.Dispose()
        End Try

    End Function

End Class
End Namespace
