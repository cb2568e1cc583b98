' Partial web page class holding two page-level fields and an empty constructor.
Namespace KLTAN13
Partial Class 別V画面年11
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Fixed nine slots, each starting as an empty string.
    ''' </summary>
    Private gupdchk() As String = {"", "", "", "", "", "", "", "", ""}

    Dim cm As New ClsCommon

    Public Sub New()
    End Sub

End Class
End Namespace
