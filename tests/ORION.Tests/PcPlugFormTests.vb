Imports System.Drawing
Imports ORION

' PcPlugForm as a user runs it: a simulated PC-Plug (2.5 W, zeroed), the program, CONNECT, and the
' window StartForm opens, at the 10600 wavelength (coefficient 1).
Public Class PcPlugProgram
    Implements IDisposable
    Public ReadOnly Meter As MeterSim.Meter = Plug("PC-Plug", "FTPP01", "_PM10D20", "654321", "3")
    Public ReadOnly Start As StartForm
    Public ReadOnly W As PcPlugForm
    ''' <summary>
    ''' Index (1 to 4) of the StartForm panel whose serial label shows this meter's serial;
    ''' DevicePanel uses it to build control names such as "Device2Panel".
    ''' </summary>
    Public ReadOnly Panel As Integer

    Public Sub New()
        Me.New(True)
    End Sub

    ' Settle: pick the 10600 wavelength and the number display, whatever the saved settings say.
    Friend Sub New(settle As Boolean)
        ' Power and zeroing are set before the program starts, so the first readings the window
        ' takes are already 2.500 W rather than an unzeroed value.
        Meter.Power = 2.5
        Meter.Zeroed = True
        Start = StartProgram()
        ' The panel showing this meter's serial is ticked (other meters may be on the bus).
        Dim n As Integer
        Assert.True(Until(Function()
                              ' Probes panels 1 to 4 for the serial label matching Meter.Serial.
                              ' FirstOrDefault yields 0 when no panel matches, and the loop keeps
                              ' polling until a panel shows it.
                              n = OnForm(Start, Function() Enumerable.Range(1, 4).FirstOrDefault(Function(i) DevicePanel("Serial", i).Text = Meter.Serial))
                              Return n > 0
                          End Function))
        Panel = n
        ' Ticks that panel's "Connect<n>CHBX" box. ConnectBTN is awaited only after this, and
        ' Connect is given the same panel number.
        OnForm(Start, Sub() CType(DevicePanel("Connect", n, "CHBX"), CheckBox).Checked = True)
        Assert.True(Until(Function() OnForm(Start, Function() Start.ConnectBTN.Enabled)))
        Connect(Start, Panel)
        W = Window(Of PcPlugForm)()
        ' The tabs are enabled only once the window has finished opening. Settling or reading
        ' before that point would race the opening.
        Assert.True(Until(Function() OnForm(W, Function() W.MainTabCTRL.Enabled), 60))
        ' With settle False the window keeps whatever the saved settings restored. The closing
        ' test relies on this to see the saved trend display and scale factor.
        If Not settle Then Return
        ChooseWavelength("10600")
        OnForm(W, Sub() Click(W.NumberCHKBX))
    End Sub

    ''' <summary>
    ''' Closing W can throw if the window has already closed itself, as after an unplug, so that
    ''' error is swallowed. ORION is still quit and the simulated meter stopped.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            OnForm(W, Sub() W.Close())
        Catch ex As Exception
        End Try
        Quit(Start)
        Meter.Stop()
    End Sub

    ' StartForm's control <name><n><suffix> of panel n.
    Public Function DevicePanel(name As String, n As Integer, Optional suffix As String = "Board") As Control
        ' Searches every descendant of StartForm for the composed name; "Serial", 2 and "Board"
        ' give "Serial2Board". Indexing (0) throws when no control has that name.
        Return Start.Controls.Find(name & n & suffix, True)(0)
    End Function

    ' The first control of type T in the window (on its thread).
    Public Shared Function Find(Of T As Control)(c As Control) As T
        ' Depth first: the direct children of type T are tried before any nested ones, and because
        ' Concat is lazy, deeper searches run only until a match is found. Returns Nothing when
        ' the tree holds no T. It reads Controls, so call it on the window's thread.
        Return c.Controls.OfType(Of T)().Concat(c.Controls.Cast(Of Control)().Select(Function(x) Find(Of T)(x))).FirstOrDefault(Function(x) x IsNot Nothing)
    End Function

    ' A mouse click (check-box buttons have no PerformClick).
    Public Shared Sub Click(c As Control)
        ' The protected OnClick is found on Control but invoked virtually, so an override such as
        ' CheckBox's toggle runs and the Click event is raised as if clicked.
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
    End Sub

    ' Types text into a box, then the key (Enter by default); True when the box refused the key.
    Public Shared Function Type(box As TextBox, text As String, Optional key As Char = ChrW(13)) As Boolean
        ' An empty string still replaces the box's text (StatSecTXT is cleared this way); only
        ' Nothing leaves it untouched and sends the key alone.
        If text IsNot Nothing Then box.Text = text
        Dim e As New KeyPressEventArgs(key)
        GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(box, {e})
        ' The box's KeyPress handler sets Handled to refuse a key. The tests expect True for "a"
        ' in numeric boxes.
        Return e.Handled
    End Function

    Public Function Reading() As String
        Return OnForm(W, Function() Find(Of DisplayNumber)(W).NumericValueLBL.Text)
    End Function

    ' Clicks a button on its tab (a hidden button does not click).
    Public Shared Sub Push(b As Button)
        Dim page As Control = b
        Do Until page Is Nothing OrElse TypeOf page Is TabPage
            page = page.Parent
        Loop
        ' Assumes the TabPage sits in a TabControl. A button outside any tab is clicked directly.
        If page IsNot Nothing Then CType(page.Parent, TabControl).SelectedTab = page
        b.PerformClick()
    End Sub

    ' Clicks a button whose handler shows a modal window, without waiting for it.
    Public Sub Press(b As Button)
        ' BeginInvoke posts the click to W's thread and returns at once. The test thread stays
        ' free to answer the modal box or dialog the handler opens, where Push inside OnForm would
        ' block until the handler returned.
        W.BeginInvoke(New Action(Sub() Push(b)))
    End Sub

    Public Sub ChooseWavelength(name As String)
        Press(W.SelectLambdaBTN)
        Dim menu As LambdaEditSTRUCT = Nothing
        ' The menu is opened with Press, so it is looked up among the open forms until a visible
        ' one appears.
        Assert.True(Until(Function()
                              menu = Application.OpenForms.OfType(Of LambdaEditSTRUCT)().FirstOrDefault(Function(f) f.Visible)
                              Return menu IsNot Nothing
                          End Function))
        ' Single throws unless exactly one check box carries the wavelength's text, so a name must
        ' match a menu entry exactly.
        OnForm(menu, Sub() Click(menu.Controls.OfType(Of CheckBox)().Single(Function(b) b.Text = name)))
        ' The label follows the choice, so once it shows the name the meter has been switched and
        ' readings use the new coefficient.
        Assert.True(Until(Function() OnForm(W, Function() W.LambdaLBL.Text) = name))
    End Sub
End Class

' One window for the jobs that leave it open.
Public Class PcPlugFormTests
    Implements IClassFixture(Of PcPlugProgram)
    Private ReadOnly P As PcPlugProgram, W As PcPlugForm

    ''' <summary>
    ''' xUnit builds one PcPlugProgram for all facts of this class and passes it in, so every fact
    ''' shares one window and meter. Each fact restores power 2.5, wavelength 10600, W mode, scale 1
    ''' and limits off, or later facts read wrong values.
    ''' </summary>
    Public Sub New(program As PcPlugProgram)
        P = program
        W = program.W
    End Sub

    Private Function Shown(Of T As Control)() As T
        Return OnForm(W, Function() PcPlugProgram.Find(Of T)(W))
    End Function

    Private Shared Function NewFile(extension As String) As String
        ' Eight hex digits of a new Guid in the temp folder, so each run writes a fresh file.
        Return Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N").Remove(8) & extension)
    End Function

    ' The head's part number and serial in the title, the EEPROM read (bar full, then hidden), the
    ' wavelength names and the gain from it, the tabs enabled and the live reading.
    <Fact>
    Public Sub OpeningReadsTheHeadAndTheEepromAndMeasures()
        ' The reading label shows a formatted number only once measuring has started; 2.5 W at
        ' three decimals gives "2.500".
        Assert.True(Until(Function() P.Reading() = "2.500"), P.Reading())
        OnForm(W, Sub()
                      Assert.Equal("ORION      Sensor Name: PM10-20D-HP     Sensor Serial Number: 654321", W.Text)
                      Assert.Equal(W.ReadingEEPROMProgBar.Maximum, W.ReadingEEPROMProgBar.Value)
                      Assert.False(W.ReadingEEPROMProgBar.Visible Or W.ReadingEEPROMLBL.Visible)
                      Assert.True(W.EEPROMBTN.Enabled And W.Range1.Checked And Not W.Range100.Checked)
                      Assert.Equal("0 - 10 W|0 - 1 W", W.Range1.Text & "|" & W.Range100.Text)
                      Assert.Equal("Wavelength: 10600", W.LambdaTXT.Text)
                  End Sub)
    End Sub

    ' Number, trend and needle (with its tuning) show the live reading; the temperature, the
    ' overflow and the hot head the meter reports.
    <Fact>
    Public Sub DisplaysShowTheReadingAndTheMeterState()
        OnForm(W, Sub() PcPlugProgram.Click(W.TrendCHKBX))
        Assert.True(Until(Function() OnForm(W, Function() Shown(Of Graph)().Visible AndAlso Shown(Of NumberForGraph)().NumValueLBL.Text = "2.500")))
        OnForm(W, Sub() PcPlugProgram.Click(W.NeedleCHKBX))
        Dim needle = Shown(Of NeedleGraph)()
        Assert.True(Until(Function() OnForm(W, Function() needle.Visible AndAlso needle.NumberLBL.Text = "2.500")))
        ' Start toggles its own caption, so two presses with a reset between end back at "START
        ' TUNING".
        OnForm(W, Sub() needle.StartBTN.PerformClick())
        Assert.Equal("STOP TUNING", OnForm(W, Function() needle.StartBTN.Text))
        OnForm(W, Sub() needle.ResetBTN.PerformClick())
        OnForm(W, Sub() needle.StartBTN.PerformClick())
        Assert.Equal("START TUNING", OnForm(W, Function() needle.StartBTN.Text))
        ' The number display excludes the needle: ticking it unticks NeedleCHKBX and hides the
        ' needle graph.
        OnForm(W, Sub() PcPlugProgram.Click(W.NumberCHKBX))
        Assert.True(OnForm(W, Function() Shown(Of DisplayNumber)().Visible And Not needle.Visible And W.NumberCHKBX.Checked And Not W.NeedleCHKBX.Checked))

        Dim stats = Shown(Of StatisticsCTRL)()
        Assert.True(Until(Function() OnForm(W, Function() stats.TemperatureLBL.Text) = "T 25.3 °C"))
        Try
            ' 12 W is above the 0-10 W range, so the reading turns to dashes and the overflow
            ' label shows.
            P.Meter.Power = 12
            Assert.True(Until(Function() P.Reading() = "-----" And OnForm(W, Function() stats.OverflowLBL.Visible And stats.OverflowLBL.Text = "OVERFLOW!!")))
            P.Meter.Power = 2.5
            ' Power is back in range, so the same label now carries the hot-head text while the
            ' cool panel shows.
            P.Meter.Temperature = 70
            Assert.True(Until(Function() OnForm(W, Function() W.PanelCOOL.Visible And stats.OverflowLBL.Text = "COOL HEAD!!")))
        Finally
            ' Restored in Finally so a failed wait still leaves the shared meter at 2.5 W and 25.3
            ' °C for the other facts.
            P.Meter.Power = 2.5
            P.Meter.Temperature = 25.3
        End Try
        Assert.True(Until(Function() P.Reading() = "2.500" And Not OnForm(W, Function() W.PanelCOOL.Visible Or stats.OverflowLBL.Visible)))
    End Sub

    ' The range is the meter's; energy gives one reading per pulse, also for equal pulses; the
    ' response time goes to the meter.
    <Fact>
    Public Sub RangeMeasureModeAndResponseTime()
        ' Clicking the other range does not move the selection: Range1 stays checked because the
        ' range follows the meter.
        OnForm(W, Sub() PcPlugProgram.Click(W.Range100))
        Assert.True(OnForm(W, Function() W.Range1.Checked And Not W.Range100.Checked))

        Dim chart = Shown(Of EnergyFitGraph)()
        Try
            OnForm(W, Sub() PcPlugProgram.Click(W.EnergyCHBX))
            Assert.True(OnForm(W, Function() Shown(Of DisplayNumber)().MeasureLBL.Text = "J" And W.Range1.Text = "0 - 10 J" And Not W.PowerCHBX.Checked))
            ' Two equal 0.75 J pulses in a row must each add one chart point and one reading; 1.25
            ' J then checks the value changes.
            For Each joules In {0.75, 0.75, 1.25}
                Dim before = OnForm(W, Function() chart.Chart1.Series(0).Points.Count)
                P.Meter.Pulse(joules)
                Assert.True(Until(Function() OnForm(W, Function() chart.Chart1.Series(0).Points.Count) = before + 1))
                Assert.Equal(joules.ToString("0.000"), P.Reading())
            Next
        Finally
            ' Switching back to power mode in Finally, else later facts would read joules.
            OnForm(W, Sub() PcPlugProgram.Click(W.PowerCHBX))
            P.Meter.Power = 2.5
        End Try
        Assert.True(Until(Function() P.Reading() = "2.500" And OnForm(W, Function() Shown(Of DisplayNumber)().MeasureLBL.Text) = "W"))

        ' The response-time choice is sent to the meter, so its Fast flag is checked right after
        ' each click.
        OnForm(W, Sub() PcPlugProgram.Click(W.AccNaturalCHBX))
        Assert.False(P.Meter.Fast)
        Assert.Equal("Response Time: NATURAL", OnForm(W, Function() W.AccStatusLBL.Text))
        OnForm(W, Sub() PcPlugProgram.Click(W.AccAccCHBX))
        Assert.True(P.Meter.Fast)
        Assert.Equal("Response Time: ACCELERATED", OnForm(W, Function() W.AccStatusLBL.Text))
    End Sub

    ' A wavelength of the EEPROM's menu selects the meter's coefficient; the reading follows.
    <Fact>
    Public Sub WavelengthChangesTheReading()
        Try
            P.ChooseWavelength("1064")
            Assert.Equal(2, P.Meter.Lambda)
            ' Slot 2 of the meter is now selected, and the simulated coefficient for it turns 2.5
            ' W into "2.488".
            Assert.True(Until(Function() P.Reading() = "2.488"), P.Reading())
        Finally
            P.ChooseWavelength("10600")
        End Try
        Assert.True(Until(Function() P.Reading() = "2.500"))
    End Sub

    ' Zero ADC asks first, shows the zeroing notice and zeroes the meter; the offset subtracts
    ' the reading of the moment it is ticked.
    <Fact>
    Public Sub ZeroAndOffset()
        ' Unzeroed, the simulated meter reads "2.502"; zeroing must bring it back to "2.500".
        P.Meter.Zeroed = False
        Assert.True(Until(Function() P.Reading() = "2.502"))
        Dim ask = Answer("WARNING", "Cancel")
        ' Push runs inside OnForm and blocks until the handler returns; with Cancel answered it
        ' returns without zeroing, so Zeroed stays False.
        OnForm(W, Sub() PcPlugProgram.Push(W.ZeroADCBTN))
        Assert.Contains("reset ADC", ask.Result)
        Assert.False(P.Meter.Zeroed)
        ask = Answer("WARNING", "OK")
        ' With OK the handler goes on to show the "Zeroing" window, so the click is posted with
        ' Press to leave the test free to watch for it.
        P.Press(W.ZeroADCBTN)
        Assert.True(Until(Function() Application.OpenForms.Cast(Of Form)().Any(Function(f) f.Text = "Zeroing" And f.Visible)))
        Assert.True(Until(Function() P.Reading() = "2.500"))
        Assert.True(P.Meter.Zeroed)

        ' Ticking stores the current 2.5 W as the offset: 2.5 − 2.5 shows "0.000". At 3 W, 3 − 2.5
        ' gives "0.500"; unticking shows the raw "3.000".
        OnForm(W, Sub() W.OffSetCHKBX.Checked = True)
        Assert.True(Until(Function() P.Reading() = "0.000"))
        Assert.True(OnForm(W, Function() Shown(Of DisplayNumber)().OffSetValLBL.Visible))
        P.Meter.Power = 3
        Assert.True(Until(Function() P.Reading() = "0.500"))
        OnForm(W, Sub() W.OffSetCHKBX.Checked = False)
        Assert.True(Until(Function() P.Reading() = "3.000"))
        P.Meter.Power = 2.5
    End Sub

    ' Limits take effect with the box and with Enter; a reading outside them turns red and the
    ' lines show on the number and the graph.
    <Fact>
    Public Sub ProcessLimits()
        Dim number = Shown(Of DisplayNumber)(), graph = Shown(Of Graph)()
        Try
            ' "a" is not a number key, so the box sets Handled and Type returns True.
            Assert.True(OnForm(W, Function() PcPlugProgram.Type(W.LimitsMaxTXT, "", "a"c)))
            ' Max 2 below min 3 when the box is ticked: the limits are not applied and no line
            ' shows.
            OnForm(W, Sub()
                          W.LimitsMaxTXT.Text = "2"
                          W.LimitsMINTXT.Text = "3"
                          W.SetLimitsCHBX.Checked = True
                      End Sub)
            Assert.False(OnForm(W, Function() number.ProcessMaxLine.Visible)) ' max not above min
            ' Enter in each box applies the pair min 1, max 2, now valid, to the number display
            ' and the graph.
            OnForm(W, Sub()
                          PcPlugProgram.Type(W.LimitsMINTXT, "1")
                          PcPlugProgram.Type(W.LimitsMaxTXT, "2")
                      End Sub)
            Assert.True(OnForm(W, Function() number.ProcessMaxLine.Visible And number.ProcessMinLine.Visible And graph.ProcessLimitMax = 2 And graph.ProcessLimitMin = 1))
            ' 2.5 W lies above max 2, so the number turns red; raising max to 3 puts it inside and
            ' the colour changes back.
            Assert.True(Until(Function() OnForm(W, Function() number.NumericValueLBL.ForeColor) = Color.Red))
            OnForm(W, Sub() PcPlugProgram.Type(W.LimitsMaxTXT, "3"))
            Assert.True(Until(Function() OnForm(W, Function() number.NumericValueLBL.ForeColor) <> Color.Red))
            OnForm(W, Sub() PcPlugProgram.Type(W.LimitsMaxTXT, "0")) ' max not above min: unticking still turns them off
        Finally
            OnForm(W, Sub() W.SetLimitsCHBX.Checked = False)
        End Try
        Assert.False(OnForm(W, Function() number.ProcessMaxLine.Visible))
    End Sub

    ' A 2 s repeated statistic saved to a file, with the blinking label, then stopped.
    <Fact>
    Public Sub StatisticsSavedToAFile()
        Dim file = NewFile(".txt"), stats = Shown(Of StatisticsCTRL)()
        ' Cleared box plus "a": the seconds field refuses letters.
        Assert.True(OnForm(W, Function() PcPlugProgram.Type(W.StatSecTXT, "", "a"c)))
        OnForm(W, Sub()
                      W.StatHoursTXT.Text = "00"
                      W.StatMinTXT.Text = "00"
                      PcPlugProgram.Type(W.StatSecTXT, "2")
                      W.StatModeCMB.SelectedItem = "Repeated"
                      PcPlugProgram.Push(W.ResetStatBTN)
                  End Sub)
        ' Reset starts the statistic; the sample count leaves its dashes once the first samples
        ' arrive.
        Assert.True(Until(Function() OnForm(W, Function() stats.NumSamplesLBL.Text) <> "------"))
        Dim dialog = Answer("Save", "Save", file)
        P.Press(W.StatSaveBTN)
        dialog.Wait()
        Assert.True(Until(Function() OnForm(W, Function() W.StatSaveBTN.Text = "STOP" And W.StatSavingLBL.Visible And W.StatSavingLBL.BackColor = Color.LightSteelBlue)))
        ' Stopping is only tried once the file holds at least six lines, so the row read at index
        ' 4 exists.
        Assert.True(Until(Function() IO.File.ReadAllLines(file).Length >= 6))
        OnForm(W, Sub() PcPlugProgram.Push(W.StatSaveBTN))
        Assert.False(OnForm(W, Function() W.StatSavingLBL.Visible Or W.StatSaveBTN.Text <> "SAVE..."))
        Dim row = IO.File.ReadAllLines(file)(4).Split(ControlChars.Tab)
        Assert.Equal({"Repeated", "2"}, IO.File.ReadAllLines(file)(2).Split(ControlChars.Tab).Where(Function(x, i) i = 1 Or i = 3))
        ' Fields 3 and 4 of the first data row both read 2.500 at a steady 2.5 W.
        Assert.Equal("2.500|2.500", row(3) & "|" & row(4))
    End Sub

    ' A timed log at 0.5 s for 2 s stops by itself, freezes the graph and opens in the viewer;
    ' rates below 0.25 s and windows shorter than the rate are refused.
    <Fact>
    Public Sub DataLoggingStopsByItselfAndLoads()
        Dim file = NewFile(".txt")
        OnForm(W, Sub()
                      W.LogHoursTXT.Text = "00"
                      W.LogMinutesTXT.Text = "00"
                      W.LogTimedCHBX.Checked = True
                      W.TDLogHoursTXT.Text = "00"
                      W.TDLogMinutesTXT.Text = "00"
                  End Sub)
        Dim refusal = Answer("ERROR", "OK")
        ' A 0.1 s sampling rate is below the 0.25 s minimum and is refused with an error box.
        OnForm(W, Sub() PcPlugProgram.Type(W.LogSecondsTXT, "0.1"))
        Assert.Contains("0.25 s", refusal.Result)
        refusal = Answer("ERROR!", "OK")
        ' A 5 s rate against a 2 s total window: SAVE refuses before any file dialog opens.
        OnForm(W, Sub()
                      PcPlugProgram.Type(W.LogSecondsTXT, "5")
                      W.TDLogSecondsTXT.Text = "2"
                      PcPlugProgram.Push(W.SaveLogBTN)
                  End Sub)
        Assert.Contains("smaller then sampling rate", refusal.Result)

        Dim dialog = Answer("Save", "Save", file)
        ' 0.5 s over the 2 s window set above, so the log ends by itself after a few samples.
        OnForm(W, Sub() PcPlugProgram.Type(W.LogSecondsTXT, "0.5"))
        P.Press(W.SaveLogBTN)
        dialog.Wait()
        Assert.True(Until(Function() OnForm(W, Function() W.SaveLogBTN.Text = "STOP" And W.LogSavingLBL.Visible)))
        ' Waiting for SAVE... again without pressing STOP proves the timed log stopped itself.
        Assert.True(Until(Function() OnForm(W, Function() W.SaveLogBTN.Text = "SAVE..." And Not W.LogSavingLBL.Visible)))
        Assert.True(OnForm(W, Function() Shown(Of Graph)().Freeze_CHBX.Checked))
        ' Unfreezing the graph and unticking timed logging keep the shared window live for the
        ' other facts.
        OnForm(W, Sub()
                      Shown(Of Graph)().Freeze_CHBX.Checked = False
                      W.LogTimedCHBX.Checked = False
                  End Sub)
        ' The last logged line carries the steady 2.500 reading.
        Assert.Contains("2.500", IO.File.ReadAllLines(file).Last())

        dialog = Answer("Open", "Open", file)
        P.Press(W.LoadLoggedDataBTN)
        dialog.Wait()
        Dim viewer = Window(Of LoadDataLogForm)(20)
        ' The viewer has read the file once its maximum and serial labels show the logged 2.500
        ' and this meter's serial.
        Assert.True(Until(Function() OnForm(viewer, Function() viewer.MaxLBL.Text & " " & viewer.SerialLBL.Text) = "2.500 654321"))
        OnForm(viewer, Sub() viewer.Close())
    End Sub

    ' Scale factor, decimals, average, beam area and density, the EEPROM behind its password and
    ' the screenshot.
    <Fact>
    Public Sub AdvancedSettings()
        Dim refusal = Answer("ERROR", "OK")
        ' A scale factor of 0 is refused; the factor must be greater than 0.
        OnForm(W, Sub() PcPlugProgram.Type(W.MulFactorTXT, "0"))
        Assert.Contains("greater than 0", refusal.Result)
        Try
            OnForm(W, Sub() PcPlugProgram.Type(W.MulFactorTXT, "2"))
            ' Factor 2 doubles the reading, 2.5 × 2 = 5.000, and the range label 0-10 W becomes
            ' 0-20 W.
            Assert.True(Until(Function() P.Reading() = "5.000"))
            Assert.Equal("Scale Factor = 2|0 - 20 W", OnForm(W, Function() W.MulFactorLBL.Text & "|" & W.Range1.Text))
        Finally
            OnForm(W, Sub() PcPlugProgram.Type(W.MulFactorTXT, "1"))
        End Try

        ' One more decimal gives "2.5000"; two fewer give "2.50"; the last push brings back the
        ' three decimals the other facts expect.
        OnForm(W, Sub() PcPlugProgram.Push(W.MoreDecimalsBTN))
        Assert.True(Until(Function() P.Reading() = "2.5000"))
        OnForm(W, Sub()
                      PcPlugProgram.Push(W.LessDecimalBTN)
                      PcPlugProgram.Push(W.LessDecimalBTN)
                  End Sub)
        Assert.True(Until(Function() P.Reading() = "2.50"))
        OnForm(W, Sub() PcPlugProgram.Push(W.MoreDecimalsBTN))

        refusal = Answer("ERROR!", "OK")
        ' 100 s is outside the allowed 0.2-99 s average; 1 s is accepted and shown on AverageLBL,
        ' and 0 turns averaging off again.
        OnForm(W, Sub() PcPlugProgram.Type(W.AverageTXT, "100"))
        Assert.Contains("between 0.2s and 99s", refusal.Result)
        OnForm(W, Sub() PcPlugProgram.Type(W.AverageTXT, "1"))
        Assert.True(OnForm(W, Function() W.AverageLBL.Visible And W.AverageLBL.Text = "Average: 1 s"))
        OnForm(W, Sub() PcPlugProgram.Type(W.AverageTXT, "0"))

        Try
            OnForm(W, Sub()
                          W.BeamCircularCHBX.Checked = True
                          W.BeamCircDiamTXT.Text = "20"
                      End Sub)
            ' Diameter 20 mm gives radius 1 cm, so π cm² shows as "3.1416"; 2.5 W / 3.1416 cm² ≈
            ' 0.796 W/cm².
            Assert.Equal("3.1416", OnForm(W, Function() W.BeamAreaTXT.Text))
            Assert.True(Until(Function() P.Reading() = "0.796" And OnForm(W, Function() Shown(Of DisplayNumber)().MeasureLBL.Text) = "W/cm2"))
            refusal = Answer("ERROR", "OK")
            OnForm(W, Sub()
                          W.BeamRectCHBX.Checked = True
                          W.BeamRectLengthTXT.Text = "10"
                          W.BeamRectWidthTXT.Text = "100"
                      End Sub)
            Assert.Contains("between 0.01mm and 99mm", refusal.Result)
            ' The refused 100 mm width is not used: the area keeps "0.0400" instead of being
            ' worked out from it.
            Assert.Equal("0.0400", OnForm(W, Function() W.BeamAreaTXT.Text))
            OnForm(W, Sub()
                          W.BeamRectWidthTXT.Text = "10"
                          W.BeamRectLengthTXT.Text = "10"
                      End Sub)
            ' 10 mm × 10 mm = 1 cm², so the density equals the power: "2.500".
            Assert.True(Until(Function() P.Reading() = "2.500" And OnForm(W, Function() W.BeamAreaTXT.Text) = "1.0000"))
        Finally
            ' Unticking the beam shape in Finally returns the unit to W, as checked after.
            OnForm(W, Sub() W.BeamRectCHBX.Checked = False)
        End Try
        Assert.Equal("W", OnForm(W, Function() Shown(Of DisplayNumber)().MeasureLBL.Text))

        Dim password = Answer("EEPROM Password", "OK")
        ' The password box is modal, so Press is used and the answer awaited before looking for
        ' the EEPROM window.
        P.Press(W.EEPROMBTN)
        password.Wait()
        Dim view As EEPROMForm = Nothing
        Assert.True(Until(Function()
                              view = Application.OpenForms.OfType(Of EEPROMForm)().FirstOrDefault(Function(f) f.Visible)
                              Return view IsNot Nothing
                          End Function))
        ' The first eight characters of the EEPROM's head name are those given to Plug for this
        ' meter.
        Assert.Equal("_PM10D20", OnForm(view, Function() CType(view.EEPROM, PcPlugEEPROM).HEADN.Substring(0, 8)))
        OnForm(view, Sub() view.Close())

        Dim shot = NewFile(".bmp")
        Dim save = Answer("Save", "Save", shot)
        P.Press(W.ScreenShotBTN)
        ' The dialog's chosen path receives the screenshot; a non-empty file shows it was written.
        save.Wait()
        Assert.True(Until(Function() IO.File.Exists(shot) AndAlso New FileInfo(shot).Length > 0))
    End Sub
