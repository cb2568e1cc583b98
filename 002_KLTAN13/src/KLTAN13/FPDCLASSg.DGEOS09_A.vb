Imports System.Data.Odbc

Namespace KLTAN13

    Partial Public Class FPDCLASSg

        '①FD関連

        Public Function DGEOS09_A(ByVal g開始年月 As String _
                                , ByVal g終了年月 As String _
                                , ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String _
                                , ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

            Dim rd As OdbcDataReader = Nothing

            Dim MT As String = ""
            Dim gyymm As String = ""

            ' Doubling single quotes lets the month text sit inside the quoted BETWEEN literals
            ' below; a Nothing month is left as is and adds nothing to the query.
            If g開始年月 IsNot Nothing Then g開始年月 = g開始年月.Replace("'", "''")
            If g終了年月 IsNot Nothing Then g終了年月 = g終了年月.Replace("'", "''")


#Region "日医FD"

            '処理月の実在チェック 
            MT = "select "
            MT += " tb1.NENDO as tb1_NENDO"              '年度
            MT += ",tb1.TUKI as tb1_TUKI"                '処理年月
            MT += ",tb1.TCD as tb1_TCD"                  '都道府県番号
            MT += ",tb1.HCD as tb1_HCD"                  '保険者番号

            MT += ",tb1.G0E148 as tb1_G0E148"            '前期高額療養費
            MT += ",tb1.G0E149 as tb1_G0E149"            '当期高額療養費
            MT += ",tb1.G0E135 as tb1_G0E135"            '前年度高額療養費

            MT += " from GETUE0 as tb1 "

            ' An empty insurer code, and also Nothing, since VB treats Nothing as equal to "",
            ' selects every insurer of the prefecture. Both branches keep only rows that have an
            ' entry in 保険者マスタ and G_FPD=1 in 報告マスタ, and they exclude codes 901 to 914. Both repeat
            ' the exclusion list, so a change to it must be made in both.
            If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then   '2010/06/06
                MT += " where " _
                        & " tb1.TUKI between '" & g開始年月 & "' and '" & g終了年月 & "' " _
                        & "  and " _
                        & "  tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & " and " _
                        & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " _
                        & " tb1.HCD and TCD=tb1.TCD) " _
                        & " and " _
                        & "  (select G_FPD from 報告マスタ where " _
                        & " TCD=tb1.TCD  " _
                        & " and " _
                        & "  HCD=tb1.HCD)=1" _
                        & " and " _
                        & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"

            Else
                ' Only the given insurer is selected. The prefecture and insurer codes are
                ' inserted unquoted, exactly as passed.
                MT += " where " _
                        & " tb1.TUKI between '" & g開始年月 & "' and '" & g終了年月 & "' " _
                        & "  and " _
                        & "  tb1.TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString & "   and " _
                        & "  tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString & " and " _
                        & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD = " _
                        & " tb1.HCD and TCD=tb1.TCD) " _
                        & " and " _
                        & "  (select G_FPD from 報告マスタ where " _
                        & " TCD=tb1.TCD  " _
                        & " and " _
                        & "  HCD=tb1.HCD)=1" _
                        & " and " _
                        & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

            End If


            Dim br As Boolean = False
            Try
                ' One record is built for each row returned. No rows leaves the arrays unchanged
                ' and still returns True.
                rd = db.ExecuteSql2(MT)
                If rd.HasRows Then
                    While rd.Read = True
                        Dim ptsduki As Date
                        Dim ptsnendo As Date

                        ptsduki = rd("tb1_TUKI")
                        ptsnendo = rd("tb1_NENDO")

                        '旧保険者に切り替え____________

                        Dim shcd As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & rd("tb1_TCD") & " and " & "HCD=" & rd("tb1_HCD"))

                        ' An old code read as "0" counts as no old code, so the row's own HCD is
                        ' used for the record and for keys4.
                        If shcd = "0" Then shcd = ""
                        Dim nhcd As String = IIf(shcd <> "", shcd, rd("tb1_HCD"))

                        ' DCNT is not reset here, so each call appends after earlier results. The
                        ' first row of a fresh run lands at index 1.
                        DCNT = DCNT + 1

                        ' All seven arrays are resized together so they share one upper bound.
                        ' keys0 is only resized here and never given a value.
                        ReDim Preserve ary(DCNT)
                        ReDim Preserve keys0(DCNT)
                        ReDim Preserve keys1(DCNT)
                        ReDim Preserve keys2(DCNT)
                        ReDim Preserve keys3(DCNT)
                        ReDim Preserve keys4(DCNT)
                        ReDim Preserve keys5(DCNT)

                        gyymm = ""
                        ' Substring throws ArgumentOutOfRangeException when the era text is
                        ' shorter than 7 characters, or 9 for the year-month. The Catch wraps that
                        ' error.
                        gyymm += GetWareki(rd("tb1_NENDO")).Substring(5, 2) '年度
                        gyymm += GetWarekiYM(rd("tb1_TUKI")).Substring(5, 4) '月

                        ' Codes are zero-padded, e.g. TCD 1 gives "01" and HCD 45 gives "045". The
                        ' later fixed fields are "E ", "09" and "1", then today's yyMMdd, so the
                        ' same data gives different lines on different days.
                        gyymm += Integer.Parse(rd("tb1_TCD")).ToString("00").ToString
                        gyymm += Integer.Parse(nhcd).ToString("000").ToString
                        gyymm += "E "
                        gyymm += "09"                   'レコード種別コード
                        gyymm += "1"                     'データ種別
                        gyymm += Date.Today.ToString("yyMMdd").ToString
                        gyymm += GetWarekiYM(rd("tb1_TUKI")).Substring(5, 4)

                        ' HCD values from "001" to "887" take DIV from the insurer master, and
                        ' other values get one blank. IIf evaluates both branches, so Refer runs
                        ' for every row.
                        gyymm &= IIf(rd("tb1_HCD") >= "001" And rd("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & rd("tb1_TCD") & " and " & "HCD" & "=" & rd("tb1_HCD")), " ") '保険者種別コード 2010/06/07


                        ' There are three cases by NENDO. From 2008-01-01 the field is 13 zeros.
                        ' From 2000-01-01 it is "0" or "-" followed by the absolute value in 12
                        ' digits. Before 2000 it is 13 blanks. For example, G0E148 = -56 with
                        ' NENDO 2005 gives "-000000000056". A NULL amount that is parsed fails the
                        ' whole call.
                        gyymm &= If(ptsnendo.ToString("yyyyMMdd") >= "20080101", "0000000000000" _
                                , If(ptsnendo.ToString("yyyyMMdd") >= "20000101", IIf(rd("tb1_G0E148") >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_G0E148"))).ToString("000000000000").ToString _
                                                                                                           , "-" & Math.Abs(Decimal.Parse(rd("tb1_G0E148"))).ToString("000000000000").ToString), "             ")) '前期高額療養費 2010/06/07
                        ' G0E149 follows the same three date cases as the previous field.
                        gyymm &= If(ptsnendo.ToString("yyyyMMdd") >= "20080101", "0000000000000" _
                                , If(ptsnendo.ToString("yyyyMMdd") >= "20000101", IIf(rd("tb1_G0E149") >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_G0E149"))).ToString("000000000000").ToString _
                                                                                                           , "-" & Math.Abs(Decimal.Parse(rd("tb1_G0E149"))).ToString("000000000000").ToString), "             ")) '当期高額療養費 2010/06/07

                        ' Eight blanks keep the following 13-character fields at fixed offsets.
                        gyymm += "        "        'レセプト件数               '固定:8ケタ(99999999) 

                        ' These fourteen amount fields are always written as zeros.
                        gyymm += "0000000000000"   'ｂ．Ⅰ算定回数                          13 固定:13ケタ(9999999999999) ※
                        gyymm += "0000000000000"   'ｃ．Ⅱ日数等                            13 固定:13ケタ(9999999999999) ※
                        gyymm += "0000000000000"   'ｄ．Ⅲ費用額                            13 固定:13ケタ(9999999999999) ※
                        gyymm += "0000000000000"   'ｅ．Ⅳ公費対象分療養費確定                     13 固定:13ケタ(9999999999999) ※
                        gyymm += "0000000000000"   'ｆ．Ⅴ軽減特例対象分療養費                     13 固定:13ケタ(9999999999999) ※
                        gyymm += "0000000000000"   'ｇ．Ⅵ公費対象分負担額調整                    13 固定:13ケタ(9999999999999) ※
                        gyymm += "0000000000000"   'ｈ．Ⅶ食事負担額                          13 固定:13ケタ(9999999999999) ※
                        gyymm += "0000000000000"   'ｉ．Ⅷ保険者徴収分                         13 固定:13ケタ(9999999999999) ※
                        gyymm += "0000000000000"   'ｊ．Ⅸ公費対象分保険者徴収分                    13 固定:13ケタ(9999999999999) ※
                        gyymm += "0000000000000"   'ｋ．Ⅹ高額療養                          13 固定:13ケタ(9999999999999) ※
                        gyymm += "0000000000000"   'ｌ．ⅩⅠ食事療養標準負担                      13 固定:13ケタ(9999999999999) ※
                        gyymm += "0000000000000"   'ｍ．ⅩⅡ食事医療費                         13 固定:13ケタ(9999999999999) ※
                        gyymm += "0000000000000"   'ｎ．ⅩⅢ食事療養標準負担（公費対象分）             13 固定:13ケタ(9999999999999) ※
                        gyymm += "0000000000000"   'ｏ．ⅩⅣ食事医療費（公費対象分）                13 固定:13ケタ(9999999999999) ※

                        ' For months from October 2002 this field is zeros. Earlier months carry
                        ' G0E135 signed and padded as above. The yyyyMMdd strings compare in date
                        ' order because they are fixed-width digits.
                        gyymm &= If(ptsduki.ToString("yyyyMMdd").ToString >= "20021001", "0000000000000" _
                                , IIf(rd("tb1_G0E135") >= 0, "0" & Math.Abs(Decimal.Parse(rd("tb1_G0E135"))).ToString("000000000000").ToString _
                                                           , "-" & Math.Abs(Decimal.Parse(rd("tb1_G0E135"))).ToString("000000000000").ToString)) '2010/06/07
                        'ｐ．ⅩⅤ前期高額療養費（都道府県）                       13 固定:13ケタ
                        '                  ※ 前期高額累計

                        If IsDBNull(ptsduki) = True Then
                            ' keys1 holds the four-digit year used as a sort key.
                            keys1(DCNT) = ptsnendo.ToString("yyyy")
                        Else
                            keys1(DCNT) = ptsduki.ToString("yyyy")
                        End If

                        ' The group is "1" when TUKI falls in April or May and its year differs
                        ' from the NENDO year, and "2" otherwise. E1, E2, E3 and E4 then mark HCD
                        ' 0, 999, 888 and any other code. For example, TUKI 2009-05 with NENDO
                        ' 2008 and HCD 999 gives "1E2".
                        keys2(DCNT) = IIf((ptsduki.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or ptsduki.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And (ptsnendo.ToString("yyyyMMdd").ToString.Substring(0, 4) <> ptsduki.ToString("yyyyMMdd").ToString.Substring(0, 4)), _
                            IIf(rd("tb1_HCD") = 0, "1E1", IIf(rd("tb1_HCD") = 999, "1E2", IIf(rd("tb1_HCD") = 888, "1E3", "1E4"))), _
                            IIf(rd("tb1_HCD") = 0, "2E1", IIf(rd("tb1_HCD") = 999, "2E2", IIf(rd("tb1_HCD") = 888, "2E3", "2E4"))))
                        keys3(DCNT) = Integer.Parse(rd("tb1_TCD")).ToString("00").ToString
                        ' keys4 uses the replaced insurer code, matching the record. keys5 repeats
                        ' the fixed "09".
                        keys4(DCNT) = Integer.Parse(nhcd).ToString("000").ToString
                        keys5(DCNT) = "09"
                        ary(DCNT) = gyymm
                    End While
                End If

                ' The Return inside Try still runs Finally, so the reader is disposed before True
                ' is returned.
                br = True
                Return br
            Catch ex As Exception
                ' The method name is prefixed, and the original exception is kept as the inner
                ' one.
                Throw New Exception("DGEOS09_A " & ex.Message, ex)
            Finally
                If rd IsNot Nothing Then rd.Dispose()
            End Try

#End Region

        End Function


    End Class

End Namespace
