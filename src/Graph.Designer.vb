<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Graph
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
        Dim Series4 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Me.Chart1 = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.BoxesPNL = New System.Windows.Forms.FlowLayoutPanel()
        Me.YMaxLBL = New System.Windows.Forms.Label()
        Me.YMax_TXTBX = New System.Windows.Forms.TextBox()
        Me.YMinLBL = New System.Windows.Forms.Label()
        Me.YMin_TXTBX = New System.Windows.Forms.TextBox()
        Me.AutosizeCHBX = New System.Windows.Forms.CheckBox()
        Me.XMinLBL = New System.Windows.Forms.Label()
        Me.GraphXMinH_TXT = New System.Windows.Forms.TextBox()
        Me.GraphXMinM_TXT = New System.Windows.Forms.TextBox()
        Me.GraphXMinS_TXT = New System.Windows.Forms.TextBox()
        Me.XMaxLBL = New System.Windows.Forms.Label()
        Me.GraphXMaxH_TXT = New System.Windows.Forms.TextBox()
        Me.GraphXMaxM_TXT = New System.Windows.Forms.TextBox()
        Me.GraphXMaxS_TXT = New System.Windows.Forms.TextBox()
        Me.FIXED_CHBX = New System.Windows.Forms.CheckBox()
        Me.SCROLLING_CHBX = New System.Windows.Forms.CheckBox()
        Me.AUTOSIZING_CHBX = New System.Windows.Forms.CheckBox()
        Me.IntervalLBL = New System.Windows.Forms.Label()
        Me.XXIntervalCMBOX = New System.Windows.Forms.ComboBox()
        Me.Freeze_CHBX = New System.Windows.Forms.CheckBox()
        Me.ResetGraphBTN = New System.Windows.Forms.Button()
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.BoxesPNL.SuspendLayout()
        Me.SuspendLayout()
        '
        'Chart1
        '
        ChartArea1.AxisX.Title = "Time"
        ChartArea1.AxisY.Title = "Power"
        ChartArea1.Name = "Power"
        Me.Chart1.ChartAreas.Add(ChartArea1)
        Me.Chart1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Chart1.Name = "Chart1"
        Series1.BorderWidth = 1
        Series1.ChartArea = "Power"
        Series1.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series1.Color = System.Drawing.Color.Blue
        Series1.Name = "Power"
        Series1.XValueType = System.Windows.Forms.DataVisualization.Charting.ChartValueType.DateTime
        Me.Chart1.Series.Add(Series1)
        Series2.BorderWidth = 2
        Series2.ChartArea = "Power"
        Series2.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series2.Color = System.Drawing.Color.Red
        Series2.Name = "ProcessMax"
        Series2.XValueType = System.Windows.Forms.DataVisualization.Charting.ChartValueType.DateTime
        Me.Chart1.Series.Add(Series2)
        Series3.BorderWidth = 2
        Series3.ChartArea = "Power"
        Series3.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series3.Color = System.Drawing.Color.Red
        Series3.Name = "ProcessMin"
        Series3.XValueType = System.Windows.Forms.DataVisualization.Charting.ChartValueType.DateTime
        Me.Chart1.Series.Add(Series3)
        Series4.BorderWidth = 1
        Series4.ChartArea = "Temp"
        Series4.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series4.Color = System.Drawing.Color.DarkOrange
        Series4.Name = "Temp"
        Series4.XValueType = System.Windows.Forms.DataVisualization.Charting.ChartValueType.DateTime
        Me.Chart1.Series.Add(Series4)
        Me.Chart1.Size = New System.Drawing.Size(1164, 415)
        '
        'BoxesPNL
        '
        Me.BoxesPNL.Controls.Add(Me.YMaxLBL)
        Me.BoxesPNL.Controls.Add(Me.YMax_TXTBX)
        Me.BoxesPNL.Controls.Add(Me.YMinLBL)
        Me.BoxesPNL.Controls.Add(Me.YMin_TXTBX)
        Me.BoxesPNL.Controls.Add(Me.AutosizeCHBX)
        Me.BoxesPNL.Controls.Add(Me.XMinLBL)
        Me.BoxesPNL.Controls.Add(Me.GraphXMinH_TXT)
        Me.BoxesPNL.Controls.Add(Me.GraphXMinM_TXT)
        Me.BoxesPNL.Controls.Add(Me.GraphXMinS_TXT)
        Me.BoxesPNL.Controls.Add(Me.XMaxLBL)
        Me.BoxesPNL.Controls.Add(Me.GraphXMaxH_TXT)
        Me.BoxesPNL.Controls.Add(Me.GraphXMaxM_TXT)
        Me.BoxesPNL.Controls.Add(Me.GraphXMaxS_TXT)
        Me.BoxesPNL.Controls.Add(Me.FIXED_CHBX)
        Me.BoxesPNL.Controls.Add(Me.SCROLLING_CHBX)
        Me.BoxesPNL.Controls.Add(Me.AUTOSIZING_CHBX)
        Me.BoxesPNL.Controls.Add(Me.IntervalLBL)
        Me.BoxesPNL.Controls.Add(Me.XXIntervalCMBOX)
        Me.BoxesPNL.Controls.Add(Me.Freeze_CHBX)
        Me.BoxesPNL.Controls.Add(Me.ResetGraphBTN)
        Me.BoxesPNL.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BoxesPNL.Name = "BoxesPNL"
        Me.BoxesPNL.Size = New System.Drawing.Size(1164, 60)
        '
        'YMaxLBL
        '
        Me.YMaxLBL.AutoSize = True
        Me.YMaxLBL.Margin = New System.Windows.Forms.Padding(3, 6, 0, 0)
        Me.YMaxLBL.Name = "YMaxLBL"
        Me.YMaxLBL.Text = "Y max"
        '
        'YMax_TXTBX
        '
        Me.YMax_TXTBX.Name = "YMax_TXTBX"
        Me.YMax_TXTBX.Size = New System.Drawing.Size(50, 20)
        Me.YMax_TXTBX.Text = "250"
        '
        'YMinLBL
        '
        Me.YMinLBL.AutoSize = True
        Me.YMinLBL.Margin = New System.Windows.Forms.Padding(3, 6, 0, 0)
        Me.YMinLBL.Name = "YMinLBL"
        Me.YMinLBL.Text = "Y min"
        '
        'YMin_TXTBX
        '
        Me.YMin_TXTBX.Name = "YMin_TXTBX"
        Me.YMin_TXTBX.Size = New System.Drawing.Size(50, 20)
        Me.YMin_TXTBX.Text = "0"
        '
        'AutosizeCHBX
        '
        Me.AutosizeCHBX.AutoSize = True
        Me.AutosizeCHBX.Name = "AutosizeCHBX"
        Me.AutosizeCHBX.Text = "Autosize Y"
        '
        'XMinLBL
        '
        Me.XMinLBL.AutoSize = True
        Me.XMinLBL.Margin = New System.Windows.Forms.Padding(3, 6, 0, 0)
        Me.XMinLBL.Name = "XMinLBL"
        Me.XMinLBL.Text = "X from h m s"
        '
        'GraphXMinH_TXT
        '
        Me.GraphXMinH_TXT.Name = "GraphXMinH_TXT"
        Me.GraphXMinH_TXT.Size = New System.Drawing.Size(30, 20)
        Me.GraphXMinH_TXT.Text = "0"
        '
        'GraphXMinM_TXT
        '
        Me.GraphXMinM_TXT.Name = "GraphXMinM_TXT"
        Me.GraphXMinM_TXT.Size = New System.Drawing.Size(30, 20)
        Me.GraphXMinM_TXT.Text = "0"
        '
        'GraphXMinS_TXT
        '
        Me.GraphXMinS_TXT.Name = "GraphXMinS_TXT"
        Me.GraphXMinS_TXT.Size = New System.Drawing.Size(30, 20)
        Me.GraphXMinS_TXT.Text = "0"
        '
        'XMaxLBL
        '
        Me.XMaxLBL.AutoSize = True
        Me.XMaxLBL.Margin = New System.Windows.Forms.Padding(3, 6, 0, 0)
        Me.XMaxLBL.Name = "XMaxLBL"
        Me.XMaxLBL.Text = "to"
        '
        'GraphXMaxH_TXT
        '
        Me.GraphXMaxH_TXT.Name = "GraphXMaxH_TXT"
        Me.GraphXMaxH_TXT.Size = New System.Drawing.Size(30, 20)
        Me.GraphXMaxH_TXT.Text = "0"
        '
        'GraphXMaxM_TXT
        '
        Me.GraphXMaxM_TXT.Name = "GraphXMaxM_TXT"
        Me.GraphXMaxM_TXT.Size = New System.Drawing.Size(30, 20)
        Me.GraphXMaxM_TXT.Text = "2"
        '
        'GraphXMaxS_TXT
        '
        Me.GraphXMaxS_TXT.Name = "GraphXMaxS_TXT"
        Me.GraphXMaxS_TXT.Size = New System.Drawing.Size(30, 20)
        Me.GraphXMaxS_TXT.Text = "0"
        '
        'FIXED_CHBX
        '
        Me.FIXED_CHBX.AutoSize = True
        Me.FIXED_CHBX.Name = "FIXED_CHBX"
        Me.FIXED_CHBX.Text = "Fixed"
        '
        'SCROLLING_CHBX
        '
        Me.SCROLLING_CHBX.AutoSize = True
        Me.SCROLLING_CHBX.Name = "SCROLLING_CHBX"
        Me.SCROLLING_CHBX.Text = "Scrolling"
        '
        'AUTOSIZING_CHBX
        '
        Me.AUTOSIZING_CHBX.AutoSize = True
        Me.AUTOSIZING_CHBX.Name = "AUTOSIZING_CHBX"
        Me.AUTOSIZING_CHBX.Text = "Autosizing"
        Me.AUTOSIZING_CHBX.Checked = True
        '
        'IntervalLBL
        '
        Me.IntervalLBL.AutoSize = True
        Me.IntervalLBL.Margin = New System.Windows.Forms.Padding(3, 6, 0, 0)
        Me.IntervalLBL.Name = "IntervalLBL"
        Me.IntervalLBL.Text = "Grid"
        '
        'XXIntervalCMBOX
        '
        Me.XXIntervalCMBOX.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.XXIntervalCMBOX.Items.AddRange(New Object() {"1 s", "5 s", "10 s", "15 s", "30 s", "1 min", "5 min", "10 min", "30 min", "1 h"})
        Me.XXIntervalCMBOX.Name = "XXIntervalCMBOX"
        Me.XXIntervalCMBOX.Size = New System.Drawing.Size(70, 20)
        '
        'Freeze_CHBX
        '
        Me.Freeze_CHBX.AutoSize = True
        Me.Freeze_CHBX.Name = "Freeze_CHBX"
        Me.Freeze_CHBX.Text = "Freeze"
        '
        'ResetGraphBTN
        '
        Me.ResetGraphBTN.AutoSize = True
        Me.ResetGraphBTN.Name = "ResetGraphBTN"
        Me.ResetGraphBTN.Text = "Reset"
        '
        'Graph
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Chart1)
        Me.Controls.Add(Me.BoxesPNL)
        Me.Name = "Graph"
        Me.Size = New System.Drawing.Size(1164, 475)
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.BoxesPNL.ResumeLayout(False)
        Me.BoxesPNL.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Chart1 As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents BoxesPNL As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents YMaxLBL As System.Windows.Forms.Label
    Friend WithEvents YMax_TXTBX As System.Windows.Forms.TextBox
    Friend WithEvents YMinLBL As System.Windows.Forms.Label
    Friend WithEvents YMin_TXTBX As System.Windows.Forms.TextBox
    Friend WithEvents AutosizeCHBX As System.Windows.Forms.CheckBox
    Friend WithEvents XMinLBL As System.Windows.Forms.Label
    Friend WithEvents GraphXMinH_TXT As System.Windows.Forms.TextBox
    Friend WithEvents GraphXMinM_TXT As System.Windows.Forms.TextBox
    Friend WithEvents GraphXMinS_TXT As System.Windows.Forms.TextBox
    Friend WithEvents XMaxLBL As System.Windows.Forms.Label
    Friend WithEvents GraphXMaxH_TXT As System.Windows.Forms.TextBox
    Friend WithEvents GraphXMaxM_TXT As System.Windows.Forms.TextBox
    Friend WithEvents GraphXMaxS_TXT As System.Windows.Forms.TextBox
    Friend WithEvents FIXED_CHBX As System.Windows.Forms.CheckBox
    Friend WithEvents SCROLLING_CHBX As System.Windows.Forms.CheckBox
    Friend WithEvents AUTOSIZING_CHBX As System.Windows.Forms.CheckBox
    Friend WithEvents IntervalLBL As System.Windows.Forms.Label
    Friend WithEvents XXIntervalCMBOX As System.Windows.Forms.ComboBox
    Friend WithEvents Freeze_CHBX As System.Windows.Forms.CheckBox
    Friend WithEvents ResetGraphBTN As System.Windows.Forms.Button
End Class
