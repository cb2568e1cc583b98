' Keeps period status rows up to date and answers single-value lookups through db, building each
' SQL statement by joining strings made from the class's period and code fields (gﾈﾝｹﾞﾂ,
' gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, gﾈﾝﾄﾞ) or from caller-supplied table, column and condition text.
' G前 makes sure a row exists for the current keys. GS画 rewrites the flags on the matching 状況F row
' with DIV 'G' and clears the month's matching log entries. Refer, Refer2, Refer3, Last and the
' Exist overloads return a first-row value, a sum, a maximum or a presence test, and Refer relies
' on GetValue to turn NULL into "0" or "". GetWareki and GetSeireki convert year forms using the
' GENGO and GENGO2 tables, and each method except GetValue rethrows failures as a new Exception
' whose message starts with a label and keeps the original as inner exception.
Option Explicit On
Imports System.Data.Odbc

Imports iTextSharp.text
Imports iTextSharp.text.pdf

Namespace KLTAN13
Partial Public Class ClsGTenki
    ''' <summary>
    ''' G前 uses only the four-digit year of this value in the check key, but writes the whole value
    ''' into NENDO in its default string form.
    ''' </summary>
    Public gﾈﾝﾄﾞ As Date

    ''' <summary>
    ''' Set only by G前, just before it inserts a row; it keeps the last generated key.
    ''' </summary>
    Dim gchkkey As String

    ''' <summary>
    ''' Makes sure gTBL holds a row for the current TUKI, TCD and HCD, inserting one with zeroed DIV
    ''' and SEL when none exists. It returns True on success; failures are rethrown rather than
    ''' returned as False.
    ''' </summary>
    Public Function G前(ByVal gTBL As String) As Boolean

        Dim myReader As OdbcDataReader = Nothing

        Dim flg = False
        Dim SQL As String = "Select"
        SQL = SQL & " TUKI"
        SQL = SQL & ",TCD"
        SQL = SQL & ",HCD"
        SQL = SQL & " From " & gTBL
        ' TUKI is compared as quoted text, while TCD and HCD are spliced in unquoted as numbers.
        SQL = SQL & " Where TUKI ='" & gﾈﾝｹﾞﾂ & "'"
        SQL = SQL & "   And TCD =" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
        SQL = SQL & "   And HCD =" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ
        SQL = SQL & ";"

        Try

            myReader = db.ExecuteSql2(SQL)

            ' An insert happens only when the lookup finds nothing, so calling again for the same
            ' keys does not add a second row.
            If myReader.HasRows() = False Then

                ' The key is the gﾈﾝﾄﾞ year, the yyyyMM of gﾈﾝｹﾞﾂ, TCD padded to two digits, HCD
                ' padded to three, then "00". For example, TCD 7 and HCD 12 add "07" and "012", so
                ' the key is always 4+6+2+3+2 = 17 characters while the codes fit their widths.
                gchkkey = gﾈﾝﾄﾞ.ToString("yyyy") & gﾈﾝｹﾞﾂ.ToString("yyyyMM") & Strings.Format(gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ, "00") & Strings.Format(gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ, "000") & "00"

                SQL = "Insert Into " & gTBL & " ("
                SQL = SQL & " NENDO"
                SQL = SQL & ",TUKI"
                SQL = SQL & ",TCD"
                SQL = SQL & ",HCD"
                SQL = SQL & ",DIV"
                SQL = SQL & ",CHKKEY"
                SQL = SQL & ",SEL"
                SQL = SQL & ",CDATE"
                SQL = SQL & ")"
                SQL = SQL & " Values("
                SQL = SQL & " '" & gﾈﾝﾄﾞ & "'"
                SQL = SQL & ",'" & gﾈﾝｹﾞﾂ & "'"
                SQL = SQL & ", " & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ
                SQL = SQL & ", " & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ

                ' DIV and SEL both start at 0, and CDATE takes the database's now(), not the
                ' client clock.
                SQL = SQL & ", 0"
                SQL = SQL & ",'" & gchkkey & "'"
                SQL = SQL & ", 0"
                SQL = SQL & ", now()"
                SQL = SQL & ");"

                db.ExecuteSql(SQL)

            End If

            flg = True
        Catch ex As Exception
            Throw New Exception("G前 " & ex.Message, ex)
        Finally
            If myReader IsNot Nothing Then
                myReader.Dispose()
            End If
        End Try
Exit1:
        Return flg
    End Function

    ''' <summary>
    ''' Resets the processing flags on the 状況F row with DIV 'G' for the current keys, then deletes
    ''' the month's report-success log entries. It always returns True when no exception occurs.
    ''' </summary>
    Public Function GS画(ByVal gFLG As Integer) As Boolean

        Dim myReader As OdbcDataReader = Nothing
        Dim SQL As String
        SQL = " SELECT * FROM 状況F as t1"
        SQL = SQL & " WHERE TUKI = '" & gﾈﾝｹﾞﾂ & "' AND TCD=" & gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ & " AND HCD=" & gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ & " AND t1.DIV='G'"

        Try

            myReader = db.ExecuteSql2(SQL)

            If myReader.HasRows Then

                ' Only the first matching row is read and updated.
                myReader.Read()

                SQL = "UPDATE 状況F"
                SQL = SQL & " SET 更新F = "
                ' 更新F and ﾁｪｯｸF keep 1 once set; any other stored value is replaced by gFLG. For
                ' example, a stored 0 with gFLG 1 becomes 1, while a stored 1 with gFLG 0 stays 1.
                If myReader("更新F") = 1 Then
                    SQL = SQL & myReader("更新F")
                Else
                    SQL = SQL & gFLG
                End If
                SQL = SQL & " ,ﾁｪｯｸF = "
                If myReader("ﾁｪｯｸF") = 1 Then
                    SQL = SQL & myReader("ﾁｪｯｸF")
                Else
                    SQL = SQL & gFLG
                End If
                ' 前処理F and 画面F are marked done, the later-stage flags go back to 0 and the check
                ' and print stamps are cleared, so the later stages must run again.
                SQL = SQL & " ,前処理F = 1"
                SQL = SQL & " ,画面F   = 1"
                SQL = SQL & " ,印刷F   = 0"
                SQL = SQL & " ,集計F   = 0"
                SQL = SQL & " ,ﾌﾛｯﾋﾟｨF = 0"
                SQL = SQL & " ,完了F   = 0"
                SQL = SQL & " ,ﾁｪｯｸ日付 = Null"
                SQL = SQL & " ,ﾁｪｯｸ時間 = Null"
                SQL = SQL & " ,印刷日付 = Null"
                SQL = SQL & " ,印刷時間 = Null"

                ' The WHERE clause uses the values read back from the row, DIV included, so the
                ' update hits the same key the reader found.
                SQL = SQL & " WHERE TUKI = '" & myReader("TUKI") & "'"
                SQL = SQL & "   AND TCD  = " & myReader("TCD")
                SQL = SQL & "   AND HCD  = " & myReader("HCD")
                SQL = SQL & "   AND DIV  = '" & myReader("DIV") & "'"

                db.ExecuteSql(SQL)

            End If

            'LOGに県への報告がある時は削除
            SQL = "Delete From log情報 Where TUKI ='" & gﾈﾝｹﾞﾂ & "' And 業務 = '事業月報' And 動作内容 = '県への報告（成功）';"
            ' This delete runs even when no 状況F row was found.
            db.ExecuteSql(SQL)

        Catch ex As Exception
            Throw New Exception("GS画 " & ex.Message, ex)
        Finally
            db.Dispose()
        End Try
Exit1:
        Return True
    End Function

    ''' <summary>
    ''' Returns the first row's value of pItem from pTable as text, or "0" or "" when no row
    ''' matches, depending on whether the item is treated as numeric.
    ''' </summary>
    Public Function Refer(ByVal pTable As String, ByVal pItem As String, Optional ByVal pCond As String = "", Optional ByVal pDsn As String = "") As String

        Refer = ""
        Dim pNum As Boolean = False
        Dim myReader As OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim schemaTable As DataTable = New DataTable()
        Dim siTYPE As String
        Dim bType As Boolean = False

        ' Any of + - * / marks pItem as an expression, so it is aliased as item and treated as
        ' numeric without a schema lookup. For example, "A+B" becomes "A+B as item". A column name
        ' containing a hyphen takes this path too.
        If pItem.IndexOf("+") >= 0 Or pItem.IndexOf("-") >= 0 Or pItem.IndexOf("*") >= 0 Or pItem.IndexOf("/") >= 0 Then
            pNum = True
            bType = True
            pItem = pItem & " as item"
        End If

        SQL = "SELECT " & pItem & " FROM " & pTable

        If pCond <> "" Then
            SQL = SQL & " Where " & pCond
        End If
        SQL = SQL & ";"

        Try
            ' The schema of the lowercased table name is scanned for a column equal to the
            ' lowercased pItem. If none matches, bType stays False and the item is treated as
            ' text.
            If pNum = False Then
                '項目の型取得
                schemaTable = db.GetSchema(pTable.ToLower())

                For col As Integer = 0 To schemaTable.Rows.Count - 1
                    If schemaTable.Rows(col)("COLUMN_NAME").ToString() = pItem.ToLower() Then
                        siTYPE = CStr(schemaTable.Rows(col)("TYPE_NAME"))
                        ' Types whose names contain char, date or time are text; every other type
                        ' is numeric and gets "0" instead of "" for NULL or no row.
                        If siTYPE.IndexOf("varchar", StringComparison.OrdinalIgnoreCase) >= 0 _
                        Or siTYPE.IndexOf("char", StringComparison.OrdinalIgnoreCase) >= 0 _
                        Or siTYPE.IndexOf("date", StringComparison.OrdinalIgnoreCase) >= 0 _
                        Or siTYPE.IndexOf("time", StringComparison.OrdinalIgnoreCase) >= 0 _
                        Or siTYPE.IndexOf("timestamp", StringComparison.OrdinalIgnoreCase) >= 0 Then
                            bType = False
                        Else
                            bType = True
                        End If
                        Exit For
                    End If
                Next
            End If

            myReader = db.ExecuteSql2(SQL)

            If myReader.HasRows Then

                ' Only the first row is read; further rows are ignored.
                myReader.Read()
                If pNum = True Then
                    Refer = GetValue(myReader, "item", bType)
                Else
                    Refer = GetValue(myReader, pItem, bType)
                End If

            Else
                ' With no rows the fallback matches GetValue's NULL handling, so callers see the
                ' same "0" or "" either way.
                If bType = True Then
                    Refer = "0"
                Else
                    Refer = ""
                End If

            End If

        Catch ex As Exception
            Throw New Exception("Refer " & ex.Message, ex)
        Finally
            If myReader IsNot Nothing Then
                myReader.Dispose()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Returns column 0 of the first row converted to Decimal, or 0 when no row matches. An
    ''' expression containing + - * / is aliased as item.
    ''' </summary>
    Public Function Refer2(ByVal pTable As String, ByVal pItem As String, Optional ByVal pCond As String = "", Optional ByVal pDsn As String = "") As Decimal

        Refer2 = CDec(0)
        Dim myReader As OdbcDataReader = Nothing
        Dim SQL As String = ""
        Dim schemaTable As DataTable = New DataTable()

        If pItem.IndexOf("+") >= 0 Or pItem.IndexOf("-") >= 0 Or pItem.IndexOf("*") >= 0 Or pItem.IndexOf("/") >= 0 Then
            pItem = pItem & " as item"
        End If

        SQL = "SELECT " & pItem & " FROM " & pTable

        If pCond <> "" Then
            SQL = SQL & " Where " & pCond
        End If
        SQL = SQL & ";"

        Try
            myReader = db.ExecuteSql2(SQL)

            If myReader.HasRows Then

                myReader.Read()
                Refer2 = myReader(0)

            End If

        Catch ex As Exception
            Throw New Exception("Refer2 " & ex.Message, ex)
        Finally
            If myReader IsNot Nothing Then
                myReader.Dispose()
            End If
        End Try

    End Function
    ''' <summary>
    ''' Wraps pItem in sum() and runs the query on its own connection named "kokuho". It returns 0
    ''' both when no row comes back and when the sum is NULL, as happens when no rows match the
    ''' condition.
    ''' </summary>
    Public Function Refer3(ByVal pTable As String, ByVal pItem As String, Optional ByVal pCond As String = "", Optional ByVal pDsn As String = "") As Decimal

        Refer3 = 0
        Dim myReader As OdbcDataReader = Nothing
        Dim myDB As OdbcDbIf = New OdbcDbIf()
        Dim SQL As String = ""
        Dim schemaTable As DataTable = New DataTable()

        pItem = "sum(" & pItem & ") as item"

        SQL = "SELECT " & pItem & " FROM " & pTable

        If pCond <> "" Then
            SQL = SQL & " Where " & pCond
        End If
        SQL = SQL & ";"

        Try

            myDB.Connect("kokuho")
            myReader = myDB.ExecuteSql2(SQL, -1)

            If myReader.HasRows Then

                myReader.Read()

                If IsDBNull(myReader(0)) = False Then

                    Refer3 = myReader(0)

                Else
                    Refer3 = 0

                End If
            End If

        Catch ex As Exception
            Throw New Exception("Refer3 " & ex.Message, ex)
        Finally
            If myReader IsNot Nothing Then
                myReader.Dispose()
            End If
            ' Disconnect sits in Finally, so the private connection is closed on success and on
            ' failure alike.
            myDB.Disconnect()
        End Try

    End Function
    ''' <summary>
    ''' Same pattern as Refer3 but with max(): it returns the largest pItem value, or 0 when the
    ''' result is NULL or empty.
    ''' </summary>
    Public Function Last(ByVal pTable As String, ByVal pItem As String, Optional ByVal pCond As String = "", Optional ByVal pDsn As String = "") As Decimal

        Last = 0
        Dim myReader As OdbcDataReader = Nothing
        Dim myDB As OdbcDbIf = New OdbcDbIf()
        Dim SQL As String = ""
        Dim schemaTable As DataTable = New DataTable()

        pItem = "max(" & pItem & ") as item"

        SQL = "SELECT " & pItem & " FROM " & pTable

        If pCond <> "" Then
            SQL = SQL & " Where " & pCond
        End If
        SQL = SQL & ";"

        Try

            myDB.Connect("kokuho")
            myReader = myDB.ExecuteSql2(SQL, -1)

            If myReader.HasRows Then

                myReader.Read()
                If IsDBNull(myReader(0)) = False Then
                    Last = myReader(0)
                Else
                    Last = 0
                End If

            End If

        Catch ex As Exception
            Throw New Exception("Refer3 " & ex.Message, ex)
        Finally
            If myReader IsNot Nothing Then
                myReader.Dispose()
            End If
            myDB.Disconnect()
        End Try

    End Function
    ''' <summary>
    ''' With pKbn 1 the result is True when a row with pItem equal to pData exists. With any other
    ''' pKbn the test is inverted, so True means no such row.
    ''' </summary>
    Public Function Exist(ByVal pKbn As Integer, ByVal pData As String, ByVal pTable As String, ByVal pItem As String, Optional ByVal pCond As String = "") As Boolean

        Exist = False
        Dim SQL As String = ""

        ' The string overload doubles single quotes in pData before quoting it; pCond is appended
        ' as given, joined with AND.
        SQL = "SELECT " & pItem & " FROM " & pTable & " Where " & pItem & " = '" & Replace(pData, "'", "''") & "'"

        If pCond <> "" Then
            SQL = SQL & " AND " & pCond
        End If
        SQL = SQL & ";"

        Try

            Dim myReader As OdbcDataReader = db.ExecuteSql2(SQL)
            If myReader.HasRows = True Then
                If pKbn = 1 Then
                    Exist = True
                Else
                    Exist = False
                End If
            Else
                If pKbn = 1 Then
                    Exist = False
                Else
                    Exist = True
                End If
            End If

            myReader.Dispose()

        Catch ex As Exception
            Throw New Exception("Exist " & ex.Message, ex)
        End Try

    End Function
    ''' <summary>
    ''' The Long overload writes pData unquoted, for numeric columns.
    ''' </summary>
    Public Function Exist(ByVal pKbn As Integer, ByVal pData As Long, ByVal pTable As String, ByVal pItem As String, Optional ByVal pCond As String = "") As Boolean

        Exist = False
        Dim SQL As String = ""

        SQL = "SELECT " & pItem & " FROM " & pTable & " Where " & pItem & " = " & pData
        If pCond <> "" Then
            SQL = SQL & " AND " & pCond
        End If
        SQL = SQL & ";"

        Try

            Dim myReader As OdbcDataReader = db.ExecuteSql2(SQL)
            If myReader.HasRows = True Then
                If pKbn = 1 Then
                    Exist = True
                Else
                    Exist = False
                End If
            Else
                If pKbn = 1 Then
                    Exist = False
                Else
                    Exist = True
                End If
            End If

            myReader.Dispose()

        Catch ex As Exception
            Throw New Exception("Exist " & ex.Message, ex)
        End Try

    End Function
    ''' <summary>
    ''' The Decimal overload also writes pData unquoted, using its default string form.
    ''' </summary>
    Public Function Exist(ByVal pKbn As Integer, ByVal pData As Decimal, ByVal pTable As String, ByVal pItem As String, Optional ByVal pCond As String = "") As Boolean

        Exist = False
        Dim SQL As String = ""

        SQL = "SELECT " & pItem & " FROM " & pTable & " Where " & pItem & " = " & pData
        If pCond <> "" Then
            SQL = SQL & " AND " & pCond
        End If
        SQL = SQL & ";"

        Try

            Dim myReader As OdbcDataReader = db.ExecuteSql2(SQL)
            If myReader.HasRows = True Then
                If pKbn = 1 Then
                    Exist = True
                Else
                    Exist = False
                End If
            Else
                If pKbn = 1 Then
                    Exist = False
                Else
                    Exist = True
                End If
            End If

            myReader.Dispose()

        Catch ex As Exception
            Throw New Exception("Exist " & ex.Message, ex)
        End Try

    End Function


    ''' <summary>
    ''' Finds the GENGO row whose SDATE to EDATE range contains pDate and returns the era name, a
    ''' space and the year within that era, or "" when no range matches. pDate must start with a
    ''' four-digit year.
    ''' </summary>
    Public Function GetWareki(ByVal pDate As String) As String
        GetWareki = ""
        Dim myReader As OdbcDataReader = Nothing
        Dim SQL As String = ""

        SQL = "SELECT * FROM GENGO Where SDATE <= '" & Replace(pDate, "'", "''") & "' AND EDATE >= '" & Replace(pDate, "'", "''") & "';"

        Try
            myReader = db.ExecuteSql2(SQL)

            Dim strGengo As String
            Dim strWareki As String

            If myReader.HasRows Then

                myReader.Read()
                strGengo = CStr(myReader("GENGO"))
                strWareki = CStr(myReader("SDATE"))
                strWareki = strWareki.Substring(0, 4)
                ' The era year is pDate's year minus the year in SDATE's first four characters,
                ' plus one. So the year an era starts is 1, and ten years later is 11.
                strWareki = CStr((Integer.Parse(pDate.Substring(0, 4)) - Integer.Parse(strWareki)) + 1)
                GetWareki = strGengo & " " & strWareki.ToString

            End If
            myReader.Dispose()

        Catch ex As Exception
            Throw New Exception("GetWareki " & ex.Message, ex)
        Finally
        End Try
Exit1:
    End Function
    ''' <summary>
    ''' Looks up the GENGO2 row whose SDATE to EDATE range contains pDate and adds its ADDNEN to the
    ''' two-digit number at the start of pDate, keeping the rest of pDate unchanged. It returns ""
    ''' when no range matches.
    ''' </summary>
    Public Function GetSeireki(ByVal pDate As String) As String
        GetSeireki = ""
        Dim myReader As OdbcDataReader = Nothing
        Dim SQL As String = ""

        SQL = "SELECT * FROM GENGO2 Where SDATE <= '" & Replace(pDate, "'", "''") & "' AND EDATE >= '" & Replace(pDate, "'", "''") & "';"

        Try
            myReader = db.ExecuteSql2(SQL)

            Dim strNen As String
            If myReader.HasRows Then

                myReader.Read()
                strNen = CStr(myReader("ADDNEN"))
                ' For example, pDate starting "05" with ADDNEN 100 gives "105" followed by pDate
                ' from its third character on.
                strNen = CStr(Integer.Parse(pDate.Substring(0, 2)) + Integer.Parse(strNen))
                GetSeireki = strNen.ToString & pDate.Substring(2)

            End If
            myReader.Dispose()

        Catch ex As Exception
            Throw New Exception("GetSeireki " & ex.Message, ex)
        Finally
        End Try
Exit1:
    End Function
    ''' <summary>
    ''' Reads column strName from the current row as text. NULL becomes "0" when pNum is True and ""
    ''' otherwise; GetOrdinal throws if the column is not in the result.
    ''' </summary>
    Public Function GetValue(ByVal myReader As OdbcDataReader, ByVal strName As String, ByVal pNum As Boolean) As String

        GetValue = ""
        Dim seq As Integer = 0
        seq = myReader.GetOrdinal(strName)

        If myReader.IsDBNull(seq) Then
            If pNum = True Then
                GetValue = "0"
            Else
                GetValue = ""
            End If

        Else
            GetValue = myReader.GetValue(seq).ToString()
        End If

    End Function

End Class
End Namespace
