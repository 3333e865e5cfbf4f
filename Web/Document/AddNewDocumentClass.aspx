<%@ Page Inherits="Document_AddNewDocumentClass" AutoEventWireup="false" MasterPageFile="~/MasterPage.master" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
<h2><asp:Label ID="lblTitle" runat="server" Text="Document class" /></h2>
<asp:Label ID="lblError" runat="server" Visible="false" />
<p>Class code: <asp:TextBox ID="txtClassCode" runat="server" MaxLength="20" /></p>
<p>Description: <asp:TextBox ID="txtDescription" runat="server" /></p>
<p>Status: <asp:DropDownList ID="drpStatus" runat="server"><asp:ListItem Value="Y" Text="Active" /><asp:ListItem Value="N" Text="Inactive" /></asp:DropDownList></p>
<asp:Panel ID="CreationDetails" runat="server"><asp:Label ID="lblCreationDetails" runat="server" /></asp:Panel>
<asp:Button ID="btnSave" runat="server" Text="Save" />
</asp:Content>
