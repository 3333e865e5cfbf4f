Imports MM_Document.Document
Imports MM_PseudoTables.PseudoTables

Partial Class Nodes_NewNodeDetails
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The table NewNode.aspx stored in this user's session for the nodes it created last.
    ''' </summary>
    Private Dt As DataTable

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dt = Session("NewNodeTable")
        GrdNewNode.DataSource = Dt
        GrdNewNode.DataBind()
    End Sub

    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        GrdNewNode.Dispose()
    End Sub

    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        Response.Redirect("../External/Exception.aspx")
    End Sub
End Class
