<%@ WebService Class="SoapFor13.SoapFor13" %>
