<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class INFOForm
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
        Me.DontCheckUpdateCHBX = New System.Windows.Forms.CheckBox()
        Me.CheckNowUpdatesBTN = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Calibri", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(300, 60)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "ORION"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DontCheckUpdateCHBX
        '
        Me.DontCheckUpdateCHBX.AutoSize = True
        Me.DontCheckUpdateCHBX.Checked = My.MySettings.Default.SWUpdatesCheck
        Me.DontCheckUpdateCHBX.DataBindings.Add(New System.Windows.Forms.Binding("Checked", My.MySettings.Default, "SWUpdatesCheck", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.DontCheckUpdateCHBX.Location = New System.Drawing.Point(15, 90)
        Me.DontCheckUpdateCHBX.Name = "DontCheckUpdateCHBX"
        Me.DontCheckUpdateCHBX.Size = New System.Drawing.Size(200, 17)
        Me.DontCheckUpdateCHBX.TabIndex = 1
        Me.DontCheckUpdateCHBX.Text = "Don't check for updates at start-up"
        Me.DontCheckUpdateCHBX.UseVisualStyleBackColor = True
        '
        'CheckNowUpdatesBTN
        '
        Me.CheckNowUpdatesBTN.Location = New System.Drawing.Point(15, 120)
        Me.CheckNowUpdatesBTN.Name = "CheckNowUpdatesBTN"
        Me.CheckNowUpdatesBTN.Size = New System.Drawing.Size(150, 26)
        Me.CheckNowUpdatesBTN.TabIndex = 2
        Me.CheckNowUpdatesBTN.Text = "Check now for updates"
        Me.CheckNowUpdatesBTN.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(15, 127)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(130, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Checking for updates..."
        Me.Label2.Visible = False
        '
        'INFOForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(324, 161)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.DontCheckUpdateCHBX)
        Me.Controls.Add(Me.CheckNowUpdatesBTN)
        Me.Controls.Add(Me.Label2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "INFOForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "About ORION"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DontCheckUpdateCHBX As System.Windows.Forms.CheckBox
    Friend WithEvents CheckNowUpdatesBTN As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
