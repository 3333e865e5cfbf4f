' Data-access layer for a document store. Each public method fills a DataRequest with either a
' stored-procedure name or inline SQL text, adds typed parameters, and passes it to the database
' helper chosen in the constructor. That helper is an OracleDataHelper or a SQLDataHelper, and it
' returns row counts, DataTables, DataSets, readers or single values. Most methods execute at
' once. The builders for check-in, approval, review and the watch services only append a prepared
' request to a caller-owned ArrayList, and one of the Execute functions later passes the whole
' list to ExecuteNonQueryTransactional. The helper reference and the provider tag are the only
' state shared by all methods, so an instance needs a recognised provider and must not be used
' after Dispose.
#Region "Imports"
Imports MM_DataRequest
Imports ElreRex
Imports MM_Sql_DBConnection
#End Region

#Region "Document"

''' <summary>
''' Document class allows Users to
''' check If the Document exists
''' delete the Document from the Document table
''' Insert the Document into the Document table
''' get the Document from the Document table
''' update the Document in the Document table
''' Insert into the tblEmp table
''' </summary>
''' <remarks></remarks>
Public NotInheritable Class Document
    Implements IDisposable
#Region "DBConnection Properties"

    'Stores the reference to the DBConnection.

    Private _Helper As Object
    ''' <summary>
    ''' Provider tag copied into every DataRequest this class builds. The constructor sets it to
    ''' "Oracle" or "SqlServer", and the Provider property can later set it to any string. The
    ''' helper beside it is typed Object, so every call on it is late-bound and resolved by name at
    ''' run time. Both helper classes therefore have to expose the same member names. Because late
    ''' binding ignores case, executeDataSet and ExecuteDataSet reach the same member.
    ''' </summary>
    Private _Provider As String
    ''' <summary>
    ''' Guards Dispose(Boolean) so that its release of the helper runs at most once per instance.
    ''' </summary>
    Private disposedValue As Boolean = False

    ''' <summary>
    ''' Chooses the helper and provider tag by matching Provider. "Oracle" creates an
    ''' OracleDataHelper and "SqlServer" creates a SQLDataHelper, and the connection string is
    ''' handed to that helper. Any other value matches no Case, which leaves both _Helper and
    ''' _Provider as Nothing, so later data calls have no helper to run on. Callers must therefore
    ''' pass one of the two strings.
    ''' </summary>
    Public Sub New(ByVal Provider As String, ByVal Connection As String)
        Select Case Provider
            Case "Oracle"
                _Provider = "Oracle"
                _Helper = New OracleDataHelper
                _Helper.ConnectionString = Connection
            Case "SqlServer"
                _Provider = "SqlServer"
                _Helper = New SQLDataHelper
                _Helper.ConnectionString = Connection
        End Select

    End Sub

    ''' <summary>
    ''' Provider that defines the database to be used.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Provider() As Object

        Get
            ' Returns the stored tag; because the property is typed Object, the caller receives
            ' the String boxed as Object.
            Return _Provider
        End Get
        Set(ByVal value As Object)
            ' Only the tag changes; the helper created in the constructor stays. An instance built
            ' with "SqlServer" and then given "Oracle" keeps its SQLDataHelper while later
            ' requests are tagged "Oracle". Convert.ToString turns Nothing into an empty string.
            _Provider = Convert.ToString(value)
        End Set

    End Property

    ''' <summary>
    ''' Connection string that defines the database connection to be used.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Connection() As Object

        Get
            ' Reads straight from the helper, so it reflects whatever the constructor or the
            ' setter last stored; this class keeps no copy of its own.
            Return _Helper.ConnectionString
        End Get
        Set(ByVal value As Object)
            ' Writes through to the helper's ConnectionString. The value stays an Object until
            ' late binding converts it to the helper's property type at run time.
            _Helper.ConnectionString = value
        End Set


    End Property


#End Region 'DBConnection Properties

#Region "Delete Functions"
#Region "Delete_MMDocument"
    ''' <summary>
    ''' Runs DEL_MMDOCUMENT for DOC_NO at once and returns the affected-row count the helper
    ''' reports. Removing the blob row and the history rows are the separate calls Delete_MMDocBLOB
    ''' and Delete_MMDOCHIST.
    ''' </summary>
    Public Function Delete_MMDocument(ByVal DOC_NO As Integer) As Integer
        Dim intRows As Integer = 0
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "DEL_MMDOCUMENT"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.typenumeric)
        ' Set False here, as in most of the methods that execute at once. The list builders
        ' further down set it True only when asked to commit.
        Request.RequestTransactional = False
        intRows = Me._Helper.ExecuteNonQuery(Request)
        Return intRows
    End Function
#End Region '"Delete_MMDocument"

#Region "chkversionnumber"
    ''' <summary>
    ''' Reports whether MMDOCUMENT already holds this VERSION on this node, using inline SQL. It
    ''' returns True when a row matches, and also when the helper gives back no DataSet at all.
    ''' False comes only from an empty first table, so a lookup that yields nothing is answered the
    ''' same way as an existing version.
    ''' </summary>
    Public Function chkversionnumber(ByVal VERSION As String, ByVal NODE_NUM As Integer) As Boolean
        Dim dsVersion As DataSet
        Dim Request As New DataRequest(_Provider)
        ' The version is embedded as a quoted literal with each single quote doubled, and NODE_NUM
        ' is appended as a number. Example: VERSION "1'a" with NODE_NUM 7 produces WHERE VERSION
        ' ='1''a'and NODE_NUM=7.
        Request.RequestCommand = "SELECT VERSION FROM MMDOCUMENT WHERE VERSION ='" & Replace(VERSION, "'", "''") & "'and NODE_NUM=" & NODE_NUM
        Request.RequestCommandType = CommandType.Text
        dsVersion = New DataSet
        ' Written as executeDataSet; late binding ignores case, so this reaches the same helper
        ' member that SEL_DOCREVIEW_FOR_DOC calls as ExecuteDataSet.
        dsVersion = Me._Helper.executeDataSet(Request)
        If dsVersion Is Nothing Then
            Return True
        End If
        ' Only Tables(0) is examined. The statement is a single SELECT, so that table holds its
        ' whole result.
        If dsVersion.Tables(0).Rows.Count > 0 Then
            Return True
        End If
        Return False
    End Function
#End Region 'chkversionnumber

#Region "Delete_MMDocBLOB"
    ''' <summary>
    ''' Runs DELETE_MMDocBLOB for the document number at once and returns the affected-row count;
    ''' like Delete_MMDocument, it is never placed in a request list.
    ''' </summary>
    Public Function Delete_MMDocBLOB(ByVal DOC_NO As Integer) As Integer
        Dim intRows As Integer = 0
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "DELETE_MMDocBLOB"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.typenumeric)
        Request.RequestTransactional = False
        intRows = Me._Helper.ExecuteNonQuery(Request)
        Return intRows
    End Function
#End Region 'Delete_MMDocBLOB

#End Region

#Region "DocReferenceExitsInMMDOCUMENT"
    ''' <summary>
    ''' Checks for any MMDOCUMENT row whose DOC_REF equals the argument, with no node or class
    ''' filter. DOC_REF_EXISTS_FOR_DOC_REF, by contrast, also narrows by node and class through a
    ''' procedure. The reference goes into a quoted literal with single quotes doubled. A Nothing
    ''' table from the helper yields False.
    ''' </summary>
    Public Function DocReferenceExitsInMMDOCUMENT(ByVal DOC_REF As String) As Boolean
        Dim bln_DocRefExists As Boolean = False
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SELECT DOC_REF FROM MMDOCUMENT WHERE DOC_REF ='" & Replace(DOC_REF, "'", "''") & "'"
        Request.RequestCommandType = CommandType.Text
        Request.RequestTransactional = False
        Dim dt_DocRef As DataTable = Me._Helper.ExecuteDataTable(Request)
        If dt_DocRef IsNot Nothing Then
            ' IIf returns Object; the Boolean inside is converted by the function's Boolean return
            ' type.
            Return IIf(dt_DocRef.Rows.Count > 0, True, False)
        End If
        Return bln_DocRefExists
    End Function
#End Region 'DocReferenceExitsInMMDOCUMENT

#Region "Insert Functions"

#Region "Insert_Emp"
    ''' <summary>
    ''' Inserts one row into tblEmp through inline SQL and returns the helper's affected-row count.
    ''' The JoinDate argument is written as text into the JoinTime column.
    ''' </summary>
    Public Function Insert_Emp(ByVal EmpID As String, ByVal JoinDate As String) As Integer

        Dim intRows As Integer = 0
        Dim DataItem As New DataRequest(_Provider)
        ' Both values become quoted literals after their single quotes are doubled. Example: EmpID
        ' "E1" and JoinDate "x" give Insert into tblEmp(EmpID,JoinTime) Values('E1','x').
        DataItem.RequestCommand = "Insert into tblEmp(EmpID,JoinTime) Values('" & Replace(EmpID, "'", "''") & "','" & Replace(JoinDate, "'", "''") & "')"
        DataItem.RequestCommandType = CommandType.Text
        intRows = Me._Helper.ExecuteNonQuery(DataItem)
        Return intRows
    End Function
#End Region '"Insert_Emp"'


#End Region

#Region "Select Methods"

#Region "GetMMDOCHISTForDocument"
    ''' <summary>
    ''' Fetches the history rows for a document through SEL_MMDOCHIST_FOR_DOC and returns the
    ''' helper's table as it is, whether or not it has rows.
    ''' </summary>
    Public Function GetMMDOCHISTForDocument(ByVal DOC_NO As Integer) As DataTable
        Dim DT_Document As New DataTable
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SEL_MMDOCHIST_FOR_DOC"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.typenumeric)
        DT_Document = Me._Helper.ExecuteDataTable(Request)
        If Not DT_Document Is Nothing And DT_Document.Rows.Count > 0 Then
            Return DT_Document
        End If
        Return DT_Document
    End Function
#End Region 'GetMMDOCHISTForDocument

#Region "Get Doc Ref and Desc for Doc Hist"
    ''' <summary>
    ''' Builds a caption for a document's version history. The same query is sent twice through
    ''' ExecuteAndReadString, once to read DOC_REF and once to read DOC_DESC. Example: DOC_REF
    ''' "QA-007" and DOC_DESC "Audit plan" give "Version History for: QA-007 - Audit plan".
    ''' </summary>
    Public Function GetDocRefAndDescriptionForDOCHist(ByVal DOC_NO As Integer) As String
        Dim strResult As String = ""
        Dim DocRef As String = ""
        Dim DocDesc As String = ""
        Dim Request As New DataRequest(_Provider)
        ' DOC_NO is an Integer, so only a number is appended to the statement text.
        Request.RequestCommand = "SELECT DOC_REF, DOC_DESC FROM MMDOCUMENT WHERE DOC_NO = " & DOC_NO
        Request.RequestCommandType = CommandType.Text
        DocRef = Me._Helper.ExecuteAndReadString(Request, "DOC_REF")
        DocDesc = Me._Helper.ExecuteAndReadString(Request, "DOC_DESC")

        ' Both parts must be non-empty, and Len of Nothing is 0. If either part comes back empty
        ' or Nothing, the empty string is returned rather than a half-filled caption.
        If Len(DocRef) > 0 And Len(DocDesc) > 0 Then
            strResult = "Version History for: " & DocRef & " - " & DocDesc
        End If
        Return strResult
    End Function
#End Region 'Get Doc Ref and DEsc for DOC HIST

#End Region 'Select Methods


#Region "NEW CODE"

#Region "MMDocument core functions"

#Region "Delete_MMDOCHIST"
    ''' <summary>
    ''' Deletes the history entry keyed by document number and version through DEL_MMDOCHIST, at
    ''' once, and returns the affected-row count.
    ''' </summary>
    Public Function Delete_MMDOCHIST(ByVal DOC_NO As Integer, ByVal VERSION As String) As Integer
        Dim intRows As Integer = 0
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "DEL_MMDOCHIST"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.typenumeric)
        Request.AddParameter("VERSION", VERSION, DataRequest.datatype.typestring)
        Request.RequestTransactional = False
        intRows = Me._Helper.ExecuteNonQuery(Request)
        Return intRows
    End Function
#End Region '"Delete_MMDOCHIST"

#Region "INSERT_MMDOCUMENT"
    ''' <summary>
    ''' Creates a document row through INS_MMDOCUMENT and returns the affected-row count, not the
    ''' new DOC_NO. The arguments typed Object may be Nothing and are handed to AddParameter as
    ''' given. Those are VERSION, SYNOPSIS, the submission fields, DOC_STATUS, DOC_DATETIME,
    ''' DOC_STATUS_BY and SERVICE_DONE. GetDocNoForDocument is the method in this class that reads a
    ''' newly generated identity value.
    ''' </summary>
    Public Function INSERT_MMDOCUMENT(ByVal DOC_REF As String, ByVal DOC_DESC As String, ByVal DOC_TYPE As Integer, _
    ByVal DOC_CLASS As String, ByVal VERSION As Object, ByVal SYNOPSIS As Object, ByVal CREATE_DATE As DateTime, ByVal CREATED_BY As String, _
    ByVal SUBMISSION_URL As Object, ByVal SUBMISSION_DATE As Object, ByVal SUBMISSION_BY As Object, ByVal DOC_STATUS As Object, ByVal DOC_DATETIME As Object, ByVal DOC_STATUS_BY As Object, _
    ByVal NODE_NUM As Integer, ByVal SERVICE_DONE As Object) As Integer
        Dim intRows As Integer = 0
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "INS_MMDOCUMENT"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("DOC_REF", DOC_REF, DataRequest.datatype.typestring)
        Request.AddParameter("DOC_DESC", DOC_DESC, DataRequest.datatype.typestring)
        Request.AddParameter("DOC_TYPE", DOC_TYPE, DataRequest.datatype.typenumeric)
        Request.AddParameter("DOC_CLASS", DOC_CLASS, DataRequest.datatype.typestring)
        Request.AddParameter("CREATE_DATE", CREATE_DATE, DataRequest.datatype.typedate)
        Request.AddParameter("DOC_STATUS", DOC_STATUS, DataRequest.datatype.typestring)
        Request.AddParameter("CREATED_BY", CREATED_BY, DataRequest.datatype.typestring)
        Request.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.typenumeric)
        Request.AddParameter("VERSION", VERSION, DataRequest.datatype.typestring)
        ' SYNOPSIS uses the memo type, the long-text type that the review methods also use for
        ' COMMENT and STATUS_RESPONSE.
        Request.AddParameter("SYNOPSIS", SYNOPSIS, DataRequest.datatype.typememo)
        Request.AddParameter("SUBMISSION_URL", SUBMISSION_URL, DataRequest.datatype.typestring)
        Request.AddParameter("SUBMISSION_DATE", SUBMISSION_DATE, DataRequest.datatype.typedate)
        Request.AddParameter("SUBMISSION_BY", SUBMISSION_BY, DataRequest.datatype.typestring)
        Request.AddParameter("DOC_DATETIME", DOC_DATETIME, DataRequest.datatype.typedate)
        Request.AddParameter("DOC_STATUS_BY", DOC_STATUS_BY, DataRequest.datatype.typestring)
        Request.AddParameter("SERVICE_DONE", SERVICE_DONE, DataRequest.datatype.typedate)
        Request.RequestTransactional = False
        intRows = Me._Helper.ExecuteNonQuery(Request)

        Return intRows
    End Function
#End Region 'INSERT_MMDOCUMENT

#Region "Insert MMDocBLOB"
    ''' <summary>
    ''' Stores the document bytes as a new blob row through INS_MMDOCBLOB at once and returns the
    ''' affected-row count. Update_MMDocBLOB replaces an existing row, and DocumentExistsInBLOB
    ''' reports which of the two situations holds.
    ''' </summary>
    Public Function Insert_MMDocBLOB(ByVal DOC_NO As Integer, ByVal BLOB As Byte()) As Integer
        Dim intRows As Integer = 0
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "INS_MMDOCBLOB"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.typenumeric)
        Request.AddParameter("DOC_BLOB", BLOB, DataRequest.datatype.typebinary)

        Request.RequestTransactional = False
        intRows = Me._Helper.ExecuteNonQuery(Request)

        Return intRows
    End Function
#End Region 'Insert MMDocBLOB

#Region "UpdateMMDocBlobForCheckIn"
    ''' <summary>
    ''' Queues, without executing, the request that writes checked-in bytes. It uses INS_MMDOCBLOB
    ''' when the caller says no blob row exists yet and UPD_MMDOCBLOB when one does, so the caller
    ''' must settle DocumentInMMDocBlob beforehand, for instance with DocumentExistsInBLOB. The
    ''' request runs only when the list is executed. The overload that takes the list first always
    ''' queues UPD_MMDOCBLOB.
    ''' </summary>
    Public Sub UpdateMMDocBlobForCheckIn(ByVal DOC_NO As Integer, ByVal DOC_BLOB As Byte(), ByVal DocumentInMMDocBlob As Boolean, ByRef RequestObjList As ArrayList)
        Dim Request As New DataRequest(_Provider)
        If Not DocumentInMMDocBlob Then
            Request.RequestCommand = "INS_MMDOCBLOB"
        Else
            Request.RequestCommand = "UPD_MMDOCBLOB"
        End If
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.typenumeric)
        Request.AddParameter("DOC_BLOB", DOC_BLOB, DataRequest.datatype.typebinary)
        ' No transactional or commit flag is set on this request, so it keeps whatever defaults
        ' DataRequest gives it.
        RequestObjList.Add(Request)
    End Sub
