Imports System.Net
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' The Site collection shares one running site with SiteTests, and xUnit does not run tests in the
''' same collection in parallel.
''' </summary>
<Collection("Site")>
Public Class AccountTests
    ''' <summary>
    ''' xUnit creates a new instance for each test, so each test gets fresh cookies.
    ''' </summary>
    Private ReadOnly browser As New Browser()

    ''' <summary>Fills in and sends the form of the page last read, with its submit button.</summary>
    Private Shared Function Submit(ByVal visitor As Browser, ByVal page As String, ByVal button As String, ByVal ParamArray fields As String()) As String
        Dim form As New Dictionary(Of String, String)
        ' The button's generated name is found by its value, for example value="Register". Posting
        ' that name makes ASP.NET raise the button's click.
        form(Regex.Match(page, "<input type=""submit"" name=""([^""]+)"" value=""" & button & """").Groups(1).Value) = button
        For i As Integer = 0 To fields.Length - 1 Step 2
            ' fields holds name and value pairs. Each name is prefixed with the master page's
            ' naming containers, so "Email" becomes ctl00$MainContent$Email.
            form("ctl00$MainContent$" & fields(i)) = fields(i + 1)
        Next
        Return visitor.Post(page, form)
    End Function

    Private Function Register(ByVal email As String, ByVal password As String, ByVal confirmation As String) As String
        Return Submit(browser, browser.Get("/Account/Register"), "Register", "Email", email, "Password", password, "ConfirmPassword", confirmation)
    End Function

    Private Shared Function SignedIn(ByVal visitor As Browser) As Boolean
        ' "Signed in" means the .AspNet.ApplicationCookie identity cookie exists for the current
        ' site address.
        Return visitor.Cookies.GetCookies(visitor.Address)(".AspNet.ApplicationCookie") IsNot Nothing
    End Function

    <Fact>
    Public Sub RegisteringSignsTheNewUserIn()
        Dim page As String = Register("ann@example.com", "secret1", "secret1")
        Assert.Contains("Hello, ann@example.com!", page)
        Assert.True(SignedIn(browser))
    End Sub

    <Fact>
    Public Sub LoggingOffAndLoggingInAgain()
        Dim page As String = Register("bob@example.com", "secret2", "secret2")
        ' The Log off link posts back through __doPostBack with HTML-encoded quotes, and group 1
        ' is that control's event target.
        Dim logOff As String = Regex.Match(page, "__doPostBack\(&#39;([^&]+)&#39;,&#39;&#39;\)"">Log off").Groups(1).Value
        ' Posting with that event target raises the master page's LoggingOut handler.
        page = browser.Post(page, New Dictionary(Of String, String) From {{"__EVENTTARGET", logOff}})
        Assert.Contains(">Log in</a>", page)
        Assert.DoesNotContain("Hello,", page)
        Assert.False(SignedIn(browser))

        ' The ReturnUrl %2FContact decodes to /Contact, which is where login must land.
        page = Submit(browser, browser.Get("/Account/Login?ReturnUrl=%2FContact"), "Log in", "Email", "bob@example.com", "Password", "secret2")
        Assert.Equal("/Contact", browser.Address.AbsolutePath)
        Assert.Contains("Hello, bob@example.com!", page)
    End Sub

    <Fact>
    Public Sub AWrongPasswordSignsNobodyIn()
        Register("cid@example.com", "secret3", "secret3")
        ' A new visitor is used so that the cookie set during registration cannot make the
        ' assertion pass.
        Dim visitor As New Browser()
        Dim page As String = Submit(visitor, visitor.Get("/Account/Login"), "Log in", "Email", "cid@example.com", "Password", "wrong3")
        Assert.Contains("Invalid login attempt", page)
        Assert.False(SignedIn(visitor))
    End Sub

    <Fact>
    Public Sub RegisteringRefusesBadPasswords()
        ' The first attempt has mismatched fields. The second has a five-character password that
        ' matches in both fields.
        Dim page As String = Register("dee@example.com", "secret4", "secret5")
        Assert.Contains("The password and confirmation password do not match.", page)
        page = Register("dee@example.com", "short", "short")
        Assert.Contains("Passwords must be at least 6 characters.", page)
        Assert.False(SignedIn(browser))
    End Sub
End Class
