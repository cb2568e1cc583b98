' Builds fixed-width text records from rows of 別表N年 for a range of years, optionally narrowed to
' one insurer code (HCD) and one prefecture code (TCD). FDNNOS022 assembles a SQL string, runs it
' through db.ExecuteSql2, and for each row appends one record plus its key columns to arrays of
' the partial class. DCNT and the arrays ary and keys0 to keys5 are class state that this method
' extends and never resets, so records from earlier calls stay in place and new ones follow them.
' Errors are rethrown with the function name prefixed.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.HttpContext
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Web.HttpApplication
Imports System.Math
Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Returns True once every row has been appended; any failure during the query or the
    ''' formatting surfaces as an exception, not as False.
    ''' </summary>
    Public Function FDNNOS022(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim dr As OdbcDataReader = Nothing
        Dim sqlstr As String = ""
        Dim strBuffer As String = ""

        sqlstr = "select "
        sqlstr += " tb1.NENDO as tb1_NENDO"
        sqlstr += ",tb1.TCD as tb1_TCD"
        sqlstr += ",tb1.HCD as tb1_HCD"
        sqlstr += ",tb1.区分 as tb1_区分"
        sqlstr += ",tb1.N_35 as tb1_N_35"
        sqlstr += ",tb1.N_42 as tb1_N_42"
        sqlstr += ",tb1.N_43 as tb1_N_43"
        sqlstr += ",tb1.N_44 as tb1_N_44"
        sqlstr += ",tb1.N_45 as tb1_N_45"
        sqlstr += ",tb1.N_102 as tb1_N_102"
        sqlstr += ",tb1.N_103 as tb1_N_103"
        sqlstr += ",tb1.N_104 as tb1_N_104"
        sqlstr += ",tb1.N_105 as tb1_N_105"
        sqlstr += ",tb1.N_52 as tb1_N_52"
        sqlstr += ",tb1.N_53 as tb1_N_53"
        sqlstr += ",tb1.N_54 as tb1_N_54"
        sqlstr += ",tb1.N_55 as tb1_N_55"
        sqlstr += ",tb1.N_62 as tb1_N_62"
        sqlstr += ",tb1.N_63 as tb1_N_63"
        sqlstr += " from 別表N年 as tb1 "
        '対象データ取得
        If (gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "") Then
            ' With no insurer code, every HCD that exists in 保険者マスタ is taken, except codes 901 to
            ' 914; single quotes in the year bounds are doubled so they stay inside the literals.
            sqlstr += " where " & _
                " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' and " & _
                "  EXISTS(SELECT  HCD  FROM  保険者マスタ  WHERE  HCD  =   tb1.HCD) and " & _
                " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' " & _
                "and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            Dim hcdValue As Integer
            Dim hcdSql As String
            ' A numeric insurer code is written unquoted, so "012" becomes 12; anything else is
            ' quoted, with embedded single quotes doubled.
            If Integer.TryParse(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString, hcdValue) Then
                hcdSql = hcdValue.ToString
            Else
                hcdSql = "'" & Replace(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString, "'", "''") & "'"
            End If
            sqlstr += " where " & _
                " tb1.NENDO between '" & Replace(g開始年度, "'", "''") & "' and '" & Replace(g終了年度, "'", "''") & "' and " & _
                "  EXISTS(SELECT  HCD  FROM  保険者マスタ  WHERE  HCD  =   tb1.HCD)  " & _
                " and " & _
                " tb1.HCD=" & hcdSql & " and " & _
                " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' " & _
                "and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            ' Val turns the prefecture text into a number, e.g. "13" gives 13 and text with no
            ' leading digits gives 0.
            sqlstr += " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        FDNNOS022 = False
        Try
            dr = db.ExecuteSql2(sqlstr, -1)
            If dr.HasRows = True Then
                Do While dr.Read
                    Dim 年 As Date
                    年 = dr.Item("tb1_NENDO")

                    ' DCNT is raised first, and every array is resized to that bound, so the new
                    ' row lands at the same index DCNT in ary and each key array; resizing them
                    ' together keeps those indices aligned.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    strBuffer = ""
                    ' The record starts with two characters taken from position 5 of GetWarekiYM's
                    ' result for the row's year.
                    strBuffer += GetWarekiYM(Date.Parse(dr.Item("tb1_NENDO"))).Substring(5, 2)
                    strBuffer += "0000"

                    ' Codes are zero-padded to fixed widths, e.g. TCD 7 gives "07" and HCD 12
                    ' gives "012".
                    strBuffer += Integer.Parse(dr("tb1_TCD")).ToString("00")
                    strBuffer += Integer.Parse(dr("tb1_HCD")).ToString("000")

                    ' 区分 values 2 to 5 become N2 to N5. Any other value gives "N" plus a space, so
                    ' the field stays two characters wide.
                    strBuffer += If(dr.Item("tb1_区分") = 2, "N2", If(dr.Item("tb1_区分") = 3, "N3", If(dr.Item("tb1_区分") = 4, "N4", If(dr.Item("tb1_区分") = 5, "N5", "N "))))
                    strBuffer += "02"
                    strBuffer += "2"
                    ' Today's date as yyMMdd goes into every record, so identical data yields
                    ' different output on different days.
                    strBuffer += Date.Today.ToString("yyMMdd")
                    strBuffer += "0000"
                    ' Only HCD values between "001" and "887" get a DIV value from 保険者マスタ through
                    ' Refer; all other codes get a single space.
                    strBuffer += If((dr.Item("tb1_HCD") >= "001" And dr.Item("tb1_HCD") <= "887"),
                                Refer("保険者マスタ", "DIV", "TCD=" & dr.Item("tb1_TCD") & " AND " & "HCD" & "=" & dr.Item("tb1_HCD")), " ")
                    strBuffer += "             " '生活保護施設入所者
                    strBuffer += "             " '措置入所者

                    strBuffer += "        "

                    ' Each amount is a sign character followed by its absolute value padded to 12
                    ' digits, e.g. -1234 gives "-000000001234" and 500 gives "0000000000500". That
                    ' is 13 characters per field, so the 15 fields add 195 characters.
                    strBuffer += If(dr.Item("tb1_N_35") >= 0, "0", "-") & Math.Abs(Decimal.Parse(dr.Item("tb1_N_35"))).ToString("000000000000")
                    strBuffer += If(dr.Item("tb1_N_42") >= 0, "0", "-") & Math.Abs(Decimal.Parse(dr.Item("tb1_N_42"))).ToString("000000000000")
                    strBuffer += If(dr.Item("tb1_N_43") >= 0, "0", "-") & Math.Abs(Decimal.Parse(dr.Item("tb1_N_43"))).ToString("000000000000")
                    strBuffer += If(dr.Item("tb1_N_44") >= 0, "0", "-") & Math.Abs(Decimal.Parse(dr.Item("tb1_N_44"))).ToString("000000000000")
                    strBuffer += If(dr.Item("tb1_N_45") >= 0, "0", "-") & Math.Abs(Decimal.Parse(dr.Item("tb1_N_45"))).ToString("000000000000")
                    strBuffer += If(dr.Item("tb1_N_102") >= 0, "0", "-") & Math.Abs(Decimal.Parse(dr.Item("tb1_N_102"))).ToString("000000000000")
                    strBuffer += If(dr.Item("tb1_N_103") >= 0, "0", "-") & Math.Abs(Decimal.Parse(dr.Item("tb1_N_103"))).ToString("000000000000")
                    strBuffer += If(dr.Item("tb1_N_104") >= 0, "0", "-") & Math.Abs(Decimal.Parse(dr.Item("tb1_N_104"))).ToString("000000000000")
                    strBuffer += If(dr.Item("tb1_N_105") >= 0, "0", "-") & Math.Abs(Decimal.Parse(dr.Item("tb1_N_105"))).ToString("000000000000")
                    strBuffer += If(dr.Item("tb1_N_52") >= 0, "0", "-") & Math.Abs(Decimal.Parse(dr.Item("tb1_N_52"))).ToString("000000000000")
                    strBuffer += If(dr.Item("tb1_N_53") >= 0, "0", "-") & Math.Abs(Decimal.Parse(dr.Item("tb1_N_53"))).ToString("000000000000")
                    strBuffer += If(dr.Item("tb1_N_54") >= 0, "0", "-") & Math.Abs(Decimal.Parse(dr.Item("tb1_N_54"))).ToString("000000000000")
                    strBuffer += If(dr.Item("tb1_N_55") >= 0, "0", "-") & Math.Abs(Decimal.Parse(dr.Item("tb1_N_55"))).ToString("000000000000")
                    strBuffer += If(dr.Item("tb1_N_62") >= 0, "0", "-") & Math.Abs(Decimal.Parse(dr.Item("tb1_N_62"))).ToString("000000000000")
                    strBuffer += If(dr.Item("tb1_N_63") >= 0, "0", "-") & Math.Abs(Decimal.Parse(dr.Item("tb1_N_63"))).ToString("000000000000")

                    ' The key columns hold the four-digit year, the category key (4N2 to 4N5, or
                    ' 4N0 for any other 区分), the padded TCD and HCD, and the constant "02".
                    keys1(DCNT) = 年.ToString("yyyy")
                    keys2(DCNT) = If(dr.Item("tb1_区分") = 2, "4N2", If(dr.Item("tb1_区分") = 3, "4N3", If(dr.Item("tb1_区分") = 4, "4N4", If(dr.Item("tb1_区分") = 5, "4N5", "4N0"))))
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Integer.Parse(dr("tb1_HCD")).ToString("000")
                    keys5(DCNT) = "02"
                    ary(DCNT) = strBuffer

                Loop
            End If
            ' Leaving the Try block passes through Finally, so the reader is disposed before the
            ' result is set to True.
            Exit Try
        Catch ex As Exception
            ' The original exception is kept as the inner exception, and its message gets the
            ' function name in front.
            Throw New Exception("FDNNOS022 " & ex.Message, ex)
        Finally
            ' dr stays Nothing if ExecuteSql2 throws, which is why the check is needed before
            ' disposing.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        FDNNOS022 = True
    End Function

End Class
End Namespace
