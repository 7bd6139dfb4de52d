' Drives one sensor window over the D2XX serial link. On Load it opens the link by device serial,
' checks the sensor's status word and reads the head name and serial. Only then does it build the
' EEPROM, sample and display helpers, which all share the one COMHandle. Shown then calls Run,
' which restores the settings stored under HeadSerial, reads the EEPROM, sends the mode and
' response-time commands and starts acquisition. A failed step while opening sets GlobalErrorFlag
' and closes the window, and Load, Shown and FormClosing each test that flag to skip their normal
' work. Closing saves the same keyed settings, while the disconnection handlers close the window
' without raising MeClosed.
Imports ORION.PLUS2_64_EEPROM
Imports ORION.PLUS2_64_Samples
Imports ORION.SerialPortClass
Imports System.Windows.Forms.DataVisualization.Charting
Imports ORION.StartUpForm

Partial Public Class PLUS2_64_Form
    Inherits System.Windows.Forms.Form

#Region "64 PLUS EVENTS"
#End Region

    ''' <summary>
    ''' Raised on every activation, not only the first, and carries the device serial that
    ''' identifies this window to its listeners.
    ''' </summary>
    Private Sub PLUS2_64_Form_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        'Handle for init position and highligting form in 1st start up
        RaiseEvent HighligthInStart(_deviceserial)

    End Sub

#Region "64 PLUS PROPERTIES"

    ''' <summary>
    ''' OpenCommunicationPlus2 passes COMHandle to FT_OpenBySerialNumber, which fills in the opened
    ''' handle, so a value set here before Load is replaced by that call.
    ''' </summary>
    Public WriteOnly Property CommunicationHandle As Integer
        Set(ByVal value As Integer)
            COMHandle = value
        End Set
    End Property

    Public WriteOnly Property DeviceSerial As String
        Set(ByVal value As String)
            _deviceserial = value
        End Set
    End Property

    ''' <summary>
    ''' Used only in Shown to stagger the window on screen; a value of 1 leaves the window where it
    ''' was placed.
    ''' </summary>
    Public WriteOnly Property DeviceNumber As Integer
        Set(ByVal value As Integer)
            _devicenumber = value
        End Set
    End Property

    Public Property HeadSerial As String
        Set(ByVal value As String)
            _headserial = value
        End Set
        Get
            Return _headserial
        End Get
    End Property


    Public Property HeadName As String
        Set(ByVal value As String)
            _headname = value

        End Set
        Get
            Return _headname
        End Get
    End Property

    ''' <summary>
    ''' The value is a .NET numeric format string used for both numeric labels and as the trend
    ''' graph's precision; for example "0.00" shows 12.3456 as "12.35".
    ''' </summary>
    Public Property Decimals As String
        Set(ByVal value As String)
            _decimals = value
            ' The labels are refreshed at once from the last stored sample only in modes 2 and 3.
            If MeasureMode = 2 Or MeasureMode = 3 Then

                Me.Number.NumericValueLBL.Text = LastEnergyFITValue1.samplevalue.ToString(_decimals)
                Me.Graphnumber.NumValueLBL.Text = LastEnergyFITValue1.samplevalue.ToString(_decimals)
            End If

            Me.TrendGraph.Precision = value

        End Set
        Get
            Return _decimals
        End Get
    End Property

    Public Property MeasureUnit As String
        Set(ByVal value As String)
            _measureunit = value

            ' Both calls run before the prefix is read, so any change they make to
            ' MeasureUnitPrefix is included. With prefix "m" and unit "W", each of the three
            ' controls receives "mW".
            DefineMeasurementUnit()
            SetGainsOnMeasureMode()
            Me.StatisticsCTRL1.MeasureUnit = MeasureUnitPrefix + _measureunit
            Me.EnergyFitChart.MeasureUnit = MeasureUnitPrefix + _measureunit
            Me.TrendGraph.MeasureUnit = MeasureUnitPrefix + _measureunit

        End Set
        Get
            Return _measureunit
        End Get
    End Property

    Public Property MeasureUnitPrefix As String
        Set(ByVal value As String)
            _measureunitprefix = value
        End Set
        Get
            Return _measureunitprefix
        End Get
    End Property

    Public Property SampleMultiplyFactor As Double
        Set(ByVal value As Double)
            _samplemultiplyfactor = value
            ' The factor is forwarded at once to statistics and data logging, so the value held
            ' here and theirs stay equal.
            Me.StatisticsCTRL1.SampleMultiplyFactor = _samplemultiplyfactor
            Me.DataLogging1.SampleMultiplyFactor = _samplemultiplyfactor
        End Set
        Get
            Return _samplemultiplyfactor
        End Get
    End Property

    Public Property Gain As Integer
        Set(ByVal value As Integer)
            _gain = value

        End Set
        Get
            Return _gain
        End Get
    End Property

    Public Property SelectedGain As Integer
        Set(ByVal value As Integer)
            _selectedgain = value

        End Set
        Get
            Return _selectedgain
        End Get
    End Property

    Public Property StatMode As Integer
        Set(ByVal value As Integer)
            _statmode = value
        End Set
        Get
            Return _statmode
        End Get
    End Property

    Public Property StatDuration As Integer
        Set(ByVal value As Integer)
            _statduration = value
        End Set
        Get
            Return _statduration
        End Get
    End Property

    Public Property SaveStatDir As String
        Set(ByVal value As String)
            _savestatdir = value

            ' The directory is forwarded to the statistics control as well as stored here.
            Me.StatisticsCTRL1.SaveFileStatDirectory = value

        End Set
        Get
            Return _savestatdir
        End Get
    End Property

    Public Property DisplayMode As Integer
        Set(ByVal value As Integer)
            _displaymode = value

        End Set
        Get
            Return _displaymode
        End Get
    End Property

    Public Property MeasureMode As Integer
        Set(ByVal value As Integer)
            _measuremode = value

            ' The sample reader, statistics and data logging receive the same mode in one step.
            ' The code in this file tests 1, 2 and 3; Run sends *POWER: for 1 and *FIT: for 3.
            Me.Plus2_64_Samples1.MeasureMode = value
            Me.StatisticsCTRL1.MeasureMode = value
            Me.DataLogging1.MeasureMode = value
        End Set
        Get
            Return _measuremode
        End Get
    End Property

    Public Property Termi As Boolean
        Set(ByVal value As Boolean)
            _termi = value
        End Set
        Get
            Return _termi
        End Get
    End Property

