<%@ Application Inherits="TableProcessor.Global" %>
