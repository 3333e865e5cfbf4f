Imports MM_DataRequest
Public Class CommonFunctions
    Implements IDisposable

#Region " IDisposable Support "
    ''' <summary>
    ''' The provider name picks the data helper: "Oracle" and "SqlServer" set both fields and give
    ''' the helper the connection string. Any other name leaves _Helper and _Provider as Nothing, so
    ''' every query method below has no helper to call.
    ''' </summary>
    Public Sub New(ByVal provider As String, ByVal connection As String)
        Select Case provider

            Case "Oracle"
                _Provider = "Oracle"
                _Helper = New ElreRex.OracleDataHelper
                _Helper.ConnectionString = connection

            Case "SqlServer"
                _Provider = "SqlServer"
                _Helper = New MM_Sql_DBConnection.SQLDataHelper
                _Helper.ConnectionString = connection

        End Select
    End Sub
    ''' <summary>
    ''' Declared as Object, so calls such as ExecuteDataTable, ExecuteNonQuery and
    ''' ExecuteAndReadInteger are resolved by name at run time. Both helper classes must expose
    ''' every method used in this class, and a missing one fails only when that call runs.
    ''' </summary>
    Private _Helper As Object

    ''' <summary>
    ''' This is the provider name handed to every DataRequest built here; it stays Nothing after an
    ''' unknown provider.
    ''' </summary>
    Private _Provider As String

    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Cleanup runs at most once, and its only effect is to drop the helper reference.
        If Not Me.disposedValue Then
            If disposing Then
                _Helper = Nothing
            End If
        End If
        ' The flag is set even when disposing is False, so a later call with True does nothing.
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region

    ''' <summary>
    ''' Returns True when SEL_MMWATCHES_CHECK_WATCH returns at least one row for this user, watch
    ''' type and item. A Nothing table reaches End Function without a Return, which yields the
    ''' Boolean default False.
    ''' </summary>
    Public Function CheckDocHasWatch(ByVal USER_ID As Integer, ByVal WATCH_TYPE As String, ByVal ITEM_NO As Integer) As Boolean
        Dim CheckWatchDocs As New DataTable

        Dim CheckWatch As New DataRequest(_Provider)
        CheckWatch.RequestCommand = "SEL_MMWATCHES_CHECK_WATCH"
        CheckWatch.RequestCommandType = CommandType.StoredProcedure
        CheckWatch.AddParameter("USER_ID", USER_ID, DataRequest.datatype.Integer)
        CheckWatch.AddParameter("WATCH_TYPE", WATCH_TYPE, DataRequest.datatype.varchar2)
        CheckWatch.AddParameter("ITEM_NO", ITEM_NO, DataRequest.datatype.Integer)
        ' This marks the request as non-transactional. Methods that never set it rely on whatever
        ' default DataRequest has.
        CheckWatch.RequestTransactional = False
        CheckWatchDocs = _Helper.ExecuteDataTable(CheckWatch)

            If Not CheckWatchDocs Is Nothing Then
                If CheckWatchDocs.Rows.Count > 0 Then
                    Return True
                Else
                    Return False
                End If
            End If
    End Function

#Region "Node Functions " ' do not remove this tag for MM_Common_Functions merging
    ''' <summary>
    ''' TYPE defaults to Nothing but is still added, so the procedure always receives both
    ''' parameters; how a Nothing value is sent is up to the helper. Unlike the watch methods, this
    ''' one never sets RequestTransactional.
    ''' </summary>
    Public Function SELECT_SIBLING_NODES(ByVal CREATED_BY As Integer, Optional ByVal TYPE As String = Nothing) As DataTable
        Dim dtData As DataTable
        Dim dr As DataRequest = New DataRequest(_Provider)
        dr.RequestCommand = "SEL_SIBLING_NODES"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("CREATED_BY", CREATED_BY, DataRequest.datatype.Integer)
        dr.AddParameter("TYPE", TYPE, DataRequest.datatype.nvarchar)
        dtData = _Helper.ExecuteDataTable(dr)
        Return dtData
    End Function
    ''' <summary>
    ''' Returns the helper's ExecuteNonQuery result unchanged.
    ''' </summary>
    Public Function DELETE_MMWATCHES(ByVal USER_ID As Integer, ByVal WATCH_TYPE As String, ByVal ITEM_NO As Integer) As Integer
        Dim result As Integer = 0
        Dim dr As DataRequest = New DataRequest(_Provider)
        dr.RequestCommand = "DEL_MMWATCHES"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("USER_ID", USER_ID, DataRequest.datatype.Integer)
        dr.AddParameter("WATCH_TYPE", WATCH_TYPE, DataRequest.datatype.varchar2)
        dr.AddParameter("ITEM_NO", ITEM_NO, DataRequest.datatype.Integer)

        dr.RequestTransactional = False
        result = _Helper.ExecuteNonQuery(dr)
        Return result
    End Function
    ''' <summary>
    ''' Runs the same procedure with the same parameters as CheckDocHasWatch, but returns the open
    ''' reader instead of a yes/no answer. The caller owns the reader and must close it.
    ''' </summary>
    Public Function GetWatchDetailForItemNo(ByVal USER_ID As Integer, ByVal WATCH_TYPE As String, ByVal ITEM_NO As Integer) As IDataReader

        Dim CheckWatch As New DataRequest(_Provider)
        CheckWatch.RequestCommand = "SEL_MMWATCHES_CHECK_WATCH"
        CheckWatch.RequestCommandType = CommandType.StoredProcedure
        CheckWatch.AddParameter("USER_ID", USER_ID, DataRequest.datatype.Integer)
        CheckWatch.AddParameter("WATCH_TYPE", WATCH_TYPE, DataRequest.datatype.varchar2)
        CheckWatch.AddParameter("ITEM_NO", ITEM_NO, DataRequest.datatype.Integer)
        CheckWatch.RequestTransactional = False
        Dim returnReader As IDataReader
        returnReader = _Helper.ExecuteReader(CheckWatch)
        Return returnReader
    End Function

    ''' <summary>
    ''' Type picks the procedure, parameter name and result column: "D" reads DOC_DESC by DOC_NO,
    ''' "N" reads NODE_DESC by NODE_NUM, "T" reads TABLE_NAME by TABLENO. Any other Type returns ""
    ''' without touching the database. Example: Type "N" with REF_NO 42 returns row 0's NODE_DESC
    ''' for node 42.
    ''' </summary>
    Public Function SELECT_WATCH_DESCRIPTION(ByVal REF_NO As Integer, ByVal Type As String) As String
        Dim description As String = ""
        Dim ds As DataTable = New DataTable
        Dim dr As DataRequest = New DataRequest(_Provider)
        Select Case Type
            Case "D"
                dr.RequestCommand = "SEL_DOC_DESC"
                dr.AddParameter("DOC_NO", REF_NO, DataRequest.datatype.Integer)
                dr.RequestCommandType = CommandType.StoredProcedure
                dr.RequestTransactional = False
                ds = _Helper.ExecuteDataTable(dr)
                If Not ds Is Nothing Then
                    If ds.Rows.Count > 0 Then
                        ' ToString turns a DBNull description into "", so a null column, an empty
                        ' table and a Nothing result all come back as "".
                        description = ds.Rows(0).Item("DOC_DESC").ToString
                    End If
                End If
            Case "N"
                dr.RequestCommand = "SEL_NODE_DESC"
                dr.AddParameter("NODE_NUM", REF_NO, DataRequest.datatype.Integer)
                dr.RequestCommandType = CommandType.StoredProcedure
                dr.RequestTransactional = False
                ds = _Helper.ExecuteDataTable(dr)
                If Not ds Is Nothing Then
                    If ds.Rows.Count > 0 Then
                        description = ds.Rows(0).Item("NODE_DESC").ToString
                    End If
                End If
            Case "T"
                dr.RequestCommand = "SEL_TABLENAME_FOR_TABLENO"
                dr.AddParameter("TABLENO", REF_NO, DataRequest.datatype.Integer)
                dr.RequestCommandType = CommandType.StoredProcedure
                dr.RequestTransactional = False
                ds = _Helper.ExecuteDataTable(dr)
                If Not ds Is Nothing Then
                    If ds.Rows.Count > 0 Then
                        description = ds.Rows(0).Item("TABLE_NAME").ToString
                    End If
                End If
        End Select
        Return description
    End Function
    ''' <summary>
    ''' Takes the same six values as INSERT_MMWATCHES. SEND_TYPE is bound as Char here and as
    ''' varchar2 in the insert.
    ''' </summary>
    Public Function UPDATE_MMWATCHES(ByVal USER_ID As Integer, ByVal WATCH_TYPE As String, ByVal ITEM_NO As Integer, ByVal STATUS_TO_SEND As String, ByVal SEND_TYPE As String, ByVal EXTERNAL_EMAIL As String) As Integer
        Dim result As Integer = 0
        Dim dr As DataRequest = New DataRequest(_Provider)
        dr.RequestCommand = "UPD_MMWATCHES"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("USER_ID", USER_ID, DataRequest.datatype.Integer)
        dr.AddParameter("WATCH_TYPE", WATCH_TYPE, DataRequest.datatype.varchar2)
        dr.AddParameter("ITEM_NO", ITEM_NO, DataRequest.datatype.Integer)
        dr.AddParameter("STATUS_TO_SEND", STATUS_TO_SEND, DataRequest.datatype.Char)
        dr.AddParameter("SEND_TYPE", SEND_TYPE, DataRequest.datatype.Char)
        dr.AddParameter("EXTERNAL_EMAIL", EXTERNAL_EMAIL, DataRequest.datatype.Char)
        dr.RequestTransactional = False
        result = _Helper.ExecuteNonQuery(dr)
        Return result
    End Function
    ''' <summary>
    ''' Returns the helper's count for INS_MMWATCHES. This method does not call CheckDocHasWatch
    ''' before inserting.
    ''' </summary>
    Public Function INSERT_MMWATCHES(ByVal USER_ID As Integer, ByVal WATCH_TYPE As String, ByVal ITEM_NO As Integer, ByVal STATUS_TO_SEND As String, ByVal SEND_TYPE As String, ByVal EXTERNAL_EMAIL As String) As Integer
        Dim result As Integer = 0
        Dim dr As DataRequest = New DataRequest(_Provider)

        dr.RequestCommand = "INS_MMWATCHES"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("USER_ID", USER_ID, DataRequest.datatype.Integer)
        dr.AddParameter("WATCH_TYPE", WATCH_TYPE, DataRequest.datatype.varchar2)
        dr.AddParameter("ITEM_NO", ITEM_NO, DataRequest.datatype.Integer)
        dr.AddParameter("STATUS_TO_SEND", STATUS_TO_SEND, DataRequest.datatype.Char)
        dr.AddParameter("SEND_TYPE", SEND_TYPE, DataRequest.datatype.varchar2)
        dr.AddParameter("EXTERNAL_EMAIL", EXTERNAL_EMAIL, DataRequest.datatype.Char)

            dr.RequestTransactional = False
            result = _Helper.ExecuteNonQuery(dr)
        Return result
    End Function
    ''' <summary>
    ''' Returns whatever table the helper produces, Nothing included. This wrapper and the node
    ''' lookups after it do no row or null checks of their own.
    ''' </summary>
    Public Function SELECT_MMNODES_BASENODELIST(ByVal USER_ID As Integer) As DataTable
        Dim dt As DataTable
        Dim dr As DataRequest = New DataRequest(_Provider)
        dr.RequestCommand = "SEL_MMNODES_BASENODELIST"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("USER_ID", USER_ID, DataRequest.datatype.Integer)
        dt = _Helper.ExecuteDataTable(dr)
        Return dt
    End Function

    ''' <summary>
    ''' NODE_NUM arrives as a String but is bound with the Integer data type. When omitted it is
    ''' Nothing, and converting it is left to the helper and the database.
    ''' </summary>
    Public Function SELECT_ALL_NODES_INFO_USER(ByVal USER_ID As Integer, Optional ByVal NODE_NUM As String = Nothing) As DataTable
        Dim dt As DataTable
        Dim dr As DataRequest = New DataRequest(_Provider)
        dr.RequestCommand = "SEL_ALL_NODES_INFO_USER"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("USER_ID", USER_ID, DataRequest.datatype.Integer)
        dr.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.Integer)
        dt = _Helper.ExecuteDataTable(dr)
        Return dt
    End Function

    ''' <summary>
    ''' Takes the same two parameters as SELECT_ALL_NODES_INFO_USER, but calls SEL_ALL_NODES_FOR_NP.
    ''' </summary>
    Public Function SEL_ALL_NODES_FOR_NP(ByVal USER_ID As Integer, Optional ByVal NODE_NUM As String = Nothing) As DataTable
        Dim dt As DataTable
        Dim dr As DataRequest = New DataRequest(_Provider)
        dr.RequestCommand = "SEL_ALL_NODES_FOR_NP"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("USER_ID", USER_ID, DataRequest.datatype.Integer)
        dr.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.Integer)
        dt = _Helper.ExecuteDataTable(dr)
        Return dt
    End Function

    ''' <summary>
    ''' Keyed by node alone, with no user parameter. The procedure name matches the method name
    ''' exactly.
    ''' </summary>
    Public Function SELECT_SIB_NODES_INFO_USER(ByVal NODE_NUM As Integer) As DataTable
        Dim dt As DataTable
        Dim dr As DataRequest = New DataRequest(_Provider)
        dr.RequestCommand = "SELECT_SIB_NODES_INFO_USER"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.Integer)
        dt = _Helper.ExecuteDataTable(dr)
        Return dt
    End Function
    ''' <summary>
    ''' OWNEDBY is bound under the name OWNED_BY. TYPE behaves as in SELECT_SIBLING_NODES,
    ''' defaulting to Nothing.
    ''' </summary>
    Public Function SELECT_CHILDNODES_OF_BASE(ByVal OWNEDBY As Integer, Optional ByVal TYPE As String = Nothing) As DataTable
        Dim dt As DataTable
        Dim dr As DataRequest = New DataRequest(_Provider)
        dr.RequestCommand = "SEL_CHILDS_OF_BASE"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("OWNED_BY", OWNEDBY, DataRequest.datatype.Integer)
        dr.AddParameter("TYPE", TYPE, DataRequest.datatype.nvarchar)
            dt = _Helper.ExecuteDataTable(dr)
        Return dt

    End Function
    ''' <summary>
    ''' Like the parent and child INFO_USER lookups below, this one sends both the user and the node
    ''' to its procedure.
    ''' </summary>
    Public Function SELECT_SIBLING_NODES_INFO_USER(ByVal USER_ID As Integer, ByVal NODE_NUM As Integer) As DataTable
        Dim dt As DataTable
        Dim dr As DataRequest = New DataRequest(_Provider)
        dr.RequestCommand = "SEL_SIBLING_NODES_INFO_USER"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("USER_ID", USER_ID, DataRequest.datatype.Integer)
        dr.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.Integer)
        dt = _Helper.ExecuteDataTable(dr)
        Return dt
    End Function
    Public Function SELECT_PARENT_NODES_INFO_USER(ByVal USER_ID As Integer, ByVal NODE_NUM As Integer) As DataTable
        Dim dt As DataTable
        Dim dr As DataRequest = New DataRequest(_Provider)
        dr.RequestCommand = "SEL_PARENT_NODES_INFO_USER"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("USER_ID", USER_ID, DataRequest.datatype.Integer)
        dr.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.Integer)
        dt = _Helper.ExecuteDataTable(dr)
        Return dt
    End Function
    ''' <summary>
    ''' Parent lookup by node alone. SERVICE_GET_PARENT_NODE_OWNER runs this same procedure and
    ''' reads OWNED_BY from its first row.
    ''' </summary>
    Public Function SEL_PARENT_NODE_NP(ByVal NODE_NUM As Integer) As DataTable
        Dim dt As DataTable
        Dim dr As DataRequest = New DataRequest(_Provider)
        dr.RequestCommand = "SEL_PARENT_NODE_NP"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.Integer)
        dt = _Helper.ExecuteDataTable(dr)
        Return dt
    End Function
    ''' <summary>
    ''' Sibling, base-sibling and child lookups by node follow; each differs only in the procedure
    ''' it calls.
    ''' </summary>
    Public Function SEL_SIBLING_NODE_NP(ByVal NODE_NUM As Integer) As DataTable
        Dim dt As DataTable
        Dim dr As DataRequest = New DataRequest(_Provider)
        dr.RequestCommand = "SEL_SIBLING_NODE_NP"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.Integer)
            dt = _Helper.ExecuteDataTable(dr)
        Return dt

    End Function
    Public Function SEL_SIBLING_ON_BASE_NP(ByVal NODE_NUM As Integer) As DataTable
            Dim dt As DataTable
            Dim dr As DataRequest = New DataRequest(_Provider)
            dr.RequestCommand = "SEL_SIBLING_ON_BASE_NP"
            dr.RequestCommandType = CommandType.StoredProcedure
            dr.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.Integer)
            dt = _Helper.ExecuteDataTable(dr)
            Return dt
    End Function
    Public Function SEL_CHILD_NODE_NP(ByVal NODE_NUM As Integer) As DataTable
            Dim dt As DataTable
            Dim dr As DataRequest = New DataRequest(_Provider)
            dr.RequestCommand = "SEL_CHILD_NODE_NP"
            dr.RequestCommandType = CommandType.StoredProcedure
            dr.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.Integer)
            dt = _Helper.ExecuteDataTable(dr)
            Return dt
    End Function
    ''' <summary>
    ''' Child counterpart of SELECT_PARENT_NODES_INFO_USER, with the same user and node parameters.
    ''' </summary>
    Public Function SELECT_CHILD_NODES_INFO_USER(ByVal USER_ID As Integer, ByVal NODE_NUM As Integer) As DataTable
        Dim dt As DataTable
        Dim dr As DataRequest = New DataRequest(_Provider)
        dr.RequestCommand = "SEL_CHILD_NODES_INFO_USER"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("USER_ID", USER_ID, DataRequest.datatype.Integer)
        dr.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.Integer)
        dt = _Helper.ExecuteDataTable(dr)
        Return dt
    End Function

    ''' <summary>
    ''' Compare SELECT_MMNODES_INFO_FOR_NODE below, which takes the same single NODE_NUM parameter
    ''' but calls a different procedure.
    ''' </summary>
    Public Function SELECT_NODES_INFO(ByVal NODE_NUM As Integer) As DataTable
        Dim dt As DataTable
        Dim dr As DataRequest = New DataRequest(_Provider)
        dr.RequestCommand = "SEL_NODES_INFO"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.Integer)
            dt = _Helper.ExecuteDataTable(dr)
            Return dt
    End Function

    ''' <summary>
    ''' USER_ID is a String here but is bound as Integer, so it must hold text the database can
    ''' convert to a number.
    ''' </summary>
    Public Function SELECT_MMNODES_BASE(ByVal USER_ID As String) As DataTable
        Dim dt As DataTable
        Dim dr As DataRequest = New DataRequest(_Provider)
        dr.RequestCommand = "SEL_MMNODES_BASE"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("USER_ID", USER_ID, DataRequest.datatype.Integer)
        dt = _Helper.ExecuteDataTable(dr)
        Return dt
    End Function

    ''' <summary>
    ''' NODE_TYPE is bound as Integer here, while SELECT_MMNODESTRUCTURE_TYPE_CHILDNODES binds its
    ''' NODE_TYPE as Char.
    ''' </summary>
    Public Function SELECT_MMNODES_TYPE_BASE(ByVal USER_ID As Integer, ByVal NODE_TYPE As String) As DataTable
        Dim dt As DataTable
        Dim dr As DataRequest = New DataRequest(_Provider)
        dr.RequestCommand = "SEL_MMNODES_TYPE_BASE"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("USER_ID", USER_ID, DataRequest.datatype.Integer)
        dr.AddParameter("NODE_TYPE", NODE_TYPE, DataRequest.datatype.Integer)
            dt = _Helper.ExecuteDataTable(dr)
            Return dt
    End Function

    ''' <summary>
    ''' User_ID is a String bound with the Integer data type, as in the two structure lookups that
    ''' follow.
    ''' </summary>
    Public Function SELECT_MMNODESTRUCTURE_CHILDNODES(ByVal NODE_NUM As Integer, ByVal User_ID As String, Optional ByVal IsNodeIAccess As Boolean = False) As DataTable
        Dim dt As DataTable
        Dim dr As DataRequest = New DataRequest(_Provider)
        dr.RequestCommand = "SEL_MMNODESTRUC_CHILDNODES"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.Integer)
        dr.AddParameter("USER_ID", User_ID, DataRequest.datatype.Integer)
            dt = _Helper.ExecuteDataTable(dr)
            Return dt
    End Function

    ''' <summary>
    ''' Differs from SELECT_MMNODESTRUCTURE_CHILDNODES only in its procedure,
    ''' SEL_ACTV_CHLDNODE_FOR_NODE.
    ''' </summary>
    Public Function SELECT_MMNODESTRUCTURE_ACTIVE_CHILDNODES(ByVal NODE_NUM As Integer, ByVal User_ID As String) As DataTable
        Dim dt As DataTable
        Dim dr As DataRequest = New DataRequest(_Provider)
        dr.RequestCommand = "SEL_ACTV_CHLDNODE_FOR_NODE"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.Integer)
        dr.AddParameter("USER_ID", User_ID, DataRequest.datatype.Integer)
        dt = _Helper.ExecuteDataTable(dr)
        Return dt
    End Function

    Public Function SELECT_MMNODESTRUCTURE_PARENTNODES(ByVal NODE_NUM As Integer, ByVal User_ID As String) As DataTable
        Dim dt As DataTable
        Dim dr As DataRequest = New DataRequest(_Provider)
        dr.RequestCommand = "SEL_MMNODESTRUC_PARENTNODES"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.Integer)
        dr.AddParameter("USER_ID", User_ID, DataRequest.datatype.Integer)
            dt = _Helper.ExecuteDataTable(dr)
            Return dt
    End Function

    ''' <summary>
    ''' NODE_TYPE is bound as Char, so the type code reaches the procedure as text.
    ''' </summary>
    Public Function SELECT_MMNODESTRUCTURE_TYPE_CHILDNODES(ByVal NODE_NUM As Integer, ByVal NODE_TYPE As String) As DataTable
        Dim dt As DataTable
        Dim dr As DataRequest = New DataRequest(_Provider)
        dr.RequestCommand = "SEL_MMNODESTRUC_T_CHILDNODES"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.Integer)
        dr.AddParameter("NODE_TYPE", NODE_TYPE, DataRequest.datatype.Char)
            dt = _Helper.ExecuteDataTable(dr)
            Return dt
    End Function

    Public Function SELECT_MMNODES_INFO_FOR_NODE(ByVal NODE_NUM As Integer) As DataTable
        Dim dt As DataTable
        Dim dr As DataRequest = New DataRequest(_Provider)
        dr.RequestCommand = "SEL_MMNODES_INFO_FOR_NODE"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.Integer)
        dt = _Helper.ExecuteDataTable(dr)
        Return dt
    End Function

    ''' <summary>
    ''' Same single NODE_NUM parameter as SELECT_MMNODES_INFO_FOR_NODE; only the procedure differs.
    ''' </summary>
    Public Function SELECT_MMNODES_INFO_WITH_GRANTS(ByVal NODE_NUM As Integer) As DataTable
        Dim dt As DataTable
        Dim dr As DataRequest = New DataRequest(_Provider)
        dr.RequestCommand = "SEL_NODESWITHGRANT_INFO"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.Integer)
            dt = _Helper.ExecuteDataTable(dr)
            Return dt

    End Function
    ''' <summary>
    ''' Same parameters as SELECT_CHILDNODES_OF_BASE, including OWNEDBY bound as OWNED_BY, but calls
    ''' SEL_ZEROTH_DEPTH_NODES.
    ''' </summary>
    Public Function SELECT_BASE_NODES_OF_ZEROTH_DEPTH(ByVal OWNEDBY As Integer, Optional ByVal TYPE As String = Nothing) As DataTable
        Dim dt As DataTable
        Dim dr As DataRequest = New DataRequest(_Provider)
        dr.RequestCommand = "SEL_ZEROTH_DEPTH_NODES"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("OWNED_BY", OWNEDBY, DataRequest.datatype.Integer)
        dr.AddParameter("TYPE", TYPE, DataRequest.datatype.nvarchar)
            dt = _Helper.ExecuteDataTable(dr)
        Return dt
    End Function
    ''' <summary>
    ''' Returns "" when the document has no row or the helper returns Nothing. Returns Nothing when
    ''' the first row's Synopsis is DBNull, and the synopsis text otherwise.
    ''' </summary>
    Public Function GetDocumentSynopsis(ByVal DOC_NO As Integer) As String
        Dim DS As New DataTable
        Dim DR As DataRequest
        Dim result As String = ""
        DR = New DataRequest(_Provider)
        DR.RequestCommand = "SEL_MMDOCUMENT_FOR_DOC"
        DR.RequestCommandType = CommandType.StoredProcedure
        DR.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.Integer)
            DS = _Helper.ExecuteDataTable(DR)
            If Not DS Is Nothing Then
                If DS.Rows.Count > 0 Then
                    ' IIf evaluates both branches before choosing, so ToString also runs on a
                    ' DBNull value. That does no harm because DBNull.ToString gives "", and the
                    ' Object result is converted back to String.
                    result = IIf(IsDBNull(DS.Rows(0).Item("Synopsis")), Nothing, DS.Rows(0).Item("Synopsis").ToString())
                End If
            End If
        Return result
    End Function

#End Region

#Region "Grant Level Functions" ' do not remove this tag for MM_Common_Functions merging
    ''' <summary>
    ''' Returns the helper's DataSet as is; the Nothing check does not change the result. Parameters
    ''' are added as GRANT_TYPE, Created_by, GRANT_REF rather than in argument order, and the grant
    ''' checks below use the same names and order.
    ''' </summary>
    Public Function GRANT_GetAllGrants(ByVal GRANT_REF As String, ByVal GRANT_TYPE As String, ByVal Createdby As String) As DataSet
        Dim ds As DataSet = New DataSet
        Dim dr As DataRequest = New DataRequest(_Provider)
        dr.RequestCommand = "SEL_ALL_MMGRANT_FOR_USER"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("GRANT_TYPE", GRANT_TYPE, DataRequest.datatype.varchar2)
        dr.AddParameter("Created_by", Createdby, DataRequest.datatype.Char)
        dr.AddParameter("GRANT_REF", GRANT_REF, DataRequest.datatype.Char)
        dr.RequestTransactional = False
        ds = _Helper.ExecuteDataSet(dr)
        If Not ds Is Nothing Then
            Return ds
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' The level is read from the ReturnValue column through ExecuteAndReadString, so it comes back
    ''' as text.
    ''' </summary>
    Public Function GET_GRANTLAVEL_FOR_NODE(ByVal NodeNo As Integer, ByVal USER_NO As Integer) As String
        Dim dr As DataRequest = New DataRequest(_Provider)
        dr.RequestCommand = "SEL_GRANTLAVEL"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("nodevalue", NodeNo, DataRequest.datatype.Integer)
        dr.AddParameter("USER_NO", USER_NO, DataRequest.datatype.Integer)
        Return _Helper.ExecuteAndReadString(dr, "ReturnValue")
    End Function
    ''' <summary>
    ''' Reads the NODE_NUM column, while GET_NODENO_FOR_TABLE reads NODE_NO. Each name has to match
    ''' what its procedure returns.
    ''' </summary>
    Public Function GET_NODENO_FOR_DOC(ByVal DocNo As Integer) As Integer
        Dim dr As DataRequest = New DataRequest(_Provider)
        dr.RequestCommand = "SEL_NODENUM_DOC"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("DOCNO", DocNo, DataRequest.datatype.Integer)
        Return _Helper.ExecuteAndReadInteger(dr, "NODE_NUM")
    End Function
    Public Function GET_NODENO_FOR_TABLE(ByVal TabNo As Integer) As Integer
        Dim dr As DataRequest = New DataRequest(_Provider)
        dr.RequestCommand = "SEL_NODENUM_TABLE"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("TABLENO", TabNo, DataRequest.datatype.Integer)
        Return _Helper.ExecuteAndReadInteger(dr, "NODE_NO")
    End Function
    ''' <summary>
    ''' Builds plain SQL instead of calling a procedure. Only GRANT_TYPE "N" and "D" set a command;
    ''' any other value leaves RequestCommand as a new DataRequest holds it.
    ''' </summary>
    Public Function GET_GRANT_FOR_NODE(ByVal USER_NO As Integer, ByVal GRANT_TYPE As String, ByVal GRANT_REF As Integer) As String
        Dim dr As DataRequest = New DataRequest(_Provider)
        If GRANT_TYPE = "N" Then
            ' Both ids are Integers, so only digits and a sign reach the text. Example: USER_NO 7,
            ' GRANT_REF 12 and "N" give "... WHERE USER_NO= '7' AND GRANT_REF=12 and
            ' GRANT_TYPE='N'".
            dr.RequestCommand = "SELECT GRANT_LEVEL FROM MMGRANTS WHERE USER_NO= '" & USER_NO & "' AND GRANT_REF=" & GRANT_REF & " and GRANT_TYPE='N'"
        ElseIf GRANT_TYPE = "D" Then
            dr.RequestCommand = "SELECT GRANT_LEVEL FROM MMGRANTS WHERE USER_NO= '" & USER_NO & "' AND GRANT_REF=" & GRANT_REF & " and GRANT_TYPE='D'"
        Else
            If GRANT_TYPE = "N" Then

            End If
        End If
        dr.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteAndReadString(dr, "GRANT_LEVEL")
    End Function
    ''' <summary>
    ''' Trims the code and doubles each single quote before wrapping it in quotes, so ab'c becomes
    ''' 'ab''c'. A Nothing usercode throws at Trim.
    ''' </summary>
    Public Function GRANT_GET_USERID(ByVal usercode As String) As Integer
        Dim dr As DataRequest = New DataRequest(_Provider)
        dr.RequestCommand = "SELECT USER_ID FROM MMUSER WHERE USER_CODE= '" & Replace(usercode.Trim, "'", "''") & "'"
        dr.RequestCommandType = CommandType.Text
        Return _Helper.ExecuteAndReadInteger(dr, "USER_ID")
    End Function
    ''' <summary>
    ''' A Nothing table and an empty one both become Nothing, so callers need only one check.
    ''' GRANT_TYPE is bound as varchar here, where the other grant methods use varchar2.
    ''' </summary>
    Public Function SEL_GRANTED_RESOURCE_FOR_USER(ByVal UserID As String, ByVal GrantType As String) As DataTable

        Dim dr As DataRequest = New DataRequest(_Provider)
        dr.RequestCommand = "SEL_GRANTED_RESOURCE_FOR_USER"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("USER_NO", UserID, DataRequest.datatype.Char)
        dr.AddParameter("GRANT_TYPE", GrantType, DataRequest.datatype.varchar)
        dr.RequestTransactional = False
        Dim ds As DataTable
        ds = _Helper.ExecuteDataTable(dr)
        If Not ds Is Nothing Then
            If ds.Rows.Count > 0 Then
                Return ds
            Else
                Return Nothing
            End If
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns True on any row. A Nothing table skips both Returns, which yields the Boolean
    ''' default False.
    ''' </summary>
    Public Function GRANT_HasGrantedResource(ByVal GRANT_REF As String, ByVal GRANT_TYPE As String, ByVal CREATED_BY As String) As Boolean
        Dim ds As DataTable = New DataTable
        Dim dr As DataRequest = New DataRequest(_Provider)
        dr.RequestCommand = "SEL_MMGRANT_FOR_USER"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("GRANT_TYPE", GRANT_TYPE, DataRequest.datatype.varchar2)
        dr.AddParameter("Created_by", CREATED_BY, DataRequest.datatype.Char)
        dr.AddParameter("GRANT_REF", GRANT_REF, DataRequest.datatype.Char)
        dr.RequestTransactional = False
        ds = _Helper.ExecuteDataTable(dr)
        If Not ds Is Nothing Then
            If ds.Rows.Count > 0 Then
                Return True
            Else
                Return False
            End If
        End If
    End Function
    ''' <summary>
    ''' Returns True only when rows come back. An empty table falls through the empty Else to End
    ''' Function, giving the same False as the explicit Nothing branch.
    ''' </summary>
    Public Function GRANTS_DISPLAY_LOCK_CONDITION1(ByVal GRANT_REF As String, ByVal GRANT_TYPE As String, ByVal CREATED_BY As String) As Boolean
        Dim ds As DataTable = New DataTable
        Dim dr As DataRequest = New DataRequest(_Provider)
        dr.RequestCommand = "SEL_MMGRANT_CONDITION1"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("GRANT_TYPE", GRANT_TYPE, DataRequest.datatype.varchar2)
        dr.AddParameter("Created_by", CREATED_BY, DataRequest.datatype.Char)
        dr.AddParameter("GRANT_REF", GRANT_REF, DataRequest.datatype.Char)
        dr.RequestTransactional = False
        ds = _Helper.ExecuteDataTable(dr)
        If Not ds Is Nothing Then
            If ds.Rows.Count > 0 Then
                Return True
            Else
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Reads an integer from a column named "Return Value", with the space. Only exactly 1 maps to
    ''' True; 0, 2 or any other value gives False.
    ''' </summary>
    Public Function GRANTS_DISPLAY_LOCK_CONDITION(ByVal GRANT_REF As String, ByVal GRANT_TYPE As String, ByVal CREATED_BY As String) As Boolean
        Dim dr As DataRequest = New DataRequest(_Provider)
        Dim st As Integer
        dr.RequestCommand = "SEL_MMGRANT_CONDITION"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("GRANT_TYPE", GRANT_TYPE, DataRequest.datatype.varchar2)
        dr.AddParameter("Created_by", CREATED_BY, DataRequest.datatype.Char)
        dr.AddParameter("GRANT_REF", GRANT_REF, DataRequest.datatype.Char)
        st = _Helper.ExecuteAndReadInteger(dr, "Return Value")
        If st = 1 Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function SEL_ALLMMDATA() As DataTable
        Dim dr1 As DataRequest = New DataRequest(_Provider)
        ' WHERE 1=2 matches no row, so the table carries MMDATA's column layout with zero rows.
        dr1.RequestCommand = "SELECT * FROM MMDATA WHERE 1=2"
        dr1.RequestCommandType = CommandType.Text
        Dim dtdata As DataTable
        dtdata = _Helper.ExecuteDataTable(dr1)
        Return dtdata

    End Function
    ''' <summary>
    ''' Same shape as GRANTS_DISPLAY_LOCK_CONDITION1: rows give True, and an empty or Nothing table
    ''' gives False.
    ''' </summary>
    Public Function GRANTS_DISPLAY_LOCK_CONDITION2(ByVal GRANT_REF As String, ByVal GRANT_TYPE As String, ByVal CREATED_BY As String) As Boolean
        Dim ds As DataTable = New DataTable
        Dim dr As DataRequest = New DataRequest(_Provider)
        dr.RequestCommand = "SEL_MMGRANT_CONDITION2"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("GRANT_TYPE", GRANT_TYPE, DataRequest.datatype.varchar2)
        dr.AddParameter("Created_by", CREATED_BY, DataRequest.datatype.Char)
        dr.AddParameter("GRANT_REF", GRANT_REF, DataRequest.datatype.Char)
        dr.RequestTransactional = False
        ds = _Helper.ExecuteDataTable(dr)
        If Not ds Is Nothing Then
            If ds.Rows.Count > 0 Then
                Return True
            Else
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Same row test as the two CONDITION checks, here against SEL_MMGRANT_REDLOCK.
    ''' </summary>
    Public Function GRANTS_DISPLAY_REDLOCK(ByVal GRANT_REF As String, ByVal GRANT_TYPE As String, ByVal CREATED_BY As String) As Boolean
        Dim ds As DataTable = New DataTable
        Dim dr As DataRequest = New DataRequest(_Provider)
        dr.RequestCommand = "SEL_MMGRANT_REDLOCK"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("GRANT_TYPE", GRANT_TYPE, DataRequest.datatype.varchar2)
        dr.AddParameter("Created_by", CREATED_BY, DataRequest.datatype.Char)
        dr.AddParameter("GRANT_REF", GRANT_REF, DataRequest.datatype.Char)
        dr.RequestTransactional = False
        ds = _Helper.ExecuteDataTable(dr)
        If Not ds Is Nothing Then
            If ds.Rows.Count > 0 Then
                Return True
            Else
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Nothing runs here. A delete and then an insert for the same user, type and reference are
    ''' appended to the caller's list, in that order, so the new grant takes the place of any
    ''' existing one when the list runs through ExecuteTransactionsForMMGrants.
    ''' </summary>
    Public Sub GRANT_UPDATE_MMGRANT(ByRef TransactionList As ArrayList, ByVal USER_NO As String, ByVal GRANT_TYPE As String, ByVal GRANT_REF As String, ByVal GRANT_LEVEL As String, ByVal GRANT_DOWN As String, ByVal G_USER As String)
        Dim dr As DataRequest = New DataRequest(_Provider)
        dr.RequestCommand = "DEL_MMGRANTS"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("USER_NO", USER_NO, DataRequest.datatype.Char)
        dr.AddParameter("GRANT_TYPE", GRANT_TYPE, DataRequest.datatype.varchar2)
        dr.AddParameter("GRANT_REF", GRANT_REF, DataRequest.datatype.Char)
        TransactionList.Add(dr)

        Dim dr1 As DataRequest = New DataRequest(_Provider)
        dr1.RequestCommand = "INS_MMGRANTS"
        dr1.RequestCommandType = CommandType.StoredProcedure
        dr1.AddParameter("USER_NO", USER_NO, DataRequest.datatype.Char)
        dr1.AddParameter("GRANT_TYPE", GRANT_TYPE, DataRequest.datatype.varchar2)
        dr1.AddParameter("GRANT_REF", GRANT_REF, DataRequest.datatype.Char)
        dr1.AddParameter("GRANT_LEVEL", GRANT_LEVEL, DataRequest.datatype.varchar2)
        dr1.AddParameter("GRANT_DOWN", GRANT_DOWN, DataRequest.datatype.varchar2)
        dr1.AddParameter("G_USER", G_USER, DataRequest.datatype.Char)

        ' Only the insert, the last request of each pair, carries RequestCommit and
        ' RequestTransactional. What the helper does with these flags is decided in
        ' ExecuteNonQueryTransactional.
        dr1.RequestCommit = True
        dr1.RequestTransactional = True
        TransactionList.Add(dr1)
    End Sub
    ''' <summary>
    ''' The delete and the insert run as two separate helper calls, not through a request list.
    ''' </summary>
    Public Function GRANT_DELETE_INSERT_MMGRANT(ByVal USER_NO As String, ByVal GRANT_TYPE As String, ByVal GRANT_REF As String, ByVal GRANT_LEVEL As String, ByVal GRANT_DOWN As String, ByVal G_USER As String) As Integer
        Dim dataaffected As Integer = 0
        Dim dr As DataRequest = New DataRequest(_Provider)
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.RequestCommand = "DEL_MMGRANTS"
        dr.AddParameter("USER_NO", USER_NO, DataRequest.datatype.Char)
        dr.AddParameter("GRANT_TYPE", GRANT_TYPE, DataRequest.datatype.varchar2)
        dr.AddParameter("GRANT_REF", GRANT_REF, DataRequest.datatype.Char)
        dataaffected = _Helper.ExecuteNonQuery(dr)

        dr = New DataRequest(_Provider)
        dr.RequestCommand = "INS_MMGRANTS"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("USER_NO", USER_NO, DataRequest.datatype.Char)
        dr.AddParameter("GRANT_TYPE", GRANT_TYPE, DataRequest.datatype.varchar2)
        dr.AddParameter("GRANT_REF", GRANT_REF, DataRequest.datatype.Char)
        dr.AddParameter("GRANT_LEVEL", GRANT_LEVEL, DataRequest.datatype.varchar2)
        dr.AddParameter("GRANT_DOWN", GRANT_DOWN, DataRequest.datatype.varchar2)
        dr.AddParameter("G_USER", G_USER, DataRequest.datatype.Char)

        ' This overwrites the delete's count, so the method returns the insert's count alone:
        ' removing 1 row and inserting 1 returns 1.
        dataaffected = _Helper.ExecuteNonQuery(dr)

        Return dataaffected
    End Function
    ''' <summary>
    ''' Runs the same DEL_MMGRANTS request that the delete-insert methods start with, as a single
    ''' call.
    ''' </summary>
    Public Function GRANT_DELETE_MMGRANT(ByVal USER_NO As String, ByVal GRANT_TYPE As String, ByVal GRANT_REF As String) As Integer
        Dim dataaffected As Integer = 0
        Dim dr As DataRequest = New DataRequest(_Provider)
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.RequestCommand = "DEL_MMGRANTS"
        dr.AddParameter("USER_NO", USER_NO, DataRequest.datatype.Char)
        dr.AddParameter("GRANT_TYPE", GRANT_TYPE, DataRequest.datatype.varchar2)
        dr.AddParameter("GRANT_REF", GRANT_REF, DataRequest.datatype.Char)
            dataaffected = _Helper.ExecuteNonQuery(dr)
            Return dataaffected
    End Function

    ''' <summary>
    ''' Runs only the INS_MMGRANTS half, so any existing grant for the same key is left in place.
    ''' </summary>
    Public Function GRANT_INSERT_MMGRANT(ByVal USER_NO As String, ByVal GRANT_TYPE As String, ByVal GRANT_REF As String, ByVal GRANT_LEVEL As String, ByVal GRANT_DOWN As String, ByVal G_USER As String) As Integer
        Dim dataaffected As Integer = 0
        Dim dr As DataRequest = New DataRequest(_Provider)
        dr.RequestCommand = "INS_MMGRANTS"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("USER_NO", USER_NO, DataRequest.datatype.Char)
        dr.AddParameter("GRANT_TYPE", GRANT_TYPE, DataRequest.datatype.varchar2)
        dr.AddParameter("GRANT_REF", GRANT_REF, DataRequest.datatype.Char)
        dr.AddParameter("GRANT_LEVEL", GRANT_LEVEL, DataRequest.datatype.varchar2)
        dr.AddParameter("GRANT_DOWN", GRANT_DOWN, DataRequest.datatype.varchar2)
        dr.AddParameter("G_USER", G_USER, DataRequest.datatype.Char)

            dataaffected = _Helper.ExecuteNonQuery(dr)
            Return dataaffected

    End Function

    ''' <summary>
    ''' Passes the whole list, built by one or more GRANT_UPDATE_MMGRANT calls, to the helper in
    ''' list order and returns its result.
    ''' </summary>
    Public Function ExecuteTransactionsForMMGrants(ByRef TransactionList As ArrayList) As Integer
        Return _Helper.ExecuteNonQueryTransactional(TransactionList)
    End Function
