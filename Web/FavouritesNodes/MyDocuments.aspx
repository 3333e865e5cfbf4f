<%@ Page Inherits="FavouritesNodes_MyDocuments" AutoEventWireup="false" MasterPageFile="~/MasterPage.master" %>
<%@ Register Src="~/Controls/Documents.ascx" TagPrefix="uc" TagName="Controls_Documents" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
<input type="hidden" id="hdnNodeID" runat="server" />
<uc:Controls_Documents ID="NodalDisplayArea" runat="server" />
</asp:Content>
