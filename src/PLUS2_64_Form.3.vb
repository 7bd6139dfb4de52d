Imports System.Globalization

Partial Public Class PLUS2_64_Form
    Inherits System.Windows.Forms.Form

    ' The range the display is scaled for: 1, 10 or 100, in auto range the reader's gain.
    Private RangeShown As Integer = 0

#Region "64 PLUS EEPROM AND MEASURE SET-UP"
    ''' <summary>
    ''' Reads every EEPROM value once, moving the progress bar, then keeps them (EEPROMRead), so no
    ''' later read talks to the meter while it streams. A PD head (KEFUN 9) also has its PDS table.
    ''' The reader gets its calibration; the wavelength menu and the EEPROM view are filled.
    ''' </summary>
    Private Sub ReadEEPROM()
        Dim Fields = GetType(PLUS2_64_EEPROM).GetProperties().Where(Function(p) Not p.CanWrite AndAlso p.GetIndexParameters().Length = 0 AndAlso Not p.PropertyType.IsArray).ToList()
        ReadingEEPROMProgBar.Maximum = Fields.Count
        For Each Field In Fields
            Field.GetValue(Plus2_64_EEPROM1)
            ReadingEEPROMProgBar.Value += 1
            Application.DoEvents()
        Next
        If Plus2_64_EEPROM1.KEFUN = 9 Then
            howmanyPDlambdas = Plus2_64_EEPROM1.LambdaCoefficientsPD.GetLength(0)
            For i = 0 To howmanyPDlambdas - 1
                CallByName(Plus2_64_EEPROM1, "PDSXXX", CallType.Get, i)
            Next
            LambdaCoeffArrayPD = Plus2_64_EEPROM1.LambdaCoefficientsPD
        End If
        LambdaCoeffArray = Plus2_64_EEPROM1.LambdaCoefficients
        Plus2_64_EEPROM1.EEPROMRead = True

        With Plus2_64_Samples1
            .PowerSensibility = Plus2_64_EEPROM1.WSENS
            .EnergySensibility = Plus2_64_EEPROM1.JSENS
            .EnergyThreshold = Plus2_64_EEPROM1.STHEJ
            .FullScalePower = Plus2_64_EEPROM1.FSSCH
            .FSSCH = Plus2_64_EEPROM1.FSSCH
            .PNOMW = Plus2_64_EEPROM1.PNOMW
            .COTEB = Plus2_64_EEPROM1.COTEB
            .T1 = Plus2_64_EEPROM1.T1
            .T2 = Plus2_64_EEPROM1.T2
            .T3 = Plus2_64_EEPROM1.T3
            .KDER1 = Plus2_64_EEPROM1.KDER1
            .KDER2 = Plus2_64_EEPROM1.KDER2
            .KDER3 = Plus2_64_EEPROM1.KDER3
            .FITThreshold = Plus2_64_EEPROM1.STHFW
            .FITWaitForMeas = Plus2_64_EEPROM1.WTFIT
            .FITMeasureTime = Plus2_64_EEPROM1.MTFIT
            .FITInibitTime = Plus2_64_EEPROM1.HOFTF
        End With
        EEPROMForm.EEPROM = Plus2_64_EEPROM1
        SetLambdaSlideMenu()
    End Sub

    ''' <summary>
    ''' The window starts measuring power.
    ''' </summary>
    Private Sub SetMeasurementMode()
        MeasureMode = 1
        PowerCHBX.Checked = True
        MeasureUnit = "W"
    End Sub

    ''' <summary>
    ''' The range buttons show their full scale: x1 ten times FSSCH, x10 FSSCH, x100 a tenth of it,
    ''' in mW, the unit the x100 range reads in. The window starts in auto range (the settings'
    ''' default).
    ''' </summary>
    Private Sub SetGainRanges()
        Dim FS As Double = Plus2_64_EEPROM1.FSSCH
        _RangesMeasUnitPrefix100 = "m"
        _RangesMulFact100 = 1000
        Range1.Text = "0 - " & FS * 10 & " W"
        Range10.Text = "0 - " & FS & " W"
        Range100.Text = "0 - " & FS / 10 * _RangesMulFact100 & " " & _RangesMeasUnitPrefix100 & "W"
        RangeAuto.Checked = True
        ChangeRange(2)
    End Sub

    ''' <summary>
    ''' Range 1, 10, 100 or 2 (auto) for the reader and the displays.
    ''' </summary>
    Private Sub ChangeRange(ByVal Range As Integer)
        Gain = Range
        SelectedGain = Range
        Plus2_64_Samples1.SelectedGain = Range
        SetGainsOnMeasureMode()
        SetCTRLSMaxRanges()
    End Sub

    ''' <summary>
    ''' In power the x100 range (fixed, or the one auto range is on) reads in mW, the others in W;
    ''' energy and FIT, which pick their channel themselves, read in J and W.
    ''' </summary>
    Private Sub SetGainsOnMeasureMode()
        RangeShown = If(Gain = 2, Plus2_64_Samples1.AutoGain, Gain)
        If MeasureMode = 1 And RangeShown = 100 Then
            MeasureUnitPrefix = _RangesMeasUnitPrefix100
            SampleMultiplyFactor = _RangesMulFact100
        Else
            MeasureUnitPrefix = _RangesMeasUnitPrefix
            SampleMultiplyFactor = _RangesMulFact
        End If
        DefineMeasurementUnit()
    End Sub

    ''' <summary>
    ''' The scales (slide, needle, trend) end at the full scale of the range shown, in the unit
    ''' shown, with the scale factor and over the beam area; energy ends at FSSCJ.
    ''' </summary>
    Private Sub SetCTRLSMaxRanges()
        Dim FullScale As Double = If(MeasureMode = 2, Plus2_64_EEPROM1.FSSCJ, Plus2_64_EEPROM1.FSSCH * 10 / RangeShown * SampleMultiplyFactor)
        FullScale = Math.Round(FullScale * MultiplyFactor / _area, 1)

        TrendGraph.YMinRealD = 0
        TrendGraph.YMinVisualD = 0
        TrendGraph.YMin_TXTBX.Text = 0

        Number.SlideMaxlabel = FullScale & ""
        Number.SlideMax = FullScale
        Number.SlideMin = 0
        Number.SlideMinLabel = "0"

        TrendGraph.YMaxRealD = FullScale / SampleMultiplyFactor
        TrendGraph(SampleMultiplyFactor) = FullScale
        NeedleGraph1.Max = FullScale
        TrendGraph.YMax_TXTBX.Text = TrendGraph(SampleMultiplyFactor).ToString(CultureInfo.InvariantCulture)
    End Sub

    Private Sub DefineMeasurementUnit()
        Dim Unit As String = MeasureUnitPrefix & MeasureUnit
        Number.MeasureUnit = Unit
        Graphnumber.MeasureUnit = Unit
        StatisticsCTRL1.MeasureUnit = Unit
        DataLogging1.MeasurementUnit = Unit
        EnergyFitChart.MeasureUnit = Unit
        TrendGraph.MeasureUnit = Unit
        NeedleGraph1.MeasureUnit = Unit
    End Sub

    Private Sub DefineDecimals()
        Decimals = "#0.000"
        Number.Precision = Decimals
        Graphnumber.Precision = Decimals
        StatisticsCTRL1.Precision = Decimals
        NeedleGraph1.Precision = Decimals
        EnergyFitChart.Precision = Decimals
        DataLogging1.Precision = Decimals
    End Sub
