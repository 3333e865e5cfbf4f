<%@ Page Inherits="Table_GroupOrderNo" AutoEventWireup="false" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>Group and order</title></head>
<body>
<form id="frmGroupOrderNo" runat="server">
<input type="hidden" id="hdnItem" runat="server" />
Group name <input type="text" id="txtGroupName" />
Group order <input type="text" id="txtGroupOrder" />
<input type="button" value="OK" onclick="return SaveGroup()" />
<span id="msg"></span>
<script type="text/javascript">
function SaveGroup() {
  var r = Table_GroupOrderNo.Ajax_UpdateSharedTable(document.getElementById('hdnItem').value,
    document.getElementById('txtGroupName').value, document.getElementById('txtGroupOrder').value).value;
  if (r == '1') { window.close(); return true; }
  document.getElementById('msg').innerHTML = 'Another group already has this order.';
  return false;
}
</script>
</form>
</body>
</html>
