' ASP.NET page class holding a nine-entry string array and a ClsCommon instance.
Namespace KLTAN13
Partial Public Class C_01画面2
    Inherits System.Web.UI.Page

    Private gupdchk() As String = {"", "", "", "", "", "", "", "", ""}
    Private cm As New ClsCommon

    Public Sub New()
    End Sub

End Class
End Namespace
