' Exposes the provider name, the connection string and the super-admin password as read-only
' module properties. Each property reads its AppSettings key again on every access and returns it
' as Object.
Imports System.Configuration

Public Module Connection
    Public ReadOnly Property Provider()
        Get
            Return ConfigurationSettings.AppSettings("Provider")
        End Get

    End Property
    Public ReadOnly Property Strings()
        Get
            Return ConfigurationSettings.AppSettings("ConnectionString")
        End Get

    End Property
    Public ReadOnly Property SuperAdminPassword()

        Get
            Return ConfigurationSettings.AppSettings("SuperAdminPassword")
        End Get
    End Property

End Module
