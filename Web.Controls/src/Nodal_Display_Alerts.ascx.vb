''' <summary>
''' The signed-in user's alerts about the node in the query string.
''' </summary>
Partial Public Class Nodal_Display_Alerts
    Inherits System.Web.UI.UserControl

    Protected WithEvents grdAlerts As GridView
    Protected WithEvents lblNone As Label
    Private UserID As Integer
    Private Nodal_Id As Integer

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim Provider As String = ConfigurationManager.AppSettings("Provider")
        Dim Connection As String = ConfigurationManager.AppSettings("ConnectionString")
        ' As in the other controls, the signed-in name must convert to Integer.
        UserID = Page.User.Identity.Name
        ' Without Nodal_Id in the query string the field keeps its default of 0, and that 0 is
        ' what Alerts receives; a non-numeric value throws on conversion.
        If Not Request.QueryString("Nodal_Id") = "" Then
            Nodal_Id = Request.QueryString("Nodal_Id")
        End If
        Dim tb As DataTable = New ControlsListData(Provider, Connection).Alerts(UserID, Nodal_Id)
        grdAlerts.DataSource = tb
        grdAlerts.DataBind()
        ' The label shows only when no alert rows come back.
        lblNone.Visible = tb.Rows.Count = 0
    End Sub

End Class
