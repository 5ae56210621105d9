' Stand-in for Microsoft.AspNet.FriendlyUrls, which no package registry serves: an extensionless
' URL such as /Contact is served by the .aspx page of that path, in the mobile view with the
' page's master X.Mobile.Master in place of X.Master where that exists; the route
' "AspNet.FriendlyUrls.SwitchView" records the view a visitor chooses, and IsMobileView answers
' whether a request is shown in the mobile view.
Imports System.Runtime.CompilerServices
Imports System.Web
Imports System.Web.Hosting
Imports System.Web.Routing
Imports System.Web.UI
Imports Microsoft.AspNet.FriendlyUrls.Resolvers

Namespace Microsoft.AspNet.FriendlyUrls
    Public Module RouteCollectionExtensions
        <Extension()>
        Public Sub EnableFriendlyUrls(ByVal routes As RouteCollection)
            routes.Add(New FriendlyUrlRoute())
            routes.Add("AspNet.FriendlyUrls.SwitchView", New Route("SwitchView/{view}", New SwitchViewHandler()))
        End Sub
    End Module

    Friend Class FriendlyUrlRoute
        Inherits RouteBase

        Public Overrides Function GetRouteData(ByVal httpContext As HttpContextBase) As RouteData
            Dim path As String = httpContext.Request.AppRelativeCurrentExecutionFilePath
            If VirtualPathUtility.GetExtension(path) <> "" OrElse Not HostingEnvironment.VirtualPathProvider.FileExists(path & ".aspx") Then
                Return Nothing
            End If
            Return New RouteData(Me, New FriendlyPageRouteHandler(path & ".aspx"))
        End Function

        Public Overrides Function GetVirtualPath(ByVal requestContext As RequestContext, ByVal values As RouteValueDictionary) As VirtualPathData
            Return Nothing
        End Function
    End Class

    Friend Class FriendlyPageRouteHandler
        Inherits PageRouteHandler

        Public Sub New(ByVal virtualPath As String)
            MyBase.New(virtualPath)
        End Sub

        Public Overrides Function GetHttpHandler(ByVal requestContext As RequestContext) As IHttpHandler
            Dim page As Page = TryCast(MyBase.GetHttpHandler(requestContext), Page)
            If page IsNot Nothing AndAlso WebFormsFriendlyUrlResolver.IsMobileView(requestContext.HttpContext) Then
                AddHandler page.PreInit,
                    Sub()
                        If String.IsNullOrEmpty(page.MasterPageFile) Then Return
                        Dim mobile As String = page.MasterPageFile.Substring(0, page.MasterPageFile.Length - ".Master".Length) & ".Mobile.Master"
                        If HostingEnvironment.VirtualPathProvider.FileExists(mobile) Then page.MasterPageFile = mobile
                    End Sub
            End If
            Return page
        End Function
    End Class

    ''' <summary>
    ''' Records the view named by the route's view value for the visitor, then returns to the
    ''' ReturnUrl when it is local, else to the site root.
    ''' </summary>
    Friend Class SwitchViewHandler
        Implements IRouteHandler, IHttpHandler

        Private ReadOnly view As String

        Public Sub New(Optional ByVal view As String = Nothing)
            Me.view = view
        End Sub

        Public Function GetHttpHandler(ByVal requestContext As RequestContext) As IHttpHandler Implements IRouteHandler.GetHttpHandler
            Return New SwitchViewHandler(CStr(requestContext.RouteData.Values("view")))
        End Function

        Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
            Get
                Return False
            End Get
        End Property

        Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
            context.Response.Cookies.Set(New HttpCookie(WebFormsFriendlyUrlResolver.ViewCookie, view))
            Dim returnUrl As String = context.Request.QueryString("ReturnUrl")
            Dim isLocal As Boolean = returnUrl IsNot Nothing AndAlso returnUrl.StartsWith("/") AndAlso
                Not returnUrl.StartsWith("//") AndAlso Not returnUrl.StartsWith("/\")
            context.Response.Redirect(If(isLocal, returnUrl, "~/"))
        End Sub
    End Class
End Namespace

Namespace Microsoft.AspNet.FriendlyUrls.Resolvers
    Public Class WebFormsFriendlyUrlResolver
        Friend Const ViewCookie As String = "SwitchView"

        ''' <summary>The view the visitor chose, else the browser's own answer.</summary>
        Public Shared Function IsMobileView(ByVal httpContext As HttpContextBase) As Boolean
            Dim chosen As HttpCookie = httpContext.Request.Cookies(ViewCookie)
            If chosen IsNot Nothing Then Return chosen.Value = "Mobile"
            Return httpContext.Request.Browser.IsMobileDevice
        End Function
    End Class
End Namespace
