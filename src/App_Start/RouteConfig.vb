Imports System.Web.Routing
Imports Microsoft.AspNet.FriendlyUrls

Public Module RouteConfig
    Sub RegisterRoutes(ByVal routes As RouteCollection)
        ' Serves paths such as /Contact from their .aspx pages, and adds the SwitchView/{view}
        ' route.
        routes.EnableFriendlyUrls()
    End Sub
End Module
