<%@ Page Title="Home" MasterPageFile="~/Site.Master" AutoEventWireup="true" Inherits="Dropdownlistsample._Default" %>
<asp:Content ContentPlaceHolderID="MainContent" runat="server">
    <h1>Book categories</h1>
    <p>Pick categories on the <a href="DropdownListFeatures">drop-down lists</a> page.</p>
</asp:Content>
