''' <summary>
''' The signed-in user's data tables.
''' </summary>
Partial Public Class Controls_MyData
    Inherits System.Web.UI.UserControl

    Protected WithEvents grdMyData As GridView
    Protected WithEvents lblNone As Label
    Private UserID As Integer

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim Provider As String = ConfigurationManager.AppSettings("Provider")
        Dim Connection As String = ConfigurationManager.AppSettings("ConnectionString")
        ' The signed-in name must be numeric: assigning it to the Integer UserID converts it, and
        ' other text throws.
        UserID = Page.User.Identity.Name
        ' Nothing takes the node's place here, where Nodal_Display_MyData passes the node from the
        ' query string.
        Dim tb As DataTable = New ControlsListData(Provider, Connection).DataTables(UserID, Nothing)
        grdMyData.DataSource = tb
        grdMyData.DataBind()
        lblNone.Visible = tb.Rows.Count = 0
    End Sub

End Class
