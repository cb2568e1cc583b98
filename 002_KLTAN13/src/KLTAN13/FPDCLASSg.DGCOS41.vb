' Exports per-month rows of the GETUC05 table as fixed-width text records for one prefecture and,
' optionally, one insurer. DGCOS41 builds a SQL query whose numeric codes pass through
' DGCOS41SqlNumber and reads every matching row. For each row it maps the insurer code through the
' master table's OLDHCD value and appends the record to the shared arrays ary and keys1–keys5 at
' index DCNT. DCNT and those arrays are class state, so records from earlier calls stay in place
' and each call extends them. Errors are rethrown with the method name prefixed.
Namespace KLTAN13
Partial Public Class FPDCLASSg

    '被保険者等情報

    Public Function DGCOS41(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim sql As String = ""
        Dim rtn As String = ""
        Dim dr As Odbc.OdbcDataReader = Nothing
        '
        sql = "select "
        ' Every column gets a tb1_ alias, and the loop below reads the fields by these alias
        ' names, so renaming a column means changing both places.
        sql += " tb1.NENDO as tb1_NENDO" '年度
        sql += ",tb1.TUKI as tb1_TUKI" '年月
        sql += ",tb1.TCD as tb1_TCD" '都道府県コード
        sql += ",tb1.HCD as tb1_HCD" '保険者コード
        sql += ",tb1.G0C601 as tb1_G0C601" '提出分件数計01
        sql += ",tb1.G0C602 as tb1_G0C602" '提出分件数計02
        sql += ",tb1.G0C603 as tb1_G0C603" '提出分件数計03
        sql += ",tb1.G0C604 as tb1_G0C604" '提出分件数計04
        sql += ",tb1.G0C605 as tb1_G0C605" '提出分件数計05
        sql += ",tb1.G0C606 as tb1_G0C606" '提出分件数計06
        sql += ",tb1.G0C607 as tb1_G0C607" '提出分件数計07
        sql += ",tb1.G0C608 as tb1_G0C608" '提出分件数計08
        sql += ",tb1.G0C609 as tb1_G0C609" '提出分件数計09
        sql += ",tb1.G0C610 as tb1_G0C610" '提出分件数計10
        sql += ",tb1.G0C611 as tb1_G0C611" '提出分件数計11
        sql += ",tb1.G0C612 as tb1_G0C612" '提出分件数計12
        sql += ",tb1.G0C613 as tb1_G0C613" '提出分件数計13
        sql += ",tb1.G0C614 as tb1_G0C614" '提出分件数計14
        sql += ",tb1.G0C615 as tb1_G0C615" '提出分件数計15
        '
        sql += " from GETUC05 as tb1 "
        ' With an empty insurer code, every insurer of the prefecture is taken. Both branches also
        ' require a row in 保険者マスタ, a 報告マスタ G_FPD value of 1, and an HCD outside '901' to '914'.
        ' The year-month bounds are quoted and inclusive, while the numeric codes are inserted
        ' unquoted after validation.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql += " where " _
                      & " tb1.TUKI between '" & SqlText(g開始年月) & "' and '" & SqlText(g終了年月) & "'  " _
                      & " and  " _
                      & " tb1.TCD=" & DGCOS41SqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) _
                      & " and " _
                      & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  " _
                      & " and " _
                      & "  (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Same filter, narrowed to a single insurer code.
            sql += " where " _
                      & " tb1.TUKI between '" & SqlText(g開始年月) & "' and '" & SqlText(g終了年月) & "'  " _
                      & " and  " _
                      & " tb1.TCD=" & DGCOS41SqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & "  " _
                      & " and  " _
                      & " tb1.HCD=" & DGCOS41SqlNumber(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) _
                      & " and " _
                      & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)  " _
                      & " and " _
                      & "  (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1 and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        Dim ret As Boolean = False
        Try
            dr = db.ExecuteSql2(sql)
            If dr.HasRows Then
                ' Read returns False after the last row, which ends the loop.
                Do Until dr.Read() <> True
                    Dim 送信年月 As Date = CDate(dr("tb1_TUKI")) '送信年月
                    Dim 処理年月 As Date = CDate(dr("tb1_NENDO")) '処理年月
                    'コード変換
                    Dim neworg As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & dr("tb1_TCD") & " and " & "HCD=" & dr("tb1_HCD"))
                    If neworg = "0" Then
                        neworg = ""
                    End If
                    Dim gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ変換 As String = IIf(neworg <> "", neworg, dr("tb1_HCD"))
                    '
                    DCNT = DCNT + 1
                    ' DCNT is raised before resizing, so the new record lands at upper bound DCNT
                    ' and all parallel arrays share that index for one row; keys0 is resized but
                    ' not filled here.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    '
                    rtn = ""
                    ' The record is built by plain concatenation in a fixed order, so each piece
                    ' must keep its width: two characters from index 5 of the GetWareki result,
                    ' then four from index 5 of the GetWarekiYM result.
                    rtn += GetWareki(dr("tb1_NENDO")).Substring(5, 2) '年度
                    rtn += GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4) '処理年月
                    ' The prefecture code is padded to two digits and the insurer code to three,
                    ' so 7 becomes "07" and 12 becomes "012". Integer.Parse throws on a
                    ' non-numeric value, which ends the whole run through the Catch.
                    rtn += Integer.Parse(dr("tb1_TCD")).ToString("00").ToString() '都道府県コード
                    rtn += Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ変換).ToString("000").ToString() '保険者コード
                    rtn += "C " '再審査
                    rtn += "41" '請求区分
                    rtn += "1" '種別
                    ' The creation date is the machine's current day, so identical data produces
                    ' different records on different days.
                    rtn += System.DateTime.Today.ToString("yyMMdd").ToString() '作成年月日
                    ' The submission month passes an offset of -3 to HIdukeWA when the send month
                    ' is 2002-06-01 or later (compared as eight-digit yyyyMMdd strings) and HCD is
                    ' 1 to 299 or 999. Every other row uses -2.
                    rtn &= IIf(送信年月.ToString("yyyyMMdd").ToString() >= "20020601" And ((dr("tb1_HCD") >= 1 And dr("tb1_HCD") <= 299) Or (dr("tb1_HCD") = 999)), GetWarekiYM(HIdukeWA(CStr(dr("tb1_TUKI")), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(CStr(dr("tb1_TUKI")), -2, "M")).Substring(5, 4)) '提出年月
                    ' Insurer codes 001 to 887 take DIV from 保険者マスタ; any other code gets a single
                    ' space in its place.
                    rtn &= IIf(dr("tb1_HCD") >= "001" And dr("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " and " & "HCD" & "=" & dr("tb1_HCD")), " ") '対象区分識別
                    ' Two 13-space blank count fields and an 8-space reserved field pad the
                    ' layout.
                    rtn += "             " '提出分被保険者数集計
                    rtn += "             " '提出分被保険者数集計
                    rtn += "        " '保留
                    ' Each count becomes 13 characters: a sign character ("0" for zero or
                    ' positive, "-" for negative) followed by the absolute value padded to 12
                    ' digits. For example, 45 gives "0000000000045" and -45 gives "-000000000045".
                    rtn &= IIf(dr("tb1_G0C601") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(CStr(dr("tb1_G0C601") + 0))).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(CStr(dr("tb1_G0C601") + 0))).ToString("000000000000").ToString) '提出分件数計01
                    rtn &= IIf(dr("tb1_G0C602") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(CStr(dr("tb1_G0C602") + 0))).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(CStr(dr("tb1_G0C602") + 0))).ToString("000000000000").ToString) '提出分件数計02
                    rtn &= IIf(dr("tb1_G0C603") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(CStr(dr("tb1_G0C603") + 0))).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(CStr(dr("tb1_G0C603") + 0))).ToString("000000000000").ToString) '提出分件数計03
                    rtn &= IIf(dr("tb1_G0C604") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(CStr(dr("tb1_G0C604") + 0))).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(CStr(dr("tb1_G0C604") + 0))).ToString("000000000000").ToString) '提出分件数計04
                    rtn &= IIf(dr("tb1_G0C605") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(CStr(dr("tb1_G0C605") + 0))).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(CStr(dr("tb1_G0C605") + 0))).ToString("000000000000").ToString) '提出分件数計05
                    rtn &= IIf(dr("tb1_G0C606") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(CStr(dr("tb1_G0C606") + 0))).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(CStr(dr("tb1_G0C606") + 0))).ToString("000000000000").ToString) '提出分件数計06
                    rtn &= IIf(dr("tb1_G0C607") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(CStr(dr("tb1_G0C607") + 0))).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(CStr(dr("tb1_G0C607") + 0))).ToString("000000000000").ToString) '提出分件数計07
                    rtn &= IIf(dr("tb1_G0C608") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(CStr(dr("tb1_G0C608") + 0))).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(CStr(dr("tb1_G0C608") + 0))).ToString("000000000000").ToString) '提出分件数計08
                    rtn &= IIf(dr("tb1_G0C609") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(CStr(dr("tb1_G0C609") + 0))).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(CStr(dr("tb1_G0C609") + 0))).ToString("000000000000").ToString) '提出分件数計09
                    rtn &= IIf(dr("tb1_G0C610") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(CStr(dr("tb1_G0C610") + 0))).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(CStr(dr("tb1_G0C610") + 0))).ToString("000000000000").ToString) '提出分件数計10
                    rtn &= IIf(dr("tb1_G0C611") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(CStr(dr("tb1_G0C611") + 0))).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(CStr(dr("tb1_G0C611") + 0))).ToString("000000000000").ToString) '提出分件数計11
                    rtn &= IIf(dr("tb1_G0C612") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(CStr(dr("tb1_G0C612") + 0))).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(CStr(dr("tb1_G0C612") + 0))).ToString("000000000000").ToString) '提出分件数計12
                    rtn &= IIf(dr("tb1_G0C613") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(CStr(dr("tb1_G0C613") + 0))).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(CStr(dr("tb1_G0C613") + 0))).ToString("000000000000").ToString) '提出分件数計13
                    rtn &= IIf(dr("tb1_G0C614") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(CStr(dr("tb1_G0C614") + 0))).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(CStr(dr("tb1_G0C614") + 0))).ToString("000000000000").ToString) '提出分件数計14
                    rtn &= IIf(dr("tb1_G0C615") + 0 >= 0, "0" + Math.Abs(Decimal.Parse(CStr(dr("tb1_G0C615") + 0))).ToString("000000000000").ToString, "-" + Math.Abs(Decimal.Parse(CStr(dr("tb1_G0C615") + 0))).ToString("000000000000").ToString) '提出分件数計15
                    If IsDBNull(送信年月) = True Then
                        keys1(DCNT) = 処理年月.ToString("yyyy")
                    Else
                        ' keys1 takes the four-digit year of the send month.
                        keys1(DCNT) = 送信年月.ToString("yyyy")
                    End If
                    ' Category key by raw insurer code: 0 gives "2C1", 999 gives "2C2", 888 gives
                    ' "2C3", and any other code gives "2C4".
                    keys2(DCNT) = IIf(dr("tb1_HCD") = 0, "2C1", IIf(dr("tb1_HCD") = 999, "2C2", IIf(dr("tb1_HCD") = 888, "2C3", "2C4")))
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00").ToString() '都道府県コード
                    keys4(DCNT) = Integer.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ変換).ToString("000").ToString() '保険者コード
                    keys5(DCNT) = "41" '請求区分
                    ' The finished record shares index DCNT with its keys.
                    ary(DCNT) = rtn
                Loop
            End If
            GoTo endproc
        Catch ex As Exception
            ' Wraps any failure with the method name and keeps the original as InnerException; the
            ' reader is disposed in Finally whether the loop completes or fails.
            Throw (New Exception("DGCOS41 " & ex.Message, ex))
        Finally
            If dr IsNot Nothing Then
                dr.Dispose()
            End If
        End Try
endproc:
        ' Returns True whenever no exception escapes, including when no rows matched.
        Return True
    End Function


    ''' <summary>
    ''' Accepts only text that parses as a Long under the invariant culture with integer style,
    ''' which allows surrounding spaces and a leading sign; Nothing or anything else raises
    ''' ArgumentException. The trimmed original text is returned, so " 13 " becomes "13" and a
    ''' leading zero, as in "05", is kept.
    ''' </summary>
    Private Shared Function DGCOS41SqlNumber(ByVal value As String) As String
        Dim n As Long
        If value Is Nothing OrElse Not Long.TryParse(value, Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture, n) Then
            Throw New ArgumentException("Not a numeric code: " & value)
        End If
        Return value.Trim()
    End Function

End Class
End Namespace
