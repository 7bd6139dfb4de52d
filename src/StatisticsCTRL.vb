Imports System.IO
''' <summary>
''' Statistics panel. Reader threads hand it one observation at a time through StatLastSample; it
''' shows N, MIN, MAX, average, σ, PTP % and RMS % (as LoadDataLogForm computes them) over windows
''' of StatisticDuration seconds, and can save every finished window to a text file.
''' </summary>
Public Class StatisticsCTRL
    'INPUT
    Public Property StatisticMode As Integer = 0
    Public Property StatisticDuration As Integer = 0
    Public Property Offset As Double = 0
    Public Property SampleMultiplyFactor As Double = 1
    Public Property Area As Double = 1
    Public Property Precision As String = "#0.000"
    Public Property SaveFileStatDirectory As String = String.Empty
    Private _measureunit As String = String.Empty
    Private _measuremode As Integer = 1
    Private _gain As Integer = 1
    Private _temperature As Double = -999
    'INTERNAL, guarded by statlock: the samples and the file are shared with the reader threads
    Private statlock As New Object
    Private count As Integer = 0
    Private sum As Double = 0
    Private sumofsquares As Double = 0
    Private minvalue As Double = 0
    Private maxvalue As Double = 0
    Private starttime As DateTime
    Private windows As Integer = 0
    Private hold As Boolean = False
    Private published As String() = Nothing
    Private statfile As StreamWriter = Nothing

    ''' <summary>
    ''' One observation in W or J, from any thread. The value counted is (sample / Area − Offset) ×
    ''' SampleMultiplyFactor, so Offset comes in W or J like the sample.
    ''' </summary>
    Public WriteOnly Property StatLastSample As Double
        Set(ByVal value As Double)
            If StatisticMode = ORION.StatisticMode.StatisticOff Then Exit Property
            Dim statvalue As Double = (value / Area - Offset) * SampleMultiplyFactor
            SyncLock statlock
                CloseWindow()
                If hold Then Exit Property
                If count = 0 Then
                    starttime = DateTime.Now
                    sum = 0
                    sumofsquares = 0
                    minvalue = statvalue
                    maxvalue = statvalue
                End If
                count += 1
                sum += statvalue
                sumofsquares += statvalue * statvalue
                minvalue = Math.Min(minvalue, statvalue)
                maxvalue = Math.Max(maxvalue, statvalue)
            End SyncLock
        End Set
    End Property

    Public Property MeasureUnit As String
        Get
            Return _measureunit
        End Get
        Set(ByVal value As String)
            _measureunit = value
            MaxTitleLBL.Text = "MAX [" & value & "]"
            MinTitleLBL.Text = "MIN [" & value & "]"
            AverageTitleLBL.Text = "Average [" & value & "]"
            StandDevTitleLBL.Text = "σ [" & value & "]"
        End Set
    End Property

    ''' <summary>
    ''' 1 power (every sample counts), 2 energy and 3 FIT (one value per pulse or measurement).
    ''' </summary>
    Public Property MeasureMode As Integer
        Get
            Return _measuremode
        End Get
        Set(ByVal value As Integer)
            _measuremode = value
            NumSamplesTitleLBL.Text = If(value = 1, "Num of Samples", "Num of Pulses")
        End Set
    End Property

    Public Property Gain As Integer
        Get
            Return _gain
        End Get
        Set(ByVal value As Integer)
            _gain = value
            GainLBL.Text = "Gain x" & value
        End Set
    End Property

    ''' <summary>
    ''' Head temperature in °C; -999 means the head has none and hides it.
    ''' </summary>
    Public Property Temperature As Double
        Get
            Return _temperature
        End Get
        Set(ByVal value As Double)
            _temperature = value
            TemperatureLBL.Text = If(value = -999, "", "T " & value.ToString("#0.0") & " °C")
        End Set
    End Property

    ''' <summary>
    ''' Asks for the file (starting in SaveFileStatDirectory) and writes its header; every finished
    ''' window is then added as one row. False when the user cancels.
    ''' </summary>
    Public Function Save(ByVal HeadName As String, ByVal HeadSerial As String, ByVal Lambda As String) As Boolean
        Dim fdlg As New SaveFileDialog()
        fdlg.Filter = "TXT Files (*.txt*)|*.txt"
        fdlg.OverwritePrompt = True
        fdlg.InitialDirectory = SaveFileStatDirectory
        If fdlg.ShowDialog() <> DialogResult.OK OrElse fdlg.FileName = "" Then Return False
        SyncLock statlock
            statfile = New StreamWriter(fdlg.FileName)
            statfile.AutoFlush = True
            statfile.WriteLine("ORION - Statistics")
            statfile.WriteLine(HeadName & vbTab & HeadSerial & vbTab & Lambda)
            statfile.WriteLine("Mode" & vbTab & CType(StatisticMode, ORION.StatisticMode).ToString().Replace("Statistic", "") & vbTab & "Duration [s]" & vbTab & StatisticDuration)
            statfile.WriteLine("Date" & vbTab & "Time" & vbTab & NumSamplesTitleLBL.Text & vbTab & MinTitleLBL.Text & vbTab & MaxTitleLBL.Text & vbTab & AverageTitleLBL.Text & vbTab & StandDevTitleLBL.Text & vbTab & "PTP %" & vbTab & "RMS %" & vbTab & "Elapsed")
        End SyncLock
        Return True
    End Function

    ''' <summary>
    ''' Closes the statistics file; Abnormal (device turned off) notes it in the file first. Does
    ''' nothing when no file is open.
    ''' </summary>
    Public Sub StopSaving(ByVal Abnormal As Boolean)
        SyncLock statlock
            If statfile Is Nothing Then Exit Sub
            If Abnormal Then statfile.WriteLine("Device turned off")
            statfile.Close()
            statfile = Nothing
        End SyncLock
    End Sub

    Public Sub ResetValues()
        SyncLock statlock
            count = 0
            windows = 0
            hold = False
            published = Nothing
        End SyncLock
    End Sub

    Public Sub ResetDisplay()
        ShowResults(Nothing)
    End Sub

    ''' <summary>
    ''' Under statlock. A window ends StatisticDuration seconds after its first sample and goes to the
    ''' file: Repeated shows it and starts afresh with the next sample, Single holds it, Continuos
    ''' keeps counting and writes its running results once per duration.
    ''' </summary>
    Private Sub CloseWindow()
        If count = 0 Or hold Or StatisticDuration <= 0 Then Exit Sub
        Dim now As DateTime = DateTime.Now
        If (now - starttime).TotalSeconds < StatisticDuration * (windows + 1) Then Exit Sub
        windows += 1
        Dim results As String() = Calculate()
        If statfile IsNot Nothing Then statfile.WriteLine(now.ToString("yyyy-MM-dd") & vbTab & now.ToString("HH:mm:ss") & vbTab & String.Join(vbTab, results))
        If StatisticMode = ORION.StatisticMode.StatisticRepeated Then
            published = results
            count = 0
            windows = 0
        ElseIf StatisticMode = ORION.StatisticMode.StatisticSingle Then
            hold = True
        End If
    End Sub

    ''' <summary>
    ''' Under statlock: N, MIN, MAX, average, σ, PTP %, RMS % and the elapsed time of the window.
    ''' </summary>
    Private Function Calculate() As String()
        If count = 0 Then Return Nothing
        Dim average As Double = sum / count
        ' Population σ, RMS % = σ / average · 100 and PTP % = (max − min) / max · 100
        Dim sigma As Double = Math.Sqrt(Math.Max(0, count * sumofsquares - sum * sum)) / count
        Dim elapsed As Double = (DateTime.Now - starttime).TotalSeconds
        If StatisticMode > ORION.StatisticMode.StatisticContinuous And StatisticDuration > 0 Then elapsed = Math.Min(elapsed, StatisticDuration)
        Return {CStr(count), minvalue.ToString(Precision), maxvalue.ToString(Precision), average.ToString(Precision & "0"), sigma.ToString(Precision & "0"),
                ((maxvalue - minvalue) / maxvalue * 100).ToString("#0.000"), (sigma / average * 100).ToString("#0.000"), TimeSpan.FromSeconds(Math.Floor(elapsed)).ToString()}
    End Function

    Private Sub ShowResults(ByVal results As String())
        Dim valuelabels As Label() = {NumSamplesLBL, MinLBL, MaxLBL, AverageLBL, StandDevLBL, PTPLBL, RMSLBL, TimeLBL}
        For index As Integer = 0 To valuelabels.Length - 1
            valuelabels(index).Text = If(results Is Nothing, "------", results(index))
        Next
    End Sub

    ''' <summary>
    ''' The refresh starts with the control's window: under Mono a timer started before its thread
    ''' has a window never ticks.
    ''' </summary>
    Private Sub StatisticsCTRL_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        RefreshTimer.Start()
    End Sub

    ''' <summary>
    ''' UI thread: ends windows that ran out without new samples and shows the results; once a
    ''' Repeated window has finished, the last finished one is shown.
    ''' </summary>
    Private Sub RefreshTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles RefreshTimer.Tick
        Dim results As String()
        SyncLock statlock
            CloseWindow()
            results = If(published, Calculate())
        End SyncLock
        If StatisticMode = ORION.StatisticMode.StatisticOff Then results = Nothing
        ShowResults(results)
    End Sub
End Class
