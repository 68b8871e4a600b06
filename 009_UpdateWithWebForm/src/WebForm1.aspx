<%@ Page AutoEventWireup="false" Inherits="UpdateWithWebForm.WebForm1" %>
<html>
<body>
<form runat="server">
<asp:Label ID="Label1" runat="server" Text="ShipperID" /> <asp:TextBox ID="TextBox1" runat="server" /><br />
<asp:Label ID="Label2" runat="server" Text="CompanyName" /> <asp:TextBox ID="TextBox2" runat="server" /><br />
<asp:Label ID="Label3" runat="server" Text="Phone" /> <asp:TextBox ID="TextBox3" runat="server" /><br />
<asp:Button ID="cmdFirst" runat="server" Text="First" />
<asp:Button ID="cmdPrevious" runat="server" Text="Previous" />
<asp:Button ID="cmdNext" runat="server" Text="Next" />
<asp:Button ID="cmdLast" runat="server" Text="Last" /><br />
<asp:Button ID="cmdModify" runat="server" Text="Modify" />
<asp:Button ID="cmdInsert" runat="server" Text="Insert" />
<asp:Button ID="cmdDelete" runat="server" Text="Delete" />
<asp:Button ID="cmdClear" runat="server" Text="Clear" />
</form>
</body>
</html>
