<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StatisticsCTRL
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
        Me.components = New System.ComponentModel.Container()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.NumSamplesTitleLBL = New System.Windows.Forms.Label()
        Me.NumSamplesLBL = New System.Windows.Forms.Label()
        Me.MaxTitleLBL = New System.Windows.Forms.Label()
        Me.MaxLBL = New System.Windows.Forms.Label()
        Me.MinTitleLBL = New System.Windows.Forms.Label()
        Me.MinLBL = New System.Windows.Forms.Label()
        Me.AverageTitleLBL = New System.Windows.Forms.Label()
        Me.AverageLBL = New System.Windows.Forms.Label()
        Me.StandDevTitleLBL = New System.Windows.Forms.Label()
        Me.StandDevLBL = New System.Windows.Forms.Label()
        Me.PTPTitleLBL = New System.Windows.Forms.Label()
        Me.PTPLBL = New System.Windows.Forms.Label()
        Me.RMSTitleLBL = New System.Windows.Forms.Label()
        Me.RMSLBL = New System.Windows.Forms.Label()
        Me.TimeTitleLBL = New System.Windows.Forms.Label()
        Me.TimeLBL = New System.Windows.Forms.Label()
        Me.TemperatureLBL = New System.Windows.Forms.Label()
        Me.GainLBL = New System.Windows.Forms.Label()
        Me.OverflowLBL = New System.Windows.Forms.Label()
        Me.RefreshTimer = New System.Windows.Forms.Timer(Me.components)
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        ' The windows give it a wide, low slot (about 780 x 80): four title-value pairs a row, in three
        ' rows, each column as wide as its longest text needs.
        Me.TableLayoutPanel1.ColumnCount = 8
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 19.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 11.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.NumSamplesTitleLBL, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.NumSamplesLBL, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.MaxTitleLBL, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.MaxLBL, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.MinTitleLBL, 4, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.MinLBL, 5, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.AverageTitleLBL, 6, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.AverageLBL, 7, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.StandDevTitleLBL, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.StandDevLBL, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.PTPTitleLBL, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.PTPLBL, 3, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.RMSTitleLBL, 4, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.RMSLBL, 5, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TimeTitleLBL, 6, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TimeLBL, 7, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TemperatureLBL, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.GainLBL, 2, 2)
        Me.TableLayoutPanel1.SetColumnSpan(Me.TemperatureLBL, 2)
        Me.TableLayoutPanel1.SetColumnSpan(Me.GainLBL, 2)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.3!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.3!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.3!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(780, 80)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'NumSamplesTitleLBL
        '
        Me.NumSamplesTitleLBL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NumSamplesTitleLBL.Name = "NumSamplesTitleLBL"
        Me.NumSamplesTitleLBL.TabIndex = 1
        Me.NumSamplesTitleLBL.Text = "Num of Samples"
        Me.NumSamplesTitleLBL.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NumSamplesLBL
        '
        Me.NumSamplesLBL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NumSamplesLBL.Name = "NumSamplesLBL"
        Me.NumSamplesLBL.TabIndex = 2
        Me.NumSamplesLBL.Text = "------"
        Me.NumSamplesLBL.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'MaxTitleLBL
        '
        Me.MaxTitleLBL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MaxTitleLBL.Name = "MaxTitleLBL"
        Me.MaxTitleLBL.TabIndex = 3
        Me.MaxTitleLBL.Text = "MAX"
        Me.MaxTitleLBL.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MaxLBL
        '
        Me.MaxLBL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MaxLBL.Name = "MaxLBL"
        Me.MaxLBL.TabIndex = 4
        Me.MaxLBL.Text = "------"
        Me.MaxLBL.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'MinTitleLBL
        '
        Me.MinTitleLBL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MinTitleLBL.Name = "MinTitleLBL"
        Me.MinTitleLBL.TabIndex = 5
        Me.MinTitleLBL.Text = "MIN"
        Me.MinTitleLBL.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MinLBL
        '
        Me.MinLBL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MinLBL.Name = "MinLBL"
        Me.MinLBL.TabIndex = 6
        Me.MinLBL.Text = "------"
        Me.MinLBL.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'AverageTitleLBL
        '
        Me.AverageTitleLBL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AverageTitleLBL.Name = "AverageTitleLBL"
        Me.AverageTitleLBL.TabIndex = 7
        Me.AverageTitleLBL.Text = "Average"
        Me.AverageTitleLBL.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'AverageLBL
        '
        Me.AverageLBL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AverageLBL.Name = "AverageLBL"
        Me.AverageLBL.TabIndex = 8
        Me.AverageLBL.Text = "------"
        Me.AverageLBL.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'StandDevTitleLBL
        '
        Me.StandDevTitleLBL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StandDevTitleLBL.Name = "StandDevTitleLBL"
        Me.StandDevTitleLBL.TabIndex = 9
        Me.StandDevTitleLBL.Text = "σ"
        Me.StandDevTitleLBL.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'StandDevLBL
        '
        Me.StandDevLBL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StandDevLBL.Name = "StandDevLBL"
        Me.StandDevLBL.TabIndex = 10
        Me.StandDevLBL.Text = "------"
        Me.StandDevLBL.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PTPTitleLBL
        '
        Me.PTPTitleLBL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PTPTitleLBL.Name = "PTPTitleLBL"
        Me.PTPTitleLBL.TabIndex = 11
        Me.PTPTitleLBL.Text = "PTP %"
        Me.PTPTitleLBL.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PTPLBL
        '
        Me.PTPLBL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PTPLBL.Name = "PTPLBL"
        Me.PTPLBL.TabIndex = 12
        Me.PTPLBL.Text = "------"
        Me.PTPLBL.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'RMSTitleLBL
        '
        Me.RMSTitleLBL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RMSTitleLBL.Name = "RMSTitleLBL"
        Me.RMSTitleLBL.TabIndex = 13
        Me.RMSTitleLBL.Text = "RMS %"
        Me.RMSTitleLBL.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RMSLBL
        '
        Me.RMSLBL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RMSLBL.Name = "RMSLBL"
        Me.RMSLBL.TabIndex = 14
        Me.RMSLBL.Text = "------"
        Me.RMSLBL.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TimeTitleLBL
        '
        Me.TimeTitleLBL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TimeTitleLBL.Name = "TimeTitleLBL"
        Me.TimeTitleLBL.TabIndex = 15
        Me.TimeTitleLBL.Text = "Time"
        Me.TimeTitleLBL.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TimeLBL
        '
        Me.TimeLBL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TimeLBL.Name = "TimeLBL"
        Me.TimeLBL.TabIndex = 16
        Me.TimeLBL.Text = "------"
        Me.TimeLBL.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TemperatureLBL
        '
        Me.TemperatureLBL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TemperatureLBL.Name = "TemperatureLBL"
        Me.TemperatureLBL.TabIndex = 17
        Me.TemperatureLBL.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GainLBL
        '
        Me.GainLBL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GainLBL.Name = "GainLBL"
        Me.GainLBL.TabIndex = 18
        Me.GainLBL.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'OverflowLBL
        '
        Me.OverflowLBL.BackColor = System.Drawing.SystemColors.Control
        Me.OverflowLBL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OverflowLBL.Font = New System.Drawing.Font("Calibri", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OverflowLBL.ForeColor = System.Drawing.Color.Red
        Me.OverflowLBL.Name = "OverflowLBL"
        Me.OverflowLBL.TabIndex = 19
        Me.OverflowLBL.Text = "OVERFLOW!!"
        Me.OverflowLBL.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.OverflowLBL.Visible = False
        '
        'RefreshTimer
        '
        Me.RefreshTimer.Interval = 200
        '
        'StatisticsCTRL
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.OverflowLBL)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.Name = "StatisticsCTRL"
        Me.Size = New System.Drawing.Size(780, 80)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents NumSamplesTitleLBL As System.Windows.Forms.Label
    Friend WithEvents NumSamplesLBL As System.Windows.Forms.Label
    Friend WithEvents MaxTitleLBL As System.Windows.Forms.Label
    Friend WithEvents MaxLBL As System.Windows.Forms.Label
    Friend WithEvents MinTitleLBL As System.Windows.Forms.Label
    Friend WithEvents MinLBL As System.Windows.Forms.Label
    Friend WithEvents AverageTitleLBL As System.Windows.Forms.Label
    Friend WithEvents AverageLBL As System.Windows.Forms.Label
    Friend WithEvents StandDevTitleLBL As System.Windows.Forms.Label
    Friend WithEvents StandDevLBL As System.Windows.Forms.Label
    Friend WithEvents PTPTitleLBL As System.Windows.Forms.Label
    Friend WithEvents PTPLBL As System.Windows.Forms.Label
    Friend WithEvents RMSTitleLBL As System.Windows.Forms.Label
    Friend WithEvents RMSLBL As System.Windows.Forms.Label
    Friend WithEvents TimeTitleLBL As System.Windows.Forms.Label
    Friend WithEvents TimeLBL As System.Windows.Forms.Label
    Friend WithEvents TemperatureLBL As System.Windows.Forms.Label
    Friend WithEvents GainLBL As System.Windows.Forms.Label
    Friend WithEvents OverflowLBL As System.Windows.Forms.Label
    Friend WithEvents RefreshTimer As System.Windows.Forms.Timer
End Class
