<%@ Control Inherits="Nodal_Display_Alerts" AutoEventWireup="false" %>
<h3>Alerts</h3>
<asp:GridView ID="grdAlerts" runat="server" />
<asp:Label ID="lblNone" runat="server" Text="No alerts." Visible="false" />
