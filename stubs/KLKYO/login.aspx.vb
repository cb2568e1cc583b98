' Stand-in for the sign-in page of the sign-in application KLKYO, which this program can't have.
' It takes the nine values the real sign-in leaves in the cookie klparam
' (userid,tcd,hcd,month yyyy/MM/dd,nendo,div,ken,gap,dbno), writes the cookie for the whole site
' and opens TMENU. The pages send users back here with mode=timeout or mode=error; the page shows it.
Namespace KLKYO
Public Class login
    Inherits System.Web.UI.Page

    Protected WithEvents mode As Label
    Protected WithEvents userid As TextBox
    Protected WithEvents tcd As TextBox
    Protected WithEvents hcd As TextBox
    Protected WithEvents tuki As TextBox
    Protected WithEvents nendo As TextBox
    Protected WithEvents div As TextBox
    Protected WithEvents ken As TextBox
    Protected WithEvents gap As TextBox
    Protected WithEvents dbno As TextBox
    Protected WithEvents signin As Button

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        mode.Text = Request.QueryString("mode")
    End Sub

    Protected Sub signin_Click(sender As Object, e As EventArgs) Handles signin.Click
        Dim cookie As New HttpCookie("klparam", String.Join(",", {userid.Text, tcd.Text, hcd.Text, tuki.Text, nendo.Text, div.Text, ken.Text, gap.Text, dbno.Text}))
        cookie.Path = "/"
        Response.Cookies.Add(cookie)
        Response.Redirect("../KLTAN13/TMENU.aspx")
    End Sub
End Class
End Namespace
