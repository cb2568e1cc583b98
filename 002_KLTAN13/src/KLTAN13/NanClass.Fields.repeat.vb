' Gives each NanClass page object its own OdbcDbIf instance, created when the page is constructed.
Imports System.Data.Odbc
Imports System.Web.Configuration
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports System.Web.UI

Namespace KLTAN13
Partial Public Class NanClass
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Private, but reachable from every partial file of NanClass.
    ''' </summary>
    Private db As New OdbcDbIf

End Class
End Namespace
