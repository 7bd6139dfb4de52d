Imports System.Globalization
Imports System.Threading

Partial Public Class PcLinkFORM
    Inherits System.Windows.Forms.Form

#Region " Inizialization "

    Private Sub PcLinkFORM_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        OpenCommunicationPcLink(_deviceserial)
        ' On any failure OpenCommunicationPcLink sets GlobalErrorFlag and starts the close;
        ' returning here means no reader is built on a handle that did not open.
        If GlobalErrorFlag Then Exit Sub

        ' The EEPROM reader and the sample reader both get the one D2XX handle opened above.
        PcLinkEEPROM1 = New PcLinkEEPROM(COMHandle)
        PcLinkSamples1 = New PcPlugSAMPLES(COMHandle)
        Me.EEPROMForm = New EEPROMForm
        ' The EEPROM form shows the same PcLinkEEPROM instance that ReadEEPROM fills.
        EEPROMForm.EEPROM = PcLinkEEPROM1
        StatisticsCTRL1 = New StatisticsCTRL
        Number = New DisplayNumber
        DataLogging1 = New DataLogging
        TrendGraph = New Graph
        Graphnumber = New NumberForGraph
        Thermo2 = New Thermometer2
        EnergyFitChart = New EnergyFitGraph
        EditLambdaForm = New LambdaEditSTRUCT
        NeedleGraph1 = New NeedleGraph

        ' The graph takes the timer interval as its acquisition rate, which is the rate at which
        ' UpdateDisplay feeds it samples.
        TrendGraph.AcquisitionRate = TimerAcquisition.Interval
        TrendGraph.IsPLUS2 = False
        ' The reader, UpdateDisplay and FitAcquisitionTimer_Tick all work on this one
        ' StatisticsCTRL instance.
        PcLinkSamples1.StatCTRL = StatisticsCTRL1

        ' The reader raises it on its timer thread.
        AddHandler PcLinkSamples1.DeviceDisconnected, Sub() BeginInvoke(New Action(AddressOf DeviceDisconnected))
        ' These handlers can only be attached here, after the objects above exist.
        AddHandler EditLambdaForm.LambdaTextchanged, AddressOf LambdaTextChanged
        AddHandler DataLogging1.TimedLogStopped, AddressOf TimedLogStopped
        AddHandler DataLogging1.SetGraphForTimedLog, AddressOf SetGraphForTimedLog

    End Sub

    ''' <summary>
    ''' The whole start-up (settings, EEPROM, readers) runs once the window is on screen, so the
    ''' EEPROM progress bar is visible while it moves.
    ''' </summary>
    Private Sub PcLinkFORM_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        ' A window closing on a communication error does not read the meter.
        If GlobalErrorFlag Then Exit Sub

        ' Each further meter window is shifted 40 px right and down; device 3 opens 80 px from
        ' where device 1 would.
        Me.Location = New Point(Me.Location.X + 40 * (_devicenumber - 1), Me.Location.Y + 40 * (_devicenumber - 1))
        Me.ShowInTaskbar = True

        ' This lets the window paint before Run keeps the UI thread busy reading the EEPROM.
        Application.DoEvents()
        Run()

    End Sub

    ''' <summary>
    ''' On a normal close, logging stops first, then the reader, then the settings are saved, and
    ''' only after that is the handle closed.
    ''' </summary>
    Private Sub PcLinkFORM_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        ' This is skipped after a disconnect and after a failed opening; the failed opening only
        ' closes its handle below.
        If (GlobalErrorFlag = False And DeviceDisconnectedFlag = False) Then

            DataLogging1.StopSave(False)

            StopReadingData()

            SaveSettings()

            D2XX_Unit_NET.FT_Close(COMHandle)

        End If
        ' A failed opening sets GlobalErrorFlag; the handle it may have opened is closed here.
        If GlobalErrorFlag AndAlso COMHandle <> 0 Then D2XX_Unit_NET.FT_Close(COMHandle)

    End Sub

    ''' <summary>
    ''' MeClosed is raised only when no disconnect happened; a disconnected head has already
    ''' reported itself through Device_Disconnected.
    ''' </summary>
    Private Sub PcLinkFORM_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        If DeviceDisconnectedFlag = False Then
            RaiseEvent MeClosed(_deviceserial)
        End If

    End Sub

    ''' <summary>
    ''' This runs on the UI thread through BeginInvoke from the reader's event. The flag is set
    ''' first, so FormClosing skips the normal shutdown and FormClosed skips MeClosed.
    ''' </summary>
    Public Sub DeviceDisconnected()

        DeviceDisconnectedFlag = True
        RaiseEvent Device_Disconnected(_deviceserial)
        Thread.Sleep(500)
        ' DoEvents before Close: after it, Mono's DoEvents takes the quit message that ends the
        ' window's message loop, and the window's thread would run on with no window.
        Application.DoEvents()
        Me.Close()

    End Sub

    ''' <summary>
    ''' Each activation tells the owner which serial's window is now in front.
    ''' </summary>
    Private Sub PcLinkFORM_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        RaiseEvent HighligthInStart(_deviceserial)
    End Sub

    ''' <summary>
    ''' Opens the adapter by serial and sets 9600 baud, 8 data bits, 1 stop bit, no parity and no
    ''' flow control, then asks the meter for its status, head name and head serial. Any failure
    ''' shows the error, sets GlobalErrorFlag and closes the window.
    ''' </summary>
    Private Sub OpenCommunicationPcLink(ByVal LP_dev_serialnumber As String)

        FT_Status = FT_OpenBySerialNumber(LP_dev_serialnumber, FT_OPEN_BY_SERIAL_NUMBER, COMHandle)
        ' A failure here can still leave COMHandle non-zero; FormClosing closes it in that case.
        If FT_Status <> FT_OK Then
            MessageBox.Show("Critical Error in communication with sensor. ORION will be closed", "COM ERROR!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            GlobalErrorFlag = True
            Me.Close()
            Exit Sub
        End If

        FT_Status = FT_SetBaudRate(COMHandle, FT_BAUD_9600)
        FT_Status = FT_SetDataCharacteristics(COMHandle, FT_DATA_BITS_8, FT_STOP_BITS_1, FT_PARITY_NONE)
        FT_Status = FT_SetFlowControl(COMHandle, FT_FLOW_NONE, 0, 0)
        ' The D2XX timeouts are read then write, in ms: 500 ms for reads, 100 ms for writes.
        FT_Status = FT_SetTimeouts(COMHandle, 500, 100)
        ' Purging empties both driver buffers before the first command, so no stale bytes precede
        ' the replies.
        FT_Status = FT_Purge(COMHandle, FT_PURGE_RX Or FT_PURGE_TX)

        If FT_Status <> FT_OK Then
            MessageBox.Show("Critical Error in communication with sensor. ORION will be closed", "COM ERROR!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            GlobalErrorFlag = True
            Me.Close()
            Exit Sub
        End If

        Dim dwBytesWritten As Integer = 0
        Dim dwBytesToWrite As Integer = 0
        Dim strInput As String = Space(9)
        Dim Rxcount As Integer = 0

        FT_Read_String(COMHandle, strInput, dwBytesToWrite, Rxcount)

        'RICHIESTA STATUS
        FT_Status = FT_Write_String(COMHandle, "*STATUS:", 8, dwBytesWritten)
        ' The 50 ms wait gives the meter time to answer; the queue status then gives the byte
        ' count, and the buffer is sized to match.
        Thread.Sleep(50)
        FT_Status = FT_GetQueueStatus(COMHandle, dwBytesToWrite)
        strInput = Space(dwBytesToWrite)
        FT_Status = FT_Read_String(COMHandle, strInput, dwBytesToWrite, Rxcount)

        ' A status reply needs at least three characters, because the status is parsed from the
        ' first three.
        If String.IsNullOrWhiteSpace(strInput) OrElse strInput.Length < 3 Then
            MessageBox.Show("Critical Error in communication with sensor. ORION will be closed", "COM ERROR!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            GlobalErrorFlag = True
            Me.Close()
            Exit Sub
        End If

        ' The first three characters parse as a decimal number, so '004' gives 4 and then the
        ' binary string '00000100'. A non-numeric reply throws FormatException from
        ' Convert.ToInt16, and this method does not catch it.
        Dim status As UShort = CUShort(Convert.ToInt16(strInput.Substring(0, 3)))
        Dim binarystatus As String = Convert.ToString(CInt(status), 2).PadLeft(8, "0"c)

        ' For any status up to 255, index 5 of the eight padded digits is bit 2 (value 4): status
        ' 4 or 6 passes, while status 3 ('00000011') goes to the error branch.
        If binarystatus(5) = "1" Then 'sensore inserito

            'RICHIESTA HEADNAME
            FT_Status = FT_Write_String(COMHandle, "*HEADN:", 7, dwBytesWritten)
            Thread.Sleep(50)
            FT_Status = FT_GetQueueStatus(COMHandle, dwBytesToWrite)
            strInput = Space(dwBytesToWrite)
            FT_Status = FT_Read_String(COMHandle, strInput, dwBytesToWrite, Rxcount)

            ' The head name is the reply's first eight characters; a shorter reply counts as a
            ' failure.
            If String.IsNullOrWhiteSpace(strInput) OrElse strInput.Length < 8 Then
                MessageBox.Show("Critical Error in communication with sensor. ORION will be closed", "COM ERROR!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                GlobalErrorFlag = True
                Me.Close()
                Exit Sub
            End If
            Thread.Sleep(50)
            HeadName = strInput.Substring(0, 8)

            'RICHIESTA HEADSERIAL
            FT_Status = FT_Write_String(COMHandle, "*SERNU:", 7, dwBytesWritten)
            Thread.Sleep(50)
            FT_Status = FT_GetQueueStatus(COMHandle, dwBytesToWrite)
            strInput = Space(dwBytesToWrite)
            FT_Status = FT_Read_String(COMHandle, strInput, dwBytesToWrite, Rxcount)

            ' The head serial is the reply's first six characters, with the same failure rule as
            ' the name.
            If String.IsNullOrWhiteSpace(strInput) OrElse strInput.Length < 6 Then
                MessageBox.Show("Critical Error in communication with sensor. ORION will be closed", "COM ERROR!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                GlobalErrorFlag = True
                Me.Close()
                Exit Sub
            End If
            Thread.Sleep(50)
            HeadSerial = strInput.Substring(0, 6)

            Me.Text = "ORION      " & "Sensor Name: " & _headname & "  Sensor Serial Number: " & _headserial

        Else
            ' A status without bit 2 set is handled exactly like a communication failure.
            MessageBox.Show("Critical Error in communication with sensor. ORION will be closed", "COM ERROR!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            GlobalErrorFlag = True
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Reads every EEPROM value once, moving the progress bar, then serves them from memory.
    ''' </summary>
    Private Sub ReadEEPROM()

        ' These are names of PcLinkEEPROM1 properties, read one by one by name; the last two also
        ' supply the gain and the wavelength coefficients used at the end.
        Dim Values() As String = {"HEADN", "SERNU", "KEFUN", "TERMI", "WSENS", "PMSEW", "FSSCH", "STHFW", "HOFTF", "ENOMJ", "JSENS", "EMSEJ",
            "FSADJ", "FSSCJ", "STHEJ", "HOFTE", "WTFIT", "MTFIT", "PNOMW", "FSADC", "VISCA", "PCPlug_Set_Gain", "LambdaCoefficients"}

        For i As Integer = 0 To Values.Length - 1
            ' CallByName with CallType.Get reads the property named in the string; its value is
            ' discarded, and only the read itself matters here.
            CallByName(PcLinkEEPROM1, Values(i), CallType.Get)
            ' With integer division and 23 names, the bar reads 4 after the first read, 8 after
            ' the second and exactly 100 after the last.
            ReadingEEPROMProgBar.Value = (i + 1) * 100 \ Values.Length
            ' This runs on the UI thread, so DoEvents between reads is what lets the bar repaint.
            Application.DoEvents()
        Next
        ' The flag is set only after every property has been read.
        PcLinkEEPROM1.EEPROMRead = True

        ' The working gain starts from the gain stored in the meter.
        SelectedGain = PcLinkEEPROM1.PCPlug_Set_Gain
        Gain = SelectedGain
        EEPROMBTN.Enabled = True
        LambdaCoeffArray = PcLinkEEPROM1.LambdaCoefficients
        SetLambdaSlideMenu()

    End Sub

    ''' <summary>
    ''' Settings come first, then the EEPROM, whose full scales SetGainsOnMeasureMode and
    ''' SetCTRLSMaxRanges use. The units and decimals are set before SetDisplayCTRLS places the
    ''' controls, and the readers start just before that.
    ''' </summary>
    Public Sub Run()

        ApplySettings()

        ReadEEPROM()

        Thread.Sleep(500)

        Application.DoEvents()

        ' Start-up always begins in power mode (1), whatever mode was used last.
        MeasureMode = 1

        ' The saved response-time choice is sent to the meter as *SLOW: or *FAST:, and the status
        ' label shows it.
        If formSettings.AccNatSelected = True Then
            SendSerialCommand("*SLOW:")
            AccStatusLBL.Text = "Response Time: NATURAL"
            AccStatusLBL.BackColor = Color.FromArgb(247, 156, 66)
        Else
            SendSerialCommand("*FAST:")
            AccStatusLBL.Text = "Response Time: ACCELERATED"
            AccStatusLBL.BackColor = Color.LightSteelBlue
        End If

        LambdaLBL.Text = formSettings.SelectedLambda
        LambdaSelected(formSettings.SelectedLambda)
        SetGainsOnMeasureMode()
        SetCTRLSMaxRanges()

        DefineDecimals()
        DefineMeasurementUnit()

        ReadingEEPROMLBL.Visible = False
        ReadingEEPROMProgBar.Visible = False
        MainTabCTRL.Enabled = True

        StartReadingData()

        TimerAcquisition.Enabled = True

        SetDisplayCTRLS()

        ChangeStatMode(StatMode)
        ChangeStatDuration(StatDuration)

        ' The displays start at zero until the first sample is stored.
        Number.NumericValue = 0
        Graphnumber.NumericValue = 0

        ChangeMulFactor(MultiplyFactor)

    End Sub

    Public Function SendSerialCommand(ByVal Command As String) As String
        ' Commands go through the sample reader, which holds the same handle, and each uses the
        ' command's own length, e.g. 6 for '*FAST:'.
        Return PcLinkSamples1.AccessBlockCOM(Command, Command.Length)
    End Function

    Public Sub StartReadingData()
        ' The timer is enabled before the reader starts, and StopReadingData undoes the two in
        ' reverse order.
        TimerAcquisition.Enabled = True
        PcLinkSamples1.StartReading()
    End Sub

    Public Sub StopReadingData()
        PcLinkSamples1.StopReading()
        TimerAcquisition.Enabled = False
    End Sub

#End Region

#Region " Form setup "

    ''' <summary>
    ''' The range is the meter's own (*X1D:, F96 has no range command): the reader converts at that
    ''' gain, its box is checked, and the captions give each range's full scale in the unit of the
    ''' measure mode.
    ''' </summary>
    Public Sub SetGainsOnMeasureMode()

        PcLinkSamples1.SelectedGain = SelectedGain
        ' Gain 1 checks Range1 and gain 10 checks Range100; any other gain leaves both unchecked.
        Range1.Checked = SelectedGain = 1
        Range100.Checked = SelectedGain = 10
        ' Energy mode (2) uses FSSCJ and every other mode uses FSSCH, scaled by MultiplyFactor
        ' over the beam area and rounded to 3 places. With FSSCH 30, factor 1, area 2 and no
        ' prefix, Range1 reads '0 - 15 W' and Range100 '0 - 1.5 W'.
        Dim FullScale As Double = Math.Round(If(MeasureMode = 2, PcLinkEEPROM1.FSSCJ, PcLinkEEPROM1.FSSCH) * MultiplyFactor / _area, 3)
        Range1.Text = "0 - " & FullScale & " " & MeasureUnitPrefix & MeasureUnit
        Range100.Text = "0 - " & FullScale / 10 & " " & MeasureUnitPrefix & MeasureUnit

    End Sub

    Public Sub SetCTRLSMaxRanges()

        TrendGraph.YMinRealD = 0
        TrendGraph.YMinVisualD = 0
        TrendGraph.YMin_TXTBX.Text = 0

        ' The slide, the graph's visual maximum and the needle all use FSSCH × _RangesMulFact ×
        ' MultiplyFactor / area, rounded to one place, in every measure mode. FSSCH 30,
        ' _RangesMulFact 2, factor 1 and area 1 give 60.
        Number.SlideMaxlabel = (Math.Round((PcLinkEEPROM1.FSSCH * _RangesMulFact * MultiplyFactor / _area), 1)) & ""
        Number.SlideMax = Math.Round((PcLinkEEPROM1.FSSCH * _RangesMulFact * MultiplyFactor / _area), 1)
        Number.SlideMin = 0
        Number.SlideMinLabel = "0"

        ' The graph's real maximum leaves out _RangesMulFact: with the same numbers it is 30.
        TrendGraph.YMaxRealD = Math.Round((PcLinkEEPROM1.FSSCH * MultiplyFactor / _area), 1)
        TrendGraph(_RangesMulFact) = Math.Round((PcLinkEEPROM1.FSSCH * _RangesMulFact * MultiplyFactor / _area), 1)
        NeedleGraph1.Max = Math.Round((PcLinkEEPROM1.FSSCH * _RangesMulFact * MultiplyFactor / _area), 1)
        ' Invariant culture makes 12.5 show with a dot whatever the locale.
        TrendGraph.YMax_TXTBX.Text = TrendGraph(_RangesMulFact).ToString(CultureInfo.InvariantCulture)

    End Sub

    Public Sub DefineMeasurementUnit()

        ' The Nothing checks let this run before Load has created the controls. The caption is
        ' prefix plus unit, so 'm' and 'W' give 'mW'.
        If Not Number Is Nothing Then
            Number.MeasureUnit = MeasureUnitPrefix & MeasureUnit
        End If

        If Not Graphnumber Is Nothing Then
            Graphnumber.MeasureUnit = MeasureUnitPrefix & MeasureUnit
        End If

        If Not StatisticsCTRL1 Is Nothing Then
            StatisticsCTRL1.MeasureUnit = MeasureUnitPrefix & MeasureUnit
        End If

        If Not DataLogging1 Is Nothing Then
            DataLogging1.MeasurementUnit = MeasureUnitPrefix & MeasureUnit
        End If

        If Not EnergyFitChart Is Nothing Then
            EnergyFitChart.MeasureUnit = MeasureUnitPrefix & MeasureUnit
        End If

        If Not TrendGraph Is Nothing Then
            TrendGraph.MeasureUnit = MeasureUnitPrefix & MeasureUnit
        End If

        If Not NeedleGraph1 Is Nothing Then
            NeedleGraph1.MeasureUnit = MeasureUnitPrefix & MeasureUnit
        End If

    End Sub

    Public Sub DefineDecimals()

        ' Three decimals are fixed, so 1.23456 shows as 1.235 and 0.5 as 0.500. Unlike
        ' DefineMeasurementUnit there is no Nothing check, so this needs the controls that Load
        ' creates.
        Decimals = "#0.000"

        Number.Precision = Decimals
        StatisticsCTRL1.Precision = Decimals
        TrendGraph.Precision = Decimals
        Graphnumber.Precision = Decimals
        NeedleGraph1.Precision = Decimals

    End Sub

    Public Sub SetDisplayCTRLS()

        SetCTRLSMaxRanges()

        ' Number, TrendGraph, EnergyFitChart and NeedleGraph1 all fill SplitContainer1.Panel2, so
        ' only visibility and z-order decide which one is seen.
        SplitContainer1.Panel2.Controls.Add(Number)
        Number.Dock = DockStyle.Fill
        Number.MeasureUnit = MeasureUnitPrefix & MeasureUnit
        Number.Precision = Decimals

        TrendGraph.Y_Title = "Power"
        ' From here on MeasureUnit is W, but Number's caption above was built from the value
        ' before this line.
        MeasureUnit = "W"
        SplitContainer1.Panel2.Controls.Add(TrendGraph)
        TrendGraph.Dock = DockStyle.Fill
        TrendGraph.Precision = Decimals

        SplitContainer1.Panel2.Controls.Add(EnergyFitChart)
        EnergyFitChart.Dock = DockStyle.Fill
        SplitContainer1.Panel2.Controls.Add(NeedleGraph1)
        NeedleGraph1.Dock = DockStyle.Fill

        ' The statistics go in column 1, the graph number in column 0 and the thermometer in
        ' column 2.
        TableLayoutPanel1.Controls.Add(StatisticsCTRL1, 1, 0)
        StatisticsCTRL1.Dock = DockStyle.Fill
        StatisticsCTRL1.MeasureUnit = MeasureUnitPrefix & MeasureUnit
        StatisticsCTRL1.Precision = Decimals

        EnergyFitChart.Precision = Decimals

        Graphnumber.MeasureUnit = MeasureUnitPrefix & MeasureUnit
        Graphnumber.Precision = Decimals
        TableLayoutPanel1.Controls.Add(Graphnumber, 0, 0)
        Graphnumber.Dock = DockStyle.Fill

        TableLayoutPanel1.Controls.Add(Thermo2, 2, 0)
        Thermo2.Dock = DockStyle.Fill

        ' These are hidden first; SetDisplayVisible then shows what DisplayMode selects.
        Number.Visible = False
        TrendGraph.Visible = False
        EnergyFitChart.Visible = False

        SetDisplayVisible()

    End Sub

    Public Sub ChangeDisplayMode(ByVal DisplayMode As Integer)

        Me.DisplayMode = DisplayMode

        SetDisplayVisible()

    End Sub

    ''' <summary>
    ''' Power reads continuously in W; energy gives one reading in J per pulse, taken by
    ''' FitAcquisitionTimer. The needle shows power only.
    ''' </summary>
    Public Sub ChangeMeasureMode(ByVal Mode As Integer)

        MeasureMode = Mode
        ' The unit is J in mode 2 and W otherwise, with /cm2 added when either beam shape is
        ' checked, so energy with a circular beam gives 'J/cm2'.
        MeasureUnit = If(Mode = 2, "J", "W") & If(BeamCircularCHBX.Checked Or BeamRectCHBX.Checked, "/cm2", "")
        TrendGraph.Y_Title = If(Mode = 2, "Energy", "Power")
        EnergyFitChart.Y_Title = If(Mode = 2, "Energy", "Power")
        ' The pulse timer runs in every mode except 1, which reads power continuously.
        FitAcquisitionTimer.Enabled = Mode <> 1
        ' Clearing the flag means a pulse seen under the old mode is not reported under the new
        ' one.
        FitMeasureDoneFlag = False
        LastEnergyFITValue1.samplevalue = 0
        Number.NumericValue = 0
        Graphnumber.NumericValue = 0
        NeedleCHKBX.Enabled = Mode = 1
        ' The needle shows power only, so leaving mode 1 while it is displayed acts like a click
        ' on the number box.
        If Mode <> 1 And DisplayMode = 3 Then NumberCHKBX_Click(NumberCHKBX, EventArgs.Empty)
        StatisticsCTRL1.ResetDisplay()
        StatisticsCTRL1.ResetValues()
        SetDisplayVisible()

    End Sub

    Public Sub SetDisplayVisible()

        ' Column 2 holds the thermometer: it is 75 wide when Termi is set and 0 otherwise.
        If Not Termi Then
            TableLayoutPanel1.ColumnStyles(2).Width = 0
        Else
            TableLayoutPanel1.ColumnStyles(2).Width = 75
        End If

        'Number
        If DisplayMode = 1 Then
            Number.Visible = True
            Number.SetLines()
            TrendGraph.Visible = False
            EnergyFitChart.Visible = False
            Graphnumber.Visible = False
            NeedleGraph1.Visible = False

            TableLayoutPanel1.SetCellPosition(StatisticsCTRL1, New TableLayoutPanelCellPosition(0, 0))
            TableLayoutPanel1.SetColumnSpan(StatisticsCTRL1, 2)

            Application.DoEvents()

        End If

        'TREND
        If DisplayMode = 2 And MeasureMode = 1 Then

            TableLayoutPanel1.SetCellPosition(StatisticsCTRL1, New TableLayoutPanelCellPosition(1, 0))
            TableLayoutPanel1.SetColumnSpan(StatisticsCTRL1, 1)

            Number.Visible = False
            EnergyFitChart.Visible = False
            TrendGraph.Visible = True
            Graphnumber.Visible = True
            NeedleGraph1.Visible = False

            TrendGraph.YMinRealD = 0
            TrendGraph.X_Min = 0

            TrendGraph.AutosizeCHBX.Checked = formSettings.GraphAutosizeCHBX

            ' A negative saved index falls back to 4.
            If formSettings.XCMBOXIndex < 0 Then
                formSettings.XCMBOXIndex = 4
            End If

            TrendGraph.XXIntervalCMBOX.SelectedIndex = formSettings.XCMBOXIndex
            TrendGraph.ResetGraphBTN.PerformClick()

            Graphnumber.BringToFront()
            ' This puts TrendGraph in front of the other displays filling Panel2.
            TrendGraph.BringToFront()

            Application.DoEvents()

        End If

        ' Display 2 in energy modes shows the energy chart in place of the trend graph.
        If DisplayMode = 2 And (MeasureMode = 2 Or MeasureMode = 3) Then

            Number.Visible = False
            EnergyFitChart.Visible = True
            TrendGraph.Visible = False
            Graphnumber.Visible = True
            NeedleGraph1.Visible = False

            EnergyFitChart.AutosizeCHBX.Checked = formSettings.EnergyGraphAutosizeCHBX

            ' Convert.ToInt16 throws if a saved bound is not numeric or lies outside
            ' -32768..32767.
            EnergyFitChart.X_Max = Convert.ToInt16(formSettings.EnergyGraphXmax)
            EnergyFitChart.X_Min = Convert.ToInt16(formSettings.EnergyGraphXmin)
            EnergyFitChart.ResetGraphBTN.PerformClick()

            TableLayoutPanel1.SetCellPosition(StatisticsCTRL1, New TableLayoutPanelCellPosition(1, 0))
            TableLayoutPanel1.SetColumnSpan(StatisticsCTRL1, 1)

            Graphnumber.BringToFront()
            EnergyFitChart.BringToFront()

            Application.DoEvents()

        End If

        'NEEDLE
        If DisplayMode = 3 And MeasureMode = 1 Then

            TableLayoutPanel1.SetCellPosition(StatisticsCTRL1, New TableLayoutPanelCellPosition(0, 0))
            TableLayoutPanel1.SetColumnSpan(StatisticsCTRL1, 2)

            Number.Visible = False
            EnergyFitChart.Visible = False
            TrendGraph.Visible = False
            Graphnumber.Visible = False
            NeedleGraph1.Visible = True

            Application.DoEvents()

        End If

    End Sub

#End Region

#Region " Timer Sub "

    ''' <summary>
    ''' This runs on the UI thread at each TimerAcquisition interval, the same interval TrendGraph
    ''' took as its rate.
    ''' </summary>
    Private Sub TimerAcquisition_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerAcquisition.Tick

        UpdateDisplay()

    End Sub

    ''' <summary>
    ''' Overflow, then Cool: each shows its alarm and skips the sample.
    ''' </summary>
    Private Sub UpdateDisplay()

        StatisticsCTRL1.Area = _area

        If PcLinkSamples1.Overflow = True Then

            ' Dashes and 9999999 replace the reading, and nothing is passed to the logger's sample
            ' on this tick.
            Number.NumericValueLBL.Text = "-----"
            Graphnumber.NumValueLBL.Text = "-----"
            Number.NumericSlideVal = 9999999

            StatisticsCTRL1.OverflowLBL.Text = "OVERFLOW!!"
            StatisticsCTRL1.OverflowLBL.Visible = True
            StatisticsCTRL1.OverflowLBL.BringToFront()

            ' The alarm flag stays set until a tick with neither condition clears it below.
            DataLogging1.OverFlowAlarm = True
            Exit Sub

        End If

        If PcLinkSamples1.Cool = True Then

            Number.NumericValueLBL.Text = "-----"
            Graphnumber.NumValueLBL.Text = "-----"
            Number.NumericSlideVal = 9999999

            StatisticsCTRL1.OverflowLBL.Text = "COOL HEAD!!"
            StatisticsCTRL1.OverflowLBL.Visible = True
            StatisticsCTRL1.OverflowLBL.BringToFront()

            PanelCOOL.Visible = True
            COOL_LBL.Visible = True
            PanelCOOL.BringToFront()

            DataLogging1.CoolAlarm = True
            Exit Sub

        End If

        ' Only a tick with neither alarm gets here, so it clears both logger flags, hides the cool
        ' panel and hides the alarm label.
        PanelCOOL.Visible = False
        DataLogging1.OverFlowAlarm = False
        DataLogging1.CoolAlarm = False
        StatisticsCTRL1.OverflowLBL.Visible = False

        Number.Precision = Decimals
        Graphnumber.Precision = Decimals
        NeedleGraph1.Precision = Decimals
        TrendGraph.Precision = Decimals
        DataLogging1.Precision = Decimals

        ' Without a thermometer (Termi false), the logger gets -999 as the temperature, and the
        ' statistics below follow the same rule.
        If Termi Then
            DataLogging1.Temperature = PcLinkSamples1.Temperature
            Thermo2.Value = PcLinkSamples1.Temperature
            TrendGraph.Temp = PcLinkSamples1.Temperature
        Else
            DataLogging1.Temperature = -999
        End If
        DataLogging1.Gain = Gain

        ' Only power mode is sampled here; energy readings come from FitAcquisitionTimer_Tick.
        If MeasureMode = 1 Then

            Dim DoStore As Boolean = False
            ' The logger applies MultiplyFactor itself, so SampleDEF stays unscaled and only the displays get the factor.
            Dim Sample As Double = PcLinkSamples1.Sample / _area

            ' For AverageVal in (0, 99], samples collect until there are AverageListCount of them,
            ' then their mean is stored once and the list restarts. With a count of 4, ticks 1 to
            ' 3 store nothing and tick 4 stores the mean of four samples.
            If AverageVal > 0.0 And AverageVal <= 99.0 And AverageList.Count < AverageListCount Then
                AverageList.Add(Sample)
            End If

            If AverageVal > 0.0 And AverageVal <= 99.0 And AverageList.Count = AverageListCount Then
                SampleDEF = AverageList.Average
                AverageList.Clear()
                DoStore = True
            End If

            ' With AverageVal 0 every sample is stored; a value below 0 or above 99 stores
            ' nothing.
            If AverageVal = 0.0 Then
                SampleDEF = Sample
                DoStore = True
            End If

            If DoStore = True Then

                DataLogging1.Sample = SampleDEF
                ' Only the selected display is fed, although mode 2 also updates the hidden
                ' Number.
                If DisplayMode = 1 Then
                    Number.NumericValue = SampleDEF * MultiplyFactor
                    Number.NumericSlideVal = SampleDEF * MultiplyFactor * _SlideMultFact
                ElseIf DisplayMode = 2 Then
                    TrendGraph.Sample = SampleDEF * MultiplyFactor
                    Graphnumber.NumericValue = SampleDEF * MultiplyFactor
                    Number.NumericValue = SampleDEF * MultiplyFactor
                ElseIf DisplayMode = 3 Then
                    NeedleGraph1.NeedleValue(CInt(SampleMultiplyFactor)) = SampleDEF * MultiplyFactor
                End If

            End If

            StatisticsCTRL1.Precision = Decimals
            StatisticsCTRL1.Temperature = If(Termi, PcLinkSamples1.Temperature, -999)
            StatisticsCTRL1.Gain = Gain

        End If

    End Sub

    ''' <summary>
    ''' The meter sets its measure bit while it takes a pulse; when the bit clears, its reading is
    ''' that pulse's energy, shown, charted, counted and logged once.
    ''' </summary>
    Private Sub FitAcquisitionTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FitAcquisitionTimer.Tick

        ' A tick that sees the measure bit set arms the flag; the first tick after the bit clears
        ' reports once and disarms, so later idle ticks report nothing.
        If PcLinkSamples1.MeasureRunning Then
            FitMeasureDoneFlag = True
        ElseIf FitMeasureDoneFlag Then
            FitMeasureDoneFlag = False
            ' The displays get the energy scaled by MultiplyFactor and area, the statistics get
            ' the raw sample, and the logger gets the area-scaled value without MultiplyFactor, as
            ' in UpdateDisplay. Sample 2, factor 1000 and area 2 give 1000, 2 and 1.
            LastEnergyFITValue1.samplevalue = PcLinkSamples1.Sample * MultiplyFactor / _area
            LastEnergyFITValue1.gain = Gain
            Number.NumericValue = LastEnergyFITValue1.samplevalue
            Number.NumericSlideVal = LastEnergyFITValue1.samplevalue
            Graphnumber.NumericValue = LastEnergyFITValue1.samplevalue
            EnergyFitChart.Sample = LastEnergyFITValue1.samplevalue
            StatisticsCTRL1.StatLastSample = PcLinkSamples1.Sample
            DataLogging1.Sample = PcLinkSamples1.Sample / _area
        End If

    End Sub

#End Region

End Class
