Imports System.Security.Claims
Imports System.Threading.Tasks
Imports Microsoft.AspNet.Identity
Imports Microsoft.AspNet.Identity.EntityFramework
Imports Microsoft.AspNet.Identity.Owin
Imports Microsoft.Owin
Imports Microsoft.Owin.Security

Namespace KLTAN13
' The user, store and managers that Startup.ConfigureAuth registers per OWIN context. Sign-in
' itself happens in the separate KLKYO application, so no page here reads or writes users and the
' store ("DefaultConnection") is never opened.
Public Class ApplicationUser
    Inherits IdentityUser

    ''' <summary>
    ''' Hands this user to the manager's CreateIdentityAsync with the application-cookie
    ''' authentication type. The claims come from whatever store the manager was built on, and the
    ''' resulting identity can be issued as that cookie.
    ''' </summary>
    Public Function GenerateUserIdentityAsync(manager As UserManager(Of ApplicationUser)) As Task(Of ClaimsIdentity)
        Return manager.CreateIdentityAsync(Me, DefaultAuthenticationTypes.ApplicationCookie)
    End Function
End Class

Public Class ApplicationDbContext
    Inherits IdentityDbContext(Of ApplicationUser)

    Public Sub New()
        ' "DefaultConnection" is read as a connection-string name. throwIfV1Schema:=False lets the
        ' context open a database that still has the older Identity schema instead of throwing.
        MyBase.New("DefaultConnection", throwIfV1Schema:=False)
    End Sub

    Public Shared Function Create() As ApplicationDbContext
        Return New ApplicationDbContext()
    End Function
End Class

Public Class ApplicationUserManager
    Inherits UserManager(Of ApplicationUser)

    Public Sub New(store As IUserStore(Of ApplicationUser))
        MyBase.New(store)
    End Sub

    Public Shared Function Create(options As IdentityFactoryOptions(Of ApplicationUserManager), context As IOwinContext) As ApplicationUserManager
        ' The store wraps the ApplicationDbContext already placed on this OWIN context, so the
        ' user manager and the database context share one instance per request. That context must
        ' be registered before this runs.
        Return New ApplicationUserManager(New UserStore(Of ApplicationUser)(context.Get(Of ApplicationDbContext)()))
    End Function
End Class

Public Class ApplicationSignInManager
    Inherits SignInManager(Of ApplicationUser, String)

    Public Sub New(userManager As ApplicationUserManager, authenticationManager As IAuthenticationManager)
        MyBase.New(userManager, authenticationManager)
    End Sub

    Public Shared Function Create(options As IdentityFactoryOptions(Of ApplicationSignInManager), context As IOwinContext) As ApplicationSignInManager
        ' ApplicationUserManager must already be registered on the same context. Sign-in and
        ' sign-out go through context.Authentication.
        Return New ApplicationSignInManager(context.GetUserManager(Of ApplicationUserManager)(), context.Authentication)
    End Function
End Class
End Namespace
