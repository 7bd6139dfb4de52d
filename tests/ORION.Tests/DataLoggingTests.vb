Imports System.Drawing

Public Class DataLoggingTests
    ''' <summary>
    ''' Builds a temp-folder path from the first 8 of the 32 hex digits of a new GUID, so each test
    ''' writes its own log file; the file is not deleted here.
    ''' </summary>
    Private Shared Function NewFile() As String
        Return Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N").Remove(8) & ".txt")
    End Function

    ''' <summary>
    ''' Sets Sample from a second thread and joins it, so the setter runs off the UI thread the
    ''' tests use and the value is in place before the next step.
    ''' </summary>
    Private Shared Sub SetSample(log As ORION.DataLogging, value As Double)
        Dim reader As New Thread(Sub() log.Sample = value)
        reader.Start()
        reader.Join()
    End Sub

    ' A log in W that turns to mW half way is read back in W with the logged values.
    <Fact>
    Public Sub LogReadsBackInLoadDataLogForm()
        Dim file = NewFile()
        OnUiThread(Sub()
                       ' Invariant culture makes the viewer's numbers use a dot, as in "2.500".
                       Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.InvariantCulture
                       Dim log As New ORION.DataLogging With {.SampleRate = 250, .MultiplyFactor = 2}
                       Dim dialog = Answer("Save", "Cancel")
                       ' When the first Save's dialog is answered Cancel, Save must return False;
                       ' StopSave is still called after it.
                       Assert.False(log.Save("PM10D20U", "123456", "1064nm", Rectangle.Empty))
                       dialog.Wait()
                       log.StopSave(False)

                       SetSample(log, 0.75)
                       ' The second Save is answered with the temp file; 0.75 is logged, then 1.25
                       ' after the switch to mW with factor 1000.
                       dialog = Answer("Save", "Save", file)
                       Assert.True(log.Save("PM10D20U", "123456", "1064nm", Rectangle.Empty))
                       dialog.Wait()
                       Pump(600)
                       log.MeasurementUnit = "mW"
                       log.SampleMultiplyFactor = 1000
                       SetSample(log, 1.25)
                       Pump(600)
                       log.StopSave(False)
                       ' A second StopSave on a log that is already stopped must not throw.
                       log.StopSave(False)

                       ' The samples are the rows after the three header lines, less any line
                       ' starting with "Date"; the count is taken from the file because the pumped
                       ' time does not fix how many rows are written.
                       Dim samples = IO.File.ReadAllLines(file).Skip(3).Count(Function(l) Not l.StartsWith("Date"))
                       Dim viewer As New ORION.LoadDataLogForm With {.LoggedDataFileName = file}
                       viewer.Show()
                       Assert.Equal("PM10D20U 123456 1064nm MAX [W]", String.Join(" ", viewer.HeadLBL.Text, viewer.SerialLBL.Text, viewer.WavelengthLBL.Text, viewer.Label9.Text))
                       ' Read back in W with MultiplyFactor 2: 1.25 × 2 = 2.5 is the max and 0.75
                       ' × 2 = 1.5 the min.
                       Assert.Equal("2.500 1.500 " & samples, String.Join(" ", viewer.MaxLBL.Text, viewer.MinLBL.Text, viewer.NumSamplesLBL.Text))
                       viewer.Close()
                   End Sub)
    End Sub

    ' A timed log stops by itself after TimedDuration s, set after Save as PLUS2_64_Form does.
    <Fact>
    Public Sub TimedLogStopsByItself()
        Dim file = NewFile()
        OnUiThread(Sub()
                       Dim ui = Thread.CurrentThread
                       Dim log As New ORION.DataLogging With {.SampleRate = 250}
                       Dim graphseconds = 0
                       Dim rowsatstop = -1
                       Dim stopthread As Thread = Nothing
                       ' SetGraphForTimedLog is expected to carry the duration, 1 s.
                       AddHandler log.SetGraphForTimedLog, Sub(seconds) graphseconds = seconds
                       ' The stop handler records which thread raised it and how many lines the
                       ' file holds, then ends the log itself.
                       AddHandler log.TimedLogStopped, Sub()
                                                           stopthread = Thread.CurrentThread
                                                           rowsatstop = IO.File.ReadAllLines(file).Length
                                                           log.StopSave(False)
                                                       End Sub
                       Dim dialog = Answer("Save", "Save", file)
                       Assert.True(log.Save("PM10D20U", "123456", "1064nm", Rectangle.Empty))
                       dialog.Wait()
                       log.TimedDuration = 1
                       log.TimedLogFlag = True
                       Pump(2000)
                       Assert.Equal(1, graphseconds)
                       Assert.Same(ui, stopthread)
                       ' Three header lines plus five sample rows have been written when the timed
                       ' stop fires.
                       Assert.Equal(3 + 5, rowsatstop)
                   End Sub)
        ' The count is checked again after the UI block returns: no row was written after the
        ' handler's StopSave.
        Assert.Equal(3 + 5, IO.File.ReadAllLines(file).Length)
    End Sub
End Class
