<%@ Application Inherits="Page1QSPage2.Global" %>
