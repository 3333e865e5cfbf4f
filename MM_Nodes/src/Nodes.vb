' Reads and writes nodes, the links between them, node types and node-status alerts through a data
' helper chosen by provider name in the constructor. Every method builds a DataRequest tagged with
' that provider name, sets either a stored procedure name or SQL text with typed parameters, and
' hands it to the late-bound helper to get a table, reader, integer or row count. The
' structure-editing methods combine these calls: they create nodes, record each one in a shared
' in-memory table that GetNewlyAddedNodes returns, and then send one batch of mirrored link rows.
' The status routine walks one level of linked nodes and replaces each owner's alert for that
' node.
Imports MM_ReadRegistrySetting
Imports MM_Mail
Imports MM_DataRequest
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Runtime.InteropServices

Public Class Nodes
    Implements IDisposable
    ''' <summary>
    ''' Declared as Object, so every call on it (ExecuteDataTable, ExecuteNonQuery, ExecuteReader,
    ''' ExecuteAndReadInteger, ExecuteNonQueryMultiInstance) is bound at run time. A misspelled
    ''' member or a wrong argument type therefore fails only when that method runs, not at compile
    ''' time.
    ''' </summary>
    Private _Helper As Object
    ''' <summary>
    ''' Holds the same string the constructor matched. It is passed into every DataRequest, so each
    ''' request carries the provider name alongside the helper that runs it.
    ''' </summary>
    Private _Provider As String
    Private disposedValue As Boolean = False        ' To detect redundant calls
    Private NodeListArray As New ArrayList()
    ''' <summary>
    ''' CreateTableStructure replaces this table with an empty one at the start of each
    ''' structure-creating method, and that method then adds one row per node it inserts. Before the
    ''' first such call the field is Nothing.
    ''' </summary>
    Private TempNewNode As DataTable
    Dim objRegistry As New ReadRegistrySetting
    Dim objMail As New Mail

    '*******************************************************
    'Description: Class Constructor for initializing the Connection String and provider 
    'Parameters : Provider,Connection String
    'Returns    : None
    '*******************************************************
    Public Sub New(ByVal provider As String, ByVal connection As String)
        ' The match is exact and case-sensitive, so only "Oracle" and "SqlServer" create a helper.
        ' Any other value leaves _Helper and _Provider as Nothing, and the first data method
        ' called afterwards throws when it reaches _Helper.
        Select Case provider
            Case "Oracle"
                _Provider = "Oracle"
                _Helper = New ElreRex.OracleDataHelper
                ' The connection string is stored on the helper, not in this class. All later
                ' requests run through this single helper instance.
                _Helper.ConnectionString = connection
            Case "SqlServer"
                _Provider = "SqlServer"
                _Helper = New MM_Sql_DBConnection.SQLDataHelper
                _Helper.ConnectionString = connection
        End Select
    End Sub

    '*******************************************************
    'Description: Dispose Method
    '*******************************************************
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The guard makes repeated Dispose calls harmless: the helper reference is released only
        ' on the first call, and only when disposing is True.
        If Not Me.disposedValue Then
            If disposing Then
                ' Only the reference is dropped. No close or dispose call is made on the helper
                ' here, so any cleanup the helper needs is left to the helper itself.
                _Helper = Nothing
            End If
        End If
        ' This is set even when disposing is False. After that, a later call with True no longer
        ' releases the helper.
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    '*******************************************************
    'Description: Public Dispose call
    '*******************************************************
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    '*******************************************************
    'Description: Insert node information and return node id
    '*******************************************************
    Public Function INSERT_MMNODES_GET_IDENTITY(ByVal NodeDesc As String, ByVal NodeType As String, ByVal Synposis As String, ByVal Status As String, ByVal CreateDate As DateTime, ByVal CreatedBy As Integer, ByVal Owner As Integer, ByVal Icon As Byte(), ByVal IconType As String) As Integer
        ' Creates one MMNODES row through INS_MMNODES_GET_IDENTITY and returns the integer the
        ' helper reads from the NODEID column of the result. Callers in this class treat -1 as a
        ' failed insert and any other value as the new node number.
        Dim retVal As Integer = 0
        Dim request As New DataRequest(_Provider)
        request.RequestCommand = "INS_MMNODES_GET_IDENTITY"
        request.RequestCommandType = CommandType.StoredProcedure
        request.AddParameter("NODE_DESC", NodeDesc, DataRequest.datatype.typeString)
        request.AddParameter("NODE_TYPE", NodeType, DataRequest.datatype.typeString)
        ' The status travels as a char parameter, while the creator and owner travel as integers.
        ' The child-creating loops and CREATENODEANDRELATION pass "A"; DeleteAddNewNodeStructure
        ' passes its caller's Status.
        request.AddParameter("NODE_STATUS", Status, DataRequest.datatype.typeChar)
        request.AddParameter("SYNOPSIS", Synposis, DataRequest.datatype.typeText)
        request.AddParameter("CREATE_DATE", CreateDate, DataRequest.datatype.typeDate)
        request.AddParameter("CREATE_BY", CreatedBy, DataRequest.datatype.typeInteger)
        request.AddParameter("OWNED_BY", Owner, DataRequest.datatype.typeInteger)
        ' Icon, IconType and the synopsis may be Nothing. The structure methods pass Nothing for
        ' all three when they create child nodes.
        request.AddParameter("ICON", Icon, DataRequest.datatype.typeImage)
        request.AddParameter("ICON_TYPE", IconType, DataRequest.datatype.typeString)
        retVal = _Helper.ExecuteAndReadInteger(request, "NODEID")
        Return retVal

    End Function

    '*******************************************************
    'Description: check child count
    '*******************************************************
    Public Function GET_CHILD_COUNTS(ByVal NODENUM As Integer, ByVal CREATEDBY As Integer) As DataTable
        ' Returns the SEL_CHILD_COUNT table for one node and user, with the transaction flag off.
        ' No rows are inspected here; the table comes back exactly as the helper produced it.
        Dim retTable As DataTable
        Dim request As New DataRequest(_Provider)
        request.RequestCommand = "SEL_CHILD_COUNT"
        request.RequestCommandType = CommandType.StoredProcedure
        request.AddParameter("NODE_NUM", NODENUM, DataRequest.datatype.typeInteger)
        request.AddParameter("USER_ID", CREATEDBY, DataRequest.datatype.typeInteger)
        request.RequestTransactional = False
        retTable = _Helper.ExecuteDataTable(request)
        Return retTable
    End Function

    '*******************************************************
    'Description: Select nodes owned by user and node type
    '*******************************************************
    Public Function SELECT_USER_NODES_TYPE(ByVal OwnedBy As Integer, ByVal NodeType As String) As DataTable
        ' NODE_TYPE is sent as a varchar here, while the insert and update methods send node type
        ' as typeString. The parameter names must match the procedure's own names.
        Dim retTable As DataTable
        Dim request As New DataRequest(_Provider)
        request.RequestCommand = "SEL_USER_NODES_TYPE"
        request.RequestCommandType = CommandType.StoredProcedure
        request.AddParameter("OWNED_BY", OwnedBy, DataRequest.datatype.typeInteger)
        request.AddParameter("NODE_TYPE", NodeType, DataRequest.datatype.typeVarChar)
        retTable = _Helper.ExecuteDataTable(request)
        Return retTable
    End Function

    '*******************************************************
    'Description: Get child nodes of a node for a node type
    '*******************************************************
    Public Function GetNodeChildrenType(ByVal USER_ID As Integer, ByVal NODE_NUM As Integer, ByVal NodeType As String) As DataTable
        ' All three filters go to one procedure call. The helper's table is returned unchanged,
        ' with no check for Nothing or for empty.
        Dim retTable As DataTable
        Dim request As New DataRequest(_Provider)
        request.RequestCommand = "SEL_CHILD_NODES_TYPE"
        request.RequestCommandType = CommandType.StoredProcedure
        request.AddParameter("USER_ID", USER_ID, DataRequest.datatype.typeInteger)
        request.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.typeInteger)
        request.AddParameter("NODE_TYPE", NodeType, DataRequest.datatype.typeVarChar)
        retTable = _Helper.ExecuteDataTable(request)
        Return retTable
    End Function

    '*******************************************************
    'Description: Get node information and it immediate child
    '*******************************************************
    Public Function GetNodeChildren(ByVal NODE_NUM As Integer) As DataTable
        Dim retTable As DataTable
        Dim request As New DataRequest(_Provider)
        ' Takes a single node number, sent under the name NODE_NUM. GetNodeActiveChildren names
        ' its parameter NODE_NO instead, so the two requests cannot be swapped by changing only
        ' the command name.
        request.RequestCommand = "SEL_NODE_CHILDRENS"
        request.RequestCommandType = CommandType.StoredProcedure
        request.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.typeInteger)
        retTable = _Helper.ExecuteDataTable(request)
        Return retTable
    End Function

    '*******************************************************
    'Description: Get active children of a node
    '*******************************************************
    Public Function GetNodeActiveChildren(ByVal NODE_NUM As Integer) As DataTable
        Dim retTable As DataTable
        Dim request As New DataRequest(_Provider)
        request.RequestCommand = "SEL_ACTIVE_CHILD"
        request.RequestCommandType = CommandType.StoredProcedure
        ' The parameter is named NODE_NO, not NODE_NUM as elsewhere. It must match the name
        ' SEL_ACTIVE_CHILD declares.
        request.AddParameter("NODE_NO", NODE_NUM, DataRequest.datatype.typeInteger)
        retTable = _Helper.ExecuteDataTable(request)
        Return retTable
    End Function
    '*******************************************************
    'Description: Update node status
    '*******************************************************
    Public Function UPDATE_CHILDNODES_STATUS(ByVal NODE_NUM As Integer, ByVal nodestatus As String) As Integer
        Dim request As New DataRequest(_Provider)
        ' Only "D" and "H" build a statement, and it changes only the row whose NODE_NUM matches;
        ' no linked rows are touched. NODE_NUM is an Integer, so concatenating it adds only
        ' digits. For any other status RequestCommand stays unset, and the outcome then depends on
        ' ExecuteNonQuery.
        If nodestatus = "D" Then
            request.RequestCommand = "UPDATE MMNODES SET NODE_STATUS = 'D' WHERE NODE_NUM = " & NODE_NUM
        ElseIf nodestatus = "H" Then
            request.RequestCommand = "UPDATE MMNODES SET NODE_STATUS = 'H' WHERE NODE_NUM = " & NODE_NUM
        End If
        request.RequestCommandType = CommandType.Text
        ' Returns 1 whenever ExecuteNonQuery returns without throwing, whatever the row count, so
        ' zero matched rows still gives 1. Any exception gives 0. Callers learn only success or
        ' failure, never how many rows changed.
        Try
            _Helper.ExecuteNonQuery(request)
            Return 1
        Catch ex As Exception
            Return 0
        End Try
    End Function

    '*******************************************************
    'Description: Update node information
    '*******************************************************
    Public Function UPDATE_MMNODES(ByVal NodeNum As Integer, ByVal NodeDesc As String, ByVal NodeType As String, ByVal NodeStatus As String, ByVal Synopsis As String, ByVal CreatedDate As DateTime, ByVal OwnedBy As Integer, ByVal Icon As Byte(), ByVal Icon_Type As String) As Integer
        ' Sends the node number and the editable fields to UPD_MMNODES and returns the helper's
        ' ExecuteNonQuery result as an Integer.
        Dim retVal As Integer = 0
        Dim request As New DataRequest(_Provider)
        request.RequestCommand = "UPD_MMNODES"
        request.RequestCommandType = CommandType.StoredProcedure
        request.AddParameter("NODE_NUM", NodeNum, DataRequest.datatype.typeInteger)
        request.AddParameter("NODE_DESC", NodeDesc, DataRequest.datatype.typeString)
        request.AddParameter("NODE_TYPE", NodeType, DataRequest.datatype.typeString)
        request.AddParameter("NODE_STATUS", NodeStatus, DataRequest.datatype.typeChar)

        request.AddParameter("SYNOPSIS", Synopsis, DataRequest.datatype.typeText)
        request.AddParameter("OWNED_BY", OwnedBy, DataRequest.datatype.typeInteger)

        request.AddParameter("ICON", Icon, DataRequest.datatype.typeImage)
        request.AddParameter("ICON_TYPE", Icon_Type, DataRequest.datatype.typeString)
        retVal = _Helper.ExecuteNonQuery(request)
        Return retVal

    End Function

    '*******************************************************
    'Description: Delete node information
    '*******************************************************
    Public Function DELETE_MMNODES(ByVal NODE_NUM As Integer) As Integer
        ' Sends only the node number to DEL_MMNODES. This method itself issues no separate
        ' statement for MMNODESTRUCTURE rows that refer to the node.
        Dim retVal As Integer = 0

        Dim request As New DataRequest(_Provider)
        request.RequestCommand = "DEL_MMNODES"
        request.RequestCommandType = CommandType.StoredProcedure
        request.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.typeInteger)
        retVal = _Helper.ExecuteNonQuery(request)
        Return retVal

    End Function

    '*******************************************************
    'Description: Insert node structure information
    '*******************************************************
    Public Function INSERT_MMNODESTRUCTURE(ByVal NODE_FROM As Integer, ByVal NODE_TO As Integer, ByVal LINK_TYPE As String, ByVal CREATE_DATE As DateTime, ByVal CREATED_BY As Integer) As Integer
        ' Writes a single directed link row. CREATENODEANDRELATION builds a two-way relation by
        ' calling this twice, with the ends swapped and the link types mirrored.
        Dim retVal As Integer = 0

        Dim request As New DataRequest(_Provider)
        request.RequestCommand = "INS_MMNODESTRUCTURE"
        request.RequestCommandType = CommandType.StoredProcedure
        request.AddParameter("NODE_FROM", NODE_FROM, DataRequest.datatype.typeInteger)
        request.AddParameter("NODE_TO", NODE_TO, DataRequest.datatype.typeInteger)
        request.AddParameter("LINK_TYPE", LINK_TYPE, DataRequest.datatype.typeChar)
        request.AddParameter("CREATE_DATE", CREATE_DATE, DataRequest.datatype.typeDate)
        request.AddParameter("CREATED_BY", CREATED_BY, DataRequest.datatype.typeInteger)
        retVal = _Helper.ExecuteNonQuery(request)
        Return retVal

    End Function

    '*******************************************************
    'Description: Update node structure information
    '*******************************************************
    Public Function UPDATE_MMNODESTRUCTURE(ByVal NODE_FROM As Integer, ByVal NODE_TO As Integer, ByVal LINK_TYPE As String, ByVal CREATE_DATE As DateTime, ByVal CREATED_BY As Integer) As Integer
        ' Sends the same five values as INSERT_MMNODESTRUCTURE, but to UPD_MMNODESTRUCTURE, and
        ' returns the ExecuteNonQuery result.
        Dim retVal As Integer = 0

        Dim request As New DataRequest(_Provider)
        request.RequestCommand = "UPD_MMNODESTRUCTURE"
        request.RequestCommandType = CommandType.StoredProcedure
        request.AddParameter("NODE_FROM", NODE_FROM, DataRequest.datatype.typeInteger)
        request.AddParameter("NODE_TO", NODE_TO, DataRequest.datatype.typeInteger)
        request.AddParameter("LINK_TYPE", LINK_TYPE, DataRequest.datatype.typeChar)
        request.AddParameter("CREATE_DATE", CREATE_DATE, DataRequest.datatype.typeDate)
        request.AddParameter("CREATED_BY", CREATED_BY, DataRequest.datatype.typeInteger)
        retVal = _Helper.ExecuteNonQuery(request)
        Return retVal

    End Function

    '*******************************************************
    'Description: Delete node structure information
    '*******************************************************
    Public Function DELETE_MMNODESTRUCTURE(ByVal NODE_FROM As Integer, ByVal NODE_TO As Integer) As Integer
        ' Only the ordered pair is sent. The pair with NODE_FROM and NODE_TO swapped is a
        ' different pair and is not named in this request.
        Dim retVal As Integer = 0

        Dim request As New DataRequest(_Provider)
        request.RequestCommand = "DEL_MMNODESTRUCTURE"
        request.RequestCommandType = CommandType.StoredProcedure
        request.AddParameter("NODE_FROM", NODE_FROM, DataRequest.datatype.typeInteger)
        request.AddParameter("NODE_TO", NODE_TO, DataRequest.datatype.typeInteger)
        retVal = _Helper.ExecuteNonQuery(request)
        Return retVal

    End Function


    ''' <summary>
    ''' Wraps the single returned table in a new DataSet, so callers read it as Tables(0).
    ''' GetNumberOfUserNodes relies on that position.
    ''' </summary>
    Public Function GetAllNodeThatIControl(ByVal USER_ID As Integer) As DataSet
        Dim retTable As DataTable
        Dim retDataSet As New DataSet
        Dim request As New DataRequest(_Provider)
        request.RequestCommand = "SEL_NODES_I_CONTROL"
        request.RequestCommandType = CommandType.StoredProcedure
        request.AddParameter("USER_ID", USER_ID, DataRequest.datatype.typeInteger)
        retTable = _Helper.ExecuteDataTable(request)
        retDataSet.Tables.Add(retTable)
        Return retDataSet
    End Function

    ''' <summary>
    ''' Returns only the Rows collection. The table is still reachable through each row's Table
    ''' property.
    ''' </summary>
    Public Function GetNodeNumNodeThatIControl(ByVal USER_ID As Integer) As DataRowCollection
        Dim request As New DataRequest(_Provider)
        request.RequestCommand = "SEL_NODENUM_I_CONTROL"
        request.RequestCommandType = CommandType.StoredProcedure
        request.AddParameter("USER_ID", USER_ID, DataRequest.datatype.typeInteger)
        Return _Helper.ExecuteDataTable(request).Rows
    End Function

    '*******************************************************
    'Description: Get All Nodes I Control with a given status.
    'Parameters : User Id, Node Status
    'Returns    : Data Set
    '*******************************************************
    Public Function GetAllNodeThatIControlType(ByVal USER_ID As String, ByVal NODE_STATUS As String) As DataSet
        Dim retTable As New DataTable
        Dim retDataSet As New DataSet
        Dim request As New DataRequest(_Provider)
        request.RequestCommand = "SEL_NODES_I_CONTROL_TWISE"
        request.RequestCommandType = CommandType.StoredProcedure
        ' USER_ID arrives as a String but is declared typeInteger. Any conversion happens inside
        ' DataRequest or the helper, not in this method.
        request.AddParameter("USER_ID", USER_ID, DataRequest.datatype.typeInteger)
        request.AddParameter("NODE_STATUS", NODE_STATUS, DataRequest.datatype.typeString)
        retTable = _Helper.ExecuteDataTable(request)
        retDataSet.Tables.Add(retTable)
        Return retDataSet
    End Function

    ''' <summary>
    ''' The IDataReader is returned open and is not closed here, so the caller owns it and must
    ''' close it, as CheckSameParents does with its own readers.
    ''' </summary>
    Public Function GetNodeDisplayInformation(ByVal NODE_NUM As Integer) As IDataReader
        Dim inforeader As IDataReader
        Dim request As New DataRequest(_Provider)
        request.RequestCommand = "SEL_NODE_DISP_INFO"
        request.RequestCommandType = CommandType.StoredProcedure
        request.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.typeInteger)
        inforeader = _Helper.ExecuteReader(request)
        Return inforeader
    End Function
    ''' <summary>
    ''' Runs the same procedure as GET_NODE_SYNOPSIS_FOR_NODE and SEL_NODE_DESC_FOR_NODE_STATUS.
    ''' Those two read the result as a table; this one hands back an open reader the caller must
    ''' close.
    ''' </summary>
    Public Function GetNodalDisplayInformationforNode(ByVal NODE_NUM As Integer) As IDataReader
        Dim inforeader As IDataReader
        Dim request As New DataRequest(_Provider)
        request.RequestCommand = "SEL_INFO_FOR_NODE"
        request.RequestCommandType = CommandType.StoredProcedure
        request.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.typeInteger)
        inforeader = _Helper.ExecuteReader(request)
        Return inforeader
    End Function
    ''' <summary>
    ''' Runs SEL_NODE_PARENT twice, once per node, collecting each node's NODE_FROM values into a
    ''' list. The result is True when any value appears in both lists. Example: parents {3, 7} and
    ''' {7, 9} give True on 7. If either list is empty, the result is False without any comparison.
    ''' </summary>
    Public Function CheckSameParents(ByVal NODE1 As Integer, ByVal NODE2 As Integer) As Boolean
        Dim ParentNode1 As New ArrayList
        Dim ParentNode2 As New ArrayList
        Dim Sameparent As Boolean = False
        Dim request As New DataRequest(_Provider)
        request.RequestCommand = "SEL_NODE_PARENT"
        request.RequestCommandType = CommandType.StoredProcedure
        request.AddParameter("NODE_NUM", NODE1, DataRequest.datatype.typeInteger)
        Dim reader As IDataReader = _Helper.ExecuteReader(request)
        While reader.Read
            ParentNode1.Add(reader("NODE_FROM"))
        End While
        ' Each reader is closed before the next request opens one, so at most one reader from this
        ' method is open at a time.
        reader.Close()

        Dim request1 As New DataRequest(_Provider)
        request1.RequestCommand = "SEL_NODE_PARENT"
        request1.RequestCommandType = CommandType.StoredProcedure
        request1.AddParameter("NODE_NUM", NODE2, DataRequest.datatype.typeInteger)
        Dim reader1 As IDataReader = _Helper.ExecuteReader(request1)
        While reader1.Read
            ParentNode2.Add(reader1("NODE_FROM"))
        End While
        reader1.Close()
        ' The And here evaluates both counts, which is harmless because both lists already exist.
        ' An empty list on either side goes straight to False.
        If ParentNode1.Count > 0 And ParentNode2.Count > 0 Then
            Dim tnode As Object
            ' ArrayList.Contains compares boxed values with Equals, so both lists must hold the
            ' same numeric type from the database for a match to be found. The loop stops at the
            ' first shared value.
            For Each tnode In ParentNode1
                If ParentNode2.Contains(tnode) = True Then
                    Sameparent = True
                    Exit For
                End If
            Next
        Else
            Sameparent = False
        End If
        Return Sameparent
    End Function

    '*******************************************************
    'Description: Add a record for favorite for a User
    'Parameters : User Id, Node Num
    'Returns    : Integer
    '*******************************************************
    Public Function AddNodeToFavorite(ByVal USER_ID As Integer, ByVal NODE_NUM As Integer) As Integer
        ' Sends the user and node pair to INS_MMFAVORITES and returns the helper's ExecuteNonQuery
        ' result. Nothing here checks whether the pair is already stored.
        Dim retVal As Integer = 0
        Dim request As New DataRequest(_Provider)
        request.RequestCommand = "INS_MMFAVORITES"
        request.RequestCommandType = CommandType.StoredProcedure
        request.AddParameter("USER_ID", USER_ID, DataRequest.datatype.typeInteger)
        request.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.typeInteger)
        retVal = _Helper.ExecuteNonQuery(request)
        Return retVal
    End Function

    Public Function GetAllActiveUsers() As DataTable
        Dim retTable As New DataTable
        Dim request As New DataRequest(_Provider)
        ' Takes no parameters. Which users count as active is decided entirely by
        ' SEL_ACTIVE_USERS.
        request.RequestCommand = "SEL_ACTIVE_USERS"
        request.RequestCommandType = CommandType.StoredProcedure
        retTable = _Helper.ExecuteDataTable(request)
        Return retTable
    End Function

    Public Function GetNumberOfUserNodes(ByVal USER_ID As Integer) As String
        Dim result As Integer
        ' Counts the rows of the first table returned by GetAllNodeThatIControl. Both branches
        ' yield text: the Else branch returns 0, which the String return type converts implicitly
        ' to "0". Example: 5 rows give "5" and no rows give "0".
        result = GetAllNodeThatIControl(USER_ID).Tables(0).Rows.Count
        If result > 0 Then
            Return result.ToString
        Else
            Return 0
        End If

    End Function

    '*******************************************************
    'Description: Get all node type
    'Parameters : None
    'Returns    : DataTable
    '*******************************************************
    Public Function GetAllNodeTypes() As DataTable
        ' Plain SQL with no parameters. Rows come back sorted by TYPE_DESC, which places the added
        ' row below correctly.
        Dim sql As String = "SELECT TYPE_CODE,TYPE_DESC from MMNODETYPE order by TYPE_DESC"
        Dim request As New DataRequest(_Provider)
        request.RequestCommandType = CommandType.Text
        request.RequestCommand = sql
        Dim table As New DataTable
        table = _Helper.ExecuteDataTable(request)
        ' A Nothing table is passed straight back, so the "All" row exists only when the query
        ' returned a table.
        If table Is Nothing Then
            Return Nothing
        End If
        'Add 'All' at the top 
        Dim rowData As DataRow
        ' The extra row is positional: column 0 (TYPE_CODE) gets "0" and column 1 (TYPE_DESC) gets
        ' "All". Inserting at index 0 keeps it above the sorted types, so Bug and Task come back
        ' as All, Bug, Task. The row lives only in memory and is never saved.
        rowData = table.NewRow()
        rowData(0) = "0"
        rowData(1) = "All"
        table.Rows.InsertAt(rowData, 0)
        Return table
    End Function

    ''' <summary>
    ''' Unlike GetAllNodeTypes, this adds no "All" row and does no check for Nothing.
    ''' </summary>
    Public Function GetNodeTypes() As DataTable
        Dim request As New DataRequest(_Provider)
        Dim table As DataTable
        request.RequestCommandType = CommandType.StoredProcedure
        request.RequestCommand = "SEL_NODETYPES"
        table = _Helper.ExecuteDataTable(request)
        Return table
    End Function

    '*******************************************************
    'Description: Select nodes project structure owned by user 
    '*******************************************************
    Public Function SEL_MMNODESTRUCTURE_OWNEDBY(ByVal Userid As Integer) As DataTable
        ' The structure methods take this table as their snapshot of existing links.
        ' DataTable.Select filters on its NODE_FROM, NODE_TO and LINK_TYPE columns, so the
        ' procedure's result must contain those columns.
        Dim retTable As DataTable
        Dim request As New DataRequest(_Provider)
        request.RequestCommand = "SEL_MMNODESTRUCTURE_OWNEDBY"
        request.RequestCommandType = CommandType.StoredProcedure
        request.AddParameter("OWNED_BY", Userid, DataRequest.datatype.typeInteger)
        retTable = _Helper.ExecuteDataTable(request)
        Return retTable
    End Function
    Public Function GetNewlyAddedNodes() As DataTable
        ' Returns the field's current table itself. A later structure call assigns a new table to
        ' the field, so a reference taken earlier keeps the older rows.
        Return TempNewNode
    End Function
    '*******************************************************
    'Description: Function to save data
    '*******************************************************
    Public Function DeleteAddNodeStructure(ByVal BaseNum As Integer, ByVal User As Integer, ByVal CreateDate As String, ByVal MainTable As DataTable, ByVal ParentTable As DataTable, ByVal SiblingTable As DataTable, ByVal ChildTable As DataTable, ByVal AvailableParents As DataTable, ByVal AvailableChilds As DataTable, ByVal AvailableSiblings As DataTable)

        ' Works in four stages: create unsaved child nodes; queue deletion of existing links
        ' between BaseNum and the nodes in the Available tables; queue mirrored link inserts for
        ' ParentTable, ChildTable and SiblingTable rows; then send the whole queue as one
        ' transactional text command. sql starts as Nothing and is only appended to, so an empty
        ' queue shows as sql still being Nothing. The return type is undeclared, so the result is
        ' an Object.
        Dim request As New DataRequest(_Provider)
        Dim sql As String = Nothing
        Dim lintSQLRetVal As Object
        Dim current As DataRow
        Dim NewNode As DataRow
        Dim lintNodeNum As Integer
        ' The snapshot of the user's links is taken once, before any change. Every existence check
        ' below reads this snapshot, so the insert checks do not see deletions queued earlier in
        ' the same batch.
        Dim CurrentUsersNodes As DataTable = SEL_MMNODESTRUCTURE_OWNEDBY(User)
        ' Resets TempNewNode so it lists only the nodes created by this call.
        CreateTableStructure()

        ' Add primary child new nodes
        If ChildTable.Rows.Count > 0 Then
            For Each current In ChildTable.Rows
                ' A negative Node_Num marks a row that has not been saved yet. Comparing the boxed
                ' value with 0 compiles only because Option Strict is off. Example: a row with -1
                ' is inserted, the procedure returns 57, and the row's Node_Num becomes 57.
                If current("Node_Num") < 0 Then
                    lintNodeNum = INSERT_MMNODES_GET_IDENTITY(current("NODE_DESC"), CStr(current("NODE_TYPE")), Nothing, "A", CDate(current("CREATE_DATE")), CInt(current("CREATE_BY")), CInt(current("OWNED_BY")), Nothing, Nothing)
                    ' A result of -1 is treated as a failed insert. The row keeps its negative
                    ' number and gets no TempNewNode entry.
                    If lintNodeNum <> -1 Then
                        ' Add info regarding the new node in the TempNewNode table
                        NewNode = TempNewNode.NewRow()
                        NewNode("Description") = current("NODE_DESC")
                        NewNode("Type") = current("NODE_TYPE")
                        NewNode("Status") = "Active"
                        NewNode("Create Date") = current("CREATE_DATE")
                        NewNode("Node No.") = lintNodeNum
                        TempNewNode.Rows.Add(NewNode)

                        ' Writing the new number back must happen before the link loops, because
                        ' the ChildTable insert loop reads Node_Num. Without it, links would refer
                        ' to the negative placeholder. AcceptChanges clears the row's modified
                        ' state in the caller's table.
                        current("Node_Num") = lintNodeNum
                        current.AcceptChanges()
                    End If
                End If
            Next current
        End If

        ' Removal runs only when MainTable has rows, yet it iterates the three Available tables,
        ' never MainTable itself.
        If MainTable.Rows.Count > 0 Then

            For Each current In AvailableParents.Rows
                ' The filter compares the columns with quoted text; DataTable expressions convert
                ' the literal to the column's type. A link found in either direction queues
                ' deletion of both directions. Example: BaseNum 10, row 4, only (10,4) stored:
                ' deletes for both (10,4) and (4,10) are queued, and the second removes nothing.
                If CurrentUsersNodes.Select("NODE_FROM='" & BaseNum & "' AND NODE_TO='" & current("Node_Num") & "'").Length > 0 Then
                    sql = sql & " DELETE FROM MMNODESTRUCTURE WHERE NODE_FROM='" & BaseNum & "' AND NODE_TO='" & current("Node_Num") & "';"
                    sql = sql & " DELETE FROM MMNODESTRUCTURE WHERE NODE_FROM='" & current("Node_Num") & "' AND NODE_TO='" & BaseNum & "';"
                ElseIf CurrentUsersNodes.Select("NODE_FROM='" & current("Node_Num") & "' AND NODE_TO='" & BaseNum & "'").Length > 0 Then
                    sql = sql & " DELETE FROM MMNODESTRUCTURE WHERE NODE_FROM='" & BaseNum & "' AND NODE_TO='" & current("Node_Num") & "';"
                    sql = sql & " DELETE FROM MMNODESTRUCTURE WHERE NODE_FROM='" & current("Node_Num") & "' AND NODE_TO='" & BaseNum & "';"
                End If
            Next current

            ' The same both-direction removal rule is applied to the nodes in AvailableChilds.
            For Each current In AvailableChilds.Rows
                If CurrentUsersNodes.Select("NODE_FROM='" & BaseNum & "' AND NODE_TO='" & current("Node_Num") & "'").Length > 0 Then
                    sql = sql & " DELETE FROM MMNODESTRUCTURE WHERE NODE_FROM='" & BaseNum & "' AND NODE_TO='" & current("Node_Num") & "';"
                    sql = sql & " DELETE FROM MMNODESTRUCTURE WHERE NODE_FROM='" & current("Node_Num") & "' AND NODE_TO='" & BaseNum & "';"
                ElseIf CurrentUsersNodes.Select("NODE_FROM='" & current("Node_Num") & "' AND NODE_TO='" & BaseNum & "'").Length > 0 Then
                    sql = sql & " DELETE FROM MMNODESTRUCTURE WHERE NODE_FROM='" & BaseNum & "' AND NODE_TO='" & current("Node_Num") & "';"
                    sql = sql & " DELETE FROM MMNODESTRUCTURE WHERE NODE_FROM='" & current("Node_Num") & "' AND NODE_TO='" & BaseNum & "';"
                End If
            Next current

            ' The same both-direction removal rule is applied to the nodes in AvailableSiblings.
            For Each current In AvailableSiblings.Rows
                If CurrentUsersNodes.Select("NODE_FROM='" & BaseNum & "' AND NODE_TO='" & current("Node_Num") & "'").Length > 0 Then
                    sql = sql & " DELETE FROM MMNODESTRUCTURE WHERE NODE_FROM='" & BaseNum & "' AND NODE_TO='" & current("Node_Num") & "';"
                    sql = sql & " DELETE FROM MMNODESTRUCTURE WHERE NODE_FROM='" & current("Node_Num") & "' AND NODE_TO='" & BaseNum & "';"
                ElseIf CurrentUsersNodes.Select("NODE_FROM='" & current("Node_Num") & "' AND NODE_TO='" & BaseNum & "'").Length > 0 Then
                    sql = sql & " DELETE FROM MMNODESTRUCTURE WHERE NODE_FROM='" & BaseNum & "' AND NODE_TO='" & current("Node_Num") & "';"
                    sql = sql & " DELETE FROM MMNODESTRUCTURE WHERE NODE_FROM='" & current("Node_Num") & "' AND NODE_TO='" & BaseNum & "';"
                End If
            Next current

        End If

        ' Each parent row queues a mirrored pair: (parent, BaseNum, 'P') and (BaseNum, parent,
        ' 'C'). The pair is skipped only when the snapshot already holds the 'P' row from the
        ' parent to BaseNum; the mirror row is not checked. Single quotes in CreateDate are
        ' doubled, and the numbers are concatenated as text.
        If ParentTable.Rows.Count > 0 Then
            For Each current In ParentTable.Rows
                If CurrentUsersNodes.Select("NODE_FROM='" & current("Node_Num") & "' AND NODE_TO='" & BaseNum & "'  AND LINK_TYPE='P'").Length = 0 Then
                    sql = sql & "INSERT INTO MMNODESTRUCTURE(NODE_FROM,NODE_TO,LINK_TYPE,CREATE_DATE,CREATED_BY)" & "VALUES('" & current("Node_Num") & "','" & BaseNum & "','P','" & Replace(CreateDate, "'", "''") & "','" & User & "');"
                    sql = sql & "INSERT INTO MMNODESTRUCTURE(NODE_FROM,NODE_TO,LINK_TYPE,CREATE_DATE,CREATED_BY)" & "VALUES('" & BaseNum & "','" & current("Node_Num") & "','C','" & Replace(CreateDate, "'", "''") & "','" & User & "');"
                End If
            Next current
        End If

        ' For children the pattern is reversed. Example: BaseNum 10 with new child 57 queues
        ' (57,10,'C') and (10,57,'P'), unless the snapshot already has (57,10,'C').
        If ChildTable.Rows.Count > 0 Then
            For Each current In ChildTable.Rows
                If CurrentUsersNodes.Select("NODE_TO='" & BaseNum & "' AND NODE_FROM='" & current("Node_Num") & "' AND LINK_TYPE='C'").Length = 0 Then
                    sql = sql & "INSERT INTO MMNODESTRUCTURE(NODE_FROM,NODE_TO,LINK_TYPE,CREATE_DATE,CREATED_BY)" & "VALUES('" & current("Node_Num") & "','" & BaseNum & "','C','" & Replace(CreateDate, "'", "''") & "','" & User & "');"
                    sql = sql & "INSERT INTO MMNODESTRUCTURE(NODE_FROM,NODE_TO,LINK_TYPE,CREATE_DATE,CREATED_BY)" & "VALUES('" & BaseNum & "','" & current("Node_Num") & "','P','" & Replace(CreateDate, "'", "''") & "','" & User & "');"
                End If
            Next current
        End If

        ' Sibling rows use 'S' in both directions. The skip check looks only at the row from the
        ' sibling to BaseNum.
        If SiblingTable.Rows.Count > 0 Then
            For Each current In SiblingTable.Rows
                If CurrentUsersNodes.Select("NODE_FROM='" & current("Node_Num") & "' AND NODE_TO='" & BaseNum & "' AND LINK_TYPE='S'").Length = 0 Then
                    sql = sql & "INSERT INTO MMNODESTRUCTURE(NODE_FROM,NODE_TO,LINK_TYPE,CREATE_DATE,CREATED_BY)" & "VALUES('" & current("Node_Num") & "','" & BaseNum & "','S','" & Replace(CreateDate, "'", "''") & "','" & User & "');"
                    sql = sql & "INSERT INTO MMNODESTRUCTURE(NODE_FROM,NODE_TO,LINK_TYPE,CREATE_DATE,CREATED_BY)" & "VALUES('" & BaseNum & "','" & current("Node_Num") & "','S','" & Replace(CreateDate, "'", "''") & "','" & User & "');"
                End If
            Next current
        End If


        ' The statements are semicolon-separated in one string and sent as a single text command
        ' with RequestTransactional True. Whether they succeed or fail together depends on how the
        ' helper handles that flag.
        If Not sql Is Nothing Then

            request.RequestCommand = sql
            request.RequestCommandType = CommandType.Text
            request.RequestTransactional = True
            Return _Helper.ExecuteNonQuery(request)
        Else
            ' Reached when no statement was queued. lintSQLRetVal holds Nothing here, and that is
            ' what the caller receives. Nodes created in the first stage stay saved in either
            ' branch.
            Return lintSQLRetVal

        End If
    End Function

    ' whether adding Parents, Childs, siblings,
    Public Function DeleteAddNewNodeStructure(ByVal Description As String, ByVal NodeType As String, ByVal Status As String, ByVal Synposis As String, ByVal CreateDate As DateTime, ByVal CreatedBy As Integer, ByVal Owner As Integer, ByVal Icon As Byte(), ByVal IconType As String, ByVal StructureDate As DateTime, ByVal MainTable As DataTable, ByVal ParentTable As DataTable, ByVal SiblingTable As DataTable, ByVal ChildTable As DataTable)

        ' Creates the base node first, then follows DeleteAddNodeStructure with the new node
        ' number in place of BaseNum. It differs in four ways: deletions iterate MainTable, link
        ' rows carry StructureDate with Owner as CREATED_BY, quotes are not doubled, and the batch
        ' goes to ExecuteNonQueryMultiInstance with begin and commit flags. It returns -1 if the
        ' base insert fails, the helper's result when anything was queued, and Nothing otherwise.
        Dim request As New DataRequest(_Provider)
        Dim sql As String = Nothing
        Dim CurrentUsersNodes As DataTable
        Dim current As DataRow
        Dim NewNode As DataRow
        Dim intCurrentNum, intNewNode As Integer
        ' Every later link row uses intCurrentNum, so nothing else runs when this returns -1.
        intCurrentNum = INSERT_MMNODES_GET_IDENTITY(Description, NodeType, Synposis, Status, CreateDate, CreatedBy, Owner, Icon, IconType)
        If intCurrentNum <> -1 Then
            CreateTableStructure()
            NewNode = TempNewNode.NewRow
            NewNode("Description") = Description
            NewNode("Type") = NodeType
            NewNode("Status") = "Active"
            NewNode("Create Date") = CreateDate
            NewNode("Node No.") = intCurrentNum
            ' Only this method and CREATENODEANDRELATION fill Relation. Rows added by
            ' DeleteAddNodeStructure leave it DBNull.
            NewNode("Relation") = "Base" ' we are adding parent, child, sibling to this node and this relation is different
            TempNewNode.Rows.Add(NewNode)
            ' The snapshot here is keyed on Owner, whereas DeleteAddNodeStructure uses its User
            ' argument.
            CurrentUsersNodes = SEL_MMNODESTRUCTURE_OWNEDBY(Owner)

            If ChildTable.Rows.Count > 0 Then
                For Each current In ChildTable.Rows
                    If current("Node_Num") < 0 Then
                        intNewNode = INSERT_MMNODES_GET_IDENTITY(current("NODE_DESC"), CStr(current("NODE_TYPE")), Nothing, "A", CDate(current("CREATE_DATE")), CInt(current("CREATE_BY")), CInt(current("OWNED_BY")), Nothing, Nothing)
                        If intNewNode <> -1 Then
                            NewNode = TempNewNode.NewRow()
                            NewNode("Description") = current("NODE_DESC")
                            NewNode("Type") = current("NODE_TYPE")
                            NewNode("Status") = "Active"
                            NewNode("Create Date") = current("CREATE_DATE")
                            NewNode("Node No.") = intNewNode
                            NewNode("Relation") = "Child" ' this child is relate with base so has different rel
                            TempNewNode.Rows.Add(NewNode)

                            current("Node_Num") = intNewNode
                            current.AcceptChanges()
                        End If
                    End If
                Next current
            End If

            ' The transaction flags are set before the SQL is built. They take effect only in the
            ' single helper call at the end.
            request.RequestTransactional = True
            request.RequestTransBegin = True

            If MainTable.Rows.Count > 0 Then
                For Each current In MainTable.Rows
                    If CurrentUsersNodes.Select("NODE_FROM='" & intCurrentNum & "' AND NODE_TO='" & current("Node_Num") & "'").Length > 0 Then
                        sql = sql & " DELETE FROM MMNODESTRUCTURE WHERE NODE_FROM='" & intCurrentNum & "' AND NODE_TO='" & current("Node_Num") & "';"
                        sql = sql & " DELETE FROM MMNODESTRUCTURE WHERE NODE_FROM='" & current("Node_Num") & "' AND NODE_TO='" & intCurrentNum & "';"
                    ElseIf CurrentUsersNodes.Select("NODE_FROM='" & current("Node_Num") & "' AND NODE_TO='" & intCurrentNum & "'").Length > 0 Then
                        sql = sql & " DELETE FROM MMNODESTRUCTURE WHERE NODE_FROM='" & intCurrentNum & "' AND NODE_TO='" & current("Node_Num") & "';"
                        sql = sql & " DELETE FROM MMNODESTRUCTURE WHERE NODE_FROM='" & current("Node_Num") & "' AND NODE_TO='" & intCurrentNum & "';"
                    End If
                Next current
            End If

            If ParentTable.Rows.Count > 0 Then
                For Each current In ParentTable.Rows
                    If CurrentUsersNodes.Select("NODE_FROM='" & current("Node_Num") & "' AND NODE_TO='" & intCurrentNum & "'  AND LINK_TYPE='P'").Length = 0 Then
                        ' StructureDate is concatenated using VB's default DateTime-to-String
                        ' conversion, so the text inside the quotes follows the current culture's
                        ' date format and must be one the database accepts. Owner is written as
                        ' CREATED_BY.
                        sql = sql & "INSERT INTO MMNODESTRUCTURE(NODE_FROM,NODE_TO,LINK_TYPE,CREATE_DATE,CREATED_BY)" & "VALUES('" & current("Node_Num") & "','" & intCurrentNum & "','P','" & StructureDate & "','" & Owner & "');"
                        sql = sql & "INSERT INTO MMNODESTRUCTURE(NODE_FROM,NODE_TO,LINK_TYPE,CREATE_DATE,CREATED_BY)" & "VALUES('" & intCurrentNum & "','" & current("Node_Num") & "','C','" & StructureDate & "','" & Owner & "');"
                    End If
                Next current
            End If

            If ChildTable.Rows.Count > 0 Then
                For Each current In ChildTable.Rows
                    If CurrentUsersNodes.Select("NODE_TO='" & intCurrentNum & "' AND NODE_FROM='" & current("Node_Num") & "' AND LINK_TYPE='C'").Length = 0 Then
                        ' This is the same child pattern as in DeleteAddNodeStructure. Children
                        ' created above already carry their real numbers, because Node_Num was
                        ' written back before this loop.
                        sql = sql & "INSERT INTO MMNODESTRUCTURE(NODE_FROM,NODE_TO,LINK_TYPE,CREATE_DATE,CREATED_BY)" & "VALUES('" & current("Node_Num") & "','" & intCurrentNum & "','C','" & StructureDate & "','" & Owner & "');"
                        sql = sql & "INSERT INTO MMNODESTRUCTURE(NODE_FROM,NODE_TO,LINK_TYPE,CREATE_DATE,CREATED_BY)" & "VALUES('" & intCurrentNum & "','" & current("Node_Num") & "','P','" & StructureDate & "','" & Owner & "');"
                    End If
                Next current
            End If

            If SiblingTable.Rows.Count > 0 Then
                For Each current In SiblingTable.Rows
                    If CurrentUsersNodes.Select("NODE_FROM='" & current("Node_Num") & "' AND NODE_TO='" & intCurrentNum & "' AND LINK_TYPE='S'").Length = 0 Then
                        sql = sql & "INSERT INTO MMNODESTRUCTURE(NODE_FROM,NODE_TO,LINK_TYPE,CREATE_DATE,CREATED_BY)" & "VALUES('" & current("Node_Num") & "','" & intCurrentNum & "','S','" & StructureDate & "','" & Owner & "');"
                        sql = sql & "INSERT INTO MMNODESTRUCTURE(NODE_FROM,NODE_TO,LINK_TYPE,CREATE_DATE,CREATED_BY)" & "VALUES('" & intCurrentNum & "','" & current("Node_Num") & "','S','" & StructureDate & "','" & Owner & "');"
                    End If
                Next current
            End If


            ' If nothing was queued, control leaves the If without a Return statement, and the
            ' function returns Nothing rather than -1.
            If Not sql Is Nothing Then

                request.RequestCommand = sql
                request.RequestCommandType = CommandType.Text
                request.RequestCommit = True
                Return _Helper.ExecuteNonQueryMultiInstance(request)
            End If
        Else
            Return -1
        End If


    End Function

    '*******************************************************
    'Description: Get node Synopsis
    'Parameters : Node_Num
    'Returns    : String
    '*******************************************************
    Public Function GET_NODE_SYNOPSIS_FOR_NODE(ByVal NODE_NUM As Integer) As String
        ' Falls back to "No Synopsis" in four cases: a Nothing table, no rows, a DBNull SYNOPSIS,
        ' or an empty string. Only the first row is read.
        Dim nodeDatable As DataTable
        Dim strResult As String = "No Synopsis"
        Dim request As New DataRequest(_Provider)
        request.RequestCommand = "SEL_INFO_FOR_NODE"
        request.RequestCommandType = CommandType.StoredProcedure
        request.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.typeInteger)
        nodeDatable = _Helper.ExecuteDataTable(request)

        ' Assign the description to the result
        If Not nodeDatable Is Nothing Then
            If nodeDatable.Rows.Count > 0 Then
                If Not IsDBNull(nodeDatable.Rows(0).Item("SYNOPSIS")) Then
                    strResult = nodeDatable.Rows(0).Item("SYNOPSIS").ToString
                    If strResult = "" Then strResult = "No Synopsis"
                End If
            End If
        End If
        Return strResult
    End Function
    ''' <summary>
    ''' Assigns a brand-new table to TempNewNode on every call, discarding earlier rows. All six
    ''' columns are String, so integer node numbers and dates stored in them are converted to text.
    ''' The column names, including the spaces and the trailing dot in "Node No.", must match the
    ''' row assignments exactly.
    ''' </summary>
    Private Sub CreateTableStructure()
        Dim colNodeNumber, colDescription, colType, colStatus, ColDate As DataColumn
        Dim ColRel As DataColumn
        TempNewNode = New DataTable


        colNodeNumber = New DataColumn("Node No.")
        colNodeNumber.DataType = System.Type.GetType("System.String")
        TempNewNode.Columns.Add(colNodeNumber)

        colDescription = New DataColumn("Description")
        colDescription.DataType = System.Type.GetType("System.String")
        TempNewNode.Columns.Add(colDescription)

        colType = New DataColumn("Type")
        colType.DataType = System.Type.GetType("System.String")
        TempNewNode.Columns.Add(colType)

        colStatus = New DataColumn("Status")
        colStatus.DataType = System.Type.GetType("System.String")
        TempNewNode.Columns.Add(colStatus)

        ColDate = New DataColumn("Create Date")
        ColDate.DataType = System.Type.GetType("System.String")
        TempNewNode.Columns.Add(ColDate)

        ColRel = New DataColumn("Relation")
        ColRel.DataType = System.Type.GetType("System.String")
        TempNewNode.Columns.Add(ColRel)

    End Sub

