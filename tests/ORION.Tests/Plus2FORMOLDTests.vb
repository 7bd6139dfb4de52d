Imports System.Globalization
Imports System.Reflection
Imports ORION

' The user's hands at the program, for the tests of Plus2FORMOLD.
Public MustInherit Class OldPlus2User
    ' Does what the user does on the control's thread; fails, instead of hanging, when a dialog
    ' nobody answers holds it up.
    Public Shared Function OnForm(Of T)(c As Control, fn As Func(Of T)) As T
        ' Called from the control's own thread, the function runs directly. Posting it with
        ' BeginInvoke and then waiting would block the very thread that has to run it.
        If Not c.InvokeRequired Then Return fn()
        ' BeginInvoke queues the function on the control's thread and returns at once. The caller
        ' keeps its own thread and can give up after the timeout below.
        Dim done = c.BeginInvoke(fn)
        ' WaitOne(30000) waits up to 30 seconds. A modal dialog opened inside `fn` keeps the call
        ' from finishing until someone answers it, so the test fails with this message rather than
        ' waiting forever.
        Assert.True(done.AsyncWaitHandle.WaitOne(30000), "the window is held up (an unanswered dialog?)")
        ' EndInvoke hands back the function's result as an Object, which CType turns back into T.
        Return CType(c.EndInvoke(done), T)
    End Function

    Public Shared Sub Act(c As Control, action As Action)
        ' The action is wrapped in a Func(Of Boolean) so that actions go through the same thread
        ' check and 30-second wait as functions. The True result is thrown away.
        OnForm(c, Function()
                      action()
                      Return True
                  End Function)
    End Sub

    ''' <summary>
    ''' This overload lets a Sub lambda be passed as `OnForm(c, Sub() ...)`. It only forwards to
    ''' Act.
    ''' </summary>
    Public Shared Sub OnForm(c As Control, action As Action)
        Act(c, action)
    End Sub

    ' Closes every dialog left open (message boxes, file dialogs, the wavelength editor).
    Public Shared Sub CloseDialogs()
        ' A lambda rather than an array, so each call takes a fresh snapshot of the open modal
        ' forms. The wait below then sees forms disappear as they close.
        Dim modal = Function() Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToArray()
        For Each f In modal()
            ' Each Close is posted to the form's own thread without waiting. Closing a modal form
            ' lets the ShowDialog call that opened it return on that thread.
            f.BeginInvoke(Sub() f.Close())
        Next
        ' Polls through Until until no modal form is left, passing 10 as its second argument.
        Until(Function() modal().Length = 0, 10)
    End Sub

    ' A mouse click (check boxes have no PerformClick), on its window's thread.
    Public Shared Sub Click(c As Control)
        ' OnClick is protected, so reflection calls it to raise Click. For a check box with
        ' AutoCheck, OnClick also flips the tick, so calling this twice puts it back.
        Act(c, Sub() GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {EventArgs.Empty}))
    End Sub

    ' Types text into a box and presses Enter.
    Public Shared Sub Enter(box As TextBox, text As String)
        Act(box, Sub()
                     box.Text = text
                     ' Raises KeyPress with character 13, the carriage return that the Enter key
                     ' produces. Setting Text alone would only change the box.
                     GetType(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(box, {New KeyPressEventArgs(ChrW(13))})
                 End Sub)
    End Sub

    ' Pass or fail: no dialog, no window and no program left running; the meters unplugged.
    Public Shared Sub Shutdown(start As StartForm, ParamArray meters As MeterSim.Meter())
        CloseDialogs()
        ' ToArray takes a copy first, because closing windows changes Application.OpenForms while
        ' the loop runs.
        For Each w In Application.OpenForms.OfType(Of Plus2FORMOLD)().ToArray()
            Try
                ' BeginInvoke throws InvalidOperationException when the window has no handle. That
                ' case is ignored, and the IsDisposed wait below still runs.
                w.BeginInvoke(Sub() w.Close())
            Catch ex As InvalidOperationException
            End Try
            ' Waits for each window to be disposed before moving on, so StartForm is only quit
            ' once its device windows are gone.
            Until(Function() w.IsDisposed, 10)
        Next
        ' Quit runs on a pool thread, and the wait is capped at 30 seconds so a stuck quit cannot
        ' stall the test run.
        If start IsNot Nothing Then Tasks.Task.Run(Sub() Quit(start)).Wait(30000)
        For Each m In meters
            ' Meters are stopped last, after every window that reads them has closed.
            m.Stop()
        Next
    End Sub

    ''' <summary>
    ''' Finds which of StartForm's four device panels lists `serial`. The answer is the panel
    ''' number, 1 to 4, that names the other controls of that panel.
    ''' </summary>
    Public Shared Function PanelOf(start As StartForm, serial As String) As Integer
        Dim n As Integer
        Assert.True(Until(Function()
                              ' Looks up the label "Serial{i}Board" for i = 1 to 4 and compares
                              ' its text with `serial`. FirstOrDefault gives 0 when no panel
                              ' matches, so 0 means the meter is not listed yet and Until tries
                              ' again.
                              n = OnForm(start, Function() Enumerable.Range(1, 4).FirstOrDefault(Function(i) start.Controls.Find("Serial" & i & "Board", True)(0).Text = serial))
                              Return n > 0
                          End Function), serial & " not listed")
        Return n
    End Function
End Class

' A user at Plus2FORMOLD, the window StartForm opens for a Plus2 with firmware 0-4 (0.5 W on the
' head; the automatic range reads it on x100, in mW).
Public Class OldPlus2Program
    Inherits OldPlus2User
    Implements IDisposable
    ''' <summary>
    ''' The meter under test is plugged in when the field is initialised, so it exists before the
    ''' constructor starts the program.
    ''' </summary>
    Public ReadOnly Meter As MeterSim.Meter = Plug("Plus2", "FTOLD1", "PM10D20U", "510001", "03")
    Public ReadOnly Start As StartForm
    Public ReadOnly Window As Plus2FORMOLD

    Public Sub New()
        ' Zeroed and a 0.5 W source are set before the program starts, so the first readings the
        ' tests expect are 500 mW on the automatic range.
        Meter.Zeroed = True
        Meter.Power = 0.5
        Try
            Start = StartProgram()
            ' CONNECT is pressed only once StartForm has enabled it.
            Assert.True(Until(Function() OnForm(Start, Function() Start.ConnectBTN.Enabled)))
            ' Connects through the panel where StartForm lists this meter's serial.
            Connect(Start, PanelOf(Start, Meter.Serial))
            Window = Program.Window(Of Plus2FORMOLD)()
            ' The tabs only become enabled once the window is ready to use. This wait is given 60
            ' as its second argument instead of the default.
            Assert.True(Until(Function() OnForm(Window, Function() Window.MainTabCTRL.Enabled), 60), "tabs never enabled")
            ' A user wavelength of 1064 nm (coefficient 1).
            Plus2FORMOLDTests.ChooseWavelength(Window, Sub(l) l.UserLambdaTXT.Text = "1064", Function(l) l.EditUserLambdaBTN1, Function(l) l.UserLambdaBTN1)
        Catch
            Dispose() ' xunit disposes no fixture that failed to build
            Throw
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Shutdown(Start, Meter)
    End Sub
End Class

''' <summary>
''' Every test here shares one program, window and meter through the class fixture. Each test
''' therefore starts by resetting the shared settings it depends on, and puts back some of the
''' settings it changes.
''' </summary>
Public Class Plus2FORMOLDTests
    Inherits OldPlus2User
    Implements IClassFixture(Of OldPlus2Program), IDisposable
    Private ReadOnly Meter As MeterSim.Meter
    Private ReadOnly W As Plus2FORMOLD

    ''' <summary>
    ''' xunit builds a new instance for each test, so this constructor runs before every test and
    ''' brings the shared window back to number display, power mode and the automatic range.
    ''' </summary>
    Public Sub New(program As OldPlus2Program)
        Meter = program.Meter
        W = program.Window
        ' Earlier tests change the power and the temperature, so both are restored here.
        Meter.Power = 0.5
        Meter.Temperature = 25.3
        OnForm(W, Sub() W.MainTabCTRL.SelectedTab = W.MeasureTab)
        Click(W.NumberCHKBX)
        ' Click toggles, so the power box is only clicked when it is unticked. Clicking a ticked
        ' box would turn power mode off.
        If Not OnForm(W, Function() W.PowerCHBX.Checked) Then Click(W.PowerCHBX)
        ' An earlier test may have left a fixed range selected.
        Click(W.RangeAuto)
    End Sub

    ' A test that failed leaves no dialog open for the next one.
    Public Sub Dispose() Implements IDisposable.Dispose
        CloseDialogs()
    End Sub

#Region "The user's hands"
    ' Presses a button on the window's tab page, answering what it opens with `answer`.
    Private Function Press(tab As TabPage, button As Button, Optional answer As Tasks.Task(Of String) = Nothing) As String
        ' The tab is selected first so that the button is on the page being shown when it is
        ' clicked, as it would be for a user.
        Act(W, Sub()
                   W.MainTabCTRL.SelectedTab = tab
                   button.PerformClick()
               End Sub)
        ' `answer` must already be running before the click, because a dialog opened by the click
        ' holds up Act until the dialog is answered. With no `answer` given, the function returns
        ' Nothing. Otherwise it returns the string from the answering task, which the tests search
        ' for message wording.
        Return answer?.Result
    End Function

    ' Opens the wavelength dialog, does `prepare` there, and clicks `edit` (when given) then `pick`.
    Public Shared Sub ChooseWavelength(w As Plus2FORMOLD, prepare As Action(Of LambdaEdit), edit As Func(Of LambdaEdit, Button), pick As Func(Of LambdaEdit, CheckBox))
        ' The dialog is handled from a separate task that is started before the button is pressed.
        ' The click on the window's thread does not return while the wavelength editor stays open.
        Dim user = Tasks.Task.Run(Sub()
                                      Dim dialog As LambdaEdit = Nothing
                                      Assert.True(Until(Function()
                                                            ' Only a visible LambdaEdit is taken, so a form that
                                                            ' exists but is not shown yet is skipped.
                                                            dialog = Application.OpenForms.OfType(Of LambdaEdit)().FirstOrDefault(Function(f) f.Visible)
                                                            Return dialog IsNot Nothing
                                                        End Function))
                                      ' Each step runs on the dialog's own thread. `prepare`
                                      ' usually types a wavelength into UserLambdaTXT.
                                      OnForm(dialog, Sub() prepare(dialog))
                                      If edit IsNot Nothing Then OnForm(dialog, Sub() edit(dialog).PerformClick())
                                      ' `pick` is a check box, which has no PerformClick, so Click
                                      ' uses its OnClick instead. Ticking it is what ends the
                                      ' dialog in these tests.
                                      Click(pick(dialog))
                                  End Sub)
        Act(w, Sub()
                   w.MainTabCTRL.SelectedTab = w.MeasureTab
                   w.SelectLambdaBTN.PerformClick()
               End Sub)
        ' The helper waits up to 30 seconds for the task, so a failure or timeout inside the task
        ' surfaces here.
        Assert.True(user.Wait(30000))
    End Sub

    Private Function Shown(Of T As Control)() As T
        ' Looks through the children of the split container's panels and the controls of
        ' TableLayoutPanel1. Single() throws unless exactly one control of type T is found there,
        ' so each display type must appear once.
        Return OnForm(W, Function() W.SplitContainer1.Controls.Cast(Of Control).SelectMany(Function(p) p.Controls.Cast(Of Control)).Concat(W.TableLayoutPanel1.Controls.Cast(Of Control)).OfType(Of T)().Single())
    End Function

    ''' <summary>
    ''' Returns the number display's value and unit joined by one space, for example "500.0 mW".
    ''' Reads splits on that space.
    ''' </summary>
    Private Function Number() As String
        Return OnForm(W, Function()
                             Dim n = Shown(Of DisplayNumber)()
                             Return n.NumericValueLBL.Text & " " & n.MeasureLBL.Text
                         End Function)
    End Function

    ' A shown number within 0.2 % of `value`.
    Private Shared Function Near(shown As String, value As Double) As Boolean
        ' Parsing uses the current culture, matching the window's own formatting. The tolerance is
        ' 0.2 % plus 0.0015. For 500 that is 1.0015, which accepts 498.9985 to 501.0015. For 0 it
        ' is 0.0015.
        Return Math.Abs(Double.Parse(shown, CultureInfo.CurrentCulture) - value) <= Math.Abs(value) * 0.002 + 0.0015
    End Function

    ' True once the number shows `value` in `unit`.
    Private Function Reads(value As Double, unit As String, Optional seconds As Integer = 20) As Boolean
        ' Retries until both the unit and the value match. `seconds` (20 by default) is passed on
        ' as the wait.
        Return Until(Function()
                         Dim n = Number().Split(" "c)
                         ' The unit is compared first, so a reading in another unit is never
                         ' parsed as a number.
                         Return n(1) = unit AndAlso Near(n(0), value)
                     End Function, seconds)
    End Function

    Private Shared Function NewFile(extension As String) As String
        ' The "N" format is 32 hex digits with no hyphens. Remove(8) keeps the first 8, giving a
        ' short, unique name in the temp folder.
        Return Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N").Remove(8) & extension)
    End Function
#End Region

    <Fact>
    Public Sub LiveReadingInEachDisplayModeWithTemperatureOverflowAndCool()
        ' The automatic range shows the 0.5 W source as 500 mW.
        Assert.True(Reads(500, "mW"), Number())
        Click(W.TrendCHKBX)
        Dim trend = Shown(Of Graph)()
        ' A function rather than a value, so each call counts the chart's points again.
        Dim points = Function() OnForm(W, Function() trend.Chart1.Series(0).Points.Count)
        Dim before = points()
        ' More than five new points shows the chart keeps being fed while the trend is shown.
        Assert.True(Until(Function() points() > before + 5))
        ' Trend mode shows the graph and its own number panel and hides the plain number display.
        Assert.True(OnForm(W, Function() trend.Visible AndAlso Shown(Of NumberForGraph)().Visible AndAlso Not Shown(Of DisplayNumber)().Visible))
        Assert.True(Near(OnForm(W, Function() Shown(Of NumberForGraph)().NumValueLBL.Text), 500))

        Click(W.NeedleCHKBX)
        Dim needle = Shown(Of NeedleGraph)()
        Assert.True(Until(Function() OnForm(W, Function() needle.Visible AndAlso Near(needle.NumberLBL.Text, 500))))
        ' Start begins tuning: the in-progress label appears and the button reads STOP TUNING.
        OnForm(W, Sub() needle.StartBTN.PerformClick())
        Assert.True(OnForm(W, Function() needle.TuninginprogressLBL.Visible AndAlso needle.StartBTN.Text = "STOP TUNING"))
        ' Reset is pressed while tuning, then the second Start press ends tuning. The button text
        ' returns to START TUNING.
        OnForm(W, Sub() needle.ResetBTN.PerformClick())
        OnForm(W, Sub() needle.StartBTN.PerformClick())
        Assert.Equal("START TUNING", OnForm(W, Function() needle.StartBTN.Text))
        Click(W.NumberCHKBX)

        Meter.Temperature = 31.5
        Dim thermometer = Shown(Of Thermometer2)()
        ' The gauge's private `_value` field is read by reflection and compared with the meter's
        ' 31.5 degrees.
        Assert.True(Until(Function() CDbl(GetType(Thermometer2).GetField("_value", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(thermometer)) = 31.5))
        Meter.Temperature = 25.3

        Dim statistics = Shown(Of StatisticsCTRL)()
        ' A fixed range of 1000 mW (Range100's label, checked in the next test) is selected. A 5 W
        ' source then exceeds it.
        Click(W.Range100)
        Meter.Power = 5
        ' An overflow replaces the number with "----- " and shows OVERFLOW!! in the statistics
        ' panel.
        Assert.True(Until(Function() Number().StartsWith("----- ") AndAlso OnForm(W, Function() statistics.OverflowLBL.Visible AndAlso statistics.OverflowLBL.Text = "OVERFLOW!!")))
        Meter.Power = 0.5
        Assert.True(Reads(500, "mW"), Number())
        ' At 70 degrees the head is too hot. The number is blanked the same way, with the COOL
        ' panel and COOL HEAD!! shown instead.
        Meter.Temperature = 70
        Assert.True(Until(Function() Number().StartsWith("----- ") AndAlso OnForm(W, Function() W.PanelCOOL.Visible AndAlso statistics.OverflowLBL.Text = "COOL HEAD!!")))
        Meter.Temperature = 25.3
        ' Once the temperature is back at 25.3, both the COOL panel and the overflow label must go
        ' away.
        Assert.True(Until(Function() Not OnForm(W, Function() W.PanelCOOL.Visible OrElse statistics.OverflowLBL.Visible)))
    End Sub

    <Fact>
    Public Sub RangesMeasurementModesAndResponseTime()
        Click(W.Range1)
        ' Range1 is the 100 W range, so 0.5 W is shown in W rather than mW.
        Assert.True(Reads(0.5, "W"), Number())
        ' In power mode the three fixed ranges are labelled 100 W, 10 W and 1000 mW.
        Assert.Equal("100 W|10 W|1000 mW", OnForm(W, Function() W.Range1.Text & "|" & W.Range10.Text & "|" & W.Range100.Text))
        Click(W.Range10)
        Assert.True(Reads(0.5, "W"), Number())
        Click(W.Range100)
        Assert.True(Reads(500, "mW"), Number())
        ' The range choices behave as a group: ticking Range100 leaves it as the only range
        ' ticked.
        Assert.True(OnForm(W, Function() W.Range100.Checked And Not W.Range1.Checked And Not W.Range10.Checked And Not W.RangeAuto.Checked))
        Click(W.RangeAuto)
        ' On the automatic range, 5 W is shown in W. On the 1000 mW range above, the same 5 W
        ' overflowed.
        Meter.Power = 5
        Assert.True(Reads(5, "W"), Number())
        Meter.Power = 0.5

        ' One energy reading per pulse, on the energy chart in trend mode.
        Meter.Power = 0
        Click(W.EnergyCHBX)
        Click(W.TrendCHKBX)
        ' In energy mode the ranges are 10 J, 1 J and 100 mJ. The Replace calls make "100 J" on
        ' Range1 and "1000 mJ" on Range100 pass as well.
        Assert.Equal("10 J|1 J|100 mJ", OnForm(W, Function() W.Range10.Text & "|" & W.Range1.Text.Replace("100 J", "1 J") & "|" & W.Range100.Text.Replace("1000 mJ", "100 mJ")))
        ' The point count is taken only after a 2.5-second pause in energy mode.
        Thread.Sleep(2500)
        Dim chart = Shown(Of EnergyFitGraph)()
        Dim points = OnForm(W, Function() chart.Chart1.Series(0).Points.Count)
        Meter.Pulse(1.0)
        ' Exactly one new point must appear for the single 1.0 J pulse, and the graph's number
        ' must read 1.000.
        Assert.True(Until(Function() OnForm(W, Function() chart.Visible AndAlso chart.Chart1.Series(0).Points.Count = points + 1 AndAlso Shown(Of NumberForGraph)().NumValueLBL.Text = "1.000")))
        Assert.Equal(Drawing.Color.Red, OnForm(W, Function() Shown(Of DisplayNumber)().EnergyLed1.BackColor))
        Click(W.NumberCHKBX)
        ' Back on the number display, the pulse is shown as 1.000 J.
        Assert.Equal("1.000 J", Number())
        ' Power mode is restored before the source goes back to 0.5 W, so the last reading is in
        ' mW again.
        Click(W.PowerCHBX)
        Meter.Power = 0.5
        Assert.True(Reads(500, "mW"), Number())

        OnForm(W, Sub() W.MainTabCTRL.SelectedTab = W.AdvancedTab)
        Click(W.AccNaturalCHBX)
        ' Ticking NATURAL must reach the meter: its Fast flag turns off. ACCELERATED turns it back
        ' on, and the reading stays at 500 mW.
        Assert.True(Until(Function() Not Meter.Fast))
        Assert.Equal("Response Time: NATURAL", OnForm(W, Function() W.AccStatusLBL.Text))
        Click(W.AccAccCHBX)
        Assert.True(Until(Function() Meter.Fast))
        Assert.Equal("Response Time: ACCELERATED", OnForm(W, Function() W.AccStatusLBL.Text))
        Assert.True(Reads(500, "mW"), Number())
    End Sub

    ' FIT: power over the threshold, a wait, then the mean of the measuring time is held (red LED).
    <Fact>
    Public Sub FitHoldsTheMeanPowerOfAMeasurement()
        ' FIT mode is entered with no power on the head, so the later 0.5 W is a rise over the
        ' threshold.
        Meter.Power = 0
        Click(W.FitCHBX)
        Thread.Sleep(1500)
        Meter.Power = 0.5
        ' The red LED marks that a measurement is being held.
        Assert.True(Until(Function() OnForm(W, Function() Shown(Of DisplayNumber)().EnergyLed1.BackColor = Drawing.Color.Red)))
        ' The held mean of the constant 0.5 W source is shown in W.
        Assert.True(Reads(0.5, "W"), Number())
        ' Unticking FIT returns the window to plain power readings for the tests that follow.
        Click(W.PowerCHBX)
    End Sub

    <Fact>
    Public Sub AFixedOrAUserWavelengthCorrectsTheReading()
        ChooseWavelength(W, Sub(l)
                            End Sub, Nothing, Function(l) l.FixedLambdaBTN2)
        ' The fixed 10600 nm choice appears both on the label and in the text box.
        Assert.Equal("10600nm|Wavelength: 10600nm", OnForm(W, Function() W.LambdaLBL.Text & "|" & W.LambdaTXT.Text))
        ' At 10600 nm the reading is corrected by 0.98: 500 × 0.98 = 490 mW.
        Assert.True(Reads(500 * 0.98, "mW"), Number())
        ' 633 nm lies between the visible (532 nm, 1.008) and diode (810 nm, 1.001) coefficients.
        ChooseWavelength(W, Sub(l) l.UserLambdaTXT.Text = "633", Function(l) l.EditUserLambdaBTN2, Function(l) l.UserLambdaBTN2)
        Assert.Equal("633nm", OnForm(W, Function() W.LambdaLBL.Text))
        ' Linear interpolation: 633 − 532 = 101 out of 810 − 532 = 278, and the coefficient falls
        ' by 1.008 − 1.001 = 0.007. That gives 1.008 − 0.00254 ≈ 1.00546, so about 502.7 mW.
        Assert.True(Reads(500 * (1.008 - 0.007 * 101 / 278), "mW"), Number())
        ChooseWavelength(W, Sub(l)
                            End Sub, Nothing, Function(l) l.UserLambdaBTN1)
        ' UserLambdaBTN1 is the 1064 nm user wavelength set by the fixture, with coefficient 1.
        ' The reading returns to 500 mW for the other tests.
        Assert.True(Reads(500, "mW"), Number())
    End Sub

    <Fact>
    Public Sub ZeroAfterConfirmationAndOffsetOnAndOff()
        Meter.Zeroed = False
        ' An unzeroed meter adds 2 mW, so it reads 502 mW.
        Assert.True(Reads(502, "mW"), Number())
        ' Cancelling the WARNING box must leave the meter unzeroed. The box's text mentions
        ' resetting the ADC.
        Assert.Contains("reset ADC", Press(W.MeasureTab, W.ZeroADCBTN, Answer("WARNING", "Cancel")))
        Assert.False(Meter.Zeroed)
        Dim confirm = Answer("WARNING", "OK")
        ' The click is posted with BeginInvoke inside OnForm, so OnForm returns at once. The test
        ' thread stays free while the WARNING box and the zeroing form are up, and `confirm`
        ' answers OK.
        OnForm(W, Sub() W.BeginInvoke(Sub() W.ZeroADCBTN.PerformClick()))
        Assert.Contains("reset ADC", confirm.Result)
        ' Zeroing shows a ZeroingForm with Label1 visible, which must then go away before the
        ' meter counts as zeroed.
        Assert.True(Until(Function() Application.OpenForms.OfType(Of ZeroingForm)().Any(Function(f) f.Visible AndAlso f.Label1.Visible)))
        Assert.True(Until(Function() Not Application.OpenForms.OfType(Of ZeroingForm)().Any(Function(f) f.Visible)))
        Assert.True(Meter.Zeroed)
        Assert.True(Reads(500, "mW"), Number())

        Click(W.OffSetCHKBX)
        ' The offset takes the current 500 mW as zero.
        Assert.True(Reads(0, "mW"), Number())
        Assert.True(OnForm(W, Function() Shown(Of DisplayNumber)().OffSetValLBL.Visible))
        Meter.Power = 0.6
        ' At 0.6 W the reading is 600 − 500 = 100 mW.
        Assert.True(Reads(100, "mW"), Number())
        Click(W.Range1)
        ' The offset stays in force when the range changes: 0.1 W on the 100 W range.
        Assert.True(Reads(0.1, "W"), Number())
        Click(W.OffSetCHKBX)
        ' Unticking the offset shows the full 0.6 W and hides the offset label.
        Assert.True(Reads(0.6, "W"), Number())
        Assert.False(OnForm(W, Function() Shown(Of DisplayNumber)().OffSetValLBL.Visible))
    End Sub

    <Fact>
    Public Sub ProcessLimitsShowOnTheNumberAndTheGraph()
        Dim n = Shown(Of DisplayNumber)()
        ' The limits are entered before being switched on: 400 to 600 around the 500 mW reading.
        Enter(W.LimitsMaxTXT, "600")
        Enter(W.LimitsMINTXT, "400")
        Click(W.SetLimitsCHBX)
        Assert.True(OnForm(W, Function() n.ProcessMaxLine.Visible AndAlso n.ProcessMinLine.Visible))
        ' Inside the limits, the number is not red.
        Assert.True(Until(Function() OnForm(W, Function() n.NumericValueLBL.ForeColor <> Drawing.Color.Red)))
        Enter(W.LimitsMaxTXT, "450")
        ' A maximum of 450 puts 500 mW above it, so the number turns red. The graph takes the same
        ' limit.
        Assert.True(Until(Function() OnForm(W, Function() n.NumericValueLBL.ForeColor = Drawing.Color.Red)))
        Assert.Equal(450.0, OnForm(W, Function() Shown(Of Graph)().ProcessLimitMax))
        ' Max not above min: nothing changes.
        Enter(W.LimitsMaxTXT, "300")
        ' A maximum of 300 is below the minimum of 400, so the graph keeps 450.
        Assert.Equal(450.0, OnForm(W, Function() Shown(Of Graph)().ProcessLimitMax))
        Click(W.SetLimitsCHBX) ' with max not above min: unticking still turns them off
        Assert.False(OnForm(W, Function() n.ProcessMaxLine.Visible OrElse n.ProcessMinLine.Visible))
        ' With the limits off, the number loses its red colour again.
        Assert.True(Until(Function() OnForm(W, Function() n.NumericValueLBL.ForeColor <> Drawing.Color.Red)))
    End Sub

    <Fact>
    Public Sub StatisticsSavedToAFileWhileTheLabelBlinks()
        Dim file = NewFile(".txt")
        Assert.True(Reads(500, "mW"), Number())
        OnForm(W, Sub()
                      W.MainTabCTRL.SelectedTab = W.StatLogTab
                      ' In statistics mode 0 the save button is disabled. Mode 1 enables saving.
                      W.StatModeCMB.SelectedIndex = 0
                  End Sub)
        Assert.False(OnForm(W, Function() W.StatSaveBTN.Enabled))
        OnForm(W, Sub() W.StatModeCMB.SelectedIndex = 1)
        Enter(W.StatHoursTXT, "0")
        Enter(W.StatMinTXT, "0")
        Enter(W.StatSecTXT, "62")
        ' Typing 62 seconds is carried into the minutes field: 1 minute and 2 seconds, shown as 01
        ' and 02.
        Assert.Equal("01|02", OnForm(W, Function() W.StatMinTXT.Text & "|" & W.StatSecTXT.Text))
        ' The period is set to one second for a short save.
        Enter(W.StatMinTXT, "00")
        Enter(W.StatSecTXT, "01")
        Press(W.StatLogTab, W.ResetStatBTN)
        ' The save dialog is answered with the temp file name.
        Press(W.StatLogTab, W.StatSaveBTN, Answer("Save", "Save", file))
        Assert.True(OnForm(W, Function() W.StatSaveBTN.Text = "STOP" AndAlso W.StatSavingLBL.Visible AndAlso Not W.StatSecTXT.Enabled))
        Dim colour = OnForm(W, Function() W.StatSavingLBL.BackColor)
        ' The saving label blinks, so its background colour must change within the wait given.
        Assert.True(Until(Function() OnForm(W, Function() W.StatSavingLBL.BackColor) <> colour, 5))
        Thread.Sleep(2500)
        ' Pressing the same button again stops saving and gives the fields back.
        Press(W.StatLogTab, W.StatSaveBTN)
        Assert.True(OnForm(W, Function() W.StatSaveBTN.Text = "SAVE..." AndAlso Not W.StatSavingLBL.Visible AndAlso W.StatSecTXT.Enabled))
        Dim lines = IO.File.ReadAllLines(file)
        ' The file's second line holds the head, its serial and the wavelength, separated by tabs.
        Assert.Equal("PM10D20U" & vbTab & "510001" & vbTab & "1064nm", lines(1))
        Assert.True(lines.Length > 4, String.Join(vbLf, lines))
        Dim row = lines(4).Split(vbTab(0))
        ' Row 4 holds statistics rows. Columns 3 and 4 must both be within 0.2 % of 500 for the
        ' constant source.
        Assert.True(Near(row(3), 500) AndAlso Near(row(4), 500), lines(4))
    End Sub

    <Fact>
    Public Sub ATimedLogStopsByItselfAndLoadsBack()
        Dim file = NewFile(".txt")
        OnForm(W, Sub() W.MainTabCTRL.SelectedTab = W.StatLogTab)
        ' What the code checks in the fields.
        Dim tooShort = Answer("ERROR", "OK")
        ' Each Answer task is started before its Enter, because the error box opens inside Enter's
        ' own call. A sampling time of 0.1 s is below the 0.25 s minimum.
        Enter(W.LogSecondsTXT, "0.1")
        Assert.Contains("0.25 s", tooShort.Result)
        Enter(W.LogSecondsTXT, "1")
        Dim tooLong = Answer("ERROR", "OK")
        ' 200 minutes is over the two-hour limit.
        Enter(W.LogMinutesTXT, "200")
        Assert.Contains("2 hrs", tooLong.Result)
        Dim blank = Answer("ERROR", "OK")
        ' An empty minutes field is refused as incomplete.
        Enter(W.LogMinutesTXT, "")
        Assert.Contains("complete all sampling rate fields", blank.Result)
        Enter(W.LogMinutesTXT, "00")
        Enter(W.LogSecondsTXT, "0.25")
        Click(W.LogTimedCHBX)
        ' The first click may have turned the timed box off, so it is clicked again only when
        ' unticked.
        If Not OnForm(W, Function() W.LogTimedCHBX.Checked) Then Click(W.LogTimedCHBX)
        Enter(W.TDLogHoursTXT, "00")
        Enter(W.TDLogMinutesTXT, "00")
        Enter(W.TDLogSecondsTXT, "0")
        ' A timed length of zero seconds is shorter than the 0.25 s sampling rate and is refused.
        Assert.Contains("smaller then sampling rate", Press(W.StatLogTab, W.SaveLogBTN, Answer("ERROR!", "OK")))
        Enter(W.TDLogSecondsTXT, "2")
        ' Two seconds at 0.25 s per sample gives the 8 to 10 samples checked when the file is
        ' loaded back.
        Press(W.StatLogTab, W.SaveLogBTN, Answer("Save", "Save", file))
        Assert.True(OnForm(W, Function() W.SaveLogBTN.Text = "STOP" AndAlso W.LogSavingLBL.Visible AndAlso Not W.LogSecondsTXT.Enabled))
        ' The timed log stops by itself. No button press happens here, only the wait given.
        Assert.True(Until(Function() OnForm(W, Function() W.SaveLogBTN.Text = "SAVE..." AndAlso Not W.LogSavingLBL.Visible), 10))
        ' When the timed log ends, the graph is left frozen. Unfreezing it keeps the frozen graph
        ' out of the tests that follow.
        Assert.True(OnForm(W, Function() Shown(Of Graph)().Freeze_CHBX.Checked))
        OnForm(W, Sub() Shown(Of Graph)().Freeze_CHBX.Checked = False)
        Click(W.LogTimedCHBX)

        Press(W.StatLogTab, W.LoadLoggedDataBTN, Answer("Open", "Open", file))
        ' The loaded log opens in its own LoadDataLogForm window, which Window(Of) waits for.
        Dim viewer = Window(Of LoadDataLogForm)(20)
        Assert.True(Until(Function() OnForm(viewer, Function() viewer.HeadLBL.Text & " " & viewer.SerialLBL.Text & " " & viewer.WavelengthLBL.Text) = "PM10D20U 510001 1064nm"))
        ' The sample count is read from the viewer's label and must fall between 8 and 10
        ' inclusive.
        Assert.InRange(CInt(OnForm(viewer, Function() viewer.NumSamplesLBL.Text)), 8, 10)
        OnForm(viewer, Sub() viewer.Close())
    End Sub

    <Fact>
    Public Sub ScaleFactorDecimalsAverageAndBeamArea()
        OnForm(W, Sub() W.MainTabCTRL.SelectedTab = W.AdvancedTab)
        Enter(W.MulFactorTXT, "2")
        ' A scale factor of 2 doubles the 500 mW reading to 1000 mW.
        Assert.True(Reads(1000, "mW"), Number())
        Assert.Equal("Scale Factor = 2", OnForm(W, Function() W.MulFactorLBL.Text))
        Dim refused = Answer("ERROR", "OK")
        ' A factor of 0 is refused with an error, and the factor is then put back to 1.
        Enter(W.MulFactorTXT, "0")
        Assert.Contains("greater than 0", refused.Result)
        Enter(W.MulFactorTXT, "1")
        Assert.True(Reads(500, "mW"), Number())

        Click(W.Range1)
        Assert.True(Reads(0.5, "W"), Number())
        Press(W.AdvancedTab, W.MoreDecimalsBTN)
        ' One more decimal gives four decimals, as in "0.50dd W".
        Assert.True(Until(Function() Text.RegularExpressions.Regex.IsMatch(Number(), "^0\.50\d\d W$")), Number())
        ' Two fewer decimals leave two, "0.50 W". The last MoreDecimals press brings the count
        ' back to what it was at the start, since the window is shared.
        Press(W.AdvancedTab, W.LessDecimalBTN)
        Press(W.AdvancedTab, W.LessDecimalBTN)
        Assert.True(Until(Function() Text.RegularExpressions.Regex.IsMatch(Number(), "^0\.50 W$")), Number())
        Press(W.AdvancedTab, W.MoreDecimalsBTN)
        Click(W.RangeAuto)

        ' A 1-second average shows on its label without moving the reading.
        Enter(W.AverageTXT, "1")
        Assert.True(OnForm(W, Function() W.AverageLBL.Visible AndAlso W.AverageLBL.Text = "Average: 1 s"))
        Assert.True(Reads(500, "mW"), Number())
        Dim outOfRange = Answer("ERROR!", "OK")
        Enter(W.AverageTXT, "100")
        Assert.Contains("between 0.2s and 99s", outOfRange.Result)
        ' An average of 0 turns averaging off and hides the label.
        Enter(W.AverageTXT, "0")
        Assert.False(OnForm(W, Function() W.AverageLBL.Visible))

        ' 10 mm across: 0.7854 cm2.
        Click(W.BeamCircularCHBX)
        ' Set without Enter: the area field is already updated when the next line reads it. A 10
        ' mm diameter gives π × 0.5² cm² = 0.7854 cm².
        OnForm(W, Sub() W.BeamCircDiamTXT.Text = "10")
        Assert.Equal("0.7854", OnForm(W, Function() W.BeamAreaTXT.Text))
        ' The density is 500 / 0.7854 ≈ 636.6 mW/cm2.
        Assert.True(Reads(500 / 0.7854, "mW/cm2"), Number())
        Dim tooWide = Answer("ERROR", "OK")
        ' A 500 mm diameter is outside the 0.02 to 198 mm range and brings up an error.
        OnForm(W, Sub() W.BeamCircDiamTXT.Text = "500")
        Assert.Contains("between 0.02mm and 198mm", tooWide.Result)
        ' 10 mm by 5 mm: 0.5 cm2.
        Click(W.BeamRectCHBX)
        ' 10 mm by 5 mm is 0.5 cm², so 500 mW gives 1000 mW/cm2.
        OnForm(W, Sub()
                      W.BeamRectWidthTXT.Text = "10"
                      W.BeamRectLengthTXT.Text = "5"
                  End Sub)
        ' Ticking the rectangular beam unticks the circular one.
        Assert.False(OnForm(W, Function() W.BeamCircularCHBX.Checked))
        Assert.True(Reads(1000, "mW/cm2"), Number())
        ' Unticking the rectangle puts the reading back in plain mW.
        Click(W.BeamRectCHBX)
        Assert.True(Reads(500, "mW"), Number())
    End Sub

    <Fact>
    Public Sub EepromViewBehindItsPasswordAndScreenShot()
        Assert.True(OnForm(W, Function() W.EEPROMBTN.Enabled))
        ' Cancelling the password prompt must not open the EEPROM view. No task waits for one yet.
        Press(W.ExtrasTab, W.EEPROMBTN, Answer("EEPROM Password", "Cancel"))
        ' A separate task waits for the EEPROM view, reads its sensitivity and closes it, because
        ' the view opens inside the button press.
        Dim grid = Tasks.Task.Run(Function()
                                      Dim view As EEPROMForm = Nothing
                                      Assert.True(Until(Function()
                                                            view = Application.OpenForms.OfType(Of EEPROMForm)().FirstOrDefault(Function(f) f.Visible)
                                                            Return view IsNot Nothing
                                                        End Function))
                                      Return OnForm(view, Function()
                                                              ' The view's EEPROM object is cast to Plus2EEPROMOLD
                                                              ' to read its WSENS value.
                                                              Dim shown = CType(view.EEPROM, Plus2EEPROMOLD).WSENS
                                                              view.Close()
                                                              Return shown
                                                          End Function)
                                  End Function)
        Press(W.ExtrasTab, W.EEPROMBTN, Answer("EEPROM Password", "OK"))
        ' The value shown must match the meter's stored sensitivity of 5.8275.
        Assert.Equal(5.8275, grid.Result)

        Dim file = NewFile(".bmp")
        Press(W.StatLogTab, W.ScreenShotBTN, Answer("Save", "Save", file))
        ' A file over 1000 bytes shows the screenshot actually held image data.
        Assert.True(IO.File.Exists(file) AndAlso New FileInfo(file).Length > 1000)
    End Sub
End Class

' Opening, closing and losing the meter, each with a program of its own.
Public Class Plus2FORMOLDOpenCloseTests
    Inherits OldPlus2User

    ''' <summary>
    ''' Searches all nested controls and takes the first match. Each name is expected to exist.
    ''' </summary>
    Private Shared Function Label(start As StartForm, name As String) As Control
        Return start.Controls.Find(name, True)(0)
    End Function

    ' Ticks the meter's panel and presses CONNECT, as a user does (two meters: none is pre-ticked).
    Private Shared Sub Tick(start As StartForm, serial As String)
        ' Two meters are plugged in, so the panel is only ticked once StartForm has found both.
        Assert.True(Until(Function() OnForm(start, Function() start.SensorFoundLBL.Text) = "Sensors found: 2"))
        ' Ticks the panel's "Connect{n}CHBX" box, where n is the panel number that lists this
        ' serial.
        Click(Label(start, "Connect" & PanelOf(start, serial) & "CHBX"))
        OnForm(start, Sub() start.ConnectBTN.PerformClick())
    End Sub

    Private Shared Function Open(start As StartForm, serial As String) As Plus2FORMOLD
        Tick(start, serial)
        Dim w = Window(Of Plus2FORMOLD)()
        ' As in the fixture, the window counts as open once its tabs are enabled.
        Assert.True(Until(Function() OnForm(w, Function() w.MainTabCTRL.Enabled), 60))
        Return w
    End Function

    ' Opening: title, EEPROM bar, tabs, reading, this head's saved settings; closing saves them,
    ' frees the panel (another meter keeps StartForm open); an activated window highlights its panel.
    <Fact>
    Public Sub OpensWithTheSavedSettingsAndClosingSavesThemAndFreesThePanel()
        Dim meter = Plug("Plus2", "FTOLD2", "PM10D20U", "510002", "03")
        Dim other = Plug("Plus2", "FTOLD3", "PM30D25U", "510003", "07")
        meter.Zeroed = True
        meter.Power = 0.5
        Dim start = StartProgram()
        Try
            Dim w = Open(start, "FTOLD2")
            Dim n = PanelOf(start, "FTOLD2")
            ' The title holds the head name and serial, separated by two spaces.
            Assert.Equal("ORION - Sensor Name: PM10D20U  Sensor Serial Number: 510002", OnForm(w, Function() w.Text))
            ' The EEPROM progress bar ends hidden and at 100 once reading is done.
            Assert.True(OnForm(w, Function() Not w.ReadingEEPROMProgBar.Visible AndAlso w.ReadingEEPROMProgBar.Value = 100))
            Assert.True(Until(Function() OnForm(w, Function() w.SplitContainer1.Panel2.Controls.OfType(Of DisplayNumber)().Single().MeasureLBL.Text) = "mW"))
            ' Activating the device window makes StartForm colour that device's panel
            ' LightSteelBlue.
            OnForm(w, Sub() w.Activate())
            Assert.True(Until(Function() OnForm(start, Function() Label(start, "Device" & n & "Panel").BackColor = Drawing.Color.LightSteelBlue)))

            ' These changes are what the reopened window must restore: trend, the Advanced tab,
            ' natural response and 07 seconds.
            Click(w.TrendCHKBX)
            OnForm(w, Sub() w.MainTabCTRL.SelectedTab = w.AdvancedTab)
            Click(w.AccNaturalCHBX)
            Enter(w.StatSecTXT, "07")
            OnForm(w, Sub() w.Close())
            ' Closing the window enables the panel's Connect box again and hides its Connected
            ' label.
            Assert.True(Until(Function() OnForm(start, Function() Label(start, "Connect" & n & "CHBX").Enabled AndAlso Not Label(start, "Connected" & n & "LBL").Visible)))
            Quit(start)

            ' A second StartProgram after Quit checks that the settings survive a restart.
            start = StartProgram()
            w = Open(start, "FTOLD2")
            Assert.True(OnForm(w, Function() w.TrendCHKBX.Checked AndAlso w.MainTabCTRL.SelectedTab Is w.AdvancedTab AndAlso w.StatSecTXT.Text = "07"))
            ' The saved natural response time reaches the meter again on opening, turning Fast
            ' off.
            Assert.True(Until(Function() Not meter.Fast))
            Assert.Equal("Response Time: NATURAL", OnForm(w, Function() w.AccStatusLBL.Text))
            ' Puts this head's saved settings to accelerated response, number display and 05
            ' before closing. Closing then saves these values.
            Click(w.AccAccCHBX)
            Click(w.NumberCHKBX)
            Enter(w.StatSecTXT, "05")
            OnForm(w, Sub() w.Close())
        Finally
            ' Runs whether the test passed or failed, so no window, program or meter from this
            ' test is left behind.
            Shutdown(start, meter, other)
        End Try
    End Sub

    ' The head removed while measuring: the reader's message, the window closes, StartForm shows NO
    ' HEAD. Then the meter unplugged: the window closes and StartForm clears its panel.
    <Fact>
    Public Sub AHeadRemovedOrTheMeterUnpluggedClosesTheWindow()
        Dim meter = Plug("Plus2", "FTOLD4", "PM10D20U", "510004", "03")
        Dim other = Plug("Plus2", "FTOLD5", "PM30D25U", "510005", "07")
        Dim start = StartProgram()
        Try
            Dim w = Open(start, "FTOLD4")
            Dim n = PanelOf(start, "FTOLD4")
            ' The answer task starts before the head is removed. The window's dialog title is
            ' matched exactly as it is spelled.
            Dim warning = Answer("CRTICAL ERROR", "OK")
            meter.HeadIn = False
            Assert.Contains("Sensor head has been disconnected", warning.Result)
            ' Once the message is answered, the device window closes and is disposed.
            Assert.True(Until(Function() w.IsDisposed))
            Assert.True(Until(Function() OnForm(start, Function() Label(start, "Sensor" & n & "FamilyLBL").Text) = "NO HEAD"))
            meter.HeadIn = True
            ' Putting the head back makes the panel show the head family again.
            Assert.True(Until(Function() OnForm(start, Function() Label(start, "Sensor" & n & "FamilyLBL").Text) = "PM10-20D-HP-USB"))
            Quit(start)

            start = StartProgram()
            w = Open(start, "FTOLD4")
            ' Stopping the meter is the same as unplugging it: the window closes and StartForm
            ' counts one sensor.
            meter.Stop()
            Assert.True(Until(Function() w.IsDisposed))
            Assert.True(Until(Function() OnForm(start, Function() start.SensorFoundLBL.Text) = "Sensors found: 1"))
        Finally
            Shutdown(start, meter, other)
        End Try
    End Sub

    ' A meter whose head is out at CONNECT: the window tells and closes, its message loop ends (no
    ' exception ends it), its panel is free again.
    <Fact>
    Public Sub AMeterThatFailsTheOpeningIsReported()
        Dim meter = Plug("Plus2", "FTOLD6", "PM10D20U", "510006", "03")
        Dim other = Plug("Plus2", "FTOLD7", "PM30D25U", "510007", "07")
        Dim start = StartProgram()
        Try
            Assert.True(Until(Function() OnForm(start, Function() start.SensorFoundLBL.Text) = "Sensors found: 2"))
            Dim n = PanelOf(start, "FTOLD6")
            ' The head is removed before CONNECT, so the opening itself fails.
            meter.HeadIn = False
            ' The answer task is given 60 seconds, because the COM ERROR box comes only after the
            ' failed opening.
            Dim failure = Answer("COM ERROR!", "OK", seconds:=60)
            Tick(start, "FTOLD6")
            Assert.Contains("Critical Error in communication", failure.Result)
            ' The failed window's message loop must end, as checked by WindowLoopEnded.
            Assert.True(WindowLoopEnded(start))
            ' The failed panel ends up free again: its Connect box is enabled and its Connected
            ' label hidden.
            Assert.True(Until(Function() OnForm(start, Function() Label(start, "Connect" & n & "CHBX").Enabled AndAlso Not Label(start, "Connected" & n & "LBL").Visible)))
        Finally
            Shutdown(start, meter, other)
        End Try
    End Sub
End Class