#End Region 'UpdateMMDocBlobForCheckIn

#Region "Get DOC_NO For Document"
    Public Function GetDocNoForDocument() As Integer
        Dim intDocNo As Integer
        Dim dt_Doc As New DataTable
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SELECT @@IDENTITY AS DOCNO FROM MMDOCUMENT"
        Request.RequestCommandType = CommandType.Text
        Request.RequestTransactional = False
        dt_Doc = Me._Helper.ExecuteDataTable(Request)
        If Not dt_Doc Is Nothing And dt_Doc.Rows.Count > 0 Then
            ' The Object value is converted to Integer on assignment; a value beyond the Integer
            ' range would raise an overflow.
            intDocNo = dt_Doc.Rows(0)("DOCNO")
        Else
            intDocNo = 0
        End If
        Return intDocNo
    End Function
#End Region 'Get DOC_NO For Document

#Region "Insert MMDOCHIST"
    ''' <summary>
    ''' Writes one history snapshot, blob bytes included, through INS_MMDOCHIST and runs it at once.
    ''' SYNOPSIS is always sent as Nothing here. CopyMMdocumentToMmDocHistForCheckIn is the path
    ''' that copies the stored synopsis into history, and that path queues its request rather than
    ''' executing it.
    ''' </summary>
    Public Function Insert_MMDOCHIST(ByVal DOC_NO As Integer, ByVal VERSION As String, ByVal DOC_REF As String,
    ByVal DOC_DESC As String, ByVal DOC_TYPE As Integer, ByVal CREATE_DATE As Date,
    ByVal CREATED_BY As String, ByVal SUBMISSION_URL As String, ByVal SUBMISSION_DATE As Date,
    ByVal SUBMISSION_BY As String, ByVal NODE_NUM As Integer, ByVal BLOB As Byte()) As Integer
        Dim intRows As Integer = 0
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "INS_MMDOCHIST"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.typenumeric)
        Request.AddParameter("VERSION", VERSION, DataRequest.datatype.typestring)
        Request.AddParameter("DOC_REF", DOC_REF, DataRequest.datatype.typestring)
        Request.AddParameter("DOC_DESC", DOC_DESC, DataRequest.datatype.typestring)
        Request.AddParameter("DOC_TYPE", DOC_TYPE, DataRequest.datatype.typenumeric)
        Request.AddParameter("SYNOPSIS", Nothing, DataRequest.datatype.typememo)
        Request.AddParameter("CREATE_DATE", CREATE_DATE, DataRequest.datatype.typedate)
        Request.AddParameter("CREATED_BY", CREATED_BY, DataRequest.datatype.typestring)
        Request.AddParameter("SUBMISSION_URL", SUBMISSION_URL, DataRequest.datatype.typestring)
        Request.AddParameter("SUBMISSION_DATE", SUBMISSION_DATE, DataRequest.datatype.typedate)
        Request.AddParameter("SUBMISSION_BY", SUBMISSION_BY, DataRequest.datatype.typestring)
        Request.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.typenumeric)
        Request.AddParameter("DOC_BLOB", BLOB, DataRequest.datatype.typebinary)
        Request.RequestTransactional = False
        intRows = Me._Helper.ExecuteNonQuery(Request)
        Return intRows
    End Function
#End Region 'Insert MMDOCHIST

#Region "UPDATE_MMDOCUMENT"
    ''' <summary>
    ''' Rewrites a document's descriptive fields through UPD_MMDOCUMENT and returns the affected-row
    ''' count. Each optional argument that is left out is sent as Nothing. UPD_MMDOCUMENT decides
    ''' whether such a field keeps its stored value or is cleared.
    ''' </summary>
    Public Function UPDATE_MMDOCUMENT(ByVal DOC_NO As Integer, ByVal DOC_REF As String, ByVal DOC_DESC As String, ByVal DOC_TYPE As Integer, _
    ByVal DOC_CLASS As String, ByVal Node_NUM As Integer, Optional ByVal VERSION As Object = Nothing, Optional ByVal SYNOPSIS As Object = Nothing, _
    Optional ByVal SUBMISSION_URL As Object = Nothing, Optional ByVal SUBMISSION_DATE As Object = Nothing, Optional ByVal SUBMISSION_BY As Object = Nothing, _
    Optional ByVal SERVICE_DONE As Object = Nothing, Optional ByVal DOC_STATUS_BY As Object = Nothing) As Integer
        Dim intRows As Integer = 0
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "UPD_MMDOCUMENT"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.typenumeric)
        Request.AddParameter("DOC_REF", DOC_REF, DataRequest.datatype.typestring)
        Request.AddParameter("DOC_DESC", DOC_DESC, DataRequest.datatype.typestring)
        Request.AddParameter("DOC_TYPE", DOC_TYPE, DataRequest.datatype.typenumeric)
        Request.AddParameter("DOC_CLASS", DOC_CLASS, DataRequest.datatype.typestring)
        Request.AddParameter("NODE_NUM", Node_NUM, DataRequest.datatype.typenumeric)
        Request.AddParameter("VERSION", VERSION, DataRequest.datatype.typestring)
        Request.AddParameter("SYNOPSIS", SYNOPSIS, DataRequest.datatype.typememo)
        Request.AddParameter("SUBMISSION_URL", SUBMISSION_URL, DataRequest.datatype.typestring)
        Request.AddParameter("SUBMISSION_DATE", SUBMISSION_DATE, DataRequest.datatype.typedate)
        Request.AddParameter("SUBMISSION_BY", SUBMISSION_BY, DataRequest.datatype.typestring)
        Request.AddParameter("DOC_STATUS_BY", DOC_STATUS_BY, DataRequest.datatype.typestring)
        Request.RequestTransactional = False
        intRows = Me._Helper.ExecuteNonQuery(Request)
        Return intRows
    End Function
#End Region 'UPDATE_MMDOCUMENT

#Region "Update MMDocBlob"
    ''' <summary>
    ''' Replaces the stored bytes for the document through UPD_MMDOCBLOB at once; the queued
    ''' counterpart used in check-in batches is UpdateMMDocBlobForCheckIn.
    ''' </summary>
    Public Function Update_MMDocBLOB(ByVal DOC_NO As Integer, ByVal BLOB As Byte()) As Integer
        Dim intRows As Integer = 0
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "UPD_MMDOCBLOB"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.typenumeric)
        Request.AddParameter("DOC_BLOB", BLOB, DataRequest.datatype.typebinary)
        Request.RequestTransactional = False
        intRows = Me._Helper.ExecuteNonQuery(Request)
        Return intRows
    End Function
#End Region 'Update MMDocBlob

#Region "Update MMDOCHIST"
    ''' <summary>
    ''' Rewrites the history row for one document and version, including its blob, through
    ''' UPD_MMDOCHIST at once and returns the affected-row count.
    ''' </summary>
    Public Function Update_MMDOCHIST(ByVal DOC_NO As Integer, ByVal VERSION As String, ByVal DOC_REF As String, _
    ByVal DOC_DESC As String, ByVal DOC_TYPE As Integer, ByVal CREATE_DATE As Date, _
    ByVal CREATED_BY As String, ByVal SUBMISSION_URL As String, ByVal SUBMISSION_DATE As Date, _
    ByVal SUBMISSION_BY As String, ByVal NODE_NUM As Integer, ByVal DOC_BLOB As Byte()) As Integer
        Dim intRows As Integer = 0
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "UPD_MMDOCHIST"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.typenumeric)
        Request.AddParameter("VERSION", VERSION, DataRequest.datatype.typestring)
        Request.AddParameter("DOC_REF", DOC_REF, DataRequest.datatype.typestring)
        Request.AddParameter("DOC_DESC", DOC_DESC, DataRequest.datatype.typestring)
        Request.AddParameter("DOC_TYPE", DOC_TYPE, DataRequest.datatype.typenumeric)
        Request.AddParameter("CREATE_DATE", CREATE_DATE, DataRequest.datatype.typedate)
        Request.AddParameter("CREATE_BY", CREATED_BY, DataRequest.datatype.typestring)
        Request.AddParameter("SUBMISSION_URL", SUBMISSION_URL, DataRequest.datatype.typestring)
        Request.AddParameter("SUBMISSION_DATE", SUBMISSION_DATE, DataRequest.datatype.typedate)
        Request.AddParameter("SUBMISSION_BY", SUBMISSION_BY, DataRequest.datatype.typestring)
        Request.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.typenumeric)
        Request.AddParameter("DOC_BLOB", DOC_BLOB, DataRequest.datatype.typebinary)
        Request.RequestTransactional = False
        intRows = Me._Helper.ExecuteNonQuery(Request)
        Return intRows
    End Function
#End Region ' UPDATE MMDOCHIST

#End Region 'MMDocument core functions

#Region "MMDocument Select Functions"

#Region "Select_Document_Created_By_Me"

    ''' <summary>
    ''' Lists documents created by USERID through SEL_DOCUMENT_CREATED_BY_ME. When DOC_TYPE is
    ''' omitted it reaches the procedure as Nothing, and the procedure decides what that selects.
    ''' The helper's table is returned as it is, which may be Nothing.
    ''' </summary>
    Public Function Select_Document_Created_By_Me(ByVal USERID As String, Optional ByVal DOC_TYPE As String = Nothing) As DataTable
        Dim intRows As Integer = 0
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SEL_DOCUMENT_CREATED_BY_ME"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("USERID", USERID, DataRequest.datatype.typestring)
        Request.AddParameter("DOC_TYPE", DOC_TYPE, DataRequest.datatype.typenumeric)
        Request.RequestTransactional = False

        Return Me._Helper.ExecuteDataTable(Request)
    End Function
#End Region 'Select_Document_Created_By_Me

#Region "Select_Document_Created_By_Me_Nodal"

    ''' <summary>
    ''' Same listing as Select_Document_Created_By_Me, narrowed to one node by passing NODE_NUM to
    ''' SEL_DOC_CREATED_BY_ME_NODAL; an omitted DOC_TYPE is again sent as Nothing.
    ''' </summary>
    Public Function Select_Document_Created_By_Me_Nodal(ByVal USERID As String, ByVal NODE_NUM As Integer, Optional ByVal DOC_TYPE As String = Nothing) As DataTable
        Dim intRows As Integer = 0
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SEL_DOC_CREATED_BY_ME_NODAL"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("USERID", USERID, DataRequest.datatype.typestring)
        Request.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.typenumeric)
        Request.AddParameter("DOC_TYPE", DOC_TYPE, DataRequest.datatype.typenumeric)
        Request.RequestTransactional = False

        Return Me._Helper.ExecuteDataTable(Request)
    End Function
#End Region 'Select_Document_Created_By_Me_Nodal

#Region "Select_All_Document_For_Node"

    ''' <summary>
    ''' Lists every document on one node through SEL_All_DOC_NODAL, with no user filter; an omitted
    ''' DOC_TYPE is sent as Nothing and the table is returned unchanged.
    ''' </summary>
    Public Function Select_All_Document_For_Node(ByVal NODE_NUM As Integer, Optional ByVal DOC_TYPE As String = Nothing) As DataTable
        Dim intRows As Integer = 0
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SEL_All_DOC_NODAL"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.typenumeric)
        Request.AddParameter("DOC_TYPE", DOC_TYPE, DataRequest.datatype.typenumeric)
        Request.RequestTransactional = False

        Return Me._Helper.ExecuteDataTable(Request)
    End Function
#End Region 'Select_All_Document_For_Node

#Region "Select_Document_Checkedout_To_Me_Node"

    ''' <summary>
    ''' Lists documents checked out to USERID on one node through SEL_DOC_CHKED_TO_ME_NODE. The type
    ''' argument here is named DOCTYPE, matching the procedure's parameter name rather than the
    ''' DOC_TYPE used by its neighbours.
    ''' </summary>
    Public Function Select_Document_Checkedout_To_Me_Node(ByVal USERID As String, ByVal NODE_NUM As Integer, Optional ByVal DOCTYPE As String = Nothing) As DataTable
        Dim intRows As Integer = 0
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SEL_DOC_CHKED_TO_ME_NODE"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("USERID", USERID, DataRequest.datatype.typestring)
        Request.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.typenumeric)
        Request.AddParameter("DOCTYPE", DOCTYPE, DataRequest.datatype.typenumeric)
        Request.RequestTransactional = False

        Return Me._Helper.ExecuteDataTable(Request)
    End Function
#End Region 'Select_Document_Checkedout_To_Me_Node

#Region "Select_Document_Checkedout_To_Me"

    ''' <summary>
    ''' Node-independent form of Select_Document_Checkedout_To_Me_Node: it sends only USERID and
    ''' DOCTYPE to SEL_DOCUMENT_CHECKED_TO_ME and returns the helper's table.
    ''' </summary>
    Public Function Select_Document_Checkedout_To_Me(ByVal USERID As String, Optional ByVal DOCTYPE As String = Nothing) As DataTable
        Dim intRows As Integer = 0
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SEL_DOCUMENT_CHECKED_TO_ME"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("USERID", USERID, DataRequest.datatype.typestring)
        Request.AddParameter("DOCTYPE", DOCTYPE, DataRequest.datatype.typenumeric)
        Request.RequestTransactional = False

        Return Me._Helper.ExecuteDataTable(Request)
    End Function
#End Region 'Select_Document_Checkedout_To_Me

#Region "Select_Document_Last_Submitted_By_Me"

    ''' <summary>
    ''' Lists documents whose last submission was by USERID through SEL_DOCUMENT_LAST_SUB_BY_ME,
    ''' returning the helper's table unchanged.
    ''' </summary>
    Public Function Select_Document_Last_Submitted_By_Me(ByVal USERID As String, Optional ByVal DOC_TYPE As String = Nothing) As DataTable
        Dim intRows As Integer = 0
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SEL_DOCUMENT_LAST_SUB_BY_ME"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("USERID", USERID, DataRequest.datatype.typenumeric)
        Request.AddParameter("DOC_TYPE", DOC_TYPE, DataRequest.datatype.typenumeric)
        Request.RequestTransactional = False

        Return Me._Helper.ExecuteDataTable(Request)
    End Function
#End Region 'Select_Document_Last_Submitted_By_Me

#Region "Select_Document_Last_Submitted_By_Me_Nodal"

    ''' <summary>
    ''' Per-node form of Select_Document_Last_Submitted_By_Me, adding NODE_NUM for
    ''' SEL_DOC_LAST_SUB_BY_ME_NODAL.
    ''' </summary>
    Public Function Select_Document_Last_Submitted_By_Me_Nodal(ByVal USERID As String, ByVal NODE_NUM As Integer, Optional ByVal DOC_TYPE As String = Nothing) As DataTable
        Dim intRows As Integer = 0
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SEL_DOC_LAST_SUB_BY_ME_NODAL"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("USERID", USERID, DataRequest.datatype.typenumeric)
        Request.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.typenumeric)
        Request.AddParameter("DOC_TYPE", DOC_TYPE, DataRequest.datatype.typenumeric)
        Request.RequestTransactional = False

        Return Me._Helper.ExecuteDataTable(Request)
    End Function
#End Region 'Select_Document_Last_Submitted_By_Me_Nodal

#Region "Select_Document_Need_Review_Approve"

    ''' <summary>
    ''' Lists documents awaiting review or approval by USERID through SEL_DOC_NEED_REVIEW_APPROVE;
    ''' when DOC_TYPE is omitted it is sent as Nothing.
    ''' </summary>
    Public Function Select_Document_Need_Review_Approve(ByVal USERID As String, Optional ByVal DOC_TYPE As String = Nothing) As DataTable
        Dim intRows As Integer = 0
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SEL_DOC_NEED_REVIEW_APPROVE"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("USERID", USERID, DataRequest.datatype.typenumeric)
        Request.AddParameter("DOC_TYPE", DOC_TYPE, DataRequest.datatype.typenumeric)
        Request.RequestTransactional = False

        Return Me._Helper.ExecuteDataTable(Request)
    End Function
#End Region 'Select_Document_Need_Review_Approve

#Region "Select_Doc_Need_Review_Approve_Nodal"

    ''' <summary>
    ''' Per-node form of Select_Document_Need_Review_Approve, sending NODE_NUM to
    ''' SEL_DOC_REVIEW_APROV_NODAL as well.
    ''' </summary>
    Public Function Select_Doc_Need_Review_Approve_Nodal(ByVal USERID As String, ByVal NODE_NUM As Integer, Optional ByVal DOC_TYPE As String = Nothing) As DataTable
        Dim intRows As Integer = 0
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SEL_DOC_REVIEW_APROV_NODAL"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("USERID", USERID, DataRequest.datatype.typenumeric)
        Request.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.typenumeric)
        Request.AddParameter("DOC_TYPE", DOC_TYPE, DataRequest.datatype.typenumeric)
        Request.RequestTransactional = False

        Return Me._Helper.ExecuteDataTable(Request)
    End Function
#End Region 'Select_Doc_Need_Review_Approve_Nodal

#Region "Select_Document_On_Nodes"

    ''' <summary>
    ''' Lists the documents for a node through SEL_DOCUMENT_ON_NODES. The parameters are named
    ''' NODENUM and DOCTYPE here, which is what that procedure is called with.
    ''' </summary>
    Public Function Select_Document_On_Nodes(ByVal NodeNum As Integer, Optional ByVal Doc_Type As String = Nothing) As DataTable
        Dim intRows As Integer = 0
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SEL_DOCUMENT_ON_NODES"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("NODENUM", NodeNum, DataRequest.datatype.typenumeric)
        Request.AddParameter("DOCTYPE", Doc_Type, DataRequest.datatype.typenumeric)
        Request.RequestTransactional = False

        Return Me._Helper.ExecuteDataTable(Request)
    End Function
#End Region 'Select_Document_On_Nodes

#Region "Select_Granted_Doc_Detail"

    ''' <summary>
    ''' Returns the detail rows SEL_DOCUMENT_FOR_DOC gives for one document number. The If returns
    ''' the helper's result in both branches, so a Nothing result stays Nothing and an empty table
    ''' stays empty.
    ''' </summary>
    Public Function SEL_GRANTED_DOC_DETAIL(ByVal DOC_NO As Integer, Optional ByVal DOC_TYPE As String = Nothing) As DataTable
        Dim request As New DataRequest(_Provider)
        request.RequestCommand = "SEL_DOCUMENT_FOR_DOC"
        request.RequestCommandType = CommandType.StoredProcedure
        request.AddParameter("DOCNO", DOC_NO, DataRequest.datatype.typenumeric)
        request.AddParameter("DOCTYPE", DOC_TYPE, DataRequest.datatype.typestring)
        request.RequestTransactional = False
        Dim dt As DataTable = Me._Helper.ExecuteDataTable(request)
        If dt IsNot Nothing Then
            Return dt
        Else
            Return Nothing
        End If
    End Function
