' Lets a user create a node type or, when the query string carries TypeCode, edit that existing
' one. On every load the page builds the node and user data objects from the Provider and
' ConnectionString app settings and fills the creation-details label. On first load it also binds
' the class list and, when editing, fills the form from the stored row. Saving copies the form
' into page fields, validates them, then updates or inserts (after a duplicate check) and returns
' to ListNodeType.aspx. Whether TypeCode is present decides between edit and create in loading,
' labelling and saving alike.
Imports System.Web.UI.WebControls
Imports MM_Document.Document
Imports MM_PseudoTables.PseudoTables
Imports MM_Nodes
Imports MM_User


Partial Class Nodes_AddNewNodeType
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Parsed with CInt from the signed-in identity's name, so that name must be numeric or every
    ''' load throws.
    ''' </summary>
    Private UserID As Integer
    Private Connection As String
    Private Provider As String
    Private Type_Code As String
    Private oNodeType As MM_Nodes.Nodes
    Private oUser As User

    ''' <summary>
    ''' Hold one save's form values; btnSave_Click fills them before IsValidInput reads TypeCode and
    ''' TypeDesc.
    ''' </summary>
    Private TypeCode As String
    Private TypeDesc As String
    Private TypeClass As String
    Private Active As String
    Private CreateDate As Date
    Private CreatedBy As String

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        UserID = CInt(Page.User.Identity.Name)
        Provider = ConfigurationManager.AppSettings("Provider")
        Connection = ConfigurationManager.AppSettings("ConnectionString")
        oNodeType = New MM_Nodes.Nodes(Provider, Connection)
        oUser = New User(Provider, Connection)
        LoadCreationDetail()
        ' The class list is bound before LoadNodeTypeData so the stored class can be selected
        ' among its items, and only on first load so posted choices are not overwritten.
        If Me.Page.IsPostBack = False Then
            LoadNodeTypeClass()
            If Request.QueryString("TypeCode") IsNot Nothing Then
                ' Any exception while reading the stored row, such as a SelectedValue missing from
                ' a list, is caught so the page still renders.
                Try
                    TypeCode = Request.QueryString("TypeCode")
                    LoadNodeTypeData(TypeCode)
                Catch ex As Exception
                End Try
            End If

        End If
    End Sub

    ''' <summary>
    ''' Fills the form from the reader's current row and locks the code box, since that code picks
    ''' the row UPDATE_MMNODETYPE changes.
    ''' </summary>
    Private Sub LoadNodeTypeData(ByVal Type_Code As String)

        Dim dr As IDataReader
        dr = oNodeType.SELECT_MMNODETYPE_FOR_NODETYPE(Type_Code)
        If dr IsNot Nothing Then
            dr.Read()
            txtNodeTypeCode.ReadOnly = True
            txtNodeTypeCode.Text = dr("TYPE_CODE").ToString
            txtDescription.Text = dr("TYPE_DESC").ToString
            drpNodeTypeClass.SelectedValue = dr("TYPE_CLASS").ToString
            drpNodeActive.SelectedValue = dr("Active").ToString
            dr.Close()
        End If

    End Sub

    ''' <summary>
    ''' Shows the stored creation text for an existing type; when that text is empty, or when
    ''' creating, it shows the current user's name with today's date and time instead, rebuilt on
    ''' every postback.
    ''' </summary>
    Private Sub LoadCreationDetail()
        Dim CreationDetails As String = ""
        If Request.QueryString("TypeCode") IsNot Nothing Then
            CreationDetails = oNodeType.GetCreationDetailsForNodeType(Request.QueryString("TypeCode").ToString)
            If Len(CreationDetails) > 0 Then
                lblCreationDetails.Text = CreationDetails
                lblCreationDetails.Visible = True
            Else
                lblCreationDetails.Text = "Created by " & oUser.GetUserNameForUserID(UserID) & _
                                                " on " & _
                                                Format(Now, "dd/MM/yyyy") & _
                                                " at " & _
                                                Format(Now(), "HH:mm tt")
            End If
        Else
            lblCreationDetails.Text = "Created by " & oUser.GetUserNameForUserID(UserID) & _
                                            " on " & _
                                            Format(Now, "dd/MM/yyyy") & _
                                            " at " & _
                                            Format(Now(), "HH:mm tt")
        End If
    End Sub

    ''' <summary>
    ''' TYPE_CLASS serves as both text and value; a Nothing table leaves the list unbound.
    ''' </summary>
    Private Sub LoadNodeTypeClass()
        Dim dt As New DataTable
        dt = oNodeType.GetAllNodeTypeClass
        If dt IsNot Nothing Then
            drpNodeTypeClass.DataSource = dt
            drpNodeTypeClass.DataTextField = "TYPE_CLASS"
            drpNodeTypeClass.DataValueField = "TYPE_CLASS"
            drpNodeTypeClass.DataBind()
        End If
    End Sub

    ''' <summary>
    ''' Stops at the first empty field, code before description, so one message shows; Trim makes
    ''' whitespace-only input count as empty.
    ''' </summary>
    Private Function IsValidInput() As Boolean
        IsValidInput = True

        If Len(Trim(TypeCode)) = 0 Then
            lblError.Text = "Enter Type Code"
            lblError.Visible = True
            IsValidInput = False

        ElseIf Len(Trim(TypeDesc)) = 0 Then
            lblError.Text = "Enter Description"
            lblError.Visible = True
            IsValidInput = False
        End If

    End Function

    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        Dim RowEffected As Integer

        ' Upper-casing before validation and the duplicate check makes "abc" and "ABC" the same
        ' type.
        TypeCode = txtNodeTypeCode.Text.ToUpper
        TypeDesc = txtDescription.Text
        Active = drpNodeActive.SelectedValue

        ' Non-blank free text overrides the drop-down, so a class not yet in the list can be
        ' entered.
        If txtNodeTypeClass.Text.Trim.Length > 0 Then
            TypeClass = txtNodeTypeClass.Text
        Else
            TypeClass = drpNodeTypeClass.SelectedValue
        End If
        If Not IsValidInput() Then Exit Sub

        ' For both update and insert, -1 from the data call shows the error label and keeps the
        ' user here; any other count redirects.
        If Request.QueryString("TypeCode") IsNot Nothing Then
            RowEffected = oNodeType.UPDATE_MMNODETYPE(TypeCode, TypeDesc, TypeClass, Active)

            If RowEffected = -1 Then
                lblError.Text = "Error occured while processing your request."
                lblError.Visible = True
            Else
                Response.Redirect("ListNodeType.aspx")
            End If
        Else
            ' Only inserts record a creator and date; the update call is passed neither.
            CreateDate = Now
            CreatedBy = CStr(UserID)

            'to check duplicate
            If oNodeType.CheckNodeTypeExists(TypeCode) Then
                lblError.Text = "Duplicate Node Type."
                lblError.Visible = True
                Exit Sub
            End If
            RowEffected = oNodeType.INSERT_MMNODETYPE(TypeCode, TypeDesc, TypeClass, Active, CreateDate, CreatedBy)
            If RowEffected = -1 Then
                lblError.Text = "Error occured while processing your request."
                lblError.Visible = True
            Else
                Response.Redirect("ListNodeType.aspx")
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
