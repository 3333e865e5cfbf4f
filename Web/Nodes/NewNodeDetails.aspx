<%@ Page Inherits="Nodes_NewNodeDetails" AutoEventWireup="false" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>New node</title></head>
<body>
<form id="form1" runat="server">
<asp:GridView ID="GrdNewNode" runat="server" />
</form>
</body>
</html>
