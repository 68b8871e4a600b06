<%@ Application Inherits="SetupForWebUpdateSample.Global" %>
