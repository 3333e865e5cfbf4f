Imports AjaxPro
Imports System.Data.SqlClient
Imports MM_PseudoTables
Imports System.Configuration
Imports MM_User
Imports System.Web.UI

Partial Class Test
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Filled from the forms identity name, which the login page sets to the numeric user ID.
    ''' </summary>
    Dim UserID As Integer
    Dim Provider As String
    Dim Connection As String
    Dim oDgDe As Data_Grid_Data_Entry
    Dim oUser As User
    Dim ds As New DataSet

    Protected Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' This is a relative path, so it resolves against this page's folder.
        Response.Redirect("Table\RowCalc.aspx")
    End Sub

    Private Sub UpdateWebConfig(ByVal keyName As String, ByVal keyVal As String)

    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The string identity name is converted implicitly to Integer here, so a non-numeric name
        ' would throw.
        UserID = Page.User.Identity.Name
        Connection = ConfigurationManager.AppSettings("ConnectionString")
        Provider = ConfigurationManager.AppSettings("Provider")
        ' Binding only on the first load keeps the user's dropdown choice across postbacks.
        If Not Page.IsPostBack Then
            fillTabNo()
        End If
    End Sub
    ''' <summary>
    ''' Lists the tables returned for the current user, showing TABLE_NAME and keeping TABLENO as
    ''' each item's value.
    ''' </summary>
    Public Sub fillTabNo()
        oDgDe = New Data_Grid_Data_Entry(Provider, Connection)
        Dim dtTabNo As DataTable
        dtTabNo = oDgDe.GetTblNAme(UserID)
        drpTabNo.DataTextField = "TABLE_NAME"
        drpTabNo.DataValueField = "TABLENO"
        drpTabNo.DataSource = dtTabNo
        drpTabNo.DataBind()
    End Sub
    Protected Sub btnDisplay_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDisplay.Click
        ' The selected TABLENO travels to the entry page as the TabNo query value.
        Response.Redirect("DataGridDataEntry/DataGridDataEntry.aspx?TabNo=" + drpTabNo.SelectedValue)
    End Sub
End Class
