' Reads yearly rows from NENB0 for one prefecture code and a year range, optionally narrowed to
' one insurer code, and turns each row into a fixed-width text record. Each record and its key
' values are appended to class-level arrays: ary holds the record and keys1 to keys5 hold its
' keys, all at the same index DCNT. DCNT is only ever incremented here, so records from earlier
' calls stay in the arrays. keys0 is resized with the others but never assigned. The function
' returns True once the reader is exhausted, and any failure inside the Try is rethrown with a
' "DNBOS09 " prefix.
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Math
Imports System.Globalization
Imports Microsoft.VisualBasic


Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal, for example
    ''' "20'1" becomes "20''1". Nothing becomes an empty string.
    ''' </summary>
    Private Shared Function DNBOS09SqlText(ByVal value As String) As String
        If value Is Nothing Then
            Return ""
        End If
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Parses the value as a Long under the invariant culture and writes it back out, so only an
    ''' optionally signed integer reaches the unquoted SQL position. For example, " 013" becomes
    ''' "13". Empty or non-numeric text throws FormatException, and out-of-range values throw
    ''' OverflowException.
    ''' </summary>
    Private Shared Function DNBOS09SqlNumber(ByVal value As String) As String
        Return Long.Parse(value, NumberStyles.Integer, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture)
    End Function

    Public Function DNBOS09(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim SqlString As String = ""
        Dim MaxTUKI As Date
        Dim wDSET As String = ""

        '一覧表の作成
        SqlString = "select "
        SqlString &= " tb1.NENDO as tb1_NENDO"
        SqlString &= ",tb1.TCD as tb1_TCD"
        SqlString &= ",tb1.HCD as tb1_HCD"
        SqlString &= ",tb1.N0B121 as tb1_N0B121"
        SqlString &= ",tb1.N0B122 as tb1_N0B122"
        SqlString &= ",tb1.N0B123 as tb1_N0B123"
        SqlString &= ",tb1.N0B124 as tb1_N0B124"
        SqlString &= ",tb1.N0B125 as tb1_N0B125"
        SqlString &= ",tb1.N0B126 as tb1_N0B126"
        SqlString &= ",tb1.N0B127 as tb1_N0B127"
        SqlString &= ",tb1.N0B128 as tb1_N0B128"
        SqlString &= ",tb1.N0B129 as tb1_N0B129"
        SqlString &= ",tb1.N0B130 as tb1_N0B130"
        SqlString &= ",tb1.N0B131 as tb1_N0B131"
        SqlString &= ",tb1.N0B132 as tb1_N0B132"
        SqlString &= ",tb1.N0B133 as tb1_N0B133"
        SqlString &= ",tb1.N0B134 as tb1_N0B134"
        SqlString &= ",tb1.N0B135 as tb1_N0B135"
        SqlString &= ",tb1.TUKI As tb1_TUKI"
        SqlString &= " from NENB0 as tb1 "
        ' An empty insurer code selects every insurer of the prefecture. These strings are built
        ' before the Try, so a parse failure here escapes without the "DNBOS09 " prefix.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' A row is kept only when its insurer exists in 保険者マスタ for the same TCD and HCD, its
            ' 報告マスタ N_FPD is 1, and HCD is none of 901 to 914.
            SqlString &= " where  tb1.NENDO between '" & DNBOS09SqlText(g開始年度) & "' and '" & DNBOS09SqlText(g終了年度) & "' " & "  and   tb1.TCD=" & DNBOS09SqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            SqlString &= " where  tb1.NENDO between '" & DNBOS09SqlText(g開始年度) & "' and '" & DNBOS09SqlText(g終了年度) & "' " & "  and   tb1.TCD=" & DNBOS09SqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & "   and   tb1.HCD=" & DNBOS09SqlNumber(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        DNBOS09 = False
        Try
            dr = db.ExecuteSql2(SqlString, -1)
            If dr.HasRows = True Then
                While dr.Read = True
                    ' A null TUKI leaves MaxTUKI at the default Date, and the check further down
                    ' uses that to fall back to the NENDO year for keys1.
                    If IsDBNull(dr("tb1_TUKI")) = False Then
                        MaxTUKI = CDate(dr("tb1_TUKI"))
                    Else
                        MaxTUKI = Nothing
                    End If
                    Dim w令和年度 As Date = CDate(dr("tb1_NENDO"))
                    ' When the OLDHCD lookup returns "0", there is no old code, so the current HCD
                    ' is used as the insurer number in both the record and keys4.
                    Dim wHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    If wHCD = "0" Then
                        wHCD = ""
                    End If
                    Dim w保険者番号 As String = IIf(wHCD <> "", wHCD, dr("tb1_HCD"))
                    ' The counter is raised first, then every array is grown with Preserve, so
                    ' slot DCNT is the new record in all of them.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    ' The record layout is: two characters from position 5 of the GetWareki
                    ' result, "0000", the 2-digit TCD, the 3-digit insurer number, "B ", "09",
                    ' "2", today's date as yyMMdd, "0000", one division digit, 34 spaces, and then
                    ' fifteen 13-character amounts. For example, TCD 1 with insurer 23 gives
                    ' "01023".
                    wDSET = ""
                    wDSET &= GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    wDSET &= "0000"
                    wDSET &= Integer.Parse(dr("tb1_TCD")).ToString("00").ToString
                    wDSET &= Integer.Parse(w保険者番号).ToString("000").ToString
                    wDSET &= "B "
                    wDSET &= "09"
                    wDSET &= "2"
                    wDSET &= Date.Today.ToString("yyMMdd").ToString
                    wDSET &= "0000"
                    ' HCD values 0, 888 and 999 always get "0". Any other HCD takes DIV from
                    ' 保険者マスタ, passed through CDbl and formatted with no decimals.
                    wDSET &= IIf(dr("tb1_HCD") = 0 Or dr("tb1_HCD") = 888 Or dr("tb1_HCD") = 999, "0", (CDbl(Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD"))) + 0).ToString("0").ToString)
                    wDSET &= "             "
                    wDSET &= "             "
                    wDSET &= "        "
                    ' Each amount is one sign character, "0" when non-negative and "-" when
                    ' negative, followed by the absolute value padded to 12 digits. For example,
                    ' -1234 gives "-000000001234" and 56 gives "0000000000056". A value longer
                    ' than 12 digits widens the field and shifts everything after it.
                    wDSET &= IIf(dr("tb1_N0B121") >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0B121"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0B121"))).ToString("000000000000"))
                    wDSET &= IIf(dr("tb1_N0B122") >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0B122"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0B122"))).ToString("000000000000"))
                    wDSET &= IIf(dr("tb1_N0B123") >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0B123"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0B123"))).ToString("000000000000"))
                    wDSET &= IIf(dr("tb1_N0B124") >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0B124"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0B124"))).ToString("000000000000"))
                    wDSET &= IIf(dr("tb1_N0B125") >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0B125"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0B125"))).ToString("000000000000"))
                    wDSET &= IIf(dr("tb1_N0B126") >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0B126"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0B126"))).ToString("000000000000"))
                    wDSET &= IIf(dr("tb1_N0B127") >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0B127"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0B127"))).ToString("000000000000"))
                    wDSET &= IIf(dr("tb1_N0B128") >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0B128"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0B128"))).ToString("000000000000"))
                    wDSET &= IIf(dr("tb1_N0B129") >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0B129"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0B129"))).ToString("000000000000"))
                    wDSET &= IIf(dr("tb1_N0B130") >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0B130"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0B130"))).ToString("000000000000"))
                    wDSET &= IIf(dr("tb1_N0B131") >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0B131"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0B131"))).ToString("000000000000"))
                    wDSET &= IIf(dr("tb1_N0B132") >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0B132"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0B132"))).ToString("000000000000"))
                    wDSET &= IIf(dr("tb1_N0B133") >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0B133"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0B133"))).ToString("000000000000"))
                    wDSET &= IIf(dr("tb1_N0B134") >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0B134"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0B134"))).ToString("000000000000"))
                    wDSET &= IIf(dr("tb1_N0B135") >= 0, "0" & Abs(Decimal.Parse(dr("tb1_N0B135"))).ToString("000000000000"), "-" & Abs(Decimal.Parse(dr("tb1_N0B135"))).ToString("000000000000"))

                    ' keys1 takes its year from TUKI when it is present, otherwise from the NENDO
                    ' date.
                    If MaxTUKI = Nothing Then
                        keys1(DCNT) = w令和年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = MaxTUKI.ToString("yyyy")
                    End If

                    ' keys2 maps HCD 0 to 121, 999 to 122, 888 to 123, and every other HCD to 221.
                    ' IIf evaluates every branch, so each comparison runs for every row.
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "121", IIf(dr("tb1_HCD") = 999, "122", IIf(dr("tb1_HCD") = 888, "123", "221")))       '後期集約
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString   '都道府県番号(キーブレイク)
                    keys4(DCNT) = Integer.Parse(w保険者番号).ToString("000").ToString
                    keys5(DCNT) = "09"
                    ary(DCNT) = wDSET
                End While
            End If
            ' Jumping out of the Try still runs the Finally block, so the reader is disposed
            ' before True is set.
            GoTo OKEXIT
        Catch ex As Exception
            ' The original exception is kept as the inner exception, and its message gets the
            ' method name as a prefix.
            Throw New Exception("DNBOS09 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
OKEXIT:
        DNBOS09 = True
    End Function

End Class
End Namespace
