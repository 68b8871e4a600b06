<%@ Page Inherits="SniffBrowser.WebForm1" %>
