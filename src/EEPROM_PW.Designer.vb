<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EEPROM_PW
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PasswordTXT = New System.Windows.Forms.TextBox()
        Me.OK_BTN = New System.Windows.Forms.Button()
        Me.Cancel_BTN = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(20, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Password:"
        '
        'PasswordTXT
        '
        Me.PasswordTXT.Location = New System.Drawing.Point(23, 40)
        Me.PasswordTXT.Name = "PasswordTXT"
        Me.PasswordTXT.Size = New System.Drawing.Size(200, 20)
        Me.PasswordTXT.TabIndex = 1
        Me.PasswordTXT.UseSystemPasswordChar = True
        '
        'OK_BTN
        '
        Me.OK_BTN.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OK_BTN.Location = New System.Drawing.Point(67, 75)
        Me.OK_BTN.Name = "OK_BTN"
        Me.OK_BTN.Size = New System.Drawing.Size(75, 23)
        Me.OK_BTN.TabIndex = 2
        Me.OK_BTN.Text = "OK"
        Me.OK_BTN.UseVisualStyleBackColor = True
        '
        'Cancel_BTN
        '
        Me.Cancel_BTN.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_BTN.Location = New System.Drawing.Point(148, 75)
        Me.Cancel_BTN.Name = "Cancel_BTN"
        Me.Cancel_BTN.Size = New System.Drawing.Size(75, 23)
        Me.Cancel_BTN.TabIndex = 3
        Me.Cancel_BTN.Text = "Cancel"
        Me.Cancel_BTN.UseVisualStyleBackColor = True
        '
        'EEPROM_PW
        '
        Me.AcceptButton = Me.OK_BTN
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_BTN
        Me.ClientSize = New System.Drawing.Size(246, 113)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PasswordTXT)
        Me.Controls.Add(Me.OK_BTN)
        Me.Controls.Add(Me.Cancel_BTN)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EEPROM_PW"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "EEPROM Password"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PasswordTXT As System.Windows.Forms.TextBox
    Friend WithEvents OK_BTN As System.Windows.Forms.Button
    Friend WithEvents Cancel_BTN As System.Windows.Forms.Button
End Class
