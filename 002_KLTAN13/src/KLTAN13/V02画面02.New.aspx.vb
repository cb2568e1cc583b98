' Partial ASP.NET page class holding per-instance fields, with a constructor that does nothing.
Imports System.Data.SqlClient

Namespace KLTAN13
Partial Public Class V02画面02
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Holds nine slots, each starting as an empty string.
    ''' </summary>
    Dim gupdchk() As String = {"", "", "", "", "", "", "", "", ""}
    Dim cm As New ClsCommon
    Dim pm As New ClsCommon.Param_Struct

    Public Sub New()
    End Sub

End Class
End Namespace
