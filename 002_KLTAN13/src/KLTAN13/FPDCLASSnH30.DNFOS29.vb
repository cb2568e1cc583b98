' Reads yearly amount rows for one prefecture (and optionally one insurer) by joining NENF02 with
' NENF03 over a year range, and turns each row into a fixed-width text record. Each record is
' appended to the class-level arrays ary and keys1 to keys5 at index DCNT, which grows by one per
' row and is never reset here, so repeated calls keep appending. QuoteLiteral and NumericLiteral
' shape the parameter values before they are placed into the query text. The function returns True
' once every row is stored; any failure inside the read loop is rethrown with the method name
' prefixed.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    '1003010ハッシデータ登録
    Public Function DNFOS29(ByVal g開始年度 As String, g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim dr As OdbcDataReader = Nothing
        ' Holds the SELECT text first, and later is reused inside the loop to build each output
        ' record.
        Dim SQL As String = ""
        Dim SQLu As String = ""
        SQL = "select "
        SQL = SQL & " tb1.NENDO as tb1_NENDO"
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.N0F421 as tb1_N0F421"
        SQL = SQL & ",tb1.N0F422 as tb1_N0F422"
        SQL = SQL & ",tb1.N0F423 as tb1_N0F423"
        SQL = SQL & ",tb1.N0F424 as tb1_N0F424"
        SQL = SQL & ",tb1.N0F425 as tb1_N0F425"
        SQL = SQL & ",tb2.N0F426 as tb2_N0F426"
        SQL = SQL & ",tb2.N0F427 as tb2_N0F427"
        SQL = SQL & ",tb2.N0F428 as tb2_N0F428"
        SQL = SQL & ",tb2.N0F429 as tb2_N0F429"
        SQL = SQL & ",tb2.N0F430 as tb2_N0F430"
        SQL = SQL & ",tb2.N0F431 as tb2_N0F431"
        SQL = SQL & ",tb2.N0F432 as tb2_N0F432"
        SQL = SQL & ",tb2.N0F433 as tb2_N0F433"
        SQL = SQL & ",tb2.N0F434 as tb2_N0F434"
        SQL = SQL & ",tb2.N0F435 as tb2_N0F435"

        SQL = SQL & ",tb1.TUKI As tb1_TUKI"
        SQL = SQL & " from NENF02 as tb1 "
        SQL = SQL & " inner join NENF03 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.NENDO =  tb2.NENDO"

        ' An empty gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ selects every insurer of the prefecture; otherwise an extra HCD
        ' filter limits rows to that insurer. Both branches keep the rows that exist in 保険者マスタ,
        ' have N_FPD = 1 in 報告マスタ, and whose HCD is not 901 to 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL = SQL & " where "
            SQL = SQL & " tb1.NENDO between '" & QuoteLiteral(g開始年度) & "' and '" & QuoteLiteral(g終了年度) & "' " '　処理年月
            ' NumericLiteral runs before the Try, so a non-numeric or empty gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ throws
            ' here without the "DNFOS29" prefix.
            SQL = SQL & "  and  " & " tb1.TCD=" & NumericLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
            SQL = SQL & " and  " & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            SQL = SQL & " and  " & " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " & " and  " & " HCD=tb1.HCD)=1"
            SQL = SQL & " and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"

        Else
            SQL = SQL & " where "
            SQL = SQL & " tb1.NENDO between '" & QuoteLiteral(g開始年度) & "' and '" & QuoteLiteral(g終了年度) & "' " '　処理年月
            SQL = SQL & "  and  " & " tb1.TCD=" & NumericLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
            SQL = SQL & "   and  " & " tb1.HCD=" & NumericLiteral(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)
            SQL = SQL & " and  " & " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            SQL = SQL & " and  " & " (select N_FPD from 報告マスタ where TCD=tb1.TCD  " & " and  " & " HCD=tb1.HCD)=1"
            SQL = SQL & " and " & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DNFOS29 = False

        Try

            ' The reader is disposed in Finally whether the loop completes or fails.
            dr = db.ExecuteSql2(SQL, -1)

            ' With no matching rows nothing is appended and the function still returns True.
            If dr.HasRows = True Then
                While (dr.Read = True)
                    ' New Date(0) equals DateTime.MinValue, which marks a null TUKI for the year
                    ' choice further down.
                    Dim wkdt As Date = New Date(0)
                    If IsDBNull(dr("tb1_TUKI")) = False Then
                        wkdt = CDate(dr("tb1_TUKI"))
                    End If
                    Dim yomidt As Date = CDate(dr.Item("tb1_NENDO"))
                    ' An OLDHCD value of "0" counts as none. Example: OLDHCD "0" and HCD 123 give
                    ' wstr "123"; OLDHCD "45" gives wstr "45", which is then padded to "045".
                    Dim iHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr.Item("tb1_TCD") & " and " & "HCD=" & dr.Item("tb1_HCD"))
                    If iHCD = "0" Then
                        iHCD = ""
                    End If
                    Dim wstr As String = IIf(iHCD <> "", iHCD, dr.Item("tb1_HCD"))

                    ' DCNT is incremented before the ReDim Preserve calls, so each array gets
                    ' exactly one more slot and the new row is written at index DCNT while earlier
                    ' entries are kept.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)

                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    SQL = ""
                    ' The record starts with the two characters at index 5 of GetWareki's result
                    ' for NENDO.
                    SQL = SQL & GetWareki(dr.Item("tb1_NENDO")).Substring(5, 2)


                    SQL = SQL & "0000"
                    ' TCD is padded to two digits and the insurer code to three, e.g. TCD 7 and
                    ' wstr "12" give "07012".
                    SQL = SQL & Int32.Parse((dr.Item("tb1_TCD"))).ToString("00").ToString()


                    SQL = SQL & Int32.Parse((wstr)).ToString("000").ToString()
                    SQL = SQL & "F "
                    SQL = SQL & "29"

                    SQL = SQL & "2"
                    ' The creation date is today's date in yyMMdd form, so the same data yields
                    ' different records on different days.
                    SQL = SQL & Date.Today.ToString("yyMMdd").ToString() '作成年月日


                    SQL = SQL & "0000"

                    ' HCD 0, 888 and 999 get division "0"; other insurers get the DIV value looked
                    ' up by Refer, formatted with no padding. IIf evaluates both branches, so the
                    ' DIV lookup runs for every row.
                    SQL = SQL & IIf(dr.Item("tb1_HCD") = 0 Or dr.Item("tb1_HCD") = 888 Or dr.Item("tb1_HCD") = 999, "0", (Refer("保険者マスタ", "DIV", "TCD=" & dr.Item("tb1_TCD") & " And " & "HCD" & "=" & dr.Item("tb1_HCD")) + 0).ToString("0").ToString())  '特別会計区分
                    ' Three runs of blanks add 34 spaces of padding before the amount fields.
                    SQL = SQL & "             "
                    SQL = SQL & "             "
                    SQL = SQL & "        "

                    ' Each amount becomes 13 characters: a sign character ("0" for zero or
                    ' positive, "-" for negative) followed by the absolute value padded to 12
                    ' digits. Example: 1234 gives "0000000001234" and -56 gives "-000000000056".
                    ' The fifteen amount fields together take 195 characters.
                    SQL = SQL & IIf(dr.Item("tb1_N0F421") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(dr.Item("tb1_N0F421") + 0)).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr.Item("tb1_N0F421") + 0)).ToString("000000000000")) '46入院診療報酬収入
                    SQL = SQL & IIf(dr.Item("tb1_N0F422") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(dr.Item("tb1_N0F422") + 0)).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr.Item("tb1_N0F422") + 0)).ToString("000000000000")) '47入院時食事療養費収入
                    SQL = SQL & IIf(dr.Item("tb1_N0F423") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(dr.Item("tb1_N0F423") + 0)).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr.Item("tb1_N0F423") + 0)).ToString("000000000000")) '48入院時生活療養費収入

                    SQL = SQL & IIf(dr.Item("tb1_N0F424") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(dr.Item("tb1_N0F424") + 0)).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr.Item("tb1_N0F424") + 0)).ToString("000000000000"))  '49その他の診療報酬収入
                    SQL = SQL & IIf(dr.Item("tb1_N0F425") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(dr.Item("tb1_N0F425") + 0)).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr.Item("tb1_N0F425") + 0)).ToString("000000000000"))  '50使用料及び手数料収入
                    SQL = SQL & IIf(dr.Item("tb2_N0F426") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(dr.Item("tb2_N0F426") + 0)).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr.Item("tb2_N0F426") + 0)).ToString("000000000000"))  '51一部事務組合等負担金収入

                    SQL = SQL & IIf(dr.Item("tb2_N0F427") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(dr.Item("tb2_N0F427") + 0)).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr.Item("tb2_N0F427") + 0)).ToString("000000000000"))  '52特別徴収保険料
                    SQL = SQL & IIf(dr.Item("tb2_N0F428") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(dr.Item("tb2_N0F428") + 0)).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr.Item("tb2_N0F428") + 0)).ToString("000000000000"))  '53公費補助金収入

                    SQL = SQL & IIf(dr.Item("tb2_N0F429") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(dr.Item("tb2_N0F429") + 0)).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr.Item("tb2_N0F429") + 0)).ToString("000000000000"))  '54一部事務組合等補助金収入
                    SQL = SQL & IIf(dr.Item("tb2_N0F430") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(dr.Item("tb2_N0F430") + 0)).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr.Item("tb2_N0F430") + 0)).ToString("000000000000"))  '55財産収入
                    SQL = SQL & IIf(dr.Item("tb2_N0F431") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(dr.Item("tb2_N0F431") + 0)).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr.Item("tb2_N0F431") + 0)).ToString("000000000000"))  '56分娩育児一時金収入

                    SQL = SQL & IIf(dr.Item("tb2_N0F432") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(dr.Item("tb2_N0F432") + 0)).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr.Item("tb2_N0F432") + 0)).ToString("000000000000"))  '57助産費収入
                    SQL = SQL & IIf(dr.Item("tb2_N0F433") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(dr.Item("tb2_N0F433") + 0)).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr.Item("tb2_N0F433") + 0)).ToString("000000000000"))  '58葬祭費収入
                    SQL = SQL & IIf(dr.Item("tb2_N0F434") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(dr.Item("tb2_N0F434") + 0)).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr.Item("tb2_N0F434") + 0)).ToString("000000000000"))  '59その他の事業収入
                    SQL = SQL & IIf(dr.Item("tb2_N0F435") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(dr.Item("tb2_N0F435") + 0)).ToString("000000000000"), "-" & System.Math.Abs(Decimal.Parse(dr.Item("tb2_N0F435") + 0)).ToString("000000000000"))  '60繰入金

                    ' The TUKI year is used when it was set, otherwise the NENDO year. Both are
                    ' read from each row, so every record gets its own row's year
                    ' key.
                    If wkdt = DateTime.MinValue Then
                        keys1(DCNT) = yomidt.ToString("yyyy")
                    Else
                        keys1(DCNT) = wkdt.ToString("yyyy")
                    End If '年度

                    ' The key code depends on HCD: 0 gives "161", 999 gives "162", 888 gives
                    ' "163", and any other HCD gives "261".
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "161", IIf(dr("tb1_HCD") = 999, "162", IIf(dr("tb1_HCD") = 888, "163", "261"))) '表Noの指定
                    ' keys3 and keys4 use the same padded prefecture and insurer codes that were
                    ' written into the record.
                    keys3(DCNT) = Int32.Parse((dr.Item("tb1_TCD"))).ToString("00").ToString()
                    keys4(DCNT) = Int32.Parse((wstr)).ToString("000").ToString()
                    keys5(DCNT) = "29" 'FPD29

                    ' The finished fixed-width record is stored beside its keys at the same index
                    ' DCNT.
                    ary(DCNT) = SQL
                End While
            End If

        Catch ex As Exception

            ' The original exception is kept as InnerException, and its message gets the method
            ' name as a prefix.
            Throw New Exception("DNFOS29 " & ex.Message, ex)

        Finally
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try

        ' The only normal exit sets True, so callers get either True or an exception.
        DNFOS29 = True
    End Function

    ''' <summary>
    ''' Doubles every single quote so the value can sit inside a quoted SQL string; Nothing becomes
    ''' an empty string.
    ''' </summary>
    Private Shared Function QuoteLiteral(ByVal value As String) As String
        If value Is Nothing Then
            Return ""
        End If
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Long.Parse rejects empty or non-numeric text with an exception, and leading zeros are
    ''' dropped, e.g. "05" becomes "5".
    ''' </summary>
    Private Shared Function NumericLiteral(ByVal value As String) As String
        Return Long.Parse(value).ToString(Globalization.CultureInfo.InvariantCulture)
    End Function

End Class
End Namespace
