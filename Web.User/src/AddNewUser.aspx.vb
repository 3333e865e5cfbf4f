Option Explicit On
Imports System.Web.UI
Imports System.Data
Imports System.Web.UI.WebControls
Imports MM_User

Imports System.Configuration

''' <summary>
''' The page both adds and edits users: a "uid" query string value switches Page_Load,
''' LoadCreationAndLogonDetails and btnSave_Click into edit mode, and its absence means a new user.
''' </summary>
Public Class AddNewUser
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' These fields are filled from the form in btnSave_Click so that IsValidUserInput can check
    ''' them. A new page instance handles each request, so they do not carry over between postbacks.
    ''' </summary>
    Dim UserCode As String
    Dim UserName As String
    Dim Password As String
    Dim Department As String
    Dim UserType As String
    Dim Status As String
    Dim Email As String
    Dim LogonDetailsString As String
    Dim CreationDetailsString As String
    ''' <summary>
    ''' UserID is set from the query string on every request by LoadCreationAndLogonDetails.
    ''' btnSave_Click relies on that on postbacks, because the parse in Page_Load runs only on first
    ''' load.
    ''' </summary>
    Dim UserID As Integer
    Dim Provider As String
    Dim Connection As String
    Dim oUser As MM_User.User

    ''' <summary>
    ''' EncMgr decodes the stored password when an edit leaves both password boxes blank.
    ''' </summary>
    Dim EncMgr As New LANMETEC.ENCRYPTION.Encryption
    Dim LoggedInUser As String

    Dim vemail As String
    Dim DBPassword As String

    Protected Overloads ReadOnly Property Profile() _
             As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected Sub Page_DataBinding(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DataBinding

    End Sub
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Provider = ConfigurationManager.AppSettings("Provider")
        Connection = ConfigurationManager.AppSettings("ConnectionString")
        ' oUser must exist before LoadCreationAndLogonDetails runs, because every branch there
        ' queries it.
        oUser = New MM_User.User(Provider, Connection)
        LoggedInUser = User.Identity.Name.ToString
        ' This runs on every request, postbacks included, so the labels are refilled and UserID is
        ' set each time.
        LoadCreationAndLogonDetails()

        ' Binding only on first load keeps the user's posted dropdown choices from being
        ' overwritten.
        If Page.IsPostBack = False Then
            ' Departments must be bound before LoadUserData, which looks for the stored department
            ' among the dropdown items.
            LoadDepartments()

            If Request.QueryString("uid") IsNot Nothing Then
                Try
                    ' A non-numeric uid throws here, and the empty Catch leaves the form blank.
                    UserID = Integer.Parse(Request.QueryString("uid"))
                    LoadUserData(UserID)
                Catch ex As Exception

                End Try
            End If
        End If

    End Sub

    Private Sub LoadDepartments()
        Dim dtDepartments As New DataTable
        ' Both the shown text and the value come from the DEPARTMENT column.
        dtDepartments = oUser.GetUniqueDepartments

        If dtDepartments IsNot Nothing Then
            drpDepartments.DataSource = dtDepartments
            drpDepartments.DataTextField = "DEPARTMENT"
            drpDepartments.DataValueField = "DEPARTMENT"
            drpDepartments.DataBind()
        End If
    End Sub
    Private Sub LoadCreationAndLogonDetails()
        Dim LogonTime As String

        If Request.QueryString("uid") IsNot Nothing Then
            ' The assignment converts the query string to Integer. A non-numeric value throws
            ' here, before the Try, and so reaches Page_Error.
            UserID = Request.QueryString("uid")
            lblTitle.Text = "User maintenance."
            Try
                ' Integer.Parse returns the number itself, which If treats as True when non-zero,
                ' so a uid of 0 skips this block.
                If Integer.Parse(UserID) Then
                    lblCreationDetails.Text = oUser.GetCreationDetailsForUser(UserID.ToString)
                    LogonTime = oUser.GetLastLoginTimeOfUser(UserID.ToString)
                    If LogonTime <> "" Then
                        ' The time uses a 24-hour hour with an AM/PM designator, so a login at
                        ' 3:05 in the afternoon shows as "15:05 PM".
                        lblLogonDetails.Text = Format(CDate(LogonTime), "dd/MM/yyyy") & " at " & Format(CDate(LogonTime), "HH:mm tt")
                    Else
                        LogonDetails.Visible = False
                    End If
                End If

            Catch ex As Exception

            End Try

        Else
            ' For a new user, the creator is the current login name, which is passed to
            ' GetUserNameForUserID.
            lblCreationDetails.Text = "Created by " & oUser.GetUserNameForUserID(LoggedInUser) & " on " & Format(Now(), "dd/MM/yyyy") & " at " & Format(Now(), "HH:mm tt")
            LogonDetails.Visible = False
        End If

    End Sub

    Protected Sub drpDepartments_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles drpDepartments.SelectedIndexChanged

    End Sub

    Protected Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' The code is trimmed and uppercased, so " ab1 " is checked and saved as "AB1".
        UserCode = txtUserCode.Text.Trim.ToUpper
        UserName = txtUserName.Text.Trim

        ' Text typed into the department box takes priority over the dropdown selection.
        If txtDepartment.Text.Trim.Length > 0 Then
            Department = txtDepartment.Text.Trim
        Else
            Department = drpDepartments.SelectedValue
        End If

        ' The password is uppercased. IsValidUserInput uppercases the verify box as well, so "abc"
        ' and "ABC" match.
        Password = txtUserPassword.Text.Trim.ToUpper
        If Request.QueryString("uid") IsNot Nothing AndAlso Password = "" AndAlso txtVerifyPassword.Text.Trim = "" Then
            ' Both password boxes left blank on an edit keep the stored password, which the page never sends.
            Dim dr As IDataReader = oUser.GetUserDetailsForUserID(UserID)
            dr.Read()
            DBPassword = dr.Item("USER_PASSWORD").ToString()
            dr.Close()
            If DBPassword <> "" Then
                ' Putting the decoded password into both Password and the verify box lets the
                ' non-empty and match checks pass.
                Password = EncMgr.DecodeEncryption(DBPassword)
                txtVerifyPassword.Text = Password
            End If
        End If
        UserType = drpUserType.SelectedValue
        Status = drpStatus.SelectedValue
        Email = txtUserEmail.Text.Trim
        Dim Success As Integer

        ' On failure, IsValidUserInput has already filled and shown lblError.
        If Not IsValidUserInput() Then Exit Sub

        If Request.QueryString("uid") IsNot Nothing Then
            ' An edit keys on UserID from the query string, and the code cannot change because
            ' LoadUserData makes its box read-only.
            Success = oUser.UPDATE_MMUSER(UserID, UserCode, UserName, Department, Password, Status, UserType, Email)

        Else
            ' The duplicate-code check runs only when inserting, not on edits.
            Dim UserExists As Boolean = oUser.CheckUserExists(UserCode)

            If UserExists Then
                lblError.Text = "User code already exists. Please choose another."
                lblError.Visible = True
                Exit Sub
            End If

            Success = oUser.INSERT_MMUSER(UserCode, UserName, Department, Password, Status, Now(), LoggedInUser, UserType, Email)
        End If

        ' A result of -1 is treated as failure and keeps the user on the page. Any other value
        ' returns to the user list.
        If Success = -1 Then
            lblError.Text = "Error occured while processing your request."
            lblError.Visible = True
            Exit Sub
        Else
            Response.Redirect("UserList.aspx")
        End If

    End Sub

    Private Function IsValidUserInput() As Boolean
        ' Each check that fails sets lblError and returns False, so only the first problem found
        ' is shown.
        IsValidUserInput = True

        If Len(Trim(UserCode)) = 0 Then
            lblError.Text = "Enter User code"
            lblError.Visible = True
            Return False
        End If

        If Len(Trim(UserName)) = 0 Then
            lblError.Text = "Enter User Name"
            lblError.Visible = True
            Return False
        End If

        If Len(Trim(Password)) = 0 Then
            lblError.Text = "Enter Password"
            lblError.Visible = True
            Return False
        End If

        If Len(Trim(txtVerifyPassword.Text)) = 0 Then
            lblError.Text = "Enter Verify Password"
            lblError.Visible = True
            Return False
        End If

        ' Choosing "Other" requires free text in the department box.
        If drpDepartments.SelectedValue = "Other" AndAlso Len(Trim(txtDepartment.Text.Trim)) = 0 Then
            lblError.Text = "Enter Department"
            lblError.Visible = True
            Return False
        End If

        ' An empty dropdown value is rejected even when the department text box has text.
        If drpDepartments.SelectedValue = "" Then
            lblError.Text = "Enter Department"
            lblError.Visible = True
            Return False
        End If

        If Len(Trim(Password)) > 0 AndAlso Len(Trim(txtVerifyPassword.Text)) > 0 AndAlso Password <> txtVerifyPassword.Text.ToUpper Then
            lblError.Text = "Verify Password is not matching with Password value"
            lblError.Visible = True
            Return False
        End If

    End Function

    ''' <summary>
    ''' This expects LoadDepartments to have bound the dropdown already, and it reads only the first
    ''' row returned.
    ''' </summary>
    Private Sub LoadUserData(ByVal UserID As Integer)
        Dim dr As IDataReader
        dr = oUser.GetUserDetailsForUserID(UserID)

        If dr IsNot Nothing Then
            dr.Read()
            txtUserCode.Text = dr.Item("USER_CODE").ToString()
            txtUserCode.ReadOnly = True
            txtUserName.Text = dr.Item("USER_NAME").ToString()


            ' A department not in the list selects the "Other" item and puts the name in the text
            ' box, so the dropdown must contain an "Other" item.
            If drpDepartments.Items.FindByValue(dr.Item("DEPARTMENT").ToString()) Is Nothing Then
                drpDepartments.SelectedValue = "Other"
                txtDepartment.Text = dr.Item("DEPARTMENT").ToString()
            Else
                drpDepartments.SelectedValue = dr.Item("DEPARTMENT").ToString()
            End If

            ' The stored status and type values have to match item values in their dropdowns for
            ' these selections to work.
            drpStatus.SelectedValue = dr.Item("USER_ACTIVE").ToString()
            drpUserType.SelectedValue = dr.Item("USER_TYPE").ToString()
            txtUserEmail.Text = dr.Item("EMAIL").ToString()

            ' Keeping the email in view state lets it survive postbacks.
            ViewState.Item("vemail") = dr.Item("EMAIL").ToString()

            dr.Close()
        End If
    End Sub

    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Error
        ' Any unhandled page error sends the browser to the shared exception page.
        Response.Redirect("../External/Exception.aspx")
    End Sub
End Class
