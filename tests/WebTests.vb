''' <summary>
''' Drives the running site over HTTP as users made on the fly by NewUser and signed in through the
''' X-Test-User header. Each test seeds rows with Db.Query, then looks for their text in the
''' returned HTML. Because redirects are not followed, some tests look instead at the Location of
''' the response. Follow finds a link by its text, resolves it against the page, checks that it
''' opens and returns its path, so link tests compare destinations. Sign-out goes through PostBack,
''' which reuses the page's hidden fields.
''' </summary>
Public Class WebTests
    Inherits WebTestBase

    Public Sub New(ByVal site As SiteFixture)
        MyBase.New(site)
    End Sub

    <Fact>
    Public Sub Login_SendsUnlicensedSiteToLicensePage()
        ' -1 sends no user header. The test site has no licence, so login redirects to
        ' License.aspx.
        Dim r As HttpResponseMessage = Send(HttpMethod.Get, "login.aspx", -1)
        Assert.Equal("/License.aspx", r.Headers.Location.OriginalString)
        Assert.Contains("no licence", GetPage("License.aspx", -1))
    End Sub

    <Fact>
    Public Sub Home_ShowsUserNameLastLoginAndDocumentArea()
        Dim user As Integer = NewUser("HOMEUSER")
        Dim html As String = GetPage("home.aspx", user)
        Assert.Contains("Welcome to: HOMEUSER", html)
        ' NewUser fixes LAST_LOGIN at 2024-03-05 14:30, which the page shows as 05/03/2024 at
        ' 14:30.
        Assert.Contains("Last Login:05/03/2024 at 14:30", html)
        Assert.Contains("<h3>Documents</h3>", html)
    End Sub

    <Fact>
    Public Sub NodalDisplay_ShowsNodeNameSynopsisIconDocumentsAndPanels()
        Dim user As Integer = NewUser("NODEUSER")
        Db.Query("INSERT INTO MMNODES (NODE_DESC, NODE_TYPE, NODE_STATUS, SYNOPSIS, OWNED_BY, ICON) VALUES ('Plant A', 'T', 'A', 'Main plant', @p0, @p1)", user, New Byte() {71, 73, 70})
        ' The highest NODE_NUM is taken as the node just inserted.
        Dim node As Integer = CInt(Db.Scalar("SELECT MAX(NODE_NUM) FROM MMNODES"))
        Db.Query("INSERT INTO MMDOCUMENT (DOC_REF, DOC_DESC, NODE_NUM, DOC_STATUS, VERSION, CREATED_BY) VALUES ('R-1', 'Safety manual', @p0, 'I', '1', @p1)", node, user)
        Dim html As String = GetPage("NodalDisplay.aspx?Nodal_Id=" & node, user)
        Assert.Contains(">Plant A<", html)
        Assert.Contains("Main plant", html)
        Assert.Contains("Safety manual", html)
        Assert.Contains("<h3>Data tables</h3>", html)
        ' showimage.aspx gets no node id, so it relies on the NodalDisplay request just made with
        ' the same client. The icon bytes must come back unchanged.
        Dim icon As HttpResponseMessage = Send(HttpMethod.Get, "showimage.aspx", user)
        Assert.Equal(New Byte() {71, 73, 70}, icon.Content.ReadAsByteArrayAsync().Result)
    End Sub

    <Fact>
    Public Sub NodalDisplay_UnknownNodeShowsThePageWithoutTheNode()
        ' An id with no node behind it still renders the page.
        Assert.Contains("<h3>Data tables</h3>", GetPage("NodalDisplay.aspx?Nodal_Id=999999", NewUser("NONODE")))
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
        ' An image button posts its click as .x and .y coordinates. The second case raises the
        ' postback through __EVENTTARGET instead, so the .y entry is dropped.
        Dim fields As New Dictionary(Of String, String) From {{field, value}, {"ctl00$PHeader$Logout.y", "1"}}
        If field = "__EVENTTARGET" Then fields.Remove("ctl00$PHeader$Logout.y")
        Dim r As HttpResponseMessage = PostBack("home.aspx", user, fields)
        Assert.Equal(HttpStatusCode.Found, r.StatusCode)
        Assert.EndsWith("login.aspx", r.Headers.Location.OriginalString)
        ' NewUser set LAST_LOGIN in 2024, so a value within the last five minutes shows sign-out
        ' wrote it.
        Assert.True(CDate(Db.Scalar("SELECT LAST_LOGIN FROM MMUSER WHERE USER_ID = @p0", user)) > Now.AddMinutes(-5))
    End Sub

    ''' <summary>Opens the link with this text on the page and returns the path it led to.</summary>
    Private Function Follow(ByVal page As String, ByVal label As String, ByVal user As Integer) As String
        ' The label goes into the pattern unescaped, and the labels used here hold only letters
        ' and spaces. Without a match the group is empty and the URL resolves to the page itself.
        Dim m As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(GetPage(page, user), "href=""([^""]*)""[^>]*>" & label & "</a>")
        ' Resolving against the page's URL makes links relative to its folder work. HtmlDecode
        ' turns &amp; in a query back into &.
        Dim url As New Uri(New Uri(Http.BaseAddress, page), WebUtility.HtmlDecode(m.Groups(1).Value))
        GetPage(url.ToString, user)
        Return url.PathAndQuery
    End Function

    <Fact>
    Public Sub HomeAndNodePanels_LinkToTheirItems()
        Dim user As Integer = NewUser("LINKUSER")
        Db.Query("INSERT INTO MMNODES (NODE_DESC, NODE_TYPE, NODE_STATUS, OWNED_BY) VALUES ('Link parent', 'T', 'A', @p0), ('Link child', 'T', 'A', @p0)", user)
        ' Both nodes come from one insert, so MAX minus 1 is the parent and node + 1 the child,
        ' provided their ids are consecutive.
        Dim node As Integer = CInt(Db.Scalar("SELECT MAX(NODE_NUM) FROM MMNODES")) - 1
        Db.Query("INSERT INTO MMNODESTRUCTURE (NODE_FROM, NODE_TO, LINK_TYPE) VALUES (@p0, @p1, 'P')", node, node + 1)
        Db.Query("INSERT INTO MMDOCUMENT (DOC_REF, DOC_DESC, NODE_NUM, DOC_STATUS, VERSION, CREATED_BY) VALUES ('L-1', 'Link doc', @p0, 'I', '1', @p1)", node, user)
        Dim doc As Object = Db.Scalar("SELECT MAX(DOC_NO) FROM MMDOCUMENT")
        Db.Query("INSERT INTO MMTABLEDEF (TABLE_NAME, TABLE_OWNER, NODE_NO) VALUES ('Link table', @p0, @p1)", user, node)
        Dim table As Object = Db.Scalar("SELECT MAX(TABLENO) FROM MMTABLEDEF")
        ' The 'D' alert refers to the document number and the 'S' alert to the node number.
        Db.Query("INSERT INTO MMALERTS (USER_ID, ALERT_TYPE, ALERT_REF, ALERT_DESC) VALUES (@p0, 'D', @p1, 'Doc alert'), (@p0, 'S', @p2, 'Node alert')", user, doc, node)
        Assert.Equal("/NodalDisplay.aspx?Nodal_Id=" & node, Follow("home.aspx", "Link parent", user))
        Assert.Equal("/Document/DocumentProperties.aspx?RefNo=" & doc, Follow("home.aspx", "Link doc", user))
        Assert.Equal("/DataGridDataEntry/DataGridDataEntry.aspx?TabNo=" & table, Follow("home.aspx", "Link table", user))
        Assert.Equal("/Document/DocumentProperties.aspx?RefNo=" & doc, Follow("FavouritesNodes/MyAlerts.aspx", "Doc alert", user))
        Assert.Equal("/NodalDisplay.aspx?Nodal_Id=" & node + 1, Follow("NodalDisplay.aspx?Nodal_Id=" & node, "Link child", user))
        Assert.Equal("/NodalDisplay.aspx?Nodal_Id=" & node, Follow("NodalDisplay.aspx?Nodal_Id=" & node, "Node alert", user))
        Assert.Equal("/DataGridDataEntry/DataGridDataEntry.aspx?TabNo=" & table, Follow("NodalDisplay.aspx?Nodal_Id=" & node, "Link table", user))
        ' 'Stray alert' is a 'D' alert whose reference equals the child's node number. The child
        ' page must therefore tell alerts apart by type, not only by reference.
        Db.Query("INSERT INTO MMALERTS (USER_ID, ALERT_TYPE, ALERT_REF, ALERT_DESC) VALUES (@p0, 'D', @p1, 'Stray alert'), (@p0, 'S', @p1, 'Child alert')", user, node + 1)
        Dim child As String = GetPage("NodalDisplay.aspx?Nodal_Id=" & node + 1, user)
        Assert.Contains("Child alert", child)
        Assert.DoesNotContain("Doc alert", child)
        Assert.DoesNotContain("Stray alert", child)
        ' The child's alert stays off the parent's page.
        Assert.DoesNotContain("Child alert", GetPage("NodalDisplay.aspx?Nodal_Id=" & node, user))
    End Sub

    <Fact>
    Public Sub Favourite_OpensItsNodeFromHomeAndSearch()
        Dim user As Integer = NewUser("FAVUSER")
        ' The node is owned by user 0, so only the favourite links it to this user.
        Db.Query("INSERT INTO MMNODES (NODE_DESC, NODE_TYPE, NODE_STATUS, OWNED_BY) VALUES ('Fav plant', 'T', 'A', 0)")
        Dim node As Object = Db.Scalar("SELECT MAX(NODE_NUM) FROM MMNODES")
        Db.Query("INSERT INTO MMFAVORITES (USER_ID, NODE_NUM) VALUES (@p0, @p1)", user, node)
        Assert.Equal("/NodalDisplay.aspx?Nodal_Id=" & node, Follow("home.aspx", "Fav plant", user))
        ' The lower-case query "fav" finds "Fav plant".
        Assert.Equal("/NodalDisplay.aspx?Nodal_Id=" & node, Follow("searches/searches.aspx?q=fav", "Fav plant", user))
    End Sub

    <Fact>
    Public Sub MyAction_UnknownNodeShowsThePageBadIdLandsOnExceptionPage()
        Dim user As Integer = NewUser("ACTERR")
        Assert.Contains("<h3>Nodes</h3>", GetPage("FavouritesNodes/MyAction.aspx?Nodal_Id=999999", user))
        ' A non-numeric id is redirected to the exception page, which must itself open with status
        ' 200.
        Dim r As HttpResponseMessage = Send(HttpMethod.Get, "FavouritesNodes/MyAction.aspx?Nodal_Id=x", user)
        Assert.Equal("/External/Exception.aspx", r.Headers.Location.OriginalString)
        GetPage(r.Headers.Location.OriginalString, user)
    End Sub

    <Fact>
    Public Sub PageError_LandsOnExceptionPage()
        ' pop=x makes the page fail, and the failure redirects to the exception page.
        Dim r As HttpResponseMessage = Send(HttpMethod.Get, "home.aspx?pop=x", NewUser("ERRUSER"))
        Assert.EndsWith("External/Exception.aspx", r.Headers.Location.OriginalString)
    End Sub
End Class
