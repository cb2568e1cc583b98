' Builds fixed-width report records for a range of months, one for each matching row of GETUF03
' joined with GETUF04, and appends them to the class-level arrays ary and keys0 to keys5 under the
' shared counter DCNT. DGFOS30 builds the query text, with FpdSqlText quoting the month bounds and
' FpdSqlNumber checking the numeric codes before they are spliced in. Each row gets a header made
' from GetWareki and GetWarekiYM substrings, codes and dates, followed by fifteen signed
' 13-character count fields. The arrays are read after the call, and repeated calls add to what is
' already there.
Imports System.Data.Odbc
Imports Microsoft.VisualBasic

Namespace KLTAN13
Partial Public Class FPDCLASSg

    '***********************************************************************
    '* Subroutine Name    :DGFOS30                                       * 
    '* Arguments                                                           *
    '*   Input            :g開始年月,g終了年月                          *
    '*                    :gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ,gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ              * 
    '*                                                                    *
    '* Retern                                                              *
    ' Function                                                            *
    '********************************************************************** 
    Public Function DGFOS30(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim OdbcReader As OdbcDataReader = Nothing
        Dim sqlSelect As String = ""
        Dim outdata As String = ""
        Dim oldhcd As String
        Dim wk開始年月 As Date

        ' Fifteen count columns are selected: fourteen from GETUF03 and G0F450 from GETUF04. Their
        ' aliases are the names read back in the loop, so renaming one here means renaming the
        ' matching OdbcReader lookup.
        sqlSelect = "select "
        sqlSelect &= " tb1.NENDO as tb1_NENDO"
        sqlSelect &= ",tb1.TUKI as tb1_TUKI"
        sqlSelect &= ",tb1.TCD as tb1_TCD"
        sqlSelect &= ",tb1.HCD as tb1_HCD"
        sqlSelect &= ",tb1.G0F436 as tb1_G0F436"
        sqlSelect &= ",tb1.G0F437 as tb1_G0F437"
        sqlSelect &= ",tb1.G0F438 as tb1_G0F438"
        sqlSelect &= ",tb1.G0F439 as tb1_G0F439"
        sqlSelect &= ",tb1.G0F440 as tb1_G0F440"
        sqlSelect &= ",tb1.G0F441 as tb1_G0F441"
        sqlSelect &= ",tb1.G0F442 as tb1_G0F442"
        sqlSelect &= ",tb1.G0F443 as tb1_G0F443"
        sqlSelect &= ",tb1.G0F444 as tb1_G0F444"
        sqlSelect &= ",tb1.G0F445 as tb1_G0F445"
        sqlSelect &= ",tb1.G0F446 as tb1_G0F446"
        sqlSelect &= ",tb1.G0F447 as tb1_G0F447"
        sqlSelect &= ",tb1.G0F448 as tb1_G0F448"
        sqlSelect &= ",tb1.G0F449 as tb1_G0F449"
        sqlSelect &= ",tb2.G0F450 as tb2_G0F450"

        sqlSelect &= " from GETUF03 as tb1 "
        ' The inner join on TCD, HCD and TUKI means a month that is missing from either table
        ' yields no record at all.
        sqlSelect &= " inner join GETUF04 as tb2 on tb1.TCD =  tb2.TCD and tb1.HCD =  tb2.HCD and tb1.TUKI =  tb2.TUKI"
        ' An empty insurer code selects every insurer of the prefecture in the month range;
        ' otherwise only that one is selected. Both branches also require the insurer to exist in
        ' 保険者マスタ, a 報告マスタ row with G_FPD equal to 1, and an HCD outside the listed values 901 to
        ' 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' The month bounds go in as quoted literals after FpdSqlText doubles any apostrophe.
            ' TCD goes in unquoted, so FpdSqlNumber throws before the query runs if it is not a
            ' whole number.
            sqlSelect &= " where  tb1.TUKI between '" & FpdSqlText(g開始年月) & "' and '" & FpdSqlText(g終了年月) & "'" & _
           "   and   tb1.TCD=" & FpdSqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & _
           " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
           " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD  " & _
           " and   HCD=tb1.HCD)=1 and " & _
           " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"

        Else
            sqlSelect &= " where  tb1.TUKI between '" & FpdSqlText(g開始年月) & "' and '" & FpdSqlText(g終了年月) & "'" & _
           "   and   tb1.TCD=" & FpdSqlNumber(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & _
           "   and   tb1.HCD=" & FpdSqlNumber(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & _
           " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " & _
           " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD  " & _
           " and   HCD=tb1.HCD)=1 and " & _
           " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        ' False is set first, but any failure inside Try is rethrown rather than returned, so a
        ' normal return always reaches the True at the end.
        DGFOS30 = False   'G15自作FPD対応
        Try
            ' HasRows guards the loop. With no matching rows nothing is appended and DCNT is
            ' unchanged.
            OdbcReader = db.ExecuteSql2(sqlSelect)
            If OdbcReader.HasRows = True Then
                Do While OdbcReader.Read = True

                    '基本部
                    wk開始年月 = OdbcReader("tb1_TUKI")

                    ' Ｙ holds the NENDO date and is used only as the other year source for keys1.
                    Dim Ｙ As Date = OdbcReader("tb1_NENDO")

                    ' OLDHCD from 保険者マスタ replaces the current insurer code in the record when it
                    ' is set. A stored "0" is treated as no old code, so WK falls back to tb1_HCD.
                    oldhcd = Refer("保険者マスタ", "OLDHCD", "TCD=" & OdbcReader("tb1_TCD") & " and " & "HCD=" & OdbcReader("tb1_HCD"))
                    If oldhcd = "0" Then
                        oldhcd = ""            'G15 2012/12/6
                    End If

                    Dim WK As String '対象保険者番号

                    ' WK feeds both the three-digit code in the record and keys4, so the two
                    ' always agree.
                    WK = IIf(oldhcd <> "", oldhcd, OdbcReader("tb1_HCD")) '対象保険者番号
                    ' DCNT is a class-level counter, incremented before use so each new record
                    ' lands in the next slot. ReDim Preserve grows every array to the same bound
                    ' and keeps earlier entries, so ary(i) and each keysN(i) describe the same
                    ' record. keys0 is only resized here.
                    DCNT += 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    outdata = ""
                    ' Header: two characters from position 5 of GetWareki for NENDO, four from
                    ' position 5 of GetWarekiYM for TUKI, then TCD padded to two digits and WK to
                    ' three. For example, TCD 3 and WK 5 give "03" and "005". Integer.Parse throws
                    ' on a non-numeric code, and the Catch wraps that.
                    outdata = outdata & GetWareki(OdbcReader("tb1_NENDO")).Substring(5, 2)
                    outdata = outdata & GetWarekiYM(OdbcReader("tb1_TUKI")).Substring(5, 4)
                    outdata = outdata & Integer.Parse(OdbcReader("tb1_TCD")).ToString("00").ToString()
                    outdata = outdata & Integer.Parse(WK).ToString("000").ToString()
                    ' Fixed literals "F ", "30" and "1" follow; "30" matches the value stored in
                    ' keys5.
                    outdata = outdata & "F "
                    outdata = outdata & "30"
                    outdata = outdata & "1"
                    ' Today's date in yyMMdd is embedded, then a month shifted back from TUKI. The
                    ' record month is compared as yyyyMMdd text against 20020601: TUKI 2002-06-01
                    ' gives the month 3 earlier, and 2002-05-01 gives the month 2 earlier.
                    ' Eight-digit text compares in date order.
                    outdata = outdata & Date.Today.ToString("yyMMdd").ToString()
                    '共単3ヶ月遅れ(2002/06以降)、共単2ヶ月遅れ(それ以前)
                    outdata = outdata & IIf(wk開始年月.ToString("yyyyMMdd").ToString() >= "20020601", GetWarekiYM(HIdukeWA(OdbcReader("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(OdbcReader("tb1_TUKI"), -2, "M")).Substring(5, 4))
                    ' Only HCD values between 001 and 887 get the DIV value from 保険者マスタ; others
                    ' get one space. IIf evaluates both arguments, so Refer runs for every row.
                    outdata = outdata & IIf(OdbcReader("tb1_HCD") >= "001" And OdbcReader("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & OdbcReader("tb1_TCD") & " and " & "HCD" & "=" & OdbcReader("tb1_HCD")), " ")
                    ' Three blank fields of 13, 13 and 8 spaces keep the count fields that follow
                    ' at fixed positions.
                    outdata = outdata & "             " '都道府県保険者番号 + YYMIN
                    outdata = outdata & "             " '都道府県保険者番号 + YYMIN
                    outdata = outdata & "        "
                    ' Each count becomes a sign character plus twelve zero-padded digits of its
                    ' absolute value: 12 gives "0000000000012" and -5 gives "-000000000005". A
                    ' value over twelve digits widens the field and shifts everything after it.
                    ' The same pattern repeats for all fifteen columns in SELECT order.
                    outdata = outdata & IIf(OdbcReader("tb1_G0F436") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(OdbcReader("tb1_G0F436") + 0)).ToString("000000000000").ToString(), "-" & System.Math.Abs(Decimal.Parse(OdbcReader("tb1_G0F436") + 0)).ToString("000000000000").ToString()) '36:退職出勤人数　G5936
                    outdata = outdata & IIf(OdbcReader("tb1_G0F437") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(OdbcReader("tb1_G0F437") + 0)).ToString("000000000000").ToString(), "-" & System.Math.Abs(Decimal.Parse(OdbcReader("tb1_G0F437") + 0)).ToString("000000000000").ToString()) '37:退職扶養者数　G6023
                    outdata = outdata & IIf(OdbcReader("tb1_G0F438") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(OdbcReader("tb1_G0F438") + 0)).ToString("000000000000").ToString(), "-" & System.Math.Abs(Decimal.Parse(OdbcReader("tb1_G0F438") + 0)).ToString("000000000000").ToString()) '38:一般出勤人数　G4386
                    outdata = outdata & IIf(OdbcReader("tb1_G0F439") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(OdbcReader("tb1_G0F439") + 0)).ToString("000000000000").ToString(), "-" & System.Math.Abs(Decimal.Parse(OdbcReader("tb1_G0F439") + 0)).ToString("000000000000").ToString()) '39:一般扶養者数　G4473
                    outdata = outdata & IIf(OdbcReader("tb1_G0F440") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(OdbcReader("tb1_G0F440") + 0)).ToString("000000000000").ToString(), "-" & System.Math.Abs(Decimal.Parse(OdbcReader("tb1_G0F440") + 0)).ToString("000000000000").ToString()) '40:後高 出勤人数　G5787＋G5789　2014/06/02
                    outdata = outdata & IIf(OdbcReader("tb1_G0F441") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(OdbcReader("tb1_G0F441") + 0)).ToString("000000000000").ToString(), "-" & System.Math.Abs(Decimal.Parse(OdbcReader("tb1_G0F441") + 0)).ToString("000000000000").ToString()) '後高 扶養者数　G5875＋G5877　2014/06/02
                    outdata = outdata & IIf(OdbcReader("tb1_G0F442") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(OdbcReader("tb1_G0F442") + 0)).ToString("000000000000").ToString(), "-" & System.Math.Abs(Decimal.Parse(OdbcReader("tb1_G0F442") + 0)).ToString("000000000000").ToString()) '42:旧老退職出勤人数　G5940
                    outdata = outdata & IIf(OdbcReader("tb1_G0F443") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(OdbcReader("tb1_G0F443") + 0)).ToString("000000000000").ToString(), "-" & System.Math.Abs(Decimal.Parse(OdbcReader("tb1_G0F443") + 0)).ToString("000000000000").ToString()) '43:旧老高出勤人数　G5823
                    outdata = outdata & IIf(OdbcReader("tb1_G0F444") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(OdbcReader("tb1_G0F444") + 0)).ToString("000000000000").ToString(), "-" & System.Math.Abs(Decimal.Parse(OdbcReader("tb1_G0F444") + 0)).ToString("000000000000").ToString()) '44:旧高１対象者数　G5793
                    outdata = outdata & IIf(OdbcReader("tb1_G0F445") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(OdbcReader("tb1_G0F445") + 0)).ToString("000000000000").ToString(), "-" & System.Math.Abs(Decimal.Parse(OdbcReader("tb1_G0F445") + 0)).ToString("000000000000").ToString()) '45:予防対象者数　G5791
                    outdata = outdata & IIf(OdbcReader("tb1_G0F446") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(OdbcReader("tb1_G0F446") + 0)).ToString("000000000000").ToString(), "-" & System.Math.Abs(Decimal.Parse(OdbcReader("tb1_G0F446") + 0)).ToString("000000000000").ToString()) '46:出向者数　G6130
                    outdata = outdata & IIf(OdbcReader("tb1_G0F447") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(OdbcReader("tb1_G0F447") + 0)).ToString("000000000000").ToString(), "-" & System.Math.Abs(Decimal.Parse(OdbcReader("tb1_G0F447") + 0)).ToString("000000000000").ToString()) '47:出向扶養者数　G6121
                    outdata = outdata & IIf(OdbcReader("tb1_G0F448") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(OdbcReader("tb1_G0F448") + 0)).ToString("000000000000").ToString(), "-" & System.Math.Abs(Decimal.Parse(OdbcReader("tb1_G0F448") + 0)).ToString("000000000000").ToString()) '48:復職者数　G5800
                    outdata = outdata & IIf(OdbcReader("tb1_G0F449") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(OdbcReader("tb1_G0F449") + 0)).ToString("000000000000").ToString(), "-" & System.Math.Abs(Decimal.Parse(OdbcReader("tb1_G0F449") + 0)).ToString("000000000000").ToString()) '49:退職復職者数　G6123
                    ' G0F450 is the only count taken from GETUF04, and it closes the record.
                    outdata = outdata & IIf(OdbcReader("tb2_G0F450") + 0 >= 0, "0" & System.Math.Abs(Decimal.Parse(OdbcReader("tb2_G0F450") + 0)).ToString("000000000000").ToString(), "-" & System.Math.Abs(Decimal.Parse(OdbcReader("tb2_G0F450") + 0)).ToString("000000000000").ToString()) '50:一般 高確対象者数　G6234

                    '2013/10/09
                    If IsDBNull(wk開始年月) = True Then
                        keys1(DCNT) = Ｙ.ToString("yyyy")
                    Else
                        ' keys1 takes the four-digit year of the record month, for example 2013
                        ' for a TUKI in March 2013; the NENDO year in Ｙ is the other branch.
                        keys1(DCNT) = wk開始年月.ToString("yyyy")
                    End If
                    ' keys2 classifies HCD: 0 gives "2F1", 999 gives "2F2", 888 gives "2F3", and
                    ' anything else gives "2F4". The comparison uses the raw tb1_HCD, not WK.
                    keys2(DCNT) = IIf(OdbcReader("tb1_HCD") = 0, "2F1", IIf(OdbcReader("tb1_HCD") = 999, "2F2", IIf(OdbcReader("tb1_HCD") = 888, "2F3", "2F4")))
                    ' keys3 and keys4 repeat the TCD and WK padding used in the record header.
                    keys3(DCNT) = Integer.Parse(OdbcReader("tb1_TCD")).ToString("00").ToString()
                    keys4(DCNT) = Integer.Parse(WK).ToString("000").ToString()
                    keys5(DCNT) = "30"

                    ' The finished line is stored last, after all keys for the same index.
                    ary(DCNT) = outdata

                Loop
            End If
        Catch ex As Exception
            ' The message gains the method name, and the original exception is kept as
            ' InnerException.
            Throw New Exception("DGFOS30 " + ex.Message, ex) 'G15自作FPD対応

        Finally
            ' Finally disposes the reader whether the loop completed or threw.
            If OdbcReader IsNot Nothing Then OdbcReader.Dispose()
        End Try
        DGFOS30 = True
    End Function   'G15自作FPD対応

    ''' <summary>
    ''' Returns an empty string for Nothing. Otherwise it doubles every apostrophe so the value can
    ''' sit inside a single-quoted SQL literal; for example, O'X becomes O''X.
    ''' </summary>
    Private Shared Function FpdSqlText(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Accepts only text that Long.TryParse reads as a whole number, and returns the original
    ''' string unchanged rather than the parsed value. Nothing or an empty code throws
    ''' ArgumentException. DGFOS30 calls this before its Try block, so that exception escapes
    ''' without the DGFOS30 wrapping.
    ''' </summary>
    Private Shared Function FpdSqlNumber(ByVal value As String) As String
        Dim n As Long
        If value Is Nothing OrElse Not Long.TryParse(value, n) Then
            Throw New ArgumentException("DGFOS30 invalid code: " & value)
        End If
        Return value
    End Function

End Class
End Namespace
