' Turns NENF0 rows into fixed-width text records for one prefecture code, and optionally one
' insurer code, over a range of fiscal years. Each record and its sort keys are appended to the
' class-wide arrays. DNFOS11 first checks the codes, then builds one SELECT limited to insurers
' present in 保険者マスタ, flagged N_FPD = 1 in 報告マスタ and outside codes 901 to 914. For each row it
' calls Refer to look up an old insurer code and a DIV value, writes the record into ary(DCNT) and
' fills keys1 to keys5 at the same index. DCNT is incremented and never reset here, so repeated
' calls keep appending after earlier entries.
Imports System.Web.HttpContext
Imports System.Data.Odbc
Imports System.Text.RegularExpressions
Imports System.Net.Mail
Imports System.Web
Imports KLTAN13.FPUTIL
Imports System.Math


Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    '-------------------------------------------------------------
    Public Function DNFOS11(ByVal g開始年度 As String, ByVal g終了年度 As String,
                           ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim ret As Boolean = False
        Dim wk As String = ""

        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= ",tb1.N0F151 as tb1_N0F151"
        sql &= ",tb1.N0F152 as tb1_N0F152"
        sql &= ",tb1.N0F153 as tb1_N0F153"
        sql &= ",tb1.N0F154 as tb1_N0F154"
        sql &= ",tb1.N0F155 as tb1_N0F155"
        sql &= ",tb1.N0F156 as tb1_N0F156"
        sql &= ",tb1.N0F157 as tb1_N0F157"
        sql &= ",tb1.N0F158 as tb1_N0F158"
        sql &= ",tb1.N0F159 as tb1_N0F159"
        sql &= ",tb1.N0F160 as tb1_N0F160"
        sql &= ",tb1.N0F161 as tb1_N0F161"
        sql &= ",tb1.N0F162 as tb1_N0F162"
        sql &= ",tb1.N0F163 as tb1_N0F163"
        sql &= ",tb1.N0F164 as tb1_N0F164"
        sql &= ",tb1.N0F165 as tb1_N0F165"
        sql &= ",tb1.TUKI As tb1_TUKI"
        sql &= " from NENF0 as tb1 "
        ' NENF0に金額が1つでも設定されている場合にデータ出力する前提

        If Not Regex.IsMatch(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, "^[0-9]+$") OrElse (gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <> "" AndAlso Not Regex.IsMatch(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, "^[0-9]+$")) Then
            ' The prefecture code, and the insurer code when one is given, are pasted into the SQL
            ' without quotes, so both must be digits only; an empty prefecture code fails the
            ' pattern and also throws.
            Throw New ArgumentException("DNFOS11 invalid code")
        End If

        ' An empty insurer code selects every insurer of the prefecture, and a given one adds
        ' tb1.HCD to the same filter. The year bounds are quoted with embedded single quotes
        ' doubled, so 20'0 becomes 20''0 inside the literal.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql &= " where " _
            & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'  " _
                & " and " _
                & "  tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & _
                    " and " & _
                        "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and " _
                & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            sql &= " where " _
            & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "'  " _
                & " and " _
                & "  tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & _
                  "   and " _
                & "  tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & _
                " and " & _
                  "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                & " and " _
                & "  (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        ret = False
        Try
            dr = db.ExecuteSql2(sql, -1)
            If dr.HasRows Then
                While dr.Read
                    ' New Date(0) equals Date.MinValue, which the keys1 step below uses to detect
                    ' a NULL TUKI.
                    Dim d1 As Date = New Date(0)

                    If Not IsDBNull(dr("tb1_TUKI")) Then
                        d1 = CDate(dr("tb1_TUKI"))
                    End If

                    ' dtNENDO and d1 are read from each row, so every row of this call gets its
                    ' own year cutoff and its own year sort key.
                    Dim dtNENDO As Date = dr("tb1_NENDO")

                    '引き継ぎ元の保険者番号をHITを返す'古い保険者番号も見る
                    wk = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    ' A stored OLDHCD of "0" counts as no old code, so the row's own HCD is used.
                    If wk = "0" Then
                        wk = ""
                    End If

                    ' strHCD feeds both the 3-digit insurer part of the record and keys4; for
                    ' example, OLDHCD 7 on a row with HCD 12 gives 007 in both places.
                    Dim strHCD As String
                    '旧保険者番号が設定されていれば旧保険者番号出力
                    strHCD = IIf(wk <> "", wk, dr("tb1_HCD"))

                    ' DCNT is advanced before the resize, so the new row lands at index DCNT.
                    ' ReDim Preserve keeps all earlier entries, and the arrays are resized
                    ' together so they stay index-aligned.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' From here the sql variable is reused as the output record buffer; the query
                    ' text is no longer needed once the reader is open.
                    sql = ""
                    '年度をセット
                    sql &= GetWareki(dr("tb1_NENDO")).Substring(5, 2)

                    'policy_Noをセット（上２桁）
                    sql &= "0000"
                    ' After the two-character year taken from GetWareki come 0000, the prefecture
                    ' code padded to 2 digits and the insurer code padded to 3; for example, TCD
                    ' 13 with strHCD 7 gives 000013007.
                    sql &= Int32.Parse(dr("tb1_TCD")).ToString("00").ToString

                    'policy_Noをセット（下３桁）
                    sql &= Int32.Parse(strHCD).ToString("000").ToString

                    '識別符号をセット
                    sql &= "F "

                    'データ区分をセット
                    sql &= "11"

                    '連番
                    sql &= "2"

                    '処理年月日をセット
                    sql &= Date.Today.ToString("yyMMdd").ToString

                    '処理件数をセット（補正後件数)
                    sql &= "0000"

                    ' The DIV digit is "0" for insurer codes 0, 888 and 999; otherwise the DIV
                    ' value from 保険者マスタ is made numeric by adding 0 and formatted without
                    ' decimals. IIf evaluates both branches, so Refer runs for those three codes
                    ' too. This lookup uses the row's current HCD, not strHCD.
                    sql &= IIf(dr("tb1_HCD") = 0 _
                             Or dr("tb1_HCD") = 888 _
                             Or dr("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " And " & "HCD" & "=" & dr("tb1_HCD")) + 0).ToString("0").ToString)


                    '空白セット
                    sql &= "             "
                    sql &= "             "
                    ' The three blank runs total 34 spaces. Each of the fifteen amount fields
                    ' after them is 13 characters: a sign character (0 or -) and then the absolute
                    ' value padded to at least 12 digits, so -1234 gives -000000001234 and 1234
                    ' gives 0000000001234. Fixed-width yyyyMMdd strings compare like dates, so
                    ' only years dated on or before 2001-01-01 carry amounts, and later years get
                    ' thirteen zeros per field.
                    sql &= "        "

                    '存医療費　現金給付計
                    sql &= If(dtNENDO.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_N0F151") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F151"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F151"))).ToString("000000000000")), "0000000000000")

                    '存医療費　現物給付計
                    sql &= If(dtNENDO.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_N0F152") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F152"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F152"))).ToString("000000000000")), "0000000000000")

                    '存医療費　総合計
                    sql &= If(dtNENDO.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_N0F153") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F153"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F153"))).ToString("000000000000")), "0000000000000")

                    '新医療費　現金給付計
                    sql &= If(dtNENDO.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_N0F154") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F154"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F154"))).ToString("000000000000")), "0000000000000")

                    '新医療費　現物給付計
                    sql &= If(dtNENDO.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_N0F155") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F155"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F155"))).ToString("000000000000")), "0000000000000")

                    '新医療費　総合計
                    sql &= If(dtNENDO.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_N0F156") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F156"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F156"))).ToString("000000000000")), "0000000000000")

                    '入院　現金給付計
                    sql &= If(dtNENDO.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_N0F157") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F157"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F157"))).ToString("000000000000")), "0000000000000")

                    '入院　現物給付計
                    sql &= If(dtNENDO.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_N0F158") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F158"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F158"))).ToString("000000000000")), "0000000000000")

                    '入院　総合計
                    sql &= If(dtNENDO.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_N0F159") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F159"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F159"))).ToString("000000000000")), "0000000000000")

                    '外来　現金給付計
                    sql &= If(dtNENDO.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_N0F160") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F160"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F160"))).ToString("000000000000")), "0000000000000")

                    '外来　現物給付計
                    sql &= If(dtNENDO.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_N0F161") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F161"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F161"))).ToString("000000000000")), "0000000000000")

                    '外来　総合計
                    sql &= If(dtNENDO.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_N0F162") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F162"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F162"))).ToString("000000000000")), "0000000000000")

                    '訪問看護療養費 現金給付計
                    sql &= If(dtNENDO.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_N0F163") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F163"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F163"))).ToString("000000000000")), "0000000000000")

                    '訪問看護療養費 現物給付計
                    sql &= If(dtNENDO.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_N0F164") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F164"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F164"))).ToString("000000000000")), "0000000000000")

                    '訪問看護療養費 総合計
                    sql &= If(dtNENDO.ToString("yyyyMMdd") <= "20010101", IIf(dr("tb1_N0F165") >= 0, "0" & Math.Abs(Decimal.Parse(dr("tb1_N0F165"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr("tb1_N0F165"))).ToString("000000000000")), "0000000000000")
                    ' keys1 is the year of TUKI when present, else the year of NENDO; for example,
                    ' a NULL TUKI with NENDO 1999-04-01 gives 1999.
                    If d1 = Date.MinValue Then
                        keys1(DCNT) = dtNENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = d1.ToString("yyyy")
                    End If

                    ' keys2 is chosen from the current HCD: 0 gives 161, 999 gives 162, 888 gives
                    ' 163, and any other code gives 261.
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "161", IIf(dr("tb1_HCD") = 999, "162", IIf(dr("tb1_HCD") = 888, "163", "261")))
                    ' keys3, keys4 and keys5 mirror the padded prefecture code, the padded insurer
                    ' code and the 11 data section written into the record header.
                    keys3(DCNT) = Int32.Parse(dr("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Int32.Parse(strHCD).ToString("000").ToString
                    keys5(DCNT) = "11"
                    ' The finished record shares index DCNT with its keys.
                    ary(DCNT) = sql
                End While
            End If

            ' This line is reached only after every row is stored; any failure is rethrown below,
            ' so the function returns True whenever it returns at all.
            ret = True
        Catch ex As Exception
            ' The original exception is kept as InnerException, and its message is prefixed with
            ' DNFOS11.
            Throw New Exception("DNFOS11 " & ex.Message, ex)
        Finally
            ' Finally disposes the reader both on success and on error; dr stays Nothing if
            ' ExecuteSql2 threw.
            If dr IsNot Nothing Then
                dr.Dispose()
            End If

        End Try


        Return ret

    End Function


End Class
End Namespace
