' Partial Web Forms page part holding per-instance fields and an empty constructor.
Option Strict On
Option Explicit On

Imports System.Data.SqlClient
Namespace KLTAN13
Partial Public Class F_01画面2
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Nine slots, each starting as an empty string.
    ''' </summary>
    Dim gupdchk() As String = {"", "", "", "", "", "", "", "", ""}
    Dim cm As New ClsCommon
    Dim pm As New ClsCommon.Param_Struct

    Public Sub New()
    End Sub
End Class
End Namespace