#End Region

#Region "SETTINGS SAVING AND GETTING"
    Private ReadOnly Property Settings() As System.Configuration.ApplicationSettingsBase
        Get
            ' Created on first use, and later calls return the same instance, so the SettingsKey
            ' set in SaveSettings or ApplySettings stays on it.
            If _settings Is Nothing Then
                'Return default settings if undefined.
                _settings = New My.MySettings()
            End If
            Return _settings
        End Get
    End Property

    ''' <summary>
    ''' Stores the window state under the head serial as settings key, so each sensor head keeps its
    ''' own tabs, displays, statistics, graph scales and limits. FormClosing calls it after the head
    ''' serial has been read.
    ''' </summary>
    Private Sub SaveSettings()
        Settings.SettingsKey = Me.HeadSerial
        formSettings = CType(Settings, My.MySettings)
        ' The tab index is stored only when a tab is selected; a SelectedIndex of -1 keeps the
        ' earlier stored value.
        If (Me.MainTabCTRL.SelectedIndex >= 0) Then _
       formSettings.MainTabSelected = Me.MainTabCTRL.SelectedIndex
        formSettings.NumberSelected = Me.NumberCHKBX.Checked
        formSettings.TrendSelected = Me.TrendCHKBX.Checked
        formSettings.NeedleSelected = Me.NeedleCHKBX.Checked
        formSettings.BarsSelected = Me.BarsCHKBX.Checked

        formSettings.DisplayMode = Me.DisplayMode

        formSettings.StatHours = Me.StatHoursTXT.Text
        formSettings.StatMin = Me.StatMinTXT.Text
        formSettings.StatSec = Me.StatSecTXT.Text
        ' The duration is hours times 3600, plus minutes times 60, plus seconds. If
        ' StatPartToDouble returns the number written in each box, then 1, 30 and 15 give 3600 +
        ' 1800 + 15 = 5415 seconds.
        formSettings.StatDuration = StatPartToDouble(formSettings.StatHours) * 3600 + StatPartToDouble(formSettings.StatMin) * 60 + StatPartToDouble(formSettings.StatSec)
        formSettings.DirectoryFileStat = Me.SaveStatDir

        ' The selected statistics mode goes to PowerFitStatMode in modes 1 and 3 and to
        ' EnergyStatMode in mode 2. ApplySettings reads back only PowerFitStatMode.
        If (Me.StatModeCMB.SelectedIndex >= 0) Then
            If Me.MeasureMode = 1 Or Me.MeasureMode = 3 Then _
        formSettings.PowerFitStatMode = Me.StatModeCMB.SelectedIndex
            If Me.MeasureMode = 2 Then _
        formSettings.EnergyStatMode = Me.StatModeCMB.SelectedIndex
        End If


        formSettings.AccAccSelected = Me.AccAccCHBX.Checked
        formSettings.AccNatSelected = Me.AccNaturalCHBX.Checked


        ' Each graph group is guarded on its own, so a graph control that is Nothing skips only
        ' its own values.
        If Not (Me.TrendGraph Is Nothing) Then
            formSettings.GraphYMax = Me.TrendGraph.YMax_TXTBX.Text
            formSettings.GraphYMin = Me.TrendGraph.YMin_TXTBX.Text
            formSettings.GraphXMinHour = Me.TrendGraph.GraphXMinH_TXT.Text
            formSettings.GraphXMinMin = Me.TrendGraph.GraphXMinM_TXT.Text
            formSettings.GraphXMinSec = Me.TrendGraph.GraphXMinS_TXT.Text
            formSettings.GraphXMaxHour = Me.TrendGraph.GraphXMaxH_TXT.Text
            formSettings.GraphXMaxMin = Me.TrendGraph.GraphXMaxM_TXT.Text
            formSettings.GraphXMaxSec = Me.TrendGraph.GraphXMaxS_TXT.Text
            formSettings.GraphAutosizeCHBX = Me.TrendGraph.AutosizeCHBX.Checked

            formSettings.GraphFixedChecked = Me.TrendGraph.FIXED_CHBX.Checked
            formSettings.GraphScrollingChecked = Me.TrendGraph.SCROLLING_CHBX.Checked
            formSettings.GraphAutosizingChecked = Me.TrendGraph.AUTOSIZING_CHBX.Checked
            formSettings.XCMBOXIndex = Me.TrendGraph.XXIntervalCMBOX.SelectedIndex
        End If

        If Not (Me.EnergyFitChart Is Nothing) Then
            formSettings.EnergyGraphAutosizeCHBX = Me.EnergyFitChart.AutosizeCHBX.Checked
            formSettings.EnergyGraphXmin = Me.EnergyFitChart.XMin_TXT.Text
            formSettings.EnergyGraphXmax = Me.EnergyFitChart.XMax_TXT.Text
        End If

        formSettings.MultiplyFactor = Me.MultiplyFactor
        formSettings.CalDueCHBX = Me.CalDueCHBX.Checked
        formSettings.ProcessLimMax = Me.LimitsMaxTXT.Text
        formSettings.ProcessLimMin = Me.LimitsMINTXT.Text

        ' Save writes under the SettingsKey set at the top of this method.
        Settings.Save()
    End Sub

    ''' <summary>
    ''' Reload after setting the key reads this head's stored values before any are copied to
    ''' controls. It therefore must run after OpenCommunicationPlus2 has set HeadSerial.
    ''' </summary>
    Private Sub ApplySettings()
        Settings.SettingsKey = Me.HeadSerial
        Settings.Reload()
        formSettings = CType(Settings, My.MySettings)
        Me.MainTabCTRL.SelectedIndex = formSettings.MainTabSelected
        Me.NumberCHKBX.Checked = formSettings.NumberSelected
        Me.TrendCHKBX.Checked = formSettings.TrendSelected
        Me.NeedleCHKBX.Checked = formSettings.NeedleSelected
        Me.BarsCHKBX.Checked = formSettings.BarsSelected
        Me.DisplayMode = formSettings.DisplayMode
        Me.AccNaturalCHBX.Checked = formSettings.AccNatSelected
        Me.AccAccCHBX.Checked = formSettings.AccAccSelected

        ' Acceleration status is False only when the natural box is checked; it is True otherwise,
        ' including when neither box is checked.
        If (Me.AccNaturalCHBX.Checked = True) Then Me.PowerAccelerationStatus = False Else Me.PowerAccelerationStatus = True


        Me.StatHoursTXT.Text = formSettings.StatHours
        Me.StatMinTXT.Text = formSettings.StatMin
        Me.StatSecTXT.Text = formSettings.StatSec
        ' The combo index and StatMode are both restored from PowerFitStatMode, whatever the
        ' measure mode.
        Me.StatModeCMB.SelectedIndex = formSettings.PowerFitStatMode
        StatDuration = formSettings.StatDuration
        StatMode = formSettings.PowerFitStatMode
        SaveStatDir = formSettings.DirectoryFileStat

        ' The factor is restored before the text box is filled from it; Run later applies it
        ' through ChangeMulFactor.
        MultiplyFactor = formSettings.MultiplyFactor
        MulFactorTXT.Text = MultiplyFactor.ToString()

        Me.CalDueCHBX.Checked = formSettings.CalDueCHBX
        Me.LimitsMaxTXT.Text = formSettings.ProcessLimMax
        Me.LimitsMINTXT.Text = formSettings.ProcessLimMin

        ' Pending window messages are processed here, so the restored control states are painted
        ' before Run goes on to read the EEPROM.
        Application.DoEvents()
    End Sub

#End Region

#Region "64 PLUS COMMUNICATIONS"
    ''' <summary>
    ''' Opens the link and runs a fixed handshake. Each exchange writes a command, waits 50 ms, asks
    ''' how many bytes are queued and reads exactly that many into a blank string of that length. A
    ''' blank or too short reply at any step shows the error, sets GlobalErrorFlag, closes the
    ''' window and returns, leaving the caller to test the flag.
    ''' </summary>
    Private Sub OpenCommunicationPlus2(ByVal LP_dev_serialnumber As String)

        FT_Status = FT_OpenBySerialNumber(LP_dev_serialnumber, FT_OPEN_BY_SERIAL_NUMBER, COMHandle)
        If (FT_Status <> FT_OK) Then
            MessageBox.Show("Critical Error in communication with sensor. ORION will be closed", "COM ERROR!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            GlobalErrorFlag = True
            Me.Close()
            Exit Sub
        End If
        ' The line is set to 38400 baud, 8 data bits, 1 stop bit, no parity and no flow control,
        ' with read and write timeouts of 500 and 100 ms. Each call overwrites FT_Status, so only
        ' the purge result is tested below.
        FT_Status = FT_SetBaudRate(COMHandle, 38400)
        FT_Status = FT_SetDataCharacteristics(COMHandle, FT_DATA_BITS_8, FT_STOP_BITS_1, FT_PARITY_NONE)
        FT_Status = FT_SetFlowControl(COMHandle, FT_FLOW_NONE, 0, 0)
        FT_Status = FT_SetTimeouts(COMHandle, 500, 100)
        FT_Status = FT_Purge(COMHandle, FT_PURGE_RX Or FT_PURGE_TX)
        If (FT_Status <> FT_OK) Then
            MessageBox.Show("Critical Error in communication with sensor. ORION will be closed", "COM ERROR!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            GlobalErrorFlag = True
            Me.Close()
            Exit Sub
        End If


        Dim DTread As Integer = 0
        Dim RXread As Integer = 0
        Dim bytesreadFT As Integer = 0
        Dim BrutStringRead As String = Space(9)
        ' This read asks for DTread bytes, which is zero, and runs before the first command is
        ' written.
        FT_Read_String(COMHandle, BrutStringRead, DTread, bytesreadFT)
        Dim byteswrittenFT As Integer = 0
        ' The reply to this first command is only checked for being non-blank; its content is not
        ' used.
        FT_Status = FT_Write_String(COMHandle, "*COMMAND:", 9, byteswrittenFT)

        System.Threading.Thread.Sleep(50)
        Dim EEPromValue As UInt16
        Dim BinaryEEPromValue As String

        FT_Status = FT_GetQueueStatus(COMHandle, RXread)
        BrutStringRead = Space(RXread)
        FT_Status = FT_Read_String(COMHandle, BrutStringRead, RXread, bytesreadFT)
        If String.IsNullOrWhiteSpace(BrutStringRead) Then
            MessageBox.Show("Critical Error in communication with sensor. ORION will be closed", "COM ERROR!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            GlobalErrorFlag = True
            Me.Close()
            Exit Sub
        End If


        System.Threading.Thread.Sleep(50)
        FT_Status = FT_Write_String(COMHandle, "*STATUS:", 8, byteswrittenFT)
        System.Threading.Thread.Sleep(50)
        FT_Status = FT_GetQueueStatus(COMHandle, RXread)
        BrutStringRead = Space(RXread)
        FT_Status = FT_Read_String(COMHandle, BrutStringRead, RXread, bytesreadFT)
        ' The status reply needs at least seven characters because characters 2 to 6 are parsed as
        ' the status number.
        If String.IsNullOrWhiteSpace(BrutStringRead) OrElse BrutStringRead.Length < 7 Then
            MessageBox.Show("Critical Error in communication with sensor. ORION will be closed", "COM ERROR!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            GlobalErrorFlag = True
            Me.Close()
            Exit Sub
        End If

        System.Threading.Thread.Sleep(50)
        ' Characters 2 to 6 go through Convert.ToInt16, which throws on text that is not a decimal
        ' number in the Int16 range; no handler in this method catches it. In the 16-digit binary
        ' form the least significant bit comes last: status 5 becomes 0000000000000101, so index
        ' 15 is "1".
        EEPromValue = Convert.ToInt16(BrutStringRead.Substring(2, 5))
        BinaryEEPromValue = Convert.ToString(EEPromValue, 2).PadLeft(16, "0"c)

        ' Only an odd status value, with its low bit set, lets the handshake go on to name and
        ' serial. An even value ends in the error branch.
        If BinaryEEPromValue(15) = "1" Then

            FT_Status = FT_Write_String(COMHandle, "*HEADN:", 7, byteswrittenFT)
            System.Threading.Thread.Sleep(50)
            FT_Status = FT_GetQueueStatus(COMHandle, RXread)
            BrutStringRead = Space(RXread)
            FT_Status = FT_Read_String(COMHandle, BrutStringRead, RXread, bytesreadFT)
            If String.IsNullOrWhiteSpace(BrutStringRead) OrElse BrutStringRead.Length < 10 Then
                MessageBox.Show("Critical Error in communication with sensor. ORION will be closed", "COM ERROR!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                GlobalErrorFlag = True
                Me.Close()
                Exit Sub
            End If

            System.Threading.Thread.Sleep(50)
            ' The first two characters of the reply are skipped and the next eight form the name,
            ' so a reply shorter than ten characters is refused above.
            HeadName = BrutStringRead.Substring(2, 8)

            FT_Status = FT_Write_String(COMHandle, "*SERNU:", 7, byteswrittenFT)
            System.Threading.Thread.Sleep(50)
            FT_Status = FT_GetQueueStatus(COMHandle, RXread)
            BrutStringRead = Space(RXread)
            FT_Status = FT_Read_String(COMHandle, BrutStringRead, RXread, bytesreadFT)

            ' Substring(2, 6) below needs at least eight characters, hence the length check.
            If String.IsNullOrWhiteSpace(BrutStringRead) OrElse BrutStringRead.Length < 8 Then
                MessageBox.Show("Critical Error in communication with sensor. ORION will be closed", "COM ERROR!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                GlobalErrorFlag = True
                Me.Close()
                Exit Sub
            End If

            System.Threading.Thread.Sleep(50)
            ' The serial is characters 2 to 7 of the reply. HeadSerial later becomes the settings
            ' key, so it must be read before ApplySettings runs.
            HeadSerial = BrutStringRead.Substring(2, 6)

            ' The title shows the name and serial fields that were set just above.
            Me.Text = "ORION - 64 sample/second VERSION!!!!" & "      " & "Sensor Name: " & Me._headname & "  " & "Sensor Serial Number: " & Me._headserial

        Else
            MessageBox.Show("Critical Error in communication with sensor. ORION will be closed", "COM ERROR!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            GlobalErrorFlag = True
            Me.Close()
        End If


    End Sub
#End Region

    ''' <summary>
    ''' The link opens first. The helpers below are created only after it succeeds, because the
    ''' EEPROM and sample objects take COMHandle in their constructors.
    ''' </summary>
    Private Sub PLUS2_64_Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        OpenCommunicationPlus2(_deviceserial)
        If GlobalErrorFlag Then Exit Sub



        ' Both objects receive the same handle, so they share one open device.
        Plus2_64_EEPROM1 = New PLUS2_64_EEPROM(COMHandle)
        Plus2_64_Samples1 = New PLUS2_64_Samples(COMHandle)


        Me.EEPROMForm = New EEPROMForm()
        EditLambdaForm = New LambdaEdit()
        StatisticsCTRL1 = New StatisticsCTRL()
        Number = New DisplayNumber()
        TrendGraph = New Graph()
        Graphnumber = New NumberForGraph()
        Thermo2 = New Thermometer2()
        DataLogging1 = New DataLogging()
        EnergyFitChart = New EnergyFitGraph()
        NeedleGraph1 = New NeedleGraph()

        ' The trend graph's acquisition rate is taken from the acquisition timer's interval in
        ' milliseconds.
        Me.TrendGraph.AcquisitionRate = Me.TimerAcquisition.Interval
        Me.TrendGraph.IsPLUS2 = True
        ' The sample reader is handed the data-logging and statistics objects built just above, so
        ' those must be created before these assignments.
        Me.Plus2_64_Samples1.DataLoggingClass = DataLogging1
        Me.Plus2_64_Samples1.StatCTRL = StatisticsCTRL1
        ' The four fixed wavelength buttons of the lambda editor are gathered in one array.
        FixedLambdaBTN_Array = New CheckBox() {
         EditLambdaForm.FixedLambdaBTN1, EditLambdaForm.FixedLambdaBTN2, EditLambdaForm.FixedLambdaBTN3, EditLambdaForm.FixedLambdaBTN4}

        AddHandler EditLambdaForm.LambdaTextchanged, AddressOf LambdaTextChanged
        AddHandler EditLambdaForm.UserLambda1Added, AddressOf UserLambda1Added
        AddHandler EditLambdaForm.UserLambda2Added, AddressOf UserLambda2Added
        AddHandler EditLambdaForm.UserLambda3Added, AddressOf UserLambda3Added
        AddHandler EditLambdaForm.UserLambda4Added, AddressOf UserLambda4Added
        AddHandler EditLambdaForm.UserLambda5Added, AddressOf UserLambda5Added
        AddHandler EditLambdaForm.UserLambda6Added, AddressOf UserLambda6Added


        ' Events from the sample reader and the data logger are wired to this form's handlers,
        ' which are defined elsewhere in the class.
        AddHandler Plus2_64_Samples1.SetLedColorEnergy, AddressOf SetLedColorEnergy
        AddHandler Plus2_64_Samples1.SetLedColorFIT, AddressOf SetLedColorFIT
        AddHandler Plus2_64_Samples1.DeviceDisconnected, AddressOf DeviceDisconnected
        AddHandler Plus2_64_Samples1.HeadDisconnected, AddressOf HeadDisconnected
        AddHandler DataLogging1.TimedLogStopped, AddressOf TimedLogStopped
        AddHandler DataLogging1.SetGraphForTimedLog, AddressOf SetGraphForTimedLog


    End Sub


    Private Sub PLUS2_64_Form_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Mono still shows a window closed in Load after a communication error.
        If GlobalErrorFlag Then Exit Sub
        ' The window is shifted 40 pixels right and down for each device number above 1. Device 3
        ' moves by 80 pixels, and device 1 stays put.
        Me.Location = New Point((Me.Location.X + (40 * (_devicenumber - 1))), (Me.Location.Y + (40 * (_devicenumber - 1))))
        Me.ShowInTaskbar = True

        Application.DoEvents()

        ' Run starts only after the window is shown and has processed its pending messages.
        Me.Run()


    End Sub

#Region "64 PLUS FORM CLOSING"
    ''' <summary>
    ''' Normal path: stop logging and reading, save settings under the head serial, then send
    ''' *BLON:, so the command is written before the handle is closed.
    ''' </summary>
    Private Sub PLUS2_64_Form_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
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

    ''' <summary>
    ''' MeClosed is raised only when the close is not caused by a disconnection; the disconnection
    ''' handlers raise their own events instead.
    ''' </summary>
    Private Sub PLUS2_64_Form_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If Not DeviceDisconnectedFlag Then
            RaiseEvent MeClosed(_deviceserial)
        End If
    End Sub
#End Region

#Region "64 PLUS DISCONNECTION"
    ''' <summary>
    ''' Sets the flag so FormClosed skips MeClosed, closes the handle and raises Head_Disconnected.
    ''' It then blocks the UI thread for one second and pumps messages before closing. FormClosing
    ''' still takes its normal path afterwards, because GlobalErrorFlag is not set here.
    ''' </summary>
    Public Sub HeadDisconnected()
        ' The reader raises it on its own thread: the window closes on its own.
        If InvokeRequired Then BeginInvoke(New MethodInvoker(AddressOf HeadDisconnected)) : Return
        DeviceDisconnectedFlag = True
        FT_Close(COMHandle)
        RaiseEvent Head_Disconnected(_deviceserial)
        System.Threading.Thread.Sleep(1000)
        Application.DoEvents()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Follows the same sequence as HeadDisconnected but leaves the handle open, so FormClosing is
    ''' what closes it.
    ''' </summary>
    Public Sub DeviceDisconnected()
        If InvokeRequired Then BeginInvoke(New MethodInvoker(AddressOf DeviceDisconnected)) : Return
        DeviceDisconnectedFlag = True
        RaiseEvent Device_Disconnected(_deviceserial)
        System.Threading.Thread.Sleep(1000)
        Application.DoEvents()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Stops statistics and data-log saving with True and raises Device_TurnedOff; the window
    ''' itself stays open.
    ''' </summary>
    Public Sub DeviceTurnedOff()
        Me.StatisticsCTRL1.StopSaving(True)
        Me.DataLogging1.StopSave(True)
        RaiseEvent Device_TurnedOff()
    End Sub
