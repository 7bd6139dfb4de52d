' Reads a tab-separated log of power readings, plots them against time on Chart1, and shows the
' maximum, minimum, average, standard deviation, peak-to-peak and RMS figures for the whole log
' and for a range the user drags out with the X cursor. The Load handler must run first: it fills
' the index-aligned lists SamplesList and AcquisitionDate and sets acquisitionrate, precision and
' the axis ranges that every later handler reads. Chart X values are not the logged times but
' OriginTime plus the sample index times the mean interval, so the cursor handler maps selections
' back onto real timestamps by offsetting from the first logged time. SetLabels rebuilds the Y
' axis labels whenever the Y range changes, and one screenshot routine feeds both the BMP and the
' PDF export.
Imports System.IO
Imports System.Windows.Forms.DataVisualization.Charting
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports PdfSharp
Imports PdfSharp.Pdf
Imports PdfSharp.Drawing

Public Class LoadDataLogForm

    ''' <summary>
    ''' Opened on the log file by the Load handler and closed at the end of it, or in its error
    ''' path.
    ''' </summary>
    Private sr As StreamReader
    Private line As String = String.Empty
    ''' <summary>
    ''' The only series on the chart; InizializeGraph adds it and the Load handler fills its points
    ''' with DateTime X values.
    ''' </summary>
    Private DataSeries As New Series("Logged Data")
    ''' <summary>
    ''' Tab-separated fields of the most recently read line: date, time and reading, in that order.
    ''' </summary>
    Private data As String()
    ''' <summary>
    ''' Readings after unit scaling, one per data line; index k matches AcquisitionDate(k), and the
    ''' cursor handler relies on that pairing.
    ''' </summary>
    Private SamplesList As New List(Of Double)
    ''' <summary>
    ''' Real time of each reading, built from the date and time columns.
    ''' </summary>
    Private AcquisitionDate As New List(Of DateTime)
    ''' <summary>
    ''' Fixed zero point of the X axis; every plotted X value and X axis limit is an offset from it,
    ''' not a logged time.
    ''' </summary>
    Private OriginTime As New DateTime(2013, 8, 21, 0, 0, 0)
    Private _loggeddatafilename As String = String.Empty
    ''' <summary>
    ''' Sum of squared readings over the whole log, accumulated once in the Load handler for the
    ''' standard deviation.
    ''' </summary>
    Private sumofsquaresamples As Double
    Private sigma As Double
    Private ptp As Double
    Private rms As Double
    ''' <summary>
    ''' Selection statistics; sigmasel and sumofsquaresamplesel are zeroed after each use so the
    ''' next selection starts from nothing.
    ''' </summary>
    Private sigmasel As Double
    Private ptpsel As Double
    Private rmssel As Double
    Private sumofsquaresamplesel As Double
    ''' <summary>
    ''' Custom numeric format taken from the first reading's decimal digits and used for the
    ''' maximum, minimum and average labels.
    ''' </summary>
    Private precision As String = String.Empty
    ''' <summary>
    ''' Unit text from the last header line read; measureunitold keeps the one before it so that a
    ''' change can be detected.
    ''' </summary>
    Private measureunit As String = String.Empty
    Private previousinterval As Double = 0
    Private previouslabelformat As String = String.Empty
    Private previoustitle As String = String.Empty
    Private labeltextformat As String
    ''' <summary>
    ''' Mean seconds between readings, used both to space the plotted points and to snap cursor
    ''' positions onto samples.
    ''' </summary>
    Private acquisitionrate As Double
    ''' <summary>
    ''' Last captured image of the form, disposed and replaced on each capture.
    ''' </summary>
    Private ScreenShotbmp As Bitmap
    Private measureunitold As String = String.Empty
    ''' <summary>
    ''' Multiplier applied to each reading as it is read; 0.001 when the first header is in mW, and
    ''' changed when a later header switches unit.
    ''' </summary>
    Private samplemultiplyfactor As Double = 1

    ''' <summary>
    ''' Path of the log to open; it has to be set before the form is shown, since the Load handler
    ''' opens it straight away.
    ''' </summary>
    Public WriteOnly Property LoggedDataFileName As String
        Set(ByVal value As String)
            _loggeddatafilename = value
        End Set
    End Property

    ''' <summary>
    ''' The first line is skipped, the second holds head, serial and wavelength, the third is a
    ''' column header whose third column names the unit in parentheses, and each later line is date,
    ''' time and reading. Lines starting with Date are repeated headers that may switch the unit.
    ''' Any exception while reading shows an error box, closes the reader and the form and returns
    ''' before the chart is touched; otherwise the chart, sample rate, total time and whole-log
    ''' statistics are set up.
    ''' </summary>
    Private Sub LoadDataLogForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim readvalue As Double
        Dim deltadatetime As TimeSpan

        Try
            sr = New StreamReader(_loggeddatafilename)
            FileNameLBL.Text = Path.GetFileName(_loggeddatafilename)
            ' The first line is read and discarded; the second one must have at least three
            ' tab-separated fields.
            line = sr.ReadLine()
            line = sr.ReadLine()
            Dim Dataheader As String() = line.Split(ControlChars.Tab)
            HeadLBL.Text = Dataheader(0)
            SerialLBL.Text = Dataheader(1)
            WavelengthLBL.Text = Dataheader(2)

            line = sr.ReadLine()
            Dim SamplesinformationHeader As String() = line.Split(ControlChars.Tab)
            ' Two characters after the first open parenthesis are taken, so "Power (mW)" gives mW
            ' and "Power (W)" gives "W)", trimmed to W below; longer units are cut to their first
            ' two characters.
            Dim index As Integer = SamplesinformationHeader(2).IndexOf("(")
            measureunit = SamplesinformationHeader(2).Substring(index + 1, 2)
            If measureunit(1) = ")" Then
                measureunit = measureunit.Substring(0, 1)
            End If
            ' Remembered so that later header lines can be compared against the unit in force.
            measureunitold = measureunit
            ' Readings in mW are converted to W below, so they are labelled W.
            Dim shownunit As String = If(String.Compare(measureunit, "mW") = 0, "W", measureunit)
            Label9.Text = "MAX [" & shownunit & "]"
            Label10.Text = "MIN [" & shownunit & "]"
            Label12.Text = "Average [" & shownunit & "]"
            Label7.Text = "σ [" & shownunit & "]"
            Label36.Text = "MAX [" & shownunit & "]"
            Label37.Text = "MIN [" & shownunit & "]"
            Label35.Text = "Average [" & shownunit & "]"
            Label34.Text = "σ [" & shownunit & "]"
            Chart1.ChartAreas(0).AxisY.Title = "Power [" & shownunit & "]"

            'First Sample
            line = sr.ReadLine()
            ' The first data line may itself be a repeated header; one such line is skipped, not
            ' more.
            data = line.Split(ControlChars.Tab)
            If String.Compare(data(0), "Date") = 0 Then
                line = sr.ReadLine()
                data = line.Split(ControlChars.Tab)
            End If

            DateLBL.Text = data(0)
            TimeLBL.Text = data(1)

            'Set Precision of values. First sample is used to set value precision
            Dim index2 As Integer = data(2).IndexOfAny({"."c, ","c})
            ' Precision follows the digits after the first point or comma of the first reading, so
            ' "12.345" has 3 digits and gives "#0.000". With more than four digits no case matches
            ' and precision stays empty, so those values use default formatting.
            If index2 = -1 Then
                'No decimal digits
                precision = "#0"
            Else
                Select Case data(2).Substring(index2 + 1).Length
                    Case 1
                        precision = "#0.0"
                    Case 2
                        precision = "#0.00"
                    Case 3
                        precision = "#0.000"
                    Case 4
                        precision = "#0.0000"
                End Select
            End If

            'Allow readings in mW and convert to W

            If String.Compare(measureunit, "mW") = 0 Then
                samplemultiplyfactor = 0.001
            End If

            ' Commas become points before parsing with the invariant culture, so "1,5" and "1.5"
            ' both give 1.5 whatever the system settings.
            readvalue = Double.Parse((data(2).Replace(",", ".")), System.Globalization.CultureInfo.InvariantCulture)
            readvalue *= samplemultiplyfactor
            SamplesList.Add(readvalue)

            Dim timestring As String = data(1)
            Dim format As String

            ' The separator is judged from the third character of the first time only, and that
            ' format is reused for every later line; "12.30.05" picks H.mm.ss, while "9:30:05" has
            ' a 3 there and picks H:mm:ss.
            If timestring(2) = "." Then
                format = "H.mm.ss"
            Else
                format = "H:mm:ss"
            End If
            ' With no format provider ParseExact uses the current culture; only the time of day is
            ' kept from this result.
            Dim Dtimeinit As DateTime = DateTime.ParseExact(data(1), format, Nothing)
            ' The date column is parsed with the current culture and gives midnight of that day,
            ' to which the time of day is added below.
            Dim Dtimesec As DateTime = DateTime.Parse(data(0))

            Dim newtime As DateTime = Dtimesec.Add(Dtimeinit.TimeOfDay)
            AcquisitionDate.Add(newtime)

            ' Reads to end of file; data lines append a reading and a timestamp, header lines only
            ' update the unit scaling.
            Do
                line = sr.ReadLine()

                If line IsNot Nothing Then
                    data = line.Split(ControlChars.Tab)
                    If String.Compare(data(0), "Date") <> 0 Then

                        readvalue = Double.Parse((data(2).Replace(",", ".")), System.Globalization.CultureInfo.InvariantCulture)
                        readvalue *= samplemultiplyfactor
                        SamplesList.Add(readvalue)
                        Dim Dtimeinit2 As DateTime = DateTime.ParseExact(data(1), format, Nothing)
                        Dim Dtimesec2 As DateTime = DateTime.Parse(data(0))
                        Dim newtime2 As DateTime = Dtimesec2.Add(Dtimeinit2.TimeOfDay)
                        AcquisitionDate.Add(newtime2)
                    Else
                        ' Same two-character unit extraction as for the first header.
                        index = data(2).IndexOf("("c)
                        measureunit = data(2).Substring(index + 1, 2)
                        If measureunit(1) = ")" Then
                            measureunit = measureunit.Substring(0, 1)
                        End If
                        ' The factor is set from the pair of new and previous units for six listed
                        ' changes only, for example W followed by mW sets 0.001 and mW followed by
                        ' W sets 1; any other change leaves the factor as it was, though the
                        ' remembered unit is still updated. The unit shown on the labels and the Y
                        ' axis title is not changed here.
                        If String.Compare(measureunit, measureunitold) <> 0 Then
                            If (String.Compare(measureunit, "mW") = 0) And (String.Compare(measureunitold, "W") = 0) Then
                                samplemultiplyfactor = 0.001
                            ElseIf (String.Compare(measureunit, "W") = 0) And (String.Compare(measureunitold, "mW") = 0) Then
                                samplemultiplyfactor = 1
                            ElseIf (String.Compare(measureunit, "µW") = 0) And (String.Compare(measureunitold, "mW") = 0) Then
                                samplemultiplyfactor = 0.001
                            ElseIf (String.Compare(measureunit, "mW") = 0) And (String.Compare(measureunitold, "µW") = 0) Then
                                samplemultiplyfactor = 1
                            ElseIf (String.Compare(measureunit, "W") = 0) And (String.Compare(measureunitold, "kW") = 0) Then
                                samplemultiplyfactor = 0.001
                            ElseIf (String.Compare(measureunit, "kW") = 0) And (String.Compare(measureunitold, "W") = 0) Then
                                samplemultiplyfactor = 1
                            End If
                            measureunitold = measureunit
                        End If
                    End If

                End If
            Loop Until line Is Nothing


        Catch ex As Exception

            ' Reached on any failure above, such as a missing column, an unparsable value or a
            ' file with too few lines.
            MessageBox.Show("Logged data file corrupted. Please contact Valneria", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            If sr IsNot Nothing Then
                sr.Close()
            End If
            Me.Close()
            Exit Sub

        End Try

        ' Must run before the axis ranges below, since it sets a Y minimum of 0 and default
        ' formats that are then overwritten.
        InizializeGraph()

        'Added block to set X-Axis time label according to number of hours
        deltadatetime = AcquisitionDate(AcquisitionDate.Count - 1).Subtract(AcquisitionDate(0))
        ' The span is measured from the first to the last logged time. Its Hours and Minutes
        ' components choose the label format, so a span of 1 day and 5 minutes has Hours 0 and
        ' gets the min:sec format.
        If deltadatetime.Hours <> 0 Then
            Chart1.ChartAreas(0).AxisX.LabelStyle.Format = "H:mm:ss"
            Chart1.ChartAreas(0).AxisX.Title = "Time [hrs:min:sec]"
        ElseIf ((deltadatetime.Hours = 0) And (deltadatetime.Minutes <> 0)) Then
            Chart1.ChartAreas(0).AxisX.LabelStyle.Format = "mm:ss"
            Chart1.ChartAreas(0).AxisX.Title = "Time [min:sec]"
        Else
            Chart1.ChartAreas(0).AxisX.LabelStyle.Format = "ss"
            Chart1.ChartAreas(0).AxisX.Title = "Time [sec]"
        End If

        ' This is the mean interval between samples in seconds. For example, 10 samples over 90 s
        ' give 10 s. With a single sample the rate is taken as 0.
        acquisitionrate = If(SamplesList.Count > 1, (deltadatetime.TotalSeconds) / (SamplesList.Count - 1), 0)
        ' The rate is split into whole hours, whole minutes and the remaining seconds. For example,
        ' 5400 s gives 1 h, 30 min and 0 s.
        Dim acqrateH As Integer = CInt(Math.Floor(acquisitionrate / 3600))
        ' For example a rate of 90 s gives 0 hours, 1 minute and 30 s.
        Dim acqrateM As Integer = CInt(Math.Floor((acquisitionrate - acqrateH * 3600) / 60))
        Dim acqrateS As Single = CSng(acquisitionrate - acqrateH * 3600 - acqrateM * 60)
        ' Below one minute the cursor steps one second; otherwise it steps the whole minutes or
        ' whole hours of the rate, so a 90 s rate gives a cursor step of 1 minute and the text
        ' "01min : 30.00sec".
        If acqrateH = 0 Then
            If acqrateM = 0 Then
                SampleRateLBL.Text = " " & acqrateS.ToString("#0.00") & "s"
                'Set Cursor properties
                Chart1.ChartAreas(0).CursorX.IntervalType = DateTimeIntervalType.Seconds
                Chart1.ChartAreas(0).CursorX.Interval = 1
            Else
                Chart1.ChartAreas(0).CursorX.Interval = acqrateM
                Chart1.ChartAreas(0).CursorX.IntervalType = DateTimeIntervalType.Minutes
                SampleRateLBL.Text = acqrateM.ToString("#00") & "min : " & acqrateS.ToString("#0.00") & "sec"
            End If
        Else
            Chart1.ChartAreas(0).CursorX.Interval = acqrateH
            Chart1.ChartAreas(0).CursorX.IntervalType = DateTimeIntervalType.Hours
            SampleRateLBL.Text = acqrateH.ToString("#00") & "hrs : " & acqrateM.ToString("#00") & "min : " & acqrateS.ToString("#0.00") & "sec"
        End If

        ' Shows only the largest non-zero components; Seconds is a whole number, so the "#0.0"
        ' format always ends in .0.
        If deltadatetime.Days = 0 Then
            If deltadatetime.Hours = 0 Then
                If deltadatetime.Minutes = 0 Then
                    TotalAcqTimeLBL.Text = deltadatetime.Seconds.ToString("#0.0") & "sec"
                Else
                    TotalAcqTimeLBL.Text = deltadatetime.Minutes.ToString("#00") & "min : " & deltadatetime.Seconds.ToString("#0.0") & "sec"
                End If
            Else
                TotalAcqTimeLBL.Text = deltadatetime.Hours.ToString("#00") & "hrs : " & deltadatetime.Minutes.ToString("#00") & "min : " & deltadatetime.Seconds.ToString("#0.0") & "sec"

            End If
        Else
            TotalAcqTimeLBL.Text = deltadatetime.Days.ToString("#00") & " days " & deltadatetime.Hours.ToString("#00") & "hrs : " & deltadatetime.Minutes.ToString("#00") & "min : " & deltadatetime.Seconds.ToString("#0.0") & "sec"
        End If

        ' The X axis runs from OriginTime to 10% past the logged span. Interval counts seconds
        ' because InizializeGraph set the interval type, and is about a twelfth of the range: a
        ' 600 s span gives a 660 s axis and a 55 s interval.
        Chart1.ChartAreas(0).AxisX.Minimum = OriginTime.ToOADate
        Chart1.ChartAreas(0).AxisX.Maximum = OriginTime.AddSeconds(deltadatetime.TotalSeconds + deltadatetime.TotalSeconds * 0.1).ToOADate
        ' Y limits sit 10% beyond the extreme readings; Math.Abs keeps the minimum moving downward
        ' when it is negative. For readings from 2 to 5 the axis runs from 1.8 to 5.5.
        Chart1.ChartAreas(0).AxisY.Minimum = SamplesList.Min - Math.Abs(SamplesList.Min * 0.1)
        Chart1.ChartAreas(0).AxisY.Maximum = SamplesList.Max + SamplesList.Max * 0.1
        Chart1.ChartAreas(0).AxisX.Interval = Math.Round((deltadatetime.TotalSeconds + deltadatetime.TotalSeconds * 0.1) / 12)
        Chart1.ChartAreas(0).AxisX.MajorGrid.Interval = Chart1.ChartAreas(0).AxisX.Interval
        ' SetLabels reads the Y range just set and produces labeltextformat, which the two Y text
        ' boxes then use.
        SetLabels()
        YMax_TXT.Text = Chart1.ChartAreas(0).AxisY.Maximum.ToString(labeltextformat)
        YMin_TXT.Text = Chart1.ChartAreas(0).AxisY.Minimum.ToString(labeltextformat)

        Dim CurrentDateTime As DateTime = OriginTime

        ' Points are spaced evenly by acquisitionrate from OriginTime, not placed at their logged
        ' times, so an irregular log is drawn as if uniform; the cursor handler undoes this same
        ' spacing.
        For linecount As Integer = 0 To SamplesList.Count - 1
            DataSeries.Points.AddXY(CurrentDateTime, SamplesList(linecount))
            CurrentDateTime = CurrentDateTime.AddSeconds(acquisitionrate)
        Next

        'Calculate sigma and RMS
        For Each Sample As Double In SamplesList
            ' Accumulates onto the field's starting value of zero.
            sumofsquaresamples += Sample * Sample
        Next
        ' Population standard deviation from sums: sqrt(n·Σx² − (Σx)²)/n. For readings 1, 2 and 3,
        ' n is 3, Σx² is 14 and Σx is 6, giving sqrt(6)/3, about 0.816.
        sigma = Math.Sqrt(SamplesList.Count * (sumofsquaresamples) - (SamplesList.Sum() * SamplesList.Sum())) / (SamplesList.Count)
        ' Standard deviation as a percentage of the mean; readings 1, 2 and 3 give 0.816/2·100,
        ' about 40.8.
        rms = (sigma / SamplesList.Average()) * 100

        'Calculate PTP 
        ptp = ((SamplesList.Max() - SamplesList.Min()) / SamplesList.Max()) * 100

        ' ptp, computed just above, is the spread as a percentage of the maximum: readings 1 to 3
        ' give (3−1)/3·100, about 66.667.
        MaxLBL.Text = SamplesList.Max.ToString(precision)
        MinLBL.Text = SamplesList.Min.ToString(precision)
        ' Average and deviation get one more decimal than the readings by appending a 0 to the
        ' precision format, so "#0.00" becomes "#0.000".
        AverageLBL.Text = SamplesList.Average.ToString(precision & "0")
        StandDevLBL.Text = sigma.ToString(precision & "0")
        PTPLBL.Text = ptp.ToString("#0.000")
        RMSLBL.Text = rms.ToString("#0.000")
        NumSamplesLBL.Text = CStr(SamplesList.Count)
        ' Reached only on success; the error path closes the reader itself.
        sr.Close()

    End Sub

    ''' <summary>
    ''' Splits the current Y range into ten equal steps and writes eleven custom labels at the
    ''' minimum plus k steps, k from 0 to 10. The decimal places depend on the step: above 1 gives
    ''' none, above 0.1 gives one, above 0.002 gives two, anything smaller gives three. Must be
    ''' called after every change of the Y limits, since the labels sit at fixed positions rather
    ''' than following the axis.
    ''' </summary>
    Private Sub SetLabels()
        Dim minimumvalue As Double = Me.Chart1.ChartAreas(0).AxisY.Minimum
        Dim maximumvalue As Double = Me.Chart1.ChartAreas(0).AxisY.Maximum
        Dim labelstep As Double = (maximumvalue - minimumvalue) / 10

        'Allows to show W values in mW
        If (MainForm.Range100.CheckState = CheckState.Checked) And (MainForm.RangeAuto.Visible = True) Then
            ' In this branch the thresholds are applied to the step times 1000, while the label
            ' values stay unscaled; a 0 to 0.5 range has a step of 0.05, which gets "#0" here but
            ' "#0.00" in the other branch.
            Select Case (labelstep * 1000)
                Case Is > 1
                    labeltextformat = "#0"
                Case Is <= 1
                    If labelstep * 1000 > 0.1 Then
                        labeltextformat = "#0.0"
                    ElseIf labelstep * 1000 <= 0.1 And labelstep * 1000 > 0.002 Then
                        labeltextformat = "#0.00"
                    ElseIf labelstep * 1000 <= 0.002 Then
                        labeltextformat = "#0.000"
                    End If
            End Select
        Else
            Select Case labelstep
                Case Is > 1
                    labeltextformat = "#0"
                Case Is <= 1
                    If labelstep > 0.1 Then
                        labeltextformat = "#0.0"
                    ElseIf labelstep <= 0.1 And labelstep > 0.002 Then
                        labeltextformat = "#0.00"
                    ElseIf labelstep <= 0.002 Then
                        labeltextformat = "#0.000"
                    End If
            End Select
        End If

        ' The cursor's Y step follows the label step.
        Chart1.ChartAreas(0).AxisY.Interval = labelstep
        Chart1.ChartAreas(0).CursorY.Interval = labelstep
        ' Old labels are cleared first; without this each call would add eleven more.
        Chart1.ChartAreas(0).AxisY.CustomLabels.Clear()
        For indexy As Integer = 0 To 10
            Dim labeltext As New CustomLabel()
            labeltext.ForeColor = Color.Black
            labeltext.GridTicks = GridTickTypes.TickMark
            labeltext.Text = ((labelstep * indexy) + minimumvalue).ToString(labeltextformat)
            ' Each label covers half a unit either side of its value and is drawn at the middle of
            ' that span, which is the value itself.
            labeltext.FromPosition = (labelstep * indexy) - 0.5 + minimumvalue
            labeltext.ToPosition = (labelstep * indexy) + 0.5 + minimumvalue
            Chart1.ChartAreas(0).AxisY.CustomLabels.Add(labeltext)
        Next
    End Sub

    ''' <summary>
    ''' Turns the X cursor selection into a range of logged samples and fills the selection labels
    ''' with the same statistics as for the whole log. Each end is mapped from chart X to real time
    ''' by taking its offset from OriginTime and adding it to the first logged time; when the mean
    ''' interval is at least one second it is then moved forward to the next multiple of that
    ''' interval. The first sample at or after each time bounds the range, end excluded, which
    ''' assumes AcquisitionDate is in ascending order.
    ''' </summary>
    Private Sub Chart1_CursorPositionChanged(sender As System.Object, e As System.Windows.Forms.DataVisualization.Charting.CursorEventArgs) Handles Chart1.CursorPositionChanged

        Dim SelectionStartpoint As Double = Chart1.ChartAreas(0).CursorX.SelectionStart
        Dim SelectionEndpoint As Double = Chart1.ChartAreas(0).CursorX.SelectionEnd
        Dim indexstart As Integer
        Dim indexend As Integer

        ' A click without a drag leaves both ends equal; the labels are cleared, and the steps
        ' below then find an empty range and change nothing.
        If SelectionStartpoint = SelectionEndpoint Then
            ResetAllLabels()
        End If

        Dim SelectionStartDateTime As DateTime = DateTime.FromOADate(SelectionStartpoint)
        Dim OriginTimeSpan As TimeSpan = SelectionStartDateTime.Subtract(OriginTime)
        Dim StartDateTimeResync As DateTime = AcquisitionDate(0).Add(OriginTimeSpan)

        Dim StartDateTimeIntercept As DateTime
        If acquisitionrate >= 1 Then
            Dim StartTimeSpanDifference As TimeSpan = StartDateTimeResync.Subtract(AcquisitionDate(0))
            ' Snapping example with a 10 s interval: an end 23 s from the first sample gives 23
            ' mod 10 = 3 and moves to 30 s; an end already on 20 s gives 0 and still moves one
            ' full interval, to 30 s.
            Dim StartDeltaSeconds As Single = CSng((StartTimeSpanDifference.TotalSeconds) Mod acquisitionrate)
            StartDateTimeIntercept = StartDateTimeResync.AddSeconds(acquisitionrate - StartDeltaSeconds)
        Else
            StartDateTimeIntercept = StartDateTimeResync
        End If


        ' The first logged sample at or after the snapped time.
        indexstart = AcquisitionDate.FindIndex(Function(d) d >= StartDateTimeIntercept)

        ' The end of the selection is mapped exactly like the start.
        Dim SelectionEndDateTime As DateTime = DateTime.FromOADate(SelectionEndpoint)
        Dim OriginTimeSpanEnd As TimeSpan = SelectionEndDateTime.Subtract(OriginTime)
        Dim EndDateTimeResync As DateTime = AcquisitionDate(0).Add(OriginTimeSpanEnd)

        Dim EndDateTimeIntercept As DateTime
        If acquisitionrate >= 1 Then
            Dim EndTimeSpanDifference As TimeSpan = EndDateTimeResync.Subtract(AcquisitionDate(0))
            Dim EndDeltaSeconds As Single = CSng((EndTimeSpanDifference.TotalSeconds) Mod acquisitionrate)
            EndDateTimeIntercept = EndDateTimeResync.AddSeconds(acquisitionrate - EndDeltaSeconds)
        Else
            EndDateTimeIntercept = EndDateTimeResync
        End If


        ' Positions are shown as chart times, which are offsets from OriginTime rather than logged
        ' times.
        If SelectionStartpoint <> SelectionEndpoint Then
            CursorStartPosLBL.Text = SelectionStartDateTime.ToString("T")
            CursorEndPosLBL.Text = SelectionEndDateTime.ToString("T")
        End If

        indexend = AcquisitionDate.FindIndex(Function(d) d >= EndDateTimeIntercept)

        'Insert excess data point check
        If indexend = -1 Then
            ' A time past the last sample means the range runs to the end of the list; GetRange
            ' accepts Count as a start with a zero length.
            indexend = SamplesList.Count
        End If
        If indexstart = -1 Then
            indexstart = SamplesList.Count
        End If

        'Check if start index is > end index
        If indexstart > indexend Then
            ' A selection dragged right to left is swapped so that the range is always ascending.
            Dim tempindex As Integer = indexstart
            indexstart = indexend
            indexend = tempindex
        End If

        Dim selectedsamples As New List(Of Double)
        ' The sample at indexend is not included; equal indices give an empty list.
        selectedsamples = SamplesList.GetRange(indexstart, Math.Abs(indexend - indexstart))

        If selectedsamples.Count <> 0 Then
            GroupBox3.BackColor = Color.LemonChiffon
            For count As Integer = 0 To selectedsamples.Count - 1
                ' Starts from zero because it is reset after the previous selection.
                sumofsquaresamplesel += selectedsamples(count) * selectedsamples(count)
            Next
            ' Same formulas as for the whole log, applied to the selected samples only.
            sigmasel = Math.Sqrt(selectedsamples.Count * (sumofsquaresamplesel) - (selectedsamples.Sum() * selectedsamples.Sum())) / (selectedsamples.Count)
            rmssel = (sigmasel / selectedsamples.Average()) * 100
            ptpsel = ((selectedsamples.Max() - selectedsamples.Min()) / selectedsamples.Max()) * 100
            MaxSelLBL.Text = selectedsamples.Max.ToString(precision)
            MinSelLBL.Text = selectedsamples.Min.ToString(precision)
            AverSelLBL.Text = selectedsamples.Average.ToString(precision & "0")
            SamplesSelLBL.Text = CStr(selectedsamples.Count)
            SigmaSelLBL.Text = sigmasel.ToString(precision & "0")
            PTPSelLBL.Text = ptpsel.ToString("#0.000")
            RMSSelLBL.Text = rmssel.ToString("#0.000")
            ' Clearing these accumulators is what keeps successive selections independent.
            selectedsamples.Clear()
            sumofsquaresamplesel = 0
            sigmasel = 0
        End If

    End Sub

    ''' <summary>
    ''' Narrows the X axis to the current selection, whichever way it was dragged, and enables
    ''' ZoomOut. The interval is again about a twelfth of the span in seconds, and the label format
    ''' follows the span's Hours, Minutes and Seconds components; a span under one second matches no
    ''' branch and keeps the previous format.
    ''' </summary>
    Private Sub ZoomIN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZoomIN.Click

        ZoomOut.Enabled = True
        previousinterval = Chart1.ChartAreas(0).AxisX.Interval
        previouslabelformat = Chart1.ChartAreas(0).AxisX.LabelStyle.Format
        previoustitle = Chart1.ChartAreas(0).AxisX.Title
        Dim selectionStart As Double = Chart1.ChartAreas(0).CursorX.SelectionStart
        Dim selectionEnd As Double = Chart1.ChartAreas(0).CursorX.SelectionEnd

        If selectionStart < selectionEnd Then
            Chart1.ChartAreas(0).AxisX.Maximum = selectionEnd
            Chart1.ChartAreas(0).AxisX.Minimum = selectionStart
        Else
            Chart1.ChartAreas(0).AxisX.Maximum = selectionStart
            Chart1.ChartAreas(0).AxisX.Minimum = selectionEnd
        End If
        Dim deltadatetime As TimeSpan
        Dim mindatetime As DateTime = DateTime.FromOADate(Chart1.ChartAreas(0).AxisX.Minimum)
        Dim maxdatetime As DateTime = DateTime.FromOADate(Chart1.ChartAreas(0).AxisX.Maximum)
        deltadatetime = maxdatetime.Subtract(mindatetime)
        ' A 120 s selection gives an interval of 10 s.
        Chart1.ChartAreas(0).AxisX.Interval = Math.Round(((deltadatetime.TotalSeconds) / 12))
        Chart1.ChartAreas(0).AxisX.MajorGrid.Interval = Math.Round(((deltadatetime.TotalSeconds) / 12))

        If deltadatetime.Hours <> 0 Then
            Chart1.ChartAreas(0).AxisX.LabelStyle.Format = "H:mm"
            Chart1.ChartAreas(0).AxisX.Title = "Time [hrs:min]"
        ElseIf ((deltadatetime.Hours = 0) And (deltadatetime.Minutes <> 0)) Then
            Chart1.ChartAreas(0).AxisX.LabelStyle.Format = "mm:ss"
            Chart1.ChartAreas(0).AxisX.Title = "Time [min:sec]"
        ElseIf ((deltadatetime.Hours = 0 And deltadatetime.Minutes = 0) And deltadatetime.Seconds <> 0) Then
            Chart1.ChartAreas(0).AxisX.LabelStyle.Format = "ss:ff"
            Chart1.ChartAreas(0).AxisX.Title = "Time [sec:millisec]"
        End If

        ' Hides the selection shading over the zoomed view; the next mouse press on the chart
        ' restores it.
        Chart1.ChartAreas(0).CursorX.SelectionColor = Color.Transparent
    End Sub

    ''' <summary>
    ''' Puts the axes back to the whole-log ranges, computed as in the Load handler, disables itself
    ''' and clears the selection labels. Any Y range typed by the user is replaced by the padded
    ''' data range.
    ''' </summary>
    Private Sub ZoomOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZoomOut.Click

        ZoomOut.Enabled = False

        'Added block to set X-Axis time label according to number of hours when zooming out
        Dim deltadatetime As TimeSpan = AcquisitionDate(AcquisitionDate.Count - 1).Subtract(AcquisitionDate(0))

        ' Same span-based format choice as in the Load handler, so zooming out shows the same
        ' labels as after loading.
        If deltadatetime.Hours <> 0 Then
            Chart1.ChartAreas(0).AxisX.LabelStyle.Format = "H:mm:ss"
            Chart1.ChartAreas(0).AxisX.Title = "Time [hrs:min:sec]"
        ElseIf ((deltadatetime.Hours = 0) And (deltadatetime.Minutes <> 0)) Then
            Chart1.ChartAreas(0).AxisX.LabelStyle.Format = "mm:ss"
            Chart1.ChartAreas(0).AxisX.Title = "Time [min:sec]"
        Else
            Chart1.ChartAreas(0).AxisX.LabelStyle.Format = "ss"
            Chart1.ChartAreas(0).AxisX.Title = "Time [sec]"
        End If

        Chart1.ChartAreas(0).AxisX.Minimum = OriginTime.ToOADate
        Chart1.ChartAreas(0).AxisX.Maximum = OriginTime.AddSeconds(deltadatetime.TotalSeconds + deltadatetime.TotalSeconds * 0.1).ToOADate
        Chart1.ChartAreas(0).AxisY.Minimum = SamplesList.Min - Math.Abs(SamplesList.Min * 0.1)
        Chart1.ChartAreas(0).AxisY.Maximum = SamplesList.Max + SamplesList.Max * 0.1
        Chart1.ChartAreas(0).AxisX.Interval = Math.Round((deltadatetime.TotalSeconds + deltadatetime.TotalSeconds * 0.1) / 12)
        Chart1.ChartAreas(0).AxisX.MajorGrid.Interval = Chart1.ChartAreas(0).AxisX.Interval
        YMax_TXT.Text = Chart1.ChartAreas(0).AxisY.Maximum.ToString(labeltextformat)
        YMin_TXT.Text = Chart1.ChartAreas(0).AxisY.Minimum.ToString(labeltextformat)
        ' Rebuilds the Y labels for the restored range.
        SetLabels()
        ResetAllLabels()

    End Sub

    ''' <summary>
    ''' Restores the shading colour that ZoomIN turned transparent, so that a new drag is visible.
    ''' </summary>
    Private Sub Chart1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Chart1.MouseDown
        If Chart1.ChartAreas(0).CursorX.SelectionColor <> Color.LemonChiffon Then
            Chart1.ChartAreas(0).CursorX.SelectionColor = Color.LemonChiffon
        End If
    End Sub

    ''' <summary>
    ''' Shows dashes in every selection field and removes the highlight set when a selection had
    ''' samples.
    ''' </summary>
    Private Sub ResetAllLabels()
        MaxSelLBL.Text = "------"
        MinSelLBL.Text = "------"
        AverSelLBL.Text = "------"
        SamplesSelLBL.Text = "------"
        SigmaSelLBL.Text = "------"
        PTPSelLBL.Text = "------"
        RMSSelLBL.Text = "------"
        CursorStartPosLBL.Text = "------"
        CursorEndPosLBL.Text = "------"
        GroupBox3.BackColor = Color.Transparent
    End Sub

    ''' <summary>
    ''' Handles both Y limit boxes. A rejected key is marked handled so it never reaches the box,
    ''' and an error box is shown; Enter applies both limits at once.
    ''' </summary>
    Private Sub YMax_TXTBX_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles YMin_TXT.KeyPress, YMax_TXT.KeyPress
        e.Handled = onlyNumbers(e.KeyChar)
        If e.Handled = True Then
            MessageBox.Show("Character typed is not a number", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            ' Enter arrives as carriage return, code 13, the same value as Keys.Enter.
            If Asc(e.KeyChar) = Keys.Enter Then SetNumber()
        End If
    End Sub

    ''' <summary>
    ''' Leaving either box also applies the limits, so typing without pressing Enter still takes
    ''' effect.
    ''' </summary>
    Private Sub YMin_TXT_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles YMin_TXT.LostFocus, YMax_TXT.LostFocus
        SetNumber()
    End Sub

    ''' <summary>
    ''' Reads both Y limit boxes with the current culture and any number style; the boxes are filled
    ''' with ToString, which formats in the current culture too, so a value shown in a box reads
    ''' back unchanged. The chart is updated and the labels rebuilt only if both parse and the
    ''' maximum is the larger.
    ''' </summary>
    Private Sub SetNumber()
        If String.IsNullOrEmpty(Me.YMax_TXT.Text) = False And String.IsNullOrEmpty(Me.YMin_TXT.Text) = False Then
            Dim ymaxvalue As Double
            Dim yminvalue As Double
            ' The axis is only changed when both boxes hold numbers and the maximum is above the
            ' minimum. Otherwise the typed values stay in the boxes and the axis keeps its range.
            If Double.TryParse(Me.YMax_TXT.Text, Globalization.NumberStyles.Any, System.Globalization.CultureInfo.CurrentCulture, ymaxvalue) AndAlso Double.TryParse(Me.YMin_TXT.Text, Globalization.NumberStyles.Any, System.Globalization.CultureInfo.CurrentCulture, yminvalue) AndAlso ymaxvalue > yminvalue Then
                Me.Chart1.ChartAreas(0).AxisY.Maximum = ymaxvalue
                Me.Chart1.ChartAreas(0).AxisY.Minimum = yminvalue
                SetLabels()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True for a key to reject: anything other than a digit, minus, point, comma,
    ''' backspace (8) or Enter (13). It checks single keys only, not the text they form.
    ''' </summary>
    Private Function onlyNumbers(ByVal KeyChar As Char) As Boolean
        Dim checkstring As String = "0123456789-.,"
        If checkstring.IndexOf(KeyChar) = -1 And Asc(KeyChar) <> 8 And Asc(KeyChar) <> Keys.Enter Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Sets the chart's fixed styling once, from the Load handler, before any range is set. X
    ''' intervals count seconds from here on, which the numeric intervals set elsewhere rely on; the
    ''' Y minimum of 0 is overwritten by the Load handler right after.
    ''' </summary>
    Private Sub InizializeGraph()

        With Chart1.ChartAreas(0).AxisX
            .IntervalType = DateTimeIntervalType.Seconds
            .Crossing = 0
            .MajorGrid.LineWidth = 1
            .MajorGrid.LineColor = Color.LightGray
            .IsMarksNextToAxis = False
            .LabelStyle.Format = "H:mm:ss"
            .Title = "Time [min:sec]"
        End With

        With Chart1.ChartAreas(0).AxisY
            .Crossing = 0
            .IntervalType = DateTimeIntervalType.Number
            .MajorGrid.LineWidth = 1
            .MajorGrid.LineColor = Color.LightGray
            .LabelStyle.Format = "#0"
        End With

        ' Drag selection on X is what raises CursorPositionChanged with a start and an end.
        Chart1.ChartAreas(0).CursorX.IsUserEnabled = True
        Chart1.ChartAreas(0).CursorX.IsUserSelectionEnabled = True

        With Chart1.ChartAreas(0).CursorX
            .LineWidth = 1
            .LineDashStyle = ChartDashStyle.Solid
            .LineColor = Color.Red
            .SelectionColor = Color.LemonChiffon
        End With

        DataSeries.ChartType = SeriesChartType.FastLine
        DataSeries.Color = Color.Blue
        DataSeries.BorderWidth = 1
        ' DateTime X values are stored as OLE automation dates, the same scale as the ToOADate
        ' limits set on the axis.
        DataSeries.XValueType = ChartValueType.DateTime

        Chart1.ChartAreas(0).AxisY.Minimum = 0
        ' The series is attached here, so the points the Load handler adds to it afterwards appear
        ' on the chart.
        Chart1.Series.Add(DataSeries)
    End Sub

    ''' <summary>
    ''' Captures the form and offers to save it as a BMP file; cancelling the dialog saves nothing
    ''' but keeps the capture in ScreenShotbmp.
    ''' </summary>
    Private Sub ScreenShot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScreenShot.Click

        GetBitmapScreenShot()
        Dim fdlg As New SaveFileDialog()
        fdlg.Filter = "BMP Files (*.bmp*)|*.bmp"
        fdlg.ValidateNames = True
        fdlg.CreatePrompt = False
        fdlg.OverwritePrompt = True
        fdlg.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments

        If fdlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If fdlg.FileName <> "" Then
                ScreenShotbmp.Save(fdlg.FileName, System.Drawing.Imaging.ImageFormat.Bmp)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Copies the form's screen area into a new bitmap with the file header fields and both export
    ''' buttons hidden, then shows them again. The pixels come from the screen, so whatever is shown
    ''' over the form at that moment is captured too.
    ''' </summary>
    Private Sub GetBitmapScreenShot()
        Me.Label6.Visible = False
        Me.DateLBL.Visible = False
        Me.Label2.Visible = False
        Me.TimeLBL.Visible = False
        Me.Label3.Visible = False
        Me.Label4.Visible = False
        Me.Label5.Visible = False
        Me.HeadLBL.Visible = False
        Me.SerialLBL.Visible = False
        Me.WavelengthLBL.Visible = False
        Me.PrintPDF.Visible = False
        Me.ScreenShot.Visible = False
        Dim bnd As Rectangle = Me.Bounds
        ' The previous capture is disposed before it is replaced.
        If Me.ScreenShotbmp IsNot Nothing Then Me.ScreenShotbmp.Dispose()
        Me.ScreenShotbmp = New Bitmap(bnd.Width, bnd.Height)
        Dim g As Graphics = Graphics.FromImage(ScreenShotbmp)
        ' Bounds are in screen coordinates and include the border and title bar, so the copy is
        ' the whole window.
        g.CopyFromScreen(New System.Drawing.Point(bnd.Left, bnd.Top), New System.Drawing.Point(0, 0), bnd.Size)
        g.Flush()
        g.Dispose()
        Me.Label6.Visible = True
        Me.DateLBL.Visible = True
        Me.Label2.Visible = True
        Me.TimeLBL.Visible = True
        Me.Label3.Visible = True
        Me.Label4.Visible = True
        Me.Label5.Visible = True
        Me.HeadLBL.Visible = True
        Me.SerialLBL.Visible = True
        Me.WavelengthLBL.Visible = True
        Me.PrintPDF.Visible = True
        Me.ScreenShot.Visible = True

    End Sub

    ''' <summary>
    ''' Captures the form, draws the image at the top left of a single landscape page, and saves the
    ''' PDF only if the user picks a file name.
    ''' </summary>
    Private Sub PrintPDF_Click(sender As System.Object, e As System.EventArgs) Handles PrintPDF.Click

        GetBitmapScreenShot()
        Dim Document As New PdfDocument
        'New landscape page for the screenshot
        Document.Pages.Add(New PdfPage)
        Document.Pages(0).Orientation = PageOrientation.Landscape
        Dim Drawing As XGraphics = XGraphics.FromPdfPage(Document.Pages(0))
        Dim returnImageWidth As Integer = ScreenShotbmp.Width
        Dim returnImageHeight As Integer = ScreenShotbmp.Height
        Dim centralcoor As XUnit = Document.Pages(0).Width
        Dim scalingfactor As Double = 1

        ' The bitmap's pixel width is compared with the page width in points, one pixel taken as
        ' one point. For a page 842 points wide and a 1200×800 capture the factor is about 0.702,
        ' giving about 842×561; a narrower image keeps its size.
        If centralcoor.Point < returnImageWidth Then
            'If the image is wider than the page, scale it down to the page width
            scalingfactor = centralcoor.Point / returnImageWidth
        End If

        ' Height uses the same factor, keeping the aspect ratio, and assigning to Integer rounds
        ' to whole numbers; the bitmap is then turned into bytes, loaded through a memory stream
        ' and drawn at this size.
        returnImageWidth = returnImageWidth * scalingfactor
        returnImageHeight = returnImageHeight * scalingfactor
        'Drawing the new image
        Drawing.DrawImage(XImage.FromStream(New MemoryStream(CType(New ImageConverter().ConvertTo(ScreenShotbmp, GetType(Byte())), Byte()))), 0, 0, returnImageWidth, returnImageHeight)
        Dim fdlg As New SaveFileDialog()
        fdlg.Filter = "PDF Files (*.pdf*)|*.pdf"
        fdlg.ValidateNames = True
        fdlg.CreatePrompt = False
        fdlg.OverwritePrompt = True
        fdlg.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments

        If fdlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If fdlg.FileName <> "" Then
                ' The document is saved and closed only after a file name is chosen; a cancelled
                ' dialog leaves it unsaved.
                Document.Save(fdlg.FileName)
                Document.Close()
                MessageBox.Show("PDF file correctly saved!", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If

    End Sub
End Class
