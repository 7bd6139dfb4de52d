<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LoadDataLogForm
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
        Dim ChartArea1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Series1 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LoadDataLogForm))
        Me.CustomPanel1 = New CustomPanelControl.CustomPanel()
        Me.TotalAcqTimeLBL = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SampleRateLBL = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.FileNameLBL = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TimeLBL = New System.Windows.Forms.Label()
        Me.DateLBL = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.SerialLBL = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.HeadLBL = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.WavelengthLBL = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Chart1 = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.PTPSelLBL = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.CursorEndPosLBL = New System.Windows.Forms.Label()
        Me.CursorStartPosLBL = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.RMSSelLBL = New System.Windows.Forms.Label()
        Me.SigmaSelLBL = New System.Windows.Forms.Label()
        Me.MaxSelLBL = New System.Windows.Forms.Label()
        Me.MinSelLBL = New System.Windows.Forms.Label()
        Me.AverSelLBL = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.SamplesSelLBL = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.ShapeContainer2 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.LineShape7 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.LineShape4 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.LineShape5 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.LineShape6 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.PTPLBL = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.RMSLBL = New System.Windows.Forms.Label()
        Me.StandDevLBL = New System.Windows.Forms.Label()
        Me.MaxLBL = New System.Windows.Forms.Label()
        Me.MinLBL = New System.Windows.Forms.Label()
        Me.AverageLBL = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.NumSamplesLBL = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.LineShape3 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.LineShape2 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.LineShape1 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.ZoomOut = New System.Windows.Forms.Button()
        Me.ZoomIN = New System.Windows.Forms.Button()
        Me.PrintPDF = New System.Windows.Forms.Button()
        Me.ScreenShot = New System.Windows.Forms.Button()
        Me.YMax_TXT = New System.Windows.Forms.TextBox()
        Me.YMin_TXT = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.CustomPanel1.SuspendLayout()
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'CustomPanel1
        '
        Me.CustomPanel1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.CustomPanel1.BackColor2 = System.Drawing.Color.LightSteelBlue
        Me.CustomPanel1.BorderColor = System.Drawing.SystemColors.Window
        Me.CustomPanel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.CustomPanel1.Controls.Add(Me.TotalAcqTimeLBL)
        Me.CustomPanel1.Controls.Add(Me.Label11)
        Me.CustomPanel1.Controls.Add(Me.Label2)
        Me.CustomPanel1.Controls.Add(Me.SampleRateLBL)
        Me.CustomPanel1.Controls.Add(Me.Label14)
        Me.CustomPanel1.Controls.Add(Me.FileNameLBL)
        Me.CustomPanel1.Controls.Add(Me.Label8)
        Me.CustomPanel1.Controls.Add(Me.TimeLBL)
        Me.CustomPanel1.Controls.Add(Me.DateLBL)
        Me.CustomPanel1.Controls.Add(Me.Label6)
        Me.CustomPanel1.Controls.Add(Me.SerialLBL)
        Me.CustomPanel1.Controls.Add(Me.Label5)
        Me.CustomPanel1.Controls.Add(Me.HeadLBL)
        Me.CustomPanel1.Controls.Add(Me.Label4)
        Me.CustomPanel1.Controls.Add(Me.WavelengthLBL)
        Me.CustomPanel1.Controls.Add(Me.Label3)
        Me.CustomPanel1.Curvature = 6
        Me.CustomPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.CustomPanel1.GradientMode = CustomPanelControl.LinearGradientMode.Diagonal
        Me.CustomPanel1.Location = New System.Drawing.Point(0, 0)
        Me.CustomPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.CustomPanel1.Name = "CustomPanel1"
        Me.CustomPanel1.Size = New System.Drawing.Size(1164, 62)
        Me.CustomPanel1.TabIndex = 12
        '
        'TotalAcqTimeLBL
        '
        Me.TotalAcqTimeLBL.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TotalAcqTimeLBL.Location = New System.Drawing.Point(192, 36)
        Me.TotalAcqTimeLBL.Name = "TotalAcqTimeLBL"
        Me.TotalAcqTimeLBL.Size = New System.Drawing.Size(174, 19)
        Me.TotalAcqTimeLBL.TabIndex = 18
        Me.TotalAcqTimeLBL.Text = "15:29:30"
        Me.TotalAcqTimeLBL.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Calibri", 11.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(199, 9)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(145, 18)
        Me.Label11.TabIndex = 17
        Me.Label11.Text = "Total Acquisition Time"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Calibri", 11.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(721, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(91, 18)
        Me.Label2.TabIndex = 16
        Me.Label2.Text = "Starting Time"
        '
        'SampleRateLBL
        '
        Me.SampleRateLBL.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SampleRateLBL.Location = New System.Drawing.Point(359, 36)
        Me.SampleRateLBL.Name = "SampleRateLBL"
        Me.SampleRateLBL.Size = New System.Drawing.Size(159, 19)
        Me.SampleRateLBL.TabIndex = 15
        Me.SampleRateLBL.Text = "15:29:30"
        Me.SampleRateLBL.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Calibri", 11.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(385, 9)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(98, 18)
        Me.Label14.TabIndex = 14
        Me.Label14.Text = "Sampling Rate"
        '
        'FileNameLBL
        '
        Me.FileNameLBL.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FileNameLBL.Location = New System.Drawing.Point(4, 36)
        Me.FileNameLBL.Name = "FileNameLBL"
        Me.FileNameLBL.Size = New System.Drawing.Size(168, 19)
        Me.FileNameLBL.TabIndex = 13
        Me.FileNameLBL.Text = "sabato 31 ottobre 2015"
        Me.FileNameLBL.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Calibri", 11.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(50, 9)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(70, 18)
        Me.Label8.TabIndex = 12
        Me.Label8.Text = "File Name"
        '
        'TimeLBL
        '
        Me.TimeLBL.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TimeLBL.Location = New System.Drawing.Point(727, 36)
        Me.TimeLBL.Name = "TimeLBL"
        Me.TimeLBL.Size = New System.Drawing.Size(86, 19)
        Me.TimeLBL.TabIndex = 11
        Me.TimeLBL.Text = "15:29:30"
        Me.TimeLBL.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DateLBL
        '
        Me.DateLBL.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DateLBL.Location = New System.Drawing.Point(539, 36)
        Me.DateLBL.Name = "DateLBL"
        Me.DateLBL.Size = New System.Drawing.Size(166, 19)
        Me.DateLBL.TabIndex = 9
        Me.DateLBL.Text = "sabato 31 ottobre 2015"
        Me.DateLBL.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Calibri", 11.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(574, 9)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(90, 18)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "Starting Date"
        '
        'SerialLBL
        '
        Me.SerialLBL.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SerialLBL.Location = New System.Drawing.Point(957, 37)
        Me.SerialLBL.Name = "SerialLBL"
        Me.SerialLBL.Size = New System.Drawing.Size(100, 19)
        Me.SerialLBL.TabIndex = 7
        Me.SerialLBL.Text = "---"
        Me.SerialLBL.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Calibri", 11.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(959, 11)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(96, 18)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Serial Number"
        '
        'HeadLBL
        '
        Me.HeadLBL.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HeadLBL.Location = New System.Drawing.Point(851, 38)
        Me.HeadLBL.Name = "HeadLBL"
        Me.HeadLBL.Size = New System.Drawing.Size(100, 19)
        Me.HeadLBL.TabIndex = 5
        Me.HeadLBL.Text = "---"
        Me.HeadLBL.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Calibri", 11.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(860, 11)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(83, 18)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Head Model"
        '
        'WavelengthLBL
        '
        Me.WavelengthLBL.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WavelengthLBL.Location = New System.Drawing.Point(1081, 36)
        Me.WavelengthLBL.Name = "WavelengthLBL"
        Me.WavelengthLBL.Size = New System.Drawing.Size(77, 19)
        Me.WavelengthLBL.TabIndex = 3
        Me.WavelengthLBL.Text = "---"
        Me.WavelengthLBL.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Calibri", 11.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(1078, 11)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(83, 18)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Wavelength"
        '
        'Chart1
        '
        Me.Chart1.BackColor = System.Drawing.Color.Transparent
        ChartArea1.AxisX.ScaleView.Zoomable = False
        ChartArea1.AxisX.Title = "Time"
        ChartArea1.AxisX.TitleFont = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        ChartArea1.AxisY.IsLabelAutoFit = False
        ChartArea1.AxisY.LabelStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        ChartArea1.AxisY.ScaleView.Zoomable = False
        ChartArea1.AxisY.Title = "Power [W]"
        ChartArea1.AxisY.TitleFont = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        ChartArea1.CursorX.IntervalOffsetType = System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Seconds
        ChartArea1.CursorX.IntervalType = System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Seconds
        ChartArea1.CursorX.IsUserEnabled = True
        ChartArea1.CursorX.IsUserSelectionEnabled = True
        ChartArea1.CursorX.LineWidth = 2
        ChartArea1.CursorX.SelectionColor = System.Drawing.Color.LemonChiffon
        ChartArea1.CursorY.IsUserEnabled = True
        ChartArea1.InnerPlotPosition.Auto = False
        ChartArea1.InnerPlotPosition.Height = 85.0!
        ChartArea1.InnerPlotPosition.Width = 95.0!
        ChartArea1.InnerPlotPosition.X = 5.0!
        ChartArea1.InnerPlotPosition.Y = 2.79255!
        ChartArea1.Name = "ChartArea1"
        Me.Chart1.ChartAreas.Add(ChartArea1)
        Me.Chart1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Chart1.Location = New System.Drawing.Point(0, 0)
        Me.Chart1.Margin = New System.Windows.Forms.Padding(0)
        Me.Chart1.Name = "Chart1"
        Series1.ChartArea = "ChartArea1"
        Series1.Name = "Series1"
        Me.Chart1.Series.Add(Series1)
        Me.Chart1.Size = New System.Drawing.Size(1164, 465)
        Me.Chart1.TabIndex = 13
        Me.Chart1.Text = "Chart2"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Chart1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel2, 0, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 62)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 84.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(1164, 579)
        Me.TableLayoutPanel1.TabIndex = 14
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.GroupBox3)
        Me.Panel1.Controls.Add(Me.GroupBox1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 495)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1164, 84)
        Me.Panel1.TabIndex = 14
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox3.Controls.Add(Me.PTPSelLBL)
        Me.GroupBox3.Controls.Add(Me.Label33)
        Me.GroupBox3.Controls.Add(Me.CursorEndPosLBL)
        Me.GroupBox3.Controls.Add(Me.CursorStartPosLBL)
        Me.GroupBox3.Controls.Add(Me.Label16)
        Me.GroupBox3.Controls.Add(Me.Label15)
        Me.GroupBox3.Controls.Add(Me.Label13)
        Me.GroupBox3.Controls.Add(Me.RMSSelLBL)
        Me.GroupBox3.Controls.Add(Me.SigmaSelLBL)
        Me.GroupBox3.Controls.Add(Me.MaxSelLBL)
        Me.GroupBox3.Controls.Add(Me.MinSelLBL)
        Me.GroupBox3.Controls.Add(Me.AverSelLBL)
        Me.GroupBox3.Controls.Add(Me.Label26)
        Me.GroupBox3.Controls.Add(Me.SamplesSelLBL)
        Me.GroupBox3.Controls.Add(Me.Label32)
        Me.GroupBox3.Controls.Add(Me.Label34)
        Me.GroupBox3.Controls.Add(Me.Label35)
        Me.GroupBox3.Controls.Add(Me.Label36)
        Me.GroupBox3.Controls.Add(Me.Label37)
        Me.GroupBox3.Controls.Add(Me.ShapeContainer2)
        Me.GroupBox3.Location = New System.Drawing.Point(558, 0)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(606, 84)
        Me.GroupBox3.TabIndex = 15
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Selected samples statistics"
        '
        'PTPSelLBL
        '
        Me.PTPSelLBL.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PTPSelLBL.Location = New System.Drawing.Point(60, 58)
        Me.PTPSelLBL.Name = "PTPSelLBL"
        Me.PTPSelLBL.Size = New System.Drawing.Size(56, 19)
        Me.PTPSelLBL.TabIndex = 9
        Me.PTPSelLBL.Text = "------"
        Me.PTPSelLBL.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.Location = New System.Drawing.Point(2, 60)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(47, 15)
        Me.Label33.TabIndex = 8
        Me.Label33.Text = "PTP (%)"
        '
        'CursorEndPosLBL
        '
        Me.CursorEndPosLBL.AutoSize = True
        Me.CursorEndPosLBL.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CursorEndPosLBL.Location = New System.Drawing.Point(521, 54)
        Me.CursorEndPosLBL.Name = "CursorEndPosLBL"
        Me.CursorEndPosLBL.Size = New System.Drawing.Size(38, 18)
        Me.CursorEndPosLBL.TabIndex = 19
        Me.CursorEndPosLBL.Text = "------"
        Me.CursorEndPosLBL.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CursorStartPosLBL
        '
        Me.CursorStartPosLBL.AutoSize = True
        Me.CursorStartPosLBL.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CursorStartPosLBL.Location = New System.Drawing.Point(521, 30)
        Me.CursorStartPosLBL.Name = "CursorStartPosLBL"
        Me.CursorStartPosLBL.Size = New System.Drawing.Size(38, 18)
        Me.CursorStartPosLBL.TabIndex = 18
        Me.CursorStartPosLBL.Text = "------"
        Me.CursorStartPosLBL.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(491, 57)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(27, 15)
        Me.Label16.TabIndex = 17
        Me.Label16.Text = "End"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(491, 32)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(33, 15)
        Me.Label15.TabIndex = 16
        Me.Label15.Text = "Start"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(491, 12)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(98, 15)
        Me.Label13.TabIndex = 15
        Me.Label13.Text = "Cursor Positions"
        '
        'RMSSelLBL
        '
        Me.RMSSelLBL.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RMSSelLBL.Location = New System.Drawing.Point(336, 51)
        Me.RMSSelLBL.Name = "RMSSelLBL"
        Me.RMSSelLBL.Size = New System.Drawing.Size(49, 19)
        Me.RMSSelLBL.TabIndex = 11
        Me.RMSSelLBL.Text = "------"
        Me.RMSSelLBL.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SigmaSelLBL
        '
        Me.SigmaSelLBL.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SigmaSelLBL.Location = New System.Drawing.Point(206, 51)
        Me.SigmaSelLBL.Name = "SigmaSelLBL"
        Me.SigmaSelLBL.Size = New System.Drawing.Size(53, 19)
        Me.SigmaSelLBL.TabIndex = 7
        Me.SigmaSelLBL.Text = "------"
        Me.SigmaSelLBL.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'MaxSelLBL
        '
        Me.MaxSelLBL.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaxSelLBL.Location = New System.Drawing.Point(68, 23)
        Me.MaxSelLBL.Name = "MaxSelLBL"
        Me.MaxSelLBL.Size = New System.Drawing.Size(48, 19)
        Me.MaxSelLBL.TabIndex = 2
        Me.MaxSelLBL.Text = "------"
        Me.MaxSelLBL.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'MinSelLBL
        '
        Me.MinSelLBL.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinSelLBL.Location = New System.Drawing.Point(336, 23)
        Me.MinSelLBL.Name = "MinSelLBL"
        Me.MinSelLBL.Size = New System.Drawing.Size(49, 19)
        Me.MinSelLBL.TabIndex = 3
        Me.MinSelLBL.Text = "------"
        Me.MinSelLBL.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'AverSelLBL
        '
        Me.AverSelLBL.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AverSelLBL.Location = New System.Drawing.Point(206, 23)
        Me.AverSelLBL.Name = "AverSelLBL"
        Me.AverSelLBL.Size = New System.Drawing.Size(53, 19)
        Me.AverSelLBL.TabIndex = 5
        Me.AverSelLBL.Text = "------"
        Me.AverSelLBL.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.Location = New System.Drawing.Point(397, 21)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(72, 30)
        Me.Label26.TabIndex = 12
        Me.Label26.Text = "Num of" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Sel Samples"
        '
        'SamplesSelLBL
        '
        Me.SamplesSelLBL.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SamplesSelLBL.Location = New System.Drawing.Point(400, 57)
        Me.SamplesSelLBL.Name = "SamplesSelLBL"
        Me.SamplesSelLBL.Size = New System.Drawing.Size(64, 19)
        Me.SamplesSelLBL.TabIndex = 13
        Me.SamplesSelLBL.Text = "----"
        Me.SamplesSelLBL.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.Location = New System.Drawing.Point(284, 53)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(48, 15)
        Me.Label32.TabIndex = 10
        Me.Label32.Text = "RMS(%)"
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label34.Location = New System.Drawing.Point(161, 53)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(37, 15)
        Me.Label34.TabIndex = 6
        Me.Label34.Text = "σ [W]"
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label35.Location = New System.Drawing.Point(125, 25)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(75, 15)
        Me.Label35.TabIndex = 4
        Me.Label35.Text = "Average [W]"
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.Location = New System.Drawing.Point(2, 25)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(55, 15)
        Me.Label36.TabIndex = 0
        Me.Label36.Text = "MAX [W]"
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label37.Location = New System.Drawing.Point(277, 25)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(53, 15)
        Me.Label37.TabIndex = 1
        Me.Label37.Text = "MIN [W]"
        '
        'ShapeContainer2
        '
        Me.ShapeContainer2.Location = New System.Drawing.Point(3, 16)
        Me.ShapeContainer2.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer2.Name = "ShapeContainer2"
        Me.ShapeContainer2.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.LineShape7, Me.LineShape4, Me.LineShape5, Me.LineShape6})
        Me.ShapeContainer2.Size = New System.Drawing.Size(600, 65)
        Me.ShapeContainer2.TabIndex = 14
        Me.ShapeContainer2.TabStop = False
        '
        'LineShape7
        '
        Me.LineShape7.Name = "LineShape7"
        Me.LineShape7.X1 = 483
        Me.LineShape7.X2 = 483
        Me.LineShape7.Y1 = 5
        Me.LineShape7.Y2 = 59
        '
        'LineShape4
        '
        Me.LineShape4.Name = "LineShape3"
        Me.LineShape4.X1 = 388
        Me.LineShape4.X2 = 388
        Me.LineShape4.Y1 = 6
        Me.LineShape4.Y2 = 60
        '
        'LineShape5
        '
        Me.LineShape5.Name = "LineShape2"
        Me.LineShape5.X1 = 264
        Me.LineShape5.X2 = 264
        Me.LineShape5.Y1 = 6
        Me.LineShape5.Y2 = 60
        '
        'LineShape6
        '
        Me.LineShape6.Name = "LineShape1"
        Me.LineShape6.X1 = 117
        Me.LineShape6.X2 = 117
        Me.LineShape6.Y1 = 5
        Me.LineShape6.Y2 = 59
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.PTPLBL)
        Me.GroupBox1.Controls.Add(Me.Label18)
        Me.GroupBox1.Controls.Add(Me.RMSLBL)
        Me.GroupBox1.Controls.Add(Me.StandDevLBL)
        Me.GroupBox1.Controls.Add(Me.MaxLBL)
        Me.GroupBox1.Controls.Add(Me.MinLBL)
        Me.GroupBox1.Controls.Add(Me.AverageLBL)
        Me.GroupBox1.Controls.Add(Me.Label19)
        Me.GroupBox1.Controls.Add(Me.NumSamplesLBL)
        Me.GroupBox1.Controls.Add(Me.Label20)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.ShapeContainer1)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 0)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(540, 84)
        Me.GroupBox1.TabIndex = 12
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "All samples statistics"
        '
        'PTPLBL
        '
        Me.PTPLBL.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PTPLBL.Location = New System.Drawing.Point(57, 53)
        Me.PTPLBL.Name = "PTPLBL"
        Me.PTPLBL.Size = New System.Drawing.Size(61, 19)
        Me.PTPLBL.TabIndex = 9
        Me.PTPLBL.Text = "555.555"
        Me.PTPLBL.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(2, 55)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(47, 15)
        Me.Label18.TabIndex = 8
        Me.Label18.Text = "PTP (%)"
        '
        'RMSLBL
        '
        Me.RMSLBL.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RMSLBL.Location = New System.Drawing.Point(373, 51)
        Me.RMSLBL.Name = "RMSLBL"
        Me.RMSLBL.Size = New System.Drawing.Size(53, 19)
        Me.RMSLBL.TabIndex = 11
        Me.RMSLBL.Text = "55.555"
        Me.RMSLBL.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'StandDevLBL
        '
        Me.StandDevLBL.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StandDevLBL.Location = New System.Drawing.Point(220, 51)
        Me.StandDevLBL.Name = "StandDevLBL"
        Me.StandDevLBL.Size = New System.Drawing.Size(61, 19)
        Me.StandDevLBL.TabIndex = 7
        Me.StandDevLBL.Text = "555.555"
        Me.StandDevLBL.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'MaxLBL
        '
        Me.MaxLBL.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaxLBL.Location = New System.Drawing.Point(65, 23)
        Me.MaxLBL.Name = "MaxLBL"
        Me.MaxLBL.Size = New System.Drawing.Size(53, 19)
        Me.MaxLBL.TabIndex = 2
        Me.MaxLBL.Text = "55.555"
        Me.MaxLBL.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'MinLBL
        '
        Me.MinLBL.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinLBL.Location = New System.Drawing.Point(373, 23)
        Me.MinLBL.Name = "MinLBL"
        Me.MinLBL.Size = New System.Drawing.Size(53, 19)
        Me.MinLBL.TabIndex = 3
        Me.MinLBL.Text = "55.555"
        Me.MinLBL.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'AverageLBL
        '
        Me.AverageLBL.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AverageLBL.Location = New System.Drawing.Point(221, 23)
        Me.AverageLBL.Name = "AverageLBL"
        Me.AverageLBL.Size = New System.Drawing.Size(61, 19)
        Me.AverageLBL.TabIndex = 5
        Me.AverageLBL.Text = "555.555"
        Me.AverageLBL.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(447, 21)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(67, 30)
        Me.Label19.TabIndex = 12
        Me.Label19.Text = "Total Num" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "of Samples"
        '
        'NumSamplesLBL
        '
        Me.NumSamplesLBL.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumSamplesLBL.Location = New System.Drawing.Point(450, 57)
        Me.NumSamplesLBL.Name = "NumSamplesLBL"
        Me.NumSamplesLBL.Size = New System.Drawing.Size(64, 19)
        Me.NumSamplesLBL.TabIndex = 13
        Me.NumSamplesLBL.Text = "----"
        Me.NumSamplesLBL.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(314, 53)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(48, 15)
        Me.Label20.TabIndex = 10
        Me.Label20.Text = "RMS(%)"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(170, 53)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(37, 15)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "σ [W]"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(134, 25)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(75, 15)
        Me.Label12.TabIndex = 4
        Me.Label12.Text = "Average [W]"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(2, 25)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(55, 15)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "MAX [W]"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(308, 25)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(53, 15)
        Me.Label10.TabIndex = 1
        Me.Label10.Text = "MIN [W]"
        '
        'ShapeContainer1
        '
        Me.ShapeContainer1.Location = New System.Drawing.Point(3, 16)
        Me.ShapeContainer1.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer1.Name = "ShapeContainer1"
        Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.LineShape3, Me.LineShape2, Me.LineShape1})
        Me.ShapeContainer1.Size = New System.Drawing.Size(534, 65)
        Me.ShapeContainer1.TabIndex = 14
        Me.ShapeContainer1.TabStop = False
        '
        'LineShape3
        '
        Me.LineShape3.Name = "LineShape3"
        Me.LineShape3.X1 = 434
        Me.LineShape3.X2 = 434
        Me.LineShape3.Y1 = 5
        Me.LineShape3.Y2 = 59
        '
        'LineShape2
        '
        Me.LineShape2.Name = "LineShape2"
        Me.LineShape2.X1 = 297
        Me.LineShape2.X2 = 297
        Me.LineShape2.Y1 = 5
        Me.LineShape2.Y2 = 59
        '
        'LineShape1
        '
        Me.LineShape1.Name = "LineShape1"
        Me.LineShape1.X1 = 124
        Me.LineShape1.X2 = 124
        Me.LineShape1.Y1 = 7
        Me.LineShape1.Y2 = 61
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.ZoomOut)
        Me.Panel2.Controls.Add(Me.ZoomIN)
        Me.Panel2.Controls.Add(Me.PrintPDF)
        Me.Panel2.Controls.Add(Me.ScreenShot)
        Me.Panel2.Controls.Add(Me.YMax_TXT)
        Me.Panel2.Controls.Add(Me.YMin_TXT)
        Me.Panel2.Controls.Add(Me.Label21)
        Me.Panel2.Controls.Add(Me.Label17)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 465)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(1164, 30)
        Me.Panel2.TabIndex = 15
        '
        'ZoomOut
        '
        Me.ZoomOut.Enabled = False
        Me.ZoomOut.Location = New System.Drawing.Point(629, 1)
        Me.ZoomOut.Name = "ZoomOut"
        Me.ZoomOut.Size = New System.Drawing.Size(90, 25)
        Me.ZoomOut.TabIndex = 8
        Me.ZoomOut.Text = "Zoom OUT"
        Me.ZoomOut.UseVisualStyleBackColor = True
        '
        'ZoomIN
        '
        Me.ZoomIN.Location = New System.Drawing.Point(507, 1)
        Me.ZoomIN.Name = "ZoomIN"
        Me.ZoomIN.Size = New System.Drawing.Size(90, 25)
        Me.ZoomIN.TabIndex = 7
        Me.ZoomIN.Text = "Zoom IN"
        Me.ZoomIN.UseVisualStyleBackColor = True
        '
        'PrintPDF
        '
        Me.PrintPDF.Location = New System.Drawing.Point(972, 1)
        Me.PrintPDF.Name = "PrintPDF"
        Me.PrintPDF.Size = New System.Drawing.Size(90, 25)
        Me.PrintPDF.TabIndex = 6
        Me.PrintPDF.Text = "Print PDF"
        Me.PrintPDF.UseVisualStyleBackColor = True
        '
        'ScreenShot
        '
        Me.ScreenShot.Location = New System.Drawing.Point(1070, 1)
        Me.ScreenShot.Name = "ScreenShot"
        Me.ScreenShot.Size = New System.Drawing.Size(90, 25)
        Me.ScreenShot.TabIndex = 5
        Me.ScreenShot.Text = "Screen Shot"
        Me.ScreenShot.UseVisualStyleBackColor = True
        '
        'YMax_TXT
        '
        Me.YMax_TXT.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.YMax_TXT.Location = New System.Drawing.Point(178, 2)
        Me.YMax_TXT.Name = "YMax_TXT"
        Me.YMax_TXT.Size = New System.Drawing.Size(77, 22)
        Me.YMax_TXT.TabIndex = 4
        Me.YMax_TXT.Text = "10"
        Me.YMax_TXT.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'YMin_TXT
        '
        Me.YMin_TXT.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.YMin_TXT.Location = New System.Drawing.Point(51, 2)
        Me.YMin_TXT.Name = "YMin_TXT"
        Me.YMin_TXT.Size = New System.Drawing.Size(68, 22)
        Me.YMin_TXT.TabIndex = 3
        Me.YMin_TXT.Text = "10"
        Me.YMin_TXT.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.Location = New System.Drawing.Point(136, 6)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(41, 15)
        Me.Label21.TabIndex = 2
        Me.Label21.Text = "Y MAX"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(11, 6)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(39, 15)
        Me.Label17.TabIndex = 1
        Me.Label17.Text = "Y MIN"
        '
        'LoadDataLogForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1164, 641)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.CustomPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "LoadDataLogForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Logged data visualization"
        Me.CustomPanel1.ResumeLayout(False)
        Me.CustomPanel1.PerformLayout()
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CustomPanel1 As CustomPanelControl.CustomPanel
    Friend WithEvents TimeLBL As System.Windows.Forms.Label
    Friend WithEvents DateLBL As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents SerialLBL As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents HeadLBL As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents WavelengthLBL As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Chart1 As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents FileNameLBL As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents AverageLBL As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents MinLBL As System.Windows.Forms.Label
    Friend WithEvents MaxLBL As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents SampleRateLBL As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents TotalAcqTimeLBL As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents RMSLBL As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents PTPLBL As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents StandDevLBL As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents NumSamplesLBL As System.Windows.Forms.Label
    Friend WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents LineShape3 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents LineShape2 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents LineShape1 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents RMSSelLBL As System.Windows.Forms.Label
    Friend WithEvents PTPSelLBL As System.Windows.Forms.Label
    Friend WithEvents SigmaSelLBL As System.Windows.Forms.Label
    Friend WithEvents MaxSelLBL As System.Windows.Forms.Label
    Friend WithEvents MinSelLBL As System.Windows.Forms.Label
    Friend WithEvents AverSelLBL As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents SamplesSelLBL As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents ShapeContainer2 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents LineShape4 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents LineShape5 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents LineShape6 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents LineShape7 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents CursorEndPosLBL As System.Windows.Forms.Label
    Friend WithEvents CursorStartPosLBL As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents YMax_TXT As System.Windows.Forms.TextBox
    Friend WithEvents YMin_TXT As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents ScreenShot As System.Windows.Forms.Button
    Friend WithEvents PrintPDF As System.Windows.Forms.Button
    Friend WithEvents ZoomOut As System.Windows.Forms.Button
    Friend WithEvents ZoomIN As System.Windows.Forms.Button
End Class
