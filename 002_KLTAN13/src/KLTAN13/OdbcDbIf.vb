Imports System.Data.Odbc

Namespace KLTAN13
''' <summary>
''' データベース操作クラスです（OdbcDbIf2 を Using・Dispose と値のパラメータ渡しで使う名前）。
''' </summary>
Public Class OdbcDbIf
    Inherits OdbcDbIf2
    Implements IDisposable

    ''' <summary>SQL の ? に pValues を順に渡して実行します(DataTable)</summary>
    Public Overloads Function ExecuteSql(ByVal sql As String, ByVal pValues() As Object) As DataTable
        ' The table is filled from the adapter's SELECT command, so the columns follow whatever
        ' the SQL returns; with no matching rows, the table still has its columns but holds zero
        ' rows.
        Dim myDt As New DataTable
        Using myDa As New OdbcDataAdapter(Command(sql, pValues))
            myDa.Fill(myDt)
        End Using
        Return myDt
    End Function

    ''' <summary>SQL の ? に pValues を順に渡して実行します(OdbcDataReader)</summary>
    Public Overloads Function ExecuteSql2(ByVal sql As String, ByVal pValues() As Object) As OdbcDataReader
        ' The returned reader stays open, and the caller owns it and disposes it, as Exist in
        ' TGMENU does.
        Return Command(sql, pValues).ExecuteReader()
    End Function

    ''' <summary>SQL の ? に pValues を順に渡して実行し、処理件数を返します</summary>
    Public Overloads Function ExecuteSql5(ByVal sql As String, ByVal pValues() As Object) As Integer
        ' Using disposes the command once ExecuteNonQuery has returned the affected-row count.
        Using myCmd As OdbcCommand = Command(sql, pValues)
            Return myCmd.ExecuteNonQuery()
        End Using
    End Function

    Private Function Command(ByVal sql As String, ByVal pValues() As Object) As OdbcCommand
        ' Each command uses the inherited _con and _trn, so statements run inside any transaction
        ' opened by BeginTransaction, as Check_Exec in TCHECK relies on.
        Dim myCmd As New OdbcCommand(sql, _con, _trn)
        For Each v As Object In pValues
            ' ODBC binds parameters by position to each ?, so the empty name is never used and
            ' pValues must match the placeholders in order; a Nothing element is sent as DBNull.
            ' For example, {5, Nothing} binds 5 to the first ? and NULL to the second.
            myCmd.Parameters.AddWithValue("", If(v, DBNull.Value))
        Next
        Return myCmd
    End Function

    ''' <summary>接続を閉じます</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Both fields are cleared, so a second Dispose finds _con as Nothing and does nothing.
        If _con IsNot Nothing Then _con.Dispose()
        _con = Nothing
        _trn = Nothing
    End Sub
End Class
End Namespace
