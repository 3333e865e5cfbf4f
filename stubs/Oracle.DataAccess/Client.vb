' Stand-in for Oracle's Oracle.DataAccess.Client (ODP.NET), which can't be had here: only the
' members ElreRex.OracleDataHelper uses, handing the work on to MySqlConnector and so to MariaDB.
' A stored procedure runs as CALL name(...) with the parameters in the order they were added;
' the REF CURSOR output parameter is left out and the procedure's result set is read instead.
Namespace Oracle.DataAccess.Client

    Public Enum OracleDbType
        Blob = 102
        [Char] = 104
        Clob = 105
        Int32 = 112
        NVarchar2 = 119
        RefCursor = 121
        TimeStamp = 123
        Varchar2 = 126
    End Enum

    Public Class OracleException
        Inherits Exception
        Public Sub New(ByVal inner As Exception)
            MyBase.New(inner.Message, inner)
        End Sub
    End Class

    Public Class OracleConnection
        Implements IDisposable
        Friend Inner As New MySqlConnection
        Friend Transaction As MySqlTransaction

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Property ConnectionString() As String
            Get
                Return Inner.ConnectionString
            End Get
            Set(ByVal value As String)
                Inner.ConnectionString = value
            End Set
        End Property

        Public ReadOnly Property State() As ConnectionState
            Get
                Return Inner.State
            End Get
        End Property

        Public Sub Open()
            Try
                Inner.Open()
            Catch ex As MySqlException
                Throw New OracleException(ex)
            End Try
        End Sub

        Public Function BeginTransaction() As OracleTransaction
            Transaction = Inner.BeginTransaction()
            Return New OracleTransaction(Me)
        End Function

        Public Sub Close()
            Inner.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Inner.Dispose()
        End Sub
    End Class

    Public Class OracleTransaction
        Private _Connection As OracleConnection

        Friend Sub New(ByVal connection As OracleConnection)
            _Connection = connection
        End Sub

        Public Sub Commit()
            _Connection.Transaction.Commit()
            _Connection.Transaction = Nothing
        End Sub

        Public Sub Rollback()
            _Connection.Transaction.Rollback()
            _Connection.Transaction = Nothing
        End Sub
    End Class

    Public Class OracleParameter
        Public ParameterName As String
        Public OracleDbType As OracleDbType
        Public Value As Object
        Public Direction As ParameterDirection = ParameterDirection.Input
    End Class

    Public Class OracleParameterCollection
        Inherits System.Collections.ObjectModel.Collection(Of OracleParameter)

        Public Overloads Function Add(ByVal name As String, ByVal type As OracleDbType) As OracleParameter
            Dim p As New OracleParameter With {.ParameterName = name, .OracleDbType = type}
            Add(p)
            Return p
        End Function

        Public Overloads Function Add(ByVal name As String, ByVal value As Object) As OracleParameter
            Dim p As New OracleParameter With {.ParameterName = name, .Value = value}
            Add(p)
            Return p
        End Function

        Default Public Overloads ReadOnly Property Item(ByVal name As String) As OracleParameter
            Get
                For Each p As OracleParameter In Me
                    If String.Equals(p.ParameterName, name, StringComparison.OrdinalIgnoreCase) Then Return p
                Next
                Return Nothing
            End Get
        End Property
    End Class

    Public Class OracleCommand
        Implements IDisposable
        Public Connection As OracleConnection
        Public CommandText As String
        Public CommandType As CommandType = CommandType.Text
        Public ReadOnly Parameters As New OracleParameterCollection

        ''' <summary>The MySqlConnector command that carries this command out.</summary>
        Friend Function Build() As MySqlCommand
            Dim cmd As New MySqlCommand With {.Connection = Connection.Inner, .Transaction = Connection.Transaction}
            Dim names As New List(Of String)
            For Each p As OracleParameter In Parameters
                If p.OracleDbType = OracleDbType.RefCursor Then Continue For
                Dim name As String = "@p" & names.Count
                ' Text commands bind each parameter by name, as "@" plus its ParameterName, in
                ' this stub; ODP.NET's OracleCommand binds parameters by position unless
                ' BindByName is set to true.
                If CommandType <> CommandType.StoredProcedure Then name = "@" & p.ParameterName
                names.Add(name)
                Dim value As Object = p.Value
                If value Is Nothing OrElse (TypeOf value Is INullable AndAlso DirectCast(value, INullable).IsNull) Then value = DBNull.Value
                cmd.Parameters.AddWithValue(name, value)
            Next
            If CommandType = CommandType.StoredProcedure Then
                cmd.CommandText = "CALL " & CommandText & "(" & String.Join(",", names) & ")"
            Else
                cmd.CommandText = CommandText
            End If
            Return cmd
        End Function

        Public Function ExecuteReader() As OracleDataReader
            Try
                Return New OracleDataReader(Build().ExecuteReader())
            Catch ex As MySqlException
                Throw New OracleException(ex)
            End Try
        End Function

        Public Function ExecuteReader(ByVal behavior As CommandBehavior) As OracleDataReader
            Try
                Return New OracleDataReader(Build().ExecuteReader(behavior))
            Catch ex As MySqlException
                Throw New OracleException(ex)
            End Try
        End Function

        Public Function ExecuteNonQuery() As Integer
            Try
                Return Build().ExecuteNonQuery()
            Catch ex As MySqlException
                Throw New OracleException(ex)
            End Try
        End Function

        Public Function ExecuteScalar() As Object
            Try
                Return Build().ExecuteScalar()
            Catch ex As MySqlException
                Throw New OracleException(ex)
            End Try
        End Function

        ''' <summary>
        ''' Dispose does nothing in this stub, unlike ODP.NET, where disposing an OracleCommand
        ''' releases its resources.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class OracleDataAdapter
        Implements IDisposable
        Private _Command As OracleCommand

        Public Sub New(ByVal command As OracleCommand)
            _Command = command
        End Sub

        Public Function Fill(ByVal dataSet As DataSet) As Integer
            Try
                Using da As New MySqlDataAdapter(_Command.Build())
                    Return da.Fill(dataSet)
                End Using
            Catch ex As MySqlException
                Throw New OracleException(ex)
            End Try
        End Function

        Public Function Fill(ByVal dataTable As DataTable) As Integer
            Try
                Using da As New MySqlDataAdapter(_Command.Build())
                    Return da.Fill(dataTable)
                End Using
            Catch ex As MySqlException
                Throw New OracleException(ex)
            End Try
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>Reads the rows of a MySqlConnector reader.</summary>
    Public Class OracleDataReader
        Inherits DbDataReader
        Private _Inner As DbDataReader

        Friend Sub New(ByVal inner As DbDataReader)
            _Inner = inner
        End Sub

        Default Public Overrides ReadOnly Property Item(ByVal ordinal As Integer) As Object
            Get
                Return _Inner(ordinal)
            End Get
        End Property
        Default Public Overrides ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return _Inner(name)
            End Get
        End Property
        Public Overrides ReadOnly Property Depth As Integer
            Get
                Return _Inner.Depth
            End Get
        End Property
        Public Overrides ReadOnly Property FieldCount As Integer
            Get
                Return _Inner.FieldCount
            End Get
        End Property
        Public Overrides ReadOnly Property HasRows As Boolean
            Get
                Return _Inner.HasRows
            End Get
        End Property
        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return _Inner.IsClosed
            End Get
        End Property
        Public Overrides ReadOnly Property RecordsAffected As Integer
            Get
                Return _Inner.RecordsAffected
            End Get
        End Property
        Public Overrides Sub Close()
            _Inner.Close()
        End Sub
        Public Overrides Function Read() As Boolean
            Return _Inner.Read()
        End Function
        Public Overrides Function NextResult() As Boolean
            Return _Inner.NextResult()
        End Function
        Public Overrides Function GetBoolean(ByVal i As Integer) As Boolean
            Return _Inner.GetBoolean(i)
        End Function
        Public Overrides Function GetByte(ByVal i As Integer) As Byte
            Return _Inner.GetByte(i)
        End Function
        Public Overrides Function GetBytes(ByVal i As Integer, ByVal fieldOffset As Long, ByVal buffer() As Byte, ByVal bufferoffset As Integer, ByVal length As Integer) As Long
            Return _Inner.GetBytes(i, fieldOffset, buffer, bufferoffset, length)
        End Function
        Public Overrides Function GetChar(ByVal i As Integer) As Char
            Return _Inner.GetChar(i)
        End Function
        Public Overrides Function GetChars(ByVal i As Integer, ByVal fieldoffset As Long, ByVal buffer() As Char, ByVal bufferoffset As Integer, ByVal length As Integer) As Long
            Return _Inner.GetChars(i, fieldoffset, buffer, bufferoffset, length)
        End Function
        Public Overrides Function GetDataTypeName(ByVal i As Integer) As String
            Return _Inner.GetDataTypeName(i)
        End Function
        Public Overrides Function GetDateTime(ByVal i As Integer) As Date
            Return _Inner.GetDateTime(i)
        End Function
        Public Overrides Function GetDecimal(ByVal i As Integer) As Decimal
            Return _Inner.GetDecimal(i)
        End Function
        Public Overrides Function GetDouble(ByVal i As Integer) As Double
            Return _Inner.GetDouble(i)
        End Function
        Public Overrides Function GetEnumerator() As IEnumerator
            Return _Inner.GetEnumerator()
        End Function
        Public Overrides Function GetFieldType(ByVal i As Integer) As Type
            Return _Inner.GetFieldType(i)
        End Function
        Public Overrides Function GetFloat(ByVal i As Integer) As Single
            Return _Inner.GetFloat(i)
        End Function
        Public Overrides Function GetGuid(ByVal i As Integer) As Guid
            Return _Inner.GetGuid(i)
        End Function
        Public Overrides Function GetInt16(ByVal i As Integer) As Short
            Return _Inner.GetInt16(i)
        End Function
        Public Overrides Function GetInt32(ByVal i As Integer) As Integer
            Return _Inner.GetInt32(i)
        End Function
        Public Overrides Function GetInt64(ByVal i As Integer) As Long
            Return _Inner.GetInt64(i)
        End Function
        Public Overrides Function GetName(ByVal i As Integer) As String
            Return _Inner.GetName(i)
        End Function
        Public Overrides Function GetOrdinal(ByVal name As String) As Integer
            Return _Inner.GetOrdinal(name)
        End Function
        Public Overrides Function GetString(ByVal i As Integer) As String
            Return _Inner.GetString(i)
        End Function
        Public Overrides Function GetValue(ByVal i As Integer) As Object
            Return _Inner.GetValue(i)
        End Function
        Public Overrides Function GetValues(ByVal values() As Object) As Integer
            Return _Inner.GetValues(values)
        End Function
        Public Overrides Function IsDBNull(ByVal i As Integer) As Boolean
            Return _Inner.IsDBNull(i)
        End Function
        Public Overrides Function GetSchemaTable() As DataTable
            Return _Inner.GetSchemaTable()
        End Function
    End Class

End Namespace
