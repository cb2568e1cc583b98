' Reads monthly totals from GETUC0 for one prefecture and a month range, optionally narrowed to
' one insurer, and keeps only insurers listed in 保険者マスタ whose 報告マスタ G_FPD is 1, excluding HCD
' 901–914. Each row becomes one fixed-width text record plus five key values, written into the
' shared arrays ary and keys1–keys5 at the index held by the shared counter DCNT, which grows by
' one per row. Amount columns G0C106–G0C120 become 13-character signed fields. Errors inside the
' read loop are rethrown with the method name prefixed, and the reader is disposed on every path.
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Namespace KLTAN13
Partial Public Class FPDCLASSg
    ''' <summary>
    ''' The month bounds are inserted as quoted strings with single quotes doubled and compared with
    ''' BETWEEN. The prefecture and insurer numbers are run through Integer.Parse, so "07" becomes
    ''' 7. Parsing happens before the Try, so non-numeric input raises a FormatException without the
    ''' DGCOS08 prefix.
    ''' </summary>
    Function DGCOS08(ByVal g開始年月 As String, g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim sw1 As System.Data.Odbc.OdbcDataReader = Nothing        'データリーダー
        Dim SQLtxt As String = ""
        '基本項目抽出
        SQLtxt = "select "
        SQLtxt += " tb1.NENDO as tb1_NENDO"
        SQLtxt += ",tb1.TUKI as tb1_TUKI"
        SQLtxt += ",tb1.TCD as tb1_TCD"
        SQLtxt += ",tb1.HCD as tb1_HCD"
        SQLtxt += ",tb1.G0C106 as tb1_G0C106"
        SQLtxt += ",tb1.G0C107 as tb1_G0C107"
        SQLtxt += ",tb1.G0C108 as tb1_G0C108"
        SQLtxt += ",tb1.G0C109 as tb1_G0C109"
        SQLtxt += ",tb1.G0C110 as tb1_G0C110"
        SQLtxt += ",tb1.G0C111 as tb1_G0C111"
        SQLtxt += ",tb1.G0C112 as tb1_G0C112"
        SQLtxt += ",tb1.G0C113 as tb1_G0C113"
        SQLtxt += ",tb1.G0C114 as tb1_G0C114"
        SQLtxt += ",tb1.G0C115 as tb1_G0C115"
        SQLtxt += ",tb1.G0C116 as tb1_G0C116"
        SQLtxt += ",tb1.G0C117 as tb1_G0C117"
        SQLtxt += ",tb1.G0C118 as tb1_G0C118"
        SQLtxt += ",tb1.G0C119 as tb1_G0C119"
        SQLtxt += ",tb1.G0C120 as tb1_G0C120"
        SQLtxt += " from GETUC0 as tb1 "

        ' An empty insurer number means every insurer in the prefecture; the two branches differ
        ' only by the added HCD condition.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQLtxt += " where " _
                  & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and " _
                      & "'" & Replace(g終了年月, "'", "''") & "'" _
                  & "   and   " _
                      & "tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() _
                  & " and   " _
                  & "EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                  & " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
                  & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Same filter as above plus an exact HCD match.
            SQLtxt += " where " _
                  & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and " _
                      & "'" & Replace(g終了年月, "'", "''") & "'" _
                  & "   and   " _
                      & "tb1.TCD=" & Integer.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() _
                  & "   and   " _
                      & "tb1.HCD=" & Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() _
                  & " and   " _
                  & "EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                  & " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
                  & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "

        End If

        ' A row that throws leaves the method through the rethrow, so when this method returns,
        ' the result is True.
        DGCOS08 = False
        Try
            ' An empty result skips the loop and leaves DCNT and the arrays unchanged.
            sw1 = db.ExecuteSql2(SQLtxt)    '読込実行
            If sw1.HasRows = True Then
                Do While sw1.Read = True
                    ''''ｷｰ項目設定:データ接続後一気に設定
                    Dim wwTUKI As Date = CDate(sw1("tb1_TUKI"))
                    Dim wwNENDO As Date = CDate(sw1("tb1_NENDO"))

                    '保険者がマスタに未登録の場合は、過去の保険者データを確認
                    Dim ws_OLDHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & sw1("tb1_TCD") & " and " & "HCD=" & sw1("tb1_HCD"))
                    If ws_OLDHCD = "0" Then ws_OLDHCD = ""
                    Dim ws_HCD As String = IIf(ws_OLDHCD <> "", ws_OLDHCD, sw1("tb1_HCD"))

                    ' DCNT is incremented before the ReDim, so the new row lands at the new upper
                    ' bound. Preserve keeps entries already stored, including those from earlier
                    ' calls that share these arrays.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    ''''項目設定
                    Dim w_data As String = ""
                    '作成年度
                    w_data += GetWareki(sw1("tb1_NENDO")).Substring(5, 2)
                    '提出年月
                    w_data += GetWarekiYM(sw1("tb1_TUKI")).Substring(5, 4)
                    ' The prefecture is padded to two digits (7 becomes "07") and the insurer to
                    ' three (12 becomes "012").
                    w_data += Integer.Parse(sw1("tb1_TCD")).ToString("00").ToString
                    w_data += Integer.Parse(ws_HCD).ToString("000").ToString
                    ' Literal fields follow, then today's date as yyMMdd, so identical data
                    ' produces a different record on a different run date.
                    w_data += "C "
                    w_data += "08"
                    w_data += "1"
                    w_data += Date.Today.ToString("yyMMdd").ToString
                    ' Both sides are fixed-width yyyyMMdd strings, so string order matches date
                    ' order. From June 2002 on, HCD 1–299 or 999 step back three months and all
                    ' others two. For example, TUKI 2002-06 with HCD 100 gives 2002-03, and with
                    ' HCD 300 gives 2002-04. IIf evaluates both HIdukeWA calls either way.
                    w_data &= IIf(wwTUKI.ToString("yyyyMMdd").ToString >= "20020601" And _
                                  (sw1("tb1_HCD") >= 1 And sw1("tb1_HCD") <= 299 Or sw1("tb1_HCD") = 999),
                                  GetWarekiYM(HIdukeWA(sw1("tb1_TUKI"), -3, "M")).Substring(5, 4),
                                  GetWarekiYM(HIdukeWA(sw1("tb1_TUKI"), -2, "M")).Substring(5, 4))

                    '診療区分
                    w_data &= IIf(sw1("tb1_HCD") >= "001" And sw1("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & sw1("tb1_TCD") & " and " & "HCD" & "=" & sw1("tb1_HCD")), " ")
                    ' The 診療区分 field before this comes from DIV only when HCD is between "001" and
                    ' "887"; otherwise it is one space. Three blank fields of 13, 13 and 8
                    ' characters follow.
                    w_data += Space(13)
                    w_data += Space(13)
                    w_data += Space(8)
                    ' Each amount is a sign character, "0" or "-", followed by the absolute value
                    ' in 12 digits. For example, -1234 becomes "-000000001234" and 56 becomes
                    ' "0000000000056". Any fraction is rounded away by the format. A value above
                    ' 12 digits makes the field longer and shifts every later field.
                    w_data &= IIf(sw1("tb1_G0C106") >= 0, "0" & Math.Abs(Decimal.Parse(sw1("tb1_G0C106"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(sw1("tb1_G0C106"))).ToString("000000000000").ToString)
                    w_data &= IIf(sw1("tb1_G0C107") >= 0, "0" & Math.Abs(Decimal.Parse(sw1("tb1_G0C107"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(sw1("tb1_G0C107"))).ToString("000000000000").ToString)
                    w_data &= IIf(sw1("tb1_G0C108") >= 0, "0" & Math.Abs(Decimal.Parse(sw1("tb1_G0C108"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(sw1("tb1_G0C108"))).ToString("000000000000").ToString)
                    w_data &= IIf(sw1("tb1_G0C109") >= 0, "0" & Math.Abs(Decimal.Parse(sw1("tb1_G0C109"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(sw1("tb1_G0C109"))).ToString("000000000000").ToString)
                    w_data &= IIf(sw1("tb1_G0C110") >= 0, "0" & Math.Abs(Decimal.Parse(sw1("tb1_G0C110"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(sw1("tb1_G0C110"))).ToString("000000000000").ToString)
                    w_data &= IIf(sw1("tb1_G0C111") >= 0, "0" & Math.Abs(Decimal.Parse(sw1("tb1_G0C111"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(sw1("tb1_G0C111"))).ToString("000000000000").ToString)
                    w_data &= IIf(sw1("tb1_G0C112") >= 0, "0" & Math.Abs(Decimal.Parse(sw1("tb1_G0C112"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(sw1("tb1_G0C112"))).ToString("000000000000").ToString)
                    ' From December 2002 on, G0C113–G0C120 are written as 13 zeros. If
                    ' short-circuits, so those columns are not read in that case.
                    w_data &= If(wwTUKI.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(sw1("tb1_G0C113") >= 0, "0" & Math.Abs(Decimal.Parse(sw1("tb1_G0C113"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(sw1("tb1_G0C113"))).ToString("000000000000").ToString))
                    w_data &= If(wwTUKI.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(sw1("tb1_G0C114") >= 0, "0" & Math.Abs(Decimal.Parse(sw1("tb1_G0C114"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(sw1("tb1_G0C114"))).ToString("000000000000").ToString))
                    w_data &= If(wwTUKI.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(sw1("tb1_G0C115") >= 0, "0" & Math.Abs(Decimal.Parse(sw1("tb1_G0C115"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(sw1("tb1_G0C115"))).ToString("000000000000").ToString))
                    w_data &= If(wwTUKI.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(sw1("tb1_G0C116") >= 0, "0" & Math.Abs(Decimal.Parse(sw1("tb1_G0C116"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(sw1("tb1_G0C116"))).ToString("000000000000").ToString))
                    w_data &= If(wwTUKI.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(sw1("tb1_G0C117") >= 0, "0" & Math.Abs(Decimal.Parse(sw1("tb1_G0C117"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(sw1("tb1_G0C117"))).ToString("000000000000").ToString))
                    w_data &= If(wwTUKI.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(sw1("tb1_G0C118") >= 0, "0" & Math.Abs(Decimal.Parse(sw1("tb1_G0C118"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(sw1("tb1_G0C118"))).ToString("000000000000").ToString))
                    w_data &= If(wwTUKI.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(sw1("tb1_G0C119") >= 0, "0" & Math.Abs(Decimal.Parse(sw1("tb1_G0C119"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(sw1("tb1_G0C119"))).ToString("000000000000").ToString))
                    w_data &= If(wwTUKI.ToString("yyyyMMdd").ToString >= "20021201", "0000000000000", IIf(sw1("tb1_G0C120") >= 0, "0" & Math.Abs(Decimal.Parse(sw1("tb1_G0C120"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(sw1("tb1_G0C120"))).ToString("000000000000").ToString))
                    ''''各種キー設定
                    '作成年
                    If IsDBNull(wwTUKI) Then
                        keys1(DCNT) = wwNENDO.ToString("yyyy")
                    Else
                        ' The year key is the four-digit year of TUKI, for example 2003.
                        keys1(DCNT) = wwTUKI.ToString("yyyy")
                    End If
                    '診療年月区分
                    keys2(DCNT) = IIf(sw1("tb1_HCD") = 0, "2C1", IIf(sw1("tb1_HCD") = 999, "2C2", IIf(sw1("tb1_HCD") = 888, "2C3", "2C4")))
                    '統計単位キー（都道府県番号＋保険者番号）
                    keys3(DCNT) = Integer.Parse(sw1("tb1_TCD")).ToString("00").ToString
                    ' keys3 and keys4 repeat the record's prefecture and insurer fields, including
                    ' the OLDHCD substitution, so the keys match the record text.
                    keys4(DCNT) = Integer.Parse(ws_HCD).ToString("000").ToString
                    '入院入院外区分
                    keys5(DCNT) = "08"

                    ''''取得データ設定
                    ary(DCNT) = w_data  'レコードデータ

                Loop
            End If
        Catch ex As Exception
            ' The original exception is kept as the inner exception.
            Throw New Exception("DGCOS08 " + ex.Message, ex)
        Finally
            ' The reader is released on both the normal and the exception path.
            If sw1 IsNot Nothing Then sw1.Dispose()
        End Try

        ' This is reached when the loop finishes, even when no rows matched.
        DGCOS08 = True

        Return DGCOS08
    End Function 'DGCOS08
End Class
End Namespace
