<%@ Page Inherits="Document_DocumentProperties" AutoEventWireup="false" MasterPageFile="~/MasterPage.master" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
<h2>Document properties</h2>
<asp:Label ID="lblError" runat="server" />
<asp:Panel ID="pnlNew" runat="server" Visible="false">
<p>Reference: <asp:TextBox ID="txtDocRef" runat="server" MaxLength="50" /></p>
<p>Description: <asp:TextBox ID="txtDocDesc" runat="server" /></p>
<p>Type: <asp:DropDownList ID="drpDocType" runat="server">
<asp:ListItem Value="1" Text="Word" />
<asp:ListItem Value="2" Text="Excel" />
<asp:ListItem Value="3" Text="PowerPoint" />
<asp:ListItem Value="4" Text="Picture" />
<asp:ListItem Value="5" Text="Project" />
<asp:ListItem Value="6" Text="Access" />
<asp:ListItem Value="7" Text="SQL" />
<asp:ListItem Value="8" Text="Visio" />
<asp:ListItem Value="10" Text="Text" />
<asp:ListItem Value="11" Text="XML" />
<asp:ListItem Value="12" Text="HTML" />
<asp:ListItem Value="99" Text="Other" />
</asp:DropDownList></p>
<p>Class: <asp:DropDownList ID="drpDocClass" runat="server" /></p>
<p>Version: <asp:TextBox ID="txtVersion" runat="server" /></p>
<p>Synopsis: <asp:TextBox ID="txtSynopsis" runat="server" TextMode="MultiLine" /></p>
<asp:Button ID="btnSave" runat="server" Text="Save" />
</asp:Panel>
<asp:Panel ID="pnlProperties" runat="server">
<p>Reference: <asp:Label ID="lblDocRef" runat="server" /></p>
<p>Description: <asp:Label ID="lblDocDesc" runat="server" /></p>
<p>Version: <asp:Label ID="lblVersion" runat="server" /></p>
<p>Status: <asp:Label ID="lblStatus" runat="server" /></p>
<p>Synopsis: <asp:Label ID="lblSynopsis" runat="server" /></p>
<p>
<asp:HyperLink ID="lnkDownload" runat="server" Text="Download" />
<asp:HyperLink ID="lnkCheckOut" runat="server" Text="Check out" />
<asp:HyperLink ID="lnkCheckIn" runat="server" Text="Check in" />
<asp:HyperLink ID="lnkReview" runat="server" Text="Send for review" />
<asp:HyperLink ID="lnkApproval" runat="server" Text="Send for approval" />
<asp:HyperLink ID="lnkWatch" runat="server" Text="Watch" />
<asp:HyperLink ID="lnkGrant" runat="server" Text="Grants" />
</p>
<h3>History</h3>
<asp:GridView ID="grdHistory" runat="server" AutoGenerateColumns="false" EmptyDataText="No earlier versions.">
<Columns>
<asp:HyperLinkField HeaderText="Version" DataTextField="VERSION" DataNavigateUrlFields="DOC_NO,VERSION" DataNavigateUrlFormatString="DocumentTempalteDownload.aspx?DOCPROPDOCHIST=Y&amp;DOC_NO={0}&amp;VERSION={1}" />
<asp:BoundField HeaderText="File" DataField="SUBMISSION_URL" />
<asp:BoundField HeaderText="Submitted" DataField="SUBMISSION_DATE" />
</Columns>
</asp:GridView>
</asp:Panel>
</asp:Content>