#End Region


#Region "Add Child Functions for Adv Search Properties"

    ''' <summary>
    ''' Turns text into a plain integer literal for SQL: it trims, parses as Long with only a
    ''' leading sign allowed under the invariant culture, and prints the number back. Example: "
    ''' -007 " becomes "-7". Letters, decimals, group separators or Nothing throw, and values
    ''' outside Long's range throw OverflowException.
    ''' </summary>
    Private Shared Function ToIntegerLiteral(ByVal value As String) As String
        Return Long.Parse(value.Trim(), System.Globalization.NumberStyles.AllowLeadingSign, System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Normalizes a comma list one element at a time, so "3, 5,7" becomes "3,5,7". An empty
    ''' element, as in "3,,5" or after a trailing comma, throws, so a partial list is never
    ''' returned.
    ''' </summary>
    Private Shared Function ToIntegerList(ByVal values As String) As String
        Dim parts() As String = values.Split(","c)
        For i As Integer = 0 To parts.Length - 1
            parts(i) = ToIntegerLiteral(parts(i))
        Next
        Return String.Join(",", parts)
    End Function

    ''' <summary>
    ''' Returns MMNODES rows owned by OwnedBy that appear as NODE_TO for any listed parent, leaving
    ''' out ExcludeNode.
    ''' </summary>
    Public Function Get_Childs_For_Properties(ByVal ParentNodeArray As String, ByVal ExcludeNode As Integer, ByVal OwnedBy As Integer) As DataTable
        Dim dr As DataRequest = New DataRequest(_Provider)
        ' Example: ParentNodeArray "4,9", ExcludeNode 5 and OwnedBy 2 give OWNED_BY=2 and a
        ' subquery reading NODE_FROM IN (4,9) AND NODE_TO NOT IN (5). The two Integers concatenate
        ' as digits.
        dr.RequestCommand = "SELECT NODE_NUM,NODE_DESC,NODE_TYPE,CREATE_DATE,CREATE_BY,OWNED_BY FROM MMNODES WHERE OWNED_BY=" & OwnedBy & " AND NODE_NUM IN (SELECT NODE_TO FROM  MMNODESTRUCTURE WHERE NODE_FROM IN (" & ToIntegerList(ParentNodeArray) & ") AND NODE_TO NOT IN (" & ExcludeNode & ")); "
        dr.RequestCommandType = CommandType.Text
            Return _Helper.ExecuteDataTable(dr)

    End Function

    ''' <summary>
    ''' Adds a second exclusion for SiblingNodeArray, normalized the same way. Both lists must hold
    ''' at least one number, or ToIntegerList throws.
    ''' </summary>
    Public Function Get_Childs_For_Properties(ByVal ParentNodeArray As String, ByVal SiblingNodeArray As String, ByVal ExcludeNode As Integer, ByVal OwnedBy As Integer) As DataTable
        Dim dr As DataRequest = New DataRequest(_Provider)
        dr.RequestCommand = "SELECT NODE_NUM,NODE_DESC,NODE_TYPE,CREATE_DATE,CREATE_BY,OWNED_BY FROM MMNODES WHERE OWNED_BY=" & OwnedBy & " AND NODE_NUM IN (SELECT NODE_TO FROM  MMNODESTRUCTURE WHERE NODE_FROM IN (" & ToIntegerList(ParentNodeArray) & ") AND NODE_TO NOT IN (" & ExcludeNode & ") AND NODE_TO NOT IN (" & ToIntegerList(SiblingNodeArray) & ")); "
        dr.RequestCommandType = CommandType.Text
            Return _Helper.ExecuteDataTable(dr)
    End Function
    ''' <summary>
    ''' Drops the owner filter and both exclusions, returning every child of the listed parents
    ''' whoever owns it.
    ''' </summary>
    Public Function Get_Childs_For_Properties(ByVal ParentNodeArray As String) As DataTable
        Dim dr As DataRequest = New DataRequest(_Provider)
        dr.RequestCommand = "SELECT NODE_NUM,NODE_DESC,NODE_TYPE,CREATE_DATE,CREATE_BY,OWNED_BY FROM MMNODES WHERE NODE_NUM IN (SELECT NODE_TO FROM  MMNODESTRUCTURE WHERE NODE_FROM IN (" & ToIntegerList(ParentNodeArray) & ")); "
        dr.RequestCommandType = CommandType.Text
            Return _Helper.ExecuteDataTable(dr)
    End Function
#End Region


#Region " METHODS TO IMPLEMENT FAVORITES AND ALERTS"

    ''' <summary>
    ''' Both ids arrive as text and pass through CInt before binding. Non-numeric text throws
    ''' InvalidCastException before any database call, and fractions round to even, so "2.5" becomes
    ''' 2.
    ''' </summary>
    Public Function INSERT_DELETE_MMFAVORITES(ByVal UserID As String, ByVal NODE_NUM As String) As Integer
        Dim dr As DataRequest = New DataRequest(_Provider)
        dr.RequestCommand = "INS_DELETE_MMFAVORITES"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("USER_ID", CInt(UserID), DataRequest.datatype.Integer)
        dr.AddParameter("NODE_NUM", CInt(NODE_NUM), DataRequest.datatype.Integer)

        Dim row As Integer
        row = _Helper.ExecuteNonQuery(dr)
        Return row
    End Function

    ''' <summary>
    ''' Counts the user's documents in the node. count(*) is aliased "count" so
    ''' ExecuteAndReadInteger can read it by that name.
    ''' </summary>
    Public Function GetNumOfDoc(ByVal nodenum As Integer, ByVal userid As Integer) As Integer
        Dim dr As DataRequest = New DataRequest(_Provider)
        Dim count As Integer
        dr.RequestCommand = "select count(*) as count from mmdocument where node_num=" & nodenum & " and created_by=" & userid
        dr.RequestCommandType = CommandType.Text
            count = _Helper.ExecuteAndReadInteger(dr, "count")
        Return count
    End Function

    ''' <summary>
    ''' Counts the nodes on the NODE_FROM side of 'C' links whose NODE_TO is nodenum, then checks
    ''' they exist in MMNODES.
    ''' </summary>
    Public Function GetNumOfCNode(ByVal nodenum As Integer, ByVal userid As Integer) As Integer
        Dim dr As DataRequest = New DataRequest(_Provider)
        Dim count As Integer
        dr.RequestCommand = "select count(*) as count from MMNODES where node_num IN (SELECT NODE_FROM FROM MMNODESTRUCTURE WHERE NODE_TO =  " & nodenum & " AND LINK_TYPE='C')"
        dr.RequestCommandType = CommandType.Text
            count = _Helper.ExecuteAndReadInteger(dr, "count")
        Return count
    End Function

    ''' <summary>
    ''' Same pattern over mmtabledef, which filters on node_no rather than node_num.
    ''' </summary>
    Public Function GetNumOfTab(ByVal nodenum As Integer, ByVal userid As Integer) As Integer
        Dim dr As DataRequest = New DataRequest(_Provider)
        Dim count As Integer
        dr.RequestCommand = "select count(*) as count from mmtabledef where node_no=" & nodenum & " and created_by=" & userid
        dr.RequestCommandType = CommandType.Text
            count = _Helper.ExecuteAndReadInteger(dr, "count")
        Return count
    End Function

    ''' <summary>
    ''' Counts every alert row for the user, of any type.
    ''' </summary>
    Public Function GetNumOfAlert(ByVal userid As Integer) As Integer
        Dim dr As DataRequest = New DataRequest(_Provider)
        Dim count As Integer
        dr.RequestCommand = "select count(*) as count from MMAlerts where user_id=" & userid
        dr.RequestCommandType = CommandType.Text
            count = _Helper.ExecuteAndReadInteger(dr, "count")
        Return count
    End Function

    ''' <summary>
    ''' Expects the bare extension without a dot, in any case: "JPEG" maps to "image/jpeg", while
    ''' ".jpg" or an unlisted extension returns "". No extension is listed twice, so at most one If
    ''' assigns a value. A Nothing FileExt throws at ToLower.
    ''' </summary>
    Public Function GetMIMEType(ByVal FileExt As String) As String
        Dim DocumentMimeType As String = ""
        FileExt = FileExt.ToLower

        If FileExt = "jpg" Or FileExt = "jpeg" Then DocumentMimeType = "image/jpeg"
        If FileExt = "bmp" Then DocumentMimeType = "image/bmp"
        If FileExt = "gif" Then DocumentMimeType = "image/gif"

        If FileExt = "mpp" Then DocumentMimeType = "application/vnd.ms-project"
        If FileExt = "doc" Or FileExt = "rtf" Then DocumentMimeType = "application/msword"
        If FileExt = "ppt" Or FileExt = "pps" Then DocumentMimeType = "application/vnd.ms-powerpoint"
        If FileExt = "mdb" Then DocumentMimeType = "application/x-msaccess"
        If FileExt = "xls" Then DocumentMimeType = "application/vnd.ms-excel"
        If FileExt = "xml" Then DocumentMimeType = "text/xml"

        If FileExt = "htm" Or FileExt = "html" Then DocumentMimeType = "text/html"

        If FileExt = "txt" Or FileExt = "csv" Then DocumentMimeType = "text/plain"

        Return DocumentMimeType
    End Function

#End Region

#Region "  Data Table Functions ' do not remove this tag for MM_Common_Functions merging"
    ''' <summary>
    ''' Granted-node lookup by user; GetAllGrantedTableForUser below is its table counterpart.
    ''' </summary>
    Public Function GetAllGrantedNodesForUser(ByVal USER_ID As Integer) As DataTable
        Dim dr As DataRequest = New DataRequest(_Provider)
        dr.RequestCommand = "SEL_GRANTEDNODES_USER"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("USER_ID", USER_ID, DataRequest.datatype.Integer)
        Return _Helper.ExecuteDataTable(dr)
    End Function
    Public Function GetAllGrantedTableForUser(ByVal USER_ID As Integer) As DataTable
        Dim dr As DataRequest = New DataRequest(_Provider)
        dr.RequestCommand = "SEL_GRANTEDTABLE_USER"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("USER_ID", USER_ID, DataRequest.datatype.Integer)
        Return _Helper.ExecuteDataTable(dr)
    End Function
    ''' <summary>
    ''' Node is bound under the name NODENUM, which differs from the NODE_NUM used elsewhere.
    ''' </summary>
    Public Function GetDocumentFiles(ByVal Node As Integer, ByVal DocType As Integer) As DataTable
        Dim dr As DataRequest = New DataRequest(_Provider)
        dr.RequestCommand = "SEL_PLAN_DOC_ON_NODES"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("NODENUM", Node, DataRequest.datatype.Integer)
        dr.AddParameter("DOC_TYPE", DocType, DataRequest.datatype.Integer)
        Return _Helper.ExecuteDataTable(dr)
    End Function
    ''' <summary>
    ''' Returns True when at least one row was deleted. A table number with no rows gives False
    ''' rather than an error.
    ''' </summary>
    Public Function DeleteRecordFromMMdata(ByVal tabno As Integer) As Boolean

        Dim dr As DataRequest = New DataRequest(_Provider)
        Dim strsql As String = "delete from mmdata where tableno=" & tabno

        dr.RequestCommand = strsql
        dr.RequestCommandType = CommandType.Text
        Dim rowsAffected As Integer
        rowsAffected = _Helper.ExecuteNonQuery(dr)

        If rowsAffected > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' strColName and StrValueList go in unchanged between ID and NODE_NO, so they must be comma
    ''' lists of equal length with values already quoted. Only TIME_PERIOD, ID and ASSIGN_USER_ID
    ''' get their quotes doubled here.
    ''' </summary>
    Public Function InsertInToMMdata(ByVal strColName As String, ByVal StrValueList As String, ByVal tabno As Integer, ByVal NODE_NUM As Integer, ByVal ID As String, ByVal TIME_PERIOD As String, ByVal VISIT_FREQ_DAYS As Integer, ByVal ASSIGN_USER_ID As String, ByVal NEXT_VISIT_DATE As DateTime) As Boolean
        Dim dr As DataRequest = New DataRequest(_Provider)
        ' Example: columns "A,B" and values "1,'x'" give
        ' MMDATA(TABLENO,TIMEPERIOD,ID,A,B,NODE_NO,...) VALUES(tabno,'tp','id',1,'x' ,node,...).
        ' NEXT_VISIT_DATE becomes text through VB's Date-to-String conversion, which follows the
        ' current culture.
        Dim strinsert As String = "INSERT INTO MMDATA(TABLENO,TIMEPERIOD,ID," & strColName & ",NODE_NO,VISIT_FREQ_DAYS,ASSIGNED_USER_ID,NEXT_VISIT_DATE) VALUES(" & tabno & ",'" & Replace(TIME_PERIOD, "'", "''") & "','" & Replace(ID, "'", "''") & "'," & StrValueList & " ," & NODE_NUM & "," & VISIT_FREQ_DAYS & ",'" & Replace(ASSIGN_USER_ID, "'", "''") & "','" & NEXT_VISIT_DATE & "')"

        dr.RequestCommand = strinsert
        dr.RequestCommandType = CommandType.Text
        Dim rowsAffected As Integer
        rowsAffected = _Helper.ExecuteNonQuery(dr)

        If rowsAffected > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' LINK_COLUMN &lt;&gt; '' together with IS NOT NULL keeps only rows whose link column holds
    ''' text.
    ''' </summary>
    Function GetDataLinkCol(ByVal TBLNO As Integer) As DataTable
        Dim dt As DataTable
        Dim dr As DataRequest = New DataRequest(_Provider)
        Dim strSQL As String = "select * from mmcolumndef where LINK_COLUMN <> '' AND LINK_COLUMN IS NOT NULL AND TABLENO=" & TBLNO

        dr.RequestCommand = strSQL
        dr.RequestCommandType = CommandType.Text
        dt = _Helper.ExecuteDataTable(dr)
        Return dt
    End Function
    ''' <summary>
    ''' The count is aliased tableno and read under that name. The method reduces it to 1 or 0, so 3
    ''' matching rows return 1.
    ''' </summary>
    Public Function CheckRecordIsExist(ByVal TBLNO As Integer, ByVal TIME_PERIOD As String, ByVal id As String) As Integer
        Dim dr As DataRequest = New DataRequest(_Provider)
        Dim count As Integer
        Dim strCount As String = "select count(tableno) as tableno from mmdata where tableno=" & TBLNO & " and timeperiod='" & Replace(TIME_PERIOD, "'", "''") & "' and id='" & Replace(id, "'", "''") & "'"
        dr.RequestCommand = strCount
        dr.RequestCommandType = CommandType.Text
        count = _Helper.ExecuteAndReadInteger(dr, "tableno")
        If count > 0 Then
            Return 1
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Flags the table for recalculation: clears service_done, sets recalc_needed to 'y' and stamps
    ''' the current time as culture-formatted text. Any exception from the helper is caught and
    ''' dropped, so the caller gets no sign of whether the update ran.
    ''' </summary>
    Public Sub UpdateTableMMDEF(ByVal tableno As Integer)
        Dim dr As DataRequest = New DataRequest(_Provider)
        Dim count As Integer
        Dim refreshTime As DateTime = Now
        Dim strsql As String = "update mmtabledef set service_done=null,recalc_needed='y',data_connect_last_refresh='" & refreshTime & "' where tableno=" & tableno
        dr.RequestCommand = strsql
        dr.RequestCommandType = CommandType.Text
        Try
            count = _Helper.ExecuteNonQuery(dr)
        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Splits both lists on every comma and pairs them by index, so no value may contain a comma.
    ''' StrValueList needs at least as many parts as strColName, or the loop throws before the Try.
    ''' </summary>
    Public Function UpdateRecordInMMdata(ByVal strColName As String, ByVal StrValueList As String, ByVal tabno As Integer, ByVal NODE_NUM As Integer, ByVal ID As String, ByVal TIME_PERIOD As String, ByVal VISIT_FREQ_DAYS As Integer, ByVal ASSIGN_USER_ID As String, ByVal NEXT_VISIT_DATE As DateTime) As Boolean
        Dim arrCol() = strColName.Split(",")
        Dim arrVal() = StrValueList.Split(",")
        Dim dr As DataRequest = New DataRequest(_Provider)
        Dim strupdate As String = ""
        Dim strSQL As String
        Dim i As Integer
        Dim count As Integer
        strSQL = "update mmdata set "
        For i = 0 To arrCol.Length - 1
            If strupdate = "" Then
                strupdate = arrCol(i) & " = " & arrVal(i)
            Else
                strupdate = strupdate & "," & arrCol(i) & " = " & arrVal(i)
            End If
        Next
        ' Example: columns "A,B" with values "1,'x'" give "update mmdata set A = 1,B = 'x' where
        ' ...". Table, period and id are bound as parameters rather than pasted in.
        strSQL = strSQL & strupdate & " where tableno=@TABLENO and  TIMEPERIOD=@TIMEPERIOD and id=@ID"
        dr.RequestCommand = strSQL
        dr.RequestCommandType = CommandType.Text
        dr.AddParameter("TABLENO", tabno, DataRequest.datatype.Integer)
        dr.AddParameter("TIMEPERIOD", TIME_PERIOD, DataRequest.datatype.varchar)
        dr.AddParameter("ID", ID, DataRequest.datatype.varchar)
        Try
            ' A zero row count and any exception raised while executing both return False.
            count = _Helper.ExecuteNonQuery(dr)
            If count > 0 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Returns the tables that have a DATA_CONNECT_PARAM, or Nothing if the query throws.
    ''' </summary>
    Public Function GetAllTabels() As DataTable
        Dim dtTab As DataTable
        Dim dr As DataRequest = New DataRequest(_Provider)
        Dim strsql As String = "Select * from MMTABLEDEF where  DATA_CONNECT_PARAM is not NULL"
        Try
            dr.RequestCommand = strsql
            dr.RequestCommandType = CommandType.Text
            dtTab = _Helper.ExecuteDataTable(dr)
            Return dtTab
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' An inactive or unknown user yields no rows rather than an error.
    ''' </summary>
    Public Function CheckUserStatus(ByVal USERID As Integer) As DataTable
        Dim dtTab As DataTable
        Dim dr As DataRequest = New DataRequest(_Provider)
        Dim strsql As String = "Select * from MMUSER where  USER_ACTIVE='Y' AND USER_ID=" & USERID
        dr.RequestCommand = strsql
        dr.RequestCommandType = CommandType.Text
        dtTab = _Helper.ExecuteDataTable(dr)
        Return dtTab
    End Function

    ''' <summary>
    ''' The tableno value is compared with ALERT_REF after its quotes are doubled. Any exception
    ''' from the delete is swallowed.
    ''' </summary>
    Public Sub DeleteFromMMalert(ByVal tableno As String)
        Dim dr As DataRequest = New DataRequest(_Provider)
        Dim strsql As String = "delete from MMALERTS WHERE ALERT_REF='" & Replace(tableno, "'", "''") & "'"
        Dim rowsAffected As Integer
        dr.RequestCommand = strsql
        dr.RequestCommandType = CommandType.Text
        Try
            rowsAffected = _Helper.ExecuteNonQuery(dr)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Inserts one alert of type 'E' for uid, with the current time as culture-formatted text.
    ''' Returns True when the helper reports at least one affected row.
    ''' </summary>
    Public Function InserDataInMMalert(ByVal uid As Integer, ByVal alertRef As String, ByVal alertDesc As String) As Boolean
        Dim dr As DataRequest = New DataRequest(_Provider)
        Dim nowTime As DateTime = Now
        Dim strinsert As String = "INSERT INTO MMalerts(USER_ID,ALERT_TYPE,ALERT_REF,ALERT_DESC,CREATE_DATE) values (" & uid & ",'E','" & Replace(alertRef, "'", "''") & "','" & Replace(alertDesc, "'", "''") & "','" & nowTime & "')"
        Dim rowsAffected As Integer
        dr.RequestCommand = strinsert
        dr.RequestCommandType = CommandType.Text
        rowsAffected = _Helper.ExecuteNonQuery(dr)
        If rowsAffected > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Works out the next reference number: max(refnumber) plus one, or 1 when the maximum is NULL
    ''' or 0. A maximum of 41 returns 42.
    ''' </summary>
    Public Function GetMaxRefNoFromMMalerts() As Integer
        Dim refNo As Object
        Dim dr As DataRequest = New DataRequest(_Provider)
        Dim strsql As String = "Select max(refnumber) from MMALERTS"

        dr.RequestCommand = strsql
        dr.RequestCommandType = CommandType.Text
        ' An aggregate without GROUP BY always returns exactly one row, so Rows(0) exists even
        ' when MMALERTS is empty.
        refNo = _Helper.ExecuteDataTable(dr).Rows(0)(0)

        ' OrElse stops the comparison with 0 from running on a DBNull value.
        If IsDBNull(refNo) OrElse refNo = 0 Then
            refNo = 1
        Else
            refNo += 1
        End If
        Return refNo
    End Function
    ''' <summary>
    ''' Returns the ALERT_DESC value the helper reads for the user, turning "" into Nothing. Any
    ''' exception also returns Nothing.
    ''' </summary>
    Function Get_MM_Alerts(ByVal USER_ID As Integer) As String
        Dim strAlert As String
        Dim dr As DataRequest = New DataRequest(_Provider)
        Dim strsql As String = "Select ALERT_DESC from MMALERTS where USER_ID = " & USER_ID

        Try
            dr.RequestCommand = strsql
            dr.RequestCommandType = CommandType.Text
            strAlert = _Helper.ExecuteAndReadString(dr, "ALERT_DESC")
            If strAlert <> "" Then
                Return strAlert
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Return Nothing
        End Try

    End Function


#End Region

#Region "Grant Functions " ' do not remove this tag for MM_Common_Functions merging
    ''' <summary>
    ''' Looks up the owner in two steps. The first row of SEL_PARENT_NODE_NP supplies OWNED_BY, and
    ''' zero rows give 0. A DBNull OWNED_BY cannot convert to Integer and throws.
    ''' </summary>
    Public Function SERVICE_GET_PARENT_NODE_OWNER(ByVal NODE_NUM As Integer) As Integer
        Dim dr As DataRequest
        Dim OWNED_BY As Integer
        Dim dt As DataTable

        dr = New DataRequest(_Provider)
        dr.RequestCommand = "SEL_PARENT_NODE_NP"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.Integer)
        dt = _Helper.ExecuteDataTable(dr)
        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                OWNED_BY = dt.Rows(0).Item("OWNED_BY")
            Else
                OWNED_BY = 0
            End If
        Else
            ' This runs only when the helper returned Nothing. It reads the node's own OWNED_BY
            ' from MMNODES, and if this table is Nothing too, the Integer default 0 is returned.
            dr = New DataRequest(_Provider)
            dr.RequestCommand = "SELECT OWNED_BY FROM MMNODES WHERE NODE_NUM = " & NODE_NUM
            dr.RequestCommandType = CommandType.Text
            dt = _Helper.ExecuteDataTable(dr)
            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then
                    OWNED_BY = dt.Rows(0).Item("OWNED_BY")
                Else
                    OWNED_BY = 0
                End If
            Else

            End If
        End If
        Return OWNED_BY
    End Function

    ''' <summary>
    ''' The initial True is always replaced: rows give True, and an empty or Nothing table gives
    ''' False.
    ''' </summary>
    Public Function SERVICE_RECORD_EXISTS_IN_MMALERT(ByVal USER_ID As Integer, ByVal ALERT_TYPE As String, ByVal ALERT_REF As Integer) As Boolean
        Dim result As Boolean = True
        Dim dr As DataRequest
        Dim ds As DataTable
        dr = New DataRequest(_Provider)
        dr.RequestCommand = "SVR_CHK_RECD_IN_MMALERTS"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("USER_ID", USER_ID, DataRequest.datatype.Integer)
        dr.AddParameter("ALERT_TYPE", ALERT_TYPE, DataRequest.datatype.Char)
        dr.AddParameter("ALERT_REF", ALERT_REF, DataRequest.datatype.Integer)
        ds = _Helper.ExecuteDataTable(dr)
        If Not ds Is Nothing Then
            If ds.Rows.Count > 0 Then
                result = True
            Else
                result = False
            End If
        Else
            result = False
        End If
        Return result
    End Function

#End Region

#Region "SMTP Server " ' do not remove this tag for MM_Common_Functions merging
    ''' <summary>
    ''' Deletes the type 'X' SMTP1 and SMTP2 alerts only after SELECT_MMALERT_FOR_SMTP finds one.
    ''' Returns the helper's count, or 0 when nothing matched. The check and the delete are two
    ''' separate commands.
    ''' </summary>
    Public Function UPDATE_MMALERT_FOR_REGISTRY_SAVE() As Integer
        'Return the number of affected records
        Dim result As Integer = 0
        Dim dr As New DataRequest(_Provider)

        If SELECT_MMALERT_FOR_SMTP() = True Then
            dr.RequestCommand = "DELETE  FROM MMALERTS WHERE ALERT_TYPE = 'X' AND ALERT_REF IN('SMTP1','SMTP2')"
            dr.RequestCommandType = CommandType.Text
                result = _Helper.ExecuteNonQuery(dr)
        End If

        Return result
    End Function

    ''' <summary>
    ''' Returns True as soon as any row matches, so an SMTP1 row alone is enough.
    ''' </summary>
    Private Function SELECT_MMALERT_FOR_SMTP() As Boolean
        'Returns True if SMTP1 and SMTP2 records exists in MMALERTS
        Dim ds As DataTable = Nothing
        Dim dr As New DataRequest(_Provider)
        dr.RequestCommand = "SELECT * FROM MMALERTS WHERE ALERT_TYPE = 'X' AND ALERT_REF IN('SMTP1','SMTP2')"
        dr.RequestCommandType = CommandType.Text
        ds = _Helper.ExecuteDataTable(dr)
        If Not ds Is Nothing Then
            If ds.Rows.Count > 0 Then
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns the helper's table for SMTP_SEL_ADMIN_USER unchanged.
    ''' </summary>
    Public Function SMTP_SELECT_ADMIN_USER() As DataTable
        Dim ds As DataTable = Nothing
        Dim dr As New DataRequest(_Provider)
        dr.RequestCommand = "SMTP_SEL_ADMIN_USER"
        dr.RequestCommandType = CommandType.StoredProcedure
        ds = _Helper.ExecuteDataTable(dr)
        Return ds
    End Function


    ''' <summary>
    ''' Returns False both for an empty result and for a Nothing table.
    ''' </summary>
    Public Function SMTP_ALERT_EXISTS_FOR_USER(ByVal USER_ID As Integer, ByVal ALERT_REF As String) As Boolean
        Dim result As Boolean = False
        Dim ds As DataTable = Nothing
        Dim dr As New DataRequest(_Provider)
        dr.RequestCommand = "SMTP_SEL_MMALERT_FOR_USER"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("USER_ID", USER_ID, DataRequest.datatype.Integer)
        dr.AddParameter("ALERT_REF", ALERT_REF, DataRequest.datatype.Char)
         ds = _Helper.ExecuteDataTable(dr)

        If Not ds Is Nothing Then
            If ds.Rows.Count > 0 Then
                result = True
            End If
        End If
        Return result
    End Function


    ''' <summary>
    ''' Returns the helper's count for SMTP_DEL_MMALERT_FOR_USER.
    ''' </summary>
    Public Function SMTP_DELETE_MMALERT_FOR_USER(ByVal USER_ID As Integer, ByVal ALERT_REF As String) As Integer
        Dim result As Integer = 0
        Dim dr As New DataRequest(_Provider)
        dr.RequestCommand = "SMTP_DEL_MMALERT_FOR_USER"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("USER_ID", USER_ID, DataRequest.datatype.Integer)
        dr.AddParameter("ALERT_REF", ALERT_REF, DataRequest.datatype.Char)
            result = _Helper.ExecuteNonQuery(dr)
            Return result
    End Function

    ''' <summary>
    ''' CREATE_DATE is sent as a bound date parameter, unlike the culture-formatted text used by
    ''' InserDataInMMalert.
    ''' </summary>
    Public Function SMTP_INSERT_MMALERT_FOR_USER(ByVal USER_ID As Integer, ByVal ALERT_TYPE As String,
                                                 ByVal ALERT_REF As String, ByVal ALERT_DESC As String,
                                                 ByVal CREATE_DATE As DateTime, ByVal VERSION As String) As Integer
        Dim result As Integer = 0
        Dim dr As New DataRequest(_Provider)
        dr.RequestCommand = "SMTP_INS_MMALERT_FOR_USER"
        dr.RequestCommandType = CommandType.StoredProcedure
        dr.AddParameter("USER_ID", USER_ID, DataRequest.datatype.Integer)
        dr.AddParameter("ALERT_TYPE", ALERT_TYPE, DataRequest.datatype.Char)
        dr.AddParameter("ALERT_REF", ALERT_REF, DataRequest.datatype.Char)
        dr.AddParameter("ALERT_DESC", ALERT_DESC, DataRequest.datatype.Char)
        dr.AddParameter("CREATE_DATE", CREATE_DATE, DataRequest.datatype.date)
        dr.AddParameter("VERSION", VERSION, DataRequest.datatype.Char)
            result = _Helper.ExecuteNonQuery(dr)
            Return result

    End Function

    ''' <summary>
    ''' Returns -1 when a matching alert exists and 0 otherwise, the integer values VB gives True
    ''' and False.
    ''' </summary>
    Public Function CHECK_ALERT_EXIST_FOR_ALERT_REF(ByVal USER_ID As Integer, Optional ByVal ALERT_REF As String = Nothing, Optional ByVal ALERT_TYPE As String = Nothing) As Integer
        Dim result As Boolean = False
        Dim dt As DataTable = Nothing
        Dim dr As DataRequest
        Dim strSQL As String = "SELECT * FROM MMALERTS WHERE ALERT_REF = '" & Replace(ALERT_REF, "'", "''") & "' AND USER_ID = " & USER_ID
        dr = New DataRequest(_Provider)
        ' ALERT_TYPE narrows the match only when it is supplied; its quotes are doubled like
        ' ALERT_REF's.
        If Not ALERT_TYPE Is Nothing Then
            strSQL = strSQL & " AND ALERT_TYPE = '" & Replace(ALERT_TYPE, "'", "''") & "'"
        End If

        dr.RequestCommand = strSQL
        dr.RequestCommandType = CommandType.Text
        dt = _Helper.ExecuteDataTable(dr)

        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                result = True
            End If
        End If

        If result = True Then
            Return -1
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Uses the same WHERE clause as CHECK_ALERT_EXIST_FOR_ALERT_REF, including the optional
    ''' ALERT_TYPE filter, and returns the helper's count.
    ''' </summary>
    Public Function DEL_ALERT_EXIST_FOR_ALERT_REF(ByVal USER_ID As Integer, Optional ByVal ALERT_REF As String = Nothing, Optional ByVal ALERT_TYPE As String = Nothing) As Integer
        Dim result As Integer
        Dim strSQL As String
        strSQL = "DELETE FROM MMALERTS WHERE ALERT_REF = '" & Replace(ALERT_REF, "'", "''") & "' AND USER_ID = " & USER_ID

        Dim dr As DataRequest = New DataRequest(_Provider)

        If Not ALERT_TYPE Is Nothing Then
            strSQL = strSQL & " AND ALERT_TYPE = '" & Replace(ALERT_TYPE, "'", "''") & "'"
        End If

        dr.RequestCommand = strSQL
        dr.RequestCommandType = CommandType.Text
            result = _Helper.ExecuteNonQuery(dr)
            Return result
    End Function

    Public Function INSERT_ALERT_FOR_ALERT_REF(ByVal ALERT_REF As String, ByVal ALERT_TYPE As String,
                      ByVal USER_ID As Integer, ByVal ALERT_DESC As String,
                      Optional ByVal VERSION As String = Nothing,
                      Optional ByVal CREATE_DATE As Date = Nothing) As Integer
        Dim dr As DataRequest = New DataRequest(_Provider)
        Dim strSQL As String
        Dim result As Integer

        strSQL = "INSERT INTO MMALERTS(USER_ID, ALERT_REF, ALERT_TYPE, ALERT_DESC, CREATE_DATE, VERSION)"
        ' The @ placeholders are filled from the six parameters added below under the same names.
        strSQL = strSQL & " VALUES(@USER_ID,@ALERT_REF,@ALERT_TYPE,@ALERT_DESC,@CREATE_DATE,@VERSION)"
        dr.AddParameter("USER_ID", USER_ID, DataRequest.datatype.Integer)
        dr.AddParameter("ALERT_REF", ALERT_REF, DataRequest.datatype.Char)
        dr.AddParameter("ALERT_TYPE", ALERT_TYPE, DataRequest.datatype.Char)
        dr.AddParameter("ALERT_DESC", ALERT_DESC, DataRequest.datatype.Char)
        ' CREATE_DATE is bound to Now, the moment of this call.
        dr.AddParameter("CREATE_DATE", Now, DataRequest.datatype.date)
        dr.AddParameter("VERSION", VERSION, DataRequest.datatype.Char)


        dr.RequestCommand = strSQL
        dr.RequestCommandType = CommandType.Text
            result = _Helper.ExecuteNonQuery(dr)
            Return result
    End Function

#End Region

#Region "Registry Save " ' do not remove this tag for MM_Common_Functions merging
    ''' <summary>
    ''' Splits on "/". For "MM/DD/YYYY", ignoring case and surrounding spaces, it swaps the first
    ''' two parts, so "a/b/c" becomes "b/a/c". "DD/MM/YYYY" keeps the order, any other format
    ''' returns "", and fewer than three parts throw IndexOutOfRangeException.
    ''' </summary>
    Public Function DateConversion(ByVal sDate As String, ByVal sDateFormat As String) As String
        Dim arrdate() As String
        Dim sReturnDate As String = ""
        arrdate = sDate.Split("/")
        If sDateFormat.ToUpper().Trim() = "MM/DD/YYYY" Then
            sReturnDate = arrdate(1) & "/" & arrdate(0) & "/" & arrdate(2)
        ElseIf sDateFormat.ToUpper().Trim() = "DD/MM/YYYY" Then
            sReturnDate = arrdate(0) & "/" & arrdate(1) & "/" & arrdate(2)
        End If
        Return sReturnDate
    End Function
#End Region

#Region "Help files function" ' do not remove this tag for MM_Common_Functions merging
    ''' <summary>
    ''' Maps a page path to its help file by suffix; the first matching branch wins, and an unlisted
    ''' page returns "". EndsWith here is case-sensitive, so "Home.aspx" does not match "home.aspx".
    ''' </summary>
    Public Function GET_HTML_FILE_FOR_HELP(ByVal sCurrentFile As String) As String
        Dim sHtmlPath As String = ""
        If sCurrentFile.EndsWith("UserList.aspx") Or sCurrentFile.EndsWith("AddNewUser.aspx") Then
            sHtmlPath = "User Maintenance.htm"
        ElseIf sCurrentFile.EndsWith("home.aspx") Then
            sHtmlPath = "The Main Metamation screen.htm"
        ElseIf sCurrentFile.EndsWith("ConfigSMTP.aspx") Then
            sHtmlPath = "SMTP connection Admin.htm"
        ElseIf sCurrentFile.EndsWith("ListDocumentClass.aspx") Or sCurrentFile.EndsWith("AddNewDocumentClass.aspx") Then
            sHtmlPath = "Document Class Maintenance.htm"
        ElseIf sCurrentFile.EndsWith("ListDocumentClassTemplate.aspx") Or sCurrentFile.EndsWith("AddNewDocumentClassTemplate.aspx") Then
            sHtmlPath = "Document Class Templates Maintenance.htm"
        ElseIf sCurrentFile.EndsWith("DocumentProperties.aspx") Then
            sHtmlPath = "Defining Documents.htm"
        ElseIf sCurrentFile.EndsWith("ListNodeType.aspx") Or sCurrentFile.EndsWith("AddNewNodeType.aspx") Then
            sHtmlPath = "Document Class Templates Maintenance.htm"
        ElseIf sCurrentFile.EndsWith("AddNewNode.aspx") Then
            sHtmlPath = "Metamation Nodal Definition.htm"
        ElseIf sCurrentFile.EndsWith("AddNewTableDefinition.aspx") Then
            sHtmlPath = "New data table definition.htm"
        ElseIf sCurrentFile.EndsWith("NodalDisplay.aspx") Then
            sHtmlPath = "Metamation Nodal Display Screen.htm"
        ElseIf sCurrentFile.EndsWith("AdvanceSearch.aspx") Then
            sHtmlPath = "Performing Advanced Searches.htm"
        End If
        Return sHtmlPath
    End Function
#End Region

#Region "BLOB Entry " ' do not remove this tag for MM_Common_Functions merging
    ''' <summary>
    ''' Doc_No passes through ToIntegerLiteral, so non-numeric text throws before any query. The
    ''' helper reads the blob column back as a string.
    ''' </summary>
    Public Function Get_BLOB_Entry(ByVal Doc_No As String) As String
        Dim DataReq As DataRequest
        Dim stringBLOB As String
        Dim strsql As String

        strsql = "select Doc_Blob  from mmdocblob where Doc_No= " & ToIntegerLiteral(Doc_No)
        DataReq = New DataRequest(_Provider)
        DataReq.RequestCommand = strsql
        DataReq.RequestCommandType = CommandType.Text

        stringBLOB = _Helper.ExecuteAndReadString(DataReq, "Doc_Blob")

        Return stringBLOB

    End Function
#End Region

#Region "CLOB Entry"
    ''' <summary>
    ''' Returns the helper's table for the document unchanged.
    ''' </summary>
    Public Function SERVICE_DOC_APPRPV_SEL_MMDOCREVIEW_FOR_DOC(ByVal Doc_No As Integer) As DataTable
        Dim dt As DataTable = Nothing
        Dim DataReq As New DataRequest(_Provider)
        DataReq.RequestCommand = "SVR_APRVDOC_SELDOCRVWFOR_DOC"
        DataReq.RequestCommandType = CommandType.StoredProcedure
        DataReq.AddParameter("DOC_NO", Doc_No, DataRequest.datatype.Integer)
            dt = _Helper.ExecuteDataTable(DataReq)

            Return dt
    End Function
#End Region

#Region "Check versionnumber" ' do not remove this tag for MM_Common_Functions merging

    ''' <summary>
    ''' Checks whether VERSION already exists in MMDOCHIST for DOC_NO. Returns True when rows exist
    ''' and also when the helper returns Nothing; False only when the first table is empty.
    ''' </summary>
    Public Function chkversionnumber(ByVal VERSION As String, ByVal DOC_NO As Integer) As Boolean
        Dim ds As DataSet

        Dim DataReq As DataRequest

        DataReq = New DataRequest(_Provider)

        DataReq.RequestCommand = "SELECT VERSION FROM MMDOCHIST WHERE VERSION ='" & Replace(VERSION, "'", "''") & "'and DOC_NO=" & DOC_NO


        DataReq.RequestCommandType = CommandType.Text
        ds = New DataSet

        ' The lowercase executeDataSet still binds to ExecuteDataSet, since VB resolves run-time
        ' calls without regard to case.
        ds = _Helper.executeDataSet(DataReq)
        If ds Is Nothing Then
            Return True
        Else
            ' Tables(0) throws if the returned DataSet has no tables.
            If ds.Tables(0).Rows.Count > 0 Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

#End Region

End Class
