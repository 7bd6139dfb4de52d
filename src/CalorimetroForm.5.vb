' Handles the meter window's operator controls for process limits, data logging, averaging,
' offset, ADC zeroing, statistics, response speed and wavelength selection. Text-box and button
' input becomes settings pushed to the trend graph, energy fit chart, numeric display, statistics
' control and data logger. Hours, minutes and seconds fields are folded by carrying overflow
' upward, summed to a total and checked against limits. Callers read LogSamplingValid or
' LogTimedDurationValid straight after that calculation. Every command these handlers send to the
' meter is wrapped between StopReadingData and StartReadingData, so acquisition is paused while it
' goes out. For logging and statistics saving, the button caption switches between "SAVE..." and
' "STOP", and on the next click that caption decides whether to start or stop.
Partial Public Class CalorimetroForm
    Inherits System.Windows.Forms.Form

    '
    Private Sub LimitsMaxTXT_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles LimitsMINTXT.KeyPress, LimitsMaxTXT.KeyPress
        ' Both limit boxes share this handler, so Enter in either one rereads and reapplies both
        ' limits together.
        e.Handled = onlyNumbers(e.KeyChar)
        If e.Handled Then
            'no insertion here, the method returns 'true' when KeyChar is not a number
        End If
        ' The Enter check runs whatever onlyNumbers returned, so Enter is acted on even when the
        ' key itself was suppressed.
        If Asc(e.KeyChar) = 13 Then 'the user have pressed "INVIO"
            GetProcessLimits()
            ' Limits are applied only when max is strictly greater than min. For example, max 10
            ' and min 10, or an empty max (read as 0) with min 5, leave the current limits
            ' untouched and show no message.
            If ProcessMax > ProcessMin And ProcessMin < ProcessMax Then SetProcessLimits(ProcessMax, ProcessMin, True)
        End If
    End Sub
    '
    Private Sub GetProcessLimits()
        If Not String.IsNullOrWhiteSpace(LimitsMaxTXT.Text) Then
            ' NumberStyles.Any with the current culture accepts that culture's decimal and group
            ' separators. Text that is not a number makes Double.Parse throw, and nothing here
            ' catches it.
            ProcessMax = Double.Parse(LimitsMaxTXT.Text, Globalization.NumberStyles.Any, Globalization.CultureInfo.CurrentCulture)
        Else
            ' An empty or blank box counts as 0, which is then compared in the Enter handler's
            ' max-greater-than-min test.
            ProcessMax = 0
        End If
        '
        If Not String.IsNullOrWhiteSpace(LimitsMINTXT.Text) Then
            ProcessMin = Double.Parse(LimitsMINTXT.Text, Globalization.NumberStyles.Any, Globalization.CultureInfo.CurrentCulture)
        Else
            ProcessMin = 0
        End If
        '
    End Sub
    '
    Public Sub SetProcessLimits(ByVal LimitMax As Double, ByVal LimitMin As Double, ByVal LimitsChanged As Boolean)
        ' The checkbox decides the branch, so passing new limits while it is unchecked switches
        ' every display's limits off instead of applying them.
        If SetLimitsCHBX.Checked Then  'process limits area in graphs
            TrendGraph.ProcessLimitsActive = True
            TrendGraph.ProcessLimitMax = LimitMax
            TrendGraph.ProcessLimitMin = LimitMin
            ' Only the trend graph and energy chart receive LimitsChanged; the data logger and
            ' numeric display get just the values and the active flag.
            TrendGraph.LimitsChanged = LimitsChanged
            '
            EnergyFitChart.ProcessLimitsActive = True 'process limits area in energy fit chart
            EnergyFitChart.ProcessLimitMax = LimitMax
            EnergyFitChart.ProcessLimitMin = LimitMin
            EnergyFitChart.LimitsChanged = LimitsChanged

            '
            DataLogging1.ProcessActive = True 'process limits in datalogging
            DataLogging1.ProcessLimitMax = LimitMax
            DataLogging1.ProcessLimitMin = LimitMin
            '
            Number.ProcessMax = LimitMax
            Number.ProcessMin = LimitMin
            Number.ProcessActive = True 'process limits + color change in numeric display
            Number.ProcessMinLine.Visible = True
            Number.ProcessMaxLine.Visible = True

        Else
            ' When switched off, the displays keep their last max and min and only their active
            ' flags change, so rechecking without new values reuses nothing from here but what
            ' they already hold.
            TrendGraph.ProcessLimitsActive = False
            EnergyFitChart.ProcessLimitsActive = False
            DataLogging1.ProcessActive = False
            Number.ProcessActive = False
            Number.ProcessMinLine.Visible = False
            Number.ProcessMaxLine.Visible = False
        End If
        ' SetLimits is called in both branches, so the energy fit chart is refreshed whether
        ' limits were turned on or off.
        EnergyFitChart.SetLimits()

    End Sub
    Private Sub Log_CTRLS_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles LogHoursTXT.KeyPress, LogMinutesTXT.KeyPress
        ' Digits pass through untouched. Control keys such as Backspace also pass, except Enter,
        ' which recalculates the sampling rate and is swallowed. Every other key is blocked.
        If Not IsNumeric(e.KeyChar) Then
            If Char.IsControl(e.KeyChar) Then
                If (e.KeyChar = ControlChars.Cr) Then 'CR
                    CalcSampling()
                    e.Handled = True

                End If
                Exit Sub
            End If
            e.Handled = True
            sender.focus() 'set focus to the current textbox
            Exit Sub
        End If
    End Sub

    Private Sub LogSecondsTXT_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles LogSecondsTXT.KeyPress

        ' Unlike the hours and minutes fields, the seconds field may hold a fraction, so it uses
        ' onlyNumbers rather than IsNumeric on the single character.
        e.Handled = onlyNumbers(e.KeyChar)
        If e.Handled Then
            'no insertion here, the method returns 'true' when KeyChar is not a number

        Else
            If Asc(e.KeyChar) = 13 Then 'the user have pressed "INVIO"
                If Not String.IsNullOrWhiteSpace(LogSecondsTXT.Text) Then
                    ' The parse follows the current culture, so the decimal separator must be the
                    ' one that culture uses.
                    Dim LogSeconds As Double = Double.Parse(LogSecondsTXT.Text, Globalization.NumberStyles.Any, Globalization.CultureInfo.CurrentCulture)
                    ' The 0.25 s minimum is checked here and on Save; Enter in the other sampling
                    ' fields accepts smaller values. Too small a value here clears the field and
                    ' the rate is not recalculated.
                    If LogSeconds < 0.25 Then 'minimum sampling rate: 0.25 sec
                        MessageBox.Show("Minimum logging time is 0.25 s ", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        LogSecondsTXT.Clear()
                    Else

                        CalcSampling()

                    End If

                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' CalcSampling clears this at its start and sets it only after a complete, in-range entry.
    ''' SaveLogBTN_Click reads it immediately after calling CalcSampling.
    ''' </summary>
    Private LogSamplingValid As Boolean

    Private Sub CalcSampling()
        LogSamplingValid = False

        ' And evaluates all three checks; an empty field in any of the three skips the calculation
        ' and shows the error instead.
        If Not String.IsNullOrWhiteSpace(LogSecondsTXT.Text) And Not String.IsNullOrWhiteSpace(LogMinutesTXT.Text) And Not String.IsNullOrWhiteSpace(LogHoursTXT.Text) Then
            Dim LogSeconds As Double = Double.Parse(LogSecondsTXT.Text, Globalization.NumberStyles.Any, Globalization.CultureInfo.CurrentCulture)
            Dim SecondsINT As Integer = Math.Truncate(LogSeconds) 'get Integer value of seconds
            ' Converting to Integer rounds the product. For example, 2.75 s gives SecondsINT 2 and
            ' MillispActive 750.
            Dim MillispActive As Integer = (LogSeconds - SecondsINT) * 1000 '1000 * (fractional value of seconds)
            ' Convert.ToInt16 throws on text that is not a whole number or that lies outside the
            ' Int16 range, and the exception is not caught here.
            Dim Minutes As Integer = System.Convert.ToInt16(LogMinutesTXT.Text)
            Dim Hours As Integer = System.Convert.ToInt16(LogHoursTXT.Text)
            ' The carry happens only above 60, so exactly 60 seconds stays as entered. For
            ' example, 125 s adds Int(2.08) = 2 minutes and leaves 5 seconds. The rewritten
            ' seconds text holds no fraction, while MillispActive still enters this calculation.
            If SecondsINT > 60 Then
                Minutes += Int(SecondsINT / 60)
                SecondsINT = (SecondsINT Mod 60)
                LogMinutesTXT.Text = Minutes.ToString("#00")
                LogSecondsTXT.Text = SecondsINT.ToString("#00")
            End If

            ' Minutes carried from seconds are included before this check. For example, 59 min
            ' plus 2 carried gives 61, which becomes 1 hour and 1 minute.
            If Minutes > 60 Then
                Hours = Hours + Int(Minutes / 60)
                Minutes = (Minutes Mod 60)
                LogHoursTXT.Text = Hours.ToString("#00")
                LogMinutesTXT.Text = Minutes.ToString("#00")
                LogSecondsTXT.Text = SecondsINT.ToString("#00")
            End If

            ' Only the hour count after carrying is compared, so any total with Hours of 2 or less
            ' passes. On rejection the fields are reset to 00:00:10 and LogSamplingValid stays
            ' False.
            If Hours > 2 Then
                MessageBox.Show("Sampling rate exceeds maximum allowed of 2 hrs total", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                LogHoursTXT.Text = "00"
                LogMinutesTXT.Text = "00"
                LogSecondsTXT.Text = "10"
            Else
                ' The result is in milliseconds. For example, 0 h 1 min 2.5 s gives (0 + 60 + 2) *
                ' 1000 + 500 = 62500.
                LogSamplingRate = ((Hours * 3600 + Minutes * 60 + SecondsINT) * 1000) + MillispActive
                LogSamplingValid = True

            End If
        Else
            MessageBox.Show("Please complete all sampling rate fields", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

    End Sub

    Private Sub SaveLogBTN_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveLogBTN.Click

        ' StartLogging sets the caption to "STOP" and StopLogging sets it back to "SAVE...", so
        ' the caption alone selects between starting and stopping.
        If String.Compare(sender.text, "SAVE...") = 0 Then

            CalcSampling()
            If Not LogSamplingValid Then Exit Sub
            ' Hours and minutes entered through Enter bypass the 0.25 s check in the seconds
            ' handler, so the minimum is enforced again on the computed total of 250 ms.
            If LogSamplingRate < 250 Then
                MessageBox.Show("Minimum logging time is 0.25 s ", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            ' The timed duration is recalculated from its fields on every start, rather than
            ' relying on an earlier Enter press.
            If LogTimedCHBX.CheckState = CheckState.Checked Then 'Timed data logging selected
                CalcLogTimedDuration() 'calculate time window for logging (in seconds)
                If Not LogTimedDurationValid Then Exit Sub
                ' LogSamplingRate is in milliseconds and LogTimedDuration is in seconds, so the
                ' rate is divided by 1000. The rate used here comes from the CalcSampling call
                ' above.
                If LogSamplingRate / 1000 > LogTimedDuration Then
                    MessageBox.Show("ERROR! Time window for logging is smaller then sampling rate!", "ERROR!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
            Else
                ' A zero duration is passed for untimed logging; StartLogging also checks the box
                ' itself before using the duration.
                LogTimedDuration = 0
            End If
            ' The sampling rate in milliseconds and the duration in seconds are passed on to the
            ' data logger unchanged.
            StartLogging(LogSamplingRate, LogTimedDuration)
        Else

            StopLogging()

        End If

    End Sub


    Private Sub LogTimedCHBX_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LogTimedCHBX.CheckedChanged
        If LogTimedCHBX.CheckState = CheckState.Checked Then
            ' These fields are enabled only while timed logging is chosen. StopLogging re-enables
            ' them whatever the box state is.
            TDLogHoursTXT.Enabled = True
            TDLogMinutesTXT.Enabled = True
            TDLogSecondsTXT.Enabled = True

        Else
            TDLogHoursTXT.Enabled = False
            TDLogMinutesTXT.Enabled = False
            TDLogSecondsTXT.Enabled = False
        End If
    End Sub

    Private Sub LogTimed_CTRLS_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TDLogSecondsTXT.KeyPress, TDLogHoursTXT.KeyPress, TDLogMinutesTXT.KeyPress
        ' This follows the same key rules as the sampling fields: digits pass, Enter recalculates
        ' the duration and is swallowed, other control keys pass, and everything else is blocked.
        If Not IsNumeric(e.KeyChar) Then
            If Char.IsControl(e.KeyChar) Then
                If (e.KeyChar = ControlChars.Cr) Then 'CR
                    CalcLogTimedDuration()
                    e.Handled = True
                End If
                Exit Sub
            End If
            e.Handled = True
            sender.focus() 'set focus to the current textbox
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' This is cleared at the start of CalcLogTimedDuration and set only when the total passes the
    ''' hour limit; SaveLogBTN_Click checks it right after the call.
    ''' </summary>
    Private LogTimedDurationValid As Boolean

    Private Sub CalcLogTimedDuration()
        LogTimedDurationValid = False
        ' All three fields must hold whole numbers; an empty or other field shows an error.
        Dim LogTimedSeconds, LogTimedMinutes, LogTimedHours As Integer
        If Not Integer.TryParse(TDLogSecondsTXT.Text, LogTimedSeconds) OrElse Not Integer.TryParse(TDLogMinutesTXT.Text, LogTimedMinutes) OrElse Not Integer.TryParse(TDLogHoursTXT.Text, LogTimedHours) Then
            MessageBox.Show("Please complete all timed logging fields", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        ' This uses the same carry as the sampling fields. For example, 3700 s becomes 61 minutes
        ' and 40 seconds, and the next block then turns 61 minutes into 1 hour and 1 minute.
        If LogTimedSeconds > 60 Then
            LogTimedMinutes += Int(LogTimedSeconds / 60)
            LogTimedSeconds = (LogTimedSeconds Mod 60)
            TDLogMinutesTXT.Text = LogTimedMinutes.ToString("#00")
            TDLogSecondsTXT.Text = LogTimedSeconds.ToString("#00")
        End If

        If LogTimedMinutes > 60 Then
            LogTimedHours = LogTimedHours + Int(LogTimedMinutes / 60)
            LogTimedMinutes = (LogTimedMinutes Mod 60)
            TDLogHoursTXT.Text = LogTimedHours.ToString("#00")
            TDLogMinutesTXT.Text = LogTimedMinutes.ToString("#00")
            TDLogSecondsTXT.Text = LogTimedSeconds.ToString("#00")
        End If

        ' The limit applies to the hour count after carrying. A rejected entry resets the fields
        ' to 00:00:10 and leaves LogTimedDurationValid False.
        If LogTimedHours > 600 Then
            MessageBox.Show("Sampling rate exceeds maximum allowed of 600 hrs total", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            TDLogHoursTXT.Text = "00"
            TDLogMinutesTXT.Text = "00"
            TDLogSecondsTXT.Text = "10"
        Else
            ' The duration is in seconds. For example, 1 h 30 min 0 s gives 3600 + 1800 + 0 =
            ' 5400.
            LogTimedDuration = (LogTimedHours * 3600 + LogTimedMinutes * 60 + LogTimedSeconds)
            LogTimedDurationValid = True


        End If


    End Sub

    Public Sub StartLogging(LoggingSampleRate As Integer, TimedLogDuration As Integer)


        DataLogging1.SampleRate = LoggingSampleRate

        ' The checkbox, not a nonzero duration, decides whether the logger runs in timed mode.
        If LogTimedCHBX.CheckState = CheckState.Checked Then
            DataLogging1.TimedDuration = TimedLogDuration
            DataLogging1.TimedLogFlag = True

        Else
            DataLogging1.TimedLogFlag = False

        End If

        Dim Lambda As String = LambdaLBL.Text
        ' The head name, serial, current wavelength caption and window bounds go to the logger.
        ' The controls are locked only when Save reports True, so a failed save leaves the form
        ' ready to try again.
        Dim Okay As Boolean = DataLogging1.Save(HeadName, HeadSerial, Lambda, Me.Bounds)


        If Okay Then

            LogHoursTXT.Enabled = False
            LogMinutesTXT.Enabled = False
            LogSecondsTXT.Enabled = False
            TDLogHoursTXT.Enabled = False
            TDLogMinutesTXT.Enabled = False
            TDLogSecondsTXT.Enabled = False
            ' The "STOP" caption makes the next click of SaveLogBTN route to StopLogging.
            SaveLogBTN.Text = "STOP"
            SavingLogBlinkingTimer.Enabled = True

            LogTimedCHBX.Enabled = False

            LogSavingLBL.Visible = True

        End If

    End Sub

    Public Sub StopLogging()

        ' The logger is stopped first; afterwards the form restores every logging control and
        ' resets the caption to "SAVE...".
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

        ' The label colour is reset because the blink timer may have stopped while the colour was
        ' LightSteelBlue.
        LogSavingLBL.BackColor = SystemColors.Control
        LogSavingLBL.Visible = False

    End Sub

    Private Sub SavingLogBlinkingTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles SavingLogBlinkingTimer.Tick
        ' Each tick alternates between the two colours, so the label blinks at the timer's
        ' interval.
        If LogSavingLBL.BackColor = Color.LightSteelBlue Then
            LogSavingLBL.BackColor = SystemColors.Control
        Else
            LogSavingLBL.BackColor = Color.LightSteelBlue
        End If
    End Sub

    Private Sub TimedLogStopped()
        ' Clicking the button while its caption reads "STOP" runs the stop path in
        ' SaveLogBTN_Click, and the trend graph is then frozen.
        SaveLogBTN.PerformClick()
        'freeze graph
        TrendGraph.Freeze_CHBX.CheckState = CheckState.Checked

    End Sub

    Private Sub SetGraphForTimedLog(ByVal Timedduration As Integer)

        TrendGraph.SetGraphForTimedLog(Timedduration)


    End Sub

    Private Sub LoadLoggedDataBTN_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LoadLoggedDataBTN.Click

        If OpenLoggedDataDialog.ShowDialog() = DialogResult.OK Then
            If OpenLoggedDataDialog.FileName <> "" Then
                ' A new viewer form is created for each file opened and stored in LoggedDataForm.
                ' It is shown without blocking, so several can be open at once.
                LoggedDataForm = New LoadDataLogForm
                LoggedDataForm.LoggedDataFileName = OpenLoggedDataDialog.FileName
                LoggedDataForm.Show()
            End If
        End If

    End Sub


    Private Sub ScreenShotBTN_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ScreenShotBTN.Click
        ' CopyFromScreen captures whatever is on screen within the window's bounds.
        Dim bnd As Rectangle = Me.Bounds
        ' The bitmap matches the window's outer bounds, and the capture happens before the save
        ' dialog opens, so the dialog does not appear in the image.
        Dim ScreenShotbmp As New Bitmap(bnd.Width, bnd.Height)
        Using g As Graphics = Graphics.FromImage(ScreenShotbmp)
            g.CopyFromScreen(bnd.Location, New Point(0, 0), bnd.Size)
        End Using
        ' A new save dialog is built on each click. OverwritePrompt asks before replacing an
        ' existing file.
        SaveScreenShotDialog = New SaveFileDialog With {.Filter = "BMP Files (*.bmp*)|*.bmp", .OverwritePrompt = True}
        If SaveScreenShotDialog.ShowDialog() = DialogResult.OK AndAlso SaveScreenShotDialog.FileName <> "" Then
            ScreenShotbmp.Save(SaveScreenShotDialog.FileName, System.Drawing.Imaging.ImageFormat.Bmp)
        End If
        ' The bitmap is released whether the user saved or cancelled.
        ScreenShotbmp.Dispose()
    End Sub

    Private Sub AverageTXT_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles AverageTXT.KeyPress
        ' Enter is processed whatever onlyNumbers2 returned for it.
        e.Handled = onlyNumbers2(e.KeyChar)
        If Asc(e.KeyChar) = 13 AndAlso Not String.IsNullOrWhiteSpace(AverageTXT.Text) Then
            Try
                ' Commas become dots and the text is then parsed with the invariant culture, so
                ' either separator works. For example, "1,5" and "1.5" both give 1.5.
                AverageVal = Double.Parse(AverageTXT.Text.Replace(",", "."), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture)
                ' Samples gathered under the previous setting are discarded on every accepted
                ' Enter, including invalid values.
                AverageList.Clear()
                ' A value of 0 hides the average label and separator; TrendGraph.Average is not
                ' changed here.
                If AverageVal = 0 Then
                    AverageLBL.Visible = False
                    ToolStripSeparator5.Visible = False
                    AverageLBL.Text = "Average: -- s"
                ElseIf AverageVal >= 0.2 And AverageVal <= 99 Then
                    AverageLBL.Visible = True
                    ToolStripSeparator5.Visible = True
                    AverageLBL.BackColor = Color.FromArgb(247, 156, 66)
                    AverageLBL.Text = "Average: " & AverageVal & " s"
                    ' One display tick per TimerAcquisition interval: 1 s at 200 ms gives 5 ticks.
                    AverageListCount = Math.Ceiling(AverageVal * 1000 / TimerAcquisition.Interval)
                    TrendGraph.Average = True
                Else
                    ' On an out-of-range value only AverageVal is reset; the label, separator and
                    ' TrendGraph.Average keep their previous state.
                    AverageVal = 0
                    MessageBox.Show("Average time must be between 0.2s and 99s", "ERROR!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            Catch ex As Exception
                ' Any parse failure sets AverageVal to 0 and leaves the displays as they were.
                AverageVal = 0
                MessageBox.Show("Not a number")
            End Try
        End If
    End Sub


    Private Sub OffSetCHKBX_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OffSetCHKBX.CheckedChanged
        If OffSetCHKBX.CheckState = CheckState.Checked Then 'change in status of offset checkbox is checked
            ' Each change of the checkbox captures a new offset, so rechecking it takes the
            ' reading at that moment.
            Offset(True) 'set offset active
        Else
            Offset(False) 'switch off offset
        End If
    End Sub

    Public Sub Offset(ByVal OffsetActive As Boolean)
        If OffsetActive Then

            Graphnumber.OffsetLBL.Visible = True
            Graphnumber.OffSetMeasuLBL.Visible = True
            Graphnumber.OffSetValLBL.Visible = True

            Number.OffsetLBL.Visible = True
            Number.OffSetMeasuLBL.Visible = True
            Number.OffSetValLBL.Visible = True
            ' The offset is the current sample scaled the same way for every display. For example,
            ' Sample 2, _area 0.5 and both factors 1 give 2 / 0.5 * 1 * 1 = 4.
            Number.OffsetVal = (CalorimetroSamples1.Sample / _area) * MultiplyFactor * SampleMultiplyFactor
            Graphnumber.OffsetVal = CalorimetroSamples1.Sample / _area * MultiplyFactor * SampleMultiplyFactor
            TrendGraph.OffsetVal = CalorimetroSamples1.Sample / _area * MultiplyFactor * SampleMultiplyFactor
            StatisticsCTRL1.Offset = CalorimetroSamples1.Sample / _area * MultiplyFactor * SampleMultiplyFactor

        Else
            Graphnumber.OffsetLBL.Visible = False
            Graphnumber.OffSetMeasuLBL.Visible = False
            Graphnumber.OffSetValLBL.Visible = False

            Number.OffsetLBL.Visible = False
            Number.OffSetMeasuLBL.Visible = False
            Number.OffSetValLBL.Visible = False
            ' Clearing the offset sets it to 0 on all four displays and hides the number display's
            ' offset labels.
            Number.OffsetVal = 0


            Graphnumber.OffsetVal = 0
            TrendGraph.OffsetVal = 0
            StatisticsCTRL1.Offset = 0

        End If
    End Sub

    Private Sub ZeroADCBTN_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ZeroADCBTN.Click

        ' The DialogResult is stored as an Integer, which is why it is compared with vbOK and
        ' vbCancel.
        Dim AnswerResetADC As Integer = MessageBox.Show("Do you really want to reset ADC?", "WARNING", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation)

        If AnswerResetADC = vbOK Then
            ZeroADC()
        ElseIf AnswerResetADC = vbCancel Then
            Exit Sub
        End If


    End Sub
    Public Sub ZeroADC()
        Dim Result As Boolean = False
        ' Acquisition is paused so the zero command goes out while the reader is stopped.
        StopReadingData()

        ZeroingForm.Label1.Visible = True
        ZeroingForm.Label2.Visible = False

        ZeroingForm.Show()
        ' DoEvents lets the zeroing form paint before the UI thread is blocked by the sleep that
        ' follows.
        Application.DoEvents()
        Dim CMD As String

        CMD = SendSerialCommand("*ZERO:") 'send command

        ' The UI thread waits 3.5 s after the command before the offset is cleared and the form
        ' switches to its second label.
        System.Threading.Thread.Sleep(3500)
        ' The old offset was taken before zeroing, so it is cleared. Unchecking the box afterwards
        ' keeps the checkbox in step, and if it was checked its handler calls Offset(False) again.
        Offset(False)
        OffSetCHKBX.CheckState = CheckState.Unchecked
        ZeroingForm.Label1.Visible = False
        ZeroingForm.Label2.Visible = True
        Application.DoEvents()

        System.Threading.Thread.Sleep(1000)
        ZeroingForm.Close()
        ' Reading resumes only after the zeroing form has closed, about 4.5 s after the command
        ' was sent.
        StartReadingData()

    End Sub

    '
    Private Sub StatDuration_CTRLS_Array_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles StatSecTXT.KeyPress, StatHoursTXT.KeyPress, StatMinTXT.KeyPress

        If Not IsNumeric(e.KeyChar) Then
            If Char.IsControl(e.KeyChar) Then
                ' Enter both recomputes the duration and applies it, and applying it resets the
                ' statistics display and values.
                If (e.KeyChar = ControlChars.Cr) Then 'CR
                    CalcStatDuration()
                    ChangeStatDuration(StatDuration) 'change statistic duration...
                    e.Handled = True


                End If
                Exit Sub
            End If
            e.Handled = True
            sender.focus() 'set focus to the current textbox
            Exit Sub


        End If

    End Sub

    Private Sub CalcStatDuration() 'calculate statistic duration

        ' The same Int16 rules apply here: an empty field counts as 0, a non-integer field throws.
        Dim StatSeconds As Integer = StatBoxToInt16(StatSecTXT.Text)
        Dim StatMinutes As Integer = StatBoxToInt16(StatMinTXT.Text)
        Dim StatHours As Integer = StatBoxToInt16(StatHoursTXT.Text)

        ' This uses the same carry as the logging fields. For example, 90 s becomes 1 minute and
        ' 30 seconds, and the fields are rewritten.
        If StatSeconds > 60 Then
            StatMinutes += Int(StatSeconds / 60)
            StatSeconds = (StatSeconds Mod 60)
            StatMinTXT.Text = StatMinutes.ToString("#00")
            StatSecTXT.Text = StatSeconds.ToString("#00")
        End If

        If StatMinutes > 60 Then
            StatHours = StatHours + Int(StatMinutes / 60)
            StatMinutes = (StatMinutes Mod 60)
            StatHoursTXT.Text = StatHours.ToString("#00")
            StatMinTXT.Text = StatMinutes.ToString("#00")
            StatSecTXT.Text = StatSeconds.ToString("#00")
        End If

        ' No upper limit is checked here; the total in seconds goes straight to
        ' ChangeStatDuration.
        StatDuration = (StatHours * 3600 + StatMinutes * 60 + StatSeconds)

    End Sub
    '
    'mode=0 (SELECTION_MODE_OFF)
    'mode=1 (SELECTION_MODE_CONTINUOUS)
    'mode=2 (SELECTION_MODE_REPEATED)
    'mode=3 (SELECTION_MODE_SINGLE)
    Private Sub StatModeCMB_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles StatModeCMB.SelectedIndexChanged
        ' The captions are matched exactly. Text matching no case leaves the mode unchanged, but
        ' the duration is still reapplied below.
        Select Case StatModeCMB.SelectedItem.ToString
            Case "Off"
                ChangeStatMode(0)
            Case "Continuos"
                ChangeStatMode(1)
            Case "Repeated"
                ChangeStatMode(2)
            Case "Single"
                ChangeStatMode(3)
        End Select
        ' Any mode change also reapplies the duration, which resets the statistics display and
        ' values.
        CalcStatDuration()
        ChangeStatDuration(StatDuration)
    End Sub

    Private Sub ResetStatBTN_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ResetStatBTN.Click
        ' A reset is simply a reapplication of the current duration, since ChangeStatDuration
        ' clears the display and values.
        CalcStatDuration()
        ChangeStatDuration(StatDuration)
    End Sub

    Private Sub StatSaveBTN_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles StatSaveBTN.Click
        ' SaveStat sets the caption to "STOP" and StopSaveStat sets it back, so the caption
        ' selects the action.
        If String.Compare(sender.text, "SAVE...") = 0 Then
            SaveStat()
        Else
            StopSaveStat()
        End If
    End Sub

    Public Sub ChangeStatDuration(ByVal Duration As Integer)

        StatDuration = Duration
        StatisticsCTRL1.StatisticDuration = StatDuration

        ' Every duration change restarts the statistics from empty.
        StatisticsCTRL1.ResetDisplay()
        StatisticsCTRL1.ResetValues()


    End Sub

    Public Sub ChangeStatMode(ByVal Mode As Integer)

        StatMode = Mode
        StatisticsCTRL1.StatisticMode = StatMode
        ' Mode 0 turns statistics off, so saving is unavailable until another mode is chosen.
        If Mode = 0 Then
            StatSaveBTN.Enabled = False
        Else
            StatSaveBTN.Enabled = True
        End If
    End Sub

    Public Sub SaveStat()

        Dim Lambda As String = LambdaLBL.Text
        ' The statistics control does the saving; the fields and mode list are locked only when it
        ' reports success.
        Dim Okay As Boolean = StatisticsCTRL1.Save(HeadName, HeadSerial, Lambda)

        If Okay Then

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

    Public Sub StopSaveStat()

        ' After the control is told to stop, the fields, mode list and caption are restored and
        ' the blinking label is hidden.
        StatisticsCTRL1.StopSaving(False)


        StatHoursTXT.Enabled = True
        StatMinTXT.Enabled = True
        StatSecTXT.Enabled = True
        StatModeCMB.Enabled = True
        StatSaveBTN.Text = "SAVE..."
        SavingStatBlinkingTimer.Enabled = False
        ' The colour is reset because the timer may have stopped mid-blink.
        StatSavingLBL.BackColor = SystemColors.Control
        ToolStripSeparator4.Visible = False
        StatSavingLBL.Visible = False


    End Sub

    Private Sub SavingStatBlinking_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles SavingStatBlinkingTimer.Tick
        If StatSavingLBL.BackColor = Color.LightSteelBlue Then
            StatSavingLBL.BackColor = SystemColors.Control
        Else
            StatSavingLBL.BackColor = Color.LightSteelBlue

        End If
    End Sub

    Public Sub SaveFileStatDir(ByVal FileStatisticDirectory As String)
        ' This only records the directory in SaveStatDir; nothing in these handlers reads it.
        SaveStatDir = FileStatisticDirectory
    End Sub

    Private Sub AccAccCHBX_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AccAccCHBX.Click, AccNaturalCHBX.Click
        ' Both boxes are cleared and then the clicked one is checked, so exactly one stays
        ' selected, as with radio buttons.
        AccAccCHBX.CheckState = CheckState.Unchecked
        AccNaturalCHBX.CheckState = CheckState.Unchecked
        sender.checkstate = CheckState.Checked
        ' The control's name picks the mode: the natural box sends mode 0 and any other sender
        ' sends mode 1.
        If sender.name = "AccNaturalCHBX" Then
            SetAccelerationMode(0)

        Else
            SetAccelerationMode(1)


        End If

    End Sub
    ' 
    Private Sub SetAccelerationMode(ByVal AccelerationMode As Integer)
        '0 Natural (slow)
        '1 Accelerated (fast)
        StopReadingData()
        ' Acquisition is already stopped at this point, so the command and the status label update
        ' happen while the reader is paused.
        If AccelerationMode = 0 Then
            SendSerialCommand("*SLOW:") 'send command 
            AccStatusLBL.Text = "Response Time: NATURAL"
            AccStatusLBL.BackColor = Color.FromArgb(247, 156, 66)
        Else
            SendSerialCommand("*FAST:") 'send command 
            AccStatusLBL.Text = "Response Time: ACCELERATED"
            AccStatusLBL.BackColor = Color.LightSteelBlue
        End If
        ' Reading restarts after either command, whichever mode was set.
        StartReadingData()
    End Sub

    ''' <summary>
    ''' Sends one command through the sample reader's lock and returns what the meter answered
    ''' within 50 ms.
    ''' </summary>
    Public Function SendSerialCommand(ByVal Command As String) As String
        ' The command length is passed along with the text.
        Return CalorimetroSamples1.AccessBlockCOM(Command, Command.Length)
    End Function

    Public Sub StartReadingData()
        ' Starting enables the timer before the reader starts; stopping reverses that order.
        TimerAcquisition.Enabled = True
        CalorimetroSamples1.StartReading()
    End Sub

    Public Sub StopReadingData()
        CalorimetroSamples1.StopReading()
        TimerAcquisition.Enabled = False
    End Sub

    ''' <summary>
    ''' Reads each EEPROM field once, moving the progress bar, then keeps the values: the wavelength
    ''' names and coefficients fill the wavelength menu, and the EEPROM view lists them.
    ''' </summary>
    Public Sub ReadEEPROM()
        ' Only read-only, non-array properties are read, one per step, and their count sets the
        ' progress bar's maximum.
        Dim Fields = GetType(CalorimetroEEPROM).GetProperties().Where(Function(p) Not p.CanWrite AndAlso Not p.PropertyType.IsArray).ToList()
        ReadingEEPROMProgBar.Maximum = Fields.Count
        For Each Field In Fields
            Field.GetValue(CalorimetroEEPROM1)
            ReadingEEPROMProgBar.Value += 1
            Application.DoEvents()
        Next
        ' The flag is set and the coefficient and name arrays are taken only after every field has
        ' been read.
        CalorimetroEEPROM1.EEPROMRead = True
        LambdaCoeffArray = CalorimetroEEPROM1.LambdaCoefficients
        LambdaNamesArray = CalorimetroEEPROM1.Lambda_Names
        SetLambdaSlideMenu()
        ' The EEPROM view receives the same object whose fields were just read, and the button
        ' that opens it is enabled only now.
        EEPROMForm.EEPROM = CalorimetroEEPROM1
        EEPROMBTN.Enabled = True
    End Sub

    '
    Private Sub SetLambdaSlideMenu()
        'set menu contents in lambda slide menu

        If LambdaCoeffArray(0) <> 0 Then
            ' A slot gets its name and is enabled only when its coefficient is nonzero. Buttons
            ' are never disabled here, so one enabled earlier stays enabled.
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

    Private Sub LambdaTextChanged(ByVal LambdaValue As String)
        Try

            ' Any exception from LambdaSelected is swallowed, so a failed selection shows no
            ' message.
            LambdaSelected(LambdaValue)

        Catch ex As Exception

        End Try

    End Sub

    Private Sub LambdaSelected(ByVal Lambda As String)
        'tramite il lambda selezionato reperisce gain e offset


        Dim Index As Integer = Array.IndexOf(LambdaNamesArray, Lambda)
        ' A name not found in LambdaNamesArray turns the panel and text red. Reading is still
        ' paused and the labels still take the name, but no command is sent because the Select has
        ' no matching case.
        If Index < 0 Then
            ' error
            CustomPanel4.BackColor = Color.Red
            CustomPanel4.BackColor2 = Color.Red
            LambdaTXT.BackColor = Color.Red

            CustomPanel4.Invalidate()
        Else
            CustomPanel4.BackColor = Color.LightSteelBlue
            CustomPanel4.BackColor2 = Color.LightSteelBlue
            LambdaTXT.BackColor = Color.LightSteelBlue
            CustomPanel4.Invalidate()
        End If
        StopReadingData()
        '
        Select Case Index

            ' Index 0 to 4 maps to commands 1 to 5. For example, the second name in
            ' LambdaNamesArray gives index 1 and sends "*SETLAM2:".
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

        ' The label updated here is the one StartLogging and SaveStat read as the wavelength
        ' written with saved data.
        LambdaLBL.Text = Lambda
        LambdaTXT.Text = "Wavelength: " & Lambda
        ' The chosen name is also stored in the settings object.
        formSettings.SelectedLambda = Lambda

        StartReadingData()

    End Sub


    Private Sub SelectLambdaBTN_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectLambdaBTN.Click
        ' The wavelength menu opens modally; its buttons were filled by SetLambdaSlideMenu.
        EditLambdaFormStruct.ShowDialog()

    End Sub

    Private Sub EEPROMBTN_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EEPROMBTN.Click
        'first insert password, if ok active EEPROM form
        Dim PasswordResult As DialogResult


        ' The EEPROM view opens only when the password dialog returns OK; any other result does
        ' nothing.
        PasswordResult = EEPROM_PW.ShowDialog()


        If PasswordResult = Windows.Forms.DialogResult.OK Then 'correct password inserted
            EEPROMForm.ShowDialog()
        End If

    End Sub

End Class
