Imports System
Imports System.IO
Imports System.IO.IsolatedStorage
Imports System.Linq
Imports System.Web
Imports System.Web.Http
Imports System.Security.Claims
Imports System.Threading.Tasks
Imports Microsoft.AspNet.Identity
Imports Microsoft.AspNet.Identity.EntityFramework
Imports Microsoft.AspNet.Identity.Owin
Imports Microsoft.Owin
Imports Microsoft.Owin.Security.Cookies
Imports Owin

''' <summary>
''' OWIN startup class whose only job is wiring authentication.
''' </summary>
Public Class Startup

        ''' <summary>
        ''' The per-request factories must come before the cookie middleware, because its stamp
        ''' validator resolves ApplicationUserManager from the OWIN context.
        ''' </summary>
        Public Sub ConfigureAuth(ByVal app As IAppBuilder)
            ' Configure the db context, user manager and signin manager to use a single instance per request
            app.CreatePerOwinContext(Of ApplicationDbContext)(AddressOf ApplicationDbContext.Create)
            app.CreatePerOwinContext(Of ApplicationUserManager)(AddressOf ApplicationUserManager.Create)
            ' The application cookie rechecks the security stamp every 30 minutes and rebuilds the
            ' identity, so a changed stamp ends the sign-in within that window. The two-factor
            ' cookie lasts 5 minutes.
            app.CreatePerOwinContext(Of ApplicationSignInManager)(AddressOf ApplicationSignInManager.Create)
            ' Enable the application to use a cookie to store information for the signed in user
            app.UseCookieAuthentication(New CookieAuthenticationOptions() With {
                                                                        .AuthenticationType = DefaultAuthenticationTypes.ApplicationCookie,
                                                                        .Provider = New CookieAuthenticationProvider() With {
                                                                            .OnValidateIdentity = SecurityStampValidator.OnValidateIdentity(Of ApplicationUserManager, ApplicationUser)(TimeSpan.FromMinutes(30), Function(manager, user) user.GenerateUserIdentityAsync(manager))
                                                                        },
                                                                        .LoginPath = New PathString("/Account/Login")
                                                                    })
            ' Use a cookie to temporarily store information about a user logging in with a third party login provider
            app.UseExternalSignInCookie(DefaultAuthenticationTypes.ExternalCookie)
            ' Enables the application to temporarily store user information when they are verifying the second factor in the two-factor authentication process.
            app.UseTwoFactorSignInCookie(DefaultAuthenticationTypes.TwoFactorCookie, TimeSpan.FromMinutes(5))
            ' Enables the application to remember the second login verification factor such as phone or email.
            ' Once you check this option, your second step of verification during the login process will be remembered on the device where you logged in from.
            ' This is similar to the RememberMe option when you log in.
            app.UseTwoFactorRememberBrowserCookie(DefaultAuthenticationTypes.TwoFactorRememberBrowserCookie)
        End Sub

        Public Sub Configuration(ByVal app As IAppBuilder)
            ConfigureAuth(app)
        End Sub
    End Class

    Public Class ApplicationUser
        Inherits IdentityUser


        Public Sub New()
    End Sub

        Public Function GenerateUserIdentity(ByVal manager As ApplicationUserManager) As ClaimsIdentity
            ' Note the authenticationType must match the one defined in CookieAuthenticationOptions.AuthenticationType
            Return manager.CreateIdentity(Me, DefaultAuthenticationTypes.ApplicationCookie)
    End Function
        ''' <summary>
        ''' Wraps the synchronous build in a completed task so the stamp validator, which expects a
        ''' Task, can call it.
        ''' </summary>
        Public Function GenerateUserIdentityAsync(ByVal manager As ApplicationUserManager) As Task(Of ClaimsIdentity)
            Return Task.FromResult(GenerateUserIdentity(manager))
    End Function
End Class

    Public Class ApplicationDbContext
        Inherits IdentityDbContext(Of ApplicationUser)


        Public Sub New()
            ' DefaultConnection is resolved as a connection string name from configuration.
            MyBase.New("DefaultConnection", throwIfV1Schema:=False)
        End Sub


        ''' <summary>
        ''' Factory for CreatePerOwinContext, so each request gets its own context, disposed at the
        ''' end of the request.
        ''' </summary>
        Public Shared Function Create() As ApplicationDbContext
            Return New ApplicationDbContext()
        End Function
    End Class

    ''' <summary>
    ''' Query-string keys and URL helpers shared by the account pages.
    ''' </summary>
    Public Class IdentityHelper
        ' Used for XSRF when linking external logins
        Public Const XsrfKey As String = "xsrfKey"

        Public Const ProviderNameKey As String = "providerName"

        Public Const CodeKey As String = "code"

        Public Const UserIdKey As String = "userId"

        Public Shared Function GetProviderNameFromRequest(ByVal request As HttpRequest) As String
            ' Returns Nothing when the key is absent from the query string.
            Return request.QueryString(ProviderNameKey)
        End Function

        Public Shared Function GetCodeFromRequest(ByVal request As HttpRequest) As String
            Return request.QueryString(CodeKey)
        End Function

        Public Shared Function GetUserIdFromRequest(ByVal request As HttpRequest) As String
            ' QueryString has already decoded the value once, so this decodes it a second time.
            ' For example, a raw a%2525b becomes a%25b and then a%b.
            Return HttpUtility.UrlDecode(request.QueryString(UserIdKey))
        End Function

        Public Shared Function GetResetPasswordRedirectUrl(ByVal code As String, ByVal request As HttpRequest) As String
            ' Encoding keeps characters such as + and & in the code from being read as query
            ' syntax.
            Dim relativeUrl As String = "/Account/ResetPassword?code=" & HttpUtility.UrlEncode(code)
            Return New Uri(request.Url, relativeUrl).AbsoluteUri
        End Function

        Public Shared Function GetUserConfirmationRedirectUrl(ByVal code As String, ByVal userId As String, ByVal request As HttpRequest) As String
            ' Both values are encoded separately so each survives as one query parameter.
            Dim relativeUrl As String = "/Account/Confirm?code=" & HttpUtility.UrlEncode(code) & "&userId=" & HttpUtility.UrlEncode(userId)
            Return New Uri(request.Url, relativeUrl).AbsoluteUri
        End Function

        Private Shared Function IsLocalUrl(ByVal url As String) As Boolean
            Return Not String.IsNullOrEmpty(url) AndAlso
                ((url(0) = "/"c AndAlso (url.Length = 1 OrElse (url(1) <> "/"c AndAlso url(1) <> "\"c))) OrElse
                 (url.Length > 1 AndAlso url(0) = "~"c AndAlso url(1) = "/"c))
        End Function

        Public Shared Sub RedirectToReturnUrl(ByVal returnUrl As String, ByVal response As HttpResponse)
            If Not String.IsNullOrEmpty(returnUrl) AndAlso IsLocalUrl(returnUrl) Then
                ' Redirect with a single argument ends the response, so nothing after this call
                ' runs for the request.
                response.Redirect(returnUrl)
            Else
                ' Any empty or non-local return URL falls back to the application root.
                response.Redirect("~/")
            End If
        End Sub
    End Class
