<%@ Control Inherits="DocumentArea" AutoEventWireup="false" %>
<%@ Register Src="~/Controls/Alerts.ascx" TagPrefix="uc" TagName="Controls_Alerts" %>
<%@ Register Src="~/Controls/Nodes.ascx" TagPrefix="uc" TagName="Controls_Nodes" %>
<%@ Register Src="~/Controls/Documents.ascx" TagPrefix="uc" TagName="Controls_Documents" %>
<%@ Register Src="~/Controls/MyData.ascx" TagPrefix="uc" TagName="Controls_MyData" %>
<%@ Register Src="~/Controls/Metrics.ascx" TagPrefix="uc" TagName="Controls_Metrics" %>
<uc:Controls_Alerts ID="Alerts1" runat="server" />
<uc:Controls_Nodes ID="Nodes1" runat="server" />
<uc:Controls_Documents ID="Documents1" runat="server" />
<uc:Controls_MyData ID="MyData1" runat="server" />
<uc:Controls_Metrics ID="Metrics1" runat="server" />
