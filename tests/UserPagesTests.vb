''' <summary>The user pages (Web.User): User/AddNewUser.aspx and User/UserList.aspx, through HTTP.</summary>
Public Class UserPagesTests
    Inherits WebTestBase

    Private Const Page As String = "User/AddNewUser.aspx"
    ''' <summary>
    ''' This is the prefix the master page gives to content controls, so F &amp; "txtUserCode" is
    ''' posted as ctl00$ContentPlaceHolder1$txtUserCode.
    ''' </summary>
    Private Const F As String = "ctl00$ContentPlaceHolder1$"

    Public Sub New(ByVal site As SiteFixture)
        MyBase.New(site)
    End Sub

    Private Shared Function NewCode() As String
        ' "P" followed by 12 upper-case hex digits, new on each call, so codes do not repeat
        ' between runs and differ from the "U" codes of UserTests.
        Return "P" & Guid.NewGuid.ToString("N").Substring(0, 12).ToUpper
    End Function

    ''' <summary>Fills the user form and clicks Save as the given user.</summary>
    Private Function Save(ByVal url As String, ByVal user As Integer, ByVal code As String, ByVal name As String, Optional ByVal status As String = "Y", Optional ByVal password As String = "pass1") As HttpResponseMessage
        ' The btnSave entry makes the postback count as a Save click. Department "Other" with
        ' "Sales" typed in is stored as "Sales", and the password fills both boxes.
        Return PostBack(url, user, New Dictionary(Of String, String) From {
            {F & "txtUserCode", code}, {F & "txtUserName", name}, {F & "drpDepartments", "Other"}, {F & "txtDepartment", "Sales"},
            {F & "txtUserPassword", password}, {F & "txtVerifyPassword", password}, {F & "drpStatus", status},
            {F & "drpUserType", "U"}, {F & "txtUserEmail", "a@example.org"}, {F & "btnSave", "Save"}})
    End Function

    Private Function AddThroughPage(ByVal code As String) As Integer
        ' Signs in as a separate fresh user, not the one being added.
        Dim r As HttpResponseMessage = Save(Page, NewUser(NewCode()), code, "Name " & code)
        Assert.Equal("/User/UserList.aspx", r.Headers.Location.OriginalString)
        Return CInt(Db.Scalar("SELECT USER_ID FROM MMUSER WHERE USER_CODE = @p0", code))
    End Function

    <Fact>
    Public Sub Add_StoresUserWithCreator()
        Dim admin As Integer = NewUser(NewCode())
        Dim code As String = NewCode()
        ' The code is posted in lower case but found below in upper case, so the page stores it
        ' upper-cased.
        Assert.Equal("/User/UserList.aspx", Save(Page, admin, code.ToLower, "Ann Added").Headers.Location.OriginalString)
        Dim row As DataRow = Db.Query("SELECT * FROM MMUSER WHERE USER_CODE = @p0", code).Rows(0)
        Assert.Equal({"Ann Added", "Sales", "Y", "U", admin.ToString}, {row("USER_NAME"), row("DEPARTMENT"), row("USER_ACTIVE"), row("USER_TYPE"), row("CREATE_BY").ToString})
        ' Shows only that the password is not kept as its upper-case plain text.
        Assert.NotEqual("PASS1", row("USER_PASSWORD"))
    End Sub

    <Fact>
    Public Sub List_ShowsUsersWithEditLinks()
        Dim code As String = NewCode()
        Dim id As Integer = AddThroughPage(code)
        Dim html As String = GetPage("User/UserList.aspx", id)
        Assert.Contains("href=""AddNewUser.aspx?uid=" & id & """>" & code & "<", html)
        Assert.Contains("Name " & code, html)
    End Sub

    <Fact>
    Public Sub Find_OpensUserForMaintenance()
        Dim code As String = NewCode()
        Dim id As Integer = AddThroughPage(code)
        Dim html As String = GetPage(Page & "?uid=" & id, id)
        Assert.Contains("User maintenance.", html)
        Assert.Contains("value=""Name " & code & """", html)
        ' The saved department "Sales" appears among the options and is the selected one.
        Assert.Contains("selected=""selected"" value=""Sales""", html)
        Assert.Contains("Created by ", html)
    End Sub

    <Fact>
    Public Sub Change_RenamesAndDeactivates()
        Dim code As String = NewCode()
        Dim id As Integer = AddThroughPage(code)
        Assert.Equal("/User/UserList.aspx", Save(Page & "?uid=" & id, id, code, "Renamed", "N").Headers.Location.OriginalString)
        Dim row As DataRow = Db.Query("SELECT * FROM MMUSER WHERE USER_ID = @p0", id).Rows(0)
        Assert.Equal({"Renamed", "N"}, {row("USER_NAME"), row("USER_ACTIVE")})
        ' "Pass1" matches the stored password regardless of case, as AddedUser_CanSignIn shows, so
        ' -1 comes from the deactivation.
        Assert.Equal(-1, New MM_User.Authentication(Db.Provider, Db.Connection).AuthenticateUser(code, "Pass1"))
    End Sub

    <Fact>
    Public Sub Edit_NeitherSendsNorLosesThePassword()
        Dim code As String = NewCode()
        Dim id As Integer = AddThroughPage(code)
        ' The password is stored in upper case, so this checks the edit page leaves it out.
        Assert.DoesNotContain("PASS1", GetPage(Page & "?uid=" & id, id))
        ' An empty password on edit keeps the old one, as the sign-in below confirms.
        Assert.Equal("/User/UserList.aspx", Save(Page & "?uid=" & id, id, code, "Renamed", password:="").Headers.Location.OriginalString)
        Assert.Equal(id, New MM_User.Authentication(Db.Provider, Db.Connection).AuthenticateUser(code, "pass1"))
    End Sub

    <Fact>
    Public Sub DuplicateCode_IsRefused()
        Dim code As String = NewCode()
        AddThroughPage(code)
        ' A refused save answers with the page itself rather than a redirect, so the message is
        ' read from the body.
        Dim html As String = Save(Page, NewUser(NewCode()), code, "Second").Content.ReadAsStringAsync().Result
        Assert.Contains("User code already exists. Please choose another.", html)
        Assert.Equal(1L, CLng(Db.Scalar("SELECT COUNT(*) FROM MMUSER WHERE USER_CODE = @p0", code)))
    End Sub

    <Fact>
    Public Sub EmptyName_IsRefused()
        Dim code As String = NewCode()
        ' A name of one space counts as empty, so nothing is stored.
        Dim html As String = Save(Page, NewUser(NewCode()), code, " ").Content.ReadAsStringAsync().Result
        Assert.Contains("Enter User Name", html)
        Assert.Equal(0L, CLng(Db.Scalar("SELECT COUNT(*) FROM MMUSER WHERE USER_CODE = @p0", code)))
    End Sub

    <Fact>
    Public Sub AddedUser_CanSignIn()
        Dim code As String = NewCode()
        Dim id As Integer = AddThroughPage(code)
        Dim auth As New MM_User.Authentication(Db.Provider, Db.Connection)
        ' Both the code and the password are matched regardless of case.
        Assert.Equal(id, auth.AuthenticateUser(code.ToLower, "Pass1"))
        Assert.Equal(-1, auth.AuthenticateUser(code, "wrong"))
    End Sub
End Class
