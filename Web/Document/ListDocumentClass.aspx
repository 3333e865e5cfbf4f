<%@ Page Inherits="Document_ListDocumentClass" AutoEventWireup="false" MasterPageFile="~/MasterPage.master" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
<h2>Document classes</h2>
<asp:HyperLink ID="lnkAdd" runat="server" NavigateUrl="AddNewDocumentClass.aspx" Text="Add a class" />
<asp:GridView ID="grdClass" runat="server" AutoGenerateColumns="false" EmptyDataText="No document classes.">
<Columns>
<asp:HyperLinkField HeaderText="Class" DataTextField="DOC_CLASS" DataNavigateUrlFields="DOC_CLASS" DataNavigateUrlFormatString="AddNewDocumentClass.aspx?DOC_CLASS={0}" />
<asp:BoundField HeaderText="Description" DataField="CLASS_DESC" />
<asp:BoundField HeaderText="Active" DataField="CLASS_ACTIVE" />
</Columns>
</asp:GridView>
</asp:Content>
