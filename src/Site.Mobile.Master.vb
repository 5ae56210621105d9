' Code-behind for the mobile master page; its Load handler runs no code.
Imports System
Imports System.Web
Imports System.Web.UI

Partial Public Class Site_Mobile
    Inherits MasterPage

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
    End Sub
End Class
