Imports System.Threading

Partial Public Class Plus2FORMOLD
    Inherits System.Windows.Forms.Form

    Private Sub Plus2FORMOLD_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        RaiseEvent HighligthInStart(_deviceserial)
    End Sub

#Region "START UP"
    ''' <summary>
    ''' Opens the meter (38400 baud, 8N1, time-outs 500/100 ms), checks that it answers and that its
    ''' head is in, and reads the head's name and serial. False once the user was told it failed.
    ''' </summary>
    Private Function OpenCommunicationPlus2(ByVal LP_dev_serialnumber As String) As Boolean
        FT_Status = FT_OpenBySerialNumber(LP_dev_serialnumber, FT_OPEN_BY_SERIAL_NUMBER, COMHandle)
        If FT_Status = FT_OK Then
            FT_SetBaudRate(COMHandle, 38400)
            FT_SetDataCharacteristics(COMHandle, FT_DATA_BITS_8, FT_STOP_BITS_1, FT_PARITY_NONE)
            FT_SetFlowControl(COMHandle, FT_FLOW_NONE, 0, 0)
            FT_SetTimeouts(COMHandle, 500, 100)
            FT_Status = FT_Purge(COMHandle, FT_PURGE_RX Or FT_PURGE_TX)
        End If
        If FT_Status = FT_OK AndAlso Not String.IsNullOrWhiteSpace(SendSerialCommand("*COMMAND:")) Then
            ReadStatus()
            If Plus2_Status.TestaPresente Then
                Termi = Plus2_Status.TermiPresente
                HeadName = SendSerialCommand("*HEADN:").Substring(2, 8)
                HeadSerial = SendSerialCommand("*SERNU:").Substring(2, 6)
                Me.Text = "ORION - Sensor Name: " & HeadName & "  Sensor Serial Number: " & HeadSerial
                Return True
            End If
        End If
        MessageBox.Show("Critical Error in communication with sensor. ORION will be closed", "COM ERROR!", MessageBoxButtons.OK, MessageBoxIcon.Error)
        GlobalErrorFlag = True
        Return False
    End Function

    Private Sub Plus2FORMOLD_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not OpenCommunicationPlus2(_deviceserial) Then
            Me.Close()
            Exit Sub
        End If
        Plus2EEPROMOLD1 = New Plus2EEPROMOLD(COMHandle)
        Plus2Samples1OLD = New Plus2SAMPLESOLD(COMHandle)
        EEPROMForm = New EEPROMForm
        EditLambdaFormOLD = New LambdaEdit
        StatisticsCTRL1 = New StatisticsCTRL
        Number = New DisplayNumber
        TrendGraph = New Graph
        Graphnumber = New NumberForGraph
        Thermo2 = New Thermometer2
        DataLogging1 = New DataLogging
        EnergyFitChart = New EnergyFitGraph
        NeedleGraph1 = New NeedleGraph

        TrendGraph.AcquisitionRate = TimerAcquisition.Interval
        TrendGraph.IsPLUS2 = True
        Plus2Samples1OLD.StatCTRL = StatisticsCTRL1

        AddHandler EditLambdaFormOLD.LambdaTextchanged, AddressOf LambdaTextChanged
        AddHandler EditLambdaFormOLD.UserLambda1Added, Sub(UserLambda) formSettings.UserLambda1 = UserLambda
        AddHandler EditLambdaFormOLD.UserLambda2Added, Sub(UserLambda) formSettings.UserLambda2 = UserLambda
        AddHandler EditLambdaFormOLD.UserLambda3Added, Sub(UserLambda) formSettings.UserLambda3 = UserLambda
        AddHandler EditLambdaFormOLD.UserLambda4Added, Sub(UserLambda) formSettings.UserLambda4 = UserLambda
        AddHandler EditLambdaFormOLD.UserLambda5Added, Sub(UserLambda) formSettings.UserLambda5 = UserLambda
        AddHandler EditLambdaFormOLD.UserLambda6Added, Sub(UserLambda) formSettings.UserLambda6 = UserLambda
        AddHandler Plus2Samples1OLD.SetLedColorEnergy, AddressOf SetLedColorEnergy
        AddHandler Plus2Samples1OLD.SetLedColorFIT, AddressOf SetLedColorFIT
        AddHandler Plus2Samples1OLD.DeviceDisconnected, AddressOf DeviceDisconnected
        AddHandler Plus2Samples1OLD.HeadDisconnected, AddressOf HeadDisconnected
        AddHandler DataLogging1.TimedLogStopped, AddressOf TimedLogStopped
        AddHandler DataLogging1.SetGraphForTimedLog, AddressOf SetGraphForTimedLog
    End Sub

    Private Sub Plus2FORMOLD_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' A window closing on a communication error does not read the meter.
        If GlobalErrorFlag Then Exit Sub
        ' Each further device window opens 40 pixels lower and to the right.
        Me.Location = New Point(Me.Location.X + 40 * (_devicenumber - 1), Me.Location.Y + 40 * (_devicenumber - 1))
        Me.ShowInTaskbar = True
        Application.DoEvents()
        ' From Shown, so that the window and its EEPROM progress bar show while the EEPROM is read.
        Run()
    End Sub

    Public Sub Run()
        ApplySettings()
        ReadEEPROM()
        Thread.Sleep(500)
        Application.DoEvents()
        SetMeasurementMode()
        SendSerialCommand("*POWER:")

        If formSettings.AccNatSelected Then
            Plus2Samples1OLD.Acceleration = False
            SendSerialCommand("*SLOW:")
            AccStatusLBL.Text = "Response Time: NATURAL"
            AccStatusLBL.BackColor = Color.FromArgb(247, 156, 66)
        Else
            Plus2Samples1OLD.Acceleration = True
            SendSerialCommand("*FAST:")
            AccStatusLBL.Text = "Response Time: ACCELERATED"
            AccStatusLBL.BackColor = Color.LightSteelBlue
        End If

        ' The user wavelengths and the one selected are this head's saved ones.
        Dim UserButtons As CheckBox() = {EditLambdaFormOLD.UserLambdaBTN1, EditLambdaFormOLD.UserLambdaBTN2, EditLambdaFormOLD.UserLambdaBTN3, EditLambdaFormOLD.UserLambdaBTN4, EditLambdaFormOLD.UserLambdaBTN5, EditLambdaFormOLD.UserLambdaBTN6}
        Dim UserLambdas As String() = {formSettings.UserLambda1, formSettings.UserLambda2, formSettings.UserLambda3, formSettings.UserLambda4, formSettings.UserLambda5, formSettings.UserLambda6}
        For i As Integer = 0 To 5
            UserButtons(i).Text = UserLambdas(i)
            UserButtons(i).Enabled = UserLambdas(i) <> "-----"
        Next
        Dim SelectedLambda As String = formSettings.SelectedLambda
        LambdaTextChanged(SelectedLambda)
        For Each Btn In UserButtons.Concat({EditLambdaFormOLD.FixedLambdaBTN1, EditLambdaFormOLD.FixedLambdaBTN2, EditLambdaFormOLD.FixedLambdaBTN3, EditLambdaFormOLD.FixedLambdaBTN4})
            Btn.Checked = Btn.Text = SelectedLambda
        Next

        ' The meter starts on the automatic range.
        RangeAuto.Checked = True
        ChangeRange(2)
        DefineDecimals()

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
    ''' Reads every value of the head's EEPROM with the progress bar, hands the reader its
    ''' calibration and then serves the values from memory (the EEPROM view shows them).
    ''' </summary>
    Private Sub ReadEEPROM()
        Dim Values = GetType(Plus2EEPROMOLD).GetProperties()
        For i As Integer = 0 To Values.Length - 1
            Values(i).GetValue(Plus2EEPROMOLD1)
            ReadingEEPROMProgBar.Value = 100 * (i + 1) \ Values.Length
            Application.DoEvents()
        Next
        Plus2EEPROMOLD1.EEPROMRead = True
        Plus2Samples1OLD.PowerSensibility = Plus2EEPROMOLD1.WSENS
        Plus2Samples1OLD.EnergySensibility = Plus2EEPROMOLD1.JSENS
        Plus2Samples1OLD.EnergyThreshold = Plus2EEPROMOLD1.STHEJ
        Plus2Samples1OLD.EnergyInibitTime = Plus2EEPROMOLD1.HOFTE
        Plus2Samples1OLD.FITThreshold = Plus2EEPROMOLD1.STHFW
        Plus2Samples1OLD.FITWaitForMeas = Plus2EEPROMOLD1.WTFIT
        Plus2Samples1OLD.FITMeasureTime = Plus2EEPROMOLD1.MTFIT
        Plus2Samples1OLD.FITInibitTime = Plus2EEPROMOLD1.HOFTF
        Plus2Samples1OLD.KDERP = Plus2EEPROMOLD1.KDERP
        Plus2Samples1OLD.HRAP = Plus2EEPROMOLD1.HRAPP
        Plus2Samples1OLD.KDERE = Plus2EEPROMOLD1.KDERE
        Plus2Samples1OLD.HRAPE = Plus2EEPROMOLD1.HRAPE
        Plus2Samples1OLD.FSSCH = Plus2EEPROMOLD1.FSSCH
        Plus2Samples1OLD.FullScalePower = Plus2EEPROMOLD1.FSSCH
        Plus2Samples1OLD.COTEA = Plus2EEPROMOLD1.COTEA
        Plus2Samples1OLD.COTEB = Plus2EEPROMOLD1.COTEB
        LambdaCoeffArray = Plus2EEPROMOLD1.LambdaCoefficients
        SetLambdaSlideMenu()
        EEPROMForm.EEPROM = Plus2EEPROMOLD1
        EEPROMBTN.Enabled = True
    End Sub

    ''' <summary>
    ''' The mode of the checked box (none at start: power) goes to the reader, statistics and logging.
    ''' </summary>
    Private Sub SetMeasurementMode()
        If EnergyCHBX.Checked Then
            MeasureMode = 2
        ElseIf FitCHBX.Checked Then
            MeasureMode = 3
        Else
            PowerCHBX.Checked = True
            MeasureMode = 1
        End If
    End Sub
