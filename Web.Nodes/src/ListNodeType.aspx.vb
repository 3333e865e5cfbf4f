''' <summary>
''' The node types, each linking to AddNewNodeType.aspx?TypeCode=, and a link to add one.
''' </summary>
Partial Public Class Nodes_ListNodeType
    Inherits System.Web.UI.Page

    Protected WithEvents grdNodeTypes As GridView
    Protected WithEvents lblNone As Label

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The whole node type list is fetched and rebound on every request, postbacks included.
        Dim tb As DataTable = New MM_Nodes.Nodes(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString")).SELECT_ALL_MMNODETYPE()
        grdNodeTypes.DataSource = tb
        grdNodeTypes.DataBind()
        ' The label keys on a Nothing result only; an empty table leaves it hidden.
        lblNone.Visible = tb Is Nothing
    End Sub

    ''' <summary>
    ''' Unhandled errors go to the shared error page.
    ''' </summary>
    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        Response.Redirect("../External/Exception.aspx")
    End Sub

End Class
