''' <summary>
''' ISQLDataHelper through System.Data.SqlClient, the SQL Server counterpart of
''' ElreRex.OracleDataHelper: failures are stored on the request's RequestException instead of
''' being thrown, and the non-query calls return -1 on failure.
''' </summary>
Public NotInheritable Class SQLDataHelper
    Implements ISQLDataHelper

    ''' <summary>
    ''' Backing field of ConnectionString; every method that opens a connection reads it at that
    ''' moment, so a change applies from the next call on.
    ''' </summary>
    Private SqlConnectionString As String
    Public Property ConnectionString() As String Implements ISQLDataHelper.ConnectionString
        Get
            Return SqlConnectionString
        End Get
        Set(ByVal value As String)
            SqlConnectionString = value
        End Set
    End Property

    ''' <summary>
    ''' These persist between calls only for ExecuteNonQueryMultiInstance, from its begin call
    ''' until the commit or a failure.
    ''' </summary>
    Private Connection As SqlConnection
    ''' <summary>
    ''' Each call that opens a connection overwrites these fields, so one instance runs one call, or
    ''' one multi-instance sequence, at a time.
    ''' </summary>
    Private Command As SqlCommand
    Private Transaction As SqlTransaction

    ''' <summary>
    ''' Tests the given string, not ConnectionString; only a SqlException from Open becomes False,
    ''' any other exception reaches the caller, and Using closes the connection either way.
    ''' </summary>
    Public Function TestConnectionString(ByVal ConnString As String) As Boolean Implements ISQLDataHelper.TestConnectionString
        Using con As New SqlConnection(ConnString)
            Try
                con.Open()
                Return True
            Catch ex As SqlException
                Return False
            End Try
        End Using
    End Function

    ''**************************************************
    ''* Open a connection and bind the request to a new command
    ''*
    ''**************************************************
    Private Sub OpenCommand(ByVal request As DataRequest)
        ' Replaces the shared fields on every call without releasing the old ones, so each caller
        ' pairs this with CloseCommand, in Finally or on failure.
        Connection = New SqlConnection(ConnectionString)
        Command = New SqlCommand
        Connection.Open()
        Command.Connection = Connection
        Command.CommandText = request.RequestCommand
        Command.CommandType = request.RequestCommandType
        AddParameters(request)
    End Sub

    Private Sub AddParameters(ByVal request As DataRequest)
        For Each p As DataRequest.Parameter In request.RequestParameters
            ' A parameter whose ParamValue is Nothing is sent as DBNull, and its type comes from
            ' CheckDatatype, so a long parameter, for example, goes as VarChar.
            Command.Parameters.Add(p.ParamName, CheckDatatype(p.ParamType)).Value = If(p.ParamValue, DBNull.Value)
        Next
    End Sub

    Private Sub CloseCommand()
        ' The Nothing checks cover a failure inside OpenCommand before both fields are set, and
        ' the state check lets an already closed connection pass.
        If Connection IsNot Nothing AndAlso Connection.State <> ConnectionState.Closed Then
            Connection.Close()
        End If
        If Command IsNot Nothing Then Command.Dispose()
        If Connection IsNot Nothing Then Connection.Dispose()
    End Sub

    ''' <summary>
    ''' On failure the DataSet comes back empty or partly filled, never Nothing, so callers check
    ''' request.RequestException to tell a failure from an empty result.
    ''' </summary>
    Public Function ExecuteDataSet(ByVal request As DataRequest) As DataSet Implements ISQLDataHelper.ExecuteDataSet
        Dim ds As New DataSet
        Try
            OpenCommand(request)
            Using da As New SqlDataAdapter(Command)
                da.Fill(ds)
            End Using
        Catch ex As Exception
            request.RequestException = ex
        Finally
            CloseCommand()
        End Try
        Return ds
    End Function

    Public Function ExecuteDataTable(ByVal request As DataRequest) As DataTable Implements ISQLDataHelper.ExecuteDataTable
        Dim tb As New DataTable
        Try
            OpenCommand(request)
            Using da As New SqlDataAdapter(Command)
                da.Fill(tb)
            End Using
        Catch ex As Exception
            ' Same contract as ExecuteDataSet: the caller still gets a table, empty or partial.
            request.RequestException = ex
        Finally
            CloseCommand()
        End Try
        Return tb
    End Function

    ''' <summary>
    ''' On success the connection stays open for the returned reader and closes with it. On
    ''' failure the caller gets Nothing.
    ''' </summary>
    Public Function ExecuteReader(ByVal request As DataRequest) As IDataReader Implements ISQLDataHelper.ExecuteReader
        Try
            OpenCommand(request)
            ' CloseConnection ties the connection to the reader, so closing the reader closes it;
            ' the fields still refer to both until the next call replaces them.
            Return Command.ExecuteReader(CommandBehavior.CloseConnection)
        Catch ex As Exception
            request.RequestException = ex
            CloseCommand()
            Return Nothing
        End Try
    End Function

    Public Function ExecuteAndReadString(ByVal request As DataRequest, ByVal fieldName As String) As String Implements ISQLDataHelper.ExecuteAndReadString
        ' Stays empty when no row comes back or the call fails, so an empty string can mean no
        ' value as well as an empty field.
        Dim fieldValue As String = ""
        Try
            OpenCommand(request)
            Using dr As SqlDataReader = Command.ExecuteReader
                If dr.Read Then fieldValue = dr.Item(fieldName)
            End Using
        Catch ex As Exception
            request.RequestException = ex
        Finally
            CloseCommand()
        End Try
        Return fieldValue
    End Function

    Public Function ExecuteAndReadInteger(ByVal request As DataRequest, ByVal fieldName As String) As Integer Implements ISQLDataHelper.ExecuteAndReadInteger
        ' Stays -1 when there is no row, when the call fails, or when the field cannot convert to
        ' Integer; only RequestException tells these apart from a stored -1.
        Dim fieldValue As Integer = -1
        Try
            OpenCommand(request)
            Using dr As SqlDataReader = Command.ExecuteReader
                If dr.Read Then fieldValue = dr.Item(fieldName)
            End Using
        Catch ex As Exception
            request.RequestException = ex
        Finally
            CloseCommand()
        End Try
        Return fieldValue
    End Function

    Public Function ExecuteAndReadBoolean(ByVal request As DataRequest, ByVal fieldName As String) As Boolean Implements ISQLDataHelper.ExecuteAndReadBoolean
        Dim fieldValue As Boolean
        Try
            OpenCommand(request)
            Using dr As SqlDataReader = Command.ExecuteReader
                ' With no row the result is True, while a failure leaves the default False.
                fieldValue = If(dr.Read, dr.Item(fieldName), True)
            End Using
        Catch ex As Exception
            request.RequestException = ex
        Finally
            CloseCommand()
        End Try
        Return fieldValue
    End Function

    Public Function ExecuteNonQuery(ByVal request As DataRequest) As Integer Implements ISQLDataHelper.ExecuteNonQuery
        Dim iResult As Integer
        Try
            OpenCommand(request)
            If request.RequestTransactional Then
                Transaction = Connection.BeginTransaction
                Command.Transaction = Transaction
            End If
            iResult = Command.ExecuteNonQuery
            If request.RequestTransactional Then Transaction.Commit()
        Catch ex As Exception
            request.RequestException = ex
            ' Transaction may still hold an earlier call's transaction; a committed or rolled-back
            ' SqlTransaction has no Connection, so this check skips a rollback that would throw.
            If request.RequestTransactional AndAlso Transaction IsNot Nothing AndAlso Transaction.Connection IsNot Nothing Then Transaction.Rollback()
            iResult = -1
        Finally
            CloseCommand()
        End Try
        Return iResult
    End Function

    ''' <summary>
    ''' A transactional sequence: the begin call opens the connection and transaction, later calls
    ''' reuse them, and the commit call ends both. A failure rolls back the whole sequence.
    ''' </summary>
    Public Function ExecuteNonQueryMultiInstance(ByVal request As DataRequest) As Integer Implements ISQLDataHelper.ExecuteNonQueryMultiInstance
        Dim iResult As Integer
        Try
            ' A non-transactional request, or the begin request of a sequence, opens a fresh
            ' connection; every other transactional request reuses the one the previous call left
            ' open.
            If Not request.RequestTransactional Or request.RequestTransBegin Then
                Connection = New SqlConnection(ConnectionString)
                Command = New SqlCommand
                Connection.Open()
                Command.Connection = Connection
                If request.RequestTransactional Then
                    Transaction = Connection.BeginTransaction
                    Command.Transaction = Transaction
                End If
            End If
            Command.CommandText = request.RequestCommand
            Command.CommandType = request.RequestCommandType
            ' The command object is reused across a sequence, so the previous request's parameters
            ' are removed before this request's are added.
            Command.Parameters.Clear()
            AddParameters(request)
            ' The result is the first column of the first row, converted to Integer, not a count
            ' of affected rows.
            iResult = Command.ExecuteScalar
            ' A transactional request without RequestCommit leaves the transaction and the
            ' connection open for the next call of the sequence.
            If request.RequestTransactional And request.RequestCommit Then
                Transaction.Commit()
                Connection.Close()
            ElseIf Not request.RequestTransactional Then
                Connection.Close()
            End If
        Catch ex As Exception
            request.RequestException = ex
            ' Rolls back everything since the begin call and closes the connection, so after a
            ' failure the next transactional request must be a begin call.
            If request.RequestTransactional AndAlso Transaction IsNot Nothing AndAlso Transaction.Connection IsNot Nothing Then Transaction.Rollback()
            If Connection IsNot Nothing Then Connection.Close()
            iResult = -1
        End Try
        Return iResult
    End Function

    ''' <summary>
    ''' Runs every request of the list in one transaction on one connection. On failure nothing is
    ''' written, -1 is returned and the error is recorded on the first request.
    ''' </summary>
    Public Function ExecuteNonQueryTransactional(ByVal TransactionItems As ArrayList) As Integer Implements ISQLDataHelper.ExecuteNonQueryTransactional
        Dim iResult As Integer
        ' Cleared first so that the rollback in Catch never touches a transaction an earlier call
        ' left in the field.
        Transaction = Nothing
        Try
            Connection = New SqlConnection(ConnectionString)
            Connection.Open()
            Transaction = Connection.BeginTransaction
            For Each request As DataRequest In TransactionItems
                ' Each request gets its own command on the one shared connection and transaction.
                Command = New SqlCommand(request.RequestCommand, Connection, Transaction)
                Command.CommandType = request.RequestCommandType
                AddParameters(request)
                ' Sums the counts the statements report, e.g. requests touching 3 and 1 rows give
                ' 4.
                iResult += Command.ExecuteNonQuery
                Command.Dispose()
            Next
            Transaction.Commit()
        Catch ex As Exception
            ' The error always goes on the first request, whichever request failed.
            CType(TransactionItems(0), DataRequest).RequestException = ex
            If Transaction IsNot Nothing Then Transaction.Rollback()
            iResult = -1
        Finally
            ' Closes the connection and disposes the last command a second time; an empty list
            ' commits an empty transaction and returns 0.
            CloseCommand()
        End Try
        Return iResult
    End Function

    Public Function CheckDatatype(ByVal dtype As DataRequest.datatype) As SqlDbType
        Select Case dtype
            Case DataRequest.datatype._Integer
                Return SqlDbType.Int
            Case DataRequest.datatype._Clob_Text
                Return SqlDbType.Text
            Case DataRequest.datatype._BLob_Image
                Return SqlDbType.Image
            Case DataRequest.datatype._Date
                Return SqlDbType.DateTime
            Case DataRequest.datatype._Char
                Return SqlDbType.Char
            Case DataRequest.datatype._nvarchar
                Return SqlDbType.NVarChar
            Case DataRequest.datatype.typeboolean
                Return SqlDbType.Variant
        End Select
        ' Any type not listed above, such as varchar, long or datetime, is sent as VarChar.
        Return SqlDbType.VarChar
    End Function

End Class
