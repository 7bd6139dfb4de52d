Imports System.Globalization
Imports System.Threading

Partial Public Class PcPlugV3Form
    Inherits System.Windows.Forms.Form

    ' The range the display is scaled for (1, 10 or 100; in auto range the reader's gain).
    Private RangeShown As Integer = 0

#Region "START-UP"

    ''' <summary>
    ''' The head part numbers, as StartForm's table. USB heads end in "U", the others are padded at
    ''' the front with "_" to the 8 characters a reply is cut to.
    ''' </summary>
    Private Sub TableInit()
        HeadPNTable.Add("PM02D12U", "PM02-12D-BB-USB")
        HeadPNTable.Add("_PM2D12U", "PM2-12D-HP-USB")
        HeadPNTable.Add("_PM5D12U", "PM5-12D-BB-USB")
        HeadPNTable.Add("PM10D20U", "PM10-20D-HP-USB")
        HeadPNTable.Add("PM30D25U", "PM30-25D-HP-USB")
        HeadPNTable.Add("PM40D25U", "PM40-25D-HP-USB")
        HeadPNTable.Add("PM2HD25U", "PM200-25D-HP-USB")
        HeadPNTable.Add("PL10D25U", "PL10-VA-25D-USB")
        HeadPNTable.Add("PM10DIFU", "PM10-12D-DF-USB")
        HeadPNTable.Add("_PM02D12", "PM02-12D-BB")
        HeadPNTable.Add("__PM2D12", "PM2-12D-HP")
        HeadPNTable.Add("__PM5D12", "PM5-12D-BB")
        HeadPNTable.Add("_PM10D20", "PM10-20D-HP")
        HeadPNTable.Add("_PM30D25", "PM30-25D-HP")
        HeadPNTable.Add("_PM40D25", "PM40-25D-HP")
        HeadPNTable.Add("_PM2HD25", "PM200-25D-HP")
        HeadPNTable.Add("_PL10D25", "PL10-VA-25D")
        HeadPNTable.Add("_PM10DIF", "PM10-12D-DF")
    End Sub

    ''' <summary>
    ''' A head name not in the table is shown as it was received.
    ''' </summary>
    Private Sub GetHeadPartNumber()
        If HeadPNTable.ContainsKey(HeadName) Then HeadPN = HeadPNTable(HeadName) Else HeadPN = HeadName
    End Sub

    ''' <summary>
    ''' As PLUS2_64_Form.Run: settings, EEPROM (with its progress bar), power mode, response time,
    ''' wavelength, ranges, then the tabs are enabled and reading starts.
    ''' </summary>
    Public Sub Run()
        ApplySettings()
        ReadEEPROM()
        ShowCalibrationDue()
        ShowFilter50()
        Thread.Sleep(500)
        Application.DoEvents()
        SetMeasurementMode()

        If MeasureMode = 1 Then SendSerialCommand("*POWER:")

        If formSettings.AccNatSelected Then
            PcPlugV3Samples1.Acceleration = False
            SendSerialCommand("*SLOW:")
            AccStatusLBL.Text = "Response Time: NATURAL"
            AccStatusLBL.BackColor = Color.FromArgb(247, 156, 66)
        Else
            PcPlugV3Samples1.Acceleration = True
            SendSerialCommand("*FAST:")
            AccStatusLBL.Text = "Response Time: ACCELERATED"
            AccStatusLBL.BackColor = Color.LightSteelBlue
        End If

        ' "-----" marks an empty user wavelength slot; only slots holding a value are enabled.
        Dim UserButtons() As CheckBox = {EditLambdaForm.UserLambdaBTN1, EditLambdaForm.UserLambdaBTN2, EditLambdaForm.UserLambdaBTN3, EditLambdaForm.UserLambdaBTN4, EditLambdaForm.UserLambdaBTN5, EditLambdaForm.UserLambdaBTN6}
        Dim UserLambdas() As String = {formSettings.UserLambda1, formSettings.UserLambda2, formSettings.UserLambda3, formSettings.UserLambda4, formSettings.UserLambda5, formSettings.UserLambda6}
        For i = 0 To 5
            UserButtons(i).Text = UserLambdas(i)
            If String.Compare(UserLambdas(i), "-----") <> 0 Then UserButtons(i).Enabled = True
        Next

        LambdaLBL.Text = formSettings.SelectedLambda & "nm"
        LambdaTXT.Text = "Wavelength: " & formSettings.SelectedLambda & "nm"
        LambdaSelected(Convert.ToInt16(formSettings.SelectedLambda))

        ' The button showing the saved wavelength is checked.
        For Each Button In UserButtons.Concat(FixedLambdaBTN_Array)
            If String.Compare(formSettings.SelectedLambda, Button.Text) = 0 Then Button.Checked = True
        Next

        SetGainRanges()
        SetCTRLSMaxRanges()
        DefineDecimals()
        DefineMeasurementUnit()

        ReadingEEPROMLBL.Visible = False
        ReadingEEPROMProgBar.Visible = False
        MainTabCTRL.Enabled = True

        StartReadingData(True)
        SetDisplayCTRLS()
        ChangeStatMode(StatMode)
        ChangeStatDuration(StatDuration)
        Number.NumericValue = 0
        Graphnumber.NumericValue = 0
        ChangeMulFactor(MultiplyFactor)
    End Sub

    ''' <summary>
    ''' Reads every EEPROM value once, moving the progress bar, then keeps them (EEPROMRead), so no
    ''' later read talks to the meter while it streams. Only a PD head (KEFUN 9) has the PD table.
    ''' The reader gets its calibration; the wavelength menu and the EEPROM view are filled.
    ''' </summary>
    Private Sub ReadEEPROM()
        Dim PD As Boolean = PcPlugV3EEPROM1.KEFUN = 9
        Dim Fields = GetType(PcPlugV3EEPROM).GetProperties().Where(Function(f) Not f.CanWrite AndAlso f.GetIndexParameters().Length = 0 AndAlso Not f.PropertyType.IsArray AndAlso (PD OrElse Not f.Name.StartsWith("PD"))).ToList()
        ReadingEEPROMProgBar.Maximum = Fields.Count
        For Each Field In Fields
            Field.GetValue(PcPlugV3EEPROM1)
            ReadingEEPROMProgBar.Value += 1
            Application.DoEvents()
        Next
        If PD Then
            howmanyPDlambdas = PcPlugV3EEPROM1.LambdaCoefficientsPD.GetLength(0)
            For i = 0 To howmanyPDlambdas - 1
                CallByName(PcPlugV3EEPROM1, "PDSXXX", CallType.Get, i)
            Next
            LambdaCoeffArrayPD = PcPlugV3EEPROM1.LambdaCoefficientsPD
        End If
        LambdaCoeffArray = PcPlugV3EEPROM1.LambdaCoefficients
        PcPlugV3EEPROM1.EEPROMRead = True

        Termi = PcPlugV3EEPROM1.TERMI <> "0"
        With PcPlugV3Samples1
            .PowerSensibility = PcPlugV3EEPROM1.WSENS
            .EnergySensibility = PcPlugV3EEPROM1.JSENS
            .EnergyThreshold = PcPlugV3EEPROM1.STHEJ
            .FullScalePower = PcPlugV3EEPROM1.FSSCH
            .FSSCH = PcPlugV3EEPROM1.FSSCH
            .PNOMW = PcPlugV3EEPROM1.PNOMW
            .COTEB = PcPlugV3EEPROM1.COTEB
            .T1 = PcPlugV3EEPROM1.T1
            .T2 = PcPlugV3EEPROM1.T2
            .T3 = PcPlugV3EEPROM1.T3
            .KDER1 = PcPlugV3EEPROM1.KDER1
            .KDER2 = PcPlugV3EEPROM1.KDER2
            .KDER3 = PcPlugV3EEPROM1.KDER3
            .FITThreshold = PcPlugV3EEPROM1.STHFW
            .FITWaitForMeas = PcPlugV3EEPROM1.WTFIT
            .FITMeasureTime = PcPlugV3EEPROM1.MTFIT
            .FITInibitTime = PcPlugV3EEPROM1.HOFTF
        End With
        EEPROMForm.EEPROM = PcPlugV3EEPROM1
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

