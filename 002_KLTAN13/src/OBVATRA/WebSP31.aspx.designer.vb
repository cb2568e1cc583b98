Option Strict On
Option Explicit On


Namespace OBVATRA
Partial Public Class 別N画面31
    Inherits System.Web.UI.Page

End Class
End Namespace
