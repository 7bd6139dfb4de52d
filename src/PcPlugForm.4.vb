#Region "Imports"
Imports System.Threading.Thread
Imports System.IO
Imports System.IO.Ports
Imports System.Xml.Serialization
Imports System.Reflection.MethodBase
Imports System.ComponentModel
#End Region


''' <summary>
''' Class for the plus sensors
''' </summary>
''' <remarks></remarks>
Partial Public Class PcPlugForm
    Inherits System.Windows.Forms.Form


#Region "Custom Events"

    Public WriteOnly Property CommunicationHandle() As Integer
        Set(ByVal value As Integer)
            ' OpenCommunicationPCPlug overwrites this handle with the one returned by
            ' FT_OpenBySerialNumber.
            COMHandle = value
        End Set
    End Property

    ''' <summary>
    ''' Property for insert device serial number (PCHUB function)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public WriteOnly Property DeviceSerial() As String
        Set(ByVal value As String)
            _deviceserial = value
        End Set
    End Property

    ''' <summary>
    ''' Property for insert device number "N" (PCHUB function)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public WriteOnly Property DeviceNumber() As Integer
        Set(ByVal value As Integer)
            _devicenumber = value
        End Set
    End Property

    Public Property HeadSerial() As String
        Get
            Return _headserial
        End Get
        Set(ByVal value As String)
            _headserial = value
        End Set
    End Property

    ''' <summary>
    ''' Property number of decimals digits (0.0, 0.000, 0.00000)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Decimals() As String
        Get
            Return _decimals
        End Get
        Set(ByVal value As String)
            _decimals = value

            If (MeasureMode = 2 Or MeasureMode = 3) Then
                ' Decimals is a .NET numeric format string. For example, 1.23456 formatted with
                ' "0.000" gives "1.235". Only modes 2 and 3 redraw the held value at once.
                Number.NumericValueLBL.Text = LastEnergyFITValue1.samplevalue.ToString(_decimals)
                Graphnumber.NumValueLBL.Text = LastEnergyFITValue1.samplevalue.ToString(_decimals)
            End If

            ' The trend graph gets the same format, so both displays round alike.
            TrendGraph.Precision = value
        End Set
    End Property

    ''' <summary>
    ''' Property measurement unit of phisical quantity (i.e. pascal etc...)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MeasureUnit() As String
        Get
            Return _measureunit
        End Get
        Set(ByVal value As String)
            _measureunit = value
            ' These two calls run before the prefix is joined to the unit below. The controls
            ' therefore get the prefix as it stands after them, for example "m" & "W" = "mW".
            DefineMeasurementUnit()
            SetGainsOnMeasureMode()
            StatisticsCTRL1.MeasureUnit = MeasureUnitPrefix & _measureunit
            EnergyFitChart.MeasureUnit = MeasureUnitPrefix & _measureunit
            TrendGraph.MeasureUnit = MeasureUnitPrefix & _measureunit
        End Set
    End Property

    ''' <summary>
    ''' Property measurement unit prefix (i.e. milli etc...)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MeasureUnitPrefix() As String
        Get
            Return _measureunitprefix
        End Get
        Set(ByVal value As String)
            _measureunitprefix = value
        End Set
    End Property

    Public Property SampleMultiplyFactor() As Double
        Get
            Return _samplemultiplyfactor
        End Get
        Set(ByVal value As Double)
            _samplemultiplyfactor = value
            ' The statistics control gets the same factor so its results match the scaled samples.
            StatisticsCTRL1.SampleMultiplyFactor = _samplemultiplyfactor
        End Set
    End Property

    ''' <summary>
    ''' Property gian of sensor (i.e. 64 is the default gain of R823A)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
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


#End Region


