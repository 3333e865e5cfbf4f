''' <summary>
''' Starts the site once (scripts/site.sh, port 8091 or MM_TEST_SITE_PORT) with a copy of web.config
''' that adds TestSignInModule and points at the test database; stops it at the end.
''' </summary>
Public Class SiteFixture
    Implements IDisposable

    Public ReadOnly Port As String = If(Environment.GetEnvironmentVariable("MM_TEST_SITE_PORT"), "8091")
    ''' <summary>
    ''' Three levels up from the test assembly's folder is taken as the root holding Web/web.config
    ''' and scripts/site.sh.
    ''' </summary>
    Private ReadOnly Root As String = IO.Path.GetFullPath(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(SiteFixture).Assembly.Location), "..", "..", ".."))

    Public Sub New()
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "mm-site-" & Port)
        IO.Directory.CreateDirectory(dir)
        ' Copied under the name Tests.dll because the module entry added below names the assembly
        ' "Tests".
        IO.File.Copy(GetType(SiteFixture).Assembly.Location, IO.Path.Combine(dir, "Tests.dll"), True)
        Dim config As String = IO.File.ReadAllText(IO.Path.Combine(Root, "Web", "web.config"))
        ' Group 1 keeps the key and the opening quote, and everything up to the next quote is
        ' replaced by the test connection string. The form "${1}" keeps the group reference apart
        ' from the text that follows it.
        config = Text.RegularExpressions.Regex.Replace(config, "(key=""ConnectionString"" value="")[^""]*", "${1}" & Db.Connection)
        ' Inserts the module just before <httpHandlers>. A web.config without that element stays
        ' unchanged, and X-Test-User headers then sign nobody in.
        config = config.Replace("<httpHandlers>", "<httpModules><add name=""TestSignIn"" type=""Tests.TestSignInModule, Tests"" /></httpModules>" & vbLf & "    <httpHandlers>")
        IO.File.WriteAllText(IO.Path.Combine(dir, "web.config"), config)
        Site("start", IO.Path.Combine(dir, "web.config"))
    End Sub

    Private Sub Site(ByVal cmd As String, Optional ByVal config As String = "")
        ' Runs, for example, bash scripts/site.sh start 8091 "/tmp/mm-site-8091/web.config" from
        ' the root. Stop passes an empty quoted config.
        Dim p As Process = Process.Start(New ProcessStartInfo("bash", String.Format("scripts/site.sh {0} {1} ""{2}""", cmd, Port, config)) With {.WorkingDirectory = Root, .UseShellExecute = False})
        p.WaitForExit()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Site("stop")
    End Sub
End Class

''' <summary>
''' xUnit builds one SiteFixture for all classes in the "Site" collection and disposes it after
''' their last test. It does not run those classes in parallel with each other.
''' </summary>
<CollectionDefinition("Site")>
Public Class SiteCollection
    Implements ICollectionFixture(Of SiteFixture)
End Class

''' <summary>What the web tests share: one running site, a client, a new user, requests and postbacks.</summary>
<Collection("Site")>
Public MustInherit Class WebTestBase

    Protected ReadOnly Site As SiteFixture
    Protected ReadOnly Http As HttpClient

    Public Sub New(ByVal site As SiteFixture)
        Me.Site = site
        ' Redirects are not followed so tests can read Location. Cookies are kept so the session
        ' set on a GET survives to the following POST.
        Http = New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False, .UseCookies = True, .CookieContainer = New CookieContainer})
        Http.BaseAddress = New Uri("http://127.0.0.1:" & site.Port & "/")
    End Sub

    Protected Function NewUser(ByVal name As String) As Integer
        Db.Query("INSERT INTO MMUSER (USER_CODE, USER_NAME, USER_ACTIVE, USER_TYPE, LAST_LOGIN) VALUES (@p0, @p0, 'Y', 'U', '2024-03-05 14:30:00')", name)
        ' Takes the highest id as the new row, which holds only while ids grow and nothing else
        ' inserts in between.
        Return CInt(Db.Scalar("SELECT MAX(USER_ID) FROM MMUSER"))
    End Function

    Protected Function Send(ByVal method As HttpMethod, ByVal url As String, ByVal user As Integer, Optional ByVal form As Dictionary(Of String, String) = Nothing) As HttpResponseMessage
        Dim req As New HttpRequestMessage(method, url)
        ' A negative user, such as -1 in the tests, sends no header, so the request is anonymous.
        If user >= 0 Then req.Headers.Add("X-Test-User", user.ToString)
        If form IsNot Nothing Then req.Content = New FormUrlEncodedContent(form)
        Return Http.SendAsync(req).Result
    End Function

    Protected Function GetPage(ByVal url As String, ByVal user As Integer) As String
        Dim r As HttpResponseMessage = Send(HttpMethod.Get, url, user)
        Assert.Equal(HttpStatusCode.OK, r.StatusCode)
        Return r.Content.ReadAsStringAsync().Result
    End Function

    ''' <summary>Posts back the page's form as a click on the control named by target.</summary>
    Protected Function PostBack(ByVal url As String, ByVal user As Integer, ByVal fields As Dictionary(Of String, String)) As HttpResponseMessage
        Dim html As String = GetPage(url, user)
        ' Picks hidden fields such as __VIEWSTATE whose name comes before the value in the tag.
        ' Fields the caller already set win, so a test can supply __EVENTTARGET itself.
        For Each m As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(html, "name=""(__[A-Z]+)""[^>]*value=""([^""]*)""")
            If Not fields.ContainsKey(m.Groups(1).Value) Then fields(m.Groups(1).Value) = WebUtility.HtmlDecode(m.Groups(2).Value)
        Next
        Return Send(HttpMethod.Post, url, user, fields)
    End Function

End Class
