' Turns monthly rows of GETUC05 into fixed-width text records for form 36 and adds them to the
' class's shared arrays. DGCOS36 builds a filtered query and runs it through db.ExecuteSql2. For
' each row it joins header fields, a shifted reference month, values looked up through Refer and
' fifteen signed amounts into one string. The record goes into ary, and its grouping keys go into
' keys1 to keys5, all at the same DCNT index. Other methods that fill these arrays must keep DCNT
' in step with them. Any error is rethrown with the method name in front, and the reader is
' disposed in the Finally block.
#Region "Imports"

Imports System.Data.Odbc
#End Region

Namespace KLTAN13
Partial Public Class FPDCLASSg


#Region "F3-6"

#Region "課長資料36"

    ''' <summary>
    ''' Callers get either True or an exception. The month arguments are compared to TUKI with
    ''' BETWEEN, so they must be in the same form as that column. The prefecture and insurer
    ''' arguments are reduced to their digit characters before they enter the SQL.
    ''' </summary>
    Public Function DGCOS36(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim RecBase As System.Data.Odbc.OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim Buff As String = ""

        'SQL文の設定
        strSQL = "select "
        ' Each column is aliased with a tb1_ prefix, and the row reads below use those alias
        ' names.
        strSQL += " tb1.NENDO as tb1_NENDO"
        strSQL += ",tb1.TUKI as tb1_TUKI"
        strSQL += ",tb1.TCD as tb1_TCD"
        strSQL += ",tb1.HCD as tb1_HCD"
        strSQL += ",tb1.G0C526 as tb1_G0C526"
        strSQL += ",tb1.G0C527 as tb1_G0C527"
        strSQL += ",tb1.G0C528 as tb1_G0C528"
        strSQL += ",tb1.G0C529 as tb1_G0C529"
        strSQL += ",tb1.G0C530 as tb1_G0C530"
        strSQL += ",tb1.G0C531 as tb1_G0C531"
        strSQL += ",tb1.G0C532 as tb1_G0C532"
        strSQL += ",tb1.G0C533 as tb1_G0C533"
        strSQL += ",tb1.G0C534 as tb1_G0C534"
        strSQL += ",tb1.G0C535 as tb1_G0C535"
        strSQL += ",tb1.G0C536 as tb1_G0C536"
        strSQL += ",tb1.G0C537 as tb1_G0C537"
        strSQL += ",tb1.G0C538 as tb1_G0C538"
        strSQL += ",tb1.G0C539 as tb1_G0C539"
        strSQL += ",tb1.G0C540 as tb1_G0C540"
        strSQL += " from GETUC05 as tb1 "
        ' An empty gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ selects every HCD under the TCD, and a non-empty one adds an HCD
        ' filter. Both branches require a matching 保険者マスタ row for the same TCD, a 報告マスタ row with
        ' G_FPD=1, and an HCD outside 901 to 914. Quotes in the month strings are doubled. For TCD
        ' and HCD only the digits are kept, so "13-a" becomes 13.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSQL += " where " &
            " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" &
            "   and   tb1.TCD=" & New String(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString.Where(AddressOf Char.IsDigit).ToArray()) & "" &
            " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
            " and   (select G_FPD from 報告マスタ where " &
            " TCD=tb1.TCD" &
            "   and   HCD=tb1.HCD)=1 " &
            "and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            strSQL += " where " &
             " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" &
             "   and   tb1.TCD=" & New String(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString.Where(AddressOf Char.IsDigit).ToArray()) & "" &
             "   and   tb1.HCD=" & New String(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString.Where(AddressOf Char.IsDigit).ToArray()) & "" &
             " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
             " and   (select G_FPD from 報告マスタ where " &
             " TCD=tb1.TCD" &
             "   and   HCD=tb1.HCD)=1 " &
             "and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        ' The result starts as False. It becomes True only after the whole loop finishes.
        DGCOS36 = False
        Try
            RecBase = db.ExecuteSql2(strSQL)
            '■データカウント
            If RecBase.HasRows Then
                Dim W_nendo, W_tuki As Date, HOKENF_BANGO As String
                Do While RecBase.Read()
                    W_tuki = RecBase("tb1_TUKI")
                    W_nendo = RecBase("tb1_NENDO")
                    '新保険者
                    Dim strhknbngo As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & RecBase("tb1_TCD") & " and " & "HCD=" & RecBase("tb1_HCD"))
                    If strhknbngo = "0" Then strhknbngo = ""
                    HOKENF_BANGO = IIf(strhknbngo <> "", strhknbngo, RecBase("tb1_HCD"))

                    '■ＢＣＭ対象データ格納　ヘッダー部以外
                    '■項目数
                    DCNT += 1
                    '■キーサイズ変更
                    ReDim Preserve ary(DCNT)
                    ' DCNT is raised before the resize, so this method never writes index 0. Each
                    ' row grows every array by one slot, which keeps ary and the keys aligned.
                    ' keys0 is resized here but not assigned.
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    '調剤年月
                    Buff = ""
                    ' Substring(5, 2) and Substring(5, 4) cut fixed positions from the GetWareki
                    ' and GetWarekiYM results. Those helpers must return strings at least 7 and 9
                    ' characters long.
                    Buff += GetWareki(RecBase("tb1_NENDO")).Substring(5, 2)
                    ' The fields that follow are: TCD padded to two digits, HOKENF_BANGO padded to
                    ' three, fixed literals, and today's date as yyMMdd. Next comes a reference
                    ' month, taken three months before TUKI when TUKI is on or after 20020601 and
                    ' HCD is 1–299 or 999, and two months before otherwise. Example: TUKI 2020-05
                    ' with HCD 100 shifts back to 2020-02. Then comes the DIV lookup, but only for
                    ' HCD "001" to "887", with a single space for any other HCD.
                    Buff += GetWarekiYM(RecBase("tb1_TUKI")).Substring(5, 4)
                    '市町村コード
                    Buff += Integer.Parse(RecBase("tb1_TCD")).ToString("00").ToString
                    '保険者番号（頭3桁）
                    Buff += Integer.Parse(HOKENF_BANGO).ToString("000").ToString
                    '明細区分
                    Buff += "C "
                    '様式区分
                    Buff += "36"
                    '連番
                    Buff += "1"
                    '伝送日付
                    Buff += Date.Today.ToString("yyMMdd").ToString
                    'データ区分年2016年4月追加
                    Buff &= IIf((W_tuki.ToString("yyyyMMdd").ToString >= "20020601") And _
                                 ((RecBase("tb1_HCD") >= 1 And RecBase("tb1_HCD") <= 299) Or _
                                  (RecBase("tb1_HCD") = 999)), _
                                  GetWarekiYM(HIdukeWA(RecBase("tb1_TUKI"), -3, "M")).Substring(5, 4), _
                                  GetWarekiYM(HIdukeWA(RecBase("tb1_TUKI"), -2, "M")).Substring(5, 4))

                    'NO
                    Buff &= IIf((RecBase("tb1_HCD") >= "001" And RecBase("tb1_HCD") <= "887"), Refer("保険者マスタ", "DIV", "TCD=" & RecBase("tb1_TCD") & " and " & "HCD" & "=" & RecBase("tb1_HCD")), " ")
                    '同コード
                    Buff += "             "
                    '医療保険者 
                    Buff += "             "
                    '予備欄
                    Buff += "        "
                    '医療費 経済給付
                    Buff &= IIf(RecBase("tb1_G0C526") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(RecBase("tb1_G0C526") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(RecBase("tb1_G0C526") + 0)).ToString("000000000000").ToString)
                    ' Each amount is written as one sign character, '0' for zero or positive and
                    ' '-' for negative, followed by the absolute value padded to twelve digits.
                    ' For example, -1234 becomes "-000000001234", giving thirteen characters per
                    ' field. "+ 0" makes the column value numeric before the comparison. A value
                    ' longer than twelve digits is not cut, so that field comes out wider.
                    Buff &= IIf(RecBase("tb1_G0C527") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(RecBase("tb1_G0C527") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(RecBase("tb1_G0C527") + 0)).ToString("000000000000").ToString)
                    Buff &= IIf(RecBase("tb1_G0C528") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(RecBase("tb1_G0C528") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(RecBase("tb1_G0C528") + 0)).ToString("000000000000").ToString)
                    Buff &= IIf(RecBase("tb1_G0C529") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(RecBase("tb1_G0C529") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(RecBase("tb1_G0C529") + 0)).ToString("000000000000").ToString)
                    Buff &= IIf(RecBase("tb1_G0C530") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(RecBase("tb1_G0C530") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(RecBase("tb1_G0C530") + 0)).ToString("000000000000").ToString)
                    Buff &= IIf(RecBase("tb1_G0C531") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(RecBase("tb1_G0C531") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(RecBase("tb1_G0C531") + 0)).ToString("000000000000").ToString)
                    Buff &= IIf(RecBase("tb1_G0C532") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(RecBase("tb1_G0C532") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(RecBase("tb1_G0C532") + 0)).ToString("000000000000").ToString)
                    Buff &= IIf(RecBase("tb1_G0C533") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(RecBase("tb1_G0C533") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(RecBase("tb1_G0C533") + 0)).ToString("000000000000").ToString)
                    Buff &= IIf(RecBase("tb1_G0C534") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(RecBase("tb1_G0C534") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(RecBase("tb1_G0C534") + 0)).ToString("000000000000").ToString)
                    Buff &= IIf(RecBase("tb1_G0C535") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(RecBase("tb1_G0C535") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(RecBase("tb1_G0C535") + 0)).ToString("000000000000").ToString)
                    Buff &= IIf(RecBase("tb1_G0C536") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(RecBase("tb1_G0C536") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(RecBase("tb1_G0C536") + 0)).ToString("000000000000").ToString)
                    Buff &= IIf(RecBase("tb1_G0C537") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(RecBase("tb1_G0C537") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(RecBase("tb1_G0C537") + 0)).ToString("000000000000").ToString)
                    Buff &= IIf(RecBase("tb1_G0C538") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(RecBase("tb1_G0C538") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(RecBase("tb1_G0C538") + 0)).ToString("000000000000").ToString)
                    Buff &= IIf(RecBase("tb1_G0C539") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(RecBase("tb1_G0C539") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(RecBase("tb1_G0C539") + 0)).ToString("000000000000").ToString)
                    Buff &= IIf(RecBase("tb1_G0C540") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(RecBase("tb1_G0C540") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(RecBase("tb1_G0C540") + 0)).ToString("000000000000").ToString)

                    ' keys1 holds a four-digit year, taken from W_tuki in the Else branch and from
                    ' W_nendo in the other.
                    If IsDBNull(W_tuki) Then
                        keys1(DCNT) = W_nendo.ToString("yyyy")
                    Else
                        keys1(DCNT) = W_tuki.ToString("yyyy")
                    End If
                    ' keys2 sorts the row into a group by HCD. HCD 0 gives "2C1", 999 gives "2C2",
                    ' 888 gives "2C3", and any other value gives "2C4".
                    keys2(DCNT) = IIf(RecBase("tb1_HCD") = 0, "2C1", IIf(RecBase("tb1_HCD") = 999, "2C2", IIf(RecBase("tb1_HCD") = 888, "2C3", "2C4")))
                    ' keys3 and keys4 repeat the padded TCD and HOKENF_BANGO exactly as they
                    ' appear in the record text, so the keys match the record.
                    keys3(DCNT) = Integer.Parse(RecBase("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(HOKENF_BANGO).ToString("000").ToString
                    keys5(DCNT) = "36"
                    ' The finished record is stored at the same index as its keys. A query with no
                    ' rows adds nothing and leaves DCNT unchanged.
                    ary(DCNT) = Buff
                Loop
            End If


        Catch ex As Exception
            ' The original exception is kept as the inner exception, and its message gets the
            ' method name in front.
            Throw New Exception("DGCOS36 " & ex.Message, ex)
        Finally
            ' The reader is released whether the loop finished or threw. It is skipped only when
            ' ExecuteSql2 failed before a reader was assigned.
            If RecBase IsNot Nothing Then RecBase.Dispose()
        End Try
        ' This point is reached only when no exception was thrown.
        DGCOS36 = True

    End Function

#End Region

#End Region


End Class
End Namespace
