<%@ Page Inherits="Nodes_NewNode" AutoEventWireup="false" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server"><title>New node</title></head>
<body>
<form id="form1" runat="server">
<p>Description: <asp:TextBox ID="txtDescription" runat="server" /></p>
<p>Owner: <asp:DropDownList ID="drpOwner" runat="server" /></p>
<p>Type: <asp:DropDownList ID="drpNodeType" runat="server" /></p>
<asp:Button ID="btnAccept" runat="server" Text="Accept" />
<asp:Button ID="btnAccept1" runat="server" Text="Accept" Visible="false" />
<asp:Button ID="btnCancel" runat="server" Text="Cancel" OnClientClick="window.close();return false;" />
</form>
</body>
</html>
