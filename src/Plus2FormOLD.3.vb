' Holds the configuration of a measuring form and keeps its child controls in step with it, and
' stores and restores the form's user interface state for each measuring head. Many property
' setters do more than store a value: they push it into the trend graph, statistics, data logging,
' samples or energy chart controls, or reformat the numeric labels. SaveSettings copies the
' control state into one shared application-settings object and saves it. ApplySettings reloads
' that object and writes the values back into the controls. Both use HeadSerial as the settings
' key, so HeadSerial must be set before either is called, or the values land under another key.
Partial Public Class Plus2FORMOLD
    Inherits System.Windows.Forms.Form


#Region " DECLARATION "

    ' EVENTS HANDLERS

    Public WriteOnly Property CommunicationHandle() As Integer
        Set(ByVal value As Integer)
            ' The three write-only properties only store the value in their fields and update no
            ' control.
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

    Dim logn As String

    Public Property HeadSerial() As String
        Get
            Return _headserial
        End Get
        Set(ByVal value As String)
            _headserial = value
        End Set
    End Property

    Public Property Decimals() As String
        Get
            Return _decimals
        End Get
        Set(ByVal value As String)
            _decimals = value
            ' The trend graph gets the same format string, so the graph and the labels show the
            ' same number of digits.
            TrendGraph.Precision = _decimals
            ' Only in modes 2 and 3 are the labels rewritten at once from the last sample, using
            ' the new format. In other modes they keep their old text until some other code
            ' updates them.
            If MeasureMode = 2 Or MeasureMode = 3 Then
                ' The value is a .NET numeric format string: with "0.00", a sample of 1.5 is shown
                ' as "1.50".
                [Number].NumericValueLBL.Text = LastEnergyFITValue1.samplevalue.ToString(_decimals)
                Graphnumber.NumValueLBL.Text = LastEnergyFITValue1.samplevalue.ToString(_decimals)
            End If
        End Set
    End Property
    Public Property MeasureUnit() As String
        Get
            Return _measureunit
        End Get
        Set(ByVal value As String)
            _measureunit = value
            ' The unit is stored before these two calls run. The three controls below get the unit
            ' only after both calls have finished.
            DefineMeasurementUnit()
            SetGainsOnMeasureMode()
            ' The prefix is read at this moment: prefix "k" and unit "W" give "kW". For this
            ' reason MeasureUnitPrefix has to be set before MeasureUnit.
            StatisticsCTRL1.MeasureUnit = MeasureUnitPrefix & _measureunit
            EnergyFitChart.MeasureUnit = MeasureUnitPrefix & _measureunit
            TrendGraph.MeasureUnit = MeasureUnitPrefix & _measureunit
        End Set
    End Property

    'Measure Unit prefix (ex: k)
    Public Property MeasureUnitPrefix() As String
        Get
            Return _measureunitprefix
        End Get
        Set(ByVal value As String)
            ' Setting only the prefix changes no control. It takes effect the next time
            ' MeasureUnit is set.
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
            ' The factor goes to the statistics and logging controls only. The trend graph and the
            ' energy chart don't receive it here.
            DataLogging1.SampleMultiplyFactor = _samplemultiplyfactor
        End Set
    End Property

    'Gain 0=1.5A 2=15A on measure mode Current 
    Public Property Gain() As Integer
        Get
            Return _gain
        End Get
        Set(ByVal value As Integer)
            ' Gain and SelectedGain only store their values here, with no side effects.
            _gain = value
        End Set
    End Property

    'selected Gain Low=0 High=1 on measure mode Power energy etc..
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
            ' StatMode and StatDuration are stored here and are not sent on to StatisticsCTRL1.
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
            ' Unlike the other statistics properties, the save directory is sent straight to the
            ' statistics control.
            StatisticsCTRL1.SaveFileStatDirectory = value
        End Set
    End Property
    '0=numeric 1=trend
    Public Property DisplayMode() As Integer
        Get
            Return _displaymode
        End Get
        Set(ByVal value As Integer)
            _displaymode = value
        End Set
    End Property

    '0=Current 1=Power 2=Energy 3=Voltage
    Public Property MeasureMode() As Integer
        Get
            Return _measuremode
        End Get
        Set(ByVal value As Integer)
            _measuremode = value
            ' The mode is copied into the samples, statistics and logging controls. SaveSettings
            ' also uses it to decide which stat-mode setting it writes.
            Plus2Samples1OLD.MeasureMode = value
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


    Dim retval As Integer
    Dim i As Integer
    Private ReadOnly Property Settings() As System.Configuration.ApplicationSettingsBase
        Get
            ' The settings object is created the first time it is used and reused after that. This
            ' keeps the SettingsKey set here in place for later Save and Reload calls.
            If _settings Is Nothing Then
                _settings = New My.MySettings()
            End If
            Return _settings
        End Get
    End Property

