Option Strict On
Option Explicit On

Namespace Account

    Partial Public Class Register

        Protected WithEvents ErrorMessage As Global.System.Web.UI.WebControls.Literal

        Protected WithEvents Email As Global.System.Web.UI.WebControls.TextBox

        Protected WithEvents Password As Global.System.Web.UI.WebControls.TextBox
    End Class
End Namespace
