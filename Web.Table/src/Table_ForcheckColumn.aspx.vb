Imports System
Imports System.Data
Imports System.Web
Imports System.Web.Security
Imports System.Web.SessionState
Imports System.Configuration
Imports MM_PseudoTables

''' <summary>
''' Code-behind for a page that lists column definitions in a custom MMDataTable control.
''' </summary>
Public Class Table_ForcheckColumn
    Inherits System.Web.UI.Page

    Protected WithEvents MMDataTable1 As Global.MM_CustomControls.MMDataTable
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected TableNo As Integer
    Private UserID As Integer
    Private Provider As String
    Private connection As String
    Private oPseduoTable As PseudoTables

    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property


    ''' <summary>
    ''' This runs on the form's Load event, so the control is rebound on every request, postbacks
    ''' included.
    ''' </summary>
    Protected Sub form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles form1.Load
        ' Identity.Name is converted implicitly to Integer, so a non-numeric user name throws here
        ' and leads to Page_Error.
        UserID = Me.Page.User.Identity.Name
        Provider = ConfigurationManager.AppSettings("Provider")
        connection = ConfigurationManager.AppSettings("ConnectionString")
        oPseduoTable = New PseudoTables(Provider, connection)

        ' The table number is fixed at 2 here, not read from the request.
        MMDataTable1.DataSource = oPseduoTable.GetAllColumnsDefinitionForTable(2)
        MMDataTable1.DataBind()
    End Sub

    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        ' Any unhandled exception on the page redirects to the common exception page.
        Response.Redirect("../External/Exception.aspx")

    End Sub
End Class
