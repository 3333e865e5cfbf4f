<%@ Control Inherits="Nodal_Display_MyData" AutoEventWireup="false" %>
<h3>Data tables</h3>
<asp:GridView ID="grdMyData" runat="server" />
<asp:Label ID="lblNone" runat="server" Text="No data tables." Visible="false" />
