<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EnergyFitGraph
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
        Dim ChartArea1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Series1 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series2 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series3 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Me.Chart1 = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.BoxesPNL = New System.Windows.Forms.FlowLayoutPanel()
        Me.XMinLBL = New System.Windows.Forms.Label()
        Me.XMin_TXT = New System.Windows.Forms.TextBox()
        Me.XMaxLBL = New System.Windows.Forms.Label()
        Me.XMax_TXT = New System.Windows.Forms.TextBox()
        Me.AutosizeCHBX = New System.Windows.Forms.CheckBox()
        Me.ResetGraphBTN = New System.Windows.Forms.Button()
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.BoxesPNL.SuspendLayout()
        Me.SuspendLayout()
        '
        'Chart1
        '
        ChartArea1.AxisX.LabelStyle.Format = "0"
        ChartArea1.AxisX.Title = "Pulse"
        ChartArea1.AxisY.Title = "Energy"
        ChartArea1.Name = "Pulses"
        Me.Chart1.ChartAreas.Add(ChartArea1)
        Me.Chart1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Chart1.Name = "Chart1"
        Series1.BorderWidth = 1
        Series1.ChartArea = "Pulses"
        Series1.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Point
        Series1.Color = System.Drawing.Color.Blue
        Series1.Name = "Pulses"
        Me.Chart1.Series.Add(Series1)
        Series2.BorderWidth = 2
        Series2.ChartArea = "Pulses"
        Series2.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series2.Color = System.Drawing.Color.Red
        Series2.Name = "ProcessMax"
        Me.Chart1.Series.Add(Series2)
        Series3.BorderWidth = 2
        Series3.ChartArea = "Pulses"
        Series3.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series3.Color = System.Drawing.Color.Red
        Series3.Name = "ProcessMin"
        Me.Chart1.Series.Add(Series3)
        Me.Chart1.Size = New System.Drawing.Size(1164, 445)
        '
        'BoxesPNL
        '
        Me.BoxesPNL.Controls.Add(Me.XMinLBL)
        Me.BoxesPNL.Controls.Add(Me.XMin_TXT)
        Me.BoxesPNL.Controls.Add(Me.XMaxLBL)
        Me.BoxesPNL.Controls.Add(Me.XMax_TXT)
        Me.BoxesPNL.Controls.Add(Me.AutosizeCHBX)
        Me.BoxesPNL.Controls.Add(Me.ResetGraphBTN)
        Me.BoxesPNL.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BoxesPNL.Name = "BoxesPNL"
        Me.BoxesPNL.Size = New System.Drawing.Size(1164, 30)
        '
        'XMinLBL
        '
        Me.XMinLBL.AutoSize = True
        Me.XMinLBL.Margin = New System.Windows.Forms.Padding(3, 6, 0, 0)
        Me.XMinLBL.Name = "XMinLBL"
        Me.XMinLBL.Text = "Pulses from"
        '
        'XMin_TXT
        '
        Me.XMin_TXT.Name = "XMin_TXT"
        Me.XMin_TXT.Size = New System.Drawing.Size(40, 20)
        Me.XMin_TXT.Text = "0"
        '
        'XMaxLBL
        '
        Me.XMaxLBL.AutoSize = True
        Me.XMaxLBL.Margin = New System.Windows.Forms.Padding(3, 6, 0, 0)
        Me.XMaxLBL.Name = "XMaxLBL"
        Me.XMaxLBL.Text = "to"
        '
        'XMax_TXT
        '
        Me.XMax_TXT.Name = "XMax_TXT"
        Me.XMax_TXT.Size = New System.Drawing.Size(40, 20)
        Me.XMax_TXT.Text = "30"
        '
        'AutosizeCHBX
        '
        Me.AutosizeCHBX.AutoSize = True
        Me.AutosizeCHBX.Name = "AutosizeCHBX"
        Me.AutosizeCHBX.Text = "Autosize"
        '
        'ResetGraphBTN
        '
        Me.ResetGraphBTN.AutoSize = True
        Me.ResetGraphBTN.Name = "ResetGraphBTN"
        Me.ResetGraphBTN.Text = "Reset"
        '
        'EnergyFitGraph
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Chart1)
        Me.Controls.Add(Me.BoxesPNL)
        Me.Name = "EnergyFitGraph"
        Me.Size = New System.Drawing.Size(1164, 475)
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.BoxesPNL.ResumeLayout(False)
        Me.BoxesPNL.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Chart1 As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents BoxesPNL As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents XMinLBL As System.Windows.Forms.Label
    Friend WithEvents XMin_TXT As System.Windows.Forms.TextBox
    Friend WithEvents XMaxLBL As System.Windows.Forms.Label
    Friend WithEvents XMax_TXT As System.Windows.Forms.TextBox
    Friend WithEvents AutosizeCHBX As System.Windows.Forms.CheckBox
    Friend WithEvents ResetGraphBTN As System.Windows.Forms.Button
End Class
