Imports System.Globalization
Imports System.Drawing
Imports ORION
Imports ORION.Tests.V2User

' The PC-Plug V2 window as a user runs it: the program started, a simulated PCPlug_V2 ticked and
' CONNECT pressed, then the window's controls.
Friend NotInheritable Class V2User
    ' Brings the tab holding c to the front, as a user does before using it.
    Private Shared Sub Reach(c As Control)
        ' Climbs from c through its parents to the nearest TabPage. A control outside any tab ends
        ' the walk at Nothing, and then no tab is selected.
        Dim p As Control = c.Parent
        Do Until p Is Nothing OrElse TypeOf p Is TabPage
            p = p.Parent
        Loop
        ' The parent of a TabPage is cast to TabControl. Selecting the page makes c visible the
        ' way a user's tab click would.
        If p IsNot Nothing Then CType(p.Parent, TabControl).SelectedTab = CType(p, TabPage)
    End Sub

    ' What a mouse click runs (check-box buttons have no PerformClick).
    Public Shared Sub ClickOn(c As Control)
        ' OnClick is Protected on Control, so it is reached by reflection with NonPublic Or
        ' Instance. It raises Click, and on a CheckBox with AutoCheck it also toggles Checked, as
        ' a mouse click does.
        OnForm(c.FindForm(), Sub()
                      Reach(c)
                      GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
                  End Sub)
    End Sub

    ' Types text into a box, then presses the key (Enter by default).
    Public Shared Sub TypeIn(box As TextBox, text As String, Optional key As Char = ChrW(13))
        ' The text goes in before the key is sent, so the KeyPress handlers read the new text.
        ' OnKeyPress is Protected and is reached by reflection, like OnClick above.
        OnForm(box.FindForm(), Sub()
                        Reach(box)
                        box.Text = text
                        GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(box, {New KeyPressEventArgs(key)})
                    End Sub)
    End Sub

    ' Presses a button whose click opens a modal window: the click returns at once.
    Public Shared Sub PressOpening(b As Button)
        ' BeginInvoke only queues the click on the form's thread, so a ShowDialog inside the click
        ' handler cannot block the test. Whatever dialog it opens has to be answered or found
        ' separately.
        b.FindForm().BeginInvoke(Sub()
                          Reach(b)
                          b.PerformClick()
                      End Sub)
    End Sub

    ''' <summary>
    ''' Close is skipped on a form that is already disposed. The wait on IsDisposed then fails the
    ''' test if the window refuses to close or stays open.
    ''' </summary>
    Public Shared Sub Close(w As PcPlugV2Form)
        If Not w.IsDisposed Then OnForm(w, Sub() w.Close())
        Assert.True(Until(Function() w.IsDisposed))
    End Sub

    ' Ends a test's program: its windows closed (each holds the meter and the reader's file), then StartForm.
    Public Shared Sub CloseAll(start As StartForm)
        ' ToList takes a snapshot first, because each close removes a form from
        ' Application.OpenForms while the loop runs.
        For Each w In Application.OpenForms.OfType(Of PcPlugV2Form)().ToList()
            Close(w)
        Next
        ' StartForm is quit only after every PcPlugV2Form is gone.
        Quit(start)
    End Sub

    Public Shared Function Big(w As PcPlugV2Form) As DisplayNumber
        ' Single throws unless Panel2 holds exactly one DisplayNumber, so a missing or duplicated
        ' big number fails at once.
        Return OnForm(w, Function() w.SplitContainer1.Panel2.Controls.OfType(Of DisplayNumber)().Single())
    End Function

    ' The big number as shown.
    Public Shared Function Shown(w As PcPlugV2Form) As String
        Dim n = Big(w)
        ' The DisplayNumber is found first, and its label is then read on the window's thread.
        Return OnForm(w, Function() n.NumericValueLBL.Text)
    End Function

    ' Waits until the big number shows value (within tolerance).
    Public Shared Sub Expect(w As PcPlugV2Form, value As Double, Optional tolerance As Double = 0.003)
        Dim v As Double
        ' InvariantCulture makes "0.500" parse whatever the machine's locale. With value 0.5 and
        ' the default tolerance, any reading from 0.497 to 0.503 passes. Text that is not a
        ' number, such as "-----", keeps the wait going. The failure message reads the display
        ' once more.
        Assert.True(Until(Function() Double.TryParse(Shown(w), NumberStyles.Float, CultureInfo.InvariantCulture, v) AndAlso Math.Abs(v - value) <= tolerance, 30), "shows " & Shown(w) & ", not " & value)
    End Sub

    ' The StartForm panel (1-4) showing the meter with this serial, 0 when none does.
    Public Shared Function PanelOf(start As StartForm, serial As String) As Integer
        ' Checks Serial1Board to Serial4Board in order. FirstOrDefault over Integers gives 0 when
        ' no board matches. Find(...)(0) throws if a panel has no such control.
        Return Enumerable.Range(1, 4).FirstOrDefault(Function(n) OnForm(start, Function() start.Controls.Find("Serial" & n & "Board", True)(0).Text) = serial)
    End Function

    ' Ticks the panel of the meter with this serial (a single meter's comes ticked) and presses CONNECT.
    Public Shared Function Opened(start As StartForm, serial As String) As PcPlugV2Form
        ' Waits for the serial to appear on a panel at all, then looks the panel up again for its
        ' number.
        Assert.True(Until(Function() PanelOf(start, serial) > 0), serial & " not found")
        Dim panel = PanelOf(start, serial)
        Dim box = OnForm(start, Function() CType(start.Controls.Find("Connect" & panel & "CHBX", True)(0), CheckBox))
        ' A click toggles the box, so it is only clicked when unticked. Clicking an already ticked
        ' box would untick it.
        If Not OnForm(start, Function() box.Checked) Then ClickOn(box)
        OnForm(start, Sub() start.ConnectBTN.PerformClick())
        Dim w = Window(Of PcPlugV2Form)()
        ' An enabled tab control is taken as the sign that the window has finished connecting. The
        ' 60 gives this wait more room than the default.
        Assert.True(Until(Function() OnForm(w, Function() w.MainTabCTRL.Enabled), 60), "tabs never enabled")
        Return w
    End Function

    ' Picks a wavelength in the window's wavelength menu: a fixed button, or (with typed) a user
    ' button set to the typed wavelength first.
    Public Shared Sub PickWavelength(w As PcPlugV2Form, pick As Func(Of LambdaEdit, CheckBox), Optional typed As String = Nothing, Optional edit As Func(Of LambdaEdit, Button) = Nothing)
        ' The wavelength menu opens modally, so the button is pressed without waiting for the
        ' click to return.
        PressOpening(w.SelectLambdaBTN)
        Dim menu = Window(Of LambdaEdit)()
        ' When typed is given, edit must be given too, or edit(menu) fails on Nothing. The typed
        ' wavelength is stored on the user button before that button is picked.
        If typed IsNot Nothing Then
            OnForm(menu, Sub()
                             menu.UserLambdaTXT.Text = typed
                             edit(menu).PerformClick()
                         End Sub)
        End If
        ' The pick is clicked like a mouse click, since these buttons are check boxes.
        ClickOn(pick(menu))
        ' Once closed, Mono may already have destroyed its handle (no Invoke on it is possible then).
        Assert.True(Until(Function() Not menu.IsHandleCreated OrElse Not OnForm(menu, Function() menu.Visible)))
    End Sub
