' Turns the 別表V年 rows for a range of fiscal years into fixed-width text records, one per row, and
' appends them to arrays shared across the class. The query and its filters are built here, run
' through db.ExecuteSql2, and read row by row. Each row adds one record to ary and its sort keys
' to keys1 through keys5, all at the same index, which is taken from the class counter DCNT.
' Repeated calls keep appending after whatever earlier calls left in these arrays.
Imports System.Data.Odbc
Imports System.Security.Cryptography
Imports System.Web

Imports Owin
Imports Microsoft.Owin
Imports Microsoft.Owin.Security
Imports Microsoft.Owin.Security.Cookies
Imports Microsoft.AspNet.Identity.Owin

Namespace KLTAN13
Partial Public Class FPDCLASSnH30
    '別表V
    Public Function FDNVOS022(
        ByVal g開始年度 As String, _
        ByVal g終了年度 As String, _
        ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, _
        ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim REC As OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim wData As String = ""
        '
        SQL = "select "
        SQL = SQL + " tb1.NENDO as tb1_NENDO"
        SQL = SQL + ",tb1.TCD as tb1_TCD"
        SQL = SQL + ",tb1.HCD as tb1_HCD"
        SQL = SQL + ",tb1.区分 as tb1_区分"
        SQL = SQL + ",tb1.V_34 as tb1_V_34"
        SQL = SQL + ",tb1.V_36 as tb1_V_36"
        SQL = SQL + ",tb1.V_37 as tb1_V_37"
        SQL = SQL + ",tb1.V_38 as tb1_V_38"
        SQL = SQL + ",tb1.V_39 as tb1_V_39"
        SQL = SQL + ",tb1.V_45 as tb1_V_45"
        SQL = SQL + ",tb1.V_47 as tb1_V_47"
        SQL = SQL + ",tb1.V_48 as tb1_V_48"
        SQL = SQL + ",tb1.V_49 as tb1_V_49"
        SQL = SQL + ",tb1.V_50 as tb1_V_50"
        SQL = SQL + ",tb1.V_300 as tb1_V_300"
        SQL = SQL + ",tb1.V_301 as tb1_V_301"
        SQL = SQL + ",tb1.V_302 as tb1_V_302"
        SQL = SQL + ",tb1.V_303 as tb1_V_303"
        SQL = SQL + ",tb1.V_305 as tb1_V_305"
        ' Quotes in the year bounds are doubled before they are pasted into the SQL literals.
        ' Insurer codes 901 to 914 are always excluded, and only codes present in 保険者マスタ are kept.
        SQL = SQL + " from 別表V年 as tb1 "
        '
        If (gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "") Then
            SQL = SQL + " WHERE tb1.NENDO BETWEEN '" & Replace(g開始年度, "'", "''") & "' AND '" & Replace(g終了年度, "'", "''") & "' AND EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD=tb1.HCD) AND (tb1.HCD<>901 AND tb1.HCD<>902 AND tb1.HCD<>903 AND tb1.HCD<>904 AND tb1.HCD<>905 AND tb1.HCD<>906 AND tb1.HCD<>907 AND tb1.HCD<>908 AND tb1.HCD<>909 AND tb1.HCD<>910 AND tb1.HCD<>911 AND tb1.HCD<>912 AND tb1.HCD<>913 AND tb1.HCD<>914)"
        Else
            ' Long.Parse runs before the Try block, so a non-numeric insurer number throws a
            ' FormatException that is not wrapped. A value such as "007" becomes 7 in the SQL.
            SQL = SQL + " WHERE tb1.NENDO BETWEEN '" & Replace(g開始年度, "'", "''") & "' AND '" & Replace(g終了年度, "'", "''") & "' AND EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD=tb1.HCD) AND tb1.HCD=" & Long.Parse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ).ToString() & " AND (tb1.HCD<>901 AND tb1.HCD<>902 AND tb1.HCD<>903 AND tb1.HCD<>904 AND tb1.HCD<>905 AND tb1.HCD<>906 AND tb1.HCD<>907 AND tb1.HCD<>908 AND tb1.HCD<>909 AND tb1.HCD<>910 AND tb1.HCD<>911 AND tb1.HCD<>912 AND tb1.HCD<>913 AND tb1.HCD<>914) "
        End If
        ' Val reads only the leading digits, so "13" filters on TCD=13 and a non-numeric value
        ' filters on TCD=0.
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            SQL = SQL + " AND tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If
        '
        FDNVOS022 = False
        ' The function stays False until the loop finishes. Any failure inside this block is
        ' rethrown instead of returning False.
        Try
            '
            REC = db.ExecuteSql2(SQL, -1)
            If (REC.HasRows) Then
                '
                While (REC.Read)
                    Dim wDATE As Date
                    ' The NENDO value is converted to a Date here, and only its four-digit year is
                    ' used later, for keys1.
                    wDATE = REC("tb1_NENDO")
                    '
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    '
                    wData = ""
                    ' Takes the two characters at index 5 of the GetWarekiYM result for the row's
                    ' NENDO.
                    wData = wData & GetWarekiYM(Date.Parse(REC("tb1_NENDO"))).Substring(5, 2)      '1-2      編集する
                    wData = wData & "0000" '3-6
                    wData = wData & Integer.Parse(REC("tb1_TCD")).ToString("00") '7-8      識別番号
                    wData = wData & Integer.Parse(REC("tb1_HCD")).ToString("000") '9-11    識別番号
                    ' 区分 values 2 to 5 become "V2" to "V5", and any other value becomes "V ".
                    wData = wData & If(REC("tb1_区分") = 2, "V2", If(REC("tb1_区分") = 3, "V3", If(REC("tb1_区分") = 4, "V4", If(REC("tb1_区分") = 5, "V5", "V ")))) '12-14
                    wData = wData & "02" '15-16
                    wData = wData & "2" '17-17
                    ' This field is the run date, so the same rows produce different text on
                    ' different days.
                    wData = wData & Date.Today.ToString("yyMMdd") '18-23
                    wData = wData & "0000" '24-27
                    ' Only for HCD values between "001" and "887" is DIV looked up in 保険者マスタ by
                    ' this TCD and HCD. Other codes get a single space.
                    wData = wData & If((REC("tb1_HCD") >= "001" And REC("tb1_HCD") <= "887"), Refer("保険者マスタ", "DIV", "TCD=" & REC("tb1_TCD") & " AND " & "HCD" & "=" & REC("tb1_HCD")), " ") '28-35
                    wData = wData & "             " '36-48
                    wData = wData & "             " '49-61
                    wData = wData & "        " '62-69
                    ' Each amount is written as a sign character followed by twelve zero-padded
                    ' digits of its absolute value. For example, 1234 becomes "0000000001234" and
                    ' -1234 becomes "-000000001234", which is 13 characters in both cases.
                    wData = wData & If(REC("tb1_V_34") >= 0, "0" & Math.Abs(Decimal.Parse(REC("tb1_V_34"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(REC("tb1_V_34"))).ToString("000000000000")) '70-82
                    wData = wData & If(REC("tb1_V_36") >= 0, "0" & Math.Abs(Decimal.Parse(REC("tb1_V_36"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(REC("tb1_V_36"))).ToString("000000000000")) '83-95
                    wData = wData & If(REC("tb1_V_37") >= 0, "0" & Math.Abs(Decimal.Parse(REC("tb1_V_37"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(REC("tb1_V_37"))).ToString("000000000000")) '96-108
                    wData = wData & If(REC("tb1_V_38") >= 0, "0" & Math.Abs(Decimal.Parse(REC("tb1_V_38"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(REC("tb1_V_38"))).ToString("000000000000")) '109-121
                    wData = wData & If(REC("tb1_V_39") >= 0, "0" & Math.Abs(Decimal.Parse(REC("tb1_V_39"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(REC("tb1_V_39"))).ToString("000000000000")) '122-134
                    wData = wData & If(REC("tb1_V_45") >= 0, "0" & Math.Abs(Decimal.Parse(REC("tb1_V_45"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(REC("tb1_V_45"))).ToString("000000000000")) '135-147
                    wData = wData & If(REC("tb1_V_47") >= 0, "0" & Math.Abs(Decimal.Parse(REC("tb1_V_47"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(REC("tb1_V_47"))).ToString("000000000000")) '148-160
                    wData = wData & If(REC("tb1_V_48") >= 0, "0" & Math.Abs(Decimal.Parse(REC("tb1_V_48"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(REC("tb1_V_48"))).ToString("000000000000")) '161-173
                    wData = wData & If(REC("tb1_V_49") >= 0, "0" & Math.Abs(Decimal.Parse(REC("tb1_V_49"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(REC("tb1_V_49"))).ToString("000000000000")) '174-186
                    wData = wData & If(REC("tb1_V_50") >= 0, "0" & Math.Abs(Decimal.Parse(REC("tb1_V_50"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(REC("tb1_V_50"))).ToString("000000000000")) '187-199
                    wData = wData & If(REC("tb1_V_300") >= 0, "0" & Math.Abs(Decimal.Parse(REC("tb1_V_300"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(REC("tb1_V_300"))).ToString("000000000000")) '200-212
                    wData = wData & If(REC("tb1_V_301") >= 0, "0" & Math.Abs(Decimal.Parse(REC("tb1_V_301"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(REC("tb1_V_301"))).ToString("000000000000")) '213-225
                    wData = wData & If(REC("tb1_V_302") >= 0, "0" & Math.Abs(Decimal.Parse(REC("tb1_V_302"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(REC("tb1_V_302"))).ToString("000000000000")) '226-238
                    wData = wData & If(REC("tb1_V_303") >= 0, "0" & Math.Abs(Decimal.Parse(REC("tb1_V_303"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(REC("tb1_V_303"))).ToString("000000000000")) '239-251
                    wData = wData & If(REC("tb1_V_305") >= 0, "0" & Math.Abs(Decimal.Parse(REC("tb1_V_305"))).ToString("000000000000"), "-" & Math.Abs(Decimal.Parse(REC("tb1_V_305"))).ToString("000000000000")) '252-264

                    ' These keys share the index of the record stored in ary, so sorting or
                    ' matching on them finds the record at that index.
                    keys1(DCNT) = wDATE.ToString("yyyy")
                    ' Uses the same 区分 split as the record text, but here a "3" comes first and
                    ' the fallback is "3V0".
                    keys2(DCNT) = If(REC("tb1_区分") = 2, "3V2", If(REC("tb1_区分") = 3, "3V3", If(REC("tb1_区分") = 4, "3V4", If(REC("tb1_区分") = 5, "3V5", "3V0"))))
                    keys3(DCNT) = Integer.Parse(REC("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Integer.Parse(REC("tb1_HCD")).ToString("000")
                    keys5(DCNT) = "02"
                    '
                    ary(DCNT) = wData
                    '
                End While
            End If
        Catch ex As Exception
            ' The message is prefixed with the function name, and the original exception is kept
            ' as InnerException.
            Throw New Exception("FDNVOS022 " + ex.Message, ex)
        Finally
            ' The reader is disposed on both success and failure. It can still be Nothing if
            ' ExecuteSql2 threw.
            If REC IsNot Nothing Then
                REC.Dispose()
            End If
        End Try
        ' Returns True even when no rows matched. In that case DCNT and the arrays are left
        ' unchanged.
        FDNVOS022 = True
    End Function
End Class
End Namespace
