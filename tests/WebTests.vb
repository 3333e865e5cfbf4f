''' <summary>
''' Starts the site once (scripts/site.sh, port 8091 or MM_TEST_SITE_PORT) with a copy of web.config
''' that adds TestSignInModule and points at the test database; stops it at the end.
''' </summary>
Public Class SiteFixture
    Implements IDisposable

    Public ReadOnly Port As String = If(Environment.GetEnvironmentVariable("MM_TEST_SITE_PORT"), "8091")
    Private ReadOnly Root As String = IO.Path.GetFullPath(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(SiteFixture).Assembly.Location), "..", "..", ".."))

    Public Sub New()
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "mm-site-" & Port)
        IO.Directory.CreateDirectory(dir)
        IO.File.Copy(GetType(SiteFixture).Assembly.Location, IO.Path.Combine(dir, "Tests.dll"), True)
        Dim config As String = IO.File.ReadAllText(IO.Path.Combine(Root, "Web", "web.config"))
        config = Text.RegularExpressions.Regex.Replace(config, "(key=""ConnectionString"" value="")[^""]*", "${1}" & Db.Connection)
        config = config.Replace("<httpHandlers>", "<httpModules><add name=""TestSignIn"" type=""Tests.TestSignInModule, Tests"" /></httpModules>" & vbLf & "    <httpHandlers>")
        IO.File.WriteAllText(IO.Path.Combine(dir, "web.config"), config)
        Site("start", IO.Path.Combine(dir, "web.config"))
    End Sub

    Private Sub Site(ByVal cmd As String, Optional ByVal config As String = "")
        Dim p As Process = Process.Start(New ProcessStartInfo("bash", String.Format("scripts/site.sh {0} {1} ""{2}""", cmd, Port, config)) With {.WorkingDirectory = Root, .UseShellExecute = False})
        p.WaitForExit()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Site("stop")
    End Sub
End Class

