' Partial ASP.NET page class whose fields are set up with each new page instance.
Namespace KLTAN13
Partial Public Class F_02画面2
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Nine slots, each starting as an empty string rather than Nothing.
    ''' </summary>
    Dim gupdchk() As String = {"", "", "", "", "", "", "", "", ""}

    Dim cm As New ClsCommon

    Dim pm As New ClsCommon.Param_Struct

    Public Sub New()
    End Sub

End Class
End Namespace
