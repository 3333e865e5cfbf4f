<%@ Page Inherits="login" AutoEventWireup="false" %>
<%@ Register Src="~/footer.ascx" TagPrefix="uc" TagName="footer" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>Lanmetec</title></head>
<body>
<form id="loginfrm" runat="server">
<asp:Label ID="lblMsg" runat="server" Visible="false" />
<p>User name: <asp:TextBox ID="txtUserName" runat="server" /></p>
<p>Password: <asp:TextBox ID="txtUserPassword" runat="server" TextMode="Password" /></p>
<asp:ImageButton ID="btlLogin" runat="server" AlternateText="Sign in" ImageUrl="~/images/login.gif" />
<uc:footer ID="ucFooter" runat="server" />
</form>
</body>
</html>
