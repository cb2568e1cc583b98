' Adds to a web page class one field holding a database interface object.
Imports System.Data.Odbc
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports ConnOracle

Namespace KLTAN13
Partial Public Class LanvotroClass
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Created with each page instance, so every instance gets its own object.
    ''' </summary>
    Dim db As New OdbcDbIf

End Class
End Namespace
