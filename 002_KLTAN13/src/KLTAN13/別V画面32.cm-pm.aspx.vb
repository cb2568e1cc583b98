' Partial ASP.NET page with fields for a nine-entry string array and two ClsCommon objects, each
' created fresh for every page instance.
Namespace KLTAN13
Partial Public Class 別V画面32
    Inherits System.Web.UI.Page

    Dim gupdchk() As String = {"", "", "", "", "", "", "", "", ""}

    Private cm As New ClsCommon

    Private pm As New ClsCommon.Param_Struct

End Class
End Namespace