#Region "Working with Node Type Table"

    '*******************************************************
    'Description: Get all node type
    'Parameters : None
    'Returns    : DataTable
    '*******************************************************
    Public Function SELECT_ALL_MMNODETYPE() As DataTable
        ' An empty result is turned into Nothing, so callers must test for Nothing rather than for
        ' zero rows.
        Dim Table As New DataTable
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SEL_MMNODETYPE"
        Request.RequestCommandType = CommandType.StoredProcedure
        Table = _Helper.ExecuteDataTable(Request)
        If Table Is Nothing = False AndAlso Table.Rows.Count > 0 Then
            Return Table
        Else
            Return Nothing
        End If
    End Function
    '*******************************************************
    'Description: Get active node types
    'Parameters : None
    'Returns    : DataTable
    '*******************************************************
    Public Function SELECT_ACTIVE_MMNODETYPE() As DataTable
        ' Returns the helper's table unchanged, whether empty or not, unlike
        ' SELECT_ALL_MMNODETYPE.
        Dim request As New DataRequest(_Provider)
        request.RequestCommand = "SEL_ACTIVE_NODETYPE"
        request.RequestCommandType = CommandType.StoredProcedure
        Return _Helper.ExecuteDataTable(request)
    End Function
    Public Function SELECT_MMNODETYPE_FOR_NODETYPE(ByVal TYPE_CODE As String) As IDataReader
        Dim Reader As IDataReader
        Dim request As New DataRequest(_Provider)
        request.RequestCommand = "SEL_NODETYPE_ON_TYPECODE"
        request.RequestCommandType = CommandType.StoredProcedure
        request.AddParameter("TYPE_CODE", TYPE_CODE, DataRequest.datatype.typeString)
        Reader = _Helper.ExecuteReader(request)
        ' Both branches return the same value. The reader is returned open, and the caller must
        ' close it.
        If Not Reader Is Nothing Then
            Return Reader
        Else
            Return Nothing
        End If
    End Function

    '*******************************************************
    'Description: Get creation details of a node type
    'Parameters : TYPE_CODE 
    'Returns    : String
    '*******************************************************
    Public Function GetCreationDetailsForNodeType(ByVal TYPE_CODE As String) As String
        Dim retStr As String = ""
        Dim table As New DataTable
        Dim request As New DataRequest(_Provider)
        request.RequestCommand = "SEL_NTYPE_CREATIONDETAIL"
        request.RequestCommandType = CommandType.StoredProcedure
        request.AddParameter("TYPE_CODE", TYPE_CODE, DataRequest.datatype.typeString)
        request.RequestTransactional = False
        ' Needs the helper to return a table, not Nothing, since Rows is read without a check.
        ' Example: a first row with USER_NAME X and CREATION_DETAIL Y gives "Created by X on Y".
        ' No rows give an empty string.
        table = _Helper.ExecuteDataTable(request)
        If table.Rows.Count > 0 Then
            retStr = "Created by " & table.Rows(0).Item("USER_NAME").ToString & " on " & table.Rows(0).Item("CREATION_DETAIL").ToString
        Else
            retStr = ""
        End If
        Return retStr
    End Function

    '*******************************************************
    'Description: Delete a particular node type
    'Parameters : TYPE_CODE 
    'Returns    : Integer
    '*******************************************************
    Public Function DELETE_NODETYPE(ByVal TYPE_CODE As String) As Integer
        Dim retVal As Integer = 0
        Dim request As New DataRequest(_Provider)
        request.RequestCommand = "DEL_MMNODETYPE"
        request.RequestCommandType = CommandType.StoredProcedure
        request.AddParameter("TYPE_CODE", TYPE_CODE, DataRequest.datatype.typeString)
        request.RequestTransactional = False
        ' Returns the ExecuteNonQuery result for DEL_MMNODETYPE. This method does not check
        ' whether any node still uses the type.
        retVal = _Helper.ExecuteNonQuery(request)
        Return retVal
    End Function

    '*******************************************************
    'Description: Insert node type information
    'Parameters : TYPE_CODE, TYPE_DESC, TYPE_CLASS, ACTIVE, CREATE_DATE, CREATED_BY
    'Returns    : Integer
    '*******************************************************
    Public Function INSERT_MMNODETYPE(ByVal TYPE_CODE As String, ByVal TYPE_DESC As String, ByVal TYPE_CLASS As String, ByVal ACTIVE As String, ByVal CREATE_DATE As DateTime, ByVal CREATED_BY As String) As Integer
        ' CREATED_BY is a String here, unlike the Integer creator fields on nodes. Nothing here
        ' checks for an existing code; CheckNodeTypeExists is the separate check for that.
        Dim retVal As Integer = 0
        Dim request As New DataRequest(_Provider)
        request.RequestCommand = "INS_MMNODETYPE"
        request.RequestCommandType = CommandType.StoredProcedure
        request.AddParameter("TYPE_CODE", TYPE_CODE, DataRequest.datatype.typeString)
        request.AddParameter("TYPE_DESC", TYPE_DESC, DataRequest.datatype.typeString)
        request.AddParameter("TYPE_CLASS", TYPE_CLASS, DataRequest.datatype.typeString)
        request.AddParameter("ACTIVE", ACTIVE, DataRequest.datatype.typeChar)
        request.AddParameter("CREATE_DATE", CREATE_DATE, DataRequest.datatype.typeDate)
        request.AddParameter("CREATED_BY", CREATED_BY, DataRequest.datatype.typeString)
        request.RequestTransactional = False
        retVal = _Helper.ExecuteNonQuery(request)
        Return retVal
    End Function

    '*******************************************************
    'Description: Check if node type is duplicated
    'Parameters : TYPE_CODE
    'Returns    : Boolean
    '*******************************************************
    Public Function CheckNodeTypeExists(ByVal TYPE_CODE As String) As Boolean
        Dim cnt As Integer
        Dim request As New DataRequest(_Provider)
        request.RequestCommand = "SEL_CHK_DUPLICATNODE"
        request.RequestCommandType = CommandType.StoredProcedure
        request.AddParameter("TYPE_CODE", TYPE_CODE, DataRequest.datatype.typeString)
        request.RequestTransactional = False
        ' Reads NODETYPECOUNT from the result. Any positive count returns True; zero or a negative
        ' value returns False.
        cnt = _Helper.ExecuteAndReadInteger(request, "NODETYPECOUNT")
        If cnt > 0 Then Return True
        Return False
    End Function


    '*******************************************************
    'Description: Get all node type class
    'Parameters : None
    'Returns    : DataTable
    '*******************************************************
    Public Function GetAllNodeTypeClass() As DataTable
        Dim Table As New DataTable
        Dim request As New DataRequest(_Provider)
        ' Only types with ACTIVE = 'Y' contribute a class, and DISTINCT lists each class once. An
        ' empty result becomes Nothing, as in SELECT_ALL_MMNODETYPE.
        request.RequestCommand = "SELECT DISTINCT TYPE_CLASS FROM MMNODETYPE WHERE ACTIVE ='Y'"
        request.RequestCommandType = CommandType.Text
        request.RequestTransactional = False
        Table = _Helper.ExecuteDataTable(request)
        If Table Is Nothing = False AndAlso Table.Rows.Count > 0 Then
            Return Table
        Else
            Return Nothing
        End If
    End Function

    '*******************************************************
    'Description: Update node type information
    'Parameters : TYPE_CODE, TYPE_DESC, TYPE_CLASS, ACTIVE
    'Returns    : Integer
    '*******************************************************
    Public Function UPDATE_MMNODETYPE(ByVal TYPE_CODE As String, ByVal TYPE_DESC As String, ByVal TYPE_CLASS As String, ByVal ACTIVE As String) As Integer
        ' Sends TYPE_CODE with the new description, class and active flag. Creation date and
        ' creator are not part of this request.
        Dim retVal As Integer = 0
        Dim request As New DataRequest(_Provider)
        request.RequestCommand = "UPD_MMNODETYPE"
        request.RequestCommandType = CommandType.StoredProcedure
        request.AddParameter("TYPE_CODE", TYPE_CODE, DataRequest.datatype.typeString)
        request.AddParameter("TYPE_DESC", TYPE_DESC, DataRequest.datatype.typeString)
        request.AddParameter("TYPE_CLASS", TYPE_CLASS, DataRequest.datatype.typeString)
        request.AddParameter("ACTIVE", ACTIVE, DataRequest.datatype.typeChar)
        request.RequestTransactional = False
        retVal = _Helper.ExecuteNonQuery(request)
        Return retVal

    End Function


