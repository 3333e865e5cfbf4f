<%@ Page Inherits="testpage" AutoEventWireup="false" MasterPageFile="~/MasterPage.master" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
<iframe id="frame1" runat="server"></iframe>
</asp:Content>
