<%@ Page Inherits="Table_RowCalc" AutoEventWireup="false" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>Row calculation</title></head>
<body>
<form id="form1" runat="server">
Table <asp:DropDownList ID="drpTabNo" runat="server" />
<asp:Button ID="btnCalc" runat="server" Text="Calculate" />
<asp:Label ID="lblResult" runat="server" />
</form>
</body>
</html>
