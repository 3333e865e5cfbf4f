''' <summary>
''' The header's search: what MM_Searches.Search finds for ?q= among the nodes the user controls,
''' the documents on them and their tables, each linking to its page.
''' </summary>
Partial Public Class searches_searches
    Inherits System.Web.UI.Page

    Protected WithEvents grdNodes As GridView
    Protected WithEvents grdDocuments As GridView
    Protected WithEvents grdTables As GridView

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim Provider As String = ConfigurationManager.AppSettings("Provider")
        Dim Connection As String = ConfigurationManager.AppSettings("ConnectionString")
        Dim SearchWord As String = Request.QueryString("q")
        ' A missing or empty q stops here and leaves all three grids unbound.
        If SearchWord = "" Then Exit Sub
        Dim oSearch As New MM_Searches.Search(Provider, Connection)
        ' The nodes the user controls are turned into search items and joined into one list that
        ' all three queries share.
        Dim NodeList As String = oSearch.MakeNodeList(oSearch.GetSerchItem(New MM_Nodes.Nodes(Provider, Connection).GetAllNodeThatIControl(Page.User.Identity.Name).Tables(0)))
        ' An empty list becomes "0", so the queries still receive a list when the user controls no
        ' node.
        If NodeList = "" Then NodeList = "0"
        grdNodes.DataSource = oSearch.Match_Node_Result(NodeList, SearchWord)
        grdDocuments.DataSource = oSearch.Match_Doc_Result(NodeList, SearchWord)
        grdTables.DataSource = oSearch.Match_Tab_Result(NodeList, SearchWord)
        grdNodes.DataBind()
        grdDocuments.DataBind()
        grdTables.DataBind()
    End Sub

    ''' <summary>
    ''' Any error in the queries sends the user to the shared error page.
    ''' </summary>
    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        Response.Redirect("../External/Exception.aspx")
    End Sub

End Class
