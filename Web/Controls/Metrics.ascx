<%@ Control Inherits="Controls_Metrics" AutoEventWireup="false" %>
<h3>Metrics</h3>
<asp:GridView ID="grdMetrics" runat="server">
  <Columns>
    <asp:HyperLinkField Text="Graph" DataNavigateUrlFields="GRAPH,META_GROUP,TABLENO" DataNavigateUrlFormatString="~/Graph/MMGraph.aspx?ID={0}_{1}_{2}" />
  </Columns>
</asp:GridView>
<asp:Label ID="lblNone" runat="server" Text="No metrics." Visible="false" />
