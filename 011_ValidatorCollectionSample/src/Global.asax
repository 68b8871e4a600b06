<%@ Application Inherits="ValidatorCollectionSample.Global" %>
