Imports System.Globalization

Partial Public Class Plus2FORM
    Inherits System.Windows.Forms.Form

    ' The auto range's gain the ranges and units were last set for
    Dim ShownAutoGain As Integer = 0

    ''' <summary>
    ''' Runs each time this window gets focus. It raises HighligthInStart with this window's device
    ''' serial, so a handler can tell which device window is active.
    ''' </summary>
    Private Sub Plus2FORM_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        RaiseEvent HighligthInStart(_deviceserial)
    End Sub

#Region "PROPERTIES"

    ''' <summary>
    ''' COMHandle is also filled by FT_OpenBySerialNumber when Load opens the meter. That value
    ''' replaces anything set here before Load, and it is the handle the EEPROM and sample readers
    ''' get.
    ''' </summary>
    Public WriteOnly Property CommunicationHandle As Integer
        Set(ByVal value As Integer)
            COMHandle = value
        End Set
    End Property

    ''' <summary>
    ''' Must be set before Load, because OpenCommunicationPlus2 opens the meter by this serial.
    ''' Every event this window raises also names its device by it.
    ''' </summary>
    Public WriteOnly Property DeviceSerial As String
        Set(ByVal value As String)
            _deviceserial = value
        End Set
    End Property

    ''' <summary>
    ''' Shown uses this to cascade windows by 40 pixels per device. Device 1 stays in place; device
    ''' 3 moves 80 pixels right and down.
    ''' </summary>
    Public WriteOnly Property DeviceNumber As Integer
        Set(ByVal value As Integer)
            _devicenumber = value
        End Set
    End Property

    ''' <summary>
    ''' Filled from the meter's *SERNU: reply when the window opens. SaveSettings and ApplySettings
    ''' use it as the settings key, so it has to be set before either of them runs.
    ''' </summary>
    Public Property HeadSerial As String
        Set(ByVal value As String)
            _headserial = value
        End Set
        Get
            Return _headserial
        End Get
    End Property

    Public Property Decimals As String
        Set(ByVal value As String)
            ' Takes a .NET numeric format string. "#0.000" turns 0.12345 into "0.123". The setter
            ' writes to Number, Graphnumber and TrendGraph, so those controls must already exist,
            ' as Load creates them.
            _decimals = value
            ' In energy (2) and FIT (3) the last pulse's value is shown again in the new format.
            If MeasureMode = 2 Or MeasureMode = 3 Then
                ' LastEnergyFITValue1 holds the value ShowPulse last stored, already scaled by the
                ' multiply factor and the beam area.
                Me.Number.NumericValueLBL.Text = LastEnergyFITValue1.samplevalue.ToString(_decimals)
                Me.Graphnumber.NumValueLBL.Text = LastEnergyFITValue1.samplevalue.ToString(_decimals)
            End If
            Me.TrendGraph.Precision = value
        End Set
        Get
            Return _decimals
        End Get
    End Property

    ''' <summary>
    ''' The unit is the bare W or J with an optional "/cm2", without the range prefix.
    ''' DefineMeasurementUnit pushes it out first. SetGainsOnMeasureMode then picks the prefix and
    ''' pushes the unit again, so the displays end up with the prefix that matches the current
    ''' range.
    ''' </summary>
    Public Property MeasureUnit As String
        Set(ByVal value As String)
            _measureunit = value
            DefineMeasurementUnit()
            SetGainsOnMeasureMode()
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

    ''' <summary>
    ''' The factor from the reading in W or J to the unit shown, for example 1000 when the prefix is
    ''' "m". Statistics and logging get the same factor so they scale values as the displays do.
    ''' </summary>
    Public Property SampleMultiplyFactor As Double
        Set(ByVal value As Double)
            _samplemultiplyfactor = value
            Me.StatisticsCTRL1.SampleMultiplyFactor = _samplemultiplyfactor
            Me.DataLogging1.SampleMultiplyFactor = _samplemultiplyfactor
        End Set
        Get
            Return _samplemultiplyfactor
        End Get
    End Property

    ''' <summary>
    ''' Range code as Range_Click sets it: 1, 10 or 100 for a fixed range, 2 for auto range.
    ''' </summary>
    Public Property Gain As Integer
        Set(ByVal value As Integer)
            _gain = value
        End Set
        Get
            Return _gain
        End Get
    End Property

    ''' <summary>
    ''' Starts as the EEPROM's PLUS2_Set_Gain and then follows ChangeRange. SetGainRanges selects
    ''' the x1 range only when this is 1; any other value selects auto range.
    ''' </summary>
    Public Property SelectedGain As Integer
        Set(ByVal value As Integer)
            _selectedgain = value
        End Set
        Get
            Return _selectedgain
        End Get
    End Property

    ''' <summary>
    ''' Index into StatModeCMB. ApplySettings loads it and Run hands it to ChangeStatMode.
    ''' </summary>
    Public Property StatMode As Integer
        Set(ByVal value As Integer)
            _statmode = value
        End Set
        Get
            Return _statmode
        End Get
    End Property

    ''' <summary>
    ''' Loaded from the saved StatDuration, which SaveSettings stores in seconds, and handed to
    ''' ChangeStatDuration in Run.
    ''' </summary>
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
            ' The statistics control is given the same directory, so its saved files go where this
            ' window records.
            Me.StatisticsCTRL1.SaveFileStatDirectory = value
        End Set
        Get
            Return _savestatdir
        End Get
    End Property

    ''' <summary>
    ''' 1 is number, 2 is trend, 3 is needle and 4 is bars, as NumberCHKBX_Click maps the boxes.
    ''' </summary>
    Public Property DisplayMode As Integer
        Set(ByVal value As Integer)
            _displaymode = value
        End Set
        Get
            Return _displaymode
        End Get
    End Property

    ''' <summary>
    ''' 1 is power, 2 is energy and 3 is FIT. SetMeasurementMode is the place that picks it from the
    ''' mode boxes.
    ''' </summary>
    Public Property MeasureMode As Integer
        Set(ByVal value As Integer)
            _measuremode = value
            ' The reader, the statistics and the log take each sample the same way.
            Me.Plus2Samples1.MeasureMode = value
            Me.StatisticsCTRL1.MeasureMode = value
            Me.DataLogging1.MeasureMode = value
        End Set
        Get
            Return _measuremode
        End Get
    End Property

    ''' <summary>
    ''' Set by ReadEEPROM when the EEPROM's TERMI is not "0". It decides whether the thermometer
    ''' column is shown and whether a real temperature, or -999, goes to statistics and logging.
    ''' </summary>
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
    ''' <summary>
    ''' Created once and reused. Only SettingsKey changes, which selects the per-head set that is
    ''' loaded or saved.
    ''' </summary>
    Private ReadOnly Property Settings() As System.Configuration.ApplicationSettingsBase
        Get
            If _settings Is Nothing Then
                _settings = New My.MySettings()
            End If
            Return _settings
        End Get
    End Property

    ''' <summary>
    ''' Settings are kept per head: the head serial is the settings key.
    ''' </summary>
    Private Sub SaveSettings()
        ' The key must be set before Save, or the values would be stored under another head's key.
        Settings.SettingsKey = Me.HeadSerial
        formSettings = CType(Settings, My.MySettings)
        ' SelectedIndex is -1 when no tab is selected. In that case the stored tab is left as it
        ' was.
        If (Me.MainTabCTRL.SelectedIndex >= 0) Then formSettings.MainTabSelected = Me.MainTabCTRL.SelectedIndex
        formSettings.NumberSelected = Me.NumberCHKBX.Checked
        formSettings.TrendSelected = Me.TrendCHKBX.Checked
        formSettings.NeedleSelected = Me.NeedleCHKBX.Checked
        formSettings.BarsSelected = Me.BarsCHKBX.Checked
        formSettings.DisplayMode = Me.DisplayMode

        formSettings.StatHours = Me.StatHoursTXT.Text
        formSettings.StatMin = Me.StatMinTXT.Text
        formSettings.StatSec = Me.StatSecTXT.Text
        ' Hours, minutes and seconds are weighted 3600, 60 and 1. Parts that convert to 1, 30 and
        ' 15 give 3600 + 1800 + 15 = 5415 s.
        formSettings.StatDuration = StatPartToDouble(formSettings.StatHours) * 3600 + StatPartToDouble(formSettings.StatMin) * 60 + StatPartToDouble(formSettings.StatSec)
        formSettings.DirectoryFileStat = Me.SaveStatDir

        ' With nothing selected in the combo, neither statistics mode is overwritten.
        ' ApplySettings restores only PowerFitStatMode.
        If (Me.StatModeCMB.SelectedIndex >= 0) Then
            ' Power and FIT share one statistics mode, energy keeps its own.
            If Me.MeasureMode = 1 Or Me.MeasureMode = 3 Then formSettings.PowerFitStatMode = Me.StatModeCMB.SelectedIndex
            If Me.MeasureMode = 2 Then formSettings.EnergyStatMode = Me.StatModeCMB.SelectedIndex
        End If

        formSettings.AccAccSelected = Me.AccAccCHBX.Checked
        formSettings.AccNatSelected = Me.AccNaturalCHBX.Checked

        ' Each block is skipped when its control has not been created.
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

        ' Writes all the values above under the key set at the start of this method.
        Settings.Save()
    End Sub

    ''' <summary>
    ''' Runs first in Run, after OpenCommunicationPlus2 has read HeadSerial. Reload after setting
    ''' the key loads that head's stored values instead of the defaults.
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
        ' PowerAccelerationStatus is always the opposite of the natural response box.
        If (Me.AccNaturalCHBX.Checked = True) Then Me.PowerAccelerationStatus = False Else Me.PowerAccelerationStatus = True

        Me.StatHoursTXT.Text = formSettings.StatHours
        Me.StatMinTXT.Text = formSettings.StatMin
        Me.StatSecTXT.Text = formSettings.StatSec
        ' Only the combo, StatDuration, StatMode and the directory are set here. Run later applies
        ' StatMode and StatDuration through ChangeStatMode and ChangeStatDuration, after the
        ' reading has started.
        Me.StatModeCMB.SelectedIndex = formSettings.PowerFitStatMode
        StatDuration = formSettings.StatDuration
        StatMode = formSettings.PowerFitStatMode
        SaveStatDir = formSettings.DirectoryFileStat

        MultiplyFactor = formSettings.MultiplyFactor
        ' The text box shows the factor just loaded, so the saved factor and the shown one start
        ' equal.
        MulFactorTXT.Text = MultiplyFactor.ToString()

        Me.CalDueCHBX.Checked = formSettings.CalDueCHBX
        Me.LimitsMaxTXT.Text = formSettings.ProcessLimMax
        Me.LimitsMINTXT.Text = formSettings.ProcessLimMin

        ' Lets the window repaint the restored controls before ReadEEPROM starts talking to the
        ' meter.
        Application.DoEvents()
    End Sub

