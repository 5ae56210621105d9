Option Strict On
Option Explicit On

Partial Public Class DropdownListFeatures
    
    '''<summary>
    '''ddlRoles control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlRoles As Global.Syncfusion.JavaScript.Web.DropDownList
    
    '''<summary>
    '''ddlMT control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlMT As Global.Syncfusion.JavaScript.Web.DropDownList
End Class
