' Holds private per-request state for the F_02画面2 page, and imports iTextSharp PDF and SQL Server
' classes.
Imports iTextSharp.text.pdf
Imports iTextSharp.text
Imports System.Data.SqlClient

Namespace KLTAN13
Partial Public Class F_02画面2
    Inherits System.Web.UI.Page

    'グローバル定数宣言
    Private guserid As String
    ''' <summary>
    ''' ASP.NET creates a new page object for each request, so these fields start at their defaults
    ''' on every postback.
    ''' </summary>
    Private gﾄﾄﾞｳﾌｹﾝﾊﾞﾝｺﾞｳ As Integer
    Private gﾎｹﾝｼｬﾊﾞﾝｺﾞｳ As Integer
    Private gﾈﾝｹﾞﾂ As DateTime
    Private gﾈﾝﾄﾞ As DateTime
    Private gdiv As Integer
    Private gmenu As String
    Private gikbn1 As Integer
    Private gikbn2 As Integer
    Private gikbn3 As Integer
    Private gskbn1 As String
    Private gskbn2 As String
    Private gskbn3 As String
    Private gchkkey As String
End Class
End Namespace
