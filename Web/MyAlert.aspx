<%@ Page Inherits="MyAlert" AutoEventWireup="false" MasterPageFile="~/MasterPage.master" %>
<%@ Register Src="~/Controls/Alerts.ascx" TagPrefix="uc" TagName="Controls_Alerts" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
<input type="hidden" id="hdnNodeID" runat="server" />
<uc:Controls_Alerts ID="NodalDisplayArea" runat="server" />
</asp:Content>
