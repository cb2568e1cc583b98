Imports KLTAN13

''' <summary>
''' 再計算のテストの下ごしらえ：DSN kokuho に繋ぎ、TCD 97（見本データに無い都道府県）の行だけを作って読み、
''' 前後で消します。画面の登録と同じく、トランザクションの中で呼んでコミットします。
''' </summary>
Public MustInherit Class TestDb
    Implements IDisposable

    ''' <summary>
    ''' 97 keeps these rows apart from the 99 used by the page and status tests.
    ''' </summary>
    Protected Const TCD As Integer = 97
    Protected ReadOnly db As New OdbcDbIf
    Private ReadOnly 表() As String

    Protected Sub New(ParamArray 表() As String)
        ' The subclass fixes the tables to clear at construction; the connection opens first, then
        ' leftovers from an interrupted run are removed.
        Me.表 = 表
        db.Connect("kokuho")
        片付け()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        片付け()
        ' The cleanup needs the open connection, so it runs before Disconnect.
        db.Disconnect()
        db.Dispose()
    End Sub

    Private Sub 片付け()
        For Each t As String In 表
            ' Casts TCD to text with :: and binds "97" as a string, so the match does not depend
            ' on the column's numeric type.
            db.ExecuteSql5("DELETE FROM " & t & " WHERE TCD::text = ?", New Object() {TCD.ToString})
        Next
    End Sub

    ''' <summary>表に 1 行：列, 値, 列, 値 …（TCD は 97）</summary>
    Protected Sub 行(ByVal t As String, ParamArray cv() As Object)
        Dim cols As New List(Of String) From {"TCD"}
        Dim vals As New List(Of Object) From {TCD}
        For i As Integer = 0 To cv.Length - 1 Step 2
            cols.Add(CStr(cv(i))) : vals.Add(cv(i + 1))
        Next
        ' TCD always comes first; cv holds name/value pairs, and an odd count throws when cv(i +
        ' 1) runs past the end.
        db.ExecuteSql5("INSERT INTO " & t & " (" & String.Join(",", cols) & ") VALUES (" &
                       String.Join(",", cols.Select(Function(c) "?")) & ")", vals.ToArray())
    End Sub

    ''' <summary>表の 1 列を読みます：条件は 列, 値, …（TCD は 97）</summary>
    Protected Function 値(ByVal t As String, ByVal col As String, ParamArray cv() As Object) As Object
        ' Each pair adds an equality test ANDed after TCD = ?, and the assert demands exactly one
        ' row.
        Dim conds As New List(Of String) From {"TCD = ?"}
        Dim vals As New List(Of Object) From {TCD}
        For i As Integer = 0 To cv.Length - 1 Step 2
            conds.Add(CStr(cv(i)) & " = ?") : vals.Add(cv(i + 1))
        Next
        Dim dt As DataTable = db.ExecuteSql("SELECT " & col & " FROM " & t & " WHERE " & String.Join(" AND ", conds), vals.ToArray())
        Assert.Equal(1, dt.Rows.Count)
        Return dt.Rows(0)(0)
    End Function

    ''' <summary>画面の登録のように、トランザクションの中で job を走らせてコミットします（失敗はロールバック）</summary>
    Protected Sub 登録(ByVal job As Action)
        ' The bare Throw after the rollback rethrows the original exception with its stack, so the
        ' test fails on the real error.
        db.BeginTransaction()
        Try
            job()
            db.CommitTransaction()
        Catch
            db.RollbackTransaction()
            Throw
        End Try
    End Sub
End Class
