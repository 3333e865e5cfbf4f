<%@ Control Inherits="favourites" AutoEventWireup="false" %>
<asp:BulletedList ID="lstFavourites" runat="server" DisplayMode="HyperLink" />
