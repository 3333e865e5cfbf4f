Public Class InstallerTests
    <Fact>
    Public Sub OkSetsExecpWhenTheConnectionWithTheEnteredDetailsFails()
        Dim csb As New MySqlConnectionStringBuilder(Db.Connection)
        For Each entered As String() In {New String() {csb.Password, "False"}, New String() {"wrong", "True"}}
            Dim dialog As New SQLDBGenerate.MSSQLDBCreate
            Dim boxes() As TextBox = dialog.Controls.OfType(Of TextBox)().ToArray()
            boxes(0).Text = csb.Server & ";Port=" & csb.Port
            boxes(1).Text = csb.Database
            boxes(2).Text = csb.UserID
            boxes(3).Text = entered(0)
            GetType(SQLDBGenerate.MSSQLDBCreate).GetMethod("btnOK_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(dialog, {Nothing, EventArgs.Empty})
            Assert.Equal(CBool(entered(1)), SQLDBGenerate.MSSQLDBCreate.Execp)
        Next
    End Sub
End Class
