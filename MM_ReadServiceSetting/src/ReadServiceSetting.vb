''' <summary>
''' Database settings of the service, read from the registry values the installer writes.
''' </summary>
Public Module ReadServiceSetting
    Private Const MM_REG_PATH As String = "HKEY_LOCAL_MACHINE\SOFTWARE\ValriVan\Lanmetec"

    Private Function Value(ByVal name As String) As String
        Return CStr(Registry.GetValue(MM_REG_PATH, name, ""))
    End Function

    ''' <summary>DB_PROVIDER: "SqlServer" or "Oracle".</summary>
    Public ReadOnly Property Service_DBProvider() As String
        Get
            Return Value("DB_PROVIDER")
        End Get
    End Property

    ''' <summary>Connection string from DB_SERVER, DB_DATABASE, DB_USERNAME and DB_PASSWORD.</summary>
    Public ReadOnly Property Service_DBConnection() As String
        Get
            Return "Data Source=" & Value("DB_SERVER") & ";Initial Catalog=" & Value("DB_DATABASE") & ";User ID=" & Value("DB_USERNAME") & ";Password=" & Value("DB_PASSWORD")
        End Get
    End Property
End Module
