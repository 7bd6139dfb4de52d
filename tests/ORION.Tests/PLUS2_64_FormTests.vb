Imports ORION

' PLUS2_64_Form, the Plus2 window in 64 mode, run as a user runs it: a simulated Plus2 plugged in,
' ORION started, Ctrl+6 in StartForm, CONNECT. The jobs share one window, so each
' test sets through the window what it checks.
Public Class Plus2In64Mode
    Implements IDisposable
    Public ReadOnly Meter As MeterSim.Meter
    Public ReadOnly Start As StartForm
    Public ReadOnly Window As PLUS2_64_Form

    Public Sub New()
        Me.New("FT6402", "640002")
    End Sub

    Friend Sub New(serial As String, headSerial As String, Optional calibrationDue As String = Nothing)
        Meter = Plug("Plus2", serial, "PM10D20U", headSerial, "07")
        If calibrationDue IsNot Nothing Then Meter.Data("*CALDU:") = "#==" & calibrationDue
        Meter.Zeroed = True
        Meter.Power = 2.5
        Try
            Start = StartProgram()
            Assert.True(Until(Function() OnForm(Start, Function() Start.ConnectBTN.Enabled), 40), OnForm(Start, Function() Start.SensorFoundLBL.Text))
            OnForm(Start, Sub() Start.GetType().GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Start, {New KeyEventArgs(Keys.Control Or Keys.D6)}))
            Connect(Start, 1)
            Window = Program.Window(Of PLUS2_64_Form)()
            Assert.True(Until(Function() OnForm(Window, Function() Window.MainTabCTRL.Enabled), 60), "tabs not enabled")
        Catch
            Dispose()
            Throw
        End Try
    End Sub

    ' The window is closed first, as a user ends a session (the only meter: ORION closes with it).
    Public Sub Dispose() Implements IDisposable.Dispose
        If Window IsNot Nothing Then
            Try
                Window.BeginInvoke(Sub() Window.Close())
            Catch ex As Exception
            End Try
            Until(Function() Window.IsDisposed, 20)
        End If
        If Start IsNot Nothing Then Quit(Start)
        Meter.Stop()
    End Sub

    ' Brings up the tab a control is on, as a user does before using it.
    Private Shared Sub ShowTab(c As Control)
        For Each page In Enumerable.Repeat(c, 1).Concat(Ancestors(c)).OfType(Of TabPage)()
            CType(page.Parent, TabControl).SelectedTab = page
        Next
    End Sub

    Private Shared Iterator Function Ancestors(c As Control) As IEnumerable(Of Control)
        Do While c.Parent IsNot Nothing
            c = c.Parent
            Yield c
        Loop
    End Function

    ' What a mouse click runs (a check box has no PerformClick), on its window's thread, once its tab
    ' is up. Under Mono a control whose handle is not made yet runs Invoke on the calling thread,
    ' so the window is the one invoked.
    Public Shared Sub Click(c As Control)
        Dim f = c.FindForm()
        OnForm(f, Sub()
                      ShowTab(c)
                      GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
                  End Sub)
    End Sub

    ' The same, without waiting: for a click that opens a dialog.
    Public Shared Sub ClickLater(c As Control)
        c.FindForm().BeginInvoke(Sub() Click(c))
    End Sub

    ' Types text into a box and presses Enter.
    Public Shared Sub Enter(box As TextBox, text As String)
        OnForm(box.FindForm(), Sub()
                        ShowTab(box)
                        box.Text = text
                        GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(box, {New KeyPressEventArgs(ChrW(13))})
                    End Sub)
    End Sub

    Public Function Display(Of T As Control)() As T
        Return OnForm(Window, Function() Window.SplitContainer1.Controls.Cast(Of Control).SelectMany(Function(p) p.Controls.Cast(Of Control)).Concat(Window.TableLayoutPanel1.Controls.Cast(Of Control)).OfType(Of T)().Single())
    End Function

    ' The reading on the big number.
    Public Function Shown() As String
        Dim number = Display(Of DisplayNumber)()
        Return OnForm(Window, Function() number.NumericValueLBL.Text & " " & number.MeasureLBL.Text)
    End Function

    ' True once the big number shows the text.
    Public Function Shows(text As String, Optional seconds As Integer = 20) As Boolean
        Return Until(Function() Shown() = text, seconds)
    End Function
