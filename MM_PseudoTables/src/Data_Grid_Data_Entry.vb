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

    Private Function Request(ByVal Procedure As String, ByVal TableNo As Integer, Optional ByVal ColumnName As String = Nothing) As DataRequest
        Dim rqst As New DataRequest(_Provider)
        rqst.RequestCommand = Procedure
        rqst.RequestCommandType = CommandType.StoredProcedure
        rqst.AddParameter("TABLENO", TableNo, DataRequest.datatype.typeInteger)
        If ColumnName IsNot Nothing Then rqst.AddParameter("COLUMN_NAME", ColumnName, DataRequest.datatype.dtString)
        Return rqst
    End Function

    ''' <summary>EDIT_TYPE of the table: 0 read only, 1 owner only, 2 own node's rows, 3 anyone.</summary>
    Public Function EDIT_TYPE_MMTABLEDEF(ByVal TableNo As Integer) As Integer
        Return _Helper.ExecuteAndReadInteger(Request("SEL_EDITTYPE_MMTABLEDEF", TableNo), "EDIT_TYPE")
    End Function

    ''' <summary>The owner of the table's node.</summary>
    Public Function OWNEDBY_MMNODES(ByVal TableNo As Integer) As Integer
        Return _Helper.ExecuteAndReadInteger(Request("SEL_OWNEDBY_FOR_TABLE", TableNo), "OWNED_BY")
    End Function

    Public Function NODENO_MMTABLEDEF(ByVal TableNo As Integer) As Integer
        Return _Helper.ExecuteAndReadInteger(Request("SEL_NODENO_MMTABLEDEF", TableNo), "NODE_NO")
    End Function

    ''' <summary>1 when the table is active, else 0.</summary>
    Public Function ACTIVE_MMTABLEDEF(ByVal TableNo As Integer) As Integer
        Return _Helper.ExecuteAndReadInteger(Request("SEL_ACTIVE_MMTABLEDEF", TableNo), "ACTIVE")
    End Function

    Public Function TP_MMTABLEDEF(ByVal TableNo As Integer) As String
        Return _Helper.ExecuteAndReadString(Request("SEL_TIMEPERIOD_MMTABLEDEF", TableNo), "TIME_PERIOD")
    End Function

    ''' <summary>The table's columns: COLUMN_LABEL, COLUMN_MAXLEN, COLUMN_NAME, VALID_COLUMN, VALID_DISPLAY, VALID_TABLE.</summary>
    Public Function SelColumnsMMColumndef(ByVal TableNo As Integer) As DataTable
        Return _Helper.ExecuteDataTable(Request("SEL_COLUMNS_MMCOLUMNDEF", TableNo))
    End Function

    Public Function VALIDATIONLIST_MMCOLUMNDEF(ByVal TableNo As Integer, ByVal ColumnName As String) As String
        Return _Helper.ExecuteAndReadString(Request("SEL_COLUMN_MMCOLUMNDEF", TableNo, ColumnName), "VALID_LIST")
    End Function

    Public Function FORMAT_MMCOLUMNDEF(ByVal TableNo As Integer, ByVal ColumnName As String) As String
        Return _Helper.ExecuteAndReadString(Request("SEL_COLUMN_MMCOLUMNDEF", TableNo, ColumnName), "VALID_FORMAT")
    End Function

    Public Function MANDATORY_MMCOLUMNDEF(ByVal TableNo As Integer, ByVal ColumnName As String) As String
        Return _Helper.ExecuteAndReadString(Request("SEL_COLUMN_MMCOLUMNDEF", TableNo, ColumnName), "COLUMN_MANDATORY")
    End Function

    ''' <summary>0 when the column is calculated (has a COLUMN_CALC), else 1.</summary>
    Public Function COLUMN_CALC_MMCOLUMNDEF(ByVal TableNo As Integer, ByVal ColumnName As String) As Integer
        Return _Helper.ExecuteAndReadInteger(Request("SEL_COLUMN_MMCOLUMNDEF", TableNo, ColumnName), "NOT_CALC")
    End Function

    ''' <summary>0 when the column is linked to another table's column (LINK_COLUMN), else 1.</summary>
    Public Function LINK_COLUMN_MMCOLUMNDEF(ByVal TableNo As Integer, ByVal ColumnName As String) As Integer
        Return _Helper.ExecuteAndReadInteger(Request("SEL_COLUMN_MMCOLUMNDEF", TableNo, ColumnName), "NOT_LINKED")
    End Function

    ''' <summary>1 when the column belongs to a meta group, else 0.</summary>
    Public Function EXIST_METANAME_MMCOLUMNDEF(ByVal TableNo As Integer, ByVal ColumnName As String) As Integer
        Return _Helper.ExecuteAndReadInteger(Request("SEL_COLUMN_MMCOLUMNDEF", TableNo, ColumnName), "IN_META")
    End Function

    ''' <summary>The number of parent nodes of the table's node.</summary>
    Public Function TOPNODE_MMNODESTRUCTURE(ByVal TableNo As Integer) As Integer
        Return _Helper.ExecuteAndReadInteger(Request("SEL_PARENTCOUNT_FOR_TABLE", TableNo), "PARENTS")
    End Function

    ''' <summary>The number of the table's columns in a meta group.</summary>
    Public Function META_INTABLE(ByVal TableNo As Integer) As Integer
        Return _Helper.ExecuteAndReadInteger(Request("SEL_METACOUNT_MMCOLUMNDEF", TableNo), "META_COUNT")
    End Function

    Public Function SET_RECALC_MMTABLEDEF(ByVal TableNo As Integer) As Integer
        Return _Helper.ExecuteNonQuery(Request("UPD_RECALC_MMTABLEDEF", TableNo))
    End Function

    ''' <summary>The MMDATA column ColumnName of the table, or "" when the table has no such column.</summary>
    Public Function COL_MMDATA(ByVal TableNo As Integer, ByVal ColumnName As String) As String
        Return _Helper.ExecuteAndReadString(Request("SEL_COLUMN_MMCOLUMNDEF", TableNo, ColumnName), "COLUMN_NAME")
    End Function

    ''' <summary>
    ''' The rows of the table: the columns of ColumnList, then TAB_ID, TAB_TIMEPERIOD and NODE_NO.
    ''' TimePeriod "" and NodeNo 0 select every period and node; WhereClause adds conditions ("AND ...").
    ''' </summary>
    Public Function SelMMData(ByVal TableNo As Integer, ByVal ColumnList As String, ByVal TimePeriod As String, ByVal NodeNo As Integer, ByVal IncludeComplete As Integer, ByVal WhereClause As String) As DataTable
        Dim rqst As DataRequest = Request("SEL_MMDATA", TableNo)
        rqst.AddParameter("COLUMN_LIST", ColumnList, DataRequest.datatype.dtString)
        rqst.AddParameter("TIMEPERIOD", TimePeriod, DataRequest.datatype.dtString)
        rqst.AddParameter("NODE_NO", NodeNo, DataRequest.datatype.typeInteger)
        rqst.AddParameter("INCLUDE_COMPLETE", IncludeComplete, DataRequest.datatype.typeInteger)
        rqst.AddParameter("WHERE_CLAUSE", WhereClause, DataRequest.datatype.dtString)
        Return _Helper.ExecuteDataTable(rqst)
    End Function

    ''' <summary>The columns IND of lookup table VTableNo's rows of period TP (all rows when its period TPTab is I).</summary>
    Public Function LOOKUP_LIST(ByVal TP As String, ByVal TPCode As String, ByVal TPTab As String, ByVal VTableNo As Integer, ByVal IND As String) As DataTable
        Return SelMMData(VTableNo, IND, If(TPTab = "I", "", TP), 0, 0, "")
    End Function

    ''' <summary>Runs the INSERT or UPDATE statement the data entry page builds.</summary>
    Public Function UPDATE_MMDATA(ByVal Sql As String) As Integer
        Dim rqst As New DataRequest(_Provider)
        rqst.RequestCommand = Sql
        rqst.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteNonQuery(rqst)
    End Function

    Public Function DeleteMMData(ByVal TableNo As Integer, ByVal ID As String, ByVal TimePeriod As String) As Integer
        Dim rqst As DataRequest = Request("DEL_MMDATA", TableNo)
        rqst.AddParameter("ID", ID, DataRequest.datatype.dtString)
        rqst.AddParameter("TIMEPERIOD", TimePeriod, DataRequest.datatype.dtString)
        Return _Helper.ExecuteNonQuery(rqst)
    End Function

End Class
