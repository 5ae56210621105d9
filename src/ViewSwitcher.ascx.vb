' On each load, works out whether the mobile or the desktop view is showing and builds a link that
' switches to the other view and then returns to the current address.
Imports System
Imports System.Web
Imports System.Web.UI

Imports Microsoft.AspNet.FriendlyUrls.Resolvers

Public Class ViewSwitcher
    Inherits UserControl

    Private m_CurrentView As String
    Protected Property CurrentView() As String
        Get
            Return m_CurrentView
        End Get
        Private Set(ByVal value As String)
            m_CurrentView = value
        End Set
    End Property
    Private m_AlternateView As String
    Protected Property AlternateView() As String
        Get
            Return m_AlternateView
        End Get
        Private Set(ByVal value As String)
            m_AlternateView = value
        End Set
    End Property
    Private m_SwitchUrl As String
    Protected Property SwitchUrl() As String
        Get
            Return m_SwitchUrl
        End Get
        Private Set(ByVal value As String)
            m_SwitchUrl = value
        End Set
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs)
        ' The FriendlyUrls resolver decides the current view from the request context, and
        ' CurrentView and AlternateView are always set to opposite values.
        Dim isMobile As Boolean = WebFormsFriendlyUrlResolver.IsMobileView(New HttpContextWrapper(Context))
        CurrentView = If(isMobile, "Mobile", "Desktop")
        AlternateView = If(isMobile, "Desktop", "Mobile")
        ' Uses the named switch route with view set to the other mode, then adds ReturnUrl with
        ' the encoded raw URL. From /Contact on desktop, view is Mobile and the query is
        ' ReturnUrl=%2fContact.
        Dim url As String = GetRouteUrl("AspNet.FriendlyUrls.SwitchView", New With {.view = AlternateView})
        url += "?ReturnUrl=" & HttpUtility.UrlEncode(Request.RawUrl)
        SwitchUrl = url
    End Sub
End Class
