' Runs lookups and maintenance against an ODBC database by building SQL text from caller strings.
' It clears work tables, reads one column or expression from the first matching row, sums or takes
' a maximum, tests whether rows exist, converts between era years and Western years through lookup
' tables, and deletes error rows with a blank code. Most methods use the shared `db` field, while
' Refer3 and Last open their own connection to "kokuho" and close it in Finally. Refer formats its
' result through GetValue. Each method except GetValue rethrows failures with a label prefixed and
' the original as inner exception.
Imports System.Data.Odbc
Namespace KLTAN13
Partial Public Class ClsSumm

    ''' <summary>
    ''' Empties the whole table gTBL, since the delete has no where clause. It returns True once the
    ''' statement runs, and any failure is rethrown with the table name in the message.
    ''' </summary>
    Public Function WORK削除(ByVal gTBL As String) As Boolean
        WORK削除 = False
        Try
            '削除
            Dim strSql As String = "delete from " & gTBL & ";"
            db.ExecuteSql(strSql, -1)
            Return True

        Catch ex As Exception
            Throw New Exception("WORK削除(" & gTBL & ") " & ex.Message, ex)

        Finally

        End Try

    End Function
    ''' <summary>
    ''' Returns the first matching row's value of a column or expression as a string. "Numeric"
    ''' decides what a database null or an empty result turns into: "0" for numeric, "" for text.
    ''' </summary>
    Public Function Refer(ByVal pTable As String, ByVal pItem As String _
                                , Optional ByVal pCond As String = "" _
                                , Optional ByVal pDsn As String = "") As String
        Refer = ""
        Dim sumFlg As Boolean = False
        Dim hOdbcDataReader As OdbcDataReader = Nothing
        Dim strSqlStmt As String = ""
        Dim myDt As New DataTable
        Dim intDataClass As String
        Dim blnItemNum As Boolean = False

        ' Any of + - * / marks pItem as an expression, which is always treated as numeric and
        ' aliased so GetValue can find it. For example, "a+b" on table t gives "Select a+b As item
        ' FROM t;".
        If pItem.IndexOf("+") >= 0 Or pItem.IndexOf("-") >= 0 Or
            pItem.IndexOf("*") >= 0 Or pItem.IndexOf("/") >= 0 Then
            sumFlg = True
            blnItemNum = True
            pItem = pItem & " As item"
        End If
        strSqlStmt = "Select " & pItem & " FROM " & pTable

        If pCond <> "" Then
            strSqlStmt = strSqlStmt & " Where " & pCond
        End If
        strSqlStmt = strSqlStmt & ";"

        Try
            ' Plain columns take their kind from the schema of the lowercased table name. If no
            ' COLUMN_NAME equals the lowercased pItem, blnItemNum stays False and the value is
            ' treated as text.
            If sumFlg = False Then
                myDt = db.GetSchema(pTable.ToLower)
                For i As Integer = 0 To myDt.Rows.Count - 1
                    If myDt.Rows(i)("COLUMN_NAME").ToString = pItem.ToLower Then
                        intDataClass = CType(myDt.Rows(i)("TYPE_NAME"), String)
                        ' Character, date and time types count as text, and every other type found
                        ' for the column counts as numeric.
                        If intDataClass.IndexOf("varchar", StringComparison.OrdinalIgnoreCase) >= 0 Or
                            intDataClass.IndexOf("char", StringComparison.OrdinalIgnoreCase) >= 0 Or
                            intDataClass.IndexOf("Date", StringComparison.OrdinalIgnoreCase) >= 0 Or
                            intDataClass.IndexOf("time", StringComparison.OrdinalIgnoreCase) >= 0 Or
                            intDataClass.IndexOf("timestamp", StringComparison.OrdinalIgnoreCase) >= 0 Then
                            blnItemNum = False
                            Exit For
                        End If
                        blnItemNum = True
                        Exit For
                    End If
                Next
            End If

            ' Only the first row is read, so a condition matching several rows silently yields
            ' whichever row the driver returns first.
            hOdbcDataReader = db.ExecuteSql2(strSqlStmt, -1)
            If hOdbcDataReader.HasRows = True Then

                hOdbcDataReader.Read()
                If sumFlg = True Then
                    Refer = GetValue(hOdbcDataReader, "item", blnItemNum)
                Else
                    ' The original pItem is passed here, so GetOrdinal must find a result column
                    ' with that exact name.
                    Refer = GetValue(hOdbcDataReader, pItem, blnItemNum)
                End If
            Else
                ' With no rows, a numeric column gives "0" and a text column gives "".
                If blnItemNum = True Then
                    Refer = "0"
                Else
                    Refer = ""

                End If

            End If

        Catch ex As Exception
            Throw New Exception("Refer " & ex.Message, ex)

        Finally
            If hOdbcDataReader IsNot Nothing Then hOdbcDataReader.Dispose()
        End Try

    End Function
    ''' <summary>
    ''' Builds the same select as Refer but returns the first result column of the first row as a
    ''' Decimal. There is no schema lookup. No rows or a null value gives 0.
    ''' </summary>
    Public Function Refer2(ByVal pTable As String, ByVal pItem As String _
                    , Optional ByVal pCond As String = "" _
                    , Optional ByVal pDsn As String = "") As Decimal
        '   データ項目関連処理
        Refer2 = 0.0

        Dim hOdbcDataReader As OdbcDataReader = Nothing
        Dim strSqlStmt As String = ""
        Dim myDt As New DataTable

        If pItem.IndexOf("+") >= 0 Or pItem.IndexOf("-") >= 0 Or
            pItem.IndexOf("*") >= 0 Or pItem.IndexOf("/") >= 0 Then
            pItem = pItem & " As item"
        End If
        strSqlStmt = "Select " & pItem & " FROM " & pTable

        If pCond <> "" Then
            strSqlStmt = strSqlStmt & " Where " & pCond
        End If
        strSqlStmt = strSqlStmt & ";"

        Try
            hOdbcDataReader = db.ExecuteSql2(strSqlStmt, -1)
            If hOdbcDataReader.HasRows = True Then

                hOdbcDataReader.Read()
                If IsDBNull(hOdbcDataReader(0)) = False Then
                    ' The reader value is converted implicitly to Decimal, and a non-numeric value
                    ' throws and is rewrapped with the "Refer2" label.
                    Refer2 = hOdbcDataReader(0)
                Else
                    Refer2 = 0.0

                End If

            End If
            hOdbcDataReader.Dispose()

        Catch ex As Exception
            Throw New Exception("Refer2 " & ex.Message, ex)

        End Try

    End Function
    ''' <summary>
    ''' Returns the sum of pItem over the matching rows as a Decimal. The query runs on its own
    ''' connection to "kokuho" rather than the shared db.
    ''' </summary>
    Public Function Refer3(ByVal pTable As String, ByVal pItem As String _
        , Optional ByVal pCond As String = "" _
        , Optional ByVal pDsn As String = "") As Decimal
        '   データ項目関連処理
        Refer3 = 0.0

        Dim hOdbcDataReader As OdbcDataReader = Nothing
        Dim myDb As New OdbcDbIf
        Dim strSqlStmt As String = ""
        Dim myDt As New DataTable

        ' For example, pItem "kin" with condition "x=1" becomes "Select sum(kin) As item FROM t
        ' Where x=1;". A sum over no rows comes back null, which is mapped to 0 below.
        pItem = "sum(" & pItem & ") As item"
        strSqlStmt = "Select " & pItem & " FROM " & pTable

        If pCond <> "" Then
            strSqlStmt = strSqlStmt & " Where " & pCond
        End If
        strSqlStmt = strSqlStmt & ";"

        Try
            ' The connection must open before ExecuteSql2. Finally disposes the reader first and
            ' then disconnects, whether or not the query failed.
            myDb.Connect("kokuho")

            hOdbcDataReader = myDb.ExecuteSql2(strSqlStmt, -1)
            If hOdbcDataReader.HasRows = True Then

                hOdbcDataReader.Read()
                If IsDBNull(hOdbcDataReader(0)) = False Then
                    Refer3 = hOdbcDataReader(0)
                Else
                    Refer3 = 0.0

                End If

            End If

        Catch ex As Exception
            Throw New Exception("Refer3 " & ex.Message, ex)

        Finally
            If hOdbcDataReader IsNot Nothing Then hOdbcDataReader.Dispose()
            myDb.Disconnect()
        End Try

    End Function
    ''' <summary>
    ''' Returns the maximum of pItem over the matching rows on a separate "kokuho" connection. When
    ''' there are no rows or the maximum is null, the initial 0 is returned.
    ''' </summary>
    Public Function Last(ByVal pTable As String, ByVal pItem As String _
        , Optional ByVal pCond As String = "" _
        , Optional ByVal pDsn As String = "") As Decimal
        '   データ項目関連処理
        Last = 0.0

        Dim hOdbcDataReader As OdbcDataReader = Nothing
        Dim myDb As New OdbcDbIf
        Dim strSqlStmt As String = ""
        Dim myDt As New DataTable

        pItem = "max(" & pItem & ") As item"
        strSqlStmt = "Select " & pItem & " FROM " & pTable

        If pCond <> "" Then
            strSqlStmt = strSqlStmt & " Where " & pCond
        End If
        strSqlStmt = strSqlStmt & ";"

        Try
            myDb.Connect("kokuho")

            hOdbcDataReader = myDb.ExecuteSql2(strSqlStmt, -1)
            If hOdbcDataReader.HasRows = True Then

                hOdbcDataReader.Read()
                If IsDBNull(hOdbcDataReader(0)) = False Then
                    Last = hOdbcDataReader(0)
                End If
            End If

        Catch ex As Exception
            ' The label here reads "Refer3", so errors from Last appear under that name.
            Throw New Exception("Refer3 " & ex.Message, ex)

        Finally
            If hOdbcDataReader IsNot Nothing Then hOdbcDataReader.Dispose()
            myDb.Disconnect()
        End Try

    End Function
    ''' <summary>
    ''' pKbn 1 returns True when a row has pItem equal to pData. Any other pKbn inverts the test and
    ''' returns True only when no such row exists.
    ''' </summary>
    Public Function Exist(ByVal pKbn As Integer, ByVal pData As String, ByVal pTable As String _
                          , ByVal pItem As String _
                          , Optional ByVal pCond As String = "") As Boolean
        Exist = False

        Dim strSqlStmt As String = ""

        ' Quotes in pData are doubled so the value stays one literal. For example, O'K becomes
        ' 'O''K'.
        strSqlStmt = "Select " & pItem & " FROM " & pTable & " Where " & pItem & " = '" & Replace(pData, "'", "''") & "'"
        If pCond <> "" Then
            strSqlStmt = strSqlStmt & " AND " & pCond
        End If
        strSqlStmt = strSqlStmt & ";"

        Try
            Dim hOdbcDataReader As OdbcDataReader
            hOdbcDataReader = db.ExecuteSql2(strSqlStmt, -1)
            If hOdbcDataReader.HasRows = True Then
                If pKbn = 1 Then Exist = True Else Exist = False
            Else
                If pKbn = 1 Then Exist = False Else Exist = True
            End If
            hOdbcDataReader.Dispose()

        Catch ex As Exception
            Throw New Exception("Exist " & ex.Message, ex)

        End Try

    End Function
    ''' <summary>
    ''' The Long overload compares pItem with the unquoted number, so the column must be numeric.
    ''' </summary>
    Public Function Exist(ByVal pKbn As Integer, ByVal pData As Long, ByVal pTable As String _
                          , ByVal pItem As String _
                          , Optional ByVal pCond As String = "") As Boolean
        Exist = False

        Dim strSqlStmt As String = ""

        strSqlStmt = "SELECT " & pItem & " FROM " & pTable & " Where " & pItem & " = " & pData
        If pCond <> "" Then
            strSqlStmt = strSqlStmt & " AND " & pCond
        End If
        strSqlStmt = strSqlStmt & ";"

        Try
            Dim hOdbcDataReader As OdbcDataReader
            hOdbcDataReader = db.ExecuteSql2(strSqlStmt, -1)
            If hOdbcDataReader.HasRows = True Then
                If pKbn = 1 Then Exist = True Else Exist = False
            Else
                If pKbn = 1 Then Exist = False Else Exist = True
            End If
            hOdbcDataReader.Dispose()

        Catch ex As Exception
            Throw New Exception("Exist " & ex.Message, ex)

        End Try

    End Function

    ''' <summary>
    ''' The Decimal is concatenated into the SQL by VB string conversion, with no quotes.
    ''' </summary>
    Public Function Exist(ByVal pKbn As Integer, ByVal pData As Decimal, ByVal pTable As String _
                          , ByVal pItem As String _
                          , Optional ByVal pCond As String = "") As Boolean
        Exist = False

        Dim strSqlStmt As String = ""

        strSqlStmt = "SELECT " & pItem & " FROM " & pTable & " Where " & pItem & " = " & pData
        If pCond <> "" Then
            strSqlStmt = strSqlStmt & " AND " & pCond
        End If
        strSqlStmt = strSqlStmt & ";"

        Try
            Dim hOdbcDataReader As OdbcDataReader
            hOdbcDataReader = db.ExecuteSql2(strSqlStmt, -1)
            If hOdbcDataReader.HasRows = True Then
                If pKbn = 1 Then Exist = True Else Exist = False
            Else
                If pKbn = 1 Then Exist = False Else Exist = True
            End If
            hOdbcDataReader.Dispose()

        Catch ex As Exception
            Throw New Exception("Exist " & ex.Message, ex)

        End Try

    End Function
    ''' <summary>
    ''' Converts a date string into an era label and era year by finding the GENGO row whose
    ''' SDATE..EDATE range contains pDate. The comparison is on strings, so pDate must use the same
    ''' sortable format as SDATE, with a four-digit year first. No match gives "".
    ''' </summary>
    Public Function GetWareki(ByVal pDate As String) As String
        GetWareki = ""
        Dim retStr As String = ""
        Dim hOdbcDataReader As OdbcDataReader = Nothing
        Dim strSqlStmt As String = ""

        strSqlStmt = "SELECT * FROM GENGO Where SDATE <= '" & Replace(pDate, "'", "''") & "' AND EDATE >= '" & Replace(pDate, "'", "''") & "';"

        Try
            hOdbcDataReader = db.ExecuteSql2(strSqlStmt, -1)
            If hOdbcDataReader.HasRows = True Then

                hOdbcDataReader.Read()
                Dim g As String = hOdbcDataReader("GENGO")
                retStr = hOdbcDataReader("SDATE")
                retStr = retStr.Substring(0, 4)
                ' The era year counts from 1. If SDATE starts with 2000 and pDate with 2005, the
                ' year is 2005 - 2000 + 1 = 6, giving the GENGO value, a space, then 6.
                retStr = Integer.Parse(pDate.Substring(0, 4)) - Integer.Parse(retStr) + 1
                GetWareki = g & " " & retStr.ToString
            End If
            hOdbcDataReader.Dispose()
            Return GetWareki

        Catch ex As Exception
            Throw New Exception("GetWareki " & ex.Message, ex)

        Finally

        End Try

    End Function
    ''' <summary>
    ''' Looks up the GENGO2 row whose date range contains pDate. It adds that row's ADDNEN to the
    ''' number in pDate's first two characters and keeps the remaining characters unchanged. No
    ''' match gives "".
    ''' </summary>
    Public Function GetSeireki(ByVal pDate As String) As String
        GetSeireki = ""
        Dim retStr As String = ""
        Dim hOdbcDataReader As OdbcDataReader = Nothing
        Dim strSqlStmt As String = ""

        strSqlStmt = "SELECT * FROM GENGO2 Where SDATE <= '" & Replace(pDate, "'", "''") & "' AND EDATE >= '" & Replace(pDate, "'", "''") & "';"

        Try
            hOdbcDataReader = db.ExecuteSql2(strSqlStmt, -1)
            If hOdbcDataReader.HasRows = True Then
                hOdbcDataReader.Read()
                retStr = hOdbcDataReader("ADDNEN")
                ' For example, ADDNEN 100 and pDate "120401" give 12 + 100 = 112, so the result is
                ' "1120401".
                retStr = Integer.Parse(pDate.Substring(0, 2)) + Integer.Parse(retStr)
                GetSeireki = retStr.ToString & pDate.Substring(2)
            End If
            hOdbcDataReader.Dispose()
            Return GetSeireki

        Catch ex As Exception
            Throw New Exception("GetSeireki " & ex.Message, ex)

        Finally

        End Try

    End Function
    ''' <summary>
    ''' Removes GNERR rows whose ERRCD equals the empty string. Rows with a null ERRCD do not
    ''' satisfy the comparison and are kept.
    ''' </summary>
    Public Function ERRCD削() As Boolean
        ERRCD削 = False
        Dim strSql As String

        strSql = "  Delete From GNERR as tb1 "
        strSql = strSql & " where tb1.ERRCD = '' "
        Try
            '削除
            db.ExecuteSql(strSql, -1)
            Return True

        Catch ex As Exception
            Throw New Exception("ERRCD削 " & ex.Message, ex)

        Finally

        End Try

    End Function
    ''' <summary>
    ''' Reads the named column from the reader's current row as text, so the caller must already
    ''' have called Read. GetOrdinal throws if the name is not in the result.
    ''' </summary>
    Public Function GetValue(ByVal myReader As OdbcDataReader, ByVal strName As String, ByVal pNum As Boolean) As String

        GetValue = ""
        Dim num As Integer = 0
        num = myReader.GetOrdinal(strName)

        ' A null becomes "0" when the caller marked the value numeric, otherwise "". Any other
        ' value uses its default ToString.
        If myReader.IsDBNull(num) Then
            '　null値の場合、空文字を設定
            If pNum = True Then
                GetValue = "0"
            Else
                GetValue = ""
            End If

        Else
            GetValue = myReader.GetValue(num).ToString
        End If

    End Function
End Class
End Namespace
