<%@ Page Inherits="home" AutoEventWireup="false" MasterPageFile="~/MasterPage.master" %>
<%@ Register Src="~/DocumentArea.ascx" TagPrefix="uc" TagName="DocumentArea" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
<asp:Label ID="lblUserdetail" runat="server" /><asp:Label ID="lblLoginDetail" runat="server" />
<uc:DocumentArea ID="DocumentArea" runat="server" />
</asp:Content>
