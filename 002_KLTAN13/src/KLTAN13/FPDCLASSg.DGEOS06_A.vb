' Reads monthly GETUE0 rows for one prefecture code, and optionally one insurer code, over a TUKI
' range, and turns each row into a fixed-width text record. The SQL keeps only rows whose insurer
' exists in 保険者マスタ, whose 報告マスタ G_FPD is 1, and whose HCD is outside 901–914. Each row's record
' goes into the class's ary array, and its key values go into keys1–keys5, all at the same index
' DCNT, so results from several calls accumulate. Refer, GetWareki and GetWarekiYM supply lookups
' and era-date text, and db.ExecuteSql2 runs the query.
Option Strict Off
Imports Microsoft.VisualBasic
Imports System
Imports System.Linq
Imports System.Web
Imports System.Data.SqlClient

Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Returns False without querying when the prefecture code is not numeric, or when the insurer
    ''' code is non-empty and not numeric. Otherwise it returns True after reading all rows,
    ''' including when none match. Any failure is rethrown, and rows appended before the failure
    ''' stay in the arrays.
    ''' </summary>
    Public Function DGEOS06_A(g開始年月 As String, g終了年月 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim rs As Odbc.OdbcDataReader = Nothing
        Dim sql1 As String = ""
        Dim w200 As String = ""

        ' Both codes are placed into the SQL unquoted, so each is checked to be numeric first. An
        ' empty insurer code is allowed and selects every insurer of the prefecture.
        If Not IsNumeric(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ) OrElse (gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ <> "" AndAlso Not IsNumeric(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ)) Then
            Return False
        End If
        ' The months go inside quoted SQL literals, so each single quote is doubled to keep it
        ' part of the literal text.
        g開始年月 = Replace(g開始年月, "'", "''")
        g終了年月 = Replace(g終了年月, "'", "''")

        sql1 = "select "
        sql1 += " tb1.NENDO as tb1_NENDO"
        sql1 += ",tb1.TUKI as tb1_TUKI"
        sql1 += ",tb1.TCD as tb1_TCD"
        sql1 += ",tb1.HCD as tb1_HCD"
        sql1 += ",tb1.G0E156 as tb1_G0E156"
        sql1 += ",tb1.G0E157 as tb1_G0E157"
        sql1 += ",tb1.G0E076 as tb1_G0E076"
        sql1 += ",tb1.G0E077 as tb1_G0E077"
        sql1 += ",tb1.G0E078 as tb1_G0E078"
        sql1 += ",tb1.G0E079 as tb1_G0E079"
        sql1 += ",tb1.G0E080 as tb1_G0E080"
        sql1 += ",tb1.G0E081 as tb1_G0E081"
        sql1 += ",tb1.G0E082 as tb1_G0E082"
        sql1 += ",tb1.G0E083 as tb1_G0E083"
        sql1 += ",tb1.G0E084 as tb1_G0E084"
        sql1 += ",tb1.G0E085 as tb1_G0E085"
        sql1 += ",tb1.G0E086 as tb1_G0E086"
        sql1 += ",tb1.G0E087 as tb1_G0E087"
        sql1 += ",tb1.G0E088 as tb1_G0E088"
        sql1 += ",tb1.G0E089 as tb1_G0E089"
        sql1 += ",tb1.G0E090 as tb1_G0E090"

        sql1 += " from GETUE0 as tb1 "
        ' With no insurer code, every qualifying insurer of the prefecture is read. The other
        ' branch only adds the HCD equality filter.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            sql1 = sql1 + " where  tb1.TUKI between '" + g開始年月 + "' and '" + g終了年月 + "' " +
          "  and   tb1.TCD=" + gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() + "" +
          " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " +
          " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" +
          " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"

        Else
            sql1 = sql1 + " where  tb1.TUKI between '" + g開始年月 + "' and '" + g終了年月 + "' " +
          "  and   tb1.TCD=" + gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ.ToString() + "" +
          "   and   tb1.HCD=" + gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.ToString() + "" +
          " and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) " +
          " and   (select G_FPD from 報告マスタ where  TCD=tb1.TCD   and   HCD=tb1.HCD)=1" +
          " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If

        DGEOS06_A = False
        Try

            rs = db.ExecuteSql2(sql1)

            ' An empty result skips the loop, so DCNT and the arrays are left unchanged.
            If rs.HasRows Then

                While rs.Read
                    Dim wTUKI1 As DateTime = rs("tb1_TUKI")
                    Dim wTUKI2 As DateTime = rs("tb1_NENDO")

                    '旧保険者コードを取得
                    Dim wOLD_HCD As String = Refer("保険者マスタ", "OLDHCD", "TCD=" & rs("tb1_TCD") & " and " & "HCD=" & rs("tb1_HCD"))
                    ' A stored OLDHCD of "0" counts as no old code. When an old code exists, it
                    ' replaces HCD in the record header and in keys4. The DIV lookup and keys2
                    ' still use the current HCD.
                    If wOLD_HCD = "0" Then wOLD_HCD = ""
                    Dim wHCD As String = IIf(wOLD_HCD <> "", wOLD_HCD, rs("tb1_HCD"))

                    ' DCNT is incremented before use, so this row lands at index DCNT. Each ReDim
                    ' Preserve grows its array to exactly that upper bound and keeps the earlier
                    ' entries.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)

                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    ' The header is built in a fixed order: two characters of the NENDO era text,
                    ' four of the TUKI era year-month, the prefecture as two digits, the insurer
                    ' as three digits, then "E ", "06", "1", today's date as yyMMdd, and the TUKI
                    ' text again. For example, TCD 5 and HCD 12 give "05" and "012". A Substring
                    ' call throws if its helper returns too few characters.
                    w200 = ""
                    w200 = w200 + GetWareki(rs("tb1_NENDO")).Substring(5, 2)
                    w200 = w200 + GetWarekiYM(rs("tb1_TUKI")).Substring(5, 4)
                    w200 = w200 + Integer.Parse(rs("tb1_TCD")).ToString("00").ToString
                    w200 = w200 + Integer.Parse(wHCD).ToString("000").ToString
                    w200 = w200 + "E "
                    w200 = w200 + "06"
                    w200 = w200 + "1"
                    w200 = w200 + Today.ToString("yyMMdd").ToString
                    w200 = w200 + GetWarekiYM(rs("tb1_TUKI")).Substring(5, 4)
                    ' The DIV value is written only when HCD lies between 001 and 887; otherwise a
                    ' single space is written. Because IIf evaluates both arguments, Refer is
                    ' called for every row even when its result is discarded.
                    w200 = w200 & IIf(rs("tb1_HCD") >= "001" And rs("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & rs("tb1_TCD") & " and " & "HCD" & "=" & rs("tb1_HCD")), " ")
                    ' Each amount takes 13 characters: "0" or "-" and then the 12-digit absolute
                    ' value. For example, -1234 becomes "-000000001234". An amount is parsed only
                    ' when the date rule fills the
                    ' field. These two fields are filled only when NENDO is on or after 2000-01-01
                    ' and TUKI is before 2002-10-01; otherwise they are 13 spaces.
                    w200 = w200 &
                If(wTUKI2.ToString("yyyyMMdd") >= "20000101" And wTUKI1.ToString("yyyyMMdd").ToString < "20021001", IIf(rs("tb1_G0E156") >= 0, "0" & System.Math.Abs(Decimal.Parse(rs("tb1_G0E156"))).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(rs("tb1_G0E156"))).ToString("000000000000").ToString), "             ")

                    ' The date tests compare yyyyMMdd strings, which order the same way as the
                    ' dates because each part has a fixed number of digits. This field follows the
                    ' same rule and format as the one before it.
                    w200 = w200 &
                If(wTUKI2.ToString("yyyyMMdd") >= "20000101" And wTUKI1.ToString("yyyyMMdd").ToString < "20021001", IIf(rs("tb1_G0E157") >= 0, "0" & System.Math.Abs(Decimal.Parse(rs("tb1_G0E157"))).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(rs("tb1_G0E157"))).ToString("000000000000").ToString), "             ")

                    ' Eight spaces separate the two date-limited amounts from the fifteen amounts
                    ' G0E076 to G0E090.
                    w200 = w200 + "        "

                    ' From NENDO 2008-01-01 on, each of these fifteen amounts is written as
                    ' thirteen zeros, and the column is never parsed because If short-circuits.
                    ' Earlier years use the signed format, so 500 becomes "0000000000500". A value
                    ' needing more than twelve digits prints in full and widens the field, and the
                    ' format rounds away any fractional part.
                    w200 = w200 & If(wTUKI2.ToString("yyyyMMdd") >= "20080101", "0000000000000", IIf(rs("tb1_G0E076") >= 0, "0" & System.Math.Abs(Decimal.Parse(rs("tb1_G0E076"))).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(rs("tb1_G0E076"))).ToString("000000000000").ToString))

                    w200 = w200 & If(wTUKI2.ToString("yyyyMMdd") >= "20080101", "0000000000000", IIf(rs("tb1_G0E077") >= 0, "0" & System.Math.Abs(Decimal.Parse(rs("tb1_G0E077"))).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(rs("tb1_G0E077"))).ToString("000000000000").ToString))
                    w200 = w200 & If(wTUKI2.ToString("yyyyMMdd") >= "20080101", "0000000000000", IIf(rs("tb1_G0E078") >= 0, "0" & System.Math.Abs(Decimal.Parse(rs("tb1_G0E078"))).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(rs("tb1_G0E078"))).ToString("000000000000").ToString))
                    w200 = w200 & If(wTUKI2.ToString("yyyyMMdd") >= "20080101", "0000000000000", IIf(rs("tb1_G0E079") >= 0, "0" & System.Math.Abs(Decimal.Parse(rs("tb1_G0E079"))).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(rs("tb1_G0E079"))).ToString("000000000000").ToString))
                    w200 = w200 & If(wTUKI2.ToString("yyyyMMdd") >= "20080101", "0000000000000", IIf(rs("tb1_G0E080") >= 0, "0" & System.Math.Abs(Decimal.Parse(rs("tb1_G0E080"))).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(rs("tb1_G0E080"))).ToString("000000000000").ToString))
                    w200 = w200 & If(wTUKI2.ToString("yyyyMMdd") >= "20080101", "0000000000000", IIf(rs("tb1_G0E081") >= 0, "0" & System.Math.Abs(Decimal.Parse(rs("tb1_G0E081"))).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(rs("tb1_G0E081"))).ToString("000000000000").ToString))
                    w200 = w200 & If(wTUKI2.ToString("yyyyMMdd") >= "20080101", "0000000000000", IIf(rs("tb1_G0E082") >= 0, "0" & System.Math.Abs(Decimal.Parse(rs("tb1_G0E082"))).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(rs("tb1_G0E082"))).ToString("000000000000").ToString))
                    w200 = w200 & If(wTUKI2.ToString("yyyyMMdd") >= "20080101", "0000000000000", IIf(rs("tb1_G0E083") >= 0, "0" & System.Math.Abs(Decimal.Parse(rs("tb1_G0E083"))).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(rs("tb1_G0E083"))).ToString("000000000000").ToString))
                    w200 = w200 & If(wTUKI2.ToString("yyyyMMdd") >= "20080101", "0000000000000", IIf(rs("tb1_G0E084") >= 0, "0" & System.Math.Abs(Decimal.Parse(rs("tb1_G0E084"))).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(rs("tb1_G0E084"))).ToString("000000000000").ToString))
                    w200 = w200 & If(wTUKI2.ToString("yyyyMMdd") >= "20080101", "0000000000000", IIf(rs("tb1_G0E085") >= 0, "0" & System.Math.Abs(Decimal.Parse(rs("tb1_G0E085"))).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(rs("tb1_G0E085"))).ToString("000000000000").ToString))
                    w200 = w200 & If(wTUKI2.ToString("yyyyMMdd") >= "20080101", "0000000000000", IIf(rs("tb1_G0E086") >= 0, "0" & System.Math.Abs(Decimal.Parse(rs("tb1_G0E086"))).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(rs("tb1_G0E086"))).ToString("000000000000").ToString))
                    w200 = w200 & If(wTUKI2.ToString("yyyyMMdd") >= "20080101", "0000000000000", IIf(rs("tb1_G0E087") >= 0, "0" & System.Math.Abs(Decimal.Parse(rs("tb1_G0E087"))).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(rs("tb1_G0E087"))).ToString("000000000000").ToString))
                    w200 = w200 & If(wTUKI2.ToString("yyyyMMdd") >= "20080101", "0000000000000", IIf(rs("tb1_G0E088") >= 0, "0" & System.Math.Abs(Decimal.Parse(rs("tb1_G0E088"))).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(rs("tb1_G0E088"))).ToString("000000000000").ToString))

                    w200 = w200 & If(wTUKI2.ToString("yyyyMMdd") >= "20080101", "0000000000000", IIf(rs("tb1_G0E089") >= 0, "0" & System.Math.Abs(Decimal.Parse(rs("tb1_G0E089"))).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(rs("tb1_G0E089"))).ToString("000000000000").ToString))
                    w200 = w200 & If(wTUKI2.ToString("yyyyMMdd") >= "20080101", "0000000000000", IIf(rs("tb1_G0E090") >= 0, "0" & System.Math.Abs(Decimal.Parse(rs("tb1_G0E090"))).ToString("000000000000").ToString, "-" & System.Math.Abs(Decimal.Parse(rs("tb1_G0E090"))).ToString("000000000000").ToString))

                    ' keys1 holds a four-digit year, kept in step with the record at the same
                    ' index.
                    If IsDBNull(wTUKI1) Then
                        keys1(DCNT) = wTUKI2.ToString("yyyy")
                    Else
                        keys1(DCNT) = wTUKI1.ToString("yyyy")
                    End If
                    ' keys2 starts with "1E" when TUKI falls in April or May and its year differs
                    ' from NENDO's year; otherwise it starts with "2E". The last digit is 1 for
                    ' HCD 0, 2 for 999, 3 for 888 and 4 for any other value. For example, NENDO
                    ' 2005-04-01, TUKI 2006-05-01 and HCD 12 give "1E4".
                    keys2(DCNT) = IIf((wTUKI1.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or wTUKI1.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And wTUKI2.ToString("yyyyMMdd").ToString.Substring(0, 4) <> wTUKI1.ToString("yyyyMMdd").ToString.Substring(0, 4), IIf(rs("tb1_HCD") = 0, "1E1", IIf(rs("tb1_HCD") = 999, "1E2", IIf(rs("tb1_HCD") = 888, "1E3", "1E4"))), IIf(rs("tb1_HCD") = 0, "2E1", IIf(rs("tb1_HCD") = 999, "2E2", IIf(rs("tb1_HCD") = 888, "2E3", "2E4"))))
                    ' keys3 and keys4 repeat the padded prefecture and insurer codes from the
                    ' record header, so they match its text.
                    keys3(DCNT) = Integer.Parse(rs("tb1_TCD")).ToString("00").ToString
                    keys4(DCNT) = Integer.Parse(wHCD).ToString("000").ToString
                    keys5(DCNT) = "06"

                    ' The record is stored after its keys. If a row throws before this point, the
                    ' ReDim calls have already added its slot, and that slot stays Nothing.
                    ary(DCNT) = w200

                End While
            End If
        Catch ex As Exception
            ' The message is prefixed with the method name, and the original exception is kept as
            ' the inner exception.
            Throw New Exception("DGEOS06_A " + ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finished or threw.
            If rs IsNot Nothing Then rs.Dispose()
        End Try
        ' Reached only when no exception escaped, so True means the query ran and every returned
        ' row was appended.
        DGEOS06_A = True
    End Function

End Class
End Namespace
