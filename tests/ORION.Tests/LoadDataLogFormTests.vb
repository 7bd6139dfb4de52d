Imports ORION

' Logged data visualization as the user reaches it: StartForm's DATA VISUALIZER, a log file chosen.
Public Class LoadDataLogFormTests

    ''' <summary>
    ''' The sample logs are read from a data folder beside the test binaries.
    ''' </summary>
    Private Shared ReadOnly Data As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data")

    ' Opens the log through DATA VISUALIZER and returns the viewer with its start window.
    Private Shared Function OpenLog(file As String) As (Start As StartForm, Viewer As LoadDataLogForm)
        ' The Open dialog's answer is prepared before the click. BeginInvoke queues the click on
        ' the start form's thread and returns at once, because the dialog it opens is modal. A
        ' non-null Result shows the dialog was answered before the viewer is looked up.
        Dim start = StartProgram()
        Dim dialog = Answer("Open", "Open", file)
        start.BeginInvoke(Sub() start.DataVisualizerBTN.PerformClick())
        Assert.NotNull(dialog.Result)
        Return (start, Window(Of LoadDataLogForm)())
    End Function

    Private Shared Function Shown(v As LoadDataLogForm, ParamArray labels As String()) As String
        ' Finds each named control anywhere inside the viewer, takes the first match and joins the
        ' controls' texts with spaces.
        Return OnForm(v, Function() String.Join(" ", labels.Select(Function(n) v.Controls.Find(n, True)(0).Text)))
    End Function

    <Fact>
    Public Sub OpeningShowsHeaderChartAndAllSamplesStatistics()
        Dim log = OpenLog(Path.Combine(Data, "sample_power_W.txt"))
        Try
            ' Two spaces follow the time because SampleRateLBL's text starts with a space.
            Assert.Equal("sample_power_W.txt PM10D20U 123456 1064nm 2015-10-31 15:29:30  1.00s 5.0sec", Shown(log.Viewer, "FileNameLBL", "HeadLBL", "SerialLBL", "WavelengthLBL", "DateLBL", "TimeLBL", "SampleRateLBL", "TotalAcqTimeLBL"))
            ' The six samples 1.23, 1.25, 1.24, 1.26, 1.22 and 1.235 sum to 7.435, so the average
            ' is 1.2392; the max of 1.260 and the min of 1.220 come straight from them.
            Assert.Equal("MAX [W] 1.260 1.220 1.2392 0.0130 3.175 1.053 6", Shown(log.Viewer, "Label9", "MaxLBL", "MinLBL", "AverageLBL", "StandDevLBL", "PTPLBL", "RMSLBL", "NumSamplesLBL"))
            ' The chart holds one point per sample, summed over all series.
            Assert.Equal(6, OnForm(log.Viewer, Function() log.Viewer.Chart1.Series.Sum(Function(s) s.Points.Count)))
        Finally
            Quit(log.Start)
        End Try
    End Sub

    ' The unit comes from the file; mW readings are shown converted to W, and a unit change
    ' inside the file converts the readings after it.
    <Fact>
    Public Sub UnitsFromTheFile()
        Dim log = OpenLog(Path.Combine(Data, "sample_power_mW_10s_extra_column.txt"))
        Try
            Assert.Equal("MAX [W] 0.012 0.012 5", Shown(log.Viewer, "Label9", "MaxLBL", "MinLBL", "NumSamplesLBL"))
            ' The chart points are in W as well: the largest is 0.01241, checked to six decimals.
            Assert.Equal(0.01241, OnForm(log.Viewer, Function() log.Viewer.Chart1.Series.SelectMany(Function(s) s.Points).Max(Function(p) p.YValues(0))), 6)
        Finally
            Quit(log.Start)
        End Try
        log = OpenLog(Path.Combine(Data, "sample_unit_change_W_to_mW.txt"))
        Try
            Assert.Equal("MAX [W] 1.250 0.980 4", Shown(log.Viewer, "Label9", "MaxLBL", "MinLBL", "NumSamplesLBL"))
        Finally
            Quit(log.Start)
        End Try
    End Sub

    ' Drags the mouse across the chart from one fraction of its width to another.
    Private Shared Sub Drag(v As LoadDataLogForm, fromX As Double, toX As Double)
        OnForm(v, Sub()
                      Dim c = v.Chart1
                      ' OnMouseDown, OnMouseMove and OnMouseUp are protected, so they are called
                      ' by reflection. Each gets a left-button event at the given fraction of the
                      ' chart's width, half way down; the move at the midpoint makes the gesture a
                      ' drag.
                      Dim fire = Sub(name As String, x As Double) c.GetType().GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {New MouseEventArgs(MouseButtons.Left, 1, CInt(c.Width * x), c.Height \ 2, 0)})
                      fire("OnMouseDown", fromX)
                      fire("OnMouseMove", (fromX + toX) / 2)
                      fire("OnMouseUp", toX)
                  End Sub)
    End Sub

    ' The sample rate is the mean interval, split into whole minutes and the seconds left; a log
    ' stopped after its first sample has no interval.
    <Fact>
    Public Sub SampleRateOfALongIntervalAndOfASingleSample()
        ' The temp file name carries the process id, so separate test runs do not share the file.
        Dim file = Path.Combine(Path.GetTempPath(), "orion-rate-" & Process.GetCurrentProcess().Id & ".txt")
        ' The header has three lines: the title; the head, serial and wavelength; then the column
        ' names.
        Dim header = "ORION - Data Logging" & vbCrLf & "PM10D20U" & vbTab & "123456" & vbTab & "1064nm" & vbCrLf & "Date" & vbTab & "Time" & vbTab & "Power (W)" & vbCrLf
        Dim row = Function(time As String) "2015-10-31" & vbTab & time & vbTab & "1.230" & vbCrLf
        Try
            ' Rows 90 s apart (15:29:30, 15:31:00, 15:32:30) give a mean interval of 90 s, shown
            ' as 1 min and 30 s.
            IO.File.WriteAllText(file, header & row("15:29:30") & row("15:31:00") & row("15:32:30"))
            Dim log = OpenLog(file)
            Try
                Assert.Equal("01min : 30.00sec 3", Shown(log.Viewer, "SampleRateLBL", "NumSamplesLBL"))
            Finally
                Quit(log.Start)
            End Try
            IO.File.WriteAllText(file, header & row("15:29:30"))
            log = OpenLog(file)
            Try
                ' A single row leaves no interval, so the rate shows zero.
                Assert.Equal(" 0.00s 1", Shown(log.Viewer, "SampleRateLBL", "NumSamplesLBL"))
            Finally
                Quit(log.Start)
            End Try
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub SelectingAStretchGivesItsStatisticsAndTimes()
        Dim log = OpenLog(Path.Combine(Data, "sample_power_W.txt"))
        Try
            Drag(log.Viewer, 0.3, 0.7)
            ' The two cursor labels are parsed as times and turned into whole seconds.
            Dim times = Shown(log.Viewer, "CursorStartPosLBL", "CursorEndPosLBL").Split(" "c).Select(Function(t) CInt(TimeSpan.Parse(t).TotalSeconds)).ToArray()
            ' The selection runs from just after its start to its end, on the logged seconds.
            Dim samples = {1.23, 1.25, 1.24, 1.26, 1.22, 1.235}.Where(Function(s, i) i > times(0) AndAlso i <= times(1)).ToArray()
            Assert.True(samples.Length >= 2, String.Join(" ", times))
            ' The expected figures come from the samples between the cursor times, so the exact
            ' mapping from pixels to seconds does not affect the check.
            Assert.Equal(String.Join(" ", samples.Length, samples.Max().ToString("0.000"), samples.Min().ToString("0.000")), Shown(log.Viewer, "SamplesSelLBL", "MaxSelLBL", "MinSelLBL"))
            Drag(log.Viewer, 0.5, 0.5)
            ' A drag that starts and ends at the same place clears the selection labels.
            Assert.Equal("------ ------", Shown(log.Viewer, "SamplesSelLBL", "CursorStartPosLBL"))
        Finally
            Quit(log.Start)
        End Try
    End Sub

    <Fact>
    Public Sub ZoomInOnTheSelectionAndOutToTheWholeRun()
        Dim log = OpenLog(Path.Combine(Data, "sample_power_W.txt"))
        Try
            Dim axis = Function() OnForm(log.Viewer, Function() (log.Viewer.Chart1.ChartAreas(0).AxisX.Minimum, log.Viewer.Chart1.ChartAreas(0).AxisX.Maximum))
            Dim whole = axis()
            Drag(log.Viewer, 0.3, 0.7)
            ' The selection bounds are read before zooming so the zoomed axis can be compared with
            ' them.
            Dim selection = OnForm(log.Viewer, Function() (log.Viewer.Chart1.ChartAreas(0).CursorX.SelectionStart, log.Viewer.Chart1.ChartAreas(0).CursorX.SelectionEnd))
            OnForm(log.Viewer, Sub() log.Viewer.ZoomIN.PerformClick())
            Assert.Equal(selection, axis())
            Assert.True(OnForm(log.Viewer, Function() log.Viewer.ZoomOut.Enabled))
            ' Zooming out restores the whole run and disables the button again.
            OnForm(log.Viewer, Sub() log.Viewer.ZoomOut.PerformClick())
            Assert.Equal(whole, axis())
            Assert.False(OnForm(log.Viewer, Function() log.Viewer.ZoomOut.Enabled))
        Finally
            Quit(log.Start)
        End Try
    End Sub

    ' Types into a box as the keyboard does: each key is offered to KeyPress first.
    Private Shared Sub Type(v As LoadDataLogForm, box As TextBox, keys As String)
        For Each k In keys
            OnForm(v, Sub()
                          Dim e As New KeyPressEventArgs(k)
                          box.GetType().GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(box, {e})
                          ' A key that KeyPress marks handled is not added, and Enter is never
                          ' added as text.
                          If Not e.Handled AndAlso k <> ChrW(13) Then box.AppendText(k)
                      End Sub)
        Next
    End Sub

    <Fact>
    Public Sub YLimitsFromTheBoxes()
        Dim log = OpenLog(Path.Combine(Data, "sample_power_W.txt"))
        Try
            ' Both boxes are cleared first, so the typed digits make up the whole value.
            OnForm(log.Viewer, Sub() log.Viewer.YMax_TXT.Clear())
            OnForm(log.Viewer, Sub() log.Viewer.YMin_TXT.Clear())
            Type(log.Viewer, log.Viewer.YMin_TXT, "1")
            ' Enter is typed last, on the max box; after it the axis must read 1 to 2.
            Type(log.Viewer, log.Viewer.YMax_TXT, "2" & vbCr)
            Assert.Equal((1.0, 2.0), OnForm(log.Viewer, Function() (log.Viewer.Chart1.ChartAreas(0).AxisY.Minimum, log.Viewer.Chart1.ChartAreas(0).AxisY.Maximum)))
            Dim refused = Answer("ERROR", "OK")
            ' Typing runs through BeginInvoke because the error box it raises is modal; the
            ' refused key leaves the maximum at 2.
            log.Viewer.BeginInvoke(Sub() Type(log.Viewer, log.Viewer.YMax_TXT, "x"))
            Assert.Equal("Character typed is not a number", refused.Result)
            Assert.Equal(2.0, OnForm(log.Viewer, Function() log.Viewer.Chart1.ChartAreas(0).AxisY.Maximum))
        Finally
            Quit(log.Start)
        End Try
    End Sub

    <Fact>
    Public Sub ScreenShotAndPdf()
        Dim log = OpenLog(Path.Combine(Data, "sample_power_W.txt"))
        Dim image = Path.Combine(Path.GetTempPath(), "orion-shot-" & Process.GetCurrentProcess().Id & ".bmp")
        Dim pdf = Path.ChangeExtension(image, ".pdf")
        Try
            Dim save = Answer("Save", "Save", image)
            log.Viewer.BeginInvoke(Sub() log.Viewer.ScreenShot.PerformClick())
            Assert.NotNull(save.Result)
            Dim size = OnForm(log.Viewer, Function() log.Viewer.Bounds.Size)
            ' Until keeps retrying until the saved image opens at the viewer's size.
            Assert.True(Until(Function() ' once the file is written whole
                                  Using bmp As New Drawing.Bitmap(image)
                                      Return bmp.Size = size
                                  End Using
                              End Function))
            ' "BM" is the signature that opens a BMP file.
            Assert.Equal("BM", Text.Encoding.ASCII.GetString(File.ReadAllBytes(image), 0, 2))
            save = Answer("Save", "Save", pdf)
            Dim saved = Answer("Information", "OK")
            log.Viewer.BeginInvoke(Sub() log.Viewer.PrintPDF.PerformClick())
            Assert.NotNull(save.Result)
            Assert.Equal("PDF file correctly saved!", saved.Result)
            Dim content = File.ReadAllText(pdf)
            Assert.StartsWith("%PDF", content)
            ' The \b keeps "/Pages" from matching, so a single match means the PDF has one page.
            Assert.Equal(1, System.Text.RegularExpressions.Regex.Matches(content, "/Type\s*/Page\b").Count)
            ' A MediaBox wider than it is tall means a landscape page.
            Dim box = System.Text.RegularExpressions.Regex.Match(content, "/MediaBox\s*\[\s*0\s+0\s+([\d.]+)\s+([\d.]+)")
            Assert.True(Double.Parse(box.Groups(1).Value, Globalization.CultureInfo.InvariantCulture) > Double.Parse(box.Groups(2).Value, Globalization.CultureInfo.InvariantCulture), box.Value)
        Finally
            Quit(log.Start)
            ' The temp files are removed after the program has quit.
            File.Delete(image)
            File.Delete(pdf)
        End Try
    End Sub

    <Fact>
    Public Sub AFileThatIsNotALogIsRefused()
        Dim notALog = Path.Combine(Path.GetTempPath(), "orion-not-a-log-" & Process.GetCurrentProcess().Id & ".txt")
        ' A single line of plain text has none of a log's header.
        File.WriteAllText(notALog, "just some text" & vbCrLf)
        Dim start = StartProgram()
        Try
            Dim dialog = Answer("Open", "Open", notALog)
            Dim refused = Answer("ERROR", "OK")
            start.BeginInvoke(Sub() start.DataVisualizerBTN.PerformClick())
            ' A refusal box is expected in place of a viewer.
            Assert.Equal("Logged data file corrupted. Please contact Valneria", refused.Result)
        Finally
            Quit(start)
            File.Delete(notALog)
        End Try
    End Sub
End Class
