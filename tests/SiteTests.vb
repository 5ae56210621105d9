Imports System.Net
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' This class shares the running site and serial execution with AccountTests through the Site
''' collection.
''' </summary>
<Collection("Site")>
Public Class SiteTests
    Private ReadOnly browser As New Browser()

    <Fact>
    Public Sub HomeAndContactRenderInsideTheMasterPage()
        Assert.Contains("<h1>Book categories</h1>", browser.Get("/"))
        Dim contact As String = browser.Get("/Contact")
        Assert.Contains("<h2>Contact</h2>", contact)
        ' The link has no extension because the friendly-URL route serves
        ' DropdownListFeatures.aspx at that path.
        Assert.Contains("<a href=""DropdownListFeatures"">Drop-down lists</a>", contact)
    End Sub

    <Fact>
    Public Sub BothListsHoldTheTwentyCategoriesWithTheirIds()
        Dim page As String = browser.Get("/DropdownListFeatures")
        For Each name As String In {"ddlRoles", "ddlMT"}
            Dim list As String = Browser.List(page, name)
            ' The option tags are counted, so each list must hold exactly 20 entries. Ids 11 and
            ' 25 pin the binding of values to texts.
            Assert.Equal(20, Regex.Matches(list, "<option").Count)
            Assert.Contains("<option value=""11"">Art</option>", list)
            Assert.Contains("<option value=""25"">Management</option>", list)
        Next
    End Sub

    <Fact>
    Public Sub APostbackKeepsTheChoiceInEachList()
        Dim page As String = browser.Get("/DropdownListFeatures")
        ' Values are looked up by their text rather than hard-coded ids.
        Dim roles As String = Regex.Match(Browser.List(page, "ddlRoles"), "<option value=""([^""]*)"">Sports<").Groups(1).Value
        Dim mt As String = Regex.Match(Browser.List(page, "ddlMT"), "<option value=""([^""]*)"">Sciences<").Groups(1).Value
        ' __EVENTTARGET names ddlMT as the control that posted back. The assertions then show that
        ' both selections came back from the posted form.
        page = browser.Post(page, New Dictionary(Of String, String) From {
            {"ctl00$MainContent$ddlRoles", roles}, {"ctl00$MainContent$ddlMT", mt}, {"__EVENTTARGET", "ctl00$MainContent$ddlMT"}})
        Assert.Equal("Sports", Browser.Selected(page, "ddlRoles"))
        Assert.Equal("Sciences", Browser.Selected(page, "ddlMT"))
    End Sub

    <Fact>
    Public Sub APostbackWithoutTheAntiXsrfCookieFails()
        Dim page As String = browser.Get("/DropdownListFeatures")
        ' Expiring the cookie sends the post without it, so Page_Init mints a new token that no
        ' longer matches the one in view state.
        browser.Cookies.GetCookies(browser.Address)("__AntiXsrfToken").Expired = True
        page = browser.Post(page, New Dictionary(Of String, String) From {{"ctl00$MainContent$ddlRoles", "14"}})
        ' The InvalidOperationException comes back as a 500 error page that includes its message.
        Assert.Equal(HttpStatusCode.InternalServerError, browser.Status)
        Assert.Contains("Validation of Anti-XSRF token failed.", page)
    End Sub

    <Fact>
    Public Sub TheStyleBundleIsServed()
        ' Bundling renders the link with a ?v= version query, and fetching that link must return
        ' the stylesheet's content.
        Dim link As String = Regex.Match(browser.Get("/"), "<link href=""([^""]+)"" rel=""stylesheet""").Groups(1).Value
        Assert.StartsWith("/Content/css?v=", link)
        Assert.Contains("font-family:sans-serif", browser.Get(link))
    End Sub

    <Fact>
    Public Sub WebApiAnswersUnderApi()
        ' A 404 carrying Web API's "no type was found" message shows that the request reached Web
        ' API routing under /api and not a page.
        Dim answer As String = browser.Get("/api/Nothing/Get")
        Assert.Equal(HttpStatusCode.NotFound, browser.Status)
        Assert.Contains("No type was found that matches the controller named 'Nothing'.", answer)
    End Sub

    <Fact>
    Public Sub APageSwitchesToTheMobileViewAndBack()
        Dim page As String = browser.Get("/Contact")
        ' The test follows the Switch to Mobile link and then Switch to Desktop. Each link records
        ' the view and redirects back to /Contact.
        For Each view As String In {"Mobile", "Desktop"}
            Dim link As String = Regex.Match(page, "<a href=""([^""]+)"">Switch to " & view & "</a>").Groups(1).Value
            ' Links in the page are HTML-encoded, so an &amp; must be decoded before the link is
            ' followed.
            page = browser.Get(WebUtility.HtmlDecode(link))
            Assert.Equal("/Contact", browser.Address.AbsolutePath)
            Assert.Contains("<h2>Contact</h2>", page)
            ' The test expects the form id ctl00_form1 to appear in the mobile view only, which
            ' shows which master page was used.
            Assert.Equal(view = "Mobile", page.Contains("id=""ctl00_form1"""))
            Assert.Contains(view & " view |", page)
        Next
    End Sub

    <Fact>
    Public Sub SwitchingViewsNeverLeavesTheSite()
        ' %2F%2Fexample.com%2F decodes to //example.com/. It starts with //, so SwitchViewHandler
        ' treats it as not local and redirects to ~/.
        browser.Get("/SwitchView/Mobile?ReturnUrl=%2F%2Fexample.com%2F")
        ' Address is the final URI after HttpClient has followed the redirect.
        Assert.Equal(New Uri($"http://127.0.0.1:{SiteFixture.Port}/"), browser.Address)
    End Sub
End Class
