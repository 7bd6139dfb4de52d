<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LambdaEdit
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
        Me.FixedLambdaBTN1 = New System.Windows.Forms.CheckBox()
        Me.FixedLambdaBTN2 = New System.Windows.Forms.CheckBox()
        Me.FixedLambdaBTN3 = New System.Windows.Forms.CheckBox()
        Me.FixedLambdaBTN4 = New System.Windows.Forms.CheckBox()
        Me.UserLambdaBTN1 = New System.Windows.Forms.CheckBox()
        Me.UserLambdaBTN2 = New System.Windows.Forms.CheckBox()
        Me.UserLambdaBTN3 = New System.Windows.Forms.CheckBox()
        Me.UserLambdaBTN4 = New System.Windows.Forms.CheckBox()
        Me.UserLambdaBTN5 = New System.Windows.Forms.CheckBox()
        Me.UserLambdaBTN6 = New System.Windows.Forms.CheckBox()
        Me.EditUserLambdaBTN1 = New System.Windows.Forms.Button()
        Me.EditUserLambdaBTN2 = New System.Windows.Forms.Button()
        Me.EditUserLambdaBTN3 = New System.Windows.Forms.Button()
        Me.EditUserLambdaBTN4 = New System.Windows.Forms.Button()
        Me.EditUserLambdaBTN5 = New System.Windows.Forms.Button()
        Me.EditUserLambdaBTN6 = New System.Windows.Forms.Button()
        Me.EditLambdaLBL = New System.Windows.Forms.Label()
        Me.UserLambdaTXT = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'FixedLambdaBTN1
        '
        Me.FixedLambdaBTN1.Appearance = System.Windows.Forms.Appearance.Button
        Me.FixedLambdaBTN1.Enabled = False
        Me.FixedLambdaBTN1.Location = New System.Drawing.Point(12, 16)
        Me.FixedLambdaBTN1.Name = "FixedLambdaBTN1"
        Me.FixedLambdaBTN1.Size = New System.Drawing.Size(82, 33)
        Me.FixedLambdaBTN1.TabIndex = 0
        Me.FixedLambdaBTN1.Text = "-----"
        Me.FixedLambdaBTN1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.FixedLambdaBTN1.UseVisualStyleBackColor = True
        '
        'FixedLambdaBTN2
        '
        Me.FixedLambdaBTN2.Appearance = System.Windows.Forms.Appearance.Button
        Me.FixedLambdaBTN2.Enabled = False
        Me.FixedLambdaBTN2.Location = New System.Drawing.Point(12, 55)
        Me.FixedLambdaBTN2.Name = "FixedLambdaBTN2"
        Me.FixedLambdaBTN2.Size = New System.Drawing.Size(82, 33)
        Me.FixedLambdaBTN2.TabIndex = 1
        Me.FixedLambdaBTN2.Text = "-----"
        Me.FixedLambdaBTN2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.FixedLambdaBTN2.UseVisualStyleBackColor = True
        '
        'FixedLambdaBTN3
        '
        Me.FixedLambdaBTN3.Appearance = System.Windows.Forms.Appearance.Button
        Me.FixedLambdaBTN3.Enabled = False
        Me.FixedLambdaBTN3.Location = New System.Drawing.Point(12, 94)
        Me.FixedLambdaBTN3.Name = "FixedLambdaBTN3"
        Me.FixedLambdaBTN3.Size = New System.Drawing.Size(82, 33)
        Me.FixedLambdaBTN3.TabIndex = 2
        Me.FixedLambdaBTN3.Text = "-----"
        Me.FixedLambdaBTN3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.FixedLambdaBTN3.UseVisualStyleBackColor = True
        '
        'FixedLambdaBTN4
        '
        Me.FixedLambdaBTN4.Appearance = System.Windows.Forms.Appearance.Button
        Me.FixedLambdaBTN4.Enabled = False
        Me.FixedLambdaBTN4.Location = New System.Drawing.Point(12, 133)
        Me.FixedLambdaBTN4.Name = "FixedLambdaBTN4"
        Me.FixedLambdaBTN4.Size = New System.Drawing.Size(82, 33)
        Me.FixedLambdaBTN4.TabIndex = 3
        Me.FixedLambdaBTN4.Text = "-----"
        Me.FixedLambdaBTN4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.FixedLambdaBTN4.UseVisualStyleBackColor = True
        '
        'UserLambdaBTN1
        '
        Me.UserLambdaBTN1.Appearance = System.Windows.Forms.Appearance.Button
        Me.UserLambdaBTN1.Enabled = False
        Me.UserLambdaBTN1.Location = New System.Drawing.Point(110, 16)
        Me.UserLambdaBTN1.Name = "UserLambdaBTN1"
        Me.UserLambdaBTN1.Size = New System.Drawing.Size(82, 33)
        Me.UserLambdaBTN1.TabIndex = 4
        Me.UserLambdaBTN1.Text = "-----"
        Me.UserLambdaBTN1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.UserLambdaBTN1.UseVisualStyleBackColor = True
        '
        'EditUserLambdaBTN1
        '
        Me.EditUserLambdaBTN1.Enabled = False
        Me.EditUserLambdaBTN1.Location = New System.Drawing.Point(198, 16)
        Me.EditUserLambdaBTN1.Name = "EditUserLambdaBTN1"
        Me.EditUserLambdaBTN1.Size = New System.Drawing.Size(50, 33)
        Me.EditUserLambdaBTN1.TabIndex = 5
        Me.EditUserLambdaBTN1.Text = "Edit"
        Me.EditUserLambdaBTN1.UseVisualStyleBackColor = True
        '
        'UserLambdaBTN2
        '
        Me.UserLambdaBTN2.Appearance = System.Windows.Forms.Appearance.Button
        Me.UserLambdaBTN2.Enabled = False
        Me.UserLambdaBTN2.Location = New System.Drawing.Point(110, 55)
        Me.UserLambdaBTN2.Name = "UserLambdaBTN2"
        Me.UserLambdaBTN2.Size = New System.Drawing.Size(82, 33)
        Me.UserLambdaBTN2.TabIndex = 6
        Me.UserLambdaBTN2.Text = "-----"
        Me.UserLambdaBTN2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.UserLambdaBTN2.UseVisualStyleBackColor = True
        '
        'EditUserLambdaBTN2
        '
        Me.EditUserLambdaBTN2.Enabled = False
        Me.EditUserLambdaBTN2.Location = New System.Drawing.Point(198, 55)
        Me.EditUserLambdaBTN2.Name = "EditUserLambdaBTN2"
        Me.EditUserLambdaBTN2.Size = New System.Drawing.Size(50, 33)
        Me.EditUserLambdaBTN2.TabIndex = 7
        Me.EditUserLambdaBTN2.Text = "Edit"
        Me.EditUserLambdaBTN2.UseVisualStyleBackColor = True
        '
        'UserLambdaBTN3
        '
        Me.UserLambdaBTN3.Appearance = System.Windows.Forms.Appearance.Button
        Me.UserLambdaBTN3.Enabled = False
        Me.UserLambdaBTN3.Location = New System.Drawing.Point(110, 94)
        Me.UserLambdaBTN3.Name = "UserLambdaBTN3"
        Me.UserLambdaBTN3.Size = New System.Drawing.Size(82, 33)
        Me.UserLambdaBTN3.TabIndex = 8
        Me.UserLambdaBTN3.Text = "-----"
        Me.UserLambdaBTN3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.UserLambdaBTN3.UseVisualStyleBackColor = True
        '
        'EditUserLambdaBTN3
        '
        Me.EditUserLambdaBTN3.Enabled = False
        Me.EditUserLambdaBTN3.Location = New System.Drawing.Point(198, 94)
        Me.EditUserLambdaBTN3.Name = "EditUserLambdaBTN3"
        Me.EditUserLambdaBTN3.Size = New System.Drawing.Size(50, 33)
        Me.EditUserLambdaBTN3.TabIndex = 9
        Me.EditUserLambdaBTN3.Text = "Edit"
        Me.EditUserLambdaBTN3.UseVisualStyleBackColor = True
        '
        'UserLambdaBTN4
        '
        Me.UserLambdaBTN4.Appearance = System.Windows.Forms.Appearance.Button
        Me.UserLambdaBTN4.Enabled = False
        Me.UserLambdaBTN4.Location = New System.Drawing.Point(110, 133)
        Me.UserLambdaBTN4.Name = "UserLambdaBTN4"
        Me.UserLambdaBTN4.Size = New System.Drawing.Size(82, 33)
        Me.UserLambdaBTN4.TabIndex = 10
        Me.UserLambdaBTN4.Text = "-----"
        Me.UserLambdaBTN4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.UserLambdaBTN4.UseVisualStyleBackColor = True
        '
        'EditUserLambdaBTN4
        '
        Me.EditUserLambdaBTN4.Enabled = False
        Me.EditUserLambdaBTN4.Location = New System.Drawing.Point(198, 133)
        Me.EditUserLambdaBTN4.Name = "EditUserLambdaBTN4"
        Me.EditUserLambdaBTN4.Size = New System.Drawing.Size(50, 33)
        Me.EditUserLambdaBTN4.TabIndex = 11
        Me.EditUserLambdaBTN4.Text = "Edit"
        Me.EditUserLambdaBTN4.UseVisualStyleBackColor = True
        '
        'UserLambdaBTN5
        '
        Me.UserLambdaBTN5.Appearance = System.Windows.Forms.Appearance.Button
        Me.UserLambdaBTN5.Enabled = False
        Me.UserLambdaBTN5.Location = New System.Drawing.Point(110, 172)
        Me.UserLambdaBTN5.Name = "UserLambdaBTN5"
        Me.UserLambdaBTN5.Size = New System.Drawing.Size(82, 33)
        Me.UserLambdaBTN5.TabIndex = 12
        Me.UserLambdaBTN5.Text = "-----"
        Me.UserLambdaBTN5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.UserLambdaBTN5.UseVisualStyleBackColor = True
        '
        'EditUserLambdaBTN5
        '
        Me.EditUserLambdaBTN5.Enabled = False
        Me.EditUserLambdaBTN5.Location = New System.Drawing.Point(198, 172)
        Me.EditUserLambdaBTN5.Name = "EditUserLambdaBTN5"
        Me.EditUserLambdaBTN5.Size = New System.Drawing.Size(50, 33)
        Me.EditUserLambdaBTN5.TabIndex = 13
        Me.EditUserLambdaBTN5.Text = "Edit"
        Me.EditUserLambdaBTN5.UseVisualStyleBackColor = True
        '
        'UserLambdaBTN6
        '
        Me.UserLambdaBTN6.Appearance = System.Windows.Forms.Appearance.Button
        Me.UserLambdaBTN6.Enabled = False
        Me.UserLambdaBTN6.Location = New System.Drawing.Point(110, 211)
        Me.UserLambdaBTN6.Name = "UserLambdaBTN6"
        Me.UserLambdaBTN6.Size = New System.Drawing.Size(82, 33)
        Me.UserLambdaBTN6.TabIndex = 14
        Me.UserLambdaBTN6.Text = "-----"
        Me.UserLambdaBTN6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.UserLambdaBTN6.UseVisualStyleBackColor = True
        '
        'EditUserLambdaBTN6
        '
        Me.EditUserLambdaBTN6.Enabled = False
        Me.EditUserLambdaBTN6.Location = New System.Drawing.Point(198, 211)
        Me.EditUserLambdaBTN6.Name = "EditUserLambdaBTN6"
        Me.EditUserLambdaBTN6.Size = New System.Drawing.Size(50, 33)
        Me.EditUserLambdaBTN6.TabIndex = 15
        Me.EditUserLambdaBTN6.Text = "Edit"
        Me.EditUserLambdaBTN6.UseVisualStyleBackColor = True
        '
        'EditLambdaLBL
        '
        Me.EditLambdaLBL.AutoSize = True
        Me.EditLambdaLBL.Location = New System.Drawing.Point(12, 255)
        Me.EditLambdaLBL.Name = "EditLambdaLBL"
        Me.EditLambdaLBL.Size = New System.Drawing.Size(150, 13)
        Me.EditLambdaLBL.TabIndex = 16
        Me.EditLambdaLBL.Text = "Edit Lambda"
        Me.EditLambdaLBL.Visible = False
        '
        'UserLambdaTXT
        '
        Me.UserLambdaTXT.Location = New System.Drawing.Point(12, 275)
        Me.UserLambdaTXT.Name = "UserLambdaTXT"
        Me.UserLambdaTXT.Size = New System.Drawing.Size(82, 20)
        Me.UserLambdaTXT.TabIndex = 17
        '
        'LambdaEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(260, 307)
        Me.Controls.Add(Me.FixedLambdaBTN1)
        Me.Controls.Add(Me.FixedLambdaBTN2)
        Me.Controls.Add(Me.FixedLambdaBTN3)
        Me.Controls.Add(Me.FixedLambdaBTN4)
        Me.Controls.Add(Me.UserLambdaBTN1)
        Me.Controls.Add(Me.UserLambdaBTN2)
        Me.Controls.Add(Me.UserLambdaBTN3)
        Me.Controls.Add(Me.UserLambdaBTN4)
        Me.Controls.Add(Me.UserLambdaBTN5)
        Me.Controls.Add(Me.UserLambdaBTN6)
        Me.Controls.Add(Me.EditUserLambdaBTN1)
        Me.Controls.Add(Me.EditUserLambdaBTN2)
        Me.Controls.Add(Me.EditUserLambdaBTN3)
        Me.Controls.Add(Me.EditUserLambdaBTN4)
        Me.Controls.Add(Me.EditUserLambdaBTN5)
        Me.Controls.Add(Me.EditUserLambdaBTN6)
        Me.Controls.Add(Me.EditLambdaLBL)
        Me.Controls.Add(Me.UserLambdaTXT)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LambdaEdit"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Wavelength Selection"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FixedLambdaBTN1 As System.Windows.Forms.CheckBox
    Friend WithEvents FixedLambdaBTN2 As System.Windows.Forms.CheckBox
    Friend WithEvents FixedLambdaBTN3 As System.Windows.Forms.CheckBox
    Friend WithEvents FixedLambdaBTN4 As System.Windows.Forms.CheckBox
    Friend WithEvents UserLambdaBTN1 As System.Windows.Forms.CheckBox
    Friend WithEvents UserLambdaBTN2 As System.Windows.Forms.CheckBox
    Friend WithEvents UserLambdaBTN3 As System.Windows.Forms.CheckBox
    Friend WithEvents UserLambdaBTN4 As System.Windows.Forms.CheckBox
    Friend WithEvents UserLambdaBTN5 As System.Windows.Forms.CheckBox
    Friend WithEvents UserLambdaBTN6 As System.Windows.Forms.CheckBox
    Friend WithEvents EditUserLambdaBTN1 As System.Windows.Forms.Button
    Friend WithEvents EditUserLambdaBTN2 As System.Windows.Forms.Button
    Friend WithEvents EditUserLambdaBTN3 As System.Windows.Forms.Button
    Friend WithEvents EditUserLambdaBTN4 As System.Windows.Forms.Button
    Friend WithEvents EditUserLambdaBTN5 As System.Windows.Forms.Button
    Friend WithEvents EditUserLambdaBTN6 As System.Windows.Forms.Button
    Friend WithEvents EditLambdaLBL As System.Windows.Forms.Label
    Friend WithEvents UserLambdaTXT As System.Windows.Forms.TextBox
End Class
