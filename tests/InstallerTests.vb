''' <summary>
''' Tests the database setup dialog and the installer through their UI. The first test fills the
''' dialog's text boxes from the test connection string, calls its private btnOK_Click by reflection
''' and reads the shared Execp flag. The second clears Execp and UserName, then runs Install while a
''' timer answers any windows it opens, and expects an InstallException.
''' </summary>
Public Class InstallerTests
    <Fact>
    Public Sub OkSetsExecpWhenTheConnectionWithTheEnteredDetailsFails()
        Dim csb As New MySqlConnectionStringBuilder(Db.Connection)
        ' Each pair holds the password to enter and the Execp value expected: the real password
        ' gives False, "wrong" gives True.
        For Each entered As String() In {New String() {csb.Password, "False"}, New String() {"wrong", "True"}}
            Dim dialog As New SQLDBGenerate.MSSQLDBCreate
            ' The indexes 0 to 3 are taken in control-collection order as server with port,
            ' database, user and password.
            Dim boxes() As TextBox = dialog.Controls.OfType(Of TextBox)().ToArray()
            boxes(0).Text = csb.Server & ";Port=" & csb.Port
            boxes(1).Text = csb.Database
            boxes(2).Text = csb.UserID
            boxes(3).Text = entered(0)
            GetType(SQLDBGenerate.MSSQLDBCreate).GetMethod("btnOK_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(dialog, {Nothing, EventArgs.Empty})
            Assert.Equal(CBool(entered(1)), SQLDBGenerate.MSSQLDBCreate.Execp)
        Next
    End Sub

    <Fact>
    Public Sub InstallRollsBackWhenAStepFails()
        Dim installer As New SQLDBGenerate.SQLDBInstaller
        SQLDBGenerate.MSSQLDBCreate.Execp = False
        SQLDBGenerate.MSSQLDBCreate.UserName = Nothing
        ' No user name: the first registry write fails. OK on the dialog; close the message box.
        Dim closer As New Timer With {.Interval = 200}
        AddHandler closer.Tick, Sub()
                                    For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                        If TypeOf f Is SQLDBGenerate.MSSQLDBCreate Then f.DialogResult = DialogResult.OK Else f.Close()
                                    Next
                                End Sub
        closer.Start()
        Assert.Throws(Of Configuration.Install.InstallException)(Sub() installer.Install(New Hashtable))
        closer.Stop()
    End Sub
End Class
