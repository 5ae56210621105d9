' Fills the drop-down lists ddlRoles and ddlMT from the same twenty hard-coded entries, and only
' on the first request. Page_Load calls loadRole and loadMT. Each of them builds a list of its own
' nested item class and binds it by property name, so the text and value field strings must match
' those property names. The two selection-change handlers are empty.
Imports System
Imports System.Collections.Generic
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class DropdownListFeatures
    Inherits Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Binding only when IsPostBack is False keeps the user's choice. Calling DataBind again on
        ' a postback would rebuild the items and reset the selection.
        If Not Page.IsPostBack Then
            loadRole()
            loadMT()
        End If
    End Sub

    ''' <summary>
    ''' Item type bound to ddlMT: MT becomes each option's value and Naziv its text. loadMT binds
    ''' neither parentId nor sprite.
    ''' </summary>
    Public Class stateLists
        Public Property MT As Integer
        Public Property parentId As String
        Public Property Naziv As String
        Public Property sprite As String

        Public Sub New(ByVal cvalue As Integer, ByVal cid As String, ByVal ctext As String, ByVal sprt As String)
            MT = cvalue
            parentId = cid
            Naziv = ctext
            sprite = sprt
        End Sub
    End Class
    ''' <summary>
    ''' Item type bound to ddlRoles, shaped like stateLists: RoleId gives the value and RoleName the
    ''' text.
    ''' </summary>
    Public Class CountryLists
        Public Property RoleId As Integer
        Public Property parentId As String
        Public Property RoleName As String
        Public Property sprite As String

        Public Sub New(ByVal cvalue As Integer, ByVal cid As String, ByVal ctext As String, ByVal sprt As String)
            RoleId = cvalue
            parentId = cid
            RoleName = ctext
            sprite = sprt
        End Sub
    End Class

    ''' <summary>
    ''' Builds twenty entries with ids 11 to 30 in order, grouped by the parentId letters a to e,
    ''' and binds them to ddlRoles.
    ''' </summary>
    Sub loadRole()
        Dim states As List(Of CountryLists) = New List(Of CountryLists)()
        states.Add(New CountryLists(11, "a", "Art", "flag-dz"))
        states.Add(New CountryLists(12, "a", "Architecture", "flag-am"))
        states.Add(New CountryLists(13, "a", "Biographies", "flag-bd"))
        states.Add(New CountryLists(14, "a", "Business", "flag-cu"))
        states.Add(New CountryLists(15, "b", "ComputerIT", "flag-dk"))
        states.Add(New CountryLists(16, "b", "Comics", "flag-eg"))
        states.Add(New CountryLists(17, "c", "Cookery", "flag-fi"))
        states.Add(New CountryLists(18, "c", "Environment", "flag-in"))
        states.Add(New CountryLists(19, "c", "Fiction", "flag-my"))
        states.Add(New CountryLists(20, "d", "Health", "flag-nz"))
        states.Add(New CountryLists(21, "d", "Humanities", "flag-no"))
        states.Add(New CountryLists(22, "d", "Language", "flag-pl"))
        states.Add(New CountryLists(23, "e", "Literature", "flag-ro"))
        states.Add(New CountryLists(24, "e", "Memoirs", "flag-sg"))
        states.Add(New CountryLists(25, "e", "Management", "flag-th"))
        states.Add(New CountryLists(26, "e", "Professional", "flag-ua"))
        states.Add(New CountryLists(27, "e", "Reference", "flag-ua"))
        states.Add(New CountryLists(28, "e", "Spirituality", "flag-ua"))
        states.Add(New CountryLists(29, "e", "Sports", "flag-ua"))
        states.Add(New CountryLists(30, "e", "Sciences", "flag-ua"))

        ' The field names are looked up when DataBind runs, so renaming RoleName or RoleId without
        ' changing these strings fails at run time, not at compile time. The integer id becomes
        ' the option's string value, so the Art entry shows "Art" with the value "11".
        ddlRoles.DataSource = states
        ddlRoles.DataTextField = "RoleName"
        ddlRoles.DataValueField = "RoleId"
        ddlRoles.DataBind()
    End Sub

    ''' <summary>
    ''' Binds the same twenty entries as loadRole to ddlMT, using the stateLists item type.
    ''' </summary>
    Sub loadMT()
        Dim states As List(Of stateLists) = New List(Of stateLists)()
        states.Add(New stateLists(11, "a", "Art", "flag-dz"))
        states.Add(New stateLists(12, "a", "Architecture", "flag-am"))
        states.Add(New stateLists(13, "a", "Biographies", "flag-bd"))
        states.Add(New stateLists(14, "a", "Business", "flag-cu"))
        states.Add(New stateLists(15, "b", "ComputerIT", "flag-dk"))
        states.Add(New stateLists(16, "b", "Comics", "flag-eg"))
        states.Add(New stateLists(17, "c", "Cookery", "flag-fi"))
        states.Add(New stateLists(18, "c", "Environment", "flag-in"))
        states.Add(New stateLists(19, "c", "Fiction", "flag-my"))
        states.Add(New stateLists(20, "d", "Health", "flag-nz"))
        states.Add(New stateLists(21, "d", "Humanities", "flag-no"))
        states.Add(New stateLists(22, "d", "Language", "flag-pl"))
        states.Add(New stateLists(23, "e", "Literature", "flag-ro"))
        states.Add(New stateLists(24, "e", "Memoirs", "flag-sg"))
        states.Add(New stateLists(25, "e", "Management", "flag-th"))
        states.Add(New stateLists(26, "e", "Professional", "flag-ua"))
        states.Add(New stateLists(27, "e", "Reference", "flag-ua"))
        states.Add(New stateLists(28, "e", "Spirituality", "flag-ua"))
        states.Add(New stateLists(29, "e", "Sports", "flag-ua"))
        states.Add(New stateLists(30, "e", "Sciences", "flag-ua"))

        ' Binds by the names Naziv and MT, which must match the stateLists properties. Each value
        ' is the id as text, so Sciences gets "30".
        ddlMT.DataSource = states
        ddlMT.DataTextField = "Naziv"
        ddlMT.DataValueField = "MT"
        ddlMT.DataBind()
    End Sub

    Protected Sub ddlRoles_SelectedIndexChanged(sender As Object, e As EventArgs)

    End Sub

    Protected Sub ddlMT_SelectedIndexChanged(sender As Object, e As EventArgs)

    End Sub
End Class
