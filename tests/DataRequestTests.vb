''' <summary>
''' Exercises ElreRex.OracleDataHelper against the test database through DataRequest objects, each
''' naming a command, its command type and its parameters. Each test builds a request, hands it to a
''' helper method, and checks two things: the return value (-1, an empty table, 0 or a read integer)
''' and the RequestException that the helper is expected to leave on the request it was given. Setup
''' and checks bypass the helper and go straight through Db.Query and Db.Scalar, so an outcome is
''' confirmed in the database rather than by the helper's own report. WrongPassword derives a
''' connection string that cannot log in, for the paths where opening a connection fails.
''' </summary>
Public Class DataRequestTests
    <Fact>
    Public Sub FailedRequestSetsExceptionAndReturnsMinusOneOrEmptyTable()
        ' A stored procedure that does not exist makes the call fail; the helper must report this
        ' as -1 rather than throw, and keep the exception on the request.
        Dim helper As New ElreRex.OracleDataHelper With {.ConnectionString = Db.Connection}
        Dim rq As New DataRequest(Db.Provider) With {.RequestCommand = "NO_SUCH_PROCEDURE", .RequestCommandType = CommandType.StoredProcedure}
        rq.AddParameter("X", 1, DataRequest.datatype.typenumeric)
        Assert.Equal(-1, helper.ExecuteNonQuery(rq))
        Assert.NotNull(rq.RequestException)
        ' A separate request keeps the checks apart, so rq2.RequestException can only have come
        ' from ExecuteDataTable, which must still return a table with zero rows rather than
        ' Nothing.
        Dim rq2 As New DataRequest(Db.Provider) With {.RequestCommand = "NO_SUCH_PROCEDURE", .RequestCommandType = CommandType.StoredProcedure}
        Assert.Equal(0, helper.ExecuteDataTable(rq2).Rows.Count)
        Assert.NotNull(rq2.RequestException)
    End Sub
    <Fact>
    Public Sub TransactionFailingInSecondRequestLeavesNothingWritten()
        ' X plus the first 12 of the 32 hex digits of a new GUID gives a 13-character code that no
        ' earlier run left behind, so the count below sees only this test's row.
        Dim code As String = "X" & Guid.NewGuid.ToString("N").Substring(0, 12)
        Dim first As New DataRequest(Db.Provider) With {.RequestCommand = "INS_MMNODETYPE", .RequestCommandType = CommandType.StoredProcedure}
        first.AddParameter("TYPE_CODE", code, DataRequest.datatype.typestring)
        first.AddParameter("TYPE_DESC", "Desc", DataRequest.datatype.typestring)
        first.AddParameter("TYPE_CLASS", "Class", DataRequest.datatype.typestring)
        first.AddParameter("ACTIVE", "Y", DataRequest.datatype.typechar)
        first.AddParameter("CREATE_DATE", Now, DataRequest.datatype.typedate)
        first.AddParameter("CREATED_BY", 0, DataRequest.datatype.typenumeric)
        Dim second As New DataRequest(Db.Provider) With {.RequestCommand = "NO_SUCH_PROCEDURE", .RequestCommandType = CommandType.StoredProcedure}
        Dim helper As New ElreRex.OracleDataHelper With {.ConnectionString = Db.Connection}
        ' The list runs in order in one transaction: first would insert the row, second fails, so
        ' the whole call returns -1 and the insert must be rolled back.
        Assert.Equal(-1, helper.ExecuteNonQueryTransactional(New ArrayList From {first, second}))
        ' The failure is expected on the first request of the batch, not only on the one that
        ' failed.
        Assert.NotNull(first.RequestException)
        ' COUNT(*) arrives as an Object, so CLng makes it comparable with 0L; zero proves the
        ' rollback undid the first insert.
        Assert.Equal(0L, CLng(Db.Scalar("SELECT COUNT(*) FROM MMNODETYPE WHERE TYPE_CODE = @p0", code)))
    End Sub
    <Fact>
    Public Sub TestConnectionStringTestsTheStringPassed()
        Dim helper As New ElreRex.OracleDataHelper With {.ConnectionString = Db.Connection}
        ' The helper's own ConnectionString is valid, so False here shows the method opens the
        ' string it is handed rather than the configured one.
        Assert.False(helper.TestConnectionString(WrongPassword()))
    End Sub
    <Fact>
    Public Sub ClosingAReaderGivesItsConnectionBack()
        Dim helper As New ElreRex.OracleDataHelper With {.ConnectionString = Db.Connection}
        Dim ids As New ArrayList
        ' CONNECTION_ID() names the server session; two readers run one after the other reporting
        ' the same id show that closing the first reader let the pool reuse its connection.
        For i As Integer = 1 To 2
            Dim r As IDataReader = helper.ExecuteReader(New DataRequest(Db.Provider) With {.RequestCommand = "SELECT CONNECTION_ID()"})
            r.Read()
            ids.Add(r(0))
            r.Close()
        Next
        Assert.Equal(ids(0), ids(1))
    End Sub
    <Fact>
    Public Sub NonTransactionalMultiInstanceRequestRuns()
        Dim code As String = "X" & Guid.NewGuid.ToString("N").Substring(0, 12)
        Dim rq As New DataRequest(Db.Provider) With {.RequestCommand = "INSERT INTO MMNODETYPE (TYPE_CODE) VALUES (@CODE)"}
        rq.AddParameter("CODE", code, DataRequest.datatype.typestring)
        ' 0 is the expected result on success, and the count then confirms the insert was kept
        ' even though RequestTransactional is not set.
        Assert.Equal(0, New ElreRex.OracleDataHelper With {.ConnectionString = Db.Connection}.ExecuteNonQueryMultiInstance(rq))
        Assert.Equal(1L, CLng(Db.Scalar("SELECT COUNT(*) FROM MMNODETYPE WHERE TYPE_CODE = @p0", code)))
    End Sub
    <Fact>
    Public Sub TransactionalRequestThatCannotConnectReturnsMinusOne()
        Dim rq As New DataRequest(Db.Provider) With {.RequestCommand = "SELECT 1", .RequestTransactional = True}
        ' With RequestTransactional set, a failed login must still end in -1 and a recorded
        ' exception, not a thrown one.
        Assert.Equal(-1, New ElreRex.OracleDataHelper With {.ConnectionString = WrongPassword()}.ExecuteNonQuery(rq))
        Assert.NotNull(rq.RequestException)
    End Sub
    <Fact>
    Public Sub BeginCallThatCannotConnectReturnsMinusOne()
        ' RequestTransBegin marks the start of a transaction spanning several calls; failing to
        ' connect at that start must be reported in the same way.
        Dim rq As New DataRequest(Db.Provider) With {.RequestCommand = "SELECT 1", .RequestTransactional = True, .RequestTransBegin = True}
        Assert.Equal(-1, New ElreRex.OracleDataHelper With {.ConnectionString = WrongPassword()}.ExecuteNonQueryMultiInstance(rq))
        Assert.NotNull(rq.RequestException)
    End Sub
    <Fact>
    Public Sub ClobParameterWithoutValueIsNull()
        Dim rq As New DataRequest(Db.Provider) With {.RequestCommand = "SELECT @SYNOPSIS IS NULL AS N"}
        ' Nothing passed for a typememo parameter must reach the server as SQL NULL, so the select
        ' yields 1 in column N, read back by ExecuteAndReadInteger.
        rq.AddParameter("SYNOPSIS", Nothing, DataRequest.datatype.typememo)
        Assert.Equal(1, New ElreRex.OracleDataHelper With {.ConnectionString = Db.Connection}.ExecuteAndReadInteger(rq, "N"))
    End Sub
    Private Shared Function WrongPassword() As String
        ' Only the password is replaced, so host, port and database stay those of Db.Connection
        ' and the login alone fails.
        Dim b As New MySqlConnectionStringBuilder(Db.Connection) With {.Password = "wrong"}
        Return b.ConnectionString
    End Function
End Class
