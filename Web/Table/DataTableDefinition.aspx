<%@ Page Inherits="Table_DataTableDefinition" AutoEventWireup="false" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server"><title>Data table definition</title></head>
<body>
<form id="form1" runat="server">
Description <asp:TextBox ID="Des" runat="server" />
Record type <asp:DropDownList ID="drpRecordType" runat="server" />
Synopsis <asp:TextBox ID="txtSynopsis" runat="server" TextMode="MultiLine" />
Data edit mode <asp:DropDownList ID="drpDataEditMode" runat="server" />
</form>
</body>
</html>