#End Region

    ''' <summary>
    ''' The order matters. Settings come first, since they supply StatMode, StatDuration,
    ''' MultiplyFactor and the lambda choices. Then comes the EEPROM, then the measurement mode,
    ''' because the commands below test MeasureMode.
    ''' </summary>
    Public Sub Run()
        ApplySettings()
        ReadEEPROM()
        System.Threading.Thread.Sleep(500)
        Application.DoEvents()
        SetMeasurementMode()

        If MeasureMode = 1 Then SendSerialCommand("*POWER:")

        ' Mode 3 forces the accelerated response and shows the energy-fit chart titled Power. It
        ' also removes the Repeated and Single statistics entries and disables the statistics
        ' duration fields, the log duration fields and the needle checkbox.
        If MeasureMode = 3 Then
            SendSerialCommand("*FIT:")
            Me.TrendGraph.Visible = False
            Me.EnergyFitChart.Visible = True
            Me.EnergyFitChart.Y_Title = "Power"
            Application.DoEvents()
            Me.Plus2_64_Samples1.Acceleration = True
            SendSerialCommand("*FAST:")
            Me.AccStatusLBL64.Text = "Response Time: ACCELERATED"
            Me.AccStatusLBL64.BackColor = Color.LightSteelBlue
            Me.AccAccCHBX.Checked = True
            Me.AccAccCHBX.Enabled = False
            Me.AccNaturalCHBX.Enabled = False
            Me.Number.NumericValueLBL.ForeColor = SystemColors.ControlText
            Me.Number.EnergyLed1.Visible = True
            Me.Graphnumber.EnergyLed1.Visible = True
            Me.Graphnumber.NumValueLBL.ForeColor = SystemColors.ControlText
            Me.StatisticsCTRL1.ResetDisplay()
            Me.StatisticsCTRL1.ResetValues()
            Me.StatModeCMB.Items.Remove("Repeated")
            Me.StatModeCMB.Items.Remove("Single")
            Me.StatHoursTXT.Enabled = False
            Me.StatMinTXT.Enabled = False
            Me.StatSecTXT.Enabled = False
            ' After the two items are removed, any nonzero saved StatMode maps to index 1 of the
            ' items that remain.
            If StatMode <> 0 Then Me.StatModeCMB.SelectedIndex = 1
            Me.LogHoursTXT.Enabled = False
            Me.LogMinutesTXT.Enabled = False
            Me.LogSecondsTXT.Enabled = False
            Me.NeedleCHKBX.Enabled = False
        End If

        ' This block runs in every mode, after the mode-3 block, so its *SLOW: or *FAST: is the
        ' last response-time command sent during Run.
        If formSettings.AccNatSelected Then
            Me.Plus2_64_Samples1.Acceleration = False
            SendSerialCommand("*SLOW:")
            Me.AccStatusLBL64.Text = "Response Time: NATURAL"
            Me.AccStatusLBL64.BackColor = Color.FromArgb(247, 156, 66)
        Else
            Me.Plus2_64_Samples1.Acceleration = True
            SendSerialCommand("*FAST:")
            Me.AccStatusLBL64.Text = "Response Time: ACCELERATED"
            Me.AccStatusLBL64.BackColor = Color.LightSteelBlue
        End If

        EditLambdaForm.UserLambdaBTN1.Text = formSettings.UserLambda1
        ' Each user wavelength button gets its stored text but is enabled only when that text
        ' differs from "-----".
        If String.Compare(formSettings.UserLambda1, "-----") <> 0 Then EditLambdaForm.UserLambdaBTN1.Enabled = True
        EditLambdaForm.UserLambdaBTN2.Text = formSettings.UserLambda2
        If String.Compare(formSettings.UserLambda2, "-----") <> 0 Then EditLambdaForm.UserLambdaBTN2.Enabled = True
        EditLambdaForm.UserLambdaBTN3.Text = formSettings.UserLambda3
        If String.Compare(formSettings.UserLambda3, "-----") <> 0 Then EditLambdaForm.UserLambdaBTN3.Enabled = True
        EditLambdaForm.UserLambdaBTN4.Text = formSettings.UserLambda4
        If String.Compare(formSettings.UserLambda4, "-----") <> 0 Then EditLambdaForm.UserLambdaBTN4.Enabled = True
        EditLambdaForm.UserLambdaBTN5.Text = formSettings.UserLambda5
        If String.Compare(formSettings.UserLambda5, "-----") <> 0 Then EditLambdaForm.UserLambdaBTN5.Enabled = True
        EditLambdaForm.UserLambdaBTN6.Text = formSettings.UserLambda6
        If String.Compare(formSettings.UserLambda6, "-----") <> 0 Then EditLambdaForm.UserLambdaBTN6.Enabled = True

        ' A saved wavelength that is no Int16 number (another window's "CO2") only shows.
        LambdaTextChanged(formSettings.SelectedLambda)

        ' Every button whose text equals the saved wavelength is checked, so two buttons with the
        ' same text are both checked.
        If String.Compare(formSettings.SelectedLambda, EditLambdaForm.UserLambdaBTN1.Text) = 0 Then EditLambdaForm.UserLambdaBTN1.Checked = True
        If String.Compare(formSettings.SelectedLambda, EditLambdaForm.UserLambdaBTN2.Text) = 0 Then EditLambdaForm.UserLambdaBTN2.Checked = True
        If String.Compare(formSettings.SelectedLambda, EditLambdaForm.UserLambdaBTN3.Text) = 0 Then EditLambdaForm.UserLambdaBTN3.Checked = True
        If String.Compare(formSettings.SelectedLambda, EditLambdaForm.UserLambdaBTN4.Text) = 0 Then EditLambdaForm.UserLambdaBTN4.Checked = True
        If String.Compare(formSettings.SelectedLambda, EditLambdaForm.UserLambdaBTN5.Text) = 0 Then EditLambdaForm.UserLambdaBTN5.Checked = True
        If String.Compare(formSettings.SelectedLambda, EditLambdaForm.UserLambdaBTN6.Text) = 0 Then EditLambdaForm.UserLambdaBTN6.Checked = True
        If String.Compare(formSettings.SelectedLambda, EditLambdaForm.FixedLambdaBTN1.Text) = 0 Then EditLambdaForm.FixedLambdaBTN1.Checked = True
        If String.Compare(formSettings.SelectedLambda, EditLambdaForm.FixedLambdaBTN2.Text) = 0 Then EditLambdaForm.FixedLambdaBTN2.Checked = True
        If String.Compare(formSettings.SelectedLambda, EditLambdaForm.FixedLambdaBTN3.Text) = 0 Then EditLambdaForm.FixedLambdaBTN3.Checked = True
        If String.Compare(formSettings.SelectedLambda, EditLambdaForm.FixedLambdaBTN4.Text) = 0 Then EditLambdaForm.FixedLambdaBTN4.Checked = True

        ' Gain ranges, control maxima, decimals and the unit are set only after the EEPROM has
        ' been read and the mode chosen.
        SetGainRanges()
        SetCTRLSMaxRanges()
        DefineDecimals()
        DefineMeasurementUnit()

        Me.ReadingEEPROMLBL.Visible = False
        Me.ReadingEEPROMProgBar.Visible = False
        Me.MainTabCTRL.Enabled = True

        ' Reading starts and the timer is enabled before the statistics mode, the duration and the
        ' multiply factor are applied, and before both numeric displays are reset to 0.
        StartReadingData(True)
        Me.TimerAcquisition.Enabled = True
        SetDisplayCTRLS()
        ChangeStatMode(StatMode)
        ChangeStatDuration(StatDuration)
        Me.Number.NumericValue = 0
        Me.Graphnumber.NumericValue = 0
        ChangeMulFactor(MultiplyFactor)
    End Sub

    ''' <summary>
    ''' One click handler serves all four range items like a radio group: all are cleared, then the
    ''' sender is checked. Because sender is Object, CheckState and name are resolved at run time.
    ''' </summary>
    Private Sub Range_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RangeAuto.Click, Range100.Click, Range1.Click, Range10.Click
        Range100.CheckState = CheckState.Unchecked
        Range10.CheckState = CheckState.Unchecked
        Range1.CheckState = CheckState.Unchecked
        RangeAuto.CheckState = CheckState.Unchecked
        sender.CheckState = CheckState.Checked

        ' The Range1, Range10 and Range100 items pass 1, 10 and 100 to ChangeRange, and RangeAuto
        ' passes 2.
        Select Case sender.name
            Case "Range1"
                ChangeRange(1)
            Case "Range10"
                ChangeRange(10)
            Case "Range100"
                ChangeRange(100)
            Case "RangeAuto"
                ChangeRange(2)
        End Select

        ' The offset is applied again after every range change; its first argument follows the
        ' offset checkbox and its second is always True.
        If OffSetCHKBX.CheckState = CheckState.Checked Then Offset(True, True) Else Offset(False, True)
    End Sub
End Class