#End Region

#Region "Drag & Drop Functioanality"

    '******************************************************************
    'Description:  Checks if the two nodes have a parent child relationship
    'Parameters :   NodeFrom & NodeTo
    'Returns    :   Integer
    '******************************************************************
    Public Function DD_GetNodeExistanceInStructure(ByVal NodeFrom As Integer, ByVal NodeTo As Integer) As Integer
        Dim request As New DataRequest(_Provider)
        request.RequestCommand = "SEL_NODE_STRUCTURE"
        request.RequestCommandType = CommandType.StoredProcedure
        ' The parameter names here are NodeFrom and NodeTo in mixed case, unlike the upper-case
        ' names used elsewhere. They must match SEL_NODE_STRUCTURE's declared names.
        request.AddParameter("NodeFrom", NodeFrom, DataRequest.datatype.typeInteger)
        request.AddParameter("NodeTo", NodeTo, DataRequest.datatype.typeInteger)
        request.RequestTransactional = False
        Dim count As Integer
        'Execute and read integer returns colum name  and value , it return value for given parameter name 
        'in this function parameter name is CNT.
        count = _Helper.ExecuteAndReadInteger(request, "CNT")
        Return count
    End Function

    '******************************************************************
    'Description:  Get the user's nodes for drag and drop
    'Parameters :   UserId
    'Returns    :   DataTable
    '******************************************************************
    Public Function DD_GetChildForBase(ByVal UserID As Integer) As DataTable
        Dim retTable As DataTable
        Dim request As New DataRequest(_Provider)

        request.RequestCommand = "SEL_USER_NODES_DRAGDROP"
        request.RequestCommandType = CommandType.StoredProcedure
        ' The only filter is the owner, sent with the transaction flag off. The table is returned
        ' as the helper produced it.
        request.AddParameter("OWNED_BY", UserID, DataRequest.datatype.typeInteger)
        request.RequestTransactional = False
        retTable = _Helper.ExecuteDataTable(request)
        Return retTable
    End Function

    '******************************************************************
    'Description:  Join parent sub routine
    'Parameters :   NodeFrom & NodeTo 
    'Returns    :   Integer
    '******************************************************************
    Public Function DD_JOINPARENTS(ByVal NodeFrom As Integer, ByVal NodeTo As Integer, ByVal CreatedBy As Integer) As Integer
        ' DD_JOINPARENTS, DD_ADDSIBLING and DD_CHANGEPARENTS share one shape: three integers are
        ' sent to a procedure with the transaction flag off, and the ExecuteNonQuery result is
        ' returned. All link logic for these three lives in their procedures, not here.
        Dim request As New DataRequest(_Provider)
        request.RequestCommand = "INS_JOINPARENTS"
        request.RequestCommandType = CommandType.StoredProcedure
        request.AddParameter("NODEFROM", NodeFrom, DataRequest.datatype.typeInteger)
        request.AddParameter("NODETO", NodeTo, DataRequest.datatype.typeInteger)
        request.AddParameter("CREATEDBY", CreatedBy, DataRequest.datatype.typeInteger)
        request.RequestTransactional = False
        Dim retval As Integer
        retval = _Helper.ExecuteNonQuery(request)
        Return retval
    End Function
    '******************************************************************
    'Description:  Add sibling
    'Parameters :   NodeFrom & NodeTo 
    'Returns    :   Integer
    '******************************************************************
    Public Function DD_ADDSIBLING(ByVal NodeFrom As Integer, ByVal NodeTo As Integer, ByVal CreatedBy As Integer) As Integer
        Dim request As New DataRequest(_Provider)
        ' The same shape as DD_JOINPARENTS, with only the procedure name changed.
        request.RequestCommand = "INS_SIBLING"
        request.RequestCommandType = CommandType.StoredProcedure
        request.AddParameter("NODEFROM", NodeFrom, DataRequest.datatype.typeInteger)
        request.AddParameter("NODETO", NodeTo, DataRequest.datatype.typeInteger)
        request.AddParameter("CREATEDBY", CreatedBy, DataRequest.datatype.typeInteger)
        request.RequestTransactional = False
        Dim retval As Integer
        retval = _Helper.ExecuteNonQuery(request)
        Return retval
    End Function

    '******************************************************************
    'Description:  change the parents
    'Parameters :   NodeFrom & NodeTo 
    'Returns    :   Integer
    '******************************************************************
    Public Function DD_CHANGEPARENTS(ByVal NodeFrom As Integer, ByVal NodeTo As Integer, ByVal CreatedBy As Integer) As Integer
        Dim request As New DataRequest(_Provider)
        ' The same shape again. The single procedure call carries whatever delete and insert work
        ' the drag-and-drop change needs.
        request.RequestCommand = "DEL_INS_CHANGEPARENT"
        request.RequestCommandType = CommandType.StoredProcedure
        request.AddParameter("NODEFROM", NodeFrom, DataRequest.datatype.typeInteger)
        request.AddParameter("NODETO", NodeTo, DataRequest.datatype.typeInteger)
        request.AddParameter("CREATEDBY", CreatedBy, DataRequest.datatype.typeInteger)
        request.RequestTransactional = False
        Dim retval As Integer
        retval = _Helper.ExecuteNonQuery(request)
        Return retval
    End Function
