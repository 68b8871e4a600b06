<%@ Page AutoEventWireup="false" Inherits="SetupForWebUpdateSample.WebForm1" %>
<html>
<body>
<form runat="server">
<asp:Button ID="Button1" runat="server" Text="Create ASPNETShippers" /><br />
<asp:Button ID="Button2" runat="server" Text="Create updInsertANewASPNETShipper" /><br />
<asp:HyperLink ID="HyperLink1" runat="server" NavigateUrl="/UpdateWithWebForm/WebForm1.aspx" Text="Update ASPNETShippers" />
</form>
</body>
</html>
