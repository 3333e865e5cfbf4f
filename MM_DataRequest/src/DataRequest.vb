''' <summary>
''' One command for a data helper (ElreRex.OracleDataHelper or MM_Sql_DBConnection.SQLDataHelper):
''' its text, type and parameters, its transaction flags, and the exception the helper records
''' when the command fails.
''' </summary>
Public Class DataRequest

    ''' <summary>
    ''' Parameter types. Names that mean one database type share one value, so the helpers'
    ''' Select Case on the underscored names matches every name callers use for that type.
    ''' </summary>
    Public Enum datatype
        _Integer = 1
        typenumeric = 1
        [Integer] = 1
        typeInteger = 1
        [Long] = 1
        _varchar = 2
        typestring = 2
        varchar2 = 2
        varchar = 2
        typeVarChar = 2
        [String] = 2
        dtString = 2
        _Char = 3
        [Char] = 3
        typechar = 3
        _Date = 4
        typedate = 4
        datetime = 4
        [Date] = 4
        _Clob_Text = 5
        typememo = 5
        typeText = 5
        _BLob_Image = 6
        typebinary = 6
        typeImage = 6
        _nvarchar = 7
        nvarchar = 7
        typeboolean = 8
    End Enum

    Public Class Parameter
        Public ParamName As String
        Public ParamValue As Object
        Public ParamType As datatype

        Public Sub New(ByVal name As String, ByVal value As Object, ByVal type As datatype)
            ParamName = name
            ParamValue = value
            ParamType = type
        End Sub
    End Class

    Private _Provider As String
    Public RequestCommand As String
    Public RequestCommandType As CommandType = CommandType.Text
    Public RequestParameters As New ArrayList
    Public RequestTransactional As Boolean
    Public RequestTransBegin As Boolean
    Public RequestCommit As Boolean
    Public RequestException As Exception

    Public Sub New(ByVal provider As String)
        _Provider = provider
    End Sub

    Public Sub AddParameter(ByVal name As String, ByVal value As Object, ByVal type As datatype)
        RequestParameters.Add(New Parameter(name, value, type))
    End Sub

End Class
