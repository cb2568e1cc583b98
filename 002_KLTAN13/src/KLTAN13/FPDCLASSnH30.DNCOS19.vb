' Builds record-type 19 fixed-width text lines from NENC03 rows for one prefecture code over a
' range of years, optionally narrowed to one insurer, and appends them to arrays held by the
' class. DNCOS19 first builds the SELECT and runs it through db.ExecuteSql2. It then reads the
' rows once, calling Refer on 保険者マスタ for each row to get a legacy insurer code and a DIV value.
' Each row grows ary and keys0 to keys5 by one slot at index DCNT; nothing here resets the counter
' or the arrays, so they carry over between calls.
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    '団体単位データ作成(19) 
    Public Function DNCOS19(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' dr1 starts as Nothing so that the Finally block only disposes a reader that was actually
        ' opened.
        Dim dr1 As System.Data.Odbc.OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim szk As String = ""

        ' Every column is aliased with a tb1_ prefix, and all reads below use those aliases.
        SQL = "select "
        'テーブル１
        SQL &= " tb1.NENDO as tb1_NENDO"
        SQL &= ",tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"
        SQL &= ",tb1.N0C271 as tb1_N0C271"
        SQL &= ",tb1.N0C272 as tb1_N0C272"
        SQL &= ",tb1.N0C273 as tb1_N0C273"
        SQL &= ",tb1.N0C274 as tb1_N0C274"
        SQL &= ",tb1.N0C275 as tb1_N0C275"
        SQL &= ",tb1.N0C276 as tb1_N0C276"
        SQL &= ",tb1.N0C277 as tb1_N0C277"
        SQL &= ",tb1.N0C278 as tb1_N0C278"
        SQL &= ",tb1.N0C279 as tb1_N0C279"
        SQL &= ",tb1.N0C280 as tb1_N0C280"
        SQL &= ",tb1.N0C281 as tb1_N0C281"
        SQL &= ",tb1.N0C282 as tb1_N0C282"
        SQL &= ",tb1.N0C283 as tb1_N0C283"
        SQL &= ",tb1.N0C284 as tb1_N0C284"
        SQL &= ",tb1.N0C285 as tb1_N0C285"
        SQL &= ",tb1.TUKI As tb1_TUKI"
        SQL &= " from NENC03 as tb1 "
        ' A blank insurer number selects every insurer under the prefecture; otherwise HCD must
        ' also match. Both branches require a matching 保険者マスタ row and N_FPD = 1 in 報告マスタ, and they
        ' exclude HCD 901 to 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Single quotes in the year strings are doubled to keep the literals intact. TCD goes
            ' through Val, so "13" becomes 13 and text with no leading digits becomes 0. The 報告マスタ
            ' subquery is compared as a scalar, so it must return at most one row per TCD/HCD
            ' pair.
            SQL &= " where " _
                 & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " & "  and " _
                & "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString + " and " _
                & "  EXISTS(SELECT HCD FROM 保険者マスタ" _
                          & " WHERE HCD =  tb1.HCD" _
                            & " and TCD=tb1.TCD) " + " and " _
                & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" + " and " _
                & " (tb1.HCD<>'901'" _
                & " and tb1.HCD<>'902'" _
                & " and tb1.HCD<>'903'" _
                & " and tb1.HCD<>'904'" _
                & " and tb1.HCD<>'905'" _
                & " and tb1.HCD<>'906'" _
                & " and tb1.HCD<>'907'" _
                & " and tb1.HCD<>'908'" _
                & " and tb1.HCD<>'909'" _
                & " and tb1.HCD<>'910'" _
                & " and tb1.HCD<>'911'" _
                & " and tb1.HCD<>'912'" _
                & " and tb1.HCD<>'913'" _
                & " and tb1.HCD<>'914')"
        Else
            SQL &= " where " _
                 & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " & "  and " _
                 & "  tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString + "   and " _
                 & "  tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString + " and " _
                 & "  EXISTS(SELECT HCD FROM 保険者マスタ" _
                            & " WHERE HCD =  tb1.HCD" _
                            & " and TCD=tb1.TCD) " + " and " _
                & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" + " and " _
                & " (tb1.HCD<>'901'" _
                & " and tb1.HCD<>'902'" _
                & " and tb1.HCD<>'903'" _
                & " and tb1.HCD<>'904'" _
                & " and tb1.HCD<>'905'" _
                & " and tb1.HCD<>'906'" _
                & " and tb1.HCD<>'907'" _
                & " and tb1.HCD<>'908'" _
                & " and tb1.HCD<>'909'" _
                & " and tb1.HCD<>'910'" _
                & " and tb1.HCD<>'911'" _
                & " and tb1.HCD<>'912'" _
                & " and tb1.HCD<>'913'" _
                & " and tb1.HCD<>'914') "
        End If
        ' Starts as False, but an exception below is rethrown rather than returned, so a caller
        ' only ever sees True.
        DNCOS19 = False
        Try
            dr1 = db.ExecuteSql2(SQL, -1)

            If dr1.HasRows Then
                While dr1.Read
                    Dim k作成年月 As Date = New Date
                    ' A null TUKI leaves the default Date value, which is tested again when keys1
                    ' is chosen.
                    If Not IsDBNull(dr1("tb1_TUKI")) Then
                        k作成年月 = dr1("tb1_TUKI")
                    End If
                    Dim i実施年月 As Date = dr1("tb1_NENDO")


                    ' An OLDHCD of "0" counts as no legacy code.
                    Dim oHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr1("tb1_TCD") & " and " & "HCD=" & dr1("tb1_HCD"))
                    If oHCD = "0" Then
                        oHCD = ""
                    End If
                    ' The legacy code wins when present: for HCD 12 with OLDHCD 34, the insurer
                    ' field becomes "034".
                    Dim wHCD7 As String = IIf(oHCD <> "", oHCD, dr1("tb1_HCD"))


                    ' DCNT is incremented before the resize, so this row's line and keys all land
                    ' at the same new index.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    'HD部
                    szk = ""
                    '共通部 
                    szk &= GetWareki(CStr(dr1("tb1_NENDO"))).Substring(5, 2) '2.診療年月（和暦年月） 99XX 
                    szk &= "0000" '4.レセプト番号 
                    ' TCD is zero-padded to two digits (1 becomes "01"), and the insurer code to
                    ' three digits on the next line.
                    szk &= Integer.Parse(dr1("tb1_TCD")).ToString("00").ToString() '6.公費負担者番号 99XX00 
                    szk &= Integer.Parse(wHCD7).ToString("000").ToString() '3.保険者番号（証記号） 999XXX0 
                    szk &= "C " '2.業務区分コード（国保団体C） 中扱い（団体入力(19)を起票） 
                    szk &= "19" '2.レコード種別コード 19XX 
                    szk &= "2" '1.データ識別区分 1 
                    ' The processing date is today's date as yyMMdd, so identical data produces
                    ' different lines on different days.
                    szk &= Date.Today.ToString("yyMMdd").ToString() '6.処理年月日 西暦 99XXXX2 
                    ' After these zeros comes the DIV field: "0" for HCD 0, 888 or 999, otherwise
                    ' DIV from 保険者マスタ rounded to whole digits. IIf evaluates both arguments, so
                    ' the DIV lookup and CDbl run even when the result is "0".
                    szk &= "0000" '4.党から開始番号 999932XXXX 
                    '該当データM1分
                    szk = szk & IIf((dr1("tb1_HCD") = 0 Or dr1("tb1_HCD") = 888 Or dr1("tb1_HCD") = 999), "0", (CDbl(Refer("保険者マスタ", "DIV", "TCD=" & dr1("tb1_TCD") & " And " _
                                                                                               & "HCD" & "=" & dr1("tb1_HCD"))) + 0).ToString("0").ToString())
                    ' Two 13-character and one 8-character blank fields follow, 34 spaces in all.
                    szk = szk & "             " '13.（予備） 
                    szk = szk & "             " '13.（予備） 
                    ' Fifteen amounts follow, N0C271 through N0C285 in order, each 13 characters
                    ' wide: "0" or "-" for the sign, then the absolute value zero-padded to 12
                    ' digits. For example, 120 gives "0000000000120" and -45 gives
                    ' "-000000000045".
                    szk = szk & "        " '8.処理回数 

                    '被保険者数（合計）
                    szk = szk & IIf((dr1("tb1_N0C271") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr1("tb1_N0C271") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1("tb1_N0C271") + 0)).ToString("000000000000")) '12.A級 

                    '被保険者被扶養者_医療給付
                    szk = szk & IIf((dr1("tb1_N0C272") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr1("tb1_N0C272") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1("tb1_N0C272") + 0)).ToString("000000000000")) '12.A級 
                    '被保険者被扶養者_入院外
                    szk = szk & IIf((dr1("tb1_N0C273") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr1("tb1_N0C273") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1("tb1_N0C273") + 0)).ToString("000000000000")) '12.A級 
                    '被保険者被扶養者_歯科(加算含)
                    szk = szk & IIf((dr1("tb1_N0C274") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr1("tb1_N0C274") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1("tb1_N0C274") + 0)).ToString("000000000000")) '12.A級 
                    '被保険者被扶養者_入院
                    szk = szk & IIf((dr1("tb1_N0C275") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr1("tb1_N0C275") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1("tb1_N0C275") + 0)).ToString("000000000000")) '12.A級 
                    '被保険者被扶養者_入院
                    szk = szk & IIf((dr1("tb1_N0C276") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr1("tb1_N0C276") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1("tb1_N0C276") + 0)).ToString("000000000000")) '12.A級 
                    '高額(再掲)(被保険者被扶養者_)
                    szk = szk & IIf((dr1("tb1_N0C277") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr1("tb1_N0C277") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1("tb1_N0C277") + 0)).ToString("000000000000")) '12.A級 

                    '食事(被保険者被扶養者_	医療給付)
                    szk = szk & IIf((dr1("tb1_N0C278") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr1("tb1_N0C278") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1("tb1_N0C278") + 0)).ToString("000000000000")) '12.A級 
                    '食事(被保険者被扶養者_	入院外)
                    szk = szk & IIf((dr1("tb1_N0C279") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr1("tb1_N0C279") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1("tb1_N0C279") + 0)).ToString("000000000000")) '12.A級 
                    '食事(被保険者被扶義者_	歯科)-
                    szk = szk & IIf((dr1("tb1_N0C280") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr1("tb1_N0C280") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1("tb1_N0C280") + 0)).ToString("000000000000")) '12.A級 
                    '食事(被保険者被扶養者_	入院)
                    szk = szk & IIf((dr1("tb1_N0C281") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr1("tb1_N0C281") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1("tb1_N0C281") + 0)).ToString("000000000000")) '12.A級 

                    '高額(再掲)(食事(被保険者被扶養者_	入院))
                    szk = szk & IIf((dr1("tb1_N0C282") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr1("tb1_N0C282") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1("tb1_N0C282") + 0)).ToString("000000000000")) '12.A級 

                    '新生児(被保険者被扶義者_	入院)
                    szk = szk & IIf((dr1("tb1_N0C283") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr1("tb1_N0C283") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1("tb1_N0C283") + 0)).ToString("000000000000")) '12.A級 
                    '高額(再掲)(新生児(被保険者被扶義者_	入院))
                    szk = szk & IIf((dr1("tb1_N0C284") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr1("tb1_N0C284") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1("tb1_N0C284") + 0)).ToString("000000000000")) '12.A級 
                    '高額(再掲)(大学生情報(被保険者被扶義者_	入院))
                    szk = szk & IIf((dr1("tb1_N0C285") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(dr1("tb1_N0C285") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr1("tb1_N0C285") + 0)).ToString("000000000000")) '12.A級 

                    ' #12:00:00 AM# equals the default Date, so a null TUKI falls back to the year
                    ' of NENDO.
                    If k作成年月 = #12:00:00 AM# Then
                        keys1(DCNT) = i実施年月.ToString("yyyy")
                    Else
                        keys1(DCNT) = k作成年月.ToString("yyyy")
                    End If
                    ' HCD 0 maps to "131", 999 to "132", 888 to "133", and any other HCD to "231".
                    keys2(DCNT) = IIf(dr1("tb1_HCD") = 0, "131", IIf(dr1("tb1_HCD") = 999, "132", IIf(dr1("tb1_HCD") = 888, "133", "231")))
                    keys3(DCNT) = Integer.Parse(dr1("tb1_TCD")).ToString("00").ToString()
                    ' keys3 and keys4 repeat the prefecture and insurer fields of the line, with
                    ' the same padding.
                    keys4(DCNT) = Integer.Parse(wHCD7).ToString("000").ToString()
                    keys5(DCNT) = "19" '1.レコード種別コード
                    ' ary holds the finished line at the same index as its keys.
                    ary(DCNT) = szk

                End While
            End If
        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("DNCOS19 " & ex.Message, ex)
        Finally
            ' Runs on success and on failure, so the reader is released before any exception
            ' leaves the method.
            If dr1 IsNot Nothing Then dr1.Dispose()
        End Try
        ' Reached only when every row has been formatted; a query that returns no rows also ends
        ' here with True.
        DNCOS19 = True
    End Function
End Class
End Namespace
