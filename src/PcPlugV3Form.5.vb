Imports System.Globalization

Partial Public Class PcPlugV3Form
    Inherits System.Windows.Forms.Form

#Region "DISPLAY AND MEASURE MODE"

    ''' <summary>
    ''' As CalorimetroForm: the four boxes act as one group, the one clicked picks display mode 1 to 4.
    ''' </summary>
    Private Sub NumberCHKBX_Click(ByVal sender As Object, ByVal e As EventArgs) Handles NumberCHKBX.Click, TrendCHKBX.Click, NeedleCHKBX.Click, BarsCHKBX.Click
        Dim Boxes() As CheckBox = {NumberCHKBX, TrendCHKBX, NeedleCHKBX, BarsCHKBX}
        For Each Box In Boxes
            Box.Checked = Box Is sender
        Next
        ChangeDisplayMode(Array.IndexOf(Boxes, sender) + 1)
    End Sub

    Private Sub PowerCHBX_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PowerCHBX.Click, EnergyCHBX.Click, FitCHBX.Click
        Dim Boxes() As CheckBox = {PowerCHBX, EnergyCHBX, FitCHBX}
        For Each Box In Boxes
            Box.Checked = Box Is sender
        Next
        ChangeMeasureMode(Array.IndexOf(Boxes, sender) + 1)
    End Sub

    ''' <summary>
    ''' Power (1), energy (2: J per pulse) or FIT (3: W per measurement, accelerated, as
    ''' PLUS2_64_Form.Run sets it up). Reading stops while the meter is told and the displays follow;
    ''' energy and FIT show their LEDs, the trend becomes the energy chart and the needle is power's.
    ''' </summary>
    Private Sub ChangeMeasureMode(ByVal Mode As Integer)
        StopReadingData()
        MeasureMode = Mode
        If Mode = 1 Then SendSerialCommand("*POWER:")
        If Mode = 3 Then
            SendSerialCommand("*FIT:")
            PcPlugV3Samples1.Acceleration = True
            SendSerialCommand("*FAST:")
            AccStatusLBL.Text = "Response Time: ACCELERATED"
            AccStatusLBL.BackColor = Color.LightSteelBlue
            AccAccCHBX.Checked = True
            AccNaturalCHBX.Checked = False
        End If
        AccAccCHBX.Enabled = Mode <> 3
        AccNaturalCHBX.Enabled = Mode <> 3
        FitAcquisitionTimer.Enabled = Mode = 3
        MeasureUnit = If(Mode = 2, "J", "W")
        EnergyFitChart.Y_Title = If(Mode = 2, "Energy", "Power")
        SetLed(Color.Gray)
        Number.EnergyLed1.Visible = Mode <> 1
        Graphnumber.EnergyLed1.Visible = Mode <> 1
        NeedleCHKBX.Enabled = Mode = 1
        If DisplayMode = 3 And Mode <> 1 Then NumberCHKBX_Click(NumberCHKBX, EventArgs.Empty)
        SetCTRLSMaxRanges()
        SetDisplayVisible()
        StatisticsCTRL1.ResetDisplay()
        StatisticsCTRL1.ResetValues()
        Number.NumericValue = 0
        Number.NumericSlideVal = 0
        Graphnumber.NumericValue = 0
        StartReadingData(True)
    End Sub

    ''' <summary>
    ''' In FIT the power is shown as it comes until a measurement is held (red LED).
    ''' </summary>
    Private Sub FitAcquisitionTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles FitAcquisitionTimer.Tick
        If Number.EnergyLed1.BackColor <> Color.Red Then
            Number.NumericValue = PcPlugV3Samples1.FITActualSample * MultiplyFactor * SampleMultiplyFactor / _area
            Graphnumber.NumericValue = PcPlugV3Samples1.FITActualSample * MultiplyFactor * SampleMultiplyFactor / _area
        End If
    End Sub

#End Region

#Region "RANGE, RESPONSE TIME AND FILTER"

    Private Sub Range_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RangeAuto.Click, Range100.Click, Range1.Click, Range10.Click
        ' The four range buttons act like radio buttons.
        For Each Box In {Range1, Range10, Range100, RangeAuto}
            Box.Checked = Box Is sender
        Next
        Select Case sender.name
            Case "Range1" : ChangeRange(1)
            Case "Range10" : ChangeRange(10)
            Case "Range100" : ChangeRange(100)
            Case "RangeAuto" : ChangeRange(2)
        End Select
        ' The offset is reapplied in the unit of the new range.
        If OffSetCHKBX.Checked Then Offset(True, True)
    End Sub

    Private Sub AccAccCHBX_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AccAccCHBX.Click, AccNaturalCHBX.Click
        AccAccCHBX.Checked = sender Is AccAccCHBX
        AccNaturalCHBX.Checked = sender Is AccNaturalCHBX
        SetAccelerationMode(If(sender Is AccNaturalCHBX, 0, 1))
    End Sub

    ''' <summary>
    ''' As PLUS2_64_Form: reading stops while *SLOW: (natural) or *FAST: (accelerated) is sent.
    ''' </summary>
    Private Sub SetAccelerationMode(ByVal AccelerationMode As Integer)
        StopReadingData()
        PcPlugV3Samples1.Acceleration = AccelerationMode <> 0
        If AccelerationMode = 0 Then
            SendSerialCommand("*SLOW:")
            AccStatusLBL.Text = "Response Time: NATURAL"
            AccStatusLBL.BackColor = Color.FromArgb(247, 156, 66)
        Else
            SendSerialCommand("*FAST:")
            AccStatusLBL.Text = "Response Time: ACCELERATED"
            AccStatusLBL.BackColor = Color.LightSteelBlue
        End If
        If MeasureMode = 1 Then PowerAccelerationStatus = AccelerationMode <> 0
        StartReadingData(False)
    End Sub

    ''' <summary>
    ''' The 50 Hz filter boxes act as a pair; the status bar shows the choice, which is saved with
    ''' this head's settings.
    ''' </summary>
    Private Sub Filter50_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Filter50ON.Click, Filter50OFF.Click
        Filter50ON.Checked = sender Is Filter50ON
        Filter50OFF.Checked = sender Is Filter50OFF
        ShowFilter50()
    End Sub

    Private Sub ShowFilter50()
        FilterStatusLBL.Text = "50Hz Filter: " & If(Filter50ON.Checked, "ON", "OFF")
    End Sub

