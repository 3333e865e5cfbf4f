''' <summary>The document pages (Web.Document, the node page's document actions, Common/Grant.aspx) through HTTP.</summary>
Public Class DocumentPagesTests
    Inherits WebTestBase

    ''' <summary>
    ''' Prefix of the posted field names for controls inside the master page's content placeholder.
    ''' Each form field that targets the page's own controls is built as P &amp; control id, so the
    ''' placeholder name must match what the site renders.
    ''' </summary>
    Private Const P As String = "ctl00$ContentPlaceHolder1$"

    Public Sub New(ByVal site As SiteFixture)
        MyBase.New(site)
    End Sub

    <Fact>
    Public Sub DocumentClass_AddedListedChangedAndDuplicateRefused()
        ' Each test makes its own user, and the class code is built from that user's number (user
        ' 42 gives "PG42"). This keeps repeated runs against one database from hitting the
        ' duplicate-code check.
        Dim user As Integer = NewUser("CLASSUSER")
        Dim code As String = "PG" & user
        ' The code is posted in lower case, but the list link and the MMDOCCLASS query below use
        ' the upper-case code. The test therefore expects the saved class code to come out
        ' upper-case.
        Dim fields As New Dictionary(Of String, String) From {{P & "txtClassCode", code.ToLower}, {P & "txtDescription", "Page class"}, {P & "drpStatus", "Y"}, {P & "btnSave", "Save"}}
        ' A successful save answers with a redirect to the class list, so the Location header is
        ' checked rather than the body.
        Dim r As HttpResponseMessage = PostBack("Document/AddNewDocumentClass.aspx", user, New Dictionary(Of String, String)(fields))
        Assert.EndsWith("ListDocumentClass.aspx", r.Headers.Location.OriginalString)
        ' The list links each class to its edit page through the DOC_CLASS query string, with the
        ' code as stored.
        Assert.Contains("AddNewDocumentClass.aspx?DOC_CLASS=" & code, GetPage("Document/ListDocumentClass.aspx", user))
        ' Posting the same new class a second time does not redirect. It stays on the page and
        ' shows the duplicate-code message.
        Assert.Contains("Duplicate Class Code.", PostBack("Document/AddNewDocumentClass.aspx", user, fields).Content.ReadAsStringAsync().Result)
        fields(P & "txtDescription") = "Changed class"
        fields(P & "drpStatus") = "N"
        ' With DOC_CLASS in the query string, the same page edits that class. The existing code is
        ' accepted there, and the changed description and status are saved.
        PostBack("Document/AddNewDocumentClass.aspx?DOC_CLASS=" & code, user, fields)
        ' The values are read straight from the table to prove the edit reached the database.
        ' Rows(0) throws if the class row is missing.
        Dim row As DataRow = Db.Query("SELECT CLASS_DESC, CLASS_ACTIVE FROM MMDOCCLASS WHERE DOC_CLASS = @p0", code).Rows(0)
        Assert.Equal("Changed class", row(0))
        Assert.Equal("N", row(1))
    End Sub

    ''' <summary>A node with one document of type 10 (txt), status N, held by the user.</summary>
    Private Function NewDocument(ByVal user As Integer, ByRef node As Integer) As Integer
        ' The node and document are inserted directly. Their numbers are read back with MAX, which
        ' relies on no other insert into the same table happening between the two statements.
        Db.Query("INSERT INTO MMNODES (NODE_DESC, NODE_TYPE, NODE_STATUS, OWNED_BY) VALUES ('Doc node', 'T', 'A', @p0)", user)
        node = CInt(Db.Scalar("SELECT MAX(NODE_NUM) FROM MMNODES"))
        ' Status 'N' with the user as DOC_STATUS_BY and CREATED_BY. DOC_TYPE 10 is the type the
        ' check-in page compares uploaded file names against.
        Db.Query("INSERT INTO MMDOCUMENT (DOC_REF, DOC_DESC, DOC_TYPE, NODE_NUM, DOC_STATUS, DOC_STATUS_BY, VERSION, CREATED_BY) VALUES ('D-1', 'Check-in doc', 10, @p0, 'N', @p1, '1', @p1)", node, user)
        Return CInt(Db.Scalar("SELECT MAX(DOC_NO) FROM MMDOCUMENT"))
    End Function

    ''' <summary>Clicks one of a document row's image buttons on the node page; gives the address it sends to.</summary>
    Private Function ClickRow(ByVal node As Integer, ByVal user As Integer, ByVal image As String) As String
        ' This fetches the node page and takes the first input whose name ends with the image id.
        ' With one document on the node, that is its row's button.
        Dim url As String = "NodalDisplay.aspx?Nodal_Id=" & node
        Dim name As String = Text.RegularExpressions.Regex.Match(GetPage(url, user), "name=""([^""]*" & image & ")""").Groups(1).Value
        ' An image button is posted as its name with .x and .y coordinates; any values will do.
        Dim r As HttpResponseMessage = PostBack(url, user, New Dictionary(Of String, String) From {{name & ".x", "1"}, {name & ".y", "1"}})
        ' A post that does not redirect leaves Location as Nothing, so this line throws and the
        ' test fails there.
        Return r.Headers.Location.OriginalString
    End Function

    ''' <summary>Posts the check-in form with a file, as a browser does (multipart).</summary>
    Private Function CheckIn(ByVal url As String, ByVal user As Integer, ByVal file As String, ByVal data As Byte(), ByVal version As String, Optional ByVal action As String = "1", Optional ByVal synopsis As String = "") As HttpResponseMessage
        ' The multipart body is built by hand, so the hidden "__" state fields are gathered here
        ' from a fresh GET of the same page.
        Dim form As New MultipartFormDataContent
        ' The pattern needs the name attribute before the value attribute in the same tag. Values
        ' are HTML-decoded because the page writes them encoded.
        For Each m As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(GetPage(url, user), "name=""(__[A-Z]+)""[^>]*value=""([^""]*)""")
            form.Add(New StringContent(WebUtility.HtmlDecode(m.Groups(2).Value)), m.Groups(1).Value)
        Next
        form.Add(New StringContent(version), P & "txtDocumentVersion")
        ' The next action defaults to "1". The tests below use "2" to leave the document checked
        ' out, "3" to submit for approval and "4" to send it for review.
        form.Add(New StringContent(action), P & "drpNextAction")
        form.Add(New StringContent(synopsis), P & "txtSynopsis")
        form.Add(New StringContent("Submit"), P & "btnSubmit")
        ' The third argument becomes the part's file name. The page reads the file type from it,
        ' which is why "pic.gif" is refused for a type-10 document.
        form.Add(New ByteArrayContent(data), P & "FileUpd", file)
        Dim req As New HttpRequestMessage(HttpMethod.Post, url) With {.Content = form}
        ' The user is named in the X-Test-User header, the same header GrantStep sends with its
        ' Ajax call.
        req.Headers.Add("X-Test-User", user.ToString)
        ' The response is returned unread, so callers can check either its redirect or its body.
        Return Http.SendAsync(req).Result
    End Function

    Private Function Bytes(ByVal url As String, ByVal user As Integer) As Byte()
        ' The body is read as raw bytes so downloads can be compared byte for byte with what was
        ' uploaded.
        Return Send(HttpMethod.Get, url, user).Content.ReadAsByteArrayAsync().Result
    End Function

    <Fact>
    Public Sub Document_CheckedInDownloadedCheckedOutNewVersionAndHistory()
        Dim user As Integer = NewUser("CHECKUSER"), node As Integer
        Dim doc As Integer = NewDocument(user, node)
        Dim first As Byte() = {104, 105, 0, 255, 13, 10, 1}, second As Byte() = {50, 50, 50}
        ' The check-in image on the document's row leads to the check-in page for that DOC_NO.
        Dim url As String = ClickRow(node, user, "MMCheckInImg")
        Assert.Equal("/Document/DocumentCheckIn.aspx?DOC_NO=" & doc, url)
        ' A successful check-in redirects back to the node page, spelled exactly as the site
        ' writes it.
        Assert.Equal("/NodalDisplay.aspx?Nodal_ID=" & node, CheckIn(url, user, "first.txt", first, "1").Headers.Location.OriginalString)
        ' Reading and checking out both return the uploaded bytes unchanged. Only the check-out is
        ' then shown to set the status to 'O'.
        Assert.Equal(first, Bytes(ClickRow(node, user, "MMReadInImg"), user))
        Assert.Equal(first, Bytes(ClickRow(node, user, "MMCheckOutImg"), user))
        Assert.Equal("O", Db.Scalar("SELECT DOC_STATUS FROM MMDOCUMENT WHERE DOC_NO = @p0", doc))
        ' The second check-in, from status 'O' with version "2", replaces the current file.
        CheckIn(url, user, "second.txt", second, "2")
        ' The properties download always serves the current file, which is now the second upload.
        Assert.Equal(second, Bytes("Document/DocumentTempalteDownload.aspx?DocPropDownload=Y&DOC_NO=" & doc, user))
        ' The history link for version 1 is found on the properties page. The '?' is escaped in
        ' the pattern, and the href is HTML-encoded, so it is decoded before the request below.
        Dim hist As String = Text.RegularExpressions.Regex.Match(GetPage("Document/DocumentProperties.aspx?RefNo=" & doc, user), "href=""(DocumentTempalteDownload.aspx\?DOCPROPDOCHIST[^""]*VERSION=1)""").Groups(1).Value
        ' The earlier version stays downloadable from history with its original bytes.
        Assert.Equal(first, Bytes("Document/" & WebUtility.HtmlDecode(hist), user))
    End Sub

    <Fact>
    Public Sub NewDocument_CreatedFromNodePageCheckedInListedAndDownloaded()
        Dim user As Integer = NewUser("CREATOR")
        Db.Query("INSERT INTO MMNODES (NODE_DESC, NODE_TYPE, NODE_STATUS, OWNED_BY) VALUES ('New doc node', 'T', 'A', @p0)", user)
        Dim page As String = "NodalDisplay.aspx?Nodal_Id=" & CInt(Db.Scalar("SELECT MAX(NODE_NUM) FROM MMNODES"))
        ' The page's "New document" button is a plain submit button, found by the end of its name.
        Dim button As String = Text.RegularExpressions.Regex.Match(GetPage(page, user), "name=""([^""]*NewNodeBtn)""").Groups(1).Value
        ' Posting only that button redirects to the properties page with no query string, meaning
        ' a new document.
        Dim url As String = PostBack(page, user, New Dictionary(Of String, String) From {{button, "New document"}}).Headers.Location.OriginalString
        Assert.Equal("/Document/DocumentProperties.aspx", url)
        Dim ref As String = "NEW-" & user, data As Byte() = {1, 0, 2}
        ' The description is left empty first to trip the page's validation.
        Dim fields As New Dictionary(Of String, String) From {{P & "txtDocRef", ref}, {P & "txtDocDesc", ""}, {P & "drpDocType", "10"}, {P & "txtVersion", "1"}, {P & "btnSave", "Save"}}
        ' Copies of the dictionary are posted, so changing fields afterwards does not touch what
        ' was sent.
        Assert.Contains("Enter Description", PostBack(url, user, New Dictionary(Of String, String)(fields)).Content.ReadAsStringAsync().Result)
        fields(P & "txtDocDesc") = "Created doc"
        ' Once the description is filled in, saving redirects to the check-in page of the new
        ' document.
        url = PostBack(url, user, New Dictionary(Of String, String)(fields)).Headers.Location.OriginalString
        ' The reference "NEW-" plus the user number is unique per test, so it finds exactly this
        ' document.
        Dim doc As Object = Db.Scalar("SELECT DOC_NO FROM MMDOCUMENT WHERE DOC_REF = @p0", ref)
        Assert.Equal("/Document/DocumentCheckIn.aspx?DOC_NO=" & doc, url)
        ' A second new document with the same reference is refused on the properties page.
        Assert.Contains("Duplicate Document Reference.", PostBack("Document/DocumentProperties.aspx", user, fields).Content.ReadAsStringAsync().Result)
        CheckIn(url, user, "new.txt", data, "1")
        ' The closing quote in the search text stops, for example, document 12 from matching a
        ' link to document 123.
        Assert.Contains("RefNo=" & doc & """", GetPage(page, user))
        Assert.Equal(data, Bytes("Document/DocumentTempalteDownload.aspx?DocPropDownload=Y&DOC_NO=" & doc, user))
    End Sub

    <Fact>
    Public Sub LeaveCheckedOut_KeepsVersionFileAndSynopsis()
        Dim user As Integer = NewUser("LEAVEOUT"), node As Integer
        Dim doc As Integer = NewDocument(user, node)
        Dim url As String = "Document/DocumentCheckIn.aspx?DOC_NO=" & doc
        ' Action "2" with version "2" and a synopsis. Per the test name, this leaves the document
        ' checked out.
        CheckIn(url, user, "kept.txt", {7}, "2", "2", "Kept synopsis")
        Dim row As DataRow = Db.Query("SELECT VERSION, SUBMISSION_URL, SYNOPSIS FROM MMDOCUMENT WHERE DOC_NO = @p0", doc).Rows(0)
        ' Version, file name and synopsis are all stored even though the document stays out. Both
        ' arrays hold Object values, so the strings compare element by element.
        Assert.Equal({"2", "kept.txt", "Kept synopsis"}, {row(0), row(1), row(2)})
        ' A later check-in with the default action still goes through and sets version "3".
        CheckIn(url, user, "later.txt", {8}, "3")
        Assert.Equal("3", Db.Scalar("SELECT VERSION FROM MMDOCUMENT WHERE DOC_NO = @p0", doc))
    End Sub

    <Fact>
    Public Sub GrantedToMe_ListsDocumentGrantedToUser()
        Dim owner As Integer = NewUser("GRANTER"), grantee As Integer = NewUser("GRANTEE"), node As Integer
        Dim doc As Integer = NewDocument(owner, node)
        ' The grant row is made through the INS_MMGRANTS procedure, giving the grantee type 'D'
        ' and level 'R' on the owner's document.
        Db.Query("CALL INS_MMGRANTS(@p0, 'D', @p1, 'R', 'N', @p2)", grantee, doc, owner)
        Dim page As String = "NodalDisplay.aspx?Nodal_Id=" & node
        ' The document-access dropdown is found on the grantee's view of the owner's node.
        Dim list As String = Text.RegularExpressions.Regex.Match(GetPage(page, grantee), "name=""([^""]*drpDocumentAccess)""").Groups(1).Value
        ' A change to the dropdown is posted the way its auto-postback sends it: __EVENTTARGET
        ' names the list and the value "-6" is selected. Per the test name, that view lists
        ' documents granted to the user.
        Dim html As String = PostBack(page, grantee, New Dictionary(Of String, String) From {{"__EVENTTARGET", list}, {list, "-6"}}).Content.ReadAsStringAsync().Result
        Assert.Contains("RefNo=" & doc & """", html)
        ' The properties image button exists only in the "-6" view. Its name and the hidden fields
        ' are therefore taken from that postback's HTML, not from a fresh GET.
        Dim button As String = Text.RegularExpressions.Regex.Match(html, "name=""([^""]*MMDocPropImg)""").Groups(1).Value
        ' "-6" is posted again so the page rebuilds the same grid the clicked button belongs to.
        Dim fields As New Dictionary(Of String, String) From {{list, "-6"}, {button & ".x", "1"}, {button & ".y", "1"}}
        For Each m As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(html, "name=""(__[A-Z]+)""[^>]*value=""([^""]*)""")
            fields(m.Groups(1).Value) = WebUtility.HtmlDecode(m.Groups(2).Value)
        Next
        ' With ?. a missing redirect fails the equality check instead of throwing.
        Assert.Equal("/Document/DocumentProperties.aspx?RefNo=" & doc, Send(HttpMethod.Post, page, grantee, fields).Headers.Location?.OriginalString)
    End Sub

    <Fact>
    Public Sub ChildNodeDocument_ShownOnParentNodePage()
        Dim user As Integer = NewUser("PARENTUSER"), child As Integer
        Dim doc As Integer = NewDocument(user, child)
        Db.Query("INSERT INTO MMNODES (NODE_DESC, NODE_TYPE, NODE_STATUS, OWNED_BY) VALUES ('Parent node', 'T', 'A', @p0)", user)
        Dim parent As Integer = CInt(Db.Scalar("SELECT MAX(NODE_NUM) FROM MMNODES"))
        ' Link type 'P' from the parent to the child. The child's document must then appear on the
        ' parent's page.
        Db.Query("INSERT INTO MMNODESTRUCTURE (NODE_FROM, NODE_TO, LINK_TYPE) VALUES (@p0, @p1, 'P')", parent, child)
        Assert.Contains("RefNo=" & doc & """", GetPage("NodalDisplay.aspx?Nodal_Id=" & parent, user))
    End Sub

    <Fact>
    Public Sub CheckIn_RefusesWrongFileTypeAndEmptyVersion()
        Dim user As Integer = NewUser("BADCHECKIN"), node As Integer
        Dim doc As Integer = NewDocument(user, node)
        Dim url As String = "Document/DocumentCheckIn.aspx?DOC_NO=" & doc
        ' A .gif file for a type-10 document is refused with the type warning.
        Assert.Contains("WARNING: File selected is a different type than the catalogue assumes.", CheckIn(url, user, "pic.gif", {1}, "1").Content.ReadAsStringAsync().Result)
        ' A correct file type with an empty version is refused with its own message.
        Assert.Contains("Enter document version.", CheckIn(url, user, "a.txt", {1}, "").Content.ReadAsStringAsync().Result)
        ' Neither refused post changes the document; its status is still 'N'.
        Assert.Equal("N", Db.Scalar("SELECT DOC_STATUS FROM MMDOCUMENT WHERE DOC_NO = @p0", doc))
    End Sub

    <Fact>
    Public Sub SubmitForApproval_VersionAlreadyInHistoryStaysWithError()
        Dim user As Integer = NewUser("APPRHIST"), node As Integer
        Dim url As String = "Document/DocumentCheckIn.aspx?DOC_NO=" & NewDocument(user, node)
        ' Versions 1, 2 and 3 are checked in one after another, each as a one-byte file. By the
        ' end, version 2 has been replaced by version 3.
        For v As Integer = 1 To 3
            CheckIn(url, user, v & ".txt", {CByte(v)}, v.ToString)
        Next
        ' Submitting for approval (action "3") with version "2", a version that is already in
        ' history, stays on the page with the error.
        Assert.Contains("Doc version 2 already in Document History", CheckIn(url, user, "c.txt", {9}, "2", "3").Content.ReadAsStringAsync().Result)
    End Sub

    <Fact>
    Public Sub Review_SentFromCheckInAndReviewerDecisionRecorded()
        Dim author As Integer = NewUser("AUTHOR"), reviewer As Integer = NewUser("REVIEWER"), node As Integer
        Dim doc As Integer = NewDocument(author, node)
        ' Action "4" redirects to the review page for the document with Action=R.
        Dim url As String = CheckIn("Document/DocumentCheckIn.aspx?DOC_NO=" & doc, author, "r.txt", {1, 2}, "1", "4").Headers.Location.OriginalString
        Assert.Equal("/Document/DocumentReviewApproval.aspx?DOC_No=" & doc & "&Action=R", url)
        ' The page address is rebuilt without the leading slash, in the relative form the other
        ' helper calls use.
        url = "Document/DocumentReviewApproval.aspx?DOC_No=" & doc & "&Action=R"
        ' The author picks the reviewer in lstUsers and sends the request.
        PostBack(url, author, New Dictionary(Of String, String) From {{P & "lstUsers", reviewer.ToString}, {P & "btnSend", "Send"}})
        Dim row As DataRow = Db.Query("SELECT d.DOC_STATUS, r.STATUS, r.NEXT_ACTION FROM MMDOCUMENT d JOIN MMDOCREVIEW r ON r.DOC_NO = d.DOC_NO WHERE d.DOC_NO = @p0 AND r.USER_ID = @p1", doc, reviewer).Rows(0)
        ' Sending sets the document to 'R' and gives the reviewer a review row with status 'P' and
        ' next action 'R'.
        Assert.Equal({"R", "P", "R"}, {row(0), row(1), row(2)})
        ' The reviewer records decision "D" with a comment on the same page, and the page then
        ' shows that comment.
        Dim html As String = PostBack(url, reviewer, New Dictionary(Of String, String) From {{P & "drpDecision", "D"}, {P & "txtComment", "Looks fine"}, {P & "btnDecide", "Record decision"}}).Content.ReadAsStringAsync().Result
        Assert.Contains("Looks fine", html)
        Assert.Equal("D", Db.Scalar("SELECT STATUS FROM MMDOCREVIEW WHERE DOC_NO = @p0 AND USER_ID = @p1", doc, reviewer))
    End Sub

    <Fact>
    Public Sub Watch_SetFromNodePageShowsGreenEye()
        Dim user As Integer = NewUser("WATCHER"), node As Integer
        Dim doc As Integer = NewDocument(user, node)
        ' The blue-eye image on the row leads to the watch page, asked from the node page, for
        ' document type 'D'.
        Dim url As String = ClickRow(node, user, "MMBlueEyeImg")
        Assert.Equal("/Alert/WatchDocument.aspx?NodalRequest=Y&Type=D&RefNo=" & doc, url)
        ' Saving the watch with status-to-send "I" reports success on the page.
        Assert.Contains("Watch saved.", PostBack(url, user, New Dictionary(Of String, String) From {{P & "drpStatusToSend", "I"}, {P & "drpSendType", "A"}, {P & "btnSave", "Save"}}).Content.ReadAsStringAsync().Result)
        Assert.Equal("I", Db.Scalar("SELECT STATUS_TO_SEND FROM MMWATCHES WHERE USER_ID = @p0 AND WATCH_TYPE = 'D' AND ITEM_NO = @p1", user, doc))
        ' Once a watch row exists, the node page shows the green eye icon.
        Assert.Contains("eye_Icon_green.gif", GetPage("NodalDisplay.aspx?Nodal_Id=" & node, user))
    End Sub

    ''' <summary>Opens the grant page, runs one of its AjaxMethods as its script does, then clicks Save.</summary>
    Private Sub GrantStep(ByVal url As String, ByVal user As Integer, ByVal method As String, ByVal args As String, ByVal shows As String)
        ' The grant page is loaded first so its hidden fields can be posted with Save after the
        ' Ajax call.
        Dim html As String = GetPage(url, user)
        ' The Ajax call goes to the page's handler, with the JSON arguments as the body and the
        ' method named in the X-AjaxPro-Method header.
        Dim ajax As New HttpRequestMessage(HttpMethod.Post, "ajaxpro/Common_Grant,Web.Common.ashx") With {.Content = New StringContent(args)}
        ajax.Headers.Add("X-Test-User", user.ToString)
        ajax.Headers.Add("X-AjaxPro-Method", method)
        ' The handler answers with escaped text, so it is unescaped before looking for the
        ' expected text.
        Assert.Contains(shows, Text.RegularExpressions.Regex.Unescape(Http.SendAsync(ajax).Result.Content.ReadAsStringAsync().Result))
        ' Grant.aspx's Save button is posted without the P prefix.
        Dim fields As New Dictionary(Of String, String) From {{"btnSave", "Save"}}
        For Each m As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(html, "name=""(__[A-Z]+)""[^>]*value=""([^""]*)""")
            fields(m.Groups(1).Value) = WebUtility.HtmlDecode(m.Groups(2).Value)
        Next
        ' Save is expected to answer 200, staying on the page rather than redirecting.
        Assert.Equal(HttpStatusCode.OK, Send(HttpMethod.Post, url, user, fields).StatusCode)
    End Sub

    <Fact>
    Public Sub Grants_AddedChangedAndRemovedForDocument()
        Dim owner As Integer = NewUser("GRANTOWNER"), node As Integer
        Dim doc As Integer = NewDocument(owner, node)
        ' The grantee's user code is built from the owner's number, which keeps it unique per run.
        Dim code As String = "GR" & owner
        Dim grantee As Integer = NewUser(code)
        Dim url As String = "Common/Grant.aspx?GrantRef=" & doc & "&GrantType=D"
        ' The page must reference the Ajax handler script for its grid to work.
        Assert.Contains("ajaxpro/Common_Grant,Web.Common.ashx", GetPage(url, owner))
        ' The handler script must define DrawAjaxGrid for the page's script to call.
        Assert.Contains("Common_Grant.DrawAjaxGrid = function", GetPage("ajaxpro/Common_Grant,Web.Common.ashx", owner))
        ' The query returns the grantee's grant level on the document, or Nothing once no row
        ' exists.
        Dim level As String = "SELECT GRANT_LEVEL FROM MMGRANTS WHERE GRANT_TYPE = 'D' AND GRANT_REF = @p0 AND USER_NO = @p1"
        ' Adding the grantee with level "R" and flow "N" draws a grid row showing the user code.
        GrantStep(url, owner, "DrawAjaxGrid", "{""id"":""" & code & """,""uname"":""" & code & """,""Level"":""R"",""flow"":""N"",""uid"":""" & owner & """,""gref"":""" & doc & """,""gtype"":""D""}", code)
        Assert.Equal("R", Db.Scalar(level, doc, grantee))
        ' Changing the same user to level "W" with flow "Y" redraws the grid with Write selected.
        GrantStep(url, owner, "ModifyTempTable", "{""OldUsercode"":""" & code & """,""newUsercode"":""" & code & """,""newUserName"":""" & code & """,""newLevel"":""W"",""newFlow"":""Y"",""gref"":""" & doc & """,""gtype"":""D""}", "selected=""selected"">Write")
        Assert.Equal("W", Db.Scalar(level, doc, grantee))
        ' Removing the user still returns a grid table. After Save, the grant row is gone.
        GrantStep(url, owner, "DeleteValueTempTable", "{""usercode"":""" & code & """}", "</table>")
        Assert.Null(Db.Scalar(level, doc, grantee))
    End Sub

    <Fact>
    Public Sub Grants_TitleShowsTheReferenceAsText()
        ' GrantRef "1%3C2" arrives as "1<2" and must show HTML-encoded in the title. Grant type
        ' "X" is used for this check.
        Assert.Contains("(1&lt;2)", GetPage("Common/Grant.aspx?GrantRef=1%3C2&GrantType=X", NewUser("GRANTTITLE")))
    End Sub

End Class
