<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LambdaEditSTRUCT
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LambdaEditSTRUCT))
        Me.L2_BTN = New System.Windows.Forms.CheckBox()
        Me.L3_BTN = New System.Windows.Forms.CheckBox()
        Me.L4_BTN = New System.Windows.Forms.CheckBox()
        Me.L5_BTN = New System.Windows.Forms.CheckBox()
        Me.L1_BTN = New System.Windows.Forms.CheckBox()
        Me.L6_BTN = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'L2_BTN
        '
        Me.L2_BTN.Appearance = System.Windows.Forms.Appearance.Button
        Me.L2_BTN.Enabled = False
        Me.L2_BTN.Location = New System.Drawing.Point(54, 55)
        Me.L2_BTN.Name = "L2_BTN"
        Me.L2_BTN.Size = New System.Drawing.Size(82, 33)
        Me.L2_BTN.TabIndex = 81
        Me.L2_BTN.Text = "---"
        Me.L2_BTN.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.L2_BTN.UseVisualStyleBackColor = True
        '
        'L3_BTN
        '
        Me.L3_BTN.Appearance = System.Windows.Forms.Appearance.Button
        Me.L3_BTN.Enabled = False
        Me.L3_BTN.Location = New System.Drawing.Point(54, 94)
        Me.L3_BTN.Name = "L3_BTN"
        Me.L3_BTN.Size = New System.Drawing.Size(82, 33)
        Me.L3_BTN.TabIndex = 80
        Me.L3_BTN.Text = "---"
        Me.L3_BTN.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.L3_BTN.UseVisualStyleBackColor = True
        '
        'L4_BTN
        '
        Me.L4_BTN.Appearance = System.Windows.Forms.Appearance.Button
        Me.L4_BTN.Enabled = False
        Me.L4_BTN.Location = New System.Drawing.Point(54, 133)
        Me.L4_BTN.Name = "L4_BTN"
        Me.L4_BTN.Size = New System.Drawing.Size(82, 33)
        Me.L4_BTN.TabIndex = 79
        Me.L4_BTN.Text = "---"
        Me.L4_BTN.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.L4_BTN.UseVisualStyleBackColor = True
        '
        'L5_BTN
        '
        Me.L5_BTN.Appearance = System.Windows.Forms.Appearance.Button
        Me.L5_BTN.Enabled = False
        Me.L5_BTN.Location = New System.Drawing.Point(54, 172)
        Me.L5_BTN.Name = "L5_BTN"
        Me.L5_BTN.Size = New System.Drawing.Size(82, 33)
        Me.L5_BTN.TabIndex = 78
        Me.L5_BTN.Text = "---"
        Me.L5_BTN.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.L5_BTN.UseVisualStyleBackColor = True
        '
        'L1_BTN
        '
        Me.L1_BTN.Appearance = System.Windows.Forms.Appearance.Button
        Me.L1_BTN.Enabled = False
        Me.L1_BTN.Location = New System.Drawing.Point(54, 16)
        Me.L1_BTN.Name = "L1_BTN"
        Me.L1_BTN.Size = New System.Drawing.Size(82, 33)
        Me.L1_BTN.TabIndex = 77
        Me.L1_BTN.Text = "---"
        Me.L1_BTN.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.L1_BTN.UseVisualStyleBackColor = True
        '
        'L6_BTN
        '
        Me.L6_BTN.Appearance = System.Windows.Forms.Appearance.Button
        Me.L6_BTN.Enabled = False
        Me.L6_BTN.Location = New System.Drawing.Point(54, 211)
        Me.L6_BTN.Name = "L6_BTN"
        Me.L6_BTN.Size = New System.Drawing.Size(82, 33)
        Me.L6_BTN.TabIndex = 82
        Me.L6_BTN.Text = "---"
        Me.L6_BTN.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.L6_BTN.UseVisualStyleBackColor = True
        '
        'LambdaEditSTRUCT
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(190, 262)
        Me.Controls.Add(Me.L2_BTN)
        Me.Controls.Add(Me.L3_BTN)
        Me.Controls.Add(Me.L4_BTN)
        Me.Controls.Add(Me.L5_BTN)
        Me.Controls.Add(Me.L1_BTN)
        Me.Controls.Add(Me.L6_BTN)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LambdaEditSTRUCT"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Wavelength Selection"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents L2_BTN As System.Windows.Forms.CheckBox
    Friend WithEvents L3_BTN As System.Windows.Forms.CheckBox
    Friend WithEvents L4_BTN As System.Windows.Forms.CheckBox
    Friend WithEvents L5_BTN As System.Windows.Forms.CheckBox
    Friend WithEvents L1_BTN As System.Windows.Forms.CheckBox
    Friend WithEvents L6_BTN As System.Windows.Forms.CheckBox
End Class
