' Partial page class holding nine empty check strings and two ClsCommon objects, created per page
' instance.
Namespace KLTAN13
Partial Public Class V04画面02
    Inherits System.Web.UI.Page

    '新規更新チェック
    Private gupdchk() As String = {"", "", "", "", "", "", "", "", ""}
    Dim cm As New ClsCommon
    Dim pm As New ClsCommon.Param_Struct

    Public Sub New()
    End Sub

End Class
End Namespace
