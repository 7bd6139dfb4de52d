' Runs one sensor window over a USB serial link. On load it opens the device by serial number,
' configures the link and asks the head for its name and serial, then builds the sample reader,
' displays, statistics and logging objects and wires their events to this form. Settings are kept
' per sensor head, keyed by the head serial read while opening; ApplySettings restores them and
' SaveSettings writes them back when the form closes normally. Several property setters push
' values into child objects created in Load, so those objects must exist before the setters run.
' On closing, GlobalErrorFlag chooses between a full shutdown and only releasing the handle, and
' disconnect notifications are moved to the UI thread before the window closes itself.
Partial Public Class PcPlugV3Form
    Inherits System.Windows.Forms.Form

#Region "PROPRIETA'"

    ''' <summary>
    ''' The handle stored here is the one passed to every FT_ call in this form and to the EEPROM
    ''' and sample reader objects built in Load.
    ''' </summary>
    Public WriteOnly Property CommunicationHandle() As Integer
        Set(ByVal value As Integer)
            COMHandle = value
        End Set
    End Property

    ''' <summary>
    ''' Load uses this serial to open the device. The form also sends it with its events
    ''' (activation, closing, disconnections) so the receiver can tell which window raised them.
    ''' </summary>
    Public WriteOnly Property DeviceSerial() As String
        Set(ByVal value As String)
            _deviceserial = value
        End Set
    End Property

    ''' <summary>
    ''' Shown uses this 1-based number to cascade the window by 40*(n-1) pixels. Device 1 stays in
    ''' place and device 3 moves 80 px right and down.
    ''' </summary>
    Public WriteOnly Property DeviceNumber() As Integer
        Set(ByVal value As Integer)
            _devicenumber = value
        End Set
    End Property

    ''' <summary>
    ''' Set from the head's reply while opening. It is also the settings key, so each head keeps its
    ''' own saved settings.
    ''' </summary>
    Public Property HeadSerial() As String
        Get
            Return _headserial
        End Get
        Set(ByVal value As String)
            _headserial = value
        End Set
    End Property

    ''' <summary>
    ''' The value is used as a .NET numeric format string, so "0.000" shows 1.23456 as "1.235". In
    ''' measure modes 2 and 3 both number labels are reformatted at once from the last energy value.
    ''' In other modes only the trend graph's precision changes.
    ''' </summary>
    Public Property Decimals() As String
        Get
            Return _decimals
        End Get
        Set(ByVal value As String)
            _decimals = value
            If MeasureMode = 2 Or MeasureMode = 3 Then
                Number.NumericValueLBL.Text = LastEnergyFITValue1.samplevalue.ToString(_decimals)
                Graphnumber.NumValueLBL.Text = LastEnergyFITValue1.samplevalue.ToString(_decimals)
            End If
            TrendGraph.Precision = value
        End Set
    End Property

    ''' <summary>
    ''' The prefix is read only after DefineMeasurementUnit and SetGainsOnMeasureMode have run, so
    ''' the three displays get whatever prefix is current at that point. For example, prefix "m" and
    ''' unit "W" give "mW".
    ''' </summary>
    Public Property MeasureUnit() As String
        Get
            Return _measureunit
        End Get
        Set(ByVal value As String)
            _measureunit = value
            DefineMeasurementUnit()
            SetGainsOnMeasureMode()
            StatisticsCTRL1.MeasureUnit = MeasureUnitPrefix + _measureunit
            EnergyFitChart.MeasureUnit = MeasureUnitPrefix + _measureunit
            TrendGraph.MeasureUnit = MeasureUnitPrefix + _measureunit
        End Set
    End Property

    ''' <summary>
    ''' Setting the prefix alone does not refresh any display. The displays pick it up the next time
    ''' MeasureUnit is set.
    ''' </summary>
    Public Property MeasureUnitPrefix() As String
        Get
            Return _measureunitprefix
        End Get
        Set(ByVal value As String)
            _measureunitprefix = value
        End Set
    End Property

    ''' <summary>
    ''' Forwarded to the statistics and logging objects so both hold the same factor as the form.
    ''' </summary>
    Public Property SampleMultiplyFactor() As Double
        Get
            Return _samplemultiplyfactor
        End Get
        Set(ByVal value As Double)
            _samplemultiplyfactor = value
            StatisticsCTRL1.SampleMultiplyFactor = _samplemultiplyfactor
            DataLogging1.SampleMultiplyFactor = _samplemultiplyfactor
        End Set
    End Property

    Public Property Gain() As Integer
        Get
            Return _gain
        End Get
        Set(ByVal value As Integer)
            _gain = value
        End Set
    End Property

    Public Property SelectedGain() As Integer
        Get
            Return _selectedgain
        End Get
        Set(ByVal value As Integer)
            _selectedgain = value
        End Set
    End Property

    Public Property StatMode() As Integer
        Get
            Return _statmode
        End Get
        Set(ByVal value As Integer)
            _statmode = value
        End Set
    End Property

    Public Property StatDuration() As Integer
        Get
            Return _statduration
        End Get
        Set(ByVal value As Integer)
            _statduration = value
        End Set
    End Property

    Public Property SaveStatDir() As String
        Get
            Return _savestatdir
        End Get
        Set(ByVal value As String)
            _savestatdir = value
            StatisticsCTRL1.SaveFileStatDirectory = value
        End Set
    End Property

    Public Property DisplayMode() As Integer
        Get
            Return _displaymode
        End Get
        Set(ByVal value As Integer)
            _displaymode = value
        End Set
    End Property

    ''' <summary>
    ''' Forwarded to the reader, statistics and logging objects, so it must not be set before Load
    ''' creates them. In this form, modes 1 and 3 select the power/fit stat setting, mode 2 the
    ''' energy one, and modes 2 and 3 show energy values.
    ''' </summary>
    Public Property MeasureMode As Integer
        Get
            Return _measuremode
        End Get
        Set(ByVal value As Integer)
            _measuremode = value
            PcPlugV3Samples1.MeasureMode = value
            StatisticsCTRL1.MeasureMode = value
            DataLogging1.MeasureMode = value
        End Set
    End Property

    Public Property Termi() As Boolean
        Get
            Return _termi
        End Get
        Set(ByVal value As Boolean)
            _termi = value
        End Set
    End Property

    ''' <summary>
    ''' Created on first use. The same instance is then reused with whatever SettingsKey was set
    ''' last.
    ''' </summary>
    Private ReadOnly Property Settings As System.Configuration.ApplicationSettingsBase
        Get
            If _settings Is Nothing Then
                _settings = New My.MySettings()
            End If
            Return _settings
        End Get
    End Property

