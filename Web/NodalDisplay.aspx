<%@ Page Inherits="NodalDisplay" AutoEventWireup="false" MasterPageFile="~/MasterPage.master" %>
<%@ Register Src="~/NodalDisplayArea.ascx" TagPrefix="uc" TagName="NodalDisplayArea" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
<h2 id="sNodeName" runat="server"></h2>
<input type="hidden" id="hdnNodeID" runat="server" />
<uc:NodalDisplayArea ID="NodalDisplayArea" runat="server" />
</asp:Content>
