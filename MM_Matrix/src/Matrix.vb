''' <summary>Reads the item graph data of a node.</summary>
Public Class Matrix
    Private _Provider As String
    Private _Helper As Object

    Public Sub New(ByVal Provider As String, ByVal Connection As String)
        _Provider = Provider
        Select Case Provider
            Case "Oracle"
                _Helper = New ElreRex.OracleDataHelper
                _Helper.ConnectionString = Connection
            Case "SqlServer"
                _Helper = New MM_Sql_DBConnection.SQLDataHelper
                _Helper.ConnectionString = Connection
        End Select
    End Sub

    ''' <summary>
    ''' Param(0) is the node number; gives one row per data row of the node's tables: the table name
    ''' then six values.
    ''' </summary>
    Public Function FindData(ByVal Param As ArrayList) As DataTable
        Dim rqst As New DataRequest(_Provider)
        With rqst
            .RequestCommand = "SEL_MATRIX_FIND_DATA"
            .RequestCommandType = CommandType.StoredProcedure
            .AddParameter("NODE_NO", Param(0), DataRequest.datatype.typeString)
        End With
        Return _Helper.ExecuteDataTable(rqst)
    End Function

End Class
