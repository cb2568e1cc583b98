' Stands in for Microsoft.AspNet.FriendlyUrls.Resolvers.WebFormsFriendlyUrlResolver, which cannot
' be had here: only IsMobileView, which ViewSwitcher calls. The view is the mobile one when the
' browser says it is a mobile device.
Imports System.Web

Namespace Microsoft.AspNet.FriendlyUrls.Resolvers
    Public Class WebFormsFriendlyUrlResolver
        Public Shared Function IsMobileView(ByVal httpContext As HttpContextBase) As Boolean
            Return httpContext.Request.Browser.IsMobileDevice
        End Function
    End Class
End Namespace
