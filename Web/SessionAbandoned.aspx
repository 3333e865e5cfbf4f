<%@ Page Inherits="SessionAbandoned" AutoEventWireup="false" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>Lanmetec</title></head>
<body>
<form id="form1" runat="server">

</form>
</body>
</html>
