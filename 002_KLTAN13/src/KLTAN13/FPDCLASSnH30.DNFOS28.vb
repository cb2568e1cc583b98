' Reads yearly rows of NENF02 for one prefecture code, and optionally one insurer code, and turns
' each row into a fixed-width text record plus sort keys. DNFOS28 validates the codes, builds the
' SQL, reads rows through db.ExecuteSql2 and looks up extra fields through Refer. Results are
' appended to the class-level arrays ary and keys1 to keys5, and the counter DCNT is shared with
' the rest of the class. Each call adds rows after whatever earlier calls stored.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    '群開始などに使用するキー項目配列

    Function DNFOS28(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' rno becomes True only after the whole read finishes, because any failure throws instead
        ' of returning False.
        Dim rno As Boolean
        Dim r As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim s As String = ""

        'コードは数値のみ許可
        Dim n As Long
        ' The prefecture code, and the insurer code when one is given, go into the SQL unquoted,
        ' so both must parse as Long. For example "13" passes, while "13 or 1=1" throws before any
        ' query runs.
        If Not Long.TryParse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, n) OrElse (gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <> "" AndAlso Not Long.TryParse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, n)) Then
            Throw New ArgumentException("DNFOS28 invalid code")
        End If

        'SQL文の生成
        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"

        sql &= ",tb1.N0F406 as tb1_N0F406"
        sql &= ",tb1.N0F407 as tb1_N0F407"
        sql &= ",tb1.N0F408 as tb1_N0F408"
        sql &= ",tb1.N0F409 as tb1_N0F409"
        sql &= ",tb1.N0F410 as tb1_N0F410"
        sql &= ",tb1.N0F411 as tb1_N0F411"
        sql &= ",tb1.N0F412 as tb1_N0F412"
        sql &= ",tb1.N0F413 as tb1_N0F413"
        sql &= ",tb1.N0F414 as tb1_N0F414"
        sql &= ",tb1.N0F415 as tb1_N0F415"
        sql &= ",tb1.N0F416 as tb1_N0F416"
        sql &= ",tb1.N0F417 as tb1_N0F417"
        sql &= ",tb1.N0F418 as tb1_N0F418"
        sql &= ",tb1.N0F419 as tb1_N0F419"
        sql &= ",tb1.N0F420 as tb1_N0F420"
        sql &= ",tb1.TUKI As tb1_TUKI"
        sql &= " from NENF02 as tb1 "

        ' An empty insurer code selects every insurer in the prefecture; otherwise the same filter
        ' is narrowed by tb1.HCD.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql &= " where "
            sql &= " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' "
            sql &= "  and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & ""

            ' A row is kept only if its insurer exists in 保険者マスタ and its 報告マスタ entry has N_FPD=1.
            ' Insurer codes 901 to 914 are left out.
            sql &= " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " & _
                    " tb1.HCD and TCD=tb1.TCD) "
            sql &= " " & _
                   "and   (select N_FPD from 報告マスタ" & _
                   " where TCD=tb1.TCD  " & _
                   " and   HCD=tb1.HCD)=1" & _
                   " and " & _
                   " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and " & _
                    "tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and " & _
                     "tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913'" & _
                    " and tb1.HCD<>'914')"
        Else
            sql &= " where "
            sql &= " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' "
            sql &= "  and   tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & ""
            sql &= "   and   tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & ""

            sql &= " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " & _
                    " tb1.HCD and TCD=tb1.TCD) "
            sql &= " " & _
                   "and   (select N_FPD from 報告マスタ" & _
                   " where TCD=tb1.TCD  " & _
                   " and   HCD=tb1.HCD)=1" & _
                   " and " & _
                   " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and " & _
                    "tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and " & _
                     "tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913'" & _
                    " and tb1.HCD<>'914') "
        End If

        rno = False

        Try
            ' Any error from the query or from formatting a row is caught below and rethrown with
            ' the method name prefixed.
            r = db.ExecuteSql2(sql, -1)

            If r.HasRows Then
                'データがある場合
                Do Until r.Read = False

                    ' A null TUKI leaves 月 at the default Date, which the key step later uses to
                    ' fall back to the NENDO year.
                    Dim 月 As Date = New Date
                    If Not IsDBNull(r("tb1_TUKI")) Then
                        月 = r("tb1_TUKI")
                    End If
                    Dim 年度 As Date = r("tb1_NENDO")

                    'HCD
                    s = Refer("保険者マスタ", "OLDHCD", "TCD=" & r("tb1_TCD") & " and " & "HCD=" & r("tb1_HCD"))
                    ' A stored OLDHCD of "0" counts as no old code, so H falls back to the row's
                    ' own HCD.
                    If s = "0" Then s = ""
                    Dim H As String = IIf(s <> "", s, r("tb1_HCD"))

                    ' DCNT is advanced before the arrays grow, so each row lands at the new DCNT
                    ' index and all the arrays keep the same length.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT) '保険者ソートキー
                    ReDim Preserve keys5(DCNT)


                    'データセット
                    'データ行
                    s = "" 'データ行
                    ' Takes the two characters starting at index 5 of GetWareki's result for
                    ' NENDO, followed by four zeros.
                    s &= GetWareki(r("tb1_NENDO")).Substring(5, 2) '１　年度
                    s &= "0000"

                    s &= Int32.Parse(r("tb1_TCD")).ToString("00").ToString '２　都道府県コード
                    s &= Int32.Parse(H).ToString("000").ToString '３　保険者番号
                    s &= "F " '４　表示元号
                    s &= "28"  '５　データ識別コード
                    s &= "2" '６　データ区分
                    s &= Date.Today.ToString("yyMMdd").ToString() '７　集計年月日
                    s &= "0000"  '８　報告月
                    ' HCD 0, 888 and 999 get "0"; any other insurer takes its DIV value from
                    ' 保険者マスタ, formatted with no leading zeros.
                    s &= IIf((r("tb1_HCD") = 0) Or (r("tb1_HCD") = 888) Or (r("tb1_HCD") = 999), "0", (Refer("保険者マスタ", "DIV", "TCD=" & r("tb1_TCD") & " And " & "HCD" & "=" & r("tb1_HCD")) + 0).ToString("0").ToString()) '９　医療保険制度区分
                    ' 13 + 13 + 8 = 34 blanks. With a one-digit DIV, the header comes to 61
                    ' characters.
                    s &= "             "
                    s &= "             "
                    s &= "        " '10　予備（空白）

                    ' Each of the 15 amounts takes 13 characters: a sign of "0" or "-", then the
                    ' absolute value padded to 12 digits. For example, -1234 becomes
                    ' "-000000001234" and 56 becomes "0000000000056", so a full line is 61 + 195 =
                    ' 256 characters.
                    s &= IIf((r("tb1_N0F406") + 0) >= 0, "0" & (Math.Abs(Decimal.Parse(r("tb1_N0F406") + 0))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(r("tb1_N0F406") + 0))).ToString("000000000000"))
                    s &= IIf((r("tb1_N0F407") + 0) >= 0, "0" & (Math.Abs(Decimal.Parse(r("tb1_N0F407") + 0))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(r("tb1_N0F407") + 0))).ToString("000000000000"))
                    s &= IIf((r("tb1_N0F408") + 0) >= 0, "0" & (Math.Abs(Decimal.Parse(r("tb1_N0F408") + 0))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(r("tb1_N0F408") + 0))).ToString("000000000000"))
                    s &= IIf((r("tb1_N0F409") + 0) >= 0, "0" & (Math.Abs(Decimal.Parse(r("tb1_N0F409") + 0))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(r("tb1_N0F409") + 0))).ToString("000000000000"))
                    s &= IIf((r("tb1_N0F410") + 0) >= 0, "0" & (Math.Abs(Decimal.Parse(r("tb1_N0F410") + 0))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(r("tb1_N0F410") + 0))).ToString("000000000000"))
                    s &= IIf((r("tb1_N0F411") + 0) >= 0, "0" & (Math.Abs(Decimal.Parse(r("tb1_N0F411") + 0))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(r("tb1_N0F411") + 0))).ToString("000000000000"))
                    s &= IIf((r("tb1_N0F412") + 0) >= 0, "0" & (Math.Abs(Decimal.Parse(r("tb1_N0F412") + 0))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(r("tb1_N0F412") + 0))).ToString("000000000000"))
                    s &= IIf((r("tb1_N0F413") + 0) >= 0, "0" & (Math.Abs(Decimal.Parse(r("tb1_N0F413") + 0))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(r("tb1_N0F413") + 0))).ToString("000000000000"))
                    s &= IIf((r("tb1_N0F414") + 0) >= 0, "0" & (Math.Abs(Decimal.Parse(r("tb1_N0F414") + 0))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(r("tb1_N0F414") + 0))).ToString("000000000000"))
                    s &= IIf((r("tb1_N0F415") + 0) >= 0, "0" & (Math.Abs(Decimal.Parse(r("tb1_N0F415") + 0))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(r("tb1_N0F415") + 0))).ToString("000000000000"))
                    s &= IIf((r("tb1_N0F416") + 0) >= 0, "0" & (Math.Abs(Decimal.Parse(r("tb1_N0F416") + 0))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(r("tb1_N0F416") + 0))).ToString("000000000000"))
                    s &= IIf((r("tb1_N0F417") + 0) >= 0, "0" & (Math.Abs(Decimal.Parse(r("tb1_N0F417") + 0))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(r("tb1_N0F417") + 0))).ToString("000000000000"))
                    s &= IIf((r("tb1_N0F418") + 0) >= 0, "0" & (Math.Abs(Decimal.Parse(r("tb1_N0F418") + 0))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(r("tb1_N0F418") + 0))).ToString("000000000000"))
                    s &= IIf((r("tb1_N0F419") + 0) >= 0, "0" & (Math.Abs(Decimal.Parse(r("tb1_N0F419") + 0))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(r("tb1_N0F419") + 0))).ToString("000000000000"))
                    s &= IIf((r("tb1_N0F420") + 0) >= 0, "0" & (Math.Abs(Decimal.Parse(r("tb1_N0F420") + 0))).ToString("000000000000"), "-" & (Math.Abs(Decimal.Parse(r("tb1_N0F420") + 0))).ToString("000000000000"))


                    ' #12:00:00 AM# equals a new Date, so this branch means TUKI was null and the
                    ' year comes from NENDO.
                    If 月 = #12:00:00 AM# Then
                        keys1(DCNT) = 年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = 月.ToString("yyyy")
                    End If

                    ' The key orders insurers 0, 999 and 888 first, as 161, 162 and 163, ahead of
                    ' all others at 261.
                    keys2(DCNT) = IIf(r("tb1_HCD") = 0, "161", IIf(r("tb1_HCD") = 999, "162", IIf(r("tb1_HCD") = 888, "163", "261"))) '医療保険制度区分
                    keys3(DCNT) = Int32.Parse(r("tb1_TCD")).ToString("00").ToString '２　都道府県コード
                    ' The insurer key uses H, so a row with an old code sorts under that code,
                    ' matching the number written into the record.
                    keys4(DCNT) = Int32.Parse(H).ToString("000").ToString '３　保険者番号
                    keys5(DCNT) = "28"

                    ary(DCNT) = s

                Loop

            End If

        Catch ex As Exception
            ' The original exception stays as InnerException, so the failing row's cause is not
            ' lost.
            Throw New Exception("DNFOS28 " & ex.Message, ex)
        Finally
            If r IsNot Nothing Then r.Dispose()
        End Try

        ' This is reached only when no exception escaped, including when the query returned no
        ' rows and nothing was appended.
        rno = True
        Return rno

    End Function

End Class
End Namespace
