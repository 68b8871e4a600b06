<%@ Application Inherits="WebCalculatorInTable.Global" %>
