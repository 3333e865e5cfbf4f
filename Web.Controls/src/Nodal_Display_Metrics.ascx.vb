''' <summary>
''' The metric groups of the data tables of the node in the query string.
''' </summary>
Partial Public Class Nodal_Display_Metrics
    Inherits System.Web.UI.UserControl

    Protected WithEvents grdMetrics As GridView
    Protected WithEvents lblNone As Label
    Private UserID As Integer
    Private Nodal_Id As Integer

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim Provider As String = ConfigurationManager.AppSettings("Provider")
        Dim Connection As String = ConfigurationManager.AppSettings("ConnectionString")
        UserID = Page.User.Identity.Name
        If Not Request.QueryString("Nodal_Id") = "" Then
            Nodal_Id = Request.QueryString("Nodal_Id")
        End If
        Dim lists As New ControlsListData(Provider, Connection)
        Dim tb As DataTable = lists.MetricGraphs(UserID, Nodal_Id)
        ' What the graph pages the grid links to draw from.
        SharedValues.ShTblListGroupByMeta = tb
        SharedValues.ShMMColumnDefData = lists.MetricColumns(UserID, Nodal_Id)
        SharedValues.ShIDList = lists.MetricNodes(UserID, Nodal_Id)
        grdMetrics.DataSource = tb
        grdMetrics.DataBind()
        lblNone.Visible = tb.Rows.Count = 0
    End Sub

End Class
