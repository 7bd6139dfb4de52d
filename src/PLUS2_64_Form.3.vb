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
        CheckCalibrationDue()
    End Sub

    ''' <summary>
    ''' The mode follows the POWER / ENERGY / FIT box that is down, power when none is (at start):
    ''' energy reads in J, power and FIT in W (per cm2 with a beam area). Energy and FIT show the LED.
    ''' </summary>
    Private Sub SetMeasurementMode()
        If Not (EnergyCHBX.Checked Or FitCHBX.Checked) Then PowerCHBX.Checked = True
        MeasureMode = If(PowerCHBX.Checked, 1, If(EnergyCHBX.Checked, 2, 3))
        MeasureUnit = If(MeasureMode = 2, "J", "W") & If(BeamCircularCHBX.Checked Or BeamRectCHBX.Checked, "/cm2", "")
        Number.EnergyLed1.Visible = MeasureMode <> 1
        Graphnumber.EnergyLed1.Visible = MeasureMode <> 1
        FitAcquisitionTimer.Enabled = MeasureMode = 3
    End Sub

    ''' <summary>
    ''' The three boxes act as radio buttons; the reader restarts in the mode chosen.
    ''' </summary>
    Private Sub PowerCHBX_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PowerCHBX.Click, EnergyCHBX.Click, FitCHBX.Click
        PowerCHBX.Checked = False
        EnergyCHBX.Checked = False
        FitCHBX.Checked = False
        sender.Checked = True
        StopReadingData()
        SetMeasurementMode()
        If MeasureMode = 1 Then SendSerialCommand("*POWER:")
        If MeasureMode = 3 Then SendSerialCommand("*FIT:")
        SetCTRLSMaxRanges()
        SetDisplayVisible()
        StatisticsCTRL1.ResetDisplay()
        StatisticsCTRL1.ResetValues()
        StartReadingData(True)
    End Sub

    ''' <summary>
    ''' The calibration due date from the EEPROM ("dd/mm/yyyy"); once passed, "Calibration Expired"
    ''' blinks in the status bar unless "Don't remember me again" is ticked.
    ''' </summary>
    Private Sub CheckCalibrationDue()
        CalDueLBL.Text = Plus2_64_EEPROM1.CALDU
        currentDate = Date.Today
        afterdate = Date.ParseExact(CalDueLBL.Text, "dd/MM/yyyy", CultureInfo.InvariantCulture)
        caldudateexpired = currentDate > afterdate
        CalDueCHBX_CheckedChanged(CalDueCHBX, EventArgs.Empty)
    End Sub

    Private Sub CalDueCHBX_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CalDueCHBX.CheckedChanged
        CalDueExpiredLBL64.Visible = caldudateexpired And Not CalDueCHBX.Checked
        Timer4.Enabled = CalDueExpiredLBL64.Visible
    End Sub

    Private Sub Timer4_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer4.Tick
        CalDueExpiredLBL64.BackColor = If(CalDueExpiredLBL64.BackColor = SystemColors.Control, Color.FromArgb(247, 156, 66), SystemColors.Control)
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
    ''' The four boxes act as radio buttons; their order gives display modes 1 to 4 (bars are hidden).
    ''' </summary>
    Private Sub NumberCHKBX_Click(ByVal sender As Object, ByVal e As EventArgs) Handles NumberCHKBX.Click, TrendCHKBX.Click, NeedleCHKBX.Click, BarsCHKBX.Click
        Dim Boxes() As CheckBox = {NumberCHKBX, TrendCHKBX, NeedleCHKBX, BarsCHKBX}
        For Each Box In Boxes
            Box.Checked = False
        Next
        sender.Checked = True
        DisplayMode = Array.IndexOf(Boxes, sender) + 1
        SetDisplayVisible()
    End Sub

    ''' <summary>
    ''' As CalorimetroForm: 1 number, 2 trend (the energy chart in energy and FIT), 3 needle (power
    ''' only). The thermometer's column closes without a thermistor.
    ''' </summary>
    Private Sub SetDisplayVisible()
        TableLayoutPanel1.ColumnStyles(2).Width = If(Termi, 75, 0)
        Dim Trend As Boolean = DisplayMode = 2
        ' Energy and FIT have no needle: their value shows on the number.
        Number.Visible = DisplayMode = 1 Or (DisplayMode = 3 And MeasureMode <> 1)
        TrendGraph.Visible = Trend And MeasureMode = 1
        EnergyFitChart.Visible = Trend And MeasureMode <> 1
        NeedleGraph1.Visible = DisplayMode = 3 And MeasureMode = 1
        Graphnumber.Visible = Trend
        If DisplayMode = 1 Then Number.SetLines()
        If Trend And MeasureMode = 1 Then
            TrendGraph.AutosizeCHBX.Checked = formSettings.GraphAutosizeCHBX
            If formSettings.XCMBOXIndex < 0 Then formSettings.XCMBOXIndex = 4
            TrendGraph.XXIntervalCMBOX.SelectedIndex = formSettings.XCMBOXIndex
            TrendGraph.ResetGraphBTN.PerformClick()
        ElseIf Trend Then
            EnergyFitChart.AutosizeCHBX.Checked = formSettings.EnergyGraphAutosizeCHBX
            EnergyFitChart.X_Max = Convert.ToInt16(formSettings.EnergyGraphXmax)
            EnergyFitChart.X_Min = Convert.ToInt16(formSettings.EnergyGraphXmin)
            EnergyFitChart.ResetGraphBTN.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' As Plus2FORMOLD: Enter sets the average time, 0 (off) or 0.2 to 99 s; the power shown is then
    ''' the mean of the readings of that time.
    ''' </summary>
    Private Sub AverageTXT_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles AverageTXT.KeyPress
        e.Handled = onlyNumbers2(e.KeyChar)
        If Asc(e.KeyChar) = 13 And Not String.IsNullOrWhiteSpace(AverageTXT.Text) Then
            Try
                AverageVal = Double.Parse(AverageTXT.Text.Replace(",", "."), NumberStyles.Float, CultureInfo.InvariantCulture)
                AverageList.Clear()
                If AverageVal = 0 Then
                    AverageLBL64.Visible = False
                    ToolStripSeparator9.Visible = False
                    AverageLBL64.BackColor = Color.LightSteelBlue
                    AverageLBL64.Text = "Average: -- s"
                ElseIf AverageVal >= 0.2 And AverageVal <= 99 Then
                    AverageLBL64.Visible = True
                    ToolStripSeparator9.Visible = True
                    AverageLBL64.BackColor = Color.FromArgb(247, 156, 66)
                    AverageLBL64.Text = "Average: " & AverageVal & " s"
                    AverageListCount = Math.Ceiling(AverageVal * 1000 / TimerAcquisition.Interval)
                    TrendGraph.Average = True
                Else
                    AverageLBL64.Text = "0"
                    AverageVal = 0
                    MessageBox.Show("Average time must be between 0.2s and 99s", "ERROR!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            Catch ex As Exception
                MessageBox.Show("Not a number")
                AverageLBL64.Text = "0"
                AverageVal = 0
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The EEPROM view opens only when the password dialog returns OK.
    ''' </summary>
    Private Sub EEPROMBTN_Click(ByVal sender As Object, ByVal e As EventArgs) Handles EEPROMBTN.Click
        If EEPROM_PW.ShowDialog() = DialogResult.OK Then EEPROMForm.ShowDialog()
    End Sub

    ''' <summary>
    ''' As LoadDataLogForm: the window as it is on screen, saved as a bitmap where the user chooses.
    ''' </summary>
    Private Sub ScreenShotBTN_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ScreenShotBTN.Click
        Dim ScreenShotbmp As New Bitmap(Bounds.Width, Bounds.Height)
        Using g As Graphics = Graphics.FromImage(ScreenShotbmp)
            g.CopyFromScreen(Bounds.Location, Point.Empty, Bounds.Size)
        End Using
        Dim fdlg As New SaveFileDialog With {.Filter = "BMP Files (*.bmp*)|*.bmp", .OverwritePrompt = True, .InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments}
        If fdlg.ShowDialog() = DialogResult.OK AndAlso fdlg.FileName <> "" Then ScreenShotbmp.Save(fdlg.FileName, Imaging.ImageFormat.Bmp)
        ScreenShotbmp.Dispose()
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
            Dim Sample As Double = Plus2_64_Samples1.Sample * MultiplyFactor * SampleMultiplyFactor / _area
            ' With an average time set, the mean is shown each time enough readings came.
            If AverageVal > 0 Then AverageList.Add(Sample)
            If AverageVal > 0 And AverageList.Count < AverageListCount Then Exit Sub
            SampleDEF = If(AverageVal > 0, AverageList.Average, Sample)
            AverageList.Clear()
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
    ''' In FIT mode the power on the head shows twice a second until a FIT result is held (red LED).
    ''' </summary>
    Private Sub FitAcquisitionTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles FitAcquisitionTimer.Tick
        If Number.EnergyLed1.BackColor = Color.Red Then Exit Sub
        Number.NumericValue = Plus2_64_Samples1.FITActualSample * MultiplyFactor / _area
        Graphnumber.NumericValue = Plus2_64_Samples1.FITActualSample * MultiplyFactor / _area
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
