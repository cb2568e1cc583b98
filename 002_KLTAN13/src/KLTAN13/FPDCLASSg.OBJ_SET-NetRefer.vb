Imports System.Data
Imports System.Data.Odbc
Imports System.Globalization
Imports System.Web.UI.WebControls

Namespace KLTAN13
Partial Public Class FPDCLASSg


    ''' <summary>
    ''' Returns the field whose name equals CNAME, so callers can pick a field by a string. OBJ
    ''' starts as a new Object, so a name with no matching Case returns that empty Object rather
    ''' than Nothing.
    ''' </summary>
    Private Function OBJ_SET(ByVal CNAME As String) As Object
        Dim OBJ As New Object
        Select Case CNAME
            Case "GETUAS"
                OBJ = GETUAS
            Case "GETUBS"
                OBJ = GETUBS
            Case "GETUBS2"
                OBJ = GETUBS2
            Case "GETUCS"
                OBJ = GETUCS
            Case "GETUCS2"
                OBJ = GETUCS2
            Case "GETUCS3"
                OBJ = GETUCS3
            Case "GETUCS4"
                OBJ = GETUCS4
            Case "GETUCS5"
                OBJ = GETUCS5
            Case "GETUES"
                OBJ = GETUES
            Case "GETUFS"
                OBJ = GETUFS
            Case "GETUFS2"
                OBJ = GETUFS2
            Case "GETUFS3"
                OBJ = GETUFS3
            Case "GETUFS4"
                OBJ = GETUFS4
            Case "GETUFS5"
                OBJ = GETUFS5
            Case "SRTWK"
                OBJ = SRTWK
            Case "SRTWKDSP"
                OBJ = SRTWKDSP
            Case "入所老人S"
                OBJ = 入所老人S
            Case "別表NS"
                OBJ = 別表NS
            Case "別表US"
                OBJ = 別表US
            Case "別表VS"
                OBJ = 別表VS
        End Select

        Return OBJ
    End Function
    ''' <summary>
    ''' Rebuilds table SRTWKDSP from the array of the same name. Every existing row is deleted, then
    ''' each array row whose first column is filled becomes one INSERT. The statements run one at a
    ''' time, so a failure part way leaves only the rows inserted before it. The function returns
    ''' True or throws.
    ''' </summary>
    Public Function SRTWKDSP_CRT() As Boolean
        Dim StrSql As String = ""
        Try
            StrSql = ""
            StrSql &= "DELETE FROM SRTWKDSP"
            Dim iRtn As Integer = db.ExecuteSql5(StrSql)
            For I = 0 To SRTWKDSP.GetLength(0) - 1
                ' An empty first column marks an unused array row. In Visual Basic a Nothing entry
                ' also compares equal to "", so it is skipped as well.
                If SRTWKDSP(I, 0) <> "" Then
                    StrSql = ""
                    StrSql &= "INSERT INTO SRTWKDSP"
                    StrSql &= "("
                    StrSql &= "NENDO"
                    StrSql &= ",TUKI"
                    StrSql &= ",TCD"
                    StrSql &= ",HCD"
                    StrSql &= ",KIND"
                    StrSql &= ",YMKIND"
                    StrSql &= ",DIV"
                    StrSql &= ",SEL"
                    StrSql &= ",年度"
                    StrSql &= ",年月"
                    StrSql &= ") Values ("
                    ' Nine of the columns go in as quoted text with apostrophes doubled. Only
                    ' column 7, SEL, goes in as a bare number.
                    StrSql &= " '" & Replace(SRTWKDSP(I, 0), "'", "''") & "'"
                    StrSql &= ",'" & Replace(SRTWKDSP(I, 1), "'", "''") & "'"
                    StrSql &= ",'" & Replace(SRTWKDSP(I, 2), "'", "''") & "'"
                    StrSql &= ",'" & Replace(SRTWKDSP(I, 3), "'", "''") & "'"
                    StrSql &= ",'" & Replace(SRTWKDSP(I, 4), "'", "''") & "'"
                    StrSql &= ",'" & Replace(SRTWKDSP(I, 5), "'", "''") & "'"
                    StrSql &= ",'" & Replace(SRTWKDSP(I, 6), "'", "''") & "'"
                    ' SEL is normalised before it goes into the SQL. A value that is not a number
                    ' throws, and the remaining inserts are not run.
                    StrSql &= "," & SRTWKDSP_CRTToSqlNumber(SRTWKDSP(I, 7)) & ""
                    StrSql &= ",'" & Replace(SRTWKDSP(I, 8), "'", "''") & "'"
                    StrSql &= ",'" & Replace(SRTWKDSP(I, 9), "'", "''") & "'"
                    StrSql &= ")"
                    Dim iRtn2 As Integer = db.ExecuteSql5(StrSql)

                End If
            Next

        Catch ex As Exception
            Throw New Exception("SRTWKDSP_CR " & ex.Message, ex)

        End Try
        Return True
    End Function

    ''' <summary>
    ''' Parses with the invariant culture, allowing a sign, thousands separators, a decimal point
    ''' and an exponent, then writes the number back without separators. For example, "1,234.50"
    ''' gives "1234.50" and "1E3" gives "1000". Empty or non-numeric text throws.
    ''' </summary>
    Private Shared Function SRTWKDSP_CRTToSqlNumber(ByVal pValue As String) As String
        Dim num As Decimal = Decimal.Parse(pValue, NumberStyles.Number Or NumberStyles.AllowExponent, CultureInfo.InvariantCulture)
        Return num.ToString(CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Runs SELECT pItem FROM pTable with an optional Where clause and returns the first column of
    ''' the first row as text. Whether the item counts as numeric decides what a missing value
    ''' becomes: "0" for numbers and "" otherwise. pTable, pItem and pCond are placed into the SQL
    ''' as given.
    ''' </summary>
    Public Function Refer(ByVal pTable As String, ByVal pItem As String, Optional ByVal pCond As String = "") As String
        Dim html As String = ""
        Dim pItem2 As Boolean = False
        Dim MyRdr As System.Data.Odbc.OdbcDataReader = Nothing
        Dim MySql As String = ""
        Dim ColNme As String
        Dim DBDT As New DataTable
        Dim mynum As Boolean = False
        ' An item containing +, -, or a * or / followed by a space is taken as an expression. It
        ' is aliased as item and treated as numeric. For example, "A+B" gives SELECT A+B As item
        ' FROM T;.
        If pItem.IndexOf("+") >= 0 Or pItem.IndexOf("-") >= 0 Or pItem.IndexOf("* ") >= 0 Or pItem.IndexOf("/ ") >= 0 Then
            pItem2 = True
            mynum = True
            pItem &= " As item"
        End If


        MySql = "SELECT " & pItem & " FROM " & pTable
        If pCond <> "" Then
            MySql &= " Where " & pCond
        End If
        MySql &= ";"
        Try
            ' For a plain column the type comes from the schema. If no schema row matches, mynum
            ' stays False, so an empty result returns "".
            If pItem2 = False Then
                DBDT = db.GetSchema(pTable.ToLower)
                Dim I As Integer
                For I = 0 To DBDT.Rows.Count - 1
                    ' A column matches only when its schema name equals pItem lower-cased.
                    If DBDT.Rows(I)("COLUMN_NAME").ToString = pItem.ToLower Then
                        ColNme = DBDT.Rows(I)("TYPE_NAME")
                        ' Any type name containing char, date or time, in any case, counts as
                        ' text, and every other type counts as numeric. For example, "datetime" is
                        ' text and "int" is numeric.
                        If ColNme.IndexOf("varchar", StringComparison.OrdinalIgnoreCase) >= 0 Or ColNme.IndexOf("char", StringComparison.OrdinalIgnoreCase) >= 0 Or ColNme.IndexOf("Date", StringComparison.OrdinalIgnoreCase) >= 0 Or ColNme.IndexOf("time", StringComparison.OrdinalIgnoreCase) >= 0 Or ColNme.IndexOf("timestamp", StringComparison.OrdinalIgnoreCase) >= 0 Then
                            mynum = False
                        Else
                            mynum = True
                        End If
                        Exit For
                    End If

                Next
            End If
            MyRdr = db.ExecuteSql2(MySql)
            If MyRdr.HasRows Then
                MyRdr.Read()
                If pItem2 Then
                    html = GetValue(MyRdr, "item", mynum)
                Else
                    html = GetValue(MyRdr, pItem, mynum)
                End If
            ElseIf mynum Then
                html = "0"
            Else
                html = ""
            End If
        Catch ex As Exception
            ' Only the method name is used as the message. The cause is kept as the inner
            ' exception.
            Throw New Exception("Refer", ex)

        Finally
            If MyRdr IsNot Nothing Then MyRdr.Dispose()
        End Try

        Return html


    End Function
    ''' <summary>
    ''' Runs the same query as Refer but returns the first column as a Decimal. The result is 0 when
    ''' there is no row or the value is null. No schema lookup is done.
    ''' </summary>
    Public Function Refer2(ByVal pTable As String, ByVal pItem As String, Optional ByVal pCond As String = "") As Decimal
        Dim html As Decimal = 0
        Dim pItem2 As Boolean = False
        Dim MyRdr As System.Data.Odbc.OdbcDataReader = Nothing
        Dim MySql As String = ""
        Dim DBDT As New DataTable
        If pItem.IndexOf("+") >= 0 Or pItem.IndexOf("-") >= 0 Or pItem.IndexOf("* ") >= 0 Or pItem.IndexOf("/ ") >= 0 Then
            pItem &= " As item"
        End If


        MySql = "SELECT " & pItem & " FROM " & pTable
        If pCond <> "" Then
            MySql &= " Where " & pCond
        End If
        MySql &= ";"
        Try
            MyRdr = db.ExecuteSql2(MySql)
            If MyRdr.HasRows Then
                MyRdr.Read()
                ' A non-null value is converted to Decimal. A value that cannot be converted
                ' throws and is wrapped with the method name.
                If Not MyRdr.IsDBNull(0) Then html = MyRdr(0)
            End If
        Catch ex As Exception
            Throw New Exception("Refer2 " & ex.Message, ex)

        Finally
            If MyRdr IsNot Nothing Then MyRdr.Dispose()
        End Try

        Return html
    End Function
    ''' <summary>
    ''' Reads the named column of the current row. Null gives "0" when pNum is set and "" otherwise.
    ''' Any other value uses its own ToString, so its formatting follows the value's type and the
    ''' current culture.
    ''' </summary>
    Public Function GetValue(ByVal myReader As System.Data.Odbc.OdbcDataReader, ByVal strName As String, ByVal pNum As Boolean) As String
        Dim strValue = ""
        Dim columnNo = 0
        columnNo = myReader.GetOrdinal(strName)
        If myReader.IsDBNull(columnNo) Then
            If pNum Then
                strValue = "0"
            Else
                strValue = ""
            End If
        Else
            strValue = myReader.GetValue(columnNo).ToString()
        End If
        Return strValue
    End Function
    ''' <summary>
    ''' Works like Refer2 but returns 1 when the query finds no row. The value is parsed from its
    ''' text with Decimal.Parse in the current culture. A null value turns into an empty string
    ''' there and throws, and that is rethrown as "NetRefer" with the cause kept inside.
    ''' </summary>
    Public Function NetRefer(ByVal pTable As String, ByVal pItem As String, Optional ByVal pCond As String = "") As Decimal
        Dim html As Decimal = 0
        Dim MyRdr As System.Data.Odbc.OdbcDataReader = Nothing
        Dim MySql As String = ""
        If pItem.IndexOf("+") >= 0 Or pItem.IndexOf("-") >= 0 Or pItem.IndexOf("* ") >= 0 Or pItem.IndexOf("/ ") >= 0 Then
            pItem &= " As item"
        End If

        MySql = "SELECT " & pItem & " FROM " & pTable
        If pCond <> "" Then
            MySql &= " Where " & pCond
        End If
        MySql &= ";"

        Try
            MyRdr = db.ExecuteSql2(MySql)
            If MyRdr.HasRows Then
                MyRdr.Read()
                html = Decimal.Parse(MyRdr(0).ToString())
            Else
                html = 1
            End If
        Catch ex As Exception
            Throw New Exception("NetRefer", ex)
        Finally
            If MyRdr IsNot Nothing Then MyRdr.Dispose()
        End Try

        Return html
    End Function
End Class
End Namespace