#Region "Properties"

    ''' <summary>
    ''' Property enabling statistics mode in a certain time (seconds) , value/s
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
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
    ''' <summary>
    ''' Property for save file directory of statistics
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SaveStatDir() As String
        Get
            Return _savestatdir
        End Get
        Set(ByVal value As String)
            _savestatdir = value
            StatisticsCTRL1.SaveFileStatDirectory = value
        End Set
    End Property

    ''' <summary>
    ''' Property for display the measure selected (1=number, 2=needle, 3=bars)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DisplayMode() As Integer
        Get
            Return _displaymode
        End Get
        Set(ByVal value As Integer)
            _displaymode = value
        End Set
    End Property

    Public Property MeasureMode() As Integer
        Get
            Return _measuremode
        End Get
        Set(ByVal value As Integer)
            _measuremode = value
            ' The mode is pushed to the sample reader, statistics and data logging so all three
            ' stay in step.
            PcPlugSamples1.MeasureMode = value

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
            ' The sample reader keeps its own copy of the flag.
            PcPlugSamples1.TERMI = _termi
        End Set
    End Property

    Private ReadOnly Property Settings() As System.Configuration.ApplicationSettingsBase
        Get
            ' One settings instance is created on first use and shared by save and restore. A
            ' SettingsKey set on it therefore applies to both.
            If _settings Is Nothing Then
                _settings = New My.MySettings
            End If
            Return _settings
        End Get
    End Property

    ''' <summary>
    ''' Save the settings for the actual form
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SaveSettings()

        ' Settings are stored per sensor, keyed by the head serial read in
        ' OpenCommunicationPCPlug. The key must be set before Save, or the values land under the
        ' previous key.
        Settings.SettingsKey = HeadSerial 'the key will be the Sensor's serial number

        formSettings = Settings
        'Selected Display
        If (MainTabCTRL.SelectedIndex >= 0) Then
            ' SelectedIndex is -1 when no tab is selected. Skipping the save then keeps a usable
            ' index for the restore.
            formSettings.MainTabSelected = MainTabCTRL.SelectedIndex
        End If
        formSettings.NumberSelected = NumberCHKBX.Checked
        formSettings.TrendSelected = TrendCHKBX.Checked
        formSettings.NeedleSelected = NeedleCHKBX.Checked
        formSettings.BarsSelected = BarsCHKBX.Checked

        formSettings.DisplayMode = DisplayMode

        'Save files statistics
        formSettings.StatHours = StatHoursTXT.Text
        formSettings.StatMin = StatMinTXT.Text
        formSettings.StatSec = StatSecTXT.Text
        ' The total is in seconds. For example, 1 h, 2 min and 3 s give 3600 + 120 + 3 = 3723.
        formSettings.StatDuration = StatPartToDouble(formSettings.StatHours) * 3600 + StatPartToDouble(formSettings.StatMin) * 60 + StatPartToDouble(formSettings.StatSec)
        formSettings.DirectoryFileStat = SaveStatDir

        If StatModeCMB.SelectedIndex >= 0 Then

            ' The stat mode is stored per measure mode. Modes 1 and 3 share PowerFitStatMode, and
            ' mode 2 uses EnergyStatMode.
            If (MeasureMode = 1 Or MeasureMode = 3) Then
                formSettings.PowerFitStatMode = StatModeCMB.SelectedIndex
            End If
            If (MeasureMode = 2) Then
                formSettings.EnergyStatMode = StatModeCMB.SelectedIndex

            End If
        End If


        'Selected graph
        formSettings.AccAccSelected = AccAccCHBX.Checked
        formSettings.AccNatSelected = AccNaturalCHBX.Checked
        'Parameters of the graph
        If Not TrendGraph Is Nothing Then
            formSettings.GraphYMax = TrendGraph.YMax_TXTBX.Text
            formSettings.GraphYMin = TrendGraph.YMin_TXTBX.Text
            formSettings.GraphXMinHour = TrendGraph.GraphXMinH_TXT.Text
            formSettings.GraphXMinMin = TrendGraph.GraphXMinM_TXT.Text
            formSettings.GraphXMinSec = TrendGraph.GraphXMinS_TXT.Text
            formSettings.GraphXMaxHour = TrendGraph.GraphXMaxH_TXT.Text
            formSettings.GraphXMaxMin = TrendGraph.GraphXMaxM_TXT.Text
            formSettings.GraphXMaxSec = TrendGraph.GraphXMaxS_TXT.Text
            formSettings.GraphAutosizeCHBX = TrendGraph.AutosizeCHBX.Checked
            formSettings.XCMBOXIndex = TrendGraph.XXIntervalCMBOX.SelectedIndex 'Save the index of the selected xinterval
        End If

        If Not EnergyFitChart Is Nothing Then
            formSettings.EnergyGraphAutosizeCHBX = EnergyFitChart.AutosizeCHBX.Checked
            formSettings.EnergyGraphXmin = EnergyFitChart.XMin_TXT.Text
            formSettings.EnergyGraphXmax = EnergyFitChart.XMax_TXT.Text
        End If


        formSettings.MultiplyFactor = MultiplyFactor


        formSettings.ProcessLimMax = LimitsMaxTXT.Text
        formSettings.ProcessLimMin = LimitsMINTXT.Text

        ' The values are written under the SettingsKey set at the top of this method.
        Settings.Save()

    End Sub


    Private Sub ApplySettings()
        Settings.SettingsKey = HeadSerial 'the key will be the Sensor's serial number
        ' Reload is needed after changing SettingsKey so the values of this sensor's key replace
        ' those cached under the previous key.
        Settings.Reload()
        formSettings = Settings
        MainTabCTRL.SelectedIndex = formSettings.MainTabSelected
        NumberCHKBX.Checked = formSettings.NumberSelected
        TrendCHKBX.Checked = formSettings.TrendSelected
        NeedleCHKBX.Checked = formSettings.NeedleSelected
        BarsCHKBX.Checked = formSettings.BarsSelected

        DisplayMode = formSettings.DisplayMode

        AccNaturalCHBX.Checked = formSettings.AccNatSelected
        AccAccCHBX.Checked = formSettings.AccAccSelected

        ' Acceleration is on unless the natural option is checked.
        If AccNaturalCHBX.Checked = True Then
            PowerAccelerationStatus = False
        Else : PowerAccelerationStatus = True
        End If


        StatHoursTXT.Text = formSettings.StatHours
        StatMinTXT.Text = formSettings.StatMin
        StatSecTXT.Text = formSettings.StatSec
        ' The combo index and StatMode are both taken from PowerFitStatMode.
        StatModeCMB.SelectedIndex = formSettings.PowerFitStatMode
        StatDuration = formSettings.StatDuration
        StatMode = formSettings.PowerFitStatMode
        SaveStatDir = formSettings.DirectoryFileStat


        MultiplyFactor = formSettings.MultiplyFactor
        ' The text box shows the restored factor.
        MulFactorTXT.Text = MultiplyFactor.ToString


        LimitsMaxTXT.Text = formSettings.ProcessLimMax
        LimitsMINTXT.Text = formSettings.ProcessLimMin


    End Sub

