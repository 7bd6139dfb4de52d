Imports System.Globalization
Imports System.Threading

Partial Public Class Plus2FORMOLD
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Wavelength in nm of each coefficient of the old EEPROM, in its order: CO2, Er:YAG, Nd:YAG,
    ''' laser diode, visible, excimer.
    ''' </summary>
    Private ReadOnly LambdaNominal As Integer() = {10600, 2940, 1064, 810, 532, 248}

#Region "RANGE, MEASUREMENT MODE, DISPLAY MODE"
    ''' <summary>
    ''' The four range boxes share this handler. The range code given to ChangeRange is 1, 10 or 100
    ''' for a fixed range and 2 for the automatic range, which is the value RangeInUse treats as
    ''' "automatic".
    ''' </summary>
    Private Sub Range_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RangeAuto.Click, Range100.Click, Range1.Click, Range10.Click
        ' The four boxes work as radio buttons.
        For Each Box As CheckBox In {Range1, Range10, Range100, RangeAuto}
            ' Only the clicked box ends up ticked. Clicking the box that is already ticked leaves
            ' it ticked, because Box Is sender stays True for it.
            Box.Checked = Box Is sender
        Next
        ' Name is read late-bound from the sender. A sender whose name is not listed changes no
        ' range, but the offset below still runs.
        Select Case sender.name
            Case "Range1" : ChangeRange(1)
            Case "Range10" : ChangeRange(10)
            Case "Range100" : ChangeRange(100)
            ' On the automatic range, RangeInUse takes the reader's AutoGain in power mode and x10
            ' in energy and FIT. DefineMeasurementUnit uses that result to pick the unit prefix.
            Case "RangeAuto" : ChangeRange(2)
        End Select
        ' True keeps the stored OffsetRange, which is held in W or J, and only re-expresses it
        ' with the SampleMultiplyFactor of the new range. The offset is therefore not re-measured
        ' on a range change.
        Offset(OffSetCHKBX.Checked, True)
    End Sub

    ''' <summary>
    ''' Power, energy and FIT share this handler. It works in a fixed order: stop the reader, derive
    ''' MeasureMode from the boxes, send the meter its mode command, rebuild the range and unit,
    ''' reset the displays, and restart the reader.
    ''' </summary>
    Private Sub PowerCHBX_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PowerCHBX.Click, EnergyCHBX.Click, FitCHBX.Click
        For Each Box As CheckBox In {PowerCHBX, EnergyCHBX, FitCHBX}
            Box.Checked = Box Is sender
        Next
        ' The reader restarts on an empty buffer, so a power reading is not taken for a pulse.
        StopReadingData()
        SetMeasurementMode()
        If MeasureMode = 1 Then SendSerialCommand("*POWER:")
        If MeasureMode = 3 Then SendSerialCommand("*FIT:")
        ' The current range code is re-applied because both the full scale (FSSCJ for energy,
        ' FSSCH otherwise) and RangeInUse on the automatic range depend on MeasureMode.
        ChangeRange(Gain)
        ' Example: energy mode with the circular beam ticked gives "J/cm2"; FIT mode with no beam
        ' shape gives "W".
        MeasureUnit = If(MeasureMode = 2, "J", "W") & If(BeamCircularCHBX.Checked Or BeamRectCHBX.Checked, "/cm2", "")
        EnergyFitChart.Y_Title = If(MeasureMode = 2, "Energy", "Power")
        ' The pulse LEDs are only meaningful when a value arrives per pulse or per measurement, so
        ' they are hidden in power mode.
        Number.EnergyLed1.Visible = MeasureMode <> 1
        Graphnumber.EnergyLed1.Visible = MeasureMode <> 1
        ' The needle box is disabled outside power mode. SetDisplayVisible also shows the number
        ' instead of the needle there.
        NeedleCHKBX.Enabled = MeasureMode = 1
        ' The flag is cleared so that FitAcquisitionTimer shows the live power until
        ' SetLedColorFIT reports a finished FIT measurement.
        FitMeasureDoneFlag = False
        StatisticsCTRL1.ResetDisplay()
        StatisticsCTRL1.ResetValues()
        Number.NumericValue = 0
        Graphnumber.NumericValue = 0
        SetDisplayVisible()
        ' True is passed on to the reader's StartReading as InitAlgo1Flag.
        StartReadingData(True)
        ' The live-power timer runs only in FIT mode.
        FitAcquisitionTimer.Enabled = MeasureMode = 3
    End Sub

    ''' <summary>
    ''' Display modes are 1 for number, 2 for trend, 3 for needle and 4 for bars. SetDisplayVisible
    ''' reads DisplayMode together with MeasureMode to choose which controls to show.
    ''' </summary>
    Private Sub NumberCHKBX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrendCHKBX.Click, BarsCHKBX.Click, NumberCHKBX.Click, NeedleCHKBX.Click
        For Each Box As CheckBox In {NumberCHKBX, TrendCHKBX, NeedleCHKBX, BarsCHKBX}
            Box.Checked = Box Is sender
        Next
        Select Case sender.name
            Case "NumberCHKBX" : DisplayMode = 1
            Case "TrendCHKBX" : DisplayMode = 2
            Case "NeedleCHKBX" : DisplayMode = 3
            Case "BarsCHKBX" : DisplayMode = 4
        End Select
        SetDisplayVisible()
    End Sub
#End Region

