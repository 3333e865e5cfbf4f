<%@ Control Inherits="Nodal_Display_Documents" AutoEventWireup="false" %>
<asp:DropDownList ID="drpDocumentAccess" runat="server" AutoPostBack="true" />
<asp:DropDownList ID="drpDocumentType" runat="server" AutoPostBack="true"><asp:ListItem Value="-1" Text="All types" /></asp:DropDownList>
<asp:Label ID="lblNoDocument" runat="server" Text="No documents." Visible="false" />
<asp:Panel ID="MMPanel" runat="server" />
<asp:Button ID="NewNodeBtn" runat="server" Text="New document" />
