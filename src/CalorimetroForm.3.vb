' Holds the state of the calorimeter window and talks to the sensor head. Properties take values
' from other forms and pass many of them on to child controls: samples, statistics, data logging
' and charts. Form layout and measurement choices are saved and restored through application
' settings keyed by the head serial number, so each sensor head keeps its own values.
' OpenCommunicationCalorimetro opens the device by its serial and sets the line parameters. It
' then asks for status, head name and head serial in turn; any failure shows an error, sets
' GlobalErrorFlag and closes the form.
Imports System.Threading
Imports SwitchButton.LBSoft.IndustrialCtrls
Imports System.IO.Ports
Imports System.Math
Imports ActiveButtons
Imports Manometers
Imports System.IO
Imports System.ComponentModel
Imports System.Windows.Forms.DataVisualization.Charting

Partial Class CalorimetroForm
    Inherits System.Windows.Forms.Form

#Region "VARIABILI" 'TUTTE LE VARIABILI (GLOBALI) UTILIZZATE IN QUESTO FORM

    'VARIABILI DI IMPOSTAZIONI

    'VARIABILI GLOBALI


    '------------------------------------------------------------


    'VARIABILI PUBLIC PER GLI ALTRI FORMS-------------------------

    Public WriteOnly Property CommunicationHandle As Integer
        Set(ByVal value As Integer)
            ' The stored handle is passed to every device call in OpenCommunicationCalorimetro.
            COMHandle = value
        End Set
    End Property

    Public WriteOnly Property DeviceSerial As String
        Set(ByVal value As String)
            _deviceserial = value
        End Set
    End Property

    Public WriteOnly Property DeviceNumber As Integer
        Set(ByVal value As Integer)
            _devicenumber = value
        End Set
    End Property

    ''' <summary>
    ''' Filled from the sensor reply in OpenCommunicationCalorimetro, and used as the SettingsKey by
    ''' SaveSettings and ApplySettings.
    ''' </summary>
    Public Property HeadSerial As String
        Get
            Return _headserial
        End Get
        Set(ByVal value As String)
            _headserial = value
        End Set
    End Property

    Public Property HeadName As String
        Get
            Return _headname
        End Get
        Set(ByVal value As String)
            _headname = value
        End Set
    End Property

    Public Property Decimals As String
        Get
            Return _decimals
        End Get
        Set(ByVal value As String)
            _decimals = value
            ' The value is a .NET format string, applied to the last fitted energy value in both
            ' labels. For example, 1.23456 formatted with "0.00" shows "1.23". Other modes leave
            ' the labels alone.
            If MeasureMode = 2 Or MeasureMode = 3 Then 'PER LE AVERAGE A SECTOR INVECE CI PENSERANNO LE CLASSI STATISTICHE
                Number.NumericValueLBL.Text = LastEnergyFITValue1.samplevalue.ToString(_decimals)
                Graphnumber.NumValueLBL.Text = LastEnergyFITValue1.samplevalue.ToString(_decimals)
            End If
            ' The trend graph gets the format string in every measure mode, not only modes 2 and
            ' 3.
            TrendGraph.Precision = value
        End Set
    End Property

    Public Property MeasureUnit As String
        Get
            Return _measureunit
        End Get
        Set(ByVal value As String)
            _measureunit = value
            ' DefineMeasurementUnit runs before MeasureUnitPrefix is read, so the three controls
            ' get whatever prefix is in place after that call, joined to the unit.
            DefineMeasurementUnit()
            StatisticsCTRL1.MeasureUnit = MeasureUnitPrefix & _measureunit
            EnergyFitChart.MeasureUnit = MeasureUnitPrefix & _measureunit
            TrendGraph.MeasureUnit = MeasureUnitPrefix & _measureunit
        End Set
    End Property

    Public Property MeasureUnitPrefix As String
        Get
            Return _measureunitprefix
        End Get
        Set(ByVal value As String)
            _measureunitprefix = value
        End Set
    End Property

    Public Property SampleMultiplyFactor As Double
        Get
            Return _samplemultiplyfactor
        End Get
        Set(ByVal value As Double)
            _samplemultiplyfactor = value
            ' Passed on so the statistics control scales samples by the same factor.
            StatisticsCTRL1.SampleMultiplyFactor = _samplemultiplyfactor
        End Set
    End Property

    Public Property Gain As Integer
        Get
            Return _gain
        End Get
        Set(ByVal value As Integer)
            _gain = value
        End Set
    End Property

    Public Property SelectedGain As Integer
        Get
            Return _selectedgain
        End Get
        Set(ByVal value As Integer)
            _selectedgain = value
        End Set
    End Property

    Public Property StatMode As Integer
        Get
            Return _statmode
        End Get
        Set(ByVal value As Integer)
            _statmode = value
        End Set
    End Property

    Public Property StatDuration As Integer
        Get
            Return _statduration
        End Get
        Set(ByVal value As Integer)
            _statduration = value
        End Set
    End Property

    Public Property SaveStatDir As String
        Get
            Return _savestatdir
        End Get
        Set(ByVal value As String)
            _savestatdir = value
            StatisticsCTRL1.SaveFileStatDirectory = value 'trasferisco a statisticscontrol
        End Set
    End Property

    Public Property DisplayMode As Integer
        Get
            Return _displaymode
        End Get
        Set(ByVal value As Integer)
            _displaymode = value
        End Set
    End Property

    Public Property MeasureMode As Integer
        Get
            Return _measuremode
        End Get
        Set(ByVal value As Integer)
            _measuremode = value
            ' The same mode goes to sampling, statistics and logging, so the three components stay
            ' in step with this form.
            CalorimetroSamples1.MeasureMode = value
            StatisticsCTRL1.MeasureMode = value
            DataLogging1.MeasureMode = value
        End Set
    End Property


    Public Property Termi As Boolean
        Get
            Return _termi
        End Get
        Set(ByVal value As Boolean)
            _termi = value
            CalorimetroSamples1.TERMI = _termi 'imposto nella classe la termisturetta
        End Set
    End Property

    '--------------------------


