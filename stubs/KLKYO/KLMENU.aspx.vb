' Stand-in for the menu of the sign-in application KLKYO, where TMENU's 終了 leads: it only links
' back to the stand-in sign-in page (markup KLMENU.aspx).
Namespace KLKYO
Public Class KLMENU
    Inherits System.Web.UI.Page
End Class
End Namespace
