<%@ Page AutoEventWireup="false" Inherits="PostbackSample.WebForm1" %>
<html>
<body>
<form runat="server">
<asp:Button ID="Button1" runat="server" /><br />
<asp:Button ID="Button2" runat="server" /><br />
<asp:Label ID="Label1" runat="server" /><br />
</form>
</body>
</html>
