Namespace KLTAN13
''' <summary>
''' An error that no page catches: its details go to the program's log (LogPath) before
''' customErrors in Web.config sends the user to ComErr.
''' </summary>
Public Class Global_asax
    Inherits System.Web.HttpApplication

    Protected Sub Application_Error(ByVal sender As Object, ByVal e As EventArgs)
        Dim cm As New ClsCommon
        Dim ex As Exception = Server.GetLastError()
        cm.LogWrite(String.Format(cm.ErrorLogMessageFormat, Request.UserHostAddress, Request.Browser.Browser & Request.Browser.Version,
                                  "", Request.Path, "Application_Error", ex.Source, ex.ToString()))
    End Sub
End Class
End Namespace
