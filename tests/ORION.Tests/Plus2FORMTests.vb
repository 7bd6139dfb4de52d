Imports System.Reflection
Imports System.Drawing
Imports ORION
Imports ORION.Tests.WindowUser

' Plus2FORM, the Plus2 meter's window, as StartForm opens it for a simulated Plus2 meter (thermal
' head, firmware 07): one window shared by the jobs a user does in it one after the other.
Public Class Plus2Window
    Implements IDisposable
    Public ReadOnly Meter As MeterSim.Meter = Plug("Plus2", "FTP2W1", "PM10D20U", "246802", "07")
    Public ReadOnly Start As StartForm
    Public ReadOnly W As Plus2FORM

    Public Sub New()
        ' The meter starts zeroed at 0.5 W, so every test can expect 500 mW at scale 1 and 1064
        ' nm. Without Zeroed the same power reads 502 mW, as ZeroAdcAfterConfirmationAndOffset
        ' shows.
        Meter.Zeroed = True
        Meter.Power = 0.5
        Start = StartProgram()
        ' StartProgram is called only after the meter is plugged and set, so StartForm finds it.
        ' CONNECT is pressed only once it is enabled.
        Assert.True(Until(Function() OnForm(Start, Function() Start.ConnectBTN.Enabled)), "CONNECT enabled")
        Connect(Start, 1)
        W = Window(Of Plus2FORM)()
        ' The tabs stay disabled until the window has finished its first exchange with the meter.
        ' This gets the longer timeout of 60 passed to Until.
        Assert.True(Until(Function() OnForm(W, Function() W.MainTabCTRL.Enabled), 60), "tabs enabled")
    End Sub

    ''' <summary>
    ''' The window is closed on its own thread first, then the program quits. The meter is stopped
    ''' last, because stopping it under an open window raises "Communication with device lost" (see
    ''' AnUnpluggedMeterIsReportedAndTheWindowCloses).
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Not W.IsDisposed Then OnForm(W, Sub() W.Close())
        Quit(Start)
        Meter.Stop()
    End Sub
End Class

