' Builds fixed-width text records for two forms from rows of table 別表V, one record per row, and
' appends each record with its sort keys to the class-level arrays ary and keys0 to keys5, using
' the counter DCNT that the rest of the partial class shares. Both builders run the same query
' filters and write the same record layout. FDGVOS052 fills the first five numeric fields from
' V_61A to V_65A, while FDGVOS062 writes zero in all fifteen. Each call grows DCNT and the arrays
' further, so the output of successive calls accumulates. HcdNumericLiteral checks the insurer
' number before it is placed unquoted in the SQL.
Namespace KLTAN13
Partial Public Class FPDCLASSg
    ''g-------------------------------------------------------------------------------------
    'グロｰバル変数
    '保険者番号を数値リテラルとして返す
    Private Shared Function HcdNumericLiteral(ByVal value As String) As String
        ' The pattern \A[0-9]+\z needs at least one ASCII digit and nothing else, with no trailing
        ' newline. For example "123" passes, while "12 ", "" and Nothing throw.
        If value Is Nothing OrElse Not System.Text.RegularExpressions.Regex.IsMatch(value, "\A[0-9]+\z") Then
            Throw New ArgumentException("保険者番号は数字で指定してください。", "gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ")
        End If
        ' The value is returned unchanged, so leading zeros stay and "012" goes into the SQL as
        ' the bare number 012.
        Return value
    End Function
    '別表V (様式52)
    Function FDGVOS052(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' Reads the 別表V rows in the month range and turns each row into one record for form code
        ' "05" with five signed amounts. It returns True once every row has been added.
        Dim reader As System.Data.Odbc.OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim str As String = ""
        ''//-------------------------------------------------------------------------------------------
        ''//-------------------------------------------------------------------------------------------
        'SQL文の編集
        strSQL = "select "
        strSQL = strSQL & " tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.区分 as tb1_区分"
        strSQL = strSQL & ",tb1.V_61A as tb1_V_61A"
        strSQL = strSQL & ",tb1.V_62A as tb1_V_62A"
        strSQL = strSQL & ",tb1.V_63A as tb1_V_63A"
        strSQL = strSQL & ",tb1.V_64A as tb1_V_64A"
        strSQL = strSQL & ",tb1.V_65A as tb1_V_65A"
        strSQL = strSQL & " from 別表V as tb1 "
        ' In VB, a Nothing string also equals "", so a missing insurer number takes this branch
        ' and selects all insurers.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            ' Doubling each single quote keeps the month text inside its SQL literal. Only
            ' insurers present in 保険者マスタ are kept, and HCD values 901 to 914 are always excluded.
            strSQL = strSQL & " where " & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' and " & _
          "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) " & _
          " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            strSQL = strSQL & " where " & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' and " & _
          "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) " & _
          "  " & " and   tb1.HCD=" & HcdNumericLiteral(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        ' Val reads only the leading number, so "13" filters TCD=13 and "abc" filters TCD=0.
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            strSQL = strSQL & " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If
        FDGVOS052 = False
        Try
            ' The reader is disposed in Finally whether the loop completes or throws.
            reader = CType(db.ExecuteSql2(strSQL), System.Data.Odbc.OdbcDataReader)
            If reader.HasRows Then
                While reader.Read()
                    ''//-------------------------------------------------------------------------------------------
                    '日付型にキャスト
                    Dim 年月 As Date = CType(reader("tb1_TUKI"), Date)
                    '日付型にキャスト
                    Dim 年度 As Date = CType(reader("tb1_NENDO"), Date)
                    ' DCNT is raised before the arrays are resized, so index DCNT is the new empty
                    ' slot for this row. ary and keys0 to keys5 must all grow together so they
                    ' stay parallel. keys0 is resized here but not filled.
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    ''//-------------------------------------------------------------------------------------------
                    ''//-------------------------------------------------------------------------------------------
                    str = ""
                    ' Characters are taken from position 5 of each GetWarekiYM result, so that
                    ' text must be at least 7 and 9 characters long. Otherwise Substring throws,
                    ' and the error is wrapped below.
                    str = str & GetWarekiYM(CType(reader("tb1_NENDO"), String)).Substring(5, 2)
                    str = str & GetWarekiYM(CType(reader("tb1_TUKI"), String)).Substring(5, 4)
                    ' TCD and HCD are zero-padded to fixed widths, for example "7" becomes "07"
                    ' and "12" becomes "012".
                    str = str & int32.Parse(CType(reader("tb1_TCD"), String)).ToString("00")
                    str = str & int32.Parse(CType(reader("tb1_HCD"), String)).ToString("000")
                    ' Kubun values 2 to 5 become V2 to V5, and any other value becomes "V " so the
                    ' field stays two characters wide.
                    str = str & If(reader("tb1_区分") = 2, "V2", If(reader("tb1_区分") = 3, "V3", If(reader("tb1_区分") = 4, "V4", If(reader("tb1_区分") = 5, "V5", "V "))))
                    ' The form code here is the same value stored in keys5 below.
                    str = str & "05"
                    str = str & "1"
                    str = str & Date.Today.ToString("yyMMdd")
                    ' Comparing fixed-width yyyyMMdd strings gives date order. A TUKI of
                    ' 2002-05-01 gives "20020501", which sorts before "20020601", so it takes the
                    ' -2 month offset. June 2002 and later take -3.
                    str = str & If(年月.ToString("yyyyMMdd") < "20020601", GetWarekiYM(HIdukeWA(CType(reader("tb1_TUKI"), String), -2, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(CType(reader("tb1_TUKI"), String), -3, "M")).Substring(5, 4))
                    ' HCD is compared as text, so only codes from "001" to "887" look up DIV in
                    ' 保険者マスタ. Other codes write a single space.
                    str = str & If(reader("tb1_HCD") >= "001" And reader("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & reader("tb1_TCD") & " and " & "HCD" & "=" & reader("tb1_HCD")), " ")
                    ' These three pads add 34 spaces in total.
                    str = str & "             "
                    str = str & "             "
                    str = str & "        "
                    ' Each amount is 13 characters: a sign of "0" or "-", then the absolute value
                    ' in 12 digits. For example -1234 becomes "-000000001234".
                    str = str & If(reader("tb1_V_61A") >= 0, "0", "-") & Math.Abs(Decimal.Parse(reader("tb1_V_61A"))).ToString("000000000000")
                    str = str & If(reader("tb1_V_62A") >= 0, "0", "-") & Math.Abs(Decimal.Parse(reader("tb1_V_62A"))).ToString("000000000000")
                    str = str & If(reader("tb1_V_63A") >= 0, "0", "-") & Math.Abs(Decimal.Parse(reader("tb1_V_63A"))).ToString("000000000000")
                    str = str & If(reader("tb1_V_64A") >= 0, "0", "-") & Math.Abs(Decimal.Parse(reader("tb1_V_64A"))).ToString("000000000000")
                    str = str & If(reader("tb1_V_65A") >= 0, "0", "-") & Math.Abs(Decimal.Parse(reader("tb1_V_65A"))).ToString("000000000000")
                    ' Ten zero fields of the same 13-character width fill out the record after the
                    ' five amounts.
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    ''//-------------------------------------------------------------------------------------------
                    ''//-------------------------------------------------------------------------------------------
                    If IsDBNull(年月) Then
                        keys1(DCNT) = 年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = 年月.ToString("yyyy")
                    End If
                    ' When TUKI falls in April or May and its year differs from NENDO's year, the
                    ' key gets prefix 3, otherwise prefix 5. For example NENDO 2019 with TUKI
                    ' 2020-04 and kubun 2 gives "3V2". Kubun values outside 2 to 5 give a trailing
                    ' 0.
                    If (年月.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or 年月.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And 年度.ToString("yyyyMMdd").ToString.Substring(0, 4) <> 年月.ToString("yyyyMMdd").ToString.Substring(0, 4) Then
                        keys2(DCNT) = IIf(reader("tb1_区分") = 2, "3V2", If(reader("tb1_区分") = 3, "3V3", If(reader("tb1_区分") = 4, "3V4", If(reader("tb1_区分") = 5, "3V5", "3V0"))))
                    Else
                        keys2(DCNT) = IIf(reader("tb1_区分") = 2, "5V2", If(reader("tb1_区分") = 3, "5V3", If(reader("tb1_区分") = 4, "5V4", If(reader("tb1_区分") = 5, "5V5", "5V0"))))
                    End If
                    ' keys3 and keys4 use the same padded TCD and HCD as the record, so sorting on
                    ' the keys matches the record text.
                    keys3(DCNT) = int32.Parse(CType(reader("tb1_TCD"), String)).ToString("00")
                    keys4(DCNT) = int32.Parse(CType(reader("tb1_HCD"), String)).ToString("000")
                    keys5(DCNT) = "05"
                    ''//-------------------------------------------------------------------------------------------
                    ary(DCNT) = str
                End While
            Else
            End If
        Catch ex As Exception
            ' Any failure, including a cast of a null TUKI or NENDO, is rethrown with the method
            ' name in front. The original is kept as the inner exception.
            Throw New Exception(" FDGVOS052 " & ex.Message, ex)
        Finally
            ''//-------------------------------------------------------------------------------------------
            If reader IsNot Nothing Then reader.Dispose()
        End Try
        ' This is reached even when no rows match. Failures leave through the rethrow, so a
        ' returned True means every row was appended.
        FDGVOS052 = True
        Exit Function
    End Function
    '別表V (様式6W)
    Function FDGVOS062(ByVal g開始年月 As String, ByVal g終了年月 As String, ByVal gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As String, ByVal gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As String) As Boolean
        ' Runs the same query and builds the same layout as FDGVOS052, but with form code "06" and
        ' without the amount columns. Every numeric field is written as zeros.
        Dim reader As System.Data.Odbc.OdbcDataReader = Nothing
        Dim strSQL As String = ""
        Dim str As String = ""
        ''//-------------------------------------------------------------------------------------------
        ''//-------------------------------------------------------------------------------------------
        'SQL文の編集
        strSQL = "select "
        strSQL = strSQL & " tb1.NENDO as tb1_NENDO"
        strSQL = strSQL & ",tb1.TUKI as tb1_TUKI"
        strSQL = strSQL & ",tb1.TCD as tb1_TCD"
        strSQL = strSQL & ",tb1.HCD as tb1_HCD"
        strSQL = strSQL & ",tb1.区分 as tb1_区分"
        strSQL = strSQL & " from 別表V as tb1 "
        ' The filters match FDGVOS052 exactly, so for the same arguments both methods select the
        ' same rows.
        If gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ = "" Then
            strSQL = strSQL & " where " & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' and " & _
          "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) " & _
          " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914')"
        Else
            strSQL = strSQL & " where " & " tb1.TUKI between '" & Replace(g開始年月, "'", "''") & "' and '" & Replace(g終了年月, "'", "''") & "' and " & _
          "  EXISTS(SELECT HCD FROM 保険者マスタ WHERE HCD =  tb1.HCD) " & _
          "  " & " and   tb1.HCD=" & HcdNumericLiteral(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ) & " and  (tb1.HCD<>'901' and tb1.HCD<>'902' and tb1.HCD<>'903' and tb1.HCD<>'904' and tb1.HCD<>'905' and tb1.HCD<>'906' and tb1.HCD<>'907' and tb1.HCD<>'908' and tb1.HCD<>'909' and tb1.HCD<>'910' and tb1.HCD<>'911' and tb1.HCD<>'912' and tb1.HCD<>'913' and tb1.HCD<>'914') "
        End If
        If gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ <> "" Then
            strSQL = strSQL & " and tb1.TCD=" & Val(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ)
        End If
        FDGVOS062 = False
        Try
            ' Its output goes into the same ary and keys arrays after whatever earlier calls left
            ' there.
            reader = CType(db.ExecuteSql2(strSQL), System.Data.Odbc.OdbcDataReader)
            If reader.HasRows Then
                While reader.Read()
                    ''//-------------------------------------------------------------------------------------------
                    '日付型にキャスト
                    Dim 年月 As Date = CType(reader("tb1_TUKI"), Date)
                    '日付型にキャスト
                    Dim 年度 As Date = CType(reader("tb1_NENDO"), Date)
                    DCNT = DCNT + 1
                    ReDim Preserve ary(DCNT)
                    ReDim Preserve keys0(DCNT)
                    ReDim Preserve keys1(DCNT)
                    ReDim Preserve keys2(DCNT)
                    ReDim Preserve keys3(DCNT)
                    ReDim Preserve keys4(DCNT)
                    ReDim Preserve keys5(DCNT)
                    ''//-------------------------------------------------------------------------------------------
                    ''//-------------------------------------------------------------------------------------------
                    str = ""
                    ' The header fields, padding and lookup follow the same rules and widths as in
                    ' FDGVOS052.
                    str = str & GetWarekiYM(CType(reader("tb1_NENDO"), String)).Substring(5, 2)
                    str = str & GetWarekiYM(CType(reader("tb1_TUKI"), String)).Substring(5, 4)
                    str = str & int32.Parse(CType(reader("tb1_TCD"), String)).ToString("00")
                    str = str & int32.Parse(CType(reader("tb1_HCD"), String)).ToString("000")
                    str = str & If(reader("tb1_区分") = 2, "V2", If(reader("tb1_区分") = 3, "V3", If(reader("tb1_区分") = 4, "V4", If(reader("tb1_区分") = 5, "V5", "V "))))
                    ' This code is repeated in keys5 so records from the two forms can be told
                    ' apart.
                    str = str & "06"
                    str = str & "1"
                    str = str & Date.Today.ToString("yyMMdd")
                    str = str & If(年月.ToString("yyyyMMdd") < "20020601", GetWarekiYM(HIdukeWA(CType(reader("tb1_TUKI"), String), -2, "M")).Substring(5, 4), GetWarekiYM(HIdukeWA(CType(reader("tb1_TUKI"), String), -3, "M")).Substring(5, 4))
                    str = str & If(reader("tb1_HCD") >= "001" And reader("tb1_HCD") <= "887", Refer("保険者マスタ", "DIV", "TCD=" & reader("tb1_TCD") & " and " & "HCD" & "=" & reader("tb1_HCD")), " ")
                    str = str & "             "
                    str = str & "             "
                    str = str & "        "
                    ' These fifteen 13-character zero fields take the places of the five amounts
                    ' and ten zero fields of form 052, so both record types have the same length.
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    str = str & "0000000000000"
                    ''//-------------------------------------------------------------------------------------------
                    ''//-------------------------------------------------------------------------------------------
                    If IsDBNull(年月) Then
                        keys1(DCNT) = 年度.ToString("yyyy")
                    Else
                        keys1(DCNT) = 年月.ToString("yyyy")
                    End If
                    If (年月.ToString("yyyyMMdd").ToString.Substring(4, 2) = "04" Or 年月.ToString("yyyyMMdd").ToString.Substring(4, 2) = "05") And 年度.ToString("yyyyMMdd").ToString.Substring(0, 4) <> 年月.ToString("yyyyMMdd").ToString.Substring(0, 4) Then
                        ' The year and month test for the 3 or 5 key prefix is the same as in
                        ' FDGVOS052.
                        keys2(DCNT) = IIf(reader("tb1_区分") = 2, "3V2", If(reader("tb1_区分") = 3, "3V3", If(reader("tb1_区分") = 4, "3V4", If(reader("tb1_区分") = 5, "3V5", "3V0"))))
                    Else
                        keys2(DCNT) = IIf(reader("tb1_区分") = 2, "5V2", If(reader("tb1_区分") = 3, "5V3", If(reader("tb1_区分") = 4, "5V4", If(reader("tb1_区分") = 5, "5V5", "5V0"))))
                    End If
                    keys3(DCNT) = int32.Parse(CType(reader("tb1_TCD"), String)).ToString("00")
                    keys4(DCNT) = int32.Parse(CType(reader("tb1_HCD"), String)).ToString("000")
                    ' Records from this method carry "06" here and records from FDGVOS052 carry
                    ' "05".
                    keys5(DCNT) = "06"
                    ''//-------------------------------------------------------------------------------------------
                    ary(DCNT) = str
                End While
            Else
            End If
        Catch ex As Exception
            ' The method name is put in front of the message so the caller can tell which form
            ' failed.
            Throw New Exception(" FDGVOS062 " & ex.Message, ex)
        Finally
            ''//-------------------------------------------------------------------------------------------
            If reader IsNot Nothing Then reader.Dispose()
        End Try
        ' As in FDGVOS052, True is also returned when no rows were found.
        FDGVOS062 = True
        Exit Function
    End Function
End Class
End Namespace
