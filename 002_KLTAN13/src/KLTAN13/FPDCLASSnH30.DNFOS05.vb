' Reads NENF0 rows for a year range and one TCD, optionally narrowed to one HCD, and turns each
' row into a fixed-width text record. Records go to the class's shared array ary, and the key
' arrays keys1 to keys5 hold matching sort or group values at the same index. The shared counter
' DCNT is incremented once per row, and every array is regrown to that index, so results
' accumulate after whatever earlier calls already stored. Lookups through Refer against 保険者マスタ
' fill in the replacement HCD and the DIV digit.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Returns True once every row has been appended, including when the query finds nothing. Any
    ''' failure is rethrown instead, with "DNFOS05 " put before the message.
    ''' </summary>
    Public Function DNFOS05(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim dr As OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim wk As String = ""

        SQL = "select "
        SQL += " tb1.NENDO as tb1_NENDO"
        SQL += ",tb1.TCD as tb1_TCD"
        SQL += ",tb1.HCD as tb1_HCD"
        SQL += ",tb1.N0F061 as tb1_N0F061"
        SQL += ",tb1.N0F062 as tb1_N0F062"
        SQL += ",tb1.N0F063 as tb1_N0F063"
        SQL += ",tb1.N0F064 as tb1_N0F064"
        SQL += ",tb1.N0F065 as tb1_N0F065"
        SQL += ",tb1.N0F066 as tb1_N0F066"
        SQL += ",tb1.N0F067 as tb1_N0F067"
        SQL += ",tb1.N0F068 as tb1_N0F068"
        SQL += ",tb1.N0F069 as tb1_N0F069"
        SQL += ",tb1.N0F070 as tb1_N0F070"
        SQL += ",tb1.N0F071 as tb1_N0F071"
        SQL += ",tb1.N0F072 as tb1_N0F072"
        SQL += ",tb1.N0F073 as tb1_N0F073"
        SQL += ",tb1.N0F074 as tb1_N0F074"
        SQL += ",tb1.N0F075 as tb1_N0F075"
        SQL += ",tb1.TUKI As tb1_TUKI"
        SQL += " from NENF0 as tb1 "
        ' An empty gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ drops the HCD condition. Year bounds have single quotes doubled,
        ' but TCD and HCD go through Val, so text like "13" becomes 13 and non-numeric text
        ' becomes 0. Both branches also require the HCD to exist in 保険者マスタ and N_FPD = 1 in 報告マスタ,
        ' and they exclude HCD 901 to 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            '保険者指定なし
            SQL += " where " _
                   & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                   & "  and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString()).ToString() _
                   & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                   & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                   & " and   HCD=tb1.HCD)=1" _
                   & " and " _
                   & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            '保険者指定あり
            SQL += " where " _
                   & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                   & "  and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString()).ToString() _
                   & "   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString()).ToString() _
                   & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                   & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD  " _
                   & " and   HCD=tb1.HCD)=1" _
                   & " and " _
                   & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        '抽出
        DNFOS05 = False
        Try
            dr = db.ExecuteSql2(SQL, -1)
            If dr.HasRows Then
                While dr.Read
                    Dim w_年度 As New DateTime
                    ' A New DateTime equals Date.MinValue, which marks a NULL TUKI for the keys1
                    ' choice below.
                    If IsDBNull(dr("tb1_TUKI")) = False Then
                        w_年度 = CDate(dr("tb1_TUKI"))
                    End If

                    Dim ntuki As DateTime = CDate(dr("tb1_NENDO"))
                    ' Refer returns "0" when there is no old code, and that is treated the same as
                    ' empty.
                    Dim oldhcd As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    If oldhcd = "0" Then
                        oldhcd = ""
                    End If
                    ' When an old code exists, it replaces the row's HCD in both the record and
                    ' keys4.
                    Dim keyhcd As String = IIf(oldhcd <> "", oldhcd, dr("tb1_HCD")) '旧コードが存在すれば置き換える
                    ' DCNT is incremented before it is used as the index, so each row lands in the
                    ' next new slot. ReDim Preserve keeps earlier entries. keys0 is resized to
                    ' stay the same length as the others but is not filled here.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    wk = ""
                    ' Takes the two characters at index 5 of GetWareki's result, so that result
                    ' must be at least 7 characters long. Codes are zero-padded, so TCD 7 becomes
                    ' "07" and keyhcd "12" becomes "012".
                    wk += GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    wk += "0000"
                    wk += Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    wk += Integer.Parse(keyhcd).ToString("000").ToString
                    wk += "F "
                    wk += "05"
                    wk += "2"
                    wk += Date.Today.ToString("yyMMdd").ToString
                    wk += "0000"
                    ' HCD 0, 888 and 999 always get "0". Any other HCD gets its DIV from 保険者マスタ,
                    ' made numeric by the + 0 and formatted with no decimals.
                    wk &= IIf(dr("tb1_HCD") = 0 Or dr("tb1_HCD") = 888 Or dr("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0).ToString("0").ToString)
                    wk += "             "
                    wk += "             "
                    wk += "        "
                    ' Each amount takes 13 characters: "0" or "-" followed by the absolute value
                    ' padded to 12 digits. For example, 500 becomes "0000000000500" and -1234
                    ' becomes "-000000001234". The 15 columns are appended in order from N0F061 to
                    ' N0F075.
                    wk &= IIf(dr("tb1_N0F061") >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_N0F061"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb1_N0F061"))).ToString("000000000000"))
                    wk &= IIf(dr("tb1_N0F062") >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_N0F062"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb1_N0F062"))).ToString("000000000000"))
                    wk &= IIf(dr("tb1_N0F063") >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_N0F063"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb1_N0F063"))).ToString("000000000000"))
                    wk &= IIf(dr("tb1_N0F064") >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_N0F064"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb1_N0F064"))).ToString("000000000000"))
                    wk &= IIf(dr("tb1_N0F065") >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_N0F065"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb1_N0F065"))).ToString("000000000000"))
                    wk &= IIf(dr("tb1_N0F066") >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_N0F066"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb1_N0F066"))).ToString("000000000000"))
                    wk &= IIf(dr("tb1_N0F067") >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_N0F067"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb1_N0F067"))).ToString("000000000000"))
                    wk &= IIf(dr("tb1_N0F068") >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_N0F068"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb1_N0F068"))).ToString("000000000000"))
                    wk &= IIf(dr("tb1_N0F069") >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_N0F069"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb1_N0F069"))).ToString("000000000000"))
                    wk &= IIf(dr("tb1_N0F070") >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_N0F070"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb1_N0F070"))).ToString("000000000000"))
                    wk &= IIf(dr("tb1_N0F071") >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_N0F071"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb1_N0F071"))).ToString("000000000000"))
                    wk &= IIf(dr("tb1_N0F072") >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_N0F072"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb1_N0F072"))).ToString("000000000000"))
                    wk &= IIf(dr("tb1_N0F073") >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_N0F073"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb1_N0F073"))).ToString("000000000000"))
                    wk &= IIf(dr("tb1_N0F074") >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_N0F074"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb1_N0F074"))).ToString("000000000000"))
                    wk &= IIf(dr("tb1_N0F075") >= 0, "0" + Math.Abs(Decimal.Parse(dr("tb1_N0F075"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(dr("tb1_N0F075"))).ToString("000000000000"))
                    ' The year key comes from TUKI when it is present. Otherwise it falls back to
                    ' the year of NENDO.
                    If w_年度 = Date.MinValue Then
                        keys1(DCNT) = ntuki.ToString("yyyy")
                    Else
                        keys1(DCNT) = w_年度.ToString("yyyy") ''年度
                    End If
                    ' HCD 0 maps to "161", 999 to "162", 888 to "163", and every other HCD to
                    ' "261".
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "161", IIf(dr("tb1_HCD") = 999, "162", IIf(dr("tb1_HCD") = 888, "163", "261"))) '集計区分（生保)
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(keyhcd).ToString("000").ToString
                    keys5(DCNT) = "05"

                    ary(DCNT) = wk
                End While
            End If
        Catch ex As Exception
            ' Wraps the original exception as the inner exception, so the caller sees which method
            ' failed and still gets the cause.
            Throw New Exception("DNFOS05 " + ex.Message, ex)

        Finally
            ' The reader is disposed on both success and failure, so its connection resources are
            ' released before the method returns or throws.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        DNFOS05 = True
    End Function

End Class
End Namespace
