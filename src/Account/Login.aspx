<%@ Page Title="Log in" MasterPageFile="~/Site.Master" AutoEventWireup="true" Inherits="Dropdownlistsample.Account.Login" %>
<asp:Content ContentPlaceHolderID="MainContent" runat="server">
    <h2>Log in</h2>
    <asp:PlaceHolder runat="server" ID="ErrorMessage" Visible="false">
        <p><asp:Literal runat="server" ID="FailureText" /></p>
    </asp:PlaceHolder>
    <p>
        <asp:Label runat="server" AssociatedControlID="Email">Email</asp:Label>
        <asp:TextBox runat="server" ID="Email" />
        <asp:RequiredFieldValidator runat="server" ControlToValidate="Email" ErrorMessage="The email field is required." />
    </p>
    <p>
        <asp:Label runat="server" AssociatedControlID="Password">Password</asp:Label>
        <asp:TextBox runat="server" ID="Password" TextMode="Password" />
        <asp:RequiredFieldValidator runat="server" ControlToValidate="Password" ErrorMessage="The password field is required." />
    </p>
    <p>
        <asp:CheckBox runat="server" ID="RememberMe" Text="Remember me?" />
    </p>
    <asp:Button runat="server" OnClick="LogIn" Text="Log in" />
    <p><a href="Register">Register as a new user</a></p>
</asp:Content>
