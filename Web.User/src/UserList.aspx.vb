Option Explicit On
Imports System.Web
Imports System.Web.UI
Imports System.Data
Imports System.Web.UI.WebControls
Imports MM_User
Imports MM_Searches
Imports System.Configuration

''' <summary>
''' The page lists every user in a grid with a count, rebuilding the grid on each request.
''' </summary>
Public Class UserList
    Inherits System.Web.UI.Page
    Dim Provider As String
    Dim Connection As String
    Dim UserCount As String
    Dim oUser As MM_User.User
    Dim oSearch As MM_Searches.Search

    Protected Overloads ReadOnly Property Profile() _
             As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Provider = ConfigurationManager.AppSettings("Provider")
        Connection = ConfigurationManager.AppSettings("ConnectionString")
        oUser = New MM_User.User(Provider, Connection)
        oSearch = New MM_Searches.Search(Provider, Connection)

        ' The grid is reloaded and rebound on every request, including postbacks, and not only on
        ' first load.
        LoadUserGrid()
    End Sub

    Private Sub LoadUserGrid()
        Dim dsMMUsers As New DataSet
        dsMMUsers = oUser.GetAllLanmetecUsers

        ' A Nothing result and an empty first table both show a count of 0 and the no-users label.
        ' Only a table with rows is bound.
        If dsMMUsers Is Nothing Then
            lblUserCount.Text = "0"
            lblNoUsers.Visible = True
        Else
            If dsMMUsers.Tables(0).Rows.Count > 0 Then
                lblUserCount.Text = dsMMUsers.Tables(0).Rows.Count.ToString
                DgUserList.DataSource = dsMMUsers.Tables(0)
                ' Setting USER_ID as the key field records each row's USER_ID in the grid's
                ' DataKeys collection.
                DgUserList.DataKeyField = "USER_ID"
                DgUserList.DataBind()
                lblNoUsers.Visible = False
                DgUserList.Visible = True
            Else
                lblUserCount.Text = "0"
                lblNoUsers.Visible = True
                DgUserList.Visible = False
            End If
        End If

    End Sub

    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Error
        ' Any unhandled error sends the browser to the shared exception page.
        Response.Redirect("../External/Exception.aspx")
    End Sub
End Class