End Class

' One program and one window for the window's jobs, as a user keeps it open.
Public Class PcPlugV2Session
    Implements IDisposable
    ''' <summary>
    ''' One simulated meter is shared by every test of the job class. Its "PM10D20U" and "135790"
    ''' come back as the header line of the statistics file.
    ''' </summary>
    Public ReadOnly Meter As MeterSim.Meter = Plug("PCPlug_V2", "FTV2J1", "PM10D20U", "135790", "07")
    Public ReadOnly Start As StartForm
    Public ReadOnly W As PcPlugV2Form

    Public Sub New()
        ' Power 0.5 on a zeroed meter gives the 0.5 reading that each test's constructor waits
        ' for.
        Meter.Power = 0.5
        Meter.Zeroed = True
        Start = StartProgram()
        ' Opening and resetting the window can fail. The Try makes sure the program and the meter
        ' are released before the error goes on.
        Try
            W = Opened(Start, "FTV2J1")
            ' What the saved settings of earlier runs may have changed: power, x10, the number, no scale factor, 1064 nm.
            ClickOn(W.PowerCHBX)
            ' x10 is the range whose "0 - 10 W" the range test checks and overflows.
            ClickOn(W.Range10)
            ClickOn(W.NumberCHKBX)
            ' Typed with Enter, so the key handler applies a factor of 1 and the raw reading shows
            ' unscaled.
            TypeIn(W.MulFactorTXT, "1")
            ' User button 1 is set to 1064 nm and picked. Tests that change the wavelength go back
            ' to this button, and the statistics header expects "1064nm".
            PickWavelength(W, Function(m) m.UserLambdaBTN1, "1064", Function(m) m.EditUserLambdaBTN1)
        Catch
            ' The setup error is rethrown after the cleanup, so it still fails the fixture.
            Dispose()
            Throw
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The windows are closed before the meter stops. A meter stopping under an open window is
        ' reported as lost communication, as the unplugged-meter test shows.
        CloseAll(Start)
        Meter.Stop()
    End Sub
End Class

