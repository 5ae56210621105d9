Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' Starts the site with the project's own start-site.sh once for all tests, and stops it at the end.
''' </summary>
Public Class SiteFixture
    Implements IDisposable

    Public Const Port As Integer = 18080
    Private ReadOnly site As Process

    Public Sub New()
        Dim root As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", ".."))
        site = Process.Start(New ProcessStartInfo("bash", $"""{Path.Combine(root, "start-site.sh")}"" {Port}") With {.UseShellExecute = False})
        Dim browser As New Browser()
        For attempt As Integer = 1 To 120
            Try
                If browser.Get("/").Contains("<nav>") Then Return
            Catch ex As AggregateException
            End Try
            Threading.Thread.Sleep(1000)
        Next
        Throw New TimeoutException("The site did not start.")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Process.Start("kill", site.Id.ToString()).WaitForExit()
        site.WaitForExit()
    End Sub
End Class

<CollectionDefinition("Site")>
Public Class SiteCollection
    Implements ICollectionFixture(Of SiteFixture)
End Class

''' <summary>
''' A visitor with its own cookies, who posts a page's forms back with their hidden fields.
''' </summary>
Public Class Browser
    Public ReadOnly Cookies As New CookieContainer()
    Private ReadOnly client As HttpClient
    Public Property Status As HttpStatusCode
    Public Property Address As Uri

    Public Sub New()
        client = New HttpClient(New HttpClientHandler() With {.CookieContainer = Cookies}) With {
            .BaseAddress = New Uri($"http://127.0.0.1:{SiteFixture.Port}/")}
    End Sub

    Public Function [Get](ByVal url As String) As String
        Return Send(client.GetAsync(url.TrimStart("/"c)))
    End Function

    ''' <summary>Posts the hidden fields of the page last read back to it, with the given fields.</summary>
    Public Function Post(ByVal page As String, ByVal fields As Dictionary(Of String, String)) As String
        Dim form As New Dictionary(Of String, String)
        For Each hidden As Match In Regex.Matches(page, "<input type=""hidden"" name=""([^""]+)"" id=""[^""]*"" value=""([^""]*)""")
            form(hidden.Groups(1).Value) = WebUtility.HtmlDecode(hidden.Groups(2).Value)
        Next
        For Each field In fields
            form(field.Key) = field.Value
        Next
        Return Send(client.PostAsync(Address, New FormUrlEncodedContent(form)))
    End Function

    Private Function Send(ByVal request As Threading.Tasks.Task(Of HttpResponseMessage)) As String
        Dim response As HttpResponseMessage = request.Result
        Status = response.StatusCode
        Address = response.RequestMessage.RequestUri
        Return response.Content.ReadAsStringAsync().Result
    End Function

    ''' <summary>The select element whose name ends with the given name.</summary>
    Public Shared Function List(ByVal page As String, ByVal name As String) As String
        Return Regex.Match(page, "<select name=""[^""]*\$" & name & """.*?</select>", RegexOptions.Singleline).Value
    End Function

    ''' <summary>The text of the selected option of that select element.</summary>
    Public Shared Function Selected(ByVal page As String, ByVal name As String) As String
        Return Regex.Match(List(page, name), "<option selected=""selected"" value=""[^""]*"">([^<]*)<").Groups(1).Value
    End Function
End Class
