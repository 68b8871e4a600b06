<%@ WebService Class="TableProcessor.Service1" %>
