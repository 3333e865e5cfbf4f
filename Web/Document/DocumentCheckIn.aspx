<%@ Page Inherits="Document_DocumentCheckIn" AutoEventWireup="false" MasterPageFile="~/MasterPage.master" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
<h2><asp:Label ID="lblWindowTitle" runat="server" Text="Check in a document" /></h2>
<asp:Label ID="lblError" runat="server" Visible="false" />
<p>Document: <asp:TextBox ID="txtDoumentName" runat="server" ReadOnly="true" /></p>
<p>File: <asp:TextBox ID="txtFileURL" runat="server" ReadOnly="true" /> <asp:FileUpload ID="FileUpd" runat="server" /></p>
<p>Version: <asp:TextBox ID="txtDocumentVersion" runat="server" /></p>
<p>Synopsis: <asp:TextBox ID="txtSynopsis" runat="server" TextMode="MultiLine" /></p>
<p>Next: <asp:DropDownList ID="drpNextAction" runat="server">
<asp:ListItem Value="1" Text="Check in" />
<asp:ListItem Value="2" Text="Leave checked out" />
<asp:ListItem Value="3" Text="Check in and send for approval" />
<asp:ListItem Value="4" Text="Check in and send for review" />
</asp:DropDownList></p>
<asp:Button ID="btnSubmit" runat="server" Text="Submit" />
</asp:Content>
