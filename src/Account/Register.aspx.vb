Imports System
Imports System.Web
Imports System.Web.UI
Imports Microsoft.AspNet.Identity
Imports Microsoft.AspNet.Identity.Owin

Namespace Account
    ''' <summary>
    ''' Creates a user with email and password, signs the user in and returns to the ReturnUrl.
    ''' </summary>
    Partial Public Class Register
        Inherits Page

        Protected Sub CreateUser_Click(ByVal sender As Object, ByVal e As EventArgs)
            ' IsValid reflects the page's validators, so a failed check leaves the form shown with
            ' no user created.
            If Not IsValid Then Return
            Dim manager = Context.GetOwinContext().GetUserManager(Of ApplicationUserManager)()
            ' The email is used as both the user name and the email address.
            Dim user = New ApplicationUser() With {.UserName = Email.Text, .Email = Email.Text}
            ' On failure nothing is stored and result.Errors holds the reasons, for example a
            ' password that is too short.
            Dim result As IdentityResult = manager.Create(user, Password.Text)
            If result.Succeeded Then
                ' The sign-in uses a session cookie that is not persistent. It happens before the
                ' redirect so that the cookie goes out with the redirect response.
                Context.GetOwinContext().Get(Of ApplicationSignInManager)().SignIn(user, isPersistent:=False, rememberBrowser:=False)
                IdentityHelper.RedirectToReturnUrl(Request.QueryString("ReturnUrl"), Response)
            Else
                ' All error messages are joined with spaces into one line.
                ErrorMessage.Text = String.Join(" ", result.Errors)
            End If
        End Sub
    End Class
End Namespace
