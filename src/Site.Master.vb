Option Strict On
Option Explicit On

Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.Security
Imports Microsoft.AspNet.Identity

Partial Public Class SiteMaster
    Inherits MasterPage
    ''' <summary>
    ''' This name is used both for the cookie and for the view-state entry that holds the token.
    ''' </summary>
    Private Const AntiXsrfTokenKey As String = "__AntiXsrfToken"
    Private Const AntiXsrfUserNameKey As String = "__AntiXsrfUserName"
    ''' <summary>
    ''' The token for this request, set in Page_Init and compared in PreLoad on a postback.
    ''' </summary>
    Private _antiXsrfTokenValue As String

    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The code below helps to protect against XSRF attacks
        Dim requestCookie = Request.Cookies(AntiXsrfTokenKey)
        Dim requestCookieGuidValue As Guid
        ' A cookie whose value is not a GUID is treated like a missing one and replaced.
        If requestCookie IsNot Nothing AndAlso Guid.TryParse(requestCookie.Value, requestCookieGuidValue) Then
            ' Use the Anti-XSRF token from the cookie
            _antiXsrfTokenValue = requestCookie.Value
            ' ViewStateUserKey binds the page's view state to this token, so view state issued
            ' under another token fails validation.
            Page.ViewStateUserKey = _antiXsrfTokenValue
        Else
            ' Generate a new Anti-XSRF token and save to the cookie
            _antiXsrfTokenValue = Guid.NewGuid().ToString("N")
            Page.ViewStateUserKey = _antiXsrfTokenValue

            Dim responseCookie = New HttpCookie(AntiXsrfTokenKey) With {
               .HttpOnly = True,
               .Value = _antiXsrfTokenValue
            }
            ' The cookie is marked Secure only when forms authentication requires SSL and this
            ' request is HTTPS. Otherwise it must also travel over plain HTTP.
            If (FormsAuthentication.RequireSSL AndAlso Request.IsSecureConnection) Then
                responseCookie.Secure = True
            End If
            Response.Cookies.[Set](responseCookie)
        End If

        ' PreLoad runs after view state has been loaded, and the check in master_Page_PreLoad
        ' reads that view state.
        AddHandler Page.PreLoad, AddressOf master_Page_PreLoad
    End Sub

    Protected Sub master_Page_PreLoad(ByVal sender As Object, ByVal e As EventArgs)
        If Not IsPostBack Then
            ' Set Anti-XSRF token
            ViewState(AntiXsrfTokenKey) = Page.ViewStateUserKey
            ' Anonymous visitors store the empty string, so the postback comparison still matches
            ' for them.
            ViewState(AntiXsrfUserNameKey) = If(Context.User.Identity.Name, [String].Empty)
        Else
            ' Validate the Anti-XSRF token
            If DirectCast(ViewState(AntiXsrfTokenKey), String) <> _antiXsrfTokenValue OrElse DirectCast(ViewState(AntiXsrfUserNameKey), String) <> (If(Context.User.Identity.Name, [String].Empty)) Then
                Throw New InvalidOperationException("Validation of Anti-XSRF token failed.")
            End If
        End If
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load

    End Sub

    ''' <summary>
    ''' Handles the LoggingOut event by removing the application cookie, so the next request is
    ''' anonymous.
    ''' </summary>
    Protected Sub Unnamed_LoggingOut(ByVal sender As Object, ByVal e As LoginCancelEventArgs)
        Context.GetOwinContext().Authentication.SignOut(DefaultAuthenticationTypes.ApplicationCookie)
    End Sub

End Class
