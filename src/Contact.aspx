<%@ Page Title="Contact" MasterPageFile="~/Site.Master" AutoEventWireup="true" Inherits="Dropdownlistsample.Contact" %>
<asp:Content ContentPlaceHolderID="MainContent" runat="server">
    <h2>Contact</h2>
</asp:Content>
