<%@ Page Inherits="showimage" AutoEventWireup="false" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>Lanmetec</title></head>
<body>

</body>
</html>