#End Region 'Select_Granted_Doc_Detail

#End Region 'MMDocument Select Functions

#Region "MMDOCHIST Select Functions"


#End Region 'MMDOCHIST Select Functions

#Region "MMDocument Helper Functions"

#Region "Select_Document_Class"
    ''' <summary>
    ''' Gets All the Document Class from the Document_Class table
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Select_Document_Class() As DataTable
        ' Runs SEL_DOC_CLASS and returns the table only when it has rows. An empty result becomes
        ' Nothing, so callers test for Nothing rather than for zero rows, the same rule
        ' SELECT_MMDOCUMETNCLASS_ALL follows.
        Dim DT_DocClass As New DataTable
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SEL_DOC_CLASS"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.RequestTransactional = False

        DT_DocClass = Me._Helper.ExecuteDataTable(Request)
        If Not DT_DocClass Is Nothing And DT_DocClass.Rows.Count > 0 Then
            Return DT_DocClass
        End If
        Return Nothing
    End Function
#End Region

#Region "Get Document Reference Format"
    ''' <summary>
    ''' Looks up the reference format stored for a node and document class through
    ''' SEL_MMNODECLASS_FOR_NODEDOC. DCT_GetNodeClassForNode(NODE_NUM, DOC_CLASS) and
    ''' DCT_IsRecord_In_MMNODECLASS call the same procedure. Returns REF_FMT from the first row, or
    ''' an empty string when nothing matches. A DBNull REF_FMT also becomes an empty string through
    ''' ToString.
    ''' </summary>
    Public Function GetDocumentReferenceFormat(ByVal NODE_NUM As Integer, ByVal DOC_CLASS As String) As String
        Dim dt_Ref As New DataTable
        Dim strRefForm As String = ""
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SEL_MMNODECLASS_FOR_NODEDOC"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.typenumeric)
        Request.AddParameter("DOC_CLASS", DOC_CLASS, DataRequest.datatype.typestring)
        Request.RequestTransactional = False
        dt_Ref = Me._Helper.ExecuteDataTable(Request)
        If Not dt_Ref Is Nothing And dt_Ref.Rows.Count > 0 Then
            If dt_Ref.Rows.Count > 0 Then
                strRefForm = dt_Ref.Rows(0).Item("REF_FMT").ToString
            End If
        End If
        Return strRefForm
    End Function
#End Region 'Get Document Reference Format

#Region "Get Document Reference"
    ''' <summary>
    ''' Returns the greatest existing DOC_REF that fits a format in which each ? marks a variable
    ''' part, or an empty string when none matches. The format is cut at every ?, and the pieces
    ''' become LIKE conditions joined by AND. When the format has no dash after its first character,
    ''' the whole format instead becomes a single LIKE with each ? replaced by %.
    ''' </summary>
    Public Function GetDocumentReference(ByVal DOC_REF_FMT As String) As String
        Dim strDocRefNo As String = ""
        Dim strSQL As String = ""
        Dim strDocRefSplit() As String
        Dim strCriteria As String = ""
        Dim dt_DocRef As New DataTable
        Dim Request As New DataRequest(_Provider)
        ' Single quotes are doubled before splitting, so every piece can sit inside a quoted SQL
        ' literal. Examples: "QA-?" splits into "QA-" and an empty piece, and "AB-?-CD" splits
        ' into "AB-" and "-CD".
        strDocRefSplit = DOC_REF_FMT.Replace("'", "''").Split("?")
        ' IndexOf must be above 0, so a dash at position 0 does not count. "-AB?" therefore takes
        ' the else branch and becomes DOC_REF LIKE '-AB%'.
        If DOC_REF_FMT.IndexOf("-") > 0 Then
            For intCounter As Integer = 0 To strDocRefSplit.Length - 1
                ' Empty pieces are skipped, such as the one after a trailing ? or before a leading
                ' ?. "?-XY" therefore yields a single condition.
                If Len(strDocRefSplit(intCounter)) > 0 Then
                    If Len(strCriteria.Trim) = 0 Then
                        ' Mid with a start equal to the length reads the last character. A piece
                        ' ending in - is treated as a prefix and gets a trailing %, so "QA-" gives
                        ' DOC_REF LIKE 'QA-%'. Any other piece is treated as a suffix and gets a
                        ' leading %, so "-XY" gives DOC_REF LIKE '%-XY'.
                        If Mid(strDocRefSplit(intCounter), strDocRefSplit(intCounter).Length, 1) = "-" Then
                            strCriteria = "DOC_REF LIKE '" & strDocRefSplit(intCounter) & "%'"
                        Else
                            strCriteria = "DOC_REF LIKE '%" & strDocRefSplit(intCounter) & "'"
                        End If
                    Else
                        ' Later pieces follow the same prefix and suffix rule and are joined with
                        ' AND. Example: "AB-?-CD" gives DOC_REF LIKE 'AB-%' AND DOC_REF LIKE
                        ' '%-CD'.
                        If Mid(strDocRefSplit(intCounter), strDocRefSplit(intCounter).Length, 1) = "-" Then
                            strCriteria = strCriteria & " AND DOC_REF LIKE '" & strDocRefSplit(intCounter) & "%'"
                        Else
                            strCriteria = strCriteria & " AND DOC_REF LIKE '%" & strDocRefSplit(intCounter) & "'"
                        End If
                    End If
                End If
            Next
        Else
            ' Without a usable dash, every ? becomes %, so "AB??" turns into DOC_REF LIKE 'AB%%'.
            ' Quotes are doubled on the original format for this literal.
            strCriteria = "DOC_REF LIKE '" & Replace(DOC_REF_FMT.Replace("'", "''"), "?", "%") & "'"
        End If
        ' Ordering is by the text of DOC_REF, descending. The first row is therefore the greatest
        ' reference in the database's string ordering, not the one with the largest number inside
        ' it.
        Request.RequestCommand = "SELECT DOC_REF FROM MMDOCUMENT WHERE " & strCriteria & " Order By DOC_REF Desc"
        Request.RequestCommandType = CommandType.Text
        dt_DocRef = Me._Helper.ExecuteDataTable(Request)
        If Not dt_DocRef Is Nothing AndAlso dt_DocRef.Rows.Count > 0 Then
            strDocRefNo = dt_DocRef.Rows(0).Item("DOC_REF")
        End If
        Return strDocRefNo
    End Function
#End Region 'Get Document Reference

#Region "DOC_REF_EXISTS_FOR_DOC_REF"
    ''' <summary>
    ''' Asks SEL_DOC_FOR_DOCREF whether a document with this reference exists for the given node and
    ''' class. NODE_NUM arrives as a String here and is sent with the string type. The result is
    ''' False when the helper returns Nothing or an empty table.
    ''' </summary>
    Public Function DOC_REF_EXISTS_FOR_DOC_REF(ByVal NODE_NUM As String, ByVal DOC_CLASS As String, ByVal DOC_REF As String) As Boolean
        Dim Request As New DataRequest(_Provider)
        Dim bln_RecordExists As Boolean = False
        Request.RequestCommand = "SEL_DOC_FOR_DOCREF"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.typestring)
        Request.AddParameter("DOC_CLASS", DOC_CLASS, DataRequest.datatype.typestring)
        Request.AddParameter("DOC_REF", DOC_REF, DataRequest.datatype.typestring)
        Dim dt_DocRef As DataTable = Me._Helper.ExecuteDataTable(Request)
        If dt_DocRef IsNot Nothing AndAlso dt_DocRef.Rows.Count > 0 Then
            bln_RecordExists = True
        End If

        Return bln_RecordExists
    End Function
#End Region 'DOC_REF_EXISTS_FOR_DOC_REF

#Region "Get Parent Node"
    ''' <summary>
    ''' Finds the node linked above NODE_NUM in MMNODESTRUCTURE and returns NODE_FROM of the first
    ''' row whose NODE_TO is this node and whose LINK_TYPE is 'P'. A Nothing table gives 0. An empty
    ''' table lets the function end without a Return, and Visual Basic then hands back the Integer
    ''' default, also 0. Example: a row with NODE_FROM 3, NODE_TO 8 and LINK_TYPE 'P' makes this
    ''' return 3 for node 8.
    ''' </summary>
    Public Function GetParentNodeForChild(ByVal NODE_NUM As Integer) As Integer
        Dim Request As New DataRequest(_Provider)
        Dim dt_Parent As New DataTable
        Request.RequestCommand = "SELECT NODE_FROM from MMNODESTRUCTURE Where NODE_TO = " & NODE_NUM & " AND LINK_TYPE= 'P'"
        Request.RequestCommandType = CommandType.Text
        dt_Parent = Me._Helper.ExecuteDataTable(Request)
        If Not dt_Parent Is Nothing Then
            If dt_Parent.Rows.Count > 0 Then
                Return dt_Parent.Rows(0).Item("NODE_FROM")
            End If
        Else
            Return 0
        End If

    End Function

#End Region 'Get Parent Node

#Region "Get Child Node"
    ''' <summary>
    ''' Mirror of GetParentNodeForChild: it matches NODE_FROM and returns NODE_TO, so the row in
    ''' that example makes this return 8 for node 3. No ORDER BY is given, so with several 'P'
    ''' children the first row the database returns is used. An empty table again ends without a
    ''' Return and yields 0.
    ''' </summary>
    Public Function GetChildNodeForNode(ByVal NODE_NUM As Integer) As Integer
        Dim Request As New DataRequest(_Provider)
        Dim dt_Child As New DataTable
        Request.RequestCommand = "SELECT NODE_TO from MMNODESTRUCTURE Where NODE_FROM = " & NODE_NUM & " AND LINK_TYPE= 'P'"
        Request.RequestCommandType = CommandType.Text
        dt_Child = Me._Helper.ExecuteDataTable(Request)
        If Not dt_Child Is Nothing And dt_Child.Rows.Count > 0 Then
            If dt_Child.Rows.Count > 0 Then
                Return dt_Child.Rows(0).Item("NODE_TO")
            End If
        Else
            Return 0
        End If

    End Function

#End Region 'Get Child Node

#Region "Get NodeDescription For Node"

    ''' <summary>
    ''' Reads Node_Desc from the first row SEL_NODE_DISP_INFO returns for the node, or returns an
    ''' empty string when there is no row or no table.
    ''' </summary>
    Public Function GetNodeDescriptionForNode(ByVal Node_Num As Integer) As String
        Dim Request As New DataRequest(_Provider)
        Dim dt_Node As New DataTable
        Dim strDescription As String = ""
        Request.RequestCommand = "SEL_NODE_DISP_INFO"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("NODE_NUM", Node_Num, DataRequest.datatype.typenumeric)
        dt_Node = Me._Helper.ExecuteDataTable(Request)
        If Not dt_Node Is Nothing AndAlso dt_Node.Rows.Count > 0 Then
            strDescription = dt_Node.Rows(0).Item("Node_Desc")
        End If
        Return strDescription
    End Function
#End Region 'Get NodeDescription For Node

#Region "DOCExistsInMMDOCHIST"
    ''' <summary>
    ''' Checks MMDOCHIST with inline SQL. A VERSION that is empty or all spaces drops the version
    ''' filter, so the check becomes any history at all for the document. Otherwise the trimmed
    ''' version, with quotes doubled, must match. Example: DOC_NO 12 and VERSION " 1.2 " give WHERE
    ''' DOC_NO = 12 AND VERSION = '1.2'. DocumentExistsInDocHist makes a comparable check through a
    ''' procedure.
    ''' </summary>
    Public Function DOCExistsInMMDOCHIST(ByVal DOC_NO As Integer, Optional ByVal VERSION As String = "") As Boolean
        Dim strSQL As String = ""
        Dim bln_DocExists As Boolean = False
        Dim dt_Table = New DataTable
        Dim Request As New DataRequest(_Provider)
        If VERSION.Trim.Length > 0 Then
            strSQL = "Select * from MMDOCHIST Where DOC_NO = " & DOC_NO & " AND VERSION = '" & VERSION.Trim.Replace("'", "''") & "'"
        Else
            strSQL = "Select * from MMDOCHIST Where DOC_NO = " & DOC_NO
        End If
        Request.RequestCommand = strSQL
        Request.RequestCommandType = CommandType.Text
        dt_Table = Me._Helper.ExecuteDataTable(Request)
        If dt_Table IsNot Nothing Then
            Return IIf(dt_Table.Rows.Count > 0, True, False)
        End If

        Return bln_DocExists
    End Function
#End Region 'DOCExistsInMMDOCHIST

#Region "SELECT_DOCHIST_FOR_DOC_VERSION"
    ''' <summary>
    ''' Returns every MMDOCHIST column for one document and trimmed version as the helper's table.
    ''' VERSION must not be Nothing, because Trim is called on it.
    ''' </summary>
    Public Function SELECT_DOCHIST_FOR_DOC_VERSION(ByVal DOC_NO As Integer, ByVal VERSION As String) As DataTable
        Dim dt_Hist As DataTable = Nothing
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "Select * from MMDOCHIST Where DOC_NO = " & DOC_NO & " AND VERSION = '" & VERSION.Trim.Replace("'", "''") & "'"
        Request.RequestCommandType = CommandType.Text
        dt_Hist = Me._Helper.ExecuteDataTable(Request)
        Return dt_Hist
    End Function
#End Region 'SELECT_DOCHIST_FOR_DOC_VERSION

#Region "Get Document Status"

    ''' <summary>
    ''' Returns DOC_STATUS from the first row of SEL_DOC_STATUS, or an empty string when there is
    ''' none. The codes 'R', 'A' and 'I' are written by UPD_MMDOCUMEMT_FOR_APPROVAL_REVIEW.
    ''' </summary>
    Public Function Select_Document_Status(ByVal DOC_NO As Integer) As String
        Dim strDocStatus As String = ""
        Dim DT_DocStatus As New DataTable
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SEL_DOC_STATUS"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.typenumeric)
        Request.RequestTransactional = False
        DT_DocStatus = Me._Helper.ExecuteDataTable(Request)
        If Not DT_DocStatus Is Nothing AndAlso DT_DocStatus.Rows.Count > 0 Then
            strDocStatus = DT_DocStatus.Rows(0).Item("DOC_STATUS")
        End If
        Return strDocStatus
    End Function
#End Region '"Get Document Status"

#Region "Get Creation Detail"
    ''' <summary>
    ''' Formats a creation line from the first row of SEL_DOC_CREATION_DETAIL: CREATION_DETAIL, then
    ''' " by ", then USER_NAME. The result is an empty string when the helper returns no table or no
    ''' rows.
    ''' </summary>
    Public Function GetDocumentCreationDetails(ByVal USER_CODE As String, ByVal DOC_NO As Integer) As String
        Dim strResult As String = ""
        Dim DT_Document As New DataTable
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.RequestCommand = "SEL_DOC_CREATION_DETAIL"
        Request.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.typenumeric)
        Request.RequestTransactional = False
        DT_Document = Me._Helper.ExecuteDataTable(Request)
        If Not DT_Document Is Nothing Then
            If DT_Document.Rows.Count > 0 Then
                strResult = DT_Document.Rows(0).Item("CREATION_DETAIL") & " by " & DT_Document.Rows(0).Item("USER_NAME")
            End If
        End If
        Return strResult
    End Function
#End Region 'Get Creation Detail


#Region "Get Document Submission Action Details"
    ''' <summary>
    ''' Builds "&lt;SUBMISSION_DETAIL&gt; by &lt;USER_NAME&gt; from: &lt;SUBMISSION_URL&gt;" from
    ''' the first row SEL_DOC_SUBMISSION_DETAIL returns for the user and document. The result is an
    ''' empty string when there is no row or no table.
    ''' </summary>
    Public Function GetDocumentSubmissionDetails(ByVal USER_CODE As String, ByVal DOC_NO As Integer) As String
        Dim strResult As String = ""
        Dim DT_Document As New DataTable
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.RequestCommand = "SEL_DOC_SUBMISSION_DETAIL"
        Request.AddParameter("USER_CODE", USER_CODE, DataRequest.datatype.typestring)
        Request.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.typenumeric)
        Request.RequestTransactional = False
        DT_Document = Me._Helper.ExecuteDataTable(Request)
        If Not DT_Document Is Nothing Then
            If DT_Document.Rows.Count > 0 Then
                strResult = DT_Document.Rows(0).Item("SUBMISSION_DETAIL") & " by " & DT_Document.Rows(0).Item("USER_NAME") & " from: " & DT_Document.Rows(0).Item("SUBMISSION_URL")
            Else
                strResult = ""
            End If
        End If
        Return strResult
    End Function