#End Region

#Region "COMMUNICATIONS"
    ''' <summary>
    ''' Opens the meter at 38400 8N1 and reads the head name and serial; a meter that does not
    ''' answer, or has no head, closes the window.
    ''' </summary>
    Private Sub OpenCommunicationPlus2(ByVal LP_dev_serialnumber As String)
        Try
            ' Opening by serial fills COMHandle. A failed open goes straight to the Catch, which
            ' flags the error and closes the window.
            FT_Status = FT_OpenBySerialNumber(LP_dev_serialnumber, FT_OPEN_BY_SERIAL_NUMBER, COMHandle)
            If FT_Status <> FT_OK Then Throw New Exception
            FT_Status = FT_SetBaudRate(COMHandle, 38400)
            FT_Status = FT_SetDataCharacteristics(COMHandle, FT_DATA_BITS_8, FT_STOP_BITS_1, FT_PARITY_NONE)
            FT_Status = FT_SetFlowControl(COMHandle, FT_FLOW_NONE, 0, 0)
            ' In the FTDI D2XX call the first value is the read timeout and the second the write
            ' timeout, both in milliseconds.
            FT_Status = FT_SetTimeouts(COMHandle, 500, 100)
            ' Clears both buffers, so the first reply read belongs to the first command sent.
            FT_Status = FT_Purge(COMHandle, FT_PURGE_RX Or FT_PURGE_TX)
            If FT_Status <> FT_OK Then Throw New Exception

            ' An empty or blank reply to *COMMAND: is taken as a meter that does not answer.
            If String.IsNullOrWhiteSpace(SendSerialCommand("*COMMAND:")) Then Throw New Exception
            ' Status bit 0 (string index 15) tells that a head is fitted.
            Dim StatusBits As String = Convert.ToString(Convert.ToInt16(SendSerialCommand("*STATUS:").Substring(2, 5)), 2).PadLeft(16, "0"c)
            ' StatusBits comes from the five characters after the first two of the *STATUS: reply.
            ' They are read as a decimal number and written as 16 binary digits. A reply whose
            ' digits are 00001 gives "0000000000000001", so index 15 is "1". A reply shorter than
            ' seven characters makes Substring throw, which the Catch handles.
            If StatusBits(15) <> "1" Then Throw New Exception
            ' The head name is the eight characters after the first two of the reply, and the
            ' serial (next line) is six. HeadSerial becomes the settings key.
            HeadName = SendSerialCommand("*HEADN:").Substring(2, 8)
            HeadSerial = SendSerialCommand("*SERNU:").Substring(2, 6)

            Me.Text = "ORION      Sensor Name: " & HeadName & "     Sensor Serial Number: " & Me._headserial
        Catch ex As Exception
            MessageBox.Show("Critical Error in communication with sensor. ORION will be closed", "COM ERROR!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' FormClosing then only closes the handle.
            GlobalErrorFlag = True
            ' Closing from inside Load runs FormClosing with GlobalErrorFlag set, so only the
            ' handle is closed there. Load and Shown then stop early because of the same flag.
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Reads every EEPROM value once, moving the progress bar, and hands the calibration to the
    ''' reader; afterwards the EEPROM object answers from what it read, not from the meter.
    ''' </summary>
    Public Sub ReadEEPROM()
        ' Each name is a property of Plus2EEPROM1 that CallByName reads in the loop below. The
        ' list has 41 entries before the head-specific table is added.
        Dim Names As New List(Of String) From {"SN", "HEADN", "EPROM", "SERNU", "KEFUN", "TERMI", "CALDU", "WSENS", "OPDAC", "PMSEW",
            "FSDAC", "FSSCH", "KDERP", "HRAPP", "STHFW", "HOFTF", "ENOMJ", "JSENS", "ODACJ", "EMSEJ", "FSDAJ", "FSADJ", "FSSCJ",
            "KDERE", "HRAPE", "STHEJ", "HOFTE", "WTFIT", "MTFIT", "COTEA", "COTEB", "PNOMW", "FSADC", "VISCA",
            "KDER1", "KDER2", "KDER3", "T1", "T2", "T3", "PLUS2_Set_Gain"}
        ' A photodiode head (KEFUN 9) has the PD table, a thermal head the L/CF table.
        If Plus2EEPROM1.KEFUN = 9 Then
            ' KEFUN is read here, before the loop, because its value decides which table is added:
            ' three PD entries make 44 names in all.
            Names.AddRange({"PDLIN", "PDLFI", "PDLST"})
        Else
            ' Sixteen wavelengths, each adding an L and a CF name, make 32 more, for 73 names in
            ' all.
            For Each Lambda In {"200", "266", "355", "532", "625", "700", "835", "925", "1064", "1310", "1480", "1550", "1625", "2100", "2940", "10600"}
                Names.AddRange({"L" & Lambda, "CF" & Lambda})
            Next
        End If
        For i = 0 To Names.Count - 1
            ' Only the read matters here; the value returned is not kept. Reading each property
            ' once is what fills the EEPROM object.
            CallByName(Plus2EEPROM1, Names(i), CallType.Get)
            ' Integer division keeps the bar between 0 and 90 while the names are read. With 73
            ' names the first read gives 90 \ 73 = 1 and the last gives 90.
            ReadingEEPROMProgBar.Value = (i + 1) * 90 \ Names.Count
            Application.DoEvents()
        Next
        If Plus2EEPROM1.KEFUN = 9 Then
            howmanyPDlambdas = Plus2EEPROM1.LambdaCoefficientsPD.GetLength(0)
            For i = 0 To howmanyPDlambdas - 1
                ' Each index of the PD table is read once to fill it; PDS is not used afterwards.
                Dim PDS As Integer = Plus2EEPROM1(i)
                ' Fills the last 10 percent: with 5 PD wavelengths the first read gives 90 + 10 \
                ' 5 = 92 and the fifth gives 100. With no PD entries the loop does not run.
                ReadingEEPROMProgBar.Value = 90 + (i + 1) * 10 \ howmanyPDlambdas
                Application.DoEvents()
            Next
            LambdaCoeffArrayPD = Plus2EEPROM1.LambdaCoefficientsPD
        Else
            LambdaCoeffArray = Plus2EEPROM1.LambdaCoefficients
        End If
        ReadingEEPROMProgBar.Value = 100
        ' From here on the EEPROM object is marked as read.
        Plus2EEPROM1.EEPROMRead = True

        Termi = Plus2EEPROM1.TERMI <> "0"
        ' Calibration due (dd/mm/yyyy): past it, the status bar says so unless told not to.
        CalDueLBL.Text = Plus2EEPROM1.CALDU
        ' The parsed date is compared with today, so a due date of today is not expired but
        ' yesterday's is. A CALDU not in that exact form makes ParseExact throw.
        caldudateexpired = Date.ParseExact(Plus2EEPROM1.CALDU, "dd/MM/yyyy", CultureInfo.InvariantCulture) < Date.Today
        CalDueExpiredLBL.Visible = caldudateexpired And Not CalDueCHBX.Checked
        ' This is the range SetGainRanges selects when Run calls it.
        SelectedGain = Plus2EEPROM1.PLUS2_Set_Gain
        ' The reader gets the head's calibration: sensitivities, full scales, time constants and
        ' derivative factors. It needs them before StartReadingData runs in Run.
        Plus2Samples1.PowerSensibility = Plus2EEPROM1.WSENS
        Plus2Samples1.EnergySensibility = Plus2EEPROM1.JSENS
        Plus2Samples1.EnergyThreshold = Plus2EEPROM1.STHEJ
        Plus2Samples1.FullScalePower = Plus2EEPROM1.FSSCH
        Plus2Samples1.FSSCH = Plus2EEPROM1.FSSCH
        Plus2Samples1.PNOMW = Plus2EEPROM1.PNOMW
        Plus2Samples1.COTEB = Plus2EEPROM1.COTEB
        Plus2Samples1.T1 = Plus2EEPROM1.T1
        Plus2Samples1.T2 = Plus2EEPROM1.T2
        Plus2Samples1.T3 = Plus2EEPROM1.T3
        Plus2Samples1.KDER1 = Plus2EEPROM1.KDER1
        Plus2Samples1.KDER2 = Plus2EEPROM1.KDER2
        Plus2Samples1.KDER3 = Plus2EEPROM1.KDER3
        ' FIT: threshold, hold-off, wait and measuring times (s) of the head
        Plus2Samples1.FITThreshold = Plus2EEPROM1.STHFW
        Plus2Samples1.FITInibitTime = Plus2EEPROM1.HOFTF
        Plus2Samples1.FITWaitForMeas = Plus2EEPROM1.WTFIT
        Plus2Samples1.FITMeasureTime = Plus2EEPROM1.MTFIT
        ' The EEPROM form gets the same object, so it shows the values just read.
        EEPROMForm.EEPROM = Plus2EEPROM1
        ' The EEPROM button stays disabled until the read has finished.
        EEPROMBTN.Enabled = True
        SetLambdaSlideMenu()
    End Sub
#End Region

    Private Sub Plus2Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The meter is opened first. On a failure the window is already closing, and nothing below
        ' is created.
        OpenCommunicationPlus2(_deviceserial)
        If GlobalErrorFlag Then Exit Sub

        ' The EEPROM reader and the sample reader share the one handle opened above.
        Plus2EEPROM1 = New Plus2EEPROM(COMHandle)
        Plus2Samples1 = New PLUS2_64_Samples(COMHandle)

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

        ' The trend graph is told the acquisition timer's interval, so its time axis follows the
        ' same rate.
        Me.TrendGraph.AcquisitionRate = Me.TimerAcquisition.Interval
        Me.TrendGraph.IsPLUS2 = True
        ' The sample reader hands data straight to the logging and statistics controls created
        ' just above, so these must exist before it starts.
        Me.Plus2Samples1.DataLoggingClass = DataLogging1
        Me.Plus2Samples1.StatCTRL = StatisticsCTRL1
        ' The four fixed-wavelength buttons of the wavelength form. Run checks the one whose text
        ' matches the saved wavelength.
        FixedLambdaBTN_Array = New CheckBox() {
         EditLambdaForm.FixedLambdaBTN1, EditLambdaForm.FixedLambdaBTN2, EditLambdaForm.FixedLambdaBTN3, EditLambdaForm.FixedLambdaBTN4}

        AddHandler EditLambdaForm.LambdaTextchanged, AddressOf LambdaTextChanged
        AddHandler EditLambdaForm.UserLambda1Added, AddressOf UserLambda1Added
        AddHandler EditLambdaForm.UserLambda2Added, AddressOf UserLambda2Added
        AddHandler EditLambdaForm.UserLambda3Added, AddressOf UserLambda3Added
        AddHandler EditLambdaForm.UserLambda4Added, AddressOf UserLambda4Added
        AddHandler EditLambdaForm.UserLambda5Added, AddressOf UserLambda5Added
        AddHandler EditLambdaForm.UserLambda6Added, AddressOf UserLambda6Added

        ' These handlers can be called from the reader's thread. Each one moves itself to the
        ' window's thread with InvokeRequired.
        AddHandler Plus2Samples1.SetLedColorEnergy, AddressOf SetLedColorEnergy
        AddHandler Plus2Samples1.SetLedColorFIT, AddressOf SetLedColorFIT
        AddHandler Plus2Samples1.DeviceDisconnected, AddressOf DeviceDisconnected
        AddHandler Plus2Samples1.HeadDisconnected, AddressOf HeadDisconnected
        AddHandler DataLogging1.TimedLogStopped, AddressOf TimedLogStopped
        AddHandler DataLogging1.SetGraphForTimedLog, AddressOf SetGraphForTimedLog
    End Sub

    Private Sub Plus2FORM_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' A window closing on a communication error does not read the meter.
        If GlobalErrorFlag Then Exit Sub
        ' Each additional device window is offset by 40 pixels from the last, so windows of
        ' several meters do not cover each other.
        Me.Location = New Point((Me.Location.X + (40 * (_devicenumber - 1))), (Me.Location.Y + (40 * (_devicenumber - 1))))
        Me.ShowInTaskbar = True
        Application.DoEvents()
        ' Run starts from Shown, so the EEPROM progress bar is seen while it reads.
        Me.Run()
    End Sub

#Region "FORM CLOSING"
    Private Sub Plus2Form_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If GlobalErrorFlag = False Then
            ' Order matters here. Logging and reading stop before the settings are saved and
            ' before *BLON: is sent, and the handle is closed last, after its final command.
            DataLogging1.StopSave(False)
            StopReadingData()
            SaveSettings()
            SendSerialCommand("*BLON:")
            FT_Close(COMHandle)
        End If
        ' A failed opening sets GlobalErrorFlag; the handle it may have opened is closed here.
        If GlobalErrorFlag AndAlso COMHandle <> 0 Then FT_Close(COMHandle)
    End Sub

    Private Sub Plus2FORM_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' A lost head or meter has told StartForm already.
        If Not DeviceDisconnectedFlag Then
            ' MeClosed carries this window's device serial to whoever listens for it.
            RaiseEvent MeClosed(_deviceserial)
        End If
    End Sub
#End Region

#Region "DISCONNECTION"
    ''' <summary>
    ''' Raised on the reader's thread: handled on the window's.
    ''' </summary>
    Public Sub HeadDisconnected()
        ' BeginInvoke queues the call on the window's thread and returns, so the reader's thread
        ' is not blocked. The handle is closed before the event is raised.
        If InvokeRequired Then BeginInvoke(New MethodInvoker(AddressOf HeadDisconnected)) : Exit Sub
        DeviceDisconnectedFlag = True
        FT_Close(COMHandle)
        RaiseEvent Head_Disconnected(_deviceserial)
        ' Waits one second on the window's thread, then lets pending messages run before closing.
        System.Threading.Thread.Sleep(1000)
        Application.DoEvents()
        Me.Close()
    End Sub

    Public Sub DeviceDisconnected()
        ' Unlike HeadDisconnected, the handle is not closed here. FormClosing closes it, because
        ' GlobalErrorFlag is not set.
        If InvokeRequired Then BeginInvoke(New MethodInvoker(AddressOf DeviceDisconnected)) : Exit Sub
        DeviceDisconnectedFlag = True
        RaiseEvent Device_Disconnected(_deviceserial)
        System.Threading.Thread.Sleep(1000)
        Application.DoEvents()
        Me.Close()
    End Sub
#End Region

    ''' <summary>
    ''' Order matters in Run. ApplySettings needs HeadSerial, and ReadEEPROM needs the handle.
    ''' SetGainRanges and SetCTRLSMaxRanges need FSSCH, FSSCJ and PLUS2_Set_Gain from the EEPROM.
    ''' The reading and the timer start only after units, ranges and decimals are set.
    ''' </summary>
    Public Sub Run()
        ApplySettings()
        ReadEEPROM()
        System.Threading.Thread.Sleep(500)
        Application.DoEvents()
        SetMeasurementMode()

        ' The saved natural-response choice decides whether the reader and the meter (*SLOW: or
        ' *FAST:) run natural or accelerated. The label colour tells the two apart.
        If formSettings.AccNatSelected Then
            Me.Plus2Samples1.Acceleration = False
            SendSerialCommand("*SLOW:")
            Me.AccStatusLBL.Text = "Response Time: NATURAL"
            Me.AccStatusLBL.BackColor = Color.FromArgb(247, 156, 66)
        Else
            Me.Plus2Samples1.Acceleration = True
            SendSerialCommand("*FAST:")
            Me.AccStatusLBL.Text = "Response Time: ACCELERATED"
            Me.AccStatusLBL.BackColor = Color.LightSteelBlue
        End If

        ' "-----" marks an empty user wavelength.
        Dim UserBTN As CheckBox() = {EditLambdaForm.UserLambdaBTN1, EditLambdaForm.UserLambdaBTN2, EditLambdaForm.UserLambdaBTN3, EditLambdaForm.UserLambdaBTN4, EditLambdaForm.UserLambdaBTN5, EditLambdaForm.UserLambdaBTN6}
        ' The six saved user wavelengths become the captions of the user buttons. A button is
        ' enabled only when its caption is not the empty mark.
        Dim UserLambda As String() = {formSettings.UserLambda1, formSettings.UserLambda2, formSettings.UserLambda3, formSettings.UserLambda4, formSettings.UserLambda5, formSettings.UserLambda6}
        For i = 0 To 5
            UserBTN(i).Text = UserLambda(i)
            If String.Compare(UserLambda(i), "-----") <> 0 Then UserBTN(i).Enabled = True
        Next

        Me.LambdaLBL.Text = formSettings.SelectedLambda & "nm"
        Me.LambdaTXT.Text = "Wavelength: " & formSettings.SelectedLambda & "nm"
        ' The saved wavelength must be numeric text, since Convert.ToInt16 throws otherwise.
        LambdaSelected(Convert.ToInt16(formSettings.SelectedLambda))
        ' Ten buttons are searched: six user and four fixed. Any button whose caption equals the
        ' saved wavelength is checked.
        For Each Btn In UserBTN.Concat(FixedLambdaBTN_Array)
            If String.Compare(formSettings.SelectedLambda, Btn.Text) = 0 Then Btn.Checked = True
        Next

        SetGainRanges()
        SetCTRLSMaxRanges()
        DefineDecimals()
        DefineMeasurementUnit()

        Me.ReadingEEPROMLBL.Visible = False
        Me.ReadingEEPROMProgBar.Visible = False
        Me.MainTabCTRL.Enabled = True

        ' The acquisition timer starts only after the reader, so the first tick finds readings to
        ' show.
        StartReadingData(True)
        Me.TimerAcquisition.Enabled = True
        SetDisplayCTRLS()
        ChangeStatMode(StatMode)
        ChangeStatDuration(StatDuration)
        ' Both numbers start at zero rather than at whatever they held before.
        Me.Number.NumericValue = 0
        Me.Graphnumber.NumericValue = 0
        ChangeMulFactor(MultiplyFactor)
    End Sub

#Region "MEASURE SETUP"
    ''' <summary>
    ''' The checked mode box gives the mode; with none checked (first start) it is power.
    ''' </summary>
    Public Sub SetMeasurementMode()
        ' Energy wins over FIT if both boxes are checked. With none checked, the power box is
        ' checked, so the boxes match the mode.
        If EnergyCHBX.Checked Then
            MeasureMode = 2
        ElseIf FitCHBX.Checked Then
            MeasureMode = 3
        Else
            PowerCHBX.Checked = True
            MeasureMode = 1
        End If
        ' Energy with a circular or rectangular beam gives "J/cm2"; power or FIT with no beam
        ' gives "W". Setting MeasureUnit also pushes the unit and the range prefix to every
        ' display.
        MeasureUnit = If(MeasureMode = 2, "J", "W") & If(BeamCircularCHBX.Checked Or BeamRectCHBX.Checked, "/cm2", "")
        ' The meter gets *FIT: only in FIT. Power and energy both send *POWER:.
        If MeasureMode = 3 Then SendSerialCommand("*FIT:") Else SendSerialCommand("*POWER:")
        ' Energy and FIT show a value per pulse, with its LED
        Me.Number.EnergyLed1.Visible = MeasureMode <> 1
        ' In power the LED on both numbers is hidden.
        Me.Graphnumber.EnergyLed1.Visible = MeasureMode <> 1
        ' FIT results are picked up by the FIT timer
        Me.FitAcquisitionTimer.Enabled = MeasureMode = 3
    End Sub

    ''' <summary>
    ''' Power, energy or FIT: the boxes act as radio buttons; the reader restarts in the new mode.
    ''' FIT runs accelerated, with continuous statistics and no needle, as the twin window sets it.
    ''' </summary>
    Private Sub PowerCHBX_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PowerCHBX.Click, EnergyCHBX.Click, FitCHBX.Click
        ' The old mode is taken before SetMeasurementMode changes it, to tell when FIT is being
        ' left.
        Dim WasFit As Boolean = MeasureMode = 3
        PowerCHBX.Checked = False
        EnergyCHBX.Checked = False
        FitCHBX.Checked = False
        ' sender is late-bound; it is the box that was clicked, which is left as the only checked
        ' one.
        sender.Checked = True
        ' The reader stops before the mode changes and restarts at the end in the new mode.
        StopReadingData()
        SetMeasurementMode()

        If MeasureMode = 3 Then
            Me.Plus2Samples1.Acceleration = True
            SendSerialCommand("*FAST:")
            Me.AccStatusLBL.Text = "Response Time: ACCELERATED"
            Me.AccStatusLBL.BackColor = Color.LightSteelBlue
            Me.AccAccCHBX.Checked = True
            Me.AccNaturalCHBX.Checked = False
            Me.AccAccCHBX.Enabled = False
            Me.AccNaturalCHBX.Enabled = False
            ' The selection moves off "Repeated"/"Single" before they go.
            If StatMode <> 0 Then Me.StatModeCMB.SelectedIndex = 1
            ' FIT offers no "Repeated" or "Single" statistics; they come back only when FIT is
            ' left.
            Me.StatModeCMB.Items.Remove("Repeated")
            Me.StatModeCMB.Items.Remove("Single")
        ElseIf WasFit Then
            Me.AccAccCHBX.Enabled = True
            Me.AccNaturalCHBX.Enabled = True
            ' The two items are added back at the end of the list, and only when the mode left is
            ' FIT. Switching between power and energy leaves the combo as it is.
            Me.StatModeCMB.Items.AddRange({"Repeated", "Single"})
        End If
        ' In FIT the statistics and log duration fields are locked.
        For Each Box As Control In {StatHoursTXT, StatMinTXT, StatSecTXT, LogHoursTXT, LogMinutesTXT, LogSecondsTXT}
            Box.Enabled = MeasureMode <> 3
        Next
        ' The needle shows power only.
        NeedleCHKBX.Enabled = MeasureMode = 1
        ' A window in needle mode that leaves power is moved to the number display, because the
        ' needle box is now disabled.
        If DisplayMode = 3 And MeasureMode <> 1 Then
            NeedleCHKBX.Checked = False
            NumberCHKBX.Checked = True
            DisplayMode = 1
        End If
        TrendGraph.Y_Title = If(MeasureMode = 2, "Energy", "Power")
        EnergyFitChart.Y_Title = If(MeasureMode = 2, "Energy", "Power")
        ' Statistics and both numbers start again from zero, so values from the old mode are not
        ' mixed with the new one.
        Me.StatisticsCTRL1.ResetDisplay()
        Me.StatisticsCTRL1.ResetValues()
        Me.Number.NumericValue = 0
        Me.Graphnumber.NumericValue = 0
        ' The full scale depends on the mode: FSSCJ in energy, FSSCH otherwise, and the range
        ' factor only in power.
        SetCTRLSMaxRanges()
        StartReadingData(True)
        SetDisplayVisible()
    End Sub

    Private Sub Range_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RangeAuto.Click, Range100.Click, Range1.Click, Range10.Click
        Range100.CheckState = CheckState.Unchecked
        Range10.CheckState = CheckState.Unchecked
        Range1.CheckState = CheckState.Unchecked
        RangeAuto.CheckState = CheckState.Unchecked
        ' sender is late-bound. The four range items act as radio buttons, and the one clicked is
        ' left checked.
        sender.CheckState = CheckState.Checked

        Select Case sender.name
            Case "Range1"
                ChangeRange(1)
            Case "Range10"
                ChangeRange(10)
            Case "Range100"
                ChangeRange(100)
            Case "RangeAuto"
                ' The reader's code for auto range
                ChangeRange(2)
        End Select

        ' The offset is applied again with the offset box's current state after the range change.
        If OffSetCHKBX.CheckState = CheckState.Checked Then Offset(True, True) Else Offset(False, True)
    End Sub

    Public Sub ChangeRange(ByVal Range As Integer)
        ' Gain, SelectedGain and the reader's range are all set to the same code.
        Gain = Range
        SelectedGain = Range
        Plus2Samples1.SelectedGain = Range
        ' Order matters: SetGainsOnMeasureMode sets SampleMultiplyFactor, which SetCTRLSMaxRanges
        ' then uses for the number slide and the needle.
        SetGainsOnMeasureMode()
        SetCTRLSMaxRanges()
    End Sub

    ''' <summary>
    ''' Captions of the ranges: FSSCH is the x10 range's full scale, as the reader's auto range
    ''' takes it (x100 in mW); and the range the EEPROM selects (*X1D:, 2 = auto).
    ''' </summary>
    Public Sub SetGainRanges()
        _RangesMeasUnitPrefix100 = "m"
        _RangesMulFact100 = 1000
        ' Each caption is a full scale. With FSSCH at 3, the x1 range reads 30, the x10 range 3,
        ' and the x100 range 3 / 10 * 1000 = 300 with the "m" prefix.
        Range1.Text = Plus2EEPROM1.FSSCH * 10 & " " & _RangesMeasUnit
        Range10.Text = Plus2EEPROM1.FSSCH & " " & _RangesMeasUnit
        Range100.Text = Plus2EEPROM1.FSSCH / 10 * _RangesMulFact100 & " " & _RangesMeasUnitPrefix100 & _RangesMeasUnit100
        ' A saved gain of 10, 100 or 2 (auto) all start on auto range here. Only 1 is kept as a
        ' fixed range.
        If SelectedGain = 1 Then
            Range1.Checked = True
            ChangeRange(1)
        Else
            RangeAuto.Checked = True
            ChangeRange(2)
        End If
    End Sub

    ''' <summary>
    ''' Power on the x100 range (fixed, or reached by auto range) is shown in mW, every other
    ''' reading in W or J.
    ''' </summary>
    Public Sub SetGainsOnMeasureMode()
        ' ShownAutoGain records which auto range the units were set for. UpdateDisplay compares
        ' the reader's AutoGain with it to notice a range change.
        ShownAutoGain = Plus2Samples1.AutoGain
        ' Only power can switch to mW. Energy and FIT keep the normal prefix and factor whatever
        ' the range.
        If MeasureMode = 1 And (Gain = 100 Or (Gain = 2 And ShownAutoGain = 100)) Then
            MeasureUnitPrefix = _RangesMeasUnitPrefix100
            SampleMultiplyFactor = _RangesMulFact100
        Else
            MeasureUnitPrefix = _RangesMeasUnitPrefix
            SampleMultiplyFactor = _RangesMulFact
        End If
        ' Pushes the unit again with the prefix just chosen.
        DefineMeasurementUnit()
    End Sub

    ''' <summary>
    ''' Full scale of the range in use (the graph in W or J, the others in the unit shown), scaled
    ''' by the scale factor and the beam area.
    ''' </summary>
    Public Sub SetCTRLSMaxRanges()
        ' The full scale is divided by the beam area, which is 1 with no beam set, so a density
        ' has its scale in per-cm2 units.
        Dim FullScale As Double = If(MeasureMode = 2, Plus2EEPROM1.FSSCJ, Plus2EEPROM1.FSSCH) * MultiplyFactor / _area
        ' Power scales the x10 full scale by 10 / range. FSSCH 3 gives 30 on x1, 3 on x10 and 0.3
        ' on x100. On auto range the factor uses ShownAutoGain.
        If MeasureMode = 1 Then FullScale *= 10 / If(Gain = 2, ShownAutoGain, Gain)

        ' The graph axis stays in W or J, without SampleMultiplyFactor, because the graph is fed
        ' readings in those units.
        TrendGraph.YMinRealD = 0
        TrendGraph.YMinVisualD = 0
        TrendGraph.YMin_TXTBX.Text = 0
        TrendGraph.YMaxRealD = FullScale
        TrendGraph(1) = FullScale
        ' The invariant culture writes the maximum with a dot, whatever the user's culture.
        TrendGraph.YMax_TXTBX.Text = FullScale.ToString(CultureInfo.InvariantCulture)

        ' The slide and the needle are in the unit shown. 0.3 W on x100 with factor 1000 gives a
        ' slide maximum of 300.
        Number.SlideMaxlabel = Math.Round(FullScale * SampleMultiplyFactor, 3) & ""
        Number.SlideMax = FullScale * SampleMultiplyFactor
        Number.SlideMin = 0
        Number.SlideMinLabel = "0"
        NeedleGraph1.Max = FullScale * SampleMultiplyFactor
    End Sub

    ''' <summary>
    ''' The graphs plot W or J, the other displays the unit of the range in use.
    ''' </summary>
    Public Sub DefineMeasurementUnit()
        ' Number, small number, needle, statistics and log get the prefix, for example "mW/cm2".
        ' The two graphs get the unit without it.
        Number.MeasureUnit = MeasureUnitPrefix & MeasureUnit
        Graphnumber.MeasureUnit = MeasureUnitPrefix & MeasureUnit
        NeedleGraph1.MeasureUnit = MeasureUnitPrefix & MeasureUnit
        StatisticsCTRL1.MeasureUnit = MeasureUnitPrefix & MeasureUnit
        DataLogging1.MeasurementUnit = MeasureUnitPrefix & MeasureUnit
        TrendGraph.MeasureUnit = MeasureUnit
        EnergyFitChart.MeasureUnit = MeasureUnit
    End Sub

    Public Sub DefineDecimals()
        ' Always three decimals. Through the Decimals setter this also shows the last energy or
        ' FIT pulse again in this format.
        Decimals = "#0.000"
        Number.Precision = Decimals
        Graphnumber.Precision = Decimals
        NeedleGraph1.Precision = Decimals
        StatisticsCTRL1.Precision = Decimals
        EnergyFitChart.Precision = Decimals
        DataLogging1.Precision = Decimals
    End Sub
#End Region

#Region "DISPLAY"
    Public Sub SetDisplayCTRLS()
        ' All four main displays share one panel and fill it. SetDisplayVisible decides which one
        ' is visible and in front.
        SplitContainer1.Panel2.Controls.Add(Number)
        Number.Dock = DockStyle.Fill
        SplitContainer1.Panel2.Controls.Add(TrendGraph)
        TrendGraph.Dock = DockStyle.Fill
        TrendGraph.Y_Title = If(MeasureMode = 2, "Energy", "Power")
        SplitContainer1.Panel2.Controls.Add(EnergyFitChart)
        EnergyFitChart.Dock = DockStyle.Fill
        EnergyFitChart.Y_Title = If(MeasureMode = 2, "Energy", "Power")
        SplitContainer1.Panel2.Controls.Add(NeedleGraph1)
        NeedleGraph1.Dock = DockStyle.Fill

        ' Columns of the table: 0 is the small number, 1 the statistics and 2 the thermometer.
        TableLayoutPanel1.Controls.Add(Graphnumber, 0, 0)
        Graphnumber.Dock = DockStyle.Fill
        TableLayoutPanel1.Controls.Add(StatisticsCTRL1, 1, 0)
        StatisticsCTRL1.Dock = DockStyle.Fill
        TableLayoutPanel1.Controls.Add(Thermo2, 2, 0)
        Thermo2.Dock = DockStyle.Fill

        SetDisplayVisible()
    End Sub

    Public Sub ChangeDisplayMode(ByVal DisplayMode As Integer)
        ' The parameter has the property's name, so Me. is what reaches the property.
        Me.DisplayMode = DisplayMode
        SetDisplayVisible()
    End Sub

    Private Sub NumberCHKBX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
        TrendCHKBX.Click, BarsCHKBX.Click, NumberCHKBX.Click, NeedleCHKBX.Click
        NumberCHKBX.CheckState = CheckState.Unchecked
        TrendCHKBX.CheckState = CheckState.Unchecked
        NeedleCHKBX.CheckState = CheckState.Unchecked
        BarsCHKBX.CheckState = CheckState.Unchecked
        ' sender is late-bound. The four display boxes act as radio buttons, with the one clicked
        ' left checked.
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

    ''' <summary>
    ''' Number (1): the big number over the statistics; trend (2): the graph (the pulse chart in
    ''' energy and FIT) beside the small number; needle (3, power only) over the statistics. The
    ''' thermometer column is shown for heads with a thermistor.
    ''' </summary>
    Public Sub SetDisplayVisible()
        ' Without a thermistor, a width of 0 hides the thermometer column.
        TableLayoutPanel1.ColumnStyles(2).Width = If(Termi, 75, 0)
        ' Each display shows only in its mode. In energy and FIT the trend mode shows the pulse
        ' chart and the needle is never visible. Mode 4 shows none of the four.
        Number.Visible = DisplayMode = 1
        TrendGraph.Visible = DisplayMode = 2 And MeasureMode = 1
        EnergyFitChart.Visible = DisplayMode = 2 And MeasureMode <> 1
        NeedleGraph1.Visible = DisplayMode = 3 And MeasureMode = 1
        Graphnumber.Visible = DisplayMode = 2
        ' Only in trend mode is the small number in column 0. Otherwise the statistics take both
        ' columns 0 and 1.
        If DisplayMode = 2 Then
            TableLayoutPanel1.SetCellPosition(StatisticsCTRL1, New TableLayoutPanelCellPosition(1, 0))
            TableLayoutPanel1.SetColumnSpan(StatisticsCTRL1, 1)
        Else
            TableLayoutPanel1.SetCellPosition(StatisticsCTRL1, New TableLayoutPanelCellPosition(0, 0))
            TableLayoutPanel1.SetColumnSpan(StatisticsCTRL1, 2)
        End If

        If DisplayMode = 1 Then Number.SetLines()
        If TrendGraph.Visible Then
            TrendGraph.YMinRealD = 0
            TrendGraph.X_Min = 0
            TrendGraph.AutosizeCHBX.Checked = formSettings.GraphAutosizeCHBX
            ' A saved index below 0 means nothing was stored. Interval 4 is used and written back
            ' to the settings.
            If formSettings.XCMBOXIndex < 0 Then formSettings.XCMBOXIndex = 4
            TrendGraph.XXIntervalCMBOX.SelectedIndex = formSettings.XCMBOXIndex
            ' Resetting the graph after its limits and interval are set makes it start from the
            ' new settings.
            TrendGraph.ResetGraphBTN.PerformClick()
            TrendGraph.BringToFront()
        End If
        If EnergyFitChart.Visible Then
            EnergyFitChart.AutosizeCHBX.Checked = formSettings.EnergyGraphAutosizeCHBX
            ' The saved pulse-chart limits must be numeric text, since Convert.ToInt16 throws
            ' otherwise.
            EnergyFitChart.X_Max = Convert.ToInt16(formSettings.EnergyGraphXmax)
            EnergyFitChart.X_Min = Convert.ToInt16(formSettings.EnergyGraphXmin)
            EnergyFitChart.ResetGraphBTN.PerformClick()
            EnergyFitChart.BringToFront()
        End If
        If Number.Visible Then Number.BringToFront()
        If NeedleGraph1.Visible Then NeedleGraph1.BringToFront()
        ' Lets the window repaint the displays just switched.
        Application.DoEvents()
    End Sub

    Private Sub TimerAcquisition_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerAcquisition.Tick
        ' Every tick of the acquisition timer shows the reader's latest state.
        UpdateDisplay()
    End Sub

    ''' <summary>
    ''' Shows the reader's latest state: overflow and cool first (they stop the reading), then the
    ''' temperature and, in power mode, the (averaged) power in the display chosen.
    ''' </summary>
    Private Sub UpdateDisplay()
        ' The area is passed on each tick, so statistics follow a beam change.
        StatisticsCTRL1.Area = _area
        ' The auto range moved: units and scales follow
        If Gain = 2 And ShownAutoGain <> Plus2Samples1.AutoGain Then
            ' Units first, then scales, as in ChangeRange.
            SetGainsOnMeasureMode()
            SetCTRLSMaxRanges()
        End If

        If Plus2Samples1.Overflow Then
            Number.NumericValueLBL.Text = "-----"
            Graphnumber.NumValueLBL.Text = "-----"
            ' The slide is pushed far past any full scale, so it reads as pegged.
            Number.NumericSlideVal = 9999999
            StatisticsCTRL1.OverflowLBL.Visible = True
            StatisticsCTRL1.OverflowLBL.BringToFront()
            DataLogging1.OverFlowAlarm = True
            ' Leaving here keeps the overflow shown and the log's alarm set until a tick finds the
            ' reading normal again.
            Exit Sub
        End If

        If Plus2Samples1.Cool Then
            Number.NumericValueLBL.Text = "-----"
            Graphnumber.NumValueLBL.Text = "-----"
            PanelCOOL.Visible = True
            PanelCOOL.BringToFront()
            DataLogging1.CoolAlarm = True
            Exit Sub
        End If

        ' A normal reading clears both warnings and both log alarms.
        PanelCOOL.Visible = False
        StatisticsCTRL1.OverflowLBL.Visible = False
        DataLogging1.OverFlowAlarm = False
        DataLogging1.CoolAlarm = False

        Number.Precision = Decimals
        Graphnumber.Precision = Decimals
        NeedleGraph1.Precision = Decimals
        StatisticsCTRL1.Precision = Decimals
        DataLogging1.Precision = Decimals
        DataLogging1.Gain = Gain
        StatisticsCTRL1.Gain = Gain
        ' -999 goes to statistics and the log when the head has no thermistor.
        DataLogging1.Temperature = If(Termi, Plus2Samples1.Temperature, -999)
        StatisticsCTRL1.Temperature = If(Termi, Plus2Samples1.Temperature, -999)
        If Termi Then Thermo2.Value = Plus2Samples1.Temperature
        ' The reader's temperature and the settings are pushed on each tick before the sample, so
        ' each display uses current values.
        CheckDecimals()

        ' Only power is shown from the timer. Energy and FIT values arrive through ShowPulse.
        If MeasureMode = 1 Then
            Dim DoStore As Boolean = False
            ' The reading is scaled as in ShowPulse: multiply factor, then beam area.
            Dim Sample As Double = Plus2Samples1.Sample * MultiplyFactor / _area

            ' With an average time, the mean of AverageListCount readings is shown each time.
            If AverageVal > 0.0 And AverageList.Count < AverageListCount Then AverageList.Add(Sample)
            ' With a 1 s average, AverageListCount is 8. The shown value then changes every eighth
            ' tick, to the mean of those eight readings, and holds in between.
            If AverageVal > 0.0 And AverageList.Count >= AverageListCount Then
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
                    ' The number displays get the value in the shown unit.
                    Number.NumericValue = SampleDEF * SampleMultiplyFactor
                    Number.NumericSlideVal = SampleDEF * SampleMultiplyFactor
                ElseIf DisplayMode = 2 Then
                    ' The trend graph gets SampleDEF without SampleMultiplyFactor, because its
                    ' axis is in W or J.
                    TrendGraph.Sample = SampleDEF
                    Graphnumber.NumericValue = SampleDEF * SampleMultiplyFactor
                    Number.NumericValue = SampleDEF * SampleMultiplyFactor
                ElseIf DisplayMode = 3 Then
                    NeedleGraph1.NeedleValue(CInt(SampleMultiplyFactor)) = SampleDEF * SampleMultiplyFactor
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The energy LED: green ready, red while a pulse is measured; red off means the pulse's
    ''' energy is in, and is shown once. Raised on the reader's thread.
    ''' </summary>
    Public Sub SetLedColorEnergy(ByVal Ledcolor As Integer, ByVal LedState As Boolean)
        ' The colour and state are passed along with BeginInvoke, so the queued call gets the same
        ' arguments.
        If InvokeRequired Then BeginInvoke(New Action(Of Integer, Boolean)(AddressOf SetLedColorEnergy), Ledcolor, LedState) : Exit Sub
        ' Colour 1 is lime and any other colour is red. An LED switched off is gray.
        Dim LedBackColor As Color = If(Ledcolor = 1, Color.Lime, Color.Red)
        If Not LedState Then LedBackColor = Color.Gray
        Number.EnergyLed1.BackColor = LedBackColor
        Graphnumber.EnergyLed1.BackColor = LedBackColor
        ' Red switching off marks the end of a pulse. The reader's Sample at that moment is taken
        ' as the pulse's energy.
        If Ledcolor = 2 And Not LedState Then ShowPulse(Plus2Samples1.Sample)
    End Sub

    ''' <summary>
    ''' The FIT LED: green ready, yellow triggered (3), red while the result is held.
    ''' </summary>
    Public Sub SetLedColorFIT(ByVal Ledcolor As Integer, ByVal LedState As Boolean)
        If InvokeRequired Then BeginInvoke(New Action(Of Integer, Boolean)(AddressOf SetLedColorFIT), Ledcolor, LedState) : Exit Sub
        ' LedState is not used here. Colour 1 is lime, 2 is red, and anything else is yellow.
        Number.EnergyLed1.BackColor = If(Ledcolor = 1, Color.Lime, If(Ledcolor = 2, Color.Red, Color.Yellow))
        Graphnumber.EnergyLed1.BackColor = Number.EnergyLed1.BackColor
    End Sub

    ''' <summary>
    ''' A FIT result the reader holds (red LED) is shown once.
    ''' </summary>
    Private Sub FitAcquisitionTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles FitAcquisitionTimer.Tick
        ' This timer runs only in FIT (SetMeasurementMode). FitMeasureDoneFlag shows each red
        ' period once. A non-red tick clears the flag for the next result.
        If Number.EnergyLed1.BackColor = Color.Red Then
            If Not FitMeasureDoneFlag Then ShowPulse(Plus2Samples1.Sample)
            FitMeasureDoneFlag = True
        Else
            FitMeasureDoneFlag = False
        End If
    End Sub

    ''' <summary>
    ''' One energy or FIT result: the number, the pulse chart and the log get it.
    ''' </summary>
    Private Sub ShowPulse(ByVal Value As Double)
        ' The value is scaled by the multiply factor and the beam area, and kept so the Decimals
        ' setter can show it again in a new format.
        LastEnergyFITValue1.samplevalue = Value * MultiplyFactor / _area
        LastEnergyFITValue1.gain = Gain
        Number.NumericValue = LastEnergyFITValue1.samplevalue
        Number.NumericSlideVal = LastEnergyFITValue1.samplevalue
        Graphnumber.NumericValue = LastEnergyFITValue1.samplevalue
        EnergyFitChart.Sample = LastEnergyFITValue1.samplevalue
        ' The log gets the reading as the reader gave it, without the multiply factor or the area.
        DataLogging1.Sample = Value
    End Sub
#End Region

#Region "AVERAGE, AREA DENSITY, SCREENSHOT, EEPROM"
    Private Sub AverageTXT_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles AverageTXT.KeyPress
        ' onlyNumbers2 decides which keys are blocked. Enter (character 13) applies the value
        ' typed.
        e.Handled = onlyNumbers2(e.KeyChar)
        ' Enter applies the average time: 0 is none, 0.2 to 99 s averages the display.
        If Asc(e.KeyChar) = 13 Then
            If Not String.IsNullOrWhiteSpace(AverageTXT.Text) Then
                Try
                    ' A comma is taken as the decimal sign, so "0,5" and "0.5" both give 0.5.
                    AverageVal = Double.Parse(AverageTXT.Text.Replace(",", "."), NumberStyles.Float, CultureInfo.InvariantCulture)
                    ' The reader's average and the display's list both start again, so old
                    ' readings do not enter the new mean.
                    Plus2Samples1.ResetAvg()
                    AverageList.Clear()
                    If AverageVal = 0 Then
                        AverageLBL.Visible = False
                        ToolStripSeparator2.Visible = False
                        AverageLBL.BackColor = Color.LightSteelBlue
                        AverageLBL.Text = "Average: -- s"
                        ' With no average time, the reader averages 8 points.
                        Plus2Samples1.AvgNumOfPoints = 8
                    ElseIf AverageVal >= 0.2 And AverageVal <= 99 Then
                        AverageLBL.Visible = True
                        ToolStripSeparator2.Visible = True
                        AverageLBL.BackColor = Color.FromArgb(247, 156, 66)
                        AverageLBL.Text = "Average: " & AverageVal & " s"
                        ' One display value per 125 ms: 0.5 s gives 4 readings and 99 s gives 792.
                        ' Ceiling rounds up, so 0.3 s gives 3.
                        AverageListCount = Math.Ceiling(((AverageVal * 1000) / 125))
                        TrendGraph.Average = True
                        ' 64 points per second, rounded up: 0.5 s gives 32 and 99 s gives 6336.
                        Plus2Samples1.AvgNumOfPoints = Math.Ceiling(((AverageVal * 1000) * 64) / 1000)
                    Else
                        ' An out-of-range value turns averaging off (AverageVal 0) after showing
                        ' the allowed range.
                        AverageLBL.Text = "0"
                        AverageVal = 0
                        MessageBox.Show("Average time must be between 0.2s and 99s", "ERROR!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                Catch ex As Exception
                    MessageBox.Show("Not a number")
                    AverageLBL.Text = "0"
                    AverageVal = 0
                End Try
            End If
        End If
    End Sub

    Private Sub BeamCircularCHBX_CheckedChanged(sender As Object, e As EventArgs) Handles BeamCircularCHBX.CheckedChanged
        If (BeamCircularCHBX.CheckState = CheckState.Checked) Then
            ' Unchecking the other shape first drops its "/cm2", which is then added once here.
            BeamRectCHBX.CheckState = CheckState.Unchecked
            DiamLBL.Enabled = True
            WidthLBL.Enabled = False
            LengthLBL.Enabled = False
            BeamCircDiamTXT.Enabled = True
            BeamRectWidthTXT.Enabled = False
            BeamRectLengthTXT.Enabled = False
            BeamAreaTXT.Enabled = True
            AreaLBL.Enabled = True
            cm2LBL.Enabled = True
            Dim rad As Double
            ' The diameter is read in the user's culture. A blank or unparsable entry leaves the
            ' area box as it is.
            If Not (String.IsNullOrWhiteSpace(BeamCircDiamTXT.Text)) AndAlso Double.TryParse(BeamCircDiamTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture, rad) Then
                ' mm to cm: a 4 mm diameter gives 0.1257 cm2.
                rad = rad / 2
                BeamAreaTXT.Text = (Math.PI * (rad / 10) * (rad / 10)).ToString("#0.0000")
            End If
            ' The unit gains "/cm2" once, because the rectangular box's handler has already
            ' removed its own.
            AreaDensity(True)
        Else
            DiamLBL.Enabled = False
            BeamCircDiamTXT.Enabled = False
            BeamAreaTXT.Enabled = False
            ' No area: _area is 1 again.
            BeamAreaTXT.Clear()
            ' Clearing the area box, in the line above, runs BeamAreaTXT_TextChanged, which sets
            ' _area back to 1.
            AreaLBL.Enabled = False
            cm2LBL.Enabled = False
            AreaDensity(False)
        End If
    End Sub

    Private Sub BeamRectCHBX_CheckedChanged(sender As Object, e As EventArgs) Handles BeamRectCHBX.CheckedChanged
        If (BeamRectCHBX.CheckState = CheckState.Checked) Then
            BeamCircularCHBX.CheckState = CheckState.Unchecked
            DiamLBL.Enabled = False
            WidthLBL.Enabled = True
            LengthLBL.Enabled = True
            BeamCircDiamTXT.Enabled = False
            BeamRectWidthTXT.Enabled = True
            BeamRectLengthTXT.Enabled = True
            BeamAreaTXT.Enabled = True
            AreaLBL.Enabled = True
            cm2LBL.Enabled = True
            Dim width, length As Double
            ' Width and length are read in the user's culture. An area is computed only when both
            ' parse.
            If Not String.IsNullOrWhiteSpace(BeamRectLengthTXT.Text) And Not String.IsNullOrWhiteSpace(BeamRectWidthTXT.Text) AndAlso Double.TryParse(BeamRectWidthTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture, width) AndAlso Double.TryParse(BeamRectLengthTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture, length) Then
                ' Millimetres become centimetres before multiplying: 10 mm by 5 mm gives 1 * 0.5 =
                ' 0.5000 cm2.
                BeamAreaTXT.Text = ((width / 10) * (length / 10)).ToString("#0.0000")
            End If
            AreaDensity(True)
        Else
            WidthLBL.Enabled = False
            LengthLBL.Enabled = False
            BeamRectWidthTXT.Enabled = False
            BeamRectLengthTXT.Enabled = False
            BeamAreaTXT.Enabled = False
            BeamAreaTXT.Clear()
            AreaLBL.Enabled = False
            cm2LBL.Enabled = False
            AreaDensity(False)
        End If
    End Sub

    Private Sub BeamTXTs_keypress(sender As Object, e As KeyPressEventArgs) Handles BeamRectWidthTXT.KeyPress, BeamRectLengthTXT.KeyPress, BeamCircDiamTXT.KeyPress
        ' onlyNumbers decides which keys are blocked, and each blocked key is reported.
        e.Handled = onlyNumbers(e.KeyChar)
        If (e.Handled = True) Then
            MessageBox.Show("Character typed is not a number", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    ''' <summary>
    ''' Runs only while the circular beam is chosen. Unparsable text leaves the area as it is.
    ''' </summary>
    Private Sub BeamCircDiamTXT_TextChanged(sender As Object, e As EventArgs) Handles BeamCircDiamTXT.TextChanged
        If (BeamCircularCHBX.CheckState = CheckState.Checked And Not String.IsNullOrWhiteSpace(BeamCircDiamTXT.Text)) Then
            Dim rad As Double
            If Not Double.TryParse(BeamCircDiamTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture, rad) Then
                Exit Sub
            End If
            rad = rad / 2
            ' The radius must be 0.01 to 99 mm. Otherwise the diameter is reset to 2, whose own
            ' change gives an area of pi * 0.1 * 0.1 = 0.0314 cm2.
            If (rad < 0.01) Or (rad > 99) Then
                MessageBox.Show("Diameter value must be between 0.02mm and 198mm", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                BeamCircDiamTXT.Text = "2"
                Exit Sub
            End If
            BeamAreaTXT.Text = (Math.PI * (rad / 10) * (rad / 10)).ToString("#0.0000")
        End If
        ' Emptying the diameter clears the area, so readings are divided by 1 again.
        If (BeamCircularCHBX.CheckState = CheckState.Checked And String.IsNullOrWhiteSpace(BeamCircDiamTXT.Text)) Then BeamAreaTXT.Clear()
    End Sub

    Private Sub BeamRectLengthTXT_TextChanged(sender As Object, e As EventArgs) Handles BeamRectWidthTXT.TextChanged, BeamRectLengthTXT.TextChanged
        If (BeamRectCHBX.CheckState = CheckState.Checked And Not String.IsNullOrWhiteSpace(BeamRectLengthTXT.Text) And Not String.IsNullOrWhiteSpace(BeamRectWidthTXT.Text)) Then
            Dim width, length As Double
            If Not Double.TryParse(BeamRectWidthTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture, width) OrElse Not Double.TryParse(BeamRectLengthTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture, length) Then
                Exit Sub
            End If
            ' Each side must be 0.01 to 99 mm. Otherwise both sides go back to 2 mm, for an area
            ' of 0.2 * 0.2 = 0.0400 cm2.
            If (width < 0.01) Or (width > 99) Or (length < 0.01) Or (length > 99) Then
                MessageBox.Show("Width and Length values must be between 0.01mm and 99mm", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                BeamRectWidthTXT.Text = "2"
                BeamRectLengthTXT.Text = "2"
                Exit Sub
            End If
            BeamAreaTXT.Text = ((width / 10) * (length / 10)).ToString("#0.0000")
        End If
        ' With either side blank, the area is cleared and readings are divided by 1.
        If (BeamRectCHBX.CheckState = CheckState.Checked And (String.IsNullOrWhiteSpace(BeamRectLengthTXT.Text) Or String.IsNullOrWhiteSpace(BeamRectWidthTXT.Text))) Then BeamAreaTXT.Clear()
    End Sub

    ''' <summary>
    ''' Power density: the unit gets or loses "/cm2"; calls alternate True and False.
    ''' </summary>
    Public Sub AreaDensity(Activate As Boolean)
        If (Activate) Then
            ' Going through the MeasureUnit setter pushes the new unit and the range prefix to
            ' every display.
            MeasureUnit = MeasureUnit + "/cm2"
        Else
            ' The last four characters are removed, so "W/cm2" becomes "W". The unit must end in
            ' "/cm2" here, as the True call leaves it.
            MeasureUnit = MeasureUnit.Remove(MeasureUnit.Length - 4)
        End If
    End Sub

    Private Sub BeamAreaTXT_TextChanged(sender As Object, e As EventArgs) Handles BeamAreaTXT.TextChanged
        ' Readings are divided by the beam area (cm2); no area divides by 1.
        If Not String.IsNullOrEmpty(BeamAreaTXT.Text) Then
            ' The area is read in the user's culture, as the area box was written with the current
            ' culture's format.
            _area = Double.Parse(BeamAreaTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture)
        Else
            _area = 1
        End If
        ' Full scales are divided by the new area. The units are then pushed again.
        SetCTRLSMaxRanges()
        SetGainsOnMeasureMode()
    End Sub

    ''' <summary>
    ''' Saves a picture of the window, as the logged-data viewer's screenshot does.
    ''' </summary>
    Private Sub ScreenShotBTN_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ScreenShotBTN.Click
        ' CopyFromScreen copies the screen pixels inside the window's bounds, so anything covering
        ' the window is in the picture.
        Dim bnd As Rectangle = Me.Bounds
        Dim ScreenShotbmp As New Bitmap(bnd.Width, bnd.Height)
        Using g As Graphics = Graphics.FromImage(ScreenShotbmp)
            g.CopyFromScreen(New Point(bnd.Left, bnd.Top), New Point(0, 0), bnd.Size)
        End Using
        Dim fdlg As New SaveFileDialog()
        fdlg.Filter = "BMP Files (*.bmp*)|*.bmp"
        fdlg.OverwritePrompt = True
        fdlg.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
        ' The picture is saved only when a file name is confirmed. The bitmap is freed whether or
        ' not it was saved.
        If fdlg.ShowDialog() = Windows.Forms.DialogResult.OK AndAlso fdlg.FileName <> "" Then
            ScreenShotbmp.Save(fdlg.FileName, System.Drawing.Imaging.ImageFormat.Bmp)
        End If
        ScreenShotbmp.Dispose()
    End Sub

    ''' <summary>
    ''' The button is enabled only after ReadEEPROM, so the EEPROM form always has values that were
    ''' read.
    ''' </summary>
    Private Sub EEPROMBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EEPROMBTN.Click
        ' The EEPROM form opens only when the password dialog returns OK.
        If EEPROM_PW.ShowDialog() = Windows.Forms.DialogResult.OK Then EEPROMForm.ShowDialog()
    End Sub
#End Region

End Class
