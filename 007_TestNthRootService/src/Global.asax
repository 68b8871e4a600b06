<%@ Application Inherits="TestNthRootService.Global" %>
