<%@ Control Inherits="Nodal_Display_Alerts" AutoEventWireup="false" %>
<h3>Alerts</h3>
<asp:GridView ID="grdAlerts" runat="server" AutoGenerateColumns="false">
<Columns>
<asp:HyperLinkField HeaderText="Alert" DataTextField="ALERT_DESC" DataNavigateUrlFields="ALERT_URL" />
<asp:BoundField HeaderText="Date" DataField="CREATE_DATE" />
</Columns>
</asp:GridView>
<asp:Label ID="lblNone" runat="server" Text="No alerts." Visible="false" />