#Region "ENERGY AND FIT"
    ''' <summary>
    ''' Raised on the reader's thread for every sample: green below the threshold, red with white text
    ''' while a pulse comes in, red with black text once its energy is in Sample.
    ''' </summary>
    Private Sub SetLedColorEnergy(ByVal Ledcolor As Integer, ByVal LedState As Integer, ByVal TextColor As Integer)
        ' A reading counts as measured only for a red LED with black text, which is the point at
        ' which the pulse's energy is ready in Sample.
        Dim Measured As Boolean = Ledcolor = LED_EN_COLOR.RED And TextColor = ENERGY_TEXT.BLACK
        ' When nothing was measured and the LED already shows the requested colour, no call is
        ' queued. Because this runs for every sample, this check keeps the UI thread from being
        ' flooded. A measured event always goes through, even if the LED is already red.
        If Not Measured And Number.EnergyLed1.BackColor = If(Ledcolor = LED_EN_COLOR.RED, Color.Red, Color.LimeGreen) Then Exit Sub
        ' BeginInvoke queues the update on the window's thread without blocking the reader. The
        ' lambda captures the arguments of this call.
        Me.BeginInvoke(Sub()
                           Number.EnergyLed1.BackColor = If(Ledcolor = LED_EN_COLOR.RED, Color.Red, Color.LimeGreen)
                           Graphnumber.EnergyLed1.BackColor = Number.EnergyLed1.BackColor
                           Number.NumericValueLBL.ForeColor = If(TextColor = ENERGY_TEXT.WHITE, Color.White, SystemColors.ControlText)
                           ' ShowEnergyFIT reads Plus2Samples1OLD.Sample when the queued call runs
                           ' on the UI thread, not at the moment the event was raised.
                           If Measured Then ShowEnergyFIT()
                       End Sub)
    End Sub

    ''' <summary>
    ''' Raised on the reader's thread for every sample: green below the threshold, 3 while waiting to
    ''' measure, red while the FIT value (the mean power) is shown.
    ''' </summary>
    Private Sub SetLedColorFIT(ByVal Ledcolor As Integer, ByVal LedState As Boolean)
        ' Red and green map to their own colours. Any other value shows yellow.
        Dim Shown As Color = If(Ledcolor = LED_EN_COLOR.RED, Color.Red, If(Ledcolor = LED_EN_COLOR.GREEN, Color.LimeGreen, Color.Yellow))
        ' If the colour is unchanged, nothing is queued. As a result, FitMeasureDoneFlag only
        ' changes when the LED colour changes.
        If Number.EnergyLed1.BackColor = Shown Then Exit Sub
        Me.BeginInvoke(Sub()
                           Number.EnergyLed1.BackColor = Shown
                           Graphnumber.EnergyLed1.BackColor = Shown
                           ' Red means a FIT value is ready. Any other colour clears the flag, and
                           ' FitAcquisitionTimer_Tick then goes back to showing the live power.
                           FitMeasureDoneFlag = Ledcolor = LED_EN_COLOR.RED
                           If FitMeasureDoneFlag Then ShowEnergyFIT()
                       End Sub)
    End Sub

    ''' <summary>
    ''' Until a FIT value is shown, the number follows the power on the head.
    ''' </summary>
    Private Sub FitAcquisitionTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles FitAcquisitionTimer.Tick
        ' The live value is scaled like every other reading. Example: FITActualSample 2 W, area
        ' 0.5 cm2 and scale factor 1 give 4 W/cm2, which is then multiplied by the range's
        ' SampleMultiplyFactor for display.
        If Not FitMeasureDoneFlag Then Number.NumericValue = Plus2Samples1OLD.FITActualSample / _area * MultiplyFactor * SampleMultiplyFactor
    End Sub

    ''' <summary>
    ''' One value per pulse (energy) or measurement (FIT): to the numbers, the chart and the log.
    ''' </summary>
    Private Sub ShowEnergyFIT()
        ' This uses the same scaling as the power path of UpdateDisplay but without its averaging,
        ' since each call carries exactly one pulse or one FIT value.
        LastEnergyFITValue1.samplevalue = Plus2Samples1OLD.Sample / _area * MultiplyFactor * SampleMultiplyFactor
        ' The range in use is stored with the value so that the last value keeps the range it was
        ' read on.
        LastEnergyFITValue1.gain = RangeInUse()
        Number.NumericValue = LastEnergyFITValue1.samplevalue
        Number.NumericSlideVal = LastEnergyFITValue1.samplevalue
        Graphnumber.NumericValue = LastEnergyFITValue1.samplevalue
        EnergyFitChart.Sample = LastEnergyFITValue1.samplevalue
        ' The log gets the reading divided only by the area. Its scale factor is handed to
        ' DataLogging1 separately in ChangeMulFactor, and the range multiplier is applied through
        ' its Gain.
        DataLogging1.Sample = Plus2Samples1OLD.Sample / _area
    End Sub
#End Region

#Region "RESPONSE TIME"
    ''' <summary>
    ''' The two boxes behave as radio buttons. Natural response maps to 0 and accelerated to 1.
    ''' </summary>
    Private Sub AccAccCHBX_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AccAccCHBX.Click, AccNaturalCHBX.Click
        AccAccCHBX.Checked = sender Is AccAccCHBX
        AccNaturalCHBX.Checked = sender Is AccNaturalCHBX
        SetAccelerationMode(If(sender Is AccNaturalCHBX, 0, 1))
    End Sub

    ''' <summary>
    ''' Reading is stopped so that the *SLOW: or *FAST: exchange in SendSerialCommand has the port
    ''' to itself; StopReadingData also purges the receive buffer. Unlike a change of measurement
    ''' mode, reading restarts with InitAlgo1Flag False.
    ''' </summary>
    Private Sub SetAccelerationMode(ByVal AccelerationMode As Integer)
        StopReadingData()
        Plus2Samples1OLD.Acceleration = AccelerationMode = 1
        If AccelerationMode = 0 Then
            SendSerialCommand("*SLOW:")
            AccStatusLBL.Text = "Response Time: NATURAL"
            AccStatusLBL.BackColor = Color.FromArgb(247, 156, 66)
        Else
            SendSerialCommand("*FAST:")
            AccStatusLBL.Text = "Response Time: ACCELERATED"
            AccStatusLBL.BackColor = Color.LightSteelBlue
        End If
        ' PowerAccelerationStatus only follows the choice while in power mode. In energy and FIT
        ' it keeps its previous value.
        If MeasureMode = 1 Then PowerAccelerationStatus = AccelerationMode = 1
        StartReadingData(False)
    End Sub
#End Region

