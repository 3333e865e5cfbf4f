<%@ Control Inherits="Controls_Nodes" AutoEventWireup="false" %>
<h3>Nodes</h3>
<asp:GridView ID="grdNodes" runat="server" />
<asp:Label ID="lblNone" runat="server" Text="No nodes." Visible="false" />
