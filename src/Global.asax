<%@ Application Inherits="Dropdownlistsample.Global_asax" %>