#End Region 'Get Document Submisson Action Details

#Region "Get Document detail for document"
    ''' <summary>
    ''' Returns the MMDOCUMENT data for one document through SEL_MMDOCUMENT_FOR_DOC.
    ''' CopyMMdocumentToMmDocHistForCheckIn and SELECT_MMDOC_FOR_DOC_RVW call the same procedure.
    ''' </summary>
    Public Function GetDocumentDetailForDoc(ByVal DOC_NO As Integer) As DataTable
        Dim dt As DataTable = Nothing
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SEL_MMDOCUMENT_FOR_DOC"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.typenumeric)
        dt = Me._Helper.ExecuteDataTable(Request)
        Return dt
    End Function
#End Region 'Get Document detail for document

#Region "Get User Document Status Action Details"
    ''' <summary>
    ''' Formats "&lt;LAST_STATUS_DETAIL&gt; by &lt;USER_NAME&gt;" from the first row of
    ''' SEL_DOC_LAST_STATUS_DETAIL, or returns an empty string when that row is absent. The helper
    ''' is expected to return a table here, because Rows is read at once.
    ''' </summary>
    Public Function GetDocumentLastStatusDetails(ByVal USER_CODE As String, ByVal DOC_NO As Integer) As String
        Dim strResult As String
        Dim DT_Document As New DataTable
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.RequestCommand = "SEL_DOC_LAST_STATUS_DETAIL"
        Request.AddParameter("USER_CODE", USER_CODE, DataRequest.datatype.typestring)
        Request.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.typenumeric)
        Request.RequestTransactional = False
        DT_Document = Me._Helper.ExecuteDataTable(Request)
        If DT_Document.Rows.Count > 0 Then
            strResult = DT_Document.Rows(0).Item("LAST_STATUS_DETAIL") & " by " & DT_Document.Rows(0).Item("USER_NAME")
        Else
            strResult = ""
        End If
        Return strResult
    End Function
#End Region 'Get User Document Status Action Details

#Region "DocumentExistsInBLOB"
    ''' <summary>
    ''' True when SEL_DOC_IN_BLOB returns a row for the document. A caller can use this to choose
    ''' between Insert_MMDocBLOB and Update_MMDocBLOB, or to set the DocumentInMMDocBlob flag of
    ''' UpdateMMDocBlobForCheckIn.
    ''' </summary>
    Public Function DocumentExistsInBLOB(ByVal DOC_NO As Integer) As Boolean
        Dim DT_Doc As New DataTable
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SEL_DOC_IN_BLOB"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.typenumeric)
        Request.RequestTransactional = False
        DT_Doc = Me._Helper.ExecuteDataTable(Request)
        If Not DT_Doc Is Nothing And DT_Doc.Rows.Count > 0 Then
            Return True
        End If
        Return False
    End Function
#End Region

#Region "GetNumberOfUserDocuments"
    ''' <summary>
    ''' Returns total number of Document created by USER_ID
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetNumberOfUserDocuments(ByVal USER_ID As Integer) As String
        ' Counts the rows SEL_ALL_DOC_FOR_USER returns and gives the count as text, for example
        ' "5", or "0" when the helper returns Nothing. Every row is fetched just to be counted.
        Dim DT_Doc As New DataTable
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SEL_ALL_DOC_FOR_USER"
        Request.AddParameter("USER_ID", USER_ID, DataRequest.datatype.typenumeric)
        Request.RequestTransactional = False
        Request.RequestCommandType = CommandType.StoredProcedure
        DT_Doc = Me._Helper.ExecuteDataTable(Request)
        If Not DT_Doc Is Nothing Then
            Return DT_Doc.Rows.Count.ToString
        End If
        Return "0"
    End Function
#End Region 'GetNumberOfUserDocuments

#End Region 'MMDocument Helper Functions

#Region "MMDOCHIST Helper Function"

#End Region 'MMDOCHIST Helper Function

#End Region

#Region " IDisposable Support "
    ''' <summary>
    ''' Releases the helper reference once. Afterwards _Helper is Nothing, so any data method called
    ''' later fails at its first helper call; the instance is not reusable after disposal.
    ''' disposedValue is set even when disposing is False.
    ''' </summary>
    Protected Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                _Helper = Nothing

            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    ''' <summary>
    ''' Dispose method
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

#Region "DCT_GetMMDOCUMETNCLASS_ALL"
    ''' <summary>
    ''' Returns all document classes from SEL_MMDOCCLASS_ALL, or Nothing when there are none.
    ''' DCT_GetAllActiveDocClass, by contrast, returns even an empty table.
    ''' </summary>
    Public Function SELECT_MMDOCUMETNCLASS_ALL() As DataTable
        Dim dtClass As New DataTable
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SEL_MMDOCCLASS_ALL"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.RequestTransactional = False
        dtClass = Me._Helper.ExecuteDataTable(Request)
        If dtClass IsNot Nothing And dtClass.Rows.Count > 0 Then
            Return dtClass
        End If
        Return Nothing
    End Function
#End Region 'DCT_GetMMDOCUMETNCLASS_ALL

#Region "SEL_MMDOCBLOB_FOR_DOCNO"
    ''' <summary>
    ''' Gets a reader over the stored BLOB of the document
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SEL_MMDOCBLOB_FOR_DOCNO(ByVal DOC_NO As Integer) As IDataReader
        ' Returns the helper's IDataReader without reading from it. The caller takes it over and
        ' must read the blob from it and close it. GET_DOC_BLOB runs the same procedure into a
        ' buffered table instead.
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SEL_DOC_IN_BLOB"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.typestring)
        Request.RequestTransactional = False

        Dim rd_DocBlob As IDataReader = Me._Helper.ExecuteReader(Request)
        If rd_DocBlob IsNot Nothing Then
            Return rd_DocBlob
        End If
        Return Nothing
    End Function
#End Region 'SEL_MMDOCBLOB_FOR_DOCNO

#Region "Get_DOC_BLOB"
    ''' <summary>
    ''' Same procedure as SEL_MMDOCBLOB_FOR_DOCNO, but the result is buffered into a DataTable. The
    ''' whole blob is therefore held in memory and there is no reader left to close.
    ''' </summary>
    Public Function GET_DOC_BLOB(ByVal DOC_NO As Integer) As DataTable
        Dim dt_BLOB As New DataTable
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SEL_DOC_IN_BLOB"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.typestring)
        Request.RequestTransactional = False
        dt_BLOB = Me._Helper.ExecuteDataTable(Request)
        Return dt_BLOB
    End Function
#End Region 'Get_DOC_BLOB

#Region "GetSubmittedFileName"

    ''' <summary>
    ''' Returns the stored SUBMISSION_URL for the document as ExecuteAndReadString reads it. The
    ''' value is the whole stored text, not a file name extracted from it.
    ''' </summary>
    Public Function GetSubmittedFileName(ByVal Doc_No As Integer) As String
        Dim strFileName As String
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommandType = CommandType.Text
        Request.RequestCommand = "SELECT SUBMISSION_URL FROM MMDOCUMENT WHERE DOC_NO = " & Doc_No
        strFileName = Me._Helper.ExecuteAndReadString(Request, "SUBMISSION_URL")
        Return strFileName
    End Function

#End Region 'GetSubmittedFileName

#Region "Document Class Functions"

#Region "INSERT_MMDOCUMENTCLASS"
    ''' <summary>
    ''' Adds a document class through INS_MMDOCCLASS. The code is upper-cased first, so "qa" is
    ''' stored as "QA". UPDATE_MMDOCUMENTCLASS, DELETE_MMDOCUMENTCLASS and DocumentClassCodeExists
    ''' send the code as given, without this conversion. CLASS_ACTIVE arrives as a String and is
    ''' sent with the boolean type.
    ''' </summary>
    Public Function INSERT_MMDOCUMENTCLASS(ByVal DOC_CLASS As String, ByVal CLASS_DESC As String, ByVal CLASS_ACTIVE As String, ByVal CREATE_DATE As DateTime, ByVal CREATED_BY As String) As Integer
        Dim intRows As Integer = 0
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "INS_MMDOCCLASS"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("DOC_CLASS", DOC_CLASS.ToUpper, DataRequest.datatype.typestring)
        Request.AddParameter("CLASS_DESC", CLASS_DESC, DataRequest.datatype.typestring)
        Request.AddParameter("CLASS_ACTIVE", CLASS_ACTIVE, DataRequest.datatype.typeboolean)
        Request.AddParameter("CREATE_DATE", CREATE_DATE, DataRequest.datatype.typedate)
        Request.AddParameter("CREATED_BY", CREATED_BY, DataRequest.datatype.typestring)
        Request.RequestTransactional = False
        intRows = Me._Helper.ExecuteNonQuery(Request)
        Return intRows
    End Function
#End Region 'INSERT_MMDOCUMENTCLASS

#Region "UPDATE_MMDOCUMENTCLASS"
    ''' <summary>
    ''' Changes the description and active flag of a class through UPD_MMDOCCLASS. The class code
    ''' identifies the row and is passed exactly as given, with no upper-casing.
    ''' </summary>
    Public Function UPDATE_MMDOCUMENTCLASS(ByVal DOC_CLASS As String, ByVal CLASS_DESC As String, ByVal CLASS_ACTIVE As String) As Integer
        Dim intRows As Integer = 0
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "UPD_MMDOCCLASS"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("DOC_CLASS", DOC_CLASS, DataRequest.datatype.typestring)
        Request.AddParameter("CLASS_DESC", CLASS_DESC, DataRequest.datatype.typestring)
        Request.AddParameter("CLASS_ACTIVE", CLASS_ACTIVE, DataRequest.datatype.typeboolean)
        Request.RequestTransactional = False
        intRows = Me._Helper.ExecuteNonQuery(Request)
        Return intRows
    End Function
#End Region 'UPDATE_MMDOCUMENTCLASS

#Region "DELETE_MMDOCUMENTCLASS"
    ''' <summary>
    ''' Sends only the class code to the UPD_MMDOCLASS procedure and returns the affected-row count
    ''' the helper reports.
    ''' </summary>
    Public Function DELETE_MMDOCUMENTCLASS(ByVal DOC_CLASS As String) As Integer
        Dim intRows As Integer = 0
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "UPD_MMDOCLASS"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("DOC_CLASS", DOC_CLASS, DataRequest.datatype.typestring)
        Request.RequestTransactional = False
        intRows = Me._Helper.ExecuteNonQuery(Request)
        Return intRows
    End Function
#End Region 'DELETE_MMDOCUMENTCLASS

#Region "DocumentClassCodeExists"
    ''' <summary>
    ''' Reads the integer column DocClassCount from SEL_DOCCLASS_FOR_CODE through
    ''' ExecuteAndReadInteger. Any count above zero gives True and a count of 0 gives False.
    ''' </summary>
    Public Function DocumentClassCodeExists(ByVal DOC_CLASS As String) As Boolean
        Dim intRows As Integer = 0
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SEL_DOCCLASS_FOR_CODE"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("DOC_CLASS", DOC_CLASS, DataRequest.datatype.typestring)
        Request.RequestTransactional = False
        intRows = Me._Helper.ExecuteAndReadInteger(Request, "DocClassCount")
        If intRows > 0 Then
            Return True
        End If
        Return False
    End Function
#End Region 'DocumentClassCodeExists

#Region "GetDocClassCreationDetails"
    ''' <summary>
    ''' Builds "Created by &lt;USER_NAME&gt; on &lt;CREATION_DETAIL&gt;" from the first row, the
    ''' reverse of GetDocumentCreationDetails, which puts the detail first. The result is an empty
    ''' string when no row comes back.
    ''' </summary>
    Public Function GetDocClassCreationDetails(ByVal DOC_CLASS As String) As String
        Dim strResult As String
        Dim DT_DocClass As New DataTable
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.RequestCommand = "SEL_DOCCLASS_CREATION_DETAIL"
        Request.AddParameter("DOC_CLASS", DOC_CLASS, DataRequest.datatype.typestring)
        Request.RequestTransactional = False
        DT_DocClass = Me._Helper.ExecuteDataTable(Request)
        If DT_DocClass.Rows.Count > 0 Then
            strResult = "Created by " & DT_DocClass.Rows(0).Item("USER_NAME") & " on " & DT_DocClass.Rows(0).Item("CREATION_DETAIL")
        Else
            strResult = ""
        End If
        Return strResult
    End Function
#End Region 'GetDocClasseCreationDetails

#Region "GetDocClassDataForClassCode"
    ''' <summary>
    ''' Hands back the reader from SEL_DOCCLASS_FOR_CLASS unread; the caller reads the class fields
    ''' from it and is responsible for closing it.
    ''' </summary>
    Public Function GetDocClassDataForClassCode(ByVal DOC_CLASS As String) As IDataReader
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SEL_DOCCLASS_FOR_CLASS"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("DOC_CLASS", DOC_CLASS, DataRequest.datatype.typestring)
        Dim rd_DocClass As IDataReader = Me._Helper.ExecuteReader(Request)
        If rd_DocClass IsNot Nothing Then
            Return rd_DocClass
        End If
        Return Nothing
    End Function
#End Region 'GetDocClassDataForClassCode

#End Region 'Document Class Functions

#Region "Node Class Definition Functions"

#Region "DCT_GetMMNodeClassAll"
    ''' <summary>
    ''' Gets All the node class from the MMNodeClass table
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DCT_GetMMNodeClassAll() As DataTable
        ' Returns the helper's table from SEL_MMNODECLASS_ALL even when it is empty; only a
        ' Nothing result is returned as Nothing.
        Dim DT_NodeClass As New DataTable
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SEL_MMNODECLASS_ALL"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.RequestTransactional = False

        DT_NodeClass = Me._Helper.ExecuteDataTable(Request)
        If Not DT_NodeClass Is Nothing Then
            Return DT_NodeClass
        End If
        Return Nothing
    End Function
#End Region 'DCT_GetMMNodeClassAll

#Region "GET_MMNODECLASS_FOR_NODE"
    ''' <summary>
    ''' Node-only overload: lists the class settings of one node through SEL_MMNODECLASS_FOR_NODE.
    ''' The two-argument overload narrows the result to one class through a different procedure.
    ''' </summary>
    Public Function DCT_GetNodeClassForNode(ByVal NODE_NUM As Integer) As DataTable
        Dim dtNodeClasses As New DataTable
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SEL_MMNODECLASS_FOR_NODE"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.typenumeric)
        Request.RequestTransactional = False
        dtNodeClasses = Me._Helper.ExecuteDataTable(Request)
        If dtNodeClasses IsNot Nothing Then
            Return dtNodeClasses
        End If
        Return Nothing
    End Function
#End Region 'GET_MMNODECLASS_FOR_NODE

#Region "NodeClass core functions"
#Region "Insert MMNodeClass"
    ''' <summary>
    ''' Inserts template into MMNodeClass table
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DCT_INSERT_MMNODECLASS(ByVal NODE_NUM As Integer, ByVal DOC_CLASS As String, ByVal REF_FMT As String, ByVal CREATE_DATE As DateTime, ByVal CREATED_BY As String, ByVal TEMPLATE_NAME As String, ByVal TEMPLATE As Byte()) As Integer
        ' Adds a node-class row through INS_MMNODECLASS, holding the reference format and a
        ' template file. Any exception raised while the request is built or run is caught and
        ' dropped. The function then reaches its end without a Return and yields the Integer
        ' default 0, so the caller sees 0 both for a failure and for a statement that changed no
        ' rows.
        Dim intRows As Integer = 0
        Dim Request As New DataRequest(_Provider)
        Try
            Request.RequestCommand = "INS_MMNODECLASS"
            Request.RequestCommandType = CommandType.StoredProcedure
            Request.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.typenumeric)
            Request.AddParameter("DOC_CLASS", DOC_CLASS, DataRequest.datatype.typestring)
            Request.AddParameter("REF_FMT", REF_FMT, DataRequest.datatype.typestring)
            Request.AddParameter("CREATE_DATE", CREATE_DATE, DataRequest.datatype.typedate)
            Request.AddParameter("CREATED_BY", CREATED_BY, DataRequest.datatype.typestring)
            Request.AddParameter("TEMPLATE_NAME", TEMPLATE_NAME, DataRequest.datatype.typestring)
            Request.AddParameter("TEMPLATE", TEMPLATE, DataRequest.datatype.typebinary)
            intRows = Me._Helper.ExecuteNonQuery(Request)
            Return intRows
        Catch ex As Exception

        End Try

    End Function