#End Region

#Region "64 PLUS DISPLAYS"
    ''' <summary>
    ''' The number, trend, energy chart and needle share the lower panel; the upper row holds the
    ''' small number (column 0), the statistics (1) and the thermometer (2).
    ''' </summary>
    Private Sub SetDisplayCTRLS()
        For Each Display As Control In {Number, TrendGraph, EnergyFitChart, NeedleGraph1}
            SplitContainer1.Panel2.Controls.Add(Display)
            Display.Dock = DockStyle.Fill
            Display.Visible = False
        Next
        TrendGraph.Y_Title = "Power"
        TableLayoutPanel1.Controls.Add(Graphnumber, 0, 0)
        TableLayoutPanel1.Controls.Add(StatisticsCTRL1, 1, 0)
        TableLayoutPanel1.Controls.Add(Thermo2, 2, 0)
        For Each Display As Control In {Graphnumber, StatisticsCTRL1, Thermo2}
            Display.Dock = DockStyle.Fill
        Next
        SetDisplayVisible()
    End Sub

    ''' <summary>
    ''' As CalorimetroForm: 1 number, 2 trend (the energy chart in energy and FIT), 3 needle (power
    ''' only). The thermometer's column closes without a thermistor.
    ''' </summary>
    Private Sub SetDisplayVisible()
        TableLayoutPanel1.ColumnStyles(2).Width = If(Termi, 75, 0)
        Dim Trend As Boolean = DisplayMode = 2
        Number.Visible = DisplayMode = 1
        TrendGraph.Visible = Trend And MeasureMode = 1
        EnergyFitChart.Visible = Trend And MeasureMode <> 1
        NeedleGraph1.Visible = DisplayMode = 3 And MeasureMode = 1
        Graphnumber.Visible = Trend
        ' Without the small number the statistics take its column too.
        TableLayoutPanel1.SetCellPosition(StatisticsCTRL1, New TableLayoutPanelCellPosition(If(Trend, 1, 0), 0))
        TableLayoutPanel1.SetColumnSpan(StatisticsCTRL1, If(Trend, 1, 2))
        If DisplayMode = 1 Then Number.SetLines()
        If Trend And MeasureMode = 1 Then
            TrendGraph.AutosizeCHBX.Checked = plus2formSettings.GraphAutosizeCHBX
            If plus2formSettings.XCMBOXIndex < 0 Then plus2formSettings.XCMBOXIndex = 4
            TrendGraph.XXIntervalCMBOX.SelectedIndex = plus2formSettings.XCMBOXIndex
            TrendGraph.ResetGraphBTN.PerformClick()
        ElseIf Trend Then
            EnergyFitChart.AutosizeCHBX.Checked = plus2formSettings.EnergyGraphAutosizeCHBX
            EnergyFitChart.X_Max = Convert.ToInt16(plus2formSettings.EnergyGraphXmax)
            EnergyFitChart.X_Min = Convert.ToInt16(plus2formSettings.EnergyGraphXmin)
            EnergyFitChart.ResetGraphBTN.PerformClick()
        End If
    End Sub
#End Region

#Region "64 PLUS ACQUISITION"
    ''' <summary>
    ''' As CalorimetroForm.UpdateDisplay for this reader: overflow and cool show dashes (cool also
    ''' its panel), else the power (scaled, over the area) goes to the display in use; energy and
    ''' FIT values come with the reader's LED events.
    ''' </summary>
    Private Sub TimerAcquisition_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles TimerAcquisition.Tick
        StatisticsCTRL1.Area = _area
        ' Auto range moved the reader's gain: unit, scales and offset follow.
        If Gain = 2 And Plus2_64_Samples1.AutoGain <> RangeShown Then
            SetGainsOnMeasureMode()
            SetCTRLSMaxRanges()
            If OffSetCHKBX.Checked Then Offset(True, True)
        End If

        DataLogging1.OverFlowAlarm = Plus2_64_Samples1.Overflow
        DataLogging1.CoolAlarm = Plus2_64_Samples1.Cool
        StatisticsCTRL1.OverflowLBL.Visible = Plus2_64_Samples1.Overflow
        PanelCOOL.Visible = Plus2_64_Samples1.Cool
        If Plus2_64_Samples1.Overflow Or Plus2_64_Samples1.Cool Then
            Number.NumericValueLBL.Text = "-----"
            Graphnumber.NumValueLBL.Text = "-----"
            Number.NumericSlideVal = 9999999
            If Plus2_64_Samples1.Cool Then PanelCOOL.BringToFront()
            StatisticsCTRL1.OverflowLBL.BringToFront()
            Exit Sub
        End If

        Number.Precision = Decimals
        Graphnumber.Precision = Decimals
        NeedleGraph1.Precision = Decimals
        StatisticsCTRL1.Precision = Decimals
        DataLogging1.Precision = Decimals
        ' -999 stands for no temperature when the head has no thermistor.
        Dim Temperature As Double = If(Termi, Plus2_64_Samples1.Temperature, -999)
        If Termi Then
            Thermo2.Value = Temperature
            TrendGraph.Temp = Temperature
        End If
        DataLogging1.Temperature = Temperature
        DataLogging1.Gain = RangeShown
        StatisticsCTRL1.Temperature = Temperature
        StatisticsCTRL1.Gain = RangeShown

        If MeasureMode = 1 Then
            SampleDEF = Plus2_64_Samples1.Sample * MultiplyFactor * SampleMultiplyFactor / _area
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
    End Sub

    ''' <summary>
    ''' The reader raises the LED events on its own thread, up to 64 times a second: the LEDs change
    ''' on the window's thread. Colour 1 green (ready), 2 red (pulse, FIT result), 3 yellow (FIT
    ''' triggered); off is grey. The energy LED going off after red ends a pulse: its energy is shown.
    ''' </summary>
    Private Sub SetLedColorEnergy(ByVal Ledcolor As Integer, ByVal LedState As Boolean)
        Dim Value As Double = Plus2_64_Samples1.Sample
        BeginInvoke(Sub()
                        If Ledcolor = 2 And Not LedState Then ShowEnergyFitValue(Value)
                        SetLed(Ledcolor, LedState)
                    End Sub)
    End Sub

    ''' <summary>
    ''' Red is raised on every sample while the FIT result is held: it is shown once.
    ''' </summary>
    Private Sub SetLedColorFIT(ByVal Ledcolor As Integer, ByVal LedState As Boolean)
        Dim Value As Double = Plus2_64_Samples1.Sample
        BeginInvoke(Sub()
                        If Ledcolor = 2 And Number.EnergyLed1.BackColor <> Color.Red Then ShowEnergyFitValue(Value)
                        SetLed(Ledcolor, LedState)
                    End Sub)
    End Sub

    Private Sub SetLed(ByVal Ledcolor As Integer, ByVal LedState As Boolean)
        Dim LedColors() As Color = {Color.Gray, Color.LimeGreen, Color.Red, Color.Yellow}
        Number.EnergyLed1.BackColor = If(LedState, LedColors(Ledcolor), Color.Gray)
        Graphnumber.EnergyLed1.BackColor = Number.EnergyLed1.BackColor
    End Sub

    ''' <summary>
    ''' One energy (J) or FIT (W) value: shown, added to the energy chart and given to the logger.
    ''' </summary>
    Private Sub ShowEnergyFitValue(ByVal Value As Double)
        LastEnergyFITValue1.samplevalue = Value * MultiplyFactor * SampleMultiplyFactor / _area
        LastEnergyFITValue1.gain = RangeShown
        Number.NumericValue = LastEnergyFITValue1.samplevalue
        Graphnumber.NumericValue = LastEnergyFITValue1.samplevalue
        EnergyFitChart.Sample = LastEnergyFITValue1.samplevalue
        DataLogging1.Sample = Value
    End Sub
#End Region

End Class
