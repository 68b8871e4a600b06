<%@ Page AutoEventWireup="false" Inherits="SniffBrowser.WebForm1" %>
