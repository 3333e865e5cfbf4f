Partial Public Class Nodal_Display_Documents

	'''<summary>
	'''drpDocumentAccess control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents drpDocumentAccess As Global.System.Web.UI.WebControls.DropDownList

	'''<summary>
	'''drpDocumentType control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents drpDocumentType As Global.System.Web.UI.WebControls.DropDownList

	'''<summary>
	'''lblNoDocument control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents lblNoDocument As Global.System.Web.UI.WebControls.Label

	'''<summary>
	'''MMPanel control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents MMPanel As Global.System.Web.UI.WebControls.Panel

	'''<summary>
	'''NewNodeBtn control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents NewNodeBtn As Global.System.Web.UI.WebControls.Button

End Class
