''' <summary>
''' Exercises two non-public members of the setup program through reflection. The first test runs
''' the copy button's handler twice from a fresh temporary working directory, rewriting osql.exe and
''' SQLSCRIPT.txt with new content each time. It requires C:\MMInstallTemp to hold the latest
''' content, so the second run must replace the first copies, while a timer closes any other open
''' form so a message box cannot stall the call. The second test points MM_SYS_DIR at a directory
''' whose MMServiceRegister.bat sleeps before creating a marker, and requires the marker once
''' RunMMServiceInstallBatch returns, showing the call waits.
''' </summary>
Public Class SetupTests
    <Fact>
    Public Sub CopyFilesReplacesTheCopiesTheSecondTime()
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "setup" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(dir)
        Dim cwd As String = Environment.CurrentDirectory
        ' The sources are written by relative name, so they land in this directory. The Finally
        ' restores the previous directory for later tests.
        Environment.CurrentDirectory = dir
        Try
            Dim form As New MMSetUpTest.Form1
            Dim copyFiles As MethodInfo = GetType(MMSetUpTest.Form1).GetMethod("btnCopyFiles_Click", BindingFlags.NonPublic Or BindingFlags.Instance)
            ' The registration program is missing here; close the message box the code shows for it.
            Dim closer As New Timer With {.Interval = 200}
            AddHandler closer.Tick, Sub()
                                        ' ToArray copies the list first, because closing a form
                                        ' changes Application.OpenForms during the loop.
                                        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                            If f IsNot form Then f.Close()
                                        Next
                                    End Sub
            closer.Start()
            For Each content As String In {"first", "second"}
                IO.File.WriteAllText("osql.exe", content)
                IO.File.WriteAllText("SQLSCRIPT.txt", content)
                copyFiles.Invoke(form, {Nothing, EventArgs.Empty})
                Assert.Equal(content, IO.File.ReadAllText("C:\MMInstallTemp\osql.exe"))
                Assert.Equal(content, IO.File.ReadAllText("C:\MMInstallTemp\SQLSCRIPT.txt"))
            Next
            closer.Stop()
        Finally
            Environment.CurrentDirectory = cwd
        End Try
    End Sub

    <Fact>
    Public Sub InstallBatchHasFinishedWhenItReturns()
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "setup" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(dir)
        IO.File.WriteAllText(IO.Path.Combine(dir, "MMServiceRegister.bat"), "#!/bin/sh" & vbLf & "sleep 1; touch " & IO.Path.Combine(dir, "registered") & vbLf)
        ' Sets the execute bit and waits for chmod, so the script can run by the time the method
        ' is invoked.
        Process.Start("chmod", "+x " & IO.Path.Combine(dir, "MMServiceRegister.bat")).WaitForExit()
        Dim setup As Type = GetType(MMSetUpTest.Execute_MMService)
        Dim sysDir As FieldInfo = setup.GetField("MM_SYS_DIR", BindingFlags.NonPublic Or BindingFlags.Static)
        Dim old As Object = sysDir.GetValue(Nothing)
        sysDir.SetValue(Nothing, dir)
        Try
            setup.GetMethod("RunMMServiceInstallBatch", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, Nothing)
            Assert.True(IO.File.Exists(IO.Path.Combine(dir, "registered")))
        Finally
            ' Puts the original directory back so other code reading the field sees it again.
            sysDir.SetValue(Nothing, old)
        End Try
    End Sub
End Class