#End Region

    ''' <summary>
    ''' Routine for open the communication with a R823B/Plus sensor (initialize instrument parameters, check head serial number and name, retrieve Head datas)
    ''' </summary>
    ''' <param name="LP_dev_serialnumber">String containers of sensor serial number</param>
    ''' <remarks></remarks>
    '*********OPEN COMM PLUS********************************
    Private Sub OpenCommunicationPCPlug(ByVal LP_dev_serialnumber As String)

        Dim bytesWritten As Integer
        Dim BytesReaded As Integer
        Dim RcvBuffer As String
        Dim BytesReturned As Integer
        Dim HeadStatusByte As UInt16
        Dim binStatus As String

        TableInit() 'initialize table of gain
        FT_Status = FT_OpenBySerialNumber(LP_dev_serialnumber, FT_OPEN_BY_SERIAL_NUMBER, COMHandle) 'open a communication
        If FT_Status <> FT_OK Then
            MessageBox.Show("Critical Error in communication with sensor. ORION will be closed", "COM ERROR!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            GlobalErrorFlag = True
            Me.Close()
            Exit Sub
        End If
        ' The line is set to 9600 baud, 8 data bits, 1 stop bit, no parity and no flow control.
        FT_Status = FT_SetBaudRate(COMHandle, FT_BAUD_9600)
        FT_Status = FT_SetDataCharacteristics(COMHandle, FT_DATA_BITS_8, FT_STOP_BITS_1, FT_PARITY_NONE)
        FT_Status = FT_SetFlowControl(COMHandle, FT_FLOW_NONE, 0, 0)
        ' The read timeout is 500 ms and the write timeout is 100 ms.
        FT_Status = FT_SetTimeouts(COMHandle, 500, 100)
        ' Clearing both queues drops stale bytes, so each reply read below belongs to the command
        ' just sent.
        FT_Status = FT_Purge(COMHandle, FT_PURGE_RX Or FT_PURGE_TX)
        ' Each setup call above overwrites FT_Status, so this check sees the purge result.
        If (FT_Status <> FT_OK) Then
            MessageBox.Show("Critical Error in communication with sensor. ORION will be closed", "COM ERROR!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            GlobalErrorFlag = True
            Me.Close()
            Exit Sub
        End If
        'Check the status of the plus sensor and find the head is connected to
        BytesReaded = 0 'variable for number of bytes readed

        bytesWritten = 0 'variable for number of bytes to write

        RcvBuffer = Microsoft.VisualBasic.Space(9)
        BytesReturned = 0

        FT_Read_String(COMHandle, RcvBuffer, BytesReaded, BytesReturned)
        'mandare stringa 
        FT_Status = FT_Write_String(COMHandle, "*STATUS:", 8, bytesWritten)
        ' The pause gives the sensor time to answer, so FT_GetQueueStatus reports the full reply.
        ' A shorter wait can report part of it.
        Sleep(50)  'Read head Status
        FT_Status = FT_GetQueueStatus(COMHandle, BytesReaded)

        ' The buffer is sized to exactly the bytes queued, so FT_Read_String reads the whole
        ' reply. With nothing queued, the buffer is empty and the whitespace check below fires.
        RcvBuffer = Microsoft.VisualBasic.Space(BytesReaded)

        FT_Status = FT_Read_String(COMHandle, RcvBuffer, BytesReaded, BytesReturned)
        If (String.IsNullOrWhiteSpace(RcvBuffer) OrElse RcvBuffer.Length < 3) Then
            MessageBox.Show("Critical Error in communication with sensor. ORION will be closed", "COM ERROR!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            GlobalErrorFlag = True
            Me.Close()
            Exit Sub
        End If

        ' The reply starts with the status as three decimal digits, and the result is shown as
        ' binary padded to 8 places. For example, "004" gives 4, then "00000100", and binStatus(5)
        ' is "1". Index 5 is therefore the bit of value 4 while the status stays below 256. A
        ' reply that is not numeric throws here.
        HeadStatusByte = Convert.ToInt16(RcvBuffer.Substring(0, 3))
        binStatus = Convert.ToString(HeadStatusByte, 2).PadLeft(8, "0"c)


        ' Only the HEADN and SERNU queries below depend on this bit. When it is clear, the head
        ' counts as not connected and the error branch runs.
        If binStatus(5) = "1" Then 'if third byte (start from left)=1 the head is connected send *HEADN command 
            FT_Status = FT_Write_String(COMHandle, "*HEADN:", 7, bytesWritten)
            Sleep(50)
            FT_Status = FT_GetQueueStatus(COMHandle, BytesReaded)

            RcvBuffer = Microsoft.VisualBasic.Space(BytesReaded)

            FT_Status = FT_Read_String(COMHandle, RcvBuffer, BytesReaded, BytesReturned)
            If (String.IsNullOrWhiteSpace(RcvBuffer) OrElse RcvBuffer.Length < 8) Then
                MessageBox.Show("Critical Error in communication with sensor. ORION will be closed", "COM ERROR!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                GlobalErrorFlag = True
                Me.Close()
                Exit Sub
            End If
            Sleep(50)
            ' The first 8 characters of the reply are the head name.
            HeadName = RcvBuffer.Substring(0, 8) 'name of the head (into 'RCVBuffer' we have received 16 bytes, first 8 bytes is the Head name, second 8 bytes is the head serial number
            GetHeadPartNumber()

            FT_Status = FT_Write_String(COMHandle, "*SERNU:", 7, bytesWritten)
            Sleep(50)
            FT_Status = FT_GetQueueStatus(COMHandle, BytesReaded)

            RcvBuffer = Microsoft.VisualBasic.Space(BytesReaded)

            FT_Status = FT_Read_String(COMHandle, RcvBuffer, BytesReaded, BytesReturned)
            If (String.IsNullOrWhiteSpace(RcvBuffer) OrElse RcvBuffer.Length < 6) Then
                MessageBox.Show("Critical Error in communication with sensor. ORION will be closed", "COM ERROR!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                GlobalErrorFlag = True
                Me.Close()
                Exit Sub
            End If
            Sleep(50)
            ' This 6-character serial becomes the key for the per-sensor settings, and it is also
            ' shown in the title.
            HeadSerial = RcvBuffer.Substring(0, 6) 'serial number of the head


            Me.Text = "ORION      Sensor Name: " + HeadPN + "     Sensor Serial Number: " + _headserial
        Else
            MessageBox.Show("Critical Error in communication with sensor. ORION will be closed", "COM ERROR!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            GlobalErrorFlag = True
            Me.Close()
            Exit Sub
        End If

    End Sub


    Private Sub PcPlugForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The EEPROM and sample readers below are built on the handle opened here.
        OpenCommunicationPCPlug(_deviceserial)
        If GlobalErrorFlag Then Exit Sub

        PcPlugEEPROM1 = New PcPlugEEPROM(COMHandle)
        PcPlugSamples1 = New PcPlugSAMPLES(COMHandle)
        Me.EEPROMForm = New EEPROMForm
        StatisticsCTRL1 = New StatisticsCTRL
        Number = New DisplayNumber
        DataLogging1 = New DataLogging
        TrendGraph = New Graph
        Graphnumber = New NumberForGraph
        Thermo2 = New Thermometer2
        EnergyFitChart = New EnergyFitGraph
        EditLambdaFormStruct = New LambdaEditSTRUCT
        NeedleGraph1 = New NeedleGraph

        TrendGraph.AcquisitionRate = TimerAcquisition.Interval
        TrendGraph.IsPLUS2 = False
        PcPlugSamples1.StatCTRL = StatisticsCTRL1

        ' The reader reports a lost meter on its timer thread; the window closes on its own thread.
        AddHandler PcPlugSamples1.DeviceDisconnected, Sub() BeginInvoke(New Action(AddressOf DeviceDisconnected))
        AddHandler EditLambdaFormStruct.LambdaTextchanged, AddressOf LambdaTextChanged
        AddHandler DataLogging1.TimedLogStopped, AddressOf TimedLogStopped
        AddHandler DataLogging1.SetGraphForTimedLog, AddressOf SetGraphForTimedLog
    End Sub

    Private Sub PcPlugForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' A window closing on a communication error does not read the meter.
        If GlobalErrorFlag Then Exit Sub
        ' Each further device window is offset 40 pixels right and down.
        Me.Location = New Point(Me.Location.X + 40 * (_devicenumber - 1), Me.Location.Y + 40 * (_devicenumber - 1))
        Me.ShowInTaskbar = True
        ' The form paints before Run blocks its thread with the EEPROM read.
        Application.DoEvents()
        Run()
    End Sub

    Private Sub PcPlugForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' After an error or a disconnect nothing here talks to the meter.
        If (GlobalErrorFlag = False And DeviceDisconnectedFlag = False) Then
            DataLogging1.StopSave(False)
            StopReadingData()
            SaveSettings()
            D2XX_Unit_NET.FT_Close(COMHandle)
        End If
        ' A failed opening sets GlobalErrorFlag; the handle it may have opened is closed here.
        If GlobalErrorFlag AndAlso COMHandle <> 0 Then D2XX_Unit_NET.FT_Close(COMHandle)
    End Sub

    Private Sub PcPlugForm_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ' On a disconnect Device_Disconnected was raised instead.
        If DeviceDisconnectedFlag = False Then
            RaiseEvent MeClosed(_deviceserial)
        End If
    End Sub

    Public Sub DeviceDisconnected()
        ' The flag is set before Close, so FormClosing skips the teardown and FormClosed MeClosed.
        DeviceDisconnectedFlag = True
        RaiseEvent Device_Disconnected(_deviceserial)
        Sleep(500)
        ' DoEvents before Close: after it, Mono's DoEvents takes the quit message that ends the
        ' window's message loop, and the window's thread would run on with no window.
        Application.DoEvents()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Settings are applied before the EEPROM read; the ranges, which use its full scale, after it.
    ''' </summary>
    Public Sub Run()
        ApplySettings()
        ReadEEPROM()
        Sleep(500)
        Application.DoEvents()

        MeasureMode = 1

        If formSettings.AccNatSelected = True Then
            SendSerialCommand("*SLOW:")
            AccStatusLBL.Text = "Response Time: NATURAL"
            AccStatusLBL.BackColor = Color.FromArgb(247, 156, 66)
        Else
            SendSerialCommand("*FAST:")
            AccStatusLBL.Text = "Response Time: ACCELERATED"
            AccStatusLBL.BackColor = Color.LightSteelBlue
        End If

        LambdaSelected(formSettings.SelectedLambda)
        SetGainRanges()
        SetCTRLSMaxRanges()

        DefineDecimals()
        DefineMeasurementUnit()

        ReadingEEPROMLBL.Visible = False
        ReadingEEPROMProgBar.Visible = False
        MainTabCTRL.Enabled = True

        StartReadingData()
        SetDisplayCTRLS()

        ChangeStatMode(StatMode)
        ChangeStatDuration(StatDuration)

        Number.NumericValue = 0
        Graphnumber.NumericValue = 0

        ' Reapplies the scale factor, which also recomputes the display maxima.
        ChangeMulFactor(MultiplyFactor)
    End Sub

    ''' <summary>
    ''' Reads every EEPROM value once, one step of the progress bar each, then keeps them; the
    ''' wavelength table, the full scale and the gain go to the window and the sample reader.
    ''' </summary>
    Private Sub ReadEEPROM()
        Dim Items = GetType(PcPlugEEPROM).GetProperties().Where(Function(p) Not p.CanWrite AndAlso Not p.PropertyType.IsArray).ToArray()
        ReadingEEPROMProgBar.Maximum = Items.Length
        For i As Integer = 0 To Items.Length - 1
            Items(i).GetValue(PcPlugEEPROM1)
            ReadingEEPROMProgBar.Value = i + 1
            Application.DoEvents()
        Next
        PcPlugEEPROM1.EEPROMRead = True

        LambdaCoeffArray = PcPlugEEPROM1.LambdaCoefficients
        LambdaNamesArray = PcPlugEEPROM1.Lambda_Names
        SetLambdaSlideMenu()
        PcPlugSamples1.FSSCH = PcPlugEEPROM1.FSSCH
        SelectedGain = PcPlugEEPROM1.PCPlug_Set_Gain
        EEPROMForm.EEPROM = PcPlugEEPROM1
        EEPROMBTN.Enabled = True
    End Sub

    ''' <summary>
    ''' Dictionary.Add throws on a repeated key, so this runs once. Keys are the 8-character head names.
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
        If HeadPNTable.ContainsKey(HeadName) Then
            HeadPN = HeadPNTable(HeadName)
        Else
            HeadPN = HeadName
        End If
    End Sub

    ''' <summary>
    ''' Raises the highlight event when the form is activated
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PcPlugForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        ' The serial passed is the one stored through DeviceSerial.
        RaiseEvent HighligthInStart(_deviceserial)

    End Sub


End Class