#End Region


#Region "USER SETTINGS"

    Private Sub SaveSettings()

        ' Keying by head serial gives each measuring head its own saved copy of every value below.
        Settings.SettingsKey = HeadSerial

        ' formSettings refers to the same object as Settings, so each value written through it is
        ' persisted by the Save call at the end.
        formSettings = Settings

        ' Niente da registrare se abbiamo rimosso tutte le pagine al file
        If (Not MainTabCTRL.SelectedIndex < 0) Then
            ' A SelectedIndex of -1 means no tab is selected. In that case the tab value saved
            ' earlier is kept.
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
        ' Total statistics time in seconds, e.g. 1 h, 2 min, 3 s gives 3600 + 120 + 3 = 3723;
        ' text in these boxes that is empty or not numeric counts as 0.
        formSettings.StatDuration = StatPartToDouble(formSettings.StatHours) * 3600 + StatPartToDouble(formSettings.StatMin) * 60 + StatPartToDouble(formSettings.StatSec)
        formSettings.DirectoryFileStat = SaveStatDir

        ' Modes 1 and 3 save the combo index as PowerFitStatMode, and mode 2 saves it as
        ' EnergyStatMode. Mode 0, or a combo with nothing selected, leaves both values unchanged.
        If Not StatModeCMB.SelectedIndex < 0 Then

            If MeasureMode = 1 Or MeasureMode = 3 Then
                formSettings.PowerFitStatMode = StatModeCMB.SelectedIndex
            End If

            If MeasureMode = 2 Then
                formSettings.EnergyStatMode = StatModeCMB.SelectedIndex
            End If

        End If

        formSettings.AccAccSelected = AccAccCHBX.Checked
        formSettings.AccNatSelected = AccNaturalCHBX.Checked

#Region " GRAPH MODIFICATION"

        ' If a chart control does not exist, its stored values keep whatever they held before.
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

#End Region

        formSettings.MultiplyFactor = MultiplyFactor
        formSettings.ProcessLimMax = LimitsMaxTXT.Text
        formSettings.ProcessLimMin = LimitsMINTXT.Text

        ' The values are written under the key set at the start of this method.
        Settings.Save()

    End Sub

    Private Sub ApplySettings()

        ' The key must be set before Reload, because Reload replaces the in-memory values with the
        ' ones stored under the current key.
        Settings.SettingsKey = HeadSerial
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

        ' The acceleration flag is the opposite of the natural checkbox: checked gives False, and
        ' unchecked gives True.
        If AccNaturalCHBX.Checked = True Then
            PowerAccelerationStatus = False
        Else : PowerAccelerationStatus = True
        End If

        StatHoursTXT.Text = formSettings.StatHours
        StatMinTXT.Text = formSettings.StatMin
        StatSecTXT.Text = formSettings.StatSec
        ' Only PowerFitStatMode is read here, whatever the measure mode is, and it sets both the
        ' combo and StatMode.
        StatModeCMB.SelectedIndex = formSettings.PowerFitStatMode
        ' The stored total in seconds is used as it is (for example 3723), not worked out again
        ' from the three text boxes restored above.
        StatDuration = formSettings.StatDuration
        StatMode = formSettings.PowerFitStatMode
        SaveStatDir = formSettings.DirectoryFileStat
        MultiplyFactor = formSettings.MultiplyFactor
        ' The text box shows the factor through ToString with the current culture's number format.
        MulFactorTXT.Text = MultiplyFactor.ToString
        LimitsMaxTXT.Text = formSettings.ProcessLimMax
        LimitsMINTXT.Text = formSettings.ProcessLimMin


        ' Lets queued window messages, such as repaints of the controls just changed, be processed
        ' before the method returns.
        Application.DoEvents()

    End Sub

#End Region

End Class
