' Runs Oracle SQL and stored procedures described by DataRequest objects through ODP.NET. Results
' come back as a DataSet, a DataTable, an open reader, one field read as String, Integer or
' Boolean, or a row count. Each Execute method opens a connection from ConnectionString and copies
' the request's parameters onto a command, typing them through CheckDatatype and using
' EmptyDataValue for missing values. The query methods then append an output ref cursor named
' p_cursor, which the called procedure must open. The Connection, Command and Transaction fields
' are shared by the Execute methods, and ExecuteNonQueryMultiInstance relies on them staying alive
' between calls so that several requests can share one transaction.
Imports Oracle.DataAccess.Client
Imports Oracle.DataAccess.Types
Imports MM_DataRequest
Imports System.IO

''' <summary>
''' Each call keeps its connection, command and transaction in instance fields, so one instance must
''' not serve overlapping calls. Every Execute method replaces those fields with new objects, except
''' ExecuteNonQueryMultiInstance's later calls in a sequence. Failures are stored on the request's
''' RequestException instead of being thrown, so callers must check it after each call.
''' </summary>
Public NotInheritable Class OracleDataHelper
    Implements IOracleDataHelper


    ''' <summary>
    ''' To Set or Retreive the connection string
    ''' </summary>
    ''' <value>
    ''' </value>
    ''' <returns>
    ''' </returns>
    ''' <remarks>
    ''' </remarks>
    Private OracleConnectionString As String
    ''' <summary>
    ''' Read by every Execute method when it opens its connection, so it must be set before the
    ''' first call. TestConnectionString neither reads nor sets it, so a string that passes the test
    ''' must still be assigned here.
    ''' </summary>
    Public Property ConnectionString() As String Implements IOracleDataHelper.ConnectionString
        Get
            Return OracleConnectionString
        End Get
        Set(ByVal value As String)
            OracleConnectionString = value
        End Set
    End Property

    ''' <summary>
    ''' To test the connection string
    ''' If connection Successful Then return True
    ''' Otherwise return False
    ''' </summary>
    ''' <param name="ConnString"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TestConnectionString(ByVal ConnString As String) As Boolean Implements IOracleDataHelper.TestConnectionString
        Dim Result As Boolean = False
        Dim Con As OracleConnection

        ' A local connection, so testing leaves the shared Connection field and ConnectionString
        ' untouched. The constructor runs outside the Try, so anything it throws reaches the
        ' caller directly.
        Con = New OracleConnection(ConnString)

        Try
            Con.Open()
            Result = True

        Catch ex As OracleException
            ' Only OracleException is turned into False. Any other exception type still runs the
            ' Finally block and then leaves the method.
            Result = False

        Finally
            ' Runs whether Open succeeded or not, so the test never leaves a connection open.
            Con.Close()
            Con.Dispose()

        End Try

        Return Result
    End Function

    ''' <summary>
    ''' Replaced at the start of each Execute call. A reader returned by ExecuteReader keeps using
    ''' the connection it was opened on, even after a later call replaces this field.
    ''' </summary>
    Private Connection As OracleConnection
    Private Command As OracleCommand
    ''' <summary>
    ''' Assigned only by ExecuteNonQuery, ExecuteNonQueryMultiInstance and
    ''' ExecuteNonQueryTransactional. The query methods neither read nor reset it.
    ''' </summary>
    Private Transaction As OracleTransaction

    ''**************************************************
    ''* Retrieve data as a DataSet object
    ''*
    ''**************************************************
    Public Function ExecuteDataSet(ByVal request As DataRequest) As DataSet Implements IOracleDataHelper.ExecuteDataSet

        ' Starts as Nothing so the Finally block can tell whether the adapter was ever created
        ' before it disposes it.
        Dim da As OracleDataAdapter = Nothing
        Dim ds As New DataSet

        Try
            Connection = New OracleConnection
            Command = New OracleCommand

            Connection.ConnectionString = ConnectionString
            Connection.Open()
            Command.Connection = Connection
            Command.CommandText = request.RequestCommand
            Command.CommandType = request.RequestCommandType

            ' Each parameter is added by name with the Oracle type from CheckDatatype. A Nothing
            ' value is replaced by the typed null from EmptyDataValue, so the database receives
            ' NULL of the bound type. ODP.NET binds by position unless BindByName is set, and it
            ' is not set here, so parameters must be listed in the procedure's own order.
            If request.RequestParameters.Count > 0 Then

                For Each p As DataRequest.Parameter In request.RequestParameters

                    If p.ParamValue Is Nothing Then
                        Command.Parameters.Add(p.ParamName, Me.CheckDatatype(p.ParamType)).Value = Me.EmptyDataValue(p.ParamType)

                    Else
                        Command.Parameters.Add(p.ParamName, Me.CheckDatatype(p.ParamType)).Value = p.ParamValue

                    End If
                Next
            End If

            ' Always pass the cursor to PL/SQL as an out parameter with 
            ' data type of OracleDbType.RefCursor
            Command.Parameters.Add("p_cursor", OracleDbType.RefCursor)
            ' p_cursor is added after the request's parameters, so with positional binding it must
            ' be the procedure's last parameter, declared as an OUT SYS_REFCURSOR.
            Command.Parameters("p_cursor").Direction = ParameterDirection.Output

            da = New OracleDataAdapter(Command)
            ' The adapter runs the command and reads the ref cursor into the DataSet. On failure
            ' the DataSet is still returned, so the caller learns of the error only through
            ' request.RequestException.
            da.Fill(ds)

        Catch ex As OracleException
            request.RequestException = ex

        Catch ex As Exception
            request.RequestException = ex

        Finally
            ' The state is checked because Open may have thrown, leaving the connection Closed.
            If Connection.State = ConnectionState.Open Then
                Connection.Close()
            End If
            Command.Dispose()
            If da IsNot Nothing Then
                da.Dispose()
            End If
            Connection.Dispose()

        End Try
        Return ds
    End Function

    ''**************************************************
    ''* Retrieve data as a DataTable object
    ''*
    ''**************************************************
    Public Function ExecuteDataTable(ByVal request As DataRequest) As System.Data.DataTable Implements IOracleDataHelper.ExecuteDataTable
        Dim da As OracleDataAdapter = Nothing
        Dim tb As New DataTable

        Try
            Connection = New OracleConnection
            Command = New OracleCommand

            Connection.ConnectionString = ConnectionString
            Connection.Open()
            Command.Connection = Connection
            Command.CommandText = request.RequestCommand
            Command.CommandType = request.RequestCommandType

            If request.RequestParameters.Count > 0 Then

                For Each p As DataRequest.Parameter In request.RequestParameters

                    If p.ParamValue Is Nothing Then
                        Command.Parameters.Add(p.ParamName, Me.CheckDatatype(p.ParamType)).Value = Me.EmptyDataValue(p.ParamType)

                    Else
                        Command.Parameters.Add(p.ParamName, Me.CheckDatatype(p.ParamType)).Value = p.ParamValue

                    End If
                Next
            End If

            ' Always pass the cursor to PL/SQL as an out parameter with 
            ' data type of OracleDbType.RefCursor
            Command.Parameters.Add("p_cursor", OracleDbType.RefCursor)
            Command.Parameters("p_cursor").Direction = ParameterDirection.Output

            da = New OracleDataAdapter(Command)
            ' Same flow as ExecuteDataSet, but the adapter fills one DataTable, so only the first
            ' result set is kept.
            da.Fill(tb)

        Catch ex As OracleException
            request.RequestException = ex

        Catch ex As Exception
            request.RequestException = ex

        Finally
            If Connection.State = ConnectionState.Open Then
                Connection.Close()
            End If
            Command.Dispose()
            If da IsNot Nothing Then
                da.Dispose()
            End If
            Connection.Dispose()

        End Try
        ' An empty DataTable, not Nothing, comes back on failure.
        Return tb
    End Function

    ''**************************************************
    ''* Retrieve data as a DataReader object
    ''*
    ''**************************************************
    Public Function ExecuteReader(ByVal request As DataRequest) As IDataReader Implements IOracleDataHelper.ExecuteReader

        Dim dr As OracleDataReader = Nothing

        Try
            Connection = New OracleConnection
            Command = New OracleCommand

            Connection.ConnectionString = ConnectionString
            Connection.Open()
            Command.Connection = Connection
            Command.CommandText = request.RequestCommand
            Command.CommandType = request.RequestCommandType

            If request.RequestParameters.Count > 0 Then

                For Each p As DataRequest.Parameter In request.RequestParameters

                    If p.ParamValue Is Nothing Then
                        Command.Parameters.Add(p.ParamName, Me.CheckDatatype(p.ParamType)).Value = Me.EmptyDataValue(p.ParamType)

                    Else
                        Command.Parameters.Add(p.ParamName, Me.CheckDatatype(p.ParamType)).Value = p.ParamValue

                    End If
                Next
            End If

            ' Always pass the cursor to PL/SQL as an out parameter with 
            ' data type of OracleDbType.RefCursor
            Command.Parameters.Add("p_cursor", OracleDbType.RefCursor)
            Command.Parameters("p_cursor").Direction = ParameterDirection.Output

            ' On success the connection is left open for the returned reader, and closing the
            ' reader closes it. On failure the caller gets Nothing.
            dr = Command.ExecuteReader(CommandBehavior.CloseConnection)

        Catch oraEx As OracleException
            ' Cleanup happens only in the Catch blocks, with no Finally. On success the command
            ' and connection must outlive this method so the caller can read from them.
            request.RequestException = oraEx
            If Connection.State <> ConnectionState.Closed Then Connection.Close()
            Command.Dispose()
            Connection.Dispose()

        Catch ex As Exception
            request.RequestException = ex
            If Connection.State <> ConnectionState.Closed Then Connection.Close()
            Command.Dispose()
            Connection.Dispose()
        End Try
        ' The command is not disposed on success. Releasing the connection depends on the caller
        ' closing or disposing this reader.
        Return dr
    End Function

    ''**************************************************
    ''* Retrieve data as a Single String value
    ''*
    ''**************************************************
    Public Function ExecuteAndReadString(ByVal request As DataRequest, ByVal fieldName As String) As String Implements IOracleDataHelper.ExecuteAndReadString

        ' The empty string is returned both when the cursor has no rows and when the call fails.
        ' Those cases can only be told apart through RequestException.
        Dim fieldValue As String = ""
        Dim dr As OracleDataReader

        Try
            Connection = New OracleConnection
            Command = New OracleCommand

            Connection.ConnectionString = ConnectionString
            Connection.Open()
            Command.Connection = Connection
            Command.CommandText = request.RequestCommand
            Command.CommandType = request.RequestCommandType

            If request.RequestParameters.Count > 0 Then

                For Each p As DataRequest.Parameter In request.RequestParameters

                    If p.ParamValue Is Nothing Then
                        Command.Parameters.Add(p.ParamName, Me.CheckDatatype(p.ParamType)).Value = Me.EmptyDataValue(p.ParamType)

                    Else
                        Command.Parameters.Add(p.ParamName, Me.CheckDatatype(p.ParamType)).Value = p.ParamValue

                    End If
                Next
            End If

            ' Always pass the cursor to PL/SQL as an out parameter with 
            ' data type of OracleDbType.RefCursor
            Command.Parameters.Add("p_cursor", OracleDbType.RefCursor)
            Command.Parameters("p_cursor").Direction = ParameterDirection.Output

            ' Called without CommandBehavior.CloseConnection, because the Finally block closes the
            ' connection itself once the value has been read.
            dr = Command.ExecuteReader

            '<start> loop and retrieve data
            If dr.Read Then
                ' Only the first row is read. The Object from dr.Item is converted to String
                ' implicitly, so a DBNull in that column raises InvalidCastException. An unknown
                ' fieldName raises IndexOutOfRangeException. Both are stored on the request and
                ' fieldValue stays empty.
                fieldValue = dr.Item(fieldName)
            End If
            dr.Close()
            '<end  > loop and retrieve data

        Catch ex As OracleException
            request.RequestException = ex

        Catch ex As Exception
            request.RequestException = ex

        Finally
            If Connection.State <> ConnectionState.Closed Then
                Connection.Close()
            End If
            Command.Dispose()
            Connection.Dispose()
            dr = Nothing

        End Try
        Return fieldValue
    End Function

    ''**************************************************
    ''* Retrieve data as a Single Integer value
    ''*
    ''**************************************************
    Public Function ExecuteAndReadInteger(ByVal request As DataRequest, ByVal fieldName As String) As Integer Implements IOracleDataHelper.ExecuteAndReadInteger
        ' -1 is returned for an empty cursor and for any failure, so a real -1 in the column looks
        ' the same unless RequestException is checked.
        Dim fieldValue As Integer = -1
        Dim dr As OracleDataReader

        Try
            Connection = New OracleConnection
            Command = New OracleCommand

            Connection.ConnectionString = ConnectionString
            Connection.Open()
            Command.Connection = Connection
            Command.CommandText = request.RequestCommand
            Command.CommandType = request.RequestCommandType

            If request.RequestParameters.Count > 0 Then

                For Each p As DataRequest.Parameter In request.RequestParameters

                    If p.ParamValue Is Nothing Then
                        Command.Parameters.Add(p.ParamName, Me.CheckDatatype(p.ParamType)).Value = Me.EmptyDataValue(p.ParamType)

                    Else
                        Command.Parameters.Add(p.ParamName, Me.CheckDatatype(p.ParamType)).Value = p.ParamValue

                    End If
                Next

            End If

            ' Always pass the cursor to PL/SQL as an out parameter with 
            ' data type of OracleDbType.RefCursor
            Command.Parameters.Add("p_cursor", OracleDbType.RefCursor)
            Command.Parameters("p_cursor").Direction = ParameterDirection.Output

            dr = Command.ExecuteReader

            '<start> loop and retrieve data
            If dr.Read Then
                ' The value is converted to Integer implicitly with Visual Basic's banker's
                ' rounding, so a NUMBER of 2.5 becomes 2 and 3.5 becomes 4. A value outside the
                ' Integer range raises OverflowException, which the Catch below records, and -1 is
                ' returned.
                fieldValue = dr.Item(fieldName)
            End If
            dr.Close()
            '<end  > loop and retrieve data

        Catch ex As OracleException
            request.RequestException = ex

        Catch ex As Exception
            request.RequestException = ex

        Finally
            If Connection.State <> ConnectionState.Closed Then
                Connection.Close()
            End If
            Command.Dispose()
            Connection.Dispose()
            dr = Nothing

        End Try
        Return fieldValue
    End Function

    ''**************************************************
    ''* Retrieve data as a Single Boolean Value
    ''*
    ''**************************************************
    Public Function ExecuteAndReadBoolean(ByVal request As DataRequest, ByVal fieldName As String) As Boolean Implements IOracleDataHelper.ExecuteAndReadBoolean

        ' Starts as False, which is what a failed call returns.
        Dim fieldValue As Boolean
        Dim dr As OracleDataReader

        Try
            Connection = New OracleConnection
            Command = New OracleCommand

            Connection.ConnectionString = ConnectionString
            Connection.Open()
            Command.Connection = Connection
            Command.CommandText = request.RequestCommand
            Command.CommandType = request.RequestCommandType

            If request.RequestParameters.Count > 0 Then

                For Each p As DataRequest.Parameter In request.RequestParameters

                    If p.ParamValue Is Nothing Then
                        Command.Parameters.Add(p.ParamName, Me.CheckDatatype(p.ParamType)).Value = Me.EmptyDataValue(p.ParamType)

                    Else
                        Command.Parameters.Add(p.ParamName, Me.CheckDatatype(p.ParamType)).Value = p.ParamValue

                    End If
                Next

            End If

            ' Always pass the cursor to PL/SQL as an out parameter with 
            ' data type of OracleDbType.RefCursor
            Command.Parameters.Add("p_cursor", OracleDbType.RefCursor)
            Command.Parameters("p_cursor").Direction = ParameterDirection.Output

            dr = Command.ExecuteReader

            '<start> loop and retrieve data
            If dr.Read Then
                ' The column is converted to Boolean implicitly: numeric 0 gives False and any
                ' other number gives True, so 1 or -5 both give True.
                fieldValue = dr.Item(fieldName)

            Else
                ' An empty cursor yields True, so "no row" and a row holding a true value return
                ' the same result, while a failure returns False.
                fieldValue = True

            End If

            dr.Close()
            '<end  > loop and retrieve data

        Catch ex As OracleException
            request.RequestException = ex

        Catch ex As Exception
            request.RequestException = ex

        Finally
            If Connection.State <> ConnectionState.Closed Then
                Connection.Close()
            End If
            Command.Dispose()
            Connection.Dispose()
            dr = Nothing

        End Try
        Return fieldValue
    End Function

    ''**************************************************
    ''* Excecute  Non query
    ''*
    ''**************************************************
    Public Function ExecuteNonQuery(ByVal request As DataRequest) As Integer Implements IOracleDataHelper.ExecuteNonQuery

        ' Holds the provider's affected-row count on success and -1 on any failure.
        Dim iResult As Integer

        Try
            Connection = New OracleConnection
            Command = New OracleCommand
            ' Cleared so the Catch blocks cannot roll back a transaction left in the field by an
            ' earlier call on this instance.
            Transaction = Nothing

            Connection.ConnectionString = ConnectionString
            Connection.Open()
            Command.Connection = Connection
            Command.CommandText = request.RequestCommand
            Command.CommandType = request.RequestCommandType

            If request.RequestParameters.Count > 0 Then

                For Each p As DataRequest.Parameter In request.RequestParameters
                    If p.ParamValue Is Nothing Then
                        Command.Parameters.Add(p.ParamName, Me.CheckDatatype(p.ParamType)).Value = Me.EmptyDataValue(p.ParamType)

                    Else
                        Command.Parameters.Add(p.ParamName, Me.CheckDatatype(p.ParamType)).Value = p.ParamValue

                    End If
                Next

            End If

            ' The transaction begins after parameters are bound and before execution. ODP.NET
            ' commands on a connection take part in its local transaction without
            ' Command.Transaction being set.
            If request.RequestTransactional Then
                Transaction = Connection.BeginTransaction
            End If

            ' Unlike the query methods, no p_cursor parameter is added, so the request must carry
            ' every parameter the statement or procedure needs.
            iResult = Command.ExecuteNonQuery

            If request.RequestTransactional Then
                Transaction.Commit()
            End If

        Catch ex As OracleException
            request.RequestException = ex
            ' Transaction is still Nothing if the failure came before BeginTransaction, for
            ' example while opening the connection or binding parameters. In that case no rollback
            ' is attempted.
            If request.RequestTransactional AndAlso Transaction IsNot Nothing Then
                Transaction.Rollback()
            End If
            iResult = -1

        Catch ex As Exception
            request.RequestException = ex
            If request.RequestTransactional AndAlso Transaction IsNot Nothing Then
                Transaction.Rollback()
            End If
            iResult = -1

        Finally
            If Connection.State <> ConnectionState.Closed Then
                Connection.Close()
            End If
            Command.Dispose()
            Connection.Dispose()

        End Try
        Return iResult
    End Function

    ''**************************************************
    ''* Check Datatype
    ''*
    ''**************************************************
    Public Function CheckDatatype(ByVal dtype As Object) As OracleDbType
        ' Maps the request's parameter kind to the ODP.NET type used when binding. A kind that
        ' matches no Case returns OracleDbType's default value.
        Select Case dtype
            Case dtype._Integer
                Return OracleDbType.Int32

            Case dtype._Clob_Text
                Return OracleDbType.Clob

            Case dtype._BLob_Image
                Return OracleDbType.Blob

            Case dtype._varchar
                Return OracleDbType.Varchar2

            Case dtype._Date
                ' Dates are bound as TimeStamp rather than Date, so the fractional seconds of a
                ' .NET DateTime are kept.
                Return OracleDbType.TimeStamp
            Case dtype._Char
                Return OracleDbType.Char

            Case dtype._nvarchar
                Return OracleDbType.NVarchar2

        End Select
    End Function


    ''**************************************************
    ''* Excecute  Non query
    ''*
    ''**************************************************
    Public Function ExecuteNonQueryMultiInstance(ByVal request As DataRequest) As Integer Implements IOracleDataHelper.ExecuteNonQueryMultiInstance

        Dim iResult As Integer

        Try
            ' Only the begin call creates the connection, command and transaction, and a
            ' non-transactional call its own connection and command. Every later call in the
            ' sequence reuses that Command, so the begin call must come first on the same instance.
            If Not request.RequestTransactional Or request.RequestTransBegin Then     ' Trans Begin, or not Transactional

                Connection = New OracleConnection
                Command = New OracleCommand

                Connection.ConnectionString = ConnectionString
                Connection.Open()
                Command.Connection = Connection
                ' The transaction is stored in the shared field so that a later call with
                ' RequestCommit set, made on this same instance, can commit it.
                If request.RequestTransactional Then Transaction = Connection.BeginTransaction

            End If

            Command.CommandText = request.RequestCommand
            Command.CommandType = request.RequestCommandType
            ' Cleared because a reused Command still holds the previous request's parameters.
            Command.Parameters.Clear()

            If request.RequestParameters.Count > 0 Then

                For Each p As DataRequest.Parameter In request.RequestParameters

                    If p.ParamValue Is Nothing Then
                        Command.Parameters.Add(p.ParamName, Me.CheckDatatype(p.ParamType)).Value = Me.EmptyDataValue(p.ParamType)

                    Else
                        ' Non-null values are added without CheckDatatype, so ODP.NET infers the
                        ' Oracle type from the .NET value. Only Nothing values get an explicit
                        ' type here.
                        Command.Parameters.Add(p.ParamName, p.ParamValue)

                    End If
                Next
            End If

            ' ExecuteScalar returns the first column of the first row, or Nothing when there is
            ' none. The implicit conversion to Integer turns Nothing into 0, and a non-numeric
            ' value throws, which the Catch blocks turn into -1.
            iResult = Command.ExecuteScalar

            ' Example with three transactional requests flagged begin, neither, and commit: the
            ' first opens the connection and begins the transaction, the second only executes on
            ' the reused Command, and the third commits and closes. A transactional call without
            ' RequestCommit leaves the connection open for the next call.
            If request.RequestTransactional And request.RequestCommit Then     ' Trans Commit and Transactional
                Transaction.Commit()
                If Connection.State = ConnectionState.Closed Then Exit Try
                Connection.Close()

            Else
                If Not request.RequestTransactional Then
                    If Connection.State <> ConnectionState.Closed Then
                        Connection.Close()
                    End If
                End If
            End If

        Catch ex As OracleException
            request.RequestException = ex
            ' Rollback is attempted only while the connection is open, which skips it when Open
            ' failed on a begin call. After a failure the connection is closed, so later calls in
            ' the same sequence also fail until a new begin call opens a fresh connection.
            If request.RequestTransactional AndAlso Connection.State = ConnectionState.Open Then
                Transaction.Rollback()
            End If
            If Connection.State <> ConnectionState.Closed Then
                Connection.Close()
            End If
            iResult = -1

        Catch ex As Exception
            request.RequestException = ex
            If request.RequestTransactional AndAlso Connection.State = ConnectionState.Open Then
                Transaction.Rollback()
            End If
            If Connection.State <> ConnectionState.Closed Then
                Connection.Close()
            End If
            iResult = -1

        End Try

        Return iResult
    End Function

    ''**************************************************
    ''* Excecute the requests in one transaction
    ''*
    ''**************************************************
    Public Function ExecuteNonQueryTransactional(ByVal TransactionItems As ArrayList) As Integer

        ' Sums the affected-row counts of all requests, so two updates touching 3 and 4 rows
        ' return 7. Any failure returns -1 instead.
        Dim iResult As Integer

        Try
            Connection = New OracleConnection
            Connection.ConnectionString = ConnectionString
            Connection.Open()
            Transaction = Connection.BeginTransaction

            For Each request As DataRequest In TransactionItems
                ' A new command for each request, so one request's parameters never carry over.
                ' Every command runs on the single open connection and therefore inside its
                ' transaction.
                Command = New OracleCommand
                Command.Connection = Connection
                Command.CommandText = request.RequestCommand
                Command.CommandType = request.RequestCommandType

                ' No Count check is needed, because a request with no parameters just adds nothing
                ' to the command.
                For Each p As DataRequest.Parameter In request.RequestParameters
                    If p.ParamValue Is Nothing Then
                        Command.Parameters.Add(p.ParamName, Me.CheckDatatype(p.ParamType)).Value = Me.EmptyDataValue(p.ParamType)

                    Else
                        Command.Parameters.Add(p.ParamName, Me.CheckDatatype(p.ParamType)).Value = p.ParamValue

                    End If
                Next

                iResult += Command.ExecuteNonQuery
                Command.Dispose()
            Next

            ' Commits only after every request has succeeded. The first exception skips the
            ' remaining requests and goes straight to the rollback below.
            Transaction.Commit()

        Catch ex As Exception
            ' The whole list is rolled back; the error is recorded on the first request.
            TransactionItems(0).RequestException = ex
            ' Rolls back only when a transaction exists and the connection is still open, so
            ' nothing is attempted when Open itself failed.
            If Transaction IsNot Nothing AndAlso Connection.State = ConnectionState.Open Then
                Transaction.Rollback()
            End If
            iResult = -1

        Finally
            If Connection.State <> ConnectionState.Closed Then
                Connection.Close()
            End If
            ' This method owns the connection for its whole run, so it both closes and disposes
            ' it. ExecuteNonQueryMultiInstance only closes its connection.
            Connection.Dispose()

        End Try
        Return iResult
    End Function

    ''**************************************************
    ''* Null value for a parameter type
    ''*
    ''**************************************************
    Private Function EmptyDataValue(ByVal dtype As Object) As Object
        ' Gives the provider's typed null for each parameter kind, matching CheckDatatype case by
        ' case. Integers use OracleDecimal.Null because ODP.NET represents Oracle numbers as
        ' OracleDecimal, and all three character kinds share OracleString.Null. A kind that
        ' matches no Case returns Nothing.
        Select Case dtype
            Case dtype._Integer
                Return OracleDecimal.Null


            Case dtype._Clob_Text
                Return OracleClob.Null

            Case dtype._BLob_Image
                Return OracleBinary.Null

            Case dtype._varchar
                Return OracleString.Null

            Case dtype._Date
                Return OracleTimeStamp.Null

            Case dtype._Char
                Return OracleString.Null

            Case dtype._nvarchar
                Return OracleString.Null

        End Select
    End Function
End Class
