<%@ Page Title="Drop-down lists" MasterPageFile="~/Site.Master" AutoEventWireup="true" Inherits="Dropdownlistsample.DropdownListFeatures" %>
<%@ Register Assembly="Syncfusion.JavaScript.Web" Namespace="Syncfusion.JavaScript.Web" TagPrefix="ej" %>
<asp:Content ContentPlaceHolderID="MainContent" runat="server">
    <ej:DropDownList ID="ddlRoles" runat="server" AutoPostBack="true" OnSelectedIndexChanged="ddlRoles_SelectedIndexChanged" />
    <ej:DropDownList ID="ddlMT" runat="server" AutoPostBack="true" OnSelectedIndexChanged="ddlMT_SelectedIndexChanged" />
</asp:Content>
