' Reads yearly rows from NENA0 for one prefecture code and a range of years, optionally narrowed
' to one insurer, and turns each row into one fixed-width text record of type 04. Each record is
' appended to the class-level array ary, and its keys go into the parallel arrays keys1 to keys5,
' all indexed by the shared counter DCNT. Because of that counter, each call adds to what earlier
' calls built rather than replacing it. Insurer details come from Refer lookups against 保険者マスタ,
' and the era year text comes from GetWareki.
Imports System.Data.Odbc


Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    'ファイル

    Function DNAOS04(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim objcmd As OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim strL2 As String = ""
        Dim objhcd As String
        Dim strhcd As String
        Dim iDIV As Double

        'SQL文の作成
        strSQL = "select "
        strSQL &= " tb1.NENDO as tb1_NENDO"
        strSQL &= ",tb1.TCD as tb1_TCD"
        strSQL &= ",tb1.HCD as tb1_HCD"
        strSQL &= ",tb1.N0A046 as tb1_N0A046"
        strSQL &= ",tb1.N0A047 as tb1_N0A047"
        strSQL &= ",tb1.N0A048 as tb1_N0A048"
        strSQL &= ",tb1.N0A049 as tb1_N0A049"
        strSQL &= ",tb1.N0A050 as tb1_N0A050"
        strSQL &= ",tb1.N0A051 as tb1_N0A051"
        strSQL &= ",tb1.N0A052 as tb1_N0A052"
        strSQL &= ",tb1.N0A053 as tb1_N0A053"
        strSQL &= ",tb1.N0A054 as tb1_N0A054"
        strSQL &= ",tb1.N0A055 as tb1_N0A055"
        strSQL &= ",tb1.N0A056 as tb1_N0A056"
        strSQL &= ",tb1.N0A057 as tb1_N0A057"
        strSQL &= ",tb1.N0A058 as tb1_N0A058"
        strSQL &= ",tb1.N0A060 as tb1_N0A060"
        strSQL &= ",tb1.TUKI As tb1_TUKI"
        strSQL &= " from NENA0 as tb1 "

        ' The two branches differ only in the extra HCD equality filter. Year values are quoted
        ' with embedded quotes doubled, and the codes pass through CLng, so a non-numeric code
        ' throws here, before the Try, without the DNAOS04 prefix.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' A row is kept only if its insurer exists in 保険者マスタ and its 報告マスタ row has N_FPD equal
            ' to 1. HCD values 901 through 914 are excluded by text comparison.
            strSQL &= " where " & " tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' and " _
                                    & "'" & g終了年度.Replace("'", "''") & "'" _
                                    & "   and   tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString _
                                    & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                                    & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD " _
                                    & "  and   HCD=tb1.HCD)=1 and " _
                                    & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            strSQL &= " where " & " tb1.NENDO between '" & g開始年度.Replace("'", "''") & "' and " _
                                    & "'" & g終了年度.Replace("'", "''") & "'" _
                                    & "   and   tb1.TCD=" & CLng(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString _
                                    & "   and   tb1.HCD=" & CLng(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString _
                                        & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                                        & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD " _
                                        & "  and   HCD=tb1.HCD)=1 and " _
                                        & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        ' The Catch always rethrows, so a caller sees either True or an exception, never False.
        DNAOS04 = False
        Try
            'SQL実行
            objcmd = db.ExecuteSql2(strSQL, -1)

            If objcmd.HasRows Then
                Do While objcmd.Read
                    Dim wkFRYYMM As Date = New Date
                    ' A null TUKI leaves wkFRYYMM at the default Date, which the key step below
                    ' treats as Nothing and replaces with the NENDO year.
                    If Not IsDBNull(objcmd!tb1_TUKI) Then
                        wkFRYYMM = objcmd!tb1_TUKI
                    End If
                    ' NENDO must convert to Date; frYY drives both the cutoff test on the middle
                    ' amount fields and the fallback year key.
                    Dim frYY As Date = objcmd!tb1_NENDO

                    '保険者コード
                    objhcd = Refer("保険者マスタ", "OLDHCD", "TCD=" & objcmd!tb1_TCD & " and " & "HCD=" & objcmd!tb1_HCD)
                    ' An OLDHCD of "0" counts as no old code, so strhcd falls back to the current
                    ' HCD. For example, OLDHCD "0" and HCD 12 give strhcd 12, written as "012".
                    If objhcd = "0" Then
                        objhcd = ""
                    End If
                    strhcd = IIf(objhcd <> "", objhcd, objcmd!tb1_HCD)

                    ' The counter moves first, so the new slot is one above its previous value.
                    ' Preserve keeps entries from earlier rows and earlier calls, and all seven
                    ' arrays grow in step.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    ' The record header is two characters of GetWareki text at offset 5, then
                    ' "0000", the two-digit TCD and the three-digit insurer code. For example, TCD
                    ' 5 gives "05". A non-numeric code makes Integer.Parse throw, and the Catch
                    ' below wraps that error.
                    strL2 = ""
                    strL2 &= GetWareki(objcmd!tb1_NENDO).Substring(5, 2)
                    strL2 &= "0000"
                    strL2 &= Integer.Parse(objcmd!tb1_TCD).ToString("00").ToString
                    strL2 &= Integer.Parse(strhcd).ToString("000").ToString

                    strL2 &= "A " '文字情報識別区分
                    strL2 &= "04" 'レコード種別コード
                    strL2 &= "2"
                    'データ年月日
                    strL2 &= Date.Today.ToString("yyMMdd").ToString
                    strL2 &= "0000"  'データ年月日

                    '市町村国保の場合、"その他"を設定
                    iDIV = Refer("保険者マスタ", "DIV", "TCD=" & objcmd!tb1_TCD & " And " & "HCD" & "=" & objcmd!tb1_HCD) + 0

                    ' HCD 0, 888 and 999 always get "0" here. Any other insurer gets DIV formatted
                    ' with no decimal places.
                    strL2 &= IIf(objcmd!tb1_HCD = 0 Or objcmd!tb1_HCD = 888 Or objcmd!tb1_HCD = 999, "0", iDIV.ToString("0").ToString)
                    ' Fills blank fields of 13, 13 and 8 spaces, keeping the amount columns at
                    ' fixed offsets.
                    strL2 &= "             " '　（合計欄） List
                    strL2 &= "             "
                    strL2 &= "        " '予備
                    'ア 標準報酬月額
                    strL2 &= IIf(objcmd!tb1_N0A046 >= 0, "0" & Math.Abs(Decimal.Parse(objcmd!tb1_N0A046)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(objcmd!tb1_N0A046)).ToString("000000000000"))
                    '　うち法定合算対象（ア）
                    strL2 &= IIf(objcmd!tb1_N0A047 >= 0, "0" & Math.Abs(Decimal.Parse(objcmd!tb1_N0A047)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(objcmd!tb1_N0A047)).ToString("000000000000"))
                    '　標準報酬月額_保険者により上限の取り扱いが異なる場合（ア）
                    strL2 &= IIf(objcmd!tb1_N0A048 >= 0, "0" & Math.Abs(Decimal.Parse(objcmd!tb1_N0A048)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(objcmd!tb1_N0A048)).ToString("000000000000"))
                    'イ 厚生年金保険料－月額（被保険者）
                    strL2 &= If(frYY.ToString("yyyyMMdd") <= "20010101", IIf(objcmd!tb1_N0A049 >= 0, "0" & Math.Abs(Decimal.Parse(objcmd!tb1_N0A049)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(objcmd!tb1_N0A049)).ToString("000000000000")), "0000000000000")
                    '　（自己負担分）		
                    strL2 &= If(frYY.ToString("yyyyMMdd") <= "20010101", IIf(objcmd!tb1_N0A050 >= 0, "0" & Math.Abs(Decimal.Parse(objcmd!tb1_N0A050)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(objcmd!tb1_N0A050)).ToString("000000000000")), "0000000000000")
                    'ウ 都道府県単位保険料率を算定するために用いた被保険者数－月額
                    strL2 &= If(frYY.ToString("yyyyMMdd") <= "20010101", IIf(objcmd!tb1_N0A051 >= 0, "0" & Math.Abs(Decimal.Parse(objcmd!tb1_N0A051)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(objcmd!tb1_N0A051)).ToString("000000000000")), "0000000000000")
                    'エ 保険料率等を算定するために用いた被保険者の総報酬額の見込額－月額
                    strL2 &= If(frYY.ToString("yyyyMMdd") <= "20010101", IIf(objcmd!tb1_N0A052 >= 0, "0" & Math.Abs(Decimal.Parse(objcmd!tb1_N0A052)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(objcmd!tb1_N0A052)).ToString("000000000000")), "0000000000000")
                    'オ 国民年金保険料－被保険者
                    strL2 &= If(frYY.ToString("yyyyMMdd") <= "20010101", IIf(objcmd!tb1_N0A053 >= 0, "0" & Math.Abs(Decimal.Parse(objcmd!tb1_N0A053)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(objcmd!tb1_N0A053)).ToString("000000000000")), "0000000000000")
                    '　（自己負担分）	
                    strL2 &= If(frYY.ToString("yyyyMMdd") <= "20010101", IIf(objcmd!tb1_N0A054 >= 0, "0" & Math.Abs(Decimal.Parse(objcmd!tb1_N0A054)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(objcmd!tb1_N0A054)).ToString("000000000000")), "0000000000000")
                    '　国民年金保険料－事業主から徴収する金額
                    strL2 &= If(frYY.ToString("yyyyMMdd") <= "20010101", IIf(objcmd!tb1_N0A055 >= 0, "0" & Math.Abs(Decimal.Parse(objcmd!tb1_N0A055)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(objcmd!tb1_N0A055)).ToString("000000000000")), "0000000000000")
                    'カ 雇用保険料－労働者負担額
                    strL2 &= IIf(objcmd!tb1_N0A056 >= 0, "0" & Math.Abs(Decimal.Parse(objcmd!tb1_N0A056)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(objcmd!tb1_N0A056)).ToString("000000000000"))
                    '　年齢到達年金・失業等給付分
                    strL2 &= IIf(objcmd!tb1_N0A057 >= 0, "0" & Math.Abs(Decimal.Parse(objcmd!tb1_N0A057)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(objcmd!tb1_N0A057)).ToString("000000000000"))
                    'キ 介護保険料
                    strL2 &= IIf(objcmd!tb1_N0A058 >= 0, "0" & Math.Abs(Decimal.Parse(objcmd!tb1_N0A058)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(objcmd!tb1_N0A058)).ToString("000000000000"))
                    '総報酬月額相当額	　
                    strL2 &= "0000000000000"
                    '標準賞与額
                    strL2 &= IIf(objcmd!tb1_N0A060 >= 0, "0" & Math.Abs(Decimal.Parse(objcmd!tb1_N0A060)).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(objcmd!tb1_N0A060)).ToString("000000000000"))

                    ' keys1 takes the year from TUKI when it is present, otherwise from NENDO.
                    If wkFRYYMM = Nothing Then
                        keys1(DCNT) = frYY.ToString("yyyy")
                    Else
                        keys1(DCNT) = wkFRYYMM.ToString("yyyy")
                    End If
                    ' Maps HCD 0 to "111", 999 to "112", 888 to "113" and every other code to
                    ' "211".
                    keys2(DCNT) = IIf(objcmd!tb1_HCD = 0, "111", IIf(objcmd!tb1_HCD = 999, "112", IIf(objcmd!tb1_HCD = 888, "113", "211"))) 'タイプ
                    keys3(DCNT) = Integer.Parse(objcmd!tb1_TCD).ToString("00").ToString
                    ' keys3 and keys4 repeat the zero-padded codes written in the header, so the
                    ' keys match the record text.
                    keys4(DCNT) = Integer.Parse(strhcd).ToString("000").ToString

                    ' Matches the record type code "04" written into the record itself.
                    keys5(DCNT) = "04"

                    ary(DCNT) = strL2

                Loop
            End If
        Catch ex As Exception
            ' Wrapping keeps the original as the inner exception and adds the method name to the
            ' message. The Finally then disposes the reader whether the loop ended normally or
            ' failed.
            Throw New Exception("DNAOS04 " & ex.Message, ex)
        Finally
            If objcmd IsNot Nothing Then
                objcmd.Dispose()
            End If
        End Try
        ' Reached only without an exception. A query with no rows still returns True and leaves
        ' DCNT and the arrays unchanged.
        DNAOS04 = True
    End Function
End Class
End Namespace