#End Region

#Region "Copy Feature for grouping Functionality B"
    '******************************************************************
    'Description:  Create a node and establish a parent-child relationship
    'Parameters :   Parent Node, Node Desc and Type, Owner and LoggedUser
    'Returns    :   Integer
    '******************************************************************
    Public Function CREATENODEANDRELATION(ByVal ParentNode As Integer, ByVal Description As String, ByVal Type As String, ByVal Owner As String, ByVal LoggedUser As String, ByVal CreateDate As Date)
        ' The return type is undeclared, so the caller receives an Object holding NodeID; -1 means
        ' no node and no links were created. Owner and LoggedUser are Strings passed into Integer
        ' parameters and converted implicitly, so non-numeric text throws InvalidCastException.
        Dim NodeID As Integer
        ' The node's own create date and its TempNewNode date both use Now(). The CreateDate
        ' argument is used only for the two link rows.
        NodeID = INSERT_MMNODES_GET_IDENTITY(Description, Type, Nothing, "A", Now(), LoggedUser, Owner, Nothing, Nothing)

        If NodeID <> -1 Then
            Dim NewNode As DataRow
            CreateTableStructure()
            NewNode = TempNewNode.NewRow
            NewNode("Description") = Description
            NewNode("Type") = Type
            NewNode("Status") = "Active"
            NewNode("Create Date") = Now()
            NewNode("Node No.") = NodeID
            NewNode("Relation") = "Child"
            TempNewNode.Rows.Add(NewNode)
            ' Writes (ParentNode, NodeID, 'P') and (NodeID, ParentNode, 'C'); for example, parent
            ' 10 and new node 58 give (10,58,'P') and (58,10,'C'). The results of both calls are
            ' ignored, so a failed link still returns the new NodeID.
            INSERT_MMNODESTRUCTURE(ParentNode, NodeID, "P", CreateDate, LoggedUser)
            INSERT_MMNODESTRUCTURE(NodeID, ParentNode, "C", CreateDate, LoggedUser)
        End If
        Return NodeID
    End Function
