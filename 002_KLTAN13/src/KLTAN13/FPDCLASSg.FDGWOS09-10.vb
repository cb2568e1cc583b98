' Reads rows from the 入所老人 table and turns each into a fixed-width text record, appending them to
' shared arrays on the class. FDGWOS09 and FDGWOS10 build the same query and the same record,
' differing only in the type code they write ("09" or "10"). Each call adds to DCNT, ary and keys0
' to keys5 rather than resetting them, so records from several calls pile up in call order. The
' two private helpers guard the text and number values that are put into the SQL.
Namespace KLTAN13
Partial Public Class FPDCLASSg


    ''' <summary>
    ''' Filters rows by a TUKI range, by insurer codes that exist in 保険者マスタ outside 901 to 914, and
    ''' by DIV=1. It then appends one record and its sort keys per row.
    ''' </summary>
    Public Function FDGWOS09(ByVal g開始年月 As String, ByVal g終了年月 As String _
                     , ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim dr As System.Data.Odbc.OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim wkstr As String = ""

        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= " from 入所老人 as tb1 "

        ' An empty insurer number leaves HCD unrestricted. Any other value must pass
        ' FDGWOS09SqlNumber, so " 123 " becomes 123, while "12a" throws before the query runs.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then		'複数メニュー渡す
            sql &= " where " _
              & " tb1.TUKI between '" & FDGWOS09SqlText(g開始年月) & "' and '" & FDGWOS09SqlText(g終了年月) & "'" _
              & " and " _
              & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) " _
              & " and " _
              & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')" _
              & "    and " _
              & "  tb1.DIV=1"
        Else		'単一メニュー渡す
            sql &= " where " _
              & " tb1.TUKI between '" & FDGWOS09SqlText(g開始年月) & "' and '" & FDGWOS09SqlText(g終了年月) & "'" _
              & " and " _
              & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD)" _
              & "    and " _
              & "  tb1.HCD=" & FDGWOS09SqlNumber(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and " _
              & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')" _
              & "    and " _
              & "  tb1.DIV=1 "
        End If
        ' Val keeps only the leading numeric part, so "13" gives 13 and a non-numeric value gives
        ' TCD=0.
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            sql &= " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        ' Any failure below leaves through the rethrown exception, so a call that returns always
        ' returns True.
        FDGWOS09 = False
        Try
            dr = db.ExecuteSql2(sql)

            If dr.HasRows Then
                While dr.Read

                    Dim M As DateTime = dr("tb1_TUKI")
                    Dim Y As DateTime = dr("tb1_NENDO")


                    DCNT += 1 '台帳

                    ' ReDim Preserve keeps the earlier rows, and all seven arrays grow together to
                    ' stay parallel at index DCNT. keys0 is resized but not set here.
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)


                    'スタート
                    wkstr = ""

                    ' The record starts with two characters of the NENDO value and four of the
                    ' TUKI value, taken from fixed positions of GetWarekiYM's result, which
                    ' therefore must have at least nine characters.
                    wkstr &= GetWarekiYM(dr("tb1_NENDO")).Substring(5, 2)

                    wkstr &= GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4)

                    ' Codes are zero-padded, so TCD "7" gives "07" and HCD "45" gives "045". A
                    ' non-numeric value throws, and the Catch wraps it.
                    wkstr &= Integer.Parse(dr("tb1_TCD")).ToString("00")

                    wkstr &= Integer.Parse(dr("tb1_HCD")).ToString("000")

                    wkstr &= "W "

                    ' Record type code. It is the only field that differs from FDGWOS10's record,
                    ' apart from keys5.
                    wkstr &= "09"

                    wkstr &= "1"

                    ' Today's date goes into the record, so the same data produces different
                    ' output on different days.
                    wkstr &= System.DateTime.Today.ToString("yyMMdd") '作成日

                    ' Fixed-width yyyyMMdd strings compare in date order. 2002-05-01 gives
                    ' "20020501", which is less than the cutoff and takes the -2 branch, while
                    ' 2002-06-01 takes the -3 branch.
                    If M.ToString("yyyyMMdd") < "20020601" Then
                        wkstr &= GetWarekiYM(HIdukeWA(dr("tb1_TUKI"), -2, "M")).Substring(5, 4)
                    Else
                        wkstr &= GetWarekiYM(HIdukeWA(dr("tb1_TUKI"), -3, "M")).Substring(5, 4)
                    End If

                    ' The insurer master's DIV is looked up only for HCD from "001" to "887". Any
                    ' other HCD writes a single space.
                    wkstr &= If(dr("tb1_HCD") >= "001" And dr("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " and " & "HCD" & "=" & dr("tb1_HCD")), " ")		  ' 市町村コー

                    ' Blank fields with fixed widths of 13, 13 and 8 characters keep the layout
                    ' positions.
                    wkstr &= "             "  '被保険者番号

                    wkstr &= "             "  '氏名フリガナ

                    wkstr &= "        "  '生年月日

                    ' Fifteen zero-filled fields of 13 characters each follow, one per label in
                    ' the trailing comments.
                    wkstr &= "0000000000000"  '＆H51

                    wkstr &= "0000000000000"  '＆H52

                    wkstr &= "0000000000000"  '＆H53

                    wkstr &= "0000000000000"  '＆H5A

                    wkstr &= "0000000000000"  '＆H5B

                    wkstr &= "0000000000000"  '＆H5D

                    wkstr &= "0000000000000"  '＆H54

                    wkstr &= "0000000000000"  '＆H55

                    wkstr &= "0000000000000"  '＆H56

                    wkstr &= "0000000000000"  '＆H5C

                    wkstr &= "0000000000000"  '＆H5S

                    wkstr &= "0000000000000"  '＆H50

                    wkstr &= "0000000000000"  '＆H5K

                    wkstr &= "0000000000000"  '＆H62

                    wkstr &= "0000000000000"  '＆H70


                    If IsDBNull(M) Then
                        keys1(DCNT) = Y.ToString("yyyy")
                    Else
                        keys1(DCNT) = M.ToString("yyyy")
                    End If

                    ' "4W0" is chosen only for April or May rows whose TUKI year differs from the
                    ' NENDO year. NENDO in 2019 with TUKI 2020-04 gives "4W0", and TUKI 2020-06
                    ' gives "7W0".
                    If (M.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or M.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And Y.ToString("yyyyMMdd").ToString.Substring(0, 4) <> M.ToString("yyyyMMdd").ToString.Substring(0, 4) Then　　'年度内５月まで
                        keys2(DCNT) = "4W0" 'サブディレクトリーキー
                    Else
                        keys2(DCNT) = "7W0"
                    End If

                    ' keys3 to keys5 repeat the padded prefecture, insurer and type codes from the
                    ' record header for later grouping.
                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Integer.Parse(dr("tb1_HCD")).ToString("000")
                    keys5(DCNT) = "09"

                    ary(DCNT) = wkstr
                End While
            End If

        Catch ex As Exception
            ' The function name goes in front of the message and the original exception is kept as
            ' the inner exception.
            Throw New Exception(" FDGWOS09 " & ex.Message, ex)
        Finally
            ' The reader is disposed in Finally, so it is released on both success and failure.
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        FDGWOS09 = True
    End Function

    ''' <summary>
    ''' Runs the same query and builds the same records as FDGWOS09, and appends to the same shared
    ''' arrays and DCNT. Only the type code "10" differs. Any change to the filters or layout has to
    ''' be made in both functions.
    ''' </summary>
    Public Function FDGWOS10(ByVal g開始年月 As String, ByVal g終了年月 As String _
                     , ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean

        Dim dr As System.Data.Odbc.OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim wkstr As String = ""

        sql = "select "
        sql &= " tb1.NENDO as tb1_NENDO"
        sql &= ",tb1.TUKI as tb1_TUKI"
        sql &= ",tb1.TCD as tb1_TCD"
        sql &= ",tb1.HCD as tb1_HCD"
        sql &= " from 入所老人 as tb1 "

        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then		'複数メニュー渡す
            sql &= " where " _
              & " tb1.TUKI between '" & FDGWOS09SqlText(g開始年月) & "' and '" & FDGWOS09SqlText(g終了年月) & "'" _
              & " and " _
              & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) " _
              & " and " _
              & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')" _
              & "    and " _
              & "  tb1.DIV=1"
        Else		'単一メニュー渡す
            sql &= " where " _
              & " tb1.TUKI between '" & FDGWOS09SqlText(g開始年月) & "' and '" & FDGWOS09SqlText(g終了年月) & "'" _
              & " and " _
              & "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD)" _
              & "    and " _
              & "  tb1.HCD=" & FDGWOS09SqlNumber(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and " _
              & " (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')" _
              & "    and " _
              & "  tb1.DIV=1 "
        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            sql &= " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If

        FDGWOS10 = False
        Try
            dr = db.ExecuteSql2(sql)

            If dr.HasRows Then
                While dr.Read()

                    Dim M As DateTime = dr("tb1_TUKI")
                    Dim Y As DateTime = dr("tb1_NENDO")


                    DCNT += 1 '台帳

                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)


                    'スタート
                    wkstr = ""

                    wkstr &= GetWarekiYM(dr("tb1_NENDO")).Substring(5, 2)

                    wkstr &= GetWarekiYM(dr("tb1_TUKI")).Substring(5, 4)

                    wkstr &= Integer.Parse(dr("tb1_TCD")).ToString("00")

                    wkstr &= Integer.Parse(dr("tb1_HCD")).ToString("000")

                    wkstr &= "W "

                    ' Record type code that marks this record as produced by FDGWOS10.
                    wkstr &= "10"

                    wkstr &= "1"

                    wkstr &= System.DateTime.Today.ToString("yyMMdd") '作成日

                    If M.ToString("yyyyMMdd") < "20020601" Then
                        wkstr &= GetWarekiYM(HIdukeWA(dr("tb1_TUKI"), -2, "M")).Substring(5, 4)
                    Else
                        wkstr &= GetWarekiYM(HIdukeWA(dr("tb1_TUKI"), -3, "M")).Substring(5, 4)
                    End If

                    wkstr &= If(dr("tb1_HCD") >= "001" And dr("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & dr("tb1_TCD") & " and " & "HCD" & "=" & dr("tb1_HCD")), " ")		  ' 市町村コー

                    wkstr &= "             "  '被保険者番号

                    wkstr &= "             "  '氏名フリガナ

                    wkstr &= "        "  '生年月日

                    wkstr &= "0000000000000"  '＆H51

                    wkstr &= "0000000000000"  '＆H52

                    wkstr &= "0000000000000"  '＆H53

                    wkstr &= "0000000000000"  '＆H5A

                    wkstr &= "0000000000000"  '＆H5B

                    wkstr &= "0000000000000"  '＆H5D

                    wkstr &= "0000000000000"  '＆H54

                    wkstr &= "0000000000000"  '＆H55

                    wkstr &= "0000000000000"  '＆H56

                    wkstr &= "0000000000000"  '＆H5C

                    wkstr &= "0000000000000"  '＆H5S

                    wkstr &= "0000000000000"  '＆H50

                    wkstr &= "0000000000000"  '＆H5K

                    wkstr &= "0000000000000"  '＆H62

                    wkstr &= "0000000000000"  '＆H70


                    If IsDBNull(M) Then
                        keys1(DCNT) = Y.ToString("yyyy")
                    Else
                        keys1(DCNT) = M.ToString("yyyy")
                    End If

                    If (M.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or M.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And Y.ToString("yyyyMMdd").ToString.Substring(0, 4) <> M.ToString("yyyyMMdd").ToString.Substring(0, 4) Then　　'年度内５月まで
                        keys2(DCNT) = "4W0" 'サブディレクトリーキー
                    Else
                        keys2(DCNT) = "7W0"
                    End If

                    keys3(DCNT) = Integer.Parse(dr("tb1_TCD")).ToString("00")
                    keys4(DCNT) = Integer.Parse(dr("tb1_HCD")).ToString("000")
                    ' Matches the type code written into the record above.
                    keys5(DCNT) = "10"

                    ary(DCNT) = wkstr
                End While
            End If

        Catch ex As Exception
            Throw New Exception(" FDGWOS10 " & ex.Message, ex)
        Finally
            If dr IsNot Nothing Then dr.Dispose()
        End Try

        FDGWOS10 = True
    End Function

    ''' <summary>
    ''' Doubles single quotes so the value stays inside one quoted SQL literal, so "a'b" becomes
    ''' "a''b". Nothing is returned unchanged.
    ''' </summary>
    Private Shared Function FDGWOS09SqlText(ByVal value As String) As String
        If value Is Nothing Then Return value
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Trims the value and accepts only ASCII digits, returning the trimmed text for use as an
    ''' unquoted number in SQL.
    ''' </summary>
    Private Shared Function FDGWOS09SqlNumber(ByVal value As String) As String
        Dim trimmed As String = value.Trim()
        ' Empty or all-space input is rejected instead of producing "tb1.HCD=" with no value.
        If trimmed.Length = 0 Then Throw New ArgumentException("gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ")
        For Each c As Char In trimmed
            ' A sign, a decimal point or a full-width digit is outside '0' to '9' and is rejected.
            If c < "0"c OrElse c > "9"c Then Throw New ArgumentException("gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ")
        Next
        Return trimmed
    End Function

End Class
End Namespace