End Class

' Closing, highlighting and losing the meter, each with a program of its own.
Public Class PcPlugFormClosingTests

    ' Activating the window highlights its panel; closing saves the settings, closes the meter
    ' and frees the panel (one meter: ORION closes); the next opening restores the settings.
    <Fact>
    Public Sub ClosingSavesTheSettingsAndTheNextOpeningRestoresThem()
        Dim p As New PcPlugProgram()
        Try
            OnForm(p.W, Sub()
                            PcPlugProgram.Click(p.W.TrendCHKBX)
                            PcPlugProgram.Type(p.W.MulFactorTXT, "3")
                        End Sub)
            ' Start is activated first so that activating W next is a real change of the active
            ' window.
            OnForm(p.Start, Sub() p.Start.Activate())
            OnForm(p.W, Sub() p.W.Activate())
            Assert.True(Until(Function() OnForm(p.Start, Function() p.DevicePanel("Device", p.Panel, "Panel").BackColor) = Color.LightSteelBlue), "highlight")
        Finally
            p.Dispose()
        End Try
        ' With its only meter's window closed, StartForm disposes itself.
        Assert.True(Until(Function() p.Start.IsDisposed), "ORION still open")

        p = New PcPlugProgram(False)
        Try
            ' Settle is off so the restored settings are seen as saved; Boolean & String gives
            ' "True 3".
            Assert.Equal("True 3", OnForm(p.W, Function() p.W.TrendCHKBX.Checked & " " & p.W.MulFactorTXT.Text))
            OnForm(p.W, Sub()
                            PcPlugProgram.Type(p.W.MulFactorTXT, "1")
                            ' The factor and the number display are set back so later runs start
                            ' from the defaults.
                            PcPlugProgram.Click(p.W.NumberCHKBX)
                        End Sub)
        Finally
            p.Dispose()
        End Try
    End Sub

    ' A meter unplugged while measuring: "Communication with device lost", Device_Disconnected
    ' clears its panel and the window closes.
    <Fact>
    Public Sub UnpluggedWhileMeasuring()
        Dim p As New PcPlugProgram()
        Try
            Dim lost = Answer("CRTICAL ERROR", "OK")
            ' Stopping the simulated meter mid-measurement cuts the link the window is reading.
            p.Meter.Stop()
            Assert.Contains("Communication with device lost", lost.Result)
            Assert.True(Until(Function() p.W.IsDisposed))
            Assert.True(WindowLoopEnded(p.Start))
            ' The disconnected meter's panel is hidden once the window has gone.
            Assert.True(Until(Function() OnForm(p.Start, Function() Not p.DevicePanel("Device", p.Panel, "Panel").Visible)))
        Finally
            p.Dispose()
        End Try
    End Sub

    ' A meter without its head, opened as LaunchPcPlugV1 does: the window reports the error, reads
    ' nothing more and closes raising MeClosed.
    <Fact>
    Public Sub NoHeadClosesTheWindow()
        Dim meter = Plug("PC-Plug", "FTPP02", "_PM10D20", "654321", "3")
        meter.HeadIn = False
        Dim closed As String = Nothing
        ' The window runs on its own STA thread with its own message loop, without StartForm.
        Dim ui As New Thread(Sub()
                                 Dim w As New PcPlugForm With {.DeviceSerial = "FTPP02", .DeviceNumber = 1}
                                 ' MeClosed passes back the device serial, captured to check which
                                 ' window closed.
                                 AddHandler w.MeClosed, Sub(s) closed = s
                                 Application.Run(w)
                             End Sub)
        ui.SetApartmentState(ApartmentState.STA)
        Try
            Dim box = Answer("COM ERROR!", "OK")
            ui.Start()
            Assert.Contains("Critical Error in communication with sensor", box.Result)
            ' Thread.Join waits up to 20000 ms for the window's message loop to end.
            Assert.True(ui.Join(20000))
            Assert.Equal("FTPP02", closed)
        Finally
            meter.Stop()
        End Try
        Assert.Null(Answer("CRTICAL ERROR", "OK", seconds:=2).Result) ' no reader left polling
    End Sub
End Class
