Namespace KLTAN13
Partial Public Class ClsSummn

    ''' <summary>
    ''' 年報の集計（TTENKI.aspx?P=T3）から：New ClsSummn → Open → 別?更新年… → Close（月報の ClsSumm と同じ使い方）
    ''' </summary>
    Public Sub New()
        ' The connection object is created here but not connected, so Open must run before any
        ' query method of this class uses db.
        db = New OdbcDbIf
    End Sub

    ''' <summary>
    ''' データベースOPEN
    ''' </summary>
    Public Function Open() As Boolean
        Open = False
        Try
            ' Failures are rethrown with "Open " prefixed and the original as inner exception, so
            ' Open returns True or throws and never returns False.
            db.Connect("kokuho")
            Open = True
        Catch ex As Exception
            Throw New Exception("Open " & ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' 閉じる
    ''' </summary>
    Public Function Close() As Boolean
        Close = False
        Try
            db.Disconnect()
            ' db is disconnected before it is disposed, and any failure is rethrown with "Close "
            ' prefixed.
            db.Dispose()
            Close = True
        Catch ex As Exception
            Throw New Exception("Close " & ex.Message, ex)
        End Try
    End Function

End Class
End Namespace