''' <summary>
''' xUnit builds one PcPlugV2Session for all the Facts here and a new instance of this class for
''' each Fact. The window and the meter therefore carry over from test to test, and each test puts
''' back, in Finally, what it changes.
''' </summary>
Public Class PcPlugV2FormJobTests
    Implements IClassFixture(Of PcPlugV2Session)
    Private ReadOnly S As PcPlugV2Session, W As PcPlugV2Form

    Public Sub New(session As PcPlugV2Session)
        S = session
        W = session.W
        ' Whatever power the last test left, every test starts again from a 0.5 reading.
        S.Meter.Power = 0.5
        Expect(W, 0.5)
    End Sub

    <Fact>
    Public Sub EachDisplayModeShowsTheLiveReadingAndTheNeedleTunes()
        ' A new power proves the display is live before switching to the trend.
        S.Meter.Power = 0.8
        Expect(W, 0.8)
        ClickOn(W.TrendCHKBX)
        Dim trend = OnForm(W, Function() W.SplitContainer1.Panel2.Controls.OfType(Of Graph)().Single())
        Dim small = OnForm(W, Function() W.TableLayoutPanel1.Controls.OfType(Of NumberForGraph)().Single())
        ' Counting points after the switch proves the graph is still fed. More than three new
        ' points rules out a single leftover redraw.
        Dim points = Function() OnForm(W, Function() trend.Chart1.Series(0).Points.Count)
        Dim before = points()
        Assert.True(Until(Function() points() > before + 3))
        ' In trend mode the small number and the graph are shown, and the big number is hidden.
        Assert.True(OnForm(W, Function() trend.Visible And small.Visible And Not Big(W).Visible))
        Assert.Equal("0.800", OnForm(W, Function() small.NumValueLBL.Text))

        ClickOn(W.NeedleCHKBX)
        Dim needle = OnForm(W, Function() W.SplitContainer1.Panel2.Controls.OfType(Of NeedleGraph)().Single())
        ' Needle and trend exclude each other: ticking the needle unticks the trend and hides its
        ' graph.
        Assert.True(OnForm(W, Function() needle.Visible And Not trend.Visible And W.NeedleCHKBX.Checked And Not W.TrendCHKBX.Checked))
        Assert.True(Until(Function() OnForm(W, Function() needle.NumberLBL.Text) = "0.800"))
        ' START toggles tuning, and its caption shows the state. Reset is pressed while tuning,
        ' and the second press stops tuning.
        OnForm(W, Sub() needle.StartBTN.PerformClick())
        Assert.True(OnForm(W, Function() needle.TuninginprogressLBL.Visible And needle.StartBTN.Text = "STOP TUNING"))
        OnForm(W, Sub() needle.ResetBTN.PerformClick())
        OnForm(W, Sub() needle.StartBTN.PerformClick())
        Assert.True(OnForm(W, Function() Not needle.TuninginprogressLBL.Visible And needle.StartBTN.Text = "START TUNING"))

        ' Back to the number display, which the other tests read through Big and Shown.
        ClickOn(W.NumberCHKBX)
        Assert.True(OnForm(W, Function() Big(W).Visible And Not needle.Visible))
    End Sub

    <Fact>
    Public Sub TheTemperatureAndAnOverHeatedHeadAreShown()
        Dim stat = OnForm(W, Function() W.TableLayoutPanel1.Controls.OfType(Of StatisticsCTRL)().Single())
        ' 25.3 is the temperature the Finally below puts back, and the label shows it with one
        ' decimal.
        Assert.True(Until(Function() OnForm(W, Function() stat.TemperatureLBL.Text) = "T 25.3 °C"))
        Try
            ' At 70 the cooling warning appears, and the number is replaced by dashes.
            S.Meter.Temperature = 70
            Assert.True(Until(Function() OnForm(W, Function() W.PanelCOOL.Visible And W.COOL_LBL.Visible) And Shown(W) = "-----"))
        Finally
            S.Meter.Temperature = 25.3
        End Try
        ' Once the head has cooled, the number returns and the warning goes away.
        Expect(W, 0.5)
        Assert.False(OnForm(W, Function() W.PanelCOOL.Visible))
    End Sub

    <Fact>
    Public Sub RangesX1AndX10AndTheOverflowOfX10()
        ' x1 covers 0-100 W and x10 covers 0-10 W, so 15 W is beyond x10 but well inside x1.
        Assert.Equal("0 - 100 W|0 - 10 W", OnForm(W, Function() W.Range1.Text & "|" & W.Range10.Text))
        Dim stat = OnForm(W, Function() W.TableLayoutPanel1.Controls.OfType(Of StatisticsCTRL)().Single())
        Try
            S.Meter.Power = 15
            ' At 15 W under x10 the display shows dashes and the overflow label appears.
            Assert.True(Until(Function() Shown(W) = "-----" And OnForm(W, Function() stat.OverflowLBL.Visible)))
            ClickOn(W.Range1)
            Assert.True(OnForm(W, Function() W.Range1.Checked And Not W.Range10.Checked))
            ' Under x1 the same 15 W reads normally, within 0.02.
            Expect(W, 15, 0.02)
            Assert.Equal("Gain x1", OnForm(W, Function() stat.GainLBL.Text))
        Finally
            ' Returns to x10, the range the session set up.
            ClickOn(W.Range10)
        End Try
        S.Meter.Power = 0.5
        Expect(W, 0.5)
        Assert.Equal("Gain x10", OnForm(W, Function() stat.GainLBL.Text))
    End Sub

    <Fact>
    Public Sub EnergyModeShowsTheEnergyOfEachPulse()
        ' With no continuous power, only the pulses below reach the reading.
        S.Meter.Power = 0
        Try
            ClickOn(W.EnergyCHBX)
            ' Energy mode shows the ready LED and disables the needle display.
            Assert.True(OnForm(W, Function() W.EnergyCHBX.Checked And Not W.PowerCHBX.Checked And Big(W).EnergyLed1.Visible And Not W.NeedleCHKBX.Enabled))
            Assert.Equal("J", OnForm(W, Function() Big(W).MeasureLBL.Text))
            ' The LED turning LimeGreen is taken as ready for a pulse.
            Assert.True(Until(Function() OnForm(W, Function() Big(W).EnergyLed1.BackColor = Color.LimeGreen)))
            ' Each pulse comes a second after the last event, so the two pulses are read
            ' separately: first 1 J, then 2 J with a wider tolerance.
            Thread.Sleep(1000)
            S.Meter.Pulse(1.0)
            Expect(W, 1.0, 0.03)
            Thread.Sleep(1000)
            S.Meter.Pulse(2.0)
            Expect(W, 2.0, 0.05)
        Finally
            ' Back to power mode and 0.5 W; the unit label must return to W.
            ClickOn(W.PowerCHBX)
            S.Meter.Power = 0.5
        End Try
        Expect(W, 0.5)
        Assert.Equal("W", OnForm(W, Function() Big(W).MeasureLBL.Text))
    End Sub

    <Fact>
    Public Sub FitModeShowsTheMeanPowerOnceTheWaitAndMeasureTimesPass()
        ' The LED colour is read on the window's thread each time it is polled.
        Dim led = Function() OnForm(W, Function() Big(W).EnergyLed1.BackColor)
        S.Meter.Power = 0
        Try
            ClickOn(W.FitCHBX)
            Assert.True(OnForm(W, Function() W.FitCHBX.Checked And Not W.PowerCHBX.Checked And Big(W).MeasureLBL.Text = "W"))
            ' Waiting first for green, then yellow, then red checks the order of the phases and
            ' not just the last colour.
            Assert.True(Until(Function() led() = Color.LimeGreen))
            S.Meter.Power = 0.8 ' above the 0.05 W threshold: 1 s wait, 2 s measure
            Assert.True(Until(Function() led() = Color.Yellow))
            Assert.True(Until(Function() led() = Color.Red))
            ' After the measure phase, the mean of a steady 0.8 W is 0.8, within 0.01.
            Expect(W, 0.8, 0.01)
        Finally
            ClickOn(W.PowerCHBX)
            S.Meter.Power = 0.5
        End Try
        Expect(W, 0.5)
    End Sub

    <Fact>
    Public Sub ResponseTimeNaturalAndAccelerated()
        ' Natural response has to show in the status label and leave the meter's Fast flag off.
        ClickOn(W.AccNaturalCHBX)
        Assert.Equal("Response Time: NATURAL", OnForm(W, Function() W.AccStatusLBL.Text))
        Assert.True(OnForm(W, Function() W.AccNaturalCHBX.Checked And Not W.AccAccCHBX.Checked))
        Assert.False(S.Meter.Fast)
        S.Meter.Power = 0.7
        Expect(W, 0.7)
        ' Accelerated switches the meter's Fast flag on, so the choice reaches the meter and not
        ' only the label.
        ClickOn(W.AccAccCHBX)
        Assert.Equal("Response Time: ACCELERATED", OnForm(W, Function() W.AccStatusLBL.Text))
        Assert.True(S.Meter.Fast)
        S.Meter.Power = 0.5
        Expect(W, 0.5)
    End Sub

    <Fact>
    Public Sub AFixedOrUserWavelengthCorrectsTheReading()
        Try
            PickWavelength(W, Function(m) m.FixedLambdaBTN2)
            Assert.Equal("10600nm|Wavelength: 10600nm", OnForm(W, Function() W.LambdaLBL.Text & "|" & W.LambdaTXT.Text))
            Expect(W, 0.49) ' its coefficient is 0.98
            PickWavelength(W, Function(m) m.UserLambdaBTN2, "200", Function(m) m.EditUserLambdaBTN2)
            Assert.Equal("200nm", OnForm(W, Function() W.LambdaLBL.Text))
            ' The 200 nm reading of 0.5225 is 0.5 × 1.045, the coefficient these numbers imply for
            ' 200 nm.
            Expect(W, 0.5225)
        Finally
            ' User button 1 still holds 1064 nm from the session, so picking it restores the 0.5
            ' reading.
            PickWavelength(W, Function(m) m.UserLambdaBTN1)
        End Try
        Expect(W, 0.5)
    End Sub

    <Fact>
    Public Sub ZeroAfterConfirmingThenOffsetOnAndOff()
        ' An unzeroed meter reads 0.502. The tolerance of 0.0005 keeps this apart from the zeroed
        ' 0.5.
        S.Meter.Zeroed = False
        Expect(W, 0.502, 0.0005)
        ' Cancel is chosen first. The Sleep then gives a zeroing a chance to happen, to show that
        ' none does.
        Dim asked = Answer("WARNING", "Cancel")
        PressOpening(W.ZeroADCBTN)
        Assert.StartsWith("Do you really want to reset ADC?", asked.Result)
        Thread.Sleep(500)
        Assert.False(S.Meter.Zeroed)
        ' With OK, the zeroing window must appear, the meter must be zeroed, the reading must drop
        ' to 0.5 and the window must go away, checked in that order.
        asked = Answer("WARNING", "OK")
        PressOpening(W.ZeroADCBTN)
        Assert.NotNull(asked.Result)
        Assert.True(Until(Function() Application.OpenForms.OfType(Of ZeroingForm)().Any(Function(z) OnForm(z, Function() z.Visible))))
        Assert.True(Until(Function() S.Meter.Zeroed))
        Expect(W, 0.5, 0.0005)
        Assert.True(Until(Function() Not Application.OpenForms.OfType(Of ZeroingForm)().Any(Function(z) OnForm(z, Function() z.Visible))))

        ' The offset takes the current 0.5 as its zero, so the display shows 0 and the offset
        ' label shows "0.500".
        ClickOn(W.OffSetCHKBX)
        Expect(W, 0)
        Assert.True(OnForm(W, Function() Big(W).OffSetValLBL.Visible AndAlso Big(W).OffSetValLBL.Text = "0.500"))
        ' 0.6 minus the 0.5 offset gives 0.1, and removing the offset shows the full 0.6.
        S.Meter.Power = 0.6
        Expect(W, 0.1)
        ClickOn(W.OffSetCHKBX)
        Expect(W, 0.6)
        Assert.False(OnForm(W, Function() Big(W).OffSetValLBL.Visible))
    End Sub

    <Fact>
    Public Sub ProcessLimitsMarkTheNumberAndTheGraph()
        ' The trend graph is looked up once, to check that it receives the same limits as the
        ' number.
        Dim trend = OnForm(W, Function() W.SplitContainer1.Panel2.Controls.OfType(Of Graph)().Single())
        TypeIn(W.LimitsMaxTXT, "0.6")
        TypeIn(W.LimitsMINTXT, "0.4")
        ' With max 0.6 and min 0.4, the 0.5 reading is inside, so the number keeps the normal text
        ' colour.
        ClickOn(W.SetLimitsCHBX)
        Try
            Assert.True(OnForm(W, Function() Big(W).ProcessMaxLine.Visible And Big(W).ProcessMinLine.Visible And trend.ProcessLimitMax = 0.6 And trend.ProcessLimitMin = 0.4))
            Assert.Equal(SystemColors.ControlText, OnForm(W, Function() Big(W).NumericValueLBL.ForeColor))
            ' Lowering the max to 0.45 puts 0.5 above it, and the number turns red.
            TypeIn(W.LimitsMaxTXT, "0.45")
            Assert.True(Until(Function() OnForm(W, Function() Big(W).NumericValueLBL.ForeColor = Color.Red)))
            TypeIn(W.LimitsMaxTXT, "0.3") ' not above the minimum: ignored
            Assert.Equal(0.45, OnForm(W, Function() trend.ProcessLimitMax))
        Finally
            ' Unticking removes the limit lines, and the colour returns to normal.
            ClickOn(W.SetLimitsCHBX)
        End Try
        Assert.False(OnForm(W, Function() Big(W).ProcessMaxLine.Visible))
        Assert.True(Until(Function() OnForm(W, Function() Big(W).NumericValueLBL.ForeColor = SystemColors.ControlText)))
    End Sub

    <Fact>
    Public Sub StatisticsOfTheChosenTypeAndDurationAreSavedUntilStopped()
        ' Eight hex digits of a new Guid keep the file name apart from other runs.
        Dim file = Path.Combine(Path.GetTempPath(), "v2-stat-" & Guid.NewGuid().ToString("N").Remove(8) & ".txt")
        ' Index 0 is the mode in which saving is disabled.
        OnForm(W, Sub() W.StatModeCMB.SelectedIndex = 0)
        Assert.False(OnForm(W, Function() W.StatSaveBTN.Enabled))
        OnForm(W, Sub() W.StatModeCMB.SelectedIndex = 2) ' Repeated
        ' A duration of 00:00:1 means a statistics block every second.
        TypeIn(W.StatHoursTXT, "00")
        TypeIn(W.StatMinTXT, "00")
        TypeIn(W.StatSecTXT, "1")
        ' The Save dialog is given the file before the press that opens it.
        Dim dialog = Answer("Save", "Save", file)
        PressOpening(W.StatSaveBTN)
        Assert.NotNull(dialog.Result)
        Assert.True(Until(Function() OnForm(W, Function() W.StatSaveBTN.Text = "STOP" And W.StatSavingLBL.Visible And Not W.StatSecTXT.Enabled)))
        Dim colour = OnForm(W, Function() W.StatSavingLBL.BackColor)
        ' A change of the saving label's colour after the first read shows it blinking.
        Assert.True(Until(Function() OnForm(W, Function() W.StatSavingLBL.BackColor) <> colour)) ' it blinks
        ' Three seconds of one-second blocks give enough lines for the check below.
        Thread.Sleep(3000)
        ClickOn(W.StatSaveBTN)
        Assert.True(OnForm(W, Function() W.StatSaveBTN.Text = "SAVE..." And Not W.StatSavingLBL.Visible And W.StatSecTXT.Enabled))
        Dim lines = IO.File.ReadAllLines(file)
        ' The second line holds model, serial and wavelength separated by tabs. The wavelength is
        ' the 1064 nm set by the session.
        Assert.Equal("PM10D20U" & vbTab & "135790" & vbTab & "1064nm", lines(1))
        Assert.True(lines.Length >= 6, String.Join("/", lines))
        ' Leaves the mode at 0 so the save button is disabled again for later tests.
        OnForm(W, Sub() W.StatModeCMB.SelectedIndex = 0)
    End Sub

    <Fact>
    Public Sub ATimedLogStopsByItselfAndTheViewerLoadsIt()
        Dim file = Path.Combine(Path.GetTempPath(), "v2-log-" & Guid.NewGuid().ToString("N").Remove(8) & ".txt")
        Dim refused = Answer("ERROR", "OK")
        ' 0.1 s is below the 0.25 s minimum. The box is then cleared.
        TypeIn(W.LogSecondsTXT, "0.1")
        Assert.Contains("Minimum logging time is 0.25 s", refused.Result)
        Assert.Equal("", OnForm(W, Function() W.LogSecondsTXT.Text))
        ' Set directly, without a key press, so none of the box's key handling runs.
        OnForm(W, Sub() W.LogSecondsTXT.Text = "0.5")
        ClickOn(W.LogTimedCHBX)
        Try
            Assert.True(OnForm(W, Function() W.TDLogSecondsTXT.Enabled))
            TypeIn(W.TDLogHoursTXT, "00")
            TypeIn(W.TDLogMinutesTXT, "00")
            ' A duration of 0 is refused as shorter than the 0.5 s sampling.
            OnForm(W, Sub() W.TDLogSecondsTXT.Text = "0")
            refused = Answer("ERROR!", "OK")
            PressOpening(W.SaveLogBTN)
            Assert.Contains("smaller then sampling rate", refused.Result)
            ' 3 s at 0.5 s sampling should stop by itself. The 20 gives the whole run time to
            ' finish.
            OnForm(W, Sub() W.TDLogSecondsTXT.Text = "3")
            Dim dialog = Answer("Save", "Save", file)
            PressOpening(W.SaveLogBTN)
            Assert.NotNull(dialog.Result)
            Assert.True(Until(Function() OnForm(W, Function() W.SaveLogBTN.Text = "STOP" And W.LogSavingLBL.Visible And Not W.LogTimedCHBX.Enabled)))
            Assert.True(Until(Function() OnForm(W, Function() W.SaveLogBTN.Text = "SAVE..." And Not W.LogSavingLBL.Visible), 20))
        Finally
            ' Unticking timed logging leaves the log untimed for later tests.
            ClickOn(W.LogTimedCHBX)
        End Try
        ' The first three lines are skipped before the rows are counted.
        Dim rows = IO.File.ReadAllLines(file).Skip(3).ToArray()
        ' 3 s / 0.5 s = 6 rows. Up to 8 allows for a row at the start and one at the end.
        Assert.InRange(rows.Length, 6, 8) ' one every 0.5 s for 3 s
        ' The third row is a steady reading, so it carries the 0.5 W power after a tab.
        Assert.Contains(vbTab & "0.500", rows(2))

        ' The viewer opens the same file through its Open dialog, and its window is closed at
        ' once.
        Dim opened = Answer("Open logged data file", "Open", file)
        PressOpening(W.LoadLoggedDataBTN)
        Assert.NotNull(opened.Result)
        Dim viewer = Window(Of LoadDataLogForm)()
        OnForm(viewer, Sub() viewer.Close())
    End Sub

    <Fact>
    Public Sub ScaleFactorDecimalsAverageAndBeamArea()
        TypeIn(W.MulFactorTXT, "2")
        ' A factor of 2 turns 0.5 into 1.0.
        Expect(W, 1.0)
        Assert.Equal("Scale Factor = 2", OnForm(W, Function() W.MulFactorLBL.Text))
        Dim refused = Answer("ERROR", "OK")
        ' 0 is refused, and 1 puts the unscaled 0.5 back.
        TypeIn(W.MulFactorTXT, "0")
        Assert.Equal("Multiply factor must be greater than 0", refused.Result)
        TypeIn(W.MulFactorTXT, "1")
        Expect(W, 0.5)

        ClickOn(W.MoreDecimalsBTN)
        ' One more decimal turns "0.500" into "0.5000", 6 characters, and one less returns to 5.
        Assert.True(Until(Function() Shown(W).Length = 6)) ' 0.5000
        ClickOn(W.LessDecimalBTN)
        Assert.True(Until(Function() Shown(W).Length = 5))

        ' A 1 s average shows its label. A power change still reaches 0.6 through the average.
        TypeIn(W.AverageTXT, "1")
        Assert.True(OnForm(W, Function() W.AverageLBL.Visible And W.AverageLBL.Text = "Average: 1 s"))
        S.Meter.Power = 0.6
        Expect(W, 0.6)
        refused = Answer("ERROR!", "OK")
        ' 100 is outside 0.2-99 s and is refused. 0 turns the average off and hides its label.
        TypeIn(W.AverageTXT, "100")
        Assert.Contains("between 0.2s and 99s", refused.Result)
        TypeIn(W.AverageTXT, "0")
        Assert.False(OnForm(W, Function() W.AverageLBL.Visible))

        ' A 10 mm diameter is 1 cm, so the area is π × 1² / 4 = 0.7854 cm².
        OnForm(W, Sub() W.BeamCircDiamTXT.Text = "10")
        ClickOn(W.BeamCircularCHBX)
        Try
            Assert.Equal("0.7854", OnForm(W, Function() W.BeamAreaTXT.Text))
            ' The reading becomes a density: 0.6 / 0.7854 ≈ 0.764 W/cm2.
            Expect(W, 0.6 / 0.7854)
            Assert.Equal("W/cm2", OnForm(W, Function() Big(W).MeasureLBL.Text))
            refused = Answer("ERROR", "OK")
            ' 500 mm is outside 0.02-198 mm. The refusal leaves "2" in the box.
            OnForm(W, Sub() W.BeamCircDiamTXT.Text = "500")
            Assert.Contains("between 0.02mm and 198mm", refused.Result)
            Assert.Equal("2", OnForm(W, Function() W.BeamCircDiamTXT.Text))
        Finally
            ' Turning the beam area off returns the reading to 0.6 W and the unit to W.
            ClickOn(W.BeamCircularCHBX)
        End Try
        Expect(W, 0.6)
        Assert.Equal("W", OnForm(W, Function() Big(W).MeasureLBL.Text))
    End Sub

    <Fact>
    Public Sub EEPROMBehindItsPasswordScreenShotAndCalibrationDue()
        Assert.Equal("15/09/2027", OnForm(W, Function() W.CalDueLBL.Text))
        ' The calibration due date is not yet passed, so the expiry label stays hidden.
        Assert.False(OnForm(W, Function() W.CalDueExpiredLBL.Visible))

        ' Cancelling the password is followed by a wait, to show that no EEPROM window opens.
        Dim pw = Answer("EEPROM Password", "Cancel")
        PressOpening(W.EEPROMBTN)
        Assert.NotNull(pw.Result)
        Thread.Sleep(500)
        Assert.False(Application.OpenForms.OfType(Of EEPROMForm)().Any(Function(f) OnForm(f, Function() f.Visible)))
        pw = Answer("EEPROM Password", "OK")
        PressOpening(W.EEPROMBTN)
        Assert.NotNull(pw.Result)
        ' With OK, the EEPROM window opens and holds the PC-Plug V2 kind of EEPROM.
        Dim view = Window(Of EEPROMForm)()
        Assert.IsType(Of PcPlugV2EEPROM)(OnForm(view, Function() view.EEPROM))
        OnForm(view, Sub() view.Close())

        Dim picture = Path.Combine(Path.GetTempPath(), "v2-shot-" & Guid.NewGuid().ToString("N").Remove(8) & ".bmp")
        Dim dialog = Answer("Save", "Save", picture)
        PressOpening(W.ScreenShotBTN)
        Assert.NotNull(dialog.Result)
        ' The screenshot counts as written once the file is larger than 10000 bytes.
        Assert.True(Until(Function() IO.File.Exists(picture) AndAlso New FileInfo(picture).Length > 10000))
    End Sub
End Class

' Jobs that open and close the window, each with a program of its own.
Public Class PcPlugV2FormTests

    <Fact>
    Public Sub OpensFromStartFormHighlightsItsPanelAndClosingSavesItsSettingsAndFreesThePanel()
        ' With two meters, neither panel comes ticked, so Opened has to tick the right one.
        Dim meters = {Plug("PCPlug_V2", "FTV2A1", "PM10D20U", "246810", "07"), Plug("PCPlug_V2", "FTV2A2", "PM30D25U", "246811", "07")}
        meters(0).Power = 0.5
        Dim start = StartProgram()
        Try
            Dim w = Opened(start, "FTV2A1")
            Dim n = PanelOf(start, "FTV2A1")
            ' Finds a control of this meter's panel by name, with {0} replaced by the panel
            ' number.
            Dim part = Function(name As String) OnForm(start, Function() start.Controls.Find(String.Format(name, n), True)(0))
            Assert.Equal("ORION      Sensor Name: PM10D20U  Sensor Serial Number: 246810", OnForm(w, Function() w.Text))
            ' A full and hidden progress bar, with the EEPROM button enabled, shows the EEPROM was
            ' read.
            Assert.True(OnForm(w, Function() Not w.ReadingEEPROMProgBar.Visible And w.ReadingEEPROMProgBar.Value = w.ReadingEEPROMProgBar.Maximum And w.EEPROMBTN.Enabled))
            Assert.True(Until(Function() OnForm(start, Function() part("Device{0}Panel").BackColor = Color.LightSteelBlue)))
            ' It measures: the reading (in the saved wavelength and scale factor) follows the meter.
            Dim half As Double
            ' The first reading depends on the wavelength and scale factor saved by earlier runs.
            ' Only its being positive is assumed.
            Assert.True(Until(Function() Double.TryParse(Shown(w), NumberStyles.Float, CultureInfo.InvariantCulture, half) AndAlso half > 0.1))
            meters(0).Power = 1.0
            ' Doubling the power from 0.5 to 1.0 must double whatever that reading was, within 2%.
            Expect(w, 2 * half, 0.02 * half)
            ' Trend display, x1 range and the calibration-due box are changed, to be saved when
            ' the window closes.
            ClickOn(w.TrendCHKBX)
            ClickOn(w.Range1)
            OnForm(w, Sub() w.CalDueCHBX.Checked = False)
            Close(w)
            ' Once the window is closed, its panel can be ticked again, is unticked and no longer
            ' shows as connected.
            Assert.True(Until(Function() OnForm(start, Function() part("Connect{0}CHBX").Enabled And Not CType(part("Connect{0}CHBX"), CheckBox).Checked And Not part("Connected{0}LBL").Visible)), "panel not freed")
            Assert.False(start.IsDisposed)
            Quit(start)

            ' New calibration data is set on the meter before the program restarts.
            meters(0).Data("*CALDU:") = "#==010120"
            start = StartProgram()
            w = Opened(start, "FTV2A1")
            ' The restarted window must show the trend and x1 saved on close.
            Assert.True(OnForm(w, Function() w.TrendCHKBX.Checked And Not w.NumberCHKBX.Checked And w.Range1.Checked And Not w.Range10.Checked), "display and range not restored")
            Assert.True(OnForm(w, Function() w.SplitContainer1.Panel2.Controls.OfType(Of Graph)().Single().Visible), "no trend")
            Assert.True(OnForm(w, Function() w.CalDueLBL.Text = "01/01/2020" And w.CalDueExpiredLBL.Visible), "calibration due not shown")
            ' Number display and x10 are put back before closing, so the settings saved for later
            ' runs match the session's start.
            ClickOn(w.NumberCHKBX)
            ClickOn(w.Range10)
            Close(w)
        Finally
            ' Runs whether the test passes or fails, so no program or meter is left running for
            ' other tests.
            CloseAll(start)
            For Each m In meters : m.Stop() : Next
        End Try
    End Sub

    <Fact>
    Public Sub ARemovedHeadIsReportedAndClosesTheWindow()
        Dim meter = Plug("PCPlug_V2", "FTV2H1", "PM10D20U", "246812", "07")
        Dim start = StartProgram()
        Try
            Dim w = Opened(start, "FTV2H1")
            ' The message answer is set up before the head is removed.
            Dim told = Answer("CRTICAL ERROR", "OK")
            ' Removing the head must report it, dispose the window and show "NO HEAD" on
            ' StartForm.
            meter.HeadIn = False
            Assert.Equal("WARNING! Sensor head has been disconnected from electronics!", told.Result)
            Assert.True(Until(Function() w.IsDisposed))
            Assert.True(Until(Function() OnForm(start, Function() start.Sensor1FamilyLBL.Text) = "NO HEAD"))
        Finally
            CloseAll(start)
            meter.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub AnUnpluggedMeterIsReportedClosesTheWindowAndFreesItsPanel()
        Dim meters = {Plug("PCPlug_V2", "FTV2U1", "PM10D20U", "246813", "07"), Plug("PCPlug_V2", "FTV2U2", "PM10D20U", "246814", "07")}
        Dim start = StartProgram()
        Try
            Dim w = Opened(start, "FTV2U1")
            Dim told = Answer("CRTICAL ERROR", "OK")
            ' Stopping one of two meters loses its communication. The window must close and no
            ' panel may keep its serial.
            meters(0).Stop()
            Assert.Equal("WARNING! Communication with device lost!", told.Result)
            Assert.True(Until(Function() w.IsDisposed))
            Assert.True(Until(Function() PanelOf(start, "FTV2U1") = 0))
        Finally
            CloseAll(start)
            For Each m In meters : m.Stop() : Next
        End Try
    End Sub

    ' As StartForm's LaunchPcPlugV2 opens it, for a meter that cannot be reached.
    <Fact>
    Public Sub AMeterThatDoesNotAnswerIsReportedAndTheWindowCloses()
        ' The window is built as StartForm would build it, but for a serial that no simulated
        ' meter answers.
        Dim closed As String = Nothing, told As Tasks.Task(Of String) = Nothing
        OnUiThread(Sub()
                       Dim f As New PcPlugV2Form With {.DeviceSerial = "FTV2X9", .DeviceNumber = 1}
                       AddHandler f.MeClosed, Sub(s) closed = s
                       told = Answer("COM ERROR!", "OK")
                       ' Application.Run keeps the window's messages going until the window
                       ' closes.
                       Application.Run(f)
                   End Sub)
        Assert.Equal("Critical Error in communication with sensor. ORION will be closed", told.Result)
        ' MeClosed reports the serial of the window that closed.
        Assert.Equal("FTV2X9", closed)
    End Sub
End Class
