' Handles a measurement form's settings panel: the beam cross-section that turns readings into a
' per-area density, the scale factor, process limits, data logging with a sampling rate and an
' optional timed window, offset capture, zeroing the ADC and the statistics window. Text boxes are
' parsed in the current culture and their values are stored in shared form fields (_area,
' MultiplyFactor, MeasureUnit, LogSamplingRate, LogTimedDuration, StatDuration). Those fields are
' then pushed to the display, graph, statistics and logging controls. Logging depends on call
' order: CalcSampling and CalcLogTimedDuration set validity flags that the save button checks
' before StartLogging runs. Offset captures a value in one call and reapplies it later when the
' gain range changes.
Imports System.Threading
Imports System.Globalization
Imports System.Drawing.Color
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Security.Permissions
Imports System.Windows.Forms
Partial Public Class PLUS2_64_Form
    Inherits System.Windows.Forms.Form

    'AREA DENSITY

    Private Sub BeamCircularCHBX_CheckedChanged(sender As Object, e As EventArgs) Handles BeamCircularCHBX.CheckedChanged
        If (BeamCircularCHBX.CheckState = CheckState.Checked) Then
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
            ' The diameter is typed in mm; halving gives the radius, and dividing by 10 gives cm.
            ' For example, 2 mm gives rad 1, then 0.1 cm, then π·0.01 = 0.0314 cm2. A blank or
            ' unparsable field leaves the area box as it was.
            If Not (String.IsNullOrWhiteSpace(BeamCircDiamTXT.Text)) AndAlso Double.TryParse(BeamCircDiamTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture, rad) Then ' converting mm to cm and radius 
                rad = rad / 2
                Dim aera As Double = Math.PI * (rad / 10) * (rad / 10)
                BeamAreaTXT.Text = aera.ToString("#0.0000")
            End If
            AreaDensity(True)
        Else
            ' Clearing the area box raises BeamAreaTXT_TextChanged, which sets _area back to 1, so
            ' readings are no longer divided by an area.
            DiamLBL.Enabled = False
            BeamCircDiamTXT.Enabled = False
            BeamAreaTXT.Enabled = False
            BeamAreaTXT.Clear()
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
            Dim width, length, Area As Double
            ' The area is computed only when both width and length parse. For example, 5 mm by 4
            ' mm gives 0.5 cm × 0.4 cm = 0.2000 cm2.
            If (Not (String.IsNullOrWhiteSpace(BeamRectLengthTXT.Text)) Or Not (String.IsNullOrWhiteSpace(BeamRectWidthTXT.Text))) AndAlso Double.TryParse(BeamRectWidthTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture, width) AndAlso Double.TryParse(BeamRectLengthTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture, length) Then ' converting mm to cm 
                Area = (width / 10) * (length / 10)
                BeamAreaTXT.Text = Area.ToString("#0.0000")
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
        ' When onlyNumbers reports the key as rejected, setting Handled drops the character before
        ' it reaches the box, and the user is told why.
        e.Handled = onlyNumbers(e.KeyChar)
        If (e.Handled = True) Then
            MessageBox.Show("Character typed is not a number", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Recomputes the circular area on each edit while the circular shape is selected. A text that
    ''' does not parse yet, such as a lone separator, is ignored until it does.
    ''' </summary>
    Private Sub BeamCircDiamTXT_TextChanged(sender As Object, e As EventArgs) Handles BeamCircDiamTXT.TextChanged
        If (BeamCircularCHBX.CheckState = CheckState.Checked And Not String.IsNullOrWhiteSpace(BeamCircDiamTXT.Text)) Then
            Dim rad As Double
            If Not Double.TryParse(BeamCircDiamTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture, rad) Then
                Exit Sub
            End If
            rad = rad / 2
            ' The check is on the radius, so the allowed diameter is twice the range: 0.02 mm to
            ' 198 mm. Writing "2" back raises this handler again, which then computes the area for
            ' a 2 mm diameter.
            If (rad < 0.01) Or (rad > 99) Then
                MessageBox.Show("Diameter value must be between 0.02mm and 198mm", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                BeamCircDiamTXT.Text = "2"
                Exit Sub
            Else
                Dim Area As Double = Math.PI * (rad / 10) * (rad / 10)
                BeamAreaTXT.Text = Area.ToString("#0.0000")
            End If
        End If
        ' Emptying the diameter clears the area, and that clearing resets _area to 1 through the
        ' area box's handler.
        If (BeamCircularCHBX.CheckState = CheckState.Checked And (String.IsNullOrWhiteSpace(BeamCircDiamTXT.Text))) Then BeamAreaTXT.Clear()
    End Sub

    ''' <summary>
    ''' One handler serves both rectangle boxes, so both must be non-blank and must parse before an
    ''' area is written. Each side must lie between 0.01 mm and 99 mm.
    ''' </summary>
    Private Sub BeamRectLengthTXT_TextChanged(sender As Object, e As EventArgs) Handles BeamRectWidthTXT.TextChanged, BeamRectLengthTXT.TextChanged
        If (BeamRectCHBX.CheckState = CheckState.Checked And Not String.IsNullOrWhiteSpace(BeamRectLengthTXT.Text) And Not String.IsNullOrWhiteSpace(BeamRectWidthTXT.Text)) Then
            Dim width, length, Area As Double
            If Not Double.TryParse(BeamRectWidthTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture, width) OrElse Not Double.TryParse(BeamRectLengthTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture, length) Then
                Exit Sub
            End If
            If (width < 0.01) Or (width > 99) Or (length < 0.01) Or (length > 99) Then
                MessageBox.Show("Width and Length values must be between 0.01mm and 99mm", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                BeamRectWidthTXT.Text = "2"
                BeamRectLengthTXT.Text = "2"
                Exit Sub
            Else
                Area = (width / 10) * (length / 10)
                BeamAreaTXT.Text = Area.ToString("#0.0000")
            End If
        End If
        If (BeamRectCHBX.CheckState = CheckState.Checked And String.IsNullOrWhiteSpace(BeamRectLengthTXT.Text) Or String.IsNullOrWhiteSpace(BeamRectWidthTXT.Text)) Then BeamAreaTXT.Clear()
    End Sub
    ''' <summary>
    ''' Keeps MeasureUnit in step with the area setting. True appends "/cm2", and False removes the
    ''' last four characters, which is the length of that suffix. The calls must therefore
    ''' alternate, or the removal cuts into the base unit.
    ''' </summary>
    Public Sub AreaDensity(Activate As Boolean)
        If (Activate) Then
            MeasureUnit = MeasureUnit + "/cm2"
        Else
            MeasureUnit = MeasureUnit.Remove(MeasureUnit.Length - 4)
        End If
    End Sub
    ''' <summary>
    ''' The area text was written with "#0.0000" in the current culture, so parsing it the same way
    ''' round-trips. An empty box means no area, and _area becomes 1 so divisions by it leave values
    ''' unchanged. Ranges and gains are refreshed in both cases because they depend on _area.
    ''' </summary>
    Private Sub BeamAreaTXT_TextChanged(sender As Object, e As EventArgs) Handles BeamAreaTXT.TextChanged
        If Not String.IsNullOrEmpty(BeamAreaTXT.Text) Then
            _area = Double.Parse(BeamAreaTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture)
            Call SetCTRLSMaxRanges()
            Call SetGainsOnMeasureMode()
        Else
            _area = 1
            Call SetCTRLSMaxRanges()
            Call SetGainsOnMeasureMode()
        End If
    End Sub
    'SCALE FACTOR


    Private Sub MulFactorTXT_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MulFactorTXT.KeyPress
        e.Handled = onlyNumbers2(e.KeyChar)
        If (e.Handled = True) Then
        End If
        ' Only Enter (code 13) applies the factor. The first parse only checks the text and shows
        ' an error if it throws; zero and negative values are refused, so 2.5 is applied but 0 is
        ' not.
        If (Asc(e.KeyChar) = 13) Then
            Try
                Double.Parse(MulFactorTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture)
            Catch ex As Exception
                MessageBox.Show("Not a valid number", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try
            Dim x As Double = Double.Parse(MulFactorTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture)
            If x > 0 Then
                Call ChangeMulFactor(Double.Parse(MulFactorTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture))
            Else
                MessageBox.Show("Multiply factor must be greater than 0", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Stores the factor and marks a non-unity value in orange with its number; 1 returns the label
    ''' to the neutral colour. The logger receives the new factor before gains and ranges are
    ''' recomputed from it.
    ''' </summary>
    Public Sub ChangeMulFactor(ByVal MulFactor As Double)
        MultiplyFactor = MulFactor
        If Not (MulFactor = 1) Then
            MulFactorLBL64.BackColor = System.Drawing.Color.FromArgb(247, 156, 66)
            MulFactorLBL64.Text = "Scale Factor = " & MultiplyFactor
        Else
            MulFactorLBL64.BackColor = System.Drawing.Color.LightSteelBlue
            MulFactorLBL64.Text = "Scale Factor = 1"
        End If
        DataLogging1.MultiplyFactor = MultiplyFactor
        SetGainsOnMeasureMode()
        SetCTRLSMaxRanges()
    End Sub


    'LIMITS
    Private Sub SetLimitsCHBX_CheckedChanged(sender As Object, e As EventArgs) Handles SetLimitsCHBX.CheckedChanged

        ' Checking the box applies the typed limits only when max is strictly above min.
        ' Unchecking passes the stored values, but SetProcessLimits then sees the box unchecked
        ' and only turns limits off.
        If (SetLimitsCHBX.Checked = True) Then
            Call GetProcessLimits()
            If (ProcessMax > ProcessMin) And (ProcessMin < ProcessMax) Then
                Call SetProcessLimits(ProcessMax, ProcessMin, False)
            End If
        Else
            Call SetProcessLimits(ProcessMax, ProcessMin, False)
        End If
    End Sub

    Private Sub LimitsMaxTXT_KeyPress(sender As Object, e As KeyPressEventArgs) Handles LimitsMINTXT.KeyPress, LimitsMaxTXT.KeyPress
        e.Handled = onlyNumbers(e.KeyChar)
        If (e.Handled = True) Then
        End If
        ' Enter re-reads both limit boxes and applies them with LimitsChanged set to True, while
        ' the checkbox path passes False. Limits are sent only when max > min, so two blank boxes
        ' (0 and 0) change nothing.
        If (Asc(e.KeyChar) = 13) Then
            Call GetProcessLimits()
            If (ProcessMax > ProcessMin) And (ProcessMin < ProcessMax) Then
                Call SetProcessLimits(ProcessMax, ProcessMin, True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' A blank box counts as 0; any other text goes to Double.Parse, which throws when the text is
    ''' not a number.
    ''' </summary>
    Private Sub GetProcessLimits()
        If Not (String.IsNullOrWhiteSpace(LimitsMaxTXT.Text)) Then
            ProcessMax = Double.Parse(LimitsMaxTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture)
        Else
            ProcessMax = 0
        End If
        If Not (String.IsNullOrWhiteSpace(LimitsMINTXT.Text)) Then
            ProcessMin = Double.Parse(LimitsMINTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture)
        Else
            ProcessMin = 0
        End If
    End Sub

    ''' <summary>
    ''' Sends one pair of limits to the trend graph, the energy-fit chart, the logger and the
    ''' numeric display, and shows the limit lines on the display. When the box is unchecked only
    ''' the active flags and lines are switched off; stored limit values are left as they were.
    ''' EnergyFitChart.SetLimits runs in both cases so the chart follows the new state.
    ''' </summary>
    Public Sub SetProcessLimits(LimitMax As Double, LimitMin As Double, LimitsChanged As Boolean)

        If (SetLimitsCHBX.Checked = True) Then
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
        EnergyFitChart.SetLimits()
    End Sub

    'LOGGING

    Private Sub Log_CTRLS_KeyPress(sender As Object, e As KeyPressEventArgs) Handles LogHoursTXT.KeyPress, LogMinutesTXT.KeyPress
        ' Digits pass through to the box. Enter recomputes the sampling rate and is swallowed.
        ' Other control keys such as Backspace pass, and any other printable character is dropped.
        If Not (IsNumeric(e.KeyChar)) Then
            If Char.IsControl(e.KeyChar) Then
                If e.KeyChar = Chr(Keys.Enter) Then
                    Call CalcSampling()
                    e.Handled = True
                End If
            Else
                e.Handled = True
                sender.focus
            End If
        End If
    End Sub
    Private Sub LogSecondsTXT_KeyPress(sender As Object, e As KeyPressEventArgs) Handles LogSecondsTXT.KeyPress
        ' The seconds field may hold a fraction. On Enter a value below 0.25 s is cleared with an
        ' error; otherwise the full rate is recomputed from all three fields.
        e.Handled = onlyNumbers(e.KeyChar)
        If (e.Handled = True) Then
        ElseIf (Asc(e.KeyChar) = 13) Then
            If Not (String.IsNullOrWhiteSpace(LogSecondsTXT.Text)) Then
                Dim sampleRate As Double
                sampleRate = Double.Parse(LogSecondsTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture)
                If sampleRate < 0.25 Then
                    MessageBox.Show("Minimum logging time is 0.25 s ", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    LogSecondsTXT.Clear()
                Else
                    Call CalcSampling()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Set only by CalcSampling; SaveLogBTN_Click reads it to decide whether logging may start.
    ''' </summary>
    Private LogSamplingValid As Boolean
    ''' <summary>
    ''' Builds the sampling period in milliseconds from hours, minutes and fractional seconds,
    ''' folding overflow upward and writing the normalized values back to the boxes. Example: 0 h, 0
    ''' min, 90.5 s gives 90 s plus 500 ms; since 90 &gt; 60, minutes become 1 and seconds 30. The
    ''' rate is (60 + 30)·1000 + 500 = 90500. Exactly 60 is not carried because the test is &gt; 60.
    ''' More than 2 hours resets the fields to 00:00:10 and leaves the flag False.
    ''' </summary>
    Private Sub CalcSampling()
        LogSamplingValid = False
        If Not (String.IsNullOrWhiteSpace(LogSecondsTXT.Text)) And Not (String.IsNullOrWhiteSpace(LogMinutesTXT.Text)) And Not (String.IsNullOrWhiteSpace(LogHoursTXT.Text)) Then
            Dim tempSample As Double = Double.Parse(LogSecondsTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture)
            Dim sampleSecs As Int32 = Math.Truncate(tempSample)
            Dim sampleMs As Int32 = (tempSample - sampleSecs) * 1000
            Dim sampleMins As Int32 = Convert.ToInt16(LogMinutesTXT.Text)
            Dim sampleHours As Int32 = Convert.ToInt16(LogHoursTXT.Text)
            If sampleSecs > 60 Then
                sampleMins = sampleMins + Int(sampleSecs / 60)
                sampleSecs = sampleSecs Mod 60
                LogMinutesTXT.Text = CStr(sampleMins.ToString("#00"))
                LogSecondsTXT.Text = CStr(sampleSecs.ToString("#00"))
            End If
            If sampleMins > 60 Then
                sampleHours = sampleHours + Int(sampleMins / 60)
                sampleMins = sampleMins Mod 60
                LogHoursTXT.Text = CStr(sampleHours.ToString("#00"))
                LogMinutesTXT.Text = CStr(sampleMins.ToString("#00"))
                LogSecondsTXT.Text = CStr(sampleSecs.ToString("#00"))
            End If
            If sampleHours > 2 Then
                MessageBox.Show("Sampling rate exceeds maximum allowed of 2 hrs total", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                LogHoursTXT.Text = "00"
                LogMinutesTXT.Text = "00"
                LogSecondsTXT.Text = "10"
                Exit Sub
            Else
                LogSamplingRate = ((((sampleHours * 3600) + (sampleMins * 60) + sampleSecs)) * 1000) + sampleMs
                LogSamplingValid = True
            End If
        Else
            ' A blank field also leaves LogSamplingValid False, so the save button stops at its
            ' check.
            MessageBox.Show("Please complete all sampling rate fields", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
    End Sub
    Private Sub SaveLogBTN_Click(sender As Object, e As EventArgs) Handles SaveLogBTN.Click
        ' The button caption holds the logging state: "SAVE..." starts logging, and any other
        ' caption ("STOP" while logging) stops it.
        If (String.Compare(sender.text, "SAVE...") = 0) Then
            ' The rate is re-read first, so fields edited without pressing Enter apply, also to
            ' the check of the timed duration.
            Call CalcSampling()
            If Not LogSamplingValid Then Exit Sub
            ' The rate is in milliseconds, so 250 is the same 0.25 s minimum that the seconds box
            ' enforces.
            If LogSamplingRate < 250 Then
                MessageBox.Show("Minimum logging time is 0.25 s ", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            If (LogTimedCHBX.CheckState = CheckState.Checked) Then
                Call CalcLogTimedDuration()
                If Not LogTimedDurationValid Then Exit Sub
                ' The rate is converted to seconds to compare with the window, which is in
                ' seconds. A 90500 ms rate against a 60 s window is refused because no sample
                ' would fall inside it.
                If LogSamplingRate / 1000 > LogTimedDuration Then
                    MessageBox.Show("ERROR! Time window for logging is smaller then sampling rate!", "ERROR!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
            Else
                ' A zero duration is passed when timed logging is off; StartLogging then clears
                ' the timed flag and does not use it.
                LogTimedDuration = 0
            End If
            Call StartLogging(LogSamplingRate, LogTimedDuration)
        Else
            Call StopLogging()
        End If
    End Sub
    Private Sub LogTimedCHBX_CheckedChanged(sender As Object, e As EventArgs) Handles LogTimedCHBX.CheckedChanged
        If (LogTimedCHBX.CheckState = CheckState.Checked) Then
            TDLogHoursTXT.Enabled = True
            TDLogMinutesTXT.Enabled = True
            TDLogSecondsTXT.Enabled = True
        Else
            TDLogHoursTXT.Enabled = False
            TDLogMinutesTXT.Enabled = False
            TDLogSecondsTXT.Enabled = False
        End If
    End Sub

    Private Sub LogTimed_CTRLS_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TDLogSecondsTXT.KeyPress, TDLogHoursTXT.KeyPress, TDLogMinutesTXT.KeyPress
        If Not (IsNumeric(e.KeyChar)) Then
            If Char.IsControl(e.KeyChar) Then
                If e.KeyChar = Chr(Keys.Enter) Then
                    Call CalcLogTimedDuration()
                    e.Handled = True
                End If
            Else
                e.Handled = True
                sender.focus
            End If
        End If
    End Sub

    Private LogTimedDurationValid As Boolean
    ''' <summary>
    ''' Same carry rules as CalcSampling, but all three fields must parse as whole numbers and the
    ''' limit is 600 hours. The result is in seconds; for example, 01:30:00 gives 5400. The validity
    ''' flag is set only on success.
    ''' </summary>
    Private Sub CalcLogTimedDuration()
        LogTimedDurationValid = False
        Dim tmpSec, tmpMin, tmpHur As Int32
        If Not Integer.TryParse(TDLogSecondsTXT.Text, tmpSec) OrElse Not Integer.TryParse(TDLogMinutesTXT.Text, tmpMin) OrElse Not Integer.TryParse(TDLogHoursTXT.Text, tmpHur) Then
            MessageBox.Show("Please complete all timed logging fields", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        If tmpSec > 60 Then
            tmpMin = tmpMin + Int(tmpSec / 60)
            tmpSec = tmpSec Mod 60
            TDLogMinutesTXT.Text = CStr(tmpMin.ToString("#00"))
            TDLogSecondsTXT.Text = CStr(tmpSec.ToString("#00"))
        End If
        If tmpMin > 60 Then
            tmpHur = tmpHur + Int(tmpMin / 60)
            tmpMin = tmpMin Mod 60
            TDLogHoursTXT.Text = CStr(tmpHur.ToString("#00"))
            TDLogMinutesTXT.Text = CStr(tmpMin.ToString("#00"))
            TDLogSecondsTXT.Text = CStr(tmpSec.ToString("#00"))
        End If
        If tmpHur > 600 Then
            MessageBox.Show("Sampling rate exceeds maximum allowed of 600 hrs total", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            TDLogHoursTXT.Text = "00"
            TDLogMinutesTXT.Text = "00"
            TDLogSecondsTXT.Text = "10"
            Exit Sub
        Else
            LogTimedDuration = ((tmpHur * 3600) + (tmpMin * 60) + tmpSec)
            LogTimedDurationValid = True
        End If
    End Sub

    ''' <summary>
    ''' The sampling rate is handed over before Save, which receives the head name, serial,
    ''' wavelength label text and window bounds. The panel is locked and the button becomes "STOP"
    ''' only when Save returns True. If Save fails, the form stays ready for another attempt.
    ''' </summary>
    Public Sub StartLogging(LoggingSampleRate As Int32, TimedLogDuration As Int32)
        DataLogging1.SampleRate = LoggingSampleRate
        Dim tempLambda As String = LambdaLBL.Text
        Dim StartSave As Boolean = DataLogging1.Save(HeadName, HeadSerial, tempLambda, Me.Bounds)
        If StartSave Then
            If (LogTimedCHBX.CheckState = CheckState.Checked) Then
                ' The duration is set before the flag that enables timed logging.
                DataLogging1.TimedDuration = TimedLogDuration
                DataLogging1.TimedLogFlag = True
            Else
                DataLogging1.TimedLogFlag = False
            End If
            LogHoursTXT.Enabled = False
            LogMinutesTXT.Enabled = False
            LogSecondsTXT.Enabled = False
            TDLogHoursTXT.Enabled = False
            TDLogMinutesTXT.Enabled = False
            TDLogSecondsTXT.Enabled = False
            SaveLogBTN.Text = "STOP"
            SavingLogBlinkingTimer.Enabled = True
            LogTimedCHBX.Enabled = False
            LogSavingLBL64.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Undoes StartLogging's UI lock after telling the logger to stop. The label's colour is reset
    ''' so the next blink cycle starts from the neutral colour.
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
        LogSavingLBL64.BackColor = System.Drawing.SystemColors.Control
        LogSavingLBL64.Visible = False
    End Sub
    ''' <summary>
    ''' Each tick swaps the saving label between two colours. Both timers share this handler.
    ''' </summary>
    Private Sub SavingLogBlinkingTimer_Tick(sender As Object, e As EventArgs) Handles SavingLogBlinkingTimer.Tick, Timer3.Tick
        If (LogSavingLBL64.BackColor = System.Drawing.Color.LightSteelBlue) Then
            LogSavingLBL64.BackColor = System.Drawing.SystemColors.Control
        Else
            LogSavingLBL64.BackColor = System.Drawing.Color.LightSteelBlue
        End If
    End Sub
    ''' <summary>
    ''' Clicking the button while it reads "STOP" goes through the normal stop path, and then the
    ''' trend graph is frozen so the logged window stays on screen.
    ''' </summary>
    Private Sub TimedLogStopped()
        Call SaveLogBTN.PerformClick()
        TrendGraph.Freeze_CHBX.CheckState = CheckState.Checked
    End Sub
    Private Sub SetGraphForTimedLog(Timedduration As Int32)
        Call TrendGraph.SetGraphForTimedLog(Timedduration)
    End Sub
    Private Sub LoadLoggedDataBTN_Click(sender As Object, e As EventArgs) Handles LoadLoggedDataBTN.Click
        If (OpenLoggedDataDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
            If (OpenLoggedDataDialog.FileName <> "") Then
                ' A new viewer form is created for each file chosen, so several logs can be open
                ' at once.
                LoggedDataForm = New LoadDataLogForm
                LoggedDataForm.LoggedDataFileName = OpenLoggedDataDialog.FileName
                LoggedDataForm.Show()
            Else
                Exit Sub
            End If
        End If
    End Sub

    Private Sub OffSetCHKBX_CheckedChanged(sender As Object, e As EventArgs) Handles OffSetCHKBX.CheckedChanged
        If (OffSetCHKBX.CheckState = CheckState.Checked) Then
            Call Offset(True, False)
        Else
            Call Offset(False, False)
        End If
    End Sub
    ''' <summary>
    ''' Has three modes. (True, False) captures the current sample as the offset. (True, True)
    ''' reapplies the per-range values stored by an earlier capture after a gain change. (False,
    ''' False) hides the offset labels and zeroes every consumer. (False, True) does nothing.
    ''' </summary>
    Public Sub Offset(ByVal OffsetActive As Boolean, OffsetChangeRange As Boolean)
        If (OffsetActive = True And OffsetChangeRange = False) Then
            'setting offset flags 
            Graphnumber.OffsetLBL.Visible = True
            Graphnumber.OffSetMeasuLBL.Visible = True
            Graphnumber.OffSetValLBL.Visible = True
            Number.OffsetLBL.Visible = True
            Number.OffSetMeasuLBL.Visible = True
            Number.OffSetValLBL.Visible = True
            ' calculation offset value according to settings (gain, multiplication factor and units)
            ' CONSTANT VALUE OF THE OFFSET VALUE IN UNITS OF MEASUREMENT
            Number.OffsetVal = Plus2_64_Samples1.Sample / _area * MultiplyFactor * SampleMultiplyFactor
            Graphnumber.OffsetVal = Plus2_64_Samples1.Sample / _area * MultiplyFactor * SampleMultiplyFactor
            TrendGraph.OffsetVal = Plus2_64_Samples1.Sample / _area * MultiplyFactor
            StatisticsCTRL1.Offset = Plus2_64_Samples1.Sample / _area * MultiplyFactor
            DataLogging1.Offset = Plus2_64_Samples1.Sample / _area * MultiplyFactor * SampleMultiplyFactor
            'small offset values for each range , keep for when will switch to different range
            If (Gain = 100) Then
                OffsetRange100 = Plus2_64_Samples1.Sample / _area * MultiplyFactor * SampleMultiplyFactor
                OffsetRange = Plus2_64_Samples1.Sample / _area * MultiplyFactor * SampleMultiplyFactor / 1000
            ElseIf (Gain = 2 And Plus2_64_Samples1.AutoGain = 100) Then
                OffsetRange100 = Plus2_64_Samples1.Sample / _area * MultiplyFactor * SampleMultiplyFactor
                OffsetRange = Plus2_64_Samples1.Sample / _area * MultiplyFactor * SampleMultiplyFactor / 1000
            Else
                OffsetRange100 = Plus2_64_Samples1.Sample / _area * MultiplyFactor * SampleMultiplyFactor * 1000
                OffsetRange = Plus2_64_Samples1.Sample / _area * MultiplyFactor * SampleMultiplyFactor
            End If
        End If
        ' After a range change, the display, graph number and logger take OffsetRange100 at Gain
        ' 100 or Gain 2 with AutoGain 100, while trend graph and statistics always take
        ' OffsetRange.
        If (OffsetActive = True And OffsetChangeRange = True) Then
            If (Gain = 100) Then
                Number.OffsetVal = OffsetRange100
                Graphnumber.OffsetVal = OffsetRange100
                TrendGraph.OffsetVal = OffsetRange
                StatisticsCTRL1.Offset = OffsetRange
                DataLogging1.Offset = OffsetRange100
            ElseIf (Gain = 2 And Plus2_64_Samples1.AutoGain = 100) Then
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


        If (OffsetActive = False And OffsetChangeRange = False) Then
            'setting flags 
            Graphnumber.OffsetLBL.Visible = False
            Graphnumber.OffSetMeasuLBL.Visible = False
            Graphnumber.OffSetValLBL.Visible = False
            Number.OffsetLBL.Visible = False
            Number.OffSetMeasuLBL.Visible = False
            Number.OffSetValLBL.Visible = False
            ' Reseting offset value to 0
            Number.OffsetVal = 0
            Graphnumber.OffsetVal = 0
            TrendGraph.OffsetVal = 0
            StatisticsCTRL1.Offset = 0
            DataLogging1.Offset = 0
        End If

    End Sub

    Private Sub ZeroADCBTN_Click(sender As Object, e As EventArgs) Handles ZeroADCBTN.Click
        Dim ans As Int32
        ' MessageBox.Show returns a DialogResult, and it is compared with the VB OK and Cancel
        ' constants.
        ans = MessageBox.Show("Do you really want to reset ADC?", "WARNING", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning)
        If (ans = vbOK) Then
            If (OffSetCHKBX.CheckState = CheckState.Checked) Then
                ' Unchecking the box already runs Offset(False, False) through its handler; the
                ' direct call clears the offset again before zeroing.
                OffSetCHKBX.CheckState = CheckState.Unchecked
                Call Offset(False, False)
            End If
            Call ZeroADC()
        ElseIf (ans = vbCancel) Then
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Runs on the UI thread and blocks it until the device reports zeroing done. Reading is
    ''' stopped first so the status replies are not mixed with data. DoEvents lets the progress form
    ''' paint before the blocking serial exchange.
    ''' </summary>
    Public Sub ZeroADC()
        Dim Zeroing As Boolean = False
        Call StopReadingData()
        ZeroingForm.Label1.Visible = True
        ZeroingForm.Label2.Visible = False
        ZeroingForm.Show()
        System.Windows.Forms.Application.DoEvents()
        ' Any offset is cleared after the zero command because an offset taken against the old
        ' zero no longer applies.
        SendSerialCommand("*ZERO:")
        Call Offset(False, False)
        OffSetCHKBX.CheckState = CheckState.Unchecked
        Do Until Zeroing
            ' The reply's five characters from index 2 are read as a 16-bit status word and padded
            ' to 16 binary digits. Index 13 from the left is bit 2 (value 4): a status of 4 gives
            ' "0000000000000100", and the loop ends. A reply shorter than seven characters is
            ' skipped and the status is asked again.
            Dim StatusReply As String = SendSerialCommand("*STATUS:")
            If StatusReply.Length < 7 Then Continue Do
            Dim StatusDATA2 As UInt16 = Convert.ToInt16(StatusReply.Substring(2, 5))
            Dim StatusDATA2s As String = Convert.ToString(CInt(StatusDATA2), 2).PadLeft(16, "0"c)
            If CStr(StatusDATA2s(13)) = "0" Then
                Zeroing = False
            Else
                Zeroing = True
            End If
        Loop
        ' After reading restarts, the second label is shown for one second; DoEvents paints it
        ' before Sleep blocks the thread.
        Call StartReadingData(True)
        ZeroingForm.Label1.Visible = False
        ZeroingForm.Label2.Visible = True
        System.Windows.Forms.Application.DoEvents()
        Thread.Sleep(1000)
        ZeroingForm.Hide()
    End Sub

    'STATISTICS
    Private Sub StatDuration_CTRLS_Array_KeyPress(sender As Object, e As KeyPressEventArgs) Handles StatSecTXT.KeyPress, StatHoursTXT.KeyPress, StatMinTXT.KeyPress
        ' Same key filter as the logging boxes. Enter recomputes the statistics window and sends
        ' it straight to ChangeStatDuration.
        If Not (IsNumeric(e.KeyChar)) Then
            If Char.IsControl(e.KeyChar) Then
                If e.KeyChar = Chr(Keys.Enter) Then
                    Call CalcStatDuration()
                    Call ChangeStatDuration(StatDuration)
                    e.Handled = True
                End If
            Else
                e.Handled = True
                sender.focus
            End If
        End If
    End Sub
    ''' <summary>
    ''' Converts the three statistics boxes to seconds with the same carry and write-back as the
    ''' logging fields, but with no upper limit. For example, 0 h 75 min 0 s becomes 01:15:00, which
    ''' is 4500.
    ''' </summary>
    Private Sub CalcStatDuration()
        Dim tmpSec, tmpMin, tmpHur As Int32
        tmpSec = StatBoxToInt16(StatSecTXT.Text)
        tmpMin = StatBoxToInt16(StatMinTXT.Text)
        tmpHur = StatBoxToInt16(StatHoursTXT.Text)
        If tmpSec > 60 Then
            tmpMin = tmpMin + Int(tmpSec / 60)
            tmpSec = tmpSec Mod 60
            StatMinTXT.Text = CStr(tmpMin.ToString("#00"))
            StatSecTXT.Text = CStr(tmpSec.ToString("#00"))
        End If
        If tmpMin > 60 Then
            tmpHur = tmpHur + Int(tmpMin / 60)
            tmpMin = tmpMin Mod 60
            StatHoursTXT.Text = CStr(tmpHur.ToString("#00"))
            StatMinTXT.Text = CStr(tmpMin.ToString("#00"))
            StatSecTXT.Text = CStr(tmpSec.ToString("#00"))
        End If
        StatDuration = ((tmpHur * 3600) + (tmpMin * 60) + tmpSec)
    End Sub


    Private Sub StatModeCMB_SelectedIndexChanged(sender As Object, e As EventArgs) Handles StatModeCMB.SelectedIndexChanged
        ' The selected text must match one of these strings exactly to choose a mode (Off 0,
        ' Continuos 1, Repeated 2, Single 3). Any other text leaves the mode unchanged, but the
        ' duration below is still reapplied.
        Dim tmp As String = StatModeCMB.SelectedItem.ToString
        Select Case tmp
            Case "Off" : ChangeStatMode(0)
            Case "Continuos" : ChangeStatMode(1)
            Case "Repeated" : ChangeStatMode(2)
            Case "Single" : ChangeStatMode(3)
        End Select
        Call CalcStatDuration()
        Call ChangeStatDuration(StatDuration)
    End Sub


    ''' <summary>
    ''' Resetting recomputes the statistics window from the boxes and reapplies it through
    ''' ChangeStatDuration; nothing else is done here.
    ''' </summary>
    Private Sub ResetStatBTN_Click(sender As Object, e As EventArgs) Handles ResetStatBTN.Click
        Call CalcStatDuration()
        Call ChangeStatDuration(StatDuration)
    End Sub

End Class
