Namespace KLTAN13
Partial Public Class 別N画面31
    Inherits System.Web.UI.Page

    '変数定義
    ''' <summary>
    ''' Every name in this list is Integer; fields reset with each request's new page.
    ''' </summary>
    Dim gdiv As Integer
    Dim gikbn2, gikbn3 As Integer
    Dim gskbn1, gskbn2, gskbn3 As String
    Dim gchkkey As String
End Class
End Namespace
