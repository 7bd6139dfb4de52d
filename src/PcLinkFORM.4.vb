' Exposes the form's measurement and display state as properties. Most of them keep a backing
' field and, when set, also pass the value on to child controls (samples, statistics, logging,
' trend and energy charts) so those stay in step. Settings are kept per connected head:
' SaveSettings and ApplySettings both set SettingsKey to HeadSerial first, so HeadSerial must be
' assigned before either is called. SaveSettings copies control states into a lazily created
' settings object and persists them. ApplySettings reloads them for that key and writes them back
' into the controls and properties.
Option Strict Off



Partial Public Class PcLinkFORM
    Inherits System.Windows.Forms.Form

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

    Public Property HeadName() As String
        Get
            Return _headname
        End Get
        Set(ByVal value As String)
            _headname = value
        End Set
    End Property

    Public Property Decimals() As String
        Get
            Return _decimals
        End Get
        Set(ByVal value As String)
            _decimals = value
            ' Decimals is a numeric format string for Double.ToString; for example, "0.00" shows
            ' 1.2345 as 1.23. In measure modes 2 and 3 the last energy value is redrawn at once
            ' with the new format, and both labels get the same text.
            If MeasureMode = 2 Or MeasureMode = 3 Then
                Number.NumericValueLBL.Text = LastEnergyFITValue1.samplevalue.ToString(_decimals)
                Graphnumber.NumValueLBL.Text = LastEnergyFITValue1.samplevalue.ToString(_decimals)
            End If
            ' The trend graph receives the raw format string as its precision in every measure
            ' mode.
            TrendGraph.Precision = value
        End Set
    End Property

    Public Property MeasureUnit() As String
        Get
            Return _measureunit
        End Get
        Set(ByVal value As String)
            _measureunit = value
            ' The unit is stored before these two calls so that they see the new value. The three
            ' controls below then receive the prefix as it stands at this moment.
            DefineMeasurementUnit()
            SetGainsOnMeasureMode()
            StatisticsCTRL1.MeasureUnit = MeasureUnitPrefix & _measureunit
            EnergyFitChart.MeasureUnit = MeasureUnitPrefix & _measureunit
            TrendGraph.MeasureUnit = MeasureUnitPrefix & _measureunit
        End Set
    End Property

    Public Property MeasureUnitPrefix() As String
        Get
            Return _measureunitprefix
        End Get
        Set(ByVal value As String)
            ' This only stores the prefix. The controls pick it up the next time MeasureUnit is
            ' set, so when changing both, set the prefix first.
            _measureunitprefix = value
        End Set
    End Property

    Public Property SampleMultiplyFactor() As Double
        Get
            Return _samplemultiplyfactor
        End Get
        Set(ByVal value As Double)
            _samplemultiplyfactor = value
            StatisticsCTRL1.SampleMultiplyFactor = _samplemultiplyfactor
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
            ' Only the field is stored; nothing on screen changes here.
            _displaymode = value
        End Set
    End Property

    Public Property MeasureMode() As Integer
        Get
            Return _measuremode
        End Get
        Set(ByVal value As Integer)
            ' Decimals reads this value to decide whether to refresh the energy labels. The three
            ' child controls are kept on the same mode.
            _measuremode = value
            PcLinkSamples1.MeasureMode = value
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
            PcLinkSamples1.TERMI = _termi
        End Set
    End Property

    ' SETTINGS
    ' AVVIO LA SETTINGSKEY QUANDO MI COLLEGO AD UNA TESTA, IN QUESTO MODO OGNI IMPOSTAZIONE LO è
    ' PER UNA TESTA RISPETTO AD UN'ALTRA COLLEGATA AL PC

    Private ReadOnly Property Settings() As Configuration.ApplicationSettingsBase
        Get
            ' The object is created on first use and then reused, so SaveSettings and
            ' ApplySettings share one settings object whose SettingsKey they switch.
            If _settings Is Nothing Then
                _settings = New My.MySettings()
            End If

            Return _settings
        End Get
    End Property

    Private Sub SaveSettings()
        Settings.SettingsKey = Me.HeadSerial
        ' The cast gives typed access to the same object, so every assignment below lands in what
        ' Settings.Save writes.
        Me.formSettings = CType(Settings, My.MySettings)

        ' SALVO LE IMPOSTAZIONI

        If MainTabCTRL.SelectedIndex >= 0 Then
            ' An index of -1 means no tab is selected, and in that case the previously stored tab
            ' is kept.
            formSettings.MainTabSelected = MainTabCTRL.SelectedIndex
        End If

        formSettings.NumberSelected = NumberCHKBX.Checked
        formSettings.TrendSelected = TrendCHKBX.Checked
        formSettings.NeedleSelected = NeedleCHKBX.Checked
        formSettings.BarsSelected = BarsCHKBX.Checked
        formSettings.DisplayMode = Me.DisplayMode
        ' The three boxes are stored as raw text so that ApplySettings can restore them exactly as
        ' typed. The derived total is stored separately.
        formSettings.StatHours = StatHoursTXT.Text
        formSettings.StatMin = StatMinTXT.Text
        formSettings.StatSec = StatSecTXT.Text
        ' Total seconds from the three boxes. For example, 1 h, 2 min and 30 s give 3600 + 120 +
        ' 30 = 3750. A box that is empty or not numeric counts as 0.
        formSettings.StatDuration = CInt(StatPartToDouble(formSettings.StatHours) * 3600 + StatPartToDouble(formSettings.StatMin) * 60 + StatPartToDouble(formSettings.StatSec))
        formSettings.DirectoryFileStat = Me.SaveStatDir

        'SALVO LE MODALITà NELLE RISPETTIVE VARIABILI PER LA POTENZA E L'ENERGIA
        If StatModeCMB.SelectedIndex >= 0 Then
            ' When a mode is selected, measure modes 1 and 3 store it as the power mode and mode 2
            ' as the energy mode. Any other measure mode, or no selection, leaves both stored
            ' values unchanged.
            If Me.MeasureMode = 1 Or Me.MeasureMode = 3 Then
                formSettings.PowerFitStatMode = StatModeCMB.SelectedIndex
            End If
            If Me.MeasureMode = 2 Then
                formSettings.EnergyStatMode = StatModeCMB.SelectedIndex
            End If
        End If

        formSettings.AccAccSelected = AccAccCHBX.Checked
        formSettings.AccNatSelected = AccNaturalCHBX.Checked

        ' Chart fields are skipped when a chart does not exist, which leaves their earlier stored
        ' values in place.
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
            formSettings.XCMBOXIndex = TrendGraph.XXIntervalCMBOX.SelectedIndex

        End If

        If Not EnergyFitChart Is Nothing Then
            formSettings.EnergyGraphAutosizeCHBX = EnergyFitChart.AutosizeCHBX.Checked
            formSettings.EnergyGraphXmin = EnergyFitChart.XMin_TXT.Text
            formSettings.EnergyGraphXmax = EnergyFitChart.XMax_TXT.Text
        End If

        formSettings.MultiplyFactor = Me.MultiplyFactor

        ' Limits are stored as the entered text, with no numeric check.
        formSettings.ProcessLimMax = Me.LimitsMaxTXT.Text
        formSettings.ProcessLimMin = Me.LimitsMINTXT.Text

        ' Nothing reaches storage until this call; the assignments above only change the in-memory
        ' object.
        Settings.Save()
    End Sub

    ''' <summary>
    ''' Restores the values saved by SaveSettings for the head in HeadSerial, so HeadSerial
    ''' must be set before calling.
    ''' </summary>
    Private Sub ApplySettings()

        'VADO A RIPRISTINARE LE IMPOSTAZIONI PRECEDENTI SALVATE
        Settings.SettingsKey = Me.HeadSerial
        ' Reload drops the in-memory values and reads the ones stored for the new key, so values
        ' from another head do not carry over.
        Settings.Reload()
        Me.formSettings = CType(Settings, My.MySettings)
        ' Assigning SelectedIndex and Checked can raise the controls' change events, so their
        ' handlers run during the restore.
        Me.MainTabCTRL.SelectedIndex = formSettings.MainTabSelected

        Me.NumberCHKBX.Checked = formSettings.NumberSelected
        Me.TrendCHKBX.Checked = formSettings.TrendSelected
        Me.NeedleCHKBX.Checked = formSettings.NeedleSelected
        Me.BarsCHKBX.Checked = formSettings.BarsSelected

        Me.DisplayMode = formSettings.DisplayMode
        Me.AccNaturalCHBX.Checked = formSettings.AccNatSelected
        Me.AccAccCHBX.Checked = formSettings.AccAccSelected
        Me.StatHoursTXT.Text = formSettings.StatHours
        Me.StatMinTXT.Text = formSettings.StatMin
        Me.StatSecTXT.Text = formSettings.StatSec

        ' The combo box is restored from the power mode value in every measure mode, and the
        ' StatMode property receives the same value below.
        StatModeCMB.SelectedIndex = formSettings.PowerFitStatMode

        Me.StatDuration = formSettings.StatDuration
        Me.StatMode = formSettings.PowerFitStatMode ' SONO LA STESSA COSA
        ' Going through the property also passes the directory on to StatisticsCTRL1.
        Me.SaveStatDir = formSettings.DirectoryFileStat

        Me.MultiplyFactor = formSettings.MultiplyFactor
        ' The text box shows the restored factor in its default ToString form.
        MulFactorTXT.Text = MultiplyFactor.ToString

        Me.LimitsMaxTXT.Text = formSettings.ProcessLimMax
        Me.LimitsMINTXT.Text = formSettings.ProcessLimMin

    End Sub

End Class
