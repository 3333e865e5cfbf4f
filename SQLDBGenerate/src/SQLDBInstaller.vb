Imports System.IO
Imports System.Configuration.Install
Imports System.Collections
Imports System.Security.Permissions.RegistryPermission
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports System.Security.AccessControl
Imports System
Imports System.Security
Imports Microsoft.Win32
Imports System.Configuration
Imports System.Windows.Forms
''' <summary>
''' Runs as an installer custom action: it shows the MSSQLDBCreate dialog and, on OK, writes the
''' chosen database and SMTP settings to the registry, runs a SQL script against that database, then
''' starts a service-registration program and a config updater before calling the base Install. Each
''' external program is started without waiting for it to finish, so fixed sleeps are all that order
''' the steps. Any failure, a True MSSQLDBCreate.Execp or a dialog result other than OK ends in an
''' InstallException, which makes the setup roll back.
''' </summary>
<System.ComponentModel.RunInstaller(True)> Public Class SQLDBInstaller
    Inherits System.Configuration.Install.Installer

#Region " Component Designer generated code "

    'Component overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Disposes the designer container only on an explicit Dispose, not during finalization.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

#End Region

    ''' <summary>
    ''' Only ShowDialog is called on this instance; the entered values are read afterwards through
    ''' shared members of MSSQLDBCreate.
    ''' </summary>
    Dim objDialog As New MSSQLDBCreate
 
    ''' <summary>
    ''' Kept as a field, unlike the script and config start infos, which are locals in Install.
    ''' </summary>
    Dim psiService As New ProcessStartInfo

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub
 
    Public Overrides Sub Install(ByVal stateSaver As System.Collections.IDictionary)
        Dim psiDBOSQL As ProcessStartInfo
        Dim psiWebConfig As ProcessStartInfo
        ' Every program and script path below is built under the system directory.
        Dim strPath As String = System.Environment.SystemDirectory

        If objDialog.ShowDialog = DialogResult.OK Then

            If MSSQLDBCreate.Execp = True Then
                Throw New InstallException("Connection Couldn't established. Installation will be terminated.")
            Else
                Try
                    ' Registry values are written before any external program is started.
                    UpdateRegistiesForSQLDBDetail()
                    'Process the DBOSQL and install the backbone of the BOSS v2
                    psiDBOSQL = New ProcessStartInfo
                    With psiDBOSQL
                        .FileName = strPath & "\Lanmetec\MMInstallTemp\osql.exe"
                        ' Each value is quoted so that spaces in the user, server, database or
                        ' script path stay inside one argument.
                        .Arguments = "/U " & QuoteArgument(MSSQLDBCreate.UserName) & " /P " & _
                                      QuoteArgument(MSSQLDBCreate.Password) & " /S " & QuoteArgument(MSSQLDBCreate.Server) & " /d " & QuoteArgument(MSSQLDBCreate.DataBase) & _
                                    " /i " & QuoteArgument(strPath & "\Lanmetec\MMInstallTemp\MMDBScript.sql")
                        .CreateNoWindow = False
                        .UseShellExecute = True
                        .ErrorDialog = True
                    End With
                    System.Diagnostics.Process.Start(psiDBOSQL)
                    ' Process.Start returns at once, so this 130-second wait is the only thing
                    ' that lets the script run before the service step.
                    System.Threading.Thread.Sleep(130000)
                    With psiService
                        .FileName = strPath & "\Lanmetec\MMServiceRegister.exe"
                        .CreateNoWindow = True
                        .UseShellExecute = True
                        .ErrorDialog = True
                    End With
                    System.Diagnostics.Process.Start(psiService)
                    ' A 40-second wait separates service registration from the config update.
                    System.Threading.Thread.Sleep(40000)

                    psiWebConfig = New ProcessStartInfo
                    With psiWebConfig
                        .FileName = strPath & "\Lanmetec\MMInstallTemp\UpdateWebConfig.exe"
                        .CreateNoWindow = True
                        .UseShellExecute = True
                        .ErrorDialog = True
                    End With
                    System.Diagnostics.Process.Start(psiWebConfig)
                    System.Threading.Thread.Sleep(40000)

                    ' The base Install runs only after all three programs have been started and
                    ' waited for.
                    MyBase.Install(stateSaver)
                Catch ex As Exception


                    ' The message box shows the full exception text, while the rethrown
                    ' InstallException keeps the original exception as its inner exception.
                    MsgBox("Error performing Commit tasks - " & ex.ToString, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation)
                    Throw New InstallException("Error performing Commit tasks - " & ex.Message, ex)
                End Try
            End If
        Else
            Throw New InstallException("Since you are not completed all the steps of the setup. Now the setup will rollback all your installations.")
        End If
    End Sub

    ''' <summary>
    ''' A Nothing value becomes an empty string, giving "" as the result; an embedded quote is
    ''' escaped, so ab"c becomes "ab\"c".
    ''' </summary>
    Private Function QuoteArgument(ByVal value As Object) As String
        Dim text As String = CStr(value)
        If text Is Nothing Then text = ""
        Return """" & text.Replace("""", "\""") & """"
    End Function


    ''' <summary>
    ''' Adds no steps of its own; uninstalling only runs the base behavior.
    ''' </summary>
    Public Overrides Sub Uninstall(ByVal savedState As System.Collections.IDictionary)
        MyBase.Uninstall(savedState)
    End Sub

    ''' <summary>
    ''' Opens both existing subkeys for writing and stores the dialog's values under fixed names.
    ''' </summary>
    Private Sub UpdateRegistiesForSQLDBDetail()
        Dim RegValriVan, RegSMTP As RegistryKey
        RegValriVan = Registry.LocalMachine.OpenSubKey("SOFTWARE\ValriVan\Lanmetec", True)
        RegSMTP = Registry.LocalMachine.OpenSubKey("SOFTWARE\ValriVan\Lanmetec\SMTP", True)


        RegValriVan.SetValue("DB_USERNAME", MSSQLDBCreate.UserName)
        RegValriVan.SetValue("DB_PASSWORD", MSSQLDBCreate.Password)
        RegValriVan.SetValue("DB_SERVER", MSSQLDBCreate.Server)
        RegValriVan.SetValue("DB_DATABASE", MSSQLDBCreate.DataBase)
        RegValriVan.SetValue("DB_PROVIDER", "SqlServer")
        RegValriVan.SetValue("MAIL_FOLDER", System.Environment.SystemDirectory & "\Lanmetec\Temp")
        ' The sleep time is stored as the string "1800", not as a number.
        RegValriVan.SetValue("SLEEP_TIME", "1800")

        RegSMTP.SetValue("SMTP_HOST_NAME", MSSQLDBCreate.SMTP)
        RegSMTP.SetValue("SMTP_PORT", MSSQLDBCreate.Port)
        GrantRegistryPermission()

    End Sub

    Private Sub GrantRegistryPermission()
        Dim RegValriVan As RegistryKey = Nothing
        Dim RegSMTP As RegistryKey = Nothing


        Dim rs As New RegistrySecurity
        Try
            rs = New RegistrySecurity


            ' The first rule gives everyone full control, inherited by child keys; the second adds
            ' read-permissions on the key itself. Any exception is swallowed by the empty Catch,
            ' so the install goes on.
            rs.AddAccessRule(New RegistryAccessRule("everyone", RegistryRights.FullControl, InheritanceFlags.ContainerInherit, PropagationFlags.None, AccessControlType.Allow))


            rs.AddAccessRule(New RegistryAccessRule("everyone", RegistryRights.ReadPermissions, InheritanceFlags.None, PropagationFlags.None, AccessControlType.Allow))

            RegSMTP.SetAccessControl(rs)
            RegValriVan.SetAccessControl(rs)

        Catch ex As Exception

        End Try
    End Sub
End Class
