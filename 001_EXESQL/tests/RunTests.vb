Imports System.Data.Odbc
Imports System.Reflection
Imports System.Text
Imports System.Windows.Forms

' frmExeSql's 実行 job, driven through the form's own code against the kl001 DSN (the project's
' PostgreSQL database kokuho). ExeSql.ini is written where the program reads it, beside
' Application.StartupPath (under the xunit runner, the runner's folder) and removed afterwards.
Public Class RunTests
    Private Const DSN As String = "DSN=kl001;"
    Private ReadOnly 作業 As String = Path.Combine(Path.GetTempPath(), "exesql_test_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly SQLフォルダ As String = Path.Combine(作業, "SQL実行フォルダ")
    Private ReadOnly ログフォルダ As String = Path.Combine(作業, "ログ")

    Private Function Ctl(f As Form, name As String) As Control
        Return CType(f.GetType().GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), Control)
    End Function

    Private Sub DB実行(sql As String)
        Using con As New OdbcConnection(DSN)
            con.Open()
            Using cmd As New OdbcCommand(sql, con)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Private Sub SQL書込(name As String, text As String)
        Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(SQLフォルダ, name)))
        File.WriteAllText(Path.Combine(SQLフォルダ, name), text, Encoding.GetEncoding("Shift_JIS"))
    End Sub

    ' Starts the form with ExeSql.ini pointing at the test folders, checks the boxes show them,
    ' clicks 実行 with DSN kl001 (and, with 再実行, once more while it runs), checks the boxes
    ' still show kl001 and the folder afterwards and returns how many message boxes had to be closed.
    Private Function 実行(Optional 再実行 As Boolean = False) As Integer
        Directory.CreateDirectory(ログフォルダ)
        Dim ini As String = Application.StartupPath & "\ExeSql.ini"
        File.WriteAllText(ini, "[SET]" & vbCrLf & "SQL_PATH=" & SQLフォルダ & vbCrLf & "LOG_PATH=" & ログフォルダ & vbCrLf)
        Dim f As New EXESQL.frmExeSql()
        Dim closed As Integer = 0
        Dim t As New Timer() With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               For Each m In Application.OpenForms.Cast(Of Form)().Where(Function(x) x IsNot f).ToList()
                                   m.Close()
                                   closed += 1
                               Next
                               If 再実行 Then 再実行 = False : CType(Ctl(f, "btnExe"), Button).PerformClick()
                           End Sub
        Try
            f.Show()
            Assert.Equal(SQLフォルダ, Ctl(f, "txtSQL").Text)
            Assert.Equal(ログフォルダ, Ctl(f, "txtLOG").Text)
            ' Under the runner, args(1) is the test assembly, not a DSN.
            Ctl(f, "txtDSN").Text = "kl001"
            t.Start()
            CType(Ctl(f, "btnExe"), Button).PerformClick()
            Assert.Equal("kl001", Ctl(f, "txtDSN").Text)
            Assert.Equal(SQLフォルダ, Ctl(f, "txtSQL").Text)
        Finally
            t.Dispose()
            f.Close()
            File.Delete(ini)
        End Try
        Return closed
    End Function

    Private Function ログ(kind As String) As String
        Dim found = Directory.GetFiles(ログフォルダ, "SQL実行_" & kind & "_*.txt")
        Return If(found.Length = 1, File.ReadAllText(found(0)), Nothing)
    End Function

    <Fact>
    Public Sub RunsEveryFileOfTheFolderOnTheDsn()
        DB実行("CREATE TABLE exesql_test_run (hcd varchar(10), memo text)")
        ' The klkyo folder beside the program runs second, on the DSN klkyo.
        Dim klkyo As String = Path.Combine(Application.StartupPath, "klkyosql")
        Try
            ' The first file takes long enough for the second click to come while the run goes on.
            SQL書込("00_待機.sql", "SELECT pg_sleep(0.5)")
            SQL書込("01_登録.sql", "/* 登録テスト" & vbCrLf & "   this line is no SQL" & vbCrLf & "*/" & vbCrLf &
                    "-- 一件目" & vbCrLf & "INSERT INTO exesql_test_run" & vbCrLf & "VALUES ('@@HCD', '一件目');" & vbCrLf)
            SQL書込("sub\02_登録.sql", "INSERT INTO exesql_test_run VALUES ('@@HCD', '二件目')")
            Directory.CreateDirectory(klkyo)
            File.WriteAllText(Path.Combine(klkyo, "03_登録.sql"), "INSERT INTO exesql_test_run VALUES ('@@HCD', '三件目')", Encoding.GetEncoding("Shift_JIS"))
            Assert.Equal(0, 実行(True))

            Dim rows As New List(Of String)
            Using con As New OdbcConnection(DSN)
                con.Open()
                Using r = New OdbcCommand("SELECT hcd || ':' || memo FROM exesql_test_run ORDER BY hcd, memo", con).ExecuteReader()
                    While r.Read() : rows.Add(r.GetString(0)) : End While
                End Using
            End Using
            Assert.Equal({"001:一件目", "001:二件目", "kyo:三件目"}, rows)
            Dim log As String = ログ("Log")
            Assert.Contains("01_登録.sql", log)
            Assert.Contains("02_登録.sql", log)
            Assert.Null(ログ("ErrLog"))
        Finally
            DB実行("DROP TABLE IF EXISTS exesql_test_run")
            Directory.Delete(作業, True)
            If Directory.Exists(klkyo) Then Directory.Delete(klkyo, True)
        End Try
    End Sub

    <Fact>
    Public Sub FailingStatementKeepsTheErrorLog()
        Try
            SQL書込("誤り.sql", "INSERT INTO exesql_test_nosuch VALUES (1)")
            Assert.Equal(1, 実行())
            Dim err As String = ログ("ErrLog")
            Assert.Contains("SQL実行エラー", err)
            Assert.Contains("誤り.sql", err)
            Assert.Contains("SQL実行エラー", ログ("Log"))
        Finally
            Directory.Delete(作業, True)
        End Try
    End Sub
End Class
