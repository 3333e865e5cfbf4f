<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnServiceRegisterApp = New System.Windows.Forms.Button()
        Me.btnCopyFiles = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btnServiceRegisterApp
        '
        Me.btnServiceRegisterApp.Location = New System.Drawing.Point(31, 13)
        Me.btnServiceRegisterApp.Name = "btnServiceRegisterApp"
        Me.btnServiceRegisterApp.Size = New System.Drawing.Size(217, 23)
        Me.btnServiceRegisterApp.TabIndex = 0
        Me.btnServiceRegisterApp.Text = "Test Sevice Register App"
        Me.btnServiceRegisterApp.UseVisualStyleBackColor = True
        '
        'btnCopyFiles
        '
        Me.btnCopyFiles.Location = New System.Drawing.Point(31, 87)
        Me.btnCopyFiles.Name = "btnCopyFiles"
        Me.btnCopyFiles.Size = New System.Drawing.Size(224, 23)
        Me.btnCopyFiles.TabIndex = 1
        Me.btnCopyFiles.Text = "Copy Files"
        Me.btnCopyFiles.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 273)
        Me.Controls.Add(Me.btnCopyFiles)
        Me.Controls.Add(Me.btnServiceRegisterApp)
        Me.Name = "Form1"
        Me.Text = "Form1"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnServiceRegisterApp As System.Windows.Forms.Button
    Friend WithEvents btnCopyFiles As System.Windows.Forms.Button

End Class
