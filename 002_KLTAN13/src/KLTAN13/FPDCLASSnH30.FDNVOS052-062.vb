' Builds fixed-width text records from the 別表V年 table and appends them, with their sort keys, to
' arrays shared across the partial class. Each function composes one SELECT that keeps rows in a
' NENDO range whose HCD exists in 保険者マスタ and is not 901 through 914, optionally narrowed to one
' HCD and one TCD, then reads the rows in order. For each row it raises the shared counter DCNT,
' grows ary and keys0 through keys5 to that index, and stores the record in ary with keys1 to
' keys5 beside it. FDNVOS052 writes the five V_61A to V_65A amounts followed by ten zero fields,
' while FDNVOS062 writes fifteen zero fields, so both records carry fifteen 13-character amount
' fields after the same header. DCNT is not reset here, so calling both functions appends their
' rows one after another.
Imports System.Math

Namespace KLTAN13
Partial Public Class FPDCLASSnH30

    ''' <summary>
    ''' Returns True once every matching row is appended; any error while querying or building a
    ''' record is rethrown, and rows appended before the failure stay in the shared arrays.
    ''' </summary>
    Public Function FDNVOS052(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim ex As Exception
        Dim dr As System.Data.Odbc.OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim v As String = ""
        Dim 年度 As Date

        '集計データの取得
        SQL = "select "
        SQL &= " tb1.NENDO as tb1_NENDO"
        SQL &= ",tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"
        SQL &= ",tb1.区分 as tb1_区分"

        SQL &= ",tb1.V_61A as tb1_V_61A"
        SQL &= ",tb1.V_62A as tb1_V_62A"
        SQL &= ",tb1.V_63A as tb1_V_63A"
        SQL &= ",tb1.V_64A as tb1_V_64A"
        SQL &= ",tb1.V_65A as tb1_V_65A"

        SQL &= " from 別表V年 as tb1 "

        ' An empty insurer number selects all insurers; otherwise Val turns it into a number, so
        ' "012" becomes 12 and matches an HCD of 12. Doubling quotes keeps a quote inside a year
        ' string from ending the SQL literal.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL &= " WHERE tb1.NENDO BETWEEN '" & Replace(g開始年度, "'", "''") & "' AND '" & Replace(g終了年度, "'", "''") & "' AND EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD=tb1.HCD) AND (tb1.HCD<>901 AND tb1.HCD<>902 AND tb1.HCD<>903 AND tb1.HCD<>904 AND tb1.HCD<>905 AND tb1.HCD<>906 AND tb1.HCD<>907 AND tb1.HCD<>908 AND tb1.HCD<>909 AND tb1.HCD<>910 AND tb1.HCD<>911 AND tb1.HCD<>912 AND tb1.HCD<>913 AND tb1.HCD<>914)"
        Else
            '保険者単一処理 "
            SQL &= " WHERE tb1.NENDO BETWEEN '" & Replace(g開始年度, "'", "''") & "' AND '" & Replace(g終了年度, "'", "''") & "' AND EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD=tb1.HCD) AND tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " AND (tb1.HCD<>901 AND tb1.HCD<>902 AND tb1.HCD<>903 AND tb1.HCD<>904 AND tb1.HCD<>905 AND tb1.HCD<>906 AND tb1.HCD<>907 AND tb1.HCD<>908 AND tb1.HCD<>909 AND tb1.HCD<>910 AND tb1.HCD<>911 AND tb1.HCD<>912 AND tb1.HCD<>913 AND tb1.HCD<>914) "
        End If
        ' The prefecture filter follows either WHERE clause, so it always joins the other
        ' conditions with AND.
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            SQL &= " AND tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        Try
            dr = db.ExecuteSql2(SQL, -1)
            ' With no matching rows nothing is appended and DCNT keeps its value.
            If dr.HasRows Then
                Do While dr.Read()
                    年度 = dr("tb1_NENDO")
                    ' DCNT is raised before resizing, so the first row lands at index 1; ReDim
                    ' Preserve keeps rows stored by earlier calls. keys0 is resized but not
                    ' assigned here.
                    DCNT += 1
                    'データ開始
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    'データ開始
                    v = ""
                    ' The header begins with the two characters at position 5 of GetWarekiYM's
                    ' result for the NENDO date.
                    v &= GetWarekiYM(Date.Parse(dr("tb1_NENDO"))).Substring(5, 2)
                    v &= "0000"       '組織番号
                    v &= Integer.Parse(dr("tb1_TCD")).ToString("00")
                    v &= Integer.Parse(dr("tb1_HCD")).ToString("000")
                    ' 区分 values 2 to 5 map to V2 through V5; any other value writes V and a space,
                    ' keeping the field two characters wide.
                    v &= If(dr("tb1_区分") = 2, "V2", If(dr("tb1_区分") = 3, "V3", If(dr("tb1_区分") = 4, "V4", If(dr("tb1_区分") = 5, "V5", "V "))))
                    v &= "05"         '第３６号の３文書番号
                    v &= "2"          '上書区分
                    v &= DateTime.Today.ToString("yyMMdd") '処理年月日
                    v &= "0000"       '履歴区分
                    'コメント情報欄
                    v &= If(dr("tb1_HCD") >= "001" And dr("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " AND " & "HCD" & "=" & dr("tb1_HCD")), " ")
                    v &= "             "       '保険者電話番号
                    v &= "             "       '保険者指定番号
                    v &= "        "       '保険者整理番号
                    ' Each amount field is 13 characters: a sign character, 0 for zero or positive
                    ' and - for negative, then the absolute value padded to 12 digits, so -1234
                    ' becomes -000000001234. The format rounds fractions, and a value over twelve
                    ' digits widens the field instead of being cut.
                    v &= If(dr("tb1_V_61A") >= 0, "0", "-") & Abs(Decimal.Parse(dr("tb1_V_61A"))).ToString("000000000000")     '加入者数（健保のみ）
                    v &= If(dr("tb1_V_62A") >= 0, "0", "-") & Abs(Decimal.Parse(dr("tb1_V_62A"))).ToString("000000000000")     '収入額
                    v &= If(dr("tb1_V_63A") >= 0, "0", "-") & Abs(Decimal.Parse(dr("tb1_V_63A"))).ToString("000000000000")     '日雇分
                    v &= If(dr("tb1_V_64A") >= 0, "0", "-") & Abs(Decimal.Parse(dr("tb1_V_64A"))).ToString("000000000000")     'その他
                    v &= If(dr("tb1_V_65A") >= 0, "0", "-") & Abs(Decimal.Parse(dr("tb1_V_65A"))).ToString("000000000000")
                    ' Ten zero fields fill the amount area to the same fifteen fields that
                    ' FDNVOS062 writes.
                    v &= "0000000000000"
                    v &= "0000000000000"
                    v &= "0000000000000"
                    v &= "0000000000000"
                    v &= "0000000000000"
                    v &= "0000000000000"
                    v &= "0000000000000"
                    v &= "0000000000000"
                    v &= "0000000000000"
                    v &= "0000000000000"

                    ' Keys share the record's index, so ary and keys1 to keys5 stay aligned row
                    ' for row; keys1 holds the four-digit year and keys5 repeats the document
                    ' number written into the record.
                    keys1(DCNT) = 年度.ToString("yyyy")
                    ' keys2 follows the record's 区分 mapping with a 3 prefix, using 3V0 where the
                    ' record has V and a space.
                    keys2(DCNT) = If(dr("tb1_区分") = 2, "3V2", If(dr("tb1_区分") = 3, "3V3", If(dr("tb1_区分") = 4, "3V4", If(dr("tb1_区分") = 5, "3V5", "3V0"))))
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Integer.Parse(dr("tb1_HCD")).ToString("000")
                    keys5(DCNT) = "05"
                    ary(DCNT) = v

                Loop
            End If

        Catch ex
            ' The message is prefixed with the function name, and the original exception is kept
            ' as the inner exception.
            Throw New Exception("FDNVOS052 " & ex.Message, ex)
        Finally
            ' The reader is disposed whether the loop finished or threw.
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        FDNVOS052 = True
    End Function

    ''' <summary>
    ''' Uses the same filters and header layout as FDNVOS052 but reads only the key columns and
    ''' writes 06 as the document number.
    ''' </summary>
    Public Function FDNVOS062(ByVal g開始年度 As String, ByVal g終了年度 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        Dim ex As Exception
        Dim dr As System.Data.Odbc.OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim v As String = ""
        Dim 年度 As Date

        '集計データの取得
        SQL = "select "
        SQL &= " tb1.NENDO as tb1_NENDO"
        SQL &= ",tb1.TCD as tb1_TCD"
        SQL &= ",tb1.HCD as tb1_HCD"
        SQL &= ",tb1.区分 as tb1_区分"

        SQL &= " from 別表V年 as tb1 "

        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            SQL &= " WHERE tb1.NENDO BETWEEN '" & Replace(g開始年度, "'", "''") & "' AND '" & Replace(g終了年度, "'", "''") & "' AND EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD=tb1.HCD) AND (tb1.HCD<>901 AND tb1.HCD<>902 AND tb1.HCD<>903 AND tb1.HCD<>904 AND tb1.HCD<>905 AND tb1.HCD<>906 AND tb1.HCD<>907 AND tb1.HCD<>908 AND tb1.HCD<>909 AND tb1.HCD<>910 AND tb1.HCD<>911 AND tb1.HCD<>912 AND tb1.HCD<>913 AND tb1.HCD<>914)"
        Else
            '保険者単一処理 "
            SQL &= " WHERE tb1.NENDO BETWEEN '" & Replace(g開始年度, "'", "''") & "' AND '" & Replace(g終了年度, "'", "''") & "' AND EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD=tb1.HCD) AND tb1.HCD=" & Val(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " AND (tb1.HCD<>901 AND tb1.HCD<>902 AND tb1.HCD<>903 AND tb1.HCD<>904 AND tb1.HCD<>905 AND tb1.HCD<>906 AND tb1.HCD<>907 AND tb1.HCD<>908 AND tb1.HCD<>909 AND tb1.HCD<>910 AND tb1.HCD<>911 AND tb1.HCD<>912 AND tb1.HCD<>913 AND tb1.HCD<>914) "
        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            SQL &= " AND tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        Try
            dr = db.ExecuteSql2(SQL, -1)
            If dr.HasRows Then
                Do While dr.Read()
                    年度 = dr("tb1_NENDO")
                    DCNT += 1
                    'データ開始
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)

                    'データ開始
                    v = ""
                    v &= GetWarekiYM(Date.Parse(dr("tb1_NENDO"))).Substring(5, 2)
                    v &= "0000"       '組織番号
                    v &= Integer.Parse(dr("tb1_TCD")).ToString("00")
                    v &= Integer.Parse(dr("tb1_HCD")).ToString("000")
                    v &= If(dr("tb1_区分") = 2, "V2", If(dr("tb1_区分") = 3, "V3", If(dr("tb1_区分") = 4, "V4", If(dr("tb1_区分") = 5, "V5", "V "))))
                    v &= "06"         '第３６号の３文書番号
                    v &= "2"          '上書区分
                    v &= DateTime.Today.ToString("yyMMdd") '処理年月日
                    v &= "0000"       '履歴区分
                    'コメント情報欄
                    v &= If(dr("tb1_HCD") >= "001" And dr("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " AND " & "HCD" & "=" & dr("tb1_HCD")), " ")
                    v &= "             "       '保険者電話番号
                    v &= "             "       '保険者指定番号
                    v &= "        "       '保険者整理番号

                    ' All fifteen amount fields are fixed zeros, 13 characters each, so the amount
                    ' area matches FDNVOS052's records.
                    v &= "0000000000000"     '29雇者負担分
                    v &= "0000000000000"     '30雇者負担分
                    v &= "0000000000000"     '31雇者負担分
                    v &= "0000000000000"     '32雇者負担分
                    v &= "0000000000000"     '33雇者負担分
                    v &= "0000000000000"     '34雇者負担分
                    v &= "0000000000000"     '35雇者負担分
                    v &= "0000000000000"     '36雇者負担分
                    v &= "0000000000000"     '37雇者負担分
                    v &= "0000000000000"     '38雇者負担分
                    v &= "0000000000000"     '39雇者負担分
                    v &= "0000000000000"     '40雇者負担分
                    v &= "0000000000000"     '41雇者負担分
                    v &= "0000000000000"     '42雇者負担分
                    v &= "0000000000000"     '43雇者負担分
                    ' Keys are stored at DCNT alongside ary; keys5 holds 06, which sets these rows
                    ' apart from FDNVOS052's 05 rows.
                    keys1(DCNT) = 年度.ToString("yyyy")
                    keys2(DCNT) = If(dr("tb1_区分") = 2, "3V2", If(dr("tb1_区分") = 3, "3V3", If(dr("tb1_区分") = 4, "3V4", If(dr("tb1_区分") = 5, "3V5", "3V0"))))
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Integer.Parse(dr("tb1_HCD")).ToString("000")
                    keys5(DCNT) = "06"
                    ary(DCNT) = v

                Loop
            End If

        Catch ex
            ' Wrapped with the function name and the original as the inner exception; the Finally
            ' block still disposes the reader.
            Throw New Exception("FDNVOS062 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then dr.Dispose()
        End Try
        FDNVOS062 = True
    End Function

End Class
End Namespace