#Region "WAVELENGTH"
    ''' <summary>
    ''' Wavelengths up to 2100 nm are interpolated between the EEPROM's points (the range of the user
    ''' wavelengths); the longer ones are fixed buttons, as in the new firmware's table.
    ''' </summary>
    Private Sub SetLambdaSlideMenu()
        ' LambdaNominal(k) pairs with LambdaCoeffArray(k), and a zero coefficient means the head
        ' has no point there. Example: non-zero coefficients at 10600, 1064 and 532 nm sort to
        ' 532, 1064, 10600. 10600 becomes fixed button 1, and the interpolation range is 532 to
        ' 1064 nm. Only 10600 and 2940 exceed 2100, so at most two fixed buttons get a wavelength.
        Dim FixedButtons As CheckBox() = {EditLambdaFormOLD.FixedLambdaBTN1, EditLambdaFormOLD.FixedLambdaBTN2, EditLambdaFormOLD.FixedLambdaBTN3, EditLambdaFormOLD.FixedLambdaBTN4}
        Dim Fixed As Integer = 0
        For Each i In Enumerable.Range(0, 6).Where(Function(k) LambdaCoeffArray(k) <> 0).OrderBy(Function(k) LambdaNominal(k))
            If LambdaNominal(i) > 2100 Then
                FixedButtons(Fixed).Text = LambdaNominal(i)
                FixedButtons(Fixed).Enabled = True
                Fixed += 1
            Else
                ' Min and max accumulate into the form's fields across the points at or below 2100
                ' nm.
                InterpolationLambdaMin = Math.Min(InterpolationLambdaMin, LambdaNominal(i))
                InterpolationLambdaMax = Math.Max(InterpolationLambdaMax, LambdaNominal(i))
            End If
        Next
        ' The test treats 99999 as meaning that no point at or below 2100 nm was found. In that
        ' case the edit label and the user edit buttons are left as they were.
        If InterpolationLambdaMin <> 99999 Then
            EditLambdaFormOLD.EditLambdaLBL.Text = "Edit Lambda from " & InterpolationLambdaMin & "nm to " & InterpolationLambdaMax & "nm"
            EditLambdaFormOLD.EditLambdaLBL.Visible = True
            EditLambdaFormOLD.Limit_Min = InterpolationLambdaMin
            EditLambdaFormOLD.Limit_Max = InterpolationLambdaMax
            For Each Edit In {EditLambdaFormOLD.EditUserLambdaBTN1, EditLambdaFormOLD.EditUserLambdaBTN2, EditLambdaFormOLD.EditUserLambdaBTN3, EditLambdaFormOLD.EditUserLambdaBTN4, EditLambdaFormOLD.EditUserLambdaBTN5, EditLambdaFormOLD.EditUserLambdaBTN6}
                Edit.Enabled = True
            Next
        End If
    End Sub

    ''' <summary>
    ''' This is reached from the lambda dialog's event and from Run with the saved wavelength. The
    ''' labels are set before the conversion, so text such as "-----" still shows. Convert.ToInt16
    ''' throws on such text, or on anything above 32767, and the catch block ends the call.
    ''' </summary>
    Private Sub LambdaTextChanged(ByVal LambdaValue As String)
        Try
            LambdaLBL.Text = LambdaValue & "nm"
            LambdaTXT.Text = "Wavelength: " & LambdaValue & "nm"
            LambdaSelected(Convert.ToInt16(LambdaValue))
        Catch ex As Exception
            ' Not a wavelength: only the labels change.
        End Try
    End Sub

    ''' <summary>
    ''' The reader's spectral coefficient for the wavelength: interpolated inside the interpolation
    ''' range, else the coefficient of that very wavelength (other wavelengths keep the last one).
    ''' </summary>
    Private Sub LambdaSelected(ByVal Lambda As Integer)
        ' A wavelength of 0 turns the panel red.
        CustomPanel4.BackColor = If(LambdaLBL.Text = "0nm", Color.Red, Color.LightSteelBlue)
        CustomPanel4.BackColor2 = CustomPanel4.BackColor
        LambdaTXT.BackColor = CustomPanel4.BackColor
        CustomPanel4.Invalidate()
        formSettings.SelectedLambda = Lambda
        ' These are the same points, in the same ascending order, that SetLambdaSlideMenu used to
        ' build the range.
        Dim Points = Enumerable.Range(0, 6).Where(Function(k) LambdaCoeffArray(k) <> 0).OrderBy(Function(k) LambdaNominal(k)).ToArray()
        ' Within the range, consecutive points are scanned, and the first pair whose upper
        ' wavelength is at or above Lambda is used. Example: points 532 nm (coefficient a) and
        ' 1064 nm (coefficient b) with Lambda 798 give a + (b−a)·266/532, which is halfway between
        ' a and b.
        If Lambda >= InterpolationLambdaMin And Lambda <= InterpolationLambdaMax Then
            For k As Integer = 1 To Points.Length - 1
                Dim Low As Integer = Points(k - 1), High As Integer = Points(k)
                ' Lambda is at least the lowest point, so Low bounds it from below. Lambda is also
                ' at most the interpolation maximum of 2100 nm or less, so the scan stops before
                ' reaching any fixed-button point. A Lambda equal to a point gets that point's own
                ' coefficient exactly.
                If Lambda <= LambdaNominal(High) Then
                    ' "/" is floating-point division in VB, so the fraction is not truncated.
                    Plus2Samples1OLD.SpectralCoeff = LambdaCoeffArray(Low) + (LambdaCoeffArray(High) - LambdaCoeffArray(Low)) * (Lambda - LambdaNominal(Low)) / (LambdaNominal(High) - LambdaNominal(Low))
                    Exit Sub
                End If
            Next
        End If
        ' Outside the range only an exact match counts, for example 10600 from a fixed button.
        For Each k In Points
            If LambdaNominal(k) = Lambda Then Plus2Samples1OLD.SpectralCoeff = LambdaCoeffArray(k)
        Next
    End Sub

    Private Sub SelectLambdaBTN_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SelectLambdaBTN.Click
        ' The dialog is modal. Its events reach LambdaTextChanged and the formSettings user
        ' lambdas through the handlers wired in Load.
        EditLambdaFormOLD.ShowDialog()
    End Sub
#End Region

#Region "ZERO AND OFFSET"
    Private Sub ZeroADCBTN_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ZeroADCBTN.Click
        ' Unticking the offset box fires its CheckedChanged, which calls Offset(False) and sets
        ' OffsetRange to 0. An offset taken before zeroing is therefore not subtracted from the
        ' zeroed readings.
        If MessageBox.Show("Do you really want to reset ADC?", "WARNING", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) = DialogResult.OK Then
            OffSetCHKBX.Checked = False
            ZeroADC()
        End If
    End Sub

    ''' <summary>
    ''' Reading stops while the meter zeroes; the status' "zeroing done" bit is polled until it is set.
    ''' </summary>
    Public Sub ZeroADC()
        ' The reader is stopped so that *ZERO: and the status polling own the port. DoEvents
        ' paints ZeroingForm before the UI thread blocks in the polling loop.
        StopReadingData()
        ZeroingForm.Label1.Visible = True
        ZeroingForm.Label2.Visible = False
        ZeroingForm.Show()
        Application.DoEvents()
        SendSerialCommand("*ZERO:")
        Do
            ReadStatus()
        Loop Until Plus2_Status.CalFatta
        ' Reading resumes before the "done" label shows. That label then stays visible for one
        ' second before the form hides.
        StartReadingData(True)
        ZeroingForm.Label1.Visible = False
        ZeroingForm.Label2.Visible = True
        Application.DoEvents()
        Thread.Sleep(1000)
        ZeroingForm.Hide()
    End Sub

    Private Sub OffSetCHKBX_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles OffSetCHKBX.CheckedChanged
        ' A user toggle passes False, so switching the offset on takes the reading of that moment
        ' as the new offset.
        Offset(OffSetCHKBX.Checked, False)
    End Sub

    ''' <summary>
    ''' On: the reading of now (W or J, with the scale factor and beam area) is taken off every
    ''' display, the statistics and the log, each in its unit. A range change shows the same offset
    ''' in the new range's unit; off: no offset.
    ''' </summary>
    Public Sub Offset(ByVal OffsetActive As Boolean, ByVal OffsetChangeRange As Boolean)
        ' Example: Sample 0.2 W, area 1 cm2 and scale factor 2 give OffsetRange 0.4. The displays
        ' and the log then get 0.4 × SampleMultiplyFactor, and the statistics get 0.4 / 2 = 0.2,
        ' which excludes the scale factor. In energy and FIT modes, Sample holds the last pulse or
        ' FIT value.
        If Not OffsetActive Then
            OffsetRange = 0
        ElseIf Not OffsetChangeRange Then
            OffsetRange = Plus2Samples1OLD.Sample / _area * MultiplyFactor
        End If
        ' The offset labels on both numbers follow the on/off state.
        For Each Shown As Label In {Number.OffsetLBL, Number.OffSetMeasuLBL, Number.OffSetValLBL, Graphnumber.OffsetLBL, Graphnumber.OffSetMeasuLBL, Graphnumber.OffSetValLBL}
            Shown.Visible = OffsetActive
        Next
        Number.OffsetVal = OffsetRange * SampleMultiplyFactor
        Graphnumber.OffsetVal = OffsetRange * SampleMultiplyFactor
        TrendGraph.OffsetVal = OffsetRange * SampleMultiplyFactor
        DataLogging1.Offset = OffsetRange * SampleMultiplyFactor
        ' The statistics are given the offset without the scale factor.
        StatisticsCTRL1.Offset = OffsetRange / MultiplyFactor
    End Sub
#End Region

#Region "LIMITS"
    Private Sub SetLimitsCHBX_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SetLimitsCHBX.CheckedChanged
        ' Unticking always pushes the off state. Ticking with a maximum not above the minimum (for
        ' example both fields blank, giving 0 and 0) pushes nothing, so the displays keep their
        ' previous limit state.
        If SetLimitsCHBX.Checked Then GetProcessLimits()
        ' Unticked, SetProcessLimits takes its off branch whatever the fields hold.
        If ProcessMax > ProcessMin Or Not SetLimitsCHBX.Checked Then SetProcessLimits(ProcessMax, ProcessMin, False)
    End Sub

    Private Sub LimitsMaxTXT_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles LimitsMINTXT.KeyPress, LimitsMaxTXT.KeyPress
        ' A True result from onlyNumbers suppresses the key. Enter (13) reads both fields and
        ' applies them as changed limits only when the maximum exceeds the minimum.
        e.Handled = onlyNumbers(e.KeyChar)
        If Asc(e.KeyChar) = 13 Then
            GetProcessLimits()
            If ProcessMax > ProcessMin Then SetProcessLimits(ProcessMax, ProcessMin, True)
        End If
    End Sub

    ''' <summary>
    ''' A blank field is 0.
    ''' </summary>
    Private Sub GetProcessLimits()
        ' Parsing follows the current culture with NumberStyles.Any. Text that does not parse as a
        ' number makes Double.Parse throw.
        ProcessMax = If(String.IsNullOrWhiteSpace(LimitsMaxTXT.Text), 0, Double.Parse(LimitsMaxTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture))
        ProcessMin = If(String.IsNullOrWhiteSpace(LimitsMINTXT.Text), 0, Double.Parse(LimitsMINTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture))
    End Sub

    Public Sub SetProcessLimits(ByVal LimitMax As Double, ByVal LimitMin As Double, ByVal LimitsChanged As Boolean)
        ' The limit values are only pushed while the box is ticked. The active flags are always
        ' set, so unticking switches the limits off but leaves the last values stored in the
        ' controls.
        If SetLimitsCHBX.Checked Then
            TrendGraph.ProcessLimitMax = LimitMax
            TrendGraph.ProcessLimitMin = LimitMin
            EnergyFitChart.ProcessLimitMax = LimitMax
            EnergyFitChart.ProcessLimitMin = LimitMin
            DataLogging1.ProcessLimitMax = LimitMax
            DataLogging1.ProcessLimitMin = LimitMin
            Number.ProcessMax = LimitMax
            Number.ProcessMin = LimitMin
        End If
        TrendGraph.ProcessLimitsActive = SetLimitsCHBX.Checked
        TrendGraph.LimitsChanged = LimitsChanged
        EnergyFitChart.ProcessLimitsActive = SetLimitsCHBX.Checked
        EnergyFitChart.LimitsChanged = LimitsChanged
        DataLogging1.ProcessActive = SetLimitsCHBX.Checked
        Number.ProcessActive = SetLimitsCHBX.Checked
        Number.ProcessMinLine.Visible = SetLimitsCHBX.Checked
        Number.ProcessMaxLine.Visible = SetLimitsCHBX.Checked
        ' The energy/FIT chart redraws its limit lines from the flags and values just set.
        EnergyFitChart.SetLimits()
    End Sub
