Option Strict On
Option Explicit On

Namespace Account

    Partial Public Class Login

        Protected WithEvents ErrorMessage As Global.System.Web.UI.WebControls.PlaceHolder

        Protected WithEvents FailureText As Global.System.Web.UI.WebControls.Literal

        Protected WithEvents Email As Global.System.Web.UI.WebControls.TextBox

        Protected WithEvents Password As Global.System.Web.UI.WebControls.TextBox

        Protected WithEvents RememberMe As Global.System.Web.UI.WebControls.CheckBox
    End Class
End Namespace
