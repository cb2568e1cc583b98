' Works out whether the current request is shown in the mobile or the desktop view using the
' FriendlyUrls resolver. It records that view and the other one in properties with private
' setters, and builds the link that switches to the other view.
Imports Microsoft.AspNet.FriendlyUrls

Namespace KLTAN13
Public Class ViewSwitcher
    Inherits System.Web.UI.UserControl
    Private m_CurrentView As String
    Private m_AlternateView As String
    Private m_SwitchUrl As String

    Protected Property CurrentView As String
        Get
            Return m_CurrentView
        End Get
        Private Set(value As String)
            m_CurrentView = value
        End Set
    End Property

    Protected Property AlternateView As String
        Get
            Return m_AlternateView
        End Get
        Private Set(value As String)
            m_AlternateView = value
        End Set
    End Property

    Protected Property SwitchUrl As String
        Get
            Return m_SwitchUrl
        End Get
        Private Set(value As String)
            m_SwitchUrl = value
        End Set
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs)
        Dim isMobile As Boolean = Resolvers.WebFormsFriendlyUrlResolver.IsMobileView(New HttpContextWrapper(Context))

        CurrentView = If(isMobile, "Mobile", "Desktop")
        AlternateView = If(isMobile, "Desktop", "Mobile")

        Dim url As String = GetRouteUrl("AspNet.FriendlyUrls.SwitchView", New With {.view = AlternateView})
        ' The raw URL of the current request is URL-encoded into ReturnUrl, so the switch route
        ' can send the user back to the same page with its query string intact.
        url += "?ReturnUrl=" & HttpUtility.UrlEncode(Request.RawUrl)

        SwitchUrl = url
    End Sub

End Class
End Namespace
