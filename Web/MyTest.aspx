<%@ Page Inherits="MyTest" AutoEventWireup="false" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>Lanmetec</title></head>
<body>
<form id="form1" runat="server">
<asp:HyperLink ID="hylnkMyLink" runat="server" />
</form>
</body>
</html>
