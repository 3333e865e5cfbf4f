Public Class DataRequestTests
    <Fact>
    Public Sub FailedRequestSetsExceptionAndReturnsMinusOneOrEmptyTable()
        Dim helper As New ElreRex.OracleDataHelper With {.ConnectionString = Db.Connection}
        Dim rq As New DataRequest(Db.Provider) With {.RequestCommand = "NO_SUCH_PROCEDURE", .RequestCommandType = CommandType.StoredProcedure}
        rq.AddParameter("X", 1, DataRequest.datatype.typenumeric)
        Assert.Equal(-1, helper.ExecuteNonQuery(rq))
        Assert.NotNull(rq.RequestException)
        Dim rq2 As New DataRequest(Db.Provider) With {.RequestCommand = "NO_SUCH_PROCEDURE", .RequestCommandType = CommandType.StoredProcedure}
        Assert.Equal(0, helper.ExecuteDataTable(rq2).Rows.Count)
        Assert.NotNull(rq2.RequestException)
    End Sub
    <Fact>
    Public Sub TransactionFailingInSecondRequestLeavesNothingWritten()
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
        Assert.Equal(-1, helper.ExecuteNonQueryTransactional(New ArrayList From {first, second}))
        Assert.NotNull(first.RequestException)
        Assert.Equal(0L, CLng(Db.Scalar("SELECT COUNT(*) FROM MMNODETYPE WHERE TYPE_CODE = @p0", code)))
    End Sub
End Class
