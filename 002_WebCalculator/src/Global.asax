<%@ Application Inherits="WebCalculator.Global" %>
