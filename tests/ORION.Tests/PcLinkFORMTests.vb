Imports System.Drawing
Imports ORION

' PcLinkFORM as a user runs it: a simulated PC-Link (2.5 W, zeroed), the program, CONNECT, and the
' window StartForm opens, at the CO2 wavelength (coefficient 1).
Public Class PcLinkProgram
    Implements IDisposable
    Public ReadOnly Meter As MeterSim.Meter = Plug("PC-Link", "FTPL01", "PL10D20U", "246810", "1")
    Public ReadOnly Start As StartForm
    Public ReadOnly W As PcLinkFORM

    Public Sub New()
        Me.New(True)
    End Sub

    ' Settle: pick the CO2 wavelength and the number display, whatever the saved settings say.
    Friend Sub New(settle As Boolean)
        Meter.Power = 2.5
        Meter.Zeroed = True
        Start = StartProgram()
        Assert.True(Until(Function() OnForm(Start, Function() Start.ConnectBTN.Enabled)))
        Connect(Start, 1)
        W = Window(Of PcLinkFORM)()
        Assert.True(Until(Function() OnForm(W, Function() W.MainTabCTRL.Enabled), 60))
        If Not settle Then Return
        ChooseWavelength("CO2")
        OnForm(W, Sub() Click(W.NumberCHKBX))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            OnForm(W, Sub() W.Close())
        Catch ex As Exception
        End Try
        Quit(Start)
        Meter.Stop()
    End Sub

    ' The first control of type T in c (on its thread).
    Public Shared Function Find(Of T As Control)(c As Control) As T
        Return c.Controls.OfType(Of T)().Concat(c.Controls.Cast(Of Control)().Select(Function(x) Find(Of T)(x))).FirstOrDefault(Function(x) x IsNot Nothing)
    End Function

    ' A mouse click (check-box buttons have no PerformClick).
    Public Shared Sub Click(c As Control)
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
    End Sub

    ' Types text into a box, then the key (Enter by default); True when the box refused the key.
    Public Shared Function Type(box As TextBox, text As String, Optional key As Char = ChrW(13)) As Boolean
        If text IsNot Nothing Then box.Text = text
        Dim e As New KeyPressEventArgs(key)
        GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(box, {e})
        Return e.Handled
    End Function

    ' Clicks a button on its tab.
    Public Shared Sub Push(b As Button)
        Dim page As Control = b
        Do Until page Is Nothing OrElse TypeOf page Is TabPage
            page = page.Parent
        Loop
        If page IsNot Nothing Then CType(page.Parent, TabControl).SelectedTab = page
        b.PerformClick()
    End Sub

    ' Clicks a button whose handler shows a modal window, without waiting for it.
    Public Sub Press(b As Button)
        W.BeginInvoke(New Action(Sub() Push(b)))
    End Sub

    Public Function Reading() As String
        Return OnForm(W, Function() Find(Of DisplayNumber)(W).NumericValueLBL.Text)
    End Function

    ' Opens the wavelength menu (pressing again, as a user does, when a closing menu ate the click).
    Public Function Menu() As LambdaEditSTRUCT
        Dim m As LambdaEditSTRUCT = Nothing
        For attempt = 1 To 3
            Press(W.SelectLambdaBTN)
            If Until(Function()
                         m = Application.OpenForms.OfType(Of LambdaEditSTRUCT)().FirstOrDefault(Function(f) f.Visible)
                         Return m IsNot Nothing
                     End Function, 10) Then Return m
        Next
        Throw New Xunit.Sdk.XunitException("no wavelength menu")
    End Function

    Public Sub ChooseWavelength(name As String)
        Dim m = Menu()
        OnForm(m, Sub() Click(m.Controls.OfType(Of CheckBox)().Single(Function(b) b.Text = name)))
        Assert.True(Until(Function() OnForm(W, Function() W.LambdaLBL.Text) = name))
    End Sub
End Class

