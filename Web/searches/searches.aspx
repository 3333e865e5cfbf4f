<%@ Page Inherits="searches_searches" AutoEventWireup="false" MasterPageFile="~/MasterPage.master" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
<h3>Nodes</h3>
<asp:GridView ID="grdNodes" runat="server" AutoGenerateColumns="false" EmptyDataText="No nodes found.">
<Columns>
<asp:HyperLinkField HeaderText="Node" DataTextField="NODE_DESC" DataNavigateUrlFields="NODE_NUM" DataNavigateUrlFormatString="../NodalDisplay.aspx?Nodal_Id={0}" />
<asp:BoundField HeaderText="Type" DataField="NODE_TYPE" />
<asp:BoundField HeaderText="Synopsis" DataField="SYNOPSIS" />
</Columns>
</asp:GridView>
<h3>Documents</h3>
<asp:GridView ID="grdDocuments" runat="server" AutoGenerateColumns="false" EmptyDataText="No documents found.">
<Columns>
<asp:HyperLinkField HeaderText="Document" DataTextField="DOC_DESC" DataNavigateUrlFields="DOC_NO" DataNavigateUrlFormatString="../Document/DocumentProperties.aspx?RefNo={0}" />
<asp:BoundField HeaderText="Reference" DataField="DOC_REF" />
<asp:BoundField HeaderText="Version" DataField="VERSION" />
</Columns>
</asp:GridView>
<h3>Tables</h3>
<asp:GridView ID="grdTables" runat="server" AutoGenerateColumns="false" EmptyDataText="No tables found.">
<Columns>
<asp:HyperLinkField HeaderText="Table" DataTextField="TABLE_NAME" DataNavigateUrlFields="TABLENO" DataNavigateUrlFormatString="../DataGridDataEntry/DataGridDataEntry.aspx?TabNo={0}" />
<asp:BoundField HeaderText="Synopsis" DataField="SYNOPSIS" />
</Columns>
</asp:GridView>
</asp:Content>
