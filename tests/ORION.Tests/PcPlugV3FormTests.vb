Imports System.Drawing
Imports System.Reflection
Imports ORION

' PcPlugV3Form, the window StartForm opens for a PCPlug_V3 with firmware 5-9, run as a user runs it.
Public MustInherit Class V3Window
    ' A private part of the window or of one of its displays.
    Protected Shared Function Part(Of T)(owner As Object, name As String) As T
        ' Looks the field up by name with reflection among non-public instance fields of the
        ' owner's runtime type, so the name must match the declared field exactly. An unknown name
        ' makes GetField return Nothing, and the GetValue call then throws. CType then converts
        ' the boxed value, so Part(Of Double) reads a numeric field by value.
        Return CType(owner.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(owner), T)
    End Function

    ' Plugs a PCPlug_V3 in, starts the program, presses CONNECT and waits for the window to measure.
    Protected Shared Function Open(meter As MeterSim.Meter, ByRef start As StartForm) As PcPlugV3Form
        start = StartProgram()
        ' A ByRef parameter cannot be used inside a lambda in Visual Basic, so the lambdas below
        ' capture this local copy instead.
        Dim s = start
        ' Nothing is pressed until board slot 1 of StartForm shows this simulated meter's serial.
        ' The longer limit of 60 leaves time for the meter to be found.
        Assert.True(Until(Function() OnForm(s, Function() s.Serial1Board.Text) = meter.Serial, 60))
        ' A single meter comes ticked, else the user ticks it.
        If Not Until(Function() OnForm(s, Function() s.ConnectBTN.Enabled), 5) Then Click(s, s.Connect1CHBX)
        Connect(start, 1)
        ' Window finds the PcPlugV3Form that CONNECT opened. The enabled tab control is taken as
        ' the sign that the window is ready and measuring.
        Dim w = Window(Of PcPlugV3Form)()
        Assert.True(Until(Function() OnForm(w, Function() w.MainTabCTRL.Enabled), 60), "tabs not enabled")
        Return w
    End Function

    ' A click of the user; queued, so a modal window it opens can be answered.
    Protected Shared Sub Click(w As Form, c As Control)
        ' BeginInvoke returns at once, so the test thread is free to answer a modal box the click
        ' opens. Calling the protected OnClick through reflection raises the control's Click
        ' handlers as a real press would.
        w.BeginInvoke(Sub() c.GetType().GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {EventArgs.Empty}))
    End Sub

    ' Typing into a box and pressing Enter.
    Protected Shared Sub Type(w As Form, box As TextBox, text As String)
        ' Both steps run in one queued call on the UI thread, so the handlers see the new Text
        ' before the Enter key arrives.
        w.BeginInvoke(Sub()
                          box.Text = text
                          ' OnKeyPress is looked up on Control, where it is declared.
                          ' KeyPressEventArgs with character 13 is Enter, which the window's boxes
                          ' take as confirming the entry.
                          GetType(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(box, {New KeyPressEventArgs(ChrW(13))})
                      End Sub)
    End Sub

    ' The number the big display shows (NaN while it shows dashes).
    Protected Shared Function Shown(w As PcPlugV3Form) As Double
        ' The label is read through OnForm so that it is touched on the window's own thread.
        Dim text = OnForm(w, Function() Part(Of DisplayNumber)(w, "Number").NumericValueLBL.Text)
        Dim value As Double
        ' TryParse uses the current culture. Dashes or an empty label fail to parse and give NaN,
        ' and Near then returns False for NaN, because every comparison with NaN is false.
        Return If(Double.TryParse(text, value), value, Double.NaN)
    End Function

    ''' <summary>
    ''' Tolerance is relative plus absolute: 1% of the expected value plus 0.002. For 2.5 that
    ''' allows 0.027, so 2.473 to 2.527 pass. For an expected 0 only ±0.002 passes.
    ''' </summary>
    Protected Shared Function Near(expected As Double, actual As Double, Optional tolerance As Double = 0.01) As Boolean
        Return Math.Abs(actual - expected) <= tolerance * Math.Abs(expected) + 0.002
    End Function

    Protected Shared Function TempFile(ext As String) As String
        ' Format "N" gives the GUID as 32 hex digits, and Remove(8) keeps the first 8. Each call
        ' therefore yields a fresh name such as orion-v3-1a2b3c4d.txt in the temp folder.
        Return Path.Combine(Path.GetTempPath(), "orion-v3-" & Guid.NewGuid().ToString("N").Remove(8) & ext)
    End Function

    ' Closes the window and the program, unplugs the meter.
    Protected Shared Sub Close(w As Form, start As StartForm, meter As MeterSim.Meter)
        Try
            ' The program may already have closed or disposed the window itself, as the
            ' head-removed and unplugged tests expect. Invoke then throws one of the two
            ' exceptions caught below, and those are ignored.
            If w IsNot Nothing AndAlso Not w.IsDisposed Then w.Invoke(Sub() w.Close())
        Catch ex As ObjectDisposedException
        Catch ex As InvalidOperationException
        End Try
        ' The program is quit before the meter stops. Stopping the meter first would make the
        ' window report lost communication, as the unplugged-meter test shows.
        Quit(start)
        meter.Stop()
    End Sub
End Class

' The jobs on one opened window, as a user works through them.
Public Class PcPlugV3FormTests
    Inherits V3Window
    Implements IClassFixture(Of PcPlugV3FormTests.Opened)

    ''' <summary>
    ''' xUnit builds one Opened for the whole class and disposes it after the last test. Every Fact
    ''' therefore works on the same connected window and the same simulated meter.
    ''' </summary>
    Public Class Opened
        Implements IDisposable
        ''' <summary>
        ''' Field initialisers run before the constructor body, so the meter is already plugged when
        ''' New sets its zero state and power.
        ''' </summary>
        Public ReadOnly Meter As MeterSim.Meter = Plug("PCPlug_V3", "FTV3A1", "PM10D20U", "310001", "7")
        Public ReadOnly Start As StartForm
        Public ReadOnly W As PcPlugV3Form

        Public Sub New()
            ' Zeroed and Power are set before Open, so the window's first readings already see a
            ' zeroed meter at 2.5 W.
            Meter.Zeroed = True
            Meter.Power = 2.5
            ' Start is filled through Open's ByRef parameter. A ReadOnly field may be passed ByRef
            ' only inside the constructor.
            W = Open(Meter, Start)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close(W, Start, Meter)
        End Sub
    End Class

    Private ReadOnly Meter As MeterSim.Meter
    Private ReadOnly W As PcPlugV3Form

    ''' <summary>
    ''' xUnit creates a new instance for each Fact, so this constructor runs before every test. It
    ''' puts the shared window back to one baseline, whatever the previous test left behind.
    ''' </summary>
    Public Sub New(opened As Opened)
        Meter = opened.Meter
        W = opened.W
        ' Tests change the simulated power, and the baseline reading below expects 2.5 W.
        Meter.Power = 2.5
        ' A known wavelength (1064 nm, coefficient 1), the live number in auto range and no scale
        ' factor, as a user would set them.
        Dim lambda = Part(Of LambdaEdit)(W, "EditLambdaForm")
        Click(W, W.SelectLambdaBTN)
        ' The lambda editor must be visible before typing, because the queued clicks and
        ' keystrokes act on its controls.
        Assert.True(Until(Function() OnForm(W, Function() lambda.Visible)))
        Type(lambda, lambda.UserLambdaTXT, "1064")
        Click(lambda, lambda.EditUserLambdaBTN6)
        Click(lambda, lambda.UserLambdaBTN6)
        ' Waiting for the caption confirms that the user wavelength was stored and then selected.
        Assert.True(Until(Function() OnForm(W, Function() W.LambdaLBL.Text) = "1064nm"))
        ' The clicks are queued in this order, so power mode, the number display and auto range
        ' are applied one after another.
        For Each c As Control In {W.PowerCHBX, W.NumberCHKBX, W.RangeAuto}
            Click(W, c)
        Next
        Type(W, W.MulFactorTXT, "1")
        ' The shown value goes into the failure message, so a wrong baseline can be seen directly.
        Assert.True(Until(Function() Near(2.5, Shown(W))), "shown " & Shown(W))
    End Sub

    ' Opening: head in the title, EEPROM read (bar gone, range captions, wavelength table,
    ' calibration date), tabs enabled and the power shown.
    <Fact>
    Public Sub OpeningReadsHeadEepromAndMeasures()
        ' The asserts run in one delegate on the UI thread, so all of them check the window in the
        ' same state.
        OnForm(W, Sub()
                      Assert.Contains("Sensor Name: PM10-20D-HP-USB", W.Text)
                      Assert.Contains("Sensor Serial Number: 310001", W.Text)
                      Assert.False(W.ReadingEEPROMProgBar.Visible)
                      ' The captions are read in the order x1, x10, x100, which gives the full
                      ' scale for each range.
                      Assert.Equal("0 - 100 W|0 - 10 W|0 - 1000 mW", String.Join("|", W.Range1.Text, W.Range10.Text, W.Range100.Text))
                      Dim lambda = Part(Of LambdaEdit)(W, "EditLambdaForm")
                      Assert.Equal("2940|10600", lambda.FixedLambdaBTN1.Text & "|" & lambda.FixedLambdaBTN2.Text)
                      Assert.Equal("Edit Lambda from 200nm to 2100nm", lambda.EditLambdaLBL.Text)
                      Assert.Equal("15/09/2027", W.CalDueLBL.Text)
                      Assert.False(W.CalDueExpiredLBL.Visible)
                      Assert.Equal("W", Part(Of DisplayNumber)(W, "Number").MeasureLBL.Text)
                  End Sub)
    End Sub

    ' The live reading in each display mode, the needle's tuning, the thermometer and the
    ' overflow and cool indicators.
    <Fact>
    Public Sub DisplayModesThermometerOverflowAndCool()
        ' The three displays are fetched once. The fields keep the same control objects, so the
        ' lambdas below can watch them.
        Dim trend = Part(Of Graph)(W, "TrendGraph"), needle = Part(Of NeedleGraph)(W, "NeedleGraph1"), small = Part(Of NumberForGraph)(W, "Graphnumber")
        Click(W, W.TrendCHKBX)
        ' More than five points means the trend has been plotting for a while, not just switched
        ' on. The small number beside the graph must match the 2.5 W baseline.
        Assert.True(Until(Function() OnForm(W, Function() trend.Visible AndAlso small.Visible AndAlso trend.Chart1.Series(0).Points.Count > 5 AndAlso Near(2.5, Double.Parse(small.NumValueLBL.Text)))))
        Click(W, W.NeedleCHKBX)
        ' Choosing the needle hides the trend, so both conditions are checked together.
        Assert.True(Until(Function() OnForm(W, Function() needle.Visible AndAlso Not trend.Visible AndAlso Near(2.5, Double.Parse(needle.NumberLBL.Text)))))
        ' StartBTN is pressed twice: the first press starts tuning and shows its label, the second
        ' stops it. Reset then clears it, and the label must go.
        Click(W, needle.StartBTN)
        Assert.True(Until(Function() OnForm(W, Function() needle.TuninginprogressLBL.Visible)))
        Click(W, needle.StartBTN)
        Click(W, needle.ResetBTN)
        Assert.True(Until(Function() OnForm(W, Function() Not needle.TuninginprogressLBL.Visible)))
        Click(W, W.NumberCHKBX)
        Assert.True(Until(Function() OnForm(W, Function() Part(Of DisplayNumber)(W, "Number").Visible AndAlso Not needle.Visible)))
        ' 25.3 is the temperature the cool check later sets back on the meter, so the
        ' thermometer's private value holds the meter's temperature unchanged.
        Assert.Equal(25.3, OnForm(W, Function() Part(Of Double)(Part(Of Thermometer2)(W, "Thermo2"), "_value")))

        Meter.Power = 60 ' the x10 channel saturates: fixed at x10 the meter overflows
        ' A fixed range is chosen, so auto range cannot switch away from the saturated channel.
        Click(W, W.Range10)
        Dim stat = Part(Of StatisticsCTRL)(W, "StatisticsCTRL1")
        ' The overflow state shows as dashes, which Shown reads as NaN, together with the
        ' statistics panel's overflow label.
        Assert.True(Until(Function() Double.IsNaN(Shown(W)) AndAlso OnForm(W, Function() stat.OverflowLBL.Visible)))
        Meter.Power = 2.5
        Assert.True(Until(Function() Near(2.5, Shown(W)) AndAlso Not OnForm(W, Function() stat.OverflowLBL.Visible)))
        ' At 70 degrees the window shows the cool panel and stops giving a number.
        Meter.Temperature = 70
        Assert.True(Until(Function() OnForm(W, Function() W.PanelCOOL.Visible) AndAlso Double.IsNaN(Shown(W))))
        Assert.Equal("1|1|1", OnForm(W, Function() W.Label56.Text & "|" & W.Label58.Text & "|" & W.Label59.Text)) ' head, zeroed, cool
        Meter.Temperature = 25.3
        ' Putting back the baseline temperature must clear the cool state and bring the reading
        ' back.
        Assert.True(Until(Function() Not OnForm(W, Function() W.PanelCOOL.Visible) AndAlso Near(2.5, Shown(W))))
    End Sub

    ' Ranges x1 / x10 / x100 / auto (x100 reads in mW).
    <Fact>
    Public Sub RangesScaleTheReading()
        Meter.Power = 0.5
        Dim unit = Function() OnForm(W, Function() Part(Of DisplayNumber)(W, "Number").MeasureLBL.Text)
        ' Each tuple is range, expected number, unit. At 0.5 W the x100 range shows 500 mW, x10
        ' and x1 show 0.5 W, and auto picks x100 because 0.5 W fits its 0 to 1000 mW scale.
        For Each r In {(W.Range100, 500.0, "mW"), (W.Range10, 0.5, "W"), (W.Range1, 0.5, "W"), (W.RangeAuto, 500.0, "mW")}
            Click(W, r.Item1)
            ' The message names the range that failed, with the number and unit it showed.
            Assert.True(Until(Function() unit() = r.Item3 AndAlso Near(r.Item2, Shown(W))), r.Item1.Name & ": " & Shown(W) & " " & unit())
        Next
        ' 2.5 W exceeds x100's 1000 mW scale, so auto range has to step up.
        Meter.Power = 2.5 ' auto range goes back to x10, in W
        Assert.True(Until(Function() unit() = "W" AndAlso Near(2.5, Shown(W))))
    End Sub

    ' Energy per pulse (J) and FIT (W per measurement) with their LEDs; back to power.
    <Fact>
    Public Sub EnergyAndFitReadings()
        Dim number = Part(Of DisplayNumber)(W, "Number"), chart = Part(Of EnergyFitGraph)(W, "EnergyFitChart")
        ' With no steady power, the single pulse below is the only energy the meter sees.
        Meter.Power = 0
        Click(W, W.EnergyCHBX)
        ' A green LED is awaited before the pulse, so the pulse arrives while the window is ready
        ' for it.
        Assert.True(Until(Function() OnForm(W, Function() number.MeasureLBL.Text = "J" AndAlso number.EnergyLed1.Visible AndAlso number.EnergyLed1.BackColor = Color.LimeGreen)))
        ' The point count before the pulse lets the wait below detect exactly one new point.
        Dim points = OnForm(W, Function() chart.Chart1.Series(0).Points.Count)
        Thread.Sleep(1000)
        Meter.Pulse(1.0)
        Assert.True(Until(Function() OnForm(W, Function() chart.Chart1.Series(0).Points.Count) = points + 1))
        ' A tolerance of 0.03 allows 1 J ± 0.032.
        Assert.True(Near(1.0, Shown(W), 0.03), "J " & Shown(W))

        Meter.Power = 2.5
        Click(W, W.FitCHBX)
        ' FIT forces the accelerated response: the Natural option is disabled and the status says
        ' ACCELERATED.
        Assert.True(Until(Function() OnForm(W, Function() number.MeasureLBL.Text = "W" AndAlso Not W.AccNaturalCHBX.Enabled AndAlso W.AccStatusLBL.Text = "Response Time: ACCELERATED")))
        ' The LED turning red is awaited with the longer limit of 30.
        Assert.True(Until(Function() OnForm(W, Function() number.EnergyLed1.BackColor = Color.Red), 30))
        Assert.True(Near(2.5, Shown(W)), "FIT " & Shown(W))

        Click(W, W.PowerCHBX)
        ' Back in power mode the LED is hidden and the Natural option can be chosen again.
        Assert.True(Until(Function() OnForm(W, Function() Not number.EnergyLed1.Visible AndAlso W.AccNaturalCHBX.Enabled) AndAlso Near(2.5, Shown(W))))
    End Sub

    ' Response time: natural (*SLOW:) or accelerated (*FAST:).
    <Fact>
    Public Sub ResponseTime()
        Click(W, W.AccNaturalCHBX)
        ' Meter.Fast shows which response command the simulated meter last got, so the window and
        ' the meter are checked to agree.
        Assert.True(Until(Function() Not Meter.Fast AndAlso OnForm(W, Function() W.AccStatusLBL.Text) = "Response Time: NATURAL"))
        Assert.True(Until(Function() Near(2.5, Shown(W))))
        Click(W, W.AccAccCHBX)
        Assert.True(Until(Function() Meter.Fast AndAlso OnForm(W, Function() W.AccStatusLBL.Text) = "Response Time: ACCELERATED"))
        Assert.True(Until(Function() Near(2.5, Shown(W))))
    End Sub

    ' A fixed wavelength corrects the reading by its coefficient; a user wavelength is added
    ' within the table's range only.
    <Fact>
    Public Sub WavelengthCorrectsTheReading()
        Dim lambda = Part(Of LambdaEdit)(W, "EditLambdaForm")
        Click(W, W.SelectLambdaBTN)
        Assert.True(Until(Function() OnForm(W, Function() lambda.Visible)))
        ' Answer is set before the queued entry, because the modal box it raises would otherwise
        ' block the window.
        Dim box = Answer("WAVELENGTH ERROR", "OK")
        ' 5000 lies outside the 200 to 2100 nm span the opening test reads from the wavelength
        ' table.
        Type(lambda, lambda.UserLambdaTXT, "5000")
        Click(lambda, lambda.EditUserLambdaBTN1)
        Assert.Contains("200 nm to 2100 nm", box.Result)
        Type(lambda, lambda.UserLambdaTXT, "1550")
        Click(lambda, lambda.EditUserLambdaBTN1)
        ' The accepted 1550 must appear on user button 1, and the button must be enabled.
        Assert.True(Until(Function() OnForm(lambda, Function() lambda.UserLambdaBTN1.Text = "1550" AndAlso lambda.UserLambdaBTN1.Enabled)))
        Click(lambda, lambda.FixedLambdaBTN2)
        ' The coefficient for 10600 nm gives 2.5 × 0.98 = 2.45. A tolerance of 0.002 allows about
        ' ±0.007, so an uncorrected 2.5 fails.
        Assert.True(Until(Function() OnForm(W, Function() W.LambdaLBL.Text) = "10600nm" AndAlso Near(2.5 * 0.98, Shown(W), 0.002)), "10600 nm: " & Shown(W))
        Click(W, W.SelectLambdaBTN)
        Assert.True(Until(Function() OnForm(lambda, Function() lambda.Visible)))
        Click(lambda, lambda.UserLambdaBTN1)
        ' 2.5 × 0.997 = 2.4925, with an allowed error of about 0.00699. The uncorrected 2.5
        ' differs by 0.0075 and so is still rejected.
        Assert.True(Until(Function() OnForm(W, Function() W.LambdaTXT.Text) = "Wavelength: 1550nm" AndAlso Near(2.5 * 0.997, Shown(W), 0.002)), "1550 nm: " & Shown(W))
    End Sub

    ' Zero ADC after its confirmation (cancel does nothing); offset on and off.
    <Fact>
    Public Sub ZeroAndOffset()
        ' Clearing the flag lets the test see whether zeroing actually reached the meter.
        Meter.Zeroed = False
        Dim box = Answer("WARNING", "Cancel")
        Click(W, W.ZeroADCBTN)
        Assert.Contains("reset ADC", box.Result)
        ' A pause shows that cancel did not start zeroing late.
        Thread.Sleep(1000)
        Assert.False(Meter.Zeroed)
        box = Answer("WARNING", "OK")
        Click(W, W.ZeroADCBTN)
        ' With OK, zeroing must show its progress window, reach the meter and close the window.
        Assert.NotNull(box.Result)
        Assert.True(Until(Function() Application.OpenForms.OfType(Of ZeroingForm)().Any(Function(f) f.Visible)))
        Assert.True(Until(Function() Meter.Zeroed AndAlso Not Application.OpenForms.OfType(Of ZeroingForm)().Any(Function(f) f.Visible)))
        Assert.True(Until(Function() Near(2.5, Shown(W))))

        Click(W, W.OffSetCHKBX)
        Dim number = Part(Of DisplayNumber)(W, "Number")
        ' Offset takes the present reading as zero, so the display drops below 0.01 in absolute
        ' value.
        Assert.True(Until(Function() OnForm(W, Function() number.OffsetLBL.Visible) AndAlso Math.Abs(Shown(W)) < 0.01))
        Click(W, W.OffSetCHKBX)
        Assert.True(Until(Function() Not OnForm(W, Function() number.OffsetLBL.Visible) AndAlso Near(2.5, Shown(W))))
    End Sub

    ' Process limits: max and min with Enter, the box ticked: the number turns red outside them
    ' and shows them as lines, the graph gets them.
    <Fact>
    Public Sub ProcessLimits()
        Dim number = Part(Of DisplayNumber)(W, "Number"), trend = Part(Of Graph)(W, "TrendGraph")
        ' Max 2 and min 1 put the 2.5 W reading above the maximum, so the number must turn red.
        Type(W, W.LimitsMaxTXT, "2")
        Type(W, W.LimitsMINTXT, "1")
        Click(W, W.SetLimitsCHBX)
        Assert.True(Until(Function() OnForm(W, Function() number.NumericValueLBL.ForeColor = Color.Red AndAlso number.ProcessMaxLine.Visible AndAlso trend.ProcessLimitMax = 2 AndAlso trend.ProcessLimitMin = 1)))
        ' Raising the max to 3 brings 2.5 W inside the limits, and the red goes.
        Type(W, W.LimitsMaxTXT, "3")
        Assert.True(Until(Function() OnForm(W, Function() number.NumericValueLBL.ForeColor <> Color.Red)))
        Type(W, W.LimitsMaxTXT, "0") ' max not above min: unticking still turns them off
        Click(W, W.SetLimitsCHBX)
        Assert.True(Until(Function() OnForm(W, Function() Not number.ProcessMaxLine.Visible)))
    End Sub

    ' Statistics: type, duration with Enter, save (the blinking label) and stop: a file with results.
    <Fact>
    Public Sub StatisticsToAFile()
        Dim file = TempFile(".txt")
        ' Index 2 of the mode list is chosen directly on the UI thread, not by a queued click.
        OnForm(W, Sub() W.StatModeCMB.SelectedIndex = 2)
        Type(W, W.StatHoursTXT, "0")
        Type(W, W.StatMinTXT, "0")
        Type(W, W.StatSecTXT, "62")
        ' 62 seconds are carried into minutes as 01:02, so seconds above 59 roll over.
        Assert.True(Until(Function() OnForm(W, Function() W.StatMinTXT.Text = "01" AndAlso W.StatSecTXT.Text = "02")))
        Type(W, W.StatMinTXT, "0")
        ' A one-second duration lets several results be written within the pause below.
        Type(W, W.StatSecTXT, "1")
        Click(W, W.ResetStatBTN)
        Dim dialog = Answer("Save", "Save", file)
        Click(W, W.StatSaveBTN)
        Assert.NotNull(dialog.Result)
        Assert.True(Until(Function() OnForm(W, Function() W.StatSaveBTN.Text = "STOP" AndAlso W.StatSavingLBL.Visible AndAlso Not W.StatModeCMB.Enabled)))
        ' The colour is sampled and then awaited to change, which proves that the label blinks
        ' while saving.
        Dim colour = OnForm(W, Function() W.StatSavingLBL.BackColor)
        Assert.True(Until(Function() OnForm(W, Function() W.StatSavingLBL.BackColor) <> colour))
        ' 2.5 seconds at a 1 s duration leaves time for results to reach the file before STOP.
        Thread.Sleep(2500)
        Click(W, W.StatSaveBTN)
        Assert.True(Until(Function() OnForm(W, Function() W.StatSaveBTN.Text = "SAVE..." AndAlso Not W.StatSavingLBL.Visible)))
        Dim lines = IO.File.ReadAllLines(file)
        ' The third line of the file holds the mode chosen above.
        Assert.Contains("Repeated", lines(2))
        Assert.True(lines.Length >= 5, String.Join(vbLf, lines))
    End Sub

    ' Data logging: rate rules, a timed run that stops by itself (blinking label meanwhile), the
    ' file opened by "Load logged data".
    <Fact>
    Public Sub TimedLogStopsByItselfAndLoads()
        Dim file = TempFile(".txt")
        Dim box = Answer("ERROR", "OK")
        ' 0.1 s is below the 0.25 s minimum rate, and the rejected box is emptied.
        Type(W, W.LogSecondsTXT, "0.1")
        Assert.Contains("0.25 s", box.Result)
        Assert.True(Until(Function() OnForm(W, Function() W.LogSecondsTXT.Text) = ""))
        box = Answer("ERROR", "OK")
        Type(W, W.LogMinutesTXT, "")
        Assert.Contains("complete all sampling rate fields", box.Result)
        box = Answer("ERROR", "OK")
        ' Set without Enter, so no check runs on these boxes, and only the hours entry below
        ' raises its error.
        OnForm(W, Sub() W.LogSecondsTXT.Text = "0")
        OnForm(W, Sub() W.LogMinutesTXT.Text = "0")
        Type(W, W.LogHoursTXT, "3")
        Assert.Contains("maximum allowed of 2 hrs", box.Result)
        ' After the 3 h rate is refused, hours read 0 and seconds 10, which the concatenation
        ' checks as "0010".
        Assert.True(Until(Function() OnForm(W, Function() W.LogHoursTXT.Text & W.LogSecondsTXT.Text) = "0010"))
        Type(W, W.LogHoursTXT, "0")
        Type(W, W.LogMinutesTXT, "0")
        Type(W, W.LogSecondsTXT, "0.5")
        ' The box is ticked only when clear, since the shared window may keep it from an earlier
        ' test.
        If Not OnForm(W, Function() W.LogTimedCHBX.Checked) Then Click(W, W.LogTimedCHBX)
        Type(W, W.TDLogHoursTXT, "0")
        Type(W, W.TDLogMinutesTXT, "0")
        box = Answer("ERROR", "OK")
        ' 700 h exceeds the 600 h maximum, and the duration falls back to 10 seconds.
        Type(W, W.TDLogHoursTXT, "700")
        Assert.Contains("600 hrs", box.Result)
        Assert.True(Until(Function() OnForm(W, Function() W.TDLogSecondsTXT.Text) = "10"))
        Type(W, W.TDLogHoursTXT, "0")
        Type(W, W.TDLogSecondsTXT, "0")
        box = Answer("ERROR!", "OK")
        ' A duration of 0 is shorter than the 0.5 s rate, so saving is refused.
        Click(W, W.SaveLogBTN)
        Assert.Contains("smaller then sampling rate", box.Result)
        ' 3 s at a 0.5 s rate gives about 6 rows. The range 6 to 8 allows for timing at start and
        ' stop.
        Type(W, W.TDLogSecondsTXT, "3")
        Dim dialog = Answer("Save", "Save", file)
        Click(W, W.SaveLogBTN)
        Assert.NotNull(dialog.Result)
        Assert.True(Until(Function() OnForm(W, Function() W.SaveLogBTN.Text = "STOP" AndAlso W.LogSavingLBL.Visible AndAlso Not W.LogSecondsTXT.Enabled)), OnForm(W, Function() W.SaveLogBTN.Text & W.LogSavingLBL.Visible & W.LogSecondsTXT.Enabled))
        ' The run must end by itself, within the longer limit of 15, with no STOP pressed.
        Assert.True(Until(Function() OnForm(W, Function() W.SaveLogBTN.Text = "SAVE..." AndAlso Not W.LogSavingLBL.Visible), 15))
        ' The first three lines are headers. The third tab-separated column of each row is the
        ' reading.
        Dim rows = IO.File.ReadAllLines(file).Skip(3).ToArray()
        Assert.InRange(rows.Length, 6, 8)
        Assert.True(rows.All(Function(r) Near(2.5, Double.Parse(r.Split(vbTab)(2)))), String.Join(vbLf, rows))

        dialog = Answer("Open logged data file", "Open", file)
        Click(W, W.LoadLoggedDataBTN)
        Assert.NotNull(dialog.Result)
        ' The viewer that "Load logged data" opens is awaited with a limit of 20, then closed.
        Dim viewer = Window(Of LoadDataLogForm)(20)
        viewer.Invoke(Sub() viewer.Close())
        ' Timed logging is unticked again for later tests on the shared window.
        Click(W, W.LogTimedCHBX)
    End Sub

    ' Scale factor (> 0), decimals, average (0.2 to 99 s).
    <Fact>
    Public Sub ScaleFactorDecimalsAndAverage()
        Type(W, W.MulFactorTXT, "2")
        ' A factor of 2 doubles 2.5 W to 5.
        Assert.True(Until(Function() OnForm(W, Function() W.MulFactorLBL.Text) = "Scale Factor = 2" AndAlso Near(5.0, Shown(W))))
        Dim box = Answer("ERROR", "OK")
        ' Zero and text that is not a number are each refused with their own message.
        Type(W, W.MulFactorTXT, "0")
        Assert.Contains("greater than 0", box.Result)
        box = Answer("ERROR", "OK")
        Type(W, W.MulFactorTXT, "x")
        Assert.Contains("Not a valid number", box.Result)
        Type(W, W.MulFactorTXT, "1")
        Assert.True(Until(Function() Near(2.5, Shown(W))))

        Click(W, W.MoreDecimalsBTN)
        ' The text after the decimal separator (point or comma, depending on culture) grows to 4
        ' digits, and shrinks back to 3 with the other button.
        Assert.True(Until(Function() OnForm(W, Function() Part(Of DisplayNumber)(W, "Number").NumericValueLBL.Text).Split("."c, ","c)(1).Length = 4))
        Click(W, W.LessDecimalBTN)
        Assert.True(Until(Function() OnForm(W, Function() Part(Of DisplayNumber)(W, "Number").NumericValueLBL.Text).Split("."c, ","c)(1).Length = 3))

        Type(W, W.AverageTXT, "1")
        Assert.True(Until(Function() OnForm(W, Function() W.AverageLBL.Visible AndAlso W.AverageLBL.Text = "Average: 1 s")))
        Assert.True(Until(Function() Near(2.5, Shown(W))))
        box = Answer("ERROR!", "OK")
        ' 200 s lies outside 0.2 to 99 s, so averaging is switched off and the box reset to 0.
        Type(W, W.AverageTXT, "200")
        Assert.Contains("0.2s and 99s", box.Result)
        Assert.True(Until(Function() OnForm(W, Function() Not W.AverageLBL.Visible AndAlso W.AverageTXT.Text = "0")))
    End Sub

    ' Beam area: the reading becomes a power density (circular or rectangular), sizes in range.
    <Fact>
    Public Sub BeamAreaGivesPowerDensity()
        Dim unit = Function() OnForm(W, Function() Part(Of DisplayNumber)(W, "Number").MeasureLBL.Text)
        Click(W, W.BeamCircularCHBX)
        Type(W, W.BeamCircDiamTXT, "10")
        ' A 10 mm diameter is a 0.5 cm radius, so the area is π × 0.25 ≈ 0.7854 cm², shown with
        ' four decimals. The density is 2.5 / 0.7854 ≈ 3.183 W/cm2.
        Assert.True(Until(Function() unit() = "W/cm2" AndAlso OnForm(W, Function() W.BeamAreaTXT.Text) = (Math.PI * 0.25).ToString("#0.0000") AndAlso Near(2.5 / (Math.PI * 0.25), Shown(W))))
        Dim box = Answer("ERROR", "OK")
        ' 500 mm exceeds the 198 mm limit, and the diameter falls back to 2.
        Type(W, W.BeamCircDiamTXT, "500")
        Assert.Contains("198mm", box.Result)
        Assert.True(Until(Function() OnForm(W, Function() W.BeamCircDiamTXT.Text) = "2"))
        Click(W, W.BeamRectCHBX)
        Type(W, W.BeamRectWidthTXT, "10")
        Type(W, W.BeamRectLengthTXT, "20")
        ' 10 × 20 mm is 1 × 2 cm = 2 cm², so 2.5 W gives 1.25 W/cm2. Choosing rectangular clears
        ' circular.
        Assert.True(Until(Function() unit() = "W/cm2" AndAlso Not OnForm(W, Function() W.BeamCircularCHBX.Checked) AndAlso Near(1.25, Shown(W))))
        Click(W, W.BeamRectCHBX)
        ' Clicking rectangular again removes the beam area, and the reading returns to W.
        Assert.True(Until(Function() unit() = "W" AndAlso Near(2.5, Shown(W))))
    End Sub

    ' EEPROM view behind its password, a screenshot file, the 50 Hz filter.
    <Fact>
    Public Sub EepromScreenshotAndFilter()
        Dim box = Answer("EEPROM Password", "Cancel")
        Click(W, W.EEPROMBTN)
        Assert.NotNull(box.Result)
        ' A short pause, then no visible EEPROM window, shows that cancelling the password keeps
        ' the view closed.
        Thread.Sleep(500)
        Assert.False(Application.OpenForms.OfType(Of EEPROMForm)().Any(Function(f) f.Visible))
        box = Answer("EEPROM Password", "OK")
        Click(W, W.EEPROMBTN)
        Assert.NotNull(box.Result)
        Dim view As EEPROMForm = Nothing
        Assert.True(Until(Function()
                              ' The lambda stores the form it finds, so the view can be used after
                              ' the wait.
                              view = Application.OpenForms.OfType(Of EEPROMForm)().FirstOrDefault(Function(f) f.Visible)
                              Return view IsNot Nothing
                          End Function))
        ' The window's EEPROM object is read as a PcPlugV3EEPROM.
        Assert.Equal(10.0, OnForm(view, Function() CType(view.EEPROM, PcPlugV3EEPROM).FSSCH))
        view.Invoke(Sub() view.Close())

        Dim file = TempFile(".bmp")
        Dim dialog = Answer("Save", "Save", file)
        Click(W, W.ScreenShotBTN)
        Assert.NotNull(dialog.Result)
        ' The file must exist and exceed 1000 bytes, so a written image is told apart from an
        ' empty file.
        Assert.True(Until(Function() IO.File.Exists(file) AndAlso New IO.FileInfo(file).Length > 1000))

        Click(W, W.Filter50ON)
        ' ON and OFF exclude each other: choosing one clears the other and sets the status text.
        Assert.True(Until(Function() OnForm(W, Function() W.FilterStatusLBL.Text = "50Hz Filter: ON" AndAlso Not W.Filter50OFF.Checked)))
        Click(W, W.Filter50OFF)
        Assert.True(Until(Function() OnForm(W, Function() W.FilterStatusLBL.Text = "50Hz Filter: OFF" AndAlso Not W.Filter50ON.Checked)))
    End Sub
End Class

' Closing and losing the meter, each on a window of its own.
Public Class PcPlugV3FormClosingTests
    Inherits V3Window

    ' Activating highlights the panel; closing saves this head's settings, closes the meter and
    ' frees the panel (with one meter ORION closes); the next opening restores them.
    <Fact>
    Public Sub ClosingSavesSettingsAndOpeningRestoresThem()
        ' The meter has a serial of its own, so its stored settings do not mix with the shared
        ' fixture's head.
        Dim meter = Plug("PCPlug_V3", "FTV3C1", "PM10D20U", "310002", "7")
        meter.Data("*CALDU:") = "#==010120" ' a calibration due in the past
        Dim start As StartForm = Nothing
        Dim w As PcPlugV3Form = Nothing
        Try
            w = Open(meter, start)
            Dim s = start
            OnForm(w, Sub() w.Activate())
            ' Activating the window must highlight its device panel in StartForm.
            Assert.True(Until(Function() OnForm(s, Function() s.Device1Panel.BackColor = Color.LightSteelBlue)))
            ' Expired: said in the status bar, unless "Don't remember me again" is ticked.
            Assert.True(OnForm(w, Function() w.CalDueExpiredLBL.Visible = Not w.CalDueCHBX.Checked AndAlso w.CalDueLBL.Text = "01/01/2020"))
            Type(w, w.StatHoursTXT, "11")
            ' The box is cleared directly, as Backspace would leave it, so saving must cope with
            ' an empty minutes box.
            OnForm(w, Sub() w.StatMinTXT.Clear()) ' emptied with Backspace: counts as 0
            Dim closing = w
            w.Invoke(Sub() closing.Close())
            Dim saved = Function(head As String)
                            ' Settings are read under the head's serial as the key, and Reload
                            ' loads what is stored for that key.
                            Dim settings As New Global.ORION.My.MySettings()
                            settings.SettingsKey = head
                            settings.Reload()
                            Return settings.StatHours
                        End Function
            Assert.Equal("11", saved("310002"))
            ' Another serial's key must not hold the value, which shows that the settings are kept
            ' per head.
            Assert.NotEqual("11", saved("310009"))
            ' With only this meter connected, closing the window ends StartForm as well.
            Assert.True(Until(Function() s.IsDisposed))

            start = StartProgram()
            s = start
            ' The meter is still plugged, so the new program instance only needs CONNECT to become
            ' enabled.
            Assert.True(Until(Function() OnForm(s, Function() s.ConnectBTN.Enabled)))
            Connect(start, 1)
            w = Window(Of PcPlugV3Form)()
            Dim opened = w
            ' The hours saved at closing must come back in the new window.
            Assert.True(Until(Function() OnForm(opened, Function() opened.StatHoursTXT.Text) = "11", 60))
            Assert.True(Until(Function() OnForm(opened, Function() opened.MainTabCTRL.Enabled), 60))
        Finally
            ' w and start hold the second window and program by now, so both instances are cleaned
            ' up.
            Close(w, start, meter)
        End Try
    End Sub

    ' The head removed while measuring: the reader's message, then the window closes, StartForm
    ' shows NO HEAD, and the meter plugged in again can be connected.
    <Fact>
    Public Sub HeadRemovedClosesTheWindow()
        Dim meter = Plug("PCPlug_V3", "FTV3C2", "PM10D20U", "310003", "7")
        Dim start As StartForm = Nothing
        Dim w As PcPlugV3Form = Nothing
        Try
            w = Open(meter, start)
            ' The box title is matched exactly as the program spells it.
            Dim box = Answer("CRTICAL ERROR", "OK")
            ' The head is taken out while the meter stays connected.
            meter.HeadIn = False
            Assert.Contains("head has been disconnected", box.Result)
            Dim closed = w, s = start
            Assert.True(Until(Function() closed.IsDisposed))
            Assert.True(Until(Function() OnForm(s, Function() s.Sensor1FamilyLBL.Text) = "NO HEAD"))
            ' The meter is stopped before it is plugged again, so StartForm first frees the panel.
            meter.Stop()
            Assert.True(Until(Function() OnForm(s, Function() Not s.Device1Panel.Visible)))
            ' The same identity is plugged again. meter now refers to the new simulator, which the
            ' Finally block stops.
            meter = Plug("PCPlug_V3", "FTV3C2", "PM10D20U", "310003", "7")
            ' The family label comes from the head, so its return shows that the meter was read
            ' afresh.
            Assert.True(Until(Function() OnForm(s, Function() s.ConnectBTN.Enabled AndAlso s.Sensor1FamilyLBL.Text = "PM10-20D-HP-USB"), 60))
        Finally
            Close(w, start, meter)
        End Try
    End Sub

    ' The meter unplugged: the reader's message, the window closes and StartForm frees its panel.
    <Fact>
    Public Sub UnpluggedMeterFreesThePanel()
        Dim meter = Plug("PCPlug_V3", "FTV3C3", "PM10D20U", "310004", "7")
        Dim start As StartForm = Nothing
        Dim w As PcPlugV3Form = Nothing
        Try
            w = Open(meter, start)
            Dim box = Answer("CRTICAL ERROR", "OK")
            ' Stopping the simulator stands for pulling the cable, unlike the head test, where
            ' only the head goes.
            meter.Stop()
            Assert.Contains("Communication with device lost", box.Result)
            Dim closed = w, s = start
            Assert.True(Until(Function() closed.IsDisposed))
            ' The panel is hidden once the window has closed.
            Assert.True(Until(Function() OnForm(s, Function() Not s.Device1Panel.Visible)))
        Finally
            Close(w, start, meter)
        End Try
    End Sub
End Class
