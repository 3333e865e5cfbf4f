<%@ Page Inherits="Table_DataTableDefinition" AutoEventWireup="false" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server"><title>Data table definition</title></head>
<body>
<form id="form1" runat="server">
Description <asp:TextBox ID="Des" runat="server" />
Record type <asp:DropDownList ID="drpRecordType" runat="server">
<asp:ListItem Value="I">Instant</asp:ListItem>
<asp:ListItem Value="Y">Yearly</asp:ListItem>
<asp:ListItem Value="Q">Quarterly</asp:ListItem>
<asp:ListItem Value="M">Monthly</asp:ListItem>
<asp:ListItem Value="W">Weekly</asp:ListItem>
</asp:DropDownList>
Synopsis <asp:TextBox ID="txtSynopsis" runat="server" TextMode="MultiLine" />
Data edit mode <asp:DropDownList ID="drpDataEditMode" runat="server">
<asp:ListItem Value="0">Read only</asp:ListItem>
<asp:ListItem Value="1">Owner only</asp:ListItem>
<asp:ListItem Value="2">Own node's rows</asp:ListItem>
<asp:ListItem Value="3">Anyone</asp:ListItem>
</asp:DropDownList>
<asp:GridView ID="grdColumns" runat="server" AutoGenerateColumns="false">
<Columns>
<asp:HyperLinkField HeaderText="Column" DataTextField="COLUMN_NAME" DataNavigateUrlFields="COLUMN_NAME" DataNavigateUrlFormatString="GroupOrderNo.aspx?Item={0}" Target="_blank" />
<asp:BoundField HeaderText="Group" DataField="GROUP_NAME" />
<asp:BoundField HeaderText="Order" DataField="GROUP_ORDER" />
</Columns>
</asp:GridView>
</form>
</body>
</html>
