' Stands in for AjaxControlToolkit.ModalPopupExtender, which cannot be had here. It shows the panel
' named by PopupControlID in the middle of the window over a background of BackgroundCssClass:
' in the browser when TargetControlID is clicked (OkControlID and CancelControlID close it there),
' and from the server for the response in which Show is called; Hide closes it again, also after
' a partial (UpdatePanel) postback.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace AjaxControlToolkit
    Public Class ModalPopupExtender
        Inherits Control

        Private m_Show As Boolean?

        Public Property TargetControlID As String
        Public Property PopupControlID As String
        Public Property BackgroundCssClass As String
        Public Property OkControlID As String
        Public Property CancelControlID As String
        Public Property DropShadow As Boolean

        Public Sub Show()
            m_Show = True
        End Sub

        Public Sub Hide()
            m_Show = False
        End Sub

        Private Function Script(ByVal shown As Boolean) As String
            Dim d As String = If(shown, "block", "none")
            Return "document.getElementById('" & ClientID & "_bg').style.display='" & d & "';" &
                   "document.getElementById('" & NamingContainer.FindControl(PopupControlID).ClientID & "').style.display='" & d & "';"
        End Function

        Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
            MyBase.OnPreRender(e)
            Dim popup As WebControl = CType(NamingContainer.FindControl(PopupControlID), WebControl)
            ' Mono joins a new style to one from the markup without a ";" between them.
            If popup.Style.Value <> "" Then popup.Style.Value = popup.Style.Value.TrimEnd(";"c) & ";"
            popup.Style("position") = "fixed"
            popup.Style("left") = "50%"
            popup.Style("top") = "50%"
            popup.Style("transform") = "translate(-50%,-50%)"
            popup.Style("z-index") = "10001"
            popup.Style("display") = If(m_Show = True, "block", "none")
            If DropShadow Then popup.Style("box-shadow") = "5px 5px 5px #808080"

            SetClick(TargetControlID, True)
            SetClick(OkControlID, False)
            SetClick(CancelControlID, False)
            ' After a partial postback the popup may lie outside the part that is drawn again.
            If m_Show.HasValue Then
                ScriptManager.RegisterStartupScript(Page, GetType(ModalPopupExtender), ClientID, Script(m_Show.Value), True)
            End If
        End Sub

        Private Sub SetClick(ByVal id As String, ByVal shown As Boolean)
            If id = "" Then Exit Sub
            CType(NamingContainer.FindControl(id), WebControl).Attributes("onclick") = Script(shown) & "return false;"
        End Sub

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            writer.Write("<div id=""" & ClientID & "_bg"" class=""" & BackgroundCssClass &
                         """ style=""position:fixed;left:0;top:0;width:100%;height:100%;z-index:10000;display:" &
                         If(m_Show = True, "block", "none") & """></div>")
        End Sub
    End Class
End Namespace
