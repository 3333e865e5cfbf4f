<%@ Page Inherits="Graph_MMGraph" AutoEventWireup="false" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>Lanmetec</title></head>
<body>
<form id="frmGraph" runat="server">
<asp:Label ID="lblDisplayType" runat="server" Text="Display type" />
<asp:DropDownList ID="ddDisplayType" runat="server" AutoPostBack="true" />
<asp:Label ID="lblTimePeriod" runat="server" Text="Time period" />
<asp:DropDownList ID="ddTimePeriod" runat="server" AutoPostBack="true" />
<input type="hidden" id="hdnTPChanged" runat="server" value="0" />
<input type="hidden" id="hdnOriginalGraph" runat="server" />
<div id="MainDiv" runat="server"></div>
</form>
</body>
</html>
