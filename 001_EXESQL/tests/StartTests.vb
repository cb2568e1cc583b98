Imports System.Reflection
Imports System.Windows.Forms

Public Class StartTests
    <Fact>
    Public Sub FormOpensWithDefaultPaths()
        Dim f As New EXESQL.frmExeSql()
        f.Show()
        Dim txtSQL = CType(GetType(EXESQL.frmExeSql).GetField("_txtSQL", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), TextBox)
        Assert.EndsWith("sql", txtSQL.Text)
        f.Close()
    End Sub
End Class
