' Builds fixed-width form-23 records from monthly GETUF04 totals for one prefecture and,
' optionally, one insurer. Each record and its sort keys are appended to the shared arrays ary and
' keys0 to keys5 at index DCNT, so those arrays and DCNT must already exist before the call. Rows
' are kept only when they fall inside the TUKI range, have a matching 保険者マスタ entry, have G_FPD = 1
' in 報告マスタ and are not insurer 901 to 914. NumericLiteral checks the prefecture and insurer
' numbers before they are joined into the SQL text.
Namespace KLTAN13
Partial Public Class FPDCLASSg

    ''' <summary>
    ''' The two month bounds are placed in a text BETWEEN with single quotes doubled. An empty
    ''' insurer number selects every qualifying insurer in the prefecture.
    ''' </summary>
    Public Function DGFOS23(g開始年月 As String, g終了年月 As String, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim rs As Odbc.OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim データ As String = ""

        SQL = "select "
        SQL = SQL & " tb1.NENDO as tb1_NENDO"
        SQL = SQL & ",tb1.TUKI as tb1_TUKI"
        SQL = SQL & ",tb1.TCD as tb1_TCD"
        SQL = SQL & ",tb1.HCD as tb1_HCD"
        SQL = SQL & ",tb1.G0F331 as tb1_G0F331"
        SQL = SQL & ",tb1.G0F332 as tb1_G0F332"
        SQL = SQL & ",tb1.G0F333 as tb1_G0F333"
        SQL = SQL & ",tb1.G0F334 as tb1_G0F334"
        SQL = SQL & ",tb1.G0F335 as tb1_G0F335"
        SQL = SQL & ",tb1.G0F336 as tb1_G0F336"
        SQL = SQL & ",tb1.G0F337 as tb1_G0F337"
        SQL = SQL & ",tb1.G0F338 as tb1_G0F338"
        SQL = SQL & ",tb1.G0F339 as tb1_G0F339"
        SQL = SQL & ",tb1.G0F340 as tb1_G0F340"
        SQL = SQL & ",tb1.G0F341 as tb1_G0F341"
        SQL = SQL & ",tb1.G0F342 as tb1_G0F342"
        SQL = SQL & ",tb1.G0F343 as tb1_G0F343"
        SQL = SQL & ",tb1.G0F344 as tb1_G0F344"
        SQL = SQL & ",tb1.G0F345 as tb1_G0F345"
        SQL = SQL & " from GETUF04 as tb1 "

        ' VB string equality treats Nothing as "", so a null insurer number also takes this
        ' branch. The two branches differ only by the HCD filter.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL &= " where "
            SQL &= " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' "
            SQL &= "  and  "
            ' A non-digit prefecture number throws ArgumentException here, before any query runs.
            ' Leading zeros survive, so "01" is inserted as 01.
            SQL &= " tb1.TCD=" & NumericLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, "gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ") & ""
            SQL &= " and  "
            ' If 報告マスタ has no row for the pair, the subquery yields NULL, the comparison with 1 is
            ' not true, and the row is dropped.
            SQL &= " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            SQL &= " and   "
            SQL &= "(select G_FPD from 報告マスタ where  TCD=tb1.TCD  "
            SQL &= " and   "
            SQL &= "HCD=tb1.HCD)=1 and "
            ' HCD is compared with quoted text, so 901 to 914 are excluded as strings.
            SQL &= " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            SQL &= " where "
            SQL &= " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' "
            SQL &= "  and  "
            SQL &= " tb1.TCD=" & NumericLiteral(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, "gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ") & ""
            SQL &= "   and  "
            SQL &= " tb1.HCD=" & NumericLiteral(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, "gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ") & ""
            SQL &= " and  "
            SQL &= " EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD and TCD=tb1.TCD) "
            SQL &= " and   "
            SQL &= "(select G_FPD from 報告マスタ where  TCD=tb1.TCD  "
            SQL &= " and   "
            SQL &= "HCD=tb1.HCD)=1 and "
            SQL &= " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        DGFOS23 = False
        Try
            ' The reader from db.ExecuteSql2 is disposed in the Finally block whatever happens
            ' below.
            rs = db.ExecuteSql2(SQL)
            If (rs.HasRows) = True Then
                Do
                    ' Reads forward until Read returns False, producing one record per row.
                    If (rs.Read = False) Then Exit Do
                    ' Both columns are converted to Date here. A value that cannot convert throws,
                    ' and the Catch block rethrows it.
                    Dim w_TUKI As Date = rs("tb1_TUKI")
                    Dim w_NENDO As Date = rs("tb1_NENDO")

                    ' An OLDHCD of "0" counts as none, and the row's own HCD is used instead. For
                    ' example, OLDHCD "0" with HCD "123" gives w_id保険者2 = "123".
                    Dim w_id保険者 = Refer("保険者マスタ", "OLDHCD", "TCD=" & rs("tb1_TCD") & " and " & "HCD=" & rs("tb1_HCD"))
                    If w_id保険者 = "0" Then w_id保険者 = ""
                    Dim w_id保険者2 As String = IIf(w_id保険者 <> "", w_id保険者, rs("tb1_HCD"))

                    ' DCNT is raised before the arrays are resized, so each array's upper bound
                    ' equals the new DCNT. All seven arrays grow together, which keeps the same
                    ' index aligned across record and keys.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    データ = ""

                    'レセプト総件数
                    データ &= GetWareki(rs("tb1_NENDO")).Substring(5, 2)
                    データ &= GetWarekiYM(rs("tb1_TUKI")).Substring(5, 4)
                    '都道府県番号
                    データ &= Integer.Parse(rs("tb1_TCD")).ToString("00").ToString()
                    '保険者番号
                    データ &= Integer.Parse(w_id保険者2).ToString("000").ToString()
                    'レコード識別
                    データ &= "F "
                    '様式識別
                    データ &= "23"
                    データ &= "1"
                    'データ作成年月日
                    データ &= System.DateTime.Today.ToString("yyMMdd").ToString()
                    '審査年月 西暦年下2桁、月2桁　　
                    データ &= IIf(w_TUKI.ToString("yyyyMMdd").ToString() >= "20020601", GetWarekiYM(HIdukeWA(rs("tb1_TUKI"), -3, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(rs("tb1_TUKI"), -2, "M")).Substring(5, 4))
                    '実施機関又は所管区域
                    データ &= IIf(rs("tb1_HCD") >= "001" And rs("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & rs("tb1_TCD") & " and " & "HCD" & "=" & rs("tb1_HCD")), " ")
                    'データ作成機関の適用番号
                    データ &= "             "

                    'その他
                    データ &= "             "
                    'その他
                    データ &= "        "

                    ' 1 生活保護法
                    データ &= IIf(rs("tb1_G0F331") + 0 >= 0, "0" & (System.Math.Abs(Decimal.Parse(rs("tb1_G0F331") + 0))).ToString("000000000000").ToString(), "-" & (System.Math.Abs(Decimal.Parse(rs("tb1_G0F331") + 0))).ToString("000000000000").ToString())
                    ' 2 原爆医療(１類)
                    データ &= IIf(rs("tb1_G0F332") + 0 >= 0, "0" & (System.Math.Abs(Decimal.Parse(rs("tb1_G0F332") + 0))).ToString("000000000000").ToString(), "-" & (System.Math.Abs(Decimal.Parse(rs("tb1_G0F332") + 0))).ToString("000000000000").ToString())
                    ' 3 原爆医療(２類)
                    データ &= IIf(rs("tb1_G0F333") + 0 >= 0, "0" & (System.Math.Abs(Decimal.Parse(rs("tb1_G0F333") + 0))).ToString("000000000000").ToString(), "-" & (System.Math.Abs(Decimal.Parse(rs("tb1_G0F333") + 0))).ToString("000000000000").ToString())
                    ' 4 原爆一般
                    データ &= IIf(rs("tb1_G0F334") + 0 >= 0, "0" & (System.Math.Abs(Decimal.Parse(rs("tb1_G0F334") + 0))).ToString("000000000000").ToString(), "-" & (System.Math.Abs(Decimal.Parse(rs("tb1_G0F334") + 0))).ToString("000000000000").ToString())
                    ' 5 原爆一般
                    データ &= IIf(rs("tb1_G0F335") + 0 >= 0, "0" & (System.Math.Abs(Decimal.Parse(rs("tb1_G0F335") + 0))).ToString("000000000000").ToString(), "-" & (System.Math.Abs(Decimal.Parse(rs("tb1_G0F335") + 0))).ToString("000000000000").ToString())
                    ' 6 原爆一般
                    データ &= IIf(rs("tb1_G0F336") + 0 >= 0, "0" & (System.Math.Abs(Decimal.Parse(rs("tb1_G0F336") + 0))).ToString("000000000000").ToString(), "-" & (System.Math.Abs(Decimal.Parse(rs("tb1_G0F336") + 0))).ToString("000000000000").ToString())
                    ' 7.原爆被爆者一般１疾病
                    データ &= IIf(rs("tb1_G0F337") + 0 >= 0, "0" & (System.Math.Abs(Decimal.Parse(rs("tb1_G0F337") + 0))).ToString("000000000000").ToString(), "-" & (System.Math.Abs(Decimal.Parse(rs("tb1_G0F337") + 0))).ToString("000000000000").ToString())
                    ' 8.原爆被爆者一般２疾病 
                    データ &= IIf(rs("tb1_G0F338") + 0 >= 0, "0" & (System.Math.Abs(Decimal.Parse(rs("tb1_G0F338") + 0))).ToString("000000000000").ToString(), "-" & (System.Math.Abs(Decimal.Parse(rs("tb1_G0F338") + 0))).ToString("000000000000").ToString())
                    ' 9.原爆被爆者一般
                    データ &= IIf(rs("tb1_G0F339") + 0 >= 0, "0" & (System.Math.Abs(Decimal.Parse(rs("tb1_G0F339") + 0))).ToString("000000000000").ToString(), "-" & (System.Math.Abs(Decimal.Parse(rs("tb1_G0F339") + 0))).ToString("000000000000").ToString())
                    '10.原爆被爆者一般被爆者要医療
                    データ &= IIf(rs("tb1_G0F340") + 0 >= 0, "0" & (System.Math.Abs(Decimal.Parse(rs("tb1_G0F340") + 0))).ToString("000000000000").ToString(), "-" & (System.Math.Abs(Decimal.Parse(rs("tb1_G0F340") + 0))).ToString("000000000000").ToString())
                    '11.被爆者一般
                    データ &= IIf(rs("tb1_G0F341") + 0 >= 0, "0" & (System.Math.Abs(Decimal.Parse(rs("tb1_G0F341") + 0))).ToString("000000000000").ToString(), "-" & (System.Math.Abs(Decimal.Parse(rs("tb1_G0F341") + 0))).ToString("000000000000").ToString())
                    '12.新感染症等
                    データ &= IIf(rs("tb1_G0F342") + 0 >= 0, "0" & (System.Math.Abs(Decimal.Parse(rs("tb1_G0F342") + 0))).ToString("000000000000").ToString(), "-" & (System.Math.Abs(Decimal.Parse(rs("tb1_G0F342") + 0))).ToString("000000000000").ToString())
                    '13.中国残留邦人等
                    データ &= IIf(rs("tb1_G0F343") + 0 >= 0, "0" & (System.Math.Abs(Decimal.Parse(rs("tb1_G0F343") + 0))).ToString("000000000000").ToString(), "-" & (System.Math.Abs(Decimal.Parse(rs("tb1_G0F343") + 0))).ToString("000000000000").ToString())
                    '14難病法
                    データ &= IIf(rs("tb1_G0F344") + 0 >= 0, "0" & (System.Math.Abs(Decimal.Parse(rs("tb1_G0F344") + 0))).ToString("000000000000").ToString(), "-" & (System.Math.Abs(Decimal.Parse(rs("tb1_G0F344") + 0))).ToString("000000000000").ToString())
                    '15感染症
                    データ &= IIf(rs("tb1_G0F345") + 0 >= 0, "0" & (System.Math.Abs(Decimal.Parse(rs("tb1_G0F345") + 0))).ToString("000000000000").ToString(), "-" & (System.Math.Abs(Decimal.Parse(rs("tb1_G0F345") + 0))).ToString("000000000000").ToString())

                    ' keys1 holds the four-digit year. For example, a TUKI of 2021-04-01 gives
                    ' "2021".
                    If IsDBNull(w_TUKI) Then
                        keys1(DCNT) = w_NENDO.ToString("yyyy")
                    Else
                        keys1(DCNT) = w_TUKI.ToString("yyyy")
                    End If

                    ' HCD is compared as a number here, so "000" maps to "2F1", "999" to "2F2",
                    ' "888" to "2F3" and every other value to "2F4".
                    keys2(DCNT) = IIf(rs("tb1_HCD") = 0, "2F1", IIf(rs("tb1_HCD") = 999, "2F2", IIf(rs("tb1_HCD") = 888, "2F3", "2F4")))

                    ' TCD "1" becomes "01". A non-numeric value makes Integer.Parse throw, and the
                    ' exception is rethrown with the method-name prefix.
                    keys3(DCNT) = Integer.Parse(rs("tb1_TCD")).ToString("00").ToString()
                    ' Built the same way as the record's insurer field, so the key matches the
                    ' three digits inside the record, e.g. "5" becomes "005".
                    keys4(DCNT) = Integer.Parse(w_id保険者2).ToString("000").ToString()
                    ' Holds the same form number that the record carries after the "F "
                    ' identifier.
                    keys5(DCNT) = "23"
                    ' The record is the header fields followed by fifteen amount fields, one per
                    ' column G0F331 to G0F345. Each amount field is a sign character ("0" when
                    ' zero or positive, "-" when negative) and a twelve-digit absolute value, so
                    ' -1500 becomes "-000000001500" and 2300 becomes "0000000002300". The review
                    ' month passes -3 "M" to HIdukeWA when TUKI is on or after 2002-06-01, and -2
                    ' "M" before that.
                    ary(DCNT) = データ
                Loop
            End If

        Catch ex As Exception
            ' The original exception is kept as the inner exception. Records appended for earlier
            ' rows stay in the arrays and in DCNT.
            Throw New Exception("DGFOS23 " & ex.Message, ex)
        Finally
            ' rs stays Nothing if ExecuteSql2 itself threw, so the check avoids disposing nothing.
            If rs IsNot Nothing Then rs.Dispose()

        End Try

        ' Reached only when no exception escapes, so a normal return is True, including when no
        ' rows matched.
        Return True
    End Function

    ''' <summary>
    ''' Guards values that are concatenated unquoted into SQL. Only ASCII digits pass, so signs,
    ''' decimal points, spaces inside the value and full-width digits are rejected.
    ''' </summary>
    Private Shared Function NumericLiteral(value As String, name As String) As String
        ' Nothing becomes "", and outer spaces are trimmed, so " 13 " becomes "13".
        Dim s As String = If(value, "").Trim()
        ' An empty or all-space value throws, with the parameter name from the caller.
        If s.Length = 0 Then Throw New ArgumentException("数値で指定してください。", name)
        For Each c As Char In s
            ' Compares by character code, which is why only "0" to "9" pass.
            If c < "0"c OrElse c > "9"c Then Throw New ArgumentException("数値で指定してください。", name)
        Next
        ' Returns the trimmed text unchanged, keeping any leading zeros.
        Return s
    End Function
End Class
End Namespace
