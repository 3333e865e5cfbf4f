' Declares a contract for running DataRequest objects and getting the results back as a DataSet, a
' DataTable, a data reader, an integer count, or one typed field value, with a read-write
' connection string and a way to test a candidate string.
Imports MM_DataRequest

Public Interface IOracleDataHelper

    Property ConnectionString() As String
    Function TestConnectionString(ByVal connString As String) As Boolean

    Function ExecuteDataSet(ByVal request As DataRequest) As DataSet
    Function ExecuteDataTable(ByVal request As DataRequest) As DataTable
    Function ExecuteReader(ByVal request As DataRequest) As IDataReader
    Function ExecuteNonQuery(ByVal request As DataRequest) As Integer
    ''' <summary>
    ''' The three ExecuteAndRead methods share one signature and differ only in the declared type of
    ''' the single value they return for the named field.
    ''' </summary>
    Function ExecuteAndReadString(ByVal request As DataRequest, ByVal fieldName As String) As String
    Function ExecuteAndReadInteger(ByVal request As DataRequest, ByVal fieldName As String) As Integer
    Function ExecuteAndReadBoolean(ByVal request As DataRequest, ByVal fieldName As String) As Boolean
    Function ExecuteNonQueryMultiInstance(ByVal request As DataRequest) As Integer

End Interface
