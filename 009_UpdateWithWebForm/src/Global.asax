<%@ Application Inherits="UpdateWithWebForm.Global" %>
