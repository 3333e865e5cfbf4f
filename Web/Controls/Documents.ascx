<%@ Control Inherits="Controls_Documents" AutoEventWireup="false" %>
<h3>Documents</h3>
<asp:GridView ID="grdDocuments" runat="server" AutoGenerateColumns="false">
<Columns>
<asp:HyperLinkField HeaderText="Document" DataTextField="DOC_DESC" DataNavigateUrlFields="DOC_NO" DataNavigateUrlFormatString="~/Document/DocumentProperties.aspx?RefNo={0}" />
<asp:BoundField HeaderText="Reference" DataField="DOC_REF" />
<asp:BoundField HeaderText="Version" DataField="VERSION" />
</Columns>
</asp:GridView>
<asp:Label ID="lblNone" runat="server" Text="No documents." Visible="false" />
