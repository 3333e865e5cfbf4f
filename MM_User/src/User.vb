Imports MM_DataRequest
Imports LANMETEC.ENCRYPTION

''' <summary>
''' Every query method builds a DataRequest tagged with _Provider and hands it to _Helper. _Helper
''' is declared As Object, so members such as ExecuteNonQuery and ExecuteDataTable are resolved only
''' at run time. A helper whose provider lacks one of these members fails on the call, not at
''' compile time.
''' </summary>
Public Class User : Implements IDisposable
    ''' <summary>
    ''' Late-bound data helper chosen by the constructor. It must be set before any query method
    ''' runs, and Dispose clears it.
    ''' </summary>
    Private _Helper As Object
    ''' <summary>
    ''' Provider key passed to each DataRequest; GetOpenConnection also branches on it to pick its
    ''' SQL dialect.
    ''' </summary>
    Private _Provider As String

#Region "Constructors"

    Public Sub New(ByVal Provider As String, ByVal Connection As String)
        ' Only the exact strings "Oracle" and "SqlServer" are handled. Any other value leaves both
        ' _Provider and _Helper as Nothing, so the first query call then throws a
        ' NullReferenceException instead of failing here.
        Select Case Provider
            Case "Oracle"
                _Provider = "Oracle"
                _Helper = New ElreRex.OracleDataHelper
                _Helper.ConnectionString = Connection
            Case "SqlServer"
                _Provider = "SqlServer"
                _Helper = New MM_Sql_DBConnection.SQLDataHelper
                _Helper.ConnectionString = Connection
        End Select
    End Sub

#End Region

#Region "IDisposable Support"
    ''' <summary>
    ''' Guards Dispose so that the helper reference is dropped only on the first call; later calls
    ''' change nothing.
    ''' </summary>
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Only releases the reference to the helper; no connection or other resource is
                ' closed here.
                _Helper = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        ' Called after Dispose(True) so the runtime skips finalization of this instance once
        ' cleanup has run.
        GC.SuppressFinalize(Me)
    End Sub
#End Region
#End Region

