Imports System
Imports System.Web
Imports System.Web.Security
Imports System.Web.SessionState

''' <summary>
''' Code-behind for a page that shows one table's definition: its description, record type,
''' synopsis, edit mode and a grid of its columns.
''' </summary>
Public Class Table_DataTableDefinition
    Inherits System.Web.UI.Page

    Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents Des As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents drpRecordType As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtSynopsis As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents drpDataEditMode As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents grdColumns As Global.System.Web.UI.WebControls.GridView
    ''' <summary>
    ''' Table number taken from the RefNo request parameter, or 0 when RefNo is absent.
    ''' </summary>
    Protected TableNo As Integer

    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Request.Params looks in the query string, form, cookies and server variables. A RefNo
        ' that CInt cannot convert throws, which raises the page Error event and so the redirect
        ' in Page_Error.
        TableNo = If(Not Request.Params("RefNo") Is Nothing, CInt(Request.Params("RefNo")), 0)
        ' A new PseudoTables object is built on every load from the Provider and ConnectionString
        ' app settings.
        Dim oPseudoTables As New MM_PseudoTables.PseudoTables(System.Configuration.ConfigurationManager.AppSettings("Provider"), System.Configuration.ConfigurationManager.AppSettings("ConnectionString"))
        Des.Text = oPseudoTables.GetTableDescription(TableNo)
        drpRecordType.SelectedValue = oPseudoTables.GetTimePeriod(TableNo)
        txtSynopsis.Text = oPseudoTables.GetSynopsis(TableNo)
        Dim dtEditType As System.Data.DataTable = oPseudoTables.SelectEditTypeAndStatus(TableNo)
        ' Only the first row's EDIT_TYPE is used. With no rows, the drop-down keeps its default
        ' selection.
        If dtEditType.Rows.Count > 0 Then drpDataEditMode.SelectedValue = dtEditType.Rows(0).Item("EDIT_TYPE").ToString
        ' The table's columns, their groups and group orders, for Table/GroupOrderNo.aspx to change.
        ' Loaded again only for another table, so the changes made there show here.
        If SharedValues.SharedTableLayoutdt Is Nothing OrElse SharedValues.SharedTableLayoutdt.Select("TABLENO = " & TableNo).Length = 0 Then
            SharedValues.SharedTableLayoutdt = oPseudoTables.GetAllColumnsDefinitionForTable(TableNo)
            ' ToTable(True, ...) keeps distinct GROUP_NAME and GROUP_ORDER pairs. For example,
            ' columns in groups A/1, A/1 and B/2 give two rows, one per group.
            SharedValues.SharedGroupNamedt = SharedValues.SharedTableLayoutdt.DefaultView.ToTable(True, "GROUP_NAME", "GROUP_ORDER")
        End If
        ' The grid binds to the cached layout, not to a fresh query, so it shows what is currently
        ' held in SharedValues for this table.
        grdColumns.DataSource = SharedValues.SharedTableLayoutdt
        grdColumns.DataBind()
    End Sub

    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        ' Any unhandled exception on the page ends in this redirect to the common exception page.
        Response.Redirect("../External/Exception.aspx")

    End Sub
End Class
