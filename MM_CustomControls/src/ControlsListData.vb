''' <summary>
''' The lists of the home and nodal display areas that no library selects: alerts, data tables,
''' metric groups and favourite nodes, of the signed-in user or of one node.
''' </summary>
Public Class ControlsListData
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

    Private Function Read(ByVal Procedure As String, ByVal UserID As Integer, ByVal NodeNum As Object) As DataTable
        Dim rqst As New DataRequest(_Provider)
        With rqst
            .RequestCommand = Procedure
            .RequestCommandType = CommandType.StoredProcedure
            .AddParameter("USER_ID", UserID, DataRequest.datatype.typeInteger)
            .AddParameter("NODE_NUM", NodeNum, DataRequest.datatype.typeInteger)
        End With
        Return _Helper.ExecuteDataTable(rqst)
    End Function

    ''' <summary>The user's alerts; with NodeNum, those about that node.</summary>
    Public Function Alerts(ByVal UserID As Integer, ByVal NodeNum As Object) As DataTable
        Return Read("SEL_CTRL_ALERTS", UserID, NodeNum)
    End Function

    ''' <summary>The user's data tables; with NodeNum, the node's data tables.</summary>
    Public Function DataTables(ByVal UserID As Integer, ByVal NodeNum As Object) As DataTable
        Return Read("SEL_CTRL_DATATABLES", UserID, NodeNum)
    End Function

    ''' <summary>The metric groups of the user's data tables; with NodeNum, of the node's.</summary>
    Public Function MetricGroups(ByVal UserID As Integer, ByVal NodeNum As Object) As DataTable
        Return Read("SEL_CTRL_METRIC_GROUPS", UserID, NodeNum)
    End Function

    ''' <summary>The user's favourite nodes.</summary>
    Public Function Favourites(ByVal UserID As Integer) As DataTable
        Return Read("SEL_CTRL_FAVOURITES", UserID, Nothing)
    End Function

    ''' <summary>The metric groups with the graph each opens with (GRAPH) and the table's node.</summary>
    Public Function MetricGraphs(ByVal UserID As Integer, ByVal NodeNum As Object) As DataTable
        Return Read("SEL_CTRL_METRIC_GRAPHS", UserID, NodeNum)
    End Function

    ''' <summary>The column definitions of those metric groups.</summary>
    Public Function MetricColumns(ByVal UserID As Integer, ByVal NodeNum As Object) As DataTable
        Return Read("SEL_CTRL_METRIC_COLUMNS", UserID, NodeNum)
    End Function

    ''' <summary>The nodes with data in those tables, comma separated.</summary>
    Public Function MetricNodes(ByVal UserID As Integer, ByVal NodeNum As Object) As String
        Return Read("SEL_CTRL_METRIC_NODES", UserID, NodeNum).Rows(0)(0).ToString
    End Function

End Class
