''' <summary>
''' Row calculation of a data table: a column whose COLUMN_CALC holds an expression over the row's
''' other columns (e.g. VALUE1+VALUE2) is worked out again when a value of the row changes.
''' </summary>
Public Class RowCalculation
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

    ''' <summary>The calculated columns of the table: COLUMN_NAME, Column_Calc.</summary>
    Public Function GetColumnCalc(ByVal TableNo As Integer) As DataTable
        Dim rqst As New DataRequest(_Provider)
        rqst.RequestCommand = "SEL_COLUMN_CALC_MMCOLUMNDEF"
        rqst.RequestCommandType = CommandType.StoredProcedure
        rqst.AddParameter("TABLENO", TableNo, DataRequest.datatype.typeInteger)
        Return _Helper.ExecuteDataTable(rqst)
    End Function

    ''' <summary>
    ''' Stores ColValue (without the literal text of its mask Format) in column ColName of the row
    ''' (ID, TimePeriod), then works out each calculated column of the row.
    ''' </summary>
    Public Sub Start_RowCalculation(ByVal TableNo As Integer, ByVal ID As String, ByVal TimePeriod As String, ByVal ColName As String, ByVal ColValue As String, ByVal Format As String)
        If Format.Contains("""") Then ColValue = ColValue.Replace(Format.Split(""""c)(1), "")
        Run("UPD_CELL_MMDATA", TableNo, ID, TimePeriod, ColName, ColValue)
        For Each row As DataRow In GetColumnCalc(TableNo).Rows
            Run("UPD_CALC_MMDATA", TableNo, ID, TimePeriod, row("COLUMN_NAME").ToString, row("Column_Calc").ToString)
        Next
    End Sub

    Private Sub Run(ByVal Procedure As String, ByVal TableNo As Integer, ByVal ID As String, ByVal TimePeriod As String, ByVal ColName As String, ByVal Value As String)
        Dim rqst As New DataRequest(_Provider)
        rqst.RequestCommand = Procedure
        rqst.RequestCommandType = CommandType.StoredProcedure
        rqst.AddParameter("TABLENO", TableNo, DataRequest.datatype.typeInteger)
        rqst.AddParameter("ID", ID, DataRequest.datatype.dtString)
        rqst.AddParameter("TIMEPERIOD", TimePeriod, DataRequest.datatype.dtString)
        rqst.AddParameter("COLUMN_NAME", ColName, DataRequest.datatype.dtString)
        rqst.AddParameter("COLUMN_VALUE", Value, DataRequest.datatype.dtString)
        _Helper.ExecuteNonQuery(rqst)
    End Sub

End Class
