Imports System.Windows.Forms.DataVisualization.Charting

''' <summary>
''' Trend chart of Sample - OffsetVal (and of Temp once one is given) against the time since the last reset.
''' The X window comes from the H/M/S boxes: FIXED shows that window, SCROLLING a window as wide ending at the
''' newest point (older points are dropped), AUTOSIZING everything from 0. Y comes from the Y boxes or, with
''' AutosizeCHBX, from the data. Freeze_CHBX stops plotting. The process band is two red lines.
''' </summary>
Public Class Graph

    Private _t As Double = 0
    Private _temp As Double = Double.NaN
    Private _measureunit As String = ""
    Private _ytitle As String = "Power"
    Private _yminvisual As Double = 0
    Private _yminreal As Double = 0
    Private _range As Double = 1
    Private _processlimitsactive As Boolean = False
    Private ReadOnly _ymaxvisual As New Dictionary(Of Double, Double)
    Private ReadOnly _clock As Stopwatch = Stopwatch.StartNew()
    Private ReadOnly _intervals As Integer() = {1, 5, 10, 15, 30, 60, 300, 600, 1800, 3600}
    Private Const Day As Double = 86400

    Public Property AcquisitionRate As Integer = 200
    Public Property IsPLUS2 As Boolean
    Public Property Average As Boolean
    Public Property OffsetVal As Double
    ' Full scale of the range at multiplier 1.
    Public Property YMaxRealD As Double
    Public Property ProcessLimitMax As Double
    Public Property ProcessLimitMin As Double

    Public WriteOnly Property Sample As Double
        Set(ByVal value As Double)
            ' Readings come every AcquisitionRate ms, except on a Plus2 or while averaging, where the clock tells.
            _t = If(IsPLUS2 Or Average, _clock.Elapsed.TotalSeconds, _t + AcquisitionRate / 1000)
            If Freeze_CHBX.Checked Then Exit Property
            If FIXED_CHBX.Checked AndAlso (_t < X_Min OrElse _t > XMaxSeconds) Then Exit Property
            Chart1.Series(0).Points.AddXY(_t / Day, value - OffsetVal)
            If Not Double.IsNaN(_temp) Then Chart1.Series(3).Points.AddXY(_t / Day, _temp)
            SetAxes()
        End Set
    End Property

    Public WriteOnly Property Temp As Double
        Set(ByVal value As Double)
            If Double.IsNaN(_temp) Then
                Dim area As New ChartArea With {.Name = "Temp"}
                area.AxisY.Title = "Temp [" & ChrW(176) & "C]"
                Chart1.ChartAreas.Add(area)
            End If
            _temp = value
        End Set
    End Property

    Public WriteOnly Property Precision As String
        Set(ByVal value As String)
            Chart1.ChartAreas(0).AxisY.LabelStyle.Format = value
        End Set
    End Property

    Public WriteOnly Property MeasureUnit As String
        Set(ByVal value As String)
            _measureunit = value
            Chart1.ChartAreas(0).AxisY.Title = _ytitle & " [" & _measureunit & "]"
        End Set
    End Property

    Public WriteOnly Property Y_Title As String
        Set(ByVal value As String)
            _ytitle = value
            MeasureUnit = _measureunit
        End Set
    End Property

    ' Bottom of the range's scale: autosizing keeps it in view.
    Public WriteOnly Property YMinRealD As Double
        Set(ByVal value As Double)
            _yminreal = value
            SetAxes()
        End Set
    End Property

    ' The Y limits shown when not autosizing; the Y boxes edit them.
    Public WriteOnly Property YMinVisualD As Double
        Set(ByVal value As Double)
            _yminvisual = value
            SetAxes()
        End Set
    End Property

    ' Y maximum shown for a range multiplier; setting it makes that range the one in use. A range never
    ' set shows its real full scale.
    Default Public Property YMaxVisualD(ByVal RangesMulFact As Double) As Double
        Get
            If _ymaxvisual.ContainsKey(RangesMulFact) Then Return _ymaxvisual(RangesMulFact)
            Return YMaxRealD * RangesMulFact
        End Get
        Set(ByVal value As Double)
            _range = RangesMulFact
            _ymaxvisual(RangesMulFact) = value
            SetAxes()
        End Set
    End Property

    Public Property X_Min As Double
        Get
            Return Seconds(GraphXMinH_TXT, GraphXMinM_TXT, GraphXMinS_TXT)
        End Get
        Set(ByVal value As Double)
            ShowSeconds(value, GraphXMinH_TXT, GraphXMinM_TXT, GraphXMinS_TXT)
        End Set
    End Property

    Private ReadOnly Property XMaxSeconds As Double
        Get
            Return Seconds(GraphXMaxH_TXT, GraphXMaxM_TXT, GraphXMaxS_TXT)
        End Get
    End Property

    Public WriteOnly Property ProcessLimitsActive As Boolean
        Set(ByVal value As Boolean)
            _processlimitsactive = value
            SetAxes()
        End Set
    End Property

    ' Set after the limits, whether typed (True) or switched on (False): the band is redrawn at them.
    Public WriteOnly Property LimitsChanged As Boolean
        Set(ByVal value As Boolean)
            SetAxes()
        End Set
    End Property

    ' A timed log started: the graph restarts, fixed over the log's duration.
    Public Sub SetGraphForTimedLog(ByVal Timedduration As Integer)
        X_Min = 0
        ShowSeconds(Timedduration, GraphXMaxH_TXT, GraphXMaxM_TXT, GraphXMaxS_TXT)
        Freeze_CHBX.Checked = False
        XMode(FIXED_CHBX)
        ResetGraph()
    End Sub

    Private Shared Function Seconds(ByVal h As TextBox, ByVal m As TextBox, ByVal s As TextBox) As Double
        Return Val(h.Text) * 3600 + Val(m.Text) * 60 + Val(s.Text)
    End Function

    Private Shared Sub ShowSeconds(ByVal value As Double, ByVal h As TextBox, ByVal m As TextBox, ByVal s As TextBox)
        h.Text = Int(value / 3600)
        m.Text = Int((value Mod 3600) / 60)
        s.Text = value Mod 60
    End Sub

    Private Sub SetAxes()
        Dim lo As Double = X_Min, hi As Double = XMaxSeconds, w As Double = hi - lo
        If SCROLLING_CHBX.Checked Then
            hi = Math.Max(_t, w)
            lo = hi - w
            For Each s In {Chart1.Series(0), Chart1.Series(3)}
                Do While s.Points.Count > 0 AndAlso s.Points(0).XValue < lo / Day
                    s.Points.RemoveAt(0)
                Loop
            Next
        ElseIf AUTOSIZING_CHBX.Checked Then
            lo = 0
            hi = Math.Max(_t, 1)
        End If
        For Each area In Chart1.ChartAreas
            area.AxisX.Minimum = lo / Day
            area.AxisX.Maximum = hi / Day
            area.AxisX.IntervalType = DateTimeIntervalType.Seconds
            area.AxisX.Interval = If(XXIntervalCMBOX.SelectedIndex < 0, 0, _intervals(XXIntervalCMBOX.SelectedIndex))
            area.AxisX.LabelStyle.Format = "H:mm:ss"
        Next
        Dim y As Axis = Chart1.ChartAreas(0).AxisY
        If AutosizeCHBX.Checked Then
            y.Minimum = Math.Min(_yminreal, Chart1.Series(0).Points.Select(Function(p) p.YValues(0)).DefaultIfEmpty(_yminreal).Min())
            y.Maximum = Double.NaN
        Else
            y.Minimum = _yminvisual
            y.Maximum = YMaxVisualD(_range)
        End If
        Chart1.Series(1).Points.Clear()
        Chart1.Series(2).Points.Clear()
        If _processlimitsactive Then
            Chart1.Series(1).Points.AddXY(lo / Day, ProcessLimitMax)
            Chart1.Series(1).Points.AddXY(hi / Day, ProcessLimitMax)
            Chart1.Series(2).Points.AddXY(lo / Day, ProcessLimitMin)
            Chart1.Series(2).Points.AddXY(hi / Day, ProcessLimitMin)
        End If
    End Sub

    Private Sub XMode(ByVal box As CheckBox)
        FIXED_CHBX.Checked = box Is FIXED_CHBX
        SCROLLING_CHBX.Checked = box Is SCROLLING_CHBX
        AUTOSIZING_CHBX.Checked = box Is AUTOSIZING_CHBX
        SetAxes()
    End Sub

    Private Sub ResetGraph()
        For Each s In Chart1.Series
            s.Points.Clear()
        Next
        _t = 0
        _clock.Restart()
        SetAxes()
    End Sub

    Private Sub XMode_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FIXED_CHBX.Click, SCROLLING_CHBX.Click, AUTOSIZING_CHBX.Click
        XMode(sender)
    End Sub

    Private Sub ResetGraphBTN_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ResetGraphBTN.Click
        ResetGraph()
    End Sub

    Private Sub YMax_TXTBX_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles YMax_TXTBX.TextChanged
        YMaxVisualD(_range) = Val(YMax_TXTBX.Text)
    End Sub

    Private Sub YMin_TXTBX_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles YMin_TXTBX.TextChanged
        YMinVisualD = Val(YMin_TXTBX.Text)
    End Sub

    Private Sub Axes_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles GraphXMinH_TXT.TextChanged, GraphXMinM_TXT.TextChanged,
        GraphXMinS_TXT.TextChanged, GraphXMaxH_TXT.TextChanged, GraphXMaxM_TXT.TextChanged, GraphXMaxS_TXT.TextChanged,
        AutosizeCHBX.CheckedChanged, XXIntervalCMBOX.SelectedIndexChanged
        SetAxes()
    End Sub

End Class