#End Region

    '------------------------------------------------------------------
#Region "PLUS2FORM SETTINGS"

    Private ReadOnly Property Settings As System.Configuration.ApplicationSettingsBase
        Get
            ' One settings instance is created on first use and reused. formSettings is the
            ' same object seen as My.MySettings.
            If _settings Is Nothing Then _settings = New My.MySettings
            Return _settings
        End Get

    End Property

    Private Sub SaveSettings()

        ' Setting the key to the head serial gives each sensor head its own stored block, so two
        ' heads do not share layout or limits.
        Settings.SettingsKey = HeadSerial 'SEMPRE IN USO COL SUO SERIALE
        formSettings = CType(Settings, My.MySettings)

        'Salvataggio Impostazione del form per il prossimo avvio
        If MainTabCTRL.SelectedIndex >= 0 Then
            ' SelectedIndex is -1 when no tab is selected; that value is not stored.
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
        ' Duration in seconds. For example, 1 h, 2 min and 3 s give 3600 + 120 + 3 = 3723. Text
        ' that is empty or not numeric counts as 0.
        formSettings.StatDuration = CInt(StatPartToDouble(formSettings.StatHours) * 3600 + StatPartToDouble(formSettings.StatMin) * 60 + StatPartToDouble(formSettings.StatSec))
        formSettings.DirectoryFileStat = SaveStatDir

        ' Only one stat-mode setting is written, chosen by MeasureMode: 1 or 3 writes the power
        ' setting, 2 writes the energy setting. Any other mode, or no combo selection, writes
        ' neither.
        If StatModeCMB.SelectedIndex >= 0 Then
            If MeasureMode = 1 Or MeasureMode = 3 Then 'POWER
                formSettings.PowerFitStatMode = StatModeCMB.SelectedIndex
            End If
            If MeasureMode = 2 Then 'ENERGY
                formSettings.EnergyStatMode = StatModeCMB.SelectedIndex
            End If
        End If

        formSettings.AccAccSelected = AccAccCHBX.Checked
        formSettings.AccNatSelected = AccNaturalCHBX.Checked

        If Not (TrendGraph Is Nothing) Then 'se i controlli sono stati inizializzati
            ' Graph limits are stored as the raw text of the boxes, with no parsing, so they come
            ' back exactly as typed.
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

        If Not (EnergyFitChart Is Nothing) Then 'se i controlli sono stati inizializzati
            formSettings.EnergyGraphAutosizeCHBX = EnergyFitChart.AutosizeCHBX.Checked
            formSettings.EnergyGraphXmin = EnergyFitChart.XMin_TXT.Text
            formSettings.EnergyGraphXmax = EnergyFitChart.XMax_TXT.Text
        End If

        formSettings.MultiplyFactor = MultiplyFactor
        formSettings.ProcessLimMax = LimitsMaxTXT.Text
        formSettings.ProcessLimMin = LimitsMINTXT.Text

        ' Save runs only after every field is assigned, and it writes under the key set at the top
        ' of the method.
        Settings.Save()


    End Sub

    Private Sub ApplySettings()

        Settings.SettingsKey = HeadSerial 'SEMPRE IN USO COL SUO SERIALE
        ' Reload after changing SettingsKey makes the values read below come from the stored block
        ' for this head rather than from values already held in memory.
        Settings.Reload()
        formSettings = CType(Settings, My.MySettings)

        MainTabCTRL.SelectedIndex = formSettings.MainTabSelected 'seleziono l'ultimo tab selezionato
        NumberCHKBX.Checked = formSettings.NumberSelected
        TrendCHKBX.Checked = formSettings.TrendSelected
        NeedleCHKBX.Checked = formSettings.NeedleSelected
        BarsCHKBX.Checked = formSettings.BarsSelected
        ' Assigned through the property, so the stored field is updated the same way as when
        ' another form sets it.
        DisplayMode = formSettings.DisplayMode
        AccNaturalCHBX.Checked = formSettings.AccNatSelected
        AccAccCHBX.Checked = formSettings.AccAccSelected
        StatHoursTXT.Text = formSettings.StatHours
        StatMinTXT.Text = formSettings.StatMin
        StatSecTXT.Text = formSettings.StatSec
        ' Both the combo box and StatMode are taken from the power stat-mode setting.
        StatModeCMB.SelectedIndex = formSettings.PowerFitStatMode
        StatDuration = formSettings.StatDuration
        StatMode = formSettings.PowerFitStatMode
        SaveStatDir = formSettings.DirectoryFileStat

        MultiplyFactor = formSettings.MultiplyFactor
        ' The restored factor is shown in its text box so the display matches the value in use.
        MulFactorTXT.Text = MultiplyFactor.ToString
        LimitsMaxTXT.Text = formSettings.ProcessLimMax
        LimitsMINTXT.Text = formSettings.ProcessLimMin


    End Sub