#End Region 'Insert MMNodeClass

#Region "Update_MMNodeClass"
    ''' <summary>
    ''' Update a record in MMNodeClass
    ''' </summary>
    ''' <param name="NODE_NUM"></param>
    ''' <param name="DOC_CLASS"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DCT_UPDATE_MMNODECLASS(ByVal NODE_NUM As Integer, ByVal DOC_CLASS As String, ByVal REF_FMT As String, ByVal TEMPLATE As Byte(), ByVal TEMPLATE_NAME As String) As Integer
        ' Replaces the reference format, template bytes and template name for one node and class
        ' through UPD_MMNODECLASS. Exceptions are swallowed as in DCT_INSERT_MMNODECLASS, so a
        ' failure also comes back as 0.
        Dim intRows As Integer = 0
        Dim Request As New DataRequest(_Provider)
        Try
            Request.RequestCommand = "UPD_MMNODECLASS"
            Request.RequestCommandType = CommandType.StoredProcedure
            Request.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.typenumeric)
            Request.AddParameter("DOC_CLASS", DOC_CLASS, DataRequest.datatype.typestring)
            Request.AddParameter("REF_FMT", REF_FMT, DataRequest.datatype.typestring)
            Request.AddParameter("TEMPLATE", TEMPLATE, DataRequest.datatype.typebinary)
            Request.AddParameter("TEMPLATE_NAME", TEMPLATE_NAME, DataRequest.datatype.typestring)
            intRows = Me._Helper.ExecuteNonQuery(Request)
            Return intRows
        Catch ex As Exception

        End Try
    End Function
#End Region 'Update_MMNodeClass

#Region "Delete_MMNodeClass"
    ''' <summary>
    ''' Deletes a record from MMNodeClass
    ''' </summary>
    ''' <param name="NODE_NUM"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DCT_DELETE_MMNODECLASS(ByVal NODE_NUM As Integer, ByVal DOC_CLASS As String) As Integer
        ' Removes the row for one node and class through DEL_MMNODECLASS. Unlike the insert and
        ' update above, an exception here reaches the caller.
        Dim intRows As Integer = 0
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "DEL_MMNODECLASS"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.typenumeric)
        Request.AddParameter("DOC_CLASS", DOC_CLASS, DataRequest.datatype.typestring)
        Request.RequestTransactional = False
        intRows = Me._Helper.ExecuteNonQuery(Request)
        Return intRows
    End Function
#End Region 'Delete_MMNodeClass


#End Region 'NodeClass core functions

#Region "GET_MMNODECLASS_FOR_NODEDOC"
    ''' <summary>
    ''' Returns the row for one node and class, or the helper's empty or Nothing result unchanged.
    ''' GetDocumentReferenceFormat reads REF_FMT through this same procedure.
    ''' </summary>
    Public Function DCT_GetNodeClassForNode(ByVal NODE_NUM As Integer, ByVal DOC_CLASS As String) As DataTable
        Dim dt_nodeclass As DataTable = Nothing
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SEL_MMNODECLASS_FOR_NODEDOC"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.typenumeric)
        Request.AddParameter("DOC_CLASS", DOC_CLASS, DataRequest.datatype.typestring)
        Request.RequestTransactional = False
        dt_nodeclass = Me._Helper.ExecuteDataTable(Request)
        Return dt_nodeclass
    End Function
#End Region 'GET_MMNODECLASS_FOR_NODEDOC

#Region "DCT_IsRecord_In_MMNODECLASS"
    ''' <summary>
    ''' True when SEL_MMNODECLASS_FOR_NODEDOC returns a row. When the helper returns Nothing, the
    ''' function returns Nothing, which Visual Basic converts to False for a Boolean result.
    ''' </summary>
    Public Function DCT_IsRecord_In_MMNODECLASS(ByVal NODE_NUM As Integer, ByVal DOC_CLASS As String) As Boolean
        Dim dtNodeclass As New DataTable
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SEL_MMNODECLASS_FOR_NODEDOC"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.typenumeric)
        Request.AddParameter("DOC_CLASS", DOC_CLASS, DataRequest.datatype.typestring)
        Request.RequestTransactional = False
        dtNodeclass = Me._Helper.ExecuteDataTable(Request)
        If dtNodeclass IsNot Nothing Then
            Return IIf(dtNodeclass.Rows.Count > 0, True, False)
        End If
        Return Nothing
    End Function
#End Region 'DCT_IsRecord_In_MMNODECLASS

#Region "MMNODECLASS Helper Function"

#Region "GetNodeClassCreationDetails"
    ''' <summary>
    ''' Formats "Created By &lt;USER_NAME&gt; on &lt;CREATION_DETAIL&gt;" for a node and class.
    ''' ToString turns DBNull parts into empty text, so a row with no user name still yields
    ''' "Created By  on" followed by the detail.
    ''' </summary>
    Public Function DCT_GetCreationDetailForNodeClass(ByVal NODE_NUM As Integer, ByVal DOC_CLASS As String) As String
        Dim strResult As String = ""
        Dim DT_NodeClass As New DataTable
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SEL_NODECLASS_CREATION_DETAIL"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.typenumeric)
        Request.AddParameter("DOC_CLASS", DOC_CLASS, DataRequest.datatype.typestring)
        DT_NodeClass = Me._Helper.ExecuteDataTable(Request)
        If DT_NodeClass IsNot Nothing AndAlso DT_NodeClass.Rows.Count > 0 Then
            strResult = "Created By " & DT_NodeClass.Rows(0).Item("USER_NAME").ToString & " on " & DT_NodeClass.Rows(0).Item("CREATION_DETAIL").ToString
        End If
        Return strResult
    End Function
#End Region 'GetNodeClassCreationDetails

#Region "DCT_GetAllActiveDocClass"
    ''' <summary>
    ''' Returns the classes SEL_AC_DOCCLASS_FOR_NODELCASS yields, an empty table included; only a
    ''' Nothing result stays Nothing.
    ''' </summary>
    Public Function DCT_GetAllActiveDocClass() As DataTable
        Dim dtClass As New DataTable
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SEL_AC_DOCCLASS_FOR_NODELCASS"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.RequestTransactional = False
        dtClass = Me._Helper.ExecuteDataTable(Request)
        If dtClass IsNot Nothing Then
            Return dtClass
        End If
        Return Nothing
    End Function
#End Region 'DCT_GetAllActiveDocClass

#End Region 'MMNODECLASS Helper Function

#End Region 'Node Class Definition Functions

#Region "Document CheckIn CheckOut Functions"

#Region "SELECT_DOC_FOR_CHECK_IN"
    ''' <summary>
    ''' Fetches the check-in data for the document and returns it only when it has at least one row.
    ''' An empty table and a missing table both come back as Nothing. IIf evaluates both branches,
    ''' which has no side effects here.
    ''' </summary>
    Public Function SELECT_DOC_FOR_CHECK_IN(ByVal DOC_NO As Integer) As DataTable
        Dim dtDoc As New DataTable
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SEL_DOC_FOR_CHECK_IN"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.typenumeric)
        Request.RequestTransactional = False
        dtDoc = Me._Helper.ExecuteDataTable(Request)
        If dtDoc IsNot Nothing Then
            Return IIf(dtDoc.Rows.Count > 0, dtDoc, Nothing)
        End If
        Return Nothing
    End Function
#End Region 'SELECT_DOC_FOR_CHECK_IN

#Region "DocumentExistsInDocHist"
    ''' <summary>
    ''' Asks SEL_DOCHIST_FOR_DOCVER for history rows matching the document and version. When VERSION
    ''' is omitted, an empty string is sent, and the procedure decides what an empty version
    ''' matches.
    ''' </summary>
    Public Function DocumentExistsInDocHist(ByVal DOC_NO As Integer, Optional ByVal VERSION As String = "") As Boolean
        Dim bln_DocExists As Boolean = False
        Dim dt_Table As DataTable
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SEL_DOCHIST_FOR_DOCVER"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.typenumeric)
        Request.AddParameter("VERSION", VERSION, DataRequest.datatype.typestring)
        Request.RequestTransactional = False
        dt_Table = Me._Helper.ExecuteDataTable(Request)
        If dt_Table IsNot Nothing Then
            If dt_Table.Rows.Count > 0 Then
                bln_DocExists = True
            End If
        End If
        Return bln_DocExists
    End Function
#End Region 'DocumentExistsInDocHist

#Region "CopyMMdocumentToMmDocHistForCheckIn"
    ''' <summary>
    ''' Prepares the history snapshot for a check-in. It reads the current MMDOCUMENT row and its
    ''' blob at once, then queues an INS_MMDOCHIST request filled with those values; nothing is
    ''' written until the list is executed. The snapshot is taken at call time, so it holds the
    ''' document as it stood before the queued updates from UpdateMMDocumentForCheckIn and
    ''' UpdateMMDocBlobForCheckIn are applied. SEL_MMDOCUMENT_FOR_DOC must return a row for DOC_NO,
    ''' because row 0 is read directly.
    ''' </summary>
    Public Sub CopyMMdocumentToMmDocHistForCheckIn(ByVal DOC_NO As Integer, ByRef RequestObjList As ArrayList, Optional ByVal Version As String = Nothing)
        Dim IntRowEffected As Integer = 0
        Dim dtDocument, dtDocBlob As DataTable
        Dim ByteArrayForDoc As Byte() = Nothing
        Dim RequestSel As New DataRequest(_Provider)
        RequestSel.RequestCommand = "SEL_MMDOCUMENT_FOR_DOC"
        RequestSel.RequestCommandType = CommandType.StoredProcedure
        RequestSel.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.typenumeric)
        RequestSel.RequestTransactional = False
        dtDocument = Me._Helper.ExecuteDataTable(RequestSel)
        ' The first request is discarded and a new one is built, so the blob query does not carry
        ' the parameter already added to the document query.
        RequestSel = Nothing
        RequestSel = New DataRequest(_Provider)
        RequestSel.RequestCommand = "SEL_DOC_IN_BLOB"
        RequestSel.RequestCommandType = CommandType.StoredProcedure
        RequestSel.RequestTransactional = False
        RequestSel.AddParameter("DOC_No", DOC_NO, DataRequest.datatype.typenumeric)
        dtDocBlob = Me._Helper.ExecuteDataTable(RequestSel)
        If dtDocBlob IsNot Nothing Then
            If dtDocBlob.Rows.Count > 0 Then
                ' A DBNull blob becomes Nothing. A missing blob row leaves ByteArrayForDoc at its
                ' initial Nothing. Both cases give the snapshot a Nothing DOC_BLOB parameter.
                ByteArrayForDoc = IIf(Not IsDBNull(dtDocBlob.Rows(0).Item("DOC_BLOB")), dtDocBlob.Rows(0).Item("DOC_BLOB"), Nothing)
            End If

        End If
        RequestSel = Nothing
        Dim objRequest As New DataRequest(_Provider)
        objRequest.RequestCommand = "INS_MMDOCHIST"
        objRequest.RequestCommandType = CommandType.StoredProcedure
        ' Each nullable column passes through the same IIf, so a stored NULL reaches AddParameter
        ' as Nothing rather than as DBNull.
        objRequest.AddParameter("DOC_NO", IIf(IsDBNull(dtDocument.Rows(0).Item("DOC_NO")), Nothing, dtDocument.Rows(0).Item("DOC_NO")), DataRequest.datatype.typenumeric)
        ' A Version that is not Nothing replaces the stored VERSION in the snapshot. An empty
        ' string counts as given; only Nothing falls back to the stored value.
        If Version IsNot Nothing Then
            objRequest.AddParameter("VERSION", Version, DataRequest.datatype.typestring)
        Else
            objRequest.AddParameter("VERSION", IIf(IsDBNull(dtDocument.Rows(0).Item("VERSION")), Nothing, dtDocument.Rows(0).Item("VERSION")), DataRequest.datatype.typestring)
        End If

        objRequest.AddParameter("DOC_REF", IIf(IsDBNull(dtDocument.Rows(0).Item("DOC_REF")), Nothing, dtDocument.Rows(0).Item("DOC_REF")), DataRequest.datatype.typestring)
        objRequest.AddParameter("DOC_DESC", IIf(IsDBNull(dtDocument.Rows(0).Item("DOC_DESC")), Nothing, dtDocument.Rows(0).Item("DOC_DESC")), DataRequest.datatype.typestring)
        objRequest.AddParameter("DOC_TYPE", IIf(IsDBNull(dtDocument.Rows(0).Item("DOC_TYPE")), Nothing, dtDocument.Rows(0).Item("DOC_TYPE")), DataRequest.datatype.typenumeric)
        objRequest.AddParameter("SYNOPSIS", IIf(IsDBNull(dtDocument.Rows(0).Item("SYNOPSIS")), Nothing, dtDocument.Rows(0).Item("SYNOPSIS")), DataRequest.datatype.typestring)
        objRequest.AddParameter("CREATE_DATE", IIf(IsDBNull(dtDocument.Rows(0).Item("CREATE_DATE")), Nothing, dtDocument.Rows(0).Item("CREATE_DATE")), DataRequest.datatype.typedate)
        objRequest.AddParameter("CREATED_BY", IIf(IsDBNull(dtDocument.Rows(0).Item("CREATED_BY")), Nothing, dtDocument.Rows(0).Item("CREATED_BY")), DataRequest.datatype.typestring)
        objRequest.AddParameter("SUBMISSION_URL", IIf(IsDBNull(dtDocument.Rows(0).Item("SUBMISSION_URL")), Nothing, dtDocument.Rows(0).Item("SUBMISSION_URL")), DataRequest.datatype.typestring)
        objRequest.AddParameter("SUBMISSION_DATE", IIf(IsDBNull(dtDocument.Rows(0).Item("SUBMISSION_DATE")), Nothing, dtDocument.Rows(0).Item("SUBMISSION_DATE")), DataRequest.datatype.typedate)
        objRequest.AddParameter("SUBMISSION_BY", IIf(IsDBNull(dtDocument.Rows(0).Item("SUBMISSION_BY")), Nothing, dtDocument.Rows(0).Item("SUBMISSION_BY")), DataRequest.datatype.typestring)
        objRequest.AddParameter("NODE_NUM", dtDocument.Rows(0).Item("NODE_NUM"), DataRequest.datatype.typenumeric)
        objRequest.AddParameter("DOC_BLOB", IIf(Not ByteArrayForDoc Is Nothing, ByteArrayForDoc, Nothing), DataRequest.datatype.typebinary)

        ' An ArrayList keeps insertion order, so this request's position among the others follows
        ' the order in which the caller invoked the builders.
        RequestObjList.Add(objRequest)
    End Sub
#End Region 'CopyMMdocumentToMmDocHistForCheckIn

#Region "UpdateMMDocBlobForCheckIn"
    ''' <summary>
    ''' Queues an UPD_MMDOCBLOB request for the new bytes, which assumes a blob row already exists.
    ''' The overload taking DocumentInMMDocBlob can queue an insert instead. The two overloads are
    ''' told apart by parameter order; this one takes the list first.
    ''' </summary>
    Public Sub UpdateMMDocBlobForCheckIn(ByRef RequestObjList As ArrayList, ByVal DOC_NO As Integer, ByVal DOC_BLOB As Byte())
        Dim IntRowEffected As Integer = 0
        Dim RequestBlob As New DataRequest(_Provider)
        RequestBlob.RequestCommand = "UPD_MMDOCBLOB"
        RequestBlob.RequestCommandType = CommandType.StoredProcedure
        RequestBlob.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.typenumeric)
        RequestBlob.AddParameter("DOC_BLOB", DOC_BLOB, DataRequest.datatype.typebinary)
        RequestObjList.Add(RequestBlob)
    End Sub
#End Region 'UpdateMMDocBlobForCheckIn

#Region "UpdateMMDocumentForCheckIn"
    ''' <summary>
    ''' Queues the UPD_DOCUMENT_FOR_CHECKIN request, which carries status, status user, submission
    ''' fields, version and synopsis for the document. It is always marked transactional with
    ''' commit, whatever its position in the list. Optional arguments that are left out are sent as
    ''' Nothing.
    ''' </summary>
    Public Sub UpdateMMDocumentForCheckIn(ByRef RequestObjList As ArrayList, ByVal DOC_NO As Integer, Optional ByVal DOC_DATETIME As Object = Nothing, Optional ByVal SUBMISSION_DATE As Object = Nothing, Optional ByVal DOC_STATUS As Object = Nothing, Optional ByVal DOC_STATUS_BY As Object = Nothing, Optional ByVal SUBMISSION_BY As Object = Nothing, Optional ByVal SUBMISSION_URL As Object = Nothing, Optional ByVal VERSION As Object = Nothing, Optional ByVal SYNOPSIS As Object = Nothing)
        Dim IntRowEffected As Integer = 0
        Dim RequestMMDoc As New DataRequest(_Provider)
        RequestMMDoc.RequestCommand = "UPD_DOCUMENT_FOR_CHECKIN"
        RequestMMDoc.RequestCommandType = CommandType.StoredProcedure
        RequestMMDoc.RequestTransactional = True
        RequestMMDoc.RequestCommit = True
        RequestMMDoc.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.typenumeric)
        ' The parameter takes the local clock reading when this request is built, not when the
        ' batch executes. Any delay before ExecuteCheckInTransction runs therefore shows as an
        ' earlier stored time.
        RequestMMDoc.AddParameter("DOC_DATETIME", Now, DataRequest.datatype.typedate)
        RequestMMDoc.AddParameter("DOC_STATUS", DOC_STATUS, DataRequest.datatype.typestring)
        RequestMMDoc.AddParameter("DOC_STATUS_BY", DOC_STATUS_BY, DataRequest.datatype.typestring)
        RequestMMDoc.AddParameter("SUBMISSION_BY", SUBMISSION_BY, DataRequest.datatype.typestring)
        RequestMMDoc.AddParameter("SUBMISSION_DATE", SUBMISSION_DATE, DataRequest.datatype.typedate)
        RequestMMDoc.AddParameter("SUBMISSION_URL", SUBMISSION_URL, DataRequest.datatype.typestring)
        RequestMMDoc.AddParameter("VERSION", VERSION, DataRequest.datatype.typestring)
        RequestMMDoc.AddParameter("SYNOPSIS", SYNOPSIS, DataRequest.datatype.typememo)
        RequestObjList.Add(RequestMMDoc)
    End Sub
#End Region 'UpdateMMDocumentForCheckIn

#Region "UpdateMMDocumentForCheckOut"
    ''' <summary>
    ''' Writes status, status user and the caller's DOC_DATETIME through
    ''' UPD_MMDOCUMENT_FOR_CHECKOUT. It executes at once rather than through a list and returns the
    ''' affected-row count.
    ''' </summary>
    Public Function UpdateMMDocumentForCheckOut(ByVal DOC_NO As Integer, ByVal DOC_STATUS As String, ByVal DOC_STATUS_BY As String, ByVal DOC_DATETIME As DateTime) As Integer
        Dim intRows As Integer = 0
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "UPD_MMDOCUMENT_FOR_CHECKOUT"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.typenumeric)
        Request.AddParameter("DOC_STATUS", DOC_STATUS, DataRequest.datatype.typestring)
        Request.AddParameter("DOC_STATUS_BY", DOC_STATUS_BY, DataRequest.datatype.typestring)
        Request.AddParameter("DOC_DATETIME", DOC_DATETIME, DataRequest.datatype.typedate)
        intRows = Me._Helper.ExecuteNonQuery(Request)

        Return intRows
    End Function