Public Class WebTests
    Implements IClassFixture(Of SiteFixture)

    Private ReadOnly Site As SiteFixture
    Private ReadOnly Http As HttpClient

    Public Sub New(ByVal site As SiteFixture)
        Me.Site = site
        Http = New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False, .UseCookies = True, .CookieContainer = New CookieContainer})
        Http.BaseAddress = New Uri("http://127.0.0.1:" & site.Port & "/")
    End Sub

    Private Function NewUser(ByVal name As String) As Integer
        Db.Query("INSERT INTO MMUSER (USER_CODE, USER_NAME, USER_ACTIVE, USER_TYPE, LAST_LOGIN) VALUES (@p0, @p0, 'Y', 'U', '2024-03-05 14:30:00')", name)
        Return CInt(Db.Scalar("SELECT MAX(USER_ID) FROM MMUSER"))
    End Function

    Private Function Send(ByVal method As HttpMethod, ByVal url As String, ByVal user As Integer, Optional ByVal form As Dictionary(Of String, String) = Nothing) As HttpResponseMessage
        Dim req As New HttpRequestMessage(method, url)
        If user >= 0 Then req.Headers.Add("X-Test-User", user.ToString)
        If form IsNot Nothing Then req.Content = New FormUrlEncodedContent(form)
        Return Http.SendAsync(req).Result
    End Function

    Private Function GetPage(ByVal url As String, ByVal user As Integer) As String
        Dim r As HttpResponseMessage = Send(HttpMethod.Get, url, user)
        Assert.Equal(HttpStatusCode.OK, r.StatusCode)
        Return r.Content.ReadAsStringAsync().Result
    End Function

    ''' <summary>Posts back the page's form as a click on the control named by target.</summary>
    Private Function PostBack(ByVal url As String, ByVal user As Integer, ByVal fields As Dictionary(Of String, String)) As HttpResponseMessage
        Dim html As String = GetPage(url, user)
        For Each m As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(html, "name=""(__[A-Z]+)""[^>]*value=""([^""]*)""")
            If Not fields.ContainsKey(m.Groups(1).Value) Then fields(m.Groups(1).Value) = WebUtility.HtmlDecode(m.Groups(2).Value)
        Next
        Return Send(HttpMethod.Post, url, user, fields)
    End Function

    <Fact>
    Public Sub Login_SendsUnlicensedSiteToLicensePage()
        Dim r As HttpResponseMessage = Send(HttpMethod.Get, "login.aspx", -1)
        Assert.Equal("/License.aspx", r.Headers.Location.OriginalString)
        Assert.Contains("no licence", GetPage("License.aspx", -1))
    End Sub

    <Fact>
    Public Sub Home_ShowsUserNameLastLoginAndDocumentArea()
        Dim user As Integer = NewUser("HOMEUSER")
        Dim html As String = GetPage("home.aspx", user)
        Assert.Contains("Welcome to: HOMEUSER", html)
        Assert.Contains("Last Login:05/03/2024 at 14:30", html)
        Assert.Contains("<h3>Documents</h3>", html)
    End Sub

    <Fact>
    Public Sub NodalDisplay_ShowsNodeNameSynopsisIconDocumentsAndPanels()
        Dim user As Integer = NewUser("NODEUSER")
        Db.Query("INSERT INTO MMNODES (NODE_DESC, NODE_TYPE, NODE_STATUS, SYNOPSIS, OWNED_BY, ICON) VALUES ('Plant A', 'T', 'A', 'Main plant', @p0, @p1)", user, New Byte() {71, 73, 70})
        Dim node As Integer = CInt(Db.Scalar("SELECT MAX(NODE_NUM) FROM MMNODES"))
        Db.Query("INSERT INTO MMDOCUMENT (DOC_REF, DOC_DESC, NODE_NUM, DOC_STATUS, VERSION, CREATED_BY) VALUES ('R-1', 'Safety manual', @p0, 'I', '1', @p1)", node, user)
        Dim html As String = GetPage("NodalDisplay.aspx?Nodal_Id=" & node, user)
        Assert.Contains(">Plant A<", html)
        Assert.Contains("Main plant", html)
        Assert.Contains("Safety manual", html)
        Assert.Contains("<h3>Data tables</h3>", html)
        Dim icon As HttpResponseMessage = Send(HttpMethod.Get, "showimage.aspx", user)
        Assert.Equal(New Byte() {71, 73, 70}, icon.Content.ReadAsByteArrayAsync().Result)
    End Sub

    <Fact>
    Public Sub MyPages_ShowTheirLists()
        Dim user As Integer = NewUser("LISTUSER")
        Db.Query("INSERT INTO MMALERTS (USER_ID, ALERT_TYPE, ALERT_REF, ALERT_DESC) VALUES (@p0, 'D', '1', 'Review due')", user)
        Db.Query("INSERT INTO MMDOCUMENT (DOC_REF, DOC_DESC, NODE_NUM, DOC_STATUS, VERSION, CREATED_BY) VALUES ('R-2', 'My own report', 0, 'I', '1', @p0)", user)
        Db.Query("INSERT INTO MMNODES (NODE_DESC, NODE_TYPE, NODE_STATUS, OWNED_BY) VALUES ('My node', 'T', 'A', @p0)", user)
        Assert.Contains("My own report", GetPage("MyDoc.aspx", user))
        Assert.Contains("Review due", GetPage("MyAlert.aspx", user))
        Assert.Contains("My own report", GetPage("FavouritesNodes/MyDocuments.aspx", user))
        Assert.Contains("Review due", GetPage("FavouritesNodes/MyAlerts.aspx", user))
        Assert.Contains("My node", GetPage("FavouritesNodes/MyAction.aspx", user))
        Assert.Contains("<h3>Data tables</h3>", GetPage("FavouritesNodes/MyInformation.aspx", user))
    End Sub

    <Theory>
    <InlineData("ctl00$PHeader$Logout.x", "1")>
    <InlineData("__EVENTTARGET", "ctl00$Navigationbar$btnLogout")>
    Public Sub SignOut_RecordsLoginTimeAndReturnsToLogin(ByVal field As String, ByVal value As String)
        Dim user As Integer = NewUser("OUTUSER")
        Dim fields As New Dictionary(Of String, String) From {{field, value}, {"ctl00$PHeader$Logout.y", "1"}}
        If field = "__EVENTTARGET" Then fields.Remove("ctl00$PHeader$Logout.y")
        Dim r As HttpResponseMessage = PostBack("home.aspx", user, fields)
        Assert.Equal(HttpStatusCode.Found, r.StatusCode)
        Assert.EndsWith("login.aspx", r.Headers.Location.OriginalString)
        Assert.True(CDate(Db.Scalar("SELECT LAST_LOGIN FROM MMUSER WHERE USER_ID = @p0", user)) > Now.AddMinutes(-5))
    End Sub

    <Fact>
    Public Sub PageError_LandsOnExceptionPage()
        Dim r As HttpResponseMessage = Send(HttpMethod.Get, "home.aspx?pop=x", NewUser("ERRUSER"))
        Assert.EndsWith("External/Exception.aspx", r.Headers.Location.OriginalString)
    End Sub
End Class
