' Stand-in for Syncfusion's EJ Web Forms DropDownList, which no package registry serves.
' The framework's own DropDownList does the binding, the rendering and the postback.
Namespace Syncfusion.JavaScript.Web
    Public Class DropDownList
        Inherits System.Web.UI.WebControls.DropDownList
    End Class
End Namespace
