''' <summary>The list of document classes, each linked to AddNewDocumentClass.aspx to change it.</summary>
Partial Public Class Document_ListDocumentClass
    Inherits System.Web.UI.Page

    Protected WithEvents lnkAdd As HyperLink
    Protected WithEvents grdClass As GridView

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim oDoc As New Document(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))
        ' Every class SELECT_MMDOCUMETNCLASS_ALL returns is fetched and rebound on each request,
        ' postbacks included.
        grdClass.DataSource = oDoc.SELECT_MMDOCUMETNCLASS_ALL()
        grdClass.DataBind()
    End Sub

    ''' <summary>
    ''' Any unhandled error, such as a failed query, sends the user to the shared error page.
    ''' </summary>
    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        Response.Redirect("../External/Exception.aspx")
    End Sub
End Class
