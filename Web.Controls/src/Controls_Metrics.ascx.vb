''' <summary>
''' The metric groups of the signed-in user's data tables.
''' </summary>
Partial Public Class Controls_Metrics
    Inherits System.Web.UI.UserControl

    Protected WithEvents grdMetrics As GridView
    Protected WithEvents lblNone As Label
    Private UserID As Integer

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim Provider As String = ConfigurationManager.AppSettings("Provider")
        Dim Connection As String = ConfigurationManager.AppSettings("ConnectionString")
        UserID = Page.User.Identity.Name
        Dim lists As New ControlsListData(Provider, Connection)
        Dim tb As DataTable = lists.MetricGraphs(UserID, Nothing)
        ' What the graph pages the grid links to draw from.
        SharedValues.ShTblListGroupByMeta = tb
        SharedValues.ShMMColumnDefData = lists.MetricColumns(UserID, Nothing)
        SharedValues.ShIDList = lists.MetricNodes(UserID, Nothing)
        grdMetrics.DataSource = tb
        grdMetrics.DataBind()
        lblNone.Visible = tb.Rows.Count = 0
    End Sub

End Class
