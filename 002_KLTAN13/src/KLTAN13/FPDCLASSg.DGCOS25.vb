' Builds fixed-width text records for form 25 from monthly totals in GETUC0 and GETUC02 and
' appends them to the class's shared arrays. One query selects rows for a month range and a
' prefecture, and optionally one insurer. It keeps only insurers present in 保険者マスタ whose 報告マスタ
' G_FPD is 1, and it excludes codes 901 to 914. Each row becomes a header of era dates, codes,
' today's date and an offset month, followed by fifteen signed 13-character amounts. The record is
' stored in ary at index DCNT, with parallel keys in keys1 to keys5.
Imports System.Data.Odbc


Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Month bounds go into the SQL as quoted literals, while prefecture and insurer numbers pass
    ''' through Integer.Parse. A non-numeric value there throws FormatException before the Try, so
    ''' it is not prefixed with the method name. An empty insurer number selects every insurer.
    ''' </summary>
    Public Function DGCOS25(ByVal g開始年月 As String,
                            ByVal g終了年月 As String,
                            ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                            ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) _
                            As Boolean
        Dim wdataR As OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim wSTR As String = ""
        ' Doubling single quotes keeps a quote inside a month bound from closing the SQL literal
        ' early.
        Dim w開始年月 As String = g開始年月.Replace("'", "''")
        Dim w終了年月 As String = g終了年月.Replace("'", "''")
        ' Parsing drops leading zeros, so "01" becomes "1" before being placed unquoted in the TCD
        ' comparison.
        Dim wTCD As String = Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString()

        SQL = "select "

        SQL = SQL & " tb1.NENDO as tb1_NENDO"
        SQL = SQL & ",tb1.TUKI as tb1_TUKI"
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.G0C361 as tb1_G0C361"
        SQL = SQL & ",tb1.G0C362 as tb1_G0C362"
        SQL = SQL & ",tb1.G0C363 as tb1_G0C363"
        SQL = SQL & ",tb1.G0C364 as tb1_G0C364"
        SQL = SQL & ",tb1.G0C365 as tb1_G0C365"
        SQL = SQL & ",tb1.G0C366 as tb1_G0C366"
        SQL = SQL & ",tb1.G0C367 as tb1_G0C367"
        SQL = SQL & ",tb1.G0C368 as tb1_G0C368"
        SQL = SQL & ",tb1.G0C369 as tb1_G0C369"
        SQL = SQL & ",tb1.G0C370 as tb1_G0C370"
        SQL = SQL & ",tb1.G0C371 as tb1_G0C371"

        SQL = SQL & ",tb2.G0C372 as tb2_G0C372"
        SQL = SQL & ",tb2.G0C373 as tb2_G0C373"
        SQL = SQL & ",tb2.G0C374 as tb2_G0C374"
        SQL = SQL & ",tb2.G0C375 as tb2_G0C375"

        SQL = SQL & " from GETUC0 as tb1 "

        ' A record needs a matching prefecture, insurer and month in both tables; a row present in
        ' only one table yields nothing.
        SQL = SQL & " inner join GETUC02 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.TUKI =  tb2.TUKI"

        ' Both branches apply the same filters; this one leaves out the insurer condition, so
        ' every qualifying insurer of the prefecture is returned.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then 'データを全件出力

            SQL = SQL & " where " &
                " tb1.TUKI between '" & w開始年月 & "' and '" & w終了年月 & "' " &
                "  and  " &
                  " tb1.TCD=" & wTCD & " and " &
                  "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                  " and " &    '報告書作成用の報告状況マスタを手動で作成する20201023
                  "  (select G_FPD from 報告マスタ where " &
                  " TCD=tb1.TCD " &
                  "  and " &
                  "  HCD=tb1.HCD)=1 and" &
                  "  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"

        Else

            ' The insurer number is parsed as well, so "005" is compared as 5.
            SQL = SQL & " where " &
                " tb1.TUKI between '" & w開始年月 & "' and '" & w終了年月 & "' " &
                 "  and  " &
                  " tb1.TCD=" & wTCD & " " &
                 "  and  " &
                  " tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() & " and " &
                  "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " &
                  " and " &    '報告書作成用の報告状況マスタを手動で作成する20201023
                  "  (select G_FPD from 報告マスタ where " &
                  " TCD=tb1.TCD " &
                  "  and " &
                  "  HCD=tb1.HCD)=1 and" &
                  "  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If
        ' Any failure inside the Try is rethrown, so a caller sees either True or an exception,
        ' never this False.
        DGCOS25 = False
        Dim tHCD As String
        'ＳＱＬ実行
        '###001
        Try
            wdataR = db.ExecuteSql2(SQL)
            If wdataR.HasRows = True Then
                Do Until wdataR.Read = False
                    ' Both dates are read first; a NULL in either column fails this conversion and
                    ' ends the call through the Catch.
                    Dim tmp1 As Date = wdataR("tb1_TUKI")
                    Dim tmp2 As Date = wdataR("tb1_NENDO")

                    'hcdの旧から新に変換する機能を追加
                    tHCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & wdataR("tb1_TCD") & " and " & "HCD=" & wdataR("tb1_HCD")) '新NO(OLDHCDがない場合は新NO)
                    ' Refer looks up the old insurer code, and "0" counts as no value. In that
                    ' case the row's own HCD is used, e.g. OLDHCD "0" with HCD 23 gives tHCD 23.
                    If tHCD = "0" Then tHCD = "" 'OLDHCDがPH21になってるかもしれないので
                    tHCD = IIf(tHCD <> "", tHCD, wdataR("tb1_HCD")) 'PH21になったHCDは元に戻す 


                    ' DCNT is shared and not reset here, so each call appends after entries left
                    ' by earlier calls. The arrays grow together so that index DCNT lines up
                    ' across ary and the key arrays.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' The record opens with two characters from index 5 of the era text of NENDO
                    ' and four from index 5 of the era year-month text of TUKI.
                    wSTR = ""
                    wSTR = wSTR & GetWareki(wdataR("tb1_NENDO")).Substring(5, 2)
                    wSTR = wSTR & GetWarekiYM(wdataR("tb1_TUKI")).Substring(5, 4)

                    ' Codes are zero-padded: TCD 1 becomes "01" and tHCD 23 becomes "023". The
                    ' converted insurer code, not the queried one, goes into the record.
                    wSTR = wSTR & Integer.Parse(wdataR("tb1_TCD")).ToString("00").ToString
                    wSTR = wSTR & Integer.Parse(tHCD).ToString("000").ToString

                    ' Fixed literals follow: "C ", the form number "25" (also stored in keys5) and
                    ' "1".
                    wSTR = wSTR & "C "
                    wSTR = wSTR & "25"
                    wSTR = wSTR & "1"
                    ' Today's date as yyMMdd is followed by an era year-month from HIdukeWA on
                    ' TUKI. The offset is -3 for months from 20020601 with HCD 1 to 299 or 999,
                    ' and -2 otherwise. For example, HCD 5 or 999 takes -3 and HCD 500 takes -2.
                    ' Next comes DIV from 保険者マスタ for HCD 001 to 887, or else one space.
                    wSTR = wSTR & Date.Today.ToString("yyMMdd").ToString
                    '暗号コード必要年度でチェック20130630
                    '2002/6/1
                    '点検対象帳票のうちの１つ（総括票のみ
                    '2.点検対象帳票（総括票、区分集計票1、区分集計票2、給付状況統計表Ａ、給付状況統計表Ｂ、給付状況統計表Ｎ、給付状況統計表Ｚ）では、2002年6月1日以降（平成14年6月サービス提供分以降）のデータについては、RR99ファイル、ML05ファイルに暗号シンボルコード（空白）を設定します。

                    '2007/9/18

                    '3.1級地の地域単価を含むデータで、2007年9月18日以降（平成19年9月審査月のデータ）のデータについては、RR99ファイル、ML05ファイルに暗号シンボルコード（空白）を設定します。
                    '【理由】
                    '6級地→3級地の改定が、暗号化に必要な「当月(1・2・3級地)」と「前月(6級地)」でなく、「前々月(1・2・3級地)」と「前月(6級地)」の変更だったからです。


                    '###002
                    '2013/6/28変更
                    '要支援(000,118)、居宅(001,117)が混在していて、(001,117)と(000,118)の単価が異なっているのに、
                    '前月の居宅(001,117)で暗号化しているものを当月の要支援(000,118)で読み込んで解読するため
                    'エラーになってしまいます。
                    wSTR = wSTR & IIf((tmp1.ToString("yyyyMMdd").ToString >= "20020601" And
                                     (wdataR("tb1_HCD") >= 1 And
                                      wdataR("tb1_HCD") <= 299 Or
                                      wdataR("tb1_HCD") = 999)) _
                                      , GetWarekiYM(HIdukeWA(wdataR("tb1_TUKI"), -3, "M")).Substring(5, 4) _
                                      , GetWarekiYM(HIdukeWA(wdataR("tb1_TUKI"), -2, "M")).Substring(5, 4))


                    '積上げの区分を抽出
                    wSTR = wSTR & IIf((wdataR("tb1_HCD") >= "001" And wdataR("tb1_HCD") <= "887"), Refer("保険者マスタ", "DIV", "TCD=" & wdataR("tb1_TCD") & " and " & "HCD" & "=" & wdataR("tb1_HCD")), " ")
                    ' Blank runs of 13, 13 and 8 spaces fill a 34-character area before the
                    ' amounts.
                    wSTR = wSTR & "             "
                    wSTR = wSTR & "             "
                    wSTR = wSTR & "        "

                    ' Each amount takes 13 characters: "0" for zero or positive, "-" for negative,
                    ' then the absolute value in 12 digits. For example, 1234 gives
                    ' "0000000001234" and -1234 gives "-000000001234". The eleven GETUC0 amounts
                    ' come first, in column order 361 to 371.
                    wSTR = wSTR & IIf(wdataR("tb1_G0C361") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(wdataR("tb1_G0C361") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(wdataR("tb1_G0C361") + 0)).ToString("000000000000").ToString)
                    wSTR = wSTR & IIf(wdataR("tb1_G0C362") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(wdataR("tb1_G0C362") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(wdataR("tb1_G0C362") + 0)).ToString("000000000000").ToString)
                    wSTR = wSTR & IIf(wdataR("tb1_G0C363") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(wdataR("tb1_G0C363") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(wdataR("tb1_G0C363") + 0)).ToString("000000000000").ToString)
                    wSTR = wSTR & IIf(wdataR("tb1_G0C364") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(wdataR("tb1_G0C364") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(wdataR("tb1_G0C364") + 0)).ToString("000000000000").ToString)
                    wSTR = wSTR & IIf(wdataR("tb1_G0C365") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(wdataR("tb1_G0C365") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(wdataR("tb1_G0C365") + 0)).ToString("000000000000").ToString)
                    wSTR = wSTR & IIf(wdataR("tb1_G0C366") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(wdataR("tb1_G0C366") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(wdataR("tb1_G0C366") + 0)).ToString("000000000000").ToString)
                    wSTR = wSTR & IIf(wdataR("tb1_G0C367") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(wdataR("tb1_G0C367") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(wdataR("tb1_G0C367") + 0)).ToString("000000000000").ToString)
                    wSTR = wSTR & IIf(wdataR("tb1_G0C368") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(wdataR("tb1_G0C368") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(wdataR("tb1_G0C368") + 0)).ToString("000000000000").ToString)
                    wSTR = wSTR & IIf(wdataR("tb1_G0C369") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(wdataR("tb1_G0C369") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(wdataR("tb1_G0C369") + 0)).ToString("000000000000").ToString)
                    wSTR = wSTR & IIf(wdataR("tb1_G0C370") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(wdataR("tb1_G0C370") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(wdataR("tb1_G0C370") + 0)).ToString("000000000000").ToString)
                    wSTR = wSTR & IIf(wdataR("tb1_G0C371") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(wdataR("tb1_G0C371") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(wdataR("tb1_G0C371") + 0)).ToString("000000000000").ToString)

                    ' The four GETUC02 amounts 372 to 375 follow in the same 13-character form,
                    ' making fifteen amounts per record.
                    wSTR = wSTR & IIf(wdataR("tb2_G0C372") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(wdataR("tb2_G0C372") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(wdataR("tb2_G0C372") + 0)).ToString("000000000000").ToString)
                    wSTR = wSTR & IIf(wdataR("tb2_G0C373") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(wdataR("tb2_G0C373") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(wdataR("tb2_G0C373") + 0)).ToString("000000000000").ToString)
                    wSTR = wSTR & IIf(wdataR("tb2_G0C374") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(wdataR("tb2_G0C374") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(wdataR("tb2_G0C374") + 0)).ToString("000000000000").ToString)
                    wSTR = wSTR & IIf(wdataR("tb2_G0C375") + 0 >= 0, "0" & Math.Abs(Decimal.Parse(wdataR("tb2_G0C375") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(wdataR("tb2_G0C375") + 0)).ToString("000000000000").ToString)

                    ' keys1 gets the four-digit year of the month date, with the fiscal-year date
                    ' written in the other branch.
                    If IsDBNull(tmp1) Then
                        keys1(DCNT) = tmp2.ToString("yyyy")  '月がない場合は年度を入れる。
                    Else
                        keys1(DCNT) = tmp1.ToString("yyyy")
                    End If
                    ' keys2 groups by the queried insurer code: 0 gives "2C1", 999 gives "2C2",
                    ' 888 gives "2C3", and any other code gives "2C4".
                    keys2(DCNT) = IIf(wdataR("tb1_HCD") = 0, "2C1", IIf(wdataR("tb1_HCD") = 999, "2C2", IIf(wdataR("tb1_HCD") = 888, "2C3", "2C4")))

                    ' keys3 and keys4 repeat the padded codes written into the record, so ordering
                    ' by them agrees with the record text.
                    keys3(DCNT) = Integer.Parse(wdataR("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(tHCD).ToString("000").ToString
                    keys5(DCNT) = "25"

                    ' The finished record lands at the same index as its keys.
                    ary(DCNT) = wSTR
                Loop
            End If


        Catch ex As Exception
            ' The error is rethrown with the method name in front and the original kept as
            ' InnerException.
            Throw New Exception("DGCOS25 " & ex.Message, ex)
            '終了処理
        Finally
            ' This runs on success and on failure, so the reader is released even when a row fails
            ' to format.
            If wdataR IsNot Nothing Then wdataR.Dispose()
        End Try


        ' Reached only after every row has been appended; an empty result still returns True with
        ' nothing added.
        DGCOS25 = True


    End Function

End Class
End Namespace
