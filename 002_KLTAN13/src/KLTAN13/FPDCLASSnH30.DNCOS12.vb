' Queries NENC0 rows for a range of years and a prefecture, optionally narrowed to one insurer,
' and turns each row into one fixed-width text record. Each record is appended to the class's
' shared arrays ary and keys1 to keys5 at the index given by the shared counter DCNT.
' Index-aligned sort values are stored alongside each record. Two small helpers escape or
' normalise the values placed into the query text.
Imports System.Web
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Because the Catch always rethrows, this either returns True after every row has been
    ''' appended or throws; it never returns False.
    ''' </summary>
    Public Function DNCOS12(ByVal g開始年度 As String,
        ByVal g終了年度 As String,
        ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
        ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim drTbl As OdbcDataReader = Nothing
        Dim USQL As String = ""
        Dim USQL1 As String = ""
        Dim dtMin As Date

        USQL = "select "
        USQL &= " tb1.NENDO as tb1_NENDO"       '-- 年度
        USQL &= ",tb1.TCD as tb1_TCD"           '-- 都道府県番号
        USQL &= ",tb1.HCD as tb1_HCD"           '-- 保険者番号
        USQL &= ",tb1.N0C166 as tb1_N0C166"
        USQL &= ",tb1.N0C167 as tb1_N0C167"
        USQL &= ",tb1.N0C168 as tb1_N0C168"
        USQL &= ",tb1.N0C169 as tb1_N0C169"
        USQL &= ",tb1.N0C170 as tb1_N0C170"
        USQL &= ",tb1.N0C171 as tb1_N0C171"
        USQL &= ",tb1.N0C172 as tb1_N0C172"
        USQL &= ",tb1.N0C173 as tb1_N0C173"
        USQL &= ",tb1.N0C174 as tb1_N0C174"
        USQL &= ",tb1.N0C175 as tb1_N0C175"
        USQL &= ",tb1.N0C176 as tb1_N0C176"
        USQL &= ",tb1.N0C177 as tb1_N0C177"
        USQL &= ",tb1.TUKI As tb1_TUKI"         '-- 集計対象の末月

        USQL &= " from NENC0 as tb1 "

        ' An empty insurer number selects every insurer of the prefecture. Both branches keep only
        ' rows whose insurer is in 保険者マスタ and whose 報告マスタ N_FPD is 1, and they drop HCD 901 to
        ' 914. The number parsing here runs before the Try, so its errors are not prefixed with
        ' "DNCOS12".
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            USQL &= " where " &
            " tb1.NENDO between '" & DNCOS12QuoteText(g開始年度) & "' and '" & DNCOS12QuoteText(g終了年度) & "' " &
            "  and   tb1.TCD=" & DNCOS12Number(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " " &
            "and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
            " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
            " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            USQL &= " where " &
            " tb1.NENDO between '" & DNCOS12QuoteText(g開始年度) & "' and '" & DNCOS12QuoteText(g終了年度) & "' " &
            "  and   tb1.TCD=" & DNCOS12Number(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " " &
            "  and   tb1.HCD=" & DNCOS12Number(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & "" &
            " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
            " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" &
            " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If

        DNCOS12 = False

        Try

            drTbl = db.ExecuteSql2(USQL, -1)
            If drTbl.HasRows Then
                Do While drTbl.Read
                    ' New Date(0) equals Date.MinValue. A null TUKI therefore keeps that value,
                    ' and the test near the end falls back to the NENDO year.
                    dtMin = New Date(0)
                    If IsDBNull(drTbl("tb1_TUKI")) = False Then
                        dtMin = drTbl("tb1_TUKI")
                    End If
                    ' NENDO is read as a Date; it is used later for the date gate on some counts.
                    Dim dtNENDO As Date = drTbl("tb1_NENDO")

                    ' OLDHCD of "0" counts as no old number. When an old number exists, it
                    ' replaces HCD in the record and in keys4.
                    Dim LHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & drTbl("tb1_TCD") & " and " & "HCD=" & drTbl("tb1_HCD"))
                    If LHCD = "0" Then
                        LHCD = ""
                    End If
                    Dim strHCD As String = IIf(LHCD <> "", LHCD, drTbl("tb1_HCD"))

                    ' DCNT is raised first, so the new record goes in the new last slot. ReDim
                    ' Preserve keeps the entries written by earlier rows and calls.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)


                    'ｼｽﾃﾑに応じた値の設定
                    USQL1 = ""
                    ' Takes two characters starting at index 5 of the GetWareki result. A result
                    ' shorter than seven characters throws.
                    USQL1 &= GetWareki(drTbl("tb1_NENDO")).Substring(5, 2)  'COS 年度
                    USQL1 &= "0000"       '-- 通信所コード
                    ' The prefecture is padded to two digits and the insurer to three, for example
                    ' 3 gives "03" and 12 gives "012". Larger values add digits and widen the
                    ' record.
                    USQL1 &= Integer.Parse(drTbl("tb1_TCD")).ToString("00").ToString      '-- 都道府県(地方)コード
                    USQL1 &= Integer.Parse(strHCD).ToString("000").ToString      '-- 保険者番号
                    USQL1 &= "C "    '-- 保険種別コード
                    USQL1 &= "12"         '-- 統計表番号（保健事業）
                    USQL1 &= "2"          '-- 改正
                    ' Today's date goes into the record, so identical data produces different
                    ' records on different days.
                    USQL1 &= DateTime.Today.ToString("yyMMdd").ToString()     '-- 編集年月日（ｺﾝﾋﾟｭｰﾀへの入力年月日）
                    USQL1 &= "0000"       '-- 予備

                    'レコード番号 第Ⅵ表（一般）
                    USQL1 &= IIf(drTbl("tb1_HCD") = 0 Or drTbl("tb1_HCD") = 888 Or drTbl("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & drTbl("tb1_TCD") & " And " & "HCD" & "=" & drTbl("tb1_HCD")) + 0).ToString("0").ToString)

                    ' The name and reserve areas are blank-filled with 13, 13 and 8 characters.
                    ' Each count field after them is 13 characters: "0" or "-" followed by the
                    ' absolute value padded to 12 digits. For example, 45 becomes "0000000000045"
                    ' and -3 becomes "-000000000003". A count that is not numeric throws only where
                    ' it is written, not where zeros are written.
                    USQL1 &= "             "       '-- 保険者名（1/2)
                    USQL1 &= "             "       '-- 保険者名（2/2)
                    USQL1 &= "        "            '-- 予備

                    '個人の体重測定実施者数
                    USQL1 &= If(dtNENDO.ToString("yyyyMMdd") <= "20010101", IIf(drTbl("tb1_N0C166") >= 0, "0" & Math.Abs(Decimal.Parse(drTbl("tb1_N0C166"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(drTbl("tb1_N0C166"))).ToString("000000000000")), "0000000000000")
                    '個人のうち、腹囲測定実施者数
                    USQL1 &= IIf(drTbl("tb1_N0C167") >= 0, "0" & Math.Abs(Decimal.Parse(drTbl("tb1_N0C167"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(drTbl("tb1_N0C167"))).ToString("000000000000"))
                    '個人のうち、ＢＭＩ測定実施者数
                    USQL1 &= IIf(drTbl("tb1_N0C168") >= 0, "0" & Math.Abs(Decimal.Parse(drTbl("tb1_N0C168"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(drTbl("tb1_N0C168"))).ToString("000000000000"))

                    'メタボリックシンドローム該当
                    USQL1 &= If(dtNENDO.ToString("yyyyMMdd") <= "20010101", IIf(drTbl("tb1_N0C169") >= 0, "0" & Math.Abs(Decimal.Parse(drTbl("tb1_N0C169"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(drTbl("tb1_N0C169"))).ToString("000000000000")), "0000000000000")
                    'メタボリックシンドローム予備群該当
                    USQL1 &= IIf(drTbl("tb1_N0C170") >= 0, "0" & Math.Abs(Decimal.Parse(drTbl("tb1_N0C170"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(drTbl("tb1_N0C170"))).ToString("000000000000"))
                    'メタボ該当者数（腹囲２cm・体重２kg減少）
                    USQL1 &= IIf(drTbl("tb1_N0C171") >= 0, "0" & Math.Abs(Decimal.Parse(drTbl("tb1_N0C171"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(drTbl("tb1_N0C171"))).ToString("000000000000"))
                    'メタボ予備群該当者数（腹囲２cm・体重２kg減少）
                    USQL1 &= IIf(drTbl("tb1_N0C172") >= 0, "0" & Math.Abs(Decimal.Parse(drTbl("tb1_N0C172"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(drTbl("tb1_N0C172"))).ToString("000000000000"))
                    'メタボ該当者数（腹囲２cmから１～３cm減少のもの）
                    USQL1 &= If(dtNENDO.ToString("yyyyMMdd") <= "20010101", IIf(drTbl("tb1_N0C173") >= 0, "0" & Math.Abs(Decimal.Parse(drTbl("tb1_N0C173"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(drTbl("tb1_N0C173"))).ToString("000000000000")), "0000000000000")
                    'メタボ予備群該当者数（腹囲２cmから１～３cm減少のもの）
                    USQL1 &= IIf(drTbl("tb1_N0C174") >= 0, "0" & Math.Abs(Decimal.Parse(drTbl("tb1_N0C174"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(drTbl("tb1_N0C174"))).ToString("000000000000"))
                    'メタボ該当者数（体重２kg減少したもの）
                    USQL1 &= IIf(drTbl("tb1_N0C175") >= 0, "0" & Math.Abs(Decimal.Parse(drTbl("tb1_N0C175"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(drTbl("tb1_N0C175"))).ToString("000000000000"))
                    'メタボ予備群該当者数（体重２kg減少したもの）
                    USQL1 &= If(dtNENDO.ToString("yyyyMMdd") <= "20010101", IIf(drTbl("tb1_N0C176") >= 0, "0" & Math.Abs(Decimal.Parse(drTbl("tb1_N0C176"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(drTbl("tb1_N0C176"))).ToString("000000000000")), "0000000000000")
                    'メタボ・メタボ予備群からの改善者数
                    USQL1 &= IIf(drTbl("tb1_N0C177") >= 0, "0" & Math.Abs(Decimal.Parse(drTbl("tb1_N0C177"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(drTbl("tb1_N0C177"))).ToString("000000000000"))
                    '休業者数
                    USQL1 &= "0000000000000"
                    '新規採用者数
                    USQL1 &= "0000000000000"
                    '退職者数
                    USQL1 &= "0000000000000"

                    ' The year key comes from TUKI when present, otherwise from NENDO, for example
                    ' a null TUKI with NENDO 2010-04-01 gives "2010".
                    If DateTime.Compare(dtMin, Date.MinValue) = 0 Then
                        keys1(DCNT) = dtNENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = dtMin.ToString("yyyy")
                    End If

                    ' HCD 0 maps to "131", 999 to "132", 888 to "133", and any other insurer to
                    ' "231".
                    keys2(DCNT) = IIf(drTbl("tb1_HCD") = 0, "131", IIf(drTbl("tb1_HCD") = 999, "132", IIf(drTbl("tb1_HCD") = 888, "133", "231")))
                    ' keys3 and keys4 repeat the prefecture and insurer fields written into the
                    ' record. keys5 repeats its table number.
                    keys3(DCNT) = Integer.Parse(drTbl("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(strHCD).ToString("000").ToString
                    keys5(DCNT) = "12"
                    ' The record and its keys share index DCNT, so the arrays stay aligned.
                    ary(DCNT) = USQL1
                Loop
            End If
        Catch ex As Exception
            ' The original exception is kept as the inner exception, and its message gets the
            ' method name as a prefix.
            Throw New Exception("DNCOS12 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finished or threw.
            If drTbl IsNot Nothing Then
                drTbl.Dispose()
            End If
        End Try

        DNCOS12 = True

    End Function

    ''' <summary>
    ''' Doubles each single quote so the value stays inside its quoted literal, for example ab'c
    ''' becomes ab''c. Nothing becomes an empty string.
    ''' </summary>
    Private Shared Function DNCOS12QuoteText(ByVal value As String) As String
        If value Is Nothing Then
            Return ""
        End If
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Parses with the invariant culture, which allows surrounding spaces and a leading sign, and
    ''' returns plain digits, for example " 013" gives "13". Non-integer text throws, and Nothing
    ''' throws on ToString.
    ''' </summary>
    Private Shared Function DNCOS12Number(ByVal value As String) As String
        Return Long.Parse(value.ToString(), System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

End Class
End Namespace
