''' <summary>
''' Signs users in: checks a login name and password against MMUSER, gives the user's role and
''' records the time of signing out.
''' </summary>
Public Class Authentication
    Private _Helper As Object
    Private _Provider As String

    Public Sub New(ByVal Provider As String, ByVal Connection As String)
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

    ''' <summary>
    ''' Returns the user id of the user with this login code and password, 0 for the super
    ''' user (the password is the SuperAdminPassword setting), -1 when nothing fits or the user is
    ''' inactive. Passwords are stored encoded, in upper case.
    ''' </summary>
    Public Function AuthenticateUser(ByVal LoginName As String, ByVal Password As String) As Integer
        Dim SuperPassword As String = ConfigurationManager.AppSettings("SuperAdminPassword")
        If Not String.IsNullOrEmpty(SuperPassword) AndAlso Password.ToUpper = SuperPassword.ToUpper Then
            Return 0
        End If
        Dim Enc As New Encryption
        Dim rqst As DataRequest = New DataRequest(_Provider)
        With rqst
            .RequestCommand = "SEL_MMUSER_FOR_LOGIN"
            .RequestCommandType = System.Data.CommandType.StoredProcedure
            .AddParameter("USER_CODE", LoginName.ToUpper, DataRequest.datatype.varchar)
            .AddParameter("USER_PASSWORD", Enc.EncodeEncryption(Password.ToUpper), DataRequest.datatype.varchar)
        End With
        Dim dt As DataTable = _Helper.ExecuteDataTable(rqst)
        If dt.Rows.Count > 0 Then
            Return CInt(dt.Rows(0)("USER_ID"))
        End If
        Return -1
    End Function

    ''' <summary>The user's USER_TYPE, kept as Session("UserType").</summary>
    Public Function GetUserRole(ByVal UserID As Integer) As String
        Dim rqst As DataRequest = New DataRequest(_Provider)
        With rqst
            .RequestCommand = "SEL_MMUSER_FOR_USERID"
            .RequestCommandType = System.Data.CommandType.StoredProcedure
            .AddParameter("USER_ID", UserID, DataRequest.datatype.long)
        End With
        Return _Helper.ExecuteAndReadString(rqst, "USER_TYPE")
    End Function

    ''' <summary>Stores LoginTime as the user's LAST_LOGIN.</summary>
    Public Function Update_MMUser_LoginTime(ByVal UserID As Integer, ByVal LoginTime As DateTime) As Integer
        Dim rqst As DataRequest = New DataRequest(_Provider)
        With rqst
            .RequestCommand = "UPD_MMUSER_LOGINTIME"
            .RequestCommandType = System.Data.CommandType.StoredProcedure
            .AddParameter("USER_ID", UserID, DataRequest.datatype.long)
            .AddParameter("LAST_LOGIN", LoginTime, DataRequest.datatype.datetime)
            .RequestTransactional = False
        End With
        Return _Helper.ExecuteNonQuery(rqst)
    End Function

End Class
