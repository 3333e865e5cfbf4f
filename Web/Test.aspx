<%@ Page Inherits="Test" AutoEventWireup="false" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>Lanmetec</title></head>
<body>
<form id="form1" runat="server">
<div id="myDiv" runat="server">
<asp:HyperLink ID="ss" runat="server" /> <asp:HyperLink ID="hylnk" runat="server" /> <asp:HyperLink ID="hlnkDataGird" runat="server" />
<asp:Label ID="lblCallerPage" runat="server" /> <asp:HiddenField ID="hdnCallerPage" runat="server" />
<asp:Button ID="btnViewDocument" runat="server" Text="View document" /> <asp:Button ID="btnBackToCaller" runat="server" Text="Back" />
<asp:DropDownList ID="drpTabNo" runat="server" /> <asp:Button ID="btnDisplay" runat="server" Text="Display" />
<asp:Button ID="Button1" runat="server" Text="Row calculation" />
</div>
</form>
</body>
</html>
