<%@ Page Inherits="Table_Editdatasheet" AutoEventWireup="false" %>
<%@ Register Assembly="MM_CustomControls" Namespace="MM_CustomControls" TagPrefix="mm" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>Data sheet</title></head>
<body>
<form id="form1" runat="server">
<asp:Label ID="lblWindowTitle" runat="server" />
Node <asp:DropDownList ID="DrpDataNode" runat="server" />
<mm:EditDataSheetDataEntry ID="EditDataSheetDataEntry1" runat="server" />
<div id="msg"></div>
<input type="hidden" id="hdnTableNo" runat="server" />
<input type="hidden" id="hdnProtected" runat="server" />
<input type="hidden" id="hdntimeperiod" runat="server" />
<input type="hidden" id="hdnid" runat="server" />
<input type="hidden" id="hdnAssignUserId" runat="server" />
<script type="text/javascript">
function $v(id) { return document.getElementById(id).value; }
function ColumnChange(box, col) {
  var msg = document.getElementById('msg');
  if ($v('hdnProtected') != '') { msg.innerHTML = $v('hdnProtected').substring(6); return false; }
  var r = Table_Editdatasheet.Column_Validation($v('hdnTableNo'), col, box.value).value;
  if (r.indexOf('Error') == 0) { msg.innerHTML = r; box.focus(); return false; }
  if (r != '') box.value = r;
  msg.innerHTML = '';
  Table_Editdatasheet.StoreSubGrid($v('hdnTableNo'), $v('hdnid'), $v('hdntimeperiod'), col, box.value, $v('DrpDataNode'));
  Table_Editdatasheet.RowCalulation($v('hdnTableNo'), $v('hdnid'), $v('hdntimeperiod'), col, box.value);
  return true;
}
</script>
</form>
</body>
</html>
