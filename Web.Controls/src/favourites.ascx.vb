''' <summary>
''' The signed-in user's favourite nodes, each a link to its nodal display.
''' </summary>
Partial Public Class favourites
    Inherits System.Web.UI.UserControl

    Protected WithEvents lstFavourites As BulletedList
    Private UserID As Integer

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The signed-in name must convert to Integer when assigned.
        UserID = Page.User.Identity.Name
        Dim tb As DataTable = New ControlsListData(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString")).Favourites(UserID)
        ' Clearing first stops rows being added again to items the list kept from an earlier
        ' request.
        lstFavourites.Items.Clear()
        For Each dr As DataRow In tb.Rows
            ' ResolveUrl maps ~ to the application root, so a row with NODE_NUM 12 links to
            ' NodalDisplay.aspx?Nodal_Id=12 under that root, with NODE_DESC as its text.
            lstFavourites.Items.Add(New ListItem(dr("NODE_DESC").ToString, ResolveUrl("~/NodalDisplay.aspx?Nodal_Id=" & dr("NODE_NUM").ToString)))
        Next
    End Sub

End Class
