Option Strict On
Option Explicit On

Namespace KLTAN13
Partial Public Class About
End Class
End Namespace
