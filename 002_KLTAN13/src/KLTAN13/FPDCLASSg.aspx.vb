' Reads monthly rows from GETUB0 for a month range and a prefecture, or for one insurer within it,
' and turns each row into a fixed-width text record plus sort keys. DGBOS10 builds the SQL, walks
' the reader, and for each row looks up master data through Refer and formats dates through
' GetWareki and GetWarekiYM. Results go into DCNT and the ary and keys arrays, which are declared
' outside this method. Whatever those hold before a call stays in place, and new rows are appended
' after it, so repeated calls add to earlier results.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSg

    '◆30-37 データセットUBデータ
    Public Function DGBOS10(ByVal g開始年月 As String, ByVal g終了年月 As String,
                            ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim rtn As Boolean
        Dim u1 As OdbcDataReader = Nothing
        Dim nen As Date
        Dim tuki As Date
        Dim sql1, wstr As String
        Dim hcd As String
        Dim wd As String

        ' Both codes are pasted into the SQL without quotes, so each must be digits only; an empty
        ' string passes this check.
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" AndAlso Not gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.All(AddressOf Char.IsDigit) Then
            Throw New ArgumentException("DGBOS10 gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ")
        End If
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <> "" AndAlso Not gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.All(AddressOf Char.IsDigit) Then
            Throw New ArgumentException("DGBOS10 gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ")
        End If

        sql1 = ""
        wstr = ""
        sql1 = "select "
        sql1 = sql1 & " tb1.NENDO as tb1_NENDO"
        sql1 = sql1 & ",tb1.TUKI as tb1_TUKI"
        sql1 = sql1 & ",tb1.TCD as tb1_TCD"
        sql1 = sql1 & ",tb1.HCD as tb1_HCD"
        sql1 = sql1 & ",tb1.G0B136 as tb1_G0B136"
        sql1 = sql1 & ",tb1.G0B137 as tb1_G0B137"
        sql1 = sql1 & ",tb1.G0B138 as tb1_G0B138"
        sql1 = sql1 & ",tb1.G0B139 as tb1_G0B139"
        sql1 = sql1 & ",tb1.G0B140 as tb1_G0B140"
        sql1 = sql1 & ",tb1.G0B141 as tb1_G0B141"
        sql1 = sql1 & ",tb1.G0B142 as tb1_G0B142"
        sql1 = sql1 & ",tb1.G0B143 as tb1_G0B143"
        sql1 = sql1 & ",tb1.G0B144 as tb1_G0B144"
        sql1 = sql1 & ",tb1.G0B145 as tb1_G0B145"
        sql1 = sql1 & ",tb1.G0B146 as tb1_G0B146"
        sql1 = sql1 & ",tb1.G0B147 as tb1_G0B147"
        sql1 = sql1 & ",tb1.G0B148 as tb1_G0B148"
        sql1 = sql1 & " from GETUB0 as tb1 "
        ' An empty insurer number selects every insurer in the prefecture; otherwise only that HCD
        ' is selected. Both branches require a 保険者マスタ row, require G_FPD = 1 in 報告マスタ, and drop
        ' HCD 901 through 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' The month bounds are quoted literals, so single quotes are doubled. BETWEEN includes
            ' both end months.
            sql1 = sql1 & " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" _
                & "   and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString _
                & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  " _
                & "and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " _
                & "and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            sql1 = sql1 & " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" _
            & "   and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString _
            & "   and   tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString _
            & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  " _
            & "and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 " _
            & "and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If
        rtn = False
        Try
            ' The reader is disposed in Finally whether the loop finishes or throws.
            u1 = db.ExecuteSql2(sql1)
            If u1.HasRows Then
                Do Until u1.Read = False
                    ' TUKI and NENDO are read as Date; a value that cannot convert throws and is
                    ' wrapped below.
                    tuki = u1("tb1_TUKI")
                    nen = u1("tb1_NENDO")
                    '*  *** 保険者マスタ REFER（保険者）（2015.05.11~）
                    wd = Refer("保険者マスタ", "OLDHCD", "TCD=" & u1("tb1_TCD") & " and " & "HCD=" & u1("tb1_HCD"))
                    ' A stored OLDHCD of "0" counts as having no old code.
                    If wd = "0" Then
                        wd = ""
                    End If
                    ' hcd prefers the old insurer code and falls back to the current HCD. Only the
                    ' record's insurer field and keys4 use hcd; the DIV lookup and keys2 still use
                    ' the current HCD.
                    hcd = IIf(wd <> "", wd, u1("tb1_HCD"))
                    'END  *** 保険者マスタ REFER（保険者）（2015.05.11~）

                    DCNT = DCNT + 1
                    ' Every array is resized to the same new upper bound, so index DCNT lines up
                    ' across ary and the keys arrays. keys0 is resized here but not written by
                    ' this method.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    wstr = ""
                    '処理年月
                    wstr = wstr & GetWareki(u1("tb1_NENDO")).Substring(5, 2)

                    ' Four characters are taken from index 5 of GetWarekiYM's text, so the record
                    ' depends on that function's fixed layout. The same slice is written again
                    ' below as the creation-source code.
                    wstr = wstr & GetWarekiYM(u1("tb1_TUKI")).Substring(5, 4)

                    '都道府県番号
                    wstr = wstr & Integer.Parse(u1("tb1_TCD")).ToString("00").ToString
                    '広域連合番号
                    wstr = wstr & Integer.Parse(hcd).ToString("000").ToString

                    '規定番号
                    wstr = wstr & "B "
                    '区分番号
                    wstr = wstr & "10"
                    'チェックコード
                    wstr = wstr & "1"
                    'ファイル作成日
                    wstr = wstr & Date.Today.ToString("yyMMdd").ToString
                    'ファイル作成元コード
                    wstr = wstr & GetWarekiYM(u1("tb1_TUKI")).Substring(5, 4)
                    ' When HCD lies between 001 and 887, the insurer's DIV from 保険者マスタ is
                    ' appended; otherwise a single space is appended. IIf evaluates both branches,
                    ' so Refer runs for every row.
                    wstr = wstr & IIf(u1("tb1_HCD") >= "001" And u1("tb1_HCD") <= "887",
                                Refer("保険者マスタ", "DIV",
                                      "TCD=" & u1("tb1_TCD") & " and " & "HCD" & "=" & u1("tb1_HCD")), " ")
                    'ダミー
                    wstr = wstr & "             "
                    'ダミー
                    wstr = wstr & "             "
                    'ダミー
                    wstr = wstr & "        "
                    ' Each of the 13 amounts, G0B136 through G0B148, becomes 13 characters. The
                    ' first is a sign character, "0" for zero or more and "-" for negative,
                    ' followed by the absolute value padded to 12 digits. For example, -1234
                    ' becomes "-000000001234" and 56 becomes "0000000000056". Any fraction is
                    ' rounded to a whole number, and a value above 12 digits widens the field.
                    wstr = wstr & IIf(u1("tb1_G0B136") >= 0, "0" & Math.Abs(Decimal.Parse(u1("tb1_G0B136"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(u1("tb1_G0B136"))).ToString("000000000000").ToString)
                    wstr = wstr & IIf(u1("tb1_G0B137") >= 0, "0" & Math.Abs(Decimal.Parse(u1("tb1_G0B137"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(u1("tb1_G0B137"))).ToString("000000000000").ToString)
                    wstr = wstr & IIf(u1("tb1_G0B138") >= 0, "0" & Math.Abs(Decimal.Parse(u1("tb1_G0B138"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(u1("tb1_G0B138"))).ToString("000000000000").ToString)
                    wstr = wstr & IIf(u1("tb1_G0B139") >= 0, "0" & Math.Abs(Decimal.Parse(u1("tb1_G0B139"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(u1("tb1_G0B139"))).ToString("000000000000").ToString)
                    wstr = wstr & IIf(u1("tb1_G0B140") >= 0, "0" & Math.Abs(Decimal.Parse(u1("tb1_G0B140"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(u1("tb1_G0B140"))).ToString("000000000000").ToString)
                    wstr = wstr & IIf(u1("tb1_G0B141") >= 0, "0" & Math.Abs(Decimal.Parse(u1("tb1_G0B141"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(u1("tb1_G0B141"))).ToString("000000000000").ToString)
                    wstr = wstr & IIf(u1("tb1_G0B142") >= 0, "0" & Math.Abs(Decimal.Parse(u1("tb1_G0B142"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(u1("tb1_G0B142"))).ToString("000000000000").ToString)
                    wstr = wstr & IIf(u1("tb1_G0B143") >= 0, "0" & Math.Abs(Decimal.Parse(u1("tb1_G0B143"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(u1("tb1_G0B143"))).ToString("000000000000").ToString)
                    wstr = wstr & IIf(u1("tb1_G0B144") >= 0, "0" & Math.Abs(Decimal.Parse(u1("tb1_G0B144"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(u1("tb1_G0B144"))).ToString("000000000000").ToString)
                    wstr = wstr & IIf(u1("tb1_G0B145") >= 0, "0" & Math.Abs(Decimal.Parse(u1("tb1_G0B145"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(u1("tb1_G0B145"))).ToString("000000000000").ToString)
                    wstr = wstr & IIf(u1("tb1_G0B146") >= 0, "0" & Math.Abs(Decimal.Parse(u1("tb1_G0B146"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(u1("tb1_G0B146"))).ToString("000000000000").ToString)
                    wstr = wstr & IIf(u1("tb1_G0B147") >= 0, "0" & Math.Abs(Decimal.Parse(u1("tb1_G0B147"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(u1("tb1_G0B147"))).ToString("000000000000").ToString)
                    wstr = wstr & IIf(u1("tb1_G0B148") >= 0, "0" & Math.Abs(Decimal.Parse(u1("tb1_G0B148"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(u1("tb1_G0B148"))).ToString("000000000000").ToString)
                    'ダミー
                    wstr = wstr & "0000000000000"
                    'ダミー
                    wstr = wstr & "0000000000000"

                    If IsDBNull(tuki) = True Then
                        keys1(DCNT) = nen.ToString("yyyy")
                    Else
                        ' keys1 is the four-digit calendar year of TUKI; for example, a TUKI in
                        ' April 2020 gives "2020".
                        keys1(DCNT) = tuki.ToString("yyyy")
                    End If
                    ' The prefix is "1" when TUKI falls in April or May and its year differs from
                    ' NENDO's year; otherwise it is "2". The suffix is B1 for HCD 0, B2 for 999,
                    ' B3 for 888 and B4 for any other HCD. For example, NENDO 2019 with TUKI
                    ' 2020-04 and HCD 999 gives "1B2", while TUKI 2020-06 gives "2B2".
                    keys2(DCNT) = IIf((tuki.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or tuki.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And nen.ToString("yyyyMMdd").ToString.Substring(0, 4) <> tuki.ToString("yyyyMMdd").ToString.Substring(0, 4), IIf(u1("tb1_HCD") = 0, "1B1", IIf(u1("tb1_HCD") = 999, "1B2", IIf(u1("tb1_HCD") = 888, "1B3", "1B4"))), IIf(u1("tb1_HCD") = 0, "2B1", IIf(u1("tb1_HCD") = 999, "2B2", IIf(u1("tb1_HCD") = 888, "2B3", "2B4"))))
                    ' keys3 and keys4 use the same zero padding as the record's prefecture and
                    ' insurer fields, two and three digits, so keys and record agree.
                    keys3(DCNT) = Integer.Parse(u1("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(hcd).ToString("000").ToString
                    ' keys5 matches the "10" written as the record's division number.
                    keys5(DCNT) = "10"
                    ary(DCNT) = wstr

                Loop
            End If

        Catch ex As Exception
            ' The method name is prefixed to the message and the original exception is kept as the
            ' inner exception.
            Throw New Exception("DGBOS10 " & ex.Message, ex)
        Finally
            If u1 IsNot Nothing Then
                u1.Dispose()
            End If
        End Try
        ' The method returns True once every row has been appended; failures reach the caller as
        ' exceptions, not as a False result.
        rtn = True
        Return rtn
    End Function
    'END
End Class
End Namespace
