''' <summary>
''' CommonFunctions against the database. Each test uses its own user, node, document and table
''' numbers (42xxx) and clears them first. Paths that splice Now or a date into SQL text run
''' under a culture whose date text MariaDB reads (yyyy-MM-dd HH:mm:ss).
''' </summary>
Public Class CommonFunctionsTests
    ''' <summary>
    ''' xUnit makes a new instance of the test class for each test, so no test shares this object's
    ''' state with another.
    ''' </summary>
    Private ReadOnly cf As New MM_CommonFunctions.CommonFunctions(Db.Provider, Db.Connection)

    ''' <summary>
    ''' Recreates a node owned by owner. It first deletes the old row and every structure link that
    ''' starts or ends at the node, so a rerun starts clean. A parent of 0 means no link. Otherwise
    ''' two links are written: parent to node marked 'P', and node to parent marked 'C'.
    ''' </summary>
    Private Shared Sub AddNode(ByVal num As Integer, ByVal owner As Integer, Optional ByVal parent As Integer = 0)
        Db.Query("DELETE FROM MMNODES WHERE NODE_NUM=@p0", num)
        Db.Query("DELETE FROM MMNODESTRUCTURE WHERE NODE_FROM=@p0 OR NODE_TO=@p0", num)
        Db.Query("INSERT INTO MMNODES(NODE_NUM,NODE_DESC,NODE_TYPE,NODE_STATUS,OWNED_BY,CREATE_BY) VALUES(@p0,@p1,'T','A',@p2,@p2)", num, "Node " & num, owner)
        If parent <> 0 Then
            Db.Query("INSERT INTO MMNODESTRUCTURE(NODE_FROM,NODE_TO,LINK_TYPE) VALUES(@p0,@p1,'P'),(@p1,@p0,'C')", parent, num)
        End If
    End Sub

    ''' <summary>
    ''' Recreates document docNo under the given node with the description "Doc " &amp; docNo, which
    ''' the watch test expects SELECT_WATCH_DESCRIPTION to give back.
    ''' </summary>
    Private Shared Sub AddDoc(ByVal docNo As Integer, ByVal node As Integer, ByVal creator As Integer)
        Db.Query("DELETE FROM MMDOCUMENT WHERE DOC_NO=@p0", docNo)
        Db.Query("INSERT INTO MMDOCUMENT(DOC_NO,DOC_DESC,DOC_STATUS,NODE_NUM,CREATED_BY) VALUES(@p0,@p1,'A',@p2,@p3)", docNo, "Doc " & docNo, node, creator)
    End Sub

    ''' <summary>
    ''' Switches the thread to sv-SE, whose default date and time text is yyyy-MM-dd HH:mm:ss, and
    ''' returns the culture it replaced. Each caller restores that culture in a Finally so later
    ''' tests don't inherit the change.
    ''' </summary>
    Private Shared Function IsoDates() As Globalization.CultureInfo
        Dim old As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("sv-SE")
        Return old
    End Function

    <Fact>
    Public Sub WatchIsAddedChangedCheckedDescribedAndDeleted()
        AddDoc(42001, 42001, 42001)
        Db.Query("DELETE FROM MMWATCHES WHERE USER_ID=42001")
        Assert.Equal(1, cf.INSERT_MMWATCHES(42001, "D", 42001, "A", "E", "N"))
        Assert.True(cf.CheckDocHasWatch(42001, "D", 42001))
        Assert.Equal(1, cf.UPDATE_MMWATCHES(42001, "D", 42001, "R", "I", "Y"))
        ' Reading the column straight from the table confirms that the update wrote "R",
        ' independent of the class's own readers.
        Assert.Equal("R", Db.Scalar("SELECT STATUS_TO_SEND FROM MMWATCHES WHERE USER_ID=42001"))
        Assert.Equal("Doc 42001", cf.SELECT_WATCH_DESCRIPTION(42001, "D"))
        Assert.Equal(1, cf.DELETE_MMWATCHES(42001, "D", 42001))
        Assert.False(cf.CheckDocHasWatch(42001, "D", 42001))
    End Sub

    <Fact>
    Public Sub NodeListsAndCountsForUser()
        AddNode(42011, 42011)
        AddNode(42012, 42011, 42011)
        AddNode(42013, 42011)
        AddDoc(42011, 42011, 42011)
        ' Only 42012 is given a parent (42011), so the base list expected here is the two
        ' parentless nodes, 42011 and 42013.
        Dim bases As DataTable = cf.SELECT_MMNODES_BASENODELIST(42011)
        ' DataTable.Select with an empty filter and "NODE_NUM" as the sort orders the rows, so the
        ' comparison does not depend on the order the query returns them in.
        Assert.Equal(New Object() {42011, 42013}, bases.Select("", "NODE_NUM").Select(Function(r) r("NODE_NUM")).ToArray())
        Assert.Equal(New Object() {42011, 42013}, cf.SELECT_ALL_NODES_INFO_USER(42011, "42012").Select("", "NODE_NUM").Select(Function(r) r("NODE_NUM")).ToArray())
        Assert.Equal(42012, cf.SEL_CHILD_NODE_NP(42011).Rows(0)("NODE_NUM"))
        ' 42011 has one child node (42012) and one document (42011), which gives the counts of 1
        ' checked below.
        Assert.Equal(1, cf.GetNumOfCNode(42011, 42011))
        Assert.Equal(1, cf.GetNumOfDoc(42011, 42011))
    End Sub

    <Fact>
    Public Sub GrantLevelIsWrittenAndReadForNodeAndDocument()
        Db.Query("DELETE FROM MMGRANTS WHERE USER_NO=42021")
        Assert.Equal(1, cf.GRANT_INSERT_MMGRANT("42021", "N", "42021", "W", "Y", "1"))
        Assert.Equal("W", cf.GET_GRANTLAVEL_FOR_NODE(42021, 42021))
        ' The second call, for the same user and document, gives W in place of R. The read that
        ' follows must then give W, so this pair checks that the grant is replaced, not added.
        Assert.Equal(1, cf.GRANT_DELETE_INSERT_MMGRANT("42021", "D", "42022", "R", "N", "1"))
        Assert.Equal(1, cf.GRANT_DELETE_INSERT_MMGRANT("42021", "D", "42022", "W", "N", "1"))
        Assert.Equal("W", cf.GET_GRANT_FOR_NODE(42021, "D", 42022))
        Assert.Equal(1, cf.GRANT_DELETE_MMGRANT("42021", "N", "42021"))
        ' Once the node grant is deleted, the level read back is expected to be an empty string,
        ' not Nothing.
        Assert.Equal("", cf.GET_GRANTLAVEL_FOR_NODE(42021, 42021))
    End Sub

    <Fact>
    Public Sub DataRowsAreInsertedUpdatedCountedLinkedAndDeleted()
        Db.Query("DELETE FROM MMTABLEDEF WHERE TABLENO=42031")
        Db.Query("DELETE FROM MMCOLUMNDEF WHERE TABLENO=42031")
        Db.Query("DELETE FROM MMDATA WHERE TABLENO=42031")
        ' RECALC_NEEDED starts as 'n' and SERVICE_DONE is set, so the checks after
        ' UpdateTableMMDEF can see both flipped: 'y', and a null SERVICE_DONE.
        Db.Query("INSERT INTO MMTABLEDEF(TABLENO,TABLE_NAME,RECALC_NEEDED,SERVICE_DONE) VALUES(42031,'Sites','n',NOW())")
        Db.Query("INSERT INTO MMCOLUMNDEF(TABLENO,COLUMN_NAME,LINK_COLUMN) VALUES(42031,'NAME','REF1'),(42031,'REF1','')")
        Dim old As Globalization.CultureInfo = IsoDates()
        Try
            Assert.True(cf.InsertInToMMdata("NAME,REF1", "'Acme','R1'", 42031, 42031, "1", "2026", 30, "5", New Date(2026, 5, 1)))
            Assert.Equal(1, cf.CheckRecordIsExist(42031, "2026", "1"))
            Assert.True(cf.UpdateRecordInMMdata("NAME,REF1", "'Beta','R2'", 42031, 42031, "1", "2026", 30, "5", Now))
            Assert.Equal("Beta", Db.Scalar("SELECT NAME FROM MMDATA WHERE TABLENO=42031 AND ID='1'"))
            ' An update naming the VALUE1 column is expected to return False, not throw.
            Assert.False(cf.UpdateRecordInMMdata("VALUE1", "'many'", 42031, 42031, "1", "2026", 30, "5", Now))
            Assert.Equal("REF1", cf.GetDataLinkCol(42031).Rows(0)("LINK_COLUMN"))
            cf.UpdateTableMMDEF(42031)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = old
        End Try
        ' The flags are read after the culture is restored, because this read only compares stored
        ' values.
        Dim flags As DataRow = Db.Query("SELECT * FROM MMTABLEDEF WHERE TABLENO=42031").Rows(0)
        Assert.Equal("y", flags("RECALC_NEEDED"))
        Assert.True(IsDBNull(flags("SERVICE_DONE")) AndAlso Not IsDBNull(flags("DATA_CONNECT_LAST_REFRESH")))
        Assert.True(cf.DeleteRecordFromMMdata(42031))
        Assert.Equal(0, cf.CheckRecordIsExist(42031, "2026", "1"))
    End Sub

    <Fact>
    Public Sub AlertsAreAddedListedAndDeleted()
        Db.Query("DELETE FROM MMALERTS WHERE USER_ID=42041 OR ALERT_REF IN('SMTP1','SMTP2')")
        Db.Query("DELETE FROM MMUSER WHERE USER_ID=42041")
        ' USER_TYPE 'A' is set so that SMTP_SELECT_ADMIN_USER is expected to list this user
        ' further down.
        Db.Query("INSERT INTO MMUSER(USER_ID,USER_CODE,USER_ACTIVE,USER_TYPE) VALUES(42041,'ADM42041','Y','A')")
        Dim old As Globalization.CultureInfo = IsoDates()
        Try
            Assert.True(cf.InserDataInMMalert(42041, "T42041", "Table changed"))
            Assert.Equal(1, cf.INSERT_ALERT_FOR_ALERT_REF("V42041", "W", 42041, "New version", "2.0"))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = old
        End Try
        ' The two inserts above give this user exactly two alerts.
        Assert.Equal(2, cf.GetNumOfAlert(42041))
        ' The expected next reference number is one above the largest REFNUMBER now in the table.
        Assert.Equal(CInt(Db.Scalar("SELECT MAX(REFNUMBER) FROM MMALERTS")) + 1, cf.GetMaxRefNoFromMMalerts())
        Assert.Equal(-1, cf.CHECK_ALERT_EXIST_FOR_ALERT_REF(42041, "V42041", "W"))
        Assert.Equal(1, cf.DEL_ALERT_EXIST_FOR_ALERT_REF(42041, "V42041"))
        ' After the V42041 alert is deleted, the only alert left is the table-change one, so its
        ' text comes back.
        Assert.Equal("Table changed", cf.Get_MM_Alerts(42041))
        cf.DeleteFromMMalert("T42041")
        Assert.Equal(0, cf.GetNumOfAlert(42041))

        Assert.Contains(42041, cf.SMTP_SELECT_ADMIN_USER().Select().Select(Function(r) CInt(r("USER_ID"))))
        Assert.Equal(1, cf.SMTP_INSERT_MMALERT_FOR_USER(42041, "X", "SMTP1", "Mail server down", Now, Nothing))
        Assert.True(cf.SMTP_ALERT_EXISTS_FOR_USER(42041, "SMTP1"))
        Assert.Equal(1, cf.SMTP_DELETE_MMALERT_FOR_USER(42041, "SMTP1"))
        cf.SMTP_INSERT_MMALERT_FOR_USER(42041, "X", "SMTP2", "Mail server down", Now, Nothing)
        ' SMTP1 was deleted just above, so the one row this update is expected to change is the
        ' SMTP2 alert; after the update it no longer counts as existing.
        Assert.Equal(1, cf.UPDATE_MMALERT_FOR_REGISTRY_SAVE())
        Assert.False(cf.SMTP_ALERT_EXISTS_FOR_USER(42041, "SMTP2"))
    End Sub

    <Fact>
    Public Sub ServiceChecksAlertsReviewsAndParentOwner()
        Db.Query("DELETE FROM MMALERTS WHERE USER_ID=42051")
        Db.Query("DELETE FROM MMDOCREVIEW WHERE DOC_NO=42051")
        Db.Query("INSERT INTO MMALERTS(USER_ID,ALERT_TYPE,ALERT_REF) VALUES(42051,'D','42051')")
        Db.Query("INSERT INTO MMDOCREVIEW(DOC_NO,USER_ID,STATUS) VALUES(42051,42051,'P'),(42051,42052,'A')")
        Assert.True(cf.SERVICE_RECORD_EXISTS_IN_MMALERT(42051, "D", 42051))
        ' The same user and reference with type R instead of D must not match, so the alert type
        ' is part of the lookup.
        Assert.False(cf.SERVICE_RECORD_EXISTS_IN_MMALERT(42051, "R", 42051))
        ' Of the two review rows for the document, only one has status 'P'.
        Assert.Single(cf.SERVICE_DOC_APPRPV_SEL_MMDOCREVIEW_FOR_DOC(42051).Select("STATUS = 'P'"))
        AddNode(42051, 42053)
        AddNode(42052, 42051, 42051)
        ' Node 42052 is itself owned by 42051, and its parent 42051 is owned by 42053. The
        ' expected 42053 therefore shows that the parent's owner is returned, not the node's own
        ' owner.
        Assert.Equal(42053, cf.SERVICE_GET_PARENT_NODE_OWNER(42052))
    End Sub
End Class
