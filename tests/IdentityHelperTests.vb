Imports System.IO
Imports System.Web
Imports Xunit

''' <summary>
''' These tests run in-process on HttpRequest and HttpResponse objects and need no running site.
''' </summary>
Public Class IdentityHelperTests
    Private Shared Function RedirectFor(ByVal returnUrl As String) As String
        ' The site root that "~/" resolves to, which ASP.NET's host sets for a running site.
        AppDomain.CurrentDomain.SetData(".appVPath", "/")
        Dim response As New HttpResponse(New StringWriter())
        ' The context pairs the response with a request for /Account/Login.
        Dim context As New HttpContext(New HttpRequest("", "http://site.test/Account/Login", ""), response)
        ' The redirect ends the response by aborting the thread. ResetAbort lets the test go on
        ' and read RedirectLocation.
        Try
            IdentityHelper.RedirectToReturnUrl(returnUrl, response)
        Catch ex As Threading.ThreadAbortException
            Threading.Thread.ResetAbort()
        End Try
        Return response.RedirectLocation
    End Function

    <Fact>
    Public Sub QueryReadersUrlBuildersAndReturnUrls()
        ' code=a%2Bb decodes to a+b. userId=a%2525b decodes to a%25b in the query and is decoded
        ' once more by the helper, giving a%b.
        Dim request As New HttpRequest("", "http://site.test:8080/Account/Manage", "providerName=Google&code=a%2Bb&userId=a%2525b")
        Assert.Equal("Google", IdentityHelper.GetProviderNameFromRequest(request))
        Assert.Equal("a+b", IdentityHelper.GetCodeFromRequest(request))
        Assert.Equal("a%b", IdentityHelper.GetUserIdFromRequest(request))
        ' The code is encoded with lowercase hex, so + becomes %2b and & becomes %26. The scheme,
        ' host and port come from the request.
        Assert.Equal("http://site.test:8080/Account/ResetPassword?code=a%2bb%26c", IdentityHelper.GetResetPasswordRedirectUrl("a+b&c", request))
        Assert.Equal("http://site.test:8080/Account/Confirm?code=x%3dy&userId=u+1", IdentityHelper.GetUserConfirmationRedirectUrl("x=y", "u 1", request))

        ' Only a local path is kept. An empty, protocol-relative or absolute URL falls back to the
        ' site root.
        Assert.Equal("/Contact?a=1", RedirectFor("/Contact?a=1"))
        Assert.Equal("/", RedirectFor(""))
        Assert.Equal("/", RedirectFor("//example.com"))
        Assert.Equal("/", RedirectFor("http://example.com/"))
    End Sub
End Class
