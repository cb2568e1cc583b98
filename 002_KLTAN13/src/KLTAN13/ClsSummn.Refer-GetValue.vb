' Looks up single values and row existence in an ODBC database by building SQL text from table,
' column and condition fragments passed in by the caller. Refer, Refer2, both Exist overloads that
' take numbers or text, GetWareki, GetSeireki and ERRCD削 run on the class's db member. Refer3 and
' Last open their own OdbcDbIf connection to "kokuho" and close it when done. Refer reads its
' column through GetValue, which turns database nulls into "0" or "" depending on whether the
' column is numeric. Every method rethrows failures as a new exception whose message starts with a
' method name and keeps the original as the inner exception.
Imports System.IO               ' ファイルの読み書き用
Imports System.Text   ' 文字コードを扱うため
Imports System.Data.SqlClient ' Sqlを使うために必要
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Drawing.Printing

Namespace KLTAN13
Partial Public Class ClsSummn
    ''' <summary>
    ''' Returns the first row's value of pItem as a string. When the query finds no rows or the
    ''' value is null, it returns "0" for numeric results and "" otherwise. pDsn is accepted but not
    ''' read here.
    ''' </summary>
    Public Function Refer(pTable As String,
                          pItem As String,
                          Optional pCond As String = "",
                          Optional pDsn As String = "") As String
        Dim aRes As String = ""

        Dim aJCMN As Boolean = False
        Dim dbADR As Odbc.OdbcDataReader = Nothing
        Dim strSql As String = ""
        Dim dt As New DataTable

        Dim aNum As String
        Dim aKey As Boolean = False

        ' Any of + - * / marks pItem as an expression rather than a plain column, so it is aliased
        ' to "item" and treated as numeric. For example "A*B" becomes "A*B as item".
        If pItem.IndexOf("+") >= 0 Or pItem.IndexOf("-") >= 0 Or pItem.IndexOf("*") >= 0 Or pItem.IndexOf("/") >= 0 Then
            aJCMN = True
            aKey = True
            pItem = pItem & " as item"
        End If
        ' pItem, pTable and pCond are inserted into the SQL as given. A caller's condition such as
        ' "K = '01'" yields "SELECT X FROM T Where K = '01';".
        strSql = "SELECT " & pItem & " FROM " & pTable
        If pCond <> "" Then
            strSql = strSql & " Where " & pCond
        End If
        strSql = strSql & ";"

        Try
            If aJCMN = False Then
                ' Only a plain column is checked against the table's schema, with the table and
                ' column names compared in lower case. If no schema row matches, aKey stays False
                ' and a missing value becomes "".
                dt = db.GetSchema(pTable.ToLower)
                For i As Integer = 0 To dt.Rows.Count - 1
                    If dt.Rows(i)("COLUMN_NAME").ToString = pItem.ToLower Then
                        aNum = dt.Rows(i)("TYPE_NAME")
                        ' Character, date and time types count as text and default to "". Every
                        ' other type, such as an integer or decimal, counts as numeric and
                        ' defaults to "0".
                        If aNum.IndexOf("varchar", StringComparison.OrdinalIgnoreCase) >= 0 Or
                            aNum.IndexOf("char", StringComparison.OrdinalIgnoreCase) >= 0 Or
                            aNum.IndexOf("date", StringComparison.OrdinalIgnoreCase) >= 0 Or
                            aNum.IndexOf("time", StringComparison.OrdinalIgnoreCase) >= 0 Or
                            aNum.IndexOf("timestamp", StringComparison.OrdinalIgnoreCase) >= 0 Then
                            aKey = False
                        Else
                            aKey = True
                        End If
                        Exit For
                    End If
                Next
            End If
            ' Only the first row is read, so a condition that matches several rows returns
            ' whichever row the database gives first.
            dbADR = db.ExecuteSql2(strSql)
            If dbADR.HasRows Then
                dbADR.Read()
                If aJCMN Then
                    aRes = GetValue(dbADR, "item", aKey)
                Else
                    aRes = GetValue(dbADR, pItem, aKey)
                End If

            Else
                ' With no rows at all, the same numeric-or-text default as GetValue's null case
                ' applies.
                If aKey = True Then
                    aRes = "0"
                Else
                    aRes = ""
                End If

            End If
        Catch ex As Exception
            Throw New Exception("Refer " + ex.Message, ex)
        Finally
            ' Disposing in Finally releases the reader even when GetSchema or GetValue throws.
            If dbADR IsNot Nothing Then dbADR.Dispose()
        End Try

        Return aRes
    End Function

    ''' <summary>
    ''' Returns the first column of the first row as a Decimal. It returns 0 when there are no rows
    ''' or the value is null, and it uses the same arithmetic-alias rule as Refer.
    ''' </summary>
    Public Function Refer2(pTable As String,
                          pItem As String,
                          Optional pCond As String = "",
                          Optional pDsn As String = "") As Decimal
        Dim aRes As Decimal = 0

        Dim dbADR As Odbc.OdbcDataReader = Nothing
        Dim strSql As String = ""
        Dim dt As New DataTable

        If pItem.IndexOf("+") >= 0 Or pItem.IndexOf("-") >= 0 Or pItem.IndexOf("*") >= 0 Or pItem.IndexOf("/") >= 0 Then
            pItem = pItem & " as item"
        End If
        strSql = "SELECT " & pItem & " FROM " & pTable
        If pCond <> "" Then
            strSql = strSql & " Where " & pCond
        End If
        strSql = strSql & ";"

        Try
            dbADR = db.ExecuteSql2(strSql)
            If dbADR.HasRows Then
                dbADR.Read()
                ' The Object-to-Decimal conversion throws if the column holds something that
                ' cannot be converted, such as non-numeric text. The resulting error is wrapped
                ' with the "Refer2" prefix.
                If IsDBNull(dbADR(0)) = False Then aRes = dbADR(0)
            End If
            dbADR.Dispose()
        Catch ex As Exception
            Throw New Exception("Refer2 " + ex.Message, ex)
        End Try
        Return aRes
    End Function

    ''' <summary>
    ''' Sums pItem over the rows matching pCond on a separate "kokuho" connection. It returns 0 when
    ''' there are no rows or the SUM is null, which is what SUM gives when no rows match.
    ''' </summary>
    Public Function Refer3(pTable As String,
                          pItem As String,
                          Optional pCond As String = "",
                          Optional pDsn As String = "") As Decimal
        Dim aRes As Decimal = 0

        Dim dbADR As Odbc.OdbcDataReader = Nothing
        Dim db2 As New OdbcDbIf
        Dim strSql As String = ""
        Dim dt As New DataTable

        ' The column or expression is wrapped, so "AMT" becomes "sum(AMT) as item".
        pItem = "sum(" & pItem & ")" & " as item"
        strSql = "SELECT " & pItem & " FROM " & pTable
        If pCond <> "" Then
            strSql = strSql & " Where " & pCond
        End If
        strSql = strSql & ";"

        Try
            db2.Connect("kokuho")
            dbADR = db2.ExecuteSql2(strSql, -1)
            If dbADR.HasRows Then
                dbADR.Read()
                If IsDBNull(dbADR(0)) = False Then
                    aRes = dbADR(0)
                Else
                    aRes = 0
                End If

            End If
            dbADR.Dispose()
        Catch ex As Exception
            Throw New Exception("Refer3 " + ex.Message, ex)
        Finally
            ' The private connection is closed in Finally whether or not the query succeeded.
            db2.Disconnect()
        End Try
        Return aRes
    End Function

    ''' <summary>
    ''' Returns the largest value of pItem among rows matching pCond, read on its own "kokuho"
    ''' connection. It returns 0 when no row matches, because MAX then yields null.
    ''' </summary>
    Public Function Last(pTable As String,
                          pItem As String,
                          Optional pCond As String = "",
                          Optional pDsn As String = "") As Decimal
        Dim aRes As Decimal = 0

        Dim dbADR As Odbc.OdbcDataReader = Nothing
        Dim db2 As New OdbcDbIf
        Dim strSql As String = ""
        Dim dt As New DataTable

        pItem = "max(" & pItem & ")" & " as item"
        strSql = "SELECT " & pItem & " FROM " & pTable
        If pCond <> "" Then
            strSql = strSql & " Where " & pCond
        End If
        strSql = strSql & ";"

        Try
            db2.Connect("kokuho")
            dbADR = db2.ExecuteSql2(strSql, -1)
            If dbADR.HasRows Then
                dbADR.Read()
                If IsDBNull(dbADR(0)) = False Then
                    aRes = dbADR(0)
                End If
            End If
            dbADR.Dispose()
        Catch ex As Exception
            Throw New Exception("Refer3 " + ex.Message, ex)
        Finally
            db2.Disconnect()
        End Try
        Return aRes
    End Function

    ''' <summary>
    ''' Exist(データ存在チェック)を行う
    ''' </summary>
    Public Function Exist(pKbn As Integer,
                          pData As String,
                          pTable As String,
                          pItem As String,
                          Optional pCond As String = "") As Boolean
        ' With pKbn = 1, the method returns True when a row with pItem equal to pData exists. With
        ' any other pKbn, the result is reversed and True means no such row exists.
        Dim aRes As Boolean = False
        Dim dbADR As Odbc.OdbcDataReader
        Dim strSql As String = ""

        ' Single quotes in pData are doubled before it is wrapped in quotes. For example, O'Neil
        ' becomes 'O''Neil'.
        strSql = "SELECT " + pItem + " FROM " + pTable + " Where " + pItem + " = '" + Replace(pData, "'", "''") + "'"
        If pCond <> "" Then
            strSql = strSql + " AND " + pCond
        End If
        strSql += ";"
        Try
            dbADR = db.ExecuteSql2(strSql)
            If dbADR.HasRows Then 'データが存在
                If pKbn = 1 Then
                    'データが存在した場合、Trueを返す（データの重複）
                    aRes = True
                Else
                    aRes = False
                End If
            Else
                If pKbn = 1 Then
                    'データが存在しない場合、Falseを返す（データの重複無し）
                    aRes = False
                Else
                    'データが存在しない場合、Trueを返す（存在チェック必須）
                    aRes = True
                End If
            End If
            dbADR.Dispose()
        Catch ex As Exception
            Throw New Exception("Exist " + ex.Message, ex)
        End Try

        Return aRes
    End Function

    ''' <summary>
    ''' Exist(データ存在チェック)を行う
    ''' </summary>
    Public Function Exist(pKbn As Integer,
                          pData As Long,
                          pTable As String,
                          pItem As String,
                          Optional pCond As String = "") As Boolean
        ' This is the same check as the string overload, but for a Long key.
        Dim aRes As Boolean = False
        Dim dbADR As Odbc.OdbcDataReader
        Dim strSql As String = ""

        ' The number is appended without quotes, so the comparison is numeric. For example, 123
        ' gives "Where ID = 123".
        strSql = "SELECT " + pItem + " FROM " + pTable + " Where " + pItem + " = " & pData
        If pCond <> "" Then
            strSql = strSql + " AND " + pCond
        End If
        strSql += ";"
        Try
            dbADR = db.ExecuteSql2(strSql)
            If dbADR.HasRows Then 'データが存在
                If pKbn = 1 Then
                    'データが存在した場合、Trueを返す（データの重複）
                    aRes = True
                Else
                    aRes = False
                End If
            Else
                If pKbn = 1 Then
                    'データが存在しない場合、Falseを返す（データの重複無し）
                    aRes = False
                Else
                    'データが存在しない場合、Trueを返す（存在チェック必須）
                    aRes = True
                End If
            End If
            dbADR.Dispose()
        Catch ex As Exception
            Throw New Exception("Exist " + ex.Message, ex)
        End Try

        Return aRes
    End Function

    ''' <summary>
    ''' Exist(データ存在チェック)を行う
    ''' </summary>
    Public Function Exist(pKbn As Integer,
                          pData As Decimal,
                          pTable As String,
                          pItem As String,
                          Optional pCond As String = "") As Boolean
        ' This is the same check again, for a Decimal key.
        Dim aRes As Boolean = False
        Dim dbADR As Odbc.OdbcDataReader
        Dim strSql As String = ""

        ' The Decimal is turned into text by string concatenation and placed in the SQL without
        ' quotes.
        strSql = "SELECT " + pItem + " FROM " + pTable + " Where " + pItem + " = " & pData
        If pCond <> "" Then
            strSql = strSql + " AND " + pCond
        End If
        strSql += ";"
        Try
            dbADR = db.ExecuteSql2(strSql)
            If dbADR.HasRows Then 'データが存在
                If pKbn = 1 Then
                    'データが存在した場合、Trueを返す（データの重複）
                    aRes = True
                Else
                    aRes = False
                End If
            Else
                If pKbn = 1 Then
                    'データが存在しない場合、Falseを返す（データの重複無し）
                    aRes = False
                Else
                    'データが存在しない場合、Trueを返す（存在チェック必須）
                    aRes = True
                End If
            End If
            dbADR.Dispose()
        Catch ex As Exception
            Throw New Exception("Exist " + ex.Message, ex)
        End Try

        Return aRes
    End Function

    ''' <summary>
    ''' Finds the GENGO row whose SDATE to EDATE range contains pDate and returns that row's GENGO
    ''' value, a space and the year within that period. It returns "" when no row covers the date.
    ''' pDate must begin with a four-digit year.
    ''' </summary>
    Public Function GetWareki(pDate As String) As String
        Dim aRes As String = ""
        Dim W_YYYY As String
        Dim dbADR As Odbc.OdbcDataReader = Nothing
        Dim strSql As String = ""

        strSql = "SELECT * FROM GENGO Where SDATE <= '" & Replace(pDate, "'", "''") & "' AND EDATE >= '" & Replace(pDate, "'", "''") & "';"

        Try
            dbADR = db.ExecuteSql2(strSql)
            If dbADR.HasRows Then
                dbADR.Read()
                Dim Wgng As String = dbADR("GENGO")
                W_YYYY = dbADR("SDATE")
                W_YYYY = W_YYYY.Substring(0, 4)
                ' The year count is inclusive. pDate 2020/05/01 with SDATE 2019/05/01 gives 2020 -
                ' 2019 + 1 = 2.
                W_YYYY = int32.Parse(pDate.Substring(0, 4)) - int32.Parse(W_YYYY) + 1
                aRes = Wgng + " " + W_YYYY.ToString
            End If
            dbADR.Dispose()
        Catch ex As Exception
            Throw New Exception("GetWareki " + ex.Message, ex)
        Finally
        End Try

        Return aRes
    End Function

    ''' <summary>
    ''' Finds the GENGO2 row whose date range contains pDate. It adds that row's ADDNEN to the two
    ''' leading digits of pDate, then keeps the rest of pDate unchanged. It returns "" when no row
    ''' covers the date.
    ''' </summary>
    Public Function GetSeireki(pDate As String) As String
        Dim aRes As String = ""
        Dim W_YYYY As String
        Dim dbADR As Odbc.OdbcDataReader = Nothing
        Dim strSql As String = ""

        strSql = "SELECT * FROM GENGO2 Where SDATE <= '" & Replace(pDate, "'", "''") & "' AND EDATE >= '" & Replace(pDate, "'", "''") & "';"

        Try
            dbADR = db.ExecuteSql2(strSql)
            If dbADR.HasRows Then
                dbADR.Read()
                W_YYYY = dbADR("ADDNEN")
                ' For example, pDate "02/05/01" with ADDNEN 2018 gives 2 + 2018 = 2020, and the
                ' result is "2020/05/01".
                W_YYYY = int32.Parse(pDate.Substring(0, 2)) + int32.Parse(W_YYYY)
                aRes = W_YYYY.ToString + pDate.Substring(2)
            End If
            dbADR.Dispose()
        Catch ex As Exception
            Throw New Exception("GetSeireki " + ex.Message, ex)
        Finally
        End Try

        Return aRes
    End Function

    ''' <summary>
    ''' Deletes every GNERR row whose ERRCD is blank. It returns True once the statement runs
    ''' without error; otherwise the exception is rethrown.
    ''' </summary>
    Public Function ERRCD削() As Boolean
        Dim aRes As Boolean = False


        Dim strSql As String = "  Delete From GNERR as tb1 "
        strSql = strSql & " where tb1.ERRCD = '' "


        Try
            db.ExecuteSql(strSql)
            aRes = True

        Catch ex As Exception
            Throw New Exception("ERRCD削 " + ex.Message, ex)
        Finally
        End Try

        Return aRes
    End Function

    ''' <summary>
    ''' Reads one column of the reader's current row as text, so the caller must already have called
    ''' Read.
    ''' </summary>
    Public Function GetValue(myReader As Odbc.OdbcDataReader, strName As String, pNum As Boolean) As String
        Dim aRes As String = ""
        Dim aNum As Integer = 0

        ' GetOrdinal throws if strName is not a column of the result. This is why Refer reads
        ' expressions through their "item" alias.
        aNum = myReader.GetOrdinal(strName)
        ' A null becomes "0" for numeric columns (pNum True) and "" otherwise, so callers always
        ' receive a string.
        If myReader.IsDBNull(aNum) Then
            If pNum = True Then
                aRes = "0"
            Else
                aRes = ""
            End If

        Else
            aRes = myReader.GetValue(aNum).ToString
        End If
        Return aRes
    End Function
End Class
End Namespace
