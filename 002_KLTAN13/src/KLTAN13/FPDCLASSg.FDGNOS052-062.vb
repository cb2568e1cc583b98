' Both functions read rows of 別表N whose TUKI falls in a month range, optionally narrowed to one
' HCD and one TCD, and turn each row into a fixed-width text record. Each record is appended to
' the shared array ary, with sort keys in keys1–keys5, at the index given by the shared counter
' DCNT. FDGNOS052 fills four signed amount fields from N_61A–N_64A and tags its rows "05".
' FDGNOS062 writes only zero amount fields and tags its rows "06". Because both functions grow the
' arrays with ReDim Preserve from the current DCNT, successive calls add to the same arrays.
Imports System.Data.Odbc
Imports System.Data.SqlClient


Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' Appends one "05" record per matching row, carrying the four N_6xA amounts; returns True once
    ''' every row has been appended, and rethrows any failure.
    ''' </summary>
    Public Function FDGNOS052(ByVal g開始年月 As String,
                   ByVal g終了年月 As String,
                   ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                   ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim RS1 As OdbcDataReader = Nothing
        Dim SQLtxt As String = ""

        SQLtxt = "select "
        SQLtxt += " tb1.NENDO as tb1_NENDO"
        SQLtxt += ",tb1.TUKI as tb1_TUKI"
        SQLtxt += ",tb1.TCD as tb1_TCD"
        SQLtxt += ",tb1.HCD as tb1_HCD"
        SQLtxt += ",tb1.区分 as tb1_区分"
        SQLtxt += ",tb1.N_61A as tb1_N_61A"
        SQLtxt += ",tb1.N_62A as tb1_N_62A"
        SQLtxt += ",tb1.N_63A as tb1_N_63A"
        SQLtxt += ",tb1.N_64A as tb1_N_64A"

        SQLtxt += " from 別表N as tb1 "

        '保険者番号ゼロは取りまとめ
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' An empty insurer number selects every HCD that exists in 保険者マスタ, except codes 901 to
            ' 914. Single quotes in the month bounds are doubled so they stay inside the SQL
            ' literals.
            SQLtxt += " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD)  and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Every character that is not a digit is stripped from the insurer number, and the
            ' rest is inserted without quotes; for example "12a3" becomes 123.
            SQLtxt += " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD)    and   tb1.HCD=" & New String(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.Where(Function(c) c >= "0"c AndAlso c <= "9"c).ToArray()) & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            ' Val keeps only the leading numeric part, so "13abc" filters on TCD=13.
            SQLtxt += " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        FDGNOS052 = False
        Try
            RS1 = db.ExecuteSql2(SQLtxt)

            ' When no rows match, nothing is appended and the function still returns True.
            If RS1.HasRows Then
                Do Until RS1.Read = False
                    Dim gt As Date = RS1("tb1_TUKI")
                    Dim gt年度 As Date = RS1("tb1_NENDO")

                    ' Each row first grows every array by one slot, so that index DCNT is valid
                    ' for all of them.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    'ﾚｺｰﾄﾞ作成
                    Dim w As String = ""
                    w = ""
                    ' Takes two characters from the converted NENDO date and four from the
                    ' converted TUKI date, starting at offset 5 of the GetWarekiYM result.
                    w += GetWarekiYM(Date.Parse(RS1("tb1_NENDO"))).Substring(5, 2)
                    w += GetWarekiYM(Date.Parse(RS1("tb1_TUKI"))).Substring(5, 4) '和暦年

                    ' Codes are zero-padded to a fixed width: TCD 7 becomes "07" and HCD 12
                    ' becomes "012".
                    w += Integer.Parse(RS1("tb1_TCD")).ToString("00")
                    w += Integer.Parse(RS1("tb1_HCD")).ToString("000")

                    ' 区分 values 2 to 5 become "N2" to "N5". Any other value becomes "N " with a
                    ' trailing space, so the field always stays two characters wide.
                    w += If(RS1("tb1_区分") = 2, "N2", If(RS1("tb1_区分") = 3, "N3", If(RS1("tb1_区分") = 4, "N4", If(RS1("tb1_区分") = 5, "N5", "N "))))

                    ' The record-type code "05" is also stored in keys5, and it separates these
                    ' rows from the "06" rows of FDGNOS062.
                    w += "05"         'VOL3P-DATA011
                    w += "1"           'VOL3P-DATA012
                    w += Date.Today.ToString("yyMMdd") 'VOL3P-DATA013

                    ' Compares the dates as yyyyMMdd strings. A TUKI of 2002-05-15 gives
                    ' "20020515", which is before "20020601", so TUKI is used as it is. Later
                    ' months pass through HIdukeWA(TUKI, -3, "M") first.
                    w += If(gt.ToString("yyyyMMdd") < "20020601", GetWarekiYM(Date.Parse(RS1("tb1_TUKI"))).Substring(5, 4), GetWarekiYM(HIdukeWA(RS1("tb1_TUKI"), -3, "M")).Substring(5, 4)) '旧基準 診療年・月
                    ' HCD is compared as a string, so only "001" to "887" look up DIV in 保険者マスタ
                    ' for the row's TCD and HCD. Any other code writes a single space.
                    w += If(RS1("tb1_HCD") >= "001" And RS1("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & RS1("tb1_TCD") & " and " & "HCD" & "=" & RS1("tb1_HCD")), " ") 'VOL3P-DATA010 保険制度
                    w += "             " 'VOL3P-DATA012
                    w += "             " 'VOL3P-DATA013 計算書件数
                    w += "        "        'VOL3P-DATA012

                    ' Each amount is one sign character followed by 12 digits of its absolute
                    ' value. For example, -1234 becomes "-000000001234" and 500 becomes
                    ' "0000000000500".
                    w += If(RS1("tb1_N_61A") >= 0, "0", "-") & Math.Abs(Decimal.Parse(RS1("tb1_N_61A"))).ToString("000000000000")
                    w += If(RS1("tb1_N_62A") >= 0, "0", "-") & Math.Abs(Decimal.Parse(RS1("tb1_N_62A"))).ToString("000000000000")
                    w += If(RS1("tb1_N_63A") >= 0, "0", "-") & Math.Abs(Decimal.Parse(RS1("tb1_N_63A"))).ToString("000000000000")
                    w += If(RS1("tb1_N_64A") >= 0, "0", "-") & Math.Abs(Decimal.Parse(RS1("tb1_N_64A"))).ToString("000000000000")

                    ' Eleven zero fields of 13 characters follow the four amounts, giving fifteen
                    ' amount fields in all, the same count FDGNOS062 writes.
                    w += "0000000000000"
                    w += "0000000000000"
                    w += "0000000000000"
                    w += "0000000000000"
                    w += "0000000000000"
                    w += "0000000000000"
                    w += "0000000000000"
                    w += "0000000000000"
                    w += "0000000000000"
                    w += "0000000000000"
                    w += "0000000000000"

                    '文字列連結
                    If IsDBNull(gt) Then
                        keys1(DCNT) = gt年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = gt.ToString("yyyy")
                    End If

                    ' The key is "6N2" to "6N5" for 区分 values 2 to 5, and "6N0" for any other
                    ' value.
                    keys2(DCNT) = If(RS1("tb1_区分") = 2, "6N2", If(RS1("tb1_区分") = 3, "6N3", If(RS1("tb1_区分") = 4, "6N4", If(RS1("tb1_区分") = 5, "6N5", "6N0"))))

                    ' keys3 and keys4 use the same padded TCD and HCD as the record body, so the
                    ' keys and the record text agree.
                    keys3(DCNT) = Integer.Parse(RS1("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Integer.Parse(RS1("tb1_HCD")).ToString("000")
                    keys5(DCNT) = "05"
                    ary(DCNT) = w

                Loop
            End If

        Catch ex As Exception
            ' Wraps the error with the function name and keeps the original as the inner
            ' exception. Rows appended before the failure stay in the arrays.
            Throw New Exception("FDGNOS052 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finishes or throws.
            If RS1 IsNot Nothing Then RS1.Dispose()
        End Try

        FDGNOS052 = True

    End Function

    ''' <summary>
    ''' Builds the same query as FDGNOS052 without the amount columns. It emits records with the
    ''' same header layout, but tags them "06" and zero-fills every amount field.
    ''' </summary>
    Public Function FDGNOS062(ByVal g開始年月 As String,
                   ByVal g終了年月 As String,
                   ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String,
                   ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim RS1 As OdbcDataReader = Nothing
        Dim SQLtxt As String = ""

        SQLtxt = "select "
        SQLtxt += " tb1.NENDO as tb1_NENDO"
        SQLtxt += ",tb1.TUKI as tb1_TUKI"
        SQLtxt += ",tb1.TCD as tb1_TCD"
        SQLtxt += ",tb1.HCD as tb1_HCD"
        SQLtxt += ",tb1.区分 as tb1_区分"

        SQLtxt += " from 別表N as tb1 "

        '保険者番号ゼロは取りまとめ
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Same insurer filter as FDGNOS052: an empty number takes every HCD in 保険者マスタ except
            ' codes 901 to 914.
            SQLtxt += " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD)  and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            ' Non-digit characters are stripped from the insurer number, which is then inserted
            ' without quotes.
            SQLtxt += " where  tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' and   EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD)    and   tb1.HCD=" & New String(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ.Where(Function(c) c >= "0"c AndAlso c <= "9"c).ToArray()) & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            SQLtxt += " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        FDGNOS062 = False
        Try
            RS1 = db.ExecuteSql2(SQLtxt)

            ' With no matching rows, nothing is appended and the function returns True.
            If RS1.HasRows Then
                Do Until RS1.Read = False
                    Dim gt As Date = RS1("tb1_TUKI")
                    Dim gt年度 As Date = RS1("tb1_NENDO")

                    ' Every array grows together so that index DCNT stays aligned across ary and
                    ' keys1–keys5.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    'ﾚｺｰﾄﾞ作成
                    Dim w As String = ""
                    w = ""
                    w += GetWarekiYM(Date.Parse(RS1("tb1_NENDO"))).Substring(5, 2)
                    w += GetWarekiYM(Date.Parse(RS1("tb1_TUKI"))).Substring(5, 4) '和暦年

                    w += Integer.Parse(RS1("tb1_TCD")).ToString("00")
                    w += Integer.Parse(RS1("tb1_HCD")).ToString("000")

                    w += If(RS1("tb1_区分") = 2, "N2", If(RS1("tb1_区分") = 3, "N3", If(RS1("tb1_区分") = 4, "N4", If(RS1("tb1_区分") = 5, "N5", "N "))))

                    ' The type code "06" distinguishes these records and is repeated in keys5.
                    w += "06"
                    w += "1"           'VOL3P-DATA012
                    w += Date.Today.ToString("yyMMdd") 'VOL3P-DATA013

                    ' Months before 2002-06-01 use TUKI directly; later months go through HIdukeWA
                    ' with -3 and "M".
                    w += If(gt.ToString("yyyyMMdd") < "20020601", GetWarekiYM(Date.Parse(RS1("tb1_TUKI"))).Substring(5, 4), GetWarekiYM(HIdukeWA(RS1("tb1_TUKI"), -3, "M")).Substring(5, 4)) '旧基準 診療年・月
                    ' Only HCD strings from "001" to "887" get a DIV lookup; other codes write a
                    ' single space.
                    w += If(RS1("tb1_HCD") >= "001" And RS1("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & RS1("tb1_TCD") & " and " & "HCD" & "=" & RS1("tb1_HCD")), " ") 'VOL3P-DATA010 保険制度
                    w += "             " 'VOL3P-DATA012
                    w += "             " 'VOL3P-DATA013 計算書件数
                    w += "        "        'VOL3P-DATA012

                    ' Fifteen 13-character zero fields match the width of FDGNOS052's four signed
                    ' amounts plus its eleven zero fields, so both record types have the same
                    ' length.
                    w += "0000000000000"
                    w += "0000000000000"
                    w += "0000000000000"
                    w += "0000000000000"

                    w += "0000000000000"
                    w += "0000000000000"
                    w += "0000000000000"
                    w += "0000000000000"

                    w += "0000000000000"
                    w += "0000000000000"
                    w += "0000000000000"
                    w += "0000000000000"

                    w += "0000000000000"
                    w += "0000000000000"
                    w += "0000000000000"


                    '文字列連結
                    If IsDBNull(gt) Then
                        keys1(DCNT) = gt年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = gt.ToString("yyyy")
                    End If

                    ' The key follows the same 区分 mapping as FDGNOS052, so "05" and "06" rows
                    ' group under identical keys2 values.
                    keys2(DCNT) = If(RS1("tb1_区分") = 2, "6N2", If(RS1("tb1_区分") = 3, "6N3", If(RS1("tb1_区分") = 4, "6N4", If(RS1("tb1_区分") = 5, "6N5", "6N0"))))

                    keys3(DCNT) = Integer.Parse(RS1("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Integer.Parse(RS1("tb1_HCD")).ToString("000")
                    keys5(DCNT) = "06"
                    ary(DCNT) = w

                Loop
            End If

        Catch ex As Exception
            ' The error is rethrown with this function's name as a prefix, and records already
            ' appended remain in the arrays.
            Throw New Exception("FDGNOS062 " & ex.Message, ex)
        Finally
            ' The reader is disposed on both the success path and the error path.
            If RS1 IsNot Nothing Then RS1.Dispose()
        End Try

        FDGNOS062 = True

    End Function

End Class
End Namespace
