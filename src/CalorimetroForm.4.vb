' Drives the window for one calorimeter meter. Load opens the device, builds the readers, the
' display controls and the logger, and wires their events. Once the window is shown, Run applies
' the settings, reads the EEPROM, sends the response-time command and starts acquisition. Each
' acquisition tick runs UpdateDisplay on the form's thread, which checks overflow, cooling, cover
' and water flux in that order and only then averages the sample and sends it to the visible
' display and the logger. MultiplyFactor, _area, Decimals, MeasureUnit, DisplayMode and
' MeasureMode are shared by many methods, and SetCTRLSMaxRanges is rerun whenever the scale factor
' or the area changes.
Imports CustomPanelControl
Imports System.Drawing.Drawing2D
Imports System.Globalization
Imports System.Threading
Imports Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6
Imports ActiveButtons
Imports System.Math
Imports System.Data.SqlClient


Partial Public Class CalorimetroForm
    Inherits Form

#Region " Inizialization "

    '*****************************************************************************************************************************

    'PLUS 2 LOAD---This subroutine is executed when the main form is created before it is displayed.
    Private Sub CalorimetroForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The device is opened first. If that sets GlobalErrorFlag, the rest of Load is skipped
        ' and none of the objects below exist, which is why Shown checks the flag and FormClosed
        ' closes OpenCoverForm through ?.
        OpenCommunicationCalorimetro(_deviceserial)
        If GlobalErrorFlag Then Exit Sub

        ' Both readers are built on the COMHandle that OpenCommunicationCalorimetro has just
        ' opened, so they must be created after it.
        CalorimetroEEPROM1 = New CalorimetroEEPROM(COMHandle)
        CalorimetroSamples1 = New PcPlugSAMPLES(COMHandle)
        Me.EEPROMForm = New EEPROMForm
        StatisticsCTRL1 = New StatisticsCTRL
        Number = New DisplayNumber
        DataLogging1 = New DataLogging
        TrendGraph = New Graph
        Graphnumber = New NumberForGraph
        Thermo2 = New Thermometer2
        FluxMeter = New Flussimetro
        EnergyFitChart = New EnergyFitGraph
        EditLambdaFormStruct = New LambdaEditSTRUCT
        NeedleGraph1 = New NeedleGraph
        OpenCoverForm = New OpenCoverSLide

        ' The graph is given the same period at which TimerAcquisition ticks and UpdateDisplay
        ' hands it samples.
        TrendGraph.AcquisitionRate = TimerAcquisition.Interval
        TrendGraph.IsPLUS2 = False
        ' The sample reader gets the statistics control created above, so StatisticsCTRL1 must be
        ' built before this assignment.
        CalorimetroSamples1.StatCTRL = StatisticsCTRL1
        DataLogging1.IsCalorimetro = True
        DataLogging1.Gain = 1

        ' The reader reports a lost meter on its timer thread; the window closes on its own thread.
        AddHandler CalorimetroSamples1.DeviceDisconnected, Sub() BeginInvoke(New Action(AddressOf DeviceDisconnected))
        ' Lambda edits, the end of a timed log and the graph request for a timed log are routed
        ' back to handlers of this form.
        AddHandler EditLambdaFormStruct.LambdaTextchanged, AddressOf LambdaTextChanged
        AddHandler DataLogging1.TimedLogStopped, AddressOf TimedLogStopped
        AddHandler DataLogging1.SetGraphForTimedLog, AddressOf SetGraphForTimedLog

    End Sub

    Private Sub CalorimetroForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        ' A window closing on a communication error does not read the meter.
        If GlobalErrorFlag Then Exit Sub

        ' Each window is shifted 40 pixels right and down for every device number past the first.
        ' Device 1 stays where it is and device 3 moves by 80, so several meter windows do not sit
        ' exactly on top of each other.
        Me.Location = New Point(Me.Location.X + 40 * (_devicenumber - 1), Me.Location.Y + 40 * (_devicenumber - 1))
        Me.ShowInTaskbar = True

        ' Pending messages are handled so that the window paints before Run blocks this thread
        ' with the EEPROM read and its sleep.
        Application.DoEvents()
        Run()

    End Sub

    Private Sub CalorimetroForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        ' Teardown runs only while the device is still reachable. Logging stops, then reading,
        ' then settings are saved, and the handle is closed last. After an error or disconnect
        ' nothing here talks to the device.
        If (GlobalErrorFlag = False And DeviceDisconnectedFlag = False) Then

            ' Logging is stopped first so that no sample is written while the reader shuts down
            ' below.
            DataLogging1.StopSave(False)

            StopReadingData()

            SaveSettings()

            ' The handle shared by both readers is closed only after reading has stopped and
            ' settings are saved, because the steps before it may still use it.
            D2XX_Unit_NET.FT_Close(COMHandle)

        End If
        ' A failed opening sets GlobalErrorFlag; the handle it may have opened is closed here.
        If GlobalErrorFlag AndAlso COMHandle <> 0 Then D2XX_Unit_NET.FT_Close(COMHandle)

    End Sub

    Private Sub CalorimetroForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        ' The cover notice exists once the meter has opened.
        OpenCoverForm?.Close()

        ' A disconnect has already raised Device_Disconnected before closing, so MeClosed is
        ' raised only for closures that were not caused by a disconnect.
        If DeviceDisconnectedFlag = False Then
            RaiseEvent MeClosed(_deviceserial)
        End If

    End Sub

    Public Sub DeviceDisconnected()

        ' The flag is set before Close so that FormClosing skips every step that talks to the lost
        ' device and FormClosed does not raise MeClosed.
        DeviceDisconnectedFlag = True
        RaiseEvent Device_Disconnected(_deviceserial)
        ' Runs on the form's thread through BeginInvoke, so this half-second sleep also pauses the
        ' window before it closes.
        Thread.Sleep(500)
        ' DoEvents before Close: after it, Mono's DoEvents takes the quit message that ends the
        ' window's message loop, and the window's thread would run on with no window.
        Application.DoEvents()
        Me.Close()

    End Sub

    Public Sub Run()

        ' ReadEEPROM must come before SetCTRLSMaxRanges and SetDisplayCTRLS below, because the
        ' display maxima are scaled from CalorimetroEEPROM1.FSSCH.
        ApplySettings()

        ReadEEPROM()

        Thread.Sleep(500)

        Application.DoEvents()

        ' Mode 1 is the only mode in which UpdateDisplay processes samples, and the trend and
        ' needle branches of SetDisplayVisible also require it.
        MeasureMode = 1

        If formSettings.AccNatSelected = True Then
            ' The saved response-time choice is sent to the meter. The label turns orange for
            ' natural response and steel blue for accelerated response.
            SendSerialCommand("*SLOW:")
            AccStatusLBL.Text = "Response Time: NATURAL"
            AccStatusLBL.BackColor = Color.FromArgb(247, 156, 66)
        Else
            SendSerialCommand("*FAST:")
            AccStatusLBL.Text = "Response Time: ACCELERATED"
            AccStatusLBL.BackColor = Color.LightSteelBlue
        End If

        ' The saved wavelength is shown and applied before the ranges, so that the gain and maxima
        ' below use it.
        LambdaLBL.Text = formSettings.SelectedLambda
        LambdaSelected(formSettings.SelectedLambda)
        SetGainRanges()
        SetCTRLSMaxRanges()

        ' MeasureMode is already 1 here, so the energy-fit rescaling branch of DefineDecimals is
        ' skipped.
        DefineDecimals()
        DefineMeasurementUnit()

        ReadingEEPROMLBL.Visible = False
        ReadingEEPROMProgBar.Visible = False
        MainTabCTRL.Enabled = True

        ' Reading starts before the timer is enabled, so the first tick reads from a reader that
        ' is already running.
        StartReadingData()

        TimerAcquisition.Enabled = True

        ' The display controls are parented and docked only here. Until this call they are not on
        ' the form.
        SetDisplayCTRLS()

        ChangeStatMode(StatMode)
        ChangeStatDuration(StatDuration)

        'set value to 0
        Number.NumericValue = 0
        Graphnumber.NumericValue = 0

        ' The stored factor is reapplied, which updates its label and recomputes the maxima with
        ' it.
        ChangeMulFactor(MultiplyFactor)

    End Sub