' One window for the jobs that leave it open.
Public Class PcLinkFORMTests
    Implements IClassFixture(Of PcLinkProgram)
    Private ReadOnly P As PcLinkProgram, W As PcLinkFORM

    Public Sub New(program As PcLinkProgram)
        P = program
        W = program.W
    End Sub

    Private Function Shown(Of T As Control)() As T
        Return OnForm(W, Function() PcLinkProgram.Find(Of T)(W))
    End Function

    Private Shared Function NewFile(extension As String) As String
        Return Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N").Remove(8) & extension)
    End Function

    ' Head name and serial in the title, the EEPROM read (bar full, then hidden), the gain and the
    ' wavelength slots (*SETLAM n:) from it, the tabs enabled and the live reading.
    <Fact>
    Public Sub OpeningReadsTheHeadAndTheEepromAndMeasures()
        Assert.True(Until(Function() P.Reading() = "2.500"), P.Reading())
        OnForm(W, Sub()
                      Assert.Equal("ORION      Sensor Name: PL10D20U  Sensor Serial Number: 246810", W.Text)
                      Assert.Equal(W.ReadingEEPROMProgBar.Maximum, W.ReadingEEPROMProgBar.Value)
                      Assert.False(W.ReadingEEPROMProgBar.Visible Or W.ReadingEEPROMLBL.Visible)
                      Assert.True(W.EEPROMBTN.Enabled And W.Range1.Checked And Not W.Range100.Checked)
                      Assert.Equal("0 - 10 W|0 - 1 W", W.Range1.Text & "|" & W.Range100.Text)
                      Assert.Equal("Wavelength: CO2", W.LambdaTXT.Text)
                  End Sub)
        Dim m = P.Menu()
        Assert.Equal("CO2 True|--- False|YAG True|--- False|VIS True|--- False", OnForm(m, Function() String.Join("|", {m.L1_BTN, m.L2_BTN, m.L3_BTN, m.L4_BTN, m.L5_BTN, m.L6_BTN}.Select(Function(b) b.Text & " " & b.Enabled))))
        OnForm(m, Sub() m.Close())
    End Sub

    ' Number, trend and needle (with its tuning) show the live reading; the temperature, the
    ' overflow and the hot head the meter reports.
    <Fact>
    Public Sub DisplaysShowTheReadingAndTheMeterState()
        OnForm(W, Sub() PcLinkProgram.Click(W.TrendCHKBX))
        Assert.True(Until(Function() OnForm(W, Function() Shown(Of Graph)().Visible AndAlso Shown(Of NumberForGraph)().NumValueLBL.Text = "2.500")))
        OnForm(W, Sub() PcLinkProgram.Click(W.NeedleCHKBX))
        Dim needle = Shown(Of NeedleGraph)()
        Assert.True(Until(Function() OnForm(W, Function() needle.Visible AndAlso needle.NumberLBL.Text = "2.500")))
        OnForm(W, Sub() needle.StartBTN.PerformClick())
        Assert.Equal("STOP TUNING", OnForm(W, Function() needle.StartBTN.Text))
        OnForm(W, Sub() needle.ResetBTN.PerformClick())
        OnForm(W, Sub() needle.StartBTN.PerformClick())
        Assert.Equal("START TUNING", OnForm(W, Function() needle.StartBTN.Text))
        OnForm(W, Sub() PcLinkProgram.Click(W.NumberCHKBX))
        Assert.True(OnForm(W, Function() Shown(Of DisplayNumber)().Visible And Not needle.Visible And W.NumberCHKBX.Checked And Not W.NeedleCHKBX.Checked))

        Dim stats = Shown(Of StatisticsCTRL)()
        Assert.True(Until(Function() OnForm(W, Function() stats.TemperatureLBL.Text) = "T 25.3 °C"))
        Try
            P.Meter.Power = 12
            Assert.True(Until(Function() P.Reading() = "-----" And OnForm(W, Function() stats.OverflowLBL.Visible And stats.OverflowLBL.Text = "OVERFLOW!!")))
            P.Meter.Power = 2.5
            P.Meter.Temperature = 70
            Assert.True(Until(Function() OnForm(W, Function() W.PanelCOOL.Visible And stats.OverflowLBL.Text = "COOL HEAD!!")))
        Finally
            P.Meter.Power = 2.5
            P.Meter.Temperature = 25.3
        End Try
        Assert.True(Until(Function() P.Reading() = "2.500" And Not OnForm(W, Function() W.PanelCOOL.Visible Or stats.OverflowLBL.Visible)))
    End Sub

    ' The range is the meter's; energy gives one reading in J per pulse, also for equal pulses.
    <Fact>
    Public Sub RangeAndMeasureMode()
        OnForm(W, Sub() PcLinkProgram.Click(W.Range100))
        Assert.True(OnForm(W, Function() W.Range1.Checked And Not W.Range100.Checked))

        Dim chart = Shown(Of EnergyFitGraph)()
        Try
            OnForm(W, Sub() PcLinkProgram.Click(W.EnergyCHBX))
            Assert.True(OnForm(W, Function() Shown(Of DisplayNumber)().MeasureLBL.Text = "J" And W.Range1.Text = "0 - 10 J" And Not W.PowerCHBX.Checked))
            For Each joules In {0.75, 0.75, 1.25}
                Dim before = OnForm(W, Function() chart.Chart1.Series(0).Points.Count)
                P.Meter.Pulse(joules)
                Assert.True(Until(Function() OnForm(W, Function() chart.Chart1.Series(0).Points.Count) = before + 1))
                Assert.Equal(joules.ToString("0.000"), P.Reading())
            Next
        Finally
            OnForm(W, Sub() PcLinkProgram.Click(W.PowerCHBX))
            P.Meter.Power = 2.5
        End Try
        Assert.True(Until(Function() P.Reading() = "2.500" And OnForm(W, Function() Shown(Of DisplayNumber)().MeasureLBL.Text) = "W"))
    End Sub

    ' A calibrated slot of the menu is selected with "*SETLAM n:"; the meter's coefficient changes the reading.
    <Fact>
    Public Sub WavelengthChangesTheReading()
        Try
            P.ChooseWavelength("VIS")
            Assert.Equal(5, P.Meter.Lambda)
            Assert.True(Until(Function() P.Reading() = "2.450"), P.Reading() & " " & P.Meter.Lambda)
            Assert.Equal("Wavelength: VIS", OnForm(W, Function() W.LambdaTXT.Text))
        Finally
            P.ChooseWavelength("CO2")
        End Try
        Assert.Equal(1, P.Meter.Lambda)
        Assert.True(Until(Function() P.Reading() = "2.500"), P.Reading())
    End Sub

    ' Zero ADC asks first, shows the zeroing notice and zeroes the meter; the offset subtracts
    ' the reading of the moment it is ticked.
    <Fact>
    Public Sub ZeroAndOffset()
        P.Meter.Zeroed = False
        Assert.True(Until(Function() P.Reading() = "2.502"))
        Dim ask = Answer("WARNING", "Cancel")
        OnForm(W, Sub() PcLinkProgram.Push(W.ZeroADCBTN))
        Assert.Contains("reset ADC", ask.Result)
        Assert.False(P.Meter.Zeroed)
        ask = Answer("WARNING", "OK")
        P.Press(W.ZeroADCBTN)
        Assert.True(Until(Function() Application.OpenForms.Cast(Of Form)().Any(Function(f) f.Text = "Zeroing" And f.Visible)))
        Assert.True(Until(Function() P.Reading() = "2.500"))
        Assert.True(P.Meter.Zeroed)

        OnForm(W, Sub() W.OffSetCHKBX.Checked = True)
        Assert.True(Until(Function() P.Reading() = "0.000"))
        Assert.True(OnForm(W, Function() Shown(Of DisplayNumber)().OffSetValLBL.Visible))
        P.Meter.Power = 3
        Assert.True(Until(Function() P.Reading() = "0.500"))
        OnForm(W, Sub() W.OffSetCHKBX.Checked = False)
        Assert.True(Until(Function() P.Reading() = "3.000"))
        P.Meter.Power = 2.5
    End Sub

    ' Limits take effect with the box and with Enter (max above min only); a reading outside them
    ' turns red and the lines show on the number and the graph.
    <Fact>
    Public Sub ProcessLimits()
        Dim number = Shown(Of DisplayNumber)(), graph = Shown(Of Graph)()
        Try
            Assert.True(OnForm(W, Function() PcLinkProgram.Type(W.LimitsMaxTXT, "", "a"c)))
            OnForm(W, Sub()
                          W.LimitsMaxTXT.Text = "2"
                          W.LimitsMINTXT.Text = "3"
                          W.SetLimitsCHBX.Checked = True
                      End Sub)
            Assert.False(OnForm(W, Function() number.ProcessMaxLine.Visible))
            OnForm(W, Sub()
                          PcLinkProgram.Type(W.LimitsMINTXT, "1")
                          PcLinkProgram.Type(W.LimitsMaxTXT, "2")
                      End Sub)
            Assert.True(OnForm(W, Function() number.ProcessMaxLine.Visible And number.ProcessMinLine.Visible And graph.ProcessLimitMax = 2 And graph.ProcessLimitMin = 1))
            Assert.True(Until(Function() OnForm(W, Function() number.NumericValueLBL.ForeColor) = Color.Red))
            OnForm(W, Sub() PcLinkProgram.Type(W.LimitsMaxTXT, "3"))
            Assert.True(Until(Function() OnForm(W, Function() number.NumericValueLBL.ForeColor) <> Color.Red))
            OnForm(W, Sub() PcLinkProgram.Type(W.LimitsMaxTXT, "0")) ' max not above min: unticking still turns them off
        Finally
            OnForm(W, Sub() W.SetLimitsCHBX.Checked = False)
        End Try
        Assert.False(OnForm(W, Function() number.ProcessMaxLine.Visible))
    End Sub

    ' A 2 s repeated statistic saved to a file, with the blinking label, then stopped.
    <Fact>
    Public Sub StatisticsSavedToAFile()
        Dim file = NewFile(".txt"), stats = Shown(Of StatisticsCTRL)()
        Assert.True(OnForm(W, Function() PcLinkProgram.Type(W.StatSecTXT, "", "a"c)))
        OnForm(W, Sub()
                      W.StatHoursTXT.Text = "00"
                      W.StatMinTXT.Text = "00"
                      PcLinkProgram.Type(W.StatSecTXT, "2")
                      W.StatModeCMB.SelectedItem = "Repeated"
                      PcLinkProgram.Push(W.ResetStatBTN)
                  End Sub)
        Assert.True(Until(Function() OnForm(W, Function() stats.NumSamplesLBL.Text) <> "------"))
        Dim dialog = Answer("Save", "Save", file)
        P.Press(W.StatSaveBTN)
        dialog.Wait()
        Assert.True(Until(Function() OnForm(W, Function() W.StatSaveBTN.Text = "STOP" And W.StatSavingLBL.Visible And W.StatSavingLBL.BackColor = Color.LightSteelBlue)))
        Assert.True(Until(Function() IO.File.ReadAllLines(file).Length >= 6))
        OnForm(W, Sub() PcLinkProgram.Push(W.StatSaveBTN))
        Assert.False(OnForm(W, Function() W.StatSavingLBL.Visible Or W.StatSaveBTN.Text <> "SAVE..."))
        Dim lines = IO.File.ReadAllLines(file), row = lines(4).Split(ControlChars.Tab)
        Assert.Contains("PL10D20U", lines(1))
        Assert.Equal({"Repeated", "2"}, lines(2).Split(ControlChars.Tab).Where(Function(x, i) i = 1 Or i = 3))
        Assert.Equal("2.500|2.500", row(3) & "|" & row(4))
    End Sub

    ' A timed log at 0.5 s for 2 s stops by itself, freezes the graph and opens in the viewer;
    ' empty fields, rates below 0.25 s or above 2 h, logs above 600 h and windows shorter than the
    ' rate are refused.
    <Fact>
    Public Sub DataLoggingStopsByItselfAndLoads()
        Dim file = NewFile(".txt")
        OnForm(W, Sub()
                      W.LogHoursTXT.Text = "00"
                      W.LogMinutesTXT.Text = ""
                      W.LogTimedCHBX.Checked = True
                      W.TDLogHoursTXT.Text = "00"
                      W.TDLogMinutesTXT.Text = "00"
                  End Sub)
        Dim refusal = Answer("ERROR", "OK")
        OnForm(W, Sub() PcLinkProgram.Type(W.LogSecondsTXT, "1"))
        Assert.Contains("complete all sampling rate fields", refusal.Result)
        refusal = Answer("ERROR", "OK")
        OnForm(W, Sub()
                      W.LogMinutesTXT.Text = "00"
                      PcLinkProgram.Type(W.LogSecondsTXT, "0.1")
                  End Sub)
        Assert.Contains("0.25 s", refusal.Result)
        refusal = Answer("ERROR", "OK")
        OnForm(W, Sub()
                      W.LogHoursTXT.Text = "03"
                      PcLinkProgram.Type(W.LogSecondsTXT, "1")
                  End Sub)
        Assert.Contains("maximum allowed of 2 hrs", refusal.Result)
        Assert.Equal("00:00:10", OnForm(W, Function() W.LogHoursTXT.Text & ":" & W.LogMinutesTXT.Text & ":" & W.LogSecondsTXT.Text))
        refusal = Answer("ERROR", "OK")
        OnForm(W, Sub() PcLinkProgram.Type(W.TDLogHoursTXT, "601"))
        Assert.Contains("maximum allowed of 600 hrs", refusal.Result)
        Assert.Equal("00:00:10", OnForm(W, Function() W.TDLogHoursTXT.Text & ":" & W.TDLogMinutesTXT.Text & ":" & W.TDLogSecondsTXT.Text))
        refusal = Answer("ERROR!", "OK")
        OnForm(W, Sub()
                      PcLinkProgram.Type(W.LogSecondsTXT, "5")
                      W.TDLogSecondsTXT.Text = "2"
                      PcLinkProgram.Push(W.SaveLogBTN)
                  End Sub)
        Assert.Contains("smaller then sampling rate", refusal.Result)

        Dim dialog = Answer("Save", "Save", file)
        OnForm(W, Sub() PcLinkProgram.Type(W.LogSecondsTXT, "0.5"))
        P.Press(W.SaveLogBTN)
        dialog.Wait()
        Assert.True(Until(Function() OnForm(W, Function() W.SaveLogBTN.Text = "STOP" And W.LogSavingLBL.Visible)))
        Assert.True(Until(Function() OnForm(W, Function() W.SaveLogBTN.Text = "SAVE..." And Not W.LogSavingLBL.Visible)))
        Assert.True(OnForm(W, Function() Shown(Of Graph)().Freeze_CHBX.Checked))
        OnForm(W, Sub()
                      Shown(Of Graph)().Freeze_CHBX.Checked = False
                      W.LogTimedCHBX.Checked = False
                  End Sub)
        Assert.Contains("2.500", IO.File.ReadAllLines(file).Last())

        dialog = Answer("Open", "Open", file)
        P.Press(W.LoadLoggedDataBTN)
        dialog.Wait()
        Dim viewer = Window(Of LoadDataLogForm)(20)
        ' The viewer's labels keep their designer text ("55.555", "---") until the file is read.
        Assert.True(Until(Function() OnForm(viewer, Function() viewer.MaxLBL.Text & " " & viewer.SerialLBL.Text) = "2.500 246810"))
        OnForm(viewer, Sub() viewer.Close())
    End Sub

    ' Scale factor, decimals, average, beam area and density, the EEPROM behind its password and
    ' the screenshot.
    <Fact>
    Public Sub AdvancedSettings()
        Dim refusal = Answer("ERROR", "OK")
        OnForm(W, Sub() PcLinkProgram.Type(W.MulFactorTXT, "0"))
        Assert.Contains("greater than 0", refusal.Result)
        refusal = Answer("ERROR", "OK")
        OnForm(W, Sub() PcLinkProgram.Type(W.MulFactorTXT, "1.2.3"))
        Assert.Contains("Not a valid number", refusal.Result)
        Try
            OnForm(W, Sub() PcLinkProgram.Type(W.MulFactorTXT, "2"))
            Assert.True(Until(Function() P.Reading() = "5.000"))
            Assert.Equal("Scale Factor = 2|0 - 20 W", OnForm(W, Function() W.MulFactorLBL.Text & "|" & W.Range1.Text))
        Finally
            OnForm(W, Sub() PcLinkProgram.Type(W.MulFactorTXT, "1"))
        End Try

        OnForm(W, Sub() PcLinkProgram.Push(W.MoreDecimalsBTN))
        Assert.True(Until(Function() P.Reading() = "2.5000"))
        OnForm(W, Sub()
                      PcLinkProgram.Push(W.LessDecimalBTN)
                      PcLinkProgram.Push(W.LessDecimalBTN)
                  End Sub)
        Assert.True(Until(Function() P.Reading() = "2.50"))
        OnForm(W, Sub() PcLinkProgram.Push(W.MoreDecimalsBTN))

        refusal = Answer("ERROR!", "OK")
        OnForm(W, Sub() PcLinkProgram.Type(W.AverageTXT, "100"))
        Assert.Contains("between 0.2s and 99s", refusal.Result)
        OnForm(W, Sub() PcLinkProgram.Type(W.AverageTXT, "1"))
        Assert.True(OnForm(W, Function() W.AverageLBL.Visible And W.AverageLBL.Text = "Average: 1 s"))
        P.Meter.Power = 3
        Assert.True(Until(Function() P.Reading() = "3.000"))
        OnForm(W, Sub() PcLinkProgram.Type(W.AverageTXT, "0"))
        P.Meter.Power = 2.5

        Try
            OnForm(W, Sub()
                          W.BeamCircularCHBX.Checked = True
                          W.BeamCircDiamTXT.Text = "20"
                      End Sub)
            Assert.Equal("3.1416", OnForm(W, Function() W.BeamAreaTXT.Text))
            Assert.True(Until(Function() P.Reading() = "0.796" And OnForm(W, Function() Shown(Of DisplayNumber)().MeasureLBL.Text) = "W/cm2"))
            refusal = Answer("ERROR", "OK")
            OnForm(W, Sub()
                          W.BeamRectCHBX.Checked = True
                          W.BeamRectLengthTXT.Text = "10"
                          W.BeamRectWidthTXT.Text = "100"
                      End Sub)
            Assert.Contains("between 0.01mm and 99mm", refusal.Result)
            Assert.Equal("0.0400", OnForm(W, Function() W.BeamAreaTXT.Text))
            OnForm(W, Sub()
                          W.BeamRectWidthTXT.Text = "10"
                          W.BeamRectLengthTXT.Text = "10"
                      End Sub)
            Assert.True(Until(Function() P.Reading() = "2.500" And OnForm(W, Function() W.BeamAreaTXT.Text) = "1.0000"))
        Finally
            OnForm(W, Sub() W.BeamRectCHBX.Checked = False)
        End Try
        Assert.Equal("W", OnForm(W, Function() Shown(Of DisplayNumber)().MeasureLBL.Text))

        Dim password = Answer("EEPROM Password", "OK")
        P.Press(W.EEPROMBTN)
        password.Wait()
        Dim view As EEPROMForm = Nothing
        Assert.True(Until(Function()
                              view = Application.OpenForms.OfType(Of EEPROMForm)().FirstOrDefault(Function(f) f.Visible)
                              Return view IsNot Nothing
                          End Function))
        Assert.Equal("PL10D20U", OnForm(view, Function() CType(view.EEPROM, PcLinkEEPROM).HEADN.Substring(0, 8)))
        OnForm(view, Sub() view.Close())

        Dim shot = NewFile(".bmp")
        Dim save = Answer("Save", "Save", shot)
        P.Press(W.ScreenShotBTN)
        save.Wait()
        Assert.True(Until(Function() IO.File.Exists(shot) AndAlso New FileInfo(shot).Length > 0))
    End Sub