#End Region

#Region "STATISTICS"
    ''' <summary>
    ''' A digit passes. Enter is swallowed and applies the duration. Other control keys, such as
    ''' Backspace, are let through. Every other character is dropped.
    ''' </summary>
    Private Sub StatDuration_CTRLS_Array_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles StatSecTXT.KeyPress, StatHoursTXT.KeyPress, StatMinTXT.KeyPress
        ' Digits only; Enter applies the duration.
        If Not IsNumeric(e.KeyChar) Then
            e.Handled = True
            If e.KeyChar = Chr(Keys.Enter) Then
                CalcStatDuration()
                ChangeStatDuration(StatDuration)
            ElseIf Char.IsControl(e.KeyChar) Then
                e.Handled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Seconds over 60 carry into minutes, minutes over 60 into hours; the duration is in seconds.
    ''' </summary>
    Private Sub CalcStatDuration()
        ' Example: 00:00:130 becomes 00:02:10, which is 130 s. The carry uses "> 60", so a field
        ' holding exactly 60 stays 60, and it still counts as 60 units in the total.
        Dim tmpSec As Int32 = StatBoxToInt16(StatSecTXT.Text)
        Dim tmpMin As Int32 = StatBoxToInt16(StatMinTXT.Text)
        Dim tmpHur As Int32 = StatBoxToInt16(StatHoursTXT.Text)
        If tmpSec > 60 Then
            tmpMin += tmpSec \ 60
            tmpSec = tmpSec Mod 60
            StatMinTXT.Text = tmpMin.ToString("#00")
            StatSecTXT.Text = tmpSec.ToString("#00")
        End If
        If tmpMin > 60 Then
            tmpHur += tmpMin \ 60
            tmpMin = tmpMin Mod 60
            StatHoursTXT.Text = tmpHur.ToString("#00")
            StatMinTXT.Text = tmpMin.ToString("#00")
        End If
        ' Example: 1 h 2 min 5 s gives 3600 + 120 + 5 = 3725 s.
        StatDuration = tmpHur * 3600 + tmpMin * 60 + tmpSec
    End Sub

    Private Sub StatModeCMB_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles StatModeCMB.SelectedIndexChanged
        ' A new mode also re-applies the duration, which clears the statistics.
        ChangeStatMode(StatModeCMB.SelectedIndex)
        CalcStatDuration()
        ChangeStatDuration(StatDuration)
    End Sub

    ''' <summary>
    ''' Reset uses the duration path because ChangeStatDuration clears both the statistics display
    ''' and their values.
    ''' </summary>
    Private Sub ResetStatBTN_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ResetStatBTN.Click
        CalcStatDuration()
        ChangeStatDuration(StatDuration)
    End Sub

    Private Sub StatSaveBTN_Click(ByVal sender As Object, ByVal e As EventArgs) Handles StatSaveBTN.Click
        ' The button's caption carries the saving state, and SavingStat switches it.
        If StatSaveBTN.Text = "SAVE..." Then SaveStat() Else StopSaveStat()
    End Sub

    Public Sub ChangeStatDuration(ByVal Duration As Integer)
        StatDuration = Duration
        StatisticsCTRL1.StatisticDuration = StatDuration
        ' Any duration set here, even an unchanged one, restarts the statistics from empty.
        StatisticsCTRL1.ResetDisplay()
        StatisticsCTRL1.ResetValues()
    End Sub

    Public Sub ChangeStatMode(ByVal Mode As Integer)
        StatMode = Mode
        StatisticsCTRL1.StatisticMode = StatMode
        ' Off: nothing to save.
        StatSaveBTN.Enabled = Mode <> 0
    End Sub

    Public Sub SaveStat()
        ' The fields lock and the label blinks only when Save reports success.
        If StatisticsCTRL1.Save(HeadName, HeadSerial, LambdaLBL.Text) Then SavingStat(True)
    End Sub

    Public Sub StopSaveStat()
        StatisticsCTRL1.StopSaving(False)
        SavingStat(False)
    End Sub

    ''' <summary>
    ''' While statistics are saved their fields are locked and "Saving Statistics..." blinks.
    ''' </summary>
    Private Sub SavingStat(ByVal Saving As Boolean)
        For Each Field As Control In {StatHoursTXT, StatMinTXT, StatSecTXT, StatModeCMB}
            Field.Enabled = Not Saving
        Next
        StatSaveBTN.Text = If(Saving, "STOP", "SAVE...")
        SavingStatBlinkingTimer.Enabled = Saving
        ' Each start or stop resets the label to LightSteelBlue. The timer then alternates it with
        ' the control colour.
        StatSavingLBL.BackColor = Color.LightSteelBlue
        StatSavingLBL.Visible = Saving
        ToolStripSeparator5.Visible = Saving
    End Sub

    Private Sub SavingStatBlinking_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles SavingStatBlinkingTimer.Tick
        StatSavingLBL.BackColor = If(StatSavingLBL.BackColor = Color.LightSteelBlue, SystemColors.Control, Color.LightSteelBlue)
    End Sub
