' Reads monthly totals for one prefecture and a month range, optionally for one insurer, by
' joining GETUC04 with GETUC0. It turns each row into one fixed-width text record of type "24" and
' appends it to the class-level array ary. Parallel sort keys go into keys1 to keys5 at the same
' DCNT index. DCNT and the arrays are shared class state, so repeated calls keep adding to the
' records already there. Helpers such as db.ExecuteSql2, Refer, GetWareki, GetWarekiYM and
' HIdukeWA come from the rest of the partial class.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSg

    '配列宣言

    Public Function DGCOS24(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' The reader starts as Nothing so the Finally block can tell whether the query ever
        ' returned one before disposing it.
        Dim rs As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim wstr2 As String = ""

        'ｾﾚｸﾄ
        strSQL = "select "

        ' tb1 supplies the key columns and two amounts, G0C346 and G0C347; tb2 supplies thirteen
        ' amounts, G0C348 to G0C360.
        strSQL = strSQL & " tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.G0C346 as tb1_G0C346"
        strSQL = strSQL & ",tb1.G0C347 as tb1_G0C347"
        strSQL = strSQL & ",tb2.G0C348 as tb2_G0C348"
        strSQL = strSQL & ",tb2.G0C349 as tb2_G0C349"
        strSQL = strSQL & ",tb2.G0C350 as tb2_G0C350"
        strSQL = strSQL & ",tb2.G0C351 as tb2_G0C351"
        strSQL = strSQL & ",tb2.G0C352 as tb2_G0C352"
        strSQL = strSQL & ",tb2.G0C353 as tb2_G0C353"
        strSQL = strSQL & ",tb2.G0C354 as tb2_G0C354"
        strSQL = strSQL & ",tb2.G0C355 as tb2_G0C355"
        strSQL = strSQL & ",tb2.G0C356 as tb2_G0C356"
        strSQL = strSQL & ",tb2.G0C357 as tb2_G0C357"
        strSQL = strSQL & ",tb2.G0C358 as tb2_G0C358"
        strSQL = strSQL & ",tb2.G0C359 as tb2_G0C359"
        strSQL = strSQL & ",tb2.G0C360 as tb2_G0C360"

        strSQL = strSQL & " from GETUC04 as tb1 "
        ' The join matches on prefecture, insurer and month, so a month appears only when both
        ' tables hold a row for it.
        strSQL = strSQL & " inner join GETUC0 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.TUKI =  tb2.TUKI"

        ' An empty insurer number selects every qualifying insurer in the prefecture, and
        ' otherwise only that one. The month bounds have single quotes doubled, while the numbers
        ' go through Long.Parse, so non-numeric input throws before any query runs and "013"
        ' becomes 13. Both branches also require a 保険者マスタ row and G_FPD = 1 in 報告マスタ, and they
        ' exclude HCD 901 to 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSQL = strSQL & " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'   and   tb1.TCD=" & Long.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            strSQL = strSQL & " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'   and   tb1.TCD=" & Long.Parse(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString() & "   and   tb1.HCD=" & Long.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DGCOS24 = False

        Try
            ' Any failure from the query or the loop below is caught and rethrown with the
            ' function name as a prefix.
            rs = db.ExecuteSql2(strSQL)

            If rs.HasRows Then
                While rs.Read

                    Dim KariTUKI As Date
                    Dim KariNENDO As Date

                    ' Both columns are assigned to Date, so their values must convert to dates.
                    KariTUKI = rs("tb1_TUKI")
                    KariNENDO = rs("tb1_NENDO")

                    Dim wOLDHCD As String
                    ' A stored OLDHCD of "0" means no old number, and then the current HCD is
                    ' used, e.g. OLDHCD "0" and HCD 45 give "45".
                    wOLDHCD = Refer("保険者マスタ", "OLDHCD", "TCD=" & rs("tb1_TCD") & " and " & "HCD=" & rs("tb1_HCD"))

                    If (wOLDHCD = "0") Then
                        wOLDHCD = ""
                    End If

                    Dim wHokenshaNO As String
                    wHokenshaNO = IIf(wOLDHCD <> "", wOLDHCD, rs("tb1_HCD"))

                    ' DCNT is advanced before the arrays grow, so the new record lands at the new
                    ' DCNT, and ReDim Preserve keeps records from earlier rows and earlier calls.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)

                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    wstr2 = ""

                    ' The header starts with two characters of the era fiscal year and four of the
                    ' processing year-month, both cut from position 5 of the era strings. It
                    ' continues with the prefecture padded to 2 digits and the insurer padded to
                    ' 3, e.g. 5 becomes "005".
                    wstr2 = wstr2 & GetWareki(rs("tb1_NENDO")).Substring(5, 2)      '和暦年度下2ケタ  xx
                    wstr2 = wstr2 & GetWarekiYM(rs("tb1_TUKI")).Substring(5, 4)      '処理年月        4ｹﾀ            xxxx
                    wstr2 = wstr2 & Integer.Parse(rs("tb1_TCD")).ToString("00").ToString        '都道府県番号（２桁)   xxXXXXXXXCxx
                    wstr2 = wstr2 & Integer.Parse(wHokenshaNO).ToString("000").ToString         '保険者番号 

                    ' After the data kind "C " come the record type "24", a fixed "1" and today's
                    ' date as yyMMdd, so the same data yields different records on different run
                    ' days.
                    wstr2 = wstr2 & "C "                                'データ種別

                    wstr2 = wstr2 & "24"                   'レセプト集計 細々ヘッダーレコード="24"
                    wstr2 = wstr2 & "1"

                    wstr2 = wstr2 & System.DateTime.Today.ToString("yyMMdd").ToString

                    ' The review month is HIdukeWA called with offset -3 and "M" when TUKI is on
                    ' or after 20020601 and HCD is 1 to 299 or 999, and with offset -2 otherwise.
                    ' The yyyyMMdd string comparison orders correctly because both sides are
                    ' fixed-width digits.
                    wstr2 = wstr2 & IIf(KariTUKI.ToString("yyyyMMdd").ToString >= "20020601" And (rs("tb1_HCD") >= 1 And rs("tb1_HCD") <= 299 Or rs("tb1_HCD") = 999), GetWarekiYM(HIdukeWA(rs("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(rs("tb1_TUKI"), -2, "M")).Substring(5, 4))

                    '審査月

                    wstr2 = wstr2 & IIf(rs("tb1_HCD") >= "001" And rs("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & rs("tb1_TCD") & " and " & "HCD" & "=" & rs("tb1_HCD")), " ")      '調整区分(X)

                    ' Blank padding of 13 + 13 + 8 = 34 characters precedes the amount fields.
                    wstr2 = wstr2 & "             "     '空白(13ｹﾀ)
                    wstr2 = wstr2 & "             "     '空白(13ｹﾀ)
                    wstr2 = wstr2 & "        "             '空白(8ｹﾀ)

                    ' Each amount takes 13 characters: "0" for zero or positive, "-" for negative,
                    ' then the absolute value padded to 12 digits. For example, -1234 gives
                    ' "-000000001234" and 500 gives "0000000000500". A value over 12 digits makes
                    ' the field longer.
                    wstr2 = wstr2 & IIf((rs("tb1_G0C346") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0C346") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0C346") + 0)).ToString("000000000000").ToString)       '療養の給付･治験に係る 薬剤の支給(-予防接種(12ｹﾀ)
                    ' For the month 20080601 with HCD 1 to 299 or 999, this amount is written as
                    ' thirteen zeros regardless of the stored value.
                    wstr2 = wstr2 & IIf(KariTUKI.ToString("yyyyMMdd").ToString = "20080601" And (rs("tb1_HCD") >= 1 And rs("tb1_HCD") <= 299 Or rs("tb1_HCD") = 999), "0000000000000", IIf((rs("tb1_G0C347") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb1_G0C347") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb1_G0C347") + 0)).ToString("000000000000").ToString))       '療養の給付･治験に係る 薬剤の支給(-予防接種(12ｹﾀ)

                    ' The thirteen tb2 amounts use the same 13-character sign-and-digits encoding,
                    ' giving fifteen amount fields in total.
                    wstr2 = wstr2 & IIf((rs("tb2_G0C348") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb2_G0C348") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb2_G0C348") + 0)).ToString("000000000000").ToString)
                    wstr2 = wstr2 & IIf((rs("tb2_G0C349") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb2_G0C349") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb2_G0C349") + 0)).ToString("000000000000").ToString)
                    wstr2 = wstr2 & IIf((rs("tb2_G0C350") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb2_G0C350") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb2_G0C350") + 0)).ToString("000000000000").ToString)
                    wstr2 = wstr2 & IIf((rs("tb2_G0C351") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb2_G0C351") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb2_G0C351") + 0)).ToString("000000000000").ToString)
                    wstr2 = wstr2 & IIf((rs("tb2_G0C352") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb2_G0C352") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb2_G0C352") + 0)).ToString("000000000000").ToString)
                    wstr2 = wstr2 & IIf((rs("tb2_G0C353") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb2_G0C353") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb2_G0C353") + 0)).ToString("000000000000").ToString)

                    wstr2 = wstr2 & IIf((rs("tb2_G0C354") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb2_G0C354") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb2_G0C354") + 0)).ToString("000000000000").ToString)
                    wstr2 = wstr2 & IIf((rs("tb2_G0C355") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb2_G0C355") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb2_G0C355") + 0)).ToString("000000000000").ToString)
                    wstr2 = wstr2 & IIf((rs("tb2_G0C356") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb2_G0C356") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb2_G0C356") + 0)).ToString("000000000000").ToString)
                    wstr2 = wstr2 & IIf((rs("tb2_G0C357") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb2_G0C357") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb2_G0C357") + 0)).ToString("000000000000").ToString)

                    wstr2 = wstr2 & IIf((rs("tb2_G0C358") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb2_G0C358") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb2_G0C358") + 0)).ToString("000000000000").ToString)
                    wstr2 = wstr2 & IIf((rs("tb2_G0C359") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb2_G0C359") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb2_G0C359") + 0)).ToString("000000000000").ToString)
                    wstr2 = wstr2 & IIf((rs("tb2_G0C360") + 0) >= 0, "0" & Math.Abs(Decimal.Parse(rs("tb2_G0C360") + 0)).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(rs("tb2_G0C360") + 0)).ToString("000000000000").ToString)

                    ' keys1 holds a four-digit year, taken from the processing month in the normal
                    ' path.
                    If IsDBNull(KariTUKI) Then
                        keys1(DCNT) = KariNENDO.ToString("yyyy") '仮の審査月で集計する場合
                    Else
                        keys1(DCNT) = KariTUKI.ToString("yyyy") '処理年月で集計する場合
                    End If

                    ' Group code: HCD 0 gives "2C1", 999 gives "2C2", 888 gives "2C3", and any
                    ' other value gives "2C4".
                    keys2(DCNT) = IIf(rs("tb1_HCD") = 0, "2C1", IIf(rs("tb1_HCD") = 999, "2C2", IIf(rs("tb1_HCD") = 888, "2C3", "2C4")))
                    ' These keys repeat the prefecture and insurer digits written into the header,
                    ' so sorting by them matches the record text.
                    keys3(DCNT) = Integer.Parse(rs("tb1_TCD")).ToString("00").ToString      '都道府県番号（２桁)   xxXXXXXXXCxx
                    keys4(DCNT) = Integer.Parse(wHokenshaNO).ToString("000").ToString       '保険者番号 

                    keys5(DCNT) = "24"

                    ' The record is stored at the same index as its keys.
                    ary(DCNT) = wstr2

                End While
            End If

        Catch ex As Exception
            ' Records appended before the failure stay in the arrays, and DCNT stays advanced.
            Throw New Exception("DGCOS24 " & ex.Message, ex)
        Finally
            If rs IsNot Nothing Then
                ' The reader is released on both success and failure.
                rs.Dispose()
            End If
        End Try

        ' True is returned on normal completion, including when no rows matched.
        DGCOS24 = True

    End Function


End Class
End Namespace