#End Region

    '------------------------------------------------------------
#Region "ROUTINES DEL FORM"


    Private Sub OpenCommunicationCalorimetro(ByVal LP_dev_serialnumber As String)

        'APERTURA COMUNICAZIONE 
        FT_Status = FT_OpenBySerialNumber(LP_dev_serialnumber, FT_OPEN_BY_SERIAL_NUMBER, COMHandle)
        ' If the open fails, no setup call is attempted on the handle.
        If FT_Status <> FT_OK Then 'CONNESSIONE NON RIUSCITA
            MessageBox.Show("Critical Error in communication with sensor. ORION will be closed", "COM ERROR!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            GlobalErrorFlag = True
            Me.Close()
            ' Close does not end this method, so Exit Sub is what stops the device calls that
            ' follow.
            Exit Sub
        End If

        ' Sets the line to 9600 baud, 8 data bits, 1 stop bit, no parity and no flow control. Read
        ' and write timeouts are 500 ms and 100 ms. Both buffers are then purged so no stale bytes
        ' come before the first reply.
        FT_Status = FT_SetBaudRate(COMHandle, FT_BAUD_9600)
        FT_Status = FT_SetDataCharacteristics(COMHandle, FT_DATA_BITS_8, FT_STOP_BITS_1, FT_PARITY_NONE)
        FT_Status = FT_SetFlowControl(COMHandle, FT_FLOW_NONE, 0, 0)
        FT_Status = FT_SetTimeouts(COMHandle, 500, 100)
        FT_Status = FT_Purge(COMHandle, FT_PURGE_RX Or FT_PURGE_TX)

        ' FT_Status here holds the result of the purge, the last setup call.
        If FT_Status <> FT_OK Then 'CONNESSIONE NON RIUSCITA
            MessageBox.Show("Critical Error in communication with sensor. ORION will be closed", "COM ERROR!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            GlobalErrorFlag = True
            Me.Close()
            Exit Sub
        End If


        'interpreto lo stato del calorimetro
        Dim dwBytesWritten As Integer = 0
        Dim dwBytesToWrite As Integer = 0
        Dim strInput As String = Space(9) 'se inserito un input pari a 9 mi permette di sporcare la uscita da differenze di trasmissione (utile per leggere agilmente i buffer)
        Dim Rxcount As Integer = 0

        'LEGGO IL BUFFER --SERVE PER SPORCARE IL BUFFER E AVERE RISPOSTA
        FT_Read_String(COMHandle, strInput, dwBytesToWrite, Rxcount)

        'RICHIESTA STATUS
        FT_Status = FT_Write_String(COMHandle, "*STATUS:", 8, dwBytesWritten)
        ' The pause gives the sensor time to answer before the number of queued bytes is read.
        Thread.Sleep(50)

        'VERIFICA SU BUFFER COM
        FT_Status = FT_GetQueueStatus(COMHandle, dwBytesToWrite)
        ' The buffer is sized to the bytes waiting, so the read takes the whole reply in one call.
        strInput = Space(dwBytesToWrite)
        ' The check that follows requires at least three characters, because the status is parsed
        ' from the first three, so Substring cannot throw.
        FT_Status = FT_Read_String(COMHandle, strInput, dwBytesToWrite, Rxcount)

        ' CONTROLLO DELLE RISPOSTE
        If String.IsNullOrWhiteSpace(strInput) OrElse strInput.Length < 3 Then
            MessageBox.Show("Critical Error in communication with sensor. ORION will be closed", "COM ERROR!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            GlobalErrorFlag = True
            Me.Close()
            Exit Sub
        End If
        '---------------------

        'DECODIFICO LO STATO DAL BUFFER----------------------
        Dim status As UShort = CUShort(Convert.ToInt16(strInput.Substring(0, 3)))

        ' The status text is parsed as a decimal number and written as binary, padded to 8 digits.
        ' For status 4 the string is "00000100", so index 5 is "1". Index 5 is the bit of value 4
        ' when the status fits in 8 bits.
        Dim binarystatus As String = Convert.ToString(CInt(status), 2).PadLeft(8, "0"c)

        If binarystatus(5) = "1" Then 'sensore inserito

            'RICHIESTA HEADNAME
            FT_Status = FT_Write_String(COMHandle, "*HEADN:", 7, dwBytesWritten)
            ' Same write, wait, count, read pattern as the status request.
            Thread.Sleep(50)

            'VERIFICA SU BUFFER COM
            FT_Status = FT_GetQueueStatus(COMHandle, dwBytesToWrite)
            strInput = Space(dwBytesToWrite)
            ' At least 8 characters are required because the head name is the first 8 of the
            ' reply.
            FT_Status = FT_Read_String(COMHandle, strInput, dwBytesToWrite, Rxcount)

            ' CONTROLLO DELLE RISPOSTE
            If String.IsNullOrWhiteSpace(strInput) OrElse strInput.Length < 8 Then
                MessageBox.Show("Critical Error in communication with sensor. ORION will be closed", "COM ERROR!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                GlobalErrorFlag = True
                Me.Close()
                Exit Sub
            End If
            '---------------------
            Thread.Sleep(50)

            'DECODIFICO HEADNAME
            HeadName = strInput.Substring(0, 8)

            'INVIO RICHIESTA HEADSERIAL
            FT_Status = FT_Write_String(COMHandle, "*SERNU:", 7, dwBytesWritten)
            ' The wait again lets the reply arrive before the queue is measured.
            Thread.Sleep(50)

            'VERIFICA SU BUFFER COM
            FT_Status = FT_GetQueueStatus(COMHandle, dwBytesToWrite)
            strInput = Space(dwBytesToWrite)
            ' At least 6 characters are required because the head serial is the first 6 of the
            ' reply.
            FT_Status = FT_Read_String(COMHandle, strInput, dwBytesToWrite, Rxcount)

            ' CONTROLLO DELLE RISPOSTE
            If String.IsNullOrWhiteSpace(strInput) OrElse strInput.Length < 6 Then
                MessageBox.Show("Critical Error in communication with sensor. ORION will be closed", "COM ERROR!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                GlobalErrorFlag = True
                Me.Close()
                Exit Sub
            End If
            '---------------------
            Thread.Sleep(50)

            'DECODIFICO HEADSERIAL
            HeadSerial = strInput.Substring(0, 6)

            ' Uses the name and serial just decoded, so the title shows the head now connected.
            Me.Text = "ORION      " & "Sensor Name: " & _headname & "  Sensor Serial Number: " & _headserial

        Else
            ' A cleared sensor-present bit is handled as fatal, in the same way as a communication
            ' failure.
            MessageBox.Show("Critical Error in communication with sensor. ORION will be closed", "COM ERROR!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            GlobalErrorFlag = True
            Me.Close()
        End If


    End Sub


    Private Sub CalorimetroForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        ' Raised on every activation, carrying the serial passed in through DeviceSerial.
        RaiseEvent HighligthInStart(_deviceserial) 'comando la colorazione del rettangolo associato
    End Sub

#End Region

End Class
