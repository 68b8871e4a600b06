<%@ Page AutoEventWireup="false" Inherits="QueryStringSample.WebForm1" %>
<html>
<body>
<form runat="server">
<asp:Label ID="Label1" runat="server" /><br />
<asp:TextBox ID="UserID" runat="server" /><br />
<asp:Label ID="Label2" runat="server" /><br />
<asp:TextBox ID="Password" runat="server" /><br />
<asp:Label ID="Label3" runat="server" /><br />
<asp:Button ID="Button1" runat="server" /><br />
<asp:Label ID="Label4" runat="server" /><br />
<asp:TextBox ID="TextBox1" runat="server" /><br />
</form>
</body>
</html>
