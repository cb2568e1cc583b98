Option Strict On
Option Explicit On


Namespace KLTAN13
Partial Public Class 別N画面31
    Inherits System.Web.UI.Page

End Class
End Namespace
