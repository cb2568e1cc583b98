Namespace KLTAN13
Partial Public Class ViewSwitcher

End Class
End Namespace
