<%@ Control Inherits="navigationbar" AutoEventWireup="false" %>
<%@ Register Src="~/favourites.ascx" TagPrefix="uc" TagName="favourites" %>
<asp:LinkButton ID="btnLogout" runat="server" Text="Sign out" /> <asp:LinkButton ID="btnLogout1" runat="server" Text="Log out" />
<uc:favourites ID="Favourites1" runat="server" />
