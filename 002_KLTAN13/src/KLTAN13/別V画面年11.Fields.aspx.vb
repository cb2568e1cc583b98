' Declares private fields shared by every part of this partial Web Forms page; ASP.NET creates a
' new page instance per request, so their values reset on each postback.
Imports System.Data.SqlClient

Namespace KLTAN13
Partial Public Class 別V画面年11
    Inherits System.Web.UI.Page


    Private gdiv As Integer
    Private gikbn2 As Integer
    Private gikbn3 As Integer
    Private gskbn1 As String
    Private gskbn2 As String
    Private gskbn3 As String
    Private gchkkey As String

    Private pm As ClsCommon.Param_Struct  '画面遷移用引数クラス

End Class
End Namespace
