<%@ Application Inherits="SniffBrowser.Global" %>
