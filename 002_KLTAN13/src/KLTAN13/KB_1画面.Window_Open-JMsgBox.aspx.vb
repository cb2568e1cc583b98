' Opens a URL in a new browser window and shows an alert dialog; both work by registering inline
' JavaScript blocks that run when the page reaches the client.
Imports System.Data.Odbc

Namespace KLTAN13
Partial Public Class KB_1画面
    Inherits System.Web.UI.Page

    Private Sub Window_Open(ByVal pName As String, Optional pTitle As String = "印刷画面")
        'WindowOpen
        Dim rnd As New Random
        ' Next(99999) yields 0 to 99998, so the five-digit key lets several windows opened in one
        ' request register under different script keys.
        Dim nKey As Integer = rnd.Next(99999)
        ClientScript.RegisterStartupScript(Me.GetType(), "Key" & nKey.ToString("00000"), "<script type='text/javascript'>window.open('" & pName & "','" & pTitle & "','scrollbars=yes,left=0,top=0,resizable=yes,width=900,height=750')</script>")
    End Sub

    Private Sub JMsgBox(pMsg1 As String, pMsg2 As String)
        ' Line breaks and both quote kinds are stripped so the text cannot end the single-quoted
        ' JavaScript literal.
        pMsg2 = pMsg2.Replace(vbCr, "").Replace(vbLf, "").Replace("'", "").Replace(Chr(34), "")
        ' The fixed key "Mess1" means only the first message registered in a request is emitted.
        ClientScript.RegisterClientScriptBlock(Me.GetType(), "Mess1", "<script type='text/javascript'>alert('" & pMsg1 & "\n" & pMsg2 & "'); </script>")
    End Sub
End Class
End Namespace
