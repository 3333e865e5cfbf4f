<%@ Page Inherits="AddNewUser" AutoEventWireup="false" MasterPageFile="~/MasterPage.master" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
<h2><asp:Label ID="lblTitle" runat="server" Text="New user." /></h2>
<asp:Label ID="lblError" runat="server" Visible="false" />
<p>User code: <asp:TextBox ID="txtUserCode" runat="server" /></p>
<p>User name: <asp:TextBox ID="txtUserName" runat="server" /></p>
<p>Department: <asp:DropDownList ID="drpDepartments" runat="server" AppendDataBoundItems="true">
<asp:ListItem Value="" Text="" /><asp:ListItem Value="Other" Text="Other" />
</asp:DropDownList> <asp:TextBox ID="txtDepartment" runat="server" /></p>
<p>Password: <asp:TextBox ID="txtUserPassword" runat="server" TextMode="Password" /><input type="hidden" id="txtUserPassword23" runat="server" /></p>
<p>Verify password: <asp:TextBox ID="txtVerifyPassword" runat="server" TextMode="Password" /></p>
<p>Status: <asp:DropDownList ID="drpStatus" runat="server">
<asp:ListItem Value="Y" Text="Active" /><asp:ListItem Value="N" Text="Inactive" />
</asp:DropDownList></p>
<p>User type: <asp:DropDownList ID="drpUserType" runat="server">
<asp:ListItem Value="U" Text="User" /><asp:ListItem Value="A" Text="Administrator" />
</asp:DropDownList></p>
<p>E-mail: <asp:TextBox ID="txtUserEmail" runat="server" />
<asp:RegularExpressionValidator ID="RegularExpressionValidator1" runat="server" ControlToValidate="txtUserEmail"
 ValidationExpression="\w+([-+.']\w+)*@\w+([-.]\w+)*\.\w+([-.]\w+)*" ErrorMessage="Enter a valid e-mail address" /></p>
<asp:Panel ID="CreationDetails" runat="server"><asp:Label ID="lblCreationDetails" runat="server" /></asp:Panel>
<asp:Panel ID="LogonDetails" runat="server">Last logon: <asp:Label ID="lblLogonDetails" runat="server" /></asp:Panel>
<asp:Button ID="btnSave" runat="server" Text="Save" />
<a href="UserList.aspx">User list</a>
</asp:Content>
