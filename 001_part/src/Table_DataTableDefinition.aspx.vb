Imports System
Imports System.Web
Imports System.Web.Security
Imports System.Web.SessionState

Public Class Table_DataTableDefinition
    Inherits System.Web.UI.Page

    Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents Des As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents drpRecordType As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtSynopsis As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents drpDataEditMode As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected ParamString As Integer

    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ParamString = IIf(Not Request.Params("RefNo") Is Nothing, CInt(Request.Params("RefNo").ToString), "")
        ' The table's columns, their groups and group orders, for Table/GroupOrderNo.aspx to change.
        SharedValues.SharedTableLayoutdt = New MM_PseudoTables.PseudoTables(System.Configuration.ConfigurationManager.AppSettings("Provider"), System.Configuration.ConfigurationManager.AppSettings("ConnectionString")).GetAllColumnsDefinitionForTable(ParamString)
        SharedValues.SharedGroupNamedt = SharedValues.SharedTableLayoutdt.DefaultView.ToTable(True, "GROUP_NAME", "GROUP_ORDER")
    End Sub

    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        Response.Redirect("../External/Exception.aspx")

    End Sub
End Class