#End Region 'UpdateMMDocumentForCheckOut

#Region "ExecuteCheckInTransction"
    ''' <summary>
    ''' Passes the whole list to the helper's ExecuteNonQueryTransactional and returns the count it
    ''' reports. ExecuteTransactionsForDocApproveReview, ExecuteTransactionListForDOCRvw and both
    ''' service EXECUTE_TRANS functions make the identical call. They differ only in name, so any of
    ''' them runs any list.
    ''' </summary>
    Public Function ExecuteCheckInTransction(ByRef RequestObjList As ArrayList) As Integer
        Dim intRows As Integer = 0
        intRows = Me._Helper.ExecuteNonQueryTransactional(RequestObjList)
        Return intRows
    End Function
#End Region 'ExecuteCheckInTransction

#End Region 'Document CheckIn CheckOut Functions

#Region "Document Approve Functions"


#Region "SEL_DOCREVIEW_FOR_DOC"
    ''' <summary>
    ''' Returns every result set SEL_MMDOCREVIEW_FOR_DOC produces for the document as one DataSet.
    ''' The IIf hands back the same reference whether or not it is Nothing.
    ''' </summary>
    Public Function SEL_DOCREVIEW_FOR_DOC(ByVal DOC_NO As Integer) As DataSet
        Dim Request As New DataRequest(_Provider)
        Dim dtSet As New DataSet
        Request.RequestCommand = "SEL_MMDOCREVIEW_FOR_DOC"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.typenumeric)
        dtSet = Me._Helper.ExecuteDataSet(Request)
        Return IIf(dtSet Is Nothing, Nothing, dtSet)
    End Function
#End Region 'SEL_DOCREVIEW_FOR_DOC

#Region "INS_MMDOCREVIEW"
    ''' <summary>
    ''' Queues an INS_MMDOCREVIEW request for one reviewer's record on a document version. The three
    ''' date arguments are tested with IsDate. A Date, or a String that IsDate accepts, is passed as
    ''' it is. Anything else, such as an empty string or Nothing, is sent as Nothing. The
    ''' transactional and commit flags are set only when TransactionCommit is True.
    ''' </summary>
    Public Sub INS_MMDOCREVIEW(ByRef TransactionList As ArrayList, ByVal DOC_NO As Integer, ByVal USER_ID As Integer, ByVal REVIEW As String, ByVal APPROVE As String, ByVal VERSION As String, ByVal ADDED_DATE As Object, ByVal STATUS As String, ByVal NEXT_ACTION As String, ByVal ACTION_DATE As Object, ByVal RESPONSE_DATE As Object, Optional ByVal TransactionCommit As Boolean = False)
        Dim RequestIns As New DataRequest(_Provider)
        RequestIns.RequestCommand = "INS_MMDOCREVIEW"
        RequestIns.RequestCommandType = CommandType.StoredProcedure
        RequestIns.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.typenumeric)
        RequestIns.AddParameter("USER_ID", USER_ID, DataRequest.datatype.typenumeric)
        RequestIns.AddParameter("REVIEW", REVIEW, DataRequest.datatype.typestring)
        RequestIns.AddParameter("APPROVE", APPROVE, DataRequest.datatype.typestring)
        RequestIns.AddParameter("VERSION", VERSION, DataRequest.datatype.typestring)
        RequestIns.AddParameter("ADDED_DATE", IIf(IsDate(ADDED_DATE), ADDED_DATE, Nothing), DataRequest.datatype.typedate)
        RequestIns.AddParameter("STATUS", STATUS, DataRequest.datatype.typestring)
        RequestIns.AddParameter("NEXT_ACTION", NEXT_ACTION, DataRequest.datatype.typestring)
        RequestIns.AddParameter("ACTION_DATE", IIf(IsDate(ACTION_DATE), ACTION_DATE, Nothing), DataRequest.datatype.typedate)
        RequestIns.AddParameter("RESPONSE_DATE", IIf(IsDate(RESPONSE_DATE), RESPONSE_DATE, Nothing), DataRequest.datatype.typedate)
        If TransactionCommit Then
            RequestIns.RequestTransactional = True
            RequestIns.RequestCommit = True
        End If
        TransactionList.Add(RequestIns)
    End Sub
#End Region 'INS_MMDOCREVIEW

#Region "UPD_MMDOCUMEMT_FOR_APPROVAL_REVIEW"
    ''' <summary>
    ''' Queues an inline UPDATE of DOC_STATUS chosen from NEXT_ACTION. "R" sets 'R', "A" sets 'A',
    ''' and any other value, including Nothing or "X", sets 'I'. DOC_NO is an Integer, so only a
    ''' number is appended to the statement.
    ''' </summary>
    Public Sub UPD_MMDOCUMEMT_FOR_APPROVAL_REVIEW(ByRef TransactionList As ArrayList, ByVal NEXT_ACTION As String, ByVal DOC_NO As Integer, Optional ByVal TransactionCommit As Boolean = False)
        Dim Request As New DataRequest(_Provider)
        If NEXT_ACTION = "R" Then
            Request.RequestCommand = "UPDATE MMDOCUMENT SET DOC_STATUS = 'R' WHERE DOC_NO = " & DOC_NO
        ElseIf NEXT_ACTION = "A" Then
            Request.RequestCommand = "UPDATE MMDOCUMENT SET DOC_STATUS = 'A' WHERE DOC_NO = " & DOC_NO
        Else
            Request.RequestCommand = "UPDATE MMDOCUMENT SET DOC_STATUS = 'I' WHERE DOC_NO = " & DOC_NO
        End If
        Request.RequestCommandType = CommandType.Text
        If TransactionCommit Then
            Request.RequestCommit = True
            Request.RequestTransactional = True
        End If
        TransactionList.Add(Request)
    End Sub
#End Region 'UPD_MMDOCUMEMT_FOR_APPROVAL_REVIEW

#Region "UPD_MMDOCREVIEW"
    ''' <summary>
    ''' Queues an update of one reviewer's record through UPD_MMDOCREVIEW. OLD_USER_ID is compared
    ''' with -1 through late binding. -1 is sent as Nothing. An omitted argument is Nothing,
    ''' compares as 0 against -1, and so is passed through unchanged as Nothing. A value such as 5
    ''' is sent as 5.
    ''' </summary>
    Public Sub UPD_MMDOCREVIEW(ByRef TransactionList As ArrayList, ByVal DOC_NO As Integer, ByVal USER_ID As Integer, ByVal REVIEW As Object, ByVal APPROVE As Object, ByVal NEXT_ACTION As Object, ByVal ACTION_DATE As Object, ByVal RESPONSE_DATE As Object, Optional ByVal OLD_USER_ID As Object = Nothing, Optional ByVal TransactionCommit As Boolean = False)
        Dim RequestUpd As New DataRequest(_Provider)
        RequestUpd.RequestCommand = "UPD_MMDOCREVIEW"
        RequestUpd.RequestCommandType = CommandType.StoredProcedure
        RequestUpd.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.typenumeric)
        RequestUpd.AddParameter("USER_ID", USER_ID, DataRequest.datatype.typenumeric)
        RequestUpd.AddParameter("REVIEW", REVIEW, DataRequest.datatype.typestring)
        RequestUpd.AddParameter("APPROVE", APPROVE, DataRequest.datatype.typestring)
        RequestUpd.AddParameter("NEXT_ACTION", NEXT_ACTION, DataRequest.datatype.typestring)
        RequestUpd.AddParameter("ACTION_DATE", ACTION_DATE, DataRequest.datatype.typedate)
        RequestUpd.AddParameter("RESPONSE_DATE", RESPONSE_DATE, DataRequest.datatype.typedate)
        RequestUpd.AddParameter("OLD_USER_ID", IIf(OLD_USER_ID = -1, Nothing, OLD_USER_ID), DataRequest.datatype.typenumeric)
        If TransactionCommit Then
            RequestUpd.RequestCommit = True
            RequestUpd.RequestTransactional = True
        End If
        TransactionList.Add(RequestUpd)
    End Sub
#End Region 'UPD_MMDOCREVIEW

#Region "ExecuteTransactionsForDocApproveReview"
    ''' <summary>
    ''' Executes an approval list, such as one filled by INS_MMDOCREVIEW, UPD_MMDOCREVIEW and
    ''' UPD_MMDOCUMEMT_FOR_APPROVAL_REVIEW, through the same helper call as the other Execute
    ''' functions.
    ''' </summary>
    Public Function ExecuteTransactionsForDocApproveReview(ByRef TransactionList As ArrayList) As Integer
        Dim IntRows As Integer = 0
        IntRows = Me._Helper.ExecuteNonQueryTransactional(TransactionList)
        Return IntRows
    End Function
#End Region 'ExecuteTransactionsForDocApproveReview

#End Region 'Document Approve Functions

#Region "Document Review Functions"

#Region "DEL_MMDOCREVIEW"
    ''' <summary>
    ''' When user starts review of the document from document centre, all thr users 
    ''' other than the current user are deleted from the table and are assigned 
    ''' as reviewer for the selected document
    ''' </summary>
    ''' <param name="TransactionList"></param>
    ''' <param name="DOC_NO"></param>
    ''' <remarks>
    ''' </remarks>
    Public Sub DEL_MMDOCREVIEW(ByRef TransactionList As ArrayList, ByVal DOC_NO As Integer, ByVal USER_ID As Integer, Optional ByVal TransactionCommit As Boolean = False)
        ' Queues DEL_MMDOCREVIEW with the document number and user id. It joins whatever list the
        ' caller passes and sets the commit flags only when TransactionCommit is True.
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "DEL_MMDOCREVIEW"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.typenumeric)
        Request.AddParameter("USER_ID", USER_ID, DataRequest.datatype.typenumeric)
        If TransactionCommit Then
            Request.RequestCommit = True
            Request.RequestTransactional = True
        End If
        TransactionList.Add(Request)
    End Sub
#End Region 'DEL_MMDOCREVIEW

#Region "SELECT_DOC_REVIEW_COMMENT_ALL"
    ''' <summary>
    ''' Returns the result sets of SEL_DOC_REVIEW_COMMENT_ALL for the document, user, version and
    ''' MODE_TYPE as one DataSet. USER_ID is text here, while several other review methods take it
    ''' as an Integer.
    ''' </summary>
    Public Function SELECT_DOC_REVIEW_COMMENT_ALL(ByVal USER_ID As String, ByVal DOC_NO As Integer, ByVal VERSION As String, ByVal MODE_TYPE As String) As DataSet
        Dim dtSet As New DataSet
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SEL_DOC_REVIEW_COMMENT_ALL"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.typenumeric)
        Request.AddParameter("USER_ID", USER_ID, DataRequest.datatype.typestring)
        Request.AddParameter("VERSION", VERSION, DataRequest.datatype.typestring)
        Request.AddParameter("MODE_TYPE", MODE_TYPE, DataRequest.datatype.typestring)
        dtSet = Me._Helper.ExecuteDataSet(Request)
        Return IIf(dtSet Is Nothing, Nothing, dtSet)
    End Function
#End Region 'SELECT_DOC_REVIEW_COMMENT_ALL

#Region "SELECT_DOC_REVIEW_BLOB"
    ''' <summary>
    ''' Fetches review blobs for one document version through SEL_DOC_REVIEW_BLOB. USER_ID is
    ''' optional and is sent as Nothing when left out. A Nothing result stays Nothing.
    ''' </summary>
    Public Function SELECT_DOC_REVIEW_BLOB(ByVal DOC_NO As Integer, ByVal VERSION As String, Optional ByVal USER_ID As Object = Nothing) As DataTable
        Dim dtBlob As DataTable = Nothing
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SEL_DOC_REVIEW_BLOB"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("USER_ID", USER_ID, DataRequest.datatype.typestring)
        Request.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.typenumeric)
        Request.AddParameter("VERSION", VERSION, DataRequest.datatype.typestring)
        dtBlob = Me._Helper.ExecuteDataTable(Request)
        If dtBlob IsNot Nothing Then
            Return dtBlob
        End If
        Return Nothing
    End Function
#End Region 'SELECT_DOC_REVIEW_BLOB

#Region "INSERT_MMDOCREVIEWCOMMENT"
    ''' <summary>
    ''' Queues a new review comment. No COMMENTNO is sent, so numbering of the new row is left to
    ''' INS_MMDOCREVIEWCOMMENT. The update and delete builders below address a comment by COMMENTNO.
    ''' </summary>
    Public Sub INSERT_MMDOCREVIEWCOMMENT(ByRef TransList As ArrayList, ByVal DOC_NO As Object, ByVal USER_ID As Object, ByVal VERSION As String, ByVal TYPE As String, ByVal PAGE_SECTION As String, ByVal COMMENT As String, ByVal STATUS As String, ByVal STATUS_DATE As Object, ByVal STATUS_BY As Object, ByVal STATUS_RESPONSE As Object, Optional ByVal TransactionCommit As Boolean = False)
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "INS_MMDOCREVIEWCOMMENT"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.typenumeric)
        Request.AddParameter("USER_ID", USER_ID, DataRequest.datatype.typestring)
        Request.AddParameter("VERSION", VERSION, DataRequest.datatype.typestring)
        Request.AddParameter("TYPE", TYPE, DataRequest.datatype.typestring)
        Request.AddParameter("PAGE_SECTION", PAGE_SECTION, DataRequest.datatype.typestring)
        Request.AddParameter("COMMENT", COMMENT, DataRequest.datatype.typememo)
        Request.AddParameter("STATUS", STATUS, DataRequest.datatype.typestring)
        Request.AddParameter("STATUS_DATE", STATUS_DATE, DataRequest.datatype.typedate)
        Request.AddParameter("STATUS_BY", STATUS_BY, DataRequest.datatype.typestring)
        Request.AddParameter("STATUS_RESPONSE", STATUS_RESPONSE, DataRequest.datatype.typememo)
        If TransactionCommit Then
            Request.RequestTransactional = True
            Request.RequestCommit = True
        End If
        TransList.Add(Request)
    End Sub
#End Region 'INSERT_MMDOCREVIEWCOMMENT

#Region "DELETE_MMDOCREVIEWCOMMNET"
    ''' <summary>
    ''' Queues removal of one comment, identified by document, user, version and COMMENTNO. It sets
    ''' the commit flags only when TransactionCommit is True.
    ''' </summary>
    Public Sub DELETE_MMDOCREVIEWCOMMNET(ByRef TransList As ArrayList, ByVal DOC_NO As Integer, ByVal USER_ID As String, ByVal VERSION As String, ByVal COMMENTNO As Integer, Optional ByVal TransactionCommit As Boolean = False)
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "DEL_MMDOCREVIEWCOMMENT"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.typenumeric)
        Request.AddParameter("USER_ID", USER_ID, DataRequest.datatype.typestring)
        Request.AddParameter("VERSION", VERSION, DataRequest.datatype.typestring)
        Request.AddParameter("COMMENTNO", COMMENTNO, DataRequest.datatype.typenumeric)
        If TransactionCommit Then
            Request.RequestTransactional = True
            Request.RequestCommit = True
        End If
        TransList.Add(Request)
    End Sub
