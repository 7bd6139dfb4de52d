Imports System.Globalization

Public Class StatisticsTests
    ' Raw readings in W: with Offset 0.001 W and ×1000 they count as 1..5 mW, and as 10 mW three times.
    Private Shared ReadOnly SeriesA As Double() = {0.002, 0.003, 0.004, 0.005, 0.006}
    Private Shared ReadOnly SeriesB As Double() = {0.011, 0.011, 0.011}
    ''' <summary>
    ''' Field order follows Shown: count, min, max, average, standard deviation, then two
    ''' percentages. For 1..5 mW the deviation is the population one, √(10/5) = 1.4142, and the last
    ''' two fields match (5−1)/5×100 = 80 and 1.4142/3×100 = 47.14.
    ''' </summary>
    Private Const StatsA As String = "5 1.000 5.000 3.0000 1.4142 80.000 47.140"
    ''' <summary>
    ''' Three equal readings give zero spread, so both percentages are zero too.
    ''' </summary>
    Private Const StatsB As String = "3 10.000 10.000 10.0000 0.0000 0.000 0.000"
    ''' <summary>
    ''' What the seven labels show while statistics are off.
    ''' </summary>
    Private Const Blank As String = "------ ------ ------ ------ ------ ------ ------"

    ' Feeds a series from a worker thread, as the meter readers do, then lets the panel refresh.
    Private Shared Sub Feed(stat As ORION.StatisticsCTRL, series As Double(), milliseconds As Integer)
        Dim reader As New Thread(Sub()
                                     For Each value In series
                                         stat.StatLastSample = value
                                     Next
                                 End Sub)
        ' Invariant culture on the feeding thread as well as the UI thread keeps a point as the
        ' decimal separator in the label text, whichever thread formats it.
        reader.CurrentCulture = CultureInfo.InvariantCulture
        reader.Start()
        ' Joining first means every sample is set before the UI thread pumps, so the panel
        ' refreshes over the whole series.
        reader.Join()
        Pump(milliseconds)
    End Sub

    Private Shared Function Shown(stat As ORION.StatisticsCTRL) As String
        ' This label order fixes the field order of StatsA, StatsB and Blank.
        Return String.Join(" ", {stat.NumSamplesLBL, stat.MinLBL, stat.MaxLBL, stat.AverageLBL, stat.StandDevLBL, stat.PTPLBL, stat.RMSLBL}.Select(Function(l) l.Text))
    End Function

    Private Shared Sub Restart(stat As ORION.StatisticsCTRL, mode As ORION.StatisticMode)
        stat.StatisticMode = mode
        stat.ResetDisplay()
        stat.ResetValues()
    End Sub

    <Fact>
    Public Sub ModesOverKnownSeries()
        ' Eight hex characters keep the name short enough for the dialog's name box, which Answer
        ' relies on.
        Dim file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N").Remove(8) & ".txt")
        Dim rows As String() = Nothing
        OnUiThread(Sub()
                       Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture
                       Dim form As New Form()
                       ' StatisticDuration 1 gives a one-second window, matching the 00:00:01
                       ' checked below, and the 1500 ms feeds outlast it.
                       Dim stat As New ORION.StatisticsCTRL With {.SampleMultiplyFactor = 1000, .Offset = 0.001, .StatisticDuration = 1}
                       form.Controls.Add(stat)
                       form.Show()

                       Restart(stat, ORION.StatisticMode.StatisticOff)
                       Feed(stat, SeriesA, 400)
                       Assert.Equal(Blank, Shown(stat))

                       ' Continuos keeps counting past the duration.
                       Restart(stat, ORION.StatisticMode.StatisticContinuous)
                       Feed(stat, SeriesA, 1300)
                       Feed(stat, SeriesB, 400)
                       ' All eight readings count: 1..5 and three 10s give a mean of 45/8 = 5.625,
                       ' and 90 = (10−1)/10×100.
                       Assert.Equal("8 1.000 10.000 5.6250 3.5685 90.000 63.440", Shown(stat))

                       ' Repeated shows each finished window, and Save writes each one.
                       Restart(stat, ORION.StatisticMode.StatisticRepeated)
                       ' Answer starts polling before Save opens its dialog, so the dialog is
                       ' filled in and pressed from another thread while Save waits on it.
                       Dim dialog = Answer("Save", "Save", file)
                       Assert.True(stat.Save("PM10D20U", "123456", "1064nm"))
                       dialog.Wait()
                       Feed(stat, SeriesA, 1500)
                       Assert.Equal(StatsA, Shown(stat))
                       Assert.Equal("00:00:01", stat.TimeLBL.Text)
                       Feed(stat, SeriesB, 1500)
                       Assert.Equal(StatsB, Shown(stat))
                       stat.StopSaving(False)
                       stat.StopSaving(False)
                       ' The file is read only after saving stops, so both window rows are in it.
                       rows = IO.File.ReadAllLines(file)

                       ' Single holds its one window.
                       Restart(stat, ORION.StatisticMode.StatisticSingle)
                       Feed(stat, SeriesA, 1500)
                       Feed(stat, SeriesB, 400)
                       ' SeriesB came after the first window closed and leaves it unchanged.
                       Assert.Equal(StatsA, Shown(stat))
                       form.Close()
                   End Sub)
        Assert.Equal("PM10D20U" & vbTab & "123456" & vbTab & "1064nm", rows(1))
        ' Rows from index 4 hold one window each, and columns 2 to 8 of each hold the seven
        ' figures in the order Shown uses.
        Assert.Equal({StatsA, StatsB}, rows.Skip(4).Select(Function(r) String.Join(" ", r.Split(ControlChars.Tab).Skip(2).Take(7))))
    End Sub
End Class
