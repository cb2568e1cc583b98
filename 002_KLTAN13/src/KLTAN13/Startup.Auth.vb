' Sets up OWIN authentication. It first registers per-context factories for the database context,
' user manager and sign-in manager, then adds cookie middleware. The application cookie rebuilds
' the identity through the user manager at most every 30 minutes, and unauthenticated requests go
' to /Account/Login. Separate cookies hold external sign-ins, the five-minute two-factor step and
' the remembered browser. Configuration in Startup calls this once at startup.
Imports Microsoft.AspNet.Identity
Imports Microsoft.AspNet.Identity.Owin
Imports Microsoft.Owin
Imports Microsoft.Owin.Security.Cookies
Imports Owin

Namespace KLTAN13
Partial Public Class Startup
    ' 追加情報については、https://go.microsoft.com/fwlink/?LinkId=301883 を参照してください 
    Public Sub ConfigureAuth(app As IAppBuilder)
        ' データベース、マネージャー、サインイン マネージャーごとに 1 つのインスタンスを使用するように
        ' OWIN コンテキストを構成します
        app.CreatePerOwinContext(AddressOf ApplicationDbContext.Create)
        ' SecurityStampValidator fetches ApplicationUserManager from the OWIN context, so this
        ' factory must be registered for validation to work.
        app.CreatePerOwinContext(Of ApplicationUserManager)(AddressOf ApplicationUserManager.Create)
        app.CreatePerOwinContext(Of ApplicationSignInManager)(AddressOf ApplicationSignInManager.Create)

        ' OWIN Cookie 認証を使用してユーザーとその情報を検証するようにアプリケーションを構成します
        ' 参照してください: https://go.microsoft.com/fwlink/?LinkId=301864
        app.UseCookieAuthentication(New CookieAuthenticationOptions() With {
            .AuthenticationType = DefaultAuthenticationTypes.ApplicationCookie,
            .Provider = New CookieAuthenticationProvider() With {
                .OnValidateIdentity = SecurityStampValidator.OnValidateIdentity(Of ApplicationUserManager, ApplicationUser)(TimeSpan.FromMinutes(30), Function(manager, user) user.GenerateUserIdentityAsync(manager))
            },
            .LoginPath = New PathString("/Account/Login")
        })
        ' サード パーティのログイン プロバイダーを使用してログインしたユーザーのユーザー情報を一時的に格納します 
        app.UseExternalSignInCookie(DefaultAuthenticationTypes.ExternalCookie)

        ' サード パーティのログイン プロバイダーによるログイン プロセスでユーザーを検証するための情報を一時的に格納します
        app.UseTwoFactorSignInCookie(DefaultAuthenticationTypes.TwoFactorCookie, TimeSpan.FromMinutes(5))
        ' ログイン プロセスの中でログイン プロバイダーを記憶します 
        app.UseTwoFactorRememberBrowserCookie(DefaultAuthenticationTypes.TwoFactorRememberBrowserCookie)
    End Sub
End Class
End Namespace
