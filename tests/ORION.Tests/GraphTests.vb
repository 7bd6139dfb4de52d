Imports System.Windows.Forms.DataVisualization.Charting

Public Class GraphTests

    ''' <summary>
    ''' Seconds in a day. Chart X values are in days, so they are multiplied back to seconds.
    ''' </summary>
    Private Const Day As Double = 86400

    Private Function Seconds(s As Series) As Double()
        ' Rounding to six decimals absorbs the floating-point error of the day-to-second
        ' conversion.
        Return s.Points.Select(Function(p) Math.Round(p.XValue * Day, 6)).ToArray()
    End Function

    <Fact>
    Public Sub ScrollingKeepsOnlyThePointsOfTheXWindowLessTheOffset()
        OnUiThread(Sub()
                       ' Rate 500 puts sample i at i/2 s. With a 10 s window and scrolling on,
                       ' only 15 s to 25 s remain after 50 samples, which are samples 30 to 50.
                       Dim g As New ORION.Graph With {.AcquisitionRate = 500, .OffsetVal = 1}
                       g.GraphXMaxM_TXT.Text = "0"
                       g.GraphXMaxS_TXT.Text = "10"
                       g.AUTOSIZING_CHBX.Checked = False
                       g.SCROLLING_CHBX.Checked = True
                       For i = 1 To 50
                           g.Sample = i
                       Next
                       Assert.Equal(Enumerable.Range(30, 21).Select(Function(i) i / 2.0).ToArray(), Seconds(g.Chart1.Series(0)))
                       ' The first kept sample, 30, is plotted less the offset of 1, as 29.
                       Assert.Equal(29.0, g.Chart1.Series(0).Points(0).YValues(0))
                       Assert.Equal(15.0, g.Chart1.ChartAreas(0).AxisX.Minimum * Day, 6)
                       Assert.Equal(25.0, g.Chart1.ChartAreas(0).AxisX.Maximum * Day, 6)
                   End Sub)
    End Sub

    <Fact>
    Public Sub TimedLogFixesTheWindowOverItsDurationAndFreezeStopsPlotting()
        OnUiThread(Sub()
                       Dim g As New ORION.Graph With {.AcquisitionRate = 1000}
                       g.Freeze_CHBX.Checked = True
                       ' The window is fixed at 5 s with one sample per second, so samples 6 to 8
                       ' fall past it. Points 1 to 5 show that plotting ran even though Freeze was
                       ' checked beforehand.
                       g.SetGraphForTimedLog(5)
                       For i = 1 To 8
                           g.Sample = i
                       Next
                       Assert.Equal({1.0, 2, 3, 4, 5}, Seconds(g.Chart1.Series(0)))
                       Assert.Equal(5.0, g.Chart1.ChartAreas(0).AxisX.Maximum * Day, 6)
                       ' Checking Freeze after the timed setup keeps the ninth sample off the
                       ' chart.
                       g.Freeze_CHBX.Checked = True
                       g.Sample = 9
                       Assert.Equal(5, g.Chart1.Series(0).Points.Count)
                   End Sub)
    End Sub

    <Fact>
    Public Sub YComesFromTheBoxesOrTheRangeOrTheData()
        OnUiThread(Sub()
                       Dim g As New ORION.Graph With {.YMaxRealD = 7}
                       ' The two boxes set the Y axis as soon as their text is assigned.
                       g.YMin_TXTBX.Text = "2"
                       g.YMax_TXTBX.Text = "8"
                       Dim y = g.Chart1.ChartAreas(0).AxisY
                       Assert.Equal({2.0, 8.0}, {y.Minimum, y.Maximum})
                       ' Setting index 10 to 50 moves the Y maximum to 50. Reading index 100 with
                       ' YMaxRealD 7 gives 100 × 7 = 700.
                       g(10) = 50
                       Assert.Equal(50.0, y.Maximum)
                       Assert.Equal(700.0, g(100))
                       g.Sample = -3
                       ' Autosize takes the minimum from the data, −3, and leaves the maximum as
                       ' NaN, which is the chart's automatic setting.
                       g.AutosizeCHBX.Checked = True
                       Assert.Equal(-3.0, y.Minimum)
                       Assert.True(Double.IsNaN(y.Maximum))
                   End Sub)
    End Sub

    <Fact>
    Public Sub ProcessBandSpansTheWindowAtTheLimits()
        OnUiThread(Sub()
                       Dim g As New ORION.Graph With {.ProcessLimitsActive = True, .ProcessLimitMax = 5, .ProcessLimitMin = 1}
                       ' Setting LimitsChanged redraws the band: series 1 holds the max at both
                       ' ends of the window, and series 2 holds the min.
                       g.LimitsChanged = True
                       Assert.Equal({5.0, 5.0}, g.Chart1.Series(1).Points.Select(Function(p) p.YValues(0)).ToArray())
                       Assert.Equal({1.0, 1.0}, g.Chart1.Series(2).Points.Select(Function(p) p.YValues(0)).ToArray())
                       ' Turning the limits off empties the max series.
                       g.ProcessLimitsActive = False
                       Assert.Equal(0, g.Chart1.Series(1).Points.Count)
                   End Sub)
    End Sub

    <Fact>
    Public Sub EnergyFitGraphMovesOnWithTheNewestPulses()
        OnUiThread(Sub()
                       ' X_Min 0 to X_Max 30 is a window 30 pulses wide. After 40 pulses it has
                       ' moved to 10 to 40 and holds 31 points.
                       Dim g As New ORION.EnergyFitGraph With {.X_Min = 0, .X_Max = 30}
                       For i = 1 To 40
                           g.Sample = i * 0.1
                       Next
                       Assert.Equal(Enumerable.Range(10, 31).Select(Function(i) CDbl(i)).ToArray(), g.Chart1.Series(0).Points.Select(Function(p) p.XValue).ToArray())
                       Assert.Equal({10.0, 40.0}, {g.Chart1.ChartAreas(0).AxisX.Minimum, g.Chart1.ChartAreas(0).AxisX.Maximum})
                       g.ProcessLimitsActive = True
                       g.ProcessLimitMax = 3
                       ' The limit line is redrawn to span the same moved window.
                       g.SetLimits()
                       Assert.Equal({10.0, 40.0}, g.Chart1.Series(1).Points.Select(Function(p) p.XValue).ToArray())
                   End Sub)
    End Sub

End Class
