<%@ Page Inherits="License" AutoEventWireup="false" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>Lanmetec</title></head>
<body>
<asp:Label ID="lblLicense" runat="server" />
</body>
</html>
