''' <summary>
''' The nodes the signed-in user controls.
''' </summary>
Partial Public Class Controls_Nodes
    Inherits System.Web.UI.UserControl

    Protected WithEvents grdNodes As GridView
    Protected WithEvents lblNone As Label
    Private UserID As Integer

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim Provider As String = ConfigurationManager.AppSettings("Provider")
        Dim Connection As String = ConfigurationManager.AppSettings("ConnectionString")
        ' The signed-in name must convert to Integer when assigned to UserID, or the load throws.
        UserID = Page.User.Identity.Name
        ' Only the first table of the returned DataSet is bound.
        Dim tb As DataTable = New Nodes(Provider, Connection).GetAllNodeThatIControl(UserID).Tables(0)
        grdNodes.DataSource = tb
        grdNodes.DataBind()
        ' The label shows only when that table has no rows.
        lblNone.Visible = tb.Rows.Count = 0
    End Sub

End Class
