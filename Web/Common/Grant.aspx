<%@ Page Inherits="Common_Grant" AutoEventWireup="false" %>
<%@ Register Assembly="MM_CustomControls" Namespace="MM_CustomControls" TagPrefix="mm" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>Lanmetec</title>
<script type="text/javascript">
function GrantShow(res) { document.getElementById('grantArea').innerHTML = res.value; }
function GrantValue(id) { return document.getElementById(id).value; }
function GrantAdd() {
  var u = document.getElementById('ddlusercode1');
  if (u.value == '') { alert('Choose a user.'); return; }
  Common_Grant.DrawAjaxGrid(u.value, GrantValue('txtusername1'), GrantValue('ddlGrantLevel1'), GrantValue('ddlFlowDown1'), GrantValue('txtuid'), GrantValue('txtgref'), GrantValue('txttype'), GrantShow);
}
function GrantModify(i, oldCode) {
  var u = document.getElementById('gUser' + i);
  Common_Grant.ModifyTempTable(oldCode, u.value, u.options[u.selectedIndex].text, GrantValue('gLevel' + i), GrantValue('gFlow' + i), GrantValue('txtgref'), GrantValue('txttype'), GrantShow);
}
function GrantDelete(code) { Common_Grant.DeleteValueTempTable(code, GrantShow); }
</script>
</head>
<body>
<form id="form1" runat="server">
<input type="hidden" id="ddlpop" runat="server" />
<input type="hidden" id="txtuid" runat="server" />
<input type="hidden" id="txtgref" runat="server" />
<input type="hidden" id="txttype" runat="server" />
<input type="hidden" id="drplevel" runat="server" />
<input type="hidden" id="drpflow" runat="server" />
<input type="hidden" id="ddlpopucode" runat="server" />
<h2><asp:Label ID="lblTitle" runat="server" Text="Grants" /></h2>
<p><asp:Label ID="lblWindowTitle" runat="server" /></p>
<asp:Label ID="lblError" runat="server" />
<p><asp:Label ID="lblGrantSetOn" runat="server" />: <asp:Label ID="lblDescription" runat="server" /></p>
<asp:Label ID="lblColumnSetting" runat="server" />
<div id="grantArea"><mm:MMGrantGrid ID="MMGrantGrid1" runat="server" /></div>
<p>
<asp:DropDownList ID="ddlusercode1" runat="server" DataValueField="user_code" DataTextField="user_name" onchange="document.getElementById('txtusername1').value = this.options[this.selectedIndex].text;" />
<asp:TextBox ID="txtusername1" runat="server" ReadOnly="true" />
<asp:DropDownList ID="ddlGrantLevel1" runat="server"><asp:ListItem Value="R" Text="Read" /><asp:ListItem Value="W" Text="Write" /><asp:ListItem Value="F" Text="Full" /></asp:DropDownList>
<asp:DropDownList ID="ddlFlowDown1" runat="server"><asp:ListItem Value="N" Text="No" /><asp:ListItem Value="Y" Text="Yes" /></asp:DropDownList>
<input type="button" value="Add" onclick="GrantAdd();" />
</p>
<asp:Button ID="btnSave" runat="server" Text="Save" />
</form>
</body>
</html>
