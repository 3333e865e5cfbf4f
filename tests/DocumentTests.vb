''' <summary>
''' MM_Document.Document against the test database. Each test makes its own users, node numbers,
''' classes and documents, so the tests pass together in one database and in any order.
''' </summary>
Public Class DocumentTests
    ''' <summary>
    ''' xUnit creates a new instance for each test, so every test gets its own Document object, Key
    ''' and Node.
    ''' </summary>
    Private ReadOnly Doc As New MM_Document.Document(Db.Provider, Db.Connection)
    ''' <summary>
    ''' Eight upper-case hex characters from a new Guid. They go into user codes, document
    ''' references and class codes so tests never share rows.
    ''' </summary>
    Private ReadOnly Key As String = Guid.NewGuid().ToString("N").Substring(0, 8).ToUpper()
    ''' <summary>
    ''' Random.Next excludes its upper bound, so Node falls in 100000 to 999998. No MMNODES row is
    ''' inserted for it; it is used only as a value.
    ''' </summary>
    Private ReadOnly Node As Integer = New Random().Next(100000, 999999)

    Private Function NewUser() As Integer
        ' The insert and LAST_INSERT_ID run in one command. Every user of a test gets code Key and
        ' name "Name " & Key, the name the detail strings below echo back.
        Return CInt(Db.Scalar("INSERT INTO MMUSER (USER_CODE, USER_NAME, USER_ACTIVE) VALUES (@p0, @p1, 'Y'); SELECT LAST_INSERT_ID()", Key, "Name " & Key))
    End Function

    ''' <summary>Adds a document the way the program does, and reads its number back.</summary>
    Private Function NewDocument(ByVal user As Integer, Optional ByVal ref As String = Nothing) As Integer
        ' Insert counts come back as 1. The document gets class "C" & Key, version "1.0", file
        ' "a.doc", status "N" and node Node; the reference defaults to "D-" & Key.
        Assert.Equal(1, Doc.INSERT_MMDOCUMENT(If(ref, "D-" & Key), "Desc " & Key, 1, "C" & Key, "1.0", "Synopsis", Now, CStr(user),
            "a.doc", Now, CStr(user), "N", Now, CStr(user), Node, Nothing))
        ' The new number is read back straight after the insert, before anything else writes to
        ' the document table.
        Return Doc.GetDocNoForDocument()
    End Function

    <Fact>
    Public Sub DocumentClassIsAddedChangedListedAndDeleted()
        Dim user As Integer = NewUser()
        ' The class is inserted with a lower-case code, and the lookup with the upper-case code
        ' must still find it.
        Assert.Equal(1, Doc.INSERT_MMDOCUMENTCLASS("c" & Key, "Class", "Y", Now, CStr(user)))
        Assert.True(Doc.DocumentClassCodeExists("C" & Key))
        Assert.Equal(1, Doc.UPDATE_MMDOCUMENTCLASS("C" & Key, "Changed", "N"))
        ' DataTable.Select filters the full class list in memory. Key is hex, so it cannot break
        ' the quoted filter.
        Dim row As DataRow = Doc.SELECT_MMDOCUMETNCLASS_ALL().Select("DOC_CLASS = 'C" & Key & "'")(0)
        Assert.Equal("Changed", row("CLASS_DESC"))
        Assert.Equal("N", row("CLASS_ACTIVE"))
        ' The creation text starts with the creator's name. The date after " on " is not checked.
        Assert.StartsWith("Created by Name " & Key & " on ", Doc.GetDocClassCreationDetails("C" & Key))
        Assert.Equal(1, Doc.DELETE_MMDOCUMENTCLASS("C" & Key))
        ' After deletion, the code lookup reports the class gone.
        Assert.False(Doc.DocumentClassCodeExists("C" & Key))
    End Sub

    <Fact>
    Public Sub NodeClassGivesTheNodeItsReferenceFormatAndTemplate()
        Dim user As Integer = NewUser()
        Doc.INSERT_MMDOCUMENTCLASS("C" & Key, "Class", "Y", Now, CStr(user))
        ' The node class holds a reference format ("Q-???"), a template name and template bytes.
        Assert.Equal(1, Doc.DCT_INSERT_MMNODECLASS(Node, "C" & Key, "Q-???", Now, CStr(user), "t.doc", New Byte() {1, 2}))
        ' The update replaces all three: the format becomes "Q-????", the bytes {3} and the name
        ' "u.doc".
        Assert.Equal(1, Doc.DCT_UPDATE_MMNODECLASS(Node, "C" & Key, "Q-????", New Byte() {3}, "u.doc"))
        Assert.Equal("Q-????", Doc.GetDocumentReferenceFormat(Node, "C" & Key))
        Dim dt As DataTable = Doc.DCT_GetNodeClassForNode(Node)
        Assert.Equal("u.doc", dt.Rows(0)("TEMPLATE_NAME"))
        ' With a class given, the node-class lookup returns the template bytes for that one class.
        Assert.Equal(New Byte() {3}, Doc.DCT_GetNodeClassForNode(Node, "C" & Key).Rows(0)("TEMPLATE"))
        Assert.Equal(1, Doc.DCT_DELETE_MMNODECLASS(Node, "C" & Key))
        Assert.False(Doc.DCT_IsRecord_In_MMNODECLASS(Node, "C" & Key))
        ' Once the node class is deleted, its creation detail is an empty string.
        Assert.Equal("", Doc.DCT_GetCreationDetailForNodeClass(Node, "C" & Key))
    End Sub

    <Fact>
    Public Sub NewDocumentIsCheckedInWithItsBlobAndHistory()
        Dim user As Integer = NewUser()
        Dim no As Integer = NewDocument(user)
        Assert.Equal("D-" & Key, Doc.GetDocumentDetailForDoc(no).Rows(0)("DOC_REF"))
        Assert.Equal(1, Doc.Insert_MMDocBLOB(no, New Byte() {7, 8}))
        ' This history row is version "0.9" of the same document, with file "old.doc" and bytes
        ' {6}.
        Assert.Equal(1, Doc.Insert_MMDOCHIST(no, "0.9", "D-" & Key, "Old", 1, Now, CStr(user), "old.doc", Now, CStr(user), Node, New Byte() {6}))
        Assert.True(Doc.DocumentExistsInBLOB(no))
        Assert.True(Doc.DocumentExistsInDocHist(no, "0.9"))
        ' SUBMISSION_URL holds the submitted file name.
        Assert.Equal("old.doc", Doc.GetMMDOCHISTForDocument(no).Rows(0)("SUBMISSION_URL"))
    End Sub

    <Fact>
    Public Sub DocumentIsCheckedOutAndBackInWithANewVersion()
        Dim user As Integer = NewUser()
        Dim no As Integer = NewDocument(user)
        Doc.Insert_MMDocBLOB(no, New Byte() {1})
        ' Check-out sets status 'O' and records who holds the document.
        Assert.Equal(1, Doc.UpdateMMDocumentForCheckOut(no, "O", CStr(user), Now))
        ' The document now shows in that user's checked-out list for the node.
        Assert.Equal(no, CInt(Doc.Select_Document_Checkedout_To_Me_Node(CStr(user), Node).Rows(0)("DOC_NO")))
        Dim list As New ArrayList
        ' Check-in steps are only queued in the list here. Nothing is written until
        ' ExecuteCheckInTransction runs them together.
        Doc.CopyMMdocumentToMmDocHistForCheckIn(no, list)
        ' The existence flag decides whether the blob step updates the existing blob or inserts a
        ' new one.
        Doc.UpdateMMDocBlobForCheckIn(no, New Byte() {2}, Doc.DocumentExistsInBLOB(no), list)
        Doc.UpdateMMDocumentForCheckIn(list, no, Now, Now, "I", CStr(user), CStr(user), "b.doc", "2.0", "New synopsis")
        ' Here it gives 3, matching the three queued steps. The copy was queued before the blob
        ' change, so history keeps the old blob {1} and synopsis "Synopsis".
        Assert.Equal(3, Doc.ExecuteCheckInTransction(list))
        Assert.Equal("I", Doc.Select_Document_Status(no))
        Assert.Equal("2.0", Doc.SELECT_DOC_FOR_CHECK_IN(no).Rows(0)("VERSION"))
        Assert.Equal(New Byte() {2}, Doc.GET_DOC_BLOB(no).Rows(0)("DOC_BLOB"))
        Dim hist As DataTable = Doc.SELECT_DOCHIST_FOR_DOC_VERSION(no, "1.0")
        Assert.Equal(New Byte() {1}, hist.Rows(0)("DOC_BLOB"))
        Assert.Equal("Synopsis", hist.Rows(0)("SYNOPSIS"))
    End Sub

    <Fact>
    Public Sub VersionAndReferenceChecksFindTheDocument()
        Dim user As Integer = NewUser()
        NewDocument(user, "R" & Key & "-001")
        NewDocument(user, "R" & Key & "-002")
        ' The version check finds "1.0" on the node but not "9.9".
        Assert.True(Doc.chkversionnumber("1.0", Node))
        Assert.False(Doc.chkversionnumber("9.9", Node))
        Assert.True(Doc.DocReferenceExitsInMMDOCUMENT("R" & Key & "-001"))
        ' The node is passed as a string. References are checked within the node and class.
        Assert.True(Doc.DOC_REF_EXISTS_FOR_DOC_REF(CStr(Node), "C" & Key, "R" & Key & "-002"))
        Assert.False(Doc.DOC_REF_EXISTS_FOR_DOC_REF(CStr(Node), "C" & Key, "R" & Key & "-003"))
        ' Of the two references that fit the "???" pattern, "-002" is returned.
        Assert.Equal("R" & Key & "-002", Doc.GetDocumentReference("R" & Key & "-???"))
    End Sub

    <Fact>
    Public Sub DetailsAndHistoryDescribeTheDocument()
        Dim user As Integer = NewUser()
        Dim no As Integer = NewDocument(user)
        Assert.Equal("N", Doc.Select_Document_Status(no))
        Assert.Equal("a.doc", Doc.GetSubmittedFileName(no))
        ' Each detail string is matched whole. The date part is left open because Now differs on
        ' every run.
        Assert.Matches("^Created on .* by Name " & Key & "$", Doc.GetDocumentCreationDetails(Key, no))
        Assert.Matches("^Submitted on .* by Name " & Key & " from: a.doc$", Doc.GetDocumentSubmissionDetails(Key, no))
        Assert.Matches("^New on .* by Name " & Key & "$", Doc.GetDocumentLastStatusDetails(Key, no))
        Assert.Equal("Version History for: D-" & Key & " - Desc " & Key, Doc.GetDocRefAndDescriptionForDOCHist(no))
        ' The count of the user's documents comes back as a string.
        Assert.Equal("1", Doc.GetNumberOfUserDocuments(user))
        ' Status 'N' is shown in the node listing as "New".
        Assert.Equal("New", Doc.Select_All_Document_For_Node(Node).Rows(0)("DOC_STATUS_DETAIL"))
        ' A history row with no blob is enough for the history-existence and delete checks that
        ' follow.
        Doc.Insert_MMDOCHIST(no, "0.1", "D-" & Key, "Old", 1, Now, CStr(user), "old.doc", Now, CStr(user), Node, Nothing)
        Assert.True(Doc.DOCExistsInMMDOCHIST(no, "0.1"))
        Assert.Equal(1, Doc.Delete_MMDOCHIST(no, "0.1"))
        Assert.Equal(0, Doc.GetMMDOCHISTForDocument(no).Rows.Count)
    End Sub

    <Fact>
    Public Sub DeletedDocumentLeavesNoRowOrBlob()
        Dim no As Integer = NewDocument(NewUser())
        Doc.Insert_MMDocBLOB(no, New Byte() {1})
        ' The blob is deleted first, then the document row; each delete reports one row.
        Assert.Equal(1, Doc.Delete_MMDocBLOB(no))
        Assert.Equal(1, Doc.Delete_MMDocument(no))
        Assert.False(Doc.DocumentExistsInBLOB(no))
        Assert.Equal(0, Doc.GetDocumentDetailForDoc(no).Rows.Count)
    End Sub

    <Fact>
    Public Sub ReviewersAreQueuedAndSeeTheDocumentInTheirList()
        Dim author As Integer = NewUser(), reviewer As Integer = NewUser()
        Dim no As Integer = NewDocument(author)
        Dim list As New ArrayList
        ' The review row is only queued: reviewer, version "1.0", status 'P' and next action 'R'.
        Doc.INS_MMDOCREVIEW(list, no, reviewer, "Y", "N", "1.0", Now, "P", "R", Nothing, Nothing)
        ' The document's move to status 'R' is queued in the same list, so both are written by one
        ' execute.
        Doc.UPD_MMDOCUMEMT_FOR_APPROVAL_REVIEW(list, "R", no)
        Assert.True(Doc.ExecuteTransactionsForDocApproveReview(list) > 0)
        Assert.Equal("R", Doc.Select_Document_Status(no))
        Assert.Equal(reviewer, CInt(Doc.SEL_DOCREVIEW_FOR_DOC(no).Tables(0).Rows(0)("USER_ID")))
        ' The reviewer's to-do list shows the document with next action 'R'.
        Assert.Equal("R", Doc.Select_Document_Need_Review_Approve(CStr(reviewer)).Rows(0)("NEXT_ACTION"))
        Assert.Equal(no, CInt(Doc.SELECT_DOCRVW_FOR_USERID(CStr(reviewer)).Rows(0)("DOC_NO")))
    End Sub

    <Fact>
    Public Sub ReviewerRecordsADecisionAndAComment()
        Dim author As Integer = NewUser(), reviewer As Integer = NewUser()
        Dim no As Integer = NewDocument(author)
        Dim list As New ArrayList
        Doc.INS_MMDOCREVIEW(list, no, reviewer, "Y", "N", "1.0", Now, "P", "R", Nothing, Nothing)
        ' The review row is written first so the reviewer's review exists before the comment step
        ' below.
        Doc.ExecuteTransactionsForDocApproveReview(list)
        list = New ArrayList
        ' The comment and the change of the review to status 'C' are queued together and run in
        ' one execute.
        Doc.INSERT_MMDOCREVIEWCOMMENT(list, no, CStr(reviewer), "1.0", "T", "p1", "Fix this", "O", Nothing, Nothing, Nothing)
        Doc.UPDATE_MMDOCREVIEW_FOR_DOC_REVIEW(list, no, CStr(reviewer), "C")
        Assert.True(Doc.ExecuteTransactionListForDOCRvw(list) > 0)
        Assert.Equal("C", Doc.SEL_DOCREVIEW_FOR_DOC(no).Tables(0).Rows(0)("STATUS"))
        Assert.Equal("Fix this", Doc.SELECT_DOC_REVIEW_COMMENT_ALL(CStr(reviewer), no, "1.0", "").Tables(0).Rows(0)("COMMENT"))
        ' After one stored comment, the largest-comment-number query gives 2.
        Assert.Equal(2, Doc.SELECT_MAX_COMMENTNO_IN_DOCREVIEWCOMMENT(CStr(reviewer), "1.0", no))
        Assert.Equal(reviewer, CInt(Doc.SELECT_DOCRVWCOMMENT_FOR_REVIEWER(no, "1.0").Rows(0)("USER_ID")))
    End Sub

    <Fact>
    Public Sub AlertsAndWatchesOnADocument()
        Dim user As Integer = NewUser()
        Dim no As Integer = NewDocument(user)
        ' The alert takes the user as a number, while the existence checks take strings.
        Assert.Equal(1, Doc.INSERT_MMALERT_FOR_DOC_REVIEW_BYAUTHOR(user, "R", CStr(no), "Review it", Now, "1.0"))
        Assert.True(Doc.ALERT_EXISTS_FOR_DOC_REVIEW(CStr(user), CStr(no), "R"))
        ' This pending check takes only the user and finds the alert just made.
        Assert.True(Doc.ALERT_EXISTS_FOR_DOCRVW_NOPENDING(CStr(user)))
        Assert.Equal(1, Doc.DELETE_MMALERT_FOR_DOC_REVIEW_BYAUTHOR(CStr(user), CStr(no), "R"))
        Assert.False(Doc.ALERT_EXISTS_FOR_DOC_REVIEW(CStr(user), CStr(no), "R"))
        Assert.False(Doc.SERVICE_CHK_ITEM_HAS_WATCH(user, "D", no))
        ' A watch row is inserted directly; the watch check must then see it.
        Db.Query("INSERT INTO MMWATCHES (USER_ID, WATCH_TYPE, ITEM_NO) VALUES (@p0, 'D', @p1)", user, no)
        Assert.True(Doc.SERVICE_CHK_ITEM_HAS_WATCH(user, "D", no))
        Assert.Equal(user, CInt(Doc.SERVICE_WATCH_DOC_SEL_MMWATCH(no, "D").Rows(0)("USER_ID")))
    End Sub

    <Fact>
    Public Sub ServiceReadsPendingReviewsAndWritesAlertAndDoneMarkTogether()
        Dim author As Integer = NewUser(), reviewer As Integer = NewUser()
        Dim no As Integer = NewDocument(author)
        Dim list As New ArrayList
        Doc.INS_MMDOCREVIEW(list, no, reviewer, "Y", "N", "1.0", Now, "P", "R", Nothing, Nothing)
        Doc.ExecuteTransactionsForDocApproveReview(list)
        ' The service's pending-review list holds exactly one entry for this document with next
        ' action 'R'.
        Assert.Single(Doc.SERVICE_DOC_APPROV_SEL_MMDOCREVIEW().Select("DOC_NO = " & no & " AND NEXT_ACTION = 'R'"))
        Assert.Equal("Y", Doc.SERVICE_WATCH_DOC_SEL_MMUSER(reviewer).Rows(0)("USER_ACTIVE"))
        list = New ArrayList
        ' The alert for the reviewer and the document's done mark are queued together; the execute
        ' gives 2.
        Doc.SERVICE_WATCH_DOC_INS_MMALERT(list, reviewer, no, "Review it", "1.0", "R")
        Doc.SERVICE_WATCH_DOC_UPD_MMDOC(list, no)
        Assert.Equal(2, Doc.SERVICE_WATCH_DOC_EXECUTE_TRANS(list))
        ' Once marked, the document drops out of the pending-review list.
        Assert.Empty(Doc.SERVICE_DOC_APPROV_SEL_MMDOCREVIEW().Select("DOC_NO = " & no))
        ' Deleting the alert reports one row, which shows the queued alert was written.
        Assert.Equal(1, Doc.SERVICE_WATCH_DOC_DEL_MMALERT(no, reviewer, "R"))
    End Sub

    <Fact>
    Public Sub FailedServiceTransactionLeavesNothingWritten()
        Dim user As Integer = NewUser()
        Dim no As Integer = NewDocument(user)
        Dim list As New ArrayList
        ' The document update is queued first, so a rollback is needed for it to stay unwritten.
        Doc.SERVICE_WATCH_DOC_UPD_MMDOC(list, no)
        ' Per the test name, the two-character type "RR" is too long, so this alert insert fails.
        Doc.SERVICE_WATCH_DOC_INS_MMALERT(list, user, no, "Too long a type", "1.0", "RR")
        ' The failed batch gives -1, and the first request carries the error.
        Assert.Equal(-1, Doc.SERVICE_WATCH_NODE_EXECUTE_TRANS(list))
        Assert.NotNull(CType(list(0), MM_DataRequest.DataRequest).RequestException)
        ' The whole list is undone: SERVICE_DONE is still NULL and no alert row exists for the
        ' document.
        Assert.Equal(DBNull.Value, Db.Scalar("SELECT SERVICE_DONE FROM MMDOCUMENT WHERE DOC_NO = @p0", no))
        Assert.Equal(0L, Db.Scalar("SELECT COUNT(*) FROM MMALERTS WHERE ALERT_REF = @p0", CStr(no)))
    End Sub
End Class