#End Region

    Private Sub SaveSettings()

        ' The key must be set before values are written so they go to this head's section.
        Settings.SettingsKey = HeadSerial

        formSettings = CType(Settings, My.MySettings)

        ' SelectedIndex is -1 when no tab is selected; skipping that case leaves the previously
        ' saved tab unchanged.
        If MainTabCTRL.SelectedIndex >= 0 Then
            formSettings.MainTabSelected = MainTabCTRL.SelectedIndex
        End If

        formSettings.NumberSelected = NumberCHKBX.Checked
        formSettings.TrendSelected = TrendCHKBX.Checked
        formSettings.NeedleSelected = NeedleCHKBX.Checked
        formSettings.BarsSelected = BarsCHKBX.Checked
        formSettings.DisplayMode = DisplayMode

        formSettings.StatHours = StatHoursTXT.Text
        formSettings.StatMin = StatMinTXT.Text
        formSettings.StatSec = StatSecTXT.Text
        ' The duration is in seconds. For example, 1 h, 2 min and 3 s gives 3600 + 120 + 3 = 3723.
        ' Fractions are allowed, so 0.5 min adds 30. Blank or non-numeric text counts as 0.
        formSettings.StatDuration = CInt(StatPartToDouble(formSettings.StatHours) * 3600 + StatPartToDouble(formSettings.StatMin) * 60 + StatPartToDouble(formSettings.StatSec))

        formSettings.DirectoryFileStat = SaveStatDir

        ' The combo index goes under the power/fit entry for modes 1 and 3 and under the energy
        ' entry for mode 2. With no selection, or any other mode, neither entry changes.
        If StatModeCMB.SelectedIndex >= 0 Then
            If MeasureMode = 1 Or MeasureMode = 3 Then
                formSettings.PowerFitStatMode = StatModeCMB.SelectedIndex
            End If
            If MeasureMode = 2 Then
                formSettings.EnergyStatMode = StatModeCMB.SelectedIndex
            End If
        End If

        formSettings.AccAccSelected = AccAccCHBX.Checked
        formSettings.AccNatSelected = AccNaturalCHBX.Checked

        formSettings.Filter50OFF = Filter50OFF.Checked
        formSettings.Filter50ON = Filter50ON.Checked

        ' Graph limits are stored as the raw text of their boxes, not as parsed numbers.
        If TrendGraph IsNot Nothing Then
            formSettings.GraphYMax = TrendGraph.YMax_TXTBX.Text
            formSettings.GraphYMin = TrendGraph.YMin_TXTBX.Text
            formSettings.GraphXMinHour = TrendGraph.GraphXMinH_TXT.Text
            formSettings.GraphXMinMin = TrendGraph.GraphXMinM_TXT.Text
            formSettings.GraphXMinSec = TrendGraph.GraphXMinS_TXT.Text
            formSettings.GraphXMaxHour = TrendGraph.GraphXMaxH_TXT.Text
            formSettings.GraphXMaxMin = TrendGraph.GraphXMaxM_TXT.Text
            formSettings.GraphXMaxSec = TrendGraph.GraphXMaxS_TXT.Text
            formSettings.GraphAutosizeCHBX = TrendGraph.AutosizeCHBX.Checked
            formSettings.GraphFixedChecked = TrendGraph.FIXED_CHBX.Checked
            formSettings.GraphScrollingChecked = TrendGraph.SCROLLING_CHBX.Checked
            formSettings.GraphAutosizingChecked = TrendGraph.AUTOSIZING_CHBX.Checked
            formSettings.XCMBOXIndex = TrendGraph.XXIntervalCMBOX.SelectedIndex
        End If

        If EnergyFitChart IsNot Nothing Then
            formSettings.EnergyGraphAutosizeCHBX = EnergyFitChart.AutosizeCHBX.Checked
            formSettings.EnergyGraphXmin = EnergyFitChart.XMin_TXT.Text
            formSettings.EnergyGraphXmax = EnergyFitChart.XMax_TXT.Text
        End If

        formSettings.MultiplyFactor = MultiplyFactor

        formSettings.CalDueCHBX = CalDueCHBX.Checked

        formSettings.ProcessLimMax = LimitsMaxTXT.Text
        formSettings.ProcessLimMin = LimitsMINTXT.Text

        ' Writes every value assigned above under the current key.
        Settings.Save()

    End Sub

    Private Sub ApplySettings()

        ' The key is set before Reload so the values reloaded are this head's rather than those of
        ' the previous key.
        Settings.SettingsKey = HeadSerial

        Settings.Reload()

        formSettings = CType(Settings, My.MySettings)

        MainTabCTRL.SelectedIndex = formSettings.MainTabSelected
        NumberCHKBX.Checked = formSettings.NumberSelected
        TrendCHKBX.Checked = formSettings.TrendSelected
        NeedleCHKBX.Checked = formSettings.NeedleSelected
        BarsCHKBX.Checked = formSettings.BarsSelected
        ' Assigned through the property rather than the field.
        DisplayMode = formSettings.DisplayMode

        AccNaturalCHBX.Checked = formSettings.AccNatSelected
        AccAccCHBX.Checked = formSettings.AccAccSelected

        Filter50OFF.Checked = formSettings.Filter50OFF
        Filter50ON.Checked = formSettings.Filter50ON

        ' Acceleration status is the inverse of the natural checkbox: natural checked gives False.
        If AccNaturalCHBX.Checked = True Then
            PowerAccelerationStatus = False
        Else
            PowerAccelerationStatus = True
        End If

        StatHoursTXT.Text = formSettings.StatHours
        StatMinTXT.Text = formSettings.StatMin
        StatSecTXT.Text = formSettings.StatSec
        ' Both the combo and StatMode are restored from the power/fit entry.
        StatModeCMB.SelectedIndex = formSettings.PowerFitStatMode
        StatDuration = formSettings.StatDuration
        StatMode = formSettings.PowerFitStatMode
        SaveStatDir = formSettings.DirectoryFileStat
        MultiplyFactor = formSettings.MultiplyFactor
        MulFactorTXT.Text = MultiplyFactor.ToString
        CalDueCHBX.Checked = formSettings.CalDueCHBX

        LimitsMaxTXT.Text = formSettings.ProcessLimMax
        LimitsMINTXT.Text = formSettings.ProcessLimMin

        ' Lets the UI process the messages raised by the control changes above before the caller
        ' continues.
        Application.DoEvents()

    End Sub

    Private Sub PcPlugV3Form_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated

        ' Raised on every activation so the owner can highlight the matching device.
        RaiseEvent HighligthInStart(_deviceserial)

    End Sub

    Private Sub OpenCommunicationPcPlugV3(ByVal LP_dev_serialnumber As String)

        TableInit()
        Try
            ' Any non-OK status throws and lands in the Catch, which reports the error and closes
            ' the form.
            FT_Status = FT_OpenBySerialNumber(LP_dev_serialnumber, FT_OPEN_BY_SERIAL_NUMBER, COMHandle)
            If FT_Status <> FT_OK Then
                Throw New Exception
            Else
                ' Link set to 38400 baud, 8 data bits, 1 stop bit, no parity, no flow control, 500
                ' ms read and 100 ms write timeouts. Only the status returned by the purge is
                ' checked, because each call overwrites the previous one.
                FT_Status = FT_SetBaudRate(COMHandle, 38400)
                FT_Status = FT_SetDataCharacteristics(COMHandle, FT_BITS_8, FT_STOP_BITS_1, FT_PARITY_NONE)
                FT_Status = FT_SetFlowControl(COMHandle, FT_FLOW_NONE, 0, 0)
                FT_Status = FT_SetTimeouts(COMHandle, 500, 100)
                ' Clearing both buffers keeps stale bytes from mixing into the command replies
                ' read below.
                FT_Status = FT_Purge(COMHandle, FT_PURGE_RX Or FT_PURGE_TX)
                If FT_Status <> FT_OK Then
                    Throw New Exception
                Else
                    Dim BytesWritten As Integer
                    Dim RxBytes As Integer = 0
                    Dim USBString As String
                    USBString = Space(9)
                    Dim BytesRead As Integer = 0
                    FT_Read_String(COMHandle, USBString, RxBytes, BytesRead)
                    ' Each query uses the same handshake: write the command, wait 50 ms, ask how
                    ' many bytes are queued, size the buffer to that count, then read. A blank
                    ' reply means the head did not answer and is treated as a failure.
                    FT_Status = FT_Write_String(COMHandle, "*COMMAND:", 9, BytesWritten)
                    Threading.Thread.Sleep(50)
                    FT_Status = FT_GetQueueStatus(COMHandle, RxBytes)
                    ' With zero queued bytes the buffer is the empty string, which
                    ' IsNullOrWhiteSpace rejects.
                    USBString = Space(RxBytes)
                    FT_Status = FT_Read_String(COMHandle, USBString, RxBytes, BytesRead)
                    If String.IsNullOrWhiteSpace(USBString) Then
                        Throw New Exception
                    Else
                        'OK, connection established
                        Threading.Thread.Sleep(50)
                        FT_Status = FT_Write_String(COMHandle, "*HEADN:", 7, BytesWritten)
                        Threading.Thread.Sleep(50)
                        FT_Status = FT_GetQueueStatus(COMHandle, RxBytes)
                        USBString = Space(RxBytes)
                        FT_Status = FT_Read_String(COMHandle, USBString, RxBytes, BytesRead)
                        If String.IsNullOrWhiteSpace(USBString) Then
                            Throw New Exception
                        Else
                            Threading.Thread.Sleep(50)
                            ' The name is the 8 characters after the first two, so the reply needs
                            ' at least 10 characters. A shorter reply makes Substring throw
                            ' ArgumentOutOfRangeException, which the Catch below handles like any
                            ' other failure.
                            HeadName = USBString.Substring(2, 8)
                            ' Called after HeadName is set; the title below uses the HeadPN it
                            ' provides.
                            GetHeadPartNumber()
                            FT_Status = FT_Write_String(COMHandle, "*SERNU:", 7, BytesWritten)
                            Threading.Thread.Sleep(50)
                            FT_Status = FT_GetQueueStatus(COMHandle, RxBytes)
                            USBString = Space(RxBytes)
                            FT_Status = FT_Read_String(COMHandle, USBString, RxBytes, BytesRead)
                            If String.IsNullOrWhiteSpace(USBString) Then
                                Throw New Exception
                            Else
                                Threading.Thread.Sleep(50)
                                ' Takes 6 characters from index 2, so the reply needs at least 8.
                                ' It is assigned through the property, so it becomes the settings
                                ' key.
                                HeadSerial = USBString.Substring(2, 6)
                                Me.Text = "ORION      Sensor Name: " + HeadPN + _
                                "     Sensor Serial Number: " + _headserial

                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Critical Error in communication with sensor. ORION will be closed", "COM ERROR!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' With this flag set, FormClosing skips stopping the logging, stopping the reading and
            ' saving the settings, and only closes the handle.
            GlobalErrorFlag = True
            Me.Close()
        End Try

    End Sub

    Private Sub PcPlugV3Form_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        ' The connection is opened first because the EEPROM and sample reader objects below are
        ' constructed with COMHandle.
        OpenCommunicationPcPlugV3(_deviceserial)

        PcPlugV3EEPROM1 = New PcPlugV3EEPROM(COMHandle)

        PcPlugV3Samples1 = New PLUS2_64_Samples(COMHandle)

        EEPROMForm = New EEPROMForm

        EditLambdaForm = New LambdaEdit
        StatisticsCTRL1 = New StatisticsCTRL
        Number = New DisplayNumber
        TrendGraph = New Graph
        Graphnumber = New NumberForGraph
        Thermo2 = New Thermometer2
        DataLogging1 = New DataLogging
        EnergyFitChart = New EnergyFitGraph
        NeedleGraph1 = New NeedleGraph
        ' The trend graph gets the acquisition timer's interval, in milliseconds, as its rate.
        TrendGraph.AcquisitionRate = TimerAcquisition.Interval

        TrendGraph.IsPLUS2 = True

        ' The reader receives the logging and statistics objects directly, so samples reach them
        ' without passing through the form.
        PcPlugV3Samples1.DataLoggingClass = DataLogging1
        PcPlugV3Samples1.StatCTRL = StatisticsCTRL1


        ' Indexes 0 to 3 map to the lambda editor's four fixed-lambda buttons.
        FixedLambdaBTN_Array = New CheckBox() {EditLambdaForm.FixedLambdaBTN1, EditLambdaForm.FixedLambdaBTN2, EditLambdaForm.FixedLambdaBTN3, EditLambdaForm.FixedLambdaBTN4}


        AddHandler EditLambdaForm.LambdaTextchanged, AddressOf LambdaTextChanged
        AddHandler EditLambdaForm.UserLambda1Added, AddressOf UserLambda1Added
        AddHandler EditLambdaForm.UserLambda2Added, AddressOf UserLambda2Added
        AddHandler EditLambdaForm.UserLambda3Added, AddressOf UserLambda3Added
        AddHandler EditLambdaForm.UserLambda4Added, AddressOf UserLambda4Added
        AddHandler EditLambdaForm.UserLambda5Added, AddressOf UserLambda5Added
        AddHandler EditLambdaForm.UserLambda6Added, AddressOf UserLambda6Added

        AddHandler PcPlugV3Samples1.EnergyReady, AddressOf EnergyReady
        AddHandler PcPlugV3Samples1.EnergyTriggered, AddressOf EnergyTriggered
        AddHandler PcPlugV3Samples1.EnergyMeasureDone, AddressOf EnergyMeasureDone

        AddHandler PcPlugV3Samples1.FitReady, AddressOf FitReady
        AddHandler PcPlugV3Samples1.FitTriggered, AddressOf FitTriggered
        AddHandler PcPlugV3Samples1.FitMeasDone_Wait, AddressOf FitMeasDone_Wait

        ' Disconnection events arrive on the reader's thread; both handlers marshal themselves to
        ' the UI thread.
        AddHandler PcPlugV3Samples1.DeviceDisconnected, AddressOf DeviceDisconnected
        AddHandler PcPlugV3Samples1.HeadDisconnected, AddressOf HeadDisconnected

        AddHandler DataLogging1.TimedLogStopped, AddressOf TimedLogStopped
        AddHandler DataLogging1.SetGraphForTimedLog, AddressOf SetGraphForTimedLog

    End Sub

    Private Sub PcPlugV3Form_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown

        ' Moves the window by 40 px right and down for each device number above 1.
        Me.Location = New Point(Me.Location.X + 40 * (_devicenumber - 1), Me.Location.Y + 40 * (_devicenumber - 1))

        ShowInTaskbar = True

        Application.DoEvents()

        ' Acquisition starts only after the window is visible and pending messages are processed.
        Run()

    End Sub

    Private Sub PcPlugV3Form_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' On the normal path, logging and reading stop before settings are saved and the handle is
        ' closed.
        If GlobalErrorFlag = False Then
            DataLogging1.StopSave(False)
            StopReadingData()
            SaveSettings()
            FT_Close(COMHandle)
        End If
        ' A failed opening sets GlobalErrorFlag; the handle it may have opened is closed here.
        If GlobalErrorFlag AndAlso COMHandle <> 0 Then FT_Close(COMHandle)

    End Sub

    Private Sub PcPlugV3Form_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' Not raised when a disconnect caused the close; the disconnect handlers raise their own
        ' events instead.
        If DeviceDisconnectedFlag = False Then
            RaiseEvent MeClosed(_deviceserial)
        End If

    End Sub

    Public Sub HeadDisconnected()
        ' The reader raises it on its thread, which then ends: the window closes on its own.
        If InvokeRequired Then BeginInvoke(New MethodInvoker(AddressOf HeadDisconnected)) : Return
        ' Setting the flag first stops FormClosed from also raising MeClosed.
        DeviceDisconnectedFlag = True
        ' Unlike DeviceDisconnected, this handler closes the handle itself before notifying.
        FT_Close(COMHandle)
        RaiseEvent Head_Disconnected(_deviceserial)
        Threading.Thread.Sleep(1000)
        Application.DoEvents()
        Me.Close()
    End Sub

    Public Sub DeviceDisconnected()
        ' The reader raises it on its thread, which then ends: the window closes on its own.
        If InvokeRequired Then BeginInvoke(New MethodInvoker(AddressOf DeviceDisconnected)) : Return
        DeviceDisconnectedFlag = True
        ' The handle is not closed here; on the normal closing path FormClosing closes it.
        RaiseEvent Device_Disconnected(_deviceserial)
        ' Blocks the UI thread for one second before pumping messages and closing.
        Threading.Thread.Sleep(1000)
        Application.DoEvents()
        Me.Close()
    End Sub

End Class
