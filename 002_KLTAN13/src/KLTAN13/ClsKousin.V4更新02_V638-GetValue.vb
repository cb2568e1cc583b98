' Reads single values from ODBC tables through the class's shared db connection. Each SELECT is
' built from a table name, a column or expression, and an optional WHERE text. The V4更新02
' functions build their filters from the class fields gikbn1, gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ and
' gﾈﾝｹﾞﾂ, so those fields must be set before the functions are called. Those filters go to Refer3
' for column sums or to Refer2 for a first-row value. Refer, Exist, GetWareki and GetSeireki read
' only the first row or check whether any row exists, while Last opens and closes a connection of
' its own. Most helpers rethrow a failure as a new exception whose message starts with the
' helper's name.
Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class ClsKousin

    ''' <summary>
    ''' Adds three Refer3 sums of column 228 from V01_01 (DIV 3 to 4), V02_01 (DIV 1 to 3) and
    ''' V03_01 (DIV 1 to 4) under one shared filter. A table with no matching rows adds 0, so sums
    ''' of 100, 50 and nothing give 150.
    ''' </summary>
    Public Function V4更新02_V638() As Decimal
        Dim retu As Decimal
        retu = 0
        ' 区分, TCD and HCD are inserted into the filter unquoted, so they must hold numeric text,
        ' while TUKI is wrapped in single quotes and compared as a string.
        retu += Refer3("V01_01", "VN1_228", "DIV >= 3 and DIV <= 4 and 区分 = " & gikbn1 & " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ _
                                          & " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ _
                                          & " and TUKI = '" & gﾈﾝｹﾞﾂ & "'")
        retu += Refer3("V02_01", "VN2_228", "DIV >= 1 and DIV <= 3 and 区分 = " & gikbn1 & " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ _
                                          & " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ _
                                          & " and TUKI = '" & gﾈﾝｹﾞﾂ & "'")
        retu += Refer3("V03_01", "VN3_228", "DIV >= 1 and DIV <= 4 and 区分 = " & gikbn1 & " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ _
                            & " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ _
                            & " and TUKI = '" & gﾈﾝｹﾞﾂ & "'")


        Return retu
    End Function

    ''' <summary>
    ''' Works the same way as V4更新02_V638, but sums column 229 in each of the three tables over the
    ''' same DIV ranges and filter.
    ''' </summary>
    Public Function V4更新02_V639() As Decimal
        Dim retu As Decimal
        retu = 0
        retu += Refer3("V01_01", "VN1_229", "DIV >= 3 and DIV <= 4 and 区分 = " & gikbn1 & " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ _
                                          & " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ _
                                          & " and TUKI = '" & gﾈﾝｹﾞﾂ & "'")
        retu += Refer3("V02_01", "VN2_229", "DIV >= 1 and DIV <= 3 and 区分 = " & gikbn1 & " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ _
                                          & " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ _
                                          & " and TUKI = '" & gﾈﾝｹﾞﾂ & "'")
        retu += Refer3("V03_01", "VN3_229", "DIV >= 1 and DIV <= 4 and 区分 = " & gikbn1 & " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ _
                                        & " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ _
                                        & " and TUKI = '" & gﾈﾝｹﾞﾂ & "'")


        Return retu
    End Function

    ''' <summary>
    ''' Reads VN1_501 from the first V01_05 row with DIV = 5 that passes the same 区分, TCD, HCD and
    ''' TUKI filter as the summing functions, and returns 0 when no row matches. V642 through V649
    ''' differ only in the column read, VN1_502 to VN1_509.
    ''' </summary>
    Public Function V4更新02_V641() As Decimal
        Dim retu As Decimal

        retu = Refer2("V01_05", "VN1_501", "DIV = 5 and 区分 = " & gikbn1 & " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ _
                                          & " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ _
                                          & " and TUKI = '" & gﾈﾝｹﾞﾂ & "'")
        Return retu
    End Function

    Public Function V4更新02_V642() As Decimal
        Dim retu As Decimal
        retu = Refer2("V01_05", "VN1_502", "DIV = 5 and 区分 = " & gikbn1 & " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ _
                                          & " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ _
                                          & " and TUKI = '" & gﾈﾝｹﾞﾂ & "'")
        Return retu
    End Function

    Public Function V4更新02_V643() As Decimal
        Dim retu As Decimal
        retu = Refer2("V01_05", "VN1_503", "DIV = 5 and 区分 = " & gikbn1 & " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ _
                                          & " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ _
                                          & " and TUKI = '" & gﾈﾝｹﾞﾂ & "'")
        Return retu
    End Function

    Public Function V4更新02_V644() As Decimal
        Dim retu As Decimal

        retu = Refer2("V01_05", "VN1_504", "DIV = 5 and 区分 = " & gikbn1 & " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ _
                                          & " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ _
                                          & " and TUKI = '" & gﾈﾝｹﾞﾂ & "'")
        Return retu
    End Function

    Public Function V4更新02_V645() As Decimal
        Dim retu As Decimal
        retu = Refer2("V01_05", "VN1_505", "DIV = 5 and 区分 = " & gikbn1 & " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ _
                                          & " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ _
                                          & " and TUKI = '" & gﾈﾝｹﾞﾂ & "'")
        Return retu
    End Function

    Public Function V4更新02_V646() As Decimal
        Dim retu As Decimal
        retu = Refer2("V01_05", "VN1_506", "DIV = 5 and 区分 = " & gikbn1 & " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ _
                                          & " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ _
                                          & " and TUKI = '" & gﾈﾝｹﾞﾂ & "'")
        Return retu
    End Function

    Public Function V4更新02_V647() As Decimal
        Dim retu As Decimal
        retu = Refer2("V01_05", "VN1_507", "DIV = 5 and 区分 = " & gikbn1 & " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ _
                                          & " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ _
                                          & " and TUKI = '" & gﾈﾝｹﾞﾂ & "'")
        Return retu
    End Function

    Public Function V4更新02_V648() As Decimal
        Dim retu As Decimal
        retu = Refer2("V01_05", "VN1_508", "DIV = 5 and 区分 = " & gikbn1 & " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ _
                                          & " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ _
                                          & " and TUKI = '" & gﾈﾝｹﾞﾂ & "'")
        Return retu
    End Function

    Public Function V4更新02_V649() As Decimal
        Dim retu As Decimal

        retu = Refer2("V01_05", "VN1_509", "DIV = 5 and 区分 = " & gikbn1 & " and TCD = " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ _
                                          & " and HCD = " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ _
                                          & " and TUKI = '" & gﾈﾝｹﾞﾂ & "'")
        Return retu
    End Function

    ''' <summary>
    ''' Returns the first matching row's value of a column or expression as text. Numeric results
    ''' with no row or a NULL value come back as "0", and text results in those cases come back as
    ''' "".
    ''' </summary>
    Public Function Refer(pTable As String, pItem As String, _
                             Optional pCond As String = "", _
                             Optional pDsn As String = "") As String

        Dim retu As String = ""
        Dim calc As Boolean = False
        Dim myReader As OdbcDataReader = Nothing
        Dim sql As String = ""

        Dim dt As New DataTable
        Dim strType As String
        Dim pNum As Boolean = False
        ' Any +, -, * or / in pItem marks it as an expression. An expression has no schema entry,
        ' so it is aliased "item", read by that alias and always treated as numeric.
        If pItem.IndexOf("+") >= 0 Or pItem.IndexOf("-") >= 0 Or _
            pItem.IndexOf("*") >= 0 Or pItem.IndexOf("/") >= 0 Then
            calc = True
            pNum = True
            pItem = pItem & " as item"
        End If
        sql = "SELECT " & pItem & " FROM " & pTable
        If pCond <> "" Then
            sql += " Where " & pCond
        End If
        sql += ";"
        Try
            If calc = False Then
                ' Looks up the table's column list (the table name is lowercased) to decide
                ' whether a plain column is numeric. If no COLUMN_NAME equals the lowercased
                ' pItem, pNum stays False and the column is handled as text.
                dt = db.GetSchema(pTable.ToLower())
                For i As Integer = 0 To dt.Rows.Count - 1
                    If dt.Rows(i)("COLUMN_NAME").ToString() = pItem.ToLower Then
                        strType = CStr(dt.Rows(i)("TYPE_NAME"))
                        ' Type names containing "char", "date" or "time" count as text, and any
                        ' other type found for the column counts as numeric. For example,
                        ' "integer" sets pNum True, so a NULL value returns "0".
                        If strType.IndexOf("varchar", System.StringComparison.OrdinalIgnoreCase) >= 0 Or
                                strType.IndexOf("char", System.StringComparison.OrdinalIgnoreCase) >= 0 Or
                                strType.IndexOf("date", System.StringComparison.OrdinalIgnoreCase) >= 0 Or
                                strType.IndexOf("time", System.StringComparison.OrdinalIgnoreCase) >= 0 Or
                                strType.IndexOf("timestamp", System.StringComparison.OrdinalIgnoreCase) >= 0 Then
                            pNum = False
                            Exit For
                        Else
                            pNum = True
                            Exit For
                        End If
                    End If
                Next
            End If
            myReader = db.ExecuteSql2(sql, True)

            ' Only the first row is read, even if the condition matches several rows.
            If myReader.HasRows = True Then
                myReader.Read()
                If calc = True Then
                    retu = GetValue(myReader, "item", pNum)
                Else
                    retu = GetValue(myReader, pItem, pNum)
                End If
            Else
                ' With no rows, pNum alone picks the empty value: "0" for expressions and numeric
                ' columns, and "" for text or unfound columns.
                If pNum = True Then
                    retu = "0"
                Else
                    retu = ""
                End If
            End If

        Catch ex As Exception
            Throw New Exception("Refer " & ex.Message, ex)
        Finally
            If myReader IsNot Nothing Then
                myReader.Dispose()
            End If
        End Try

        Return retu

    End Function

    ''' <summary>
    ''' Returns the first column of the first matching row as Decimal, or 0 when no row matches.
    ''' Unlike Refer, it skips the schema lookup.
    ''' </summary>
    Public Function Refer2(pTable As String, pItem As String, _
                            Optional pCond As String = "", _
                            Optional pDsn As String = "") As Decimal

        Dim retu As Decimal = 0
        Dim myReader As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim dt As New DataTable

        ' The alias only names the column in the SQL, because the value is read by ordinal 0
        ' below.
        If pItem.IndexOf("+") >= 0 Or pItem.IndexOf("-") >= 0 Or _
            pItem.IndexOf("*") >= 0 Or pItem.IndexOf("/") >= 0 Then
            pItem = pItem & " as item"
        End If
        sql = "SELECT " & pItem & " FROM " & pTable
        If pCond <> "" Then
            sql += " Where " & pCond
        End If
        sql += ";"
        Try
            myReader = db.ExecuteSql2(sql, True)

            If myReader.HasRows = True Then
                myReader.Read()
                ' The column value is converted implicitly to Decimal, so the selected item must
                ' hold a numeric value.
                retu = myReader(0)
            End If

        Catch ex As Exception
            Throw New Exception("Refer2 " & ex.Message, ex)
        Finally
            If myReader IsNot Nothing Then
                myReader.Dispose()
            End If
        End Try

        Return retu
    End Function
    ''' <summary>
    ''' Returns SUM of the given column or expression over all rows that match pCond.
    ''' </summary>
    Public Function Refer3(pTable As String, pItem As String, _
                            Optional pCond As String = "", _
                            Optional pDsn As String = "") As Decimal

        Dim retu As Decimal = 0
        Dim myReader As OdbcDataReader = Nothing
        Dim sql As String = ""
        Dim dt As New DataTable

        ' pItem is always wrapped in sum(...), so it must be a numeric column or expression, and
        ' the query yields exactly one row.
        pItem = "sum(" & pItem & ") as item"
        sql = "SELECT " & pItem & " FROM " & pTable
        If pCond <> "" Then
            sql += " Where " & pCond
        End If
        sql += ";"
        Try
            myReader = db.ExecuteSql2(sql, True)

            If myReader.HasRows = True Then
                myReader.Read()
                ' SUM over zero matching rows yields NULL rather than no row, and that case maps
                ' to 0.
                If IsDBNull(myReader(0)) = False Then
                    retu = myReader(0)
                Else
                    retu = 0
                End If
            End If

        Catch ex As Exception
            Throw New Exception("Refer3 " & ex.Message, ex)
        Finally
            If myReader IsNot Nothing Then
                myReader.Dispose()
            End If
        End Try

        Return retu
    End Function


    ''' <summary>
    ''' This uses its own connection object, which shadows the shared db field, and closes it before
    ''' returning. MAX yields NULL when nothing matches, and that case yields 0.
    ''' </summary>
    Public Function Last(pTable As String, pItem As String, _
                             Optional pCond As String = "", _
                             Optional pDsn As String = "") As Decimal

        Dim retu As Decimal = 0
        Dim myReader As OdbcDataReader = Nothing
        Dim db As New OdbcDbIf
        Dim sql As String = ""
        Dim dt As New DataTable

        pItem = "max(" & pItem & ") as item"
        sql = "SELECT " & pItem & " FROM " & pTable
        If pCond <> "" Then
            sql += " Where " & pCond
        End If
        sql += ";"
        Try
            db.Connect("kokuho")
            myReader = db.ExecuteSql2(sql, -1)

            If myReader.HasRows = True Then
                myReader.Read()
                If IsDBNull(myReader(0)) = False Then
                    retu = myReader(0)
                End If
            End If

        Catch ex As Exception
            Throw New Exception("Refer3 " & ex.Message, ex)
        Finally
            If myReader IsNot Nothing Then
                myReader.Dispose()
            End If
            db.Disconnect()
        End Try

        Return retu

    End Function
    ''' <summary>
    ''' Checks whether any row has pItem equal to the string pData, plus the optional extra
    ''' condition. When pKbn is 1 the result is True if a row exists; for any other pKbn the result
    ''' is inverted, so True means no row exists.
    ''' </summary>
    Public Function Exist(pKbn As Integer, pData As String, _
                        pTable As String, pItem As String, _
                        Optional pCond As String = "") As Boolean
        Dim retu As Boolean = False
        Dim myReader As OdbcDataReader = Nothing
        Dim sql As String = ""

        ' Single quotes in pData are doubled so the value stays inside its string literal. pItem,
        ' pTable and pCond go into the SQL as given.
        sql = "SELECT " & pItem & " FROM " & pTable & " Where " & _
            pItem & " = '" & Replace(pData, "'", "''") & "'"
        If pCond <> "" Then
            sql += " AND " & pCond
        End If
        sql += ";"
        Try
            myReader = db.ExecuteSql2(sql, True)

            ' Only HasRows is checked, so no row is read. A pKbn of 1 with a match returns True,
            ' and a pKbn of 0 with a match returns False.
            If myReader.HasRows = True Then
                If pKbn = 1 Then
                    retu = True
                Else
                    retu = False
                End If
            Else
                If pKbn = 1 Then
                    retu = False
                Else
                    retu = True
                End If
            End If

            myReader.Dispose()

        Catch ex As Exception
            Throw New Exception("Exist " & ex.Message, ex)
        End Try

        Return retu
    End Function

    ''' <summary>
    ''' Works like the string overload, but compares pData unquoted as a Long.
    ''' </summary>
    Public Function Exist(pKbn As Integer, pData As Long, _
                       pTable As String, pItem As String, _
                       Optional pCond As String = "") As Boolean
        Dim retu As Boolean = False
        Dim myReader As OdbcDataReader = Nothing
        Dim sql As String = ""

        sql = "SELECT " & pItem & " FROM " & pTable & " Where " & _
            pItem & " = " & pData
        If pCond <> "" Then
            sql += " AND " & pCond
        End If
        sql += ";"
        Try
            myReader = db.ExecuteSql2(sql, True)

            If myReader.HasRows = True Then
                If pKbn = 1 Then
                    retu = True
                Else
                    retu = False
                End If
            Else
                If pKbn = 1 Then
                    retu = False
                Else
                    retu = True
                End If
            End If

            myReader.Dispose()

        Catch ex As Exception
            Throw New Exception("Exist " & ex.Message, ex)
        End Try

        Return retu
    End Function


    ''' <summary>
    ''' Works like the string overload, but compares pData unquoted as a Decimal.
    ''' </summary>
    Public Function Exist(pKbn As Integer, pData As Decimal, _
                       pTable As String, pItem As String, _
                       Optional pCond As String = "") As Boolean
        Dim retu As Boolean = False
        Dim myReader As OdbcDataReader = Nothing
        Dim sql As String = ""

        sql = "SELECT " & pItem & " FROM " & pTable & " Where " & _
            pItem & " = " & pData
        If pCond <> "" Then
            sql += " AND " & pCond
        End If
        sql += ";"
        Try
            myReader = db.ExecuteSql2(sql, True)

            If myReader.HasRows = True Then
                If pKbn = 1 Then
                    retu = True
                Else
                    retu = False
                End If
            Else
                If pKbn = 1 Then
                    retu = False
                Else
                    retu = True
                End If
            End If

            myReader.Dispose()

        Catch ex As Exception
            Throw New Exception("Exist " & ex.Message, ex)
        End Try

        Return retu
    End Function

    ''' <summary>
    ''' Finds the GENGO row whose SDATE to EDATE range contains pDate and returns that row's GENGO
    ''' text, a space, and the year within that range. It returns "" when no range matches.
    ''' </summary>
    Public Function GetWareki(pDate As String) As String

        Dim retu As String = ""
        Dim nen As String
        Dim myReader As OdbcDataReader = Nothing
        Dim sql As String = ""

        sql = "SELECT * FROM GENGO " & _
            "Where SDATE <= '" & Replace(pDate, "'", "''") & "' AND EDATE >= '" & Replace(pDate, "'", "''") & "';"
        Try
            myReader = db.ExecuteSql2(sql, True)

            If myReader.HasRows = True Then
                myReader.Read()
                Dim gengo As String
                gengo = myReader("GENGO")
                nen = myReader("SDATE")
                nen = nen.Substring(0, 4)
                ' The year count starts at 1 in the starting year. For example, pDate starting
                ' "2019" and SDATE starting "1989" give 2019 - 1989 + 1 = 31.
                nen = (Int32.Parse(pDate.Substring(0, 4)) - Int32.Parse(nen) + 1)
                retu = gengo & " " & nen.ToString

            End If

            myReader.Dispose()

        Catch ex As Exception
            Throw New Exception("GetWareki " & ex.Message, ex)
        Finally
        End Try

        Return retu
    End Function

    ''' <summary>
    ''' Matches pDate against the SDATE to EDATE ranges in GENGO2, and returns "" when no range
    ''' contains it.
    ''' </summary>
    Public Function GetSeireki(pDate As String) As String

        Dim retu As String = ""
        Dim nen As String
        Dim myReader As OdbcDataReader = Nothing
        Dim sql As String = ""

        sql = "SELECT * FROM GENGO2 " & _
            "Where SDATE <= '" & Replace(pDate, "'", "''") & "' AND EDATE >= '" & Replace(pDate, "'", "''") & "';"
        Try
            myReader = db.ExecuteSql2(sql, True)

            If myReader.HasRows = True Then
                myReader.Read()
                nen = myReader("ADDNEN")
                ' The first two characters of pDate are parsed as a number and added to the row's
                ' ADDNEN, then the rest of pDate is appended unchanged. For example, "31" with an
                ' ADDNEN of 1988 gives "2019" followed by the remaining characters.
                nen = Int32.Parse(pDate.Substring(0, 2)) + Int32.Parse(nen)
                retu = nen.ToString & pDate.Substring(2)

            End If

            myReader.Dispose()

        Catch ex As Exception
            Throw New Exception("GetSeireki " & ex.Message, ex)
        Finally
        End Try

        Return retu
    End Function

    ''' <summary>
    ''' Deletes every GNERR row whose ERRCD is an empty string. It returns True once the statement
    ''' runs without throwing; failures are rethrown with the "ERRCD削" prefix.
    ''' </summary>
    Public Function ERRCD削() As Boolean

        Dim retu As Boolean = False
        Dim sql As String = "  Delete From GNERR as tb1 "
        sql += " where tb1.ERRCD = '' "

        Try
            db.ExecuteSql(sql, True)

            retu = True

        Catch ex As Exception
            Throw New Exception("ERRCD削 " & ex.Message, ex)
        Finally
        End Try

        Return retu

    End Function

    ''' <summary>
    ''' Reads the named column of the reader's current row as text, so Read must already have been
    ''' called. GetOrdinal throws if the name is not in the result.
    ''' </summary>
    Public Function GetValue(myReader As OdbcDataReader, strName As String, pNum As Boolean) As String

        Dim retu As String = ""
        Dim i As Integer = 0

        i = myReader.GetOrdinal(strName)
        ' A NULL value becomes "0" when the caller treats the column as numeric and "" otherwise,
        ' which matches what Refer returns when there are no rows.
        If myReader.IsDBNull(i) Then
            If pNum = True Then
                retu = "0"
            Else
                retu = ""
            End If
        Else
            retu = myReader.GetValue(i).ToString
        End If

        Return retu
    End Function

End Class
End Namespace
