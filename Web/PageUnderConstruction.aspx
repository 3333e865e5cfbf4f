<%@ Page Inherits="PageUnderConstruction" AutoEventWireup="false" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>Lanmetec</title></head>
<body>
<form id="form1" runat="server">
<asp:Image ID="Image1" runat="server" />
<asp:Label ID="Label1" runat="server" Text="This page is under construction." />
</form>
</body>
</html>
