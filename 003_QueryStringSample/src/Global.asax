<%@ Application Inherits="QueryStringSample.Global" %>