' Acting on a device window as a user does, on the window's own thread.
Public NotInheritable Class WindowUser
    ' A click: buttons and check boxes alike (a check box has no PerformClick).
    Public Shared Sub Press(w As Form, c As Control)
        ' Unlike ClickLater, this waits on OnForm for the click's handler to finish. A handler
        ' that opens a modal box would therefore keep it waiting.
        OnForm(w, Sub() Click(c))
    End Sub

    ' A click whose handler shows a modal window: returns at once.
    Public Shared Sub ClickLater(w As Form, c As Control)
        ' BeginInvoke queues the call on the window's thread and returns before the handler runs.
        ' This leaves the caller free to answer the modal box through an Answer set up beforehand.
        ' Control.OnClick is protected, hence the NonPublic lookup.
        w.BeginInvoke(Sub() GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {EventArgs.Empty}))
    End Sub

    ' Types text into a box (replacing it) and presses Enter.
    Public Shared Sub Type(w As Form, box As TextBox, text As String)
        OnForm(w, Sub()
                      ' Setting Text raises TextChanged first. Handlers that act only on Enter
                      ' then see the new text.
                      box.Text = text
                      ' OnKeyPress is protected and is reached by reflection. ChrW(13) is the
                      ' Enter key, so handlers that validate on Enter run, and they run even for
                      ' empty text.
                      GetType(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(box, {New KeyPressEventArgs(ChrW(13))})
                  End Sub)
    End Sub

    ' A window's own part (its displays, reader, wavelength picker).
    Public Shared Function Part(Of T)(w As Form, name As String) As T
        ' Reads a non-public instance field of the window's runtime type by its exact name. If no
        ' field has that name, GetField returns Nothing and GetValue fails with an exception.
        Return CType(w.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(w), T)
    End Function
End Class

''' <summary>
''' xUnit runs the classes of one collection one at a time, so these window tests never run
''' alongside Plus2FORMLifeTests, which open their own StartForm and windows.
''' </summary>
<Collection("Forms")>
Public Class Plus2FORMTests
    Implements IClassFixture(Of Plus2Window)
    Private ReadOnly Meter As MeterSim.Meter
    Private ReadOnly W As Plus2FORM

    ''' <summary>
    ''' xUnit builds a new instance for every Fact but shares the Plus2Window fixture. This
    ''' constructor puts the shared window back to a known state, so the tests do not depend on
    ''' their order. Range and response time are not reset here, so each test that changes the range
    ''' sets auto again.
    ''' </summary>
    Public Sub New(session As Plus2Window)
        Meter = session.Meter
        W = session.W
        ' Each job starts from scale 1, the number display and 1064 nm.
        Type(W, W.MulFactorTXT, "1")
        Press(W, W.NumberCHKBX)
        PickUserWavelength(1, "1064")
        ' Earlier tests leave other powers (0.6 or 0.7 W) or the meter unzeroed, and these lines
        ' undo that.
        Meter.Power = 0.5
        Meter.Zeroed = True
    End Sub

    Private Function Shown() As String
        ' Both labels are read on the window's thread. Their texts are joined with a space into a
        ' string such as "500.00 mW".
        Return OnForm(W, Function()
                             Dim n = Part(Of DisplayNumber)(W, "Number")
                             Return n.NumericValueLBL.Text & " " & n.MeasureLBL.Text
                         End Function)
    End Function

    ' The number settles on `value` (±tol) in `unit`.
    Private Function Reads(value As Double, unit As String, Optional tol As Double = 0.002) As Boolean
        ' Polls Shown for up to 30 until the unit suffix matches and Val, which stops at the
        ' space, is within tol×|value|+0.0015. For 500 mW with the default tol the band is
        ' ±1.0015, so 499.0 to 501.0. For 0 only ±0.0015 remains. Shown is read twice, so the two
        ' checks may see different updates.
        Return Until(Function() Shown().EndsWith(" " & unit) AndAlso Math.Abs(Val(Shown()) - value) <= tol * Math.Abs(value) + 0.0015, 30)
    End Function

    ' Types a user wavelength in the picker beside its slot's Edit button, then picks it.
    Private Sub PickUserWavelength(slot As Integer, nm As String)
        Dim picker = Part(Of LambdaEdit)(W, "EditLambdaForm")
        ' The selector is shown modally, so ClickLater is used and the picker's visibility is
        ' polled instead.
        ClickLater(W, W.SelectLambdaBTN)
        Assert.True(Until(Function() OnForm(picker, Function() picker.Visible)), "wavelength picker shown")
        ' The text is set directly, with no Enter. The slot's Edit button takes it from the box.
        OnForm(picker, Sub() picker.UserLambdaTXT.Text = nm)
        ' Controls.Find searches nested controls (True) by name. An unknown slot number gives an
        ' empty array, and indexing it throws.
        Press(picker, picker.Controls.Find("EditUserLambdaBTN" & slot, True)(0))
        Press(picker, picker.Controls.Find("UserLambdaBTN" & slot, True)(0))
        ' The window's label joins the number and "nm" with no space, for example "1064nm".
        Assert.True(Until(Function() OnForm(W, Function() W.LambdaLBL.Text) = nm & "nm"), "wavelength chosen")
    End Sub

    <Fact>
    Public Sub OpeningShowsTheHeadTheEepromTablesAndMeasures()
        ' The title carries the head name and serial given to Plug in Plus2Window.
        Assert.Equal("ORION      Sensor Name: PM10D20U     Sensor Serial Number: 246802", OnForm(W, Function() W.Text))
        ' Both the EEPROM progress bar and its label must be hidden once the tabs are enabled.
        Assert.False(OnForm(W, Function() W.ReadingEEPROMProgBar.Visible Or W.ReadingEEPROMLBL.Visible))
        ' Wavelength table: interpolation 200-2100 nm, the rows after it as fixed buttons
        Dim picker = Part(Of LambdaEdit)(W, "EditLambdaForm")
        ' The picker is filled from the EEPROM when the window opens, so its labels can be read
        ' without showing it.
        Assert.Equal("Edit Lambda from 200nm to 2100nm|2940|10600", OnForm(W, Function() picker.EditLambdaLBL.Text & "|" & picker.FixedLambdaBTN1.Text & "|" & picker.FixedLambdaBTN2.Text))
        ' Ranges from the full scale, auto range chosen by the EEPROM
        Assert.Equal("100 W|10 W|1000 mW|True", OnForm(W, Function() W.Range1.Text & "|" & W.Range10.Text & "|" & W.Range100.Text & "|" & W.RangeAuto.Checked))
        Assert.Equal("15/09/2027", OnForm(W, Function() W.CalDueLBL.Text))
        ' 0.5 W at scale 1 and 1064 nm on auto range reads as 500 mW.
        Assert.True(Reads(500, "mW"), Shown())
    End Sub
    <Fact>
    Public Sub LiveReadingInEachDisplayWithThermometerOverflowAndCool()
        Assert.True(Reads(500, "mW"), Shown())
        Dim graph = Part(Of Graph)(W, "TrendGraph")
        Press(W, W.TrendCHKBX)
        ' Freeze is cleared first, because a stopped timed log leaves it checked (see
        ' DataLoggingTimedRunStopsByItselfAndOpensInTheViewer) and a frozen chart adds no points.
        OnForm(W, Sub() graph.Freeze_CHBX.Checked = False)
        Press(W, graph.AUTOSIZING_CHBX)
        ' The count is taken before waiting, so only points added from now on count toward the
        ' more-than-five check.
        Dim points = OnForm(W, Function() graph.Chart1.Series(0).Points.Count)
        Assert.True(Until(Function() OnForm(W, Function() graph.Visible AndAlso graph.Chart1.Series(0).Points.Count > points + 5)), "trend points added")
        Assert.True(Until(Function() OnForm(W, Function() Val(Part(Of NumberForGraph)(W, "Graphnumber").NumValueLBL.Text)) = 500), "trend number shows 500")
        ' The needle, and its tuning on the present reading
        Dim needle = Part(Of NeedleGraph)(W, "NeedleGraph1")
        Press(W, W.NeedleCHKBX)
        ' The display check boxes are exclusive: choosing the needle must hide the trend graph.
        Assert.True(Until(Function() OnForm(W, Function() needle.Visible AndAlso Not graph.Visible AndAlso Val(needle.NumberLBL.Text) = 500)), "needle shows 500")
        ' StartBTN toggles tuning. The first press starts it, and the second, after ResetBTN,
        ' stops it with the maximum cleared to "------".
        Press(W, needle.StartBTN)
        Assert.True(OnForm(W, Function() needle.TuninginprogressLBL.Visible AndAlso needle.StartBTN.Text = "STOP TUNING"))
        Press(W, needle.ResetBTN)
        Press(W, needle.StartBTN)
        Assert.True(OnForm(W, Function() Not needle.TuninginprogressLBL.Visible AndAlso needle.MaxLBL.Text = "------"))
        Press(W, W.NumberCHKBX)
        Assert.True(OnForm(W, Function() Not needle.Visible))
        ' 25.3 °C is the temperature the simulated meter reports until a test changes it. It is
        ' put back after the hot-head check.
        Assert.Equal("T 25.3 °C", OnForm(W, Function() Part(Of StatisticsCTRL)(W, "StatisticsCTRL1").TemperatureLBL.Text))
        ' 5 W is too much for the fixed x100 range
        Press(W, W.Range100)
        ' Range100 has a full scale of 1000 mW, so 5 W overflows. The number shows dashes, and the
        ' statistics panel shows its overflow label.
        Meter.Power = 5
        Assert.True(Until(Function() Shown().StartsWith("-----") AndAlso OnForm(W, Function() Part(Of StatisticsCTRL)(W, "StatisticsCTRL1").OverflowLBL.Visible)), "overflow shown")
        Meter.Power = 0.5
        Assert.True(Reads(500, "mW"), Shown())
        Press(W, W.RangeAuto)
        ' A hot head asks to be cooled
        Meter.Temperature = 80
        Assert.True(Until(Function() OnForm(W, Function() W.PanelCOOL.Visible AndAlso W.COOL_LBL.Text = "COOL HEAD!")), "COOL HEAD! shown")
        Meter.Temperature = 25.3
        Assert.True(Until(Function() Not OnForm(W, Function() W.PanelCOOL.Visible)), "COOL HEAD! gone")
        Assert.True(Reads(500, "mW"), Shown())
    End Sub

    <Fact>
    Public Sub RangesMeasurementModesAndResponseTime()
        Press(W, W.Range1)
        ' On the 100 W and 10 W ranges the same 0.5 W is shown in W. Only the 1000 mW range shows
        ' mW.
        Assert.True(Reads(0.5, "W"), Shown())
        Assert.Equal("True|False|False|False", OnForm(W, Function() String.Join("|", W.Range1.Checked, W.Range10.Checked, W.Range100.Checked, W.RangeAuto.Checked)))
        Press(W, W.Range10)
        Assert.True(Reads(0.5, "W"), Shown())
        Press(W, W.Range100)
        Assert.True(Reads(500, "mW"), Shown())
        Press(W, W.RangeAuto)
        Meter.Power = 5
        Assert.True(Reads(5, "W"), Shown())
        ' Energy: one value per pulse, on the number and the pulse chart
        Meter.Power = 0
        Press(W, W.EnergyCHBX)
        Dim chart = Part(Of EnergyFitGraph)(W, "EnergyFitChart")
        Dim pulses = OnForm(W, Function() chart.Chart1.Series(0).Points.Count)
        ' The LED turning lime is taken as the window being ready for a pulse.
        Assert.True(Until(Function() Shown().EndsWith(" J") AndAlso OnForm(W, Function() Part(Of DisplayNumber)(W, "Number").EnergyLed1.BackColor = Color.Lime)), "energy in J, LED lit")
        Meter.Pulse(1.0)
        ' A tolerance of 0.03 allows ±0.0315 J around 1 J.
        Assert.True(Reads(1.0, "J", 0.03), Shown())
        ' Exactly one chart point is added for the one pulse.
        Assert.Equal(pulses + 1, OnForm(W, Function() chart.Chart1.Series(0).Points.Count))
        ' FIT (its box is hidden here): the mean power after the trigger, accelerated
        Press(W, W.FitCHBX)
        ' In FIT the natural response option is disabled and the statistics modes drop to 2.
        ' Returning to Power brings back 4.
        Assert.True(OnForm(W, Function() Not W.AccNaturalCHBX.Enabled AndAlso W.StatModeCMB.Items.Count = 2))
        Thread.Sleep(1000)
        Meter.Power = 0.5
        Assert.True(Reads(0.5, "W", 0.02), Shown())
        ' After the FIT value arrives the LED is red, where it was lime while waiting.
        Assert.Equal(Color.Red, OnForm(W, Function() Part(Of DisplayNumber)(W, "Number").EnergyLed1.BackColor))
        Press(W, W.PowerCHBX)
        Assert.True(OnForm(W, Function() W.AccNaturalCHBX.Enabled AndAlso W.StatModeCMB.Items.Count = 4 AndAlso Not Part(Of DisplayNumber)(W, "Number").EnergyLed1.Visible))
        Assert.True(Reads(500, "mW"), Shown())
        ' Response time: the meter is told, the reading goes on
        Press(W, W.AccNaturalCHBX)
        ' Each response-time box sends the choice to the meter, seen here through Meter.Fast. The
        ' test ends on accelerated.
        Assert.False(Meter.Fast)
        Assert.Equal("Response Time: NATURAL", OnForm(W, Function() W.AccStatusLBL.Text))
        Meter.Power = 0.4
        Assert.True(Reads(400, "mW"), Shown())
        Press(W, W.AccAccCHBX)
        Assert.True(Meter.Fast)
        Assert.Equal("Response Time: ACCELERATED", OnForm(W, Function() W.AccStatusLBL.Text))
        Meter.Power = 0.5
        Assert.True(Reads(500, "mW"), Shown())
    End Sub

    <Fact>
    Public Sub AFixedOrUserWavelengthCorrectsTheReading()
        Dim picker = Part(Of LambdaEdit)(W, "EditLambdaForm")
        ClickLater(W, W.SelectLambdaBTN)
        Assert.True(Until(Function() OnForm(picker, Function() picker.Visible)), "wavelength picker shown")
        Press(picker, picker.FixedLambdaBTN2)
        Assert.True(Until(Function() OnForm(W, Function() W.LambdaLBL.Text & " " & W.LambdaTXT.Text) = "10600nm Wavelength: 10600nm"), "10600nm chosen")
        ' 500 mW × 0.98 = 490 mW.
        Assert.True(Reads(490, "mW"), Shown()) ' CF 0.98
        ' 1300 nm lies between the 1064 nm (1.000) and 1310 nm (0.998) rows
        PickUserWavelength(2, "1300")
        ' The tolerance here is 0.0002×499.02+0.0015 ≈ 0.1 mW. 1300 nm lies about 0.96 of the way
        ' from 1064 to 1310, and a straight-line blend gives about 0.99808 × 500 ≈ 499.04 mW.
        Assert.True(Reads(499.02, "mW", 0.0002), Shown())
        ' Editing slot 2 puts 1300 on its button and enables it.
        Assert.Equal("1300|True", OnForm(W, Function() picker.UserLambdaBTN2.Text & "|" & picker.UserLambdaBTN2.Enabled))
        PickUserWavelength(1, "1064")
        Assert.True(Reads(500, "mW", 0.0002), Shown())
    End Sub

    <Fact>
    Public Sub ZeroAdcAfterConfirmationAndOffset()
        Meter.Zeroed = False
        ' Unzeroed, the meter adds 2 mW to the 500.
        Assert.True(Reads(502, "mW"), Shown())
        ' The answer is prepared before the click, so the modal WARNING box is met as soon as it
        ' opens. Result holds the box's text.
        Dim box = Answer("WARNING", "Cancel")
        ClickLater(W, W.ZeroADCBTN)
        Assert.Contains("reset ADC", box.Result)
        ' Cancel must leave the meter unzeroed; the short wait gives a zero command time to arrive
        ' if one were sent.
        Thread.Sleep(500)
        Assert.False(Meter.Zeroed)
        box = Answer("WARNING", "OK")
        ClickLater(W, W.ZeroADCBTN)
        Assert.Contains("reset ADC", box.Result)
        ' The zeroing notice comes and goes
        Assert.True(Until(Function() Application.OpenForms.OfType(Of ZeroingForm)().Any(Function(z) z.Visible)), "zeroing notice shown")
        Assert.True(Until(Function() Meter.Zeroed AndAlso Not Application.OpenForms.OfType(Of ZeroingForm)().Any(Function(z) z.Visible)), "meter zeroed, notice gone")
        Assert.True(Reads(500, "mW"), Shown())
        ' Offset: the present reading becomes the zero
        Press(W, W.OffSetCHKBX)
        ' The offset takes the present 500 mW as zero. Raising the power to 600 mW then reads 100,
        ' and clearing the offset gives the full 600.
        Assert.True(Reads(0, "mW"), Shown())
        Meter.Power = 0.6
        Assert.True(Reads(100, "mW"), Shown())
        Press(W, W.OffSetCHKBX)
        Assert.True(Reads(600, "mW"), Shown())
    End Sub

    <Fact>
    Public Sub ProcessLimitsOnTheNumberAndTheGraph()
        Dim number = Part(Of DisplayNumber)(W, "Number"), graph = Part(Of Graph)(W, "TrendGraph")
        Type(W, W.LimitsMaxTXT, "600")
        Type(W, W.LimitsMINTXT, "400")
        ' Typing the limits alone does not show the lines; only SetLimitsCHBX applies them to both
        ' the number display and the trend graph.
        Assert.False(OnForm(W, Function() number.ProcessMaxLine.Visible))
        Press(W, W.SetLimitsCHBX)
        Assert.True(OnForm(W, Function() number.ProcessMaxLine.Visible AndAlso number.ProcessMinLine.Visible AndAlso graph.ProcessLimitMax = 600 AndAlso graph.ProcessLimitMin = 400))
        Assert.True(Reads(500, "mW"), Shown())
        Assert.Equal(SystemColors.ControlText, OnForm(W, Function() number.NumericValueLBL.ForeColor))
        Meter.Power = 0.7
        ' 700 mW is above the 600 maximum, so the number turns red.
        Assert.True(Until(Function() OnForm(W, Function() number.NumericValueLBL.ForeColor) = Color.Red), "number red outside the limits")
        ' A maximum not above the minimum is ignored
        Type(W, W.LimitsMaxTXT, "300")
        ' 300 is not above the 400 minimum, so the graph keeps 600.
        Assert.Equal(600.0, OnForm(W, Function() graph.ProcessLimitMax))
        Press(W, W.SetLimitsCHBX)
        Assert.False(OnForm(W, Function() number.ProcessMaxLine.Visible))
    End Sub

    <Fact>
    Public Sub StatisticsSavedToAFileWhileTheLabelBlinks()
        OnForm(W, Sub() W.MainTabCTRL.SelectedTab = W.StatLogTab)
        Dim stats = Part(Of StatisticsCTRL)(W, "StatisticsCTRL1")
        ' The combo's items are matched by text, including "Continuos" as it is spelled there.
        OnForm(W, Sub() W.StatModeCMB.SelectedItem = "Off")
        Assert.False(OnForm(W, Function() W.StatSaveBTN.Enabled))
        OnForm(W, Sub() W.StatModeCMB.SelectedItem = "Continuos")
        Type(W, W.StatHoursTXT, "00")
        Type(W, W.StatMinTXT, "00")
        Type(W, W.StatSecTXT, "75")
        ' 75 seconds typed with 0 minutes is split into 01 min 15 s. The duration itself stays 75.
        Assert.Equal("01|15|75", OnForm(W, Function() W.StatMinTXT.Text & "|" & W.StatSecTXT.Text & "|" & stats.StatisticDuration))
        Type(W, W.StatMinTXT, "00")
        Type(W, W.StatSecTXT, "1")
        Press(W, W.ResetStatBTN)
        ' The process id in the name keeps parallel runs from writing the same temp file.
        Dim file = Path.Combine(Path.GetTempPath(), "plus2-stat-" & Process.GetCurrentProcess().Id & ".txt")
        ' The save dialog is answered with this path, and Wait returns once it has been answered.
        Dim dialog = Answer("Save", "Save", file)
        ClickLater(W, W.StatSaveBTN)
        dialog.Wait()
        Assert.True(Until(Function() OnForm(W, Function() W.StatSaveBTN.Text = "STOP" AndAlso W.StatSavingLBL.Visible AndAlso Not W.StatModeCMB.Enabled)), "statistics saving")
        Dim colour = OnForm(W, Function() W.StatSavingLBL.BackColor)
        ' The saving label must change colour within 5.
        Assert.True(Until(Function() OnForm(W, Function() W.StatSavingLBL.BackColor) <> colour, 5), "saving label blinks")
        ' About 2.5 s at a 1 s duration leaves at least two statistics lines after the three
        ' header lines.
        Thread.Sleep(2500)
        Press(W, W.StatSaveBTN)
        Assert.True(OnForm(W, Function() W.StatSaveBTN.Text = "SAVE..." AndAlso Not W.StatSavingLBL.Visible AndAlso W.StatModeCMB.Enabled))
        Dim lines = IO.File.ReadAllLines(file)
        ' The second line holds head name, serial and wavelength, separated by tabs.
        Assert.Equal("PM10D20U" & vbTab & "246802" & vbTab & "1064nm", lines(1))
        Assert.Contains("MAX [mW]", lines(3))
        Assert.True(lines.Length >= 5)
    End Sub

    <Fact>
    Public Sub DataLoggingTimedRunStopsByItselfAndOpensInTheViewer()
        OnForm(W, Sub() W.MainTabCTRL.SelectedTab = W.StatLogTab)
        ' The rate fields' checks
        Dim box = Answer("ERROR", "OK")
        Type(W, W.LogSecondsTXT, "0.1")
        ' Each check shows an ERROR box, so an answer is prepared before every Type that should
        ' fail.
        Assert.Contains("Minimum logging time is 0.25 s", box.Result)
        Type(W, W.LogSecondsTXT, "10")
        box = Answer("ERROR", "OK")
        Type(W, W.LogHoursTXT, "")
        Assert.Contains("Please complete all sampling rate fields", box.Result)
        box = Answer("ERROR", "OK")
        Type(W, W.LogHoursTXT, "03")
        Assert.Contains("exceeds maximum allowed of 2 hrs", box.Result)
        ' After the over-limit hours are refused, the hours field is back to 00 and the other
        ' fields are unchanged.
        Assert.Equal("00|00|10", OnForm(W, Function() W.LogHoursTXT.Text & "|" & W.LogMinutesTXT.Text & "|" & W.LogSecondsTXT.Text))
        Type(W, W.LogSecondsTXT, "0.5")
        Press(W, W.LogTimedCHBX)
        Type(W, W.TDLogHoursTXT, "00")
        Type(W, W.TDLogMinutesTXT, "00")
        ' A 3 s run at a 0.5 s rate gives about 6 rows. After the three header lines, 6 to 8 rows
        ' are accepted.
        Type(W, W.TDLogSecondsTXT, "3")
        Dim file = Path.Combine(Path.GetTempPath(), "plus2-log-" & Process.GetCurrentProcess().Id & ".txt")
        Dim dialog = Answer("Save", "Save", file)
        ClickLater(W, W.SaveLogBTN)
        dialog.Wait()
        Assert.True(Until(Function() OnForm(W, Function() W.SaveLogBTN.Text = "STOP" AndAlso W.LogSavingLBL.Visible AndAlso Not W.LogSecondsTXT.Enabled)), "logging")
        Assert.True(Until(Function() OnForm(W, Function() W.SaveLogBTN.Text = "SAVE..." AndAlso Not W.LogSavingLBL.Visible), 15), "timed log stopped")
        ' A timed run that stops by itself leaves the trend graph frozen.
        Assert.True(OnForm(W, Function() Part(Of Graph)(W, "TrendGraph").Freeze_CHBX.Checked))
        Dim rows = IO.File.ReadAllLines(file).Skip(3).ToArray()
        Assert.InRange(rows.Length, 6, 8)
        Assert.Contains(vbTab & "500.000", rows(2))
        Press(W, W.LogTimedCHBX)
        ' "Load logged data" opens the file in the viewer
        dialog = Answer("Open logged data file", "Open", file)
        ClickLater(W, W.LoadLoggedDataBTN)
        dialog.Wait()
        Assert.True(Until(Function() Application.OpenForms.OfType(Of LoadDataLogForm)().Any(Function(v) v.Visible)), "log viewer open")
        Dim viewer = Application.OpenForms.OfType(Of LoadDataLogForm)().First()
        OnForm(viewer, Sub() viewer.Close())
    End Sub

    <Fact>
    Public Sub ScaleFactorDecimalsAverageAndPowerDensity()
        Dim box = Answer("ERROR", "OK")
        Type(W, W.MulFactorTXT, "0")
        ' A scale factor must be above 0. Scale 2 doubles 500 mW to 1000 mW.
        Assert.Contains("greater than 0", box.Result)
        Type(W, W.MulFactorTXT, "2")
        Assert.True(Reads(1000, "mW"), Shown())
        Assert.Equal("Scale Factor = 2", OnForm(W, Function() W.MulFactorLBL.Text))
        Type(W, W.MulFactorTXT, "1")
        Assert.True(Reads(500, "mW"), Shown())
        ' More and fewer decimals
        Press(W, W.LessDecimalBTN)
        Press(W, W.LessDecimalBTN)
        ' Two presses of LessDecimalBTN leave one decimal.
        Assert.True(Until(Function() Shown() = "500.0 mW"), Shown())
        Press(W, W.MoreDecimalsBTN)
        Assert.True(Until(Function() Shown() = "500.00 mW"), Shown())
        ' 500.00 already shows five digits, so this press adds no decimal. At 50 mW the number
        ' still has two, and only the next press gives a third.
        Press(W, W.MoreDecimalsBTN) ' five digits at most
        Meter.Power = 0.05
        Assert.True(Until(Function() Shown() Like "50.0# mW"), Shown())
        Press(W, W.MoreDecimalsBTN)
        Assert.True(Until(Function() Shown() Like "50.0## mW"), Shown())
        Meter.Power = 0.5
        ' Average
        box = Answer("ERROR!", "OK")
        Type(W, W.AverageTXT, "100")
        ' An average outside 0.2–99 s is refused with an ERROR! box. An average of 0 turns the
        ' average off and hides its label.
        Assert.Contains("between 0.2s and 99s", box.Result)
        Type(W, W.AverageTXT, "1")
        Assert.True(OnForm(W, Function() W.AverageLBL.Visible AndAlso W.AverageLBL.Text = "Average: 1 s"))
        Assert.True(Reads(500, "mW"), Shown())
        Type(W, W.AverageTXT, "0")
        Assert.False(OnForm(W, Function() W.AverageLBL.Visible))
        ' Power density: a 10 mm round beam is 0.7854 cm2
        Press(W, W.BeamCircularCHBX)
        ' The diameter is set without Enter, so the area follows the text change alone.
        OnForm(W, Sub() W.BeamCircDiamTXT.Text = "10")
        Assert.Equal("0.7854", OnForm(W, Function() W.BeamAreaTXT.Text))
        ' A 10 mm beam has a radius of 0.5 cm and an area of π×0.25 ≈ 0.7854 cm², and 500/0.7854 ≈
        ' 636.62 mW/cm2.
        Assert.True(Reads(636.62, "mW/cm2"), Shown())
        box = Answer("ERROR", "OK")
        OnForm(W, Sub() W.BeamCircDiamTXT.Text = "300")
        Assert.Contains("between 0.02mm and 198mm", box.Result)
        Press(W, W.BeamRectCHBX)
        OnForm(W, Sub() W.BeamRectWidthTXT.Text = "10")
        OnForm(W, Sub() W.BeamRectLengthTXT.Text = "20")
        ' 10 × 20 mm is 2 cm², and 500/2 = 250 mW/cm2.
        Assert.True(Reads(250, "mW/cm2"), Shown())
        Press(W, W.BeamRectCHBX)
        ' Clearing the rectangular box returns the reading to plain mW.
        Assert.True(Reads(500, "mW"), Shown())
    End Sub

    <Fact>
    Public Sub ScreenshotIsSaved()
        Dim file = Path.Combine(Path.GetTempPath(), "plus2-shot-" & Process.GetCurrentProcess().Id & ".bmp")
        Dim dialog = Answer("Save", "Save", file)
        ClickLater(W, W.ScreenShotBTN)
        dialog.Wait()
        Assert.True(Until(Function() IO.File.Exists(file) AndAlso New IO.FileInfo(file).Length > 0), "screenshot file written")
    End Sub

    <Fact>
    Public Sub TheEepromIsShownBehindItsPassword()
        ' The password box is answered with OK before the click, and Wait returns once it has been
        ' answered.
        Dim password = Answer("EEPROM Password", "OK")
        ClickLater(W, W.EEPROMBTN)
        password.Wait()
        Dim view As EEPROMForm = Nothing
        Assert.True(Until(Function()
                              ' The lambda keeps the found form in view, so the assertions after
                              ' the wait use the same window.
                              view = Application.OpenForms.OfType(Of EEPROMForm)().FirstOrDefault(Function(f) f.Visible)
                              Return view IsNot Nothing
                          End Function), "EEPROM view")
        Assert.Equal("PM10D20U", OnForm(view, Function() CType(view.EEPROM, Plus2EEPROM).HEADN))
        OnForm(view, Sub() view.Close())
    End Sub
End Class

' Plus2FORM opened and closed: settings kept across openings, its panel in StartForm, a head or
' meter lost, and a meter that does not answer.
<Collection("Forms")>
Public Class Plus2FORMLifeTests

    ''' <summary>
    ''' Closes every Plus2FORM left open. ToArray copies the list first, because closing changes
    ''' OpenForms. Errors are ignored so that a window already closing does not fail the cleanup.
    ''' </summary>
    Private Shared Sub CloseAll()
        For Each f In Application.OpenForms.OfType(Of Plus2FORM)().ToArray()
            Try
                OnForm(f, Sub() f.Close())
            Catch ex As Exception
            End Try
        Next
    End Sub

    Private Shared Function Open(start As StartForm) As Plus2FORM
        Assert.True(Until(Function() OnForm(start, Function() start.ConnectBTN.Enabled)), "CONNECT")
        Connect(start, 1)
        Dim w = Window(Of Plus2FORM)()
        Assert.True(Until(Function() OnForm(w, Function() w.MainTabCTRL.Enabled), 60), "tabs enabled")
        Return w
    End Function

    <Fact>
    Public Sub ClosingSavesTheSettingsTheNextOpeningRestoresAndActivationHighlights()
        ' Each life test plugs its own meter with its own serial and starts its own StartForm,
        ' apart from the Plus2Window fixture.
        Dim meter = Plug("Plus2", "FTP2L1", "PM10D20U", "246803", "07")
        meter.Zeroed = True
        meter.Power = 0.5
        ' This sets the meter's reply to the calibration-due query, a date already past, so the
        ' expired label shows.
        meter.Data("*CALDU:") = "#==150920"
        Dim start = StartProgram()
        Try
            Dim w = Open(start)
            ' A past calibration date is shown until "don't remember me again"
            Assert.True(OnForm(w, Function() w.CalDueLBL.Text = "15/09/2020" AndAlso w.CalDueExpiredLBL.Visible), "calibration due")
            OnForm(start, Sub() start.Activate())
            OnForm(w, Sub() w.Activate())
            ' Activating the window after StartForm highlights that device's panel in StartForm.
            Assert.True(Until(Function() OnForm(start, Function() start.Device1Panel.BackColor) = Color.LightSteelBlue), "highlight")
            Press(w, w.TrendCHKBX)
            Type(w, w.MulFactorTXT, "2")
            Press(w, w.CalDueCHBX)
            OnForm(w, Sub() w.Close())
            ' With its only meter's window closed, ORION closes
            Assert.True(Until(Function() start.IsDisposed), "ORION still open")
            start = StartProgram()
            w = Open(start)
            Assert.True(Until(Function() OnForm(w, Function() w.TrendCHKBX.Checked AndAlso Part(Of Graph)(w, "TrendGraph").Visible AndAlso w.MulFactorLBL.Text = "Scale Factor = 2" AndAlso w.CalDueCHBX.Checked AndAlso Not w.CalDueExpiredLBL.Visible)), "restored")
            ' The saved settings are put back so that later openings do not inherit them.
            Press(w, w.NumberCHKBX)
            Type(w, w.MulFactorTXT, "1")
            Press(w, w.CalDueCHBX)
            OnForm(w, Sub() w.Close())
        Finally
            CloseAll()
            Quit(start)
            meter.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub ARemovedHeadIsReportedAndTheWindowCloses()
        Dim meter = Plug("Plus2", "FTP2L2", "PM10D20U", "246804", "07")
        Dim start = StartProgram()
        Try
            Dim w = Open(start)
            ' The caption is matched exactly as the box spells it.
            Dim box = Answer("CRTICAL ERROR", "OK")
            meter.HeadIn = False
            Assert.Contains("Sensor head has been disconnected", box.Result)
            Assert.True(Until(Function() w.IsDisposed), "window still open")
            ' StartForm keeps the meter listed but shows it has no head.
            Assert.Equal("NO HEAD", OnForm(start, Function() start.Sensor1FamilyLBL.Text))
        Finally
            ' Fitted again, so that StartForm stops polling the meter: polled once unplugged, it
            ' showed its COM ERROR box in a later test.
            meter.HeadIn = True
            ' The result of this wait is not asserted; it only gives StartForm time to see the
            ' head again.
            Until(Function() OnForm(start, Function() start.Sensor1FamilyLBL.Text) <> "NO HEAD", 30)
            CloseAll()
            Quit(start)
            meter.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub AnUnpluggedMeterIsReportedAndTheWindowCloses()
        Dim meter = Plug("Plus2", "FTP2L3", "PM10D20U", "246805", "07")
        Dim start = StartProgram()
        Try
            Dim w = Open(start)
            Dim box = Answer("CRTICAL ERROR", "OK")
            meter.Stop()
            ' Stopping the meter makes the window lose its link, so it reports the loss and
            ' closes.
            Assert.Contains("Communication with device lost", box.Result)
            Assert.True(Until(Function() w.IsDisposed), "window still open")
        Finally
            CloseAll()
            Quit(start)
            meter.Stop()
        End Try
    End Sub

    ' Opened by hand as LaunchPlus2Form does: a meter that does not answer at 38400 (a PC-Plug), and
    ' a Plus2 without its head, are refused with the communication error.
    <Fact>
    Public Sub AMeterThatDoesNotAnswerOrHasNoHeadIsRefused()
        Dim meters = {Plug("PC-Plug", "FTP2L4", "_PM10D20", "246806", "3"), Plug("Plus2", "FTP2L5", "PM10D20U", "246807", "07")}
        meters(1).HeadIn = False
        Try
            ' The headless Plus2 is tried first, then the PC-Plug. Both must give the same
            ' communication error.
            For Each serial In {"FTP2L5", "FTP2L4"}
                Dim closed As String = Nothing
                Dim box = Answer("COM ERROR!", "OK")
                ' Each window runs on its own STA thread with its own message loop, as a WinForms
                ' form needs. MeClosed records the serial the window reports as it closes.
                Dim t As New Thread(Sub()
                                        Dim w As New Plus2FORM With {.DeviceSerial = serial, .DeviceNumber = 1}
                                        AddHandler w.MeClosed, Sub(s) closed = s
                                        Application.Run(w)
                                    End Sub)
                t.SetApartmentState(ApartmentState.STA)
                t.Start()
                Assert.Contains("Critical Error in communication with sensor", box.Result)
                ' Mono may drop a click that comes before the box's loop runs: the box is answered until it goes.
                Assert.True(Until(Function()
                                      Answer("COM ERROR!", "OK", seconds:=1).Wait()
                                      ' Join(0) returns at once, true only when the window's
                                      ' thread has ended. Each round answers another COM ERROR box
                                      ' first.
                                      Return t.Join(0)
                                  End Function), serial & " still open")
                ' The closing window must report the serial it was opened with.
                Assert.Equal(serial, closed)
            Next
        Finally
            ' One more answer clears a box that may still be open if the loop failed.
            Answer("COM ERROR!", "OK", seconds:=1).Wait()
            CloseAll()
            For Each m In meters : m.Stop() : Next
        End Try
    End Sub
End Class
