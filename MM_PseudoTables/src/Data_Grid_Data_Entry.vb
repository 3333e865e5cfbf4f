''' <summary>Data entry into the data tables (MMTABLEDEF / MMDATA).</summary>
Public Class Data_Grid_Data_Entry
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

    ''' <summary>The data tables (TABLE_NAME, TABLENO) the user owns.</summary>
    Public Function GetTblNAme(ByVal UserID As Integer) As DataTable
        Dim rqst As New DataRequest(_Provider)
        With rqst
            .RequestCommand = "SEL_TBLNAME_FOR_USER"
            .RequestCommandType = CommandType.StoredProcedure
            .AddParameter("USER_ID", UserID, DataRequest.datatype.typeInteger)
        End With
        Return _Helper.ExecuteDataTable(rqst)
    End Function

End Class
