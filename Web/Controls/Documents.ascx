<%@ Control Inherits="Controls_Documents" AutoEventWireup="false" %>
<h3>Documents</h3>
<asp:GridView ID="grdDocuments" runat="server" />
<asp:Label ID="lblNone" runat="server" Text="No documents." Visible="false" />
