<%@ Control Inherits="Controls_Metrics" AutoEventWireup="false" %>
<h3>Metrics</h3>
<asp:GridView ID="grdMetrics" runat="server" />
<asp:Label ID="lblNone" runat="server" Text="No metrics." Visible="false" />
