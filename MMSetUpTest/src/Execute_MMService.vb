' Restarts or starts a Windows service through a ServiceController, and installs it with a batch
' script when the controller reports that the service does not exist. StartMMService binds the
' module-level controller to the service name, then tests the status in order (running, paused,
' start-pending, stopped), and acts on the matching states after a four-second sleep. The install
' routine runs the batch through the shell and blocks until it exits, so Start is called only
' after installation finishes. Both routines report failure in a critical message box and then
' call Application.Exit.
Imports System
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports System.ServiceProcess

Public Module Execute_MMService

    Private MMRegKey As RegistryKey
    ''' <summary>
    ''' Shared controller, created anew on each StartMMService call and reused by the
    ''' install-and-start path in the Catch block.
    ''' </summary>
    Private MMService As ServiceController
    Private Const UNIT_TO_MILLISECOND As Integer = 1000 '1 sec =  1000 millisecs
    Private Const DEFAULT_SLEEP_TIME As Integer = 1800000 'default every half an hour
    Private Const MIN_SLEEP_TIME As Integer = 1
    Private Const MAX_SLEEP_TIME As Integer = 86400
    Private Const MSG_TITLE As String = "Lanmetec Service Settings"
    Private Const MM_REG_PATH As String = "SOFTWARE\ValriVan\Lanmetec"
    ''' <summary>
    ''' Environment.SystemDirectory is typically C:\Windows\System32, giving
    ''' C:\Windows\System32\Lanmetec.
    ''' </summary>
    Private MM_SYS_DIR As String = Environment.SystemDirectory & "\" & "Lanmetec"


    ''' <summary>
    ''' Entry point when the module runs without the form; it goes straight to the start routine.
    ''' </summary>
    Sub Main()
        StartMMService()
    End Sub

    ''' <summary>
    ''' A missing service makes the first Status read throw InvalidOperationException wrapping a
    ''' Win32Exception, and that error sends control to the Catch block.
    ''' </summary>
    Public Sub StartMMService()
        MMService = New System.ServiceProcess.ServiceController()
        MMService.ServiceName = "MMService"

        Try

            If MMService IsNot Nothing Then

                ' A running service is stopped and started again, so calling this routine acts as
                ' a restart.
                If (MMService.Status = ServiceControllerStatus.Running) Then
                    ' Stop only sends the stop request and returns; the four-second sleep gives
                    ' the service time to stop before Start.
                    MMService.Stop()
                    MMService.ServiceName = "MMService"

                    If Not MMService Is Nothing Then
                        System.Threading.Thread.Sleep(4000)
                        MMService.Start()
                    End If
                End If

                ' A paused service is resumed with Continue instead of being restarted.
                If (MMService.Status = ServiceControllerStatus.Paused) Then
                    MMService.ServiceName = "MMService"
                    If Not MMService Is Nothing Then
                        System.Threading.Thread.Sleep(4000)
                        MMService.Continue()
                    End If
                End If

                If (MMService.Status = ServiceControllerStatus.StartPending) Then
                    MMService.ServiceName = "MMService"
                    If Not MMService Is Nothing Then
                        System.Threading.Thread.Sleep(4000)
                        MMService.Start()
                    End If
                End If

                ' Start on a service that is not fully stopped throws, and that exception lands in
                ' the Catch block below.
                If (MMService.Status = ServiceControllerStatus.Stopped) Then
                    MMService.ServiceName = "MMService"
                    If Not MMService Is Nothing Then
                        System.Threading.Thread.Sleep(4000)
                        MMService.Start()
                    End If
                End If

            Else
                RunMMServiceInstallBatch()

                MMService.ServiceName = "MMService"
                If Not MMService Is Nothing Then
                    System.Threading.Thread.Sleep(4000)
                    MMService.Start()
                End If

            End If

            MsgBox("Lanmetec Service started successfully", MsgBoxStyle.Information, MSG_TITLE)

        Catch ex As Exception
            ' Only the system's "service does not exist" error (1060) leads to installation. Any
            ' other failure shows the error box and exits.
            If TypeOf ex.InnerException Is ComponentModel.Win32Exception AndAlso CType(ex.InnerException, ComponentModel.Win32Exception).NativeErrorCode = 1060 Then
                ' The batch has finished when it returns; the four-second pause follows before Start.
                RunMMServiceInstallBatch()
                MMService.ServiceName = "MMService"
                If Not MMService Is Nothing Then
                    System.Threading.Thread.Sleep(4000)
                    MMService.Start()
                    MsgBox("Lanmetec Service started successfully", MsgBoxStyle.Information, MSG_TITLE)
                    Exit Sub
                End If

            End If
            ' Reached for any exception other than the missing-service case, and also when the
            ' install-and-start path returns without starting.
            MsgBox("Error:- Some Problem rasied while restarting the lanmetec service" & vbCrLf & "Please verify the Lanmetec Service status", MsgBoxStyle.Critical, MSG_TITLE)
            Application.Exit()

        End Try
    End Sub

    ''' <summary>
    ''' Runs the registration batch from the system-directory subfolder held in MM_SYS_DIR.
    ''' </summary>
    Private Sub RunMMServiceInstallBatch()
        Dim mmProcess As ProcessStartInfo = New ProcessStartInfo
        Try
            With mmProcess
                .FileName = MM_SYS_DIR & "\" & "MMServiceRegister.bat"
                .CreateNoWindow = False
                ' Shell execution is needed so that a .bat file is launched through its file
                ' association; ErrorDialog shows the system dialog if the file cannot be opened.
                .UseShellExecute = True
                .ErrorDialog = True
            End With
            ' WaitForExit blocks the caller, and so the UI thread when called from the form, until
            ' the batch ends.
            Diagnostics.Process.Start(mmProcess).WaitForExit()
        Catch ex As Exception
            MsgBox("Error:- Problem raised while runnign the Lanmetec Batch File for Service Installation", MsgBoxStyle.Critical, MSG_TITLE)
            Application.Exit()
        End Try

    End Sub
End Module
