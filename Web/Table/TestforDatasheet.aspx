<%@ Page Inherits="Table_TestforDatasheet" AutoEventWireup="false" %>
<%@ Register Assembly="MM_CustomControls" Namespace="MM_CustomControls" TagPrefix="mm" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>Data sheet</title></head>
<body>
<form id="form1" runat="server">
<asp:Label ID="lblWindowTitle" runat="server" />
Node <asp:DropDownList ID="DrpDataNode" runat="server" />
<mm:DataSheetDataEntry ID="DataSheetDataEntry1" runat="server" />
<div id="msg"></div>
<input type="hidden" id="hdnTableNo" runat="server" />
<input type="hidden" id="hdnAssignUserId" runat="server" />
<script type="text/javascript">
function ColumnChange(box, col) {
  var r = Table_TestforDatasheet.Column_Validation(document.getElementById('hdnTableNo').value, col, box.value).value;
  var msg = document.getElementById('msg');
  if (r.indexOf('Error') == 0) { msg.innerHTML = r; box.focus(); return false; }
  if (r != '') box.value = r;
  msg.innerHTML = '';
  return true;
}
</script>
</form>
</body>
</html>