#End Region

#Region "CLOSING"
    Private Sub Plus2FORMOLD_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If GlobalErrorFlag = False Then
            DataLogging1.StopSave(False)
            StopReadingData()
            SaveSettings()
            SendSerialCommand("*BLON:")
            FT_Close(COMHandle)
        End If
        ' A failed opening sets GlobalErrorFlag; the handle it may have opened is closed here.
        If GlobalErrorFlag AndAlso COMHandle <> 0 Then FT_Close(COMHandle)
    End Sub

    Private Sub Plus2FORMOLD_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' After a disconnection StartForm was already told by its own event.
        If Not DeviceDisconnectedFlag Then RaiseEvent MeClosed(_deviceserial)
    End Sub

    ''' <summary>
    ''' The reader raises this on its thread after its warning; closing the window on the window's
    ''' thread stops the reader, which waits here.
    ''' </summary>
    Public Sub HeadDisconnected()
        DeviceDisconnectedFlag = True
        FT_Close(COMHandle)
        RaiseEvent Head_Disconnected(_deviceserial)
        Thread.Sleep(1000)
        Me.Invoke(Sub() Me.Close())
    End Sub

    Public Sub DeviceDisconnected()
        DeviceDisconnectedFlag = True
        RaiseEvent Device_Disconnected(_deviceserial)
        Thread.Sleep(1000)
        Me.Invoke(Sub() Me.Close())
    End Sub
