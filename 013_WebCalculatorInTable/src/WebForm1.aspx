<%@ Page AutoEventWireup="false" Inherits="WebCalculatorInTable.WebForm1" %>
<html>
<body>
<form runat="server">
<asp:TextBox ID="TextBox1" runat="server" /><br />
<asp:TextBox ID="Textbox2" runat="server" /><br />
<asp:Button ID="Button1" runat="server" Text="+" /><br />
<asp:Button ID="Button2" runat="server" Text="-" /><br />
<asp:Button ID="Button3" runat="server" Text="*" /><br />
<asp:Button ID="Button4" runat="server" Text="/" /><br />
<asp:Label ID="Label2" runat="server" /><br />
<asp:TextBox ID="Textbox3" runat="server" /><br />
</form>
</body>
</html>
