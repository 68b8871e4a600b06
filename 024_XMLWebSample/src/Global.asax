<%@ Application Inherits="XMLWebSample.Global" %>
