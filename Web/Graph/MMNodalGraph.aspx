<%@ Page Inherits="Graph_MMNodalGraph" AutoEventWireup="false" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>Lanmetec</title>
<script type="text/javascript">
// Cancel: back to the node the graph was opened from.
function restore() { location.href = '../NodalDisplay.aspx?Nodal_Id=' + document.getElementById('hdnNodeId').value; }
</script>
</head>
<body>
<form id="frmGraph" runat="server">
<asp:Label ID="lblDisplayType" runat="server" Text="Display type" />
<asp:DropDownList ID="ddDisplayType" runat="server" AutoPostBack="true" />
<asp:Label ID="lblTimePeriod" runat="server" Text="Time period" />
<asp:DropDownList ID="ddTimePeriod" runat="server" AutoPostBack="true"><asp:ListItem Text="--Select--" /></asp:DropDownList>
<input type="hidden" id="hdnTPChanged" runat="server" value="0" />
<input type="hidden" id="hdnNodeId" runat="server" />
<input type="hidden" id="hdnOriginalGraph" runat="server" />
<div id="MainDiv" runat="server"></div>
</form>
</body>
</html>
