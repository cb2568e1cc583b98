' Turns rows of the 別表N年 table into fixed-width text records, one per row, and appends each record
' with its sort keys to the class-level arrays ary and keys1 to keys5, growing keys0 alongside
' them. FDNNOS062 and FDNNOS073 build the same query filter: a year range, the insurer present in
' 保険者マスタ, insurer codes 901 to 914 excluded, and an optional insurer and prefecture. They differ
' in record type, 06 versus 07, and in which count fields carry data. Both advance the shared
' counter DCNT, so calling one after the other stacks their records in call order instead of
' replacing earlier ones.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Builds type-06 records in which every age-count field is zero-filled, so only the header and
    ''' reference parts come from the row. The year bounds are compared as quoted text, inclusive at
    ''' both ends. Single quotes in them are doubled so they stay inside the literal.
    ''' </summary>
    Public Function FDNNOS062(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim Rs As OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim buf As String = ""

        ' Each column gets a tb1_ alias, and the loop below reads the columns by those alias
        ' names.
        SQL = "select "
        SQL &= " tb1.NENDO as tb1_NENDO"
        SQL &= ",tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"
        SQL &= ",tb1.区分 as tb1_区分"
        SQL &= " from 別表N年 as tb1 "
        ' An empty insurer argument means all insurers. Otherwise Val reads its leading number, so
        ' "012" filters tb1.HCD=12, and text with no leading digits filters HCD=0.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL &= " where " _
            & " tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' and '" & g終了年度.Replace("'", "''") & "' " _
            & "and " _
            & "  EXISTS(SELECT  HCD  FROM  保険者マスタ  WHERE  HCD  =   tb1.HCD) " _
            & "and " _
            & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            SQL &= " where " _
            & " tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' and '" & g終了年度.Replace("'", "''") & "' " _
            & "and " _
            & "  EXISTS(SELECT  HCD  FROM  保険者マスタ  WHERE  HCD  =   tb1.HCD)  " _
            & " and " _
            & "  tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString(System.Globalization.CultureInfo.InvariantCulture) _
            & " and " _
            & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        ' The prefecture filter is appended after either WHERE branch, so it always follows an
        ' existing condition. Val turns "13" into tb1.TCD=13, unquoted, unlike the quoted year
        ' bounds.
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            SQL &= " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If
        FDNNOS062 = False
        Try
            Rs = db.ExecuteSql2(SQL, -1)
            If Rs.HasRows Then
                Do Until Not (Rs.Read)
                    ' NENDO is converted to a Date here and parsed again from the field below.
                    ' Only its four-digit year is kept, as keys1.
                    Dim tyosaNEN As Date = Rs("tb1_NENDO")
                    ' DCNT is advanced before the arrays grow, so each row lands at the new DCNT
                    ' and ReDim Preserve keeps all earlier entries. If a later step for this row
                    ' throws, the slot stays allocated with no record stored and the counter stays
                    ' advanced.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    ' Record order is: two characters from index 5 of GetWarekiYM's result, then
                    ' 0000, the two-digit prefecture, and the three-digit insurer (7 becomes 007).
                    ' After those come the category code, type 06, flag 2, today as yyMMdd, and
                    ' 0000. Next is the reference part, then 13 spaces, 13 spaces, 8 spaces and
                    ' fifteen 13-digit zero fields. The reference part is Refer's DIV lookup when
                    ' HCD lies between 001 and 887, and a single space otherwise. It is not padded
                    ' here, so the record length follows what Refer returns.
                    buf = ""
                    '----------------------------------------------------------------------------------------
                    'KEY 64-1-1  (4) 作成年月
                    buf &= GetWarekiYM(Date.Parse(Rs("tb1_NENDO"))).Substring(5, 2)
                    '----------------------------------------------------------------------------------------
                    'KEY 64-1-1  (4) 調査年月
                    buf &= "0000"
                    'KEY 64-1-1  (2) 都道府県
                    buf &= Integer.Parse(Rs("tb1_TCD")).ToString("00")
                    'KEY 64-1-1  (3) 医療保険者
                    buf &= Integer.Parse(Rs("tb1_HCD")).ToString("000")
                    'KEY 64-1-1  (2) 区分
                    buf &= If(Rs("tb1_区分") = 2, "N2", If(Rs("tb1_区分") = 3, "N3", If(Rs("tb1_区分") = 4, "N4", If(Rs("tb1_区分") = 5, "N5", "N "))))
                    'KEY 64-1-1  (2) レコード種別
                    buf &= "06"
                    'KEY 64-1-1  (1) データ識別
                    buf &= "2"
                    'KEY 64-1-1  (6) 作成年月日
                    buf &= Date.Today.ToString("yyMMdd")
                    'KEY 64-1-1  (4) 区切り
                    buf &= "0000"
                    'KEY 64-1-1  (19) 参照
                    buf &= If(Rs("tb1_HCD") >= "001" And Rs("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & Rs("tb1_TCD") & " and " & "HCD" & "=" & Rs("tb1_HCD")), " ")
                    '★☆追加分★☆
                    '----------------------------------------------------------------------------------------
                    'KEY 64-1-2  (13) 91歳以上の認定者数総計
                    buf &= "             "
                    'KEY 64-1-2  (13) 介護度別の認定者数
                    buf &= "             "
                    'KEY 64-1-2  (8) 年齢階層別人数_88～90歳
                    buf &= "        "
                    'KEY 64-1-2  (13) 88歳人数
                    buf &= "0000000000000"
                    'KEY 64-1-2  (13) 89歳人数
                    buf &= "0000000000000"
                    'KEY 64-1-2  (13) 90歳人数
                    buf &= "0000000000000"
                    'KEY 64-1-2  (13) 91歳人数
                    buf &= "0000000000000"
                    'KEY 64-1-2  (13) 92歳人数
                    buf &= "0000000000000"
                    'KEY 64-1-2  (13) 93歳人数
                    buf &= "0000000000000"
                    'KEY 64-1-2  (13) 94歳人数
                    buf &= "0000000000000"
                    'KEY 64-1-2  (13) 95歳人数
                    buf &= "0000000000000"
                    'KEY 64-1-2  (13) 96歳人数
                    buf &= "0000000000000"
                    'KEY 64-1-2  (13) 97歳人数
                    buf &= "0000000000000"
                    'KEY 64-1-2  (13) 98歳人数
                    buf &= "0000000000000"
                    'KEY 64-1-2  (13) 99歳人数
                    buf &= "0000000000000"
                    'KEY 64-1-2  (13) 101歳人数
                    buf &= "0000000000000"
                    'KEY 64-1-2  (13) 102歳人数
                    buf &= "0000000000000"
                    'KEY 64-1-2  (13) 103歳人数
                    buf &= "0000000000000"
                    ' The key arrays hold year, category, prefecture, insurer and record type at
                    ' the same index as ary, so each entry describes the record stored beside it.
                    keys1(DCNT) = tyosaNEN.ToString("yyyy")
                    ' Categories 2 to 5 map to 4N2 to 4N5, and any other value, 0 included, maps
                    ' to 4N0. The record text instead uses N2 to N5 or N followed by a space,
                    ' keeping that field two characters wide.
                    keys2(DCNT) = If(Rs("tb1_区分") = 2, "4N2", If(Rs("tb1_区分") = 3, "4N3", If(Rs("tb1_区分") = 4, "4N4", If(Rs("tb1_区分") = 5, "4N5", "4N0"))))
                    keys3(DCNT) = Integer.Parse(Rs("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Integer.Parse(Rs("tb1_HCD")).ToString("000")
                    keys5(DCNT) = "06"
                    ary(DCNT) = buf
                Loop
            End If
        Catch ex As Exception
            ' The original exception is kept as InnerException and the method name is prefixed to
            ' its message, so a caller can tell which record type failed.
            Throw New Exception("FDNNOS062 " & ex.Message, ex)
        Finally
            ' Rs is still Nothing here if ExecuteSql2 threw, hence the check.
            If Rs IsNot Nothing Then Rs.Dispose()
        End Try
        ' The result is True whenever the method returns normally, even with no matching rows;
        ' failures surface only as exceptions.
        Return True
    End Function

    ''' <summary>
    ''' Builds type-07 records with the same filter and header as FDNNOS062. The fields labelled 88
    ''' to 91 take N_91A to N_94A. The fields labelled 98 to 103 take N_101A to N_105A only when the
    ''' category is 0.
    ''' </summary>
    Public Function FDNNOS073(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim Rs As OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim buf As String = ""

        SQL = "select "
        SQL &= " tb1.NENDO as tb1_NENDO"
        SQL &= ",tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"
        SQL &= ",tb1.区分 as tb1_区分"
        SQL &= ",tb1.N_91A as tb1_N_91A"
        SQL &= ",tb1.N_92A as tb1_N_92A"
        SQL &= ",tb1.N_93A as tb1_N_93A"
        SQL &= ",tb1.N_94A as tb1_N_94A"
        SQL &= ",tb1.N_101A as tb1_N_101A"
        SQL &= ",tb1.N_102A as tb1_N_102A"
        SQL &= ",tb1.N_103A as tb1_N_103A"
        SQL &= ",tb1.N_104A as tb1_N_104A"
        SQL &= ",tb1.N_105A as tb1_N_105A"
        SQL &= " from 別表N年 as tb1 "
        ' The filter is built exactly as in FDNNOS062, so for the same arguments both record types
        ' cover the same rows.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL &= " where " _
            & " tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' and '" & g終了年度.Replace("'", "''") & "' " _
            & "and " _
            & "  EXISTS(SELECT  HCD  FROM  保険者マスタ  WHERE  HCD  =   tb1.HCD) " _
            & "and " _
            & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            SQL &= " where " _
            & " tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' and '" & g終了年度.Replace("'", "''") & "' " _
            & "and " _
            & "  EXISTS(SELECT  HCD  FROM  保険者マスタ  WHERE  HCD  =   tb1.HCD)  " _
            & " and " _
            & "  tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString(System.Globalization.CultureInfo.InvariantCulture) _
            & " and " _
            & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            SQL &= " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If
        FDNNOS073 = False
        Try
            Rs = db.ExecuteSql2(SQL, -1)
            If Rs.HasRows Then
                Do Until Not (Rs.Read)
                    Dim tyosaNEN As Date = Rs("tb1_NENDO")
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    ' Each filled count field is 13 characters: a sign character, 0 for zero or
                    ' positive and - for negative, then the absolute value padded to 12 digits. So
                    ' 37 gives 0000000000037 and -5 gives -000000000005. An absolute value of
                    ' 10^12 or more yields extra digits and widens the record.
                    buf = ""
                    '----------------------------------------------------------------------------------------
                    'KEY 64-1-1  (4) 作成年月
                    buf &= GetWarekiYM(Date.Parse(Rs("tb1_NENDO"))).Substring(5, 2)
                    '----------------------------------------------------------------------------------------
                    'KEY 64-1-1  (4) 調査年月
                    buf &= "0000"
                    'KEY 64-1-1  (2) 都道府県
                    buf &= Integer.Parse(Rs("tb1_TCD")).ToString("00")
                    'KEY 64-1-1  (3) 医療保険者
                    buf &= Integer.Parse(Rs("tb1_HCD")).ToString("000")
                    'KEY 64-1-1  (2) 区分
                    buf &= If(Rs("tb1_区分") = 2, "N2", If(Rs("tb1_区分") = 3, "N3", If(Rs("tb1_区分") = 4, "N4", If(Rs("tb1_区分") = 5, "N5", "N "))))
                    'KEY 64-1-1  (2) レコード種別
                    buf &= "07"
                    'KEY 64-1-1  (1) データ識別
                    buf &= "2"
                    'KEY 64-1-1  (6) 作成年月日
                    buf &= Date.Today.ToString("yyMMdd")
                    'KEY 64-1-1  (4) 区切り
                    buf &= "0000"
                    'KEY 64-1-1  (19) 参照
                    buf &= If(Rs("tb1_HCD") >= "001" And Rs("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & Rs("tb1_TCD") & " AND " & "HCD" & "=" & Rs("tb1_HCD")), " ")
                    '★☆追加分★☆
                    '----------------------------------------------------------------------------------------
                    'KEY 64-1-2  (13) 91歳以上の認定者数総計
                    buf &= "             "
                    'KEY 64-1-2  (13) 介護度別の認定者数
                    buf &= "             "
                    'KEY 64-1-2  (8) 年齢階層別人数_88～90歳
                    buf &= "        "
                    'KEY 64-1-2  (13) 88歳人数
                    buf &= If(Rs("tb1_N_91A") >= 0, "0" & Math.Abs(Decimal.Parse(Rs("tb1_N_91A"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Rs("tb1_N_91A"))).ToString("000000000000"))
                    'KEY 64-1-2  (13) 89歳人数
                    buf &= If(Rs("tb1_N_92A") >= 0, "0" & Math.Abs(Decimal.Parse(Rs("tb1_N_92A"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Rs("tb1_N_92A"))).ToString("000000000000"))
                    'KEY 64-1-2  (13) 90歳人数
                    buf &= If(Rs("tb1_N_93A") >= 0, "0" & Math.Abs(Decimal.Parse(Rs("tb1_N_93A"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Rs("tb1_N_93A"))).ToString("000000000000"))
                    'KEY 64-1-2  (13) 91歳人数
                    buf &= If(Rs("tb1_N_94A") >= 0, "0" & Math.Abs(Decimal.Parse(Rs("tb1_N_94A"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Rs("tb1_N_94A"))).ToString("000000000000"))
                    'KEY 64-1-2  (13) 92歳人数
                    buf &= "0000000000000"
                    'KEY 64-1-2  (13) 93歳人数
                    buf &= "0000000000000"
                    'KEY 64-1-2  (13) 94歳人数
                    buf &= "0000000000000"
                    'KEY 64-1-2  (13) 95歳人数
                    buf &= "0000000000000"
                    'KEY 64-1-2  (13) 96歳人数
                    buf &= "0000000000000"
                    'KEY 64-1-2  (13) 97歳人数
                    buf &= "0000000000000"
                    'KEY 64-1-2  (13) 98歳人数
                    buf &= If(Rs("tb1_区分") <> 0, "0000000000000", If(Rs("tb1_N_101A") >= 0, "0" & Math.Abs(Decimal.Parse(Rs("tb1_N_101A"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Rs("tb1_N_101A"))).ToString("000000000000")))
                    'KEY 64-1-2  (13) 99歳人数
                    buf &= If(Rs("tb1_区分") <> 0, "0000000000000", If(Rs("tb1_N_102A") >= 0, "0" & Math.Abs(Decimal.Parse(Rs("tb1_N_102A"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Rs("tb1_N_102A"))).ToString("000000000000")))
                    'KEY 64-1-2  (13) 101歳人数
                    buf &= If(Rs("tb1_区分") <> 0, "0000000000000", If(Rs("tb1_N_103A") >= 0, "0" & Math.Abs(Decimal.Parse(Rs("tb1_N_103A"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Rs("tb1_N_103A"))).ToString("000000000000")))
                    'KEY 64-1-2  (13) 102歳人数
                    buf &= If(Rs("tb1_区分") <> 0, "0000000000000", If(Rs("tb1_N_104A") >= 0, "0" & Math.Abs(Decimal.Parse(Rs("tb1_N_104A"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Rs("tb1_N_104A"))).ToString("000000000000")))
                    'KEY 64-1-2  (13) 103歳人数
                    buf &= If(Rs("tb1_区分") <> 0, "0000000000000", If(Rs("tb1_N_105A") >= 0, "0" & Math.Abs(Decimal.Parse(Rs("tb1_N_105A"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(Rs("tb1_N_105A"))).ToString("000000000000")))
                    ' Any nonzero category zero-fills the five fields labelled 98 to 103 above.
                    ' That covers categories mapped here to 4N2 to 4N5, and also values such as 1
                    ' that map to 4N0 yet still get zeros. Only category 0 writes N_101A to
                    ' N_105A.
                    keys1(DCNT) = tyosaNEN.ToString("yyyy")
                    keys2(DCNT) = If(Rs("tb1_区分") = 2, "4N2", If(Rs("tb1_区分") = 3, "4N3", If(Rs("tb1_区分") = 4, "4N4", If(Rs("tb1_区分") = 5, "4N5", "4N0"))))
                    keys3(DCNT) = Integer.Parse(Rs("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Integer.Parse(Rs("tb1_HCD")).ToString("000")
                    ' Type 07, here and in the record text, tells these entries apart from the 06
                    ' entries FDNNOS062 puts into the same arrays.
                    keys5(DCNT) = "07"
                    ary(DCNT) = buf
                Loop
            End If
        Catch ex As Exception
            Throw New Exception("FDNNOS073 " & ex.Message, ex)
        Finally
            If Rs IsNot Nothing Then Rs.Dispose()
        End Try
        ' Reached only without an exception, so True means the query and every row conversion
        ' succeeded, whether or not any row matched.
        Return True
    End Function
End Class
End Namespace
