<%@ Control Inherits="Nodal_Display_Nodes" AutoEventWireup="false" %>
<h3>Nodes</h3>
<asp:GridView ID="grdNodes" runat="server" AutoGenerateColumns="false">
<Columns>
<asp:HyperLinkField HeaderText="Node" DataTextField="NODE_DESC" DataNavigateUrlFields="NODE_NUM" DataNavigateUrlFormatString="~/NodalDisplay.aspx?Nodal_Id={0}" />
<asp:BoundField HeaderText="Type" DataField="NODE_TYPE" />
<asp:BoundField HeaderText="Synopsis" DataField="SYNOPSIS" />
</Columns>
</asp:GridView>
<asp:Label ID="lblNone" runat="server" Text="No nodes." Visible="false" />
