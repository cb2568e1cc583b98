' Reads NENF02 rows for a fiscal-year range and one prefecture code, optionally narrowed to one
' insurer, and turns each row into a fixed-width text record. Each record goes into the shared
' array ary, and its sort keys go into keys1–keys5, at the index held by the running counter DCNT.
' Because DCNT is shared, repeated calls append after whatever is already stored rather than
' overwriting it. The two helpers at the end quote or validate caller input before it is
' concatenated into the SQL text run through db.ExecuteSql2.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

#Region "出力ファイル作成"

    ''' <summary>
    ''' Returns True once every matching row has been appended; a failure while reading or
    ''' formatting is rethrown with the message prefixed by "DNFOS18 ".
    ''' </summary>
    Function DNFOS18(g開始年度 As String, g終了年度 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim dr As System.Data.Odbc.OdbcDataReader = Nothing
        Dim tb1_Nendo As DateTime   '年度
        Dim w_bdate As DateTime
        Dim s As String

        'レコード形式１－２．保険給付費諸率表　（総括表用）
        s = ""
        s = s & "select "
        s = s & " tb1.NENDO as tb1_NENDO"
        s = s & ",tb1.TCD as tb1_TCD"
        s = s & ",tb1.HCD as tb1_HCD"
        s = s & ",tb1.N0F256 as tb1_N0F256"
        s = s & ",tb1.N0F257 as tb1_N0F257"
        s = s & ",tb1.N0F258 as tb1_N0F258"
        s = s & ",tb1.N0F259 as tb1_N0F259"

        s = s & ",tb1.N0F260 as tb1_N0F260"
        s = s & ",tb1.N0F261 as tb1_N0F261"
        s = s & ",tb1.N0F262 as tb1_N0F262"
        s = s & ",tb1.N0F263 as tb1_N0F263"
        s = s & ",tb1.N0F264 as tb1_N0F264"
        s = s & ",tb1.N0F265 as tb1_N0F265"

        s = s & ",tb1.N0F266 as tb1_N0F266"
        s = s & ",tb1.N0F267 as tb1_N0F267"
        s = s & ",tb1.N0F268 as tb1_N0F268"
        s = s & ",tb1.N0F269 as tb1_N0F269"
        s = s & ",tb1.TUKI As tb1_TUKI"

        s = s & " from NENF02 as tb1 "
        ' An empty insurer number selects every insurer in the prefecture. Both branches keep only
        ' rows whose insurer exists in 保険者マスタ and has N_FPD=1 in 報告マスタ, and both exclude HCD 901
        ' through 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' This SQL is built outside the Try, so a non-numeric prefecture or insurer number
            ' raises DNFOS18SqlNumber's FormatException directly, without the "DNFOS18 " prefix.
            s = s & " where " &
                " tb1.NENDO between " & DNFOS18SqlText(g開始年度) & " and " & DNFOS18SqlText(g終了年度) & "" &
                "   and   tb1.TCD=" & DNFOS18SqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & "" &
                " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            s = s & " where " &
                " tb1.NENDO between " & DNFOS18SqlText(g開始年度) & " and " & DNFOS18SqlText(g終了年度) & "" &
                "   and   tb1.TCD=" & DNFOS18SqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & "" &
                "   and   tb1.HCD=" & DNFOS18SqlNumber(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & "" &
                " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
                " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DNFOS18 = False

        Try

            'SQL実行
            dr = db.ExecuteSql2(s, -1)
            ' With no rows, nothing is appended and DCNT keeps its value, but the function still
            ' returns True.
            If dr.HasRows = True Then
                Do While (dr.Read = True)
                    ' Resetting per row stops a null TUKI from inheriting the previous row's
                    ' month. Nothing here is DateTime.MinValue, which the later check tests for.
                    w_bdate = Nothing
                    If IsDBNull(dr("tb1_TUKI")) = False Then
                        w_bdate = dr("tb1_TUKI")
                    End If

                    tb1_Nendo = dr("tb1_NENDO")

                    Dim s_hcd As String
                    ' A result of "0" is treated as no old code, so hcd falls back to the current
                    ' HCD. For example, OLDHCD "0" with HCD 45 gives hcd "45", which is printed as
                    ' "045".
                    s_hcd = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    If s_hcd = "0" Then
                        s_hcd = ""
                    End If
                    Dim hcd As String = IIf(s_hcd <> "", s_hcd, dr("tb1_HCD"))

                    ' DCNT is incremented before resizing, so the new row lands at index DCNT and
                    ' ReDim Preserve leaves DCNT+1 slots. keys0 is resized to stay the same length
                    ' as the other arrays but is not filled here.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    s = ""
                    ' Layout: two characters from position 5 of GetWareki's result, "0000", a
                    ' 2-digit TCD, a 3-digit hcd, "F ", "18", "2", today's yyMMdd, "0000", a
                    ' one-digit DIV (forced to "0" for HCD 0, 888 or 999), 34 spaces, then
                    ' fourteen 13-character amounts. Each amount is a sign character ("0" for zero
                    ' or positive, "-" for negative) followed by 12 zero-padded digits of the
                    ' absolute value, so -1234 becomes "-000000001234".
                    s = s &
                        GetWareki(dr("tb1_NENDO")).Substring(5, 2) &
                        "0000" &
                        Int32.Parse(dr("tb1_TCD")).ToString("00").ToString &
                        Int32.Parse(hcd).ToString("000").ToString &
                        "F " &
                        "18" &
                        "2" &
                        Date.Today.ToString("yyMMdd").ToString & "0000" &
                        IIf((dr("tb1_HCD") = 0 Or dr("tb1_HCD") = 888 Or dr("tb1_HCD") = 999), "0", (Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0).ToString("0").ToString) &
                        "             " &
                        "             " &
                        "        " &
                        IIf((dr("tb1_N0F256") + 0) >= (0), "0" & (Math.Abs(Decimal.Parse(dr("tb1_N0F256") + 0))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(dr("tb1_N0F256") + 0))).ToString("000000000000")) &
                        IIf((dr("tb1_N0F257") + 0) >= (0), "0" & (Math.Abs(Decimal.Parse(dr("tb1_N0F257") + 0))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(dr("tb1_N0F257") + 0))).ToString("000000000000")) &
                        IIf((dr("tb1_N0F258") + 0) >= (0), "0" & (Math.Abs(Decimal.Parse(dr("tb1_N0F258") + 0))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(dr("tb1_N0F258") + 0))).ToString("000000000000")) &
                        IIf((dr("tb1_N0F259") + 0) >= (0), "0" & (Math.Abs(Decimal.Parse(dr("tb1_N0F259") + 0))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(dr("tb1_N0F259") + 0))).ToString("000000000000")) &
                        IIf((dr("tb1_N0F260") + 0) >= (0), "0" & (Math.Abs(Decimal.Parse(dr("tb1_N0F260") + 0))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(dr("tb1_N0F260") + 0))).ToString("000000000000")) &
                        IIf((dr("tb1_N0F261") + 0) >= (0), "0" & (Math.Abs(Decimal.Parse(dr("tb1_N0F261") + 0))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(dr("tb1_N0F261") + 0))).ToString("000000000000")) &
                        IIf((dr("tb1_N0F262") + 0) >= (0), "0" & (Math.Abs(Decimal.Parse(dr("tb1_N0F262") + 0))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(dr("tb1_N0F262") + 0))).ToString("000000000000")) &
                        IIf((dr("tb1_N0F263") + 0) >= (0), "0" & (Math.Abs(Decimal.Parse(dr("tb1_N0F263") + 0))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(dr("tb1_N0F263") + 0))).ToString("000000000000")) &
                        IIf((dr("tb1_N0F264") + 0) >= (0), "0" & (Math.Abs(Decimal.Parse(dr("tb1_N0F264") + 0))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(dr("tb1_N0F264") + 0))).ToString("000000000000")) &
                        IIf((dr("tb1_N0F265") + 0) >= (0), "0" & (Math.Abs(Decimal.Parse(dr("tb1_N0F265") + 0))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(dr("tb1_N0F265") + 0))).ToString("000000000000")) &
                        IIf((dr("tb1_N0F266") + 0) >= (0), "0" & (Math.Abs(Decimal.Parse(dr("tb1_N0F266") + 0))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(dr("tb1_N0F266") + 0))).ToString("000000000000")) &
                        IIf((dr("tb1_N0F267") + 0) >= (0), "0" & (Math.Abs(Decimal.Parse(dr("tb1_N0F267") + 0))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(dr("tb1_N0F267") + 0))).ToString("000000000000")) &
                        IIf((dr("tb1_N0F268") + 0) >= (0), "0" & (Math.Abs(Decimal.Parse(dr("tb1_N0F268") + 0))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(dr("tb1_N0F268") + 0))).ToString("000000000000")) &
                        IIf((dr("tb1_N0F269") + 0) >= (0), "0" & (Math.Abs(Decimal.Parse(dr("tb1_N0F269") + 0))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(dr("tb1_N0F269") + 0))).ToString("000000000000"))
                    ' The record ends with thirteen zeros after the fourteen amounts.
                    s = s & "0000000000000"

                    ' w_bdate and tb1_Nendo are read from each row, so every line gets
                    ' the keys1 year of its own row.
                    If w_bdate = Nothing Then
                        ' The year key uses TUKI when it is present and falls back to NENDO
                        ' otherwise; NENDO 2019-04-01 with a null TUKI gives "2019".
                        keys1(DCNT) = tb1_Nendo.ToString("yyyy")
                    Else
                        keys1(DCNT) = w_bdate.ToString("yyyy")
                    End If
                    ' The category comes from the original HCD, not the OLDHCD substitute: 0 maps
                    ' to 161, 999 to 162, 888 to 163, and any other value to 261.
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "161", IIf(dr("tb1_HCD") = 999, "162", IIf(dr("tb1_HCD") = 888, "163", "261")))
                    keys3(DCNT) = Int32.Parse(dr("tb1_TCD")).ToString("00").ToString
                    ' keys3 and keys4 repeat the TCD and hcd exactly as they appear in the record,
                    ' so records sort by the printed codes.
                    keys4(DCNT) = Int32.Parse(hcd).ToString("000").ToString
                    keys5(DCNT) = "18"

                    ary(DCNT) = s
                Loop
            End If

        Catch ex As Exception
            ' The original exception is kept as the inner exception, so its stack trace survives
            ' the wrap.
            Throw New Exception("DNFOS18 " + ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure, including when a conversion
            ' inside the loop throws.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
        DNFOS18 = True
    End Function

    ''' <summary>
    ''' Wraps the value in single quotes and doubles any embedded quote, so O'K becomes 'O''K'.
    ''' Nothing is treated as an empty string and yields ''.
    ''' </summary>
    Private Shared Function DNFOS18SqlText(v As String) As String
        Return "'" & If(v, "").Replace("'", "''") & "'"
    End Function

    ''' <summary>
    ''' Parses with invariant culture and prints the number back, so only an optionally signed
    ''' integer can reach the SQL. "013" becomes 13, while "", "1a" or overflow throws before the
    ''' query runs.
    ''' </summary>
    Private Shared Function DNFOS18SqlNumber(v As String) As String
        Return Long.Parse(v, Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture).ToString(Globalization.CultureInfo.InvariantCulture)
    End Function

#End Region

End Class
End Namespace
