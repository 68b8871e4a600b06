<%@ WebService Class="TestNthRootService.Service1" %>
