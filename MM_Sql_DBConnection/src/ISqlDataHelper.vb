' Declares the operations for running DataRequest objects against a SQL database through a
' settable connection string, returning a DataSet, DataTable, reader, Integer count or one named
' field read as String, Integer or Boolean.
Imports MM_DataRequest
Imports MM_Exceptions.Database
Imports System.Data.SqlClient
Public Interface ISQLDataHelper
    Property ConnectionString() As String
    Function TestConnectionString(ByVal connString As String) As Boolean
    Function ExecuteDataSet(ByVal request As DataRequest) As DataSet
    Function ExecuteDataTable(ByVal request As DataRequest) As DataTable
    Function ExecuteReader(ByVal request As DataRequest) As IDataReader

    Function ExecuteNonQuery(ByVal request As DataRequest) As Integer
    ''' <summary>
    ''' fieldName names the result field whose value is returned.
    ''' </summary>
    Function ExecuteAndReadString(ByVal request As DataRequest, ByVal fieldName As String) As String

    Function ExecuteAndReadInteger(ByVal request As DataRequest, ByVal fieldName As String) As Integer
    Function ExecuteAndReadBoolean(ByVal request As DataRequest, ByVal fieldName As String) As Boolean

    Function ExecuteNonQueryMultiInstance(ByVal request As DataRequest) As Integer
    ''' <summary>
    ''' The ArrayList is untyped, so its item type is not enforced.
    ''' </summary>
    Function ExecuteNonQueryTransactional(ByVal TransactionItems As ArrayList) As Integer

End Interface
