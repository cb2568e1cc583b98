' Adds fields to the partial page class; ASP.NET builds a new page per request, so they reset each
' postback.
Imports System.Data.OleDb
Imports System.Data.Common
Imports System.Data.SqlClient

Namespace KLTAN13
Partial Public Class V03画面02
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Nine slots, all starting as empty strings.
    ''' </summary>
    Dim gupdchk() As String = {"", "", "", "", "", "", "", "", ""}   '更新チェック用フラグ格納用
    Dim cm As New ClsCommon
    Dim pm As New ClsCommon.Param_Struct

End Class
End Namespace
