Imports System.ServiceProcess
Imports System.Configuration.Install
Imports System.ComponentModel

''' <summary>
''' Installer class for MMService
''' </summary>
''' <remarks>
'''  This class will install these services.
''' </remarks>
<RunInstaller(True)> Public Class MMServiceInstaller
    Inherits System.Configuration.Install.Installer

    ''' <summary>
    ''' Required designer variable
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Clean up any resources being used
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are disposed only on an explicit Dispose call, not when called from a
        ' finalizer.
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    ''' <summary>
    ''' Required method for designer support
    ''' </summary>
    ''' <remarks>
    ''' Do not modify the following using the code editor
    ''' </remarks>
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub
    ''' <summary>
    ''' Create and install the service with startup mode : automatic, 
    ''' account : localsystem.
    ''' </summary>
    Public Sub New()
        ' The designer container must exist before the installers below are added.
        MyBase.New()
        'This call is required by the Component Designer.
        InitializeComponent()
        'The service is installed. Set its StartupMode and account
        Dim processInstaller As ServiceProcess.ServiceProcessInstaller
        Dim serviceInstaller As ServiceProcess.ServiceInstaller
        processInstaller = New ServiceProcess.ServiceProcessInstaller()
        serviceInstaller = New ServiceProcess.ServiceInstaller()
        ' The service runs under the local system account, so no user name or password is asked
        ' for at install time.
        processInstaller.Account = ServiceProcess.ServiceAccount.LocalSystem
        serviceInstaller.StartType = ServiceProcess.ServiceStartMode.Automatic
        ' The service name must match the name the service registers at runtime, or the installed
        ' entry will not start it.
        serviceInstaller.ServiceName = "MMService"
        serviceInstaller.Description = "Lanmetec Service."
        ' Both installers must be in Installers, or install and uninstall will skip them.
        Me.Installers.Add(serviceInstaller)
        Me.Installers.Add(processInstaller)
    End Sub

End Class
