<%@ Page Inherits="External_Exception" AutoEventWireup="false" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>Lanmetec</title></head>
<body>
<asp:Label ID="lblError" runat="server" />
</body>
</html>