End Class

' Closing, highlighting and losing the meter, each with a program of its own.
Public Class PcLinkFORMClosingTests

    ' Activating the window highlights its panel; closing saves the settings, closes the meter
    ' and frees the panel (one meter: ORION closes); the next opening restores the settings.
    <Fact>
    Public Sub ClosingSavesTheSettingsAndTheNextOpeningRestoresThem()
        Dim p As New PcLinkProgram()
        Try
            OnForm(p.W, Sub()
                            PcLinkProgram.Click(p.W.TrendCHKBX)
                            PcLinkProgram.Type(p.W.MulFactorTXT, "3")
                            p.W.Activate()
                        End Sub)
            Assert.True(Until(Function() OnForm(p.Start, Function() p.Start.Device1Panel.BackColor) = Color.LightSteelBlue))
        Finally
            p.Dispose()
        End Try
        Assert.True(Until(Function() p.Start.IsDisposed))

        p = New PcLinkProgram(False)
        Try
            Assert.True(OnForm(p.W, Function() p.W.TrendCHKBX.Checked And p.W.MulFactorTXT.Text = "3"))
            OnForm(p.W, Sub() PcLinkProgram.Type(p.W.MulFactorTXT, "1"))
        Finally
            p.Dispose()
        End Try
    End Sub

    ' A meter unplugged while measuring: "Communication with device lost", Device_Disconnected
    ' clears its panel and the window closes.
    <Fact>
    Public Sub UnpluggedWhileMeasuring()
        Dim p As New PcLinkProgram()
        Try
            Dim lost = Answer("CRTICAL ERROR", "OK")
            p.Meter.Stop()
            Assert.Contains("Communication with device lost", lost.Result)
            Assert.True(Until(Function() p.W.IsDisposed))
            Assert.True(WindowLoopEnded(p.Start))
            Assert.True(Until(Function() OnForm(p.Start, Function() Not p.Start.Device1Panel.Visible)))
        Finally
            p.Dispose()
        End Try
    End Sub

End Class

' After this error ORION ends, so it runs in a program (test host) of its own.
Public Class PcLinkFORMNoHeadTests

    ' A meter without its head: the window reports the error and closes, its message loop ends; its
    ' only meter gone, ORION ends.
    <Fact>
    Public Sub NoHeadClosesTheWindow()
        Dim meter = Plug("PC-Link", "FTPL02", "PL10D20U", "246810", "1")
        Dim start = StartProgram()
        Try
            Assert.True(Until(Function() OnForm(start, Function() start.ConnectBTN.Enabled)))
            meter.HeadIn = False
            Dim box = Answer("COM ERROR!", "OK")
            Connect(start, 1)
            Assert.Contains("Critical Error in communication with sensor", box.Result)
            Assert.True(Until(Function() start.IsDisposed))
            Assert.True(WindowLoopEnded(start))
        Finally
            Quit(start)
            meter.Stop()
        End Try
    End Sub
End Class
