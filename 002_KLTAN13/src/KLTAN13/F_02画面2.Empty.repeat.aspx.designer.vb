Namespace KLTAN13
Partial Public Class F_02画面2
    Inherits System.Web.UI.Page

End Class
End Namespace
