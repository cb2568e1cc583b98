' Builds fixed-width B3 records with pattern 04 from NENB3 rows for a range of years and one
' prefecture code, optionally narrowed to one HCD. Each record and its sort keys are appended to
' the class-level arrays ary and keys1 to keys5. The SQL keeps only rows whose TCD/HCD pair exists
' in 保険者マスタ and whose 報告マスタ N_FPD is 1, and it drops HCD 901 through 914. For each row the method
' reads OLDHCD and DIV from 保険者マスタ through Refer, then appends fourteen signed value fields. DCNT
' is shared state: every call grows the arrays from its current value, so entries from earlier
' calls stay in place.
Imports System.Data.SqlClient
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Returns True once every matching row has been appended; any failure is rethrown instead, so
    ''' False never reaches the caller.
    ''' </summary>
    Public Function DNB3OS04(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim rs As OdbcDataReader = Nothing
        Dim SqlStr As String = ""
        Dim str As String = ""

        SqlStr = "select "
        SqlStr = SqlStr & " tb1.NENDO as tb1_NENDO"
        SqlStr = SqlStr & ",tb1.TCD as tb1_TCD"
        SqlStr = SqlStr & ",tb1.HCD as tb1_HCD"
        SqlStr = SqlStr & ",tb1.N0Q046 as tb1_N0Q046"
        SqlStr = SqlStr & ",tb1.N0Q047 as tb1_N0Q047"
        SqlStr = SqlStr & ",tb1.N0Q048 as tb1_N0Q048"
        SqlStr = SqlStr & ",tb1.N0Q049 as tb1_N0Q049"
        SqlStr = SqlStr & ",tb1.N0Q050 as tb1_N0Q050"
        SqlStr = SqlStr & ",tb1.N0Q051 as tb1_N0Q051"
        SqlStr = SqlStr & ",tb1.N0Q052 as tb1_N0Q052"
        SqlStr = SqlStr & ",tb1.N0Q053 as tb1_N0Q053"
        SqlStr = SqlStr & ",tb1.N0Q054 as tb1_N0Q054"
        SqlStr = SqlStr & ",tb1.N0Q055 as tb1_N0Q055"
        SqlStr = SqlStr & ",tb1.N0Q056 as tb1_N0Q056"
        SqlStr = SqlStr & ",tb1.N0Q057 as tb1_N0Q057"
        SqlStr = SqlStr & ",tb1.N0Q058 as tb1_N0Q058"
        SqlStr = SqlStr & ",tb1.N0Q059 as tb1_N0Q059"
        SqlStr = SqlStr & ",tb1.TUKI As tb1_TUKI"
        SqlStr = SqlStr & " from NENB3 as tb1 "
        ' An empty HCD argument selects every HCD of the prefecture. Quotes in the year strings
        ' are doubled for the SQL literal. TCD and HCD go through Val, so "13" becomes 13 and
        ' non-numeric text becomes 0.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SqlStr = SqlStr & " where " &
                             " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" &
                             "   and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString &
                             " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                             " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                             " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            SqlStr = SqlStr & " where " &
                             " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'" &
                             "   and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString &
                             "   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString &
                             " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                             " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                             " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        Dim d_nendo As Date
        Dim d_tuki As Date
        Dim w_hcd_s As String
        Dim w_hcd_u As String
        Dim w_div As String = ""

        ' This False is only ever replaced by True at the end; errors leave through the Throw in
        ' Catch.
        DNB3OS04 = False
        Try
            rs = db.ExecuteSql2(SqlStr, -1)
            ' With no rows, the arrays and DCNT are left unchanged and the method still returns
            ' True.
            If rs.HasRows Then
                While rs.Read()
                    ' New Date(0) equals CDate("0:00:00"), so a null TUKI is recognised by the
                    ' check when the year key is chosen.
                    d_tuki = New Date(0)
                    ' TUKI and NENDO are read from each row, so the key year and the 2002/2022 cutoffs
                    ' below use that row's own dates.
                    If Not IsDBNull(rs("tb1_TUKI")) Then d_tuki = rs("tb1_TUKI")
                    d_nendo = rs("tb1_NENDO")
                    ' An OLDHCD of "0" counts as no old code. For example, HCD 123 with OLDHCD 45
                    ' gives w_hcd_s "45", which is written as "045" in both the record and keys4.
                    w_hcd_u = Refer("保険者マスタ", "OLDHCD", "TCD=" & rs("tb1_TCD") & " and " & "HCD=" & rs("tb1_HCD"))
                    If w_hcd_u = "0" Then w_hcd_u = ""
                    w_hcd_s = CStr(IIf(w_hcd_u <> "", w_hcd_u, rs("tb1_HCD")))
                    ' DCNT is incremented before use, so each row lands at the new last index of
                    ' every array.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    str = ""
                    ' The record starts with characters 5 and 6 of GetWareki for NENDO, then fixed
                    ' filler and the codes. TCD 7 becomes "07", and the header layout must stay in
                    ' this exact order.
                    str = str & GetWareki(CStr(rs("tb1_NENDO"))).Substring(5, 2)
                    str = str & "0000"     'FPDIN-1(枝番)
                    str = str & Integer.Parse(CStr(rs("tb1_TCD"))).ToString("00").ToString
                    str = str & Integer.Parse(w_hcd_s).ToString("000").ToString
                    str = str & "B3"       'レコード種別
                    str = str & "04"       '帳票パターン
                    str = str & "2"       '項目パターン
                    ' Today's date is embedded, so the same data yields different records on
                    ' different days.
                    str = str & Date.Today.ToString("yyMMdd").ToString  'FPDIN-3(処理年月日時)
                    str = str & "0000"     'FPDIN-3(処理年月日時)
                    ' IIf evaluates both branches, so Refer runs even for HCD 0, 888 and 999,
                    ' which still get "0". DIV 3 becomes "3". A DIV of 10 or more would take two
                    ' characters and shift every later field.
                    w_div = CStr(IIf(rs("tb1_HCD") = 0 Or rs("tb1_HCD") = 888 Or rs("tb1_HCD") = 999, "0",
                                     CDbl(Refer("保険者マスタ", "DIV", "TCD=" & rs("tb1_TCD") & " And " & "HCD" & "=" & rs("tb1_HCD")) + 0.0).ToString("0").ToString))
                    str = str & w_div

                    str = str & "             "        '予備
                    str = str & "             "        '予備
                    ' The three fillers make 34 spaces. Each of the fourteen value fields after it
                    ' is 13 characters: "0" for zero or positive, "-" for negative, then the
                    ' absolute value padded to 12 digits with no decimals, so -5 becomes
                    ' "-000000000005".
                    str = str & "        "        '予備

                    'Ｃ－１左目：視力（ｋ－１）
                    str = str & CStr(IIf(rs("tb1_N0Q046") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0Q046"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0Q046"))).ToString("000000000000")))
                    'Ｃ－２右目：視力（ｋ－１）
                    str = str & CStr(IIf(rs("tb1_N0Q047") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0Q047"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0Q047"))).ToString("000000000000")))
                    'Ｃ－３左目：視力（ｋ－１）
                    str = str & CStr(IIf(rs("tb1_N0Q048") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0Q048"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0Q048"))).ToString("000000000000")))
                    'Ｃ－４右目：視力（ｋ－１）
                    str = str & CStr(IIf(rs("tb1_N0Q049") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0Q049"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0Q049"))).ToString("000000000000")))
                    'Ｄ－１－１腹囲（男）（ｋ－１）
                    str = str & CStr(IIf(rs("tb1_N0Q050") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0Q050"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0Q050"))).ToString("000000000000")))
                    'Ｄ－１－２ＢＭＩ（男）（ｋ－１）
                    str = str & CStr(IIf(rs("tb1_N0Q051") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0Q051"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0Q051"))).ToString("000000000000")))
                    'Ｄ－２－１腹囲（女）（ｋ－１）
                    str = str & CStr(IIf(rs("tb1_N0Q052") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0Q052"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0Q052"))).ToString("000000000000")))
                    'Ｄ－２－２ＢＭＩ（女）（ｋ－１）
                    str = str & CStr(IIf(rs("tb1_N0Q053") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0Q053"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0Q053"))).ToString("000000000000")))
                    'Ｄ－３視力（男）（ｋ－１）
                    str = str & CStr(IIf(rs("tb1_N0Q054") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0Q054"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0Q054"))).ToString("000000000000")))
                    'Ｄ－４視力（女）（ｋ－１）
                    str = str & CStr(IIf(rs("tb1_N0Q055") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0Q055"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0Q055"))).ToString("000000000000")))
                    'Ｄ－５身体活動（男）（ｋ－１）
                    str = str & CStr(If(d_nendo.ToString("yyyyMMdd") >= "20020101", CStr(IIf(rs("tb1_N0Q056") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0Q056"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0Q056"))).ToString("000000000000"))), "0000000000000"))
                    'Ｄ－６身体活動（女）（ｋ－１）
                    str = str & CStr(If(d_nendo.ToString("yyyyMMdd") >= "20020101", CStr(IIf(rs("tb1_N0Q057") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0Q057"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0Q057"))).ToString("000000000000"))), "0000000000000"))
                    'Ｄ－７食事（男）（ｋ－１）
                    str = str & CStr(If(d_nendo.ToString("yyyyMMdd") >= "20220101", CStr(IIf(rs("tb1_N0Q058") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0Q058"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0Q058"))).ToString("000000000000"))), "0000000000000"))
                    'Ｄ－８食事（女）（ｋ－１）
                    str = str & CStr(If(d_nendo.ToString("yyyyMMdd") >= "20220101", CStr(IIf(rs("tb1_N0Q059") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0Q059"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0Q059"))).ToString("000000000000"))), "0000000000000"))

                    ' Before this filler, D-5 and D-6 are 13 zeros when NENDO is before
                    ' 2002-01-01, and D-7 and D-8 when it is before 2022-01-01. The yyyyMMdd
                    ' strings compare like the dates, so NENDO 2021-04-01 keeps D-5 and D-6 but
                    ' zeroes D-7 and D-8.
                    str = str & "0000000000000"        '予備

                    ' The year key comes from TUKI when it is present and falls back to NENDO
                    ' otherwise. It is a plain four-digit year, unlike the era year in the record.
                    If d_tuki = CDate("0:00:00") Then
                        keys1(DCNT) = d_nendo.ToString("yyyy")
                    Else
                        keys1(DCNT) = d_tuki.ToString("yyyy")
                    End If
                    ' keys2 and keys5 are constants for every row; "04" matches the pattern code
                    ' in the record.
                    keys2(DCNT) = "223"
                    keys3(DCNT) = Integer.Parse(CStr(rs("tb1_TCD"))).ToString("00").ToString
                    ' keys3 and keys4 repeat the padded TCD and the possibly replaced HCD, so the
                    ' keys sort the same way the record header reads.
                    keys4(DCNT) = Integer.Parse(w_hcd_s).ToString("000").ToString
                    keys5(DCNT) = "04"
                    ' The record is stored at the same index as its keys, which keeps all the
                    ' arrays aligned for later use.
                    ary(DCNT) = str
                End While
            End If
        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner exception.
            Throw New Exception("DNB3OS04 " & ex.Message, ex)
        Finally
            ' The reader is disposed both after success and when an exception is rethrown.
            If rs IsNot Nothing Then rs.Dispose()
        End Try
        ' Reached only after the loop finishes, so True means every row was appended.
        DNB3OS04 = True
    End Function
End Class
End Namespace
