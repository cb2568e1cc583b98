' Shows a fixed system-error message; the return button sends the user to the login page with
' mode=error.
Namespace KLTAN13
Public Class ComErr
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        lblMess1.Text = "システムエラーが発生しました。"
        lblMess2.Text = "管理者に連絡して下さい。"
    End Sub

    Protected Sub 戻るボタン_Click(sender As Object, e As EventArgs) Handles 戻るボタン.Click
        Response.Redirect("../KLKYO/login.aspx?mode=error")
    End Sub
End Class
End Namespace
