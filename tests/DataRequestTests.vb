Imports MM_DataRequest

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
End Class