#End Region 'DELETE_MMDOCREVIEWCOMMNET

#Region "UPDATE_MMDOCREVIEWCOMMENT"
    ''' <summary>
    ''' Queues an update of one comment with new type, section, text, status and response. It is
    ''' keyed by the same four values as the delete, and the long-text fields use the memo type.
    ''' </summary>
    Public Sub UPDATE_MMDOCREVIEWCOMMENT(ByRef TransList As ArrayList, ByVal DOC_NO As Object, ByVal USER_ID As Object, ByVal VERSION As String, ByVal COMMENTNO As Integer, ByVal TYPE As String, ByVal PAGE_SECTION As String, ByVal COMMENT As String, ByVal STATUS As String, ByVal STATUS_DATE As Object, ByVal STATUS_BY As Object, ByVal STATUS_RESPONSE As Object, Optional ByVal TransactionCommit As Boolean = False)
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "UPD_MMDOCREVIEWCOMMENT"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.typenumeric)
        Request.AddParameter("USER_ID", USER_ID, DataRequest.datatype.typestring)
        Request.AddParameter("VERSION", VERSION, DataRequest.datatype.typestring)
        Request.AddParameter("COMMENTNO", COMMENTNO, DataRequest.datatype.typenumeric)
        Request.AddParameter("TYPE", TYPE, DataRequest.datatype.typestring)
        Request.AddParameter("PAGE_SECTION", PAGE_SECTION, DataRequest.datatype.typestring)
        Request.AddParameter("COMMENT", COMMENT, DataRequest.datatype.typememo)
        Request.AddParameter("STATUS", STATUS, DataRequest.datatype.typestring)
        Request.AddParameter("STATUS_DATE", STATUS_DATE, DataRequest.datatype.typedate)
        Request.AddParameter("STATUS_BY", STATUS_BY, DataRequest.datatype.typestring)
        Request.AddParameter("STATUS_RESPONSE", STATUS_RESPONSE, DataRequest.datatype.typememo)
        If TransactionCommit Then
            Request.RequestTransactional = True
            Request.RequestCommit = True
        End If
        TransList.Add(Request)
    End Sub
#End Region 'UPDATE_MMDOCREVIEWCOMMENT

#Region "INSERT_UPDATE_MMDOCREVIEWBLOB"
    ''' <summary>
    ''' Inserts a Particular BLOB into the MMDOCREVIEWBLOB table
    ''' </summary>
    ''' <param name="USER_ID"></param>
    ''' <param name="DOC_BLOB"></param>
    ''' <param name="BLOB_NAME"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function INSERT_UPDATE_MMDOCREVIEWBLOB(ByRef TransList As ArrayList, ByVal USER_ID As String, ByVal DOC_NO As Integer, ByVal VERSION As String, ByVal DOC_BLOB As Byte(), ByVal BLOB_NAME As String, ByVal MODE As String) As Integer
        ' Stores or replaces a reviewer's copy of the document through INS_UPD_DOC_RVW_BLOB, with
        ' MODE passed to the procedure. It executes at once through ExecuteNonQuery rather than
        ' being added to a list. It therefore takes effect whether or not a later batch is run.
        Dim intRows As Integer
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "INS_UPD_DOC_RVW_BLOB"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.typenumeric)
        Request.AddParameter("USER_ID", USER_ID, DataRequest.datatype.typestring)
        Request.AddParameter("VERSION", VERSION, DataRequest.datatype.typestring)
        Request.AddParameter("MODE", MODE, DataRequest.datatype.typestring)
        Request.AddParameter("DOC_BLOB", DOC_BLOB, DataRequest.datatype.typebinary)
        Request.AddParameter("BLOB_NAME", BLOB_NAME, DataRequest.datatype.typestring)
        intRows = Me._Helper.ExecuteNonQuery(Request)
        Return intRows
    End Function
#End Region 'INSERT_UPDATE_MMDOCREVIEWBLOB

#Region "SELECT_MAX_COMMENTNO_IN_DOCREVIEWCOMMENT"
    ''' <summary>
    ''' Computes the next comment number for one user on one document version. MAX over no matching
    ''' rows returns one NULL row, which gives 1. A maximum of 4 gives 5. The result stays 0 only
    ''' when the helper returns Nothing or no rows. User and version go into quoted literals with
    ''' single quotes doubled.
    ''' </summary>
    Public Function SELECT_MAX_COMMENTNO_IN_DOCREVIEWCOMMENT(ByVal USER_ID As String, ByVal VERSION As String, ByVal DOC_NO As Integer) As Integer
        Dim intNextCommentNo As Integer = 0
        Dim dt_MaxComment As DataTable
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SELECT MAX(COMMENTNO) AS MAX_COMMENTNO FROM MMDOCREVIEWCOMMENT WHERE DOC_NO = " & DOC_NO & " AND USER_ID ='" & Replace(USER_ID, "'", "''") & "' AND VERSION = '" & Replace(VERSION, "'", "''") & "'"
        Request.RequestCommandType = CommandType.Text

        dt_MaxComment = Me._Helper.ExecuteDataTable(Request)
        If dt_MaxComment IsNot Nothing AndAlso dt_MaxComment.Rows.Count > 0 Then
            If Not IsDBNull(dt_MaxComment.Rows(0).Item("MAX_COMMENTNO")) Then
                intNextCommentNo = dt_MaxComment.Rows(0).Item("MAX_COMMENTNO") + 1
            Else
                intNextCommentNo = 1
            End If
        End If
        Return intNextCommentNo
    End Function
#End Region 'SELECT_MAX_COMMENTNO_IN_DOCREVIEWCOMMENT

#Region "SELECT_MMUSER_FOR_DOCRVW"
    ''' <summary>
    ''' Returns the user row from SEL_MMUSER_FOR_USERID, or Nothing when there is none.
    ''' SERVICE_WATCH_DOC_SEL_MMUSER runs the same procedure under the same Nothing rule.
    ''' </summary>
    Public Function SELECT_MMUSER_FOR_DOCRVW(ByVal USER_ID As Integer) As DataTable
        Dim dtUser As DataTable
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SEL_MMUSER_FOR_USERID"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("USER_ID", USER_ID, DataRequest.datatype.typenumeric)
        dtUser = Me._Helper.ExecuteDataTable(Request)
        If dtUser IsNot Nothing Then
            If dtUser.Rows.Count > 0 Then
                Return dtUser
            End If
            Return Nothing
        End If
        Return Nothing
    End Function
#End Region 'SELECT_MMUSER_FOR_DOCRVW

#Region "ALERT_EXISTS_FOR_DOC_REVIEW"
    ''' <summary>
    ''' Reports whether an alert exists for the user, alert reference and action type. The result is
    ''' typed Object but always holds a Boolean, so callers convert it before use.
    ''' </summary>
    Public Function ALERT_EXISTS_FOR_DOC_REVIEW(ByVal USER_ID As String, ByVal ALERT_REF As String, ByVal ACTION_TYPE As String) As Object
        Dim bln_Alert As Boolean = False
        Dim dtAlert As DataTable
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SEL_MMALERT_FOR_DOC_RVW"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("USER_ID", USER_ID, DataRequest.datatype.typestring)
        Request.AddParameter("ALERT_REF", ALERT_REF, DataRequest.datatype.typestring)
        Request.AddParameter("ACTION_TYPE", ACTION_TYPE, DataRequest.datatype.typestring)
        dtAlert = Me._Helper.ExecuteDataTable(Request)
        If dtAlert IsNot Nothing AndAlso dtAlert.Rows.Count > 0 Then
            bln_Alert = True
        End If
        Return bln_Alert
    End Function
#End Region 'ALERT_EXISTS_FOR_DOC_REVIEW

#Region "ALERT_EXISTS_FOR_DOCRVW_NOPENDING"
    ''' <summary>
    ''' True when SEL_ALERT_FORDOCRVW_NOPENDING returns any row for the user; False for a Nothing or
    ''' empty result.
    ''' </summary>
    Public Function ALERT_EXISTS_FOR_DOCRVW_NOPENDING(ByVal USER_ID As String) As Boolean
        Dim bln_Alert As Boolean = False
        Dim dtAlert As DataTable
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SEL_ALERT_FORDOCRVW_NOPENDING"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("USER_ID", USER_ID, DataRequest.datatype.typestring)
        dtAlert = Me._Helper.ExecuteDataTable(Request)
        If dtAlert IsNot Nothing AndAlso dtAlert.Rows.Count > 0 Then
            bln_Alert = True
        End If
        Return bln_Alert
    End Function
#End Region 'ALERT_EXISTS_FOR_DOCRVW_NOPENDING

#Region "SELECT_DOCRVWCOMMENT_FOR_REVIEWER"
    ''' <summary>
    ''' Returns the table SEL_DOCRVWCOMNT_FOR_UNQ_RVWR gives for one document version, exactly as
    ''' the helper produces it.
    ''' </summary>
    Public Function SELECT_DOCRVWCOMMENT_FOR_REVIEWER(ByVal DOC_NO As Integer, ByVal VERSION As String) As DataTable
        Dim dtComment As DataTable = Nothing
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SEL_DOCRVWCOMNT_FOR_UNQ_RVWR"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.typenumeric)
        Request.AddParameter("VERSION", VERSION, DataRequest.datatype.typestring)
        dtComment = Me._Helper.ExecuteDataTable(Request)

        Return dtComment
    End Function
#End Region 'SELECT_DOCRVWCOMMENT_FOR_REVIEWER

#Region "DELETE_MMALERT_FOR_DOC_REVIEW_BYAUTHOR"
    ''' <summary>
    ''' Immediate counterpart of DELETE_MMALERT_FOR_DOC_REVIEW: the same procedure and parameters,
    ''' but run at once, with the affected-row count returned.
    ''' </summary>
    Public Function DELETE_MMALERT_FOR_DOC_REVIEW_BYAUTHOR(ByVal USER_ID As String, ByVal ALERT_REF As String, ByVal ACTION_TYPE As String, Optional ByVal TransactionCommit As Boolean = False) As Integer
        Dim intRows = 0
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "DEL_MMALERT_FOR_DOC_RVW"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("USER_ID", USER_ID, DataRequest.datatype.typestring)
        Request.AddParameter("ALERT_REF", ALERT_REF, DataRequest.datatype.typestring)
        Request.AddParameter("ACTION_TYPE", ACTION_TYPE, DataRequest.datatype.typestring)
        intRows = Me._Helper.ExecuteNonQuery(Request)
        Return intRows
    End Function
#End Region 'DELETE_MMALERT_FOR_DOC_REVIEW_BYAUTHOR

#Region "DELETE_MMALERT_FOR_DOC_REVIEW"
    ''' <summary>
    ''' Delete alerts for Review for the particular document
    ''' </summary>
    ''' <param name="USER_ID"></param>
    ''' <param name="ALERT_REF"></param>
    ''' <param name="ACTION_TYPE"></param>
    ''' <remarks></remarks>
    Public Sub DELETE_MMALERT_FOR_DOC_REVIEW(ByRef TransList As ArrayList, ByVal USER_ID As String, ByVal ALERT_REF As String, ByVal ACTION_TYPE As String, Optional ByVal TransactionCommit As Boolean = False)
        ' Queues DEL_MMALERT_FOR_DOC_RVW for the user, reference and action type. The commit flags
        ' are set only when TransactionCommit is True.
        Dim Request = New DataRequest(_Provider)
        Request.RequestCommand = "DEL_MMALERT_FOR_DOC_RVW"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("USER_ID", USER_ID, DataRequest.datatype.typestring)
        Request.AddParameter("ALERT_REF", ALERT_REF, DataRequest.datatype.typestring)
        Request.AddParameter("ACTION_TYPE", ACTION_TYPE, DataRequest.datatype.typestring)
        If TransactionCommit Then
            Request.RequestTransactional = True
            Request.RequestCommit = True
        End If
        TransList.Add(Request)
    End Sub
#End Region 'DELETE_MMALERT_FOR_DOC_REVIEW

#Region "SELECT_MMDOC_FOR_DOC_RVW"
    Public Function SELECT_MMDOC_FOR_DOC_RVW(ByVal DOC_NO As Integer) As DataTable
        Dim DT_Doc As DataTable
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SEL_MMDOCUMENT_FOR_DOC"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.typenumeric)
        DT_Doc = Me._Helper.ExecuteDataTable(Request)
        Return DT_Doc
    End Function
#End Region 'SELECT_MMDOC_FOR_DOC_RVW

#Region "SELECT_DOCRVW_FOR_USERID"
    ''' <summary>
    ''' Lists each distinct DOC_NO that has a review record for the user, reading MMDOCREVIEW with
    ''' inline SQL. USER_ID is quoted with its single quotes doubled.
    ''' </summary>
    Public Function SELECT_DOCRVW_FOR_USERID(ByVal USER_ID As String) As DataTable
        Dim dt As DataTable = Nothing
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SELECT DISTINCT DOC_NO FROM MMDOCREVIEW WHERE USER_ID = '" & Replace(USER_ID, "'", "''") & "'"
        Request.RequestCommandType = CommandType.Text
        Request.AddParameter("DOC_NO", USER_ID, DataRequest.datatype.typenumeric)
        dt = Me._Helper.ExecuteDataTable(Request)
        Return dt
    End Function

#End Region 'SELECT_DOCRVW_FOR_USERID

#Region "DELETE_MMALERT_FOR_DOC_REVIEW_NOPENDING"
    ''' <summary>
    ''' Queues DEL_ALERT_FORDOCRVW_NOPENDING for the user.
    ''' DELETE_MMALERT_FOR_DOC_REVIEW_NOPENDING_BYAUTHOR runs the same procedure at once.
    ''' </summary>
    Public Sub DELETE_MMALERT_FOR_DOC_REVIEW_NOPENDING(ByRef TransList As ArrayList, ByVal USER_ID As String, Optional ByVal TransactionCommit As Boolean = False)
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "DEL_ALERT_FORDOCRVW_NOPENDING"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("USER_ID", USER_ID, DataRequest.datatype.typestring)
        If TransactionCommit Then
            Request.RequestTransactional = True
            Request.RequestCommit = True
        End If

        TransList.Add(Request)
    End Sub
#End Region 'DELETE_MMALERT_FOR_DOC_REVIEW_NOPENDING

#Region "DELETE_MMALERT_FOR_DOC_REVIEW_NOPENDING_BYAUTHOR"
    ''' <summary>
    ''' Runs DEL_ALERT_FORDOCRVW_NOPENDING immediately and returns the helper's affected-row count;
    ''' no request list is involved.
    ''' </summary>
    Public Function DELETE_MMALERT_FOR_DOC_REVIEW_NOPENDING_BYAUTHOR(ByVal USER_ID As String, Optional ByVal TransactionCommit As Boolean = False) As Integer
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "DEL_ALERT_FORDOCRVW_NOPENDING"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("USER_ID", USER_ID, DataRequest.datatype.typestring)


        Return Me._Helper.ExecuteNonQuery(Request)
    End Function
#End Region 'DELETE_MMALERT_FOR_DOC_REVIEW_NOPENDING_BYAUTHOR

#Region "UPDATE_MMDOCREVIEW_FOR_DOC_REVIEW"
    ''' <summary>
    ''' Queues a status change for one reviewer's record. TransList is passed ByVal, but an
    ''' ArrayList is a reference type, so the Add still reaches the caller's list, just as with the
    ''' ByRef builders.
    ''' </summary>
    Public Sub UPDATE_MMDOCREVIEW_FOR_DOC_REVIEW(ByVal TransList As ArrayList, ByVal DOC_NO As Integer, ByVal USER_ID As String, ByVal STATUS As String, Optional ByVal TransactionCommit As Boolean = False)
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "UPD_MMDOCREVIEW_FOR_DOC_RVW"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.typenumeric)
        Request.AddParameter("USER_ID", USER_ID, DataRequest.datatype.typestring)
        Request.AddParameter("STATUS", STATUS, DataRequest.datatype.typestring)
        If TransactionCommit Then
            Request.RequestTransactional = True
            Request.RequestCommit = True
        End If

        TransList.Add(Request)
    End Sub
#End Region 'UPDATE_MMDOCREVIEW_FOR_DOC_REVIEW

#Region "INSERT_MMALERT_FOR_DOC_REVIEW_BYAUTHOR"
    ''' <summary>
    ''' Inserts a review alert at once through INS_MMALERT_FOR_DOC_RVW and returns the affected-row
    ''' count. INSERT_MMALERT_FOR_DOC_REVIEW queues the same request instead.
    ''' </summary>
    Public Function INSERT_MMALERT_FOR_DOC_REVIEW_BYAUTHOR(ByVal USER_ID As Integer, ByVal ALERT_TYPE As String, ByVal ALERT_REF As String, ByVal ALERT_DESC As String, ByVal CREATE_DATE As DateTime, ByVal VERSION As String) As Integer
        Dim Request = New DataRequest(_Provider)
        Request.RequestCommand = "INS_MMALERT_FOR_DOC_RVW"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("USER_ID", USER_ID, DataRequest.datatype.typenumeric)
        Request.AddParameter("ALERT_TYPE", ALERT_TYPE, DataRequest.datatype.typestring)
        Request.AddParameter("ALERT_REF", ALERT_REF, DataRequest.datatype.typestring)
        Request.AddParameter("ALERT_DESC", ALERT_DESC, DataRequest.datatype.typestring)
        Request.AddParameter("CREATE_DATE", CREATE_DATE, DataRequest.datatype.typedate)
        Request.AddParameter("VERSION", VERSION, DataRequest.datatype.typestring)

        Return Me._Helper.ExecuteNonQuery(Request)
    End Function
