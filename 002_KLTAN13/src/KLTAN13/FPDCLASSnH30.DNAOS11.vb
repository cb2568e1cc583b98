' Exports NENA0 rows for a range of fiscal years and one prefecture as fixed-width text records,
' either for one insurer or for every qualifying insurer. DNAOS11 builds a SQL filter and reads
' each row through db.ExecuteSql2. For each row it looks up an old insurer code and a division
' flag in 保険者マスタ through Refer, then appends the record to ary and its key fields to keys1 to
' keys5 at the shared index DCNT. DCNT and the arrays are class state, so each call appends after
' whatever earlier calls left there.
Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class FPDCLASSnH30
    ''' <summary>
    ''' The year bounds are placed as quoted strings in a BETWEEN. Both code arguments must parse as
    ''' Long, or a FormatException is raised before the Try and so lacks the DNAOS11 prefix.
    ''' </summary>
    Function DNAOS11(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim r As OdbcDataReader = Nothing
        Dim strSELECT, str As String
        strSELECT = ""
        str = ""
        strSELECT = "select "
        ' The tb1_ aliases are the names the reader lookups below use, so renaming a column here
        ' means changing those lookups too.
        strSELECT &= " tb1.NENDO as tb1_NENDO"
        strSELECT &= ",tb1.TCD as tb1_TCD"
        strSELECT &= ",tb1.HCD as tb1_HCD"
        ' N0A151 to N0A165 are the fifteen amounts. Their order in the record comes from the
        ' concatenation order in the loop, not from this list.
        strSELECT &= ",tb1.N0A151 as tb1_N0A151"
        strSELECT &= ",tb1.N0A152 as tb1_N0A152"
        strSELECT &= ",tb1.N0A153 as tb1_N0A153"
        strSELECT &= ",tb1.N0A154 as tb1_N0A154"
        strSELECT &= ",tb1.N0A155 as tb1_N0A155"
        strSELECT &= ",tb1.N0A156 as tb1_N0A156"
        strSELECT &= ",tb1.N0A157 as tb1_N0A157"
        strSELECT &= ",tb1.N0A158 as tb1_N0A158"
        strSELECT &= ",tb1.N0A159 as tb1_N0A159"
        strSELECT &= ",tb1.N0A160 as tb1_N0A160"
        strSELECT &= ",tb1.N0A161 as tb1_N0A161"
        strSELECT &= ",tb1.N0A162 as tb1_N0A162"
        strSELECT &= ",tb1.N0A163 as tb1_N0A163"
        strSELECT &= ",tb1.N0A164 as tb1_N0A164"
        strSELECT &= ",tb1.N0A165 as tb1_N0A165"
        ' TUKI may be null and is used only to pick the year in keys1.
        strSELECT &= ",tb1.TUKI As tb1_TUKI"
        strSELECT &= " from NENA0 as tb1 "
        ' An empty insurer number selects every insurer of the prefecture that passes the master,
        ' report-flag and 901 to 914 exclusion filters.
        If (gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "") Then '全県
            ' An insurer with no 報告マスタ row makes the subquery NULL, which is not 1, so that
            ' insurer is excluded just like one whose N_FPD is not 1.
            strSELECT &= " where " & " tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' and '" & g終了年度.Replace("'", "''") & "'   and   tb1.TCD=" & Long.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Long.Parse drops leading zeros, so an insurer argument of "007" is compared as
            ' HCD=7.
            strSELECT &= " where " & " tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' and '" & g終了年度.Replace("'", "''") & "'   and   tb1.TCD=" & Long.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString & "   and   tb1.HCD=" & Long.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        ' This value stands only while the Try runs. The function ends by either returning True or
        ' throwing.
        DNAOS11 = False
        Try
            ' The reader is disposed in the Finally, whether or not the loop completes.
            r = db.ExecuteSql2(strSELECT, -1)
            If (r.HasRows = True) Then
                While (r.Read = True)
                    ' The default DateTime, 0001-01-01, marks a null TUKI and is tested again when
                    ' keys1 is chosen.
                    Dim sTUKI As DateTime = New DateTime()
                    If (IsDBNull(r("tb1_TUKI")) = False) Then
                        sTUKI = CType(r("tb1_TUKI"), DateTime)
                    End If
                    ' NENDO has no null check, so a null value throws an InvalidCastException,
                    ' which is wrapped below.
                    Dim sNENDO As DateTime = CType(r("tb1_NENDO"), DateTime)
                    ' The raw TCD and HCD values are concatenated into the filter that Refer uses
                    ' to fetch OLDHCD.
                    Dim hcd As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & r.Item("tb1_TCD") & " and " & "HCD=" & r.Item("tb1_HCD"))
                    ' An OLDHCD of "0" is treated the same as having no old code.
                    If hcd = "0" Then
                        hcd = ""
                    End If
                    ' For example, an OLDHCD of "12" becomes wHCD "12" and is written as "012" in
                    ' the record and in keys4. With no old code, the current HCD is used.
                    Dim wHCD As String = IIf(hcd <> "", hcd, r.Item("tb1_HCD"))
                    ' DCNT is incremented before the ReDim Preserve calls, so each array's new
                    ' upper bound equals DCNT and this row's entries land at index DCNT. All the
                    ' arrays grow together.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    ' The record starts with the two characters at index 5 of the wareki year,
                    ' followed by the fixed codes, TCD as 2 digits and wHCD as 3 digits. Next
                    ' comes one flag digit: "0" for HCD 0, 888 or 999, and otherwise DIV from
                    ' 保険者マスタ. Then come 34 spaces and fifteen 13-character amounts. Each amount is
                    ' a sign character, "0" or "-", followed by the 12-digit absolute value, so
                    ' -1234 becomes "-000000001234". If NENDO is before 2008-01-01, all fifteen
                    ' amounts are "0000000000000". That test compares yyyyMMdd strings, which sort
                    ' like dates because they have a fixed width.
                    str = ""
                    '行番号1から2  データ区分番号  01：データ区分番号・1行目　02:データ区分番号・2行目
                    str &= GetWareki(r.Item("tb1_NENDO")).Substring(5, 2)
                    '行番号3から6  事業実施年度
                    str &= "0000"
                    ''行番号7から8　都道府県番号
                    str &= Integer.Parse(r.Item("tb1_TCD")).ToString("00").ToString
                    '行番号9から11　保険者番号
                    str &= Integer.Parse(wHCD).ToString("000").ToString
                    '行番号12　データ項目区分 A'半角
                    str &= "A "
                    '行番号14　データ区分  '11:施設介護給付費以外   12:施設同高額診療費分  13:施設同食費分  21:居宅介護給付費等   22:居宅同食費分
                    str &= "11"
                    '行番号16　レコード種別
                    str &= "2"
                    '行番号17から22　処理年月日  'yymmdd
                    str &= Date.Today.ToString("yyMMdd").ToString
                    '行番号23から26　保険者番号 
                    str &= "0000"
                    '行番号27  0：保険者月報(費用額)の内容との突合結果に不一致がある場合   1:保険者月報(費用額)の内容との突合結果に不一致がない  国保と退職の場合は ０
                    '摘要開始行番号27から52(26byte)　1:広域前期高齢者分・これ以外   0：広域後期高齢者分
                    str &= IIf(r.Item("tb1_HCD") = 0 Or r.Item("tb1_HCD") = 888 Or r.Item("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & r.Item("tb1_TCD") & " And " & "HCD" & "=" & r.Item("tb1_HCD")) + 0).ToString("0").ToString)
                    '摘要終了
                    '行番号53から79(27byte)　FILLER
                    str &= "             "
                    '行番号80から92(13byte)　FILLER
                    str &= "             "
                    '行番号93から100　FILLER
                    str &= "        "
                    '行番号101(1byte) 01施設介護サービス給付費計 符号 (本体とする)
                    '行番号102から113(12byte)　01施設介護サービス給付費計
                    str &= If(sNENDO.ToString("yyyyMMdd") >= "20080101", IIf(r.Item("tb1_N0A151") >= 0, "0" & Math.Abs(Decimal.Parse(r.Item("tb1_N0A151"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(r.Item("tb1_N0A151"))).ToString("000000000000")), "0000000000000")
                    '行番号114(1byte) 02施設介護サービス給付費うち国定 符号 (本体とする)
                    '行番号115から126(12byte)　02施設介護サービス給付費うち国定
                    str &= If(sNENDO.ToString("yyyyMMdd") >= "20080101", IIf(r.Item("tb1_N0A152") >= 0, "0" & Math.Abs(Decimal.Parse(r.Item("tb1_N0A152"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(r.Item("tb1_N0A152"))).ToString("000000000000")), "0000000000000")
                    '行番号127(1byte) 04その他確定 符号 (本体とする)
                    '行番号128から139(12byte)　04その他確定
                    str &= If(sNENDO.ToString("yyyyMMdd") >= "20080101", IIf(r.Item("tb1_N0A153") >= 0, "0" & Math.Abs(Decimal.Parse(r.Item("tb1_N0A153"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(r.Item("tb1_N0A153"))).ToString("000000000000")), "0000000000000")
                    '行番号140(1byte) 06特定入所者介護サービス費 符号 (本体とする)
                    '行番号141から152(12byte)　06特定入所者介護サービス費
                    str &= If(sNENDO.ToString("yyyyMMdd") >= "20080101", IIf(r.Item("tb1_N0A154") >= 0, "0" & Math.Abs(Decimal.Parse(r.Item("tb1_N0A154"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(r.Item("tb1_N0A154"))).ToString("000000000000")), "0000000000000")
                    '行番号153(1byte) 07基本食事サービス費 符号 (本体とする)
                    '行番号154から165(12byte)　07基本食事サービス費
                    str &= If(sNENDO.ToString("yyyyMMdd") >= "20080101", IIf(r.Item("tb1_N0A155") >= 0, "0" & Math.Abs(Decimal.Parse(r.Item("tb1_N0A155"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(r.Item("tb1_N0A155"))).ToString("000000000000")), "0000000000000")
                    '行番号166(1byte) 08利用者負担額 符号 (本体とする)
                    '行番号167から178(12byte)　08利用者負担額
                    str &= If(sNENDO.ToString("yyyyMMdd") >= "20080101", IIf(r.Item("tb1_N0A156") >= 0, "0" & Math.Abs(Decimal.Parse(r.Item("tb1_N0A156"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(r.Item("tb1_N0A156"))).ToString("000000000000")), "0000000000000")
                    '行番号179(1byte) 09利用者負担額うち国定 符号 (本体とする)
                    '行番号180から191(12byte)　09利用者負担額うち国定
                    str &= If(sNENDO.ToString("yyyyMMdd") >= "20080101", IIf(r.Item("tb1_N0A157") >= 0, "0" & Math.Abs(Decimal.Parse(r.Item("tb1_N0A157"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(r.Item("tb1_N0A157"))).ToString("000000000000")), "0000000000000")
                    '行番号192(1byte) 17給付費（10月）
                    '行番号193から204(12byte)　17給付費（10月）
                    str &= If(sNENDO.ToString("yyyyMMdd") >= "20080101", IIf(r.Item("tb1_N0A158") >= 0, "0" & Math.Abs(Decimal.Parse(r.Item("tb1_N0A158"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(r.Item("tb1_N0A158"))).ToString("000000000000")), "0000000000000")
                    '行番号205(1byte) 18給付費（11月）
                    '行番号206から217(12byte)　18給付費（11月）
                    str &= If(sNENDO.ToString("yyyyMMdd") >= "20080101", IIf(r.Item("tb1_N0A159") >= 0, "0" & Math.Abs(Decimal.Parse(r.Item("tb1_N0A159"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(r.Item("tb1_N0A159"))).ToString("000000000000")), "0000000000000")
                    '行番号218(1byte) 19給付費（12月）
                    '行番号219から230(12byte)　19給付費（12月）
                    str &= If(sNENDO.ToString("yyyyMMdd") >= "20080101", IIf(r.Item("tb1_N0A160") >= 0, "0" & Math.Abs(Decimal.Parse(r.Item("tb1_N0A160"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(r.Item("tb1_N0A160"))).ToString("000000000000")), "0000000000000")
                    '行番号231(1byte) 20給付費（1月）
                    '行番号232から243(12byte)　20給付費（1月）
                    str &= If(sNENDO.ToString("yyyyMMdd") >= "20080101", IIf(r.Item("tb1_N0A161") >= 0, "0" & Math.Abs(Decimal.Parse(r.Item("tb1_N0A161"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(r.Item("tb1_N0A161"))).ToString("000000000000")), "0000000000000")
                    '行番号244(1byte) 21給付費（2月）
                    '行番号245から256(12byte)　21給付費（2月）
                    str &= If(sNENDO.ToString("yyyyMMdd") >= "20080101", IIf(r.Item("tb1_N0A162") >= 0, "0" & Math.Abs(Decimal.Parse(r.Item("tb1_N0A162"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(r.Item("tb1_N0A162"))).ToString("000000000000")), "0000000000000")
                    '行番号257(1byte) 22給付費（3月）
                    '行番号258から269(12byte)　22給付費（3月）
                    str &= If(sNENDO.ToString("yyyyMMdd") >= "20080101", IIf(r.Item("tb1_N0A163") >= 0, "0" & Math.Abs(Decimal.Parse(r.Item("tb1_N0A163"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(r.Item("tb1_N0A163"))).ToString("000000000000")), "0000000000000")
                    '行番号270(1byte) 23給付費（4月）
                    '行番号271から282(12byte)　23給付費（4月）
                    str &= If(sNENDO.ToString("yyyyMMdd") >= "20080101", IIf(r.Item("tb1_N0A164") >= 0, "0" & Math.Abs(Decimal.Parse(r.Item("tb1_N0A164"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(r.Item("tb1_N0A164"))).ToString("000000000000")), "0000000000000")
                    '行番号283(1byte) 24給付費（5月）
                    '行番号284から295(12byte)　24給付費（5月）
                    str &= If(sNENDO.ToString("yyyyMMdd") >= "20080101", IIf(r.Item("tb1_N0A165") >= 0, "0" & Math.Abs(Decimal.Parse(r.Item("tb1_N0A165"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(r.Item("tb1_N0A165"))).ToString("000000000000")), "0000000000000")
                    ' A null TUKI leaves the default date, so the year falls back to NENDO.
                    If (sTUKI = #1/1/0001#) Then
                        keys1(DCNT) = sNENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = sTUKI.ToString("yyyy")
                    End If
                    ' HCD 0 maps to 111, 999 to 112, 888 to 113, and every other insurer to 211.
                    keys2(DCNT) = IIf(r.Item("tb1_HCD") = 0, "111", IIf(r.Item("tb1_HCD") = 999, "112", IIf(r.Item("tb1_HCD") = 888, "113", "211")))
                    ' This uses the same 2-digit TCD form as the record, so the key matches the
                    ' record's prefecture field.
                    keys3(DCNT) = Integer.Parse(r.Item("tb1_TCD")).ToString("00").ToString
                    ' Built from wHCD like the record, so the key matches the insurer code
                    ' actually written, including any substituted old code.
                    keys4(DCNT) = Integer.Parse(wHCD).ToString("000").ToString
                    ' Matches the data category "11" written into every record built here.
                    keys5(DCNT) = "11"
                    ' The record is stored at the same index as its keys, so the index lines up
                    ' the record with its key entries.
                    ary(DCNT) = str
                End While
            End If
        Catch ex As Exception
            ' Any failure inside the Try is rethrown with the method name prefixed and the
            ' original exception kept as InnerException. Rows appended before the failure remain
            ' in the arrays and in DCNT.
            Throw New Exception("DNAOS11 " & ex.Message, ex)
        Finally
            ' r is still Nothing if ExecuteSql2 threw before returning a reader.
            If r IsNot Nothing Then
                r.Dispose()
            End If
        End Try
        ' Reached only when no exception occurred, including when the query returned no rows and
        ' nothing was appended.
        DNAOS11 = True
    End Function
End Class
End Namespace
