<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MSSQLDBCreate
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Dim labels() As String = {"Server", "Database", "User name", "Password", "SMTP host", "SMTP port"}
        Me.txtServer = New System.Windows.Forms.TextBox()
        Me.txtDataBase = New System.Windows.Forms.TextBox()
        Me.txtUserName = New System.Windows.Forms.TextBox()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.txtSMTP = New System.Windows.Forms.TextBox()
        Me.txtPort = New System.Windows.Forms.TextBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Dim boxes() As System.Windows.Forms.TextBox = {txtServer, txtDataBase, txtUserName, txtPassword, txtSMTP, txtPort}
        For i As Integer = 0 To boxes.Length - 1
            Me.Controls.Add(New System.Windows.Forms.Label With {.Text = labels(i), .Location = New System.Drawing.Point(12, 15 + i * 30), .Size = New System.Drawing.Size(90, 20)})
            boxes(i).Location = New System.Drawing.Point(110, 12 + i * 30)
            boxes(i).Size = New System.Drawing.Size(200, 20)
            boxes(i).TabIndex = i
            Me.Controls.Add(boxes(i))
        Next
        Me.txtPassword.UseSystemPasswordChar = True
        Me.btnOK.Location = New System.Drawing.Point(154, 195)
        Me.btnOK.Text = "OK"
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnCancel.Location = New System.Drawing.Point(235, 195)
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(325, 230)
        Me.Text = "Database and SMTP details"
        Me.ResumeLayout(False)
    End Sub
    Friend WithEvents txtServer, txtDataBase, txtUserName, txtPassword, txtSMTP, txtPort As System.Windows.Forms.TextBox
    Friend WithEvents btnOK, btnCancel As System.Windows.Forms.Button

End Class
