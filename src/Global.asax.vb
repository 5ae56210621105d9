' Runs once at application start to register page routes, script and style bundles, and a Web API
' route.
Imports System
Imports System.Web
Imports System.Web.Optimization
Imports System.Web.Http
Imports System.Web.Routing
Imports System.Web.Security

Public Class Global_asax
    Inherits HttpApplication

    Sub Application_Start(ByVal sender As Object, ByVal e As EventArgs)
        ' Code that runs on application startup
        RouteConfig.RegisterRoutes(RouteTable.Routes)
        BundleConfig.RegisterBundles(BundleTable.Bundles)
        ' The id segment is optional, so a request to api/orders/list matches with no id.
        GlobalConfiguration.Configuration.Routes.MapHttpRoute("DefaultApi", "api/{controller}/{action}/{id}", New With {.id = RouteParameter.Optional})
    End Sub
End Class
