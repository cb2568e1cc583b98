' Builds one text record for each row of NENF03 that has a matching NENF04 row, as record type 22,
' and returns nothing but True. DNFOS22 builds a SQL query from its arguments and reads the rows
' through db.ExecuteSql2. For each row it looks up codes in 保険者マスタ through Refer, then joins a
' header to fifteen numeric fields of 13 characters each, every one starting with a sign
' character. Each record goes into the shared array ary, and its sort keys into keys1 to keys5, at
' index DCNT. DCNT grows by one per row, so records from repeated calls pile up, and each record
' stays at the same index as its keys.
Imports System.Data.Odbc
Imports System.Math

Namespace KLTAN13
Partial Public Class FPDCLASSnH30


    ''' <summary>
    ''' Returns True whenever the loop finishes, even when no row matches, and reports failure by
    ''' throwing an exception. The year bounds are compared as strings with BETWEEN, which includes
    ''' both ends. An empty insurer number widens the query to every eligible insurer in the
    ''' prefecture.
    ''' </summary>
    Public Function DNFOS22(ByVal g開始年度 As String, ByVal g終了年度 As String,
                                  ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        '---------------------------------------------------------
        'レコード種別：①医療給付費等総括表CSVレコード（レコード識別番号：22）
        '---------------------------------------------------------
        Dim dr As OdbcDataReader = Nothing
        Dim StrSQL As String = ""
        Dim strCSV As String = ""

        ' Each column alias carries its table prefix, so tb1 and tb2 fields can be read by
        ' distinct names from the reader below.
        StrSQL = "select "
        StrSQL += " tb1.NENDO as tb1_NENDO"
        StrSQL += ",tb1.TCD as tb1_TCD"
        StrSQL += ",tb1.HCD as tb1_HCD"
        StrSQL += ",tb1.N0F316 as tb1_N0F316"
        StrSQL += ",tb1.N0F317 as tb1_N0F317"
        StrSQL += ",tb1.N0F318 as tb1_N0F318"
        StrSQL += ",tb1.N0F319 as tb1_N0F319"
        StrSQL += ",tb1.N0F320 as tb1_N0F320"
        StrSQL += ",tb1.N0F321 as tb1_N0F321"
        StrSQL += ",tb1.N0F322 as tb1_N0F322"
        StrSQL += ",tb1.N0F323 as tb1_N0F323"
        StrSQL += ",tb2.N0F325 as tb2_N0F325"
        StrSQL += ",tb2.N0F326 as tb2_N0F326"
        StrSQL += ",tb2.N0F327 as tb2_N0F327"
        StrSQL += ",tb2.N0F328 as tb2_N0F328"
        StrSQL += ",tb2.N0F329 as tb2_N0F329"
        StrSQL += ",tb2.N0F330 as tb2_N0F330"
        StrSQL += ",tb1.TUKI As tb1_TUKI"
        StrSQL += " from NENF03 as tb1 "
        ' The join needs prefecture, insurer and year all to match, so a NENF03 row with no NENF04
        ' counterpart produces no record.
        StrSQL += " inner join NENF04 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.NENDO =  tb2.NENDO"
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Single quotes in the year strings are doubled before the strings are quoted. The
            ' prefecture number goes through Val and is inserted unquoted, so "05" becomes 5 and
            ' non-numeric text becomes 0. A row is kept only if its insurer exists in 保険者マスタ, its
            ' 報告マスタ.N_FPD flag is 1, and its code is outside 901 to 914.
            StrSQL += " where " _
                   & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                   & "  and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString _
                   & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                   & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
                   & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Applies the same filter as the branch above, and also narrows the insurer code
            ' through Val, so "012" matches HCD 12.
            StrSQL += " where " _
                   & " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' " _
                   & "  and   tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ).ToString _
                   & "   and   tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString _
                   & " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " _
                   & " and   (select N_FPD from 報告マスタ where TCD=tb1.TCD   and   HCD=tb1.HCD)=1" _
                   & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        Dim blnData As Boolean = False
        Try
            ' Passes the finished SQL with -1 as the second argument. The Finally block disposes
            ' the reader whether or not reading succeeds.
            dr = db.ExecuteSql2(StrSQL, -1)
            If dr.HasRows Then
                Do While dr.Read
                    Dim dtSamplingDate As Date = New Date
                    ' When TUKI is null the date keeps its default value, which the key code below
                    ' tests to fall back to NENDO.
                    If Not IsDBNull(dr("tb1_TUKI")) Then
                        dtSamplingDate = dr("tb1_TUKI")
                    End If
                    Dim dtNendo As Date = dr("tb1_NENDO")

                    ' An old insurer code of "0" from the master counts as absent, so sHCD_N falls
                    ' back to the current HCD. For example, OLDHCD "0" with HCD 12 gives 12, while
                    ' OLDHCD 45 gives 45.
                    Dim sHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    If sHCD = "0" Then
                        sHCD = ""
                    End If
                    Dim sHCD_N As String = IIf(sHCD <> "", sHCD, dr("tb1_HCD"))
                    ' DCNT is incremented before the ReDim Preserve calls, so each array grows by
                    ' one and keeps its earlier entries. The new record therefore lands in the
                    ' last slot, at the same index in every array.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    strCSV = ""
                    ' Takes the two characters at positions 6 and 7 of the string that GetWareki
                    ' returns for the fiscal year.
                    strCSV &= GetWareki(dr("tb1_NENDO")).Substring(5, 2)
                    '保険者マスタ．都道府県番号（2桁）
                    '保険者マスタ．保険者番号（4桁）
                    strCSV &= "0000"
                    '保険者マスタ．保険者番号（4桁）の後ろに、都道府県番号を結合

                    strCSV &= Integer.Parse(dr("tb1_TCD")).ToString("00").ToString()
                    ' Pads the insurer code to three digits, so 12 becomes "012". The same
                    ' formatting produces keys4, so the record and its key agree.
                    strCSV &= Integer.Parse(sHCD_N).ToString("000").ToString()

                    'レコード種別
                    strCSV &= "F "
                    'レコード種別（2桁）
                    strCSV &= "22"
                    'テーブル種別（1桁）
                    strCSV &= "2"
                    'データ作成年月日（CSV出力日/8桁）
                    strCSV &= Date.Today.ToString("yyMMdd").ToString()
                    'データ様式バーション（4桁）
                    strCSV &= "0000"

                    '医療機関コード（13桁）
                    '都道府県分で０、全国健保、後期高齢は888とする。
                    Dim Ｙ14HCD As Boolean = (dr("tb1_HCD") = 0 Or dr("tb1_HCD") = 888 Or dr("tb1_HCD") = 999)
                    ' For insurer codes 0, 888 and 999 this field is the literal "0". For any
                    ' other code, the DIV value from 保険者マスタ is read as a Double and formatted with
                    ' no decimals, so 3 gives "3".
                    Dim Ｙ14Val As String = "0"
                    Dim Ｙ14Num As Double = CDbl(Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") &
                                                " And " & "HCD" & "=" & dr("tb1_HCD"))) + 0
                    strCSV &= IIf(Ｙ14HCD, Ｙ14Val, Ｙ14Num.ToString("0").ToString())
                    ' The three blank runs add 34 spaces after the code field.
                    strCSV &= "             "
                    strCSV &= "             "
                    strCSV &= "        "
                    '被保険者一般数（10桁）
                    Dim Y1PLUS As Boolean = ((dr("tb1_N0F316") + 0) >= 0)
                    ' Each count is written as a sign character followed by the absolute value
                    ' padded to twelve digits, 13 characters in all. So 45 gives "0000000000045"
                    ' and -45 gives "-000000000045", and zero counts as non-negative. Every
                    ' numeric field below repeats this pattern.
                    Dim Y1VAL As String = "0"
                    Dim Y1NUM As Decimal = Abs(Decimal.Parse(dr("tb1_N0F316") + 0))
                    strCSV &= IIf(Y1PLUS, Y1VAL & Y1NUM.ToString("000000000000"), "-" & Y1NUM.ToString("000000000000"))
                    '被保険者退職数（10桁）
                    Dim Y2PLUS As Boolean = ((dr("tb1_N0F317") + 0) >= 0)
                    Dim Y2VAL As String = "0"
                    Dim Y2NUM As Decimal = Abs(Decimal.Parse(dr("tb1_N0F317") + 0))
                    strCSV &= IIf(Y2PLUS, Y2VAL & Y2NUM.ToString("000000000000"), "-" & Y2NUM.ToString("000000000000"))
                    '被扶養者数（10桁）
                    Dim Y3PLUS As Boolean = ((dr("tb1_N0F318") + 0) >= 0)
                    Dim Y3VAL As String = "0"
                    Dim Y3NUM As Decimal = Abs(Decimal.Parse(dr("tb1_N0F318") + 0))
                    strCSV &= IIf(Y3PLUS, Y3VAL & Y3NUM.ToString("000000000000"), "-" & Y3NUM.ToString("000000000000"))
                    '一般給付（療養の給付・入院時食事療養費等）日数（10桁）
                    Dim Y4PLUS As Boolean = ((dr("tb1_N0F319") + 0) >= 0)
                    Dim Y4VAL As String = "0"
                    Dim Y4NUM As Decimal = Abs(Decimal.Parse(dr("tb1_N0F319") + 0))
                    strCSV &= IIf(Y4PLUS, Y4VAL & Y4NUM.ToString("000000000000"), "-" & Y4NUM.ToString("000000000000"))
                    '退職給付（療養の給付・入院時食事療養費等）日数（10桁）
                    Dim Y5PLUS As Boolean = ((dr("tb1_N0F320") + 0) >= 0)
                    Dim Y5VAL As String = "0"
                    Dim Y5NUM As Decimal = Abs(Decimal.Parse(dr("tb1_N0F320") + 0))
                    strCSV &= IIf(Y5PLUS, Y5VAL & Y5NUM.ToString("000000000000"), "-" & Y5NUM.ToString("000000000000"))
                    '被扶養（療養の給付・入院時食事療養費等）日数（10桁）
                    Dim Y6PLUS As Boolean = ((dr("tb1_N0F321") + 0) >= 0)
                    Dim Y6VAL As String = "0"
                    Dim Y6NUM As Decimal = Abs(Decimal.Parse(dr("tb1_N0F321") + 0))
                    strCSV &= IIf(Y6PLUS, Y6VAL & Y6NUM.ToString("000000000000"), "-" & Y6NUM.ToString("000000000000"))
                    '一般給付（療養の給付・入院時食事療養費等）点数（10桁）
                    Dim Y7PLUS As Boolean = ((dr("tb1_N0F322") + 0) >= 0)
                    Dim Y7VAL As String = "0"
                    Dim Y7NUM As Decimal = Abs(Decimal.Parse(dr("tb1_N0F322") + 0))
                    strCSV &= IIf(Y7PLUS, Y7VAL & Y7NUM.ToString("000000000000"), "-" & Y7NUM.ToString("000000000000"))
                    '退職給付（療養の給付・入院時食事療養費等）点数（10桁）
                    Dim Y8PLUS As Boolean = ((dr("tb1_N0F323") + 0) >= 0)
                    Dim Y8VAL As String = "0"
                    Dim Y8NUM As Decimal = Abs(Decimal.Parse(dr("tb1_N0F323") + 0))
                    strCSV &= IIf(Y8PLUS, Y8VAL & Y8NUM.ToString("000000000000"), "-" & Y8NUM.ToString("000000000000"))
                    '被扶養（療養の給付・入院時食事療養費等）点数（10桁）
                    '出力データなしの場合は「0000000000000」（10桁の0）
                    strCSV &= "0000000000000"
                    '出力データありの場合は上記のフォーマット
                    '被保険者（医療給付費）日数（10桁）
                    Dim Y9PLUS As Boolean = ((dr("tb2_N0F325") + 0) >= 0)
                    Dim Y9VAL As String = "0"
                    Dim Y9NUM As Decimal = Abs(Decimal.Parse(dr("tb2_N0F325") + 0))
                    strCSV &= IIf(Y9PLUS, Y9VAL & Y9NUM.ToString("000000000000"), "-" & Y9NUM.ToString("000000000000"))
                    '被保険者（高額療養費）日数（10桁）
                    Dim Y10PLUS As Boolean = ((dr("tb2_N0F326") + 0) >= 0)
                    Dim Y10VAL As String = "0"
                    Dim Y10NUM As Decimal = Abs(Decimal.Parse(dr("tb2_N0F326") + 0))
                    strCSV &= IIf(Y10PLUS, Y10VAL & Y10NUM.ToString("000000000000"), "-" & Y10NUM.ToString("000000000000"))
                    '被扶養（医療給付費）日数（10桁）
                    Dim Y11PLUS As Boolean = ((dr("tb2_N0F327") + 0) >= 0)
                    Dim Y11VAL As String = "0"
                    Dim Y11NUM As Decimal = Abs(Decimal.Parse(dr("tb2_N0F327") + 0))
                    strCSV &= IIf(Y11PLUS, Y11VAL & Y11NUM.ToString("000000000000"), "-" & Y11NUM.ToString("000000000000"))
                    '被扶養（高額療養費）日数（10桁）
                    Dim Y12PLUS As Boolean = ((dr("tb2_N0F328") + 0) >= 0)
                    Dim Y12VAL As String = "0"
                    Dim Y12NUM As Decimal = Abs(Decimal.Parse(dr("tb2_N0F328") + 0))
                    strCSV &= IIf(Y12PLUS, Y12VAL & Y12NUM.ToString("000000000000"), "-" & Y12NUM.ToString("000000000000"))

                    '被保険者（医療給付費）点数（10桁）
                    Dim Y13PLUS As Boolean = ((dr("tb2_N0F329") + 0) >= 0)
                    Dim Y13VAL As String = "0"
                    Dim Y13NUM As Decimal = Abs(Decimal.Parse(dr("tb2_N0F329") + 0))
                    strCSV &= IIf(Y13PLUS, Y13VAL & Y13NUM.ToString("000000000000"), "-" & Y13NUM.ToString("000000000000"))

                    '被保険者（高額療養費）点数（10桁）
                    Dim Y14PLUS As Boolean = ((dr("tb2_N0F330") + 0) >= 0)
                    Dim Y14VAL As String = "0"
                    Dim Y14NUM As Decimal = Abs(Decimal.Parse(dr("tb2_N0F330") + 0))
                    strCSV &= IIf(Y14PLUS, Y14VAL & Y14NUM.ToString("000000000000"), "-" & Y14NUM.ToString("000000000000"))

                    'KEY情報
                    If dtSamplingDate = #12:00:00 AM# Then
                        ' The key year comes from TUKI when it is present and from NENDO
                        ' otherwise, in four digits.
                        keys1(DCNT) = dtNendo.ToString("yyyy")  '年度
                    Else
                        keys1(DCNT) = dtSamplingDate.ToString("yyyy")  '年度
                    End If
                    ' Maps insurer 0 to "161", 999 to "162", 888 to "163" and any other code to
                    ' "261". IIf evaluates every branch, but each branch is a constant.
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "161", IIf(dr("tb1_HCD") = 999, "162", IIf(dr("tb1_HCD") = 888, "163", "261"))) '診療区分、月遅れ区分
                    ' Uses the same two-digit formatting as the record header, so keys3 matches
                    ' the prefecture digits inside the record.
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString()             '都道府県番号
                    keys4(DCNT) = Integer.Parse(sHCD_N).ToString("000").ToString()          '保険者番号
                    ' Every record from this method carries "22" in keys5, matching the record
                    ' type written in the header.
                    keys5(DCNT) = "22"      'CSVデータ出力形式コード（要求・請求）

                    ' The record is stored after its keys at the same index DCNT, which is how
                    ' callers pair each record with its keys.
                    ary(DCNT) = strCSV
                Loop
            End If
        Catch ex As Exception
            ' Any error, including an Integer.Parse or Decimal.Parse that fails on a bad value, is
            ' rethrown with "DNFOS22 " in front of its message and the original kept as the inner
            ' exception.
            Throw New Exception("DNFOS22 " + ex.Message, ex)
        Finally
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
        Return True
    End Function

End Class
End Namespace
