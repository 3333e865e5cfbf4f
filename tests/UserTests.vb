''' <summary>MM_User's jobs, each on users with codes of its own.</summary>
Public Class UserTests
    ''' <summary>
    ''' xUnit makes a new test class instance for each test, so each test gets its own User object.
    ''' </summary>
    Private ReadOnly Users As New MM_User.User(Db.Provider, Db.Connection)

    Private Shared Function NewCode() As String
        ' Codes are unique per call, so tests need no cleanup and do not clash between runs.
        Return "U" & Guid.NewGuid.ToString("N").Substring(0, 12).ToUpper
    End Function

    ''' <summary>Adds a user through INSERT_MMUSER and returns its USER_ID.</summary>
    Private Function AddUser(ByVal code As String, Optional ByVal active As String = "Y", Optional ByVal dept As String = "Dept", Optional ByVal createdBy As Integer = 0) As Integer
        Assert.Equal(1, Users.INSERT_MMUSER(code, "Name " & code, dept, "secret", active, New Date(2024, 3, 5, 14, 30, 0), createdBy, "U", code & "@example.org"))
        Return CInt(Db.Scalar("SELECT USER_ID FROM MMUSER WHERE USER_CODE = @p0", code))
    End Function

    <Fact>
    Public Sub AddUserStoresUpperCodeAndEncodedPassword()
        Dim code As String = NewCode()
        Dim id As Integer = AddUser(code.ToLower)
        Dim row As DataRow = Db.Query("SELECT * FROM MMUSER WHERE USER_ID = @p0", id).Rows(0)
        ' The code was passed in lower case and comes back in upper case.
        Assert.Equal(code, row("USER_CODE"))
        ' Decoding gives "SECRET", so the password is upper-cased before it is encoded.
        Assert.Equal("SECRET", New LANMETEC.ENCRYPTION.Encryption().DecodeEncryption(row("USER_PASSWORD").ToString))
        Assert.NotEqual("SECRET", row("USER_PASSWORD"))
        Assert.True(Users.HasUserEmailID(id))
    End Sub

    <Fact>
    Public Sub ChangeUser()
        Dim code As String = NewCode()
        Dim id As Integer = AddUser(code)
        ' The arguments are id, code, name, department, password, active "N", type "A" and an
        ' empty email. The empty email makes HasUserEmailID false below.
        Assert.Equal(1, Users.UPDATE_MMUSER(id, code, "Renamed", "Other", "pw", "N", "A", ""))
        Dim row As DataRow = Users.GetUserDetailsUserID(id).Rows(0)
        Assert.Equal("Renamed", row("USER_NAME"))
        Assert.Equal("A", row("USER_TYPE"))
        Assert.False(Users.HasUserEmailID(id))
    End Sub

    <Fact>
    Public Sub DeleteUser()
        Dim id As Integer = AddUser(NewCode())
        Assert.Equal(1, Users.DELETE_MMUSER(id))
        Assert.Equal(0, Users.GetUserDetailsUserID(id).Rows.Count)
    End Sub

    <Fact>
    Public Sub DuplicateUserCode()
        Dim code As String = NewCode()
        Assert.False(Users.CheckUserExists(code))
        AddUser(code)
        Assert.True(Users.CheckUserExists(code))
    End Sub

    <Fact>
    Public Sub DepartmentsAreListedOnce()
        Dim dept As String = "D" & NewCode()
        AddUser(NewCode(), dept:=dept)
        AddUser(NewCode(), dept:=dept)
        ' DEPARTMENT is quoted inside the filter, and the name built from NewCode holds only
        ' letters and digits.
        Assert.Single(Users.GetUniqueDepartments().Select("DEPARTMENT = '" & dept & "'"))
    End Sub

    <Fact>
    Public Sub AllAndActiveUsers()
        Dim active As Integer = AddUser(NewCode())
        Dim inactive As Integer = AddUser(NewCode(), "N")
        ' GetAllLanmetecUsers returns a DataSet, so its first table is filtered. Both users appear
        ' there, while GetActiveUsers keeps only the active one.
        Assert.Equal(2, Users.GetAllLanmetecUsers().Tables(0).Select("USER_ID IN (" & active & "," & inactive & ")").Length)
        Assert.Single(Users.GetActiveUsers().Select("USER_ID IN (" & active & "," & inactive & ")"))
        Assert.Empty(Users.GetActiveUsers_Exclude_CurLogin(active).Select("USER_ID = " & active))
    End Sub

    <Fact>
    Public Sub UserName()
        Dim code As String = NewCode()
        Dim id As Integer = AddUser(code)
        Assert.Equal("Name " & code, Users.GetUserNameForUserID(id))
        Assert.Equal("Name " & code, Users.GetLoginUsername(id))
        ' Id 0 has no row of its own but is named "Super User".
        Assert.Equal("Super User", Users.GetUserNameForUserID(0))
    End Sub

    <Fact>
    Public Sub CreationDetails()
        Dim creatorCode As String = NewCode()
        Dim creator As Integer = AddUser(creatorCode)
        Dim id As Integer = AddUser(NewCode(), createdBy:=creator)
        ' The expected text uses the format strings dd/MM/yyyy and HH:mm tt under the current
        ' culture, filled with the creator's name and AddUser's fixed time.
        Assert.Equal("Created by Name " & creatorCode & " on " & Format(New Date(2024, 3, 5), "dd/MM/yyyy") & " at " & Format(New Date(2024, 3, 5, 14, 30, 0), "HH:mm tt"), Users.GetCreationDetailsForUser(id.ToString))
        Assert.StartsWith("Created By Super User on ", Users.GetCreationDetailsForUser(creator.ToString))
    End Sub

    <Fact>
    Public Sub LastLogin()
        Dim id As Integer = AddUser(NewCode())
        Db.Query("UPDATE MMUSER SET LAST_LOGIN = @p0 WHERE USER_ID = @p1", New Date(2024, 6, 1, 8, 15, 0), id)
        ' LAST_LOGIN is set directly in the table, and the method's value is read back with CDate.
        Assert.Equal(New Date(2024, 6, 1, 8, 15, 0), CDate(Users.GetLastLoginTimeOfUser(id.ToString)))
    End Sub

    <Fact>
    Public Sub Status()
        Dim active As String = NewCode(), inactive As String = NewCode()
        AddUser(active)
        AddUser(inactive, "N")
        ' USER_ACTIVE "Y" and "N" come back as "Yes" and "No", looked up by code.
        Assert.Equal("Yes", Users.GetUserStatus(active))
        Assert.Equal("No", Users.GetUserStatus(inactive))
    End Sub

    <Fact>
    Public Sub Favourites()
        Dim id As Integer = AddUser(NewCode())
        ' Both nodes are made favourites by the select below, but only the one with NODE_STATUS
        ' 'A' is returned.
        Db.Query("INSERT INTO MMNODES (NODE_DESC, NODE_STATUS, OWNED_BY) VALUES ('Fav', 'A', @p0), ('Gone', 'D', @p0)", id)
        Db.Query("INSERT INTO MMFAVORITES (USER_ID, NODE_NUM) SELECT @p0, NODE_NUM FROM MMNODES WHERE OWNED_BY = @p0", id)
        Dim favs As DataTable = Users.GetAllUserFavourites(id.ToString)
        Assert.Single(favs.Rows)
        Assert.Equal("Fav", favs.Rows(0)("NODE_DESC"))
    End Sub
End Class
