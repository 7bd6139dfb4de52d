' Runs the settings panels of the meter's main form: beam area, scale factor, process limits, data
' logging, offset and zeroing, statistics, wavelength, display and measure mode, decimals,
' averaging and screenshots. Text boxes filter keystrokes, then commit on Enter or on TextChanged
' into form-wide fields such as _area, MultiplyFactor, LogSamplingRate, LogTimedDuration,
' StatDuration, Decimals and AverageVal, which other parts of the form read. Each change is pushed
' on to the display controls, DataLogging1 and StatisticsCTRL1, often followed by
' SetCTRLSMaxRanges and SetGainsOnMeasureMode so full scales follow the new value. Commands to the
' meter go through SendSerialCommand between StopReadingData and StartReadingData. The save
' buttons act as toggles through their caption, "SAVE..." or "STOP".
Imports LBIndustrialCtrls
Imports LBIndustrialCtrls.DialogBoxCreator
Imports System.Threading
Imports System.Math
Imports System.Globalization

Partial Public Class PcLinkFORM
    Inherits System.Windows.Forms.Form

    '******************************************************************************************
    '****************************** Beam Settings Panel ***************************************
    '******************************************************************************************
    Private Sub BeamCircularCHBX_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles BeamCircularCHBX.CheckedChanged
        ' The circular and rectangular boxes behave as a pair where at most one is checked, and
        ' checking one recomputes the area from the dimensions already typed.
        Dim BeamArea_cm2 As Double
        Dim BeamDiam_mm As Double

        If BeamCircularCHBX.CheckState = CheckState.Checked Then
            ' This must come first: if the rectangular box was checked, unchecking it runs its own
            ' handler at once, which disables and clears the area box and takes "/cm2" off
            ' MeasureUnit. The lines below then re-enable the area box, and AreaDensity(True) adds
            ' the suffix back, so the unit ends with exactly one "/cm2". If the other box was
            ' already unchecked, no event fires.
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
            ' An empty or unparseable diameter leaves the area box as it is (empty after a switch
            ' from rectangular), so _area stays 1 until a valid diameter is typed.
            If Not (String.IsNullOrWhiteSpace(BeamCircDiamTXT.Text)) AndAlso Double.TryParse(BeamCircDiamTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture, BeamDiam_mm) Then
                ' The diameter is halved to a radius and converted from mm to cm. For example, 10
                ' mm gives a radius of 5 mm, or 0.5 cm, and PI * 0.5 * 0.5 is shown as 0.7854 cm2.
                BeamDiam_mm = BeamDiam_mm / 2
                BeamArea_cm2 = PI * (BeamDiam_mm / 10) * (BeamDiam_mm / 10)
                ' Writing the area box raises BeamAreaTXT_TextChanged, which stores _area and
                ' rescales the full-scale ranges.
                BeamAreaTXT.Text = BeamArea_cm2.ToString("#0.0000")
            End If
            AreaDensity(True)
        Else
            DiamLBL.Enabled = False
            BeamCircDiamTXT.Enabled = False
            BeamAreaTXT.Enabled = False
            ' Clearing the area box makes BeamAreaTXT_TextChanged set _area back to 1, so readings
            ' are no longer divided by an area.
            BeamAreaTXT.Clear()
            AreaLBL.Enabled = False
            cm2LBL.Enabled = False
            ' Removes the "/cm2" that AreaDensity(True) appended when this box was checked.
            AreaDensity(False)
        End If


    End Sub

    Private Sub BeamRectCHBX_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles BeamRectCHBX.CheckedChanged
        Dim BeamArea_cm2 As Double
        Dim BeamLenght_mm As Double
        Dim BeamWidth_mm As Double

        If (BeamRectCHBX.CheckState = CheckState.Checked) Then
            ' As in the circular handler, the other box is unchecked first so that its Else branch
            ' (disable, clear and remove "/cm2") runs before this branch re-enables the area box
            ' and appends the suffix.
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
            ' Both dimensions must be present and parse in the current culture; otherwise no area
            ' is written and _area stays at 1.
            If Not (String.IsNullOrWhiteSpace(BeamRectLengthTXT.Text)) And Not (String.IsNullOrWhiteSpace(BeamRectWidthTXT.Text)) AndAlso Double.TryParse(BeamRectWidthTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture, BeamWidth_mm) AndAlso Double.TryParse(BeamRectLengthTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture, BeamLenght_mm) Then
                ' Each side goes from mm to cm before the product is taken. For example, 20 mm by
                ' 5 mm gives 2 cm * 0.5 cm = 1.0000 cm2.
                BeamArea_cm2 = (BeamWidth_mm / 10) * (BeamLenght_mm / 10)
                BeamAreaTXT.Text = BeamArea_cm2.ToString("#0.0000")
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

    Private Sub BeamTXTs_keypress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles BeamRectWidthTXT.KeyPress, BeamRectLengthTXT.KeyPress, BeamCircDiamTXT.KeyPress
        ' OnlyNumbers decides whether the key is swallowed. A True result both suppresses the
        ' character and shows an error box for each rejected key.
        e.Handled = OnlyNumbers(e.KeyChar)
        If e.Handled = True Then
            MessageBox.Show("Character typed is not a number", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else

        End If
    End Sub

    ''' <summary>
    ''' Recomputes the circular area on each edit, but only while the circular box is checked, so
    ''' typing in a disabled context changes nothing.
    ''' </summary>
    Private Sub BeamCircDiamTXT_TextChanged(sender As System.Object, e As System.EventArgs) Handles BeamCircDiamTXT.TextChanged
        Dim BeamArea_cm2 As Double
        Dim BeamDiam_mm As Double

        If ((BeamCircularCHBX.CheckState = CheckState.Checked) And Not (String.IsNullOrWhiteSpace(BeamCircDiamTXT.Text))) Then

            ' Partial input that does not yet parse, such as a lone sign, leaves the current area
            ' untouched rather than raising an error.
            If Not Double.TryParse(BeamCircDiamTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture, BeamDiam_mm) Then
                Exit Sub
            End If
            BeamDiam_mm = BeamDiam_mm / 2
            ' The limits apply to the radius, so the accepted diameter runs from 0.02 mm to 198
            ' mm, as the message says.
            If ((BeamDiam_mm < 0.01) Or (BeamDiam_mm > 99)) Then
                MessageBox.Show("Diameter value must be between 0.02mm and 198mm", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' Setting the text re-enters this handler with "2", which computes the area for a
                ' 2 mm diameter: a radius of 0.1 cm gives 0.0314 cm2.
                BeamCircDiamTXT.Text = "2"
                Exit Sub
            End If
            BeamArea_cm2 = PI * (BeamDiam_mm / 10) * (BeamDiam_mm / 10)
            BeamAreaTXT.Text = BeamArea_cm2.ToString("#0.0000")
        End If
        ' An emptied diameter box clears the area, which resets _area to 1 through the area box's
        ' own handler.
        If ((BeamCircularCHBX.CheckState = CheckState.Checked) And (String.IsNullOrWhiteSpace(BeamCircDiamTXT.Text))) Then
            BeamAreaTXT.Clear()
        End If
    End Sub


    ''' <summary>
    ''' One handler serves both rectangular boxes. It needs both values before it computes, so the
    ''' first box filled in yields no area yet.
    ''' </summary>
    Private Sub BeamRectLengthTXT_TextChanged(sender As System.Object, e As System.EventArgs) Handles BeamRectWidthTXT.TextChanged, BeamRectLengthTXT.TextChanged
        Dim BeamArea_cm2 As Double
        Dim BeamLenght_mm As Double
        Dim BeamWidth_mm As Double

        If ((BeamRectCHBX.CheckState = CheckState.Checked) And (Not (String.IsNullOrWhiteSpace(BeamRectLengthTXT.Text)) And Not (String.IsNullOrWhiteSpace(BeamRectWidthTXT.Text)))) Then

            ' OrElse stops at the first failed parse, so an unparseable width leaves the length
            ' unread and the shown area unchanged.
            If Not Double.TryParse(BeamRectWidthTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture, BeamWidth_mm) OrElse Not Double.TryParse(BeamRectLengthTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture, BeamLenght_mm) Then
                Exit Sub
            End If
            ' Each side is checked on its own against 0.01 mm to 99 mm, so the largest accepted
            ' area is 9.9 cm * 9.9 cm = 98.01 cm2.
            If ((BeamWidth_mm < 0.01) Or (BeamWidth_mm > 99) Or (BeamLenght_mm < 0.01) Or (BeamLenght_mm > 99)) Then
                MessageBox.Show("Width and Length values must be between 0.01mm and 99mm", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' Both sides are reset to 2 mm. Each assignment raises TextChanged again, and with
                ' both at 2 the area becomes 0.2 cm * 0.2 cm = 0.0400 cm2.
                BeamRectWidthTXT.Text = "2"
                BeamRectLengthTXT.Text = "2"
                Exit Sub
            End If
            BeamArea_cm2 = (BeamWidth_mm / 10) * (BeamLenght_mm / 10)
            BeamAreaTXT.Text = BeamArea_cm2.ToString("#0.0000")
        End If

        ' Clears the area when a dimension box is emptied, which returns _area to 1.
        If ((BeamRectCHBX.CheckState = CheckState.Checked) And (String.IsNullOrWhiteSpace(BeamRectLengthTXT.Text)) Or (String.IsNullOrWhiteSpace(BeamRectWidthTXT.Text))) Then
            BeamAreaTXT.Clear()

        End If

    End Sub

    ''' <summary>
    ''' The area divides every reading; no area is 1. Full scales and range captions follow it.
    ''' </summary>
    Private Sub BeamAreaTXT_TextChanged(sender As System.Object, e As System.EventArgs) Handles BeamAreaTXT.TextChanged
        ' The area text is written by the beam handlers in the current culture with "#0.0000", so
        ' parsing it back with the same culture recovers the value. Text typed directly into the
        ' box must also parse, or Double.Parse raises an exception here.
        If Not String.IsNullOrEmpty(BeamAreaTXT.Text) Then
            _area = Double.Parse(BeamAreaTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture)
        Else
            _area = 1
        End If
        ' The ranges are rescaled first and the gains afterwards, both from the new _area.
        SetCTRLSMaxRanges()
        SetGainsOnMeasureMode()
    End Sub

    ''' <summary>
    ''' Adds or removes the per-area suffix on MeasureUnit. Calls have to alternate, since the False
    ''' branch cuts off the last four characters whatever they are.
    ''' </summary>
    Public Sub AreaDensity(Activate As Boolean)

        If Activate = True Then
            ' For example, "W" becomes "W/cm2", and the False branch turns it back into "W".
            MeasureUnit = MeasureUnit + "/cm2"
        Else
            MeasureUnit = MeasureUnit.Remove(MeasureUnit.Length - 4)
        End If
    End Sub

    '************************************************
    '******************* Multiply factor ***************
    '************************************************
    Private Sub MulFactorTXT_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles MulFactorTXT.KeyPress
        'handles the text box entry value, just number acepted
        e.Handled = OnlyNumbers2(e.KeyChar)
        If e.Handled = True Then
        End If

        ' Enter (character 13) commits the factor. Other keys only pass through the OnlyNumbers2
        ' filter above.
        If (Asc(e.KeyChar) = 13) Then

            Dim MultiplyFactor As Double
            ' The first parse only checks the text. Invalid text shows an error and leaves
            ' MultiplyFactor at its current value.
            Try
                Double.Parse(MulFactorTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture)
            Catch ex As Exception
                MessageBox.Show("Not a valid number", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try
            MultiplyFactor = Double.Parse(MulFactorTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture)
            ' Zero and negative factors are refused, so a committed factor is always greater than
            ' 0.
            If (MultiplyFactor > 0) Then
                ChangeMulFactor(Double.Parse(MulFactorTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture))
            Else
                MessageBox.Show("Multiply factor must be greater than 0", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Stores the scale factor, marks the status label when it is not the neutral 1, and pushes the
    ''' factor to the data logger before the gains and ranges are recomputed.
    ''' </summary>
    Public Sub ChangeMulFactor(ByVal MulFactor As Double)

        MultiplyFactor = MulFactor
        If (MulFactor <> 1) Then
            MulFactorLBL.BackColor = Color.FromArgb(247, 156, 66)
            ' The label shows the raw Double through string concatenation, so 2.5 appears as
            ' "Scale Factor = 2.5".
            MulFactorLBL.Text = "Scale Factor = " & MultiplyFactor
        Else
            MulFactorLBL.BackColor = Color.LightSteelBlue
            MulFactorLBL.Text = "Scale Factor = 1"
        End If

        ' The logger gets its own copy, so logged values are scaled with the factor in effect from
        ' this point on.
        DataLogging1.MultiplyFactor = MultiplyFactor
        SetGainsOnMeasureMode()
        SetCTRLSMaxRanges()

    End Sub


    ''' <summary>
    ''' Turning the limits on reads both boxes and applies them only when max is greater than min.
    ''' Turning them off calls SetProcessLimits with the stored values, and that call takes its
    ''' disabling branch because the checkbox is now unchecked.
    ''' </summary>
    Private Sub SetLimitsCHBX_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles SetLimitsCHBX.CheckedChanged
        If SetLimitsCHBX.Checked = True Then
            GetProcessLimits()
            If ((ProcessMax > ProcessMin) And (ProcessMin < ProcessMax)) Then
                ' False tells the charts that the limits were switched on, not edited; the Enter
                ' handler below passes True.
                SetProcessLimits(ProcessMax, ProcessMin, False)
                Exit Sub
            End If
        Else

            SetProcessLimits(ProcessMax, ProcessMin, False)

        End If
    End Sub

    ''' <summary>
    ''' Enter in either limit box re-reads both boxes and pushes the pair only when it is ordered,
    ''' so a max that is not above the min is ignored without a message.
    ''' </summary>
    Private Sub LimitsMaxTXT_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles LimitsMINTXT.KeyPress, LimitsMaxTXT.KeyPress
        'handles the text box entry value, just number acepted
        e.Handled = OnlyNumbers(e.KeyChar)
        If e.Handled = True Then
        End If

        If (Asc(e.KeyChar) = 13) Then
            ' While the limits checkbox is unchecked, SetProcessLimits only deactivates the
            ' limits, so Enter still stores the values but they are not shown.
            GetProcessLimits()
            If ((ProcessMax > ProcessMin) And (ProcessMin < ProcessMax)) Then
                SetProcessLimits(ProcessMax, ProcessMin, True)
            End If
        End If

    End Sub

    ''' <summary>
    ''' A blank box counts as 0. For example, max "5" with min blank gives the pair (5, 0), which
    ''' passes the max &gt; min test. Non-numeric text raises an exception from Double.Parse.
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
    ''' Which branch runs depends on SetLimitsCHBX, not on the arguments, so the values passed are
    ''' used only while the box is checked.
    ''' </summary>
    Public Sub SetProcessLimits(LimitMax As Double, LimitMin As Double, ByVal LimitsChanged As Boolean)

        If SetLimitsCHBX.Checked = True Then

            TrendGraph.ProcessLimitsActive = True
            TrendGraph.ProcessLimitMax = LimitMax
            TrendGraph.ProcessLimitMin = LimitMin
            ' Only the two charts receive the changed flag; the logger and the numeric display
            ' take the values alone.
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
            ' The numeric display also draws the two limit lines, which are shown only while the
            ' limits are active.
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
        ' Called in both branches, so the fit chart redraws its limits whether they were turned
        ' on, edited or turned off.
        EnergyFitChart.SetLimits()
    End Sub

    '**********************************************************
    '******************* Logging Panel *********************************
    '************************************************************
    Private Sub Log_CTRLS_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles LogHoursTXT.KeyPress, LogMinutesTXT.KeyPress
        ' Digits pass through unchanged. Control keys other than Enter (such as backspace) also
        ' pass, Enter commits the sampling time, and every other character is swallowed.
        If Not IsNumeric(e.KeyChar) Then
            If Char.IsControl(e.KeyChar) Then
                If e.KeyChar = Chr(13) Then
                    CalcSampling()
                    e.Handled = True

                End If

                'handles the text box entry value, just number acepted For other key-presses

            Else
                e.Handled = True
                ' sender is used late-bound, so this relies on every handled sender being a
                ' control with a Focus method.
                sender.focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Seconds may carry a fraction here, unlike the hours and minutes boxes, since OnlyNumbers
    ''' replaces the plain digit check.
    ''' </summary>
    Private Sub LogSecondsTXT_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles LogSecondsTXT.KeyPress
        Dim TimeSec As Double
        'handles the text box entry value, just number acepted
        e.Handled = OnlyNumbers(e.KeyChar)
        If e.Handled = True Then

        ElseIf (Asc(e.KeyChar) = 13) Then
            If Not (String.IsNullOrWhiteSpace(LogSecondsTXT.Text)) Then
                TimeSec = Double.Parse(LogSecondsTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture)
                ' Enter with a value below 0.25 s clears the box, so the next CalcSampling call
                ' reports incomplete fields.
                If (TimeSec < 0.25) Then
                    MessageBox.Show("Minimum logging time is 0.25 s ", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    LogSecondsTXT.Clear()
                Else
                    CalcSampling()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Set by CalcSampling and read by SaveLogBTN_Click right after the call, so logging starts
    ''' only from a sampling time that passed every check.
    ''' </summary>
    Private LogSamplingValid As Boolean

    ''' <summary>
    ''' Turns the three sampling boxes into LogSamplingRate in milliseconds, carrying excess seconds
    ''' into minutes and excess minutes into hours and writing the normalized values back. It starts
    ''' by clearing LogSamplingValid, so any early exit leaves the rate marked invalid.
    ''' </summary>
    Private Sub CalcSampling()
        LogSamplingValid = False
        ' All three boxes must be filled; "0" is a valid entry, a blank box is not.
        If Not String.IsNullOrWhiteSpace(LogSecondsTXT.Text) And Not String.IsNullOrWhiteSpace(LogMinutesTXT.Text) And Not String.IsNullOrWhiteSpace(LogHoursTXT.Text) Then
            Dim TimeSec As Double
            Dim seconds As Integer
            Dim milliseconds As Integer
            Dim minutes As Integer
            Dim hours As Integer

            TimeSec = Double.Parse(LogSecondsTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture)
            ' The whole seconds and the fraction are kept apart. For example, 125.5 gives seconds
            ' = 125, and the line below gives milliseconds = 500, rounded to an Integer.
            seconds = Truncate(TimeSec)
            milliseconds = (TimeSec - seconds) * 1000
            ' Convert.ToInt16 accepts only whole numbers up to 32767; other text raises an
            ' exception that this method does not catch.
            minutes = Convert.ToInt16(LogMinutesTXT.Text)
            hours = Convert.ToInt16(LogHoursTXT.Text)
            ' Only more than 60 is carried, so exactly 60 s stays as 60. For 125 s, Int(125 / 60)
            ' adds 2 minutes and leaves 5 s, so the boxes show 02 and 05.
            If (seconds > 60) Then
                minutes = minutes + Int(seconds / 60)
                seconds = seconds Mod 60
                LogMinutesTXT.Text = minutes.ToString("#00")
                LogSecondsTXT.Text = seconds.ToString("#00")
            End If
            ' Minutes left after the seconds carry move into hours the same way: 75 minutes become
            ' 1 hour and 15 minutes.
            If (minutes > 60) Then
                hours = hours + Int(minutes / 60)
                minutes = minutes Mod 60
                LogHoursTXT.Text = hours.ToString("#00")
                LogMinutesTXT.Text = minutes.ToString("#00")
                LogSecondsTXT.Text = seconds.ToString("#00")
            End If

            ' The limit is tested on the hours field after both carries. On failure the boxes
            ' reset to 00:00:10 and LogSamplingValid stays False.
            If (hours > 2) Then
                MessageBox.Show("Sampling rate exceeds maximum allowed of 2 hrs total", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                LogHoursTXT.Text = "00"
                LogMinutesTXT.Text = "00"
                LogSecondsTXT.Text = "10"
                Exit Sub
            End If

            ' For example, 0 h, 2 min and 5.5 s give ((0 + 120 + 5) * 1000) + 500 = 125500 ms.
            LogSamplingRate = (((hours * 3600) + (minutes * 60) + seconds) * 1000) + milliseconds
            LogSamplingValid = True
        Else
            MessageBox.Show("Please complete all sampling rate fields", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub


    ''' <summary>
    ''' The caption is the button's state: "SAVE..." starts logging after validation, and any other
    ''' caption (the "STOP" set by StartLogging) stops it.
    ''' </summary>
    Private Sub SaveLogBTN_Click(sender As System.Object, e As System.EventArgs) Handles SaveLogBTN.Click

        If String.Compare(sender.text, "SAVE...") = 0 Then

            Call CalcSampling()
            If Not LogSamplingValid Then Exit Sub
            ' A second check of the 0.25 s minimum in milliseconds, because CalcSampling itself
            ' accepts any non-negative seconds value.
            If LogSamplingRate < 250 Then
                MessageBox.Show("Minimum logging time is 0.25 s ", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            'check which save mode is selected (Manual or definite Time, and calculates the time length accordingly

            If LogTimedCHBX.CheckState = CheckState.Checked Then
                Call CalcLogTimedDuration()
                If Not LogTimedDurationValid Then Exit Sub

                ' The sampling rate in ms is compared with the timed window in seconds. For
                ' example, a 10000 ms rate against a 5 s window is refused, because not even one
                ' sample would fall inside the window.
                If LogSamplingRate / 1000 > LogTimedDuration Then
                    MessageBox.Show("ERROR! Time window for logging is smaller then sampling rate!", "ERROR!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If

            Else
                LogTimedDuration = 0
            End If

            'call the function that actually starts saving, sampling rate in msec, duration in seconds (0 for continuous saving)
            StartLogging(LogSamplingRate, LogTimedDuration)
        Else

            'stops saving 
            StopLogging()


        End If

    End Sub


    ''' <summary>
    ''' The timed-duration boxes are usable only while timed logging is selected.
    ''' </summary>
    Private Sub LogTimedCHBX_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles LogTimedCHBX.CheckedChanged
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

    ''' <summary>
    ''' Same key filter as the sampling boxes: digits and control keys pass, Enter computes the
    ''' timed duration, and anything else is swallowed.
    ''' </summary>
    Private Sub LogTimed_CTRLS_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TDLogSecondsTXT.KeyPress, TDLogHoursTXT.KeyPress, TDLogMinutesTXT.KeyPress

        If Not IsNumeric(e.KeyChar) Then
            If Char.IsControl(e.KeyChar) Then
                If e.KeyChar = Chr(13) Then
                    CalcLogTimedDuration()
                    e.Handled = True

                End If

                'handles the text box entry value, just number acepted For other key-presses

            Else
                e.Handled = True
                sender.focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Cleared at the start of each CalcLogTimedDuration and set only when that call ends
    ''' successfully, so SaveLogBTN_Click can test it straight after the call.
    ''' </summary>
    Private LogTimedDurationValid As Boolean

    ''' <summary>
    ''' Works like CalcSampling but with whole seconds, a 600-hour cap and a result in seconds
    ''' rather than milliseconds.
    ''' </summary>
    Private Sub CalcLogTimedDuration()
        LogTimedDurationValid = False
        Dim seconds As Integer
        Dim minutes As Integer
        Dim hours As Integer


        ' All three boxes must hold integers; a blank or fractional entry fails TryParse and stops
        ' with a message.
        If Not Integer.TryParse(TDLogSecondsTXT.Text, seconds) OrElse Not Integer.TryParse(TDLogMinutesTXT.Text, minutes) OrElse Not Integer.TryParse(TDLogHoursTXT.Text, hours) Then
            MessageBox.Show("Please complete all timed logging fields", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        ' For example, 0 h 90 min 150 s: the seconds carry gives 92 min 30 s, and the minutes
        ' carry below gives 1 h 32 min 30 s.
        If (seconds > 60) Then
            minutes = minutes + Int(seconds / 60)
            seconds = seconds Mod 60
            TDLogMinutesTXT.Text = minutes.ToString("#00")
            TDLogSecondsTXT.Text = seconds.ToString("#00")
        End If
        If (minutes > 60) Then
            hours = hours + Int(minutes / 60)
            minutes = minutes Mod 60
            TDLogHoursTXT.Text = hours.ToString("#00")
            TDLogMinutesTXT.Text = minutes.ToString("#00")
            TDLogSecondsTXT.Text = seconds.ToString("#00")
        End If

        ' Above 600 hours the boxes reset to 00:00:10 and LogTimedDurationValid stays False.
        If (hours > 600) Then
            MessageBox.Show("Sampling rate exceeds maximum allowed of 600 hrs total", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            TDLogHoursTXT.Text = "00"
            TDLogMinutesTXT.Text = "00"
            TDLogSecondsTXT.Text = "10"
            Exit Sub
        End If

        ' The duration is in seconds; 1 h 32 min 30 s gives 3600 + 1920 + 30 = 5550.
        LogTimedDuration = ((hours * 3600) + (minutes * 60) + seconds)
        LogTimedDurationValid = True
    End Sub

    ''' <summary>
    ''' Hands the sampling settings to DataLogging1 and, if it starts saving, locks the logging
    ''' inputs and switches the button to "STOP" with the blinking label.
    ''' </summary>
    Public Sub StartLogging(LoggingSampleRate As Integer, TimedLogDuration As Integer)
        Dim Lambda As String
        Dim SavingON As Boolean

        ' The timed duration is passed on only when the timed box is checked; otherwise only the
        ' flag is cleared and the logger's previous duration remains.
        DataLogging1.SampleRate = LoggingSampleRate
        If LogTimedCHBX.CheckState = CheckState.Checked Then
            DataLogging1.TimedDuration = TimedLogDuration
            DataLogging1.TimedLogFlag = True
        Else
            DataLogging1.TimedLogFlag = False
        End If

        ' The wavelength caption and the form's current Bounds go to the logger together with the
        ' head name and serial.
        Lambda = LambdaLBL.Text
        'call the function that actually starts saving

        SavingON = DataLogging1.Save(HeadName, HeadSerial, Lambda, Bounds)
        ' If Save returns False, every input stays enabled and the button still reads "SAVE...",
        ' so the user can simply try again.
        If (SavingON = True) Then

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
    ''' Undoes everything StartLogging locked and resets the blinking label's colour, so the label
    ''' is plain the next time it appears.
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
    ''' Each tick swaps the label between two colours, so the blink rate follows the timer interval.
    ''' </summary>
    Private Sub SavingLogBlinkingTimer_Tick(sender As System.Object, e As System.EventArgs) Handles SavingLogBlinkingTimer.Tick
        If (LogSavingLBL.BackColor = Color.LightSteelBlue) Then
            LogSavingLBL.BackColor = SystemColors.Control
        Else
            LogSavingLBL.BackColor = Color.LightSteelBlue
        End If
    End Sub

    ''' <summary>
    ''' Clicking the save button while it reads "STOP" takes the StopLogging path, so the buttons
    ''' reset as for a manual stop; the trend graph is then frozen to keep the logged trace on
    ''' screen.
    ''' </summary>
    Private Sub TimedLogStopped()
        SaveLogBTN.PerformClick()
        TrendGraph.Freeze_CHBX.CheckState = CheckState.Checked
    End Sub

    ''' <summary>
    ''' Passes the timed duration on to the trend graph unchanged.
    ''' </summary>
    Private Sub SetGraphForTimedLog(ByVal Timedduration As Integer)

        TrendGraph.SetGraphForTimedLog(Timedduration)

    End Sub

    Private Sub LoadLoggedDataBTN_Click(sender As Object, e As System.EventArgs) Handles LoadLoggedDataBTN.Click
        If OpenLoggedDataDialog.ShowDialog() = DialogResult.OK Then
            ' The logged-data viewer opens only when the dialog returns OK with a file name; each
            ' load creates a new viewer form.
            If (Not (OpenLoggedDataDialog.FileName = "")) Then
                LoggedDataForm = New LoadDataLogForm
                LoggedDataForm.LoggedDataFileName = OpenLoggedDataDialog.FileName
                LoggedDataForm.Show()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checking the box captures the offset from the current reading; unchecking clears it on all
    ''' displays.
    ''' </summary>
    Private Sub OffSetCHKBX_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles OffSetCHKBX.CheckedChanged
        If (OffSetCHKBX.CheckState = CheckState.Checked) Then
            Offset(True)
        Else
            Offset(False)
        End If
    End Sub

    ''' <summary>
    ''' Shows or hides the offset labels on both numeric displays and sets or zeroes the offset on
    ''' every display and on the statistics control.
    ''' </summary>
    Public Sub Offset(ByVal OffsetActive As Boolean)

        If OffsetActive = True Then
            Graphnumber.OffsetLBL.Visible = True
            Graphnumber.OffSetMeasuLBL.Visible = True
            Graphnumber.OffSetValLBL.Visible = True
            Number.OffsetLBL.Visible = True
            Number.OffSetMeasuLBL.Visible = True
            Number.OffSetValLBL.Visible = True
            ' The offset is the present reading taken at the moment the box is checked, scaled the
            ' same way as the displayed value. For example, a sample of 2.0 with _area 1,
            ' MultiplyFactor 1.5 and SampleMultiplyFactor 1 gives 3.0. The statistics apply
            ' SampleMultiplyFactor themselves, so theirs is taken without it.
            Number.OffsetVal = (PcLinkSamples1.Sample / _area) * MultiplyFactor * SampleMultiplyFactor
            Graphnumber.OffsetVal = (PcLinkSamples1.Sample / _area) * MultiplyFactor * SampleMultiplyFactor
            TrendGraph.OffsetVal = (PcLinkSamples1.Sample / _area) * MultiplyFactor * SampleMultiplyFactor
            StatisticsCTRL1.Offset = (PcLinkSamples1.Sample / _area) * MultiplyFactor

        Else
            Graphnumber.OffsetLBL.Visible = False
            Graphnumber.OffSetMeasuLBL.Visible = False
            Graphnumber.OffSetValLBL.Visible = False
            Number.OffsetLBL.Visible = False
            Number.OffSetMeasuLBL.Visible = False
            Number.OffSetValLBL.Visible = False
            ' Zeroing resets all four offsets, so the readings go back to their unshifted values.
            Number.OffsetVal = 0
            Graphnumber.OffsetVal = 0
            TrendGraph.OffsetVal = 0
            StatisticsCTRL1.Offset = 0
        End If
    End Sub

    ''' <summary>
    ''' Asks for confirmation before zeroing the ADC; Cancel leaves everything as it is.
    ''' </summary>
    Private Sub ZeroADCBTN_Click(sender As Object, e As System.EventArgs) Handles ZeroADCBTN.Click
        Dim Answer As Integer

        Answer = MessageBox.Show("Do you really want to reset ADC?", "WARNING", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning)
        ' MessageBox.Show returns a DialogResult, whose OK and Cancel values equal vbOK and
        ' vbCancel.
        If Answer = vbOK Then
            ZeroADC()
        ElseIf Answer = vbCancel Then
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Runs the zeroing on the UI thread: reading stops, the meter is sent the zero command, the
    ''' form waits, the offset is cleared and reading starts again.
    ''' </summary>
    Public Sub ZeroADC()
        Dim NewThreshold As String

        ' Reading is stopped first so that the serial exchange for the zero command does not
        ' overlap the running acquisition.
        StopReadingData()
        ZeroingForm.Label1.Visible = True
        ZeroingForm.Label2.Visible = False
        ZeroingForm.Show()
        ' DoEvents lets the zeroing window paint before the blocking command and sleep that
        ' follow.
        Application.DoEvents()
        NewThreshold = SendSerialCommand("*ZERO:")
        ' The UI is blocked for 3.5 s while the meter zeros; nothing is read during this wait.
        Thread.Sleep(3500)
        Offset(False)
        ' Unchecking the box raises its CheckedChanged event, which calls Offset(False) again; the
        ' direct call above already cleared the offset.
        OffSetCHKBX.CheckState = CheckState.Unchecked

        ZeroingForm.Label1.Visible = False
        ZeroingForm.Label2.Visible = True
        Application.DoEvents()
        ' Gives the second label a second on screen before the window closes and reading resumes.
        Thread.Sleep(1000)
        ZeroingForm.Close()
        StartReadingData()

    End Sub

    '************************************************************
    '***************** Statistic panel ******************************
    '************************************************************
    Private Sub StatDuration_CTRLS_Array_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles StatSecTXT.KeyPress, StatMinTXT.KeyPress, StatHoursTXT.KeyPress
        ' The statistics duration boxes use the same filter; Enter both computes the duration and
        ' applies it, which resets the statistics.
        If Not IsNumeric(e.KeyChar) Then
            If Char.IsControl(e.KeyChar) Then
                If e.KeyChar = Chr(13) Then
                    CalcStatDuration()
                    ChangeStatDuration(StatDuration)
                    e.Handled = True
                End If
                'handles the text box entry value, just number acepted For other key-presses
            Else
                e.Handled = True
                sender.focus()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Normalizes the three statistics boxes with the same carries as the logging boxes and stores
    ''' the total in seconds in StatDuration.
    ''' </summary>
    Private Sub CalcStatDuration()
        Dim seconds As Integer
        Dim minutes As Integer
        Dim hours As Integer


        ' StatBoxToInt16 converts each box; the carries below assume it returns whole numbers.
        seconds = StatBoxToInt16(StatSecTXT.Text)
        minutes = StatBoxToInt16(StatMinTXT.Text)
        hours = StatBoxToInt16(StatHoursTXT.Text)
        ' For example, 0 h 0 min 75 s becomes 0 h 1 min 15 s, and StatDuration is 75.
        If (seconds > 60) Then
            minutes = minutes + Int(seconds / 60)
            seconds = seconds Mod 60
            StatMinTXT.Text = minutes.ToString("#00")
            StatSecTXT.Text = seconds.ToString("#00")
        End If
        If (minutes > 60) Then
            hours = hours + Int(minutes / 60)
            minutes = minutes Mod 60
            StatHoursTXT.Text = hours.ToString("#00")
            StatMinTXT.Text = minutes.ToString("#00")
            StatSecTXT.Text = seconds.ToString("#00")
        End If
        StatDuration = ((hours * 3600) + (minutes * 60) + seconds)
    End Sub

    ''' <summary>
    ''' The chosen item's text selects the mode, so the Case strings must match the combo items
    ''' exactly; an unmatched item keeps the current mode but still resets the statistics through
    ''' the duration call below.
    ''' </summary>
    Private Sub StatModeCMB_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles StatModeCMB.SelectedIndexChanged
        Select Case StatModeCMB.SelectedItem.ToString
            Case "Off"
                ChangeStatMode(StatisticMode.StatisticOff)
            Case "Continuos"
                ChangeStatMode(StatisticMode.StatisticContinuous)
            Case "Repeated"
                ChangeStatMode(StatisticMode.StatisticRepeated)
            Case "Single"
                ChangeStatMode(StatisticMode.StatisticSingle)
        End Select
        ' Every mode change reapplies the duration, which clears the statistics display and
        ' accumulated values.
        CalcStatDuration()
        ChangeStatDuration(StatDuration)
    End Sub

    ''' <summary>
    ''' Reset just reapplies the current box values, and ChangeStatDuration clears the statistics as
    ''' a side effect.
    ''' </summary>
    Private Sub ResetStatBTN_Click(sender As System.Object, e As System.EventArgs) Handles ResetStatBTN.Click
        CalcStatDuration()
        ChangeStatDuration(StatDuration)
    End Sub

    ''' <summary>
    ''' As with logging, the caption decides whether the click starts or stops saving.
    ''' </summary>
    Private Sub StatSaveBTN_Click(sender As System.Object, e As System.EventArgs) Handles StatSaveBTN.Click
        If String.Compare(sender.text, "SAVE...") = 0 Then
            SaveStat()
        Else
            StopSaveStat()
        End If
    End Sub


    ''' <summary>
    ''' Any duration change, even to the same value, clears both the statistics display and the
    ''' accumulated values.
    ''' </summary>
    Public Sub ChangeStatDuration(ByVal Duration As Integer)
        StatDuration = Duration
        StatisticsCTRL1.StatisticDuration = StatDuration
        StatisticsCTRL1.ResetDisplay()
        StatisticsCTRL1.ResetValues()
    End Sub

    ''' <summary>
    ''' Mode is compared with StatisticMode members, so the integer passed must be one of those
    ''' values; only the off mode disables saving.
    ''' </summary>
    Public Sub ChangeStatMode(ByVal Mode As Integer)
        StatMode = Mode
        StatisticsCTRL1.StatisticMode = StatMode
        If Mode = StatisticMode.StatisticOff Then
            StatSaveBTN.Enabled = False
        Else
            StatSaveBTN.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Starts statistics saving and locks the duration and mode inputs only when
    ''' StatisticsCTRL1.Save reports success.
    ''' </summary>
    Public Sub SaveStat()
        Dim Lambda As String
        Dim SavingON As Boolean

        Lambda = LambdaLBL.Text
        ' Unlike data logging, the statistics save gets no window bounds, only the head details
        ' and the wavelength caption.
        SavingON = StatisticsCTRL1.Save(HeadName, HeadSerial, Lambda)
        If (SavingON = True) Then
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
    ''' Reverses every change SaveStat made and resets the blinking label's colour.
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

    ''' <summary>
    ''' Same two-colour blink as the logging label, driven by its own timer.
    ''' </summary>
    Private Sub SavingStatBlinking_Tick(sender As System.Object, e As System.EventArgs) Handles SavingStatBlinkingTimer.Tick
        If (StatSavingLBL.BackColor = Color.LightSteelBlue) Then
            StatSavingLBL.BackColor = SystemColors.Control
        Else
            StatSavingLBL.BackColor = Color.LightSteelBlue
        End If
    End Sub

    ''' <summary>
    ''' Stores the folder passed in as SaveStatDir.
    ''' </summary>
    Public Sub SaveFileStatDir(ByVal FileStatisticDirectory As String)
        SaveStatDir = FileStatisticDirectory
    End Sub

    ''' <summary>
    ''' Each non-zero coefficient slot enables one of the six wavelength buttons and gives it a
    ''' fixed caption; buttons for zero slots are left as they are.
    ''' </summary>
    Private Sub SetLambdaSlideMenu()

        If LambdaCoeffArray(0) <> 0 Then
            EditLambdaForm.L1_BTN.Text = "CO2"
            EditLambdaForm.L1_BTN.Enabled = True
        End If
        If LambdaCoeffArray(1) <> 0 Then
            EditLambdaForm.L2_BTN.Text = "Erb"
            EditLambdaForm.L2_BTN.Enabled = True
        End If
        If LambdaCoeffArray(2) <> 0 Then
            EditLambdaForm.L3_BTN.Text = "YAG"
            EditLambdaForm.L3_BTN.Enabled = True
        End If
        If LambdaCoeffArray(3) <> 0 Then
            EditLambdaForm.L4_BTN.Text = "LD"
            EditLambdaForm.L4_BTN.Enabled = True
        End If
        If LambdaCoeffArray(4) <> 0 Then
            EditLambdaForm.L5_BTN.Text = "VIS"
            EditLambdaForm.L5_BTN.Enabled = True
        End If
        If LambdaCoeffArray(5) <> 0 Then
            EditLambdaForm.L6_BTN.Text = "EXC"
            EditLambdaForm.L6_BTN.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Any exception from the selection is swallowed, so a failed command or lookup leaves the UI
    ''' as far as the selection got.
    ''' </summary>
    Private Sub LambdaTextChanged(ByVal LambdaValue As String)
        Try
            Call LambdaSelected(LambdaValue)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Finds which slot button shows this caption, colours the panel to show whether it matched,
    ''' sends the slot number to the meter and updates the captions and saved settings.
    ''' </summary>
    Private Sub LambdaSelected(ByVal Lambda As String)

        ' The search is exact and case-sensitive over the six button captions, in order; the first
        ' match gives the slot index 0 to 5.
        Dim Index As Integer = Array.IndexOf(New String() {EditLambdaForm.L1_BTN.Text, EditLambdaForm.L2_BTN.Text, EditLambdaForm.L3_BTN.Text,
                                             EditLambdaForm.L4_BTN.Text, EditLambdaForm.L5_BTN.Text, EditLambdaForm.L6_BTN.Text}, Lambda)
        ' An unmatched caption turns the panel red, no command is sent, and the captions and
        ' setting below are still updated.
        If Index < 0 Then
            CustomPanel4.BackColor = Color.Red
            CustomPanel4.BackColor2 = Color.Red
            LambdaTXT.BackColor = Color.Red
        Else
            CustomPanel4.BackColor = Color.LightSteelBlue
            CustomPanel4.BackColor2 = Color.LightSteelBlue
            LambdaTXT.BackColor = Color.LightSteelBlue
        End If
        CustomPanel4.Invalidate()
        StopReadingData()
        ' Slot n is selected with "*SETLAM n:".
        If Index >= 0 Then SendSerialCommand("*SETLAM " & (Index + 1) & ":")

        ' The caption, the wavelength text and the stored setting are updated even when no slot
        ' matched, before reading resumes.
        LambdaLBL.Text = Lambda
        LambdaTXT.Text = "Wavelength: " & Lambda
        formSettings.SelectedLambda = Lambda

        StartReadingData()

    End Sub


    Private Sub SelectLambdaBTN_Click(sender As System.Object, e As System.EventArgs) Handles SelectLambdaBTN.Click
        EditLambdaForm.ShowDialog()
    End Sub

    Private Sub EEPROMBTN_Click(sender As System.Object, e As System.EventArgs) Handles EEPROMBTN.Click
        ' The EEPROM view opens only after OK in the password dialog.
        If EEPROM_PW.ShowDialog() = DialogResult.OK Then
            EEPROMForm.ShowDialog()
        End If
    End Sub

    Private Sub NumberCHKBX_Click(sender As System.Object, e As System.EventArgs) Handles TrendCHKBX.Click, BarsCHKBX.Click, NumberCHKBX.Click, NeedleCHKBX.Click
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

    Private Sub PowerCHBX_Click(sender As System.Object, e As System.EventArgs) Handles PowerCHBX.Click, EnergyCHBX.Click, FitCHBX.Click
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

    Private Sub Range_Click(sender As System.Object, e As System.EventArgs) Handles Range1.Click, Range100.Click
        ' The range is the meter's (*X1D:); a click leaves the meter's range checked.
        SetGainsOnMeasureMode()
    End Sub

    ''' <summary>
    ''' Adds one decimal zero to the Decimals format, keeping integer digits plus decimals at no
    ''' more than five, based on the value currently shown.
    ''' </summary>
    Private Sub MoreDecimalsBTN_Click(sender As Object, e As EventArgs) Handles MoreDecimalsBTN.Click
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
        ' Both "." and "," are accepted as the separator, so the count works in either culture.
        SeparatorIndex = StartingDigit.IndexOfAny(New Char() {".", ","})
        ' CurrentDecimals ends up holding the integer part (the digits before the separator), not
        ' the decimals.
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

        ' With five or more integer digits none of the cases match, the limit stays 0 and no zero
        ' is added. For example, "1234.5" gives a limit of 1, so "#0.0" stays as it is.
        If SeparatorIndex <> -1 Then
            ' Decimals is "#0." followed by zeros, so Substring(3) leaves the decimal zeros.
            If Decimals.Substring(3).Length < NumberOfDigitBeforeSeparator Then Decimals += "0"
        Else
            ' A value shown without a separator starts at one decimal.
            Decimals = "#0.0"
        End If
    End Sub

    Private Sub LessDecimalBTN_Click(sender As Object, e As EventArgs) Handles LessDecimalBTN.Click
        ' A value shown without a separator keeps the format.
        If Number.NumericValueLBL.Text.IndexOfAny(New Char() {".", ","}) = -1 Then Exit Sub
        ' Removes the last character of the format, which drops one decimal zero.
        Decimals = Decimals.Remove(Decimals.Length - 1)
    End Sub

    ''' <summary>
    ''' OnlyNumbers2 filters the keys; the averaging time is in seconds and is applied only on
    ''' Enter.
    ''' </summary>
    Private Sub AverageTXT_KeyPress(sender As Object, e As KeyPressEventArgs) Handles AverageTXT.KeyPress
        e.Handled = OnlyNumbers2(e.KeyChar)
        ' The averaging time is applied on Enter.
        If Asc(e.KeyChar) = 13 Then
            If Not String.IsNullOrWhiteSpace(AverageTXT.Text) Then
                Try
                    ' Commas become points and the text is parsed with the invariant culture, so
                    ' "1,5" and "1.5" both give 1.5.
                    AverageVal = Double.Parse(AverageTXT.Text.Replace(",", "."), NumberStyles.Float, CultureInfo.InvariantCulture)
                    ' The running average restarts whenever a new time is committed, even if the
                    ' value did not change.
                    AverageList.Clear()
                    ' 0 turns averaging off and hides its status label.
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
                        ' One sample per TimerAcquisition tick: 1 s at 200 ms averages 5 samples.
                        AverageListCount = Math.Ceiling(AverageVal * 1000 / TimerAcquisition.Interval)
                        TrendGraph.Average = True
                    Else
                        ' Values outside 0.2 s to 99 s are refused and AverageVal is reset to 0.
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
    Private Sub ScreenShotBTN_Click(sender As System.Object, e As System.EventArgs) Handles ScreenShotBTN.Click
        ' CopyFromScreen copies the pixels inside the form's screen rectangle, so anything
        ' covering the window at that moment is in the image too.
        Dim bnd As Rectangle = Me.Bounds
        Dim ScreenShotbmp As New Bitmap(bnd.Width, bnd.Height)
        Using g As Graphics = Graphics.FromImage(ScreenShotbmp)
            g.CopyFromScreen(bnd.Location, New Point(0, 0), bnd.Size)
        End Using
        SaveScreenShotDialog = New SaveFileDialog With {.Filter = "BMP Files (*.bmp*)|*.bmp", .OverwritePrompt = True}
        ' The bitmap is captured before the dialog opens, so the dialog itself does not appear in
        ' the image.
        If SaveScreenShotDialog.ShowDialog() = DialogResult.OK And SaveScreenShotDialog.FileName <> "" Then
            ScreenShotbmp.Save(SaveScreenShotDialog.FileName, System.Drawing.Imaging.ImageFormat.Bmp)
        End If
        ' The bitmap is disposed whether or not it was saved.
        ScreenShotbmp.Dispose()
    End Sub

End Class
