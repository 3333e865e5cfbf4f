<%@ Page Inherits="DataGridDataEntry_DataSummary" AutoEventWireup="false" ValidateRequest="false" %>
<%@ Register Assembly="MM_CustomControls" Namespace="MM_CustomControls" TagPrefix="mm" %>
<%@ Register Src="~/includes/header.ascx" TagPrefix="uc" TagName="header" %>
<%@ Register Src="~/navigationbar.ascx" TagPrefix="uc" TagName="navigationbar" %>
<%@ Register Src="~/footer.ascx" TagPrefix="uc" TagName="footer" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server"><title>Data summary</title>
<style type="text/css">.NextPrev, .pagelink { text-decoration: none; }</style></head>
<body>
<form id="aspnetForm" runat="server">
<uc:header ID="PHeader" runat="server" />
<uc:navigationbar ID="Navigationbar" runat="server" />
<h2><asp:Label ID="lblWindowTitle" runat="server" /></h2>
<asp:Label ID="lblTimePeriod" runat="server" Text="Time period" /> <asp:TextBox ID="txtTimePeriod" runat="server" />
<input type="button" id="btnless" runat="server" value="&lt;" /> <input type="button" id="btngreater" runat="server" value="&gt;" />
<div id="divFilter" runat="server"><mm:SummaryFilter ID="SummaryFilter1" runat="server" /></div>
<input type="button" id="btnFilter" runat="server" value="Filter" onclick="Filter()" />
<asp:Button ID="btnShowAll" runat="server" Text="Show all" />
<input type="reset" id="btnClear" runat="server" value="Clear" />
<div id="grid"></div>
<div id="divPageList" runat="server"></div>
<input type="button" id="btnNew" runat="server" value="New" onclick="NewRow()" />
<input type="button" id="btnDelete" runat="server" value="Delete" onclick="DeleteRows()" />
<input type="hidden" id="hdnXmlString" runat="server" />
<input type="hidden" id="hdnTimePeriod" runat="server" />
<input type="hidden" id="hdnCurrentTPeriod" runat="server" />
<input type="hidden" id="hdnTableNo" runat="server" />
<input type="hidden" id="hdnIntEditType" runat="server" />
<input type="hidden" id="hdnTableActive" runat="server" />
<input type="hidden" id="hdnColumnCount" runat="server" />
<input type="hidden" id="hdnFieldName" runat="server" />
<input type="hidden" id="hdnRowCount" runat="server" />
<input type="hidden" id="hdnFormatList" runat="server" />
<input type="hidden" id="hdnFieldType" runat="server" />
<input type="hidden" id="hdnStrEditType" runat="server" />
<input type="hidden" id="hdnFieldTypeList" runat="server" />
<input type="hidden" id="hdnCurPage" runat="server" />
<input type="hidden" id="hdnTotPage" runat="server" />
<input type="hidden" id="hdnPageSize" runat="server" />
<input type="hidden" id="hdnDeleteList" runat="server" />
<input type="hidden" id="hdnLastPageSize" runat="server" />
<input type="hidden" id="hdnFilterList" runat="server" />
<input type="hidden" id="hdnColumnList" runat="server" />
<input type="hidden" id="hdnCheckEditable" runat="server" />
<input type="hidden" id="hdnIntialWidth" runat="server" />
<input type="hidden" id="hdnColAllign" runat="server" />
<uc:footer ID="PFooter" runat="server" />
<script type="text/javascript">
var Page = DataGridDataEntry_DataSummary, Labels = [];
function $e(id) { return document.getElementById(id); }
function esc(s) { return String(s).replace(/&/g, '&amp;').replace(/"/g, '&quot;').replace(/</g, '&lt;'); }
function PageSize() { return +$e('hdnPageSize').value; }
function ShowRows(xml) {
  var h = '<table border="1"><tr><th></th>';
  for (var c = 1; c < Labels.length; c++) h += '<th>' + esc(Labels[c]) + '</th>';
  var rows = new DOMParser().parseFromString(xml || '<rows/>', 'text/xml').getElementsByTagName('row');
  var offset = (+$e('hdnCurPage').value - 1) * PageSize();
  for (var r = 0; r < rows.length; r++) {
    var cells = rows[r].getElementsByTagName('cell');
    h += '<tr ondblclick="OpenRow(' + (offset + r) + ')"><td><input type="checkbox" value="' + rows[r].getAttribute('id') + '" /></td>';
    for (c = 1; c < cells.length; c++) h += '<td>' + esc(cells[c].textContent) + '</td>';
    h += '</tr>';
  }
  $e('grid').innerHTML = h + '</table>';
}
function PageChange(x) {
  var cur = +$e('hdnCurPage').value, tot = +$e('hdnTotPage').value;
  var page = x == 'F' ? 1 : x == 'P' ? cur - 1 : x == 'N' ? cur + 1 : x == 'L' ? tot : +x;
  if (page < 1 || page > tot) return false;
  var p = Page.Ajax_PageChange(String(page), String(tot), $e('hdnFieldTypeList').value, PageSize()).value.split('[##]');
  $e('hdnCurPage').value = page;
  $e('divPageList').innerHTML = p[0];
  ShowRows(p[1]);
  return false;
}
function Filter() {
  var boxes = $e('divFilter').getElementsByTagName('input'), f = [], v = [];
  for (var i = 0; i < boxes.length; i++) if (boxes[i].value != '') { f.push(boxes[i].title); v.push(boxes[i].value); }
  var p = Page.Ajax_OnFilter(+$e('hdnTableNo').value, $e('hdnColumnList').value, $e('txtTimePeriod').value, 0, '0', f.join(';'), v.join(';'), PageSize(), $e('hdnFieldTypeList').value).value.split('[##]');
  $e('hdnTotPage').value = p[1]; $e('hdnLastPageSize').value = p[2]; $e('hdnCurPage').value = 1; $e('hdnRowCount').value = p[4];
  $e('divPageList').innerHTML = p[3];
  ShowRows(p[0]);
}
function DeleteRows() {
  var boxes = $e('grid').getElementsByTagName('input'), ids = [];
  for (var i = 0; i < boxes.length; i++) if (boxes[i].checked) ids.push(boxes[i].value);
  if (ids.length == 0) return;
  $e('hdnDeleteList').value = ids.join(',');
  Page.Ajax_OnDelete(ids.join(','), +$e('hdnCurPage').value, PageSize(), +$e('hdnTableNo').value);
  Filter();
}
function OpenRow(n) {
  var p = Page.Ajax_OpenDataSheetPanel(+$e('hdnTableNo').value, n).value.split('[#]');
  window.open('../Table/Editdatasheet.aspx?TableNo=' + p[0] + '&TimePeriod=' + encodeURIComponent(p[1]) + '&ID=' + encodeURIComponent(p[2]) + '&NodeNo=' + p[3]);
}
function NewRow() { location.href = 'DataGridDataEntry.aspx?TabNo=' + $e('hdnTableNo').value; }
function ShowAll() { return true; }
function ValidTimePeriod() {
  var pat = { Y: /^\d{4}$/, M: /^(0[1-9]|1[0-2])-\d{4}$/, W: /^\d{2}-\d{4}$/, Q: /^Q[1-4]-\d{4}$/ }[$e('hdnTimePeriod').value];
  if (pat && !pat.test($e('txtTimePeriod').value)) { alert('Time period is not valid.'); return false; }
  Filter();
  return true;
}
(function () {
  var s = $e('hdnXmlString').value;
  if (s == '0') return;
  var p = s.split('[##]');
  Labels = [''].concat(p[1].split(',').slice(1));
  ShowRows(p[0]);
})();
</script>
</form>
</body>
</html>
