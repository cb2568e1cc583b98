' Exports rows of NENE3 for a range of years and one prefecture code, optionally narrowed to one
' insurer code, as fixed-width text records. DNE3OS09 builds the SQL, checking the numeric codes
' through ToNumericSqlLiteral, runs it with db.ExecuteSql2, and reads the rows one at a time,
' calling Refer against 保険者マスタ for each row. Each record and its sort keys are appended to the
' class-level arrays ary and keys1 to keys5 at index DCNT. Because DCNT and the arrays are shared
' class state, repeated calls add to earlier results instead of replacing them.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Returns True or throws. A non-numeric prefecture or insurer code raises an ArgumentException
    ''' while the SQL is built, before the Try, so that error reaches the caller without the
    ''' method-name prefix. The year bounds go in as quoted strings, with each single quote doubled.
    ''' </summary>
    Public Function DNE3OS09(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim exists As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim S As String = ""
        sql = "select "
        sql = sql & " tb1.NENDO as tb1_NENDO"
        sql = sql & ",tb1.TCD as tb1_TCD"
        sql = sql & ",tb1.HCD as tb1_HCD"
        sql = sql & ",tb1.N0R121 as tb1_N0R121"
        sql = sql & ",tb1.N0R122 as tb1_N0R122"
        sql = sql & ",tb1.N0R123 as tb1_N0R123"
        sql = sql & ",tb1.N0R124 as tb1_N0R124"
        sql = sql & ",tb1.N0R125 as tb1_N0R125"
        sql = sql & ",tb1.N0R126 as tb1_N0R126"
        sql = sql & ",tb1.N0R127 as tb1_N0R127"
        sql = sql & ",tb1.N0R128 as tb1_N0R128"
        sql = sql & ",tb1.N0R129 as tb1_N0R129"
        sql = sql & ",tb1.N0R130 as tb1_N0R130"
        sql = sql & ",tb1.N0R131 as tb1_N0R131"
        sql = sql & ",tb1.N0R132 as tb1_N0R132"
        sql = sql & ",tb1.N0R133 as tb1_N0R133"
        sql = sql & ",tb1.N0R134 as tb1_N0R134"
        sql = sql & ",tb1.TUKI As tb1_TUKI"
        sql = sql & " from NENE3 as tb1 "
        ' An empty insurer code (Nothing also compares equal to "" in VB) selects every insurer of
        ' the prefecture. Both branches keep only insurers present in 保険者マスタ whose 報告マスタ N_FPD is
        ' 1, and they drop HCD values 901 to 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql = sql & " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                & "  and " _
                & "  tb1.TCD=" & ToNumericSqlLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & "" _
                & " and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and " _
                & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')" _
                & ""
        Else
            ' The insurer code is compared here as an unquoted numeric literal, while the
            ' exclusion list compares HCD with quoted strings.
            sql = sql & " where " _
                & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                & "  and " _
                & "  tb1.TCD=" & ToNumericSqlLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " " _
                & "  and " _
                & "  tb1.HCD=" & ToNumericSqlLiteral(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & "" _
                & " and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and " _
                & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') " _
                & ""
        End If
        ' Only the processEnd path sets True, and every failure leaves through Throw, so this
        ' False is never returned.
        DNE3OS09 = False
        Try
            exists = db.ExecuteSql2(sql, -1)
            ' An empty result appends nothing, and the method still returns True.
            If exists.HasRows Then
                While exists.Read = True
                    Dim ListDate(1) As Date
                    ' DateTime(0) is midnight on 1/1/0001, which equals the #12:00:00 AM# literal
                    ' tested below. A NULL TUKI therefore makes keys1 fall back to the NENDO year.
                    ListDate(0) = New DateTime(0)
                    If IsDBNull(exists("tb1_TUKI")) = False Then
                        ListDate(0) = exists("tb1_TUKI")
                    End If
                    ListDate(1) = exists("tb1_NENDO")
                    Dim HH As String
                    Dim ListHml As String
                    ' The condition is built from the raw column values without quotes. An OLDHCD
                    ' of "0" counts as no old code.
                    HH = Refer("保険者マスタ", "OLDHCD", "TCD=" & exists("tb1_TCD") & " and " & "HCD=" & exists("tb1_HCD"))
                    If HH = "0" Then
                        HH = ""
                    End If
                    ' The old insurer code, when present, replaces HCD in the record and in keys4.
                    ' For example, HCD 123 with OLDHCD "45" is written as "045".
                    ListHml = IIf(HH <> "", HH, exists("tb1_HCD"))

                    ' DCNT is incremented before use, and all seven arrays grow to it together so
                    ' their indexes stay aligned. keys0 is resized but never assigned here.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    S = ""
                    ' Takes the two characters at index 5 of the GetWareki result as the year
                    ' field. A shorter result throws, and the Catch wraps the error.
                    S = S & GetWareki(exists("tb1_NENDO")).Substring(5, 2)    '   データ年度
                    S = S & "0000"                                              'レコードNO
                    ' The prefecture code is padded to two digits, so 7 becomes "07". A
                    ' non-integer value throws inside the Try.
                    S = S & Integer.Parse(exists("tb1_TCD")).ToString("00").ToString()  '都道府県コード
                    S = S & Integer.Parse(ListHml).ToString("000").ToString()   '保険者番号
                    S = S & "E3"                                                '分類コード
                    S = S & "09"                                                'データ種別
                    S = S & "2"                                                 '固定値
                    S = S & Date.Today.ToString("yyMMdd").ToString()            '報告年月日
                    S = S & "0000"                                              '基金コード=使用しない
                    ' HCD 0, 888 and 999 write "0". Any other HCD writes DIV from 保険者マスタ, with 0
                    ' added so it formats as a number. The "0" format sets a minimum of one digit,
                    ' so a DIV of 10 or more widens the record.
                    S = S & IIf(exists("tb1_HCD") = 0 Or exists("tb1_HCD") = 888 Or exists("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & exists("tb1_TCD") & " And " & "HCD" & "=" & exists("tb1_HCD")) + 0).ToString("0").ToString)
                    S = S & "             " '項目コード(半角スペース13)
                    S = S & "             " '特別会計コード=使用しない
                    S = S & "        " 'オンライン結合キー（金額コードを含み半角スペース8）
                    ' Each amount field is 13 characters: "0" for non-negative values or "-" for
                    ' negative ones, then the absolute value padded to 12 digits. For example,
                    ' -1234 is written as "-000000001234". A value with more than 12 digits widens
                    ' the field, and any fraction is rounded away by the format.
                    S = S & IIf(exists("tb1_N0R121") >= 0, "0" + Math.Abs(Decimal.Parse(exists("tb1_N0R121"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(exists("tb1_N0R121"))).ToString("000000000000"))
                    S = S & IIf(exists("tb1_N0R122") >= 0, "0" + Math.Abs(Decimal.Parse(exists("tb1_N0R122"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(exists("tb1_N0R122"))).ToString("000000000000"))
                    S = S & IIf(exists("tb1_N0R123") >= 0, "0" + Math.Abs(Decimal.Parse(exists("tb1_N0R123"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(exists("tb1_N0R123"))).ToString("000000000000"))
                    S = S & IIf(exists("tb1_N0R124") >= 0, "0" + Math.Abs(Decimal.Parse(exists("tb1_N0R124"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(exists("tb1_N0R124"))).ToString("000000000000"))
                    S = S & IIf(exists("tb1_N0R125") >= 0, "0" + Math.Abs(Decimal.Parse(exists("tb1_N0R125"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(exists("tb1_N0R125"))).ToString("000000000000"))
                    S = S & IIf(exists("tb1_N0R126") >= 0, "0" + Math.Abs(Decimal.Parse(exists("tb1_N0R126"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(exists("tb1_N0R126"))).ToString("000000000000"))
                    S = S & IIf(exists("tb1_N0R127") >= 0, "0" + Math.Abs(Decimal.Parse(exists("tb1_N0R127"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(exists("tb1_N0R127"))).ToString("000000000000"))
                    S = S & IIf(exists("tb1_N0R128") >= 0, "0" + Math.Abs(Decimal.Parse(exists("tb1_N0R128"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(exists("tb1_N0R128"))).ToString("000000000000"))
                    S = S & IIf(exists("tb1_N0R129") >= 0, "0" + Math.Abs(Decimal.Parse(exists("tb1_N0R129"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(exists("tb1_N0R129"))).ToString("000000000000"))
                    S = S & IIf(exists("tb1_N0R130") >= 0, "0" + Math.Abs(Decimal.Parse(exists("tb1_N0R130"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(exists("tb1_N0R130"))).ToString("000000000000"))
                    S = S & IIf(exists("tb1_N0R131") >= 0, "0" + Math.Abs(Decimal.Parse(exists("tb1_N0R131"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(exists("tb1_N0R131"))).ToString("000000000000"))
                    S = S & IIf(exists("tb1_N0R132") >= 0, "0" + Math.Abs(Decimal.Parse(exists("tb1_N0R132"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(exists("tb1_N0R132"))).ToString("000000000000"))
                    S = S & IIf(exists("tb1_N0R133") >= 0, "0" + Math.Abs(Decimal.Parse(exists("tb1_N0R133"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(exists("tb1_N0R133"))).ToString("000000000000"))
                    S = S & IIf(exists("tb1_N0R134") >= 0, "0" + Math.Abs(Decimal.Parse(exists("tb1_N0R134"))).ToString("000000000000"), "-" + Math.Abs(Decimal.Parse(exists("tb1_N0R134"))).ToString("000000000000"))
                    ' A fixed 13-zero tail ends every record.
                    S = S & "0000000000000"
                    ' keys1 uses the TUKI year when TUKI is set, and otherwise the NENDO year.
                    If ListDate(0) = #12:00:00 AM# Then
                        keys1(DCNT) = ListDate(1).ToString("yyyy")
                    Else
                        keys1(DCNT) = ListDate(0).ToString("yyyy")
                    End If
                    ' keys2 and keys5 are constants, and keys5 repeats the data-type code written
                    ' into the record.
                    keys2(DCNT) = "253"
                    keys3(DCNT) = Integer.Parse(exists("tb1_TCD")).ToString("00").ToString()
                    keys4(DCNT) = Integer.Parse(ListHml).ToString("000").ToString()
                    keys5(DCNT) = "09"
                    ary(DCNT) = S
                End While
            End If
            ' The Finally block still runs and disposes the reader before the jump to processEnd.
            GoTo processEnd
        Catch ex As Exception
            ' The prefix identifies this exporter in the message, and the original exception is
            ' kept as the inner exception.
            Throw New Exception("DNE3OS09 " & ex.Message, ex)
        Finally
            ' The reader stays Nothing if ExecuteSql2 threw, so it is disposed only when it was
            ' obtained.
            If exists IsNot Nothing Then
                exists.Dispose()
            End If
        End Try
processEnd:
        DNE3OS09 = True
    End Function

    ''' <summary>
    ''' Trims the input and accepts only ASCII digits. Nothing becomes "" and is rejected like any
    ''' empty input. The trimmed text is returned unquoted for splicing into the SQL, and leading
    ''' zeros are kept, so " 07 " becomes "07".
    ''' </summary>
    Private Shared Function ToNumericSqlLiteral(ByVal value As String) As String
        Dim text As String = If(value, "").Trim()
        If text.Length = 0 Then
            Throw New ArgumentException("DNE3OS09 numeric code expected: " & text)
        End If
        For Each c As Char In text
            If c < "0"c OrElse c > "9"c Then
                Throw New ArgumentException("DNE3OS09 numeric code expected: " & text)
            End If
        Next
        Return text
    End Function

End Class
End Namespace
