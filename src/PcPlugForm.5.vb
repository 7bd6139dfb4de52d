' Turns the main window's text fields, check boxes and buttons into settings, and pushes them into
' the display, statistics and logging controls. Typed hours, minutes and seconds are checked,
' carried over and stored in shared fields: the logging sampling rate in milliseconds, and the
' timed-log and statistics durations in seconds. Each handler that sends a serial command first
' calls StopReadingData and calls StartReadingData afterwards, so acquisition pauses while the
' meter is addressed. Several groups of check boxes behave as radio groups. The captions "SAVE..."
' and "STOP" on the save buttons act as the start/stop state.
Imports System.Threading

Partial Public Class PcPlugForm
    Inherits System.Windows.Forms.Form

    'containers and variables declaration

    Public Sub ChangeMulFactor(ByVal MulFactor As Double)
        ' MultiplyFactor is stored before the gain and range recalculation below runs, and any
        ' factor other than 1 turns the label orange so a scaled reading stands out.
        MultiplyFactor = MulFactor
        If MulFactor <> 1 Then
            MulFactorLBL.BackColor = Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(156, Byte), Integer), CType(CType(66, Byte), Integer))
            MulFactorLBL.Text = "Scale Factor = " & MultiplyFactor
        Else
            MulFactorLBL.BackColor = Color.LightSteelBlue
            MulFactorLBL.Text = "Scale Factor = 1"
        End If
        ' DataLogging1 keeps its own copy of the factor, so it must be set here as well as in the
        ' form field.
        DataLogging1.MultiplyFactor = MultiplyFactor ' it has to be updated
        SetGainsOnMeasureMode()
        SetCTRLSMaxRanges()
    End Sub

    Private Sub SetLimitsCHBX_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetLimitsCHBX.CheckedChanged
        If SetLimitsCHBX.Checked Then
            ' Re-reads both limit boxes each time the box is checked, so limits typed while it was
            ' unchecked take effect now.
            GetProcessLimits()
            ' Both halves test the same thing: limits apply only when max is strictly above min.
            If ProcessMax > ProcessMin And ProcessMin < ProcessMax Then
                SetProcessLimits(ProcessMax, ProcessMin, False)
            End If
        Else
            ' With the box unchecked, SetProcessLimits takes its Else branch and only switches the
            ' limits off; the numbers passed in are not applied.
            SetProcessLimits(ProcessMax, ProcessMin, False)
        End If
    End Sub

    Private Sub LimitsMaxTXT_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles LimitsMINTXT.KeyPress, LimitsMaxTXT.KeyPress
        ' onlyNumbers decides which keys are suppressed, and the Enter test below runs whether or
        ' not the key was suppressed.
        e.Handled = onlyNumbers(e.KeyChar)
        If e.Handled Then
            'nothing
        End If
        If Asc(e.KeyChar) = Keys.Enter Then
            GetProcessLimits()
            If ProcessMax > ProcessMin And ProcessMin < ProcessMax Then
                ' Passes True for LimitsChanged because the values were just typed, whereas the
                ' check box path passes False.
                SetProcessLimits(ProcessMax, ProcessMin, True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills ProcessMax and ProcessMin from the two boxes in the current culture's number format,
    ''' and treats an empty box as 0. With an empty Min box and 5 in Max, the limits become 5 and 0.
    ''' </summary>
    Private Sub GetProcessLimits()
        If Not String.IsNullOrWhiteSpace(LimitsMaxTXT.Text) Then
            ProcessMax = Double.Parse(LimitsMaxTXT.Text, Globalization.NumberStyles.Any, Globalization.CultureInfo.CurrentCulture)
        Else
            ProcessMax = 0
        End If
        If Not String.IsNullOrWhiteSpace(LimitsMINTXT.Text) Then
            ProcessMin = Double.Parse(LimitsMINTXT.Text, Globalization.NumberStyles.Any, Globalization.CultureInfo.CurrentCulture)
        Else
            ProcessMin = 0
        End If
    End Sub

    ''' <summary>
    ''' Whether limits apply is decided by SetLimitsCHBX, not by the arguments. When it is
    ''' unchecked, only the active flags and the limit lines are switched off, and the stored limit
    ''' values stay in the controls.
    ''' </summary>
    Public Sub SetProcessLimits(ByVal LimitMax As Double, ByVal LimitMin As Double, ByVal LimitsChanged As Boolean)
        If SetLimitsCHBX.Checked Then
            TrendGraph.ProcessLimitsActive = True
            TrendGraph.ProcessLimitMax = LimitMax
            TrendGraph.ProcessLimitMin = LimitMin
            TrendGraph.LimitsChanged = LimitsChanged
            EnergyFitChart.ProcessLimitsActive = True
            EnergyFitChart.ProcessLimitMax = LimitMax
            EnergyFitChart.ProcessLimitMin = LimitMin
            EnergyFitChart.LimitsChanged = LimitsChanged
            DataLogging1.ProcessActive = True
            DataLogging1.ProcessLimitMax = LimitMax
            DataLogging1.ProcessLimitMin = LimitMin
            Number.ProcessMax = LimitMax
            Number.ProcessMin = LimitMin
            Number.ProcessActive = True
            Number.ProcessMinLine.Visible = True
            Number.ProcessMaxLine.Visible = True
        Else
            TrendGraph.ProcessLimitsActive = False
            EnergyFitChart.ProcessLimitsActive = False
            DataLogging1.ProcessActive = False
            Number.ProcessActive = False
            Number.ProcessMinLine.Visible = False
            Number.ProcessMaxLine.Visible = False
        End If
        ' Runs in both branches, so the energy/fit chart redraws its limits whether they were just
        ' turned on or off.
        EnergyFitChart.SetLimits()
    End Sub

    Private Sub Log_CTRLS_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles LogHoursTXT.KeyPress, LogMinutesTXT.KeyPress
        ' IsNumeric lets digits through to the box. Control keys such as Backspace also reach it,
        ' except Enter, which computes the rate and is then swallowed. Every other key is blocked.
        If Not IsNumeric(e.KeyChar) Then
            If Char.IsControl(e.KeyChar) Then
                If e.KeyChar = ChrW(Keys.Enter) Then
                    CalcSampling()
                    e.Handled = True
                End If
                Exit Sub
            End If
            e.Handled = True
            sender.focus()

            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Unlike the minutes and hours boxes, the seconds box goes through onlyNumbers, so it can
    ''' accept a fractional value such as 0.5.
    ''' </summary>
    Private Sub LogSecondsTXT_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles LogSecondsTXT.KeyPress
        e.Handled = onlyNumbers(e.KeyChar)

        If e.Handled Then
            'nothing
        ElseIf Asc(e.KeyChar) = Keys.Enter Then
            If Not String.IsNullOrWhiteSpace(LogSecondsTXT.Text) Then
                Dim temp As Double = Double.Parse(LogSecondsTXT.Text, Globalization.NumberStyles.Any, Globalization.CultureInfo.CurrentCulture)
                ' The 0.25 s floor is enforced here and on Save; Enter in the other sampling
                ' fields accepts smaller values.
                If temp < 0.25 Then
                    MessageBox.Show("Minimum logging time is 0.25 s ", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    LogSecondsTXT.Clear()
                Else
                    CalcSampling()
                End If
            End If
        End If
    End Sub

    Private LogSamplingValid As Boolean
    Private LogTimedDurationValid As Boolean

    ''' <summary>
    ''' Builds LogSamplingRate in milliseconds from the three boxes and carries seconds over into
    ''' minutes and minutes over into hours. For example, 0 h, 0 min and 75.5 s gives 75 s plus 500
    ''' ms, carries to 1 min 15 s and yields (60+15)*1000+500 = 75500 ms. LogSamplingValid ends True
    ''' only on the success branch.
    ''' </summary>
    Private Sub CalcSampling()
        ' Cleared first, so a stale success from an earlier call can never let SaveLogBTN_Click go
        ' ahead.
        LogSamplingValid = False
        If Not String.IsNullOrWhiteSpace(LogSecondsTXT.Text) And Not String.IsNullOrWhiteSpace(LogMinutesTXT.Text) And Not String.IsNullOrWhiteSpace(LogHoursTXT.Text) Then
            Dim TempInt16 As Double = Double.Parse(LogSecondsTXT.Text, Globalization.NumberStyles.Any, Globalization.CultureInfo.CurrentCulture)
            Dim TempSeconds As Integer = Math.Truncate(TempInt16)
            ' Only the seconds box keeps a fraction. Storing it in an Integer rounds it to whole
            ' milliseconds.
            Dim TempMilliSec As Integer = (TempInt16 - TempSeconds) * 1000
            Dim TempMin As Integer = Convert.ToInt16(LogMinutesTXT.Text)
            Dim TempHours As Integer = Convert.ToInt16(LogHoursTXT.Text)
            ' The test is strictly greater than 60, so a value of exactly 60 stays in the seconds
            ' box and is not carried.
            If TempSeconds > 60 Then
                TempMin = TempMin + Int(TempSeconds / 60)
                TempSeconds = TempSeconds Mod 60
                LogMinutesTXT.Text = TempMin.ToString("#00")
                LogSecondsTXT.Text = TempSeconds.ToString("#00")
            End If
            If TempMin > 60 Then
                TempHours = TempHours + Int(TempMin / 60)
                TempMin = TempMin Mod 60
                LogHoursTXT.Text = TempHours.ToString("#00")
                LogMinutesTXT.Text = TempMin.ToString("#00")
                LogSecondsTXT.Text = TempSeconds.ToString("#00")
            End If
            ' After carrying, 3 or more hours is refused. The boxes are reset to 00:00:10 while
            ' LogSamplingRate keeps its previous value.
            If TempHours > 2 Then
                MessageBox.Show("Sampling rate exceeds maximum allowed of 2 hrs total", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                LogHoursTXT.Text = "00"
                LogMinutesTXT.Text = "00"
                LogSecondsTXT.Text = "10"
            Else
                LogSamplingRate = (TempHours * 3600 + TempMin * 60 + TempSeconds) * 1000 + TempMilliSec 'convert to ms
                LogSamplingValid = True
            End If
        Else
            MessageBox.Show("Please complete all sampling rate fields", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Private Sub SaveLogBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveLogBTN.Click
        ' The button caption is the state: "SAVE..." starts logging, and any other caption, such
        ' as "STOP", stops it.
        If String.Compare(sender.text, "SAVE...") = 0 Then
            CalcSampling() ' calculate sampling rate from input data in GUI
            If Not LogSamplingValid Then Exit Sub
            ' LogSamplingRate is in milliseconds, so 250 is the 0.25 s floor. A valid total from
            ' CalcSampling, such as 0.1 s giving 100, is still refused here.
            If LogSamplingRate < 250 Then
                MessageBox.Show("Minimum logging time is 0.25 s ", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            If LogTimedCHBX.CheckState = CheckState.Checked Then
                CalcLogTimedDuration()  'calculate the time window for logging according to hours mintues and seconds
                If Not LogTimedDurationValid Then Exit Sub
                ' LogSamplingRate is in ms and LogTimedDuration in seconds, hence the /1000. The
                ' rate used here comes from the CalcSampling call above.
                If LogSamplingRate / 1000 > LogTimedDuration Then   ' if logging timewindow less then sampling rate
                    MessageBox.Show("ERROR! Time window for logging is smaller then sampling rate!", "ERROR!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
            Else
                ' Zero marks an untimed log. StartLogging also checks the box itself before
                ' passing a duration on.
                LogTimedDuration = 0
            End If
            StartLogging(LogSamplingRate, LogTimedDuration)
        Else
            StopLogging()
        End If
    End Sub

    ''' <summary>
    ''' The three timed-duration boxes can be edited only while timed logging is chosen.
    ''' </summary>
    Private Sub LogTimedCHBX_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LogTimedCHBX.CheckedChanged
        If LogTimedCHBX.CheckState = CheckState.Checked Then
            TDLogHoursTXT.Enabled = True
            TDLogMinutesTXT.Enabled = True
            TDLogSecondsTXT.Enabled = True
        Else
            TDLogHoursTXT.Enabled = False
            TDLogMinutesTXT.Enabled = False
            TDLogSecondsTXT.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Applies the same key rules as the sampling boxes. Enter runs CalcLogTimedDuration only, so
    ''' the result is used on Save.
    ''' </summary>
    Private Sub LogTimed_CTRLS_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TDLogSecondsTXT.KeyPress, TDLogHoursTXT.KeyPress, TDLogMinutesTXT.KeyPress

        If Not IsNumeric(e.KeyChar) Then
            If Char.IsControl(e.KeyChar) Then
                If e.KeyChar = ChrW(Keys.Enter) Then
                    CalcLogTimedDuration()
                    e.Handled = True
                End If
                Exit Sub
            End If
            e.Handled = True
            sender.focus()

            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Same carrying as CalcSampling, but in whole seconds with a 600-hour ceiling. For example, 0
    ''' h, 0 min and 130 s becomes 2 min 10 s and LogTimedDuration = 130. A box that is empty or not
    ''' a whole number leaves LogTimedDurationValid False.
    ''' </summary>
    Private Sub CalcLogTimedDuration()
        LogTimedDurationValid = False
        Dim TempSeconds As Integer
        Dim TempMin As Integer
        Dim TempHours As Integer
        If Not Integer.TryParse(TDLogSecondsTXT.Text, TempSeconds) OrElse Not Integer.TryParse(TDLogMinutesTXT.Text, TempMin) OrElse Not Integer.TryParse(TDLogHoursTXT.Text, TempHours) Then
            MessageBox.Show("Please complete all timed logging fields", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        If TempSeconds > 60 Then
            TempMin = TempMin + Int(TempSeconds / 60)
            TempSeconds = TempSeconds Mod 60
            TDLogMinutesTXT.Text = TempMin.ToString("#00")
            TDLogSecondsTXT.Text = TempSeconds.ToString("#00")
        End If
        If TempMin > 60 Then
            TempHours = TempHours + Int(TempMin / 60)
            TempMin = TempMin Mod 60
            TDLogHoursTXT.Text = TempHours.ToString("#00")
            TDLogMinutesTXT.Text = TempMin.ToString("#00")
            TDLogSecondsTXT.Text = TempSeconds.ToString("#00")
        End If
        If TempHours > 600 Then
            MessageBox.Show("Sampling rate exceeds maximum allowed of 600 hrs total", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            TDLogHoursTXT.Text = "00"
            TDLogMinutesTXT.Text = "00"
            TDLogSecondsTXT.Text = "10"
        Else
            LogTimedDuration = (TempHours * 3600 + TempMin * 60 + TempSeconds) ' convert to seconds
            LogTimedDurationValid = True
        End If
    End Sub

    ''' <summary>
    ''' The sample rate goes to DataLogging1 in milliseconds and the duration in seconds. Whether
    ''' the log is timed is read from LogTimedCHBX, not from the duration argument.
    ''' </summary>
    Public Sub StartLogging(ByVal LoggingSampleRate As Integer, ByVal TimedLogDuration As Integer)  ' the controls are disabled when saving starts and enabled when it stops.
        DataLogging1.SampleRate = LoggingSampleRate 'Pass SampleR(in milliseconds) ate to DataLogging part of the GUI
        If LogTimedCHBX.CheckState = CheckState.Checked Then
            DataLogging1.TimedDuration = TimedLogDuration 'Pass Duration to DataLogging part of the GUI (in seconds)
            DataLogging1.TimedLogFlag = True
        Else
            DataLogging1.TimedLogFlag = False
        End If
        Dim Wavelength As String = LambdaLBL.Text 'get the wavelenght label from the PC CARD
        ' The form's own Bounds are passed along with the head part number, the serial and the
        ' wavelength caption. The input controls lock only if Save reports that it started.
        Dim SaveStart As Boolean = DataLogging1.Save(HeadPN, HeadSerial, Wavelength, Bounds) 'Calls DataLogging save function

        If SaveStart Then
            LogHoursTXT.Enabled = False
            LogMinutesTXT.Enabled = False
            LogSecondsTXT.Enabled = False
            TDLogHoursTXT.Enabled = False
            TDLogMinutesTXT.Enabled = False
            TDLogSecondsTXT.Enabled = False
            SaveLogBTN.Text = "STOP"
            SavingLogBlinkingTimer.Enabled = True
            LogTimedCHBX.Enabled = False
            LogSavingLBL.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Undoes every control change made by StartLogging. The saving label is set back to the normal
    ''' colour so it is not left highlighted in the middle of a blink.
    ''' </summary>
    Public Sub StopLogging()
        DataLogging1.StopSave(False)
        LogHoursTXT.Enabled = True
        LogMinutesTXT.Enabled = True
        LogSecondsTXT.Enabled = True
        TDLogHoursTXT.Enabled = True
        TDLogMinutesTXT.Enabled = True
        TDLogSecondsTXT.Enabled = True
        SaveLogBTN.Text = "SAVE..."
        SavingLogBlinkingTimer.Enabled = False
        LogTimedCHBX.Enabled = True
        LogSavingLBL.BackColor = SystemColors.Control
        LogSavingLBL.Visible = False
    End Sub

    ''' <summary>
    ''' Each tick swaps the label between two colours, so the blink rate is the timer's interval.
    ''' </summary>
    Private Sub SavingLogBlinkingTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SavingLogBlinkingTimer.Tick
        If LogSavingLBL.BackColor = Color.LightSteelBlue Then
            LogSavingLBL.BackColor = SystemColors.Control
        Else
            LogSavingLBL.BackColor = Color.LightSteelBlue
        End If
    End Sub

    Private Sub LoadLoggedDataBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadLoggedDataBTN.Click
        If OpenLoggedDataDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            If OpenLoggedDataDialog.FileName <> "" Then ' if file name passed is not nothing
                ' A new viewer form is created for each file opened and shown without blocking the
                ' main window.
                LoggedDataForm = New LoadDataLogForm
                LoggedDataForm.LoggedDataFileName = OpenLoggedDataDialog.FileName
                LoggedDataForm.Show()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clicking the save button while its caption is "STOP" goes through StopLogging, so the
    ''' controls unlock as on a manual stop. The trend graph is then frozen on the logged data.
    ''' </summary>
    Private Sub TimedLogStopped()
        SaveLogBTN.PerformClick()
        TrendGraph.Freeze_CHBX.CheckState = CheckState.Checked
    End Sub

    Private Sub SetGraphForTimedLog(ByVal Timedduration As Integer)
        TrendGraph.SetGraphForTimedLog(Timedduration)
    End Sub

    Private Sub OffSetCHKBX_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OffSetCHKBX.CheckedChanged

        If OffSetCHKBX.CheckState = CheckState.Checked Then
            Offset(True)
        Else
            Offset(False)
        End If
    End Sub

    ''' <summary>
    ''' The offset is the current raw sample scaled as a displayed reading: divided by the beam area
    ''' and multiplied by both factors. For example, a sample of 0.5 with area 2 and both factors 1
    ''' gives 0.25. It is captured once and pushed to all four displays, and switching off sets each
    ''' to 0.
    ''' </summary>
    Public Sub Offset(ByVal OffsetActive As Boolean)
        If OffsetActive Then
            Graphnumber.OffsetLBL.Visible = True
            Graphnumber.OffSetMeasuLBL.Visible = True
            Graphnumber.OffSetValLBL.Visible = True
            Number.OffsetLBL.Visible = True
            Number.OffSetMeasuLBL.Visible = True
            Number.OffSetValLBL.Visible = True
            Number.OffsetVal = PcPlugSamples1.Sample / _area * MultiplyFactor * SampleMultiplyFactor
            Graphnumber.OffsetVal = PcPlugSamples1.Sample / _area * MultiplyFactor * SampleMultiplyFactor
            TrendGraph.OffsetVal = PcPlugSamples1.Sample / _area * MultiplyFactor * SampleMultiplyFactor
            StatisticsCTRL1.Offset = PcPlugSamples1.Sample / _area * MultiplyFactor * SampleMultiplyFactor
        Else
            Graphnumber.OffsetLBL.Visible = False
            Graphnumber.OffSetMeasuLBL.Visible = False
            Graphnumber.OffSetValLBL.Visible = False
            Number.OffsetLBL.Visible = False
            Number.OffSetMeasuLBL.Visible = False
            Number.OffSetValLBL.Visible = False
            Number.OffsetVal = 0
            Graphnumber.OffsetVal = 0
            TrendGraph.OffsetVal = 0
            StatisticsCTRL1.Offset = 0
        End If
    End Sub

    Private Sub ZeroADCBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZeroADCBTN.Click

        Dim Selection As Integer
        ' MessageBox.Show returns a DialogResult, stored as its numeric value: OK is 1 and Cancel
        ' is 2. Only OK zeroes the meter.
        Selection = MessageBox.Show("Do you really want to reset ADC?", "WARNING", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation)
        Select Case Selection
            Case 1
                ZeroADC()
            Case 2
                'nothing
        End Select
    End Sub

    Public Sub ZeroADC()
        Dim Previousstate As Boolean = False
        ' Reading stops before "*ZERO:" is sent, so no acquisition uses the serial line during
        ' zeroing.
        StopReadingData()
        ZeroingForm.Label1.Visible = True
        ZeroingForm.Label2.Visible = False
        ZeroingForm.Show()
        ' DoEvents lets ZeroingForm paint before Thread.Sleep blocks the UI thread.
        Application.DoEvents()
        Dim response As String = SendSerialCommand("*ZERO:")
        ' Waits 3.5 s on the UI thread after the zero command, and the window does not respond
        ' during that time.
        Thread.Sleep(3500)
        ' An offset taken before zeroing no longer matches the new zero, so it is dropped.
        ' Unchecking the box raises its CheckedChanged handler, which calls Offset(False) again.
        Offset(False)
        OffSetCHKBX.CheckState = CheckState.Unchecked
        ZeroingForm.Label1.Visible = False
        ZeroingForm.Label2.Visible = True
        Application.DoEvents()
        ' Keeps the second ZeroingForm label on screen for 1 s before reading resumes.
        Thread.Sleep(1000)
        ZeroingForm.Close()
        StartReadingData()
    End Sub

    ''' <summary>
    ''' Enter both computes the duration and applies it. Applying it also resets the statistics
    ''' display and values.
    ''' </summary>
    Private Sub StatDuration_CTRLS_Array_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles StatSecTXT.KeyPress, StatHoursTXT.KeyPress, StatMinTXT.KeyPress
        If Not IsNumeric(e.KeyChar) Then
            If Char.IsControl(e.KeyChar) Then
                If e.KeyChar = ChrW(Keys.Enter) Then
                    CalcStatDuration()
                    ChangeStatDuration(StatDuration)
                    e.Handled = True
                End If
                Exit Sub
            End If
            e.Handled = True
            sender.focus()

            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' An empty box counts as 0. Otherwise the carrying matches the logging boxes: for example, 0
    ''' h, 90 min and 0 s becomes 1 h 30 min and StatDuration = 5400. There is no upper limit.
    ''' </summary>
    Private Sub CalcStatDuration()
        Dim TempSeconds As Integer
        Dim TempMin As Integer
        Dim TempHours As Integer
        If Not Integer.TryParse(If(StatSecTXT.Text.Trim() = "", "0", StatSecTXT.Text), TempSeconds) OrElse Not Integer.TryParse(If(StatMinTXT.Text.Trim() = "", "0", StatMinTXT.Text), TempMin) OrElse Not Integer.TryParse(If(StatHoursTXT.Text.Trim() = "", "0", StatHoursTXT.Text), TempHours) Then
            MessageBox.Show("Please fill the statistics duration fields with whole numbers", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' On a parse error StatDuration keeps its old value, which the callers then pass to
            ' ChangeStatDuration.
            Exit Sub
        End If
        If TempSeconds > 60 Then
            TempMin = TempMin + Int(TempSeconds / 60)
            TempSeconds = TempSeconds Mod 60
            StatMinTXT.Text = TempMin.ToString("#00")
            StatSecTXT.Text = TempSeconds.ToString("#00")
        End If
        If TempMin > 60 Then
            TempHours = TempHours + Int(TempMin / 60)
            TempMin = TempMin Mod 60
            StatHoursTXT.Text = TempHours.ToString("#00")
            StatMinTXT.Text = TempMin.ToString("#00")
            StatSecTXT.Text = TempSeconds.ToString("#00")
        End If
        StatDuration = TempHours * 3600 + TempMin * 60 + TempSeconds ' convert to seconds
    End Sub

    Private Sub StatModeCMB_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StatModeCMB.SelectedIndexChanged
        Dim StatModeCMBItem As String = StatModeCMB.SelectedItem.ToString
        ' The item text must match one of these strings exactly. Any other text changes no mode,
        ' but the duration is still re-applied below.
        Select Case StatModeCMBItem
            Case "Off"
                ChangeStatMode(0)
            Case "Continuos"
                ChangeStatMode(1)
            Case "Repeated"
                ChangeStatMode(2)
            Case "Single"
                ChangeStatMode(3)
        End Select
        ' Recomputing and re-applying the duration resets the accumulated statistics whenever the
        ' mode changes.
        CalcStatDuration()
        ChangeStatDuration(StatDuration)
    End Sub

    Private Sub ResetStatBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResetStatBTN.Click
        CalcStatDuration()
        ChangeStatDuration(StatDuration)
    End Sub

    Private Sub StatSaveBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StatSaveBTN.Click
        ' As with logging, the button caption selects between starting and stopping a statistics
        ' save.
        If String.Compare(sender.text, "SAVE...") = 0 Then
            SaveStat()
        Else
            StopSaveStat()
        End If
    End Sub

    ''' <summary>
    ''' Any call clears the statistics gathered so far, even when the duration is unchanged.
    ''' </summary>
    Public Sub ChangeStatDuration(ByVal Duration As Integer)
        StatDuration = Duration
        StatisticsCTRL1.StatisticDuration = StatDuration
        StatisticsCTRL1.ResetDisplay()
        StatisticsCTRL1.ResetValues()
    End Sub

    Public Sub ChangeStatMode(ByVal Mode As Integer)
        StatMode = Mode
        StatisticsCTRL1.StatisticMode = StatMode
        ' Mode 0 is the "Off" item, for which saving is disabled.
        If Mode = 0 Then
            StatSaveBTN.Enabled = False
        Else
            StatSaveBTN.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Mirrors StartLogging. The controls that define the statistics lock only if
    ''' StatisticsCTRL1.Save reports that it started.
    ''' </summary>
    Public Sub SaveStat()
        Dim Wavelength As String = LambdaLBL.Text 'get the wavelenght label from the PC CARD
        Dim SaveStart As Boolean = StatisticsCTRL1.Save(HeadPN, HeadSerial, Wavelength)
        If SaveStart Then
            StatHoursTXT.Enabled = False
            StatMinTXT.Enabled = False
            StatSecTXT.Enabled = False
            StatModeCMB.Enabled = False
            StatSaveBTN.Text = "STOP"
            StatSavingLBL.Visible = True
            ToolStripSeparator4.Visible = True
            SavingStatBlinkingTimer.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Unlocks everything SaveStat locked and resets the blinking label to its normal colour.
    ''' </summary>
    Public Sub StopSaveStat()
        StatisticsCTRL1.StopSaving(False)
        StatHoursTXT.Enabled = True
        StatMinTXT.Enabled = True
        StatSecTXT.Enabled = True
        StatModeCMB.Enabled = True
        StatSaveBTN.Text = "SAVE..."
        SavingStatBlinkingTimer.Enabled = False
        StatSavingLBL.BackColor = SystemColors.Control
        ToolStripSeparator4.Visible = False
        StatSavingLBL.Visible = False
    End Sub

    Private Sub SavingStatBlinking_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SavingStatBlinkingTimer.Tick
        If StatSavingLBL.BackColor = Color.LightSteelBlue Then
            StatSavingLBL.BackColor = SystemColors.Control
        Else
            StatSavingLBL.BackColor = Color.LightSteelBlue
        End If
    End Sub

    Public Sub SaveFileStatDir(ByVal FileStatisticDirectory As String)
        SaveStatDir = FileStatisticDirectory
    End Sub

    ''' <summary>
    ''' Both boxes are cleared and then the clicked one is checked, so exactly one stays checked.
    ''' The sender's Name picks mode 0 (natural) or 1.
    ''' </summary>
    Private Sub AccAccCHBX_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AccAccCHBX.Click, AccNaturalCHBX.Click
        AccAccCHBX.CheckState = CheckState.Unchecked
        AccNaturalCHBX.CheckState = CheckState.Unchecked
        sender.checkstate = CheckState.Checked
        If sender.name = "AccNaturalCHBX" Then
            SetAccelerationMode(0)
        Else
            SetAccelerationMode(1) '1 is accelerated
        End If
    End Sub

    ''' <summary>
    ''' Acquisition is paused around the serial command. PowerAccelerationStatus is updated only
    ''' while MeasureMode is 1.
    ''' </summary>
    Private Sub SetAccelerationMode(ByVal AccelerationMode As Integer)
        StopReadingData()
        If AccelerationMode = 0 Then    ' natural
            SendSerialCommand("*SLOW:")
            AccStatusLBL.Text = "Response Time: NATURAL"
            AccStatusLBL.BackColor = Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(156, Byte), Integer), CType(CType(66, Byte), Integer))
            If MeasureMode = 1 Then PowerAccelerationStatus = False  ' it's integral and sent to GRAPH AND NUMBER CLASS var "Poweraccelerationstatus" 
        Else
            SendSerialCommand("*FAST:")
            AccStatusLBL.Text = "Response Time: ACCELERATED"
            AccStatusLBL.BackColor = Color.LightSteelBlue
            If MeasureMode = 1 Then PowerAccelerationStatus = True ' it's fast and sent to GRAPH AND NUMBER CLASS var "Poweraccelerationstatus" 
        End If
        StartReadingData()
    End Sub

    ''' <summary>
    ''' Only slots whose coefficient is non-zero get a caption and are enabled. A zero slot leaves
    ''' its button as it already was. LambdaCoeffArray and LambdaNamesArray are read at indexes 0 to
    ''' 4.
    ''' </summary>
    Private Sub SetLambdaSlideMenu()
        If LambdaCoeffArray(0) <> 0 Then
            EditLambdaFormStruct.L1_BTN.Text = LambdaNamesArray(0)
            EditLambdaFormStruct.L1_BTN.Enabled = True
        End If
        If LambdaCoeffArray(1) <> 0 Then
            EditLambdaFormStruct.L2_BTN.Text = LambdaNamesArray(1)
            EditLambdaFormStruct.L2_BTN.Enabled = True
        End If
        If LambdaCoeffArray(2) <> 0 Then
            EditLambdaFormStruct.L3_BTN.Text = LambdaNamesArray(2)
            EditLambdaFormStruct.L3_BTN.Enabled = True
        End If
        If LambdaCoeffArray(3) <> 0 Then
            EditLambdaFormStruct.L4_BTN.Text = LambdaNamesArray(3)
            EditLambdaFormStruct.L4_BTN.Enabled = True
        End If
        If LambdaCoeffArray(4) <> 0 Then
            EditLambdaFormStruct.L5_BTN.Text = LambdaNamesArray(4)
            EditLambdaFormStruct.L5_BTN.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Any exception thrown while selecting ends the selection silently, and the steps after the
    ''' point where it was thrown do not run.
    ''' </summary>
    Private Sub LambdaTextChanged(ByVal LambdaValue As String)
        Try
            LambdaSelected(LambdaValue)
        Catch ex As Exception
            'nothing to do if the conversion has been wrong

        End Try
    End Sub

    Private Sub LambdaSelected(ByVal Lambda As String)
        ' IndexOf needs an exact, case-sensitive match. An unknown name turns the panel red and
        ' leaves the command, the label and the stored setting untouched. Indexes
        ' above 4 also send nothing.
        Dim Index As Integer = Array.IndexOf(LambdaNamesArray, Lambda)
        If Index < 0 Then
            CustomPanel4.BackColor = Color.Red
            CustomPanel4.BackColor2 = Color.Red
            LambdaTXT.BackColor = Color.Red
            CustomPanel4.Invalidate()
            Exit Sub
        Else
            CustomPanel4.BackColor = Color.LightSteelBlue
            CustomPanel4.BackColor2 = Color.LightSteelBlue
            LambdaTXT.BackColor = Color.LightSteelBlue
            CustomPanel4.Invalidate()
        End If
        ' Reading pauses only once the name is known. Index 0 to 4 sends the matching *SETLAMn:
        ' command, with n one higher than the index.
        StopReadingData()
        Select Case Index
            Case 0
                SendSerialCommand("*SETLAM1:")
            Case 1
                SendSerialCommand("*SETLAM2:")
            Case 2
                SendSerialCommand("*SETLAM3:")
            Case 3
                SendSerialCommand("*SETLAM4:")
            Case 4
                SendSerialCommand("*SETLAM5:")
        End Select
        ' The label set here is the wavelength that StartLogging and SaveStat write with saved
        ' data. The choice is also stored in formSettings.
        LambdaLBL.Text = Lambda
        LambdaTXT.Text = "Wavelength: " & Lambda
        formSettings.SelectedLambda = Lambda
        StartReadingData()
    End Sub

    Private Sub SelectLambdaBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectLambdaBTN.Click
        EditLambdaFormStruct.ShowDialog()
    End Sub

    Private Sub EEPROMBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EEPROMBTN.Click
        ' EEPROMForm opens only when the password dialog returns OK. Any other result does
        ' nothing.
        Dim Selection As System.Windows.Forms.DialogResult = EEPROM_PW.ShowDialog
        Select Case Selection
            Case Windows.Forms.DialogResult.OK
                EEPROMForm.ShowDialog()
        End Select
    End Sub

    Private Sub NumberCHKBX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrendCHKBX.Click, BarsCHKBX.Click, NumberCHKBX.Click, NeedleCHKBX.Click
        ' The four boxes act as a radio group; the clicked one's Name picks display mode 1 to 4.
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

    Private Sub PowerCHBX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PowerCHBX.Click, EnergyCHBX.Click, FitCHBX.Click
        ' A radio group as the display boxes: the clicked one's Name picks the measure mode.
        PowerCHBX.CheckState = CheckState.Unchecked
        EnergyCHBX.CheckState = CheckState.Unchecked
        FitCHBX.CheckState = CheckState.Unchecked
        sender.checkstate = CheckState.Checked
        Select Case sender.name
            Case "PowerCHBX"
                ChangeMeasureMode(1)
            Case "EnergyCHBX"
                ChangeMeasureMode(2)
            Case "FitCHBX"
                ChangeMeasureMode(3)
        End Select
    End Sub

    Private Sub Range_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Range1.Click, Range100.Click
        ' The range is the meter's (*X1D:); a click leaves the meter's range checked.
        SetGainRanges()
    End Sub

    Private Sub MulFactorTXT_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles MulFactorTXT.KeyPress
        ' The Enter test below runs even if onlyNumbers2 suppresses the key.
        e.Handled = onlyNumbers2(e.KeyChar)
        ' Enter applies the factor; zero and negative values are refused.
        If Asc(e.KeyChar) = 13 Then
            Dim tempone As Double
            Try
                ' The text is parsed in the current culture's format, and any parse failure is
                ' reported and ends the handler.
                tempone = Double.Parse(MulFactorTXT.Text, Globalization.NumberStyles.Any, Globalization.CultureInfo.CurrentCulture)
            Catch ex As Exception
                MessageBox.Show("Not a valid number", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try
            If tempone > 0 Then
                ChangeMulFactor(tempone)
            Else
                MessageBox.Show("Multiply factor must be greater than 0", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End If
    End Sub

    Private Sub BeamCircularCHBX_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BeamCircularCHBX.CheckedChanged
        If BeamCircularCHBX.CheckState = CheckState.Checked Then
            ' Unchecking the other shape first removes its "/cm2", so it is added once below.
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
            ' Uses a diameter already typed, so checking the box shows its area at once. Writing
            ' BeamAreaTXT also updates _area through its TextChanged handler.
            If Not String.IsNullOrWhiteSpace(BeamCircDiamTXT.Text) AndAlso Double.TryParse(BeamCircDiamTXT.Text, Globalization.NumberStyles.Any, Globalization.CultureInfo.CurrentCulture, r) Then
                ' The diameter is in mm and the area in cm2: 20 mm gives 3.1416 cm2.
                r = r / 2
                BeamAreaTXT.Text = (Math.PI * (r / 10) * (r / 10)).ToString("#0.0000")
            End If
            ' Appends "/cm2" so the readings, now divided by the area, carry a per-area unit.
            AreaDensity(True)
        Else
            DiamLBL.Enabled = False
            BeamCircDiamTXT.Enabled = False
            BeamAreaTXT.Enabled = False
            ' Clearing the area text sets _area back to 1 through BeamAreaTXT_TextChanged.
            BeamAreaTXT.Clear()
            AreaLBL.Enabled = False
            cm2LBL.Enabled = False
            AreaDensity(False)
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the circular handler. The width and length are in mm and the area is in cm2: 20 mm
    ''' by 10 mm gives 2 × 1 = 2.0000 cm2.
    ''' </summary>
    Private Sub BeamRectCHBX_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BeamRectCHBX.CheckedChanged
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
            If Not String.IsNullOrWhiteSpace(BeamRectLengthTXT.Text) And Not String.IsNullOrWhiteSpace(BeamRectWidthTXT.Text) AndAlso Double.TryParse(BeamRectWidthTXT.Text, Globalization.NumberStyles.Any, Globalization.CultureInfo.CurrentCulture, x) AndAlso Double.TryParse(BeamRectLengthTXT.Text, Globalization.NumberStyles.Any, Globalization.CultureInfo.CurrentCulture, y) Then
                BeamAreaTXT.Text = ((x / 10) * (y / 10)).ToString("#0.0000")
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

    Private Sub BeamTXTs_keypress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles BeamCircDiamTXT.KeyPress, BeamRectLengthTXT.KeyPress, BeamRectWidthTXT.KeyPress
        ' Every rejected key also shows a message box.
        e.Handled = onlyNumbers(e.KeyChar)
        If e.Handled Then MessageBox.Show("Character typed is not a number", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    Private Sub BeamCircDiamTXT_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BeamCircDiamTXT.TextChanged
        ' Recomputes the area as the diameter is typed, but only while the circular shape is
        ' chosen. A diameter of 250 mm gives a radius of 125, which is refused.
        If BeamCircularCHBX.CheckState = CheckState.Checked And Not String.IsNullOrWhiteSpace(BeamCircDiamTXT.Text) Then
            Dim r As Double
            If Not Double.TryParse(BeamCircDiamTXT.Text, Globalization.NumberStyles.Any, Globalization.CultureInfo.CurrentCulture, r) Then Exit Sub
            r = r / 2
            ' A radius outside 0.01-99 mm is refused; the reset re-enters this handler.
            If r < 0.01 Or r > 99 Then
                MessageBox.Show("Diameter value must be between 0.02mm and 198mm", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                BeamCircDiamTXT.Text = "2"
                Exit Sub
            End If
            BeamAreaTXT.Text = (Math.PI * (r / 10) * (r / 10)).ToString("#0.0000")
        End If
        ' An empty diameter clears the area, so _area goes back to 1.
        If BeamCircularCHBX.CheckState = CheckState.Checked And String.IsNullOrWhiteSpace(BeamCircDiamTXT.Text) Then BeamAreaTXT.Clear()
    End Sub

    Private Sub BeamRectLengthTXT_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BeamRectWidthTXT.TextChanged, BeamRectLengthTXT.TextChanged
        If BeamRectCHBX.CheckState = CheckState.Checked And Not String.IsNullOrWhiteSpace(BeamRectLengthTXT.Text) And Not String.IsNullOrWhiteSpace(BeamRectWidthTXT.Text) Then
            Dim x, y As Double
            If Not Double.TryParse(BeamRectWidthTXT.Text, Globalization.NumberStyles.Any, Globalization.CultureInfo.CurrentCulture, x) OrElse Not Double.TryParse(BeamRectLengthTXT.Text, Globalization.NumberStyles.Any, Globalization.CultureInfo.CurrentCulture, y) Then Exit Sub
            ' Each side is checked on its own. The reset writes both boxes, and each write
            ' re-enters this handler.
            If x < 0.01 Or x > 99 Or y < 0.01 Or y > 99 Then
                MessageBox.Show("Width and Length values must be between 0.01mm and 99mm", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                BeamRectWidthTXT.Text = "2"
                BeamRectLengthTXT.Text = "2"
                Exit Sub
            End If
            BeamAreaTXT.Text = ((x / 10) * (y / 10)).ToString("#0.0000")
        End If
        If BeamRectCHBX.CheckState = CheckState.Checked And (String.IsNullOrWhiteSpace(BeamRectLengthTXT.Text) Or String.IsNullOrWhiteSpace(BeamRectWidthTXT.Text)) Then BeamAreaTXT.Clear()
    End Sub

    ''' <summary>
    ''' The area divides every reading; no area is 1. Full scales and range captions follow it.
    ''' </summary>
    Private Sub BeamAreaTXT_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BeamAreaTXT.TextChanged
        If Not String.IsNullOrEmpty(BeamAreaTXT.Text) Then
            ' Parsed in the current culture's format, the same format that the computed area text
            ' is written in.
            _area = Double.Parse(BeamAreaTXT.Text, Globalization.NumberStyles.Any, Globalization.CultureInfo.CurrentCulture)
        Else
            _area = 1
        End If
        ' Both recalculations run after every area change, including the reset to 1.
        SetCTRLSMaxRanges()
        SetGainsOnMeasureMode()
    End Sub

    ''' <summary>
    ''' True appends "/cm2" to the unit and False strips those 4 characters again.
    ''' </summary>
    Public Sub AreaDensity(ByVal Activate As Boolean)
        If Activate Then
            MeasureUnit += "/cm2"
        Else
            MeasureUnit = MeasureUnit.Remove(MeasureUnit.Length - 4)
        End If
    End Sub

    ''' <summary>
    ''' For this count the sign and the fractional part are dropped: for "-1.25" only "1" is
    ''' measured, which allows 4 decimals. A count of 0 or more than 4 leaves the limit at 0, so
    ''' nothing is added.
    ''' </summary>
    Private Sub MoreDecimalsBTN_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MoreDecimalsBTN.Click
        Dim NumberOfDigitBeforeSeparator As Integer
        Dim StartingDigit As String
        Dim SeparatorIndex As Integer
        Dim CurrentDecimals As String

        ' The sign does not count as a digit.
        If Number.NumericValueLBL.Text(0) = "-" Then
            StartingDigit = Number.NumericValueLBL.Text.Substring(1)
        Else
            StartingDigit = Number.NumericValueLBL.Text
        End If
        SeparatorIndex = StartingDigit.IndexOfAny(New Char() {".", ","})
        If SeparatorIndex = -1 Then CurrentDecimals = StartingDigit Else CurrentDecimals = StartingDigit.Remove(SeparatorIndex)

        ' Integer digits plus decimals stay at five: "12.3" allows up to 3 decimals.
        Select Case CurrentDecimals.Length
            Case 1
                NumberOfDigitBeforeSeparator = 4
            Case 2
                NumberOfDigitBeforeSeparator = 3
            Case 3
                NumberOfDigitBeforeSeparator = 2
            Case 4
                NumberOfDigitBeforeSeparator = 1
        End Select

        If SeparatorIndex <> -1 Then
            ' Decimals is "#0." followed by zeros, so Substring(3) leaves the decimal zeros.
            If Decimals.Substring(3).Length < NumberOfDigitBeforeSeparator Then Decimals += "0"
        Else
            ' A value shown without a separator sets the format back to one decimal.
            Decimals = "#0.0"
        End If
    End Sub

    Private Sub LessDecimalBTN_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LessDecimalBTN.Click
        ' A value shown without a separator keeps the format.
        If Number.NumericValueLBL.Text.IndexOfAny(New Char() {".", ","}) = -1 Then Exit Sub
        ' Each click drops the last character of Decimals: "#0.00" becomes "#0.0".
        Decimals = Decimals.Remove(Decimals.Length - 1)
    End Sub

    Private Sub AverageTXT_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles AverageTXT.KeyPress
        e.Handled = onlyNumbers2(e.KeyChar)
        ' The averaging time is applied on Enter.
        If Asc(e.KeyChar) = 13 Then
            If Not String.IsNullOrWhiteSpace(AverageTXT.Text) Then
                Try
                    ' Commas are turned into points and the text parsed in the invariant culture,
                    ' so "1,5" and "1.5" both give 1.5.
                    AverageVal = Double.Parse(AverageTXT.Text.Replace(",", "."), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture)
                    ' The averaging buffer is emptied on every Enter, so a new time starts from
                    ' fresh samples.
                    AverageList.Clear()
                    ' Zero switches averaging off and hides its status label.
                    If AverageVal = 0 Then
                        AverageLBL.Visible = False
                        ToolStripSeparator2.Visible = False
                        AverageLBL.BackColor = Color.LightSteelBlue
                        AverageLBL.Text = "Average: -- s"
                    ElseIf AverageVal >= 0.2 And AverageVal <= 99 Then
                        AverageLBL.Visible = True
                        ToolStripSeparator2.Visible = True
                        AverageLBL.BackColor = Color.FromArgb(247, 156, 66)
                        AverageLBL.Text = "Average: " & AverageVal & " s"
                        ' One display refresh per TimerAcquisition tick: 1 s at 200 ms averages 5 samples.
                        AverageListCount = Math.Ceiling(AverageVal * 1000 / TimerAcquisition.Interval)
                        TrendGraph.Average = True
                    Else
                        ' An out-of-range time sets AverageVal to 0 and puts "0" in the label
                        ' text, and the label keeps its current visibility.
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

    ''' <summary>
    ''' The window as it is on screen, saved as a bitmap where the user chooses.
    ''' </summary>
    Private Sub ScreenShotBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScreenShotBTN.Click
        Dim bnd As Rectangle = Me.Bounds
        Dim ScreenShotbmp As New Bitmap(bnd.Width, bnd.Height)
        Using g As Graphics = Graphics.FromImage(ScreenShotbmp)
            ' The pixels are copied from the screen inside the window's bounds, so anything
            ' covering the window is captured too.
            g.CopyFromScreen(bnd.Location, New Point(0, 0), bnd.Size)
        End Using
        SaveScreenShotDialog = New SaveFileDialog With {.Filter = "BMP Files (*.bmp*)|*.bmp", .OverwritePrompt = True}
        If SaveScreenShotDialog.ShowDialog() = Windows.Forms.DialogResult.OK And SaveScreenShotDialog.FileName <> "" Then
            ScreenShotbmp.Save(SaveScreenShotDialog.FileName, System.Drawing.Imaging.ImageFormat.Bmp)
        End If
        ' The bitmap is disposed whether or not a file was saved.
        ScreenShotbmp.Dispose()
    End Sub

End Class
