''' <summary>
''' The installer's dialog: the database and SMTP details, kept in Shared members for the installer.
''' OK tests a connection with the entered details; Execp is True when it fails.
''' MariaDB stands in for the database server, so the test connects with MySqlConnector.
''' </summary>
Public Class MSSQLDBCreate

    Public Shared Server, DataBase, UserName, Password, SMTP, Port As String
    Public Shared Execp As Boolean

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Server = txtServer.Text
        DataBase = txtDataBase.Text
        UserName = txtUserName.Text
        Password = txtPassword.Text
        SMTP = txtSMTP.Text
        Port = txtPort.Text
        Try
            Using con As New MySqlConnection("Data Source=" & Server & ";Initial Catalog=" & DataBase & ";User ID=" & UserName & ";Password=" & Password)
                con.Open()
            End Using
            Execp = False
        Catch ex As Exception
            Execp = True
        End Try
    End Sub
End Class
