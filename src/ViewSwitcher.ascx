<%@ Control AutoEventWireup="true" Inherits="Dropdownlistsample.ViewSwitcher" %>
<p><%: CurrentView %> view | <a href="<%: SwitchUrl %>">Switch to <%: AlternateView %></a></p>
