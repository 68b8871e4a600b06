<%@ Page AutoEventWireup="false" Inherits="WebCalculator.WebForm1" %>
<html>
<body>
<form runat="server">
<asp:Label ID="Label1" runat="server" /> <asp:TextBox ID="TextBox1" runat="server" /><br />
<asp:Label ID="Label2" runat="server" /> <asp:TextBox ID="TextBox2" runat="server" /><br />
<asp:Button ID="Button1" runat="server" Text="+" />
<asp:Button ID="Button2" runat="server" Text="-" />
<asp:Button ID="Button3" runat="server" Text="*" />
<asp:Button ID="Button4" runat="server" Text="/" /><br />
<asp:TextBox ID="TextBox3" runat="server" />
</form>
</body>
</html>
