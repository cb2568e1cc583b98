' Builds fixed-width text records from monthly rows of GETUE0 for one prefecture code and a month
' range, optionally narrowed to one insurer code. DGEOS02_A assembles and runs the query, then for
' each row appends one record string to ary and matching sort keys to keys1 through keys5, all at
' the shared index DCNT. DGEOS02_ANumericCode checks the codes that are spliced into the SQL
' without quotes, while the month bounds are quoted with doubled single quotes. The shared arrays
' and counter persist across calls, so each call appends after rows already collected.
Imports System.Data.SqlClient

Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Returns True once all matching rows are appended; a failure while querying or building
    ''' records is rethrown wrapped with the method name, so callers see either True or an
    ''' exception, never False. A prefecture or insurer code that is not all digits throws
    ''' ArgumentException unwrapped, before any query runs.
    ''' </summary>
    Function DGEOS02_A(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim Reader As System.Data.Odbc.OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim str出力データ As String = ""

        ' Column aliases get a tb1_ prefix for the reader lookups below; G0E016 to G0E030 are the
        ' fifteen amounts written, in this order, into each record.
        sql = "select "
        sql = sql & " tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TUKI as tb1_TUKI"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.G0E016 as tb1_G0E016"
        sql = sql & ",tb1.G0E017 as tb1_G0E017"
        sql = sql & ",tb1.G0E018 as tb1_G0E018"
        sql = sql & ",tb1.G0E019 as tb1_G0E019"
        sql = sql & ",tb1.G0E020 as tb1_G0E020"
        sql = sql & ",tb1.G0E021 as tb1_G0E021"
        sql = sql & ",tb1.G0E022 as tb1_G0E022"
        sql = sql & ",tb1.G0E023 as tb1_G0E023"
        sql = sql & ",tb1.G0E024 as tb1_G0E024"
        sql = sql & ",tb1.G0E025 as tb1_G0E025"
        sql = sql & ",tb1.G0E026 as tb1_G0E026"
        sql = sql & ",tb1.G0E027 as tb1_G0E027"
        sql = sql & ",tb1.G0E028 as tb1_G0E028"
        sql = sql & ",tb1.G0E029 as tb1_G0E029"
        sql = sql & ",tb1.G0E030 as tb1_G0E030"
        sql = sql & " from GETUE0 as tb1 "

        ' An empty insurer code selects every insurer of the prefecture; otherwise the same filter
        ' gains an HCD match. Both branches keep only rows that have a 保険者マスタ entry for the same
        ' TCD and HCD, whose 報告マスタ G_FPD equals 1, and whose HCD is not one of the literal codes
        ' 901 through 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql = sql & " where " _
            & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " _
            & "  and " _
            & "  tb1.TCD=" & DGEOS02_ANumericCode(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " and " _
            & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
            & " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD " _
            & "  and   HCD=tb1.HCD)=1 and " _
            & " (tb1.HCD<>'901' and " _
            & "tb1.HCD<>'902' and " _
            & "tb1.HCD<>'903' and " _
            & "tb1.HCD<>'904' and " _
            & "tb1.HCD<>'905' and " _
            & "tb1.HCD<>'906' and " _
            & "tb1.HCD<>'907' and " _
            & "tb1.HCD<>'908' and " _
            & "tb1.HCD<>'909' and " _
            & "tb1.HCD<>'910' and " _
            & "tb1.HCD<>'911' and " _
            & "tb1.HCD<>'912' and " _
            & "tb1.HCD<>'913' and " _
            & "tb1.HCD<>'914')"
        Else

            ' The insurer code is concatenated without quotes, so it also passes through the
            ' digits-only check.
            sql = sql & " where " _
            & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " _
            & "  and " _
            & "  tb1.TCD=" & DGEOS02_ANumericCode(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & "   and " _
            & "  tb1.HCD=" & DGEOS02_ANumericCode(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and " _
            & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
            & " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD " _
            & "  and   HCD=tb1.HCD)=1 and " _
            & " (tb1.HCD<>'901' and " _
            & "tb1.HCD<>'902' and " _
            & "tb1.HCD<>'903' and " _
            & "tb1.HCD<>'904' and " _
            & "tb1.HCD<>'905' and " _
            & "tb1.HCD<>'906' and " _
            & "tb1.HCD<>'907' and " _
            & "tb1.HCD<>'908' and " _
            & "tb1.HCD<>'909' and " _
            & "tb1.HCD<>'910' and " _
            & "tb1.HCD<>'911' and " _
            & "tb1.HCD<>'912' and " _
            & "tb1.HCD<>'913' and " _
            & "tb1.HCD<>'914') "
        End If
        DGEOS02_A = False
        Try
            '国保履歴を抽出
            Reader = db.ExecuteSql2(sql)
            ' With no rows nothing is appended and the method still returns True.
            If Reader.HasRows = True Then
                Do While Reader.Read = True
                    Dim nen As Date = Reader("tb1_TUKI")
                    Dim nendo As Date = Reader("tb1_NENDO")
                    ' The insurer master's OLDHCD for this TCD and HCD takes precedence as the
                    ' insurer number in the record and keys; a result of "0" counts as absent, so
                    ' HCD is used instead.
                    Dim ﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & Reader("tb1_TCD") & " and " & "HCD=" & Reader("tb1_HCD"))
                    If ﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "0" Then ﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = ""
                    ' For example, OLDHCD "0" with HCD 5 gives 5, formatted below as "005"; this
                    ' value must parse as an integer or the row fails.
                    Dim strﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String = IIf(ﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <> "", ﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, Reader("tb1_HCD"))
                    ' DCNT is advanced before the arrays are resized, so the new row lives at
                    ' index DCNT in all seven arrays and record and keys stay aligned by index;
                    ' keys0 is resized to keep the same length but is not filled here.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    ' The record starts with two characters of GetWareki(NENDO) from index 5, four
                    ' of GetWarekiYM(TUKI) from index 5, TCD as two digits, the insurer number as
                    ' three digits, then the constants "E ", "02" and "1", today's date as yyMMdd,
                    ' and the TUKI characters again.
                    str出力データ = ""
                    str出力データ = str出力データ & GetWareki(Reader("tb1_NENDO")).Substring(5, 2)
                    str出力データ = str出力データ & GetWarekiYM(Reader("tb1_TUKI")).Substring(5, 4)
                    str出力データ = str出力データ & Integer.Parse(Reader("tb1_TCD")).ToString("00").ToString
                    str出力データ = str出力データ & Integer.Parse(strﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString("000").ToString
                    str出力データ = str出力データ + "E "
                    str出力データ = str出力データ + "02"
                    str出力データ = str出力データ + "1"
                    str出力データ = str出力データ + Date.Today.ToString("yyMMdd").ToString
                    str出力データ = str出力データ + GetWarekiYM(Reader("tb1_TUKI")).Substring(5, 4)
                    ' HCD is compared as text, so only codes between "001" and "887" in string
                    ' order get the master's DIV; any other code gets a single space.
                    str出力データ = str出力データ & IIf(Reader("tb1_HCD") >= "001" _
                                                                And Reader("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & Reader("tb1_TCD") & " and " & "HCD" & "=" & Reader("tb1_HCD")), " ")
                    ' Three blank fillers of 13, 13 and 8 spaces follow, then fifteen 13-character
                    ' amount fields. Each amount is a sign character, "0" for zero or positive and
                    ' "-" for negative, plus the absolute value padded to 12 digits, so -1234
                    ' becomes "-000000001234". G0E016 and G0E020 are always written; G0E017 to
                    ' G0E019 and G0E021 to G0E026 become all zeros when TUKI is on or after
                    ' 20021001, and G0E027 to G0E030 likewise when NENDO is on or after 20080101,
                    ' comparing yyyyMMdd strings whose text order matches date order.
                    str出力データ = str出力データ & "             "
                    str出力データ = str出力データ & "             "
                    '文字数7+1スペース
                    str出力データ = str出力データ & "        "
                    '出来高 療養の給付
                    str出力データ = str出力データ & IIf(Reader("tb1_G0E016") >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_G0E016"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(Reader("tb1_G0E016"))).ToString("000000000000").ToString)
                    '出来高 家族療養費
                    str出力データ = str出力データ & If(nen.ToString("yyyyMMdd").ToString >= "20021001", "0000000000000", IIf(Reader("tb1_G0E017") >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_G0E017"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(Reader("tb1_G0E017"))).ToString("000000000000").ToString))
                    '出来高 入院時食事療養・生活療養
                    str出力データ = str出力データ & If(nen.ToString("yyyyMMdd").ToString >= "20021001", "0000000000000", IIf(Reader("tb1_G0E018") >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_G0E018"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(Reader("tb1_G0E018"))).ToString("000000000000").ToString))
                    '出来高 保険外併用療費
                    str出力データ = str出力データ & If(nen.ToString("yyyyMMdd").ToString >= "20021001", "0000000000000", IIf(Reader("tb1_G0E019") >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_G0E019"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(Reader("tb1_G0E019"))).ToString("000000000000").ToString))
                    '出来高 療養費
                    str出力データ = str出力データ & IIf(Reader("tb1_G0E020") >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_G0E020"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(Reader("tb1_G0E020"))).ToString("000000000000").ToString)
                    '出来高 移送費
                    str出力データ = str出力データ & If(nen.ToString("yyyyMMdd").ToString >= "20021001", "0000000000000", IIf(Reader("tb1_G0E021") >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_G0E021"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(Reader("tb1_G0E021"))).ToString("000000000000").ToString))
                    '出来高 高額療養費
                    str出力データ = str出力データ & If(nen.ToString("yyyyMMdd").ToString >= "20021001", "0000000000000", IIf(Reader("tb1_G0E022") >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_G0E022"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(Reader("tb1_G0E022"))).ToString("000000000000").ToString))
                    '出来高 高額介護合算療養費
                    str出力データ = str出力データ & If(nen.ToString("yyyyMMdd").ToString >= "20021001", "0000000000000", IIf(Reader("tb1_G0E023") >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_G0E023"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(Reader("tb1_G0E023"))).ToString("000000000000").ToString))
                    '出来高 出産育児一時金
                    str出力データ = str出力データ & If(nen.ToString("yyyyMMdd").ToString >= "20021001", "0000000000000", IIf(Reader("tb1_G0E024") >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_G0E024"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(Reader("tb1_G0E024"))).ToString("000000000000").ToString))
                    '出来高 出産費
                    str出力データ = str出力データ & If(nen.ToString("yyyyMMdd").ToString >= "20021001", "0000000000000", IIf(Reader("tb1_G0E025") >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_G0E025"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(Reader("tb1_G0E025"))).ToString("000000000000").ToString))
                    '出来高 埋葬費
                    str出力データ = str出力データ & If(nen.ToString("yyyyMMdd").ToString >= "20021001", "0000000000000", IIf(Reader("tb1_G0E026") >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_G0E026"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(Reader("tb1_G0E026"))).ToString("000000000000").ToString))
                    '出来高 埋葬料等
                    str出力データ = str出力データ & If(nendo.ToString("yyyyMMdd") >= "20080101", "0000000000000", IIf(Reader("tb1_G0E027") >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_G0E027"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(Reader("tb1_G0E027"))).ToString("000000000000").ToString))
                    '出来高 葬祭費等
                    str出力データ = str出力データ & If(nendo.ToString("yyyyMMdd") >= "20080101", "0000000000000", IIf(Reader("tb1_G0E028") >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_G0E028"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(Reader("tb1_G0E028"))).ToString("000000000000").ToString))
                    '出来高 療養費（海外療養費）
                    str出力データ = str出力データ & If(nendo.ToString("yyyyMMdd") >= "20080101", "0000000000000", IIf(Reader("tb1_G0E029") >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_G0E029"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(Reader("tb1_G0E029"))).ToString("000000000000").ToString))
                    '出来高 療養費（現金給付）
                    str出力データ = str出力データ & If(nendo.ToString("yyyyMMdd") >= "20080101", "0000000000000", IIf(Reader("tb1_G0E030") >= 0, "0" & Math.Abs(Decimal.Parse(Reader("tb1_G0E030"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(Reader("tb1_G0E030"))).ToString("000000000000").ToString))


                    If IsDBNull(nen) Then
                        keys1(DCNT) = nendo.ToString("yyyy")
                    Else
                        ' keys1 holds the calendar year of TUKI as four digits.
                        keys1(DCNT) = nen.ToString("yyyy")
                    End If
                    ' The key prefix is "1" when TUKI falls in April or May and its year differs
                    ' from the year of NENDO, otherwise "2"; the suffix is E1 for HCD 0, E2 for
                    ' 999, E3 for 888 and E4 for any other code. For example, TUKI 2005-04 with
                    ' NENDO 2004 and HCD 888 gives "1E3", while TUKI 2005-06 with HCD 12 gives
                    ' "2E4".
                    keys2(DCNT) = IIf((nen.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or _
                                       nen.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And _
                                       nendo.ToString("yyyyMMdd").ToString.Substring(0, 4) <> nen.ToString("yyyyMMdd").ToString.Substring(0, 4), _
                                       IIf(Reader("tb1_HCD") = 0, "1E1", _
                                          IIf(Reader("tb1_HCD") = 999, "1E2", _
                                          IIf(Reader("tb1_HCD") = 888, "1E3", "1E4"))), _
                                       IIf(Reader("tb1_HCD") = 0, "2E1", _
                                          IIf(Reader("tb1_HCD") = 999, "2E2", _
                                          IIf(Reader("tb1_HCD") = 888, "2E3", "2E4"))))
                    ' keys3 and keys4 repeat the TCD and insurer number formatted exactly as in
                    ' the record, e.g. TCD 1 becomes "01".
                    keys3(DCNT) = Integer.Parse(Reader("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(strﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString("000").ToString
                    keys5(DCNT) = "02"
                    ary(DCNT) = str出力データ
                Loop
            End If
        Catch ex As Exception
            ' The caught exception is kept as the inner exception, and the message is prefixed
            ' with the method name.
            Throw New Exception("DGEOS02_A " & ex.Message, ex)
        Finally
            ' The reader is disposed on success and on failure alike.
            If Reader IsNot Nothing Then Reader.Dispose()
        End Try
        DGEOS02_A = True
    End Function

    ''' <summary>
    ''' Returns the input unchanged if it is a non-empty string of ASCII digits 0 to 9, and throws
    ''' ArgumentException otherwise: "13" passes, while "", "1a", " 13" and full-width digits all
    ''' throw. Because only digits pass, the value can be placed in the SQL without quotes.
    ''' </summary>
    Private Shared Function DGEOS02_ANumericCode(ByVal value As String) As String
        If String.IsNullOrEmpty(value) Then
            Throw New ArgumentException("数値コードが指定されていません。")
        End If
        For Each c As Char In value
            If c < "0"c OrElse c > "9"c Then
                Throw New ArgumentException("数値コードが不正です。")
            End If
        Next
        Return value
    End Function
End Class
End Namespace
