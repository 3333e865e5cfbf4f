Option Strict Off

Imports MM_Document
Imports MM_User
Imports System.Configuration

Partial Class Document_AddNewDocumentClass
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Numeric id of the signed-in user, parsed from the identity name on every request; used for
    ''' the add-mode creation label and as the CreatedBy value on insert.
    ''' </summary>
    Dim UserID As Integer
    
    Private Connection As String
    Private Provider As String

    Private oDocClass As Document
    Private oUser As User
    Private DocClass As String
    Private ClassDesc As String
    Private ClassActive As String
    Private CreateDate As Date
    Private CreatedBy As String

    ''' <summary>
    ''' Any unhandled exception on this page, including a failed parse of the user id or a failed
    ''' data call, sends the browser to the shared exception page.
    ''' </summary>
    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        Response.Redirect("../External/Exception.aspx")
    End Sub


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The authenticated identity name must be numeric text; otherwise CInt throws and
        ' Page_Error takes over.
        UserID = CInt(Me.Page.User.Identity.Name)

       


        Connection = ConfigurationManager.AppSettings("ConnectionString")
        Provider = ConfigurationManager.AppSettings("Provider")

        ' Create instance of the Document class.

        oDocClass = New Document(Provider, Connection)
        oUser = New User(Provider, Connection)


        ' Runs on every request, postbacks included, so the creation label is rebuilt each time
        ' rather than kept in view state.
        LoadCreationDetail()

        ' A DOC_CLASS query-string value switches the page into edit mode. The form is filled only
        ' on the first request so a postback keeps whatever the user typed.
        If Not Page.IsPostBack Then
            If Not Request.QueryString("DOC_CLASS") Is Nothing Then
                DocClass = Request.Params("DOC_CLASS")
                LoadDocClassData(DocClass)
            End If

        End If


    End Sub


    ''' <summary>
    ''' Fills the form from the first row the reader returns. The class code box is locked because
    ''' UpdateDocClassData sends the code from that box as the key of the record to change.
    ''' </summary>
    Private Sub LoadDocClassData(ByVal DOC_CLASS As String)
        Dim dReader As IDataReader
        dReader = oDocClass.GetDocClassDataForClassCode(DOC_CLASS)

        If Not dReader Is Nothing Then
            dReader.Read()
            Me.txtClassCode.Text = dReader("DOC_CLASS").ToString
            Me.txtDescription.Text = dReader("CLASS_DESC").ToString
            ' The stored CLASS_ACTIVE text must equal one of the drop-down item values for the
            ' selection to apply.
            Me.drpStatus.SelectedValue = dReader("CLASS_ACTIVE").ToString
            Me.txtClassCode.ReadOnly = True
            dReader.Close()
        End If


    End Sub

    ''' <summary>
    ''' In edit mode, the stored creation text is shown only when it is non-empty. In add mode, the
    ''' label is built from the current user's name and the current time for display only; the saved
    ''' CreateDate is taken later in btnSave_Click.
    ''' </summary>
    Private Sub LoadCreationDetail()
        If Not Request.QueryString("DOC_CLASS") Is Nothing Then
            Dim CreationDetails As String = oDocClass.GetDocClassCreationDetails(Request.QueryString("DOC_CLASS"))

            If Len(CreationDetails) > 0 Then
                Me.lblCreationDetails.Text = CreationDetails
                Me.lblCreationDetails.Visible = True
            End If

        Else
            Me.lblCreationDetails.Text = "Created by " & oUser.GetUserNameForUserID(UserID) & " on " & Now().ToString
        End If

        
    End Sub
    ''' <summary>
    ''' Expects btnSave_Click to have set DocClass and ClassDesc first. Only the first missing field
    ''' is reported; with both blank, the message is "Enter Class Code".
    ''' </summary>
    Private Function IsValidInput() As Boolean
        Dim bIsValid As Boolean = True

        If Len(Trim(DocClass)) = 0 Then
            lblError.Text = "Enter Class Code"
            lblError.Visible = True
            bIsValid = False
        ElseIf Len(Trim(ClassDesc)) = 0 Then
            lblError.Text = "Enter Description"
            lblError.Visible = True
            bIsValid = False
        End If

        Return bIsValid


    End Function
    Private Sub InsertDocClassData()
        Dim returnValue As Integer

        returnValue = oDocClass.INSERT_MMDOCUMENTCLASS(DocClass, ClassDesc, ClassActive, CreateDate, CreatedBy)

        ' The data call returns -1 on failure, which keeps the user on the form with a message.
        ' Any other value goes back to the class list.
        If returnValue = -1 Then
            lblError.Text = "Error occured while processing your request."
            lblError.Visible = True
        Else
            Response.Redirect("ListDocumentClass.aspx")
        End If

    End Sub

    Private Sub UpdateDocClassData()

        Dim returnValue As Integer

        returnValue = oDocClass.UPDATE_MMDOCUMENTCLASS(DocClass, ClassDesc, ClassActive)

        If returnValue = -1 Then
            lblError.Text = "Error occured while processing your request."
            lblError.Visible = True
        Else
            Response.Redirect("ListDocumentClass.aspx")
        End If

    End Sub


    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click

        ' The code is upper-cased and trimmed before validation, the duplicate check and saving,
        ' so " ab " is stored and compared as "AB".
        DocClass = txtClassCode.Text.ToUpper.Trim()
        ClassDesc = txtDescription.Text.Trim()
        ClassActive = drpStatus.SelectedValue

        If Not IsValidInput() Then
            Exit Sub
        End If

        ' This is the same DOC_CLASS test Page_Load uses, so a page opened for editing always
        ' updates and never inserts.
        If Not Request.QueryString("DOC_CLASS") Is Nothing Then
            UpdateDocClassData()
           
        Else

            ' New codes are checked against existing ones so two classes cannot share a code.
            If Len(Trim(txtClassCode.Text)) > 0 AndAlso oDocClass.DocumentClassCodeExists(DocClass) Then
                lblError.Text = "Duplicate Class Code."
                lblError.Visible = True
            Else
                ' The creation time and creator are captured only when a new class is inserted;
                ' updates leave them unchanged.
                CreateDate = Now()
                CreatedBy = CStr(UserID)
                InsertDocClassData()
            End If
        End If


    End Sub


End Class
