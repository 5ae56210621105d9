' Stand-in for Microsoft.AspNet.FriendlyUrls, which no package registry serves: an extensionless
' URL such as /Contact is served by the .aspx page of that path, and IsMobileView answers
' whether a request is shown in the mobile view.
Imports System.Runtime.CompilerServices
Imports System.Web
Imports System.Web.Hosting
Imports System.Web.Routing

Namespace Microsoft.AspNet.FriendlyUrls
    Public Module RouteCollectionExtensions
        <Extension()>
        Public Sub EnableFriendlyUrls(ByVal routes As RouteCollection)
            routes.Add(New FriendlyUrlRoute())
        End Sub
    End Module

    Friend Class FriendlyUrlRoute
        Inherits RouteBase

        Public Overrides Function GetRouteData(ByVal httpContext As HttpContextBase) As RouteData
            Dim path As String = httpContext.Request.AppRelativeCurrentExecutionFilePath
            If path.EndsWith("/") Then path &= "Default"
            If VirtualPathUtility.GetExtension(path) <> "" OrElse Not HostingEnvironment.VirtualPathProvider.FileExists(path & ".aspx") Then
                Return Nothing
            End If
            Return New RouteData(Me, New PageRouteHandler(path & ".aspx"))
        End Function

        Public Overrides Function GetVirtualPath(ByVal requestContext As RequestContext, ByVal values As RouteValueDictionary) As VirtualPathData
            Return Nothing
        End Function
    End Class
End Namespace

Namespace Microsoft.AspNet.FriendlyUrls.Resolvers
    Public Class WebFormsFriendlyUrlResolver
        Public Shared Function IsMobileView(ByVal httpContext As HttpContextBase) As Boolean
            Return httpContext.Request.Browser.IsMobileDevice
        End Function
    End Class
End Namespace
