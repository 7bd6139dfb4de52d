<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NumberForGraph
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.NumValueLBL = New System.Windows.Forms.Label()
        Me.MeasureLBL = New System.Windows.Forms.Label()
        Me.EnergyLed1 = New System.Windows.Forms.PictureBox()
        Me.OffsetPNL = New System.Windows.Forms.FlowLayoutPanel()
        Me.OffSetMeasuLBL = New System.Windows.Forms.Label()
        Me.OffSetValLBL = New System.Windows.Forms.Label()
        Me.OffsetLBL = New System.Windows.Forms.Label()
        CType(Me.EnergyLed1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.OffsetPNL.SuspendLayout()
        Me.SuspendLayout()
        '
        'NumValueLBL
        '
        Me.NumValueLBL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NumValueLBL.Font = New System.Drawing.Font("Calibri", 26.0!, System.Drawing.FontStyle.Bold)
        Me.NumValueLBL.Name = "NumValueLBL"
        Me.NumValueLBL.Text = "0.000"
        Me.NumValueLBL.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'MeasureLBL
        '
        Me.MeasureLBL.Dock = System.Windows.Forms.DockStyle.Right
        Me.MeasureLBL.Font = New System.Drawing.Font("Calibri", 18.0!)
        Me.MeasureLBL.Name = "MeasureLBL"
        Me.MeasureLBL.Size = New System.Drawing.Size(70, 60)
        Me.MeasureLBL.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'EnergyLed1
        '
        Me.EnergyLed1.BackColor = System.Drawing.Color.Gray
        Me.EnergyLed1.Dock = System.Windows.Forms.DockStyle.Left
        Me.EnergyLed1.Name = "EnergyLed1"
        Me.EnergyLed1.Size = New System.Drawing.Size(16, 60)
        Me.EnergyLed1.Visible = False
        '
        'OffsetPNL
        '
        Me.OffsetPNL.Controls.Add(Me.OffSetMeasuLBL)
        Me.OffsetPNL.Controls.Add(Me.OffSetValLBL)
        Me.OffsetPNL.Controls.Add(Me.OffsetLBL)
        Me.OffsetPNL.Dock = System.Windows.Forms.DockStyle.Top
        Me.OffsetPNL.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.OffsetPNL.Name = "OffsetPNL"
        Me.OffsetPNL.Size = New System.Drawing.Size(250, 18)
        '
        'OffSetMeasuLBL
        '
        Me.OffSetMeasuLBL.AutoSize = True
        Me.OffSetMeasuLBL.Name = "OffSetMeasuLBL"
        Me.OffSetMeasuLBL.Visible = False
        '
        'OffSetValLBL
        '
        Me.OffSetValLBL.AutoSize = True
        Me.OffSetValLBL.Name = "OffSetValLBL"
        Me.OffSetValLBL.Text = "0.000"
        Me.OffSetValLBL.Visible = False
        '
        'OffsetLBL
        '
        Me.OffsetLBL.AutoSize = True
        Me.OffsetLBL.Name = "OffsetLBL"
        Me.OffsetLBL.Text = "Offset:"
        Me.OffsetLBL.Visible = False
        '
        'NumberForGraph
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.NumValueLBL)
        Me.Controls.Add(Me.MeasureLBL)
        Me.Controls.Add(Me.EnergyLed1)
        Me.Controls.Add(Me.OffsetPNL)
        Me.Name = "NumberForGraph"
        Me.Size = New System.Drawing.Size(250, 80)
        CType(Me.EnergyLed1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.OffsetPNL.ResumeLayout(False)
        Me.OffsetPNL.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents NumValueLBL As System.Windows.Forms.Label
    Friend WithEvents MeasureLBL As System.Windows.Forms.Label
    Friend WithEvents EnergyLed1 As System.Windows.Forms.PictureBox
    Friend WithEvents OffsetPNL As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents OffSetMeasuLBL As System.Windows.Forms.Label
    Friend WithEvents OffSetValLBL As System.Windows.Forms.Label
    Friend WithEvents OffsetLBL As System.Windows.Forms.Label
End Class
