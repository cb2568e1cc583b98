' Builds fixed-width records for table 08 from the NENA0 table and appends them to arrays shared
' across the partial class. DNAOS08 first assembles one SQL query filtered by year range and
' prefecture, and optionally by one insurer. It then reads each row, builds one record string into
' ary and its key parts into keys1 to keys5. The counter DCNT and these arrays grow on every call,
' so records from earlier calls stay in place.
Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    Function DNAOS08(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim rs As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim fld As String = ""
        ' Doubling single quotes lets the year text sit inside the quoted SQL literals; Nothing
        ' becomes an empty string.
        Dim 開始年度 As String = If(g開始年度, "").Replace("'", "''")
        Dim 終了年度 As String = If(g終了年度, "").Replace("'", "''")
        ' Parsing normalises the number, so "07" is placed in the SQL as 7; non-numeric or Nothing
        ' input throws here, before any query runs.
        Dim ﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String = Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString
        Dim ﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String = ""
        ' An empty insurer number leaves this empty and selects the all-insurers query below.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <> "" Then ﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString

        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.N0A110 as tb1_N0A110"
        sql &= ",tb1.N0A111 as tb1_N0A111"
        sql &= ",tb1.N0A112 as tb1_N0A112"
        sql &= ",tb1.N0A113 as tb1_N0A113"
        sql &= ",tb1.N0A114 as tb1_N0A114"
        sql &= ",tb1.N0A120 as tb1_N0A120"
        sql &= ",tb1.TUKI As tb1_TUKI"
        sql &= " from NENA0 as tb1 "
        ' Without an insurer, every HCD of the prefecture is taken that exists in 保険者マスタ, has
        ' N_FPD = 1 in 報告マスタ and is not 901 to 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql &= " where " &
                    " tb1.NENDO between '" & 開始年度 & "' and '" & 終了年度 & "'" &
                    "   and" &
                    "   tb1.TCD=" & ﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " and" &
                    "   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                    " and" &
                    "   (select N_FPD from 報告マスタ where TCD=tb1.TCD  " &
                    " and " &
                    "  HCD=tb1.HCD)=1" &
                    " and " &
                    " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904'" &
                    " and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908'" &
                    " and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912'" &
                    " and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Same filters as above, narrowed to the one given HCD.
            sql &= " where " &
                    " tb1.NENDO between '" & 開始年度 & "' and '" & 終了年度 & "'" &
                    "   and" &
                    "   tb1.TCD=" & ﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & "" &
                    "   and" &
                    "   tb1.HCD=" & ﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " and" &
                    "   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                    " and" &
                    "   (select N_FPD from 報告マスタ where TCD=tb1.TCD  " &
                    " and " &
                    "  HCD=tb1.HCD)=1" &
                    " and " &
                    " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904'" &
                    " and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908'" &
                    " and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912'" &
                    " and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        ' The method returns True whenever no exception escapes; every error is rethrown below, so
        ' there is no False path.
        Dim ﾉﾝ As Boolean = False
        Try
            rs = db.ExecuteSql2(sql, -1)
            If rs.HasRows Then
                Do While rs.Read
                    ' A default Date marks a null TUKI; the key step near the end tests for it
                    ' with td = Nothing.
                    Dim td As Date = New Date
                    If IsDBNull(rs("tb1_TUKI")) = False Then td = rs("tb1_TUKI")
                    Dim taisyo_dt As Date = rs("tb1_NENDO")
                    ' When the insurer has an OLDHCD other than "0", w takes that old code in
                    ' place of HCD, e.g. HCD 5 with OLDHCD "12" gives "012" in the record and in
                    ' keys4.
                    Dim hdm As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & rs("tb1_TCD") & " and " & "HCD=" & rs("tb1_HCD"))
                    If hdm = "0" Then hdm = ""
                    Dim w As String = IIf(hdm <> "", hdm, rs("tb1_HCD"))
                    ' DCNT is raised before resizing, so entries sit at index 1 to DCNT. ReDim
                    ' Preserve grows every array by one slot and keeps earlier entries. keys0 is
                    ' resized but not filled in this method.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT) '単独区分用
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    ' Fields are appended in record order with fixed widths, so changing any width
                    ' or order shifts every later field.
                    fld = ""
                    'レコード区分
                    fld &= GetWareki(rs("tb1_NENDO")).Substring(5, 2)
                    '図表番号
                    fld &= "0000"
                    '都道府県番号
                    fld &= Integer.Parse(rs("tb1_TCD")).ToString("00").ToString
                    '福祉保健所等
                    fld &= Integer.Parse(w).ToString("000").ToString
                    '報告様式枝番
                    fld &= "A "
                    '表番号
                    fld &= "08"
                    '単位コード
                    fld &= "2"
                    '報告時点
                    fld &= Date.Today.ToString("yyMMdd").ToString
                    '予備
                    fld &= "0000"
                    '過不足区分
                    fld &= IIf((rs("tb1_HCD") = 0 Or rs("tb1_HCD") = 888 Or rs("tb1_HCD") = 999), "0", CDbl(Refer("保険者マスタ", "DIV", "TCD=" & rs("tb1_TCD") & " And " & "HCD" & "=" & rs("tb1_HCD")) + 0).ToString("0").ToString)
                    '年間支給額内訳denmae
                    fld &= "             "
                    '年間支給額内訳koramae
                    fld &= "             "
                    '予備
                    fld &= "        "
                    '生活保護費(決算)
                    fld &= "0000000000000"
                    '生活保護費(支弁)
                    fld &= "0000000000000"
                    '生活保護費(国庫負担)
                    fld &= "0000000000000"
                    '生活保護費(国庫負担対象)
                    fld &= "0000000000000"
                    '構成項目番号：07  作成済み
                    fld &= If(taisyo_dt.ToString("yyyyMMdd") <= "20010101", IIf(rs("tb1_N0A110") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0A110"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0A110"))).ToString("000000000000")), "0000000000000")
                    '構成項目番号：08   作成済み
                    fld &= If(taisyo_dt.ToString("yyyyMMdd") <= "20010101", IIf(rs("tb1_N0A111") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0A111"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0A111"))).ToString("000000000000")), "0000000000000")
                    '構成項目番号：09  作成済み
                    fld &= If(taisyo_dt.ToString("yyyyMMdd") <= "20010101", IIf(rs("tb1_N0A112") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0A112"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0A112"))).ToString("000000000000")), "0000000000000")
                    '構成項目番号：10  作成済み
                    fld &= IIf(rs("tb1_N0A113") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0A113"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0A113"))).ToString("000000000000"))
                    '構成項目番号：11   作成済み
                    fld &= IIf(rs("tb1_N0A114") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0A114"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0A114"))).ToString("000000000000"))
                    '構成項目番号：12
                    fld &= "0000000000000"
                    '構成項目番号：13
                    fld &= "0000000000000"
                    '構成項目番号：14
                    fld &= "0000000000000"
                    '構成項目番号：15
                    fld &= "0000000000000"
                    ' Signed amounts are written as 13 characters: "0" or "-" and then the
                    ' absolute value in 12 digits, e.g. -1234 gives "-000000001234" and 500 gives
                    ' "0000000000500".
                    fld &= "0000000000000"
                    '構成項目番号：16 作成済み
                    fld &= If(taisyo_dt.ToString("yyyyMMdd") >= "20020101", IIf(rs("tb1_N0A120") >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_N0A120"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(rs("tb1_N0A120"))).ToString("000000000000")), "0000000000000")
                    'タイムスタンプ用キーナンバー 1
                    If td = Nothing Then
                        ' The year key comes from TUKI when present, otherwise from NENDO.
                        keys1(DCNT) = taisyo_dt.ToString("yyyy")
                    Else
                        keys1(DCNT) = td.ToString("yyyy")
                    End If
                    'タイムスタンプ用キーナンバー 2
                    keys2(DCNT) = IIf(rs("tb1_HCD") = 0, "111", IIf(rs("tb1_HCD") = 999, "112", IIf(rs("tb1_HCD") = 888, "113", "211")))
                    ' keys3 and keys4 use the same padding as the prefecture and office fields of
                    ' the record, e.g. TCD 7 gives "07".
                    keys3(DCNT) = Integer.Parse(rs("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(w).ToString("000").ToString
                    ' "08" matches the table number written into the record.
                    keys5(DCNT) = "08"
                    ary(DCNT) = fld
                Loop
            End If
        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("DNAOS08 " & ex.Message, ex)
        Finally
            ' The reader is released on both the normal and the failing path.
            If rs IsNot Nothing Then rs.Dispose()

        End Try
        ﾉﾝ = True
        ' At this point, the rows found have been added to ary and the key arrays. With no
        ' matching rows, the arrays are unchanged.
        Return ﾉﾝ
    End Function

End Class
End Namespace