#End Region

#Region "COMMUNICATION"

    ''' <summary>
    ''' As PLUS2_64_Form: two "*COMMAND:" exchanges clear what is queued, then Command is sent and
    ''' the bytes that came within 50 ms are its reply. They are read as bytes: the stream's
    ''' leftovers are not text, and Mono refuses them as a string.
    ''' </summary>
    Public Function SendSerialCommand(ByVal Command As String) As String
        Dim BytesWritten As Integer = 0
        Dim AvaiableRx As Integer = 0
        Dim Buffer As String = String.Empty
        Dim BytesRead As Integer = 0
        Dim RxByte As Byte
        For Each Sent In {"*COMMAND:", "*COMMAND:", Command}
            FT_Status = FT_Write_String(COMHandle, Sent, Sent.Length, BytesWritten)
            Thread.Sleep(50)
            FT_Status = FT_GetQueueStatus(COMHandle, AvaiableRx)
            Buffer = String.Empty
            For i = 1 To AvaiableRx
                FT_Status = FT_Read_Bytes(COMHandle, RxByte, 1, BytesRead)
                Buffer &= ChrW(RxByte)
            Next
            Thread.Sleep(50)
        Next
        Return Buffer
    End Function

    Public Sub StartReadingData(ByVal InitAlgo3Flag As Boolean)
        TimerAcquisition.Enabled = True
        PcPlugV3Samples1.StartReading(InitAlgo3Flag)
    End Sub

    Public Sub StopReadingData()
        PcPlugV3Samples1.StopReading()
        TimerAcquisition.Enabled = False
    End Sub

#End Region

#Region "RANGES, UNITS AND DISPLAYS"

    ''' <summary>
    ''' As PLUS2_64_Form: the range buttons show their full scale, x1 ten times FSSCH, x10 FSSCH,
    ''' x100 a tenth of it in mW, the unit the x100 range reads in; the window starts in auto range.
    ''' </summary>
    Public Sub SetGainRanges()
        Dim FS As Double = PcPlugV3EEPROM1.FSSCH
        _RangesMeasUnitPrefix100 = "m"
        _RangesMulFact100 = 1000
        Range1.Text = "0 - " & FS * 10 & " W"
        Range10.Text = "0 - " & FS & " W"
        Range100.Text = "0 - " & FS / 10 * _RangesMulFact100 & " " & _RangesMeasUnitPrefix100 & "W"
        RangeAuto.Checked = True
        ChangeRange(2)
    End Sub

    ''' <summary>
    ''' Range 1, 10, 100 or 2 (auto) for the reader and the display.
    ''' </summary>
    Public Sub ChangeRange(ByVal Range As Integer)
        Gain = Range
        SelectedGain = Range
        PcPlugV3Samples1.SelectedGain = Range
        SetGainsOnMeasureMode()
        SetCTRLSMaxRanges()
    End Sub

    ''' <summary>
    ''' In power the x100 range (fixed, or the one auto range is on) reads in mW, the others in W;
    ''' energy and FIT, which pick their channel themselves, read in J and W.
    ''' </summary>
    Private Sub SetGainsOnMeasureMode()
        RangeShown = If(Gain = 2, PcPlugV3Samples1.AutoGain, Gain)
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
    ''' The scales (slide, needle, trend) end at the full scale of the range shown, in the unit shown,
    ''' with the scale factor and over the beam area: energy at FSSCJ.
    ''' </summary>
    Public Sub SetCTRLSMaxRanges()
        Dim FullScale As Double = If(MeasureMode = 2, PcPlugV3EEPROM1.FSSCJ, PcPlugV3EEPROM1.FSSCH * 10 / RangeShown * SampleMultiplyFactor)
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

    ''' <summary>
    ''' Pushes prefix and unit to every display; each is checked for Nothing so this can run before
    ''' they exist.
    ''' </summary>
    Public Sub DefineMeasurementUnit()
        Dim Unit As String = MeasureUnitPrefix & MeasureUnit
        If Number IsNot Nothing Then Number.MeasureUnit = Unit
        If Graphnumber IsNot Nothing Then Graphnumber.MeasureUnit = Unit
        If StatisticsCTRL1 IsNot Nothing Then StatisticsCTRL1.MeasureUnit = Unit
        If DataLogging1 IsNot Nothing Then DataLogging1.MeasurementUnit = Unit
        If EnergyFitChart IsNot Nothing Then EnergyFitChart.MeasureUnit = Unit
        If TrendGraph IsNot Nothing Then TrendGraph.MeasureUnit = Unit
        If NeedleGraph1 IsNot Nothing Then NeedleGraph1.MeasureUnit = Unit
    End Sub

    Public Sub DefineDecimals()
        Decimals = "#0.000"
        Number.Precision = Decimals
        Graphnumber.Precision = Decimals
        StatisticsCTRL1.Precision = Decimals
        NeedleGraph1.Precision = Decimals
        EnergyFitChart.Precision = Decimals
        DataLogging1.Precision = Decimals
    End Sub

    ''' <summary>
    ''' The number, trend, energy chart and needle share the lower panel; the upper row holds the
    ''' small number (0), the statistics (1) and the thermometer (2).
    ''' </summary>
    Public Sub SetDisplayCTRLS()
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

    Public Sub ChangeDisplayMode(ByVal DisplayMode As Integer)
        Me.DisplayMode = DisplayMode
        SetDisplayVisible()
    End Sub

    ''' <summary>
    ''' As CalorimetroForm: 1 number, 2 trend (the energy chart in energy mode), 3 needle (power
    ''' only). The thermometer's column is closed without a thermistor.
    ''' </summary>
    Public Sub SetDisplayVisible()
        TableLayoutPanel1.ColumnStyles(2).Width = If(Termi, 75, 0)
        Dim Trend As Boolean = DisplayMode = 2
        Number.Visible = DisplayMode = 1
        TrendGraph.Visible = Trend And MeasureMode = 1
        EnergyFitChart.Visible = Trend And MeasureMode <> 1
        NeedleGraph1.Visible = DisplayMode = 3 And MeasureMode = 1
        Graphnumber.Visible = Trend
        ' Without the small number the statistics take its column too; it leaves the row, as under
        ' Mono a hidden control keeps its cell.
        If Not Trend Then TableLayoutPanel1.Controls.Remove(Graphnumber)
        TableLayoutPanel1.SetCellPosition(StatisticsCTRL1, New TableLayoutPanelCellPosition(If(Trend, 1, 0), 0))
        TableLayoutPanel1.SetColumnSpan(StatisticsCTRL1, If(Trend, 1, 2))
        If Trend Then TableLayoutPanel1.Controls.Add(Graphnumber, 0, 0)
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
        Application.DoEvents()
    End Sub

#End Region

#Region "ACQUISITION"

    Private Sub TimerAcquisition_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles TimerAcquisition.Tick
        UpdateDisplay()
    End Sub

    ''' <summary>
    ''' As CalorimetroForm.UpdateDisplay for this reader: overflow and cool show dashes, else the
    ''' power (scaled, over the area, averaged) goes to the display in use; energy and FIT values come
    ''' with the reader's events.
    ''' </summary>
    Private Sub UpdateDisplay()
        StatisticsCTRL1.Area = _area
        ' Auto range moved the reader's gain: unit, scales and offset follow.
        If Gain = 2 And PcPlugV3Samples1.AutoGain <> RangeShown Then
            SetGainsOnMeasureMode()
            SetCTRLSMaxRanges()
            If OffSetCHKBX.Checked Then Offset(True, True)
        End If

        ' The status panel (Extras, hidden in the designer): the meter's 16 status bits, bit 0 (head
        ' present) first.
        Dim Status As String = PcPlugV3Samples1.Status
        If Status IsNot Nothing Then
            Dim Bits() As Label = {Label56, Label57, Label58, Label59, Label60, Label61, Label62, Label71, Label63, Label64, Label65, Label66, Label67, Label68, Label69, Label70}
            For i = 0 To 15
                Bits(i).Text = Status(15 - i)
            Next
        End If

        DataLogging1.OverFlowAlarm = PcPlugV3Samples1.Overflow
        DataLogging1.CoolAlarm = PcPlugV3Samples1.Cool
        StatisticsCTRL1.OverflowLBL.Visible = PcPlugV3Samples1.Overflow
        PanelCOOL.Visible = PcPlugV3Samples1.Cool
        If PcPlugV3Samples1.Overflow Or PcPlugV3Samples1.Cool Then
            Number.NumericValueLBL.Text = "-----"
            Graphnumber.NumValueLBL.Text = "-----"
            Number.NumericSlideVal = 9999999
            If PcPlugV3Samples1.Cool Then PanelCOOL.BringToFront()
            StatisticsCTRL1.OverflowLBL.BringToFront()
            Exit Sub
        End If

        CheckDecimals()
        Number.Precision = Decimals
        Graphnumber.Precision = Decimals
        NeedleGraph1.Precision = Decimals
        StatisticsCTRL1.Precision = Decimals
        DataLogging1.Precision = Decimals
        ' -999 stands for no temperature when the head has no thermistor.
        Dim Temperature As Double = If(Termi, PcPlugV3Samples1.Temperature, -999)
        If Termi Then
            Thermo2.Value = Temperature
            TrendGraph.Temp = Temperature
        End If
        DataLogging1.Temperature = Temperature
        DataLogging1.Gain = RangeShown
        StatisticsCTRL1.Temperature = Temperature
        StatisticsCTRL1.Gain = RangeShown

        If MeasureMode = 1 Then
            Dim DoStore As Boolean = False
            Dim Sample As Double = PcPlugV3Samples1.Sample * MultiplyFactor * SampleMultiplyFactor / _area

            ' With an average time set, samples are collected and their mean shown once enough came.
            If AverageVal > 0.0 And AverageVal <= 99.0 And AverageList.Count < AverageListCount Then AverageList.Add(Sample)
            If AverageVal > 0.0 And AverageVal <= 99.0 And AverageList.Count >= AverageListCount Then
                SampleDEF = AverageList.Average
                AverageList.Clear()
                DoStore = True
            End If
            If AverageVal = 0.0 Then
                SampleDEF = Sample
                DoStore = True
            End If

            If DoStore Then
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
    End Sub

    ' The reader raises its energy and FIT events on its own thread, up to 64 times a second: the
    ' LEDs change on the window's thread. Green: ready, red: triggered or measuring, yellow: FIT
    ' triggered, grey: measure done.
    Private Sub EnergyReady()
        ReaderEvent(2, Color.LimeGreen)
    End Sub

    Private Sub EnergyTriggered()
        ReaderEvent(2, Color.Red)
    End Sub

    Private Sub EnergyMeasureDone()
        ReaderEvent(2, Color.Gray, PcPlugV3Samples1.Sample)
    End Sub

    Private Sub FitReady()
        ReaderEvent(3, Color.LimeGreen)
    End Sub

    Private Sub FitTriggered()
        ReaderEvent(3, Color.Yellow)
    End Sub

    ''' <summary>
    ''' Raised on every sample while the FIT value is held: it is shown once.
    ''' </summary>
    Private Sub FitMeasDone_Wait()
        ReaderEvent(3, Color.Red, PcPlugV3Samples1.Sample)
    End Sub

    ''' <summary>
    ''' An event of measure mode Mode: the LEDs turn Led, and a value that came with it is shown when
    ''' they change. Events still queued from a mode left behind are dropped.
    ''' </summary>
    Private Sub ReaderEvent(ByVal Mode As Integer, ByVal Led As Color, Optional ByVal Value As Double = Double.NaN)
        BeginInvoke(Sub()
                        If MeasureMode <> Mode Then Exit Sub
                        If Not Double.IsNaN(Value) And Number.EnergyLed1.BackColor <> Led Then ShowEnergyFitValue(Value)
                        SetLed(Led)
                    End Sub)
    End Sub

    Private Sub SetLed(ByVal LedColor As Color)
        Number.EnergyLed1.BackColor = LedColor
        Graphnumber.EnergyLed1.BackColor = LedColor
    End Sub

    ''' <summary>
    ''' One energy (J) or FIT (W) value: shown, added to the energy chart and given to the logger.
    ''' </summary>
    Private Sub ShowEnergyFitValue(ByVal Value As Double)
        LastEnergyFITValue1.samplevalue = Value * MultiplyFactor * SampleMultiplyFactor / _area
        LastEnergyFITValue1.gain = RangeShown
        Number.NumericValue = LastEnergyFITValue1.samplevalue
        Number.NumericSlideVal = LastEnergyFITValue1.samplevalue
        Graphnumber.NumericValue = LastEnergyFITValue1.samplevalue
        EnergyFitChart.Sample = LastEnergyFITValue1.samplevalue
        DataLogging1.Sample = Value
    End Sub

#End Region

End Class