#End Region

#Region "Status... Status module used through out"
    Public Function ProcessNodeStatusRequest(ByVal REQUEST_NODE_NUM As Integer) As Integer
        ' For each non-deleted node linked one level down, deletes any existing status alert for
        ' that node's owner and writes a fresh one when the owner is active. A -1 from any delete
        ' or insert stops the walk. Exceptions are swallowed, so the return value is the last
        ' result assigned, or 0 if none was.
        Try
            Dim alertdesc As String
            Dim result As Integer
            Dim dt_childs As DataTable
            dt_childs = SELECT_ONE_LEVEL_CHILDS(REQUEST_NODE_NUM)
            If Not dt_childs Is Nothing Then
                If dt_childs.Rows.Count > 0 Then
                    Dim drow As DataRow
                    For Each drow In dt_childs.Rows
                        Dim nodedesc As String
                        ' Rows come from SELECT_ONE_LEVEL_CHILDS, so NODE_TO holds the linked
                        ' node's number.
                        Dim dt_nodedetail As DataTable = SEL_NODE_DESC_FOR_NODE_STATUS(drow("NODE_TO"))
                        If Not dt_nodedetail Is Nothing Then
                            Dim userToAlert As String
                            Dim user_nodenum As Integer ' To get nodenumber which is connected with userid
                            ' Only the first row of the node information is read. An empty table
                            ' throws IndexOutOfRangeException, which the outer Catch swallows,
                            ' ending the loop early.
                            userToAlert = dt_nodedetail.Rows(0)("OWNED_BY")
                            nodedesc = dt_nodedetail.Rows(0)("NODE_DESC")
                            user_nodenum = dt_nodedetail.Rows(0)("NODE_NUM")

                            Dim alertExists As Boolean
                            ' The alert key is the linked node's number as text together with its
                            ' owner. Deleting an existing alert first means the insert below
                            ' replaces it rather than adding a second one.
                            alertExists = ALERT_EXISTS_FOR_NODE_STATUS(user_nodenum.ToString, userToAlert)
                            If alertExists = True Then
                                result = DELETE_ALERT_FOR_NODE_STATUS(user_nodenum.ToString, userToAlert)
                                ' Only -1 stops processing. A delete that removes zero rows
                                ' continues to the insert.
                                If result = -1 Then
                                    ProcessNodeStatusRequest = result
                                    GoTo EXIT_FUN
                                End If
                            End If


                            Dim dt_userdetail As DataTable
                            dt_userdetail = SELECT_USER_DETAIL_FOR_USER(CInt(userToAlert))
                            If Not dt_userdetail Is Nothing Then
                                ' Inactive owners get no new alert, but their old one was already
                                ' deleted above.
                                If dt_userdetail.Rows(0)("USER_ACTIVE").ToString = "Y" Then
                                    ' Example: node 42 with description "Design review" gives
                                    ' "Please provide current state of play for Node 42 - Design
                                    ' review".
                                    alertdesc = "Please provide current state of play for Node " & user_nodenum & " - " & nodedesc
                                    result = INSERT_ALERT_FOR_NODE_STATUS(user_nodenum.ToString, userToAlert, alertdesc)
                                    If result = -1 Then
                                        ProcessNodeStatusRequest = result
                                        GoTo EXIT_FUN
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
            End If
            ' With no linked rows, result stays 0. GoTo EXIT_FUN jumps past this line, so an
            ' earlier -1 is kept as the return value.
            ProcessNodeStatusRequest = result