#Region "Insert Update Delete"

    ''' <summary>
    ''' Inserts a user through the INS_MMUSER stored procedure and returns whatever the helper's
    ''' ExecuteNonQuery reports. UserCode and UserPassword must not be Nothing, because ToUpper is
    ''' called on both before the request is sent.
    ''' </summary>
    Public Function INSERT_MMUSER(ByVal UserCode As String, ByVal UserName As String, ByVal Department As String, ByVal UserPassword As String, ByVal Active As String, ByVal CreatedDate As Date, ByVal CreatedBy As Integer, ByVal UserType As String, ByVal Email As String) As Integer
        Dim returnValue As Integer = 0
        Dim rqst As DataRequest = New DataRequest(_Provider)
        Dim Enc As New Encryption
        With rqst
            .RequestCommand = "INS_MMUSER"
            .RequestCommandType = System.Data.CommandType.StoredProcedure
            ' The code is stored upper-cased, so "abc" and "ABC" become the same user code.
            .AddParameter("USER_CODE", UserCode.ToUpper, DataRequest.datatype.varchar)
            .AddParameter("USER_NAME", UserName, DataRequest.datatype.varchar)
            .AddParameter("DEPARTMENT", Department, DataRequest.datatype.varchar)
            ' The password is upper-cased before encoding, so passwords that differ only in letter
            ' case produce the same stored value. UPDATE_MMUSER encodes the same way.
            .AddParameter("USER_PASSWORD", Enc.EncodeEncryption(UserPassword.ToUpper), DataRequest.datatype.varchar)
            .AddParameter("USER_ACTIVE", Active, DataRequest.datatype.string)
            .AddParameter("CREATE_DATE", CreatedDate, DataRequest.datatype.datetime)
            ' CreatedBy is an Integer but is sent with the varchar type, so the value converts to
            ' text on the way in.
            .AddParameter("CREATE_BY", CreatedBy, DataRequest.datatype.varchar)
            .AddParameter("USER_TYPE", UserType, DataRequest.datatype.string)
            .AddParameter("EMAIL", Email, DataRequest.datatype.varchar)
            .RequestTransactional = False
        End With
        returnValue = _Helper.ExecuteNonQuery(rqst)
        Return returnValue

    End Function

    '''<summary>
    ''' Has user emailID
    ''' </summary>
    ''' <param name="USER_ID">enter user ID to check</param>
    ''' <returns>true for has user email, false for not has email</returns>
    ''' <remarks></remarks>
    Public Function HasUserEmailID(ByVal USER_ID As Integer) As Boolean
        Dim rtnDt As New DataTable
        Dim rqst As DataRequest = New DataRequest(_Provider)
        With rqst

            ' USER_ID is an Integer, so only digits and a sign can be appended to this text query.
            .RequestCommand = "Select Email from MMUSER Where USER_ID = " & USER_ID
            .RequestCommandType = CommandType.Text

        End With
        rtnDt = _Helper.ExecuteDataTable(rqst)
        ' A NULL Email yields an empty string through ToString, so a user with a NULL address
        ' counts as having no email, just like a missing row or an empty string.
        If Not rtnDt Is Nothing AndAlso rtnDt.Rows.Count > 0 AndAlso Len(rtnDt.Rows(0)("Email").ToString) > 0 Then
            HasUserEmailID = True
        Else
            HasUserEmailID = False
        End If
    End Function

    ''' <summary>
    ''' Updates a user through UPD_MMUSER, keyed by UserID. The password is always sent freshly
    ''' encoded from the argument, so callers must pass the plain password even when it is not
    ''' changing. An empty argument would overwrite the stored value.
    ''' </summary>
    Public Function UPDATE_MMUSER(ByVal UserID As Integer, ByVal UserCode As String, ByVal UserName As String, ByVal Department As String, ByVal UserPassword As String, ByVal Active As String, ByVal UserType As String, ByVal Email As String) As Integer
        Dim returnValue As Integer = 0
        Dim rqst As DataRequest = New DataRequest(_Provider)
        Dim Enc As New Encryption
        With rqst
            .RequestCommand = "UPD_MMUSER"
            .RequestCommandType = System.Data.CommandType.StoredProcedure
            .AddParameter("USER_ID", UserID, DataRequest.datatype.long)
            .AddParameter("USER_NAME", UserName, DataRequest.datatype.varchar)
            .AddParameter("DEPARTMENT", Department, DataRequest.datatype.varchar)
            .AddParameter("USER_PASSWORD", Enc.EncodeEncryption(UserPassword.ToUpper), DataRequest.datatype.varchar)
            .AddParameter("USER_ACTIVE", Active, DataRequest.datatype.string)
            .AddParameter("USER_TYPE", UserType, DataRequest.datatype.string)
            .AddParameter("EMAIL", Email, DataRequest.datatype.varchar)
            .RequestTransactional = False
        End With
        returnValue = _Helper.ExecuteNonQuery(rqst)
        Return returnValue
    End Function

    ''' <summary>
    ''' Deletes the row for USER_ID through DEL_MMUSER and returns the helper's ExecuteNonQuery
    ''' result.
    ''' </summary>
    Public Function DELETE_MMUSER(ByVal USER_ID As Integer) As Integer
        Dim returnValue As Integer = 0
        Dim rqst As DataRequest = New DataRequest(_Provider)
        With rqst
            .RequestCommand = "DEL_MMUSER"
            .RequestCommandType = System.Data.CommandType.StoredProcedure
            .AddParameter("USER_ID", USER_ID, DataRequest.datatype.long)
            .RequestTransactional = False
        End With
        returnValue = _Helper.ExecuteNonQuery(rqst)
        Return returnValue
    End Function

    ''' <summary>
    ''' Asks SEL_MMUSER_CHK_DUPLICATUSER for a count and reads it from the "UserCount" column.
    ''' Unlike INSERT_MMUSER, it sends UserCode without upper-casing it.
    ''' </summary>
    Public Function CheckUserExists(ByVal UserCode As String) As Boolean
        Dim returnValue As Integer = 0
        Dim rqst As DataRequest = New DataRequest(_Provider)
        With rqst
            .RequestCommand = "SEL_MMUSER_CHK_DUPLICATUSER"
            .RequestCommandType = System.Data.CommandType.StoredProcedure
            .AddParameter("UserCode", UserCode, DataRequest.datatype.varchar)
            .RequestTransactional = False
        End With
        returnValue = _Helper.ExecuteAndReadInteger(rqst, "UserCount")
        ' Any count above zero means the code is taken; zero or a negative value returns False.
        If returnValue > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

#End Region

