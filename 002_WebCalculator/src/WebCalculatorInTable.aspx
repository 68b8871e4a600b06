<%@ Page AutoEventWireup="false" Inherits="WebCalculator.WebCalculatorInTable" %>
<html>
<body>
<form runat="server">
<table>
<tr><td><asp:TextBox ID="TextBox1" runat="server" /></td><td><asp:TextBox ID="TextBox2" runat="server" /></td></tr>
<tr><td><asp:Button ID="Button1" runat="server" Text="+" /> <asp:Button ID="Button2" runat="server" Text="-" /></td>
<td><asp:Button ID="Button3" runat="server" Text="*" /> <asp:Button ID="Button4" runat="server" Text="/" /></td></tr>
<tr><td><asp:Label ID="Label2" runat="server" /></td><td><asp:TextBox ID="TextBox3" runat="server" /></td></tr>
</table>
</form>
</body>
</html>
