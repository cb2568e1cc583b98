' Declares state for a web page, with an empty constructor and fields created per page instance.
Namespace KLTAN13
Partial Public Class 別V画面年21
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
