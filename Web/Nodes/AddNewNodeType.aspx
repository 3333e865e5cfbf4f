<%@ Page Inherits="Nodes_AddNewNodeType" AutoEventWireup="false" MasterPageFile="~/MasterPage.master" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
<h2><asp:Label ID="lblTitle" runat="server" Text="Node type" /></h2>
<p><asp:Label ID="lblError" runat="server" Visible="false" /></p>
<p>Type code: <asp:TextBox ID="txtNodeTypeCode" runat="server" /></p>
<p>Description: <asp:TextBox ID="txtDescription" runat="server" /></p>
<p>Class: <asp:DropDownList ID="drpNodeTypeClass" runat="server" /> or new class: <asp:TextBox ID="txtNodeTypeClass" runat="server" /></p>
<p>Active: <asp:DropDownList ID="drpNodeActive" runat="server">
<asp:ListItem Value="Y" Text="Yes" /><asp:ListItem Value="N" Text="No" />
</asp:DropDownList></p>
<asp:Panel ID="CreationDetails" runat="server"><asp:Label ID="lblCreationDetails" runat="server" /></asp:Panel>
<asp:Button ID="btnSave" runat="server" Text="Save" />
</asp:Content>