End Class

Public Class PLUS2_64_FormTests
    Implements IClassFixture(Of Plus2In64Mode)
    Private ReadOnly P As Plus2In64Mode, W As PLUS2_64_Form

    Public Sub New(session As Plus2In64Mode)
        P = session
        W = session.Window
        P.Meter.Power = 2.5
        Plus2In64Mode.Enter(W.MulFactorTXT, "1")
        Plus2In64Mode.Click(W.RangeAuto)
        Plus2In64Mode.Click(W.NumberCHKBX)
        If Not OnForm(W, Function() W.PowerCHBX.Checked) Then Plus2In64Mode.Click(W.PowerCHBX)
    End Sub

    Private Shared Function NewFile(extension As String) As String
        Return Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N").Remove(8) & extension)
    End Function

    ' Opening: head in the title, EEPROM read (progress bar done, ranges from FSSCH), tabs enabled,
    ' measuring.
    <Fact>
    Public Sub OpensWithTheHeadAndEEPROMAndMeasures()
        Assert.Equal("ORION - 64 sample/second VERSION!!!!      Sensor Name: PM10D20U  Sensor Serial Number: 640002|False|True|0 - 100 W|0 - 10 W|0 - 1000 mW|True",
                     OnForm(W, Function() String.Join("|", W.Text, W.ReadingEEPROMProgBar.Visible, W.ReadingEEPROMProgBar.Value = W.ReadingEEPROMProgBar.Maximum,
                                                      W.Range1.Text, W.Range10.Text, W.Range100.Text, W.MainTabCTRL.Enabled)))
        Assert.True(Until(Function() Math.Abs(Double.Parse(P.Shown().Split(" "c)(0), Globalization.CultureInfo.InvariantCulture) / 2.5 - 1) < 0.05), P.Shown())
    End Sub

    ' Number, trend (small number and chart), needle with its tuning; the thermometer.
    <Fact>
    Public Sub ShowsTheReadingInEachDisplayMode()
        PickWavelength("10600") ' coefficient 0.98
        Assert.True(P.Shows("2.450 W"))
        Plus2In64Mode.Click(W.TrendCHKBX)
        Dim trend = P.Display(Of Graph)(), small = P.Display(Of NumberForGraph)()
        Assert.True(Until(Function() OnForm(W, Function() trend.Visible And small.Visible And Not P.Display(Of DisplayNumber)().Visible And small.NumValueLBL.Text = "2.450" And trend.Chart1.Series(0).Points.Count > 10)))
        Plus2In64Mode.Click(W.NeedleCHKBX)
        Dim needle = P.Display(Of NeedleGraph)()
        Assert.True(Until(Function() OnForm(W, Function() needle.Visible And Not trend.Visible And needle.NumberLBL.Text = "2.450")))
        OnForm(W, Sub() needle.StartBTN.PerformClick())
        P.Meter.Power = 2.6
        Assert.True(Until(Function() OnForm(W, Function() needle.StartBTN.Text = "STOP TUNING" And needle.MaxLBL.Text = "2.548")), OnForm(W, Function() needle.MaxLBL.Text))
        Assert.Equal("0.000", OnForm(W, Function()
                                            needle.ResetBTN.PerformClick()
                                            Return needle.MaxLBL.Text
                                        End Function))
        Assert.Equal("START TUNING|------", OnForm(W, Function()
                                                        needle.StartBTN.PerformClick()
                                                        Return needle.StartBTN.Text & "|" & needle.MaxLBL.Text
                                                    End Function))
        Dim thermometer = P.Display(Of Thermometer2)()
        Assert.Equal(25.3, CDbl(OnForm(W, Function() GetType(Thermometer2).GetField("_value", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(thermometer))), 3)
    End Sub

    ' What the meter reports: overflow of the range (dashes) and a hot head (COOL HEAD!).
    <Fact>
    Public Sub ShowsOverflowAndCool()
        Plus2In64Mode.Click(W.Range100)
        Dim stats = P.Display(Of StatisticsCTRL)()
        Assert.True(Until(Function() P.Shown() = "----- mW" And OnForm(W, Function() stats.OverflowLBL.Visible)), P.Shown())
        P.Meter.Power = 0.5
        Assert.True(Until(Function() P.Shown().EndsWith(" mW") And Not P.Shown().StartsWith("-")), P.Shown())
        P.Meter.Temperature = 70
        Assert.True(Until(Function() OnForm(W, Function() W.PanelCOOL.Visible And W.COOL_LBL.Text = "COOL HEAD!") And P.Shown().StartsWith("-----")))
        P.Meter.Temperature = 25.3
        Assert.True(Until(Function() OnForm(W, Function() Not W.PanelCOOL.Visible) And Not P.Shown().StartsWith("-")))
    End Sub

    ' Ranges: x1 and x10 in W, x100 in mW, auto following the power.
    <Fact>
    Public Sub RangesScaleTheReading()
        PickWavelength("10600")
        Plus2In64Mode.Click(W.Range1)
        Assert.True(P.Shows("2.450 W"))
        Assert.True(OnForm(W, Function() W.Range1.Checked And Not W.RangeAuto.Checked))
        P.Meter.Power = 0.5
        Plus2In64Mode.Click(W.Range100)
        Assert.True(P.Shows("490.000 mW"))
        Plus2In64Mode.Click(W.RangeAuto)
        Assert.True(P.Shows("490.000 mW"))
        P.Meter.Power = 5
        Assert.True(P.Shows("4.900 W"))
    End Sub

    ' Energy mode shows each pulse in J; power mode comes back in W.
    <Fact>
    Public Sub EnergyModeShowsEachPulse()
        PickWavelength("10600")
        P.Meter.Power = 0
        Plus2In64Mode.Click(W.EnergyCHBX)
        Assert.True(Until(Function() P.Shown().EndsWith(" J") And OnForm(W, Function() P.Display(Of DisplayNumber)().EnergyLed1.Visible And Not W.PowerCHBX.Checked)))
        Thread.Sleep(1500)
        P.Meter.Pulse(1.0)
        Assert.True(Until(Function() Math.Abs(Double.Parse(P.Shown().Split(" "c)(0), Globalization.CultureInfo.InvariantCulture) - 0.98) < 0.03), P.Shown())
        Plus2In64Mode.Click(W.PowerCHBX)
        P.Meter.Power = 2.5
        Assert.True(P.Shows("2.450 W"))
    End Sub

    ' Response time: natural sends *SLOW:, accelerated *FAST:; reading goes on after each.
    <Fact>
    Public Sub ResponseTimeSwitchesTheMeter()
        PickWavelength("10600")
        Plus2In64Mode.Click(W.AccNaturalCHBX)
        Assert.True(Until(Function() Not P.Meter.Fast And OnForm(W, Function() W.AccStatusLBL64.Text) = "Response Time: NATURAL"))
        P.Meter.Power = 3
        Assert.True(P.Shows("2.940 W"), P.Shown())
        Plus2In64Mode.Click(W.AccAccCHBX)
        Assert.True(Until(Function() P.Meter.Fast And OnForm(W, Function() W.AccStatusLBL64.Text) = "Response Time: ACCELERATED"))
        P.Meter.Power = 2.5
        Assert.True(P.Shows("2.450 W"))
    End Sub

    ' Opens the wavelength dialog, as a user does: its Select button, then a look at it.
    Private Function OpenWavelengths() As LambdaEdit
        Plus2In64Mode.ClickLater(W.SelectLambdaBTN)
        Dim dialog = Program.Window(Of LambdaEdit)()
        Thread.Sleep(500)
        Return dialog
    End Function

    ' Chooses a wavelength button in the wavelength dialog.
    Private Sub PickWavelength(lambda As String)
        Dim dialog = OpenWavelengths()
        Dim button = OnForm(dialog, Function() dialog.Controls.Find("FixedLambdaBTN1", True).Concat(dialog.Controls.Find("FixedLambdaBTN2", True)).Concat(dialog.Controls.Find("UserLambdaBTN1", True)).Cast(Of CheckBox).First(Function(b) b.Text = lambda))
        ' Clicked again while the dialog still shows: under load a first click can come before it is ready.
        Assert.True(Until(Function()
                              If dialog.Visible Then Plus2In64Mode.Click(button)
                              Return Not dialog.Visible And OnForm(W, Function() W.LambdaLBL.Text) = lambda & "nm"
                          End Function))
    End Sub

    ' A fixed wavelength and a user wavelength change the reading by their coefficient.
    <Fact>
    Public Sub WavelengthsCorrectTheReading()
        PickWavelength("10600")
        Assert.True(P.Shows("2.450 W"))
        Assert.Equal("Wavelength: 10600nm", OnForm(W, Function() W.LambdaTXT64.Text))
        Dim dialog = OpenWavelengths()
        Assert.Equal("Edit Lambda from 200nm to 2100nm", OnForm(dialog, Function() dialog.EditLambdaLBL.Text))
        OnForm(dialog, Sub() dialog.UserLambdaTXT.Text = "532")
        Plus2In64Mode.Click(dialog.EditUserLambdaBTN1)
        Plus2In64Mode.Click(dialog.UserLambdaBTN1)
        Assert.True(P.Shows("2.520 W"))
    End Sub

    ' ZERO asks first, shows the zeroing notice and zeroes the meter; OFFSET takes the reading off.
    <Fact>
    Public Sub ZeroAndOffset()
        PickWavelength("10600")
        P.Meter.Zeroed = False
        Assert.True(P.Shows("2.452 W"), P.Shown())
        Dim ask = Answer("WARNING", "OK")
        Plus2In64Mode.ClickLater(W.ZeroADCBTN)
        Assert.Contains("reset ADC", ask.Result)
        Dim notice = Program.Window(Of ZeroingForm)()
        Assert.True(Until(Function() Not notice.Visible And P.Meter.Zeroed))
        Assert.True(P.Shows("2.450 W"))
        Plus2In64Mode.Click(W.OffSetCHKBX)
        Assert.True(P.Shows("0.000 W"))
        Dim number = P.Display(Of DisplayNumber)()
        Assert.Equal("True 2.450", OnForm(W, Function() number.OffsetLBL.Visible & " " & number.OffSetValLBL.Text))
        P.Meter.Power = 3
        Assert.True(P.Shows("0.490 W"))
        Plus2In64Mode.Click(W.OffSetCHKBX)
        Assert.True(P.Shows("2.940 W"))
        Assert.False(OnForm(W, Function() number.OffsetLBL.Visible))
    End Sub

    ' Process limits: ticked, max and min entered: lines on the number, band on the graph, red
    ' outside.
    <Fact>
    Public Sub ProcessLimitsMarkTheReading()
        PickWavelength("10600")
        If OnForm(W, Function() W.SetLimitsCHBX.Checked) Then Plus2In64Mode.Click(W.SetLimitsCHBX)
        Plus2In64Mode.Click(W.SetLimitsCHBX)
        Plus2In64Mode.Enter(W.LimitsMaxTXT, "3")
        Plus2In64Mode.Enter(W.LimitsMINTXT, "2")
        Dim number = P.Display(Of DisplayNumber)(), trend = P.Display(Of Graph)()
        Assert.True(Until(Function() OnForm(W, Function() number.ProcessMaxLine.Visible And number.ProcessMinLine.Visible And trend.ProcessLimitMax = 3 And trend.ProcessLimitMin = 2 And number.NumericValueLBL.ForeColor <> Drawing.Color.Red)))
        P.Meter.Power = 3.5
        Assert.True(Until(Function() OnForm(W, Function() number.NumericValueLBL.ForeColor = Drawing.Color.Red)))
        Plus2In64Mode.Enter(W.LimitsMaxTXT, "1") ' max not above min: unticking still turns them off
        Plus2In64Mode.Click(W.SetLimitsCHBX)
        Assert.True(Until(Function() OnForm(W, Function() Not number.ProcessMaxLine.Visible And number.NumericValueLBL.ForeColor <> Drawing.Color.Red)))
    End Sub

    ' Statistics: type and duration, SAVE to a file with the blinking label, STOP, RESET; Off
    ' allows no saving.
    <Fact>
    Public Sub StatisticsSaveAFile()
        Dim file = NewFile(".txt")
        OnForm(W, Sub() W.StatModeCMB.SelectedItem = "Off")
        Assert.False(OnForm(W, Function() W.StatSaveBTN.Enabled))
        OnForm(W, Sub() W.StatModeCMB.SelectedItem = "Continuos")
        For Each box In {W.StatHoursTXT, W.StatMinTXT, W.StatSecTXT}
            Plus2In64Mode.Enter(box, If(box Is W.StatSecTXT, "1", "0"))
        Next
        Dim dialog = Answer("Save", "Save", file)
        Plus2In64Mode.Click(W.StatSaveBTN)
        dialog.Wait()
        Assert.Equal("STOP True", OnForm(W, Function() W.StatSaveBTN.Text & " " & W.StatSavingLBL64.Visible))
        Dim colours As New HashSet(Of Drawing.Color)
        Assert.True(Until(Function()
                              colours.Add(OnForm(W, Function() W.StatSavingLBL64.BackColor))
                              Return colours.Count > 1
                          End Function, 5), "not blinking")
        Thread.Sleep(2500)
        Plus2In64Mode.Click(W.StatSaveBTN)
        Assert.Equal("SAVE... False", OnForm(W, Function() W.StatSaveBTN.Text & " " & W.StatSavingLBL64.Visible))
        Dim lines = IO.File.ReadAllLines(file)
        Assert.Equal("PM10D20U" & vbTab & "640002", String.Join(vbTab, lines(1).Split(CChar(vbTab)).Take(2)))
        Assert.True(lines.Length >= 6, String.Join("|", lines))
        Dim stats = P.Display(Of StatisticsCTRL)()
        Assert.Equal("------", OnForm(W, Function()
                                             W.ResetStatBTN.PerformClick()
                                             Return stats.NumSamplesLBL.Text
                                         End Function))
    End Sub

    ' The statistics fit the window's slot: each label as tall as its font and as wide as its text.
    <Fact>
    Public Sub StatisticsAreReadableInTheirSlot()
        Dim stats = P.Display(Of StatisticsCTRL)()
        OnForm(W, Sub() W.StatModeCMB.SelectedItem = "Continuos")
        Assert.True(Until(Function() OnForm(W, Function() stats.MaxLBL.Text) <> "------"))
        Dim clipped = OnForm(W, Function() String.Join(", ", stats.TableLayoutPanel1.Controls.OfType(Of Label)().Where(Function(l) l.Height < l.Font.Height OrElse l.Width < TextRenderer.MeasureText(l.Text, l.Font).Width).Select(Function(l) l.Name & " " & l.Bounds.ToString() & " " & l.Text)))
        Assert.True(clipped = "", clipped)
    End Sub

    ' The rate and duration fields refuse what the code rules out.
    <Fact>
    Public Sub LoggingRefusesBadRates()
        For Each typed In {("LogSecondsTXT", "0.1", "Minimum logging time is 0.25 s"), ("LogHoursTXT", "3", "exceeds maximum allowed of 2 hrs"), ("LogHoursTXT", "", "Please complete all sampling rate fields"), ("TDLogHoursTXT", "601", "600 hrs")}
            OnForm(W, Sub()
                          W.LogHoursTXT.Text = "00" : W.LogMinutesTXT.Text = "00" : W.LogSecondsTXT.Text = "01"
                          W.TDLogHoursTXT.Text = "00" : W.TDLogMinutesTXT.Text = "00" : W.TDLogSecondsTXT.Text = "10"
                      End Sub)
            Dim box = Answer("ERROR", "OK")
            Plus2In64Mode.Enter(CType(W.Controls.Find(typed.Item1, True)(0), TextBox), typed.Item2)
            Assert.Contains(typed.Item3, box.Result)
        Next
    End Sub

    ' A timed log: SAVE, the blinking label, the log stops by itself and freezes the graph; the file
    ' opens in the viewer with "Load logged data".
    <Fact>
    Public Sub TimedLogStopsByItselfAndLoads()
        Dim file = NewFile(".txt")
        If Not OnForm(W, Function() W.LogTimedCHBX.Checked) Then Plus2In64Mode.Click(W.LogTimedCHBX)
        OnForm(W, Sub()
                      W.LogHoursTXT.Text = "00" : W.LogMinutesTXT.Text = "00"
                      W.TDLogHoursTXT.Text = "00" : W.TDLogMinutesTXT.Text = "00" : W.TDLogSecondsTXT.Text = "00"
                  End Sub)
        Plus2In64Mode.Enter(W.LogSecondsTXT, "0.25")
        Dim refusal = Answer("ERROR!", "OK")
        Plus2In64Mode.Click(W.SaveLogBTN)
        Assert.Contains("smaller then sampling rate", refusal.Result)
        Plus2In64Mode.Enter(W.TDLogSecondsTXT, "2")
        Dim dialog = Answer("Save", "Save", file)
        Plus2In64Mode.Click(W.SaveLogBTN)
        dialog.Wait()
        Assert.Equal("STOP True", OnForm(W, Function() W.SaveLogBTN.Text & " " & W.LogSavingLBL64.Visible))
        Dim trend = P.Display(Of Graph)()
        Assert.True(Until(Function() OnForm(W, Function() W.SaveLogBTN.Text = "SAVE..." And Not W.LogSavingLBL64.Visible And trend.Freeze_CHBX.Checked), 10))
        OnForm(W, Sub() trend.Freeze_CHBX.Checked = False)
        Assert.InRange(IO.File.ReadAllLines(file).Length, 3 + 6, 3 + 11)
        Dim open = Answer("Open logged data file", "Open", file)
        Plus2In64Mode.Click(W.LoadLoggedDataBTN)
        open.Wait()
        Dim viewer = Program.Window(Of LoadDataLogForm)()
        Assert.True(Until(Function() OnForm(viewer, Function() viewer.HeadLBL.Text & " " & viewer.SerialLBL.Text) = "PM10D20U 640002"))
        OnForm(viewer, Sub() viewer.Close())
    End Sub

    ' Scale factor (and its refusals), more and fewer decimals, average.
    <Fact>
    Public Sub ScaleFactorDecimalsAndAverage()
        PickWavelength("10600")
        Plus2In64Mode.Enter(W.MulFactorTXT, "2")
        Assert.True(P.Shows("4.900 W"))
        Assert.Equal("Scale Factor = 2", OnForm(W, Function() W.MulFactorLBL64.Text))
        For Each typed In {("0", "greater than 0"), ("1.2.3", "Not a valid number")}
            Dim box = Answer("ERROR", "OK")
            Plus2In64Mode.Enter(W.MulFactorTXT, typed.Item1)
            Assert.Contains(typed.Item2, box.Result)
        Next
        Plus2In64Mode.Enter(W.MulFactorTXT, "1")
        Assert.True(P.Shows("2.450 W"))
        Plus2In64Mode.Click(W.MoreDecimalsBTN)
        Assert.True(P.Shows("2.4500 W"))
        Plus2In64Mode.Click(W.LessDecimalBTN)
        Plus2In64Mode.Click(W.LessDecimalBTN)
        Assert.True(P.Shows("2.45 W"))
        Plus2In64Mode.Click(W.MoreDecimalsBTN)
        Assert.True(P.Shows("2.450 W"))
        Plus2In64Mode.Enter(W.AverageTXT, "1")
        Assert.Equal("Average: 1 s True", OnForm(W, Function() W.AverageLBL64.Text & " " & W.AverageLBL64.Visible))
        P.Meter.Power = 3
        Assert.True(P.Shows("2.940 W"))
        Dim refusal = Answer("ERROR!", "OK")
        Plus2In64Mode.Enter(W.AverageTXT, "150")
        Assert.Contains("between 0.2s and 99s", refusal.Result)
        Plus2In64Mode.Enter(W.AverageTXT, "0")
        Assert.False(OnForm(W, Function() W.AverageLBL64.Visible))
    End Sub

    ' Beam area: a circle or a rectangle turns the reading into a power density.
    <Fact>
    Public Sub BeamAreaGivesPowerDensity()
        PickWavelength("10600")
        Plus2In64Mode.Click(W.BeamCircularCHBX)
        OnForm(W, Sub() W.BeamCircDiamTXT.Text = "10")
        Assert.True(P.Shows("3.119 W/cm2"))
        Dim refusal = Answer("ERROR", "OK")
        OnForm(W, Sub() W.BeamCircDiamTXT.Text = "500")
        Assert.Contains("between 0.02mm and 198mm", refusal.Result)
        Dim typo = Answer("ERROR", "OK")
        OnForm(W, Sub() GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(W.BeamCircDiamTXT, {New KeyPressEventArgs("a"c)}))
        Assert.Contains("not a number", typo.Result)
        Plus2In64Mode.Click(W.BeamRectCHBX)
        OnForm(W, Sub()
                      W.BeamRectWidthTXT.Text = "10"
                      W.BeamRectLengthTXT.Text = "5"
                  End Sub)
        Assert.True(P.Shows("4.900 W/cm2"))
        Plus2In64Mode.Click(W.BeamRectCHBX)
        Assert.True(P.Shows("2.450 W"))
    End Sub

    ' The EEPROM view behind its password, a screenshot to a bitmap file, the calibration date.
    <Fact>
    Public Sub EEPROMViewScreenshotAndCalibrationDue()
        Dim password = Answer("EEPROM Password", "OK")
        Plus2In64Mode.ClickLater(W.EEPROMBTN)
        password.Wait()
        Dim view = Program.Window(Of EEPROMForm)()
        Assert.Equal(5.8275, CType(OnForm(view, Function() view.EEPROM), PLUS2_64_EEPROM).WSENS)
        OnForm(view, Sub() view.Close())
        Dim file = NewFile(".bmp")
        Dim dialog = Answer("Save", "Save", file)
        Plus2In64Mode.Click(W.ScreenShotBTN)
        dialog.Wait()
        Assert.Equal("BM", Text.Encoding.ASCII.GetString(IO.File.ReadAllBytes(file), 0, 2))
        Assert.Equal("15/09/2027 False", OnForm(W, Function() W.CalDueLBL.Text & " " & W.CalDueExpiredLBL64.Visible))
    End Sub
End Class


' The jobs that end the window, each on a meter of its own.
Public Class PLUS2_64_FormEndTests

    ' Activating the window highlights its panel; closing it saves this head's settings and frees
    ' the panel (the only meter: ORION closes); the next opening restores them. An expired
    ' calibration blinks until "Don't remember me again" is ticked.
    <Fact>
    Public Sub ClosingSavesTheSettingsAndFreesThePanel()
        Dim session As New Plus2In64Mode("FT6403", "640003", "150920")
        Try
            Dim w = session.Window
            OnForm(w, Sub() w.Activate())
            Assert.True(Until(Function() OnForm(session.Start, Function() session.Start.RectangleShape1.Visible)))
            If OnForm(w, Function() w.CalDueCHBX.Checked) Then Plus2In64Mode.Click(w.CalDueCHBX)
            Assert.Equal("15/09/2020 True", OnForm(w, Function() w.CalDueLBL.Text & " " & w.CalDueExpiredLBL64.Visible))
            Dim colours As New HashSet(Of Drawing.Color)
            Assert.True(Until(Function()
                                  colours.Add(OnForm(w, Function() w.CalDueExpiredLBL64.BackColor))
                                  Return colours.Count > 1
                              End Function, 5), "not blinking")
            Plus2In64Mode.Click(w.CalDueCHBX)
            Assert.False(OnForm(w, Function() w.CalDueExpiredLBL64.Visible))
            Plus2In64Mode.Enter(w.MulFactorTXT, "2")
            OnForm(w, Sub() w.Close())
            Assert.True(Until(Function() session.Start.IsDisposed))
        Finally
            session.Dispose()
        End Try
        session = New Plus2In64Mode("FT6403", "640003")
        Try
            Dim w = session.Window
            Assert.Equal("Scale Factor = 2 2 True", OnForm(w, Function() w.MulFactorLBL64.Text & " " & w.MulFactorTXT.Text & " " & w.CalDueCHBX.Checked))
            Plus2In64Mode.Enter(w.MulFactorTXT, "1")
        Finally
            session.Dispose()
        End Try
    End Sub

    ' A head taken off while measuring: the notice, the window closes, StartForm shows NO HEAD
    ' until it is fitted again.
    <Fact>
    Public Sub ARemovedHeadIsReported()
        Dim session As New Plus2In64Mode("FT6404", "640004")
        Try
            Dim lost = Answer("CRTICAL ERROR", "OK")
            session.Meter.HeadIn = False
            Assert.Contains("head has been disconnected", lost.Result)
            Assert.True(Until(Function() session.Window.IsDisposed))
            Assert.True(Until(Function() OnForm(session.Start, Function() session.Start.Sensor1FamilyLBL.Text) = "NO HEAD"))
            ' Fitted again, the panel shows it (StartForm stops polling the meter).
            session.Meter.HeadIn = True
            Assert.True(Until(Function() OnForm(session.Start, Function() session.Start.Sensor1FamilyLBL.Text) = "PM10-20D-HP-USB", 30))
        Finally
            session.Dispose()
        End Try
    End Sub

    ' A meter unplugged while measuring: one notice, the window closes, StartForm lets it go.
    <Fact>
    Public Sub AnUnpluggedMeterIsReportedOnce()
        Dim session As New Plus2In64Mode("FT6405", "640005")
        Try
            Dim lost = Answer("CRTICAL ERROR", "OK")
            session.Meter.Stop()
            Assert.Contains("Communication with device lost", lost.Result)
            Assert.True(Until(Function() session.Window.IsDisposed))
            Assert.Null(Answer("CRTICAL ERROR", "OK", seconds:=3).Result)
            Assert.True(Until(Function() session.Start.IsDisposed OrElse OnForm(session.Start, Function() session.Start.SensorFoundLBL.Text) = "Checking for available sensors..."))
        Finally
            session.Dispose()
        End Try
    End Sub

    ' A meter that does not answer: the error, and the window closes (opened as StartForm does).
    <Fact>
    Public Sub AMeterThatDoesNotAnswerIsReported()
        Dim meter = Plug("Plus2", "FT6406", "PM10D20U", "640006", "07")
        meter.Silent = True
        Dim closed As String = Nothing, box As Tasks.Task(Of String) = Nothing
        Try
            OnUiThread(Sub()
                           Dim f As New PLUS2_64_Form With {.DeviceSerial = "FT6406", .DeviceNumber = 1}
                           AddHandler f.MeClosed, Sub(serial) closed = serial
                           box = Answer("COM ERROR!", "OK")
                           Application.Run(f)
                           f.Dispose() ' Mono keeps a form closed in Load among the open ones
                       End Sub)
            Assert.Contains("Critical Error in communication with sensor", box.Result)
            Assert.Equal("FT6406", closed)
        Finally
            meter.Stop()
        End Try
    End Sub
End Class
