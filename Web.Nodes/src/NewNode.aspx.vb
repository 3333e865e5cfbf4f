' Creates a node beneath the node named by the NodeID query string, then opens a popup listing the
' nodes just added. The first load fills the owner list with active users, preselecting the
' signed-in user, and the type list with active node types. Accepting passes the parent ID,
' description, type, owner, current user and current date to CREATENODEANDRELATION. When that does
' not return -1, the newly added nodes go into session and a startup script opens
' NewNodeDetails.aspx.
Imports MM_Document.Document
Imports MM_PseudoTables.PseudoTables
Imports MM_User
Imports MM_Nodes
Imports System.Data.OleDb

Partial Class Nodes_NewNode
    Inherits System.Web.UI.Page
    Private ObjUser As MM_User.User
    Private ObjNodes As MM_Nodes.Nodes
    Private Dtable As DataTable
    Private TempNewNode As DataTable
    ''' <summary>
    ''' Read on every request, postbacks included, so btnAccept_Click sees the parent from the URL;
    ''' a missing NodeID yields 0 because CInt of Nothing is 0.
    ''' </summary>
    Private ParentNodeID As Integer

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        AjaxPro.Utility.RegisterTypeForAjax(GetType(Nodes_NewNode))

        ObjUser = New MM_User.User(Connection.Provider, Connection.Strings)
        ObjNodes = New MM_Nodes.Nodes(Connection.Provider, Connection.Strings)

        'Getting the selected node from query string 
        ParentNodeID = CInt(Request.QueryString.Get("NodeID"))

        If Not Me.Page.IsPostBack Then

            'Calling function to fill Owner drop down list
            FillOwnerDropDown()

            'Calling function to fill Node Type drop down list
            FillNodeType()

        End If
    End Sub

    'This function fills the drop down list with the Owner names ,active users only.

    Private Sub FillOwnerDropDown()
        Dtable = ObjUser.GetActiveUsers()
        drpOwner.DataSource = Dtable
        drpOwner.DataTextField = "USER_NAME"
        drpOwner.DataValueField = "User_ID"
        drpOwner.DataBind()
        ' If the identity name matches no User_ID in the list, setting SelectedValue throws and
        ' Page_Error redirects.
        drpOwner.SelectedValue = User.Identity.Name
    End Sub

    'This function fills the Node Type drop down list only with the active node types.

    Private Sub FillNodeType()
        drpNodeType.DataSource = ObjNodes.SELECT_ACTIVE_MMNODETYPE()
        drpNodeType.DataTextField = "TYPE_DESC"
        drpNodeType.DataValueField = "TYPE_CODE"
        drpNodeType.DataBind()
    End Sub

    Protected Sub btnAccept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAccept.Click

        ObjNodes = New MM_Nodes.Nodes(Connection.Provider, Connection.Strings)

        If ObjNodes.CREATENODEANDRELATION(ParentNodeID, _
                                        txtDescription.Text, _
                                       drpNodeType.SelectedValue, _
                                        drpOwner.SelectedValue, _
                                        User.Identity.Name, _
                                        CDate(Format(Now(), Multilingual.InsertDatePattern))) <> -1 Then

            Dim NewNodes As DataTable = ObjNodes.GetNewlyAddedNodes()
            ' NewNodeDetails.aspx reads this table from this user's session.
            Session("NewNodeTable") = NewNodes
            ' The popup opens only when at least one new node came back; the script also reloads
            ' the opener page and closes this window.
            If NewNodes.Rows.Count > 0 Then
                Dim CS As ClientScriptManager = Page.ClientScript
                ' The key check keeps the script from being registered twice in one response.
                If Not (CS.IsStartupScriptRegistered(Me.GetType, "NewGeneratedNodeWindow")) Then
                    Dim Script As String
                    Script = "var Win = window.open('NewNodeDetails.aspx','','width=500,height=200,status=0,toolbar=0,location=0,menubar=0,titlebar=0,resizable=0,addressbar=0');window.opener.location.href=window.opener.location.href;window.close();"
                    CS.RegisterStartupScript(Me.GetType, "NewGeneratedNodeWindow", Script, True)
                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' Any unhandled page exception sends the user to the shared error page.
    ''' </summary>
    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        Response.Redirect("../External/Exception.aspx")
    End Sub

End Class
