<%@ Page Inherits="Table_ForcheckColumn" AutoEventWireup="false" %>
<%@ Register Assembly="MM_CustomControls" Namespace="MM_CustomControls" TagPrefix="mm" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>Columns</title></head>
<body>
<form id="form1" runat="server">
<mm:MMDataTable ID="MMDataTable1" runat="server" />
</form>
</body>
</html>