#End Region 'INSERT_MMALERT_FOR_DOC_REVIEW_BYAUTHOR

#Region "INSERT_MMALERT_FOR_DOC_REVIEW"
    ''' <summary>
    ''' Queues the INS_MMALERT_FOR_DOC_RVW request. As with UPDATE_MMDOCREVIEW_FOR_DOC_REVIEW, the
    ''' ByVal list still receives the Add.
    ''' </summary>
    Public Sub INSERT_MMALERT_FOR_DOC_REVIEW(ByVal TransList As ArrayList, ByVal USER_ID As Integer, ByVal ALERT_TYPE As String, ByVal ALERT_REF As String, ByVal ALERT_DESC As String, ByVal CREATE_DATE As DateTime, ByVal VERSION As String, Optional ByVal TransactionCommit As Boolean = False)
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "INS_MMALERT_FOR_DOC_RVW"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("USER_ID", USER_ID, DataRequest.datatype.typenumeric)
        Request.AddParameter("ALERT_TYPE", ALERT_TYPE, DataRequest.datatype.typestring)
        Request.AddParameter("ALERT_REF", ALERT_REF, DataRequest.datatype.typestring)
        Request.AddParameter("ALERT_DESC", ALERT_DESC, DataRequest.datatype.typestring)
        Request.AddParameter("CREATE_DATE", CREATE_DATE, DataRequest.datatype.typedate)
        Request.AddParameter("VERSION", VERSION, DataRequest.datatype.typestring)
        If TransactionCommit Then
            Request.RequestTransactional = True
            Request.RequestCommit = True
        End If

        TransList.Add(Request)
    End Sub
#End Region 'INSERT_MMALERT_FOR_DOC_REVIEW

#Region "ExecuteTransactionListForDOCRvw"
    ''' <summary>
    ''' Executes a review list through the shared ExecuteNonQueryTransactional call and returns the
    ''' count it reports.
    ''' </summary>
    Public Function ExecuteTransactionListForDOCRvw(ByRef TransList As ArrayList) As Integer
        Dim IntRows As Integer = 0
        IntRows = Me._Helper.ExecuteNonQueryTransactional(TransList)
        Return IntRows
    End Function
#End Region 'ExecuteTransactionListForDOCRvw


#End Region 'Document Review Functions

#Region "Services"
#Region "Service Watch Document functions"

#Region "SERVICE_WATCH_DOC_SEL_MMDOC"
    ''' <summary>
    ''' Returns the rows SVR_WATCH_DOC_SEL_MMDOC yields. An empty result and a missing one both come
    ''' back as Nothing, so callers test only for Nothing.
    ''' </summary>
    Public Function SERVICE_WATCH_DOC_SEL_MMDOC() As DataTable

        Dim dtTable As DataTable
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SVR_WATCH_DOC_SEL_MMDOC"
        Request.RequestCommandType = CommandType.StoredProcedure
        dtTable = Me._Helper.ExecuteDataTable(Request)
        If dtTable IsNot Nothing Then
            If dtTable.Rows.Count > 0 Then
                Return dtTable
            End If
            Return Nothing
        End If
        Return Nothing
    End Function
#End Region 'SERVICE_WATCH_DOC_SEL_MMDOC

#Region "SERVICE_WATCH_DOC_SEL_MMWATCH"
    ''' <summary>
    ''' Returns the watches of WATCH_TYPE on item ITEM_NO, or Nothing when there are none or no
    ''' table comes back.
    ''' </summary>
    Public Function SERVICE_WATCH_DOC_SEL_MMWATCH(ByVal ITEM_NO As Integer, ByVal WATCH_TYPE As String) As DataTable
        Dim dtTable As DataTable
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SVR_WATCH_DOC_SEL_MMWATCH"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("ITEM_NO", ITEM_NO, DataRequest.datatype.typenumeric)
        Request.AddParameter("WATCH_TYPE", WATCH_TYPE, DataRequest.datatype.typestring)
        dtTable = Me._Helper.ExecuteDataTable(Request)
        If dtTable IsNot Nothing Then
            If dtTable.Rows.Count > 0 Then
                Return dtTable
            End If
            Return Nothing
        End If
        Return Nothing
    End Function
#End Region 'SERVICE_WATCH_DOC_SEL_MMWATCH

#Region "SERVICE_WATCH_DOC_DEL_MMALERT"
    ''' <summary>
    ''' Deletes an alert by reference, user and type at once through SVR_WATCH_DOC_DEL_MMALERT.
    ''' ALERT_REF is numeric here, whereas the review alert methods pass it as text.
    ''' </summary>
    Public Function SERVICE_WATCH_DOC_DEL_MMALERT(ByVal ALERT_REF As Integer, ByVal USER_ID As Integer, ByVal ALERT_TYPE As String) As Integer
        Dim intRows As Integer = 0
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SVR_WATCH_DOC_DEL_MMALERT"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("ALERT_REF", ALERT_REF, DataRequest.datatype.typenumeric)
        Request.AddParameter("USER_ID", USER_ID, DataRequest.datatype.typenumeric)
        Request.AddParameter("ALERT_TYPE", ALERT_TYPE, DataRequest.datatype.typestring)
        intRows = Me._Helper.ExecuteNonQuery(Request)
        Return intRows
    End Function
#End Region 'SERVICE_WATCH_DOC_DEL_MMALERT

#Region "SERVICE_WATCH_DOC_INS_MMALERT"
    ''' <summary>
    ''' Queues an INS_MMALERTS request whose CREATE_DATE is the local time when the request is
    ''' built. No transactional or commit flag is set, unlike SERVICE_WATCH_DOC_UPD_MMDOC, which
    ''' sets both. ALERT_TYPE and ALERT_DESC use the char type.
    ''' </summary>
    Public Sub SERVICE_WATCH_DOC_INS_MMALERT(ByRef TransactionList As ArrayList, ByVal USER_ID As Integer, ByVal ALERT_REF As Integer, ByVal ALERT_DESC As String, ByVal VERSION As String, ByVal ALERT_TYPE As String)
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "INS_MMALERTS"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("USER_ID", USER_ID, DataRequest.datatype.typenumeric)
        Request.AddParameter("ALERT_TYPE", ALERT_TYPE, DataRequest.datatype.typechar)
        Request.AddParameter("ALERT_REF", ALERT_REF, DataRequest.datatype.typenumeric)
        Request.AddParameter("ALERT_DESC", ALERT_DESC, DataRequest.datatype.typechar)
        Request.AddParameter("CREATE_DATE", Now, DataRequest.datatype.typedate)
        Request.AddParameter("VERSION", VERSION, DataRequest.datatype.typestring)
        TransactionList.Add(Request)
    End Sub
#End Region 'SERVICE_WATCH_DOC_INS_MMALERT

#Region "SERVICE_WATCH_DOC_SEL_MMUSER"
    ''' <summary>
    ''' Returns the user row for USER_ID from SEL_MMUSER_FOR_USERID, or Nothing for an empty or
    ''' missing result, the same as SELECT_MMUSER_FOR_DOCRVW.
    ''' </summary>
    Public Function SERVICE_WATCH_DOC_SEL_MMUSER(ByVal USER_ID As Integer) As DataTable
        Dim dtUser As DataTable
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SEL_MMUSER_FOR_USERID"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("USER_ID", USER_ID, DataRequest.datatype.typenumeric)
        dtUser = Me._Helper.ExecuteDataTable(Request)
        If dtUser IsNot Nothing Then
            If dtUser.Rows.Count > 0 Then
                Return dtUser
            End If
            Return Nothing
        End If
        Return Nothing
    End Function
#End Region 'SERVICE_WATCH_DOC_SEL_MMUSER

#Region "SERVICE_WATCH_DOC_UPD_MMDOC"
    ''' <summary>
    ''' Queues SVR_WATCH_DOC_UPD_MMDOC for the document and always marks it transactional with
    ''' commit.
    ''' </summary>
    Public Sub SERVICE_WATCH_DOC_UPD_MMDOC(ByRef TransactionList As ArrayList, ByVal DOC_NO As Integer)
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SVR_WATCH_DOC_UPD_MMDOC"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.typenumeric)
        Request.RequestTransactional = True
        Request.RequestCommit = True
        TransactionList.Add(Request)
    End Sub
#End Region 'SERVICE_WATCH_DOC_UPD_MMDOC

#Region "SERVICE_WATCH_DOC_EXECUTE_TRANS"
    ''' <summary>
    ''' Executes a watch-document list through the shared transactional helper call and returns the
    ''' count it reports.
    ''' </summary>
    Public Function SERVICE_WATCH_DOC_EXECUTE_TRANS(ByRef TransactionList As ArrayList) As Integer
        Dim intRows As Integer = 0
        intRows = Me._Helper.ExecuteNonQueryTransactional(TransactionList)
        Return intRows
    End Function
#End Region 'SERVICE_WATCH_DOC_EXECUTE_TRANS

#End Region 'Service Watch Document functions

#Region "Service Watch Node functions"

#Region "SERVICE_WATCH_NODE_SEL_MMDOC"
    ''' <summary>
    ''' Returns the rows of SVR_WATCH_NODE_SEL_MMDOC, or Nothing for an empty or missing result,
    ''' following the same rule as SERVICE_WATCH_DOC_SEL_MMDOC.
    ''' </summary>
    Public Function SERVICE_WATCH_NODE_SEL_MMDOC() As DataTable

        Dim dtTable As DataTable
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SVR_WATCH_NODE_SEL_MMDOC"
        Request.RequestCommandType = CommandType.StoredProcedure
        dtTable = Me._Helper.ExecuteDataTable(Request)
        If dtTable IsNot Nothing Then
            If dtTable.Rows.Count > 0 Then
                Return dtTable
            End If
            Return Nothing
        End If
        Return Nothing
    End Function
#End Region 'SERVICE_WATCH_NODE_SEL_MMDOC

#Region "SERVICE_WATCH_NODE_EXECUTE_TRANS"
    ''' <summary>
    ''' Executes a watch-node list through the shared transactional helper call and returns the
    ''' count it reports.
    ''' </summary>
    Public Function SERVICE_WATCH_NODE_EXECUTE_TRANS(ByRef TransactionList As ArrayList) As Integer
        Dim intRows As Integer = 0
        intRows = Me._Helper.ExecuteNonQueryTransactional(TransactionList)
        Return intRows
    End Function
#End Region 'SERVICE_WATCH_NODE_EXECUTE_TRANS

#Region "SERVICE_WATCH_NODE_UPD_MMTABDEF"
    ''' <summary>
    ''' Queues SVR_WATCH_NODE_UPD_TABDEF for TABLE_NO, with both the transactional and commit flags
    ''' always set.
    ''' </summary>
    Public Sub SERVICE_WATCH_NODE_UPD_MMTABDEF(ByRef TransactionList As ArrayList, ByVal TABLE_NO As Integer)
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SVR_WATCH_NODE_UPD_TABDEF"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("TABLE_NO", TABLE_NO, DataRequest.datatype.typenumeric)
        Request.RequestTransactional = True
        Request.RequestCommit = True
        TransactionList.Add(Request)
    End Sub
#End Region 'SERVICE_WATCH_NODE_UPD_MMTABDEF

#Region "SERVICE_WATCH_NODE_UPD_NODESTAT"
    ''' <summary>
    ''' Queues SVR_WATCH_NODE_UPD_NODESTAT for the node, with both the transactional and commit
    ''' flags always set.
    ''' </summary>
    Public Sub SERVICE_WATCH_NODE_UPD_NODESTAT(ByRef TransactionList As ArrayList, ByVal NODE_NUM As Integer)
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SVR_WATCH_NODE_UPD_NODESTAT"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("NODE_NUM", NODE_NUM, DataRequest.datatype.typenumeric)
        Request.RequestTransactional = True
        Request.RequestCommit = True
        TransactionList.Add(Request)
    End Sub
#End Region 'SERVICE_WATCH_NODE_UPD_NODESTAT

#Region "SERVICE_WATCH_NODE_SEL_TABDEF"
    ''' <summary>
    ''' Returns the rows of SVR_WATCH_NODE_SEL_TABDEF, or Nothing when the result is empty or
    ''' missing.
    ''' </summary>
    Public Function SERVICE_WATCH_NODE_SEL_TABDEF() As DataTable

        Dim dtTable As DataTable
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SVR_WATCH_NODE_SEL_TABDEF"
        Request.RequestCommandType = CommandType.StoredProcedure
        dtTable = Me._Helper.ExecuteDataTable(Request)
        If dtTable IsNot Nothing Then
            If dtTable.Rows.Count > 0 Then
                Return dtTable
            End If
            Return Nothing
        End If
        Return Nothing
    End Function
#End Region 'SERVICE_WATCH_NODE_SEL_TABDEF

#Region "SERVICE_WATCH_NODE_SEL_NODESTAT"
    ''' <summary>
    ''' Returns the rows of SVR_WATCH_NODE_SEL_NODESTAT, or Nothing when the result is empty or
    ''' missing.
    ''' </summary>
    Public Function SERVICE_WATCH_NODE_SEL_NODESTAT() As DataTable

        Dim dtTable As DataTable
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SVR_WATCH_NODE_SEL_NODESTAT"
        Request.RequestCommandType = CommandType.StoredProcedure
        dtTable = Me._Helper.ExecuteDataTable(Request)
        If dtTable IsNot Nothing Then
            If dtTable.Rows.Count > 0 Then
                Return dtTable
            End If
            Return Nothing
        End If
        Return Nothing
    End Function
#End Region 'SERVICE_WATCH_NODE_SEL_NODESTAT

#End Region 'Service Watch Node functions

#Region "SERVICE_CHK_ITEM_HAS_WATCH"
    ''' <summary>
    ''' True when the user has a watch of WATCH_TYPE on ITEM_NO. For an empty table the function
    ''' ends without a Return, and the Boolean default False comes back, the same answer given for a
    ''' Nothing table.
    ''' </summary>
    Public Function SERVICE_CHK_ITEM_HAS_WATCH(ByVal USER_ID As Integer, ByVal WATCH_TYPE As String, ByVal ITEM_NO As Integer) As Boolean
        Dim dtTable As DataTable = New DataTable
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SEL_MMWATCHES_CHECK_WATCH"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("USER_ID", USER_ID, DataRequest.datatype.typenumeric)
        Request.AddParameter("WATCH_TYPE", WATCH_TYPE, DataRequest.datatype.typestring)
        Request.AddParameter("ITEM_NO", ITEM_NO, DataRequest.datatype.typenumeric)
        Request.RequestTransactional = False
        dtTable = Me._Helper.ExecuteDataTable(Request)
        If dtTable IsNot Nothing Then
            If dtTable.Rows.Count > 0 Then
                Return True
            End If
        Else
            Return False
        End If
    End Function
#End Region 'SERVICE_CHK_ITEM_HAS_WATCH

#Region "SERVICE_DOC_APPROV_SEL_MMDOCREVIEW"
    ''' <summary>
    ''' Returns the rows of SVR_APPROV_DOC_SEL_DOCRVW. dtTable is cleared to Nothing when it is
    ''' empty, so the single Return gives Nothing both for no rows and for no table.
    ''' </summary>
    Public Function SERVICE_DOC_APPROV_SEL_MMDOCREVIEW() As DataTable

        Dim dtTable As DataTable
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SVR_APPROV_DOC_SEL_DOCRVW"
        Request.RequestCommandType = CommandType.StoredProcedure
        dtTable = Me._Helper.ExecuteDataTable(Request)
        If dtTable IsNot Nothing Then
            If dtTable.Rows.Count > 0 Then
                Return dtTable
            End If
            dtTable = Nothing
        Else
            dtTable = Nothing
        End If

        Return dtTable
    End Function
#End Region 'SERVICE_DOC_APPROV_SEL_MMDOCREVIEW

#Region "SERVICE_DOC_APPROV_UPD_MMDOCRVW"
    ''' <summary>
    ''' Queues SVR_APPROV_DOC_UPD_DOCRVW for one user and document, always flagged transactional
    ''' with commit.
    ''' </summary>
    Public Sub SERVICE_DOC_APPROV_UPD_MMDOCRVW(ByRef TransactionList As ArrayList, ByVal USER_ID As String, ByVal DOC_NO As Integer)
        Dim Request As New DataRequest(_Provider)
        Request.RequestCommand = "SVR_APPROV_DOC_UPD_DOCRVW"
        Request.RequestCommandType = CommandType.StoredProcedure
        Request.AddParameter("USER_ID", USER_ID, DataRequest.datatype.typestring)
        Request.AddParameter("DOC_NO", DOC_NO, DataRequest.datatype.typenumeric)
        Request.RequestTransactional = True
        Request.RequestCommit = True
        TransactionList.Add(Request)
    End Sub
#End Region 'SERVICE_DOC_APPROV_UPD_MMDOCRVW

#End Region 'Services
End Class

#End Region 'Document