EXIT_FUN:
        Catch ex As Exception
        End Try
    End Function
    'Select one level down childs
    Private Function SELECT_ONE_LEVEL_CHILDS(ByVal NODE_NUM As Integer) As DataTable
        ' Selects links from NODE_NUM with type 'P', joined to their target nodes, excluding
        ' targets whose status is 'D'. Example: links (10,57,'P') and (10,58,'P'), with node 58 in
        ' status 'D', give one row, for 57.
        Dim dt As DataTable = Nothing
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SELECT * FROM MMNODESTRUCTURE NS, MMNODES ND WHERE NS.NODE_FROM = " & NODE_NUM & " AND LINK_TYPE = 'P' AND NS.NODE_TO = ND.NODE_NUM AND ND.NODE_STATUS NOT IN ('D')"
        Request.RequestCommandType = CommandType.Text
        dt = _Helper.ExecuteDataTable(Request)

        Return dt
    End Function
    'Select node owner id for one node
    Public Function SELECT_NODE_DETAIL_FOR_NODE(ByVal NODE_NUM As Integer) As DataTable
        Dim dt As DataTable = Nothing
        Dim Request As New DataRequest(_Provider)
        ' Sends the node number to SEL_NODES_INFO and returns the table without checking it for
        ' Nothing or rows.
        Request.RequestCommand = "SEL_NODES_INFO"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.typeInteger)
        dt = _Helper.ExecuteDataTable(Request)
        Return dt
    End Function
    'Select user information for nodeowenerid
    Public Function SELECT_USER_DETAIL_FOR_USER(ByVal USER_ID As String) As DataTable
        Dim dt As DataTable = Nothing
        Dim Request As New DataRequest(_Provider)
        ' CInt runs before the query, so a non-numeric USER_ID throws InvalidCastException and no
        ' SQL is sent. Only digits reach the statement text.
        Request.RequestCommand = "SELECT * FROM MMUSER WHERE USER_ID = " & CInt(USER_ID)
        Request.RequestCommandType = CommandType.Text
        dt = _Helper.ExecuteDataTable(Request)
        Return dt
    End Function
    'Check if alert exits of node status for child
    Public Function ALERT_EXISTS_FOR_NODE_STATUS(ByVal ALERT_REF As String, ByVal USER_ID As Integer) As Boolean
        ' Starts True and becomes False only when a table came back with zero rows. A Nothing
        ' table from the helper therefore reports an alert as existing, and the caller then
        ' attempts a delete.
        Dim retVal As Boolean = True
        Dim dt As DataTable = Nothing
        Dim Request As New DataRequest(_Provider)
        ' ALERT_TYPE 'S' restricts the check to the alert kind this region writes and deletes.
        ' Quotes in ALERT_REF are doubled.
        Request.RequestCommand = "SELECT * FROM MMALERTS WHERE ALERT_REF = '" & Replace(ALERT_REF, "'", "''") & "' AND ALERT_TYPE='S' AND USER_ID = " & USER_ID
        Request.RequestCommandType = CommandType.Text
        dt = _Helper.ExecuteDataTable(Request)
        If Not dt Is Nothing Then
            If dt.Rows.Count = 0 Then
                retVal = False
            End If
        End If
        Return retVal
    End Function
    'Delte all alert with ALERT_REF = nodenum and USER_ID = userid
    Public Function DELETE_ALERT_FOR_NODE_STATUS(ByVal ALERT_REF As String, ByVal USER_ID As Integer) As Integer
        Dim retVal As Integer
        Dim Request As New DataRequest(_Provider)
        ' Uses the same key and type as ALERT_EXISTS_FOR_NODE_STATUS, so it removes exactly the
        ' rows that check would find.
        Request.RequestCommand = "DELETE FROM MMALERTS WHERE ALERT_REF = '" & Replace(ALERT_REF, "'", "''") & "' AND ALERT_TYPE='S' AND USER_ID = " & USER_ID
        Request.RequestCommandType = CommandType.Text
        retVal = _Helper.ExecuteNonQuery(Request)
        ' If retVal is > 0 the delete is successfully performed
        Return retVal
    End Function
    'Store alert in MMALERTS
    Public Function INSERT_ALERT_FOR_NODE_STATUS(ByVal ALERT_REF As String, ByVal USER_ID As Integer, ByVal ALERT_DESC As String) As Integer
        Dim result As Integer
        Dim strsql As String
        ' In this format string, '/' is the current culture's date separator, not a literal slash.
        ' The ninth of March gives 03 and 09 separated by that character, followed by the
        ' four-digit year.
        Dim currentdate As String = Format(Now, "MM/dd/yyyy")
        Dim Request As New DataRequest(_Provider)
        strsql = "INSERT INTO MMALERTS(ALERT_REF, ALERT_TYPE, USER_ID, ALERT_DESC, CREATE_DATE, VERSION) VALUES ("
        ' Single quotes in the text values are doubled. USER_ID is an Integer and goes in
        ' unquoted.
        strsql = strsql & "'" & Replace(ALERT_REF, "'", "''") & "',"
        strsql = strsql & "'" & "S" & "',"
        strsql = strsql & "" & USER_ID & ","
        strsql = strsql & "'" & Replace(ALERT_DESC, "'", "''") & "',"
        strsql = strsql & "'" & currentdate & "',"
        strsql = strsql & "'" & "" & "')"
        Request.RequestCommand = strsql
        Request.RequestCommandType = CommandType.Text
        result = _Helper.ExecuteNonQuery(Request)
        Return result
    End Function

    'Get node status history for a node
    Public Function SELECT_NODE_STATUS_FOR_NODE(ByVal NODE_NUM As Integer) As DataTable
        Dim dt As DataTable = Nothing
        Dim Request As New DataRequest(_Provider)
        ' Sends the same procedure and parameter as GET_NODE_STATUS_FOR_NODE, so the two methods
        ' return the same kind of table.
        Request.RequestCommand = "SEL_NODE_STATUS_FOR_NODE"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.typeInteger)
        dt = _Helper.ExecuteDataTable(Request)
        Return dt
    End Function
    Public Function GET_NODE_STATUS_FOR_NODE(ByVal NODE_NUM As Integer) As DataTable
        Dim dt As DataTable = Nothing
        Dim Request As New DataRequest(_Provider)
        ' Identical request to SELECT_NODE_STATUS_FOR_NODE.
        Request.RequestCommand = "SEL_NODE_STATUS_FOR_NODE"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.typeInteger)
        dt = _Helper.ExecuteDataTable(Request)
        Return dt
    End Function

    'Select node desc from nodenum
    Public Function SEL_NODE_DESC_FOR_NODE_STATUS(ByVal NODE_NUM As Integer) As DataTable
        Dim dt As DataTable = Nothing
        Dim Request As New DataRequest(_Provider)
        ' Uses the procedure shared with GET_NODE_SYNOPSIS_FOR_NODE. ProcessNodeStatusRequest
        ' reads OWNED_BY, NODE_DESC and NODE_NUM from the first row of this table.
        Request.RequestCommand = "SEL_INFO_FOR_NODE"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.typeInteger)
        dt = _Helper.ExecuteDataTable(Request)
        Return dt
    End Function

    Public Function SEL_SUB_NODE_STATUS_FOR_NODE(ByVal NODE_NUM As Integer, ByVal STATUS_DATE As String) As DataTable
        Dim dt As DataTable = Nothing
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SEL_SUB_NOD_STAT_FOR_NODE"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.typeInteger)
        ' STATUS_DATE is sent as varchar text, so the caller must format the date the way the
        ' procedure expects.
        Request.AddParameter("STATUS_DATE", STATUS_DATE, DataRequest.datatype.typeVarChar)
        dt = _Helper.ExecuteDataTable(Request)
        Return dt
    End Function

    Public Function INS_UPD_NODE_STATUS_FOR_NODE(ByVal NODE_NUM As Integer, ByVal STATUS_DATE As String, ByVal STATUS_BY As Integer, ByVal STATUS As String, ByVal ACTION As String) As Integer
        Dim Result As Integer
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "INS_UPD_NODE_STAT_FOR_NODE"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.typeInteger)
        Request.AddParameter("STATUS_DATE", STATUS_DATE, DataRequest.datatype.typeString)
        Request.AddParameter("STATUS_BY", STATUS_BY, DataRequest.datatype.typeInteger)
        Request.AddParameter("STATUS", STATUS, DataRequest.datatype.typeText)
        ' ACTION is sent as a string alongside the status fields. How it is used is decided inside
        ' INS_UPD_NODE_STAT_FOR_NODE.
        Request.AddParameter("ACTION", ACTION, DataRequest.datatype.typeString)
        Result = _Helper.ExecuteNonQuery(Request)
        Return Result
    End Function

    Public Function IS_NODE_STATUS_EXISTS_FOR_NODE(ByVal NODE_NUM As Integer, ByVal STATUS_DATE As String) As Boolean
        Dim dt As DataTable = Nothing
        Dim Request As New DataRequest(_Provider)
        Dim retVal As Boolean = False
        Request.RequestCommand = "SEL_NOD_STAT_FOR_NODE"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.typeInteger)
        Request.AddParameter("STATUS_DATE", STATUS_DATE, DataRequest.datatype.typeString)
        dt = _Helper.ExecuteDataTable(Request)
        ' Returns True only when a table came back and holds at least one row; Nothing or an empty
        ' table gives False.
        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                retVal = True
            End If
        End If
        Return retVal
    End Function

    'Select node parent for one node
    Public Function SEL_NODE_STATUS_PARENT_FOR_NODE(ByVal NODE_NUM As Integer) As DataTable
        Dim strsql As String
        Dim dt As DataTable = Nothing
        Dim Request As New DataRequest(_Provider)
        ' Mirrors SELECT_ONE_LEVEL_CHILDS in the other direction: it selects rows whose NODE_TO is
        ' this node with type 'P', joined on NODE_FROM, and adds that node's OWNED_BY. Nodes in
        ' status 'D' are excluded.
        strsql = "SELECT NS.*, ND.OWNED_BY FROM MMNODESTRUCTURE NS, MMNODES ND WHERE NODE_TO =" & NODE_NUM & " AND LINK_TYPE ='P' AND NS.NODE_FROM = ND.NODE_NUM AND ND.NODE_STATUS NOT IN ('D')"
        Request.RequestCommand = strsql
        Request.RequestCommandType = CommandType.Text
        dt = _Helper.ExecuteDataTable(Request)
        Return dt
    End Function
#End Region


End Class
