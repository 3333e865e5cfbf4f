<%@ Page Inherits="FavouritesNodes_MyAction" AutoEventWireup="false" MasterPageFile="~/MasterPage.master" %>
<%@ Register Src="~/Controls/Nodes.ascx" TagPrefix="uc" TagName="Controls_Nodes" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
<h2 id="sNodeName" runat="server"></h2>
<input type="hidden" id="hdnNodeID" runat="server" />
<uc:Controls_Nodes ID="NodalDisplayArea" runat="server" />
</asp:Content>
