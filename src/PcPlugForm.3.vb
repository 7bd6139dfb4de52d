Imports System.Globalization

Partial Public Class PcPlugForm
    Inherits System.Windows.Forms.Form

#Region "Gains and ranges"

    ''' <summary>
    ''' The range is the meter's own (its *X1D: gain): the reader converts at that gain and the
    ''' matching range box is checked.
    ''' </summary>
    Public Sub SetGainRanges()
        PcPlugSamples1.SelectedGain = SelectedGain
        Range1.Checked = SelectedGain = 1
        Range100.Checked = SelectedGain = 10
    End Sub

    ''' <summary>
    ''' The range captions give the full scale of each gain in the unit of the measure mode.
    ''' </summary>
    Public Sub SetGainsOnMeasureMode()
        Dim FullScale As Double = Math.Round(If(MeasureMode = 2, PcPlugEEPROM1.FSSCJ, PcPlugEEPROM1.FSSCH) * MultiplyFactor / _area, 3)
        Range1.Text = "0 - " & FullScale & " " & MeasureUnitPrefix & MeasureUnit
        Range100.Text = "0 - " & FullScale / 10 & " " & MeasureUnitPrefix & MeasureUnit
    End Sub

    ''' <summary>
    ''' The maxima scale with MultiplyFactor and are divided by _area, rounded to one decimal.
    ''' </summary>
    Public Sub SetCTRLSMaxRanges()
        TrendGraph.YMinRealD = 0
        TrendGraph.YMinVisualD = 0
        TrendGraph.YMin_TXTBX.Text = 0

        Number.SlideMaxlabel = (Math.Round((PcPlugEEPROM1.FSSCH * _RangesMulFact * MultiplyFactor / _area), 1)) & ""
        Number.SlideMax = Math.Round((PcPlugEEPROM1.FSSCH * _RangesMulFact * MultiplyFactor / _area), 1)
        Number.SlideMin = 0
        Number.SlideMinLabel = "0"

        TrendGraph.YMaxRealD = Math.Round((PcPlugEEPROM1.FSSCH * MultiplyFactor / _area), 1)
        TrendGraph(_RangesMulFact) = Math.Round((PcPlugEEPROM1.FSSCH * _RangesMulFact * MultiplyFactor / _area), 1)
        NeedleGraph1.Max = Math.Round((PcPlugEEPROM1.FSSCH * _RangesMulFact * MultiplyFactor / _area), 1)
        TrendGraph.YMax_TXTBX.Text = TrendGraph(_RangesMulFact).ToString(CultureInfo.InvariantCulture)
    End Sub

    ''' <summary>
    ''' Each control is checked for Nothing so this can run before the controls exist.
    ''' </summary>
    Public Sub DefineMeasurementUnit()
        If Not Number Is Nothing Then Number.MeasureUnit = MeasureUnitPrefix & MeasureUnit
        If Not Graphnumber Is Nothing Then Graphnumber.MeasureUnit = MeasureUnitPrefix & MeasureUnit
        If Not StatisticsCTRL1 Is Nothing Then StatisticsCTRL1.MeasureUnit = MeasureUnitPrefix & MeasureUnit
        If Not DataLogging1 Is Nothing Then DataLogging1.MeasurementUnit = MeasureUnitPrefix & MeasureUnit
        If Not EnergyFitChart Is Nothing Then EnergyFitChart.MeasureUnit = MeasureUnitPrefix & MeasureUnit
        If Not TrendGraph Is Nothing Then TrendGraph.MeasureUnit = MeasureUnitPrefix & MeasureUnit
        If Not NeedleGraph1 Is Nothing Then NeedleGraph1.MeasureUnit = MeasureUnitPrefix & MeasureUnit
    End Sub

    Public Sub DefineDecimals()
        Decimals = "#0.000"
        Number.Precision = Decimals
        StatisticsCTRL1.Precision = Decimals
        Graphnumber.Precision = Decimals
        NeedleGraph1.Precision = Decimals
        EnergyFitChart.Precision = Decimals
    End Sub

#End Region

#Region "Displays"

    ''' <summary>
    ''' The displays fill Panel2; Graphnumber, the statistics and the thermometer take the three
    ''' columns of TableLayoutPanel1.
    ''' </summary>
    Public Sub SetDisplayCTRLS()
        SetCTRLSMaxRanges()

        SplitContainer1.Panel2.Controls.Add(Number)
        Number.Dock = DockStyle.Fill

        TrendGraph.Y_Title = "Power"
        MeasureUnit = "W"
        SplitContainer1.Panel2.Controls.Add(TrendGraph)
        TrendGraph.Dock = DockStyle.Fill
        TrendGraph.Precision = Decimals

        SplitContainer1.Panel2.Controls.Add(EnergyFitChart)
        EnergyFitChart.Dock = DockStyle.Fill
        SplitContainer1.Panel2.Controls.Add(NeedleGraph1)
        NeedleGraph1.Dock = DockStyle.Fill

        TableLayoutPanel1.Controls.Add(StatisticsCTRL1, 1, 0)
        StatisticsCTRL1.Dock = DockStyle.Fill
        TableLayoutPanel1.Controls.Add(Graphnumber, 0, 0)
        Graphnumber.Dock = DockStyle.Fill
        TableLayoutPanel1.Controls.Add(Thermo2, 2, 0)
        Thermo2.Dock = DockStyle.Fill

        Number.Visible = False
        TrendGraph.Visible = False
        EnergyFitChart.Visible = False
        NeedleGraph1.Visible = False

        SetDisplayVisible()
    End Sub

    Public Sub ChangeDisplayMode(ByVal DisplayMode As Integer)
        Me.DisplayMode = DisplayMode
        SetDisplayVisible()
    End Sub

    ''' <summary>
    ''' Power reads continuously in W; energy (J) and FIT give one reading per pulse, taken by
    ''' FitAcquisitionTimer. The needle shows power only.
    ''' </summary>
    Public Sub ChangeMeasureMode(ByVal Mode As Integer)
        MeasureMode = Mode
        MeasureUnit = If(Mode = 2, "J", "W")
        TrendGraph.Y_Title = If(Mode = 2, "Energy", "Power")
        EnergyFitChart.Y_Title = If(Mode = 2, "Energy", "Power")
        FitAcquisitionTimer.Enabled = Mode <> 1
        FitMeasureDoneFlag = False
        LastEnergyFITValue1.samplevalue = 0
        Number.NumericValue = 0
        Number.NumericSlideVal = 0
        Graphnumber.NumericValue = 0
        NeedleCHKBX.Enabled = Mode = 1
        If Mode <> 1 And DisplayMode = 3 Then NumberCHKBX_Click(NumberCHKBX, EventArgs.Empty)
        SetCTRLSMaxRanges()
        StatisticsCTRL1.ResetDisplay()
        StatisticsCTRL1.ResetValues()
        SetDisplayVisible()
    End Sub

    ''' <summary>
    ''' Shows the display of DisplayMode (1 number, 2 trend, 3 needle). The thermometer column is
    ''' closed without a thermistor.
    ''' </summary>
    Public Sub SetDisplayVisible()
        If Not Termi Then
            TableLayoutPanel1.ColumnStyles(2).Width = 0
        Else
            TableLayoutPanel1.ColumnStyles(2).Width = 75
        End If

        If DisplayMode = 1 Then
            Number.Visible = True
            Number.SetLines()
            TrendGraph.Visible = False
            EnergyFitChart.Visible = False
            Graphnumber.Visible = False
            NeedleGraph1.Visible = False
            ' With Graphnumber hidden, the statistics take its column too.
            TableLayoutPanel1.SetCellPosition(StatisticsCTRL1, New TableLayoutPanelCellPosition(0, 0))
            TableLayoutPanel1.SetColumnSpan(StatisticsCTRL1, 2)
        End If

        If DisplayMode = 2 And MeasureMode = 1 Then
            TableLayoutPanel1.SetCellPosition(StatisticsCTRL1, New TableLayoutPanelCellPosition(1, 0))
            TableLayoutPanel1.SetColumnSpan(StatisticsCTRL1, 1)
            Number.Visible = False
            EnergyFitChart.Visible = False
            TrendGraph.Visible = True
            Graphnumber.Visible = True
            NeedleGraph1.Visible = False

            TrendGraph.YMinRealD = 0
            TrendGraph.X_Min = 0
            TrendGraph.AutosizeCHBX.Checked = formSettings.GraphAutosizeCHBX
            ' A negative saved index means no interval was stored; index 4 is used instead.
            If formSettings.XCMBOXIndex < 0 Then formSettings.XCMBOXIndex = 4
            TrendGraph.XXIntervalCMBOX.SelectedIndex = formSettings.XCMBOXIndex
            TrendGraph.ResetGraphBTN.PerformClick()
            Graphnumber.BringToFront()
            TrendGraph.BringToFront()
        End If

        ' In energy and FIT modes the trend view is the chart of one point per pulse.
        If DisplayMode = 2 And (MeasureMode = 2 Or MeasureMode = 3) Then
            TableLayoutPanel1.SetCellPosition(StatisticsCTRL1, New TableLayoutPanelCellPosition(1, 0))
            TableLayoutPanel1.SetColumnSpan(StatisticsCTRL1, 1)
            Number.Visible = False
            EnergyFitChart.Visible = True
            TrendGraph.Visible = False
            Graphnumber.Visible = True
            NeedleGraph1.Visible = False

            EnergyFitChart.AutosizeCHBX.Checked = formSettings.EnergyGraphAutosizeCHBX
            EnergyFitChart.X_Max = Convert.ToInt16(formSettings.EnergyGraphXmax)
            EnergyFitChart.X_Min = Convert.ToInt16(formSettings.EnergyGraphXmin)
            EnergyFitChart.ResetGraphBTN.PerformClick()
            Graphnumber.BringToFront()
            EnergyFitChart.BringToFront()
        End If

        If DisplayMode = 3 And MeasureMode = 1 Then
            TableLayoutPanel1.SetCellPosition(StatisticsCTRL1, New TableLayoutPanelCellPosition(0, 0))
            TableLayoutPanel1.SetColumnSpan(StatisticsCTRL1, 2)
            Number.Visible = False
            EnergyFitChart.Visible = False
            TrendGraph.Visible = False
            Graphnumber.Visible = False
            NeedleGraph1.Visible = True
        End If
        Application.DoEvents()
    End Sub

#End Region

#Region "Acquisition"

    Private Sub TimerAcquisition_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerAcquisition.Tick
        UpdateDisplay()
    End Sub

    ''' <summary>
    ''' Overflow and a hot head hide the reading; otherwise the latest sample, scaled and divided by
    ''' the beam area, goes to the display of DisplayMode and to the logger.
    ''' </summary>
    Private Sub UpdateDisplay()
        StatisticsCTRL1.Area = _area

        If PcPlugSamples1.Overflow = True Then
            Number.NumericValueLBL.Text = "-----"
            Graphnumber.NumValueLBL.Text = "-----"
            Number.NumericSlideVal = 9999999
            StatisticsCTRL1.OverflowLBL.Text = "OVERFLOW!!"
            StatisticsCTRL1.OverflowLBL.Visible = True
            StatisticsCTRL1.OverflowLBL.BringToFront()
            DataLogging1.OverFlowAlarm = True
            Exit Sub
        End If

        If PcPlugSamples1.Cool = True Then
            Number.NumericValueLBL.Text = "-----"
            Graphnumber.NumValueLBL.Text = "-----"
            Number.NumericSlideVal = 9999999
            StatisticsCTRL1.OverflowLBL.Text = "COOL HEAD!!"
            StatisticsCTRL1.OverflowLBL.Visible = True
            StatisticsCTRL1.OverflowLBL.BringToFront()
            PanelCOOL.Visible = True
            COOL_LBL.Visible = True
            PanelCOOL.BringToFront()
            DataLogging1.CoolAlarm = True
            Exit Sub
        End If

        PanelCOOL.Visible = False
        DataLogging1.OverFlowAlarm = False
        DataLogging1.CoolAlarm = False
        StatisticsCTRL1.OverflowLBL.Visible = False

        Number.Precision = Decimals
        Graphnumber.Precision = Decimals
        NeedleGraph1.Precision = Decimals
        TrendGraph.Precision = Decimals
        DataLogging1.Precision = Decimals
        ' -999 is logged in place of a temperature without a thermistor.
        If Termi Then
            DataLogging1.Temperature = PcPlugSamples1.Temperature
            Thermo2.Value = PcPlugSamples1.Temperature
            TrendGraph.Temp = PcPlugSamples1.Temperature
        Else
            DataLogging1.Temperature = -999
        End If
        DataLogging1.Gain = SelectedGain

        If MeasureMode = 1 Then
            Dim DoStore As Boolean = False
            Dim Sample As Double = PcPlugSamples1.Sample * MultiplyFactor / _area

            ' With AverageVal in (0, 99], AverageListCount samples are averaged into one.
            If AverageVal > 0.0 And AverageVal <= 99.0 And AverageList.Count < AverageListCount Then
                AverageList.Add(Sample)
            End If
            If AverageVal > 0.0 And AverageVal <= 99.0 And AverageList.Count = AverageListCount Then
                SampleDEF = AverageList.Average
                AverageList.Clear()
                DoStore = True
            End If
            If AverageVal = 0.0 Then
                SampleDEF = Sample
                DoStore = True
            End If

            If DoStore = True Then
                ' The logger applies the scale factor itself.
                DataLogging1.Sample = SampleDEF / MultiplyFactor
                If DisplayMode = 1 Then
                    Number.NumericValue = SampleDEF
                    Number.NumericSlideVal = SampleDEF * _SlideMultFact
                ElseIf DisplayMode = 2 Then
                    TrendGraph.Sample = SampleDEF
                    Graphnumber.NumericValue = SampleDEF
                    Number.NumericValue = SampleDEF
                ElseIf DisplayMode = 3 Then
                    NeedleGraph1.NeedleValue(CInt(SampleMultiplyFactor)) = SampleDEF
                End If
            End If
        End If

        StatisticsCTRL1.Precision = Decimals
        If Termi Then
            StatisticsCTRL1.Temperature = PcPlugSamples1.Temperature
        Else
            StatisticsCTRL1.Temperature = -999
        End If
        StatisticsCTRL1.Gain = SelectedGain
    End Sub

    ''' <summary>
    ''' The meter sets its measure bit while it takes a pulse; when the bit clears, its reading is
    ''' that pulse's energy, shown, charted, counted and logged once.
    ''' </summary>
    Private Sub FitAcquisitionTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FitAcquisitionTimer.Tick
        If PcPlugSamples1.MeasureRunning Then
            FitMeasureDoneFlag = True
        ElseIf FitMeasureDoneFlag Then
            FitMeasureDoneFlag = False
            LastEnergyFITValue1.samplevalue = PcPlugSamples1.Sample * MultiplyFactor / _area
            LastEnergyFITValue1.gain = SelectedGain
            Number.NumericValue = LastEnergyFITValue1.samplevalue
            Number.NumericSlideVal = LastEnergyFITValue1.samplevalue
            Graphnumber.NumericValue = LastEnergyFITValue1.samplevalue
            EnergyFitChart.Sample = LastEnergyFITValue1.samplevalue
            StatisticsCTRL1.StatLastSample = PcPlugSamples1.Sample
            DataLogging1.Sample = PcPlugSamples1.Sample / _area
        End If
    End Sub

#End Region

#Region "Serial commands"

    ''' <summary>
    ''' One exchange through the sample reader's lock: the reply is what the meter queued within 50 ms.
    ''' </summary>
    Public Function SendSerialCommand(ByVal Command As String) As String
        Return PcPlugSamples1.AccessBlockCOM(Command, Command.Length)
    End Function

    Public Sub StartReadingData()
        TimerAcquisition.Enabled = True
        PcPlugSamples1.StartReading()
    End Sub

    Public Sub StopReadingData()
        PcPlugSamples1.StopReading()
        TimerAcquisition.Enabled = False
    End Sub

#End Region

End Class
