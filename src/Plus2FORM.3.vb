' Sets up the form's measurement settings: scale factor, process limits, data logging with its
' sampling rate and optional timed window, a captured measurement offset, ADC zeroing over the
' serial link, statistics duration and mode, response-time acceleration and the number of
' displayed decimals. Key and click handlers check text boxes, carry seconds into minutes and
' minutes into hours, and push the results into shared form fields and into the numeric display,
' charts, statistics and logging controls. The captions "SAVE..." and "STOP" on the two save
' buttons hold the logging and statistics state, and the start and stop methods switch them.
' Zeroing and acceleration changes stop data reading, send a serial command, then start reading
' again.
Imports System.Windows.Forms.DataVisualization.Charting
Imports LBS.Windows.Controls
Imports System.Threading

Partial Public Class Plus2FORM
    Inherits System.Windows.Forms.Form


    Private Sub MulFactorTXT_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) _
        Handles MulFactorTXT.KeyPress

        ' onlyNumbers2 returns True for keys it rejects, so setting Handled to that result
        ' discards them before they reach the text box.
        e.Handled = onlyNumbers2(e.KeyChar) 'blocks keys excepts numbers, backspace, del..

        If e.Handled Then
        End If

        ' Only Enter (character 13) applies the value; other accepted keys just edit the text.
        If Asc(e.KeyChar) = 13 Then

            Try
                ' This first parse only checks the text: with NumberStyles.Any and the current
                ' culture it also accepts signs, group separators, currency symbols and exponents,
                ' and any text it cannot read ends in the error box below.
                Double.Parse(Me.MulFactorTXT.Text, System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.CurrentCulture)

            Catch ex As Exception
                MessageBox.Show("Not a valid number", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try

            Dim Temp As Double = Double.Parse(Me.MulFactorTXT.Text, System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.CurrentCulture)
            ' Zero and negative factors are refused, so "0" or "-2" shows the error and leaves
            ' MultiplyFactor unchanged.
            If Temp > 0 Then
                ChangeMulFactor(Double.Parse(Me.MulFactorTXT.Text, System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.CurrentCulture))
            Else
                Dim strm As String = "Multiply factor must be greater than 0"
                MessageBox.Show(strm, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Stores the new scale factor in the shared field, shows it on the label and hands it to the
    ''' data logger, then calls the gain and range setup.
    ''' </summary>
    Public Sub ChangeMulFactor(ByVal MulFactor As Double)

        MultiplyFactor = MulFactor

        ' A factor other than 1 is highlighted in orange so a scaled reading stands out; exactly 1
        ' restores the plain colour and fixed text.
        If MulFactor <> 1 Then
            MulFactorLBL.BackColor = Color.FromArgb(247, 156, 66)
            MulFactorLBL.Text = "Scale Factor = " & MultiplyFactor

        Else
            MulFactorLBL.BackColor = Color.LightSteelBlue
            MulFactorLBL.Text = "Scale Factor = 1"
        End If

        DataLogging1.MultiplyFactor = MultiplyFactor

        ' These two calls run after MultiplyFactor and the logger are updated, so any use they
        ' make of the factor sees the new value.
        SetGainsOnMeasureMode()

        SetCTRLSMaxRanges()
    End Sub

    ' HANDLES limits
    Private Sub SetLimitsCHBX_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) _
    Handles SetLimitsCHBX.CheckedChanged

        ' Ticking the box reads both limit boxes and applies them only when max is above min; for
        ' example max 5 and min 5 is not applied and the previous limits stay in place.
        If Me.SetLimitsCHBX.Checked Then

            GetProcessLimits()

            If ProcessMax > ProcessMin And ProcessMin < ProcessMax Then
                SetProcessLimits(ProcessMax, ProcessMin, False)
            End If

        Else

            ' With the box unticked, SetProcessLimits takes its own Else branch from the checkbox
            ' state, so the limit values passed here are not used.
            SetProcessLimits(ProcessMax, ProcessMin, False)

        End If

    End Sub

    Private Sub LimitsMaxTXT_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) _
       Handles LimitsMaxTXT.KeyPress, LimitsMINTXT.KeyPress
        ' Shared by the max and min boxes; Enter applies both limits together, passing
        ' LimitsChanged as True, unlike the checkbox handler.
        e.Handled = onlyNumbers(e.KeyChar) 'blocks keys excepts numbers, backspace, del..

        If e.Handled Then
        End If

        If Asc(e.KeyChar) = 13 Then

            GetProcessLimits()

            If ProcessMax > ProcessMin And ProcessMin < ProcessMax Then
                SetProcessLimits(ProcessMax, ProcessMin, True)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Reads both limit boxes into the shared fields; a blank or whitespace-only box gives 0, and
    ''' text Double.Parse cannot read throws.
    ''' </summary>
    Private Sub GetProcessLimits()
        If Not String.IsNullOrWhiteSpace(Me.LimitsMaxTXT.Text) Then
            ProcessMax = Double.Parse(Me.LimitsMaxTXT.Text, System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.CurrentCulture)
        Else
            ProcessMax = 0
        End If

        If Not String.IsNullOrWhiteSpace(Me.LimitsMINTXT.Text) Then
            ProcessMin = Double.Parse(Me.LimitsMINTXT.Text, System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.CurrentCulture)
        Else
            ProcessMin = 0
        End If
    End Sub

    ''' <summary>
    ''' The checkbox, not the arguments, decides whether limits are switched on; when it is ticked
    ''' the same max and min go to the trend graph, energy fit chart, data logger and numeric
    ''' display, whose limit lines are shown.
    ''' </summary>
    Public Sub SetProcessLimits(ByVal LimitMax As Double, ByVal LimitMin As Double, ByVal LimitsChanged As Boolean)

        If Me.SetLimitsCHBX.Checked Then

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
        ' Runs in both branches so the energy fit chart redraws whether limits were just turned on
        ' or off.
        EnergyFitChart.SetLimits()

    End Sub

    ' HANDLES logging and sampling

    Private Sub Log_CTRLS_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) _
       Handles LogHoursTXT.KeyPress, LogMinutesTXT.KeyPress
        ' IsNumeric on the single key lets digits through untouched; only non-digits are looked at
        ' further.
        If Not IsNumeric(e.KeyChar) Then
            ' If not a number, discards the key unless its a control character like delete or backspace
            If Char.IsControl(e.KeyChar) Then
                ' Enter computes the sampling rate from all three boxes and is consumed so it is
                ' not typed into the box.
                If e.KeyChar = ChrW(Keys.Return) Then

                    CalcSampling()
                    e.Handled = True
                End If
            Else
                ' Tells Windows that you have dealt with the character. As a result, Windows does not take any further action.
                e.Handled = True
                ' sender is typed Object, so focus is called late-bound and keeps the caret in the
                ' box that received the rejected key.
                sender.focus()
            End If
        End If

    End Sub

    Private Sub LogSecondsTXT_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) _
        Handles LogSecondsTXT.KeyPress
        ' Unlike the hours and minutes boxes, the seconds box may hold a fraction such as 0.5, so
        ' it uses onlyNumbers rather than IsNumeric.
        e.Handled = onlyNumbers(e.KeyChar) 'blocks keys excepts numbers, backspace, del..

        If e.Handled Then
        ElseIf Asc(e.KeyChar) = 13 Then
            If Not String.IsNullOrWhiteSpace(LogSecondsTXT.Text) Then
                Dim LogSamplingTestValue As Double = Double.Parse(Me.LogSecondsTXT.Text, System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.CurrentCulture)

                ' The seconds box alone is checked against 0.25 s here; SaveLogBTN_Click checks
                ' the combined rate again, because Enter in the hours or minutes boxes skips this
                ' test.
                If LogSamplingTestValue < 0.25 Then
                    MessageBox.Show("Minimum logging time is 0.25 s ", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    LogSecondsTXT.Clear()
                Else
                    CalcSampling()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Set by CalcSampling; SaveLogBTN_Click reads it right after calling CalcSampling to decide
    ''' whether to continue.
    ''' </summary>
    Private LogSamplingValid As Boolean

    ''' <summary>
    ''' Turns the hours, minutes and seconds boxes into LogSamplingRate in milliseconds, keeping the
    ''' fractional seconds; LogSamplingValid is reset first, so every early exit leaves it False.
    ''' </summary>
    Private Sub CalcSampling()
        LogSamplingValid = False
        ' All three boxes must be non-blank; otherwise only the message appears and
        ' LogSamplingRate keeps its previous value.
        If Not String.IsNullOrWhiteSpace(Me.LogSecondsTXT.Text) And Not String.IsNullOrWhiteSpace(Me.LogMinutesTXT.Text) And Not String.IsNullOrWhiteSpace(Me.LogHoursTXT.Text) Then

            Dim TempSec As Double
            Dim TempS As Integer
            Dim TempSDec As Integer
            Dim TempMin As Integer
            Dim TempH As Integer

            TempSec = Double.Parse(Me.LogSecondsTXT.Text, System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.CurrentCulture)
            TempS = Math.Truncate(TempSec)
            TempSDec = ((TempSec - TempS) * 1000)
            ' Convert.ToInt16 throws on text that is not a whole number or lies outside the Int16
            ' range.
            TempMin = Convert.ToInt16(Me.LogMinutesTXT.Text)
            TempH = Convert.ToInt16(Me.LogHoursTXT.Text)

            ' Carries whole minutes out of the seconds and rewrites both boxes: 125 s adds Int(125
            ' / 60) = 2 minutes and leaves 5 s. Exactly 60 is above no limit, so it stays as 60
            ' seconds.
            If TempS > 60 Then
                TempMin = TempMin + Int(TempS / 60)
                TempS = TempS Mod 60
                LogMinutesTXT.Text = TempMin.ToString("#00")
                LogSecondsTXT.Text = TempS.ToString("#00")
            End If

            ' The same carry from minutes into hours, after the seconds carry so that carried
            ' minutes are included; all three boxes are rewritten in two-digit form.
            If TempMin > 60 Then
                TempH = TempH + Int(TempMin / 60)
                TempMin = TempMin Mod 60
                LogHoursTXT.Text = TempH.ToString("#00")
                LogMinutesTXT.Text = TempMin.ToString("#00")
                LogSecondsTXT.Text = TempS.ToString("#00")
            End If

            ' Only the hours value after carrying is tested, so 2 hours with any minutes and
            ' seconds is accepted; a larger value resets the boxes to 00:00:10 and leaves the rate
            ' unchanged.
            If TempH > 2 Then
                MessageBox.Show("Sampling rate exceeds maximum allowed of 2 hrs total", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                LogHoursTXT.Text = "00"
                LogMinutesTXT.Text = "00"
                LogSecondsTXT.Text = "10"
            Else
                ' Worked example: 0 h, 1 min, 10.5 s gives ((0 + 60 + 10) * 1000) + 500 = 70500
                ' ms.
                LogSamplingRate = ((TempH * 60 * 60 + TempMin * 60 + TempS) * 1000) + TempSDec
                LogSamplingValid = True
            End If
        Else
            MessageBox.Show("Please complete all sampling rate fields", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

    End Sub

    Private Sub SaveLogBTN_Click(ByVal sender As Object, ByVal e As EventArgs) _
    Handles SaveLogBTN.Click
        ' The button caption holds the logging state: "SAVE..." starts a log and any other caption
        ' (StartLogging sets "STOP") stops it. sender.text is late-bound.
        If String.Compare(sender.text, "SAVE...") = 0 Then
            CalcSampling()
            If Not LogSamplingValid Then Exit Sub
            ' 250 ms is the same 0.25 s floor used in the seconds box, applied here to the full
            ' rate.
            If LogSamplingRate < 250 Then
                MessageBox.Show("Minimum logging time is 0.25 s ", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            If Me.LogTimedCHBX.CheckState = CheckState.Checked Then
                CalcLogTimedDuration()
                If Not LogTimedDurationValid Then Exit Sub
                ' The rate is in milliseconds and the timed duration in seconds, so the rate is
                ' divided by 1000; a 10500 ms rate with a 10 s window is refused.
                If (LogSamplingRate / 1000) > LogTimedDuration Then
                    MessageBox.Show("ERROR! Time window for logging is smaller then sampling rate!", "ERROR!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
            Else
                ' A duration of 0 is passed when timed logging is off; StartLogging then also
                ' clears the logger's timed flag.
                LogTimedDuration = 0
            End If
            StartLogging(Me.LogSamplingRate, Me.LogTimedDuration)
        Else
            StopLogging()
        End If
    End Sub

    ''' <summary>
    ''' The timed-duration boxes can only be edited while timed logging is ticked.
    ''' </summary>
    Private Sub LogTimedCHBX_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) _
    Handles LogTimedCHBX.CheckedChanged
        If Me.LogTimedCHBX.CheckState = CheckState.Checked Then
            Me.TDLogHoursTXT.Enabled = True
            Me.TDLogMinutesTXT.Enabled = True
            Me.TDLogSecondsTXT.Enabled = True
        Else
            Me.TDLogHoursTXT.Enabled = False
            Me.TDLogMinutesTXT.Enabled = False
            Me.TDLogSecondsTXT.Enabled = False
        End If
    End Sub

    Private Sub LogTimed_CTRLS_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) _
       Handles TDLogSecondsTXT.KeyPress, TDLogMinutesTXT.KeyPress, TDLogHoursTXT.KeyPress
        If Not IsNumeric(e.KeyChar) Then
            ' If not a number, discards the key unless its a control character like delete or backspace
            If Char.IsControl(e.KeyChar) Then
                If e.KeyChar = ChrW(Keys.Return) Then
                    ' Enter computes the timed duration at once, so errors in these boxes show
                    ' before SAVE is pressed.
                    CalcLogTimedDuration()
                    e.Handled = True
                End If
            Else
                ' Tells Windows that you have dealt with the character. As a result, Windows does not take any further action.
                e.Handled = True
                sender.focus()

            End If
        End If

    End Sub

    ''' <summary>
    ''' Set by CalcLogTimedDuration and read by SaveLogBTN_Click right after calling it.
    ''' </summary>
    Private LogTimedDurationValid As Boolean

    ''' <summary>
    ''' Turns the three timed-logging boxes into LogTimedDuration in whole seconds, with the same
    ''' minute and hour carry as CalcSampling.
    ''' </summary>
    Private Sub CalcLogTimedDuration()


        LogTimedDurationValid = False
        Dim TempS, TempMin, TempH As Integer
        ' TryParse makes blank or non-integer text show the message instead of throwing, and
        ' LogTimedDurationValid stays False.
        If Not Integer.TryParse(Me.TDLogSecondsTXT.Text, TempS) OrElse Not Integer.TryParse(Me.TDLogMinutesTXT.Text, TempMin) OrElse Not Integer.TryParse(Me.TDLogHoursTXT.Text, TempH) Then
            MessageBox.Show("Please complete all timed logging fields", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        If TempS > 60 Then
            TempMin = TempMin + Int(TempS / 60)
            TempS = TempS Mod 60
            TDLogMinutesTXT.Text = TempMin.ToString("#00")
            TDLogSecondsTXT.Text = TempS.ToString("#00")
        End If

        If TempMin > 60 Then
            TempH = TempH + Int(TempMin / 60)
            TempMin = TempMin Mod 60
            TDLogHoursTXT.Text = TempH.ToString("#00")
            TDLogMinutesTXT.Text = TempMin.ToString("#00")
            TDLogSecondsTXT.Text = TempS.ToString("#00")
        End If

        ' Up to 600 hours is accepted after carrying; above that the boxes reset to 00:00:10 and
        ' the duration keeps its old value.
        If TempH > 600 Then
            MessageBox.Show("Sampling rate exceeds maximum allowed of 600 hrs total", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            TDLogHoursTXT.Text = "00"
            TDLogMinutesTXT.Text = "00"
            TDLogSecondsTXT.Text = "10"
        Else
            ' Worked example: 0 h, 1 min, 30 s gives 0 + 60 + 30 = 90 seconds.
            LogTimedDuration = (((TempH * 60 * 60 + TempMin * 60 + TempS)))
            LogTimedDurationValid = True
        End If

    End Sub

    ''' <summary>
    ''' The sample rate is given to the logger before Save; the timed settings and the locked UI are
    ''' applied only if Save returns True, so a failed or cancelled save leaves the caption on
    ''' "SAVE...".
    ''' </summary>
    Public Sub StartLogging(ByVal LoggingSampleRate As Integer, ByVal TimedLogDuration As Integer)
        DataLogging1.SampleRate = LoggingSampleRate
        Dim MStandard = LambdaLBL.Text
        Dim Stlog As Boolean = DataLogging1.Save(HeadName, HeadSerial, MStandard, Me.Bounds)
        If Stlog = True Then

            If LogTimedCHBX.CheckState = CheckState.Checked Then
                DataLogging1.TimedDuration = TimedLogDuration
                DataLogging1.TimedLogFlag = True
            Else
                DataLogging1.TimedLogFlag = False
            End If

            ' All sampling and timed-duration boxes are disabled while logging so the running
            ' settings cannot be edited; StopLogging enables them again.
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
    ''' Reverses StartLogging, and the caption goes back to "SAVE..." so the next click starts a new
    ''' log.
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
        ' The blink timer may have stopped while the label was blue, so its colour is reset before
        ' the label is hidden.
        LogSavingLBL.BackColor = SystemColors.Control
        LogSavingLBL.Visible = False
    End Sub

    Private Sub SavingLogBlinkingTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) _
    Handles SavingLogBlinkingTimer.Tick
        ' Each tick swaps the label between light steel blue and the system control colour, so it
        ' blinks while logging runs.
        If LogSavingLBL.BackColor = Color.LightSteelBlue Then
            LogSavingLBL.BackColor = SystemColors.Control
        Else : LogSavingLBL.BackColor = Color.LightSteelBlue
        End If
    End Sub

    ' TIMED LOG FUNTIONS

    Private Sub TimedLogStopped()
        ' StopLogging directly: a click on SAVE would do nothing while its tab is not shown.
        StopLogging()
        ' Checking the trend graph's Freeze box after stopping keeps the logged trace on screen.
        TrendGraph.Freeze_CHBX.CheckState = CheckState.Checked
    End Sub

    Private Sub SetGraphForTimedLog(ByVal Timedduration As Integer)
        ' Forwards the timed duration unchanged to the trend graph.
        TrendGraph.SetGraphForTimedLog(Timedduration)
    End Sub

    Private Sub LoadLoggedDataBTN_Click(ByVal sender As Object, ByVal e As EventArgs) _
    Handles LoadLoggedDataBTN.Click

        ' Each file chosen opens a new LoadDataLogForm, shown modeless, and the latest one is kept
        ' in LoggedDataForm.
        Dim LoadTestResult = OpenLoggedDataDialog.ShowDialog()
        If LoadTestResult = DialogResult.OK Then ' Test result.

            ' If datafile isn't null then retrieve new data
            If OpenLoggedDataDialog.FileName <> "" Then

                LoggedDataForm = New LoadDataLogForm
                LoggedDataForm.LoggedDataFileName = OpenLoggedDataDialog.FileName
                LoggedDataForm.Show()
            End If
        Else
            Exit Sub

        End If
    End Sub

    ' OFFSET FUNCTIONS

    Private Sub OffSetCHKBX_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) _
    Handles OffSetCHKBX.CheckedChanged

        ' Ticking captures the current reading as an offset; unticking clears every offset.
        If OffSetCHKBX.CheckState = CheckState.Checked Then
            Offset(True, False)
        Else
            Offset(False, False)
        End If
    End Sub

    ''' <summary>
    ''' OffsetActive with OffsetChangeRange False captures a new offset from the current sample;
    ''' both True re-applies the stored range values after a gain change; both False hides the
    ''' offset labels and zeroes all offsets. OffsetActive False with OffsetChangeRange True matches
    ''' no block and changes nothing.
    ''' </summary>
    Public Sub Offset(ByVal OffsetActive As Boolean, ByVal OffsetChangeRange As Boolean)

        'Create offset for values depending on SCALE FACTOR AND active sample size
        'and alow the values so they can be added or substracted its value
        'only active when OffsetActive is True 
        If OffsetActive And OffsetChangeRange = False Then
            Graphnumber.OffsetLBL.Visible = True
            Graphnumber.OffSetMeasuLBL.Visible = True
            Graphnumber.OffSetValLBL.Visible = True
            Number.OffsetLBL.Visible = True
            Number.OffSetMeasuLBL.Visible = True
            Number.OffSetValLBL.Visible = True
            ' The numeric displays include SampleMultiplyFactor while the trend graph, statistics
            ' and logger get the value without it.
            Number.OffsetVal = Plus2Samples1.Sample / _area * MultiplyFactor * SampleMultiplyFactor
            Graphnumber.OffsetVal = Plus2Samples1.Sample / _area * MultiplyFactor * SampleMultiplyFactor
            TrendGraph.OffsetVal = Plus2Samples1.Sample / _area * MultiplyFactor
            StatisticsCTRL1.Offset = Plus2Samples1.Sample / _area * MultiplyFactor
            DataLogging1.Offset = Plus2Samples1.Sample / _area * MultiplyFactor

            ' OffsetRange100 and OffsetRange always differ by a factor of 1000. At gain 100, or
            ' gain 2 with auto gain at 100, the captured value is OffsetRange100; otherwise it is
            ' OffsetRange. Example: Sample 50, _area 0.5 and both factors 1 give 100, so at gain
            ' 100 OffsetRange100 is 100 and OffsetRange 0.1.
            If Gain = 100 Then
                OffsetRange100 = Plus2Samples1.Sample / _area * MultiplyFactor * SampleMultiplyFactor
                OffsetRange = (Plus2Samples1.Sample / _area * MultiplyFactor * SampleMultiplyFactor) / 1000

            ElseIf Gain = 2 And Plus2Samples1.AutoGain = 100 Then

                OffsetRange100 = Plus2Samples1.Sample / _area * MultiplyFactor * SampleMultiplyFactor
                OffsetRange = (Plus2Samples1.Sample / _area * MultiplyFactor * SampleMultiplyFactor) / 1000

            Else
                OffsetRange100 = (Plus2Samples1.Sample / _area * MultiplyFactor * SampleMultiplyFactor * 1000)
                OffsetRange = Plus2Samples1.Sample / _area * MultiplyFactor * SampleMultiplyFactor
            End If
        End If

        'asign the offset values to the values of ranges that are active
        If OffsetActive And OffsetChangeRange = True Then

            ' Under gain 100 the numeric displays and logger take OffsetRange100 and the trend
            ' graph and statistics take OffsetRange; in the final Else every control takes
            ' OffsetRange.
            If Gain = 100 Then
                Number.OffsetVal = OffsetRange100
                Graphnumber.OffsetVal = OffsetRange100
                TrendGraph.OffsetVal = OffsetRange
                StatisticsCTRL1.Offset = OffsetRange
                DataLogging1.Offset = OffsetRange100

            ElseIf Gain = 2 And Plus2Samples1.AutoGain = 100 Then
                Number.OffsetVal = OffsetRange100
                Graphnumber.OffsetVal = OffsetRange100
                TrendGraph.OffsetVal = OffsetRange
                StatisticsCTRL1.Offset = OffsetRange
                DataLogging1.Offset = OffsetRange100
            Else
                Number.OffsetVal = OffsetRange
                Graphnumber.OffsetVal = OffsetRange
                TrendGraph.OffsetVal = OffsetRange
                StatisticsCTRL1.Offset = OffsetRange
                DataLogging1.Offset = OffsetRange
            End If
        End If

        'when OffsetActive and OffsetChangeRange are False reset Offset values
        If OffsetActive = False And OffsetChangeRange = False Then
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
            DataLogging1.Offset = 0
        End If
    End Sub

    Private Sub ZeroADCBTN_Click(ByVal sender As Object, ByVal e As EventArgs) _
   Handles ZeroADCBTN.Click

        ' MessageBox.Show returns a DialogResult, compared here with the VB constants vbOK and
        ' vbCancel; Cancel does nothing.
        Dim intMsg As Integer = MessageBox.Show("Do you really want to reset ADC?", "WARNING", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning)

        If intMsg = vbOK Then
            If OffSetCHKBX.CheckState = CheckState.Checked Then
                ' Setting CheckState raises OffSetCHKBX_CheckedChanged, which calls Offset(False,
                ' False) as well; ZeroADC clears the offset again after sending the zero command.
                OffSetCHKBX.CheckState = CheckState.Unchecked
                Offset(False, False)
            End If
            ZeroADC()
        ElseIf intMsg = vbCancel Then

        End If

    End Sub

    ''' <summary>
    ''' Stops data reading, sends the zero command, then polls the status until the zeroing bit is
    ''' set, and only then restarts reading and closes the progress form.
    ''' </summary>
    Public Sub ZeroADC()

        Dim ZeroReceived As Boolean = False

        StopReadingData()
        ZeroingForm.Label1.Visible = True 'display message label in form zero
        ZeroingForm.Label2.Visible = False
        ZeroingForm.Show()
        ' DoEvents lets ZeroingForm paint before the blocking serial calls and loop below hold the
        ' UI thread.
        System.Windows.Forms.Application.DoEvents()

        SendSerialCommand("*ZERO:")  ' ZERO COMMAND

        ' The offset is cleared after the zero command, so no offset taken before zeroing stays
        ' applied.
        Offset(False, False)
        OffSetCHKBX.CheckState = CheckState.Unchecked

        ' There is no limit on attempts or delay between queries, so the method returns only once
        ' the tested bit reads 1.
        While ZeroReceived = False
            ' Five characters of the reply, starting at its third, are parsed as a decimal number.
            ' Convert.ToInt16 throws if they are not digits. A reply shorter than seven characters
            ' is skipped and the status is asked again.
            Dim StatusReply As String = SendSerialCommand("*STATUS:")
            If StatusReply.Length < 7 Then Continue While
            Dim StatusbyteN As UShort = Convert.ToInt16(StatusReply.Substring(2, 5))
            ' Formats the value as binary padded to 16 characters, so index 0 is the most
            ' significant bit and index 13 is the bit worth 4: a value of 4 gives
            ' "0000000000000100", whose index 13 is "1".
            Dim StatusBits As String = Convert.ToString(StatusbyteN, 2).PadLeft(16, "0"c)
            If StatusBits(13) = "0" Then 'bit 13 indicates zeroing process
                ZeroReceived = False
            Else
                ZeroReceived = True
            End If
        End While

        ' Reading restarts before the completion message is shown.
        StartReadingData(True)  'reactivate data connexion

        ZeroingForm.Label1.Visible = False 'change displayed message in form zero 
        ZeroingForm.Label2.Visible = True
        System.Windows.Forms.Application.DoEvents()
        ' The completion message stays visible for one second before the form closes.
        Thread.Sleep(1000)
        ZeroingForm.Close() 'close form zero
    End Sub

    ' STAT FUNCTIONS

    Private Sub StatDuration_CTRLS_Array_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) _
        Handles StatHoursTXT.KeyPress, StatMinTXT.KeyPress, StatSecTXT.KeyPress
        If Not IsNumeric(e.KeyChar) Then
            ' discards the key unless its a control character like delete or backspace
            If Char.IsControl(e.KeyChar) Then
                ' Enter recomputes the duration and passes it to ChangeStatDuration, which also
                ' clears the statistics collected so far.
                If e.KeyChar = ChrW(Keys.Return) Then
                    CalcStatDuration()
                    ChangeStatDuration(StatDuration)
                    e.Handled = True
                End If
            Else
                ' tells windows that you have dealt with the character
                e.Handled = True
                sender.focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the three statistics boxes through StatBoxToInt16 and stores the total in seconds in
    ''' StatDuration, carrying like CalcSampling but with no upper limit. Example: 1 h 75 min 0 s
    ''' carries to 2 h 15 min, 8100 s.
    ''' </summary>
    Private Sub CalcStatDuration()

        Dim TempS As Integer = StatBoxToInt16(Me.StatSecTXT.Text)
        Dim TempMin As Integer = StatBoxToInt16(Me.StatMinTXT.Text)
        Dim TempH As Integer = StatBoxToInt16(Me.StatHoursTXT.Text)

        If TempS > 60 Then
            TempMin = TempMin + Int(TempS / 60)
            TempS = TempS Mod 60
            StatMinTXT.Text = TempMin.ToString("#00")
            StatSecTXT.Text = TempS.ToString("#00")
        End If

        If TempMin > 60 Then
            TempH = TempH + Int(TempMin / 60)
            TempMin = TempMin Mod 60
            StatHoursTXT.Text = TempH.ToString("#00")
            StatMinTXT.Text = TempMin.ToString("#00")
            StatSecTXT.Text = TempS.ToString("#00")
        End If

        StatDuration = (((TempH * 60 * 60 + TempMin * 60 + TempS)))

    End Sub

    Private Sub StatModeCMB_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) _
    Handles StatModeCMB.SelectedIndexChanged


        ' The combo text must match these strings exactly, including "Continuos"; any other item
        ' leaves the mode unchanged, though the duration below is still re-applied.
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

        ' Changing the mode also re-applies the duration, which resets the statistics display and
        ' values.
        CalcStatDuration()
        ChangeStatDuration(StatDuration)
    End Sub

    Private Sub ResetStatBTN_Click(ByVal sender As Object, ByVal e As EventArgs) _
    Handles ResetStatBTN.Click
        ' Resetting works by re-applying the current duration, since ChangeStatDuration clears
        ' both display and values.
        CalcStatDuration()
        ChangeStatDuration(StatDuration)
    End Sub

    Private Sub StatSaveBTN_Click(ByVal sender As Object, ByVal e As EventArgs) _
    Handles StatSaveBTN.Click
        ' As with logging, the caption holds the state: "SAVE..." starts saving, anything else
        ' ("STOP") stops it.
        If String.Compare(sender.text, "SAVE...") = 0 Then
            SaveStat()
        Else
            StopSaveStat()
        End If
    End Sub

    Public Sub ChangeStatDuration(ByVal Duration As Integer)

        ' The duration is given to the statistics control before both resets, so the cleared
        ' statistics start with the new window.
        StatDuration = Duration
        StatisticsCTRL1.StatisticDuration = StatDuration
        StatisticsCTRL1.ResetDisplay()
        StatisticsCTRL1.ResetValues()

    End Sub

    Public Sub ChangeStatMode(ByVal Mode As Integer)
        StatMode = Mode
        StatisticsCTRL1.StatisticMode = StatMode
        ' Mode 0 ("Off") disables statistics saving; modes 1 to 3 enable it.
        If Mode = 0 Then
            StatSaveBTN.Enabled = False

        Else : StatSaveBTN.Enabled = True
        End If

    End Sub

    Public Sub SaveStat()
        Dim MStandard = LambdaLBL.Text
        ' The inputs are locked and the caption changed only when Save returns True.
        Dim Ststat As Boolean = StatisticsCTRL1.Save(HeadName, HeadSerial, MStandard)
        If Ststat = True Then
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
        StatisticsCTRL1.StopSaving(False)
        StatHoursTXT.Enabled = True
        StatMinTXT.Enabled = True
        StatSecTXT.Enabled = True
        StatModeCMB.Enabled = True
        StatSaveBTN.Text = "SAVE..."
        SavingStatBlinkingTimer.Enabled = False
        ' The label goes back to light steel blue before hiding, whatever colour the blink timer
        ' left it in.
        StatSavingLBL.BackColor = Color.LightSteelBlue
        ToolStripSeparator4.Visible = False
        StatSavingLBL.Visible = False
    End Sub

    Private Sub SavingStatBlinking_Tick(ByVal sender As Object, ByVal e As EventArgs) _
    Handles SavingStatBlinkingTimer.Tick
        If StatSavingLBL.BackColor = Color.LightSteelBlue Then
            StatSavingLBL.BackColor = SystemColors.Control
        Else
            StatSavingLBL.BackColor = Color.LightSteelBlue
        End If
    End Sub

    Public Sub SaveFileStatDir(ByVal FileStatisticDirectory As String)
        ' Only stores the directory in the shared field SaveStatDir.
        SaveStatDir = FileStatisticDirectory
    End Sub

    ' ACCELERATION FUNCTIONS

    Private Sub AccAccCHBX_Click(ByVal sender As Object, ByVal e As EventArgs) _
    Handles AccNaturalCHBX.Click, AccAccCHBX.Click

        ' The two checkboxes act as a pair: both are cleared and then the clicked one is checked,
        ' so exactly one stays checked. sender.checkstate and sender.name are late-bound.
        AccAccCHBX.CheckState = CheckState.Unchecked
        AccNaturalCHBX.CheckState = CheckState.Unchecked
        sender.checkstate = CheckState.Checked

        ' The choice rests on the control's Name: the natural box gives mode 0 and every other
        ' sender gives mode 1.
        If sender.name = "AccNaturalCHBX" Then
            SetAccelerationMode(0)
        Else
            SetAccelerationMode(1)
        End If

    End Sub

    Private Sub SetAccelerationMode(ByVal AccelerationMode As Integer)

        ' Reading is stopped around the serial command and restarted at the end, so the command is
        ' sent while no data is being read.
        StopReadingData()

        If AccelerationMode = 0 Then

            Plus2Samples1.Acceleration = False

            SendSerialCommand("*SLOW:")

            Me.AccStatusLBL.Text = "Response Time: NATURAL"
            Me.AccStatusLBL.BackColor = Color.FromArgb(247, 156, 66)
            ' PowerAccelerationStatus is updated only when MeasureMode is 1; in other modes it
            ' keeps its previous value.
            If MeasureMode = 1 Then PowerAccelerationStatus = False
        Else
            Plus2Samples1.Acceleration = True

            SendSerialCommand("*FAST:")

            Me.AccStatusLBL.Text = "Response Time: ACCELERATED"
            Me.AccStatusLBL.BackColor = Color.LightSteelBlue
            If MeasureMode = 1 Then PowerAccelerationStatus = True
        End If

        StartReadingData(False)

    End Sub

    Private Sub MoreDecimalsBTN_Click(ByVal sender As Object, ByVal e As EventArgs) _
    Handles MoreDecimalsBTN.Click

        Dim NumberText As String = String.Empty
        Dim Intpart As String
        Dim DecPart As String
        Dim IntSize As Integer

        ' A leading minus sign is stripped so it does not count as an integer digit.
        If Number.NumericValueLBL.Text(0) = "-" Then
            NumberText = Number.NumericValueLBL.Text.Substring(1)
        Else : NumberText = Number.NumericValueLBL.Text
        End If

        Dim ind As Integer = NumberText.IndexOfAny(New [Char]() {"."c, ","c})
        If ind <> -1 Then
            Intpart = NumberText.Remove(ind)

        Else : Intpart = NumberText
        End If

        ' IntSize is 5 minus the integer digit count, the most decimals that keep five digits
        ' shown; an integer part of 5 or more digits leaves IntSize at 0, so no decimal is added.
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
            ' Substring(3) skips the "#0." prefix, leaving the zeros. Example: display "12.34"
            ' with Decimals "#0.00" gives IntSize 3 and DecPart "00", so one more zero makes
            ' "#0.000".
            DecPart = Decimals.Substring(3)
            If DecPart.Length < IntSize Then
                Decimals = Decimals & "0"
            End If

        Else : Decimals = "#0.0"
        End If

    End Sub

    Private Sub LessDecimalBTN_Click(ByVal sender As Object, ByVal e As EventArgs) _
    Handles LessDecimalBTN.Click
        ' The local Number hides the Number control, so the control is reached through Me.Number.
        Dim Number As String = Me.Number.NumericValueLBL.Text
        Dim ind As Integer = Number.IndexOfAny(New [Char]() {"."c, ","c})
        If ind = -1 Then
            Exit Sub
        Else
            ' Drops the last character of the format, so "#0.00" becomes "#0.0"; nothing changes
            ' while the display shows no separator.
            Decimals = Decimals.Remove(Decimals.Length - 1)

        End If
    End Sub

    Private Sub CheckDecimals()
        Dim Number As String = String.Empty

        ' Only an exact four-decimal format is checked; any other format is left as it is.
        If String.Compare(Decimals, "#0.0000") = 0 Then
            If Me.Number.NumericValueLBL.Text(0) = "-" Then
                Number = Me.Number.NumericValueLBL.Text.Substring(1)
            Else : Number = Me.Number.NumericValueLBL.Text
            End If

            ' After the sign is stripped, the separator's index equals the count of integer
            ' digits, so "123.4567" gives point 3 and the format "#0.00"; a single integer digit
            ' keeps four decimals.
            Dim point As Integer = Number.LastIndexOfAny(New Char() {".", ","})

            ' Four decimals with two or more integer digits would exceed five digits, so the
            ' format drops so that the total stays at five: "12.3456" gives "#0.000".
            If point >= 2 Then
                Decimals = "#0." & New String("0"c, Math.Max(0, 5 - point))
            End If
        End If
    End Sub
End Class
