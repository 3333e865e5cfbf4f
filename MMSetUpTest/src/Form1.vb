' Offers two setup buttons on a Windows form. One restarts or installs the service through the
' shared module. The other stages a SQL command-line tool and a script into a fixed temporary
' folder and then launches a registration executable.
Imports System.IO
Public Class Form1

    Private Sub btnServiceRegisterApp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnServiceRegisterApp.Click
        Execute_MMService.StartMMService()

    End Sub

    Private Sub btnCopyFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopyFiles.Click
        Try
            If Not (System.IO.Directory.Exists("C:\MMInstallTemp")) Then
                System.IO.Directory.CreateDirectory("C:\MMInstallTemp")
                ' Relative source names resolve against the current working directory, so both
                ' files must sit there.
                File.Copy("osql.exe", "C:\MMInstallTemp\osql.exe")
                File.Copy("SQLSCRIPT.txt", "C:\MMInstallTemp\SQLSCRIPT.txt")
            Else

                ' File.Copy without the overwrite flag throws if the target exists, so old copies
                ' are deleted first.
                If System.IO.File.Exists("C:\MMInstallTemp\osql.exe") = True Then
                    System.IO.File.Delete("C:\MMInstallTemp\osql.exe")
                End If
                If System.IO.File.Exists("C:\MMInstallTemp\SQLSCRIPT.txt") = True Then
                    System.IO.File.Delete("C:\MMInstallTemp\SQLSCRIPT.txt")
                End If
                File.Copy("osql.exe", "C:\MMInstallTemp\osql.exe")
                File.Copy("SQLSCRIPT.txt", "C:\MMInstallTemp\SQLSCRIPT.txt")
            End If

            Console.Write("Registering the lanmetec service.............")
            Console.WriteLine("*")

            Dim mmProcess As ProcessStartInfo = New ProcessStartInfo

            mmProcess.FileName = "C:\Windows\System32\Lanmetec\MMServiceRegister.exe"
            mmProcess.CreateNoWindow = False
            mmProcess.UseShellExecute = True
            mmProcess.ErrorDialog = True
            ' Started without waiting, so this handler returns while the executable still runs.
            System.Diagnostics.Process.Start(mmProcess)

        Catch ex As Exception
            ' Any copy or launch failure only shows its message; no cleanup of partly copied files
            ' happens.
            MsgBox("Exception :- " & ex.Message)

        End Try
    End Sub
End Class
