' Reads yearly NENB02 rows for one prefecture code (TCD) over a year range, optionally narrowed to
' one insurer code (HCD), and turns each row into a fixed-width interface record plus sort keys.
' The records and keys are appended to the class-level arrays ary and keys1–keys5, indexed by the
' shared counter DCNT, so output from earlier calls is kept and new rows are added after it.
' Lookups go through the shared db connection and the Refer helper, and the era year comes from
' GetWareki. Any failure is rethrown with the method name prefixed; otherwise the method returns
' True.
Imports KLTAN13.MyClassLibrary
Imports KLTAN13.FPDCLASS

Namespace KLTAN13
Partial Public Class FPDCLASSnH30
    '
    Public Function DNBOS22(ByVal g開始年度 As String,
                                 ByVal g終了年度 As String,
                                 ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                                 ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim wRS As Odbc.OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim WK As String = ""
        '
        SQL = "select "
        SQL &= " tb1.NENDO as tb1_NENDO"
        SQL &= ",tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"
        SQL &= ",tb1.N0B316 as tb1_N0B316"
        SQL &= ",tb1.N0B317 as tb1_N0B317"
        SQL &= ",tb1.N0B318 as tb1_N0B318"
        SQL &= ",tb1.N0B319 as tb1_N0B319"
        SQL &= ",tb1.N0B320 as tb1_N0B320"
        SQL &= ",tb1.N0B321 as tb1_N0B321"
        SQL &= ",tb1.N0B322 as tb1_N0B322"
        SQL &= ",tb1.N0B323 as tb1_N0B323"
        SQL &= ",tb1.N0B324 as tb1_N0B324"
        SQL &= ",tb1.N0B325 as tb1_N0B325"
        SQL &= ",tb1.N0B326 as tb1_N0B326"
        SQL &= ",tb1.N0B327 as tb1_N0B327"
        SQL &= ",tb1.N0B328 as tb1_N0B328"
        SQL &= ",tb1.N0B329 as tb1_N0B329"
        SQL &= ",tb1.N0B330 as tb1_N0B330"
        SQL &= ",tb1.TUKI As tb1_TUKI"
        SQL &= " from NENB02 as tb1 "
        ' Both branches require a matching 保険者マスタ row and 報告マスタ.N_FPD = 1, and exclude HCD 901
        ' through 914. An empty insurer code selects every insurer in the prefecture. Year bounds
        ' are quoted with apostrophes doubled. Codes go through Val, so "13" becomes 13 and an
        ' empty or non-numeric prefecture code becomes 0.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL = SQL & " where " & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'  " & " and  " & " tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() & " and  " & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and  " & " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " & " and  " & " HCD=tb1.HCD)=1 and  " & "(tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            SQL = SQL & " where " & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'  " & " and  " & " tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() & "  " & " and  " & " tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() & " and  " & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and  " & " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " & " and  " & " HCD=tb1.HCD)=1 and  " & "(tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DNBOS22 = False

        Try
            wRS = db.ExecuteSql2(SQL, -1)
            If wRS.HasRows Then
                Do Until wRS.Read = False
                    ' New Date(0) equals Date's Nothing value, so a NULL TUKI later makes keys1
                    ' fall back to the NENDO year.
                    Dim wTuki As Date = New Date(0)
                    If IsDBNull(wRS("tb1_TUKI")) = False Then
                        wTuki = wRS("tb1_TUKI")
                    End If
                    Dim wNENDO As Date = wRS("tb1_NENDO")
                    Dim wOLDHCD As String
                    ' An OLDHCD of "0" counts as no old code. When an old code exists, it replaces
                    ' HCD in the record and in keys4. Because IIf evaluates both arguments, the
                    ' current HCD is always read as well.
                    wOLDHCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & wRS("tb1_TCD") & " and " & "HCD=" & wRS("tb1_HCD"))
                    If wOLDHCD = "0" Then
                        wOLDHCD = ""
                    End If
                    Dim wHCD As String = IIf(wOLDHCD <> "", wOLDHCD, wRS("tb1_HCD"))
                    'レコード数
                    DCNT += 1
                    'I/F用ワークを増やす
                    ReDim Preserve ary(DCNT)
                    '表示最大数を保持
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    'I／F項目の作成
                    Const wデータ区分 As String = "2"
                    ' The record header is built from these parts: two era-year characters,
                    ' "0000", the 2-digit TCD, the 3-digit HCD, "B ", "22", the data division,
                    ' today as yyMMdd, "0000", and the DIV digit. That comes to 27 characters when
                    ' DIV is one digit. Then come 34 spaces, bringing the header to 61.
                    WK = ""
                    WK = WK & GetWareki(wRS("tb1_NENDO")).Substring(5, 2)
                    WK = WK & "0000"
                    ' Zero-pads the prefecture code to two digits, e.g. 1 becomes "01". The next
                    ' line pads the insurer code to three, e.g. "5" becomes "005".
                    WK = WK & Integer.Parse(wRS("tb1_TCD")).ToString("00").ToString()
                    WK = WK & Integer.Parse(wHCD).ToString("000").ToString()
                    WK = WK & "B "
                    WK = WK & "22"
                    WK = WK & wデータ区分
                    WK = WK & Date.Today.ToString("yyMMdd").ToString()
                    WK = WK & "0000"
                    ' HCD 0, 888 and 999 always write DIV as "0". Every other insurer takes DIV
                    ' from 保険者マスタ, and "+ 0" turns the looked-up value into a number before
                    ' formatting. IIf still runs the Refer lookup in all cases.
                    WK = WK & IIf((wRS("tb1_HCD") = 0 Or wRS("tb1_HCD") = 888 Or wRS("tb1_HCD") = 999), "0", (Refer("保険者マスタ", "DIV", "TCD=" & wRS("tb1_TCD") & " And " & "HCD" & "=" & wRS("tb1_HCD")) + 0).ToString("0").ToString())
                    WK = WK & "             "
                    WK = WK & "             "
                    WK = WK & "        "
                    ' Each of the 15 amounts N0B316–N0B330 becomes 13 characters: a sign
                    ' character, "0" for zero or positive and "-" for negative, followed by the
                    ' absolute value padded to 12 digits. For example, 500 becomes "0000000000500"
                    ' and -1234 becomes "-000000001234". That makes 195 characters, so the record
                    ' totals 256 with a one-digit DIV.
                    WK = WK & IIf(wRS("tb1_N0B316") >= 0, "0" & (System.Math.Abs(Decimal.Parse(wRS("tb1_N0B316")))).ToString("000000000000"), "-" & (System.Math.Abs(Decimal.Parse(wRS("tb1_N0B316")))).ToString("000000000000"))
                    WK = WK & IIf(wRS("tb1_N0B317") >= 0, "0" & (System.Math.Abs(Decimal.Parse(wRS("tb1_N0B317")))).ToString("000000000000"), "-" & (System.Math.Abs(Decimal.Parse(wRS("tb1_N0B317")))).ToString("000000000000"))
                    WK = WK & IIf(wRS("tb1_N0B318") >= 0, "0" & (System.Math.Abs(Decimal.Parse(wRS("tb1_N0B318")))).ToString("000000000000"), "-" & (System.Math.Abs(Decimal.Parse(wRS("tb1_N0B318")))).ToString("000000000000"))
                    WK = WK & IIf(wRS("tb1_N0B319") >= 0, "0" & (System.Math.Abs(Decimal.Parse(wRS("tb1_N0B319")))).ToString("000000000000"), "-" & (System.Math.Abs(Decimal.Parse(wRS("tb1_N0B319")))).ToString("000000000000"))
                    WK = WK & IIf(wRS("tb1_N0B320") >= 0, "0" & (System.Math.Abs(Decimal.Parse(wRS("tb1_N0B320")))).ToString("000000000000"), "-" & (System.Math.Abs(Decimal.Parse(wRS("tb1_N0B320")))).ToString("000000000000"))
                    WK = WK & IIf(wRS("tb1_N0B321") >= 0, "0" & (System.Math.Abs(Decimal.Parse(wRS("tb1_N0B321")))).ToString("000000000000"), "-" & (System.Math.Abs(Decimal.Parse(wRS("tb1_N0B321")))).ToString("000000000000"))
                    WK = WK & IIf(wRS("tb1_N0B322") >= 0, "0" & (System.Math.Abs(Decimal.Parse(wRS("tb1_N0B322")))).ToString("000000000000"), "-" & (System.Math.Abs(Decimal.Parse(wRS("tb1_N0B322")))).ToString("000000000000"))
                    WK = WK & IIf(wRS("tb1_N0B323") >= 0, "0" & (System.Math.Abs(Decimal.Parse(wRS("tb1_N0B323")))).ToString("000000000000"), "-" & (System.Math.Abs(Decimal.Parse(wRS("tb1_N0B323")))).ToString("000000000000"))
                    WK = WK & IIf(wRS("tb1_N0B324") >= 0, "0" & (System.Math.Abs(Decimal.Parse(wRS("tb1_N0B324")))).ToString("000000000000"), "-" & (System.Math.Abs(Decimal.Parse(wRS("tb1_N0B324")))).ToString("000000000000"))
                    WK = WK & IIf(wRS("tb1_N0B325") >= 0, "0" & (System.Math.Abs(Decimal.Parse(wRS("tb1_N0B325")))).ToString("000000000000"), "-" & (System.Math.Abs(Decimal.Parse(wRS("tb1_N0B325")))).ToString("000000000000"))
                    WK = WK & IIf(wRS("tb1_N0B326") >= 0, "0" & (System.Math.Abs(Decimal.Parse(wRS("tb1_N0B326")))).ToString("000000000000"), "-" & (System.Math.Abs(Decimal.Parse(wRS("tb1_N0B326")))).ToString("000000000000"))
                    WK = WK & IIf(wRS("tb1_N0B327") >= 0, "0" & (System.Math.Abs(Decimal.Parse(wRS("tb1_N0B327")))).ToString("000000000000"), "-" & (System.Math.Abs(Decimal.Parse(wRS("tb1_N0B327")))).ToString("000000000000"))
                    WK = WK & IIf(wRS("tb1_N0B328") >= 0, "0" & (System.Math.Abs(Decimal.Parse(wRS("tb1_N0B328")))).ToString("000000000000"), "-" & (System.Math.Abs(Decimal.Parse(wRS("tb1_N0B328")))).ToString("000000000000"))
                    WK = WK & IIf(wRS("tb1_N0B329") >= 0, "0" & (System.Math.Abs(Decimal.Parse(wRS("tb1_N0B329")))).ToString("000000000000"), "-" & (System.Math.Abs(Decimal.Parse(wRS("tb1_N0B329")))).ToString("000000000000"))
                    WK = WK & IIf(wRS("tb1_N0B330") >= 0, "0" & (System.Math.Abs(Decimal.Parse(wRS("tb1_N0B330")))).ToString("000000000000"), "-" & (System.Math.Abs(Decimal.Parse(wRS("tb1_N0B330")))).ToString("000000000000"))
                    'キー項目の作成処理
                    If wTuki = Nothing Then
                        ' keys1 uses the TUKI year when TUKI is present and otherwise the NENDO
                        ' year.
                        keys1(DCNT) = wNENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = wTuki.ToString("yyyy")
                    End If
                    ' Maps HCD to a category key: 0 gives "121", 999 gives "122", 888 gives "123",
                    ' and every other insurer gives "221".
                    keys2(DCNT) = IIf(wRS("tb1_HCD") = 0, "121", IIf(wRS("tb1_HCD") = 999, "122", IIf(wRS("tb1_HCD") = 888, "123", "221")))
                    keys3(DCNT) = Integer.Parse(wRS("tb1_TCD")).ToString("00").ToString()
                    keys4(DCNT) = Integer.Parse(wHCD).ToString("000").ToString()
                    keys5(DCNT) = "22"
                    ' The record is stored at the same DCNT index as its keys, so ary and
                    ' keys1–keys5 stay aligned row for row.
                    ary(DCNT) = WK
                Loop
            End If
        Catch ex As Exception
            ' The original exception is kept as InnerException. Because it is rethrown, the caller
            ' never receives the False set earlier; a failure surfaces only as this exception.
            Throw New Exception("DNBOS22 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finishes or throws.
            If wRS IsNot Nothing Then
                wRS.Dispose()
            End If
        End Try
        '
        DNBOS22 = True

    End Function
End Class
End Namespace
