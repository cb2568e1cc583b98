' Turns monthly GETUA0 rows for one prefecture, and optionally one insurer, into fixed-width
' report records of type 04. DGAOS04 builds and runs the query. For each row it grows the shared
' arrays ary and keys0 to keys5 by one slot at index DCNT, then fills the record text and its key
' values there, so successive calls keep appending. DGAOS04NumericCode checks the prefecture and
' insurer codes, which are placed unquoted into the SQL text. Lookups go through Refer against
' 保険者マスタ while the row reader is still open.
Imports System.Data.Odbc
Imports System.Web.HttpContext
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Namespace KLTAN13
Partial Public Class FPDCLASSg
    '-------------------------------------------------------------------

    Function DGAOS04(g開始年月 As String, g終了年月 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        ' Declared outside Try so that Finally can dispose it even when the query fails.
        Dim odr As OdbcDataReader = Nothing
        Dim SQL_Text As String = ""
        Dim WRK_Text As String = ""
        '---------------------------------------------------------------------------      
        SQL_Text = "select "
        SQL_Text += " tb1.NENDO as tb1_NENDO"
        SQL_Text += ",tb1.TUKI as tb1_TUKI"
        SQL_Text += ",tb1.TCD as tb1_TCD"
        SQL_Text += ",tb1.HCD as tb1_HCD"
        SQL_Text += ",tb1.G0A046 as tb1_G0A046"
        SQL_Text += ",tb1.G0A047 as tb1_G0A047"
        SQL_Text += ",tb1.G0A048 as tb1_G0A048"
        SQL_Text += ",tb1.G0A049 as tb1_G0A049"
        SQL_Text += ",tb1.G0A050 as tb1_G0A050"
        SQL_Text += ",tb1.G0A051 as tb1_G0A051"
        SQL_Text += ",tb1.G0A052 as tb1_G0A052"
        SQL_Text += ",tb1.G0A053 as tb1_G0A053"
        SQL_Text += ",tb1.G0A054 as tb1_G0A054"
        SQL_Text += ",tb1.G0A055 as tb1_G0A055"
        SQL_Text += ",tb1.G0A056 as tb1_G0A056"
        SQL_Text += ",tb1.G0A057 as tb1_G0A057"
        SQL_Text += ",tb1.G0A058 as tb1_G0A058"
        SQL_Text += " from GETUA0 as tb1 "

        ' A Nothing insurer number also compares equal to "" in Visual Basic, so it takes this
        ' branch. That branch selects every insurer of the prefecture that exists in 保険者マスタ, has
        ' G_FPD = 1 in 報告マスタ and is not one of codes 901 to 914. The month bounds are quoted text
        ' with single quotes doubled, so a null bound becomes ''.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL_Text = SQL_Text & " where " & _
                " tb1.TUKI between '" & If(g開始年月, "").Replace("'", "''") & "' and '" & If(g終了年月, "").Replace("'", "''") & "' " & _
                "  and " & _
                "  tb1.TCD=" & DGAOS04NumericCode(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & " and " & _
                "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)" & _
                "  and " & _
                "  (select G_FPD from 報告マスタ where" & _
                "  TCD=tb1.TCD " & _
                "  and " & _
                "  HCD=tb1.HCD)=1 and " & _
                " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Same filter narrowed to one insurer. Both codes pass DGAOS04NumericCode first, so a
            ' blank or non-digit code throws ArgumentException before any query is run.
            SQL_Text = SQL_Text & " where " & _
                " tb1.TUKI between '" & If(g開始年月, "").Replace("'", "''") & "' and '" & If(g終了年月, "").Replace("'", "''") & "' " & _
                "  and " & _
                "  tb1.TCD=" & DGAOS04NumericCode(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) & "   and   tb1.HCD=" & DGAOS04NumericCode(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and " & _
            "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD)" & _
                "  and " & _
                "  (select G_FPD from 報告マスタ where" & _
                "  TCD=tb1.TCD " & _
                "  and " & _
                "  HCD=tb1.HCD)=1 and " & _
            " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        '---------------------------------------------------------------------------
        Try
            ' Any exception from here on, including parse failures inside the loop, is rethrown by
            ' the Catch below with the method name prepended.
            odr = db.ExecuteSql2(SQL_Text)
            '---------------------------------------------------------------------------
            If odr.HasRows = True Then
                ' With no rows, nothing is appended and the method still returns True.
                Do Until odr.Read = False
                    Dim w_Date As DateTime = odr("tb1_TUKI")
                    Dim n_Date As DateTime = odr("tb1_NENDO")
                    ' Looks up the old insurer code in the master, with "0" treated as no old
                    ' code. When one exists, it replaces the current HCD in the insurer-number
                    ' field and in keys4, while the type lookup and keys2 still use the current
                    ' HCD.
                    Dim wHCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & odr("tb1_TCD") & " and " & "HCD=" & odr("tb1_HCD"))
                    If wHCD = "0" Then
                        wHCD = ""
                    End If
                    Dim wSHCD As String = IIf(wHCD <> "", wHCD, odr("tb1_HCD"))
                    '-------------------------------------
                    '→受診者数
                    '-------------------------------------
                    DCNT += 1
                    ' DCNT is raised before resizing, so the new record sits at the last index and
                    ' ReDim Preserve keeps all earlier entries; each array ends with DCNT + 1
                    ' slots.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    WRK_Text = ""
                    '-------------------------------------
                    WRK_Text &= GetWareki(odr("tb1_NENDO")).Substring(5, 2) '2 報告書種類年
                    WRK_Text &= GetWarekiYM(odr("tb1_TUKI")).Substring(5, 4) '2 報告書種類月
                    ' Codes are zero-padded by value, so TCD 1 becomes "01" and insurer 7 becomes
                    ' "007"; a non-numeric value throws FormatException.
                    WRK_Text &= Integer.Parse(odr("tb1_TCD")).ToString("00").ToString '2 都道府県番号
                    WRK_Text &= Integer.Parse(wSHCD).ToString("000").ToString '3 保険者番号
                    WRK_Text &= "A " '報告書種類 （フラグ）
                    WRK_Text &= "04" '2 報告書種類
                    WRK_Text &= "1" '1 報告状況
                    ' The date stamp is the day the record is built, not a column value, so
                    ' running again on another day changes these six characters.
                    WRK_Text &= Date.Today.ToString("yyMMdd").ToString '6 保健者種別 （元号)
                    WRK_Text &= GetWarekiYM(odr("tb1_TUKI")).Substring(5, 4) '4 指定桁式年 
                    ' Only insurers from 001 through 887 get their DIV from 保険者マスタ; all others get
                    ' one space. IIf evaluates both branches, so the lookup runs for every row.
                    WRK_Text &= IIf(odr("tb1_HCD") >= "001" And odr("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & odr("tb1_TCD") & " and " & "HCD" & "=" & odr("tb1_HCD")), " ") '1 保健者種別
                    WRK_Text &= "             " '13 管理情報(CD)
                    WRK_Text &= "             " '13 管理情報(CD)
                    WRK_Text &= "        " '8 予備項目
                    ' Each amount is a sign character plus the absolute value in twelve digits:
                    ' 1234 gives "0000000001234" and -56 gives "-000000000056". A value longer
                    ' than twelve digits is not cut, so the field grows and shifts every later
                    ' field.
                    WRK_Text &= IIf(odr("tb1_G0A046") >= 0, "0" & Math.Abs(Decimal.Parse(odr("tb1_G0A046"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(odr("tb1_G0A046"))).ToString("000000000000").ToString) '13 集計値
                    WRK_Text &= IIf(odr("tb1_G0A047") >= 0, "0" & Math.Abs(Decimal.Parse(odr("tb1_G0A047"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(odr("tb1_G0A047"))).ToString("000000000000").ToString) '13 集計値
                    WRK_Text &= IIf(odr("tb1_G0A048") >= 0, "0" & Math.Abs(Decimal.Parse(odr("tb1_G0A048"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(odr("tb1_G0A048"))).ToString("000000000000").ToString) '13 集計値
                    ' For months from October 2002 (yyyyMMdd compared as text), G0A049 to G0A055
                    ' are written as thirteen zeros without parsing the values, so a null value
                    ' throws only for earlier months.
                    WRK_Text &= If(w_Date.ToString("yyyyMMdd").ToString >= "20021001", "0000000000000", IIf(odr("tb1_G0A049") >= 0, "0" & Math.Abs(Decimal.Parse(odr("tb1_G0A049"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(odr("tb1_G0A049"))).ToString("000000000000").ToString)) '13 集計値
                    WRK_Text &= If(w_Date.ToString("yyyyMMdd").ToString >= "20021001", "0000000000000", IIf(odr("tb1_G0A050") >= 0, "0" & Math.Abs(Decimal.Parse(odr("tb1_G0A050"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(odr("tb1_G0A050"))).ToString("000000000000").ToString)) '13 集計値
                    WRK_Text &= If(w_Date.ToString("yyyyMMdd").ToString >= "20021001", "0000000000000", IIf(odr("tb1_G0A051") >= 0, "0" & Math.Abs(Decimal.Parse(odr("tb1_G0A051"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(odr("tb1_G0A051"))).ToString("000000000000").ToString)) '13 集計値
                    WRK_Text &= If(w_Date.ToString("yyyyMMdd").ToString >= "20021001", "0000000000000", IIf(odr("tb1_G0A052") >= 0, "0" & Math.Abs(Decimal.Parse(odr("tb1_G0A052"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(odr("tb1_G0A052"))).ToString("000000000000").ToString)) '13 集計値
                    WRK_Text &= If(w_Date.ToString("yyyyMMdd").ToString >= "20021001", "0000000000000", IIf(odr("tb1_G0A053") >= 0, "0" & Math.Abs(Decimal.Parse(odr("tb1_G0A053"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(odr("tb1_G0A053"))).ToString("000000000000").ToString)) '13 集計値
                    WRK_Text &= If(w_Date.ToString("yyyyMMdd").ToString >= "20021001", "0000000000000", IIf(odr("tb1_G0A054") >= 0, "0" & Math.Abs(Decimal.Parse(odr("tb1_G0A054"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(odr("tb1_G0A054"))).ToString("000000000000").ToString)) '13 集計値
                    WRK_Text &= If(w_Date.ToString("yyyyMMdd").ToString >= "20021001", "0000000000000", IIf(odr("tb1_G0A055") >= 0, "0" & Math.Abs(Decimal.Parse(odr("tb1_G0A055"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(odr("tb1_G0A055"))).ToString("000000000000").ToString)) '13 集計値
                    WRK_Text &= IIf(odr("tb1_G0A056") >= 0, "0" & Math.Abs(Decimal.Parse(odr("tb1_G0A056"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(odr("tb1_G0A056"))).ToString("000000000000").ToString) '13 集計値
                    WRK_Text &= IIf(odr("tb1_G0A057") >= 0, "0" & Math.Abs(Decimal.Parse(odr("tb1_G0A057"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(odr("tb1_G0A057"))).ToString("000000000000").ToString) '13 集計値
                    WRK_Text &= IIf(odr("tb1_G0A058") >= 0, "0" & Math.Abs(Decimal.Parse(odr("tb1_G0A058"))).ToString("000000000000").ToString, "-" & Math.Abs(Decimal.Parse(odr("tb1_G0A058"))).ToString("000000000000").ToString) '13 集計値
                    ' The last two amount fields are always thirteen zeros, giving a record length
                    ' that depends only on the widths of the fields above.
                    WRK_Text &= "0000000000000" '13 集計値 空白
                    WRK_Text &= "0000000000000" '13 集計値 空白
                    '-------------------------------------
                    '------------------------
                    If IsDBNull(w_Date) Then
                        keys1(DCNT) = n_Date.ToString("yyyy")
                    Else
                        ' The key year is the four-digit calendar year of TUKI.
                        keys1(DCNT) = w_Date.ToString("yyyy")
                    End If
                    ' Assigns the sort group by HCD compared as a number: 0 gives "2A1", 999 gives
                    ' "2A2", 888 gives "2A3" and any other code gives "2A4".
                    keys2(DCNT) = IIf(odr("tb1_HCD") = 0, "2A1", IIf(odr("tb1_HCD") = 999, "2A2", IIf(odr("tb1_HCD") = 888, "2A3", "2A4")))
                    keys3(DCNT) = Integer.Parse(odr("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(wSHCD).ToString("000").ToString
                    keys5(DCNT) = "04"
                    ' The record text is stored at the same index as its keys, so the arrays stay
                    ' aligned by position for whatever reads them later.
                    ary(DCNT) = WRK_Text
                Loop
            End If
            '---------------------------------------------------------------------------
        Catch ex As Exception
            ' Rows appended before a failure stay in the arrays, and DCNT still counts them.
            Throw New Exception("DGAOS04 " & ex.Message, ex)
        Finally
            ' The reader is disposed on success and failure alike.
            If odr IsNot Nothing Then
                odr.Dispose()
            End If
            '------------------------
        End Try
        '---------------------------------------------------------------------------
        Return True
        '---------------------------------------------------------------------------
    End Function

    ''' <summary>
    ''' Guards values that are concatenated into SQL without quotes. Leading and trailing spaces are
    ''' trimmed, then every remaining character must be an ASCII digit. For example, " 13 " returns
    ''' "13", while "", Nothing, "1a" or "-1" throw ArgumentException.
    ''' </summary>
    Private Shared Function DGAOS04NumericCode(value As String) As String
        Dim code As String = If(value, "").Trim()
        If code = "" Then
            Throw New ArgumentException("code must be numeric")
        End If
        For Each c As Char In code
            If c < "0"c OrElse c > "9"c Then
                Throw New ArgumentException("code must be numeric")
            End If
        Next
        ' Leading zeros are kept, so "013" is returned as "013".
        Return code
    End Function

End Class
End Namespace
