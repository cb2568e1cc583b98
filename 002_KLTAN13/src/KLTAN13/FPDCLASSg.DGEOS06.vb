' Reads monthly amount rows from GETUE0 for one prefecture and a month range, optionally narrowed
' to one insurer, and turns each row into a fixed-width text record. Rows are kept only when the
' insurer exists in 保険者マスタ, its 報告マスタ G_FPD flag is 1, and its HCD is not one of 901 to 914. Each
' record and its sort keys are appended to arrays shared across the class (ary, keys0 to keys5),
' with DCNT as the shared counter. Field values come from the helpers Refer, GetWareki and
' GetWarekiYM, and the query runs through db.
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Data.Odbc
Imports Microsoft.Win32
Imports System.Security.Cryptography

Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Month bounds are quoted with single quotes doubled and compared with BETWEEN on TUKI.
    ''' Prefecture and insurer codes are stripped to their digits and inserted unquoted, so "13a"
    ''' becomes 13. An empty insurer code selects every qualifying insurer in the prefecture. Any
    ''' failure is rethrown rather than returned, so a caller sees either True or an exception.
    ''' </summary>
    Function DGEOS06(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim pReader As OdbcDataReader = Nothing
        Dim wSql As String = ""
        Dim wHEADER As String = ""
        wSql = "select "
        wSql &= " tb1.NENDO as tb1_NENDO"
        wSql &= ",tb1.TUKI as tb1_TUKI"
        wSql &= ",tb1.TCD as tb1_TCD"
        wSql &= ",tb1.HCD as tb1_HCD"
        wSql &= ",tb1.G0E156 as tb1_G0E156"
        wSql &= ",tb1.G0E157 as tb1_G0E157"
        wSql &= ",tb1.G0E076 as tb1_G0E076"
        wSql &= ",tb1.G0E077 as tb1_G0E077"
        wSql &= ",tb1.G0E078 as tb1_G0E078"
        wSql &= ",tb1.G0E079 as tb1_G0E079"
        wSql &= ",tb1.G0E080 as tb1_G0E080"
        wSql &= ",tb1.G0E081 as tb1_G0E081"
        wSql &= ",tb1.G0E082 as tb1_G0E082"
        wSql &= ",tb1.G0E083 as tb1_G0E083"
        wSql &= ",tb1.G0E084 as tb1_G0E084"
        wSql &= ",tb1.G0E085 as tb1_G0E085"
        wSql &= ",tb1.G0E086 as tb1_G0E086"
        wSql &= ",tb1.G0E087 as tb1_G0E087"
        wSql &= ",tb1.G0E088 as tb1_G0E088"
        wSql &= ",tb1.G0E089 as tb1_G0E089"
        wSql &= ",tb1.G0E090 as tb1_G0E090"
        wSql &= " from GETUE0 as tb1 "
        ' The two branches differ only in the extra tb1.HCD condition; the exists, G_FPD and
        ' excluded-HCD filters are repeated in both and must be kept in step.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            wSql = wSql &
            " where " &
            " " & "tb1.TUKI" & " between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" &
            "   and   tb1.TCD=" & New String(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString.Where(AddressOf Char.IsDigit).ToArray) & " and " & _
            "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & " and " & _
            "  (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " & _
            " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and " & _
             "tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and " & _
             "tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and " & _
             "tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            wSql = wSql &
            " where " &
            " " & "tb1.TUKI" & " between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "'" &
            "   and   tb1.TCD=" & New String(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString.Where(AddressOf Char.IsDigit).ToArray) & "   and   tb1.HCD=" & New String(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString.Where(AddressOf Char.IsDigit).ToArray) & " and " & _
            "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & " and " & _
            "  (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and " & _
            " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and " & _
             "tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and " & _
             "tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and " & _
             "tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        ' False is only a placeholder; the True at the end is reached only when every row has been
        ' appended.
        DGEOS06 = False
        Try
            ' The reader is closed in Finally whether the loop completes or throws.
            pReader = db.ExecuteSql2(wSql)
            If pReader.HasRows = True Then
                Do While pReader.Read
                    Dim wTUKI As Date = pReader("tb1_TUKI")
                    Dim wNENDO As Date = pReader("tb1_NENDO")
                    ' An OLDHCD of "0" is treated as no old code. The record then carries the old
                    ' insurer code when one exists and the current HCD otherwise. For example,
                    ' OLDHCD "0" with HCD 123 gives 123.
                    Dim wOLDHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & pReader("tb1_TCD") & " and " & "HCD=" & pReader("tb1_HCD"))
                    If wOLDHCD = "0" Then wOLDHCD = ""
                    Dim wHCD As String = IIf(wOLDHCD <> "", wOLDHCD, pReader("tb1_HCD"))
                    ' DCNT is incremented first, so the new record lands at index DCNT and every
                    ' array's upper bound equals DCNT. All seven arrays are resized together so
                    ' one index addresses a record and its keys.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    wHEADER = ""
                    '①ヘッダー情報Ａレコード
                    wHEADER &= GetWareki(pReader("tb1_NENDO")).Substring(5, 2) 　'【1】 データ年度(2)
                    wHEADER &= GetWarekiYM(pReader("tb1_TUKI")).Substring(5, 4) '【2】 データ月(4)
                    ' Codes are zero-padded to fixed width, for example TCD 1 becomes "01".
                    wHEADER &= Integer.Parse(pReader("tb1_TCD")).ToString("00").ToString '【3】 都道府県番号(2)
                    ' Uses the old insurer code when present, for example 7 becomes "007".
                    wHEADER &= Integer.Parse(wHCD).ToString("000").ToString '【4】 保険者番号(3)
                    wHEADER &= "E "                                             '【5】 レコード区分(2)
                    wHEADER &= "06"                                             '【6】 データ提供種別(2)
                    wHEADER &= "1"                                              '【7】 ファイル番号(1)
                    ' The creation date is the day the export runs, not a value from the row.
                    wHEADER &= Date.Today.ToString("yyMMdd").ToString           '【8】 作成年月日(6)
                    wHEADER &= GetWarekiYM(pReader("tb1_TUKI")).Substring(5, 4) '【9】 処理年月(4)
                    ' The DIV value from 保険者マスタ is filled in only when HCD falls between "001" and
                    ' "887". Otherwise a single space is written.
                    wHEADER &= IIf(pReader("tb1_HCD") >= "001" And pReader("tb1_HCD") <= "887",
                               Refer("保険者マスタ", "DIV",
                                                    "TCD=" & pReader("tb1_TCD") & " and " &
                                                    "HCD" & "=" & pReader("tb1_HCD")), " ") '【10】 返戻レコード/I/K区分(2)
                    ' G0E156 is written only when NENDO is on or after 2000-01-01 and TUKI is
                    ' before 2002-10-01. Both dates are compared as yyyyMMdd strings, which sort
                    ' like dates. Outside that window, 13 spaces keep the record width the same.
                    ' Amounts use "0" for zero or positive and "-" for negative, followed by the
                    ' absolute value padded to 12 digits. For example, -1234 becomes
                    ' "-000000001234", 13 characters.
                    wHEADER &=
                    If(wNENDO.ToString("yyyyMMdd") >= "20000101" And
                    wTUKI.ToString("yyyyMMdd").ToString < "20021001",
                    IIf(pReader("tb1_G0E156") >= 0, "0" & Math.Abs(Decimal.Parse(pReader("tb1_G0E156"))).ToString("000000000000").ToString _
                                                  , "-" & Math.Abs(Decimal.Parse(pReader("tb1_G0E156"))).ToString("000000000000").ToString), _
                    "             ")
                    ' Same date window and 13-character signed format as the previous field,
                    ' applied to G0E157.
                    wHEADER &=
                    If(wNENDO.ToString("yyyyMMdd") >= "20000101" And
                    wTUKI.ToString("yyyyMMdd").ToString < "20021001",
                    IIf(pReader("tb1_G0E157") >= 0, "0" & Math.Abs(Decimal.Parse(pReader("tb1_G0E157"))).ToString("000000000000").ToString _
                                                  , "-" & Math.Abs(Decimal.Parse(pReader("tb1_G0E157"))).ToString("000000000000").ToString), _
                    "             ")
                    ' Eight blank characters of filler between the conditional amounts and the
                    ' fixed amount block.
                    wHEADER &= "        "
                    ' G0E076 through G0E090 follow in column order, each as a 13-character signed
                    ' amount. Reordering these lines shifts every later field in the record.
                    wHEADER &= IIf(pReader("tb1_G0E076") >= 0, "0" & Math.Abs(Decimal.Parse(pReader("tb1_G0E076"))).ToString("000000000000").ToString _
                                                             , "-" & Math.Abs(Decimal.Parse(pReader("tb1_G0E076"))).ToString("000000000000").ToString)
                    wHEADER &= IIf(pReader("tb1_G0E077") >= 0, "0" & Math.Abs(Decimal.Parse(pReader("tb1_G0E077"))).ToString("000000000000").ToString _
                                                             , "-" & Math.Abs(Decimal.Parse(pReader("tb1_G0E077"))).ToString("000000000000").ToString)
                    wHEADER &= IIf(pReader("tb1_G0E078") >= 0, "0" & Math.Abs(Decimal.Parse(pReader("tb1_G0E078"))).ToString("000000000000").ToString _
                                                             , "-" & Math.Abs(Decimal.Parse(pReader("tb1_G0E078"))).ToString("000000000000").ToString)
                    wHEADER &= IIf(pReader("tb1_G0E079") >= 0, "0" & Math.Abs(Decimal.Parse(pReader("tb1_G0E079"))).ToString("000000000000").ToString _
                                                             , "-" & Math.Abs(Decimal.Parse(pReader("tb1_G0E079"))).ToString("000000000000").ToString)
                    wHEADER &= IIf(pReader("tb1_G0E080") >= 0, "0" & Math.Abs(Decimal.Parse(pReader("tb1_G0E080"))).ToString("000000000000").ToString _
                                                             , "-" & Math.Abs(Decimal.Parse(pReader("tb1_G0E080"))).ToString("000000000000").ToString)
                    wHEADER &= IIf(pReader("tb1_G0E081") >= 0, "0" & Math.Abs(Decimal.Parse(pReader("tb1_G0E081"))).ToString("000000000000").ToString _
                                                             , "-" & Math.Abs(Decimal.Parse(pReader("tb1_G0E081"))).ToString("000000000000").ToString)
                    wHEADER &= IIf(pReader("tb1_G0E082") >= 0, "0" & Math.Abs(Decimal.Parse(pReader("tb1_G0E082"))).ToString("000000000000").ToString _
                                                             , "-" & Math.Abs(Decimal.Parse(pReader("tb1_G0E082"))).ToString("000000000000").ToString)
                    wHEADER &= IIf(pReader("tb1_G0E083") >= 0, "0" & Math.Abs(Decimal.Parse(pReader("tb1_G0E083"))).ToString("000000000000").ToString _
                                                             , "-" & Math.Abs(Decimal.Parse(pReader("tb1_G0E083"))).ToString("000000000000").ToString)
                    wHEADER &= IIf(pReader("tb1_G0E084") >= 0, "0" & Math.Abs(Decimal.Parse(pReader("tb1_G0E084"))).ToString("000000000000").ToString _
                                                             , "-" & Math.Abs(Decimal.Parse(pReader("tb1_G0E084"))).ToString("000000000000").ToString)
                    wHEADER &= IIf(pReader("tb1_G0E085") >= 0, "0" & Math.Abs(Decimal.Parse(pReader("tb1_G0E085"))).ToString("000000000000").ToString _
                                                             , "-" & Math.Abs(Decimal.Parse(pReader("tb1_G0E085"))).ToString("000000000000").ToString)
                    wHEADER &= IIf(pReader("tb1_G0E086") >= 0, "0" & Math.Abs(Decimal.Parse(pReader("tb1_G0E086"))).ToString("000000000000").ToString _
                                                             , "-" & Math.Abs(Decimal.Parse(pReader("tb1_G0E086"))).ToString("000000000000").ToString)
                    wHEADER &= IIf(pReader("tb1_G0E087") >= 0, "0" & Math.Abs(Decimal.Parse(pReader("tb1_G0E087"))).ToString("000000000000").ToString _
                                                             , "-" & Math.Abs(Decimal.Parse(pReader("tb1_G0E087"))).ToString("000000000000").ToString)
                    wHEADER &= IIf(pReader("tb1_G0E088") >= 0, "0" & Math.Abs(Decimal.Parse(pReader("tb1_G0E088"))).ToString("000000000000").ToString _
                                                             , "-" & Math.Abs(Decimal.Parse(pReader("tb1_G0E088"))).ToString("000000000000").ToString)
                    wHEADER &= IIf(pReader("tb1_G0E089") >= 0, "0" & Math.Abs(Decimal.Parse(pReader("tb1_G0E089"))).ToString("000000000000").ToString _
                                                             , "-" & Math.Abs(Decimal.Parse(pReader("tb1_G0E089"))).ToString("000000000000").ToString)
                    wHEADER &= IIf(pReader("tb1_G0E090") >= 0, "0" & Math.Abs(Decimal.Parse(pReader("tb1_G0E090"))).ToString("000000000000").ToString _
                                                             , "-" & Math.Abs(Decimal.Parse(pReader("tb1_G0E090"))).ToString("000000000000").ToString)
                    If IsDBNull(wTUKI) = True Then
                        keys1(DCNT) = wNENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = wTUKI.ToString("yyyy") '診療 年
                    End If
                    ' The prefix is "1" when TUKI falls in April or May and its year differs from
                    ' the NENDO year, and "2" otherwise. The suffix depends on HCD: 0 gives E1,
                    ' 999 gives E2, 888 gives E3, and anything else gives E4. For example, NENDO
                    ' in 2001 with TUKI 2002-04 and HCD 888 yields "1E3".
                    keys2(DCNT) = IIf(((wTUKI.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or wTUKI.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") _
                                     And wNENDO.ToString("yyyyMMdd").ToString.Substring(0, 4) <> wTUKI.ToString("yyyyMMdd").ToString.Substring(0, 4)), _
                                     IIf(pReader("tb1_HCD") = 0, "1E1",
                                     IIf(pReader("tb1_HCD") = 999, "1E2",
                                     IIf(pReader("tb1_HCD") = 888, "1E3", "1E4"))), _
                                     IIf(pReader("tb1_HCD") = 0, "2E1",
                                     IIf(pReader("tb1_HCD") = 999, "2E2",
                                     IIf(pReader("tb1_HCD") = 888, "2E3", "2E4"))))
                    ' keys3 and keys4 repeat the padded prefecture and insurer codes from the
                    ' header, including the old-code substitution, so sorting by key matches the
                    ' record text.
                    keys3(DCNT) = Integer.Parse(pReader("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(wHCD).ToString("000").ToString
                    ' Matches the data type field "06" written into the header.
                    keys5(DCNT) = "06"
                    ' The finished record goes into the slot reserved by the ReDim above, paired
                    ' with keys1 to keys5 at the same index.
                    ary(DCNT) = wHEADER
                Loop
            End If
        Catch ex As Exception
            ' The function name is prefixed to the message and the original exception is kept as
            ' the inner exception.
            Throw New Exception("DGEOS06 " & ex.Message, ex)
        Finally
            If pReader IsNot Nothing Then pReader.Dispose()
        End Try
        ' Reached only after the loop completes without an exception, including when the query
        ' returns no rows.
        DGEOS06 = True
    End Function

End Class
End Namespace
