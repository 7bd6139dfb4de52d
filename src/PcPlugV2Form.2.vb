' Holds the configuration of one measuring head and copies it to the form's child controls, and
' saves and restores the head's layout and options. Setters such as MeasureUnit, MeasureMode,
' SampleMultiplyFactor, SaveStatDir and Decimals store their value and then push it into the
' statistics, logging, sample and graph controls, so those controls always match the form. Saved
' settings are keyed by HeadSerial, so each head keeps its own stored state. HeadSerial must be
' set before SaveSettings or ApplySettings is called. Both methods use the same lazily created
' settings object through the Settings property.
Partial Public Class PcPlugV2Form

    Inherits System.Windows.Forms.Form

    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents EEPROMBTN As System.Windows.Forms.Button
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents MulFactorLBL As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AccStatusLBL As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents LambdaTXT As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AverageLBL As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents StatSavingLBL As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents LogSavingLBL As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents CalDueExpiredLBL As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ReadingEEPROMProgBar As ORION.CustomProgressBar
    Friend WithEvents ReadingEEPROMLBL As System.Windows.Forms.Label
    Friend WithEvents TimerAcquisition As System.Windows.Forms.Timer
    Friend WithEvents SavingStatBlinkingTimer As System.Windows.Forms.Timer
    Friend WithEvents SavingLogBlinkingTimer As System.Windows.Forms.Timer
    Friend WithEvents FitAcquisitionTimer As System.Windows.Forms.Timer
    Friend WithEvents TimerStart As System.Windows.Forms.Timer
    Friend WithEvents OpenLoggedDataDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents PanelCOOL As System.Windows.Forms.Panel
    Friend WithEvents COOL_LBL As System.Windows.Forms.Label

    Public Event MeClosed As MeClosedEventHandler
    Public Event HighligthInStart As HighligthInStartEventHandler
    Public Event Device_Disconnected As Device_DisconnectedEventHandler

    ''' <summary>
    ''' Callers can pass the handle in but cannot read it back through this property; the value is
    ''' kept in COMHandle for the form's own use.
    ''' </summary>
    Public WriteOnly Property CommunicationHandle() As Integer
        Set(ByVal value As Integer)
            COMHandle = value
        End Set
    End Property

    Public WriteOnly Property DeviceSerial() As String
        Set(ByVal value As String)
            _deviceserial = value
        End Set
    End Property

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
    ''' The value is a .NET numeric format string passed to Double.ToString; for example "0.00"
    ''' shows 1.23456 as "1.23".
    ''' </summary>
    Public Property Decimals() As String
        Get
            Return _decimals
        End Get
        Set(ByVal value As String)
            _decimals = value
            ' In measure modes 2 and 3 the two numeric readouts are reformatted at once from
            ' LastEnergyFITValue1. In other modes only the trend graph's precision changes, and
            ' the readouts pick up the new format on their next update.
            If MeasureMode = 2 Or MeasureMode = 3 Then
                Number.NumericValueLBL.Text = LastEnergyFITValue1.samplevalue.ToString(_decimals)
                Graphnumber.NumValueLBL.Text = LastEnergyFITValue1.samplevalue.ToString(_decimals)
            End If
            TrendGraph.Precision = value
        End Set
    End Property

    Public Property MeasureUnit() As String
        Get
            Return _measureunit
        End Get
        Set(ByVal value As String)
            _measureunit = value
            ' MeasureUnitPrefix is read at this moment, so the prefix must be assigned before the
            ' unit; for example prefix "m" and unit "J" give "mJ" in every control listed here.
            StatisticsCTRL1.MeasureUnit = MeasureUnitPrefix + value
            EnergyFitChart.MeasureUnit = MeasureUnitPrefix + value
            TrendGraph.MeasureUnit = MeasureUnitPrefix + value
            NeedleGraph1.MeasureUnit = MeasureUnitPrefix + value
            Number.MeasureUnit = MeasureUnitPrefix + value
            Graphnumber.MeasureUnit = MeasureUnitPrefix + value
            ' MeasureUnit already returns the value stored above, so the logging control gets the
            ' same combined text as the other controls.
            DataLogging1.MeasurementUnit = MeasureUnitPrefix + MeasureUnit
        End Set
    End Property

    ''' <summary>
    ''' Setting the prefix only stores it; the child controls see it the next time MeasureUnit is
    ''' set.
    ''' </summary>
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
            ' The factor is forwarded to the statistics and logging controls so both scale samples
            ' the same way. It is separate from MultiplyFactor, which SaveSettings stores.
            _samplemultiplyfactor = value
            StatisticsCTRL1.SampleMultiplyFactor = _samplemultiplyfactor
            DataLogging1.SampleMultiplyFactor = _samplemultiplyfactor
        End Set
    End Property

    ''' <summary>
    ''' Store-only; ApplySettings sets both Gain and SelectedGain to 1 or 10.
    ''' </summary>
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
    ''' Modes 1, 2 and 3 are the values tested in this file: 2 selects the energy statistics slot, 1
    ''' or 3 the PowerFit slot, and 2 or 3 reformat the numeric readouts.
    ''' </summary>
    Public Property MeasureMode() As Integer
        Get
            Return _measuremode
        End Get
        Set(ByVal value As Integer)
            _measuremode = value
            ' The samples, statistics and logging controls receive the mode together, so all three
            ' read incoming data under the same mode.
            PcPlugV2Samples1.MeasureMode = value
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
    Private ReadOnly Property Settings() As System.Configuration.ApplicationSettingsBase

        ' Get the mySettings object associated with the
        ' current form. If the object doesn't exist,
        ' create it now...

        Get

            ' The object is created on first access and reused afterwards, so SaveSettings and
            ' ApplySettings work on one instance whose SettingsKey they each set.
            If _settings Is Nothing Then

                ' the object didn't exist, so create it
                _settings = New My.MySettings()
            End If

            ' and return the associated settings object
            Return _settings

        End Get

    End Property
    Private Sub SaveSettings()

        ' The key must be set before anything is written so the values are saved under this head's
        ' serial; heads with different serials keep separate saved settings.
        Settings.SettingsKey = HeadSerial

        ' The cast always succeeds because Settings only ever creates a My.MySettings, and it
        ' gives access to the typed setting properties.
        formSettings = CType(Settings, My.MySettings)

        ' set some properties in the object (current step)
        ' then save the settings...

        If MainTabCTRL.SelectedIndex >= 0 Then formSettings.MainTabSelected = MainTabCTRL.SelectedIndex
        formSettings.NumberSelected = NumberCHKBX.Checked
        formSettings.TrendSelected = TrendCHKBX.Checked
        formSettings.NeedleSelected = NeedleCHKBX.Checked
        formSettings.BarsSelected = BarsCHKBX.Checked
        formSettings.DisplayMode = DisplayMode
        ' The raw text of the time boxes is kept so ApplySettings can restore exactly what the
        ' user typed.
        formSettings.StatHours = StatHoursTXT.Text
        formSettings.StatMin = StatMinTXT.Text
        formSettings.StatSec = StatSecTXT.Text
        ' Duration is stored in seconds. For example, "1", "30", "15" gives 3600 + 1800 + 15 =
        ' 5415. Empty or non-numeric text counts as 0.
        formSettings.StatDuration = CInt(StatPartToDouble(formSettings.StatHours) * 3600 + StatPartToDouble(formSettings.StatMin) * 60 + StatPartToDouble(formSettings.StatSec))
        formSettings.DirectoryFileStat = SaveStatDir
        ' The statistics mode goes into one of two slots by measure mode: mode 2 writes
        ' EnergyStatMode, and mode 1 or 3 writes PowerFitStatMode. Any other mode, or no combo
        ' selection, saves neither, and the earlier stored values remain.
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
        ' The graph controls are checked for Nothing first; when one is missing, its previously
        ' saved values are left unchanged.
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
            formSettings.GraphFixedChecked = TrendGraph.FIXED_CHBX.Checked
            formSettings.GraphScrollingChecked = TrendGraph.SCROLLING_CHBX.Checked
            formSettings.GraphAutosizingChecked = TrendGraph.AUTOSIZING_CHBX.Checked
            formSettings.XCMBOXIndex = TrendGraph.XXIntervalCMBOX.SelectedIndex
        End If
        If Not EnergyFitChart Is Nothing Then
            formSettings.EnergyGraphAutosizeCHBX = EnergyFitChart.AutosizeCHBX.Checked
            formSettings.EnergyGraphXmin = EnergyFitChart.XMin_TXT.Text
            formSettings.EnergyGraphXmax = EnergyFitChart.XMax_TXT.Text
        End If
        formSettings.SelectedGain = SelectedGain
        ' The index of the range and stat combos and other values are taken from the form's
        ' properties, not the controls, so they reflect what the form is actually using.
        formSettings.MultiplyFactor = MultiplyFactor
        formSettings.CalDueCHBX = CalDueCHBX.Checked
        formSettings.ProcessLimMax = LimitsMaxTXT.Text
        formSettings.ProcessLimMin = LimitsMINTXT.Text
        ' Writes every value set above under the key assigned at the start of this method.
        Settings.Save()

    End Sub
    Private Sub ApplySettings()

        ' The key is set before Reload so the values read back belong to this head's serial.
        Settings.SettingsKey = HeadSerial

        ' Reload replaces any unsaved in-memory values with the stored ones, so changes not passed
        ' through SaveSettings are lost here.
        Settings.Reload()

        ' get the form's mySettings object
        formSettings = CType(Settings, My.MySettings)

        ' apply the saved settings to the form's controls
        MainTabCTRL.SelectedIndex = formSettings.MainTabSelected
        NumberCHKBX.Checked = formSettings.NumberSelected
        TrendCHKBX.Checked = formSettings.TrendSelected
        NeedleCHKBX.Checked = formSettings.NeedleSelected
        BarsCHKBX.Checked = formSettings.BarsSelected
        ' Going through the DisplayMode property only stores the mode; the display checkboxes
        ' above are restored separately.
        DisplayMode = formSettings.DisplayMode
        AccNaturalCHBX.Checked = formSettings.AccNatSelected
        AccAccCHBX.Checked = formSettings.AccAccSelected
        ' PowerAccelerationStatus is the opposite of the natural checkbox: natural checked gives
        ' False, otherwise True.
        If AccNaturalCHBX.Checked = True Then
            PowerAccelerationStatus = False
        Else
            PowerAccelerationStatus = True
        End If
        StatHoursTXT.Text = formSettings.StatHours
        StatMinTXT.Text = formSettings.StatMin
        StatSecTXT.Text = formSettings.StatSec
        StatModeCMB.SelectedIndex = formSettings.PowerFitStatMode
        ' StatDuration gets the total in seconds that SaveSettings computed from the three time
        ' boxes.
        StatDuration = formSettings.StatDuration
        StatMode = formSettings.PowerFitStatMode
        SaveStatDir = formSettings.DirectoryFileStat
        MultiplyFactor = formSettings.MultiplyFactor
        ' The text box shows MultiplyFactor through its default ToString, so it reflects the
        ' restored factor.
        MulFactorTXT.Text = MultiplyFactor.ToString
        CalDueCHBX.Checked = formSettings.CalDueCHBX
        LimitsMaxTXT.Text = formSettings.ProcessLimMax
        LimitsMINTXT.Text = formSettings.ProcessLimMin
        ' Pending window messages are processed here, after the controls are filled in and before
        ' the gain is applied.
        Application.DoEvents()

        ' Only two gains are supported. A stored value of 1 selects gain 1 and checks Range1; any
        ' other stored value, for example 5, selects gain 10 and checks Range10.
        If formSettings.SelectedGain = 1 Then
            Gain = 1
            SelectedGain = 1
            Range1.CheckState = CheckState.Checked
        Else
            Gain = 10
            SelectedGain = 10
            Range10.CheckState = CheckState.Checked
        End If
        ' The samples and statistics controls get the gain after the branch, so both use the same
        ' value that was just chosen.
        PcPlugV2Samples1.SelectedGain = SelectedGain
        StatisticsCTRL1.Gain = SelectedGain

    End Sub

End Class