#End Region

#Region "LOGGING"
    ''' <summary>
    ''' Hours and minutes accept only digits, and Enter recomputes the sampling rate. Seconds has
    ''' its own handler because it accepts decimals.
    ''' </summary>
    Private Sub Log_CTRLS_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles LogHoursTXT.KeyPress, LogMinutesTXT.KeyPress
        If Not IsNumeric(e.KeyChar) Then
            e.Handled = True
            If e.KeyChar = Chr(Keys.Enter) Then
                CalcSampling()
            ElseIf Char.IsControl(e.KeyChar) Then
                e.Handled = False
            End If
        End If
    End Sub

    Private Sub LogSecondsTXT_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles LogSecondsTXT.KeyPress
        ' Enter on a blank seconds field does nothing. A value below 0.25 s is refused and
        ' cleared. Text that does not parse as a number makes Double.Parse throw.
        e.Handled = onlyNumbers(e.KeyChar)
        If Asc(e.KeyChar) = 13 AndAlso Not String.IsNullOrWhiteSpace(LogSecondsTXT.Text) Then
            If Double.Parse(LogSecondsTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture) < 0.25 Then
                MessageBox.Show("Minimum logging time is 0.25 s ", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                LogSecondsTXT.Clear()
            Else
                CalcSampling()
            End If
        End If
    End Sub

    ''' <summary>
    ''' CalcSampling sets this flag, and SaveLogBTN_Click reads it, so a failed calculation stops
    ''' logging from starting.
    ''' </summary>
    Private LogSamplingValid As Boolean

    ''' <summary>
    ''' The sampling rate in ms from the three fields (seconds may have decimals), at most 2 hours.
    ''' </summary>
    Private Sub CalcSampling()
        LogSamplingValid = False
        ' A blank field in any of the three boxes stops the calculation, and LogSamplingValid
        ' stays False.
        If String.IsNullOrWhiteSpace(LogSecondsTXT.Text) Or String.IsNullOrWhiteSpace(LogMinutesTXT.Text) Or String.IsNullOrWhiteSpace(LogHoursTXT.Text) Then
            MessageBox.Show("Please complete all sampling rate fields", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        Dim tempSample As Double = Double.Parse(LogSecondsTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture)
        ' Example: 12.75 s splits into 12 s and 750 ms. Both assignments convert the Double to
        ' Int32 implicitly, with rounding.
        Dim sampleSecs As Int32 = Math.Truncate(tempSample)
        Dim sampleMs As Int32 = (tempSample - sampleSecs) * 1000
        ' Convert.ToInt16 throws on text that is not a whole number or that exceeds 32767.
        Dim sampleMins As Int32 = Convert.ToInt16(LogMinutesTXT.Text)
        Dim sampleHours As Int32 = Convert.ToInt16(LogHoursTXT.Text)
        ' Example: 90.5 s carries to 1 min 30 s and 500 ms. The seconds field is rewritten as
        ' "30", losing its decimals, but the 500 ms are kept in the rate.
        If sampleSecs > 60 Then
            sampleMins += sampleSecs \ 60
            sampleSecs = sampleSecs Mod 60
            LogMinutesTXT.Text = sampleMins.ToString("#00")
            LogSecondsTXT.Text = sampleSecs.ToString("#00")
        End If
        If sampleMins > 60 Then
            sampleHours += sampleMins \ 60
            sampleMins = sampleMins Mod 60
            LogHoursTXT.Text = sampleHours.ToString("#00")
            LogMinutesTXT.Text = sampleMins.ToString("#00")
        End If
        ' When the limit is exceeded, the fields fall back to 10 s and LogSamplingValid stays
        ' False, so logging does not start.
        If sampleHours > 2 Then
            MessageBox.Show("Sampling rate exceeds maximum allowed of 2 hrs total", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            LogHoursTXT.Text = "00"
            LogMinutesTXT.Text = "00"
            LogSecondsTXT.Text = "10"
        Else
            ' Example: 0 h, 1 min and 2.5 s give (60 + 2) × 1000 + 500 = 62500 ms.
            LogSamplingRate = (sampleHours * 3600 + sampleMins * 60 + sampleSecs) * 1000 + sampleMs
            LogSamplingValid = True
        End If
    End Sub

    Private Sub SaveLogBTN_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SaveLogBTN.Click
        ' The caption is "STOP" while logging, so a click in that state ends logging.
        If SaveLogBTN.Text <> "SAVE..." Then
            StopLogging()
            Exit Sub
        End If
        CalcSampling()
        If Not LogSamplingValid Then Exit Sub
        ' The rate is in ms, so anything below 250 ms (for example a 0.1 s field value) is
        ' refused.
        If LogSamplingRate < 250 Then
            MessageBox.Show("Minimum logging time is 0.25 s ", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        If LogTimedCHBX.Checked Then
            CalcLogTimedDuration()
            If Not LogTimedDurationValid Then Exit Sub
            ' The rate is in ms and the duration is in s. Example: a 10000 ms rate is 10 s, which
            ' is longer than a 5 s window, so it is refused.
            If LogSamplingRate / 1000 > LogTimedDuration Then
                MessageBox.Show("ERROR! Time window for logging is smaller then sampling rate!", "ERROR!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
        Else
            ' A duration of 0 means logging runs until it is stopped.
            LogTimedDuration = 0
        End If
        StartLogging(LogSamplingRate, LogTimedDuration)
    End Sub

    Private Sub LogTimedCHBX_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles LogTimedCHBX.CheckedChanged
        ' The duration fields are editable only for a timed log.
        For Each Field In {TDLogHoursTXT, TDLogMinutesTXT, TDLogSecondsTXT}
            Field.Enabled = LogTimedCHBX.Checked
        Next
    End Sub

    Private Sub LogTimed_CTRLS_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TDLogSecondsTXT.KeyPress, TDLogHoursTXT.KeyPress, TDLogMinutesTXT.KeyPress
        If Not IsNumeric(e.KeyChar) Then
            e.Handled = True
            If e.KeyChar = Chr(Keys.Enter) Then
                CalcLogTimedDuration()
            ElseIf Char.IsControl(e.KeyChar) Then
                e.Handled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' CalcLogTimedDuration sets this flag, and SaveLogBTN_Click reads it.
    ''' </summary>
    Private LogTimedDurationValid As Boolean

    ''' <summary>
    ''' The timed log's duration in s, at most 600 hours.
    ''' </summary>
    Private Sub CalcLogTimedDuration()
        LogTimedDurationValid = False
        Dim tmpSec, tmpMin, tmpHur As Int32
        ' Any field that is blank or not a whole number stops the calculation with the flag left
        ' False.
        If Not Integer.TryParse(TDLogSecondsTXT.Text, tmpSec) OrElse Not Integer.TryParse(TDLogMinutesTXT.Text, tmpMin) OrElse Not Integer.TryParse(TDLogHoursTXT.Text, tmpHur) Then
            MessageBox.Show("Please complete all timed logging fields", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        If tmpSec > 60 Then
            tmpMin += tmpSec \ 60
            tmpSec = tmpSec Mod 60
            TDLogMinutesTXT.Text = tmpMin.ToString("#00")
            TDLogSecondsTXT.Text = tmpSec.ToString("#00")
        End If
        If tmpMin > 60 Then
            tmpHur += tmpMin \ 60
            tmpMin = tmpMin Mod 60
            TDLogHoursTXT.Text = tmpHur.ToString("#00")
            TDLogMinutesTXT.Text = tmpMin.ToString("#00")
        End If
        ' When the limit is exceeded, the fields fall back to 10 s and the flag stays False.
        If tmpHur > 600 Then
            MessageBox.Show("Sampling rate exceeds maximum allowed of 600 hrs total", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            TDLogHoursTXT.Text = "00"
            TDLogMinutesTXT.Text = "00"
            TDLogSecondsTXT.Text = "10"
        Else
            ' Example: 1 h 30 min 0 s gives 5400 s.
            LogTimedDuration = tmpHur * 3600 + tmpMin * 60 + tmpSec
            LogTimedDurationValid = True
        End If
    End Sub

    ''' <summary>
    ''' LoggingSampleRate in ms, TimedLogDuration in s (0: until stopped).
    ''' </summary>
    Public Sub StartLogging(ByVal LoggingSampleRate As Int32, ByVal TimedLogDuration As Int32)
        DataLogging1.SampleRate = LoggingSampleRate
        ' The sample rate is set before Save. If Save returns False, the duration and flag are not
        ' set and the fields stay unlocked.
        If Not DataLogging1.Save(HeadName, HeadSerial, LambdaLBL.Text, Me.Bounds) Then Exit Sub
        DataLogging1.TimedDuration = TimedLogDuration
        DataLogging1.TimedLogFlag = LogTimedCHBX.Checked
        SavingLog(True)
    End Sub

    Public Sub StopLogging()
        DataLogging1.StopSave(False)
        SavingLog(False)
    End Sub

    ''' <summary>
    ''' While logging the fields are locked and "Saving Samples..." blinks.
    ''' </summary>
    Private Sub SavingLog(ByVal Saving As Boolean)
        For Each Field As Control In {LogHoursTXT, LogMinutesTXT, LogSecondsTXT, LogTimedCHBX}
            Field.Enabled = Not Saving
        Next
        For Each Field In {TDLogHoursTXT, TDLogMinutesTXT, TDLogSecondsTXT}
            ' After logging, the duration fields are re-enabled only if the timed box is ticked.
            Field.Enabled = LogTimedCHBX.Checked And Not Saving
        Next
        SaveLogBTN.Text = If(Saving, "STOP", "SAVE...")
        SavingLogBlinkingTimer.Enabled = Saving
        ' The log label starts its blink from the control colour.
        LogSavingLBL.BackColor = SystemColors.Control
        LogSavingLBL.Visible = Saving
        ToolStripSeparator4.Visible = Saving
    End Sub

    Private Sub SavingLogBlinkingTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles SavingLogBlinkingTimer.Tick
        LogSavingLBL.BackColor = If(LogSavingLBL.BackColor = Color.LightSteelBlue, SystemColors.Control, Color.LightSteelBlue)
    End Sub

    ''' <summary>
    ''' The end of a timed log: logging stops and the graph freezes on the logged run.
    ''' </summary>
    Private Sub TimedLogStopped()
        ' This is raised by DataLogging1 through the handler wired in Load.
        StopLogging()
        TrendGraph.Freeze_CHBX.Checked = True
    End Sub

    Private Sub SetGraphForTimedLog(ByVal Timedduration As Int32)
        TrendGraph.SetGraphForTimedLog(Timedduration)
    End Sub

    Private Sub LoadLoggedDataBTN_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LoadLoggedDataBTN.Click
        ' A new viewer form is created for each file, so several logs can be open at once.
        If OpenLoggedDataDialog.ShowDialog() = DialogResult.OK AndAlso OpenLoggedDataDialog.FileName <> "" Then
            LoggedDataForm = New LoadDataLogForm
            LoggedDataForm.LoggedDataFileName = OpenLoggedDataDialog.FileName
            LoggedDataForm.Show()
        End If
    End Sub
#End Region

#Region "SCALE FACTOR, DECIMALS, BEAM AREA"
    Private Sub MulFactorTXT_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles MulFactorTXT.KeyPress
        ' This field filters keys with onlyNumbers2. Enter applies the factor: text that does not
        ' parse is refused, a factor of 0 or below is refused, and "2", for example, doubles every
        ' scaled reading and scale.
        e.Handled = onlyNumbers2(e.KeyChar)
        If Asc(e.KeyChar) <> 13 Then Exit Sub
        Dim Factor As Double
        If Not Double.TryParse(MulFactorTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture, Factor) Then
            MessageBox.Show("Not a valid number", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        ElseIf Factor > 0 Then
            ChangeMulFactor(Factor)
        Else
            MessageBox.Show("Multiply factor must be greater than 0", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Public Sub ChangeMulFactor(ByVal MulFactor As Double)
        MultiplyFactor = MulFactor
        ' A factor other than 1 shows its value on an orange label.
        If MulFactor <> 1 Then
            MulFactorLBL.BackColor = Color.FromArgb(247, 156, 66)
            MulFactorLBL.Text = "Scale Factor = " & MultiplyFactor
        Else
            MulFactorLBL.BackColor = Color.LightSteelBlue
            MulFactorLBL.Text = "Scale Factor = 1"
        End If
        DataLogging1.MultiplyFactor = MultiplyFactor
        ' The range captions and the display scales both include MultiplyFactor, so both are
        ' rebuilt.
        SetGainsOnMeasureMode()
        SetCTRLSMaxRanges()
    End Sub

    ''' <summary>
    ''' One decimal more, as long as the digits before and after the point stay five at most.
    ''' </summary>
    Private Sub MoreDecimalsBTN_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MoreDecimalsBTN.Click
        ' Example: with "#0.000", a shown value of "1.23" has its separator at index 1, and 3
        ' decimals is less than 5 − 1, so the format becomes "#0.0000". A shown value of "12.345"
        ' (index 2) stays unchanged. The new format reaches the displays on the next UpdateDisplay
        ' tick.
        Dim Shown As String = Number.NumericValueLBL.Text.TrimStart("-"c)
        Dim SeparatorIndex As Integer = Shown.IndexOfAny({"."c, ","c})
        If SeparatorIndex = -1 Then
            Decimals = "#0.0"
        ElseIf Decimals.Substring(3).Length < 5 - SeparatorIndex Then
            Decimals &= "0"
        End If
    End Sub

    Private Sub LessDecimalBTN_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LessDecimalBTN.Click
        ' The last character of the format is dropped. For example, "#0.000" becomes "#0.00".
        If Number.NumericValueLBL.Text.IndexOfAny({"."c, ","c}) <> -1 Then Decimals = Decimals.Remove(Decimals.Length - 1)
    End Sub

    Private Sub BeamCircularCHBX_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles BeamCircularCHBX.CheckedChanged
        ' Unchecking the other shape first takes its "/cm2" off the unit.
        If BeamCircularCHBX.Checked Then BeamRectCHBX.Checked = False
        DiamLBL.Enabled = BeamCircularCHBX.Checked
        BeamCircDiamTXT.Enabled = BeamCircularCHBX.Checked
        ' Unticking also runs BeamShape(False), which takes "/cm2" off the unit and clears the
        ' area.
        BeamShape(BeamCircularCHBX.Checked)
        ' The area is recomputed from the diameter already typed.
        If BeamCircularCHBX.Checked Then BeamCircDiamTXT_TextChanged(sender, e)
    End Sub

    Private Sub BeamRectCHBX_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles BeamRectCHBX.CheckedChanged
        If BeamRectCHBX.Checked Then BeamCircularCHBX.Checked = False
        WidthLBL.Enabled = BeamRectCHBX.Checked
        LengthLBL.Enabled = BeamRectCHBX.Checked
        BeamRectWidthTXT.Enabled = BeamRectCHBX.Checked
        BeamRectLengthTXT.Enabled = BeamRectCHBX.Checked
        BeamShape(BeamRectCHBX.Checked)
        ' The area is recomputed from the width and length already typed.
        If BeamRectCHBX.Checked Then BeamRectLengthTXT_TextChanged(sender, e)
    End Sub

    ''' <summary>
    ''' A beam shape on: the area fields and the power (energy) density per cm2; off: no area.
    ''' </summary>
    Private Sub BeamShape(ByVal Activate As Boolean)
        BeamAreaTXT.Enabled = Activate
        AreaLBL.Enabled = Activate
        cm2LBL.Enabled = Activate
        ' Clearing the area fires BeamAreaTXT_TextChanged, which sets _area back to 1.
        If Not Activate Then BeamAreaTXT.Clear()
        AreaDensity(Activate)
    End Sub

    Private Sub BeamTXTs_keypress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles BeamRectWidthTXT.KeyPress, BeamRectLengthTXT.KeyPress, BeamCircDiamTXT.KeyPress
        e.Handled = onlyNumbers(e.KeyChar)
        ' Each rejected key shows its own message.
        If e.Handled Then MessageBox.Show("Character typed is not a number", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    ''' <summary>
    ''' Area in cm2 of a diameter in mm (0.02 mm to 198 mm).
    ''' </summary>
    Private Sub BeamCircDiamTXT_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles BeamCircDiamTXT.TextChanged
        If Not BeamCircularCHBX.Checked Then Exit Sub
        If String.IsNullOrWhiteSpace(BeamCircDiamTXT.Text) Then
            BeamAreaTXT.Clear()
            Exit Sub
        End If
        Dim rad As Double
        ' Text that does not parse leaves the area unchanged.
        If Not Double.TryParse(BeamCircDiamTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture, rad) Then Exit Sub
        ' Example: a 10 mm diameter gives a 5 mm radius, which is 0.5 cm, so the area is π × 0.25
        ' = 0.7854 cm2. Setting the area text fires BeamAreaTXT_TextChanged, which updates _area.
        rad = rad / 2
        If rad < 0.01 Or rad > 99 Then
            MessageBox.Show("Diameter value must be between 0.02mm and 198mm", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Resetting the text to "2" fires this handler again and yields a 2 mm diameter, an
            ' area of 0.0314 cm2.
            BeamCircDiamTXT.Text = "2"
        Else
            BeamAreaTXT.Text = (Math.PI * (rad / 10) * (rad / 10)).ToString("#0.0000")
        End If
    End Sub

    ''' <summary>
    ''' Area in cm2 of width and length in mm (0.01 mm to 99 mm each).
    ''' </summary>
    Private Sub BeamRectLengthTXT_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles BeamRectWidthTXT.TextChanged, BeamRectLengthTXT.TextChanged
        If Not BeamRectCHBX.Checked Then Exit Sub
        If String.IsNullOrWhiteSpace(BeamRectLengthTXT.Text) Or String.IsNullOrWhiteSpace(BeamRectWidthTXT.Text) Then
            BeamAreaTXT.Clear()
            Exit Sub
        End If
        Dim width, length As Double
        If Not Double.TryParse(BeamRectWidthTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture, width) OrElse Not Double.TryParse(BeamRectLengthTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture, length) Then Exit Sub
        If width < 0.01 Or width > 99 Or length < 0.01 Or length > 99 Then
            MessageBox.Show("Width and Length values must be between 0.01mm and 99mm", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            BeamRectWidthTXT.Text = "2"
            BeamRectLengthTXT.Text = "2"
        Else
            ' Example: 10 mm × 20 mm gives 1 cm × 2 cm = 2.0000 cm2.
            BeamAreaTXT.Text = ((width / 10) * (length / 10)).ToString("#0.0000")
        End If
    End Sub

    ''' <summary>
    ''' The unit gets "/cm2" on and loses it off, so calls alternate.
    ''' </summary>
    Public Sub AreaDensity(ByVal Activate As Boolean)
        If Activate Then
            MeasureUnit &= "/cm2"
        Else
            ' The last four characters removed are the length of "/cm2".
            MeasureUnit = MeasureUnit.Remove(MeasureUnit.Length - 4)
        End If
    End Sub

    ''' <summary>
    ''' Readings are divided by the area (1 without one).
    ''' </summary>
    Private Sub BeamAreaTXT_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles BeamAreaTXT.TextChanged
        ' An empty field gives an area of 1, which divides nothing. Otherwise the area text,
        ' written with the current culture, is parsed back with the same culture.
        _area = If(String.IsNullOrEmpty(BeamAreaTXT.Text), 1, Double.Parse(BeamAreaTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture))
        SetCTRLSMaxRanges()
        SetGainsOnMeasureMode()
    End Sub
#End Region

#Region "EXTRAS"
    Private Sub EEPROMBTN_Click(ByVal sender As Object, ByVal e As EventArgs) Handles EEPROMBTN.Click
        ' The EEPROM view opens only after the password dialog returns OK.
        If EEPROM_PW.ShowDialog() = DialogResult.OK Then EEPROMForm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Saves a picture of the window as it is on the screen.
    ''' </summary>
    Private Sub ScreenShotBTN_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ScreenShotBTN.Click
        ' The bitmap has the window's size. CopyFromScreen copies whatever is on screen within
        ' those bounds, so any window lying over this one is included.
        Dim ScreenShotbmp As New Bitmap(Me.Bounds.Width, Me.Bounds.Height)
        Using Shot As Graphics = Graphics.FromImage(ScreenShotbmp)
            Shot.CopyFromScreen(Me.Bounds.Location, Point.Empty, Me.Bounds.Size)
        End Using
        ' A new save dialog is created for each shot, starting in the user's Documents folder.
        SaveScreenShotDialog = New SaveFileDialog With {.Filter = "BMP Files (*.bmp*)|*.bmp", .OverwritePrompt = True, .InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments}
        ' The file is written only on OK with a name. The bitmap is disposed on the next line
        ' whether or not it was saved.
        If SaveScreenShotDialog.ShowDialog() = DialogResult.OK AndAlso SaveScreenShotDialog.FileName <> "" Then ScreenShotbmp.Save(SaveScreenShotDialog.FileName, System.Drawing.Imaging.ImageFormat.Bmp)
        ScreenShotbmp.Dispose()
    End Sub
#End Region

End Class
