<%@ Page AutoEventWireup="false" Inherits="XMLWebSample.WebForm1" %>
