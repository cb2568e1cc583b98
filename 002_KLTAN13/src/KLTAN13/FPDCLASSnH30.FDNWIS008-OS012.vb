Imports System.Data.SqlClient
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class FPDCLASSnH30
    ''' <summary>
    ''' Writes each filled row of 入所老人S to 入所老人年. It first tries an UPDATE keyed on NENDO, TCD, HCD
    ''' and DIV. It sends an INSERT with the same values only when ExecuteSql5 returns zero or less.
    ''' Rows are read from index 0, and the loop stops at the first row whose column 0 is empty, so
    ''' rows after such a gap are never written. True is returned only once the loop ends.
    ''' </summary>
    Public Function FDNWIS008() As Boolean
        FDNWIS008 = False
        Try
            Dim strSQL As String = ""
            For i = 0 To 入所老人S.GetLength(0) - 1 _
                     Step 1
                ' This emptiness check is the only end marker, so a cleared row in the middle of
                ' the array ends the run early.
                If 入所老人S(i, 0) = "" Then
                    Exit For
                End If
                ' Column 0 is converted implicitly to DateTime here, so text that is not a date
                ' throws before any SQL is sent for that row.
                Dim wNENDO As DateTime = 入所老人S(i, 0)
                ' The key parts are padded for CHKKEY, so "5" becomes "05" and "12" becomes "012".
                ' Text that is not a whole number throws here.
                Dim wTCD As String = Integer.Parse(入所老人S(i, 2)).ToString("00")
                Dim wHCD As String = Integer.Parse(入所老人S(i, 3)).ToString("000")
                Dim wDIV As String = 入所老人S(i, 4)
                strSQL = ""
                strSQL &= "UPDATE 入所老人年"
                strSQL &= "   SET "
                ' Column 0 (NENDO) and column 1 (TUKI) become SQL null when they are empty or "0".
                ' Otherwise they are quoted exactly as given.
                strSQL &= "NENDO = " & If(入所老人S(i, 0).Trim = "" Or 入所老人S(i, 0).Trim = "0", "null", "'" & 入所老人S(i, 0) & "'")
                strSQL &= ",TUKI = " & If(入所老人S(i, 1).Trim = "" Or 入所老人S(i, 1).Trim = "0", "null", "'" & 入所老人S(i, 1) & "'")
                ' Numeric columns go into the SQL unquoted, so each cell must hold numeric text.
                ' An empty cell leaves no value after the equals sign and the statement fails.
                strSQL &= ",TCD = " & 入所老人S(i, 2)
                strSQL &= ",HCD = " & 入所老人S(i, 3)
                strSQL &= ",DIV = " & 入所老人S(i, 4)
                ' For example, NENDO 2018/04/01, TCD "5", HCD "12" and DIV "1" give "2018" &
                ' "000000" & "05" & "012" & "1" = "2018000000050121". DIV is appended without
                ' padding.
                strSQL &= ",CHKKEY =  '" & wNENDO.ToString("yyyy") & "000000" & wTCD & wHCD & wDIV & "'"
                ' Array columns do not map to W fields in order; W1 comes from column 6 and W51
                ' from column 59. Any new field must be added to the SET list, the INSERT column
                ' list and the VALUES list, and the last two must keep the same order.
                strSQL &= ",W1 = " & 入所老人S(i, 6)
                strSQL &= ",W51 = " & 入所老人S(i, 59)
                strSQL &= ",W4 = " & 入所老人S(i, 9)
                strSQL &= ",W5 = " & 入所老人S(i, 10)
                strSQL &= ",W52 = " & 入所老人S(i, 60)
                strSQL &= ",W6 = " & 入所老人S(i, 11)
                strSQL &= ",W97 = " & 入所老人S(i, 12)
                strSQL &= ",W7 = " & 入所老人S(i, 13)
                strSQL &= ",W8 = " & 入所老人S(i, 14)
                strSQL &= ",W53 = " & 入所老人S(i, 61)
                strSQL &= ",W54 = " & 入所老人S(i, 62)
                strSQL &= ",W55 = " & 入所老人S(i, 63)
                strSQL &= ",W56 = " & 入所老人S(i, 64)
                strSQL &= ",W57 = " & 入所老人S(i, 65)
                strSQL &= ",W59 = " & 入所老人S(i, 66)
                strSQL &= ",W60 = " & 入所老人S(i, 67)
                strSQL &= ",W61 = " & 入所老人S(i, 68)
                strSQL &= ",W62 = " & 入所老人S(i, 69)
                strSQL &= ",W63 = " & 入所老人S(i, 70)
                strSQL &= ",W65 = " & 入所老人S(i, 71)
                strSQL &= ",W25 = " & 入所老人S(i, 31)
                strSQL &= ",W26 = " & 入所老人S(i, 32)
                strSQL &= ",W27 = " & 入所老人S(i, 33)
                strSQL &= ",W28 = " & 入所老人S(i, 34)
                strSQL &= ",W30 = " & 入所老人S(i, 37)
                strSQL &= ",W32 = " & 入所老人S(i, 39)
                strSQL &= ",W33 = " & 入所老人S(i, 40)
                strSQL &= ",W34 = " & 入所老人S(i, 41)
                strSQL &= ",W35 = " & 入所老人S(i, 42)
                strSQL &= ",W37 = " & 入所老人S(i, 45)
                ' Columns 73 to 75 are text. They are quoted with each apostrophe doubled, so a'b
                ' is sent as 'a''b'.
                strSQL &= ",W901 =  '" & Replace(入所老人S(i, 73), "'", "''") & "'"
                strSQL &= ",W902 =  '" & Replace(入所老人S(i, 74), "'", "''") & "'"
                strSQL &= ",W903 =  '" & Replace(入所老人S(i, 75), "'", "''") & "'"
                strSQL &= ",SEL = " & 入所老人S(i, 76)
                ' W900 is set to 0 on every update and insert, whatever the array holds.
                strSQL &= ",W900 = 0"
                ' The WHERE clause quotes the raw column 0 text, even where SET wrote null for an
                ' empty or "0" value.
                strSQL &= " WHERE NENDO = '" & 入所老人S(i, 0) & "'"
                strSQL &= "   AND TCD = " & 入所老人S(i, 2)
                strSQL &= "   AND HCD = " & 入所老人S(i, 3)
                strSQL &= "   AND DIV = " & 入所老人S(i, 4)
                ' A result of zero or less is taken to mean that no row matched the key, and the
                ' code falls through to the INSERT.
                If db.ExecuteSql5(strSQL, -1) <= 0 Then
                    strSQL = ""
                    strSQL &= "Insert Into 入所老人年"
                    strSQL &= "  ("
                    strSQL &= "NENDO"
                    strSQL &= ",TUKI"
                    strSQL &= ",TCD"
                    strSQL &= ",HCD"
                    strSQL &= ",DIV"
                    strSQL &= ",CHKKEY"
                    strSQL &= ",W1"
                    strSQL &= ",W51"
                    strSQL &= ",W4"
                    strSQL &= ",W5"
                    strSQL &= ",W52"
                    strSQL &= ",W6"
                    strSQL &= ",W97"
                    strSQL &= ",W7"
                    strSQL &= ",W8"
                    strSQL &= ",W53"
                    strSQL &= ",W54"
                    strSQL &= ",W55"
                    strSQL &= ",W56"
                    strSQL &= ",W57"
                    strSQL &= ",W59"
                    strSQL &= ",W60"
                    strSQL &= ",W61"
                    strSQL &= ",W62"
                    strSQL &= ",W63"
                    strSQL &= ",W65"
                    strSQL &= ",W25"
                    strSQL &= ",W26"
                    strSQL &= ",W27"
                    strSQL &= ",W28"
                    strSQL &= ",W30"
                    strSQL &= ",W32"
                    strSQL &= ",W33"
                    strSQL &= ",W34"
                    strSQL &= ",W35"
                    strSQL &= ",W37"
                    strSQL &= ",W901"
                    strSQL &= ",W902"
                    strSQL &= ",W903"
                    strSQL &= ",SEL"
                    strSQL &= ",W900"
                    strSQL &= ") Values  ("
                    strSQL &= If(入所老人S(i, 0).Trim = "" Or 入所老人S(i, 0).Trim = "0", "null", "'" & 入所老人S(i, 0) & "'")
                    strSQL &= "," & If(入所老人S(i, 1).Trim = "" Or 入所老人S(i, 1).Trim = "0", "null", "'" & 入所老人S(i, 1) & "'")
                    strSQL &= "," & 入所老人S(i, 2)
                    strSQL &= "," & 入所老人S(i, 3)
                    strSQL &= "," & 入所老人S(i, 4)
                    strSQL &= ", '" & wNENDO.ToString("yyyy") & "000000" & wTCD & wHCD & wDIV & "'"
                    strSQL &= "," & 入所老人S(i, 6)
                    strSQL &= "," & 入所老人S(i, 59)
                    strSQL &= "," & 入所老人S(i, 9)
                    strSQL &= "," & 入所老人S(i, 10)
                    strSQL &= "," & 入所老人S(i, 60)
                    strSQL &= "," & 入所老人S(i, 11)
                    strSQL &= "," & 入所老人S(i, 12)
                    strSQL &= "," & 入所老人S(i, 13)
                    strSQL &= "," & 入所老人S(i, 14)
                    strSQL &= "," & 入所老人S(i, 61)
                    strSQL &= "," & 入所老人S(i, 62)
                    strSQL &= "," & 入所老人S(i, 63)
                    strSQL &= "," & 入所老人S(i, 64)
                    strSQL &= "," & 入所老人S(i, 65)
                    strSQL &= "," & 入所老人S(i, 66)
                    strSQL &= "," & 入所老人S(i, 67)
                    strSQL &= "," & 入所老人S(i, 68)
                    strSQL &= "," & 入所老人S(i, 69)
                    strSQL &= "," & 入所老人S(i, 70)
                    strSQL &= "," & 入所老人S(i, 71)
                    strSQL &= "," & 入所老人S(i, 31)
                    strSQL &= "," & 入所老人S(i, 32)
                    strSQL &= "," & 入所老人S(i, 33)
                    strSQL &= "," & 入所老人S(i, 34)
                    strSQL &= "," & 入所老人S(i, 37)
                    strSQL &= "," & 入所老人S(i, 39)
                    strSQL &= "," & 入所老人S(i, 40)
                    strSQL &= "," & 入所老人S(i, 41)
                    strSQL &= "," & 入所老人S(i, 42)
                    strSQL &= "," & 入所老人S(i, 45)
                    strSQL &= ", '" & Replace(入所老人S(i, 73), "'", "''") & "'"
                    strSQL &= ", '" & Replace(入所老人S(i, 74), "'", "''") & "'"
                    strSQL &= ", '" & Replace(入所老人S(i, 75), "'", "''") & "'"
                    strSQL &= "," & 入所老人S(i, 76)
                    strSQL &= ",0"
                    strSQL &= ")"
                    ' The result of the INSERT is not checked. A problem only shows if the call
                    ' throws.
                    db.ExecuteSql5(strSQL, -1)
                End If
            Next
        Catch ex As Exception
            ' The inner exception is kept. No transaction is opened here, so rows written before
            ' the failure stay written.
            Throw New Exception("FDNWIS008 " & ex.Message, ex)
        End Try
        FDNWIS008 = True
        Exit Function
    End Function
    ''' <summary>
    ''' Reads rows of 入所老人年 between the two year bounds. For each row it appends one fixed-width
    ''' record of kind "01" and its sort keys to the shared arrays, and raises DCNT by one.
    ''' </summary>
    Public Function FDNWOS012(ByVal g開始年度 As String _
                            , ByVal g終了年度 As String _
                            , ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String _
                            , ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String _
                              ) As Boolean
        Dim rs As System.Data.Odbc.OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim wrec As String = ""
        strSQL = "select "
        strSQL &= " tb1.NENDO as tb1_NENDO" _
               & ",tb1.TCD as tb1_TCD" _
               & ",tb1.HCD as tb1_HCD" _
               & ",tb1.W1 as tb1_W1" _
               & ",tb1.W4 as tb1_W4" _
               & ",tb1.W5 as tb1_W5" _
               & ",tb1.W6 as tb1_W6" _
               & ",tb1.W7 as tb1_W7" _
               & ",tb1.W8 as tb1_W8"
        strSQL &= " from 入所老人年 as tb1 "
        ' Apostrophes in the year bounds are doubled because the bounds are quoted. A Nothing
        ' bound is left as it is.
        If g開始年度 IsNot Nothing Then g開始年度 = g開始年度.Replace("'", "''")
        If g終了年度 IsNot Nothing Then g終了年度 = g終了年度.Replace("'", "''")
        ' An empty insurer number selects every insurer. Both branches require HCD to exist in
        ' 保険者マスタ and leave out codes 901 to 914.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSQL &= " WHERE tb1.NENDO BETWEEN '" & g開始年度 & "' AND '" & g終了年度 & "' AND EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD=tb1.HCD) AND (tb1.HCD<>901 AND tb1.HCD<>902 AND tb1.HCD<>903 AND tb1.HCD<>904 AND tb1.HCD<>905 AND tb1.HCD<>906 AND tb1.HCD<>907 AND tb1.HCD<>908 AND tb1.HCD<>909 AND tb1.HCD<>910 AND tb1.HCD<>911 AND tb1.HCD<>912 AND tb1.HCD<>913 AND tb1.HCD<>914)"
        Else
            ' The insurer number is appended unquoted and unchanged, so it must be numeric text.
            strSQL &= " WHERE tb1.NENDO BETWEEN '" & g開始年度 & "' AND '" & g終了年度 & "' AND EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD=tb1.HCD) AND tb1.HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " AND (tb1.HCD<>901 AND tb1.HCD<>902 AND tb1.HCD<>903 AND tb1.HCD<>904 AND tb1.HCD<>905 AND tb1.HCD<>906 AND tb1.HCD<>907 AND tb1.HCD<>908 AND tb1.HCD<>909 AND tb1.HCD<>910 AND tb1.HCD<>911 AND tb1.HCD<>912 AND tb1.HCD<>913 AND tb1.HCD<>914) "
        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            ' Val reads the leading number. "13" gives 13, and text with no leading digits gives
            ' 0, which then matches only TCD 0.
            strSQL &= " AND tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If
        FDNWOS012 = False
        Try
            rs = db.ExecuteSql2(strSQL, -1)
            ' When no rows match, the arrays and DCNT are left untouched and the method still
            ' returns True.
            If rs.HasRows Then
                While rs.Read()
                    ' CDate throws for a null NENDO, and the outer handler wraps that error.
                    Dim wNENDO As DateTime = CDate(rs("tb1_NENDO"))
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    wrec = ""
                    ' NENDO is parsed again from its text and passed to GetWarekiYM as a string.
                    ' Characters 5 and 6 of the result become the first field of the record.
                    wrec &= GetWarekiYM(CStr(DateTime.Parse(CStr(rs("tb1_NENDO"))))).Substring(5, 2)
                    wrec &= "0000"
                    wrec &= Integer.Parse(rs("tb1_TCD")).ToString("00")
                    wrec &= Integer.Parse(rs("tb1_HCD")).ToString("000")
                    wrec &= "W "
                    ' Record kind "01" is repeated in keys5, so the two must be changed together.
                    wrec &= "01"
                    wrec &= "2"
                    wrec &= Date.Today.ToString("yyMMdd")
                    wrec &= "0000"
                    ' The range test compares HCD with the strings "001" and "887". Only codes
                    ' inside that range look up DIV in 保険者マスタ; the rest get one space.
                    wrec &= If(rs("tb1_HCD") >= "001" And rs("tb1_HCD") <= "887",
                               Refer("保険者マスタ", "DIV", "TCD=" & rs("tb1_TCD") & " AND " & "HCD" & "=" & rs("tb1_HCD")), " ")
                    wrec &= "             "
                    wrec &= "             "
                    wrec &= "        "
                    ' W1 fills amount slot 1, and the two zero fields after it fill slots 2 and 3.
                    ' A value of -45 is written as "-000000000045" and 0 as "0000000000000".
                    wrec &= If(rs("tb1_W1") >= 0,
                               "0" & Math.Abs(Decimal.Parse(rs("tb1_W1"))).ToString("000000000000"),
                               "-" & Math.Abs(Decimal.Parse(rs("tb1_W1"))).ToString("000000000000"))
                    wrec &= "0000000000000"
                    wrec &= "0000000000000"
                    ' W4 to W8 fill amount slots 4 to 8 in order.
                    wrec &= If(rs("tb1_W4") >= 0,
                               "0" & Math.Abs(Decimal.Parse(rs("tb1_W4"))).ToString("000000000000"),
                               "-" & Math.Abs(Decimal.Parse(rs("tb1_W4"))).ToString("000000000000"))
                    wrec &= If(rs("tb1_W5") >= 0,
                               "0" & Math.Abs(Decimal.Parse(rs("tb1_W5"))).ToString("000000000000"),
                               "-" & Math.Abs(Decimal.Parse(rs("tb1_W5"))).ToString("000000000000"))
                    wrec &= If(rs("tb1_W6") >= 0,
                               "0" & Math.Abs(Decimal.Parse(rs("tb1_W6"))).ToString("000000000000"),
                               "-" & Math.Abs(Decimal.Parse(rs("tb1_W6"))).ToString("000000000000"))
                    wrec &= If(rs("tb1_W7") >= 0,
                               "0" & Math.Abs(Decimal.Parse(rs("tb1_W7"))).ToString("000000000000"),
                               "-" & Math.Abs(Decimal.Parse(rs("tb1_W7"))).ToString("000000000000"))
                    wrec &= If(rs("tb1_W8") >= 0,
                               "0" & Math.Abs(Decimal.Parse(rs("tb1_W8"))).ToString("000000000000"),
                               "-" & Math.Abs(Decimal.Parse(rs("tb1_W8"))).ToString("000000000000"))
                    ' Seven zero fields fill slots 9 to 15, so every record has 15 amount slots of
                    ' 13 characters each.
                    wrec &= "0000000000000"
                    wrec &= "0000000000000"
                    wrec &= "0000000000000"
                    wrec &= "0000000000000"
                    wrec &= "0000000000000"
                    wrec &= "0000000000000"
                    wrec &= "0000000000000"
                    ' keys1 holds the four-digit calendar year, while the record itself starts
                    ' with the era year from GetWarekiYM.
                    keys1(DCNT) = wNENDO.ToString("yyyy")
                    keys2(DCNT) = "5W0"
                    keys3(DCNT) = Integer.Parse(rs("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Integer.Parse(rs("tb1_HCD")).ToString("000")
                    keys5(DCNT) = "01"
                    ary(DCNT) = wrec
                End While
            End If
        Catch ex As Exception
            Throw New Exception("FDNWOS012 " & ex.Message, ex)
        Finally
            If rs IsNot Nothing Then
                ' The reader is disposed whether the loop ends normally or throws.
                rs.Dispose()
            End If
        End Try
        ' Reached only without an exception, so False is never returned to a caller.
        FDNWOS012 = True
        Exit Function
    End Function
End Class
End Namespace
