' Stand-in for the licence check MM_Security.CheckSecurity, which cannot be had. It ALWAYS REFUSES:
' no serial key is valid and no user is licensed. No key, setting or file lets anything pass it.
Public Class CheckSecurity

    Public Sub New(ByVal Provider As String, ByVal Connection As String)
    End Sub

    ''' <summary>Whether a valid licence is installed: never.</summary>
    Public Function Check_Serial_Key_Info() As Boolean
        Return False
    End Function

    ''' <summary>Licensed concurrent users: none.</summary>
    Public ReadOnly Property MM_MAX_USER_ALLOWED() As Integer
        Get
            Return 0
        End Get
    End Property

End Class
