<%@ Page Inherits="FavouritesNodes_MyInformation" AutoEventWireup="false" MasterPageFile="~/MasterPage.master" %>
<%@ Register Src="~/Controls/MyData.ascx" TagPrefix="uc" TagName="Controls_MyData" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
<input type="hidden" id="hdnNodeID" runat="server" />
<uc:Controls_MyData ID="NodalDisplayArea" runat="server" />
</asp:Content>