#End Region

#Region " Plus2 Form setup "

    Private Sub Range100_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Range1.Click
        ' Clicking the only range always leaves it checked, so it cannot be cleared.
        Range1.CheckState = CheckState.Checked
    End Sub

    Public Sub SetGainRanges()

        ' The form's SelectedGain is passed to the sample reader.
        CalorimetroSamples1.SelectedGain = SelectedGain

    End Sub

    Public Sub SetCTRLSMaxRanges()

        ' The graph floor and its text box are reset to zero before the maxima are recomputed.
        TrendGraph.YMinRealD = 0
        TrendGraph.YMinVisualD = 0
        TrendGraph.YMin_TXTBX.Text = 0

        ' Each maximum is FSSCH × _RangesMulFact × MultiplyFactor / _area, rounded to one decimal.
        ' For example, FSSCH 50, _RangesMulFact 1, factor 2 and area 0.5 give 200.0 for the slide,
        ' the graph and the needle.
        Number.SlideMaxlabel = (Math.Round((CalorimetroEEPROM1.FSSCH * _RangesMulFact * MultiplyFactor / _area), 1)) & ""
        Number.SlideMax = Math.Round((CalorimetroEEPROM1.FSSCH * _RangesMulFact * MultiplyFactor / _area), 1)
        Number.SlideMin = 0
        Number.SlideMinLabel = "0"

        ' The graph's real maximum leaves out _RangesMulFact, unlike the other maxima.
        TrendGraph.YMaxRealD = Math.Round((CalorimetroEEPROM1.FSSCH * MultiplyFactor / _area), 1)
        ' The graph's default indexed property, keyed by _RangesMulFact, receives the scaled
        ' maximum. Its text box then shows it in invariant culture, with a point as the separator.
        TrendGraph(_RangesMulFact) = Math.Round((CalorimetroEEPROM1.FSSCH * _RangesMulFact * MultiplyFactor / _area), 1)
        NeedleGraph1.Max = Math.Round((CalorimetroEEPROM1.FSSCH * _RangesMulFact * MultiplyFactor / _area), 1)
        TrendGraph.YMax_TXTBX.Text = TrendGraph(_RangesMulFact).ToString(CultureInfo.InvariantCulture)

    End Sub

    Public Sub DefineMeasurementUnit()

        ' The prefix is always "k", so a base unit of "W" is shown as "kW", or as "kW/cm2" once an
        ' area is active. The null checks let this run before the controls are built.
        MeasureUnitPrefix = "k"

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

        ' Every call resets the format to three decimals. The Number check also guards
        ' StatisticsCTRL1 and TrendGraph, because Load creates all three together.
        Decimals = "#0.000"

        If Not Number Is Nothing Then
            Number.Precision = Decimals
            StatisticsCTRL1.Precision = Decimals
            TrendGraph.Precision = Decimals
        End If

        If Not Graphnumber Is Nothing Then
            Graphnumber.Precision = Decimals
        End If

        If Not NeedleGraph1 Is Nothing Then
            NeedleGraph1.Precision = Decimals
        End If

        ' In the energy modes the last fitted value is shown again, rescaled by 1000 when the gain
        ' has moved between 10 and 100. For example, 2.5 taken at gain 100 shows as 0.0025 at gain
        ' 10. Any exception ends the method before samplemultiplyfactorold is updated.
        If MeasureMode = 3 Or MeasureMode = 2 Then

            If Not EnergyFitChart Is Nothing Then
                EnergyFitChart.Precision = Decimals
            End If

            'RIDEFINISCO I VALORI DI SAMPLE E SAMPLE CORRetTO
            Try
                If Gain = 10 And LastEnergyFITValue1.gain = 100 Then
                    Number.NumericValue = LastEnergyFITValue1.samplevalue / 1000
                    Number.NumericSlideVal = LastEnergyFITValue1.samplevalue / 1000
                    Graphnumber.NumericValue = LastEnergyFITValue1.samplevalue / 1000
                ElseIf Gain = 100 And LastEnergyFITValue1.gain = 10 Then
                    Number.NumericValue = LastEnergyFITValue1.samplevalue * 1000
                    Number.NumericSlideVal = LastEnergyFITValue1.samplevalue * 1000
                    Graphnumber.NumericValue = LastEnergyFITValue1.samplevalue * 1000
                Else
                    Number.NumericValue = LastEnergyFITValue1.samplevalue
                    Number.NumericSlideVal = LastEnergyFITValue1.samplevalue
                    Graphnumber.NumericValue = LastEnergyFITValue1.samplevalue
                End If

                samplemultiplyfactorold = SampleMultiplyFactor

            Catch ex As Exception
                Exit Sub

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Adds one decimal only while integer digits plus decimals stay within five. The sign is
    ''' stripped and the integer part before the first point or comma is measured. For example,
    ''' "1.234" allows 4 decimals and grows "#0.000" to "#0.0000", while "12.345" allows 3 and
    ''' leaves it as it is. An integer part of five or more digits leaves IntSize at 0, so nothing
    ''' is added. A value with no separator resets the format to "#0.0". The controls take the new
    ''' format on the next tick.
    ''' </summary>
    Private Sub MoreDecimalsBTN_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MoreDecimalsBTN.Click

        Dim NumberText As String = String.Empty
        Dim Intpart As String
        Dim IntSize As Integer

        If Number.NumericValueLBL.Text(0) = "-" Then
            NumberText = Number.NumericValueLBL.Text.Substring(1)
        Else : NumberText = Number.NumericValueLBL.Text
        End If

        Dim ind As Integer = NumberText.IndexOfAny(New [Char]() {"."c, ","c})
        If ind <> -1 Then
            Intpart = NumberText.Remove(ind)
        Else : Intpart = NumberText
        End If

        Select Case Intpart.Length
            Case 1
                IntSize = 4
            Case 2
                IntSize = 3
            Case 3
                IntSize = 2
            Case 4
                IntSize = 1
        End Select

        If ind <> -1 Then
            ' Substring(3) is the part after "#0.", so its length is the current number of
            ' decimals.
            If Decimals.Substring(3).Length < IntSize Then
                Decimals = Decimals & "0"
            End If
        Else : Decimals = "#0.0"
        End If

    End Sub

    ''' <summary>
    ''' Drops the last character of the format, for example "#0.000" becomes "#0.00", but only while
    ''' the displayed value has a decimal separator.
    ''' </summary>
    Private Sub LessDecimalBTN_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LessDecimalBTN.Click
        If Number.NumericValueLBL.Text.IndexOfAny(New [Char]() {"."c, ","c}) <> -1 Then
            Decimals = Decimals.Remove(Decimals.Length - 1)
        End If
    End Sub

    Private Sub CheckDecimals()
        Dim Number As String = String.Empty

        ' Acts only when the format is exactly four decimals. The sign is removed so that the
        ' separator's index equals the count of integer digits.
        If String.Compare(Decimals, "#0.0000") = 0 Then
            If Me.Number.NumericValueLBL.Text(0) = "-" Then
                Number = Me.Number.NumericValueLBL.Text.Substring(1)
            Else : Number = Me.Number.NumericValueLBL.Text
            End If

            Dim point As Integer = Number.LastIndexOfAny(New Char() {".", ","})

            ' Four decimals with two or more integer digits would exceed five digits, so the
            ' format drops so that the total stays at five: "12.3456" gives "#0.000".
            If point >= 2 Then
                Decimals = "#0." & New String("0"c, Math.Max(0, 5 - point))
            End If
        End If
    End Sub

    Public Sub SetDisplayCTRLS()

        SetCTRLSMaxRanges()

        ' Number, the trend graph, the energy-fit chart and the needle all fill the same panel.
        ' Their Visible flags decide which one is seen.
        SplitContainer1.Panel2.Controls.Add(Number)
        Number.Dock = DockStyle.Fill
        Number.MeasureUnit = MeasureUnitPrefix & MeasureUnit
        Number.Precision = Decimals

        TrendGraph.Y_Title = "Power"
        MeasureUnit = "W"
        SplitContainer1.Panel2.Controls.Add(TrendGraph)
        TrendGraph.Dock = DockStyle.Fill
        TrendGraph.Precision = Decimals

        SplitContainer1.Panel2.Controls.Add(EnergyFitChart)
        EnergyFitChart.Dock = DockStyle.Fill
        SplitContainer1.Panel2.Controls.Add(NeedleGraph1)
        NeedleGraph1.Dock = DockStyle.Fill

        ' Grid layout: flux meter in column 0, graph number in column 1, statistics in column 2
        ' and thermometer in column 3. SetDisplayVisible later moves and spans the statistics
        ' cell.
        TableLayoutPanel1.Controls.Add(StatisticsCTRL1, 2, 0)
        StatisticsCTRL1.Dock = DockStyle.Fill
        StatisticsCTRL1.MeasureUnit = MeasureUnitPrefix & MeasureUnit
        StatisticsCTRL1.Precision = Decimals

        EnergyFitChart.Precision = Decimals

        Graphnumber.MeasureUnit = MeasureUnitPrefix & MeasureUnit
        Graphnumber.Precision = Decimals
        TableLayoutPanel1.Controls.Add(Graphnumber, 1, 0)
        Graphnumber.Dock = DockStyle.Fill

        TableLayoutPanel1.Controls.Add(Thermo2, 3, 0)
        Thermo2.Dock = DockStyle.Fill

        TableLayoutPanel1.Controls.Add(FluxMeter, 0, 0)
        FluxMeter.Dock = DockStyle.Fill

        ' Number, the trend graph and the energy-fit chart start hidden, and SetDisplayVisible
        ' then shows what DisplayMode selects.
        Number.Visible = False
        TrendGraph.Visible = False
        EnergyFitChart.Visible = False

        SetDisplayVisible()

    End Sub

    Public Sub ChangeDisplayMode(ByVal DisplayMode As Integer)

        ' The mode is stored before the layout is applied, because SetDisplayVisible reads the
        ' field.
        Me.DisplayMode = DisplayMode

        SetDisplayVisible()

    End Sub

    Private Sub NumberCHKBX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
        TrendCHKBX.Click, BarsCHKBX.Click, NumberCHKBX.Click, NeedleCHKBX.Click

        ' The four check boxes act as one exclusive group. All are cleared, and the clicked one,
        ' reached through late binding, is checked again and mapped by its control name to modes 1
        ' to 4. Mode 4 matches no branch of SetDisplayVisible, so apart from the thermometer
        ' column the layout stays as it was.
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

    ''' <summary>
    ''' Column 3 collapses to zero width when Termi is False and is 75 wide otherwise.
    ''' </summary>
    Public Sub SetDisplayVisible()

        If Not Termi Then
            TableLayoutPanel1.ColumnStyles(3).Width = 0
        Else
            TableLayoutPanel1.ColumnStyles(3).Width = 75
        End If

        'Number
        If DisplayMode = 1 Then
            Number.Visible = True
            Number.SetLines()
            TrendGraph.Visible = False
            EnergyFitChart.Visible = False
            Graphnumber.Visible = False
            NeedleGraph1.Visible = False

            TableLayoutPanel1.SetCellPosition(StatisticsCTRL1, New TableLayoutPanelCellPosition(1, 0))
            TableLayoutPanel1.SetColumnSpan(StatisticsCTRL1, 2)

            Application.DoEvents()

        End If

        'TREND
        If DisplayMode = 2 And MeasureMode = 1 Then

            TableLayoutPanel1.SetCellPosition(StatisticsCTRL1, New TableLayoutPanelCellPosition(2, 0))
            TableLayoutPanel1.SetColumnSpan(StatisticsCTRL1, 1)

            Number.Visible = False
            EnergyFitChart.Visible = False
            TrendGraph.Visible = True
            Graphnumber.Visible = True
            NeedleGraph1.Visible = False

            TrendGraph.YMinRealD = 0
            TrendGraph.X_Min = 0

            TrendGraph.AutosizeCHBX.Checked = formSettings.GraphAutosizeCHBX

            ' A negative saved interval index, meaning nothing was chosen, falls back to entry 4.
            If formSettings.XCMBOXIndex < 0 Then
                formSettings.XCMBOXIndex = 4
            End If

            TrendGraph.XXIntervalCMBOX.SelectedIndex = formSettings.XCMBOXIndex
            ' Clicking reset redraws the graph with the settings just applied.
            TrendGraph.ResetGraphBTN.PerformClick()

            Graphnumber.BringToFront()
            TrendGraph.BringToFront()

            Application.DoEvents()

        End If

        'DO THE SAME ALSO WHEN CHARGE MODE ON AND AUTOMATIC GAIN SWITCHING ON? yes
        If DisplayMode = 2 And (MeasureMode = 2 Or MeasureMode = 3) Then

            Number.Visible = False
            EnergyFitChart.Visible = True
            TrendGraph.Visible = False
            Graphnumber.Visible = True
            NeedleGraph1.Visible = False

            EnergyFitChart.AutosizeCHBX.Checked = formSettings.EnergyGraphAutosizeCHBX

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

            TableLayoutPanel1.SetCellPosition(StatisticsCTRL1, New TableLayoutPanelCellPosition(1, 0))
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

    Private Sub TimerAcquisition_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerAcquisition.Tick

        Control.CheckForIllegalCrossThreadCalls = False

        ' UpdateDisplay runs through Invoke on the form's thread, and the tick waits until it has
        ' finished.
        Me.Invoke(Sub() UpdateDisplay())

    End Sub

    Private Sub UpdateDisplay()

        'Update area CONTROL ON STAT
        StatisticsCTRL1.Area = _area

        ' Water flow is passed to the flux meter and the logger on every tick, before any alarm
        ' check, so FluxAlarm below reflects this tick.
        FluxMeter.Value = CalorimetroSamples1.LSEC

        DataLogging1.WaterFlux = CalorimetroSamples1.LSEC

        ' The alarm checks go in the order overflow, cooling, cover, flux. The first one that
        ' applies ends the tick, so the later checks and the sample are skipped. The logger's
        ' alarm flags are cleared only on a tick that passes all four.
        If CalorimetroSamples1.Overflow = True Then

            Number.NumericValueLBL.Text = "-----"
            Graphnumber.NumValueLBL.Text = "-----"

            ' While the reading is invalid the slide is set to 9999999 and both numeric labels
            ' show dashes.
            Number.NumericSlideVal = 9999999

            StatisticsCTRL1.OverflowLBL.Text = "OVERFLOW!!"
            StatisticsCTRL1.OverflowLBL.Visible = True

            StatisticsCTRL1.OverflowLBL.BringToFront()

            DataLogging1.OverFlowAlarm = True

            Application.DoEvents()

            Exit Sub

        End If

        If CalorimetroSamples1.Cool = True Then

            Number.NumericValueLBL.Text = "-----"
            Graphnumber.NumValueLBL.Text = "-----"

            Number.NumericSlideVal = 9999999

            ' Shown before its text changes: Mono's text layout crashes wrapping this text in the
            ' hidden label's small size.
            StatisticsCTRL1.OverflowLBL.Visible = True
            StatisticsCTRL1.OverflowLBL.Text = "COOL HEAD!!"
            StatisticsCTRL1.OverflowLBL.ForeColor = Color.Red
            StatisticsCTRL1.OverflowLBL.BringToFront()

            PanelCOOL.Visible = True
            COOL_LBL.Visible = True
            FluxLOW_LBL.Visible = False
            PanelCOOL.BringToFront()

            DataLogging1.CoolAlarm = True
            Application.DoEvents()
            Exit Sub

        End If

        ' When CoverOpen is False, the cover notice is shown and the tabs are disabled until a
        ' later tick finds it True.
        If CalorimetroSamples1.CoverOpen = False Then

            MainTabCTRL.Enabled = False

            OpenCoverForm.Visible = True
            OpenCoverForm.BringToFront()

            Application.DoEvents()

            Exit Sub
        Else
            OpenCoverForm.Visible = False
        End If

        'check on flux
        If FluxMeter.FluxAlarm = True Then

            MainTabCTRL.Enabled = False

            PanelCOOL.Visible = True
            FluxLOW_LBL.Visible = True
            COOL_LBL.Visible = False
            PanelCOOL.BringToFront()
            Application.DoEvents()
            Exit Sub

        Else
            ' All-clear path: controls are re-enabled, both panels and notices are hidden, alarms
            ' are cleared, and the current format is pushed to every display.
            PanelCOOL.Visible = False

            MainTabCTRL.Enabled = True

            OpenCoverForm.Visible = False
            PanelCOOL.Visible = False

            Application.DoEvents()

            DataLogging1.OverFlowAlarm = False
            DataLogging1.CoolAlarm = False

            StatisticsCTRL1.OverflowLBL.Visible = False

            If Not Number Is Nothing Then
                Number.Precision = Decimals
            End If

            If Not Graphnumber Is Nothing Then
                Graphnumber.Precision = Decimals
            End If

            If Not NeedleGraph1 Is Nothing Then
                NeedleGraph1.Precision = Decimals
            End If

            If Not TrendGraph Is Nothing Then
                TrendGraph.Precision = Decimals
            End If

            If Not DataLogging1 Is Nothing Then

                DataLogging1.Precision = Decimals

                If Termi Then
                    DataLogging1.Temperature = CalorimetroSamples1.Temperature
                Else
                    ' Without a thermometer, -999 is logged in place of a temperature.
                    DataLogging1.Temperature = -999
                End If

                DataLogging1.Gain = Gain

            End If

            '***********************************************************
            ' TEMPERATURE
            '***********************************************************

            If Termi = True Then
                Thermo2.Value = CalorimetroSamples1.Temperature
                TrendGraph.Temp = CalorimetroSamples1.Temperature
            End If

            'check for the correct number of decimal place to show expecially for the low range
            CheckDecimals()

            '***********************************************************
            ' NORMAL MODE
            '***********************************************************

            If MeasureMode = 1 Then

                Dim DoStore As Boolean = False

                ' The raw sample is scaled by the factor and divided by the area. For example, 3 W
                ' with factor 1 and area 0.5 gives 6 per cm2, and with no area (_area 1) it gives
                ' 3.
                Dim Sample As Double = CalorimetroSamples1.Sample * MultiplyFactor / _area

                ' An AverageVal between 0 and 99 collects samples until AverageListCount are held.
                ' The tick that adds the last one stores their mean and empties the list. With a
                ' count of 4, the displays change every fourth tick. Any other nonzero AverageVal
                ' stores nothing.
                If AverageVal > 0.0 And AverageVal <= 99.0 And AverageList.Count < AverageListCount Then
                    AverageList.Add(Sample)
                End If

                If AverageVal > 0.0 And AverageVal <= 99.0 And AverageList.Count = AverageListCount Then
                    SampleDEF = AverageList.Average
                    AverageList.Clear()
                    DoStore = True
                End If

                'here a correction can be made
                If AverageVal = 0.0 Then
                    SampleDEF = Sample
                    DoStore = True
                End If

                If DoStore = True Then

                    'flussimetro
                    FluxMeter.Power = SampleDEF

                    ' Only the visible display receives the value, and the trend mode also keeps
                    ' Number current. With DisplayMode 4 no branch runs, so neither the displays
                    ' nor the logger receive this sample.
                    If DisplayMode = 1 Then
                        Number.NumericValue = SampleDEF
                        DataLogging1.Sample = SampleDEF
                        Number.NumericSlideVal = SampleDEF * _SlideMultFact
                    ElseIf DisplayMode = 2 Then
                        TrendGraph.Sample = SampleDEF
                        Graphnumber.NumericValue = SampleDEF
                        Number.NumericValue = SampleDEF

                        DataLogging1.Sample = SampleDEF

                    ElseIf DisplayMode = 3 And MeasureMode = 1 Then
                        ' The needle's value is indexed by SampleMultiplyFactor converted to an
                        ' integer.
                        NeedleGraph1.NeedleValue(CInt(SampleMultiplyFactor)) = SampleDEF
                        DataLogging1.Sample = SampleDEF
                    End If

                End If

                ' Statistics take the format, temperature and gain on every tick in mode 1,
                ' including ticks that store no sample.
                If Not StatisticsCTRL1 Is Nothing Then
                    StatisticsCTRL1.Precision = Decimals
                    If Termi Then
                        StatisticsCTRL1.Temperature = CalorimetroSamples1.Temperature
                    Else
                        StatisticsCTRL1.Temperature = -999
                    End If
                    StatisticsCTRL1.Gain = Gain
                End If

                Application.DoEvents()

            End If

        End If

    End Sub

    Private Sub PowerCHBX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PowerCHBX.Click

        ' Clicking Power always leaves it checked, as the only quantity offered.
        PowerCHBX.CheckState = CheckState.Checked

    End Sub

#End Region

#Region "AREA SELECTION AND MULTIFACTOR"

    Private Sub BeamCircularCHBX_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BeamCircularCHBX.CheckedChanged

        ' Checking circular unchecks rectangular. If rectangular was checked, its handler removes
        ' "/cm2" and clears the area, and AreaDensity(True) below adds the suffix back, so it
        ' appears only once. The diameter is in mm and the area in cm2. For example, 10 mm gives a
        ' radius of 0.5 cm and an area of 0.7854.
        If BeamCircularCHBX.CheckState = CheckState.Checked Then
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

            Dim r As Double
            If Not String.IsNullOrWhiteSpace(BeamCircDiamTXT.Text) AndAlso Double.TryParse(BeamCircDiamTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture, r) Then
                r = r / 2
                Dim areaval As Double = Math.PI * (r / 10) * (r / 10)
                ' Writing the area raises BeamAreaTXT_TextChanged, which sets _area and rescales
                ' the maxima.
                BeamAreaTXT.Text = areaval.ToString("#0.0000")
            End If
            AreaDensity(True)
        Else
            DiamLBL.Enabled = False
            BeamCircDiamTXT.Enabled = False
            BeamAreaTXT.Enabled = False
            ' Clearing the area makes BeamAreaTXT_TextChanged set _area back to 1.
            BeamAreaTXT.Clear()
            AreaLBL.Enabled = False
            cm2LBL.Enabled = False
            AreaDensity(False)
        End If

    End Sub

    Private Sub BeamRectCHBX_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BeamRectCHBX.CheckedChanged

        ' Mirrors the circular handler. Width and length in mm are divided by 10 to give cm, so 20
        ' mm × 5 mm gives 2 × 0.5 = 1.0000 cm2.
        If BeamRectCHBX.CheckState = CheckState.Checked Then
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

            Dim x, y As Double
            If Not String.IsNullOrWhiteSpace(BeamRectLengthTXT.Text) And Not String.IsNullOrWhiteSpace(BeamRectWidthTXT.Text) AndAlso Double.TryParse(BeamRectWidthTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture, x) AndAlso Double.TryParse(BeamRectLengthTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture, y) Then
                Dim areaval As Double = (x / 10) * (y / 10)
                BeamAreaTXT.Text = areaval.ToString("#0.0000")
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

    Private Sub BeamTXTs_keypress(sender As Object, e As KeyPressEventArgs) Handles BeamCircDiamTXT.KeyPress, BeamRectLengthTXT.KeyPress, BeamRectWidthTXT.KeyPress

        ' A True result from onlyNumbers marks the key handled, so the character is not entered
        ' and an error is shown.
        e.Handled = onlyNumbers(e.KeyChar)

        If (e.Handled = True) Then
            MessageBox.Show("Character typed is not a number", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

    End Sub

    Private Sub BeamCircDiamTXT_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BeamCircDiamTXT.TextChanged

        Dim r As Double
        Dim areaval As Double

        If (BeamCircularCHBX.CheckState = CheckState.Checked And Not String.IsNullOrWhiteSpace(BeamCircDiamTXT.Text)) Then

            If Not Double.TryParse(BeamCircDiamTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture, r) Then
                Exit Sub
            End If
            r = r / 2

            ' The limit is on the radius, 0.01 to 99 mm, which is a diameter of 0.02 to 198 mm. An
            ' invalid value is replaced by "2", which raises this handler again and gives π × 0.1²
            ' = 0.0314 cm2. Text that does not parse is left without updating the area.
            If (r < 0.01 Or r > 99) Then
                MessageBox.Show("Diameter value must be between 0.02mm and 198mm", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                BeamCircDiamTXT.Text = "2"
                Exit Sub
            End If

            areaval = Math.PI * (r / 10) * (r / 10)
            BeamAreaTXT.Text = areaval.ToString("#0.0000")

        End If

        ' An empty diameter clears the area, so _area returns to 1.
        If (BeamCircularCHBX.CheckState = CheckState.Checked And String.IsNullOrWhiteSpace(BeamCircDiamTXT.Text)) Then
            BeamAreaTXT.Clear()
        End If

    End Sub

    Private Sub BeamRectLengthTXT_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BeamRectWidthTXT.TextChanged, BeamRectLengthTXT.TextChanged

        Dim x As Double
        Dim y As Double
        Dim areaval As Double

        If (BeamRectCHBX.CheckState = CheckState.Checked And Not String.IsNullOrWhiteSpace(BeamRectLengthTXT.Text) And Not String.IsNullOrWhiteSpace(BeamRectWidthTXT.Text)) Then

            If Not Double.TryParse(BeamRectWidthTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture, x) OrElse Not Double.TryParse(BeamRectLengthTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture, y) Then
                Exit Sub
            End If

            ' Each side must be 0.01 to 99 mm. Resetting both to "2" raises this handler again,
            ' which ends with an area of 0.2 × 0.2 = 0.0400 cm2.
            If (x < 0.01 Or x > 99 Or y < 0.01 Or y > 99) Then
                MessageBox.Show("Width and Length values must be between 0.01mm and 99mm", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                BeamRectWidthTXT.Text = "2"
                BeamRectLengthTXT.Text = "2"
                Exit Sub
            End If

            areaval = (x / 10) * (y / 10)
            BeamAreaTXT.Text = areaval.ToString("#0.0000")

        End If

        ' If either side is empty the area is cleared, so _area returns to 1.
        If (BeamRectCHBX.CheckState = CheckState.Checked And (String.IsNullOrWhiteSpace(BeamRectLengthTXT.Text) Or String.IsNullOrWhiteSpace(BeamRectWidthTXT.Text))) Then
            BeamAreaTXT.Clear()
        End If

    End Sub

    ''' <summary>
    ''' True appends "/cm2". False strips the last four characters whatever they are, so a False
    ''' call must follow a True call. The exclusive check-box handlers keep that order.
    ''' </summary>
    Public Sub AreaDensity(ByVal Activate As Boolean)

        If Activate = True Then
            MeasureUnit += "/cm2"
        Else
            MeasureUnit = MeasureUnit.Remove(MeasureUnit.Length - 4)
        End If

    End Sub

    Private Sub BeamAreaTXT_TextChanged(sender As Object, e As EventArgs) Handles BeamAreaTXT.TextChanged
        ' Readings and display maxima are divided by _area: the power density while an area is
        ' given, the power (area 1) without one.
        If Not String.IsNullOrEmpty(BeamAreaTXT.Text) Then
            _area = Double.Parse(BeamAreaTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture)
        Else
            _area = 1
        End If
        ' Each new area value immediately rescales every display maximum through
        ' SetCTRLSMaxRanges.
        SetCTRLSMaxRanges()
    End Sub

    Private Sub MulFactorTXT_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MulFactorTXT.KeyPress

        ' onlyNumbers2 decides which keys reach the box. Enter (code 13) commits the value.
        e.Handled = onlyNumbers2(e.KeyChar)

        If Asc(e.KeyChar) = 13 Then

            Dim tempone As Double

            Try
                tempone = Double.Parse(MulFactorTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture)
            Catch ex As Exception
                MessageBox.Show("Not a valid number", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try

            tempone = Double.Parse(MulFactorTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture)

            ' Only a factor above zero is accepted. Zero or a negative value leaves MultiplyFactor
            ' unchanged and shows an error.
            If tempone > 0 Then
                ChangeMulFactor(Double.Parse(MulFactorTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture))
            Else
                MessageBox.Show("Multiply factor must be greater than 0", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If


        End If

    End Sub

    Public Sub ChangeMulFactor(ByVal MulFactor As Double)

        MultiplyFactor = MulFactor

        ' Any factor other than 1 turns the label orange and shows its value, so a scaled reading
        ' is visible at a glance.
        If MulFactor <> 1.0 Then
            MulFactorLBL.BackColor = Color.FromArgb(247, 156, 66)
            MulFactorLBL.Text = "Scale Factor = " & MultiplyFactor
        Else
            MulFactorLBL.BackColor = Color.LightSteelBlue
            MulFactorLBL.Text = "Scale Factor = 1"
        End If

        ' The maxima are recomputed because each one includes MultiplyFactor.
        SetCTRLSMaxRanges()

    End Sub

#End Region

#Region "LIMITS SETUP"

    '*********************************************************************************************************************

    Private Sub SetLimitsCHBX_CheckedChanged(sender As Object, e As EventArgs) Handles SetLimitsCHBX.CheckedChanged

        ' When the box is checked, fresh limits are read and applied only if the maximum exceeds
        ' the minimum. When it is unchecked, the stored limits are passed again unchanged.
        If SetLimitsCHBX.Checked = True Then
            GetProcessLimits()
            If ProcessMax > ProcessMin And ProcessMin < ProcessMax Then
                SetProcessLimits(ProcessMax, ProcessMin, False)
            End If
        Else
            SetProcessLimits(ProcessMax, ProcessMin, False)
        End If

    End Sub

#End Region


End Class
