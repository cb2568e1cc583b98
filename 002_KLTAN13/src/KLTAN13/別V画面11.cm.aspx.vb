Namespace KLTAN13
Partial Public Class 別V画面11
    Inherits System.Web.UI.Page

    '全チェック済フラグ(各項目毎)
    Dim gupdchk() As String = {"", "", "", "", "", "", "", "", ""}

    'クラス
    Dim cm As New ClsCommon

End Class
End Namespace
