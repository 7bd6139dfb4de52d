Partial Public Class PcPlugV2Form
    Inherits System.Windows.Forms.Form

    Public Event Head_Disconnected As Head_DisconnectedEventHandler

#Region " Start-up "

    Private Sub PcPlugV2Form_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        RaiseEvent HighligthInStart(_deviceserial)

    End Sub

    ''' <summary>
    ''' Opens the meter at 38400 baud, checks that it answers with the head fitted (status bit 0) and
    ''' reads the head name and serial. Any failure reports the error and closes the window.
    ''' </summary>
    Private Sub OpenCommunicationPcPlugV2(ByVal LP_dev_serialnumber As String)

        Dim devstatus As String = String.Empty

        FT_Status = FT_OpenBySerialNumber(LP_dev_serialnumber, FT_OPEN_BY_SERIAL_NUMBER, COMHandle)
        If FT_Status = FT_OK Then
            FT_Status = FT_SetBaudRate(COMHandle, 38400)
            FT_Status = FT_SetDataCharacteristics(COMHandle, FT_DATA_BITS_8, FT_STOP_BITS_1, FT_PARITY_NONE)
            FT_Status = FT_SetFlowControl(COMHandle, FT_FLOW_NONE, 0, 0)
            FT_Status = FT_SetTimeouts(COMHandle, 500, 100)
            FT_Status = FT_Purge(COMHandle, FT_PURGE_RX Or FT_PURGE_TX)
            devstatus = SendSerialCommand("*STATUS:")
        End If

        If FT_Status <> FT_OK OrElse String.IsNullOrWhiteSpace(devstatus) OrElse (Convert.ToInt16(devstatus.Substring(devstatus.Length - 4, 3)) And 1) = 0 Then
            MessageBox.Show("Critical Error in communication with sensor. ORION will be closed", "COM ERROR!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' FormClosing then only closes the handle.
            GlobalErrorFlag = True
            Me.Close()
            Exit Sub
        End If

        HeadName = SendSerialCommand("*HEADN:").Substring(2, 8)
        ' HeadSerial keys the saved settings, so it is read before ApplySettings.
        HeadSerial = SendSerialCommand("*SERNU:").Substring(2, 6)

        Me.Text = "ORION      Sensor Name: " & HeadName & "  Sensor Serial Number: " & HeadSerial

    End Sub

    Private Sub PcPlugV2Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        OpenCommunicationPcPlugV2(_deviceserial)
        If GlobalErrorFlag Then Exit Sub

        ' Both take COMHandle, so the meter is opened first.
        PcPlugV2EEPROM1 = New PcPlugV2EEPROM(COMHandle)
        PcPlugV2Samples1 = New PLUS2_64_Samples(COMHandle)

        EEPROMForm = New EEPROMForm()
        EditLambdaForm = New LambdaEdit()
        StatisticsCTRL1 = New StatisticsCTRL()
        Number = New DisplayNumber()
        TrendGraph = New Graph()
        Graphnumber = New NumberForGraph()
        Thermo2 = New Thermometer2()
        DataLogging1 = New DataLogging()
        EnergyFitChart = New EnergyFitGraph()
        NeedleGraph1 = New NeedleGraph()

        TrendGraph.AcquisitionRate = TimerAcquisition.Interval
        TrendGraph.IsPLUS2 = True
        ' The reader feeds both from its first sample on.
        PcPlugV2Samples1.DataLoggingClass = DataLogging1
        PcPlugV2Samples1.StatCTRL = StatisticsCTRL1
        FixedLambdaBTN_Array = New CheckBox() {EditLambdaForm.FixedLambdaBTN1, EditLambdaForm.FixedLambdaBTN2, EditLambdaForm.FixedLambdaBTN3, EditLambdaForm.FixedLambdaBTN4}

        AddHandler EditLambdaForm.LambdaTextchanged, AddressOf LambdaTextChanged
        AddHandler EditLambdaForm.UserLambda1Added, AddressOf UserLambda1Added
        AddHandler EditLambdaForm.UserLambda2Added, AddressOf UserLambda2Added
        AddHandler EditLambdaForm.UserLambda3Added, AddressOf UserLambda3Added
        AddHandler EditLambdaForm.UserLambda4Added, AddressOf UserLambda4Added
        AddHandler EditLambdaForm.UserLambda5Added, AddressOf UserLambda5Added
        AddHandler EditLambdaForm.UserLambda6Added, AddressOf UserLambda6Added

        AddHandler PcPlugV2Samples1.SetLedColorEnergy, AddressOf SetLedColorEnergy
        AddHandler PcPlugV2Samples1.SetLedColorFIT, AddressOf SetLedColorFIT
        AddHandler PcPlugV2Samples1.DeviceDisconnected, AddressOf DeviceDisconnected
        AddHandler PcPlugV2Samples1.HeadDisconnected, AddressOf HeadDisconnected
        AddHandler DataLogging1.TimedLogStopped, AddressOf TimedLogStopped
        AddHandler DataLogging1.SetGraphForTimedLog, AddressOf SetGraphForTimedLog

    End Sub

    Private Sub PcPlugV2Form_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        If GlobalErrorFlag Then Exit Sub

        ' Each further meter's window opens 40 pixels lower and further right.
        Me.Location = New Point(Me.Location.X + 40 * (_devicenumber - 1), Me.Location.Y + 40 * (_devicenumber - 1))
        Me.ShowInTaskbar = True

        ' The window paints, with its EEPROM progress bar, before Run reads the meter.
        Application.DoEvents()

        Run()

    End Sub

    Public Sub Run()

        ApplySettings()
        ' The logging rate the fields show.
        CalcSampling()
        ReadEEPROM()
        System.Threading.Thread.Sleep(500)
        Application.DoEvents()

        MeasureMode = 1
        PowerCHBX.Checked = True

        If formSettings.AccNatSelected Then
            PcPlugV2Samples1.Acceleration = False
            SendSerialCommand("*SLOW:")
            AccStatusLBL.Text = "Response Time: NATURAL"
            AccStatusLBL.BackColor = Color.FromArgb(247, 156, 66)
        Else
            PcPlugV2Samples1.Acceleration = True
            SendSerialCommand("*FAST:")
            AccStatusLBL.Text = "Response Time: ACCELERATED"
            AccStatusLBL.BackColor = Color.LightSteelBlue
        End If

        ' "-----" marks an empty user wavelength; the button of the saved wavelength is checked.
        Dim UserLambdas As String() = {formSettings.UserLambda1, formSettings.UserLambda2, formSettings.UserLambda3, formSettings.UserLambda4, formSettings.UserLambda5, formSettings.UserLambda6}
        Dim UserLambdaBTNs As CheckBox() = {EditLambdaForm.UserLambdaBTN1, EditLambdaForm.UserLambdaBTN2, EditLambdaForm.UserLambdaBTN3, EditLambdaForm.UserLambdaBTN4, EditLambdaForm.UserLambdaBTN5, EditLambdaForm.UserLambdaBTN6}
        For i As Integer = 0 To 5
            UserLambdaBTNs(i).Text = UserLambdas(i)
            If String.Compare(UserLambdas(i), "-----") <> 0 Then UserLambdaBTNs(i).Enabled = True
        Next
        For Each LambdaBTN As CheckBox In UserLambdaBTNs.Concat(FixedLambdaBTN_Array)
            If String.Compare(formSettings.SelectedLambda, LambdaBTN.Text) = 0 Then LambdaBTN.Checked = True
        Next

        LambdaTextChanged(formSettings.SelectedLambda)

        SetGainRanges()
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
    ''' Reads every EEPROM field once, moving the progress bar (a photodiode head, KEFUN 9, also its
    ''' table of coefficients), then keeps the values: they set the reader, the wavelength tables and
    ''' menu, and the EEPROM view.
    ''' </summary>
    Public Sub ReadEEPROM()

        Dim Fields = GetType(PcPlugV2EEPROM).GetProperties().Where(Function(p) Not p.CanWrite AndAlso p.GetIndexParameters().Length = 0 AndAlso Not p.PropertyType.IsArray).ToList()
        ReadingEEPROMProgBar.Maximum = Fields.Count
        For Each Field In Fields
            Field.GetValue(PcPlugV2EEPROM1)
            ReadingEEPROMProgBar.Value += 1
            Application.DoEvents()
        Next
        If PcPlugV2EEPROM1.KEFUN = 9 Then
            ' PDLST has sized the table from PDLIN to PDLFI.
            howmanyPDlambdas = PcPlugV2EEPROM1.LambdaCoefficientsPD.GetLength(0)
            For i As Integer = 0 To howmanyPDlambdas - 1
                Dim PDS As Integer = PcPlugV2EEPROM1.PDSXXX(i)
            Next
        End If
        PcPlugV2EEPROM1.EEPROMRead = True

        LambdaCoeffArray = PcPlugV2EEPROM1.LambdaCoefficients
        LambdaCoeffArrayPD = PcPlugV2EEPROM1.LambdaCoefficientsPD

        PcPlugV2Samples1.PowerSensibility = PcPlugV2EEPROM1.WSENS
        PcPlugV2Samples1.EnergySensibility = PcPlugV2EEPROM1.JSENS
        PcPlugV2Samples1.EnergyThreshold = PcPlugV2EEPROM1.STHEJ
        PcPlugV2Samples1.FullScalePower = PcPlugV2EEPROM1.FSSCH
        PcPlugV2Samples1.FSSCH = PcPlugV2EEPROM1.FSSCH
        PcPlugV2Samples1.PNOMW = PcPlugV2EEPROM1.PNOMW
        PcPlugV2Samples1.COTEB = PcPlugV2EEPROM1.COTEB
        PcPlugV2Samples1.FITThreshold = PcPlugV2EEPROM1.STHFW
        PcPlugV2Samples1.FITWaitForMeas = PcPlugV2EEPROM1.WTFIT
        PcPlugV2Samples1.FITMeasureTime = PcPlugV2EEPROM1.MTFIT
        PcPlugV2Samples1.FITInibitTime = PcPlugV2EEPROM1.HOFTF
        Termi = PcPlugV2EEPROM1.TERMI <> "0"

        ' The calibration due date (dd/mm/yyyy): once past it, the tool strip says so unless the
        ' user asked not to be reminded.
        CalDueLBL.Text = PcPlugV2EEPROM1.CALDU
        caldudateexpired = Date.ParseExact(PcPlugV2EEPROM1.CALDU, "dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture) < Date.Today
        CalDueExpiredLBL.Visible = caldudateexpired And Not CalDueCHBX.Checked

        SetLambdaSlideMenu()
        EEPROMForm.EEPROM = PcPlugV2EEPROM1
        EEPROMBTN.Enabled = True

    End Sub

#End Region

#Region " Closing and disconnection "

    Private Sub PcPlugV2Form_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If GlobalErrorFlag = False Then
            ' Logging and reading stop before the settings are saved and the meter is closed.
            DataLogging1.StopSave(False)
            StopReadingData()
            SaveSettings()
            FT_Close(COMHandle)
        End If
        ' A failed opening sets GlobalErrorFlag; the handle it may have opened is closed here.
        If GlobalErrorFlag AndAlso COMHandle <> 0 Then FT_Close(COMHandle)

    End Sub

    Private Sub PcPlugV2Form_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' A disconnection has raised its own event already.
        If Not DeviceDisconnectedFlag Then
            RaiseEvent MeClosed(_deviceserial)
        End If

    End Sub

    ''' <summary>
    ''' The reader raises this on its own thread, after its message; the window closes on its own.
    ''' </summary>
    Public Sub HeadDisconnected()

        If InvokeRequired Then
            BeginInvoke(New MethodInvoker(AddressOf HeadDisconnected))
            Exit Sub
        End If
        DeviceDisconnectedFlag = True
        FT_Close(COMHandle)
        RaiseEvent Head_Disconnected(_deviceserial)
        System.Threading.Thread.Sleep(1000)
        Application.DoEvents()
        Me.Close()

    End Sub

    Public Sub DeviceDisconnected()

        If InvokeRequired Then
            BeginInvoke(New MethodInvoker(AddressOf DeviceDisconnected))
            Exit Sub
        End If
        DeviceDisconnectedFlag = True
        RaiseEvent Device_Disconnected(_deviceserial)
        System.Threading.Thread.Sleep(1000)
        Application.DoEvents()
        Me.Close()

    End Sub

#End Region

#Region " Display "

    ''' <summary>
    ''' The range buttons show their full scale, x1 ten times FSSCH and x10 FSSCH (as the siblings);
    ''' the saved range goes to the reader.
    ''' </summary>
    Public Sub SetGainRanges()

        Range1.Text = "0 - " & PcPlugV2EEPROM1.FSSCH * 10 & " W"
        Range10.Text = "0 - " & PcPlugV2EEPROM1.FSSCH & " W"
        ChangeRange(SelectedGain)

    End Sub

    Private Sub Range_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Range1.Click, Range10.Click

        ' The two buttons act as radio buttons.
        Range1.CheckState = CheckState.Unchecked
        Range10.CheckState = CheckState.Unchecked
        sender.CheckState = CheckState.Checked
        ChangeRange(If(sender.name = "Range1", 1, 10))
        ' The offset of the new range is reapplied.
        If OffSetCHKBX.CheckState = CheckState.Checked Then Offset(True, True) Else Offset(False, True)

    End Sub

    Public Sub ChangeRange(ByVal Range As Integer)

        Gain = Range
        SelectedGain = Range
        PcPlugV2Samples1.SelectedGain = Range
        StatisticsCTRL1.Gain = Range
        SetCTRLSMaxRanges()

    End Sub

    ''' <summary>
    ''' The maxima are the full scale of the range (energy: FSSCJ), with the scale factor and over
    ''' the beam area.
    ''' </summary>
    Public Sub SetCTRLSMaxRanges()

        Dim FullScale As Double = Math.Round(If(MeasureMode = 2, PcPlugV2EEPROM1.FSSCJ, PcPlugV2EEPROM1.FSSCH * 10 / Gain) * MultiplyFactor / _area, 1)

        TrendGraph.YMinRealD = 0
        TrendGraph.YMinVisualD = 0
        TrendGraph.YMin_TXTBX.Text = 0

        Number.SlideMaxlabel = FullScale & ""
        Number.SlideMax = FullScale
        Number.SlideMin = 0
        Number.SlideMinLabel = "0"

        TrendGraph.YMaxRealD = FullScale
        TrendGraph.YMaxVisualD(1) = FullScale
        NeedleGraph1.Max = FullScale
        TrendGraph.YMax_TXTBX.Text = FullScale.ToString(Globalization.CultureInfo.InvariantCulture)

    End Sub

    Public Sub DefineDecimals()

        Decimals = "#0.000"
        Number.Precision = Decimals
        Graphnumber.Precision = Decimals
        NeedleGraph1.Precision = Decimals
        StatisticsCTRL1.Precision = Decimals
        EnergyFitChart.Precision = Decimals

    End Sub

    Public Sub SetDisplayCTRLS()

        SetCTRLSMaxRanges()

        SplitContainer1.Panel2.Controls.Add(Number)
        Number.Dock = DockStyle.Fill
        TrendGraph.Y_Title = "Power"
        SplitContainer1.Panel2.Controls.Add(TrendGraph)
        TrendGraph.Dock = DockStyle.Fill
        SplitContainer1.Panel2.Controls.Add(EnergyFitChart)
        EnergyFitChart.Dock = DockStyle.Fill
        SplitContainer1.Panel2.Controls.Add(NeedleGraph1)
        NeedleGraph1.Dock = DockStyle.Fill

        TableLayoutPanel1.Controls.Add(Graphnumber, 0, 0)
        Graphnumber.Dock = DockStyle.Fill
        TableLayoutPanel1.Controls.Add(StatisticsCTRL1, 1, 0)
        StatisticsCTRL1.Dock = DockStyle.Fill
        TableLayoutPanel1.Controls.Add(Thermo2, 2, 0)
        Thermo2.Dock = DockStyle.Fill

        ' The unit reaches every display now that all of them exist.
        MeasureUnit = "W"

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
    ''' Shows the display of DisplayMode (1 number, 2 trend, 3 needle); the statistics take the
    ''' place of the small number when it is hidden, the thermometer's column needs a thermistor.
    ''' </summary>
    Public Sub SetDisplayVisible()

        TableLayoutPanel1.ColumnStyles(2).Width = If(Termi, 75, 0)

        If DisplayMode = 1 Then
            Number.Visible = True
            Number.SetLines()
            TrendGraph.Visible = False
            EnergyFitChart.Visible = False
            Graphnumber.Visible = False
            NeedleGraph1.Visible = False
            TableLayoutPanel1.SetCellPosition(StatisticsCTRL1, New TableLayoutPanelCellPosition(0, 0))
            TableLayoutPanel1.SetColumnSpan(StatisticsCTRL1, 2)
        End If

        If DisplayMode = 2 Then
            TableLayoutPanel1.SetCellPosition(StatisticsCTRL1, New TableLayoutPanelCellPosition(1, 0))
            TableLayoutPanel1.SetColumnSpan(StatisticsCTRL1, 1)
            Number.Visible = False
            NeedleGraph1.Visible = False
            Graphnumber.Visible = True
            If MeasureMode = 1 Then
                EnergyFitChart.Visible = False
                TrendGraph.Visible = True
                TrendGraph.YMinRealD = 0
                TrendGraph.X_Min = 0
                TrendGraph.AutosizeCHBX.Checked = formSettings.GraphAutosizeCHBX
                If formSettings.XCMBOXIndex < 0 Then formSettings.XCMBOXIndex = 4
                TrendGraph.XXIntervalCMBOX.SelectedIndex = formSettings.XCMBOXIndex
                TrendGraph.ResetGraphBTN.PerformClick()
                TrendGraph.BringToFront()
            Else
                ' Energy and FIT show one point per pulse or measurement.
                TrendGraph.Visible = False
                EnergyFitChart.Visible = True
                EnergyFitChart.AutosizeCHBX.Checked = formSettings.EnergyGraphAutosizeCHBX
                EnergyFitChart.X_Max = Convert.ToInt16(formSettings.EnergyGraphXmax)
                EnergyFitChart.X_Min = Convert.ToInt16(formSettings.EnergyGraphXmin)
                EnergyFitChart.ResetGraphBTN.PerformClick()
                EnergyFitChart.BringToFront()
            End If
            Graphnumber.BringToFront()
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

    Private Sub TimerAcquisition_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerAcquisition.Tick

        UpdateDisplay()

    End Sub

    ''' <summary>
    ''' Shows the reader's latest state: an overflow or an over-temperature stops the reading being
    ''' shown; otherwise the temperature and, in power mode, the sample (scaled by the scale factor,
    ''' per beam area, averaged when an average is set) on the display of the display mode. The
    ''' reader itself feeds the statistics and the data log.
    ''' </summary>
    Private Sub UpdateDisplay()

        StatisticsCTRL1.Area = _area

        If PcPlugV2Samples1.Overflow Then
            Number.NumericValueLBL.Text = "-----"
            Graphnumber.NumValueLBL.Text = "-----"
            Number.NumericSlideVal = 9999999
            StatisticsCTRL1.OverflowLBL.Visible = True
            StatisticsCTRL1.OverflowLBL.BringToFront()
            DataLogging1.OverFlowAlarm = True
            Exit Sub
        End If

        If PcPlugV2Samples1.Cool Then
            Number.NumericValueLBL.Text = "-----"
            Graphnumber.NumValueLBL.Text = "-----"
            Number.NumericSlideVal = 9999999
            PanelCOOL.Visible = True
            COOL_LBL.Visible = True
            PanelCOOL.BringToFront()
            DataLogging1.CoolAlarm = True
            Exit Sub
        End If

        PanelCOOL.Visible = False
        StatisticsCTRL1.OverflowLBL.Visible = False
        DataLogging1.OverFlowAlarm = False
        DataLogging1.CoolAlarm = False

        Number.Precision = Decimals
        Graphnumber.Precision = Decimals
        NeedleGraph1.Precision = Decimals
        TrendGraph.Precision = Decimals
        StatisticsCTRL1.Precision = Decimals
        DataLogging1.Precision = Decimals
        DataLogging1.Gain = Gain
        StatisticsCTRL1.Gain = Gain

        ' -999 stands for no temperature when the head has no thermistor.
        If Termi Then
            Thermo2.Value = PcPlugV2Samples1.Temperature
            TrendGraph.Temp = PcPlugV2Samples1.Temperature
            DataLogging1.Temperature = PcPlugV2Samples1.Temperature
            StatisticsCTRL1.Temperature = PcPlugV2Samples1.Temperature
        Else
            DataLogging1.Temperature = -999
            StatisticsCTRL1.Temperature = -999
        End If

        CheckDecimals()

        If MeasureMode = 1 Then

            Dim DoStore As Boolean = False
            Dim Sample As Double = PcPlugV2Samples1.Sample * MultiplyFactor / _area

            ' With an average set, every AverageListCount-th tick shows the mean of the ticks
            ' before; 0 shows every sample.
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

            If DoStore Then
                ' Number stays current in every mode, so switching back shows the latest value.
                Number.NumericValue = SampleDEF
                Number.NumericSlideVal = SampleDEF
                If DisplayMode = 2 Then
                    TrendGraph.Sample = SampleDEF
                    Graphnumber.NumericValue = SampleDEF
                ElseIf DisplayMode = 3 Then
                    NeedleGraph1.NeedleValue(CInt(SampleMultiplyFactor)) = SampleDEF
                End If
            End If

        End If

    End Sub

    Private Sub NumberCHKBX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumberCHKBX.Click, TrendCHKBX.Click, NeedleCHKBX.Click, BarsCHKBX.Click

        ' The four boxes act as one radio group; the clicked one's name picks display mode 1 to 4.
        NumberCHKBX.CheckState = CheckState.Unchecked
        TrendCHKBX.CheckState = CheckState.Unchecked
        NeedleCHKBX.CheckState = CheckState.Unchecked
        BarsCHKBX.CheckState = CheckState.Unchecked

        sender.checkstate = CheckState.Checked

        Select Case sender.name
            Case "NumberCHKBX"
                ChangeDisplayMode(1)
            Case "TrendCHKBX"
                ChangeDisplayMode(2)
            Case "NeedleCHKBX"
                ChangeDisplayMode(3)
            Case "BarsCHKBX"
                ChangeDisplayMode(4)
        End Select

    End Sub

#End Region

End Class
