<%@ Control Inherits="Nodal_Display_MyData" AutoEventWireup="false" %>
<h3>Data tables</h3>
<asp:GridView ID="grdMyData" runat="server" AutoGenerateColumns="false">
<Columns>
<asp:HyperLinkField HeaderText="Table" DataTextField="TABLE_NAME" DataNavigateUrlFields="TABLENO" DataNavigateUrlFormatString="~/DataGridDataEntry/DataGridDataEntry.aspx?TabNo={0}" />
<asp:BoundField HeaderText="Synopsis" DataField="SYNOPSIS" />
</Columns>
</asp:GridView>
<asp:Label ID="lblNone" runat="server" Text="No data tables." Visible="false" />
