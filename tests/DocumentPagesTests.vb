''' <summary>The document pages (015_part, the node page's document actions, Common/Grant.aspx) through HTTP.</summary>
Public Class DocumentPagesTests
    Inherits WebTestBase

    Private Const P As String = "ctl00$ContentPlaceHolder1$"

    Public Sub New(ByVal site As SiteFixture)
        MyBase.New(site)
    End Sub

    <Fact>
    Public Sub DocumentClass_AddedListedChangedAndDuplicateRefused()
        Dim user As Integer = NewUser("CLASSUSER")
        Dim code As String = "PG" & user
        Dim fields As New Dictionary(Of String, String) From {{P & "txtClassCode", code.ToLower}, {P & "txtDescription", "Page class"}, {P & "drpStatus", "Y"}, {P & "btnSave", "Save"}}
        Dim r As HttpResponseMessage = PostBack("Document/AddNewDocumentClass.aspx", user, New Dictionary(Of String, String)(fields))
        Assert.EndsWith("ListDocumentClass.aspx", r.Headers.Location.OriginalString)
        Assert.Contains("AddNewDocumentClass.aspx?DOC_CLASS=" & code, GetPage("Document/ListDocumentClass.aspx", user))
        Assert.Contains("Duplicate Class Code.", PostBack("Document/AddNewDocumentClass.aspx", user, fields).Content.ReadAsStringAsync().Result)
        fields(P & "txtDescription") = "Changed class"
        fields(P & "drpStatus") = "N"
        PostBack("Document/AddNewDocumentClass.aspx?DOC_CLASS=" & code, user, fields)
        Dim row As DataRow = Db.Query("SELECT CLASS_DESC, CLASS_ACTIVE FROM MMDOCCLASS WHERE DOC_CLASS = @p0", code).Rows(0)
        Assert.Equal("Changed class", row(0))
        Assert.Equal("N", row(1))
    End Sub

End Class
