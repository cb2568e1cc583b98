' Page whose load handler is empty, so loading it runs no code.
Namespace KLTAN13
Public Class About
    Inherits Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load

    End Sub

End Class
End Namespace
