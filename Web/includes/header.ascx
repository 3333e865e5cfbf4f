<%@ Control Inherits="includes_header" AutoEventWireup="false" %>
<asp:TextBox ID="txtSearch" runat="server" /> <asp:Button ID="btnSubmit" runat="server" Text="Search" />
<asp:ImageButton ID="Logout" runat="server" AlternateText="Sign out" ImageUrl="~/images/logout.gif" />
