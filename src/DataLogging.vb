Imports System.IO
''' <summary>
''' Logs the latest sample to a text file every SampleRate ms, in the layout LoadDataLogForm reads
''' back: a title line, head/serial/wavelength, the column header with the unit in brackets, then
''' date, time and value separated by tabs (the calorimeter's readings and the alarms follow).
''' </summary>
Public Class DataLogging
    Public Event TimedLogStopped()
    Public Event SetGraphForTimedLog(ByVal Timedduration As Integer)

    Public Property SampleRate As Integer = 1000
    Public Property TimedDuration As Integer = 0
    Public Property TimedLogFlag As Boolean = False
    Public Property MeasureMode As Integer = 1
    Public Property Precision As String = "#0.000"
    Public Property MultiplyFactor As Double = 1
    Public Property SampleMultiplyFactor As Double = 1
    Public Property Offset As Double = 0
    Public Property ProcessActive As Boolean = False
    Public Property ProcessLimitMax As Double = 0
    Public Property ProcessLimitMin As Double = 0
    Public Property IsCalorimetro As Boolean = False
    Public Property Gain As Integer = 1
    Public Property Temperature As Double = -999
    Public Property WaterFlux As Double = 0
    Public Property OverFlowAlarm As Boolean = False
    Public Property CoolAlarm As Boolean = False

    Private _measurementunit As String = "W"
    Private _sample As Double = 0
    Private loglock As New Object
    Private logfile As StreamWriter = Nothing
    Private ticks As Integer = 0
    Private WithEvents LogTimer As Timer

    ''' <summary>
    ''' Latest value, from any thread (the reader thread writes it up to 64 times a second).
    ''' </summary>
    Public WriteOnly Property Sample As Double
        Set(ByVal value As Double)
            SyncLock loglock
                _sample = value
            End SyncLock
        End Set
    End Property

    ''' <summary>
    ''' A new unit while logging starts a new header row, which tells the reader the unit changed.
    ''' </summary>
    Public Property MeasurementUnit As String
        Get
            Return _measurementunit
        End Get
        Set(ByVal value As String)
            SyncLock loglock
                If logfile IsNot Nothing And value <> _measurementunit Then logfile.WriteLine(Header(value))
                _measurementunit = value
            End SyncLock
        End Set
    End Property

    ''' <summary>
    ''' Asks for the file, writes the header and the first sample and starts the timer. False when
    ''' the user cancels, or when no sampling rate was set (a field left empty). TimedLogFlag and
    ''' TimedDuration are read from the first tick on, as some windows set them after Save.
    ''' </summary>
    Public Function Save(ByVal HeadName As String, ByVal HeadSerial As String, ByVal Lambda As String, ByVal FormBounds As Rectangle) As Boolean
        If SampleRate <= 0 Then Return False
        Dim fdlg As New SaveFileDialog()
        fdlg.Filter = "TXT Files (*.txt*)|*.txt"
        fdlg.OverwritePrompt = True
        If fdlg.ShowDialog() <> DialogResult.OK OrElse fdlg.FileName = "" Then Return False
        SyncLock loglock
            logfile = New StreamWriter(fdlg.FileName)
            logfile.WriteLine("ORION - Data Logging")
            logfile.WriteLine(HeadName & vbTab & HeadSerial & vbTab & Lambda)
            logfile.WriteLine(Header(_measurementunit))
        End SyncLock
        WriteSample()
        ticks = 0
        LogTimer = New Timer()
        LogTimer.Interval = SampleRate
        LogTimer.Start()
        Return True
    End Function

    ''' <summary>
    ''' Stops the timer and closes the file; does nothing when not logging. Abnormal (device turned
    ''' off) tells the user why logging stopped.
    ''' </summary>
    Public Sub StopSave(ByVal Abnormal As Boolean)
        SyncLock loglock
            If logfile Is Nothing Then Exit Sub
            LogTimer.Stop()
            logfile.Close()
            logfile = Nothing
        End SyncLock
        If Abnormal Then MessageBox.Show("Device turned off: data logging stopped", "WARNING", MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End Sub

    Private Sub LogTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles LogTimer.Tick
        If ticks = 0 And TimedLogFlag Then RaiseEvent SetGraphForTimedLog(TimedDuration)
        ticks += 1
        WriteSample()
        If TimedLogFlag And CLng(ticks) * SampleRate >= TimedDuration * 1000L Then
            StopSave(False)
            RaiseEvent TimedLogStopped()
        End If
    End Sub

    Private Function Header(ByVal unit As String) As String
        Return "Date" & vbTab & "Time" & vbTab & If(MeasureMode = 1, "Power (", "Energy (") & unit & ")" & If(IsCalorimetro, vbTab & "Temperature (°C)" & vbTab & "Water flux" & vbTab & "Gain", "") & vbTab & "Alarms"
    End Function

    Private Sub WriteSample()
        SyncLock loglock
            If logfile Is Nothing Then Exit Sub
            ' Logged value = Sample (W or J) × MultiplyFactor × SampleMultiplyFactor − Offset (already in the logged unit).
            Dim value As Double = _sample * MultiplyFactor * SampleMultiplyFactor - Offset
            Dim now As DateTime = DateTime.Now
            Dim row As String = now.ToString("yyyy-MM-dd") & vbTab & now.ToString("HH:mm:ss") & vbTab & value.ToString(Precision)
            If IsCalorimetro Then row &= vbTab & If(Temperature = -999, "", Temperature.ToString("#0.0")) & vbTab & WaterFlux & vbTab & Gain
            row &= vbTab & If(ProcessActive And (value > ProcessLimitMax Or value < ProcessLimitMin), "OUT OF LIMITS ", "") & If(OverFlowAlarm, "OVERFLOW ", "") & If(CoolAlarm, "COOL HEAD", "")
            logfile.WriteLine(row.TrimEnd())
        End SyncLock
    End Sub
End Class
