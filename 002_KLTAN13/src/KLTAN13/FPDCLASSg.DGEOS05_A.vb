' Reads monthly GETUE0 rows for one prefecture, and optionally for one insurer, within a TUKI
' range, and turns each row into one fixed-width text record. The query keeps only insurers that
' exist in 保険者マスタ, have G_FPD = 1 in 報告マスタ and have a code outside 901–914. Each record goes into
' the shared array ary, and keys1–keys5 receive its year, category code, prefecture, insurer and
' data kind at the same index. DCNT is the shared count of entries and is not reset here, so rows
' from successive calls accumulate.
Imports System.Data.OleDb
Imports System.Web
Imports System.Web.HttpContext
Imports System.Web.UI.Page
Imports KLTAN13.CLDeclares
Imports KLTAN13.GlobalClass
Imports KLTAN13.FPDCLASS
Imports KLTAN13.SQLData

Namespace KLTAN13
Partial Public Class FPDCLASSg
    ''' <summary>
    ''' g開始年月 and g終了年月 bound TUKI inclusively through BETWEEN. An empty gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ selects every
    ''' qualifying insurer of the prefecture. The function returns True whenever it returns
    ''' normally, and any failure is raised as an exception instead.
    ''' </summary>
    Function DGEOS05_A(g開始年月 As String, g終了年月 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        'J-1 出産育児一時金ﾚｺｰQ（GETUE0）
        Dim MyDr As Odbc.OdbcDataReader = Nothing
        Dim strSQL As String = ""

        ' Because Visual Basic ignores case, this is the same variable the loop later writes as
        ' strmsg, and each row's record is built in it.
        Dim strMSG As String = ""

        strSQL = "select "
        strSQL &= " tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TUKI as tb1_TUKI"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.G0E154 as tb1_G0E154"
        strSQL &= ",tb1.G0E155 as tb1_G0E155"
        strSQL &= ",tb1.G0E061 as tb1_G0E061"
        strSQL &= ",tb1.G0E062 as tb1_G0E062"
        strSQL &= ",tb1.G0E063 as tb1_G0E063"
        strSQL &= ",tb1.G0E064 as tb1_G0E064"
        strSQL &= ",tb1.G0E066 as tb1_G0E066"
        strSQL &= ",tb1.G0E067 as tb1_G0E067"
        strSQL &= ",tb1.G0E068 as tb1_G0E068"
        strSQL &= ",tb1.G0E069 as tb1_G0E069"
        strSQL &= ",tb1.G0E070 as tb1_G0E070"
        strSQL &= ",tb1.G0E071 as tb1_G0E071"
        strSQL &= ",tb1.G0E072 as tb1_G0E072"
        strSQL &= ",tb1.G0E073 as tb1_G0E073"
        strSQL &= ",tb1.G0E074 as tb1_G0E074"
        strSQL &= ",tb1.G0E075 as tb1_G0E075"
        strSQL &= " from GETUE0 as tb1 "

        ' Both branches share the same filters, and only the second adds an HCD match. The 報告マスタ
        ' subquery must return one value per TCD/HCD pair. When no row matches, it yields NULL,
        ' which never equals 1, so that insurer is dropped.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Single quotes in the month bounds are doubled so they stay inside the SQL string
            ' literals. The excluded codes 901–914 are compared as text.
            strSQL &= " where " & _
            " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'  " & _
            " and   " & _
            "tb1.TCD=" & ToNumericLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " " & _
            "and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
            " and   " & _
            "(select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " & _
            " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"

        Else
            strSQL &= " where " & _
            " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'  " & _
            " and   " & _
            "tb1.TCD=" & ToNumericLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " " & _
            "  and   " & _
            "tb1.HCD=" & ToNumericLiteral(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " " & _
            "and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
            " and   " & _
            "(select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " & _
            " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If


        ' The function starts as False and is set to True only after the Try block finishes.
        DGEOS05_A = False

        Try
            MyDr = db.ExecuteSql2(strSQL)
            ' When no row matches, nothing is appended and DCNT is unchanged, but the function
            ' still returns True.
            If MyDr.HasRows = True Then
                Do While MyDr.Read
                    ' TUKI and NENDO are converted to Date here, so a NULL in either column fails
                    ' at this point for every row.
                    Dim out出産月 As Date = MyDr("tb1_TUKI")
                    Dim out出産年度 As Date = MyDr("tb1_NENDO")

                    '保険者コード	5	「DH3」（提供データ管理DB）.保険者コード
                    Dim strNEWhokensya As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & MyDr("tb1_TCD") & " and " & "HCD=" & MyDr("tb1_HCD"))

                    If strNEWhokensya = "0" Then
                        strNEWhokensya = ""
                    End If
                    ' The old insurer code is used when one exists and the row's HCD otherwise.
                    ' Both the record and keys4 use this value.
                    Dim strhokensya As String = IIf(strNEWhokensya <> "", strNEWhokensya, MyDr("tb1_HCD"))

                    ' DCNT is incremented before the resize, so index DCNT is the fresh slot for
                    ' this row. All seven arrays, keys0 included, are kept at the same upper
                    ' bound.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)


                    strmsg = ""

                    '年度	2	「DH3」（提供データ管理DB）.年末年月年号の下二桁（YY）
                    strmsg &= GetWareki(MyDr("tb1_NENDO")).Substring(5, 2)

                    '月	4	「DH3」（提供データ管理DB）.出産年月年号の上二桁（MM）
                    strmsg &= GetWarekiYM(MyDr("tb1_TUKI")).Substring(5, 4)

                    'スタートコード	2	「DH3」（提供データ管理DB）.都道府県番号
                    strmsg &= Integer.Parse(MyDr("tb1_TCD")).ToString("00").ToString

                    ' The insurer code is zero-padded to three digits; for example, 12 gives
                    ' "012". Parsing fails if the code is not an integer.
                    strmsg &= Integer.Parse(strhokensya).ToString("000").ToString

                    strmsg &= "E "


                    'データ種別	1	「DH3」（提供データ管理DB）.05 被保険者情報（存在データ）
                    strmsg &= "05"

                    '付番	1	1
                    strmsg &= "1"

                    '作成日	6	「DH3」（提供データ管理DB）.データを作成した年月日
                    strmsg &= CType(Date.Today, Date).ToString("yyMMdd").ToString


                    ' The month field is written a second time here, at the start of the record
                    ' body.
                    strmsg &= GetWarekiYM(MyDr("tb1_TUKI")).Substring(5, 4)
                    ' For HCD values from "001" to "887", the DIV column of 保険者マスタ is appended;
                    ' any other HCD gets a single space. IIf evaluates both branches, so Refer
                    ' runs for every row.
                    strmsg &= IIf(MyDr("tb1_HCD") >= "001" And MyDr("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & MyDr("tb1_TCD") & " and " & "HCD" & "=" & MyDr("tb1_HCD")), " ")


                    '005016～	1E1 高額医療費（省令第66条第2項の国庫補助額）が上記「区分」で1E1～1E4のいずれかの場合（FPDに該当しない場合、これ以降の表示は行わない）					
                    '	13	「DH3」（提供データ管理DB）.予算対応分：法62 の1 支払金額（計）(2000年01月01日～2002年09月30日)

                    '016～028   011～021	高額医療費（省令第 66 条第 2 項の国庫補助額）（1E1）	1E1	 	2000年01月01日～2002年09月30日	13	10	強制記録	1 ０埋め	※ 1
                    strmsg &= If(out出産年度.ToString("yyyyMMdd") >= "20000101" And out出産月.ToString("yyyyMMdd").ToString() < "20021001",
                                               IIf(MyDr("tb1_G0E154") >= 0, ("0" & Math.Abs(Decimal.Parse(MyDr("tb1_G0E154"))).ToString("000000000000").ToString), ("-" & Math.Abs(Decimal.Parse(MyDr("tb1_G0E154"))).ToString("000000000000").ToString)), _
                                               "             ")
                    '029～041  022～032	高額医療費（省令第 66 条第 2 項の保険者負担額）（1E1）	1E2	 	2000年01月01日～2002年09月30日	13	10	強制記録	1 ０埋め	※ 1
                    strmsg &= If(out出産年度.ToString("yyyyMMdd") >= "20000101" And out出産月.ToString("yyyyMMdd").ToString() < "20021001",
                        IIf(MyDr("tb1_G0E155") >= 0, ("0" & Math.Abs(Decimal.Parse(MyDr("tb1_G0E155"))).ToString("000000000000").ToString), ("-" & Math.Abs(Decimal.Parse(MyDr("tb1_G0E155"))).ToString("000000000000").ToString)), _
                           "             ")
                    '042～054  033～040	高額医療費（省令第 66 条第 2 項の国庫補助額）（1E2）	2E1	 	2002 年 10 月 01 日以降	13	10	強制記録	1 ０埋め	※ 1
                    strmsg &= "        "
                    '042～054  033～045	高額医療費（省令第 66 条第 2 項の国庫補助額）（1E2）	2002年10月01日以降	13	10	強制記録	1 ０埋め	※ 1
                    strmsg &= If(out出産年度.ToString("yyyyMMdd") >= "20080101",
                           "0000000000000",
                           IIf(MyDr("tb1_G0E061") >= 0, ("0" & Math.Abs(Decimal.Parse(MyDr("tb1_G0E061"))).ToString("000000000000").ToString), ("-" & Math.Abs(Decimal.Parse(MyDr("tb1_G0E061"))).ToString("000000000000").ToString)))
                    '042～054  046～058	高額医療費（省令第 66 条第 2 項の国庫補助額）（1E2）	2002年10月01日以降	13	10	強制記録	1 ０埋め	※ 1
                    strmsg &= If(out出産年度.ToString("yyyyMMdd") >= "20080101",
                           "0000000000000",
                           IIf(MyDr("tb1_G0E062") >= 0, ("0" & Math.Abs(Decimal.Parse(MyDr("tb1_G0E062"))).ToString("000000000000").ToString), ("-" & Math.Abs(Decimal.Parse(MyDr("tb1_G0E062"))).ToString("000000000000").ToString)))
                    '　055～067	
                    '一部負担金相当額	「DH3」（提供データ管理DB）.高額１の算定額
                    strmsg &= If(out出産年度.ToString("yyyyMMdd") >= "20080101",
                                          "0000000000000",
                                          IIf(MyDr("tb1_G0E063") >= 0, ("0" & Math.Abs(Decimal.Parse(MyDr("tb1_G0E063"))).ToString("000000000000").ToString), ("-" & Math.Abs(Decimal.Parse(MyDr("tb1_G0E063"))).ToString("000000000000").ToString)))

                    '055～067	
                    '一部負担金相当額（再掲）	「DH3」（提供データ管理DB）.出産：印１の算定額
                    strmsg &= If(out出産年度.ToString("yyyyMMdd") >= "20080101",
                           "0000000000000",
                           IIf(MyDr("tb1_G0E064") >= 0, ("0" & Math.Abs(Decimal.Parse(MyDr("tb1_G0E064"))).ToString("000000000000").ToString), ("-" & Math.Abs(Decimal.Parse(MyDr("tb1_G0E064"))).ToString("000000000000").ToString)))


                    '117～129	医療給付費（その１）　　計
                    strmsg &= "0000000000000"

                    '130～142	医療給付費（その１）
                    '2002年10月01日より	13	10	強制記録	1 ０埋め	※ 5
                    strmsg &= If(out出産年度.ToString("yyyyMMdd") >= "20080101",
                          "0000000000000",
                          IIf(MyDr("tb1_G0E066") >= 0, ("0" & Math.Abs(Decimal.Parse(MyDr("tb1_G0E066"))).ToString("000000000000").ToString), ("-" & Math.Abs(Decimal.Parse(MyDr("tb1_G0E066"))).ToString("000000000000").ToString)))
                    '143～155	医療給付費（その１）
                    '2002年10月01日より	13	10	強制記録	1 ０埋め	※ 5
                    strmsg &= If(out出産年度.ToString("yyyyMMdd") >= "20080101",
                        "0000000000000",
                        IIf(MyDr("tb1_G0E067") >= 0, ("0" & Math.Abs(Decimal.Parse(MyDr("tb1_G0E067"))).ToString("000000000000").ToString), ("-" & Math.Abs(Decimal.Parse(MyDr("tb1_G0E067"))).ToString("000000000000").ToString)))
                    '156～168	医療給付費（その１）
                    strmsg &= If(out出産年度.ToString("yyyyMMdd") >= "20080101",
                        "0000000000000",
                        IIf(MyDr("tb1_G0E068") >= 0, ("0" & Math.Abs(Decimal.Parse(MyDr("tb1_G0E068"))).ToString("000000000000").ToString), ("-" & Math.Abs(Decimal.Parse(MyDr("tb1_G0E068"))).ToString("000000000000").ToString)))

                    ' From a NENDO of 2008-01-01 onwards, each amount is thirteen zeros. Otherwise
                    ' it is a sign and 12 digits: 1234 gives "0000000001234" and -1234 gives
                    ' "-000000001234". The amount is parsed only when it is written, so a NULL
                    ' amount throws only for years before 2008.
                    strmsg &= If(out出産年度.ToString("yyyyMMdd") >= "20080101",
                       "0000000000000",
                       IIf(MyDr("tb1_G0E069") >= 0, ("0" & Math.Abs(Decimal.Parse(MyDr("tb1_G0E069"))).ToString("000000000000").ToString), ("-" & Math.Abs(Decimal.Parse(MyDr("tb1_G0E069"))).ToString("000000000000").ToString)))

                    ' Each of the remaining G0E0xx columns uses the same rule as the one above and
                    ' adds another 13 characters.
                    strmsg &= If(out出産年度.ToString("yyyyMMdd") >= "20080101",
                        "0000000000000",
                        IIf(MyDr("tb1_G0E070") >= 0, ("0" & Math.Abs(Decimal.Parse(MyDr("tb1_G0E070"))).ToString("000000000000").ToString), ("-" & Math.Abs(Decimal.Parse(MyDr("tb1_G0E070"))).ToString("000000000000").ToString)))

                    strmsg &= If(out出産年度.ToString("yyyyMMdd") >= "20080101",
                        "0000000000000",
                        IIf(MyDr("tb1_G0E071") >= 0, ("0" & Math.Abs(Decimal.Parse(MyDr("tb1_G0E071"))).ToString("000000000000").ToString), ("-" & Math.Abs(Decimal.Parse(MyDr("tb1_G0E071"))).ToString("000000000000").ToString)))

                    strmsg &= If(out出産年度.ToString("yyyyMMdd") >= "20080101",
                                          "0000000000000",
                                         IIf(MyDr("tb1_G0E072") >= 0, ("0" & Math.Abs(Decimal.Parse(MyDr("tb1_G0E072"))).ToString("000000000000").ToString), ("-" & Math.Abs(Decimal.Parse(MyDr("tb1_G0E072"))).ToString("000000000000").ToString)))

                    strmsg &= If(out出産年度.ToString("yyyyMMdd") >= "20080101",
                                         "0000000000000",
                                         IIf(MyDr("tb1_G0E073") >= 0, ("0" & Math.Abs(Decimal.Parse(MyDr("tb1_G0E073"))).ToString("000000000000").ToString), ("-" & Math.Abs(Decimal.Parse(MyDr("tb1_G0E073"))).ToString("000000000000").ToString)))

                    strmsg &= If(out出産年度.ToString("yyyyMMdd") >= "20080101",
                                "0000000000000",
                                IIf(MyDr("tb1_G0E074") >= 0, ("0" & Math.Abs(Decimal.Parse(MyDr("tb1_G0E074"))).ToString("000000000000").ToString), ("-" & Math.Abs(Decimal.Parse(MyDr("tb1_G0E074"))).ToString("000000000000").ToString)))

                    ' This is the last amount field. After the header, the body has sixteen
                    ' 13-character amount fields, one 13-zero filler and the 8-space gap.
                    strmsg &= If(out出産年度.ToString("yyyyMMdd") >= "20080101",
                                "0000000000000",
                                IIf(MyDr("tb1_G0E075") >= 0, ("0" & Math.Abs(Decimal.Parse(MyDr("tb1_G0E075"))).ToString("000000000000").ToString), ("-" & Math.Abs(Decimal.Parse(MyDr("tb1_G0E075"))).ToString("000000000000").ToString)))


                    ' keys1 receives the four-digit calendar year of the Date being formatted.
                    If IsDBNull(out出産月) Then
                        keys1(DCNT) = out出産年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = out出産月.ToString("yyyy")
                    End If
                    ' The code starts with "1E" when TUKI falls in April or May and its year
                    ' differs from NENDO's year, and with "2E" otherwise. The suffix comes from
                    ' HCD: 0 gives 1, 999 gives 2, 888 gives 3 and any other value gives 4. For
                    ' example, an April TUKI in the year after NENDO with HCD 999 gives "1E2".
                    keys2(DCNT) = IIf((out出産月.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or out出産月.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And out出産年度.ToString("yyyyMMdd").ToString.Substring(0, 4) <> out出産月.ToString("yyyyMMdd").ToString.Substring(0, 4), IIf(MyDr("tb1_HCD") = 0, "1E1", IIf(MyDr("tb1_HCD") = 999, "1E2", IIf(MyDr("tb1_HCD") = 888, "1E3", "1E4"))), IIf(MyDr("tb1_HCD") = 0, "2E1", IIf(MyDr("tb1_HCD") = 999, "2E2", IIf(MyDr("tb1_HCD") = 888, "2E3", "2E4"))))
                    ' The same padded prefecture and insurer values as in the record are used, so
                    ' the keys match the record stored at this index.
                    keys3(DCNT) = Integer.Parse(MyDr("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(strhokensya).ToString("000").ToString
                    keys5(DCNT) = "05"
                    ' The record is stored at the same index as its keys, so ary(i) and keysN(i)
                    ' describe the same row.
                    ary(DCNT) = strmsg


                Loop
            Else

            End If

        Catch ex As Exception
            ' The method name is prefixed to the message, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("DGEOS05_A " & ex.Message, ex)
        Finally
            ' MyDr is still Nothing when ExecuteSql2 itself threw, so this check avoids a second
            ' exception here.
            If MyDr IsNot Nothing Then
                MyDr.Dispose()
            End If
        End Try
        DGEOS05_A = True
    End Function


End Class

End Namespace
