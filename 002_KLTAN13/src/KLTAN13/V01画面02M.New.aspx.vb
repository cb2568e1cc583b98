' Declares part of an ASP.NET page whose fields start fresh with each new page instance.
Namespace KLTAN13
Partial Public Class V01画面02M
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Nine strings, each starting empty.
    ''' </summary>
    Dim gupdchk() As String = {"", "", "", "", "", "", "", "", ""}
    Private cm As New ClsCommon
    Private pm As New ClsCommon.Param_Struct

    Public Sub New()
    End Sub

End Class
End Namespace
