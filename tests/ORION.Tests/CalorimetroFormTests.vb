Imports ORION
Imports ORION.Tests.CalorimetroUser

' ORION started with a simulated calorimeter (2.5 kW), the meter ticked and CONNECT pressed: the
' window StartForm opened, kept open for a class's tests as a user keeps it.
Public Class CalorimetroWindow
    Implements IDisposable
    ''' <summary>
    ''' The Calorimetro is not one of the F38 descriptions in Meter, so it answers plain 9600-baud
    ''' replies, and its *OUTPM: reading is divided by 1000: 2500 W set here reads as 2.5 kW.
    ''' </summary>
    Public ReadOnly Meter As MeterSim.Meter = Plug("Calorimetro", "FTCA01", "CALO12KW", "777101", "1")
    Public ReadOnly Start As StartForm
    Public ReadOnly Form As CalorimetroForm

    Public Sub New()
        Me.New(True)
    End Sub

    ''' <summary>
    ''' With settle False, a window keeps whatever scale factor and display an earlier run saved;
    ''' the restore test relies on this to see what a previous window stored.
    ''' </summary>
    Friend Sub New(settle As Boolean)
        ' Reset before the program starts, because the fixture's meter object is the one every
        ' test of the class shares.
        Meter.Power = 2500
        Start = StartProgram()
        ' Connect is pressed only once the button is enabled, which the start window does after it
        ' has found the plugged meter.
        Assert.True(Until(Function() OnForm(Start, Function() Start.ConnectBTN.Enabled)))
        Connect(Start, 1)
        Form = Window(Of CalorimetroForm)()
        ' Its first update, before the meter's status is read, shows the cover notice and disables the
        ' tabs: what the tests click waits for the first reading, shown with the tabs enabled.
        Assert.True(Until(Function() OnForm(Form, Function() Form.MainTabCTRL.Enabled AndAlso Val(Field(Of DisplayNumber)(Form, "Number").NumericValueLBL.Text) > 0)), "no reading shown")
        If Not settle Then Return
        ' What the tests take for granted, whatever an earlier run saved: scale factor 1, the number.
        OnForm(Form, Sub() Form.MainTabCTRL.SelectedTab = Form.AdvancedTab)
        ' The trailing CR goes through KeyPress but is never appended (see TypeKeys), so it
        ' commits the value the way Enter does.
        TypeKeys(Form.MulFactorTXT, "1" & vbCr)
        ClickOn(Form.NumberCHKBX)
    End Sub

    ''' <summary>
    ''' The window is closed and ORION quit before the meter is unplugged; stopping the meter first
    ''' would raise the lost-communication message that UnpluggedWhileMeasuring expects.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Form.IsDisposed Then OnForm(Form, Sub() Form.Close())
        Quit(Start)
        Meter.Stop()
    End Sub
End Class

' What a user does at the window: clicks, keys typed into boxes, and what the window then shows.
Public NotInheritable Class CalorimetroUser
    ''' <summary>
    ''' NonPublic with Instance reaches private fields of the forms and the protected OnClick and
    ''' OnKeyPress of Control.
    ''' </summary>
    Private Const Hidden As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance

    ' A private field of an object (the window's displays, a control's value).
    Public Shared Function Field(Of T)(owner As Object, name As String) As T
        ' The field is looked up on the runtime type of owner, so name must be declared on that
        ' class itself; a field inherited from a base class is not found this way.
        Return CType(owner.GetType().GetField(name, Hidden).GetValue(owner), T)
    End Function

    ' A mouse click (check boxes have no PerformClick), on the control's own thread.
    Public Shared Sub ClickOn(c As Control)
        ' MethodInfo.Invoke calls the virtual OnClick through the control's own override, so a
        ' CheckBox toggles Checked and raises Click just as a mouse click would.
        OnForm(c, Sub() GetType(Control).GetMethod("OnClick", Hidden).Invoke(c, {EventArgs.Empty}))
    End Sub

    Public Shared Sub Press(b As Button)
        OnForm(b, Sub() b.PerformClick())
    End Sub

    ' Clears the box, then types each key: it goes through KeyPress and, unless handled, into the text.
    Public Shared Sub TypeKeys(box As TextBox, typed As String)
        OnForm(box, Sub()
                        box.Clear()
                        For Each c In typed
                            Dim e As New KeyPressEventArgs(c)
                            GetType(Control).GetMethod("OnKeyPress", Hidden).Invoke(box, {e})
                            ' A key the form's handler marks Handled is dropped: typing "3x" into
                            ' the max limit leaves "3", and "0a0" into the minutes leaves "00".
                            If Not e.Handled AndAlso c <> vbCr Then box.AppendText(c)
                        Next
                    End Sub)
    End Sub

    ' A path with no file yet (a save dialog asks before overwriting one).
    Public Shared Function NewFile(Optional extension As String = ".txt") As String
        ' Eight hex digits of a new GUID in the temp folder, so each call names a file that does
        ' not exist yet.
        Return Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N").Remove(8) & extension)
    End Function

    Public Shared Function Near(expected As Double, actual As Double, Optional tolerance As Double = 0.005) As Boolean
        ' The tolerance is relative plus 0.0005 absolute: Near(2.5, x, 0.01) accepts x from 2.4745
        ' to 2.5255, wide enough for the meter's 0.001 relative noise (about ±0.0025 kW at 2.5
        ' kW).
        Return Math.Abs(actual - expected) <= tolerance * Math.Abs(expected) + 0.0005
    End Function
End Class

''' <summary>
''' xUnit runs every class of one collection one after another, so only one ORION program and its
''' windows exist at a time.
''' </summary>
<Collection("Forms")>
Public Class CalorimetroFormTests
    Implements IClassFixture(Of CalorimetroWindow)
    Private ReadOnly W As CalorimetroWindow, F As CalorimetroForm

    Public Sub New(w As CalorimetroWindow)
        Me.W = w : F = w.Form
        w.Meter.Power = 2500
        ' Runs before each test: earlier tests change the power and the window, so each test
        ' starts again from a 2.5 kW reading on enabled tabs.
        Assert.True(Until(Function() OnForm(F, Function() F.MainTabCTRL.Enabled) AndAlso Near(2.5, Reading(), 0.01)), "not measuring: " & Shown(Function() F.MainTabCTRL.Enabled & " " & Number.NumericValueLBL.Text & " " & F.Text))
    End Sub

    Private Function Part(Of T)(name As String) As T
        Return Field(Of T)(F, name)
    End Function

    Private Function Shown(read As Func(Of Object)) As String
        Return OnForm(F, Function() read().ToString())
    End Function

    Private ReadOnly Property Number As DisplayNumber
        Get
            Return Part(Of DisplayNumber)("Number")
        End Get
    End Property

    ' A click on the tab, as a user opens it before using its controls.
    Private Sub OpenTab(page As TabPage)
        OnForm(F, Sub() F.MainTabCTRL.SelectedTab = page)
    End Sub

    ' The big number, as shown.
    Private Function Reading() As Double
        ' Val reads the leading number and stops at the first character it cannot parse, so a text
        ' such as "-----" reads as 0.
        Return Val(Shown(Function() Number.NumericValueLBL.Text))
    End Function

    Private Function Lines(file As String) As String()
        Return IO.File.ReadAllLines(file)
    End Function

    <Fact>
    Public Sub OpeningReadsTheHeadAndTheEEPROMAndMeasures()
        Assert.Equal("ORION      Sensor Name: CALO12KW  Sensor Serial Number: 777101", Shown(Function() F.Text))
        Assert.Equal("False|True|True", Shown(Function() F.ReadingEEPROMProgBar.Visible & "|" & (F.ReadingEEPROMProgBar.Value = F.ReadingEEPROMProgBar.Maximum) & "|" & F.EEPROMBTN.Enabled))
        Dim menu = Part(Of LambdaEditSTRUCT)("EditLambdaFormStruct")
        Assert.Equal("10600 1064 532 2940 810", Shown(Function() String.Join(" ", {menu.L1_BTN, menu.L2_BTN, menu.L3_BTN, menu.L4_BTN, menu.L5_BTN}.Where(Function(b) b.Enabled).Select(Function(b) b.Text))))
        Assert.True(Until(Function() Near(2.5, Reading(), 0.01)), "kW " & Reading())
        Assert.Equal("kW", Shown(Function() Number.MeasureLBL.Text))
    End Sub

    <Fact>
    Public Sub TheLiveReadingInEachDisplayMode()
        OpenTab(F.MeasureTab)
        ClickOn(F.TrendCHKBX)
        Dim trend = Part(Of Graph)("TrendGraph"), needle = Part(Of NeedleGraph)("NeedleGraph1")
        ' The trend graph's progress is judged by the number of points in its first chart series,
        ' read on the form's thread.
        Dim points = Function() CInt(Shown(Function() trend.Chart1.Series(0).Points.Count))
        Dim before = points()
        Assert.True(Until(Function() points() > before + 3))
        Assert.Equal("True|True|False", Shown(Function() trend.Visible & "|" & Part(Of NumberForGraph)("Graphnumber").Visible & "|" & Number.Visible))
        Assert.True(Near(2.5, Val(Shown(Function() Part(Of NumberForGraph)("Graphnumber").NumValueLBL.Text)), 0.01))

        ClickOn(F.NeedleCHKBX)
        Assert.True(Until(Function() Near(2.5, Val(Shown(Function() needle.NumberLBL.Text)), 0.01)))
        Assert.Equal("True|False|False", Shown(Function() needle.Visible & "|" & trend.Visible & "|" & F.TrendCHKBX.Checked))
        Press(needle.StartBTN)
        Assert.Equal("STOP TUNING|True", Shown(Function() needle.StartBTN.Text & "|" & needle.TuninginprogressLBL.Visible))
        Press(needle.ResetBTN)
        ' Reset clears the needle's recorded minimum while tuning is running.
        Assert.Equal("0.000", Shown(Function() needle.MinLBL.Text))
        Press(needle.StartBTN)
        Assert.Equal("START TUNING|False|------", Shown(Function() needle.StartBTN.Text & "|" & needle.TuninginprogressLBL.Visible & "|" & needle.MaxLBL.Text))

        ClickOn(F.NumberCHKBX)
        Assert.Equal("True|False|True", Shown(Function() Number.Visible & "|" & needle.Visible & "|" & F.NumberCHKBX.Checked))
        Assert.Equal("False", Shown(Function() F.BarsCHKBX.Visible))
    End Sub

    <Fact>
    Public Sub ThermometerAndTheAlarmsTheMeterReports()
        Dim stats = Part(Of StatisticsCTRL)("StatisticsCTRL1"), thermo = Part(Of Thermometer2)("Thermo2")
        W.Meter.Temperature = 31.5
        ' The meter answers *TEMP: with CInt(31.5 × 10) = 315, so the thermometer's private value
        ' must come out as exactly 31.5.
        Assert.True(Until(Function() Field(Of Double)(thermo, "_value") = 31.5))
        W.Meter.Temperature = 25.3
        ' One string with the number, the overflow text, the cooling panel and its label, the
        ' low-flow label, whether the tabs are enabled and the cover notice, so a single
        ' comparison checks every alarm at once.
        Dim alarm = Function() Shown(Function() String.Join("|", Number.NumericValueLBL.Text, If(stats.OverflowLBL.Visible, stats.OverflowLBL.Text, ""), F.PanelCOOL.Visible, F.COOL_LBL.Visible, F.FluxLOW_LBL.Visible, F.MainTabCTRL.Enabled, Part(Of OpenCoverSLide)("OpenCoverForm").Visible))
        Try
            W.Meter.Temperature = 65
            ' 65 °C is above the meter's 60 °C threshold, so status bit 8 is set; the number is
            ' replaced by dashes while the tabs stay enabled.
            Assert.True(Until(Function() alarm() = "-----|COOL HEAD!!|True|True|False|True|False"), alarm())
            W.Meter.Temperature = 25.3
            Assert.True(Until(Function() alarm().StartsWith("2.5")), alarm())
            W.Meter.Power = 13000
            ' 13000 W reads as 13 kW, above the meter's *FSSCH: value (the EEPROM test expects 12
            ' from the window), so the meter sets status bit 64.
            Assert.True(Until(Function() alarm() = "-----|OVERFLOW!!|False|False|False|True|False"), alarm())
            W.Meter.Power = 2500
            W.Meter.CoverOpen = False
            ' The meter sets status bit 32 while CoverOpen is True; clearing it makes the window
            ' disable the tabs and show the cover notice.
            Assert.True(Until(Function() alarm().EndsWith("False|False|False|False|True")), alarm())
            W.Meter.CoverOpen = True
            W.Meter.Flow = 0.03 ' 2.5 kW needs 0.06 l/s
            ' The flow travels after the *STATUS: digits as "0.030", and the window shows the
            ' low-flow label.
            Assert.True(Until(Function() alarm().EndsWith("|True|False|True|False|False")), alarm())
            Assert.Equal(0.03, Field(Of Double)(Part(Of Flussimetro)("FluxMeter"), "_value"))
            W.Meter.Flow = 0.5
            Assert.True(Until(Function() alarm().EndsWith("||False|False|False|True|False") AndAlso Near(2.5, Reading(), 0.01)), alarm())
            W.Meter.HeadIn = False ' no head path while measuring: the reading drops to zero
            ' With no head the meter's signal is 0 and status bit 4 is clear; the window must show
            ' 0 and stay open.
            Assert.True(Until(Function() Reading() = 0 AndAlso Not F.IsDisposed))
        Finally
            ' Restored even when an assertion fails, because the next tests share this meter and
            ' window.
            W.Meter.Temperature = 25.3 : W.Meter.CoverOpen = True : W.Meter.Flow = 0.5 : W.Meter.HeadIn = True : W.Meter.Power = 2500
        End Try
    End Sub

    <Fact>
    Public Sub OneRangePowerOnlyAndTheResponseTime()
        OpenTab(F.MeasureTab)
        ClickOn(F.Range1)
        ClickOn(F.PowerCHBX)
        Assert.Equal("True|True", Shown(Function() F.Range1.Checked & "|" & F.PowerCHBX.Checked))
        ClickOn(F.AccNaturalCHBX)
        ' The meter's Fast flag follows the last *FAST: or *SLOW: it received, so it shows which
        ' response-time command the click sent.
        Assert.False(W.Meter.Fast)
        Assert.Equal("Response Time: NATURAL|False", Shown(Function() F.AccStatusLBL.Text & "|" & F.AccAccCHBX.Checked))
        ClickOn(F.AccAccCHBX)
        Assert.True(W.Meter.Fast)
        Assert.Equal("Response Time: ACCELERATED|False", Shown(Function() F.AccStatusLBL.Text & "|" & F.AccNaturalCHBX.Checked))
        Assert.True(Until(Function() Near(2.5, Reading(), 0.01)))
    End Sub

    ' The wavelength menu: SELECT opens it, a wavelength button picks.
    Private Sub PickWavelength(name As String)
        Dim menu = Part(Of LambdaEditSTRUCT)("EditLambdaFormStruct")
        ' Queued with BeginInvoke rather than Press, so the test thread goes on to wait for the
        ' menu instead of waiting for the click to return.
        F.BeginInvoke(Sub() F.SelectLambdaBTN.PerformClick())
        Assert.True(Until(Function() menu.Visible))
        ' The wavelength check boxes are looked for both directly on the menu and one level down
        ' inside its child controls, then picked by their text.
        ClickOn(menu.Controls.OfType(Of CheckBox)().Concat(menu.Controls.Cast(Of Control)().SelectMany(Function(c) c.Controls.OfType(Of CheckBox)())).First(Function(b) b.Text = name))
        Assert.True(Until(Function() Not menu.Visible))
    End Sub

    <Fact>
    Public Sub AFixedWavelengthCorrectsTheReading()
        OpenTab(F.MeasureTab)
        PickWavelength("532")
        ' 532 is the third button in the menu (see the opening test), so the window sends
        ' *SETLAM3:; the meter then multiplies its reading by its *CFWL3: factor, giving the 2.52
        ' expected here.
        Assert.True(Until(Function() W.Meter.Lambda = 3 AndAlso Near(2.52, Reading(), 0.001)), "kW " & Reading())
        Assert.Equal("532|Wavelength: 532", Shown(Function() F.LambdaLBL.Text & "|" & F.LambdaTXT.Text))
        PickWavelength("1064")
        Assert.True(Until(Function() W.Meter.Lambda = 2 AndAlso Near(2.4875, Reading(), 0.001)), "kW " & Reading())
    End Sub

    <Fact>
    Public Sub ZeroADCAfterConfirmationAndTheOffset()
        OpenTab(F.MeasureTab)
        ' Cleared first, so the later True shows that this test's confirmed zeroing sent *ZERO:.
        W.Meter.Zeroed = False
        ' The reply is set up before pressing, because the press is what raises the warning box;
        ' Cancel must leave the meter without a *ZERO:.
        Dim box = Answer("WARNING", "Cancel")
        Press(F.ZeroADCBTN)
        Assert.Contains("reset ADC", box.Result)
        Assert.False(W.Meter.Zeroed)
        ' Started before the confirming press: after *ZERO: the meter keeps status bit 1 clear for
        ' one second, and the ZeroingForm notice is looked for while that lasts.
        Dim notice = Tasks.Task.Run(Function() Until(Function() Application.OpenForms.OfType(Of ZeroingForm)().Any(Function(z) z.Visible)))
        box = Answer("WARNING", "OK")
        Press(F.ZeroADCBTN)
        Assert.NotNull(box.Result)
        Assert.True(notice.Result)
        Assert.True(W.Meter.Zeroed)
        Assert.True(Until(Function() Near(2.5, Reading(), 0.01)))

        ClickOn(F.OffSetCHKBX)
        Assert.True(Until(Function() Math.Abs(Reading()) < 0.001))
        Assert.Equal("True", Shown(Function() Number.OffsetLBL.Visible))
        ClickOn(F.OffSetCHKBX)
        Assert.True(Until(Function() Near(2.5, Reading(), 0.01)))
        Assert.Equal("False", Shown(Function() Number.OffsetLBL.Visible))
    End Sub

    <Fact>
    Public Sub ProcessLimitsOnTheNumberAndTheGraph()
        OpenTab(F.MeasureTab)
        Dim trend = Part(Of Graph)("TrendGraph")
        TypeKeys(F.LimitsMINTXT, "2" & vbCr)
        TypeKeys(F.LimitsMaxTXT, "3x" & vbCr)
        Assert.Equal("3", Shown(Function() F.LimitsMaxTXT.Text))
        ClickOn(F.SetLimitsCHBX)
        Try
            Assert.Equal("True|True|3|2|3", Shown(Function() String.Join("|", Number.ProcessMaxLine.Visible, Number.ProcessMinLine.Visible, Number.ProcessMax, Number.ProcessMin, trend.ProcessLimitMax)))
            TypeKeys(F.LimitsMaxTXT, "2.4" & vbCr)
            ' The reading of 2.5 is above the new maximum of 2.4, so the number turns red.
            Assert.True(Until(Function() Shown(Function() Number.NumericValueLBL.ForeColor = Drawing.Color.Red) = "True"))
            TypeKeys(F.LimitsMINTXT, "5" & vbCr) ' max not above min: ignored
            Assert.Equal("2.4|2", Shown(Function() Number.ProcessMax & "|" & Number.ProcessMin))
        Finally
            ' Limits are switched off even when an assertion fails, so later tests do not see a
            ' red number or limit lines.
            ClickOn(F.SetLimitsCHBX)
        End Try
        Assert.Equal("False", Shown(Function() Number.ProcessMaxLine.Visible))
    End Sub

    <Fact>
    Public Sub StatisticsForADurationSavedToAFile()
        OpenTab(F.StatLogTab)
        Dim stats = Part(Of StatisticsCTRL)("StatisticsCTRL1")
        TypeKeys(F.StatHoursTXT, "00")
        TypeKeys(F.StatMinTXT, "0a0")
        TypeKeys(F.StatSecTXT, "2" & vbCr)
        ' Hours 0, minutes 0 and seconds 2 give a duration of 2 s; the "a" typed into the minutes
        ' was refused by KeyPress.
        Assert.Equal("00|2", Shown(Function() F.StatMinTXT.Text & "|" & stats.StatisticDuration))
        OnForm(F, Sub() F.StatModeCMB.SelectedItem = "Repeated")
        Press(F.ResetStatBTN)
        Dim file = NewFile()
        Dim dialog = Answer("Save", "Save", file)
        Press(F.StatSaveBTN)
        Assert.NotNull(dialog.Result)
        Assert.Equal("STOP|True|False", Shown(Function() F.StatSaveBTN.Text & "|" & F.StatSavingLBL.Visible & "|" & F.StatModeCMB.Enabled))
        Dim colour = Shown(Function() F.StatSavingLBL.BackColor)
        Assert.True(Until(Function() Shown(Function() F.StatSavingLBL.BackColor) <> colour), "not blinking")
        Assert.True(Until(Function() Lines(file).Length > 4, 10))
        Press(F.StatSaveBTN)
        Assert.Equal("SAVE...|False|True", Shown(Function() F.StatSaveBTN.Text & "|" & F.StatSavingLBL.Visible & "|" & F.StatModeCMB.Enabled))
        Dim text = Lines(file)
        ' In the saved statistics, the second line starts with the head name, the third gives the
        ' mode and duration, and the fifth holds the values, with the reading in its fifth column.
        Assert.Equal("CALO12KW", text(1).Split(vbTab)(0))
        Assert.Equal("Mode" & vbTab & "Repeated" & vbTab & "Duration [s]" & vbTab & "2", text(2))
        Assert.True(Near(2.5, Val(text(4).Split(vbTab)(4)), 0.01), text(4))
    End Sub

    <Fact>
    Public Sub DataLoggingTimedAndUntimedToFilesTheViewerOpens()
        OpenTab(F.StatLogTab)
        TypeKeys(F.LogHoursTXT, "00")
        TypeKeys(F.LogMinutesTXT, "00")
        TypeKeys(F.LogSecondsTXT, "0.5" & vbCr)
        If Shown(Function() F.LogTimedCHBX.Checked) Then ClickOn(F.LogTimedCHBX)
        Dim file = NewFile()
        Dim dialog = Answer("Save", "Save", file)
        Press(F.SaveLogBTN)
        Assert.NotNull(dialog.Result)
        Assert.Equal("STOP|True|False", Shown(Function() F.SaveLogBTN.Text & "|" & F.LogSavingLBL.Visible & "|" & F.LogSecondsTXT.Enabled))
        Dim colour = Shown(Function() F.LogSavingLBL.BackColor)
        Assert.True(Until(Function() Shown(Function() F.LogSavingLBL.BackColor) <> colour), "not blinking")
        ' At a 0.5 s rate, 1.5 s of logging gives the few data lines checked below the three
        ' header lines.
        Thread.Sleep(1500)
        Press(F.SaveLogBTN)
        Assert.Equal("SAVE...|False", Shown(Function() F.SaveLogBTN.Text & "|" & F.LogSavingLBL.Visible))
        Dim text = Lines(file)
        Assert.StartsWith("Date" & vbTab & "Time" & vbTab & "Power (kW)" & vbTab & "Temperature", text(2))
        Assert.True(text.Length >= 6, String.Join(vbLf, text))
        Assert.True(Near(2.5, Val(text(4).Split(vbTab)(2)), 0.01), text(4))
        ' The columns after the power are the meter's 25.3 °C and its 0.5 l/s flow, followed by a
        ' 1.
        Assert.Equal("25.3" & vbTab & "0.5" & vbTab & "1", String.Join(vbTab, text(4).Split(vbTab).Skip(3)))

        ClickOn(F.LogTimedCHBX)
        TypeKeys(F.TDLogHoursTXT, "00")
        TypeKeys(F.TDLogMinutesTXT, "00")
        TypeKeys(F.TDLogSecondsTXT, "2" & vbCr)
        Dim timed = NewFile()
        dialog = Answer("Save", "Save", timed)
        Press(F.SaveLogBTN)
        Assert.NotNull(dialog.Result)
        ' A timed log of 2 s at a 0.5 s rate stops by itself, so the button turns back to SAVE...
        ' without a second press.
        Assert.True(Until(Function() Shown(Function() F.SaveLogBTN.Text) = "SAVE...", 10), "timed log never stopped")
        Dim trend = Part(Of Graph)("TrendGraph")
        Assert.Equal("True|False", Shown(Function() trend.Freeze_CHBX.Checked & "|" & F.LogSavingLBL.Visible))
        ' The trend graph is left frozen when the timed log ends; it is unfrozen here so later
        ' tests see it moving.
        OnForm(F, Sub() trend.Freeze_CHBX.Checked = False)
        ClickOn(F.LogTimedCHBX)
        ' Three header lines, then one line per 0.5 s over 2 s; the range allows for a sample more
        ' or less at either end.
        Assert.InRange(Lines(timed).Length - 3, 4, 6)

        dialog = Answer("Open logged data file", "Open", timed)
        Press(F.LoadLoggedDataBTN)
        Assert.NotNull(dialog.Result)
        Dim viewer = Window(Of LoadDataLogForm)(20)
        OnForm(viewer, Sub() viewer.Close())
    End Sub

    <Fact>
    Public Sub DataLoggingRatesAndDurationsOutOfRangeAreRefused()
        OpenTab(F.StatLogTab)
        ' Each refusal sets up the ERROR reply before typing, since the message box appears while
        ' the value is committed.
        Dim refused = Function(box As TextBox, typed As String) As String
                          Dim message = Answer("ERROR", "OK")
                          TypeKeys(box, typed)
                          Return message.Result
                      End Function
        TypeKeys(F.LogHoursTXT, "00")
        TypeKeys(F.LogMinutesTXT, "")
        Assert.Contains("complete all sampling rate fields", refused(F.LogSecondsTXT, "5" & vbCr))
        TypeKeys(F.LogMinutesTXT, "00")
        Assert.Contains("Minimum logging time is 0.25 s", refused(F.LogSecondsTXT, "0.1" & vbCr))
        TypeKeys(F.LogHoursTXT, "3")
        Assert.Contains("maximum allowed of 2 hrs", refused(F.LogSecondsTXT, "5" & vbCr))
        ' The refused entries leave the rate fields reading 0 h, 0 min and 10 s.
        Assert.Equal("00|00|10", Shown(Function() F.LogHoursTXT.Text & "|" & F.LogMinutesTXT.Text & "|" & F.LogSecondsTXT.Text))
        TypeKeys(F.LogSecondsTXT, "5" & vbCr)

        ClickOn(F.LogTimedCHBX)
        Try
            TypeKeys(F.TDLogMinutesTXT, "00")
            TypeKeys(F.TDLogSecondsTXT, "00")
            Assert.Contains("600 hrs", refused(F.TDLogHoursTXT, "601" & vbCr))
            Assert.Equal("00|00|10|5", Shown(Function() F.TDLogHoursTXT.Text & "|" & F.TDLogMinutesTXT.Text & "|" & F.TDLogSecondsTXT.Text & "|" & F.LogSecondsTXT.Text))
            TypeKeys(F.TDLogSecondsTXT, "2" & vbCr)
            ' This message is titled "ERROR!", not "ERROR": a total duration of 2 s is shorter
            ' than the 5 s sampling rate.
            Dim message = Answer("ERROR!", "OK")
            Press(F.SaveLogBTN)
            Assert.Contains("smaller then sampling rate", message.Result)
            Assert.Equal("SAVE...", Shown(Function() F.SaveLogBTN.Text))
        Finally
            ClickOn(F.LogTimedCHBX)
        End Try
    End Sub

    <Fact>
    Public Sub ScaleFactorDecimalsAndAverage()
        OpenTab(F.AdvancedTab)
        TypeKeys(F.MulFactorTXT, "2" & vbCr)
        Try
            ' A scale factor of 2 doubles the shown value: 2.5 kW becomes 5.0.
            Assert.True(Until(Function() Near(5.0, Reading(), 0.01)), "x2 " & Reading())
            Assert.Equal("Scale Factor = 2", Shown(Function() F.MulFactorLBL.Text))
            Dim message = Answer("ERROR", "OK")
            TypeKeys(F.MulFactorTXT, "0" & vbCr)
            Assert.Contains("greater than 0", message.Result)
            message = Answer("ERROR", "OK")
            TypeKeys(F.MulFactorTXT, "x." & vbCr)
            Assert.Contains("Not a valid number", message.Result)
        Finally
            TypeKeys(F.MulFactorTXT, "1" & vbCr)
        End Try
        Assert.True(Until(Function() Near(2.5, Reading(), 0.01)), "x1 " & Reading())
        Assert.Equal("Scale Factor = 1", Shown(Function() F.MulFactorLBL.Text))

        Press(F.MoreDecimalsBTN)
        ' Starting from three decimals ("2.500"), one more gives "2.5000" (6 characters), and two
        ' fewer give "2.50" (4 characters).
        Assert.True(Until(Function() Shown(Function() Number.NumericValueLBL.Text).Length = 6), Shown(Function() Number.NumericValueLBL.Text))
        Press(F.LessDecimalBTN)
        Press(F.LessDecimalBTN)
        Assert.True(Until(Function() Shown(Function() Number.NumericValueLBL.Text).Length = 4), Shown(Function() Number.NumericValueLBL.Text))
        Press(F.MoreDecimalsBTN)
        Assert.Equal("#0.000", Shown(Function() F.Decimals))

        Dim refusal = Answer("ERROR!", "OK")
        TypeKeys(F.AverageTXT, "0.1" & vbCr)
        Assert.Contains("between 0.2s and 99s", refusal.Result)
        TypeKeys(F.AverageTXT, "1" & vbCr)
        Assert.Equal("True|Average: 1 s", Shown(Function() F.AverageLBL.Visible & "|" & F.AverageLBL.Text))
        W.Meter.Power = 3500
        ' With a 1 s average, the shown value reaches 3.5 only once the averaging window is filled
        ' with samples taken after the change.
        Assert.True(Until(Function() Near(3.5, Reading(), 0.01)), "averaged " & Reading())
        TypeKeys(F.AverageTXT, "0" & vbCr)
        Assert.Equal("False", Shown(Function() F.AverageLBL.Visible))
    End Sub

    <Fact>
    Public Sub BeamAreaGivesThePowerDensity()
        OpenTab(F.AdvancedTab)
        ClickOn(F.BeamCircularCHBX)
        Try
            TypeKeys(F.BeamCircDiamTXT, "20")
            ' A 20 mm diameter is a 1 cm radius, so the area is π ≈ 3.1416 cm² and the reading
            ' becomes 2.5 / 3.1416 ≈ 0.796 kW/cm².
            Assert.Equal("3.1416|kW/cm2", Shown(Function() F.BeamAreaTXT.Text & "|" & Number.MeasureLBL.Text))
            Assert.True(Until(Function() Near(2.5 / 3.1416, Reading(), 0.01)), "kW/cm2 " & Reading())
            Dim refusal = Answer("ERROR", "OK")
            TypeKeys(F.BeamCircDiamTXT, "250")
            Assert.Contains("between 0.02mm and 198mm", refusal.Result)
            ' 250 mm is refused while it is being typed, and the box is left at 2 mm: a 0.1 cm
            ' radius gives about 0.0314 cm².
            Assert.Equal("2|0.0314", Shown(Function() F.BeamCircDiamTXT.Text & "|" & F.BeamAreaTXT.Text))
            refusal = Answer("ERROR", "OK")
            TypeKeys(F.BeamCircDiamTXT, "a")
            Assert.Contains("not a number", refusal.Result)

            ClickOn(F.BeamRectCHBX)
            TypeKeys(F.BeamRectWidthTXT, "10")
            TypeKeys(F.BeamRectLengthTXT, "20")
            ' 10 mm × 20 mm is 2 cm², so the 2.5 kW reading becomes 1.25 kW/cm².
            Assert.Equal("False|2.0000|kW/cm2", Shown(Function() F.BeamCircularCHBX.Checked & "|" & F.BeamAreaTXT.Text & "|" & Number.MeasureLBL.Text))
            Assert.True(Until(Function() Near(1.25, Reading(), 0.01)), "kW/cm2 " & Reading())
        Finally
            ' Whichever beam shape is still ticked is unticked, so the unit goes back to kW for
            ' later tests.
            If Shown(Function() F.BeamRectCHBX.Checked) Then ClickOn(F.BeamRectCHBX)
            If Shown(Function() F.BeamCircularCHBX.Checked) Then ClickOn(F.BeamCircularCHBX)
        End Try
        Assert.Equal("kW", Shown(Function() Number.MeasureLBL.Text))
        Assert.True(Until(Function() Near(2.5, Reading(), 0.01)))
    End Sub

    <Fact>
    Public Sub EEPROMViewBehindItsPasswordAndScreenshot()
        OpenTab(F.ExtrasTab)
        Dim password = Answer("EEPROM Password", "Cancel")
        Press(F.EEPROMBTN)
        Assert.NotNull(password.Result)
        ' A cancelled password must leave no EEPROM view shown.
        Assert.DoesNotContain(Application.OpenForms.OfType(Of EEPROMForm)(), Function(e) e.Visible)

        Dim view = Part(Of EEPROMForm)("EEPROMForm")
        password = Answer("EEPROM Password", "OK")
        ' Queued with BeginInvoke, so the password prompt can be answered while the click is still
        ' being handled.
        F.BeginInvoke(Sub() F.EEPROMBTN.PerformClick())
        Assert.NotNull(password.Result)
        Assert.True(Until(Function() view.Visible))
        Assert.Equal(12.0, OnForm(view, Function() CType(view.EEPROM, CalorimetroEEPROM).FSSCH))
        OnForm(view, Sub() view.Close())

        Dim file = NewFile(".bmp")
        Dim dialog = Answer("Save", "Save", file)
        OpenTab(F.StatLogTab)
        Press(F.ScreenShotBTN)
        Assert.NotNull(dialog.Result)
        Using shot = Drawing.Image.FromFile(file)
            ' The screenshot bitmap must be as wide as the window it captured.
            Assert.Equal(Shown(Function() F.Width), shot.Width.ToString())
        End Using
    End Sub
End Class

' Closing, highlighting and losing the meter, each with a program of its own.
<Collection("Forms")>
Public Class CalorimetroFormClosingTests

    ' A fresh window's log with a sampling-rate field left empty: the message, then no file and no log.
    <Fact>
    Public Sub ALogWithAnEmptyRateFieldIsNotStarted()
        ' Not the class fixture: each test in this class starts and ends a whole program of its
        ' own.
        Dim w As New CalorimetroWindow(False)
        Try
            OnForm(w.Form, Sub() w.Form.MainTabCTRL.SelectedTab = w.Form.StatLogTab)
            TypeKeys(w.Form.LogSecondsTXT, "")
            ' The Save reply is armed with a short wait, so a null result shows that no save
            ' dialog came up after the refused rate.
            Dim message = Answer("ERROR", "OK"), dialog = Answer("Save", "Save", NewFile(), seconds:=5)
            w.Form.BeginInvoke(Sub() w.Form.SaveLogBTN.PerformClick())
            Assert.Contains("complete all sampling rate fields", message.Result)
            Assert.Null(dialog.Result)
            Assert.Equal("SAVE...", OnForm(w.Form, Function() w.Form.SaveLogBTN.Text))
        Finally
            w.Dispose()
        End Try
    End Sub

    Private Shared Function Panel(w As CalorimetroWindow) As Control
        ' Searched recursively through the start window's controls; the meter connected as device
        ' 1 owns this panel.
        Return OnForm(w.Start, Function() w.Start.Controls.Find("Device1Panel", True)(0))
    End Function

    ' The window activated highlights its panel; closing saves the head's settings, closes the cover
    ' notice and the meter, and frees the panel (one meter: ORION closes); the next opening restores them.
    <Fact>
    Public Sub ClosingSavesTheSettingsAndTheNextOpeningRestoresThem()
        Dim w As New CalorimetroWindow()
        Try
            ClickOn(w.Form.TrendCHKBX)
            TypeKeys(w.Form.MulFactorTXT, "3" & vbCr)
            OnForm(w.Start, Sub() w.Start.Activate())
            OnForm(w.Form, Sub() w.Form.Activate())
            ' LightSteelBlue marks the panel of the device whose window is active.
            Assert.True(Until(Function() OnForm(w.Start, Function() Panel(w).BackColor) = Drawing.Color.LightSteelBlue), "highlight")
            OnForm(w.Form, Sub() w.Form.Close())
            ' With only one meter connected, closing its window also ends ORION.
            Assert.True(Until(Function() w.Start.IsDisposed), "ORION still open")
            Assert.Empty(Application.OpenForms.OfType(Of OpenCoverSLide)())
        Finally
            w.Dispose()
        End Try

        ' Not settled, so the trend display and the scale factor of 3 saved by the closing above
        ' are what this window shows.
        w = New CalorimetroWindow(False)
        Try
            Assert.Equal("True 3", OnForm(w.Form, Function() w.Form.TrendCHKBX.Checked & " " & w.Form.MulFactorTXT.Text))
            ' Puts back a scale factor of 1 and the number display, so later runs start from the
            ' usual settings.
            TypeKeys(w.Form.MulFactorTXT, "1" & vbCr)
            ClickOn(w.Form.NumberCHKBX)
        Finally
            w.Dispose()
        End Try
    End Sub

    ' The meter unplugged while measuring: "Communication with device lost", Device_Disconnected
    ' clears its panel and the window closes.
    <Fact>
    Public Sub UnpluggedWhileMeasuring()
        Dim w As New CalorimetroWindow()
        Try
            ' The title is matched as the program spells it.
            Dim lost = Answer("CRTICAL ERROR", "OK")
            ' Stop deletes the meter's socket and closes every open connection, so the window's
            ' next read fails.
            w.Meter.Stop()
            Assert.Contains("Communication with device lost", lost.Result)
            Assert.True(Until(Function() w.Form.IsDisposed))
            Assert.True(WindowLoopEnded(w.Start))
            Assert.True(Until(Function() w.Start.IsDisposed OrElse Not OnForm(w.Start, Function() Panel(w).Visible)))
        Finally
            w.Dispose()
        End Try
    End Sub

    ' A meter without its head, opened as LaunchCalorimetro does: the window reports the error, reads
    ' nothing more and closes raising MeClosed.
    <Fact>
    Public Sub NoHeadClosesTheWindow()
        ' A second serial gives this meter its own socket, separate from any other simulated
        ' meter.
        Dim meter = Plug("Calorimetro", "FTCA02", "CALO12KW", "777102", "1")
        meter.HeadIn = False
        Dim closed As String = Nothing
        ' The window runs on its own STA thread with its own message loop, as Windows Forms
        ' requires, so the test can join that thread once the window closes.
        Dim ui As New Thread(Sub()
                                 Dim w As New CalorimetroForm With {.DeviceSerial = "FTCA02", .DeviceNumber = 1}
                                 AddHandler w.MeClosed, Sub(s) closed = s
                                 Application.Run(w)
                             End Sub)
        ui.SetApartmentState(ApartmentState.STA)
        Try
            Dim box = Answer("COM ERROR!", "OK")
            ui.Start()
            Assert.Contains("Critical Error in communication with sensor", box.Result)
            Assert.True(ui.Join(20000))
            Assert.Equal("FTCA02", closed)
        Finally
            meter.Stop()
        End Try
        ' With the meter already gone, no lost-communication box appears within two seconds, which
        ' shows the closed window left nothing still reading.
        Assert.Null(Answer("CRTICAL ERROR", "OK", seconds:=2).Result) ' no reader left polling
    End Sub
End Class
