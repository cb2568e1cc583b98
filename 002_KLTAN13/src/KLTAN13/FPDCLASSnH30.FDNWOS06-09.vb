' Builds fixed-width text records for record numbers 06, 07, 08 and 09 from rows of 入所老人年, one
' record per matching row, and appends each to class-level parallel arrays. Every method runs the
' same filtered query through db.ExecuteSql2. Each then writes a shared header (two characters
' from GetWarekiYM, prefecture and insurer codes, record number, today's date, municipality text
' from Refer) followed by fifteen 13-character item slots. The shared counter DCNT is advanced
' before each row is stored, so calling the methods one after another appends their records in
' call order. ary holds the record text and keys1 to keys5 hold its year, a constant, the two
' codes and the record number.
Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Appends one record 06 per matching row; its fifteen item slots are all zeros, so only NENDO,
    ''' TCD and HCD from the row shape the text. An empty insurer or prefecture argument drops that
    ''' filter rather than matching nothing.
    ''' </summary>
    Public Function FDNWOS06(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim dr06 As OdbcDataReader = Nothing
        Dim str06 As String = ""
        Dim upstr06 As String = ""

        ' Only the year and the two codes are read; the municipality text comes from a separate
        ' Refer lookup for each row.
        str06 = "select "
        str06 &= " tb1.NENDO as tb1_NENDO"
        str06 &= ",tb1.TCD as tb1_TCD"
        str06 &= ",tb1.HCD as tb1_HCD"
        str06 &= " from 入所老人年 as tb1 "

        ' With no insurer given, every insurer present in 保険者マスタ qualifies except HCD values 901
        ' through 914. The year range is inclusive at both ends and compared as quoted text, with
        ' apostrophes doubled.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            str06 &= " WHERE tb1.NENDO BETWEEN '" & Replace(g開始年度, "'", "''") & "' AND '" & Replace(g終了年度, "'", "''") & "' AND EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD=tb1.HCD) AND (tb1.HCD<>901 AND tb1.HCD<>902 AND tb1.HCD<>903 AND tb1.HCD<>904 AND tb1.HCD<>905 AND tb1.HCD<>906 AND tb1.HCD<>907 AND tb1.HCD<>908 AND tb1.HCD<>909 AND tb1.HCD<>910 AND tb1.HCD<>911 AND tb1.HCD<>912 AND tb1.HCD<>913 AND tb1.HCD<>914)"
        Else
            ' Val keeps only the leading numeric part, so "012" becomes 12 and a non-numeric
            ' argument becomes 0, which goes into the SQL as a bare number.
            str06 &= " WHERE tb1.NENDO BETWEEN '" & Replace(g開始年度, "'", "''") & "' AND '" & Replace(g終了年度, "'", "''") & "' AND EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD=tb1.HCD) AND tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " AND (tb1.HCD<>901 AND tb1.HCD<>902 AND tb1.HCD<>903 AND tb1.HCD<>904 AND tb1.HCD<>905 AND tb1.HCD<>906 AND tb1.HCD<>907 AND tb1.HCD<>908 AND tb1.HCD<>909 AND tb1.HCD<>910 AND tb1.HCD<>911 AND tb1.HCD<>912 AND tb1.HCD<>913 AND tb1.HCD<>914) "
        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            ' Appended after either WHERE branch, so the prefecture condition is ANDed with the
            ' insurer filter.
            str06 &= " AND tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If
        ' The result becomes True only after the loop; any failure leaves through the rethrow
        ' below, so callers get an exception, not False.
        FDNWOS06 = False

        Try
            dr06 = db.ExecuteSql2(str06, -1)

            ' A query with no rows adds nothing and leaves DCNT unchanged, yet the method still
            ' returns True.
            If dr06.HasRows() Then
                Do While dr06.Read()

                    ' NENDO is converted implicitly to a Date here and parsed again with
                    ' Date.Parse below; a value that cannot be converted throws and is wrapped by
                    ' the Catch.
                    Dim YYYY As Date = dr06("tb1_NENDO")

                    ' DCNT is incremented before use, so the new row sits at the new upper bound.
                    ' All seven arrays, keys0 included, are grown to that same bound so their
                    ' indexes stay aligned.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' The record is concatenated in field order with no separators. GetWarekiYM's
                    ' result must be at least 7 characters long, because Substring(5, 2) copies
                    ' the characters at indexes 5 and 6 and throws otherwise.
                    upstr06 = ""
                    '1(1)
                    upstr06 &= GetWarekiYM(Date.Parse(dr06("tb1_NENDO"))).Substring(5, 2)
                    '(4)西暦年月
                    upstr06 &= "0000"
                    '(7)都道府県
                    upstr06 &= Int32.Parse(dr06("tb1_TCD")).ToString("00")
                    '(9)保険者番号
                    upstr06 &= Int32.Parse(dr06("tb1_HCD")).ToString("000")
                    '(12)様式番号
                    upstr06 &= "W "
                    'Ⅶ-1(詳細Ⅶ-1.資料番号)
                    upstr06 &= "06"
                    'Ⅶ-1(詳細Ⅶ-2.版数)
                    upstr06 &= "2"
                    '(41)フロッピー作成日	
                    upstr06 &= Date.Today.ToString("yyMMdd")
                    '(47)事業所（施設）番号	
                    upstr06 &= "0000"
                    '(51)事業計画単位（市町村名）	
                    upstr06 &= If(dr06("tb1_HCD") >= "001" And dr06("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & dr06("tb1_TCD") & " AND " & "HCD" & "=" & dr06("tb1_HCD")), " ")
                    '(76)事業所（施設）名称	
                    upstr06 &= "             "
                    ' This run, the one above it and the 8-space run below make 34 blanks for the
                    ' facility name and area name slots. The municipality slot before them is as
                    ' wide as Refer's result, or one space, so later positions shift with it.
                    upstr06 &= "             "
                    '(118)事業計画単位（圏域名）	
                    upstr06 &= "        "
                    'Ⅶ項目
                    '1(138)1 (1)寝たきり
                    upstr06 &= "0000000000000"
                    '1(151)2 (1)一人暮らし
                    upstr06 &= "0000000000000"
                    '2(164)3 (2)日常生活自立度Ⅰ
                    upstr06 &= "0000000000000"
                    '2(177)4 (2)日常生活自立度Ⅱ
                    upstr06 &= "0000000000000"
                    '3(190)5 (2)日常生活自立度Ⅲ
                    upstr06 &= "0000000000000"
                    '3(203)6 (2)日常生活自立度Ⅳ
                    upstr06 &= "0000000000000"
                    '4(216)7 (2)日常生活自立度Ⅴ
                    upstr06 &= "0000000000000"
                    '4(229)8 身体障害者 施設
                    upstr06 &= "0000000000000"
                    '5(242)9  身体障害者 療養病床等
                    upstr06 &= "0000000000000"
                    '5(255)10 痴呆性老人 施設
                    upstr06 &= "0000000000000"
                    '6(268)11 痴呆性老人 療養病床等
                    upstr06 &= "0000000000000"
                    '6(281)12 要介護度大的分類1
                    upstr06 &= "0000000000000"
                    '7(294)13 要介護度大的分類2
                    upstr06 &= "0000000000000"
                    '7(307)14 要介護度大的分類4
                    upstr06 &= "0000000000000"
                    '8(320)15 要介護度大的分類7
                    upstr06 &= "0000000000000"

                    ' keys1 takes the four-digit Gregorian year of NENDO, whereas the record text
                    ' starts with GetWarekiYM's characters. keys3 and keys4 repeat the zero-padded
                    ' codes, e.g. TCD 5 gives "05" and HCD 12 gives "012".
                    keys1(DCNT) = YYYY.ToString("yyyy")
                    keys2(DCNT) = "5W0"
                    keys3(DCNT) = Int32.Parse(dr06("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Int32.Parse(dr06("tb1_HCD")).ToString("000")
                    keys5(DCNT) = "06"
                    ary(DCNT) = upstr06

                Loop
            End If
        Catch ex As Exception
            ' The method name is prefixed to the message and the original is kept as
            ' InnerException, so a failure can be traced to its record number.
            Throw New Exception("FDNWOS06 " & ex.Message, ex)
        Finally
            ' Runs on success and on the rethrow; the reader is still Nothing if ExecuteSql2
            ' itself failed, hence the check.
            If dr06 IsNot Nothing Then dr06.Dispose()
        End Try

        FDNWOS06 = True

    End Function

    ''' <summary>
    ''' Same query and header as FDNWOS06 but with record number 07. The one difference is that W97
    ''' is read and written into the seventh item slot; the other fourteen slots are zeros.
    ''' </summary>
    Public Function FDNWOS072(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim dr072 As OdbcDataReader = Nothing
        Dim str072 As String = ""
        Dim upstr072 As String = ""

        str072 = "select "
        str072 &= " tb1.NENDO as tb1_NENDO"
        str072 &= ",tb1.TCD as tb1_TCD"
        str072 &= ",tb1.HCD as tb1_HCD"
        ' W97 becomes a 13-character signed field: "0" for zero or positive, "-" for negative,
        ' then the absolute value padded to 12 digits. For example, 1234 gives "0000000001234" and
        ' -1234 gives "-000000001234". The format prints no decimal point and rounds any fraction,
        ' and more than 12 digits widens the field. The sign test uses the raw column value; the
        ' digits come from Decimal.Parse.
        str072 &= ",tb1.W97 as tb1_W97"
        str072 &= " from 入所老人年 as tb1 "

        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            str072 &= " WHERE tb1.NENDO BETWEEN '" & Replace(g開始年度, "'", "''") & "' AND '" & Replace(g終了年度, "'", "''") & "' AND EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD=tb1.HCD) AND (tb1.HCD<>901 AND tb1.HCD<>902 AND tb1.HCD<>903 AND tb1.HCD<>904 AND tb1.HCD<>905 AND tb1.HCD<>906 AND tb1.HCD<>907 AND tb1.HCD<>908 AND tb1.HCD<>909 AND tb1.HCD<>910 AND tb1.HCD<>911 AND tb1.HCD<>912 AND tb1.HCD<>913 AND tb1.HCD<>914)"
        Else
            str072 &= " WHERE tb1.NENDO BETWEEN '" & Replace(g開始年度, "'", "''") & "' AND '" & Replace(g終了年度, "'", "''") & "' AND EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD=tb1.HCD) AND tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " AND (tb1.HCD<>901 AND tb1.HCD<>902 AND tb1.HCD<>903 AND tb1.HCD<>904 AND tb1.HCD<>905 AND tb1.HCD<>906 AND tb1.HCD<>907 AND tb1.HCD<>908 AND tb1.HCD<>909 AND tb1.HCD<>910 AND tb1.HCD<>911 AND tb1.HCD<>912 AND tb1.HCD<>913 AND tb1.HCD<>914) "
        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            str072 &= " AND tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        FDNWOS072 = False

        Try
            dr072 = db.ExecuteSql2(str072, -1)

            If dr072.HasRows() Then
                Do While dr072.Read()

                    Dim YYYY As Date = dr072("tb1_NENDO")

                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' Below, the municipality slot is filled from Refer on 保険者マスタ column DIV only
                    ' when HCD lies between "001" and "887"; otherwise a single space is written.
                    ' For a numeric column, VB's late binding compares the value against 1 and
                    ' 887. Both comparisons run, because And does not short-circuit, and the Refer
                    ' condition uses the raw TCD and HCD values, not the padded ones.
                    upstr072 = ""
                    '1(1)
                    upstr072 &= GetWarekiYM(Date.Parse(dr072("tb1_NENDO"))).Substring(5, 2)
                    '(4)西暦年月
                    upstr072 &= "0000"
                    '(7)都道府県
                    upstr072 &= Int32.Parse(dr072("tb1_TCD")).ToString("00")
                    '(9)保険者番号
                    upstr072 &= Int32.Parse(dr072("tb1_HCD")).ToString("000")
                    '(12)様式番号
                    upstr072 &= "W "
                    'Ⅶ-1(詳細Ⅶ-1.資料番号)
                    upstr072 &= "07"
                    'Ⅶ-1(詳細Ⅶ-2.版数)
                    upstr072 &= "2"
                    '(41)フロッピー作成日	
                    upstr072 &= Date.Today.ToString("yyMMdd")
                    '(47)事業所（施設）番号	
                    upstr072 &= "0000"
                    '(51)事業計画単位（市町村名）	
                    upstr072 &= If(dr072("tb1_HCD") >= "001" And dr072("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & dr072("tb1_TCD") & " AND " & "HCD" & "=" & dr072("tb1_HCD")), " ")
                    '(76)事業所（施設）名称	
                    upstr072 &= "             "
                    ' The item block that follows is fifteen 13-character slots, 195 characters,
                    ' the same count as in the other three records.
                    upstr072 &= "             "
                    '(118)事業計画単位（圏域名）	
                    upstr072 &= "        "
                    'Ⅶ項目
                    '8(138)17 保険給付費
                    upstr072 &= "0000000000000"
                    '8(151)18
                    upstr072 &= "0000000000000"
                    '9(164)19
                    upstr072 &= "0000000000000"
                    '9(177)20
                    upstr072 &= "0000000000000"
                    '10(190)保険給付費（特定入所者介護サービス費）	
                    upstr072 &= "0000000000000"
                    '10(203)	
                    upstr072 &= "0000000000000"
                    '11(216)特定入所者介護サービス費
                    upstr072 &= If(dr072("tb1_W97") >= 0, "0" & Math.Abs(Decimal.Parse(dr072("tb1_W97"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr072("tb1_W97"))).ToString("000000000000"))

                    '11(229)
                    upstr072 &= "0000000000000"
                    '12(242)
                    upstr072 &= "0000000000000"
                    '12(255)
                    upstr072 &= "0000000000000"
                    '13(268)
                    upstr072 &= "0000000000000"
                    '13(281)
                    upstr072 &= "0000000000000"
                    '14(294)
                    upstr072 &= "0000000000000"
                    '14(307)
                    upstr072 &= "0000000000000"
                    '15(320)
                    upstr072 &= "0000000000000"

                    ' keys5 gets "07", the same record number written into the text, so each ary
                    ' entry can be matched back to its record type.
                    keys1(DCNT) = YYYY.ToString("yyyy")
                    keys2(DCNT) = "5W0"
                    keys3(DCNT) = Int32.Parse(dr072("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Int32.Parse(dr072("tb1_HCD")).ToString("000")
                    keys5(DCNT) = "07"
                    ary(DCNT) = upstr072

                Loop
            End If
        Catch ex As Exception
            Throw New Exception("FDNWOS072 " & ex.Message, ex)
        Finally
            If dr072 IsNot Nothing Then dr072.Dispose()
        End Try

        FDNWOS072 = True

    End Function

    ''' <summary>
    ''' Record 08 variant: same selection and header with record number 08, and all fifteen item
    ''' slots are constant zeros, so the text varies per row only in its header fields.
    ''' </summary>
    Public Function FDNWOS08(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim dr08 As OdbcDataReader = Nothing
        Dim str08 As String = ""
        Dim upstr08 As String = ""

        str08 = "select "
        str08 &= " tb1.NENDO as tb1_NENDO"
        str08 &= ",tb1.TCD as tb1_TCD"
        str08 &= ",tb1.HCD as tb1_HCD"
        str08 &= " from 入所老人年 as tb1 "

        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            str08 &= " WHERE tb1.NENDO BETWEEN '" & Replace(g開始年度, "'", "''") & "' AND '" & Replace(g終了年度, "'", "''") & "' AND EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD=tb1.HCD) AND (tb1.HCD<>901 AND tb1.HCD<>902 AND tb1.HCD<>903 AND tb1.HCD<>904 AND tb1.HCD<>905 AND tb1.HCD<>906 AND tb1.HCD<>907 AND tb1.HCD<>908 AND tb1.HCD<>909 AND tb1.HCD<>910 AND tb1.HCD<>911 AND tb1.HCD<>912 AND tb1.HCD<>913 AND tb1.HCD<>914)"
        Else
            str08 &= " WHERE tb1.NENDO BETWEEN '" & Replace(g開始年度, "'", "''") & "' AND '" & Replace(g終了年度, "'", "''") & "' AND EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD=tb1.HCD) AND tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " AND (tb1.HCD<>901 AND tb1.HCD<>902 AND tb1.HCD<>903 AND tb1.HCD<>904 AND tb1.HCD<>905 AND tb1.HCD<>906 AND tb1.HCD<>907 AND tb1.HCD<>908 AND tb1.HCD<>909 AND tb1.HCD<>910 AND tb1.HCD<>911 AND tb1.HCD<>912 AND tb1.HCD<>913 AND tb1.HCD<>914) "
        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            str08 &= " AND tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        FDNWOS08 = False

        Try
            dr08 = db.ExecuteSql2(str08, -1)

            If dr08.HasRows() Then
                Do While dr08.Read()

                    Dim YYYY As Date = dr08("tb1_NENDO")

                    ' Rows from this method land after any rows already added by the other
                    ' methods, since DCNT is not reset here.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' The creation-date slot below is Date.Today as two-digit year, month and day.
                    ' It is read again for each row, so a run that crosses midnight can mix two
                    ' dates in one batch.
                    upstr08 = ""
                    '1(1)
                    upstr08 &= GetWarekiYM(Date.Parse(dr08("tb1_NENDO"))).Substring(5, 2)
                    '(4)西暦年月
                    upstr08 &= "0000"
                    '(7)都道府県
                    upstr08 &= Int32.Parse(dr08("tb1_TCD")).ToString("00")
                    '(9)保険者番号
                    upstr08 &= Int32.Parse(dr08("tb1_HCD")).ToString("000")
                    '(12)様式番号
                    upstr08 &= "W "
                    'Ⅶ-1(詳細Ⅶ-1.資料番号)
                    upstr08 &= "08"
                    'Ⅶ-1(詳細Ⅶ-2.版数)
                    upstr08 &= "2"
                    '(41)フロッピー作成日	
                    upstr08 &= Date.Today.ToString("yyMMdd")
                    '(47)事業所（施設）番号	
                    upstr08 &= "0000"
                    '(51)事業計画単位（市町村名）	
                    upstr08 &= If(dr08("tb1_HCD") >= "001" And dr08("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & dr08("tb1_TCD") & " AND " & "HCD" & "=" & dr08("tb1_HCD")), " ")
                    '(76)事業所（施設）名称	
                    upstr08 &= "             "
                    upstr08 &= "             "
                    '(118)事業計画単位（圏域名）	
                    upstr08 &= "        "
                    'Ⅶ項目
                    '16(138)（介護予防）通所介護費	
                    upstr08 &= "0000000000000"
                    '16(151)	
                    upstr08 &= "0000000000000"
                    '17(164)（介護予防）通所介護費（職員配置等加算有）	
                    upstr08 &= "0000000000000"
                    '17(177)	
                    upstr08 &= "0000000000000"
                    '18(190)（介護予防）短期入所生活介護費	
                    upstr08 &= "0000000000000"
                    '18(203)	
                    upstr08 &= "0000000000000"
                    '19(216)（介護予防）認知症対応型通所介護費	
                    upstr08 &= "0000000000000"
                    '19(229)	
                    upstr08 &= "0000000000000"
                    '20(242)	
                    upstr08 &= "0000000000000"
                    '20(255)	
                    upstr08 &= "0000000000000"
                    '21(268)	
                    upstr08 &= "0000000000000"
                    '21(281)	
                    upstr08 &= "0000000000000"
                    '22(294)	
                    upstr08 &= "0000000000000"
                    '22(307)	
                    upstr08 &= "0000000000000"
                    '23(320)	
                    upstr08 &= "0000000000000"

                    ' keys2 is the constant "5W0" in all four methods, so within a batch records
                    ' are told apart by year, codes and keys5.
                    keys1(DCNT) = YYYY.ToString("yyyy")
                    keys2(DCNT) = "5W0"
                    keys3(DCNT) = Int32.Parse(dr08("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Int32.Parse(dr08("tb1_HCD")).ToString("000")
                    keys5(DCNT) = "08"
                    ary(DCNT) = upstr08

                Loop
            End If
        Catch ex As Exception
            Throw New Exception("FDNWOS08 " & ex.Message, ex)
        Finally
            If dr08 IsNot Nothing Then dr08.Dispose()
        End Try

        FDNWOS08 = True

    End Function

    ''' <summary>
    ''' Record 09 variant: identical query and header with record number 09, and fifteen zero item
    ''' slots.
    ''' </summary>
    Public Function FDNWOS09(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim dr09 As OdbcDataReader = Nothing
        Dim str09 As String = ""
        Dim upstr09 As String = ""

        str09 = "select "
        str09 &= " tb1.NENDO as tb1_NENDO"
        str09 &= ",tb1.TCD as tb1_TCD"
        str09 &= ",tb1.HCD as tb1_HCD"
        str09 &= " from 入所老人年 as tb1 "

        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' The filters match the other three methods exactly, so with the same arguments and
            ' unchanged data each record type is produced for the same set of rows.
            str09 &= " WHERE tb1.NENDO BETWEEN '" & Replace(g開始年度, "'", "''") & "' AND '" & Replace(g終了年度, "'", "''") & "' AND EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD=tb1.HCD) AND (tb1.HCD<>901 AND tb1.HCD<>902 AND tb1.HCD<>903 AND tb1.HCD<>904 AND tb1.HCD<>905 AND tb1.HCD<>906 AND tb1.HCD<>907 AND tb1.HCD<>908 AND tb1.HCD<>909 AND tb1.HCD<>910 AND tb1.HCD<>911 AND tb1.HCD<>912 AND tb1.HCD<>913 AND tb1.HCD<>914)"
        Else
            str09 &= " WHERE tb1.NENDO BETWEEN '" & Replace(g開始年度, "'", "''") & "' AND '" & Replace(g終了年度, "'", "''") & "' AND EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD=tb1.HCD) AND tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " AND (tb1.HCD<>901 AND tb1.HCD<>902 AND tb1.HCD<>903 AND tb1.HCD<>904 AND tb1.HCD<>905 AND tb1.HCD<>906 AND tb1.HCD<>907 AND tb1.HCD<>908 AND tb1.HCD<>909 AND tb1.HCD<>910 AND tb1.HCD<>911 AND tb1.HCD<>912 AND tb1.HCD<>913 AND tb1.HCD<>914) "
        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            str09 &= " AND tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        FDNWOS09 = False

        Try
            dr09 = db.ExecuteSql2(str09, -1)

            If dr09.HasRows() Then
                Do While dr09.Read()

                    Dim YYYY As Date = dr09("tb1_NENDO")

                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' Apart from record number 09 and possibly the date slot, the text assembled
                    ' below matches what FDNWOS08 produces for the same row.
                    upstr09 = ""
                    '1(1)
                    upstr09 &= GetWarekiYM(Date.Parse(dr09("tb1_NENDO"))).Substring(5, 2)
                    '(4)西暦年月
                    upstr09 &= "0000"
                    '(7)都道府県
                    upstr09 &= Int32.Parse(dr09("tb1_TCD")).ToString("00")
                    '(9)保険者番号
                    upstr09 &= Int32.Parse(dr09("tb1_HCD")).ToString("000")
                    '(12)様式番号
                    upstr09 &= "W "
                    'Ⅶ-1(詳細Ⅶ-1.資料番号)
                    upstr09 &= "09"
                    'Ⅶ-1(詳細Ⅶ-2.版数)
                    upstr09 &= "2"
                    '(41)フロッピー作成日	
                    upstr09 &= Date.Today.ToString("yyMMdd")
                    '(47)事業所（施設）番号	
                    upstr09 &= "0000"
                    '(51)事業計画単位（市町村名）	
                    upstr09 &= If(dr09("tb1_HCD") >= "001" And dr09("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & dr09("tb1_TCD") & " AND " & "HCD" & "=" & dr09("tb1_HCD")), " ")
                    '(76)事業所（施設）名称	
                    upstr09 &= "             "
                    upstr09 &= "             "
                    '(118)事業計画単位（圏域名）	
                    upstr09 &= "        "
                    'Ⅶ項目
                    '23(138)	
                    upstr09 &= "0000000000000"
                    '23(151)	
                    upstr09 &= "0000000000000"
                    '24(164)	
                    upstr09 &= "0000000000000"
                    '24(177)	
                    upstr09 &= "0000000000000"
                    '25(190)	
                    upstr09 &= "0000000000000"
                    '25(203)	
                    upstr09 &= "0000000000000"
                    '26(216)	
                    upstr09 &= "0000000000000"
                    '26(229)	
                    upstr09 &= "0000000000000"
                    '27(242)	
                    upstr09 &= "0000000000000"
                    '27(255)	
                    upstr09 &= "0000000000000"
                    '28(268)	
                    upstr09 &= "0000000000000"
                    '28(281)	
                    upstr09 &= "0000000000000"
                    '29(294)	
                    upstr09 &= "0000000000000"
                    '29(307)	
                    upstr09 &= "0000000000000"
                    '30(320)	
                    upstr09 &= "0000000000000"

                    keys1(DCNT) = YYYY.ToString("yyyy")
                    keys2(DCNT) = "5W0"
                    keys3(DCNT) = Int32.Parse(dr09("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Int32.Parse(dr09("tb1_HCD")).ToString("000")
                    keys5(DCNT) = "09"
                    ary(DCNT) = upstr09

                Loop
            End If
        Catch ex As Exception
            ' A reader, Refer or parse failure inside the loop leaves rows already added in ary
            ' and the keys arrays, with DCNT still counting them.
            Throw New Exception("FDNWOS09 " & ex.Message, ex)
        Finally
            If dr09 IsNot Nothing Then dr09.Dispose()
        End Try

        ' True therefore means the query ran and every returned row was appended.
        FDNWOS09 = True

    End Function
End Class
End Namespace
