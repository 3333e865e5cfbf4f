<%@ Page Inherits="UserList" AutoEventWireup="false" MasterPageFile="~/MasterPage.master" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
<h2>Users (<asp:Label ID="lblUserCount" runat="server" />)</h2>
<a href="AddNewUser.aspx">New user</a>
<asp:Label ID="lblNoUsers" runat="server" Text="No users found." Visible="false" />
<asp:DataGrid ID="DgUserList" runat="server" AutoGenerateColumns="false">
<Columns>
<asp:HyperLinkColumn HeaderText="User code" DataTextField="USER_CODE" DataNavigateUrlField="USER_ID" DataNavigateUrlFormatString="AddNewUser.aspx?uid={0}" />
<asp:BoundColumn HeaderText="User name" DataField="USER_NAME" />
<asp:BoundColumn HeaderText="Department" DataField="DEPARTMENT" />
<asp:BoundColumn HeaderText="Active" DataField="USER_ACTIVE" />
<asp:BoundColumn HeaderText="Type" DataField="USER_TYPE" />
<asp:BoundColumn HeaderText="E-mail" DataField="EMAIL" />
</Columns>
</asp:DataGrid>
</asp:Content>