#Region "Selects"

    ''' <summary>
    ''' returns unique departments for the combobox.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetUniqueDepartments() As DataTable
        Dim rtnDt As New DataTable
        Dim rqst As DataRequest = New DataRequest(_Provider)
        With rqst
            .RequestCommand = "SEL_MMUSER_DEPARTMENTS"
            .RequestCommandType = CommandType.StoredProcedure
            .RequestTransactional = False
        End With
        ' The table shape is whatever SEL_MMUSER_DEPARTMENTS returns; the method adds nothing to
        ' it.
        rtnDt = _Helper.ExecuteDataTable(rqst)
        Return rtnDt
    End Function

    ''' <summary>
    ''' Select All the details of the User
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAllLanmetecUsers() As DataSet
        Dim rtnds As New DataSet
        Dim rqst As DataRequest = New DataRequest(_Provider)
        With rqst
            .RequestCommand = "SEL_MMUSER_ALL"
            .RequestCommandType = System.Data.CommandType.StoredProcedure
            .RequestTransactional = False
        End With
        ' A DataSet is returned rather than a table, so every result set the procedure produces
        ' reaches the caller.
        rtnds = _Helper.ExecuteDataSet(rqst)
        Return rtnds
    End Function

    Public Function GetAllUserFavourites(ByVal UserID As String) As DataTable
        Dim rtnDt As New DataTable
        Dim rqst As DataRequest = New DataRequest(_Provider)
        With rqst
            .RequestCommand = "SEL_USERS_FAVOURITES"
            .RequestCommandType = System.Data.CommandType.StoredProcedure
            ' UserID arrives as a String but is sent with the long type, so the conversion happens
            ' inside the request or the provider.
            .AddParameter("USER_ID", UserID, DataRequest.datatype.long)
            .RequestTransactional = False
        End With
        rtnDt = _Helper.ExecuteDataTable(rqst)
        Return rtnDt
    End Function
    Public Function GetUserNameForUserID(ByVal UserID As Integer) As String
        Dim Username As String = ""
        ' ID 0 never reaches the database; it always maps to "Super User". GetLoginUsername has no
        ' such case and queries ID 0 like any other ID.
        If UserID = 0 Then
            Username = "Super User"
        Else
            Dim rqst As DataRequest = New DataRequest(_Provider)
            With rqst
                .RequestCommandType = CommandType.Text
                .RequestCommand = "Select USER_NAME from MMUSER where USER_ID=" & UserID.ToString
            End With
            Username = _Helper.ExecuteAndReadString(rqst, "USER_NAME")
        End If
        Return Username
    End Function

    Public Function GetCreationDetailsForUser(ByVal UserID As String) As String
        Dim CreationDetails As String
        Dim DT As New DataTable
        Dim UserCreatedOn As String
        Dim rqst As DataRequest = New DataRequest(_Provider)
        With rqst
            .RequestCommandType = CommandType.Text
            ' Self-join: u2 is the user asked about and u1 is the user whose ID is stored in
            ' u2.CREATE_BY. Val reads only the leading numeric part of the text and CLng rounds
            ' it, so "12abc" becomes 12 and "abc" becomes 0.
            .RequestCommand = "SELECT u1.USER_NAME, u2.CREATE_DATE FROM MMUSER u1 INNER JOIN MMUSER u2 ON u1.USER_ID = u2.CREATE_BY WHERE u2.USER_ID =" & CLng(Val(UserID)).ToString
        End With
        DT = _Helper.ExecuteDataTable(rqst)
        If DT.Rows.Count > 0 Then
            ' Both pieces come from the same CREATE_DATE value. For a time of 14:05, the result
            ' ends with "at 14:05 PM", because "tt" adds the AM/PM marker to a 24-hour hour.
            CreationDetails = "Created by " & DT.Rows(0)("USER_NAME").ToString & " on " & Format(CDate(DT.Rows(0)("CREATE_DATE")), "dd/MM/yyyy") & " at " & Format(CDate(DT.Rows(0)("CREATE_DATE")), "HH:mm tt")
        Else
            ' This branch runs when no creator row matched, for example when CREATE_BY holds an ID
            ' with no MMUSER row. The date part is then the raw string from the database, not the
            ' dd/MM/yyyy form used above.
            rqst = New DataRequest(_Provider)
            With rqst
                .RequestCommandType = CommandType.Text
                .RequestCommand = "SELECT CREATE_DATE FROM MMUSER where USER_ID =" & CLng(Val(UserID)).ToString
            End With
            UserCreatedOn = _Helper.ExecuteAndReadString(rqst, "CREATE_DATE")
            ' CDate must be able to parse UserCreatedOn; an empty or non-date string throws here.
            CreationDetails = "Created By Super User on " & UserCreatedOn & " at " & Format(CDate(UserCreatedOn), "HH:mm tt")
        End If
        Return CreationDetails
    End Function

    Public Function GetLastLoginTimeOfUser(ByVal UserID As String) As String
        Dim LastLogin As String = ""
        Dim rqst As DataRequest = New DataRequest(_Provider)
        With rqst
            .RequestCommandType = CommandType.Text
            ' Returns LAST_LOGIN exactly as the helper reads it as a string, with no date
            ' formatting.
            .RequestCommand = "SELECT LAST_LOGIN from MMUSER WHERE USER_ID =" & CLng(Val(UserID)).ToString
        End With
        LastLogin = _Helper.ExecuteAndReadString(rqst, "LAST_LOGIN")
        Return LastLogin
    End Function

    Public Function GetLoginUsername(ByVal userid As Integer) As String
        Dim UserName As String = ""
        Dim rqst As DataRequest = New DataRequest(_Provider)
        With rqst
            .RequestCommandType = CommandType.Text
            ' Same lookup as GetUserNameForUserID without its special case for ID 0.
            .RequestCommand = "SELECT USER_NAME from MMUSER WHERE USER_ID =" & userid
        End With
        UserName = _Helper.ExecuteAndReadString(rqst, "USER_NAME")
        Return UserName
    End Function

    ''' <summary>
    ''' Select Users_Details for the given USERID.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetUserDetailsForUserID(ByVal UserID As Integer) As IDataReader
        ' The caller owns the returned reader and should close it so the connection behind it is
        ' released.
        Dim rtndr As IDataReader
        Dim rqst As DataRequest = New DataRequest(_Provider)
        With rqst
            .RequestCommand = "SEL_MMUSER_FOR_USERID"
            .RequestCommandType = System.Data.CommandType.StoredProcedure
            .AddParameter("USER_ID", UserID, DataRequest.datatype.long)
        End With
        rtndr = _Helper.ExecuteReader(rqst)
        Return rtndr
    End Function

    ''' <summary>
    ''' Select Users_Details for the given USERID.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetUserDetailsUserID(ByVal UserID As Integer) As DataTable
        ' Calls the same SEL_MMUSER_FOR_USERID procedure as GetUserDetailsForUserID, but returns a
        ' DataTable, so nothing stays open for the caller.
        Dim rqst As DataRequest = New DataRequest(_Provider)
        With rqst
            .RequestCommand = "SEL_MMUSER_FOR_USERID"
            .RequestCommandType = System.Data.CommandType.StoredProcedure
            .AddParameter("USER_ID", UserID, DataRequest.datatype.long)
        End With
        Return _Helper.ExecuteDataTable(rqst)
    End Function

    ''' <summary>
    ''' Select Active Users.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetActiveUsers() As DataTable
        Dim rqst As DataRequest = New DataRequest(_Provider)
        With rqst
            .RequestCommand = "SEL_ACTIVE_USERS"
            .RequestCommandType = System.Data.CommandType.StoredProcedure
        End With
        Return _Helper.ExecuteDataTable(rqst)
    End Function

    ''' <summary>
    ''' Select Active Users except Teh Logged in User while Editing.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetActiveUsers_Exclude_CurLogin(ByVal UserID As Integer) As DataTable
        Dim rqst As DataRequest = New DataRequest(_Provider)
        With rqst
            ' Which rows are left out is decided inside SEL_ACTIVE_USERS_EX_CUR_LOGIN; the method
            ' only supplies UserID.
            .RequestCommand = "SEL_ACTIVE_USERS_EX_CUR_LOGIN"
            .RequestCommandType = System.Data.CommandType.StoredProcedure
            .AddParameter("USER_ID", UserID, DataRequest.datatype.long)
        End With
        Return _Helper.ExecuteDataTable(rqst)
    End Function

    Public Function GetUserStatus(ByVal UserCode As String) As String
        Dim Status As String = ""
        Dim rqst As DataRequest = New DataRequest(_Provider)
        With rqst
            ' The code is trimmed, and each single quote is doubled so that the value stays a
            ' valid SQL string literal. For example, O'Neil becomes 'O''Neil'.
            .RequestCommand = "SELECT USER_ACTIVE FROM MMUSER WHERE USER_CODE = '" & UserCode.Trim.Replace("'", "''") & "'"
            .RequestCommandType = System.Data.CommandType.Text
        End With
        Status = _Helper.ExecuteAndReadString(rqst, "USER_ACTIVE")
        ' Only an exact "Y" maps to "Yes"; any other value, including an empty result, maps to
        ' "No".
        Status = IIf(Status = "Y", "Yes", "No")
        Return Status
    End Function

    Public Function GetOpenConnection() As Integer

        Dim rqst As DataRequest = New DataRequest(_Provider)
        With rqst
            ' Oracle counts sessions in V$SESSION for the current schema user. Every other
            ' provider switches to the master database and counts sysprocesses rows for one named
            ' database. Both queries name their count column ConCount so that the single read
            ' below works for either.
            If _Provider = "Oracle" Then
                .RequestCommand = "SELECT COUNT(*) AS ConCount FROM V$SESSION WHERE USERNAME = USER"
            Else
                .RequestCommand = "use Master select count(*) as ConCount  from sysprocesses where dbid = (select dbid from sysdatabases where name='Lanmetec')"
            End If
            .RequestCommandType = System.Data.CommandType.Text
        End With
        Dim no = _Helper.ExecuteAndReadInteger(rqst, "ConCount")
        Return no

    End Function

#End Region

End Class
