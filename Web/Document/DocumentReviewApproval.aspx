<%@ Page Inherits="Document_DocumentReviewApproval" AutoEventWireup="false" MasterPageFile="~/MasterPage.master" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
<h2><asp:Label ID="lblTitle" runat="server" /></h2>
<p><asp:Label ID="lblDocument" runat="server" /></p>
<asp:Label ID="lblError" runat="server" />
<asp:Panel ID="pnlSend" runat="server">
<p>Users: <asp:ListBox ID="lstUsers" runat="server" SelectionMode="Multiple" /></p>
<asp:Button ID="btnSend" runat="server" Text="Send" />
</asp:Panel>
<asp:GridView ID="grdReviews" runat="server" AutoGenerateColumns="false" EmptyDataText="Not sent to anyone yet.">
<Columns>
<asp:BoundField HeaderText="User" DataField="USER_NAME" />
<asp:BoundField HeaderText="For" DataField="NEXT_ACTION" />
<asp:BoundField HeaderText="Status" DataField="STATUS" />
<asp:BoundField HeaderText="Answered" DataField="RESPONSE_DATE" />
</Columns>
</asp:GridView>
<asp:Panel ID="pnlDecide" runat="server">
<p>Decision: <asp:DropDownList ID="drpDecision" runat="server">
<asp:ListItem Value="D" Text="Reviewed" />
<asp:ListItem Value="A" Text="Approved" />
<asp:ListItem Value="R" Text="Rejected" />
</asp:DropDownList></p>
<p>Comment: <asp:TextBox ID="txtComment" runat="server" TextMode="MultiLine" /></p>
<asp:Button ID="btnDecide" runat="server" Text="Record decision" />
</asp:Panel>
<asp:GridView ID="grdComments" runat="server" AutoGenerateColumns="false">
<Columns>
<asp:BoundField HeaderText="User" DataField="USER_NAME" />
<asp:BoundField HeaderText="Decision" DataField="STATUS" />
<asp:BoundField HeaderText="Comment" DataField="COMMENT" />
</Columns>
</asp:GridView>
</asp:Content>