#End Region

#Region "ZERO AND OFFSET"

    Private Sub ZeroADCBTN_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ZeroADCBTN.Click
        If MessageBox.Show("Do you really want to reset ADC?", "WARNING", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) = DialogResult.OK Then
            ' Any offset is dropped: it does not carry over the new zero.
            OffSetCHKBX.Checked = False
            ZeroADC()
        End If
    End Sub

    ''' <summary>
    ''' As PLUS2_64_Form: reading stops, *ZERO: is sent and the status is polled until the zeroing-
    ''' done bit (2) is set, with the zeroing notice on screen.
    ''' </summary>
    Public Sub ZeroADC()
        StopReadingData()
        ZeroingForm.Label1.Visible = True
        ZeroingForm.Label2.Visible = False
        ZeroingForm.Show()
        Application.DoEvents()
        SendSerialCommand("*ZERO:")
        ' A reply shorter than seven characters is skipped and the status is asked again.
        Dim StatusReply As String
        Do
            StatusReply = SendSerialCommand("*STATUS:")
        Loop Until StatusReply.Length >= 7 AndAlso Convert.ToString(Convert.ToInt16(StatusReply.Substring(2, 5)), 2).PadLeft(16, "0"c)(13) = "1"
        StartReadingData(True)
        ZeroingForm.Label1.Visible = False
        ZeroingForm.Label2.Visible = True
        Application.DoEvents()
        Threading.Thread.Sleep(1000)
        ZeroingForm.Hide()
    End Sub

    Private Sub OffSetCHKBX_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles OffSetCHKBX.CheckedChanged
        Offset(OffSetCHKBX.Checked, False)
    End Sub

    ''' <summary>
    ''' (True, False) takes the reading now as the offset, kept in W (OffsetRange) and mW
    ''' (OffsetRange100), and shows its labels; (True, True) reapplies it in the unit of the range
    ''' shown; (False, False) clears it. The statistics take it in W, as they scale themselves.
    ''' </summary>
    Public Sub Offset(ByVal OffsetActive As Boolean, ByVal OffsetChangeRange As Boolean)
        If Not OffsetActive And OffsetChangeRange Then Exit Sub
        If OffsetActive And Not OffsetChangeRange Then
            OffsetRange = PcPlugV3Samples1.Sample / _area * MultiplyFactor
            OffsetRange100 = OffsetRange * 1000
        End If
        For Each Lbl In {Number.OffsetLBL, Number.OffSetMeasuLBL, Number.OffSetValLBL, Graphnumber.OffsetLBL, Graphnumber.OffSetMeasuLBL, Graphnumber.OffSetValLBL}
            Lbl.Visible = OffsetActive
        Next
        Dim Shown As Double = If(Not OffsetActive, 0, If(SampleMultiplyFactor = 1000, OffsetRange100, OffsetRange))
        Number.OffsetVal = Shown
        Graphnumber.OffsetVal = Shown
        TrendGraph.OffsetVal = Shown
        DataLogging1.Offset = Shown
        StatisticsCTRL1.Offset = If(OffsetActive, OffsetRange, 0)
    End Sub

#End Region

#Region "LIMITS"

    Private Sub SetLimitsCHBX_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SetLimitsCHBX.CheckedChanged
        If SetLimitsCHBX.Checked Then GetProcessLimits()
        ' Limits apply only when max is above min (blank fields read 0); unticked, they go off
        ' whatever the fields hold.
        If ProcessMax > ProcessMin Or Not SetLimitsCHBX.Checked Then SetProcessLimits(ProcessMax, ProcessMin, False)
    End Sub

    Private Sub LimitsMaxTXT_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles LimitsMINTXT.KeyPress, LimitsMaxTXT.KeyPress
        e.Handled = onlyNumbers(e.KeyChar)
        If Asc(e.KeyChar) = 13 Then
            GetProcessLimits()
            If ProcessMax > ProcessMin Then SetProcessLimits(ProcessMax, ProcessMin, True)
        End If
    End Sub

    Private Sub GetProcessLimits()
        ProcessMax = If(String.IsNullOrWhiteSpace(LimitsMaxTXT.Text), 0, Double.Parse(LimitsMaxTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture))
        ProcessMin = If(String.IsNullOrWhiteSpace(LimitsMINTXT.Text), 0, Double.Parse(LimitsMINTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture))
    End Sub

    ''' <summary>
    ''' As PLUS2_64_Form: with the box ticked the trend, energy chart, logger and number get the limits
    ''' (the number turns red outside them and shows them as lines); unticked they are off.
    ''' </summary>
    Public Sub SetProcessLimits(ByVal LimitMax As Double, ByVal LimitMin As Double, ByVal LimitsChanged As Boolean)
        Dim Active As Boolean = SetLimitsCHBX.Checked
        If Active Then
            TrendGraph.ProcessLimitMax = LimitMax
            TrendGraph.ProcessLimitMin = LimitMin
            EnergyFitChart.ProcessLimitMax = LimitMax
            EnergyFitChart.ProcessLimitMin = LimitMin
            DataLogging1.ProcessLimitMax = LimitMax
            DataLogging1.ProcessLimitMin = LimitMin
            Number.ProcessMax = LimitMax
            Number.ProcessMin = LimitMin
        End If
        TrendGraph.ProcessLimitsActive = Active
        EnergyFitChart.ProcessLimitsActive = Active
        DataLogging1.ProcessActive = Active
        Number.ProcessActive = Active
        Number.ProcessMinLine.Visible = Active
        Number.ProcessMaxLine.Visible = Active
        If Active Then
            TrendGraph.LimitsChanged = LimitsChanged
            EnergyFitChart.LimitsChanged = LimitsChanged
        End If
        EnergyFitChart.SetLimits()
    End Sub

#End Region

#Region "STATISTICS"

    Private Sub StatDuration_CTRLS_Array_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles StatSecTXT.KeyPress, StatHoursTXT.KeyPress, StatMinTXT.KeyPress
        If Not IsNumeric(e.KeyChar) Then
            e.Handled = Not Char.IsControl(e.KeyChar) Or e.KeyChar = Chr(Keys.Enter)
            If e.KeyChar = Chr(Keys.Enter) Then
                CalcStatDuration()
                ChangeStatDuration(StatDuration)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Hours, minutes and seconds in seconds; seconds over 60 carry into minutes and minutes over
    ''' 60 into hours (90 s shows as 1 min 30 s).
    ''' </summary>
    Private Sub CalcStatDuration()
        Dim tmpSec As Integer = StatBoxToInt16(StatSecTXT.Text)
        Dim tmpMin As Integer = StatBoxToInt16(StatMinTXT.Text)
        Dim tmpHur As Integer = StatBoxToInt16(StatHoursTXT.Text)
        If tmpSec > 60 Then
            tmpMin += tmpSec \ 60
            tmpSec = tmpSec Mod 60
        End If
        If tmpMin > 60 Then
            tmpHur += tmpMin \ 60
            tmpMin = tmpMin Mod 60
        End If
        StatHoursTXT.Text = tmpHur.ToString("#00")
        StatMinTXT.Text = tmpMin.ToString("#00")
        StatSecTXT.Text = tmpSec.ToString("#00")
        StatDuration = tmpHur * 3600 + tmpMin * 60 + tmpSec
    End Sub

    Private Sub StatModeCMB_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles StatModeCMB.SelectedIndexChanged
        ' The items are Off, Continuos, Repeated and Single: modes 0 to 3.
        ChangeStatMode(Array.IndexOf({"Off", "Continuos", "Repeated", "Single"}, StatModeCMB.SelectedItem.ToString()))
        CalcStatDuration()
        ChangeStatDuration(StatDuration)
    End Sub

    Private Sub ResetStatBTN_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ResetStatBTN.Click
        CalcStatDuration()
        ChangeStatDuration(StatDuration)
    End Sub

    Public Sub ChangeStatDuration(ByVal Duration As Integer)
        StatDuration = Duration
        StatisticsCTRL1.StatisticDuration = StatDuration
        StatisticsCTRL1.ResetDisplay()
        StatisticsCTRL1.ResetValues()
    End Sub

    ''' <summary>
    ''' Mode 0 (Off) has nothing to save.
    ''' </summary>
    Public Sub ChangeStatMode(ByVal Mode As Integer)
        StatMode = Mode
        StatisticsCTRL1.StatisticMode = StatMode
        StatSaveBTN.Enabled = Mode <> 0
    End Sub

    Private Sub StatSaveBTN_Click(ByVal sender As Object, ByVal e As EventArgs) Handles StatSaveBTN.Click
        ' The caption is the saving state.
        If StatSaveBTN.Text = "SAVE..." Then SaveStat() Else StopSaveStat()
    End Sub

    ''' <summary>
    ''' The inputs lock and the label blinks only once the statistics have their file.
    ''' </summary>
    Public Sub SaveStat()
        If StatisticsCTRL1.Save(HeadName, HeadSerial, LambdaLBL.Text) Then
            SetStatInputs(False)
            StatSaveBTN.Text = "STOP"
            SavingStatBlinkingTimer.Enabled = True
        End If
    End Sub

    Public Sub StopSaveStat()
        StatisticsCTRL1.StopSaving(False)
        SetStatInputs(True)
        StatSaveBTN.Text = "SAVE..."
        SavingStatBlinkingTimer.Enabled = False
        StatSavingLBL.BackColor = Color.LightSteelBlue
    End Sub

    Private Sub SetStatInputs(ByVal Enabled As Boolean)
        StatHoursTXT.Enabled = Enabled
        StatMinTXT.Enabled = Enabled
        StatSecTXT.Enabled = Enabled
        StatModeCMB.Enabled = Enabled
        StatSavingLBL.Visible = Not Enabled
        ToolStripSeparator4.Visible = Not Enabled
    End Sub

    Private Sub SavingStatBlinking_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles SavingStatBlinkingTimer.Tick
        StatSavingLBL.BackColor = If(StatSavingLBL.BackColor = Color.LightSteelBlue, SystemColors.Control, Color.LightSteelBlue)
    End Sub

#End Region

#Region "LOGGING"

    Private Sub Log_CTRLS_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles LogHoursTXT.KeyPress, LogMinutesTXT.KeyPress
        If Not IsNumeric(e.KeyChar) Then
            e.Handled = Not Char.IsControl(e.KeyChar) Or e.KeyChar = Chr(Keys.Enter)
            If e.KeyChar = Chr(Keys.Enter) Then CalcSampling()
        End If
    End Sub

    Private Sub LogSecondsTXT_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles LogSecondsTXT.KeyPress
        e.Handled = onlyNumbers(e.KeyChar)
        If Asc(e.KeyChar) = 13 And Not String.IsNullOrWhiteSpace(LogSecondsTXT.Text) Then
            ' Logging periods below 0.25 s are refused and the field cleared.
            If Double.Parse(LogSecondsTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture) < 0.25 Then
                MessageBox.Show("Minimum logging time is 0.25 s ", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                LogSecondsTXT.Clear()
            Else
                CalcSampling()
            End If
        End If
    End Sub

    Private LogSamplingValid As Boolean

    ''' <summary>
    ''' As PLUS2_64_Form: the sampling rate in ms from the three fields (seconds may have a
    ''' fraction); over 2 hours the fields go back to 10 s and the rate is kept.
    ''' </summary>
    Private Sub CalcSampling()
        LogSamplingValid = False
        If String.IsNullOrWhiteSpace(LogSecondsTXT.Text) Or String.IsNullOrWhiteSpace(LogMinutesTXT.Text) Or String.IsNullOrWhiteSpace(LogHoursTXT.Text) Then
            MessageBox.Show("Please complete all sampling rate fields", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        Dim tempSample As Double = Double.Parse(LogSecondsTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture)
        Dim sampleSecs As Integer = Math.Truncate(tempSample)
        Dim sampleMs As Integer = (tempSample - sampleSecs) * 1000
        Dim sampleMins As Integer = Convert.ToInt16(LogMinutesTXT.Text)
        Dim sampleHours As Integer = Convert.ToInt16(LogHoursTXT.Text)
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
            LogSecondsTXT.Text = sampleSecs.ToString("#00")
        End If
        If sampleHours > 2 Then
            MessageBox.Show("Sampling rate exceeds maximum allowed of 2 hrs total", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            LogHoursTXT.Text = "00"
            LogMinutesTXT.Text = "00"
            LogSecondsTXT.Text = "10"
        Else
            LogSamplingRate = (sampleHours * 3600 + sampleMins * 60 + sampleSecs) * 1000 + sampleMs
            LogSamplingValid = True
        End If
    End Sub

    Private Sub SaveLogBTN_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SaveLogBTN.Click
        ' The caption is the logging state: "SAVE..." idle, "STOP" while logging.
        If SaveLogBTN.Text <> "SAVE..." Then
            StopLogging()
            Exit Sub
        End If
        ' Fields edited without Enter count too.
        CalcSampling()
        If Not LogSamplingValid Then Exit Sub
        If LogSamplingRate < 250 Then
            MessageBox.Show("Minimum logging time is 0.25 s ", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        If LogTimedCHBX.Checked Then
            CalcLogTimedDuration()
            If Not LogTimedDurationValid Then Exit Sub
            If LogSamplingRate / 1000 > LogTimedDuration Then
                MessageBox.Show("ERROR! Time window for logging is smaller then sampling rate!", "ERROR!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
        Else
            LogTimedDuration = 0
        End If
        StartLogging(LogSamplingRate, LogTimedDuration)
    End Sub

    Private Sub LogTimedCHBX_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles LogTimedCHBX.CheckedChanged
        TDLogHoursTXT.Enabled = LogTimedCHBX.Checked
        TDLogMinutesTXT.Enabled = LogTimedCHBX.Checked
        TDLogSecondsTXT.Enabled = LogTimedCHBX.Checked
    End Sub

    Private Sub LogTimed_CTRLS_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TDLogSecondsTXT.KeyPress, TDLogHoursTXT.KeyPress, TDLogMinutesTXT.KeyPress
        If Not IsNumeric(e.KeyChar) Then
            e.Handled = Not Char.IsControl(e.KeyChar) Or e.KeyChar = Chr(Keys.Enter)
            If e.KeyChar = Chr(Keys.Enter) Then CalcLogTimedDuration()
        End If
    End Sub

    Private LogTimedDurationValid As Boolean

    ''' <summary>
    ''' The timed duration in s, carried as the sampling rate; over 600 hours its fields go back to
    ''' 10 s and the duration is kept.
    ''' </summary>
    Private Sub CalcLogTimedDuration()
        LogTimedDurationValid = False
        Dim tmpSec, tmpMin, tmpHur As Integer
        If Not Integer.TryParse(TDLogSecondsTXT.Text, tmpSec) OrElse Not Integer.TryParse(TDLogMinutesTXT.Text, tmpMin) OrElse Not Integer.TryParse(TDLogHoursTXT.Text, tmpHur) Then
            MessageBox.Show("Please complete all timed logging fields", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        If tmpSec > 60 Then
            tmpMin += tmpSec \ 60
            tmpSec = tmpSec Mod 60
        End If
        If tmpMin > 60 Then
            tmpHur += tmpMin \ 60
            tmpMin = tmpMin Mod 60
        End If
        TDLogHoursTXT.Text = tmpHur.ToString("#00")
        TDLogMinutesTXT.Text = tmpMin.ToString("#00")
        TDLogSecondsTXT.Text = tmpSec.ToString("#00")
        If tmpHur > 600 Then
            MessageBox.Show("Sampling rate exceeds maximum allowed of 600 hrs total", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            TDLogHoursTXT.Text = "00"
            TDLogMinutesTXT.Text = "00"
            TDLogSecondsTXT.Text = "10"
        Else
            LogTimedDuration = tmpHur * 3600 + tmpMin * 60 + tmpSec
            LogTimedDurationValid = True
        End If
    End Sub

    ''' <summary>
    ''' LoggingSampleRate in ms, TimedLogDuration in s. The inputs lock and the label blinks only
    ''' once the logger has its file.
    ''' </summary>
    Public Sub StartLogging(ByVal LoggingSampleRate As Integer, ByVal TimedLogDuration As Integer)
        DataLogging1.SampleRate = LoggingSampleRate
        DataLogging1.TimedDuration = TimedLogDuration
        DataLogging1.TimedLogFlag = LogTimedCHBX.Checked
        If DataLogging1.Save(HeadName, HeadSerial, LambdaLBL.Text, Bounds) Then
            SetLogInputs(False)
            SaveLogBTN.Text = "STOP"
            SavingLogBlinkingTimer.Enabled = True
        End If
    End Sub

    Public Sub StopLogging()
        DataLogging1.StopSave(False)
        SetLogInputs(True)
        SaveLogBTN.Text = "SAVE..."
        SavingLogBlinkingTimer.Enabled = False
        LogSavingLBL.BackColor = SystemColors.Control
    End Sub

    Private Sub SetLogInputs(ByVal Enabled As Boolean)
        For Each Box In {LogHoursTXT, LogMinutesTXT, LogSecondsTXT}
            Box.Enabled = Enabled
        Next
        For Each Box In {TDLogHoursTXT, TDLogMinutesTXT, TDLogSecondsTXT}
            Box.Enabled = Enabled And LogTimedCHBX.Checked
        Next
        LogTimedCHBX.Enabled = Enabled
        LogSavingLBL.Visible = Not Enabled
    End Sub

    Private Sub SavingLogBlinkingTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles SavingLogBlinkingTimer.Tick
        LogSavingLBL.BackColor = If(LogSavingLBL.BackColor = Color.LightSteelBlue, SystemColors.Control, Color.LightSteelBlue)
    End Sub

    ''' <summary>
    ''' The end of a timed log: logging stops as with STOP (called, as a button on a tab not shown
    ''' ignores PerformClick) and the trend freezes on it.
    ''' </summary>
    Private Sub TimedLogStopped()
        StopLogging()
        TrendGraph.Freeze_CHBX.Checked = True
    End Sub

    Private Sub SetGraphForTimedLog(ByVal Timedduration As Integer)
        TrendGraph.SetGraphForTimedLog(Timedduration)
    End Sub

    Private Sub LoadLoggedDataBTN_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LoadLoggedDataBTN.Click
        If OpenLoggedDataDialog.ShowDialog() = DialogResult.OK AndAlso OpenLoggedDataDialog.FileName <> "" Then
            LoggedDataForm = New LoadDataLogForm
            LoggedDataForm.LoggedDataFileName = OpenLoggedDataDialog.FileName
            LoggedDataForm.Show()
        End If
    End Sub

#End Region

#Region "SCALE, DECIMALS, AVERAGE, AREA"

    Private Sub MulFactorTXT_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles MulFactorTXT.KeyPress
        e.Handled = onlyNumbers2(e.KeyChar)
        If Asc(e.KeyChar) = 13 Then
            Dim Factor As Double
            If Not Double.TryParse(MulFactorTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture, Factor) Then
                MessageBox.Show("Not a valid number", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ElseIf Factor > 0 Then
                ChangeMulFactor(Factor)
            Else
                MessageBox.Show("Multiply factor must be greater than 0", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End If
    End Sub

    ''' <summary>
    ''' A factor other than 1 turns the label orange; the logger and the scales take it too.
    ''' </summary>
    Public Sub ChangeMulFactor(ByVal MulFactor As Double)
        MultiplyFactor = MulFactor
        MulFactorLBL.BackColor = If(MulFactor <> 1, Color.FromArgb(247, 156, 66), Color.LightSteelBlue)
        MulFactorLBL.Text = "Scale Factor = " & MultiplyFactor
        DataLogging1.MultiplyFactor = MultiplyFactor
        SetGainsOnMeasureMode()
        SetCTRLSMaxRanges()
    End Sub

    ''' <summary>
    ''' As PLUS2_64_Form: one more decimal while integer digits and decimals stay within five.
    ''' </summary>
    Private Sub MoreDecimalsBTN_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MoreDecimalsBTN.Click
        Dim Digits As String = Number.NumericValueLBL.Text.TrimStart("-"c)
        Dim SeparatorIndex As Integer = Digits.IndexOfAny({"."c, ","c})
        If SeparatorIndex = -1 Then
            Decimals = "#0.0"
        ElseIf Decimals.Substring(3).Length < 5 - SeparatorIndex Then
            Decimals += "0"
        End If
    End Sub

    Private Sub LessDecimalBTN_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LessDecimalBTN.Click
        ' A value shown without decimals keeps its format.
        If Number.NumericValueLBL.Text.IndexOfAny({"."c, ","c}) <> -1 Then Decimals = Decimals.Remove(Decimals.Length - 1)
    End Sub

    ''' <summary>
    ''' Four decimals with two or more integer digits would exceed five digits: the decimals are
    ''' cut so that the total stays at five.
    ''' </summary>
    Private Sub CheckDecimals()
        Dim SeparatorIndex As Integer = Number.NumericValueLBL.Text.TrimStart("-"c).LastIndexOfAny({"."c, ","c})
        If Decimals = "#0.0000" AndAlso SeparatorIndex >= 2 Then Decimals = "#0." & New String("0"c, Math.Max(0, 5 - SeparatorIndex))
    End Sub

    ''' <summary>
    ''' As Plus2FORMOLD: 0.2 to 99 s averages the power over that time (0 is off), shown in the
    ''' status bar.
    ''' </summary>
    Private Sub AverageTXT_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles AverageTXT.KeyPress
        e.Handled = onlyNumbers2(e.KeyChar)
        If Asc(e.KeyChar) <> 13 Or String.IsNullOrWhiteSpace(AverageTXT.Text) Then Exit Sub
        If Not Double.TryParse(AverageTXT.Text.Replace(",", "."), NumberStyles.Float, CultureInfo.InvariantCulture, AverageVal) Then
            MessageBox.Show("Not a number")
            AverageTXT.Text = "0"
            AverageVal = 0
        ElseIf AverageVal <> 0 And (AverageVal < 0.2 Or AverageVal > 99) Then
            MessageBox.Show("Average time must be between 0.2s and 99s", "ERROR!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            AverageTXT.Text = "0"
            AverageVal = 0
        End If
        AverageList.Clear()
        ' One display refresh per TimerAcquisition tick: 0.3 s at 120 ms gives 3 readings.
        AverageListCount = Math.Ceiling(AverageVal * 1000 / TimerAcquisition.Interval)
        TrendGraph.Average = AverageVal > 0
        AverageLBL.Visible = AverageVal > 0
        ToolStripSeparator2.Visible = AverageVal > 0
        AverageLBL.BackColor = If(AverageVal > 0, Color.FromArgb(247, 156, 66), Color.LightSteelBlue)
        AverageLBL.Text = If(AverageVal > 0, "Average: " & AverageVal & " s", "Average: -- s")
    End Sub

    Private Sub BeamCircularCHBX_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles BeamCircularCHBX.CheckedChanged
        BeamShape(BeamCircularCHBX, BeamRectCHBX, {DiamLBL, BeamCircDiamTXT})
    End Sub

    Private Sub BeamRectCHBX_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles BeamRectCHBX.CheckedChanged
        BeamShape(BeamRectCHBX, BeamCircularCHBX, {WidthLBL, LengthLBL, BeamRectWidthTXT, BeamRectLengthTXT})
    End Sub

    ''' <summary>
    ''' As PLUS2_64_Form: ticking a shape unticks the other (which takes its "/cm2" off), opens its
    ''' fields and the area, and the reading becomes a power density; unticking closes them and
    ''' clears the area.
    ''' </summary>
    Private Sub BeamShape(ByVal Shape As CheckBox, ByVal Other As CheckBox, ByVal Fields() As Control)
        If Shape.Checked Then Other.Checked = False
        For Each Field In Fields.Concat({BeamAreaTXT, AreaLBL, cm2LBL})
            Field.Enabled = Shape.Checked
        Next
        If Shape.Checked Then ComputeBeamArea() Else BeamAreaTXT.Clear()
        AreaDensity(Shape.Checked)
    End Sub

    Private Sub BeamTXTs_keypress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles BeamRectWidthTXT.KeyPress, BeamRectLengthTXT.KeyPress, BeamCircDiamTXT.KeyPress
        e.Handled = onlyNumbers(e.KeyChar)
        If e.Handled Then MessageBox.Show("Character typed is not a number", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    Private Sub BeamTXTs_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles BeamCircDiamTXT.TextChanged, BeamRectWidthTXT.TextChanged, BeamRectLengthTXT.TextChanged
        ComputeBeamArea()
    End Sub

    ''' <summary>
    ''' The area in cm2 from the diameter (0.02 to 198 mm) or the sides (0.01 to 99 mm); a value out
    ''' of range is refused and set back to 2 mm; a blank field clears the area.
    ''' </summary>
    Private Sub ComputeBeamArea()
        Dim D, W, L As Double
        If BeamCircularCHBX.Checked Then
            If Not Double.TryParse(BeamCircDiamTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture, D) Then
                BeamAreaTXT.Clear()
            ElseIf D < 0.02 Or D > 198 Then
                MessageBox.Show("Diameter value must be between 0.02mm and 198mm", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                BeamCircDiamTXT.Text = "2"
            Else
                BeamAreaTXT.Text = (Math.PI * (D / 20) * (D / 20)).ToString("#0.0000")
            End If
        ElseIf BeamRectCHBX.Checked Then
            If Not Double.TryParse(BeamRectWidthTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture, W) Or Not Double.TryParse(BeamRectLengthTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture, L) Then
                BeamAreaTXT.Clear()
            ElseIf W < 0.01 Or W > 99 Or L < 0.01 Or L > 99 Then
                MessageBox.Show("Width and Length values must be between 0.01mm and 99mm", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                BeamRectWidthTXT.Text = "2"
                BeamRectLengthTXT.Text = "2"
            Else
                BeamAreaTXT.Text = ((W / 10) * (L / 10)).ToString("#0.0000")
            End If
        End If
    End Sub

    ''' <summary>
    ''' The readings are divided by the area in cm2 (1 without one).
    ''' </summary>
    Private Sub BeamAreaTXT_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles BeamAreaTXT.TextChanged
        _area = If(String.IsNullOrEmpty(BeamAreaTXT.Text), 1, Double.Parse(BeamAreaTXT.Text, NumberStyles.Any, CultureInfo.CurrentCulture))
        SetGainsOnMeasureMode()
        SetCTRLSMaxRanges()
    End Sub

    ''' <summary>
    ''' "/cm2" is added to the unit or taken off again.
    ''' </summary>
    Public Sub AreaDensity(ByVal Activate As Boolean)
        If Activate Then
            MeasureUnit += "/cm2"
        ElseIf MeasureUnit.EndsWith("/cm2") Then
            MeasureUnit = MeasureUnit.Remove(MeasureUnit.Length - 4)
        End If
    End Sub

#End Region

#Region "EXTRAS"

    ''' <summary>
    ''' The EEPROM values show only after the password dialog is answered OK.
    ''' </summary>
    Private Sub EEPROMBTN_Click(ByVal sender As Object, ByVal e As EventArgs) Handles EEPROMBTN.Click
        If EEPROM_PW.ShowDialog() = DialogResult.OK Then EEPROMForm.ShowDialog()
    End Sub

    ''' <summary>
    ''' As LoadDataLogForm: the window as it is on screen, saved as a bitmap file.
    ''' </summary>
    Private Sub ScreenShotBTN_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ScreenShotBTN.Click
        Dim Shot As New Bitmap(Bounds.Width, Bounds.Height)
        Using g As Graphics = Graphics.FromImage(Shot)
            g.CopyFromScreen(Bounds.Location, New Point(0, 0), Bounds.Size)
        End Using
        Dim fdlg As New SaveFileDialog With {.Filter = "BMP Files (*.bmp*)|*.bmp", .OverwritePrompt = True}
        If fdlg.ShowDialog() = DialogResult.OK AndAlso fdlg.FileName <> "" Then Shot.Save(fdlg.FileName, System.Drawing.Imaging.ImageFormat.Bmp)
        Shot.Dispose()
    End Sub

    ''' <summary>
    ''' The calibration due date from the EEPROM; once it has passed the status bar says so, unless
    ''' "Don't remember me again" is ticked.
    ''' </summary>
    Private Sub ShowCalibrationDue()
        CalDueLBL.Text = PcPlugV3EEPROM1.CALDU
        caldudateexpired = Date.ParseExact(CalDueLBL.Text, "dd/MM/yyyy", CultureInfo.InvariantCulture) < Date.Today
        CalDueExpiredLBL.Visible = caldudateexpired And Not CalDueCHBX.Checked
    End Sub

#End Region

#Region "WAVELENGTH"

    Private Sub SelectLambdaBTN_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SelectLambdaBTN.Click
        EditLambdaForm.ShowDialog()
    End Sub

    Private Sub SetLambdaSlideMenu()

        Dim FixedLambdaBTN_Array_Index As Integer

        FixedLambdaBTN_Array_Index = 0

        ' only if the eeprom of PIN26 or PIN26W
        If PcPlugV3EEPROM1.KEFUN <> 9 Then

            For i = 0 To 16

                ' The table is read as consecutive characterized rows from row 0 with a non-zero
                ' coefficient, then a zero-coefficient row or row 14 ending the interpolation
                ' range. Every later non-zero row becomes a fixed-lambda button. So at most 14
                ' rows take part in interpolation.
                If LambdaCoeffArray(i, 1) = 0 Or i > 13 Then
                    ' if PIN26 (so I can't have already characterized lambda btn)
                    ' check what is the interpolation Max (for interpolation work we need some lambdas, with coefficient ,already set)
                    If i > 0 Then InterpolationLambdaMax = LambdaCoeffArray(i - 1, 0)

                    ' This walks i up to 16, so once the first terminator is found the For loop
                    ' ends after this pass. The Select stores only the first four buttons in the
                    ' settings.
                    While i < 16
                        If LambdaCoeffArray(i, 1) <> 0 Then
                            FixedLambdaBTN_Array(FixedLambdaBTN_Array_Index).Text = LambdaCoeffArray(i, 0)
                            FixedLambdaBTN_Array(FixedLambdaBTN_Array_Index).Enabled = True
                            Select Case FixedLambdaBTN_Array_Index
                                Case 0
                                    formSettings.FixedLambda1 = LambdaCoeffArray(i, 0)
                                Case 1
                                    formSettings.FixedLambda2 = LambdaCoeffArray(i, 0)
                                Case 2
                                    formSettings.FixedLambda3 = LambdaCoeffArray(i, 0)
                                Case 3
                                    formSettings.FixedLambda4 = LambdaCoeffArray(i, 0)
                            End Select
                            FixedLambdaBTN_Array_Index += 1
                        End If
                        i += 1
                    End While
                End If


                ' This relies on InterpolationLambdaMin being 99999 on entry. If row 0 already has
                ' a zero coefficient, it stays 99999 and the edit range below is not enabled.
                If InterpolationLambdaMin = 99999 And i < 16 Then
                    'if here I haven't found a lambda with coeff = 0; so InterpolationLambdaMin is still equal to 99999.
                    InterpolationLambdaMin = LambdaCoeffArray(i, 0)
                End If

            Next

            If Not InterpolationLambdaMin = 99999 Then

                EditLambdaForm.EditLambdaLBL.Text = "Edit Lambda from " & InterpolationLambdaMin & "nm to " & InterpolationLambdaMax & "nm"
                EditLambdaForm.EditLambdaLBL.Visible = True
                EditLambdaForm.Limit_Min = InterpolationLambdaMin
                EditLambdaForm.Limit_Max = InterpolationLambdaMax

                EditLambdaForm.EditUserLambdaBTN1.Enabled = True
                EditLambdaForm.EditUserLambdaBTN2.Enabled = True
                EditLambdaForm.EditUserLambdaBTN3.Enabled = True
                EditLambdaForm.EditUserLambdaBTN4.Enabled = True
                EditLambdaForm.EditUserLambdaBTN5.Enabled = True
                EditLambdaForm.EditUserLambdaBTN6.Enabled = True
            End If
        End If

        ' only if the eeprom of PD
        If PcPlugV3EEPROM1.KEFUN = 9 Then

            EditLambdaForm.EditLambdaLBL.Text = "Edit Lambda from " & PcPlugV3EEPROM1.PDLIN & " nm to " & PcPlugV3EEPROM1.PDLFI & " nm"
            EditLambdaForm.EditLambdaLBL.Visible = True
            EditLambdaForm.Limit_Min = PcPlugV3EEPROM1.PDLIN
            EditLambdaForm.Limit_Max = PcPlugV3EEPROM1.PDLFI
            EditLambdaForm.EditUserLambdaBTN1.Enabled = True
            EditLambdaForm.EditUserLambdaBTN2.Enabled = True
            EditLambdaForm.EditUserLambdaBTN3.Enabled = True
            EditLambdaForm.EditUserLambdaBTN4.Enabled = True
            EditLambdaForm.EditUserLambdaBTN5.Enabled = True
            EditLambdaForm.EditUserLambdaBTN6.Enabled = True
        End If

        ' This lets pending messages run so the enabled controls repaint. Other handlers may run
        ' re-entrantly at this point.
        Application.DoEvents()

    End Sub

    Private Sub UserLambda1Added(ByVal UserLambda As String)
        formSettings.UserLambda1 = UserLambda
    End Sub

    Private Sub UserLambda2Added(ByVal UserLambda As String)
        formSettings.UserLambda2 = UserLambda
    End Sub

    Private Sub UserLambda3Added(ByVal UserLambda As String)
        formSettings.UserLambda3 = UserLambda
    End Sub

    Private Sub UserLambda4Added(ByVal UserLambda As String)
        formSettings.UserLambda4 = UserLambda
    End Sub

    Private Sub UserLambda5Added(ByVal UserLambda As String)
        formSettings.UserLambda5 = UserLambda
    End Sub

    Private Sub UserLambda6Added(ByVal UserLambda As String)
        formSettings.UserLambda6 = UserLambda
    End Sub

    Private Sub LambdaTextChanged(ByVal LambdaValue As String)
        Try
            LambdaLBL.Text = LambdaValue & "nm"
            LambdaTXT.Text = "Wavelength: " & LambdaValue & "nm"
            ' Convert.ToInt16 throws on non-numeric text or values above 32767, and the Catch
            ' swallows it. The labels above are then already updated while the coefficient and the
            ' saved lambda are not.
            LambdaSelected(Convert.ToInt16(LambdaValue))
        Catch ex As Exception
            ' i try to catch the second invocation of LambdaTextChanged generated by the EditLambda when it saves, if I don't do this the program will crash at startup
        End Try
    End Sub


    Private Sub LambdaSelected(ByVal Lambda As Integer)

        ' "0nm" marks a missing wavelength and is shown in red.
        If String.Compare(LambdaLBL.Text, "0nm") = 0 Then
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

        formSettings.SelectedLambda = Lambda

        If Not (PcPlugV3EEPROM1.KEFUN = 9) Then
            If Lambda <= InterpolationLambdaMax And Lambda >= InterpolationLambdaMin Then

                ' the min of Lambda has already been checked
                For i As Integer = 0 To 16
                    ' Lambda >= InterpolationLambdaMin, which is row 0's lambda, so the first
                    ' match has i >= 1 and i - 1 is a valid row.
                    If LambdaCoeffArray(i, 1) <> 0 Or i < 13 Then
                        If LambdaCoeffArray(i, 0) > Lambda OrElse (i > 0 AndAlso LambdaCoeffArray(i, 0) = Lambda) Then
                            ' here I know that I am between two values
                            ' I compute the correction coefficient
                            Dim LambdaCoeff As Double
                            Dim Lambda_Lambda_min, Lambda_min As Double
                            Dim Lambda_Lambda_max, Lambda_max As Double
                            Dim Coeff_Lambda_max As Double

                            Lambda_Lambda_min = Lambda
                            Lambda_min = LambdaCoeffArray(i - 1, 0)
                            Lambda_Lambda_max = LambdaCoeffArray(i, 0)
                            Lambda_max = LambdaCoeffArray(i - 1, 1)

                            Coeff_Lambda_max = LambdaCoeffArray(i, 1)

                            ' Linear interpolation between rows i-1 and i, despite the names:
                            ' Lambda_max holds the coefficient at Lambda_min. Example: 800 nm →
                            ' 1.0 and 900 nm → 1.2 at 850 nm gives 0.5*1.0 + 0.5*1.2 = 1.1. A
                            ' lambda equal to a table point gets that point's coefficient.
                            LambdaCoeff = (Lambda_Lambda_min - Lambda_Lambda_max) / (Lambda_min - Lambda_Lambda_max) * Lambda_max - _
                                          (Lambda_Lambda_min - Lambda_min) / (Lambda_min - Lambda_Lambda_max) * Coeff_Lambda_max

                            PcPlugV3Samples1.SpectralCoeff = LambdaCoeff
                            Exit For
                        End If
                    End If
                Next
            Else
                ' else, only if the lambda is one of the characterized lambdas
                For i As Integer = 0 To 15
                    ' Outside the interpolation range only an exact fixed lambda is accepted.
                    ' Otherwise SpectralCoeff keeps its previous value.
                    If LambdaCoeffArray(i, 0) = Lambda Then
                        PcPlugV3Samples1.SpectralCoeff = LambdaCoeffArray(i, 1)
                        Exit For
                    End If
                Next
            End If
        Else
            Dim LambdaCoeff As Double

            Dim Lambda_Lambda_min, Lambda_min As Double
            Dim Lambda_Lambda_max, Lambda_max As Double
            Dim Coeff_Lambda_max As Double

            For i As Integer = 0 To howmanyPDlambdas - 1
                ' The i < howmanyPDlambdas test is always true inside this loop, so every PD row
                ' is considered. If Lambda is above the last PD lambda, no row matches and
                ' SpectralCoeff keeps its previous value.
                If LambdaCoeffArrayPD(i, 1) <> 0 Or i < howmanyPDlambdas Then
                    If LambdaCoeffArrayPD(i, 0) >= Lambda Then
                        ' here I know that I am between two values
                        ' I compute the correction coefficient
                        If i = 0 Then
                            'for the first interval of PD

                            Lambda_Lambda_min = Lambda
                            ' A lambda below the first PD point also ends up here. It is
                            ' extrapolated from the first interval, so the PD table needs at least
                            ' two rows.
                            Lambda_min = LambdaCoeffArrayPD(0, 0)
                            Lambda_Lambda_max = LambdaCoeffArrayPD(1, 0)
                            Lambda_max = LambdaCoeffArrayPD(0, 1)

                            Coeff_Lambda_max = LambdaCoeffArrayPD(1, 1)
                        Else
                            ' for all the others intervals

                            Lambda_Lambda_min = Lambda
                            Lambda_min = LambdaCoeffArrayPD(i - 1, 0)
                            Lambda_Lambda_max = LambdaCoeffArrayPD(i, 0)
                            Lambda_max = LambdaCoeffArrayPD(i - 1, 1)

                            Coeff_Lambda_max = LambdaCoeffArrayPD(i, 1)

                        End If
                        LambdaCoeff = (Lambda_Lambda_min - Lambda_Lambda_max) / (Lambda_min - Lambda_Lambda_max) * Lambda_max - _
                                      (Lambda_Lambda_min - Lambda_min) / (Lambda_min - Lambda_Lambda_max) * Coeff_Lambda_max

                        PcPlugV3Samples1.SpectralCoeff = LambdaCoeff / 1000 ' / 1000 because the coefficient in the PD eeprom is defined as uA*E5 upon nW. 

                        Exit For
                    End If
                End If
            Next
        End If
    End Sub

#End Region

End Class
