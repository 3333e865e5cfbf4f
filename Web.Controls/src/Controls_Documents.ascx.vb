''' <summary>
''' The documents the signed-in user created.
''' </summary>
Partial Public Class Controls_Documents
    Inherits System.Web.UI.UserControl

    Protected WithEvents grdDocuments As GridView
    Protected WithEvents lblNone As Label
    Private UserID As Integer

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim Provider As String = ConfigurationManager.AppSettings("Provider")
        Dim Connection As String = ConfigurationManager.AppSettings("ConnectionString")
        ' Identity.Name is converted implicitly to Integer, so the signed-in name must be the
        ' numeric user id; any other name throws an InvalidCastException.
        UserID = Page.User.Identity.Name
        Dim tb As DataTable = New Document(Provider, Connection).Select_Document_Created_By_Me(UserID)
        grdDocuments.DataSource = tb
        grdDocuments.DataBind()
        ' With no documents, the empty grid is shown together with the visible label.
        lblNone.Visible = tb.Rows.Count = 0
    End Sub

End Class
