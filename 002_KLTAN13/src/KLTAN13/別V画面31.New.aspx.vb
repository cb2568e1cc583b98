' Partial web page class whose fields are created for each page instance; the constructor adds
' nothing.
Namespace KLTAN13
Partial Public Class 別V画面31
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Nine slots, each starting as an empty string.
    ''' </summary>
    Private gupdchk() As String = {"", "", "", "", "", "", "", "", ""}
    Private cm As New ClsCommon
    Private pm As New ClsCommon.Param_Struct

    Public Sub New()
    End Sub

End Class
End Namespace
