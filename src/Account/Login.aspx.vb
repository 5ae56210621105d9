Imports System
Imports System.Web
Imports System.Web.UI
Imports Microsoft.AspNet.Identity.Owin

Namespace Account
    ''' <summary>
    ''' Signs a user in with email and password, then returns to the ReturnUrl.
    ''' </summary>
    Partial Public Class Login
        Inherits Page

        ''' <summary>
        ''' On a valid postback, checks the credentials through the OWIN sign-in manager, then
        ''' either redirects to the ReturnUrl query value or shows a failure message.
        ''' </summary>
        Protected Sub LogIn(ByVal sender As Object, ByVal e As EventArgs)
            If IsValid Then
                Dim signInManager = Context.GetOwinContext().Get(Of ApplicationSignInManager)()
                ' Failed attempts here are not counted toward account lockout, and RememberMe
                ' decides whether the sign-in cookie persists.
                Dim result = signInManager.PasswordSignIn(Email.Text, Password.Text, RememberMe.Checked, shouldLockout:=False)
                If result = SignInStatus.Success Then
                    IdentityHelper.RedirectToReturnUrl(Request.QueryString("ReturnUrl"), Response)
                Else
                    ' Every status other than Success gets this same generic message.
                    FailureText.Text = "Invalid login attempt"
                    ErrorMessage.Visible = True
                End If
            End If
        End Sub
    End Class
End Namespace
