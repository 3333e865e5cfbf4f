<%@ Control Inherits="NodalDisplayArea" AutoEventWireup="false" %>
<%@ Register Src="~/Nodal_Display_Alerts.ascx" TagPrefix="uc" TagName="Nodal_Display_Alerts" %>
<%@ Register Src="~/Nodal_Display_Nodes.ascx" TagPrefix="uc" TagName="Nodal_Display_Nodes" %>
<%@ Register Src="~/Nodal_Display_Documents.ascx" TagPrefix="uc" TagName="Nodal_Display_Documents" %>
<%@ Register Src="~/Nodal_Display_MyData.ascx" TagPrefix="uc" TagName="Nodal_Display_MyData" %>
<%@ Register Src="~/Nodal_Display_Metrics.ascx" TagPrefix="uc" TagName="Nodal_Display_Metrics" %>
<asp:Image ID="imgNode" runat="server" /><asp:HiddenField ID="ImgExist" runat="server" />
<table id="sSynTab" runat="server"><tr><td><asp:Label ID="sSynopsis" runat="server" /></td></tr></table>
<uc:Nodal_Display_Alerts ID="Alerts1" runat="server" />
<uc:Nodal_Display_Nodes ID="Nodes1" runat="server" />
<uc:Nodal_Display_Documents ID="Documents1" runat="server" />
<uc:Nodal_Display_MyData ID="MyData1" runat="server" />
<uc:Nodal_Display_Metrics ID="Metrics1" runat="server" />
