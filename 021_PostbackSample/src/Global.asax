<%@ Application Inherits="PostbackSample.Global" %>
