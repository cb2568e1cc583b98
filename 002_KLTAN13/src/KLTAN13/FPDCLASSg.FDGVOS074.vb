' Reads 別表V rows for a month range, optionally narrowed to one insurer and one prefecture, and
' turns each row into one fixed-width text record plus sort keys. Each row adds one slot at index
' DCNT to the class arrays ary and keys0–keys5. DCNT is not reset here, so records are appended
' after whatever earlier calls stored. Each record is built in column order: header codes from the
' row's dates and codes plus today's date, a DIV lookup from 保険者マスタ, blank filler, then
' 13-character signed amounts whose presence depends on 区分 and on date cutoffs.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' The start and end months bound TUKI through a string BETWEEN. An empty insurer number
    ''' selects every insurer in 保険者マスタ except codes 901–914, and an empty prefecture adds no TCD
    ''' filter. The function returns True once it completes; any failure is rethrown as an
    ''' exception.
    ''' </summary>
    Public Function FDGVOS074(ByVal g開始年月 As String, ByVal g終了年月 As String,
                              ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim dr As OdbcDataReader = Nothing
        Dim SQLtxt As String = ""
        Dim wHP As String = ""

        SQLtxt = "select "
        SQLtxt += " tb1.NENDO as tb1_NENDO"
        SQLtxt += ",tb1.TUKI as tb1_TUKI"
        SQLtxt += ",tb1.TCD as tb1_TCD"
        SQLtxt += ",tb1.HCD as tb1_HCD"
        SQLtxt += ",tb1.区分 as tb1_区分"
        SQLtxt += ",tb1.V_91A as tb1_V_91A"
        SQLtxt += ",tb1.V_92A as tb1_V_92A"
        SQLtxt += ",tb1.V_93A as tb1_V_93A"
        SQLtxt += ",tb1.V_94A as tb1_V_94A"
        SQLtxt += ",tb1.V_95A as tb1_V_95A"
        SQLtxt += ",tb1.V_96A as tb1_V_96A"
        SQLtxt += ",tb1.V_97A as tb1_V_97A"
        SQLtxt += ",tb1.V_98A as tb1_V_98A"
        SQLtxt += ",tb1.V_100A as tb1_V_100A"
        SQLtxt += ",tb1.V_111 as tb1_V_111"
        SQLtxt += ",tb1.V_113 as tb1_V_113"
        SQLtxt += ",tb1.V_115 as tb1_V_115"
        SQLtxt += ",tb1.V_117 as tb1_V_117"
        SQLtxt += ",tb1.V_119 as tb1_V_119"
        SQLtxt += " from 別表V as tb1 "
        ' Both branches keep the 保険者マスタ existence check and the exclusion of HCD 901–914; the
        ' insurer branch only adds an equality test on HCD.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQLtxt += " where " _
                    & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " _
                    & "and  " _
                    & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) " _
                    & " and " _
                    & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Keeps only the digits before the value is spliced in without quotes, e.g. "12-3"
            ' becomes "123".
            Dim wHCD As String = New String(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.Where(Function(c) c >= "0"c AndAlso c <= "9"c).ToArray())
            SQLtxt += " where " _
                & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' " _
                & "and  " _
                & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) " _
                & "  " _
                & " and  " _
                & " tb1.HCD=" & wHCD _
                & " and " _
                & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            ' Val reads the leading number, so "13" and "13x" both give 13, and text with no
            ' leading digits gives 0.
            SQLtxt += " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If


        'ﾃﾞｰﾀ取得
        FDGVOS074 = False
        Try
            dr = db.ExecuteSql2(SQLtxt)

            ' With no rows, the arrays and DCNT stay unchanged and the function still returns
            ' True.
            If dr.HasRows Then

                Do Until Not dr.Read()

                    Dim w処理年月 As Date = dr.Item("tb1_TUKI")
                    Dim w年月 As Date = dr.Item("tb1_NENDO")


                    ' DCNT is the index of the new slot, and every parallel array is grown to that
                    ' size so index DCNT lines up across ary and keys0–keys5.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)                     'ﾜｰｸ配列
                    ReDim Preserve keys0(DCNT)                     '年度
                    ReDim Preserve keys1(DCNT)                     '年度
                    ReDim Preserve keys2(DCNT)                     '区分
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    wHP = ""
                    '管理ｼｽﾃﾑ処理年月取得
                    wHP += GetWarekiYM(dr.Item("tb1_NENDO")).Substring(5, 2)
                    wHP += GetWarekiYM(dr.Item("tb1_TUKI")).Substring(5, 4)

                    wHP += Integer.Parse(dr.Item("tb1_TCD")).ToString("00")
                    wHP += Integer.Parse(dr.Item("tb1_HCD")).ToString("000")
                    ' Maps 区分 2–5 to "V2"–"V5"; any other value, including 0, gives "V " so the
                    ' field stays two characters wide.
                    wHP += If(dr.Item("tb1_区分") = 2, "V2", If(dr.Item("tb1_区分") = 3, "V3", If(dr.Item("tb1_区分") = 4, "V4", If(dr.Item("tb1_区分") = 5, "V5", "V "))))
                    wHP += "07"

                    wHP += "1"     '総括表区分：全サンプル
                    wHP += Date.Today.ToString("yyMMdd")                        'Today

                    ' The fixed-width yyyyMMdd strings compare in date order. TUKI 2002-05-01
                    ' gives "20020501", so the month two months earlier is used; from June 2002
                    ' onward it is three months earlier.
                    If w処理年月.ToString("yyyyMMdd") < "20020601" Then
                        wHP += GetWarekiYM(HIdukeWA(dr.Item("tb1_TUKI"), -2, "M")).Substring(5, 4)
                    Else
                        wHP += GetWarekiYM(HIdukeWA(dr.Item("tb1_TUKI"), -3, "M")).Substring(5, 4)
                    End If

                    ' HCD is compared as text, so only codes "001" to "887" get the DIV value
                    ' looked up by TCD and HCD; any other code gets one space.
                    wHP += If(dr.Item("tb1_HCD") >= "001" And dr.Item("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & dr.Item("tb1_TCD") & " and " & "HCD" & "=" & dr.Item("tb1_HCD")), " ")    '保険者番号 000～999
                    ' Fixed blank runs of 13, 13 and 8 characters keep the following amount fields
                    ' at constant positions.
                    wHP += "             "    '事業所記号AA (全角)
                    wHP += "             "    '事業所番号
                    wHP += "        "   '予備

                    '別表(Ⅴ)被保険者一部負担金

                    wHP += If(w年月.ToString("yyyyMMdd") >= "20060101", If(dr.Item("tb1_V_91A") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_91A") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_91A") + 0)).ToString("000000000000")), "0000000000000")  '１ヶ月の総数
                    wHP += If(w年月.ToString("yyyyMMdd") >= "20060101", If(dr.Item("tb1_V_92A") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_92A") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_92A") + 0)).ToString("000000000000")), "0000000000000")  '１ヶ月の総数
                    wHP += If(w年月.ToString("yyyyMMdd") >= "20060101", If(dr.Item("tb1_V_93A") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_93A") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_93A") + 0)).ToString("000000000000")), "0000000000000")  '１ヶ月の総数
                    wHP += If(w年月.ToString("yyyyMMdd") >= "20060101", If(dr.Item("tb1_V_94A") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_94A") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_94A") + 0)).ToString("000000000000")), "0000000000000")  '１ヶ月の総数

                    ' This single field holds V_96A when 区分 is non-zero and V_95A when 区分 is 0.
                    wHP += If(w年月.ToString("yyyyMMdd") >= "20060101", If(dr.Item("tb1_区分") <> 0, If(dr.Item("tb1_V_96A") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_96A") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_96A") + 0)).ToString("000000000000")), If(dr.Item("tb1_V_95A") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_95A") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_95A") + 0)).ToString("000000000000"))), "0000000000000")  '１ヶ月の総数

                    ' V_96A, V_97A and V_98A appear only for 区分 0; for other 区分 values their slots
                    ' are zero-filled, since V_96A is already used in the preceding field.
                    wHP += If(w年月.ToString("yyyyMMdd") >= "20060101", If(dr.Item("tb1_区分") <> 0, "0000000000000", If(dr.Item("tb1_V_96A") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_96A") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_96A") + 0)).ToString("000000000000"))), "0000000000000")  '１ヶ月の総数
                    wHP += If(w年月.ToString("yyyyMMdd") >= "20060101", If(dr.Item("tb1_区分") <> 0, "0000000000000", If(dr.Item("tb1_V_97A") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_97A") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_97A") + 0)).ToString("000000000000"))), "0000000000000")  '１ヶ月の総数
                    wHP += If(w年月.ToString("yyyyMMdd") >= "20060101", If(dr.Item("tb1_区分") <> 0, "0000000000000", If(dr.Item("tb1_V_98A") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_98A") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_98A") + 0)).ToString("000000000000"))), "0000000000000")  '１ヶ月の総数
                    ' This always-zero field holds a position in the record layout.
                    wHP += "0000000000000"

                    ' V_100A is filled only for 区分 2 rows with TUKI before 2012-06-01; every other
                    ' row gets zeros here.
                    wHP += If(Date.Parse(dr.Item("tb1_TUKI")).ToString("yyyyMMdd") < "20120601", If(dr.Item("tb1_区分") <> 2, "0000000000000", If(dr.Item("tb1_V_100A") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_100A") + 0)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_100A") + 0)).ToString("000000000000"))), "0000000000000")  '１ヶ月の総数  ※区分２以外は０とする
                    ' The V_111–V_119 fields have no date cutoff and are filled only for 区分 0.
                    wHP += If(dr.Item("tb1_区分") <> 0, "0000000000000", If(dr.Item("tb1_V_111") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_111"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_111"))).ToString("000000000000")))  '１ヶ月の総数
                    wHP += If(dr.Item("tb1_区分") <> 0, "0000000000000", If(dr.Item("tb1_V_113") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_113"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_113"))).ToString("000000000000")))  '１ヶ月の総数
                    wHP += If(dr.Item("tb1_区分") <> 0, "0000000000000", If(dr.Item("tb1_V_115") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_115"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_115"))).ToString("000000000000")))  '１ヶ月の総数
                    wHP += If(dr.Item("tb1_区分") <> 0, "0000000000000", If(dr.Item("tb1_V_117") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_117"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_117"))).ToString("000000000000")))  '１ヶ月の総数
                    wHP += If(dr.Item("tb1_区分") <> 0, "0000000000000", If(dr.Item("tb1_V_119") >= 0, "0" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_119"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(dr.Item("tb1_V_119"))).ToString("000000000000")))  '１ヶ月の総数

                    If IsDBNull(w処理年月) Then
                        keys1(DCNT) = w年月.ToString("yyyy")
                    Else
                        ' keys1 holds the four-digit year of TUKI.
                        keys1(DCNT) = w処理年月.ToString("yyyy")
                    End If

                    ' A TUKI in April or May whose year differs from the NENDO year gets prefix
                    ' "3", otherwise "5". For example, NENDO 2023 with TUKI 2024-04 and 区分 0 gives
                    ' "3V0".
                    If (w処理年月.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or w処理年月.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And w年月.ToString("yyyyMMdd").ToString.Substring(0, 4) <> w処理年月.ToString("yyyyMMdd").ToString.Substring(0, 4) Then
                        keys2(DCNT) = IIf(dr.Item("tb1_区分") = 2, "3V2", If(dr.Item("tb1_区分") = 3, "3V3", If(dr.Item("tb1_区分") = 4, "3V4", If(dr.Item("tb1_区分") = 5, "3V5", "3V0"))))
                    Else
                        keys2(DCNT) = IIf(dr.Item("tb1_区分") = 2, "5V2", If(dr.Item("tb1_区分") = 3, "5V3", If(dr.Item("tb1_区分") = 4, "5V4", If(dr.Item("tb1_区分") = 5, "5V5", "5V0"))))
                    End If

                    ' keys3 and keys4 repeat the zero-padded TCD and HCD from the record header,
                    ' and keys5 repeats its "07" constant, so the keys sort consistently with the
                    ' record text.
                    keys3(DCNT) = Integer.Parse(dr.Item("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Integer.Parse(dr.Item("tb1_HCD")).ToString("000")
                    keys5(DCNT) = "07"

                    ' The finished record is stored at the same index as its keys.
                    ary(DCNT) = wHP
                Loop

            End If
        Catch ex As Exception
            ' The message is prefixed with the method name and the original exception is kept as
            ' the inner exception.
            Throw New Exception(" FDGVOS074 " + ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        ' This line is reached only when no exception escapes, so a returning call always yields
        ' True.
        FDGVOS074 = True

    End Function

End Class
End Namespace
