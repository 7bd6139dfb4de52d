<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DisplayNumber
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
        Me.NumericValueLBL = New System.Windows.Forms.Label()
        Me.MeasureLBL = New System.Windows.Forms.Label()
        Me.EnergyLed1 = New System.Windows.Forms.PictureBox()
        Me.OffsetPNL = New System.Windows.Forms.FlowLayoutPanel()
        Me.OffSetMeasuLBL = New System.Windows.Forms.Label()
        Me.OffSetValLBL = New System.Windows.Forms.Label()
        Me.OffsetLBL = New System.Windows.Forms.Label()
        Me.SlidePNL = New System.Windows.Forms.Panel()
        Me.SlideBox = New System.Windows.Forms.PictureBox()
        Me.ProcessMinLine = New System.Windows.Forms.Panel()
        Me.ProcessMaxLine = New System.Windows.Forms.Panel()
        Me.SlideMinLBL = New System.Windows.Forms.Label()
        Me.SlideMaxLBL = New System.Windows.Forms.Label()
        CType(Me.EnergyLed1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.OffsetPNL.SuspendLayout()
        Me.SlidePNL.SuspendLayout()
        CType(Me.SlideBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'NumericValueLBL
        '
        Me.NumericValueLBL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NumericValueLBL.Font = New System.Drawing.Font("Calibri", 72.0!, System.Drawing.FontStyle.Bold)
        Me.NumericValueLBL.Name = "NumericValueLBL"
        Me.NumericValueLBL.Text = "0.000"
        Me.NumericValueLBL.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'MeasureLBL
        '
        Me.MeasureLBL.Dock = System.Windows.Forms.DockStyle.Right
        Me.MeasureLBL.Font = New System.Drawing.Font("Calibri", 48.0!)
        Me.MeasureLBL.Name = "MeasureLBL"
        Me.MeasureLBL.Size = New System.Drawing.Size(220, 100)
        Me.MeasureLBL.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'EnergyLed1
        '
        Me.EnergyLed1.BackColor = System.Drawing.Color.Gray
        Me.EnergyLed1.Dock = System.Windows.Forms.DockStyle.Left
        Me.EnergyLed1.Name = "EnergyLed1"
        Me.EnergyLed1.Size = New System.Drawing.Size(40, 100)
        Me.EnergyLed1.Visible = False
        '
        'OffsetPNL
        '
        Me.OffsetPNL.Controls.Add(Me.OffSetMeasuLBL)
        Me.OffsetPNL.Controls.Add(Me.OffSetValLBL)
        Me.OffsetPNL.Controls.Add(Me.OffsetLBL)
        Me.OffsetPNL.Dock = System.Windows.Forms.DockStyle.Top
        Me.OffsetPNL.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.OffsetPNL.Font = New System.Drawing.Font("Calibri", 14.0!)
        Me.OffsetPNL.Name = "OffsetPNL"
        Me.OffsetPNL.Size = New System.Drawing.Size(800, 30)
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
        'SlidePNL
        '
        Me.SlidePNL.Controls.Add(Me.SlideBox)
        Me.SlidePNL.Controls.Add(Me.SlideMinLBL)
        Me.SlidePNL.Controls.Add(Me.SlideMaxLBL)
        Me.SlidePNL.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.SlidePNL.Font = New System.Drawing.Font("Calibri", 14.0!)
        Me.SlidePNL.Name = "SlidePNL"
        Me.SlidePNL.Padding = New System.Windows.Forms.Padding(0, 10, 0, 10)
        Me.SlidePNL.Size = New System.Drawing.Size(800, 60)
        '
        'SlideBox
        '
        Me.SlideBox.BackColor = System.Drawing.Color.White
        Me.SlideBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SlideBox.Controls.Add(Me.ProcessMinLine)
        Me.SlideBox.Controls.Add(Me.ProcessMaxLine)
        Me.SlideBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SlideBox.Name = "SlideBox"
        '
        'ProcessMinLine
        '
        Me.ProcessMinLine.BackColor = System.Drawing.Color.Red
        Me.ProcessMinLine.Name = "ProcessMinLine"
        Me.ProcessMinLine.Size = New System.Drawing.Size(3, 40)
        Me.ProcessMinLine.Visible = False
        '
        'ProcessMaxLine
        '
        Me.ProcessMaxLine.BackColor = System.Drawing.Color.Red
        Me.ProcessMaxLine.Name = "ProcessMaxLine"
        Me.ProcessMaxLine.Size = New System.Drawing.Size(3, 40)
        Me.ProcessMaxLine.Visible = False
        '
        'SlideMinLBL
        '
        Me.SlideMinLBL.Dock = System.Windows.Forms.DockStyle.Left
        Me.SlideMinLBL.Name = "SlideMinLBL"
        Me.SlideMinLBL.Size = New System.Drawing.Size(80, 40)
        Me.SlideMinLBL.Text = "0"
        Me.SlideMinLBL.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SlideMaxLBL
        '
        Me.SlideMaxLBL.Dock = System.Windows.Forms.DockStyle.Right
        Me.SlideMaxLBL.Name = "SlideMaxLBL"
        Me.SlideMaxLBL.Size = New System.Drawing.Size(80, 40)
        Me.SlideMaxLBL.Text = "100"
        Me.SlideMaxLBL.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DisplayNumber
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.NumericValueLBL)
        Me.Controls.Add(Me.MeasureLBL)
        Me.Controls.Add(Me.EnergyLed1)
        Me.Controls.Add(Me.OffsetPNL)
        Me.Controls.Add(Me.SlidePNL)
        Me.Name = "DisplayNumber"
        Me.Size = New System.Drawing.Size(800, 300)
        CType(Me.EnergyLed1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.OffsetPNL.ResumeLayout(False)
        Me.OffsetPNL.PerformLayout()
        Me.SlidePNL.ResumeLayout(False)
        CType(Me.SlideBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents NumericValueLBL As System.Windows.Forms.Label
    Friend WithEvents MeasureLBL As System.Windows.Forms.Label
    Friend WithEvents EnergyLed1 As System.Windows.Forms.PictureBox
    Friend WithEvents OffsetPNL As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents OffSetMeasuLBL As System.Windows.Forms.Label
    Friend WithEvents OffSetValLBL As System.Windows.Forms.Label
    Friend WithEvents OffsetLBL As System.Windows.Forms.Label
    Friend WithEvents SlidePNL As System.Windows.Forms.Panel
    Friend WithEvents SlideBox As System.Windows.Forms.PictureBox
    Friend WithEvents ProcessMinLine As System.Windows.Forms.Panel
    Friend WithEvents ProcessMaxLine As System.Windows.Forms.Panel
    Friend WithEvents SlideMinLBL As System.Windows.Forms.Label
    Friend WithEvents SlideMaxLBL As System.Windows.Forms.Label
End Class
