Imports MM_User
Imports MM_Security
Imports System.Web
Imports System.Web.Security
Imports System.Configuration
Imports System.IO
Imports System.Security.Permissions

Partial Class login
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Created in loginfrm_Load, which runs before the click handler on the same postback; if the
    ''' load throws before that point, the empty catch leaves this Nothing.
    ''' </summary>
    Private oFunction As Authentication
    Private UserID As Integer
    Dim objCheckSecurity As CheckSecurity

    ''' <summary>
    ''' Stays zero unless the serial key check passes, and a limit of zero blocks logins once any
    ''' user is counted.
    ''' </summary>
    Public MaxNoOfUsers As Integer

    Protected Sub btlLogin_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btlLogin.Click
        If Request.QueryString("window") = "popup" Then
            Response.Write("javascript:window.close();")
        End If
        lblMsg.Text = ""
        Dim strUserLoginName As String
        Dim strUserPassword As String
        ' Both values are trimmed and upper-cased, so " admin " is sent as "ADMIN".
        strUserLoginName = txtUserName.Text.Trim.ToUpper()
        strUserPassword = txtUserPassword.Text.Trim.ToUpper()
        ' The sign of the result picks the path below: positive is a normal user, zero is a
        ' special case, and negative shows the invalid-credentials message.
        UserID = oFunction.AuthenticateUser(strUserLoginName, strUserPassword)
        objCheckSecurity = New CheckSecurity(System.Configuration.ConfigurationSettings.AppSettings("Provider"), System.Configuration.ConfigurationSettings.AppSettings("ConnectionString"))
        If objCheckSecurity.Check_Serial_Key_Info Then
            MaxNoOfUsers = objCheckSecurity.MM_MAX_USER_ALLOWED
        End If
        ' The limit is enforced only once the count exceeds the maximum: with a maximum of 5, a
        ' count of 5 still lets the user in and a count of 6 blocks.
        If (Application("Users") > MaxNoOfUsers) Then
            lblMsg.Text = "The number of concurrent users for Lanmetec application exceeds the license limit. Please try later"
        Else
            If UserID > 0 Then
                ' The forms ticket name is set to the user ID, and other pages read it back from
                ' Page.User.Identity.Name.
                FormsAuthentication.RedirectFromLoginPage(UserID.ToString, False)
                Dim UserRole As String
                UserRole = oFunction.GetUserRole(UserID)
                Session("UserType") = UserRole
                Session("UserID") = UserID
                If Not Request.RawUrl = Nothing Then
                    ' The last URL segment keeps its query, so ".../app/Report.aspx?x=1" redirects
                    ' to "Report.aspx?x=1". Only logins through login.aspx increase the user
                    ' count.
                    If Not Request.RawUrl.ToString.Contains("login.aspx") Then
                        Dim DestPage As String
                        DestPage = Request.Url.ToString
                        DestPage = DestPage.Substring(DestPage.LastIndexOf("/") + 1)
                        Response.Redirect(DestPage)
                    Else
                        ' Locking makes the read, increment and write of the shared count atomic
                        ' across concurrent requests.
                        Application.Lock()
                        Application("Users") = Application("Users") + 1
                        Application.UnLock()
                        Response.Redirect("home.aspx")
                    End If
                End If
            End If
            ' An ID of zero gets user type "A" and does not increase the user count. ReturnUrl
            ' "/app/Test.aspx" leads to "Test.aspx".
            If UserID = 0 Then
                FormsAuthentication.RedirectFromLoginPage(UserID.ToString, False)
                Session("UserType") = "A"
                Session("UserID") = UserID
                If Not Request.QueryString("ReturnUrl") = Nothing Then
                    Dim SourceURL As String
                    SourceURL = Request.QueryString("ReturnUrl")
                    SourceURL = SourceURL.Substring(SourceURL.LastIndexOf("/") + 1)
                    Response.Redirect(SourceURL)
                Else
                    Response.Redirect("home.aspx")
                End If

            Else
                ' The message is shown and both text boxes are cleared.
                lblMsg.Text = "Invalid user credentials. Please try again"
                lblMsg.Visible = True
                txtUserName.Text = ""
                txtUserPassword.Text = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' The login form works only when Security\MSA.dll exists under the application base folder and
    ''' the serial key check passes. Otherwise an empty-name ticket is issued and the user is sent
    ''' to License.aspx.
    ''' </summary>
    Protected Sub loginfrm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles loginfrm.Load
        Try
            'This code is added for handling the concurrent user count.
            If (IO.File.Exists(System.AppDomain.CurrentDomain.BaseDirectory & "Security\MSA.dll")) Then
                objCheckSecurity = New CheckSecurity(System.Configuration.ConfigurationSettings.AppSettings("Provider"), System.Configuration.ConfigurationSettings.AppSettings("ConnectionString"))
                If (objCheckSecurity.Check_Serial_Key_Info) Then
                    MaxNoOfUsers = objCheckSecurity.MM_MAX_USER_ALLOWED
                    If (Application("Users") > MaxNoOfUsers) Then
                        lblMsg.Text = "The number of concurrent users for Lanmetec application exceeds the license limit. Please try later"
                    End If
                Else
                    FormsAuthentication.RedirectFromLoginPage("", False)
                    ' Response.Redirect ends the request, so the rest of this handler does not
                    ' run.
                    Response.Redirect("License.aspx")
                End If
            Else
                FormsAuthentication.RedirectFromLoginPage("", False)
                Response.Redirect("License.aspx")
            End If
            Dim sProvider As String
            Dim sConnectionString As String
            sProvider = ConfigurationManager.AppSettings("Provider")
            sConnectionString = ConfigurationManager.AppSettings("ConnectionString")
            oFunction = New Authentication(sProvider, sConnectionString)
            txtUserName.Focus()
            If Not Request.QueryString("Msg") Is Nothing Then
                ' The Msg value is HTML-encoded before it is displayed.
                lblMsg.Text = Server.HtmlEncode(Request.QueryString("Msg"))
                lblMsg.Visible = True
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Any unhandled error on this page abandons the session and redirects to the shared exception
    ''' page.
    ''' </summary>
    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        Session.Abandon()
        Response.Redirect("./External/Exception.aspx")
    End Sub 'Page_Error
End Class
