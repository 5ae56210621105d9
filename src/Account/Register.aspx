<%@ Page Title="Register" MasterPageFile="~/Site.Master" AutoEventWireup="true" Inherits="Dropdownlistsample.Account.Register" %>
<asp:Content ContentPlaceHolderID="MainContent" runat="server">
    <h2>Register</h2>
    <p><asp:Literal runat="server" ID="ErrorMessage" /></p>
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
        <asp:Label runat="server" AssociatedControlID="ConfirmPassword">Confirm password</asp:Label>
        <asp:TextBox runat="server" ID="ConfirmPassword" TextMode="Password" />
        <asp:CompareValidator runat="server" ControlToCompare="Password" ControlToValidate="ConfirmPassword" ErrorMessage="The password and confirmation password do not match." />
    </p>
    <asp:Button runat="server" OnClick="CreateUser_Click" Text="Register" />
</asp:Content>
