''' <summary>Reads the item graph data of a node and the data of the metric group graphs.</summary>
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

    ''' <summary>The table's period code (I, Y, Q, M or W); "" for an unknown table.</summary>
    Public Function GetTimePeriod(ByVal TabNo As Integer) As String
        Dim rqst As New DataRequest(_Provider)
        With rqst
            .RequestCommand = "SEL_TIMEPERIOD_MMTABLEDEF"
            .RequestCommandType = CommandType.StoredProcedure
            .AddParameter("TABLENO", TabNo, DataRequest.datatype.typeInteger)
        End With
        Return _Helper.ExecuteAndReadString(rqst, "TIME_PERIOD")
    End Function

    ''' <summary>
    ''' The table's data of the nodes in IdList (node numbers, comma separated) over Periods (quoted,
    ''' comma separated, as 'Q1-2024','Q2-2024'), summed per node and period: NODE_NO, then the Cols
    ''' (comma separated, as VALUE1,VALUE2) in that order; for each node with data in any of the
    ''' periods one row per period (DBNull where it has none), by node, then in the order of Periods.
    ''' </summary>
    Public Function FindMatricData(ByVal Cols As String, ByVal IdList As String, ByVal TabNo As Integer, ByVal Periods As String) As DataTable
        Dim rqst As New DataRequest(_Provider)
        With rqst
            .RequestCommand = "SEL_MATRIX_DATA"
            .RequestCommandType = CommandType.StoredProcedure
            .AddParameter("ID_LIST", IdList, DataRequest.datatype.typeString)
            .AddParameter("TABLENO", TabNo, DataRequest.datatype.typeInteger)
            .AddParameter("PERIODS", Periods, DataRequest.datatype.typeString)
        End With
        Dim dt As DataTable = _Helper.ExecuteDataTable(rqst)
        Return dt.DefaultView.ToTable(False, ("NODE_NO," & Cols).Split(","c))
    End Function

    ''' <summary>The node's description; "" for an unknown node.</summary>
    Public Function NodeDesc(ByVal NodeNo As Integer) As String
        Dim rqst As New DataRequest(_Provider)
        With rqst
            .RequestCommand = "SEL_NODE_DESC"
            .RequestCommandType = CommandType.StoredProcedure
            .AddParameter("NODE_NUM", NodeNo, DataRequest.datatype.typeInteger)
        End With
        Return _Helper.ExecuteAndReadString(rqst, "NODE_DESC")
    End Function

End Class
