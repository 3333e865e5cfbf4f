' Shows one node's description as the page heading. Page_Load takes the node id from the query
' string and keeps it in the session and a hidden field. It then asks Nodes for that node's
' display row and copies Node_Desc into sNodeName. Any unhandled page error ends the session and
' sends the user to the exception page.
Imports MM_Nodes

Public Class NodalDisplay
    Inherits System.Web.UI.Page
    Private oNodes As Nodes
    Private Nodal_Id As Integer
    Private UserID As Integer
    Private Provider As String
    Private Connection As String

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        UserID = Page.User.Identity.Name
        Provider = Configuration.ConfigurationManager.AppSettings("Provider")
        Connection = Configuration.ConfigurationManager.AppSettings("ConnectionString")

        If Request.QueryString("Nodal_Id") <> "" Then
            Nodal_Id = Request.QueryString("Nodal_Id")

            Session("NodalID") = Request.QueryString("Nodal_Id")
            hdnNodeID.Value = Nodal_Id
        End If

        ' With no Nodal_Id in the query string, the field keeps its default of 0, and 0 is the id
        ' that gets looked up.
        oNodes = New Nodes(Provider, Connection)
        Dim drInfo As IDataReader
        drInfo = oNodes.GetNodalDisplayInformationforNode(Nodal_Id)
        If Not drInfo Is Nothing Then
            ' Only the first row is read. No row or a null Node_Desc leaves the heading unchanged.
            Try
                If drInfo.Read() AndAlso IsDBNull(drInfo("Node_Desc")) = False Then
                    sNodeName.InnerText = drInfo("Node_Desc").ToString()
                End If
            Finally
                drInfo.Close()
            End Try
        End If
    End Sub

    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Error
        Session.Abandon()
        Response.Redirect("./External/Exception.aspx")
    End Sub

End Class
