<%@ Page AutoEventWireup="false" Inherits="ValidatorCollectionSample.WebForm1" %>
<html>
<body>
<form runat="server">
<asp:Label ID="Label1" runat="server" Text="ShipperID" /> <asp:TextBox ID="TextBox1" runat="server" /><br />
<asp:Label ID="Label2" runat="server" Text="CompanyName" /> <asp:TextBox ID="TextBox2" runat="server" /><br />
<asp:Label ID="Label3" runat="server" Text="Phone" /> <asp:TextBox ID="TextBox3" runat="server" /><br />
<asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="TextBox3"
    EnableClientScript="False" ErrorMessage="Phone is required." />
<asp:RequiredFieldValidator ID="RequiredFieldValidator2" runat="server" ControlToValidate="TextBox2"
    EnableClientScript="False" ErrorMessage="CompanyName is required." />
<asp:RegularExpressionValidator ID="RegularExpressionValidator1" runat="server" ControlToValidate="TextBox3"
    EnableClientScript="False" ValidationExpression="\(\d{3}\) \d{3}-\d{4}" ErrorMessage="Phone reads (999) 999-9999." /><br />
<asp:Button ID="cmdFirst" runat="server" Text="First" />
<asp:Button ID="cmdPrevious" runat="server" Text="Previous" />
<asp:Button ID="cmdNext" runat="server" Text="Next" />
<asp:Button ID="cmdLast" runat="server" Text="Last" /><br />
<asp:Button ID="cmdInsert" runat="server" Text="Insert" />
<asp:Button ID="cmdInsertAnyway" runat="server" Text="Insert Anyway" />
<asp:Button ID="cmdDelete" runat="server" Text="Delete" />
<asp:Button ID="cmdClear" runat="server" Text="Clear" />
<asp:ValidationSummary ID="ValidationSummary1" runat="server" EnableClientScript="False" />
</form>
</body>
</html>
