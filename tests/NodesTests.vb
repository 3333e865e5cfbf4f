''' <summary>MM_Nodes' jobs, each on node types, nodes and users of its own.</summary>
Public Class NodesTests
    ''' <summary>
    ''' xUnit builds a new class instance for each test, so every test gets its own Nodes on the
    ''' shared provider and connection.
    ''' </summary>
    Private ReadOnly Nodes As New MM_Nodes.Nodes(Db.Provider, Db.Connection)

    Private Shared Function NewCode() As String
        ' The code is N plus the first 12 hex digits of a new GUID, upper-cased, giving 13
        ' characters such as N3F2A9C01B7DE. That makes clashes between tests or runs unlikely.
        Return "N" & Guid.NewGuid.ToString("N").Substring(0, 12).ToUpper
    End Function

    ''' <summary>A user for a test to own nodes; returns its USER_ID.</summary>
    Private Shared Function NewUser(Optional ByVal active As String = "Y") As Integer
        Dim code As String = NewCode()
        ' Code and name both come from the one new code, so the USER_ID can be read back by
        ' USER_CODE. Passing "N" makes an inactive user.
        Db.Query("INSERT INTO MMUSER (USER_CODE, USER_NAME, USER_ACTIVE) VALUES (@p0, @p1, @p2)", code, "Owner " & code, active)
        Return CInt(Db.Scalar("SELECT USER_ID FROM MMUSER WHERE USER_CODE = @p0", code))
    End Function

    Private Function NewNode(ByVal owner As Integer, Optional ByVal desc As String = "Node") As Integer
        ' Type T, status A, and the same user in both user slots. The return value is the new
        ' NODE_NUM, as CreateNodeReturnsItsIdentity checks.
        Return Nodes.INSERT_MMNODES_GET_IDENTITY(desc, "T", Nothing, "A", Now, owner, owner, Nothing, Nothing)
    End Function

    <Fact>
    Public Sub AddNodeType()
        Dim code As String = NewCode()
        Dim user As Integer = NewUser()
        ' A return of 1 counts as one row inserted. The creating user's id is passed as text.
        Assert.Equal(1, Nodes.INSERT_MMNODETYPE(code, "Desc", "Class", "Y", New Date(2024, 2, 1), user.ToString))
        Using dr As IDataReader = Nodes.SELECT_MMNODETYPE_FOR_NODETYPE(code)
            Assert.True(dr.Read())
            Assert.Equal("Desc", dr("TYPE_DESC"))
        End Using
        ' The creation line joins the user's USER_NAME with the create date as dd/MM/yyyy, so the
        ' test builds the expected text from the stored name.
        Assert.Equal("Created by " & Db.Scalar("SELECT USER_NAME FROM MMUSER WHERE USER_ID = @p0", user).ToString & " on 01/02/2024", Nodes.GetCreationDetailsForNodeType(code))
    End Sub

    <Fact>
    Public Sub ChangeNodeType()
        Dim code As String = NewCode()
        Nodes.INSERT_MMNODETYPE(code, "Desc", "Class", "Y", Now, "0")
        ' A return of 1 means one row changed. The code is the key and keeps its value while
        ' description, class and flag change.
        Assert.Equal(1, Nodes.UPDATE_MMNODETYPE(code, "New desc", "Other", "N"))
        Dim row As DataRow = Db.Query("SELECT * FROM MMNODETYPE WHERE TYPE_CODE = @p0", code).Rows(0)
        Assert.Equal("New desc", row("TYPE_DESC"))
        Assert.Equal("N", row("ACTIVE"))
    End Sub

    <Fact>
    Public Sub ListNodeTypes()
        Dim active As String = NewCode(), inactive As String = NewCode()
        Nodes.INSERT_MMNODETYPE(active, "Active type", "C" & active, "Y", Now, "0")
        Nodes.INSERT_MMNODETYPE(inactive, "Inactive type", "C" & inactive, "N", Now, "0")
        ' Filtering each table to this test's two codes keeps other tests' rows out of the counts.
        ' All types give both rows, active types only one.
        Assert.Equal(2, Nodes.SELECT_ALL_MMNODETYPE().Select("TYPE_CODE IN ('" & active & "','" & inactive & "')").Length)
        Assert.Single(Nodes.SELECT_ACTIVE_MMNODETYPE().Select("TYPE_CODE IN ('" & active & "','" & inactive & "')"))
        Dim all As DataTable = Nodes.GetAllNodeTypes()
        ' GetAllNodeTypes puts an All row first, and it still includes inactive types.
        Assert.Equal("All", all.Rows(0)("TYPE_DESC"))
        Assert.Single(all.Select("TYPE_CODE = '" & inactive & "'"))
        ' Classes come only from active types: the active type's class is listed and the inactive
        ' type's class is not.
        Assert.Single(Nodes.GetAllNodeTypeClass().Select("TYPE_CLASS = 'C" & active & "'"))
        Assert.Empty(Nodes.GetAllNodeTypeClass().Select("TYPE_CLASS = 'C" & inactive & "'"))
    End Sub

    <Fact>
    Public Sub DuplicateNodeType()
        Dim code As String = NewCode()
        Assert.False(Nodes.CheckNodeTypeExists(code))
        Nodes.INSERT_MMNODETYPE(code, "Desc", "Class", "Y", Now, "0")
        Assert.True(Nodes.CheckNodeTypeExists(code))
    End Sub

    <Fact>
    Public Sub DeleteNodeType()
        Dim code As String = NewCode()
        Nodes.INSERT_MMNODETYPE(code, "Desc", "Class", "Y", Now, "0")
        ' Deleting the code reports one row, after which the existence check is False again.
        Assert.Equal(1, Nodes.DELETE_NODETYPE(code))
        Assert.False(Nodes.CheckNodeTypeExists(code))
    End Sub

    <Fact>
    Public Sub CreateNodeReturnsItsIdentity()
        Dim owner As Integer = NewUser()
        Dim first As Integer = NewNode(owner, "First")
        Dim second As Integer = NewNode(owner, "Second")
        ' Each insert gets a larger identity, so the second node's number is above the first.
        Assert.True(first > 0 AndAlso second > first)
        Assert.Equal("Second", Db.Scalar("SELECT NODE_DESC FROM MMNODES WHERE NODE_NUM = @p0", second))
        ' The owner's node count comes back as the string "2", not a number.
        Assert.Equal("2", Nodes.GetNumberOfUserNodes(owner))
    End Sub

    <Fact>
    Public Sub ChangeNode()
        Dim owner As Integer = NewUser(), other As Integer = NewUser()
        Dim node As Integer = NewNode(owner)
        ' A return of 1 means one row changed. The new owner is read back through
        ' SELECT_NODE_DETAIL_FOR_NODE.
        Assert.Equal(1, Nodes.UPDATE_MMNODES(node, "Changed", "T2", "A", "Syn", Now, other, Nothing, Nothing))
        Dim row As DataRow = Nodes.SELECT_NODE_DETAIL_FOR_NODE(node).Rows(0)
        Assert.Equal("Changed", row("NODE_DESC"))
        Assert.Equal(other, CInt(row("OWNED_BY")))
    End Sub

    <Fact>
    Public Sub LinkNodes()
        Dim owner As Integer = NewUser()
        Dim parent As Integer = NewNode(owner)
        ' CREATENODEANDRELATION makes a child under parent and returns the child's number, while b
        ' is made with no parent.
        Dim a As Integer = Nodes.CREATENODEANDRELATION(parent, "A", "T", owner.ToString, owner.ToString, Today)
        Dim b As Integer = NewNode(owner)
        Assert.False(Nodes.CheckSameParents(a, b))
        ' Joining b to the parent reports 2, and afterwards a and b share a parent.
        Assert.Equal(2, Nodes.DD_JOINPARENTS(parent, b, owner))
        Assert.True(Nodes.CheckSameParents(a, b))
        ' The link from parent to a is counted once.
        Assert.Equal(1, Nodes.DD_GetNodeExistanceInStructure(a, parent))
        ' Removing the parent-to-b link reports one row, and a and b stop sharing a parent.
        Assert.Equal(1, Nodes.DELETE_MMNODESTRUCTURE(parent, b))
        Assert.False(Nodes.CheckSameParents(a, b))
    End Sub

    <Fact>
    Public Sub ChildrenAndActiveChildren()
        Dim owner As Integer = NewUser()
        Dim parent As Integer = NewNode(owner)
        Dim shown As Integer = Nodes.CREATENODEANDRELATION(parent, "Shown", "T", owner.ToString, owner.ToString, Today)
        Dim hidden As Integer = Nodes.CREATENODEANDRELATION(parent, "Hidden", "T", owner.ToString, owner.ToString, Today)
        ' Status H hides a node. GetNodeChildren still returns both children, while
        ' GetNodeActiveChildren returns only the shown one.
        Nodes.UPDATE_CHILDNODES_STATUS(hidden, "H")
        Assert.Equal(2, Nodes.GetNodeChildren(parent).Rows.Count)
        Dim active As DataTable = Nodes.GetNodeActiveChildren(parent)
        Assert.Single(active.Rows)
        Assert.Equal(shown, CInt(active.Rows(0)("NODE_NUM")))
    End Sub

    <Fact>
    Public Sub DisplayInformation()
        Dim owner As Integer = NewUser()
        Dim plain As Integer = NewNode(owner, "Plain")
        ' The same call as NewNode, but with a synopsis as the third argument.
        Dim described As Integer = Nodes.INSERT_MMNODES_GET_IDENTITY("Described", "T", "About it", "A", Now, owner, owner, Nothing, Nothing)
        Using dr As IDataReader = Nodes.GetNodalDisplayInformationforNode(described)
            Assert.True(dr.Read())
            Assert.Equal("Described", dr("Node_Desc"))
        End Using
        Assert.Equal("About it", Nodes.GET_NODE_SYNOPSIS_FOR_NODE(described))
        ' A node without a synopsis reads back as the text No Synopsis, not as an empty value.
        Assert.Equal("No Synopsis", Nodes.GET_NODE_SYNOPSIS_FOR_NODE(plain))
    End Sub

    <Fact>
    Public Sub FavouriteIsStoredOnce()
        Dim owner As Integer = NewUser()
        Dim node As Integer = NewNode(owner)
        Nodes.AddNodeToFavorite(owner, node)
        ' Adding the same user and node a second time must not make a second row.
        Nodes.AddNodeToFavorite(owner, node)
        Assert.Equal(1L, CLng(Db.Scalar("SELECT COUNT(*) FROM MMFAVORITES WHERE USER_ID = @p0 AND NODE_NUM = @p1", owner, node)))
    End Sub

    <Fact>
    Public Sub HideAndDeleteNode()
        Dim owner As Integer = NewUser()
        Dim parent As Integer = NewNode(owner)
        Dim child As Integer = Nodes.CREATENODEANDRELATION(parent, "Child", "T", owner.ToString, owner.ToString, Today)
        Assert.Equal(1, Nodes.UPDATE_CHILDNODES_STATUS(child, "H"))
        Assert.Equal("H", Db.Scalar("SELECT NODE_STATUS FROM MMNODES WHERE NODE_NUM = @p0", child))
        ' Only a positive count is required. Afterwards the node has no detail row and the parent
        ' has no children.
        Assert.True(Nodes.DELETE_MMNODES(child) > 0)
        Assert.Equal(0, Nodes.SELECT_NODE_DETAIL_FOR_NODE(child).Rows.Count)
        Assert.Equal(0, Nodes.GetNodeChildren(parent).Rows.Count)
    End Sub

    <Fact>
    Public Sub NodeStatusIsWrittenOncePerDate()
        Dim owner As Integer = NewUser()
        Dim node As Integer = NewNode(owner)
        Assert.False(Nodes.IS_NODE_STATUS_EXISTS_FOR_NODE(node, "2024-05-01"))
        Nodes.INS_UPD_NODE_STATUS_FOR_NODE(node, "2024-05-01", owner, "On track", "I")
        Nodes.INS_UPD_NODE_STATUS_FOR_NODE(node, "2024-05-01", owner, "Late", "U")
        Assert.True(Nodes.IS_NODE_STATUS_EXISTS_FOR_NODE(node, "2024-05-01"))
        Dim rows As DataTable = Nodes.SELECT_NODE_STATUS_FOR_NODE(node)
        Assert.Single(rows.Rows)
        Assert.Equal("Late", rows.Rows(0)("STATUS"))
    End Sub

    <Fact>
    Public Sub NodeStatusRequestAlertsActiveChildOwnersOnly()
        Dim owner As Integer = NewUser(), activeOwner As Integer = NewUser(), inactiveOwner As Integer = NewUser("N")
        Dim parent As Integer = NewNode(owner)
        Dim a As Integer = Nodes.CREATENODEANDRELATION(parent, "Alpha", "T", activeOwner.ToString, owner.ToString, Today)
        Dim b As Integer = Nodes.CREATENODEANDRELATION(parent, "Beta", "T", inactiveOwner.ToString, owner.ToString, Today)
        ' Both children get an S alert whose ALERT_REF is the child's node number as text.
        Db.Query("INSERT INTO MMALERTS (USER_ID, ALERT_TYPE, ALERT_REF) VALUES (@p0, 'S', @p1), (@p2, 'S', @p3)", activeOwner, a.ToString, inactiveOwner, b.ToString)
        Nodes.ProcessNodeStatusRequest(parent)
        ' For a child numbered 12, the expected text would read "Please provide current state of
        ' play for Node 12 - Alpha".
        Assert.Equal("Please provide current state of play for Node " & a & " - Alpha", Db.Scalar("SELECT ALERT_DESC FROM MMALERTS WHERE USER_ID = @p0 AND ALERT_TYPE = 'S'", activeOwner))
        ' The inactive owner ends with no alerts at all, so its preset alert does not survive the
        ' request.
        Assert.Equal(0L, CLng(Db.Scalar("SELECT COUNT(*) FROM MMALERTS WHERE USER_ID = @p0", inactiveOwner)))
    End Sub
End Class
