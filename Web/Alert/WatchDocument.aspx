<%@ Page Inherits="Alert_WatchDocument" AutoEventWireup="false" MasterPageFile="~/MasterPage.master" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
<h2>Watch: <asp:Label ID="lblDescription" runat="server" /></h2>
<asp:Label ID="lblError" runat="server" />
<p>Tell me of: <asp:DropDownList ID="drpStatusToSend" runat="server">
<asp:ListItem Value="ALL" Text="Every change" />
<asp:ListItem Value="I" Text="Check-ins" />
<asp:ListItem Value="C" Text="Completion" />
</asp:DropDownList></p>
<p>By: <asp:DropDownList ID="drpSendType" runat="server">
<asp:ListItem Value="A" Text="Alert" />
<asp:ListItem Value="E" Text="E-mail" />
</asp:DropDownList></p>
<p>E-mail: <asp:TextBox ID="txtExternalEmail" runat="server" /></p>
<asp:Button ID="btnSave" runat="server" Text="Save" />
<asp:Button ID="btnRemove" runat="server" Text="Remove" />
</asp:Content>
