''' <summary>
''' Tests the node-type and new-node web pages end to end. Each test posts form fields as a test
''' user, then checks the returned HTML, the redirect targets and the database rows. SaveNodeType
''' and NewNodeUnder build the postbacks. NewNodeUnder resets the shared NNT node type on every
''' call, and NewParent inserts a parent node of that type and reads its number back. Each test
''' makes its own user with a distinct code, so its rows and pages can be told apart. Tests that
''' check fixed type codes delete those codes first, so reruns start from the same state.
''' </summary>
Public Class NodePagesTests
    Inherits WebTestBase

    ''' <summary>
    ''' Prefix ASP.NET gives the names of controls inside the master page's content placeholder. The
    ''' node-type form fields need it, while the NewNode post uses bare names.
    ''' </summary>
    Private Const P As String = "ctl00$ContentPlaceHolder1$"

    Public Sub New(ByVal site As SiteFixture)
        MyBase.New(site)
    End Sub

    ''' <summary>
    ''' Class is fixed to SITE and active to Y. The btnSave entry names the button as clicked, so
    ''' the page runs its save handler.
    ''' </summary>
    Private Function SaveNodeType(ByVal url As String, ByVal user As Integer, ByVal code As String, ByVal desc As String) As HttpResponseMessage
        Return PostBack(url, user, New Dictionary(Of String, String) From {
            {P & "txtNodeTypeCode", code}, {P & "txtDescription", desc}, {P & "txtNodeTypeClass", "SITE"},
            {P & "drpNodeActive", "Y"}, {P & "btnSave", "Save"}})
    End Function

    Private Function NewNodeUnder(ByVal parent As Integer, ByVal user As Integer, ByVal desc As String) As HttpResponseMessage
        ' Deleting and then reinserting NNT keeps its description, class and active flag the same
        ' on every call, whatever an earlier test left behind.
        Db.Query("DELETE FROM MMNODETYPE WHERE TYPE_CODE = 'NNT'")
        Db.Query("INSERT INTO MMNODETYPE (TYPE_CODE, TYPE_DESC, TYPE_CLASS, ACTIVE) VALUES ('NNT', 'Plant', 'SITE', 'Y')")
        ' The posting user is also the owner, and the type is NNT, so tests can find the created
        ' node by description and owner.
        Return PostBack("Nodes/NewNode.aspx?NodeID=" & parent, user, New Dictionary(Of String, String) From {
            {"txtDescription", desc}, {"drpOwner", user.ToString}, {"drpNodeType", "NNT"}, {"btnAccept", "Accept"}})
    End Function

    Private Function NewParent(ByVal user As Integer) As Integer
        Db.Query("INSERT INTO MMNODES (NODE_DESC, NODE_TYPE, NODE_STATUS, OWNED_BY) VALUES ('Parent site', 'NNT', 'A', @p0)", user)
        ' Returns the new parent's node number, read back as the highest NODE_NUM.
        Return CInt(Db.Scalar("SELECT MAX(NODE_NUM) FROM MMNODES"))
    End Function

    <Fact>
    Public Sub NodeType_IsAddedUpperCasedAndListed()
        Dim user As Integer = NewUser("NTADD")
        Db.Query("DELETE FROM MMNODETYPE WHERE TYPE_CODE = 'TADD'")
        ' The empty add page already shows the creator line, built from the user's code and
        ' today's date in dd/MM/yyyy form.
        Assert.Contains("Created by NTADD on " & Format(Now, "dd/MM/yyyy"), GetPage("Nodes/AddNewNodeType.aspx", user))
        ' The code is sent in lower case while the list link below expects TADD, so the save must
        ' store it upper-cased.
        Dim r As HttpResponseMessage = SaveNodeType("Nodes/AddNewNodeType.aspx", user, "tadd", "Added type")
        ' A successful save answers with a redirect to the list page instead of rendering the form
        ' again.
        Assert.EndsWith("ListNodeType.aspx", r.Headers.Location.OriginalString)
        Dim html As String = GetPage("Nodes/ListNodeType.aspx", user)
        Assert.Contains("href=""AddNewNodeType.aspx?TypeCode=TADD"">TADD</a>", html)
        Assert.Contains("Added type", html)
        ' The list also has a plain link to the add page with no TypeCode, which is the entry for
        ' adding a type.
        Assert.Contains("href=""AddNewNodeType.aspx""", html)
    End Sub

    <Fact>
    Public Sub NodeType_IsChanged()
        Dim user As Integer = NewUser("NTEDIT")
        Db.Query("DELETE FROM MMNODETYPE WHERE TYPE_CODE = 'TEDIT'")
        ' CREATE_DATE and CREATED_BY are set so that the edit page's creator line can be checked
        ' against fixed values.
        Db.Query("INSERT INTO MMNODETYPE (TYPE_CODE, TYPE_DESC, TYPE_CLASS, ACTIVE, CREATE_DATE, CREATED_BY) VALUES ('TEDIT', 'Old', 'SITE', 'Y', '2024-03-05', @p0)", user)
        Dim html As String = GetPage("Nodes/AddNewNodeType.aspx?TypeCode=TEDIT", user)
        ' The stored year-month-day value comes back day first, as dd/MM/yyyy.
        Assert.Contains("Created by NTEDIT on 05/03/2024", html)
        Assert.Contains("value=""Old""", html)
        ' The post goes to the URL carrying TypeCode, with that same code. The description check
        ' below confirms that the existing row was updated.
        Dim r As HttpResponseMessage = SaveNodeType("Nodes/AddNewNodeType.aspx?TypeCode=TEDIT", user, "TEDIT", "New desc")
        Assert.EndsWith("ListNodeType.aspx", r.Headers.Location.OriginalString)
        Assert.Equal("New desc", Db.Scalar("SELECT TYPE_DESC FROM MMNODETYPE WHERE TYPE_CODE = 'TEDIT'"))
    End Sub

    <Fact>
    Public Sub NodeType_DuplicateCodeIsRefused()
        Dim user As Integer = NewUser("NTDUP")
        Db.Query("DELETE FROM MMNODETYPE WHERE TYPE_CODE = 'TDUP'")
        Db.Query("INSERT INTO MMNODETYPE (TYPE_CODE, TYPE_DESC, TYPE_CLASS, ACTIVE) VALUES ('TDUP', 'First', 'SITE', 'Y')")
        ' Lower-case tdup must collide with the stored TDUP, so the duplicate check has to compare
        ' upper-cased codes.
        Dim r As HttpResponseMessage = SaveNodeType("Nodes/AddNewNodeType.aspx", user, "tdup", "Second")
        ' A refusal renders the page again with status 200 instead of redirecting, and the first
        ' row's description stays unchanged.
        Assert.Equal(HttpStatusCode.OK, r.StatusCode)
        Assert.Contains("Duplicate Node Type.", r.Content.ReadAsStringAsync().Result)
        Assert.Equal("First", Db.Scalar("SELECT TYPE_DESC FROM MMNODETYPE WHERE TYPE_CODE = 'TDUP'"))
    End Sub

    <Fact>
    Public Sub NodeType_EmptyCodeOrDescriptionIsRefused()
        Dim user As Integer = NewUser("NTEMPTY")
        ' The empty code is deleted too, so the final count of zero proves that neither refused
        ' save wrote a row.
        Db.Query("DELETE FROM MMNODETYPE WHERE TYPE_CODE IN ('', 'TEMPTY')")
        Assert.Contains("Enter Type Code", SaveNodeType("Nodes/AddNewNodeType.aspx", user, "", "No code").Content.ReadAsStringAsync().Result)
        Assert.Contains("Enter Description", SaveNodeType("Nodes/AddNewNodeType.aspx", user, "TEMPTY", "").Content.ReadAsStringAsync().Result)
        Assert.Equal(0L, CLng(Db.Scalar("SELECT COUNT(*) FROM MMNODETYPE WHERE TYPE_CODE IN ('', 'TEMPTY')")))
    End Sub

    <Fact>
    Public Sub NewNode_IsCreatedUnderParentListedInDetailsAndShownOnParent()
        Dim user As Integer = NewUser("NNUSER")
        Dim parent As Integer = NewParent(user)
        Dim r As HttpResponseMessage = NewNodeUnder(parent, user, "Boiler house")
        ' After the node is created, the response opens the details page in a new window by script
        ' rather than redirecting.
        Assert.Contains("window.open('NewNodeDetails.aspx'", r.Content.ReadAsStringAsync().Result)
        Dim node As Integer = CInt(Db.Scalar("SELECT NODE_NUM FROM MMNODES WHERE NODE_DESC = 'Boiler house' AND OWNED_BY = @p0", user))
        ' Exactly one structure row must link the parent to the new node, with link type P and
        ' today's date.
        Assert.Equal(1L, CLng(Db.Scalar("SELECT COUNT(*) FROM MMNODESTRUCTURE WHERE NODE_FROM = @p0 AND NODE_TO = @p1 AND LINK_TYPE = 'P' AND CREATE_DATE = CURDATE()", parent, node)))
        Dim details As String = GetPage("Nodes/NewNodeDetails.aspx", user)
        ' The details page shows the node as a table row: number, description, type code, and
        ' status written as Active.
        Assert.Contains("<td>" & node & "</td><td>Boiler house</td><td>NNT</td><td>Active</td>", details)
        Assert.Contains("Boiler house", GetPage("NodalDisplay.aspx?Nodal_Id=" & parent, user))
    End Sub

    <Fact>
    Public Sub NewNode_DetailsShowTheUsersOwnNewNodeNotAnotherUsers()
        Dim user As Integer = NewUser("NNMINE"), other As Integer = NewUser("NNOTHER")
        NewNodeUnder(NewParent(user), user, "My new node")
        ' A second instance on the same Site lets the other user's node be made through the same
        ' private helpers.
        Dim otherPages As New NodePagesTests(Site)
        otherPages.NewNodeUnder(otherPages.NewParent(other), other, "Other new node")
        ' The details page is per user, so only this user's new node may appear.
        Dim details As String = GetPage("Nodes/NewNodeDetails.aspx", user)
        Assert.Contains("My new node", details)
        Assert.DoesNotContain("Other new node", details)
    End Sub

    <Fact>
    Public Sub NewNode_WithEmptyDescriptionIsStillCreated()
        Dim user As Integer = NewUser("NNEMPTY")
        NewNodeUnder(NewParent(user), user, "")
        ' Leaving out the parent by its description leaves only the child. Its description must be
        ' an empty string, not NULL, for the equality to hold.
        Assert.Equal("", Db.Scalar("SELECT NODE_DESC FROM MMNODES WHERE OWNED_BY = @p0 AND NODE_TYPE = 'NNT' AND NODE_DESC <> 'Parent site'", user))
    End Sub

    <Fact>
    Public Sub HeaderSearch_FindsNodeByWordInDescription()
        Dim user As Integer = NewUser("SRCHUSER")
        Db.Query("INSERT INTO MMNODES (NODE_DESC, NODE_TYPE, NODE_STATUS, OWNED_BY) VALUES ('Turbine hall', 'T', 'A', @p0)", user)
        Dim node As Object = Db.Scalar("SELECT MAX(NODE_NUM) FROM MMNODES")
        ' The fields carry the PHeader prefix because the search box sits in the master page
        ' header.
        Dim r As HttpResponseMessage = PostBack("home.aspx", user, New Dictionary(Of String, String) From {{"ctl00$PHeader$txtSearch", "turbine"}, {"ctl00$PHeader$btnSubmit", "Search"}})
        ' The search posts back and redirects to the search page, with the word in q unchanged in
        ' case.
        Assert.Equal("/searches/searches.aspx?q=turbine", r.Headers.Location.OriginalString)
        ' Lower-case turbine must find Turbine hall. The result links one level up to NodalDisplay
        ' with the node number.
        Assert.Contains("href=""../NodalDisplay.aspx?Nodal_Id=" & node & """>Turbine hall</a>", GetPage("searches/searches.aspx?q=turbine", user))
    End Sub

    <Fact>
    Public Sub HeaderSearch_EmptyStaysOnPage()
        Dim r As HttpResponseMessage = PostBack("home.aspx", NewUser("SRCHEMPTY"), New Dictionary(Of String, String) From {{"ctl00$PHeader$txtSearch", ""}, {"ctl00$PHeader$btnSubmit", "Search"}})
        ' An empty search answers 200 instead of a redirect, so the user stays on the home page.
        Assert.Equal(HttpStatusCode.OK, r.StatusCode)
    End Sub
End Class
