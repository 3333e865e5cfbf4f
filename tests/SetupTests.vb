Public Class SetupTests
    <Fact>
    Public Sub CopyFilesReplacesTheCopiesTheSecondTime()
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "setup" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(dir)
        Dim cwd As String = Environment.CurrentDirectory
        Environment.CurrentDirectory = dir
        Try
            Dim form As New MMSetUpTest.Form1
            Dim copyFiles As MethodInfo = GetType(MMSetUpTest.Form1).GetMethod("btnCopyFiles_Click", BindingFlags.NonPublic Or BindingFlags.Instance)
            ' The registration program is missing here; close the message box the code shows for it.
            Dim closer As New Timer With {.Interval = 200}
            AddHandler closer.Tick, Sub()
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
End Class