#End Region

#Region "RANGES, UNITS AND DISPLAYS"
    Public Sub ChangeRange(ByVal Range As Integer)
        Gain = Range
        SelectedGain = Range
        SetGainRanges()
        DefineMeasurementUnit()
        SetCTRLSMaxRanges()
    End Sub

    ''' <summary>
    ''' 1, 10 or 100: the range chosen, or on the automatic range the reader's channel (its
    ''' pulses and FIT values read on x10).
    ''' </summary>
    Private Function RangeInUse() As Integer
        If Gain <> 2 Then Return Gain
        Return If(MeasureMode = 1, Plus2Samples1OLD.AutoGain, 10)
    End Function

    Public Sub SetGainRanges()
        Plus2Samples1OLD.SelectedGain = SelectedGain
    End Sub

    ''' <summary>
    ''' Range captions for the mode's full scale (FSSCH W, FSSCJ J) with the scale factor and the beam
    ''' area: x10 reads up to the full scale, x1 ten times it, x100 a tenth of it in milli-units.
    ''' </summary>
    Public Sub SetGainsOnMeasureMode()
        Dim FullScale As Double = If(MeasureMode = 2, Plus2EEPROMOLD1.FSSCJ, Plus2EEPROMOLD1.FSSCH) * MultiplyFactor / _area
        Range1.Text = (FullScale * 10).ToString("G4") & " " & MeasureUnit
        Range10.Text = FullScale.ToString("G4") & " " & MeasureUnit
        Range100.Text = (FullScale * 100).ToString("G4") & " m" & MeasureUnit
    End Sub

    ''' <summary>
    ''' The range in use sets the unit prefix and SampleMultiplyFactor (x100, also when the automatic
    ''' range is on it, reads in milli-units); every display gets the unit.
    ''' </summary>
    Public Sub DefineMeasurementUnit()
        oldvalue = RangeInUse()
        If oldvalue = 100 Then
            MeasureUnitPrefix = _RangesMeasUnitPrefix100
            SampleMultiplyFactor = _RangesMulFact100
        Else
            MeasureUnitPrefix = _RangesMeasUnitPrefix
            SampleMultiplyFactor = _RangesMulFact
        End If
        Number.MeasureUnit = MeasureUnitPrefix & MeasureUnit
        Graphnumber.MeasureUnit = MeasureUnitPrefix & MeasureUnit
        StatisticsCTRL1.MeasureUnit = MeasureUnitPrefix & MeasureUnit
        DataLogging1.MeasurementUnit = MeasureUnitPrefix & MeasureUnit
        EnergyFitChart.MeasureUnit = MeasureUnitPrefix & MeasureUnit
        TrendGraph.MeasureUnit = MeasureUnitPrefix & MeasureUnit
        NeedleGraph1.MeasureUnit = MeasureUnitPrefix & MeasureUnit
    End Sub

    ''' <summary>
    ''' Bar, needle and graph scales run to the full scale of the range in use.
    ''' </summary>
    Public Sub SetCTRLSMaxRanges()
        Dim FullScale As Double = Math.Round(If(MeasureMode = 2, Plus2EEPROMOLD1.FSSCJ, Plus2EEPROMOLD1.FSSCH) * 10 / RangeInUse() * MultiplyFactor / _area, 3)
        TrendGraph.YMinRealD = 0
        TrendGraph.YMinVisualD = 0
        TrendGraph.YMin_TXTBX.Text = 0
        Number.SlideMaxlabel = (FullScale * SampleMultiplyFactor).ToString("G4")
        Number.SlideMax = FullScale * SampleMultiplyFactor
        Number.SlideMin = 0
        Number.SlideMinLabel = "0"
        NeedleGraph1.Max = FullScale * SampleMultiplyFactor
        TrendGraph.YMaxRealD = FullScale
        TrendGraph(SampleMultiplyFactor) = FullScale * SampleMultiplyFactor
        TrendGraph.YMax_TXTBX.Text = TrendGraph(SampleMultiplyFactor).ToString(Globalization.CultureInfo.InvariantCulture)
    End Sub

    Public Sub DefineDecimals()
        Decimals = "#0.000"
        Number.Precision = Decimals
        Graphnumber.Precision = Decimals
        NeedleGraph1.Precision = Decimals
        StatisticsCTRL1.Precision = Decimals
        EnergyFitChart.Precision = Decimals
    End Sub

    ''' <summary>
    ''' Puts the number, graphs and needle under the tabs, and the statistics, the small number and
    ''' the thermometer in the row above them; SetDisplayVisible shows the ones of the display mode.
    ''' </summary>
    Public Sub SetDisplayCTRLS()
        SetCTRLSMaxRanges()
        TrendGraph.Y_Title = "Power"
        For Each Display As Control In {Number, TrendGraph, EnergyFitChart, NeedleGraph1}
            SplitContainer1.Panel2.Controls.Add(Display)
            Display.Dock = DockStyle.Fill
            Display.Visible = False
        Next
        TableLayoutPanel1.Controls.Add(Graphnumber, 0, 0)
        TableLayoutPanel1.Controls.Add(StatisticsCTRL1, 1, 0)
        TableLayoutPanel1.Controls.Add(Thermo2, 2, 0)
        Graphnumber.Dock = DockStyle.Fill
        StatisticsCTRL1.Dock = DockStyle.Fill
        Thermo2.Dock = DockStyle.Fill
        SetDisplayVisible()
    End Sub

    ''' <summary>
    ''' 1 number, 2 trend (energy and FIT: one point per pulse) with the small number, 3 needle
    ''' (power); the thermometer's column only for a head with a thermistor.
    ''' </summary>
    Public Sub SetDisplayVisible()
        TableLayoutPanel1.ColumnStyles(2).Width = If(Termi, 75, 0)
        ' No needle in energy and FIT: the number shows instead.
        Number.Visible = DisplayMode = 1 Or (DisplayMode = 3 And MeasureMode <> 1)
        TrendGraph.Visible = DisplayMode = 2 And MeasureMode = 1
        EnergyFitChart.Visible = DisplayMode = 2 And MeasureMode <> 1
        NeedleGraph1.Visible = DisplayMode = 3 And MeasureMode = 1
        Graphnumber.Visible = DisplayMode = 2
        ' Without the small number its column closes and the statistics take its room.
        TableLayoutPanel1.ColumnStyles(0).Width = If(DisplayMode = 2, 310, 0)
        If DisplayMode = 1 Then Number.SetLines()
        If DisplayMode = 2 And MeasureMode = 1 Then
            TrendGraph.AutosizeCHBX.Checked = formSettings.GraphAutosizeCHBX
            TrendGraph.XXIntervalCMBOX.SelectedIndex = If(formSettings.XCMBOXIndex < 0, 4, formSettings.XCMBOXIndex)
            TrendGraph.ResetGraphBTN.PerformClick()
        End If
        Application.DoEvents()
    End Sub
#End Region

#Region "ACQUISITION"
    Private Sub TimerAcquisition_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerAcquisition.Tick
        UpdateDisplay()
    End Sub

    ''' <summary>
    ''' Shows the reader's latest values: overflow and an overheated head blank the reading; else
    ''' the reading (scale factor, beam area, range unit, average) goes to the display in use and the log.
    ''' </summary>
    Private Sub UpdateDisplay()
        ' The automatic range changed channel: new unit prefix and scales.
        If RangeInUse() <> oldvalue Then
            DefineMeasurementUnit()
            SetCTRLSMaxRanges()
            Offset(OffSetCHKBX.Checked, True)
        End If
        StatisticsCTRL1.Area = _area
        DataLogging1.OverFlowAlarm = Plus2Samples1OLD.Overflow
        DataLogging1.CoolAlarm = Plus2Samples1OLD.Cool
        StatisticsCTRL1.OverflowLBL.Visible = Plus2Samples1OLD.Overflow Or Plus2Samples1OLD.Cool
        PanelCOOL.Visible = Plus2Samples1OLD.Cool
        If Plus2Samples1OLD.Overflow Or Plus2Samples1OLD.Cool Then
            Number.NumericValueLBL.Text = "-----"
            Graphnumber.NumValueLBL.Text = "-----"
            Number.NumericSlideVal = 9999999
            StatisticsCTRL1.OverflowLBL.Text = If(Plus2Samples1OLD.Cool, "COOL HEAD!!", "OVERFLOW!!")
            StatisticsCTRL1.OverflowLBL.BringToFront()
            If Plus2Samples1OLD.Cool Then PanelCOOL.BringToFront()
            Exit Sub
        End If

        Number.Precision = Decimals
        Graphnumber.Precision = Decimals
        NeedleGraph1.Precision = Decimals
        TrendGraph.Precision = Decimals
        StatisticsCTRL1.Precision = Decimals
        DataLogging1.Precision = Decimals
        DataLogging1.Gain = RangeInUse()
        StatisticsCTRL1.Gain = DataLogging1.Gain
        If Termi Then
            Thermo2.Value = Plus2Samples1OLD.Temperature
            TrendGraph.Temp = Plus2Samples1OLD.Temperature
            StatisticsCTRL1.Temperature = Plus2Samples1OLD.Temperature
            DataLogging1.Temperature = Plus2Samples1OLD.Temperature
        End If

        If MeasureMode = 1 Then
            Dim Sample As Double = Plus2Samples1OLD.Sample / _area
            DataLogging1.Sample = Sample
            Sample *= MultiplyFactor * SampleMultiplyFactor
            ' An average of AverageListCount readings replaces the readings while one is set.
            If AverageVal > 0 Then
                AverageList.Add(Sample)
                If AverageList.Count < AverageListCount Then Exit Sub
                Sample = AverageList.Average
                AverageList.Clear()
            End If
            SampleDEF = Sample
            Number.NumericValue = SampleDEF
            Number.NumericSlideVal = SampleDEF
            Graphnumber.NumericValue = SampleDEF
            If DisplayMode = 2 Then TrendGraph.Sample = SampleDEF
            If DisplayMode = 3 Then NeedleGraph1.NeedleValue(CInt(SampleMultiplyFactor)) = SampleDEF
        End If
    End Sub
#End Region

#Region "COMMUNICATION"
    ''' <summary>
    ''' Sends a command in command mode (two *COMMAND: first, their replies dropped) and returns what
    ''' the meter answered within 50 ms.
    ''' </summary>
    Public Function SendSerialCommand(ByVal Command As String) As String
        Dim BytesWritten, AvaiableRx, BytesRead As Integer
        Dim Buffer As String = String.Empty
        For Each Sent As String In {"*COMMAND:", "*COMMAND:", Command}
            FT_Status = FT_Write_String(COMHandle, Sent, Sent.Length, BytesWritten)
            Thread.Sleep(50)
            FT_Status = FT_GetQueueStatus(COMHandle, AvaiableRx)
            Buffer = Space(AvaiableRx)
            FT_Status = FT_Read_String(COMHandle, Buffer, AvaiableRx, BytesRead)
            Thread.Sleep(50)
        Next
        Return Buffer
    End Function

    Public Sub StartReadingData(ByVal InitAlgo1Flag As Boolean)
        TimerAcquisition.Enabled = True
        Plus2Samples1OLD.StartReading(InitAlgo1Flag)
    End Sub

    ''' <summary>
    ''' The frames already sent are dropped: read as text they are not characters (Mono throws on
    ''' them).
    ''' </summary>
    Public Sub StopReadingData()
        Plus2Samples1OLD.StopReading()
        FT_Purge(COMHandle, FT_PURGE_RX)
        TimerAcquisition.Enabled = False
    End Sub
#End Region

End Class
