' OWIN startup entry point, named by the assembly attribute, that only calls ConfigureAuth.
Imports Microsoft.Owin
Imports Owin

<Assembly: OwinStartupAttribute(GetType(KLTAN13.Startup))> 

Namespace KLTAN13
Partial Public Class Startup
    Public Sub Configuration(app As IAppBuilder)
        ConfigureAuth(app)
    End Sub
End Class
End Namespace
