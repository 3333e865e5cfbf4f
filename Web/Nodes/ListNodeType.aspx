<%@ Page Inherits="Nodes_ListNodeType" AutoEventWireup="false" MasterPageFile="~/MasterPage.master" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
<h2>Node types</h2>
<asp:GridView ID="grdNodeTypes" runat="server" AutoGenerateColumns="false">
<Columns>
<asp:HyperLinkField HeaderText="Code" DataTextField="TYPE_CODE" DataNavigateUrlFields="TYPE_CODE" DataNavigateUrlFormatString="AddNewNodeType.aspx?TypeCode={0}" />
<asp:BoundField HeaderText="Description" DataField="TYPE_DESC" />
<asp:BoundField HeaderText="Class" DataField="TYPE_CLASS" />
<asp:BoundField HeaderText="Active" DataField="ACTIVE" />
</Columns>
</asp:GridView>
<asp:Label ID="lblNone" runat="server" Text="No node types." Visible="false" />
<p><a href="AddNewNodeType.aspx">Add a node type</a></p>
</asp:Content>
