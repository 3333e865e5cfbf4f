''' <summary>
''' The service's work, DocumentApprover.DocumentApprovers, as MMService runs it on each tick, with
''' its settings in Mono's registry (a temporary store) pointing at the test database.
''' </summary>
Public Class ServiceTests
    ''' <summary>
    ''' Matches the MMUSER row 9100 that Review inserts. Review writes it as text into
    ''' SUBMISSION_BY, and the tests compare it with the integer USER_ID of the alert.
    ''' </summary>
    Private Const SUBMITTER As Integer = 9100

    Shared Sub New()
        Dim b As New MySqlConnectionStringBuilder(Db.Connection)
        ' The variable is set before the first Registry access, so the key below is created under
        ' this temporary path instead of the machine's default store.
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", IO.Path.Combine(IO.Path.GetTempPath(), "mm-service-tests-registry"))
        Using k As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\ValriVan\Lanmetec")
            k.SetValue("DB_PROVIDER", Db.Provider)
            ' Server and port travel together in one value, so server "localhost" on port 3306 is
            ' stored as "localhost;Port=3306".
            k.SetValue("DB_SERVER", b.Server & ";Port=" & b.Port)
            k.SetValue("DB_DATABASE", b.Database)
            k.SetValue("DB_USERNAME", b.UserID)
            k.SetValue("DB_PASSWORD", b.Password)
        End Using
    End Sub

    ''' <summary>Document 9101 by SUBMITTER with one review by user 9102, the only one the service has not yet seen.</summary>
    Private Shared Sub Review(ByVal active As String, ByVal status As Object, ByVal nextAction As Object)
        ' Stamps every document still waiting, so 9101, inserted below without SERVICE_DONE, is
        ' the only one the service's pass picks up.
        Query("UPDATE MMDOCUMENT SET SERVICE_DONE = NOW() WHERE SERVICE_DONE IS NULL")
        ' Removes what an earlier test left under the fixed ids 9100 to 9102, so every test starts
        ' from the same rows.
        Query("DELETE FROM MMALERTS WHERE ALERT_REF = '9101'; DELETE FROM MMDOCREVIEW WHERE DOC_NO = 9101; DELETE FROM MMDOCUMENT WHERE DOC_NO = 9101; DELETE FROM MMUSER WHERE USER_ID IN (9100, 9102)")
        Query("INSERT INTO MMUSER (USER_ID, USER_CODE, USER_ACTIVE) VALUES (9100, 'svc-sub', 'Y'), (9102, 'svc-rev', @p0)", active)
        Query("INSERT INTO MMDOCUMENT (DOC_NO, DOC_REF, DOC_DESC, VERSION, SUBMISSION_BY) VALUES (9101, 'QA-7', 'Policy', '1.0', @p0)", SUBMITTER.ToString)
        ' Only the reviewer's USER_ACTIVE, STATUS and NEXT_ACTION change between tests. "P" with
        ' "R" or "A" is a pending review or approval, and "A" or "C" with no next action is a
        ' finished review or comments.
        Query("INSERT INTO MMDOCREVIEW (DOC_NO, USER_ID, STATUS, NEXT_ACTION) VALUES (9101, 9102, @p0, @p1)", status, nextAction)
    End Sub

    Private Shared Function Alerts() As DataTable
        Return Query("SELECT USER_ID, ALERT_TYPE, ALERT_DESC FROM MMALERTS WHERE ALERT_REF = '9101'")
    End Function

    <Fact>
    Public Sub PendingReviewAlertsTheReviewer()
        Review("Y", "P", "R")
        ' Runs one pass of the work directly, without waiting for a service tick.
        MM_Service.DocumentApprover.DocumentApprovers()
        Dim a As DataRow = Assert.Single(Alerts().Rows)
        Assert.Equal({9102, "R"}, {CInt(a("USER_ID")), a("ALERT_TYPE")})
        ' The description is built from DOC_REF "QA-7" and DOC_DESC "Policy" as Review inserted
        ' them.
        Assert.Equal("Documnet need your REVIEW. Document is reference QA-7 titled Policy", a("ALERT_DESC"))
    End Sub

    <Fact>
    Public Sub PendingApprovalAlertsTheApprover()
        Review("Y", "P", "A")
        MM_Service.DocumentApprover.DocumentApprovers()
        Dim a As DataRow = Assert.Single(Alerts().Rows)
        Assert.Equal({9102, "A"}, {CInt(a("USER_ID")), a("ALERT_TYPE")})
    End Sub

    <Fact>
    Public Sub CompletedReviewAlertsTheSubmitterAndMarksTheDocumentDone()
        Review("Y", "A", DBNull.Value)
        MM_Service.DocumentApprover.DocumentApprovers()
        Dim a As DataRow = Assert.Single(Alerts().Rows)
        Assert.Equal({SUBMITTER, "D"}, {CInt(a("USER_ID")), a("ALERT_TYPE")})
        ' Review inserted the document with SERVICE_DONE unset, so a value here shows the service
        ' stamped it.
        Assert.False(IsDBNull(Scalar("SELECT SERVICE_DONE FROM MMDOCUMENT WHERE DOC_NO = 9101")))
    End Sub

    <Fact>
    Public Sub InactiveReviewerGetsNoAlert()
        Review("N", "P", "R")
        MM_Service.DocumentApprover.DocumentApprovers()
        Assert.Empty(Alerts().Rows)
        ' The inactive reviewer is skipped, yet the document is still stamped as seen.
        Assert.False(IsDBNull(Scalar("SELECT SERVICE_DONE FROM MMDOCUMENT WHERE DOC_NO = 9101")))
    End Sub

    <Fact>
    Public Sub CompletedReviewByInactiveReviewerAlertsTheSubmitter()
        Review("N", "A", DBNull.Value)
        MM_Service.DocumentApprover.DocumentApprovers()
        Dim a As DataRow = Assert.Single(Alerts().Rows)
        ' A finished review reaches the submitter even when the reviewer is inactive.
        Assert.Equal({SUBMITTER, "D"}, {CInt(a("USER_ID")), a("ALERT_TYPE")})
    End Sub

    <Fact>
    Public Sub CommentsOfInactiveReviewerAlertTheSubmitter()
        Review("N", "C", DBNull.Value)
        MM_Service.DocumentApprover.DocumentApprovers()
        Dim a As DataRow = Assert.Single(Alerts().Rows)
        ' Status "C" yields an alert of type "C" for the submitter rather than "D".
        Assert.Equal({SUBMITTER, "C"}, {CInt(a("USER_ID")), a("ALERT_TYPE")})
    End Sub
End Class
