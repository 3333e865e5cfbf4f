<%@ Page Inherits="DataGridDataEntry_DataGridDataEntry" AutoEventWireup="false" ValidateRequest="false" %>
<%@ Register Src="~/includes/header.ascx" TagPrefix="uc" TagName="header" %>
<%@ Register Src="~/navigationbar.ascx" TagPrefix="uc" TagName="navigationbar" %>
<%@ Register Src="~/footer.ascx" TagPrefix="uc" TagName="footer" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>Data maintenance</title></head>
<body>
<form id="form1" runat="server">
<uc:header ID="PHeader" runat="server" />
<uc:navigationbar ID="Navigationbar" runat="server" />
<h2><asp:Label ID="lblWindowTitle" runat="server" /></h2>
<asp:Label ID="lblTimePeriod" runat="server" Text="Time period" /> <asp:TextBox ID="txtTimePeriod" runat="server" />
<input type="button" id="btnless" runat="server" value="&lt;" /> <input type="button" id="btngreater" runat="server" value="&gt;" />
<asp:Label ID="lblDataNode" runat="server" Text="Node" /> <asp:DropDownList ID="drpDataNode" runat="server" />
<div id="grid"></div>
<div id="msg"></div>
<input type="button" id="btnNewRow" runat="server" value="New row" onclick="AddRow()" />
<asp:Button ID="btnSave" runat="server" Text="Save" />
<input type="hidden" id="hdnXmlString" runat="server" />
<input type="hidden" id="hdnTimePeriod" runat="server" />
<input type="hidden" id="hdnCurrentTPeriod" runat="server" />
<input type="hidden" id="hdnTableNo" runat="server" />
<input type="hidden" id="hdnColumnCount" runat="server" />
<input type="hidden" id="hdnEditType" runat="server" />
<input type="hidden" id="hdnTableActive" runat="server" />
<input type="hidden" id="hdnUid" runat="server" />
<input type="hidden" id="hdnEditable" runat="server" />
<input type="hidden" id="hdnFieldType" runat="server" />
<input type="hidden" id="hdnComboOption" runat="server" />
<input type="hidden" id="hdnIntEditType" runat="server" />
<input type="hidden" id="hdnIntOwnedBY" runat="server" />
<input type="hidden" id="hdnNodeNo" runat="server" />
<input type="hidden" id="hdnMandatory" runat="server" />
<input type="hidden" id="hdnRowCount" runat="server" />
<input type="hidden" id="hdnIsValid" runat="server" />
<input type="hidden" id="hdnFormatList" runat="server" />
<input type="hidden" id="hdnStrEditType" runat="server" />
<input type="hidden" id="hdnFieldName" runat="server" />
<input type="hidden" id="hdnComboValue" runat="server" />
<input type="hidden" id="hdnVTableNoList" runat="server" />
<input type="hidden" id="hdnVDisplayList" runat="server" />
<input type="hidden" id="hdnValidColumnList" runat="server" />
<input type="hidden" id="hdnColumnList" runat="server" />
<input type="hidden" id="hdnMaxLength" runat="server" />
<input type="hidden" id="hdnIntialWidth" runat="server" />
<input type="hidden" id="hdnColAllign" runat="server" />
<uc:footer ID="PFooter" runat="server" />
<script type="text/javascript">
var Page = DataGridDataEntry_DataGridDataEntry, G = null, Saved = 0;
function $e(id) { return document.getElementById(id); }
function esc(s) { return String(s).replace(/&/g, '&amp;').replace(/"/g, '&quot;').replace(/</g, '&lt;'); }
function NodeNo() { return +$e('drpDataNode').value || 0; }
// s: xml[##]labels[##]widths[##]aligns[##]edittypes[##]fieldtypes[##]mandatory[##]editmsgs[##]rowcount
function ShowGrid(s) {
  if (!s) { $e('grid').innerHTML = 'No rows.'; return; }
  var p = s.split('[##]');
  G = { types: p[4].split(','), fields: p[5].split(','), mand: p[6].split(','), msgs: p[7].split('#') };
  var labels = p[1].split(','), n = labels.length, h = '<table border="1"><tr>';
  for (var c = 0; c < n; c++) h += '<th>' + esc(labels[c]) + (G.mand[c] == 'Y' ? ' *' : '') + '</th>';
  var rows = new DOMParser().parseFromString(p[0] || '<rows/>', 'text/xml').getElementsByTagName('row');
  for (var r = 0; r < rows.length; r++) {
    h += '<tr>';
    var cells = rows[r].getElementsByTagName('cell');
    for (c = 0; c < n; c++) {
      var m = G.msgs[r * n + c] || '';
      h += '<td><input value="' + esc(cells[c].textContent) + '" title="' + esc(m) + '"' + (m.indexOf('ERROR') == 0 || m == 'EXT' ? ' disabled' : '') +
        ' onchange="CellChange(this, ' + (r + 1) + ', ' + c + ')" /></td>';
    }
    h += '</tr>';
  }
  $e('grid').innerHTML = h + '</table>';
  $e('hdnRowCount').value = rows.length;
}
function CellChange(box, row, col) {
  var format = $e('hdnFormatList').value.split(',')[col] || '';
  var r = format == '' ? '' : Page.ajax_ValidEntry(box.value, format, G.fields[col]).value;
  if (r.indexOf('Entry') == 0) { $e('msg').innerHTML = r; return false; }
  if (r != '') box.value = r;
  $e('msg').innerHTML = '';
  if (row <= Saved && Page.CellCalculation(+$e('hdnTableNo').value, row, col, $e('hdnColumnList').value.split(',')[col], box.value, format).value == 1) Recalc();
  return true;
}
// shows the recalculated cells, keeping the rows added and the values typed
function Recalc() {
  var v = Cells().split('|'), added = +$e('hdnRowCount').value - Saved;
  ReloadGrid();
  for (var i = 0; i < added; i++) AddRow();
  Keep(v);
}
function Keep(v) {
  var boxes = $e('grid').getElementsByTagName('input');
  for (var i = 0; i < v.length && i < boxes.length; i++) if (!boxes[i].disabled) boxes[i].value = v[i];
}
function Cells() {
  var boxes = $e('grid').getElementsByTagName('input'), v = [];
  for (var i = 0; i < boxes.length; i++) v.push(boxes[i].value);
  return v.join('|');
}
function ReloadGrid() {
  var s = Page.Grid_Reload($e('txtTimePeriod').value, NodeNo(), +$e('hdnTableNo').value, 0, +$e('hdnIntEditType').value, +$e('hdnIntOwnedBY').value).value;
  ShowGrid(s);
  Saved = s ? +$e('hdnRowCount').value : 0;
}
function AddRow() {
  var v = Cells().split('|'), r = Page.Addrow(+$e('hdnTableNo').value, +$e('hdnIntEditType').value, +$e('hdnIntOwnedBY').value, NodeNo(), +$e('hdnRowCount').value).value;
  if (r != 'c0') { ShowGrid(r); Keep(v); }
}
function OnSave() {
  if (G == null) return false;
  var r = Page.SaveData(Cells(), +$e('hdnTableNo').value, NodeNo(), $e('hdnFormatList').value, G.types.join(','), G.mand.join(','), G.fields.join(','), $e('hdnTimePeriod').value).value;
  $e('msg').innerHTML = r;
  if (r == '') ReloadGrid();
  return false;
}
function ValidTimePeriod() {
  var pat = { Y: /^\d{4}$/, M: /^(0[1-9]|1[0-2])-\d{4}$/, W: /^\d{2}-\d{4}$/, Q: /^Q[1-4]-\d{4}$/ }[$e('hdnTimePeriod').value];
  if (pat && !pat.test($e('txtTimePeriod').value)) { $e('msg').innerHTML = 'Time period is not valid.'; return false; }
  ReloadGrid();
  return true;
}
ShowGrid($e('hdnXmlString').value);
Saved = +$e('hdnRowCount').value;
</script>
</form>
</body>
</html>
