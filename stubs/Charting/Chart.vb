' Stands in for System.Windows.Forms.DataVisualization.Charting.Chart, the .NET Framework's chart control:
' plain GDI+ drawing of areas, axes, grid, series and the X cursor selection made by dragging.
Imports System.ComponentModel

Namespace System.Windows.Forms.DataVisualization.Charting

    Public Class Chart
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly _areas As New Collection(Of ChartArea)
        Private ReadOnly _series As New Collection(Of Series)
        Private _drag As ChartArea

        Public Event CursorPositionChanged As EventHandler(Of CursorEventArgs)

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or
                     ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
        End Sub

        ' Callers change areas and series through these two, so reaching them asks for a repaint.
        Public ReadOnly Property ChartAreas As Collection(Of ChartArea)
            Get
                Invalidate()
                Return _areas
            End Get
        End Property

        Public ReadOnly Property Series As Collection(Of Series)
            Get
                Invalidate()
                Return _series
            End Get
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Private Function SeriesOf(a As ChartArea) As IEnumerable(Of Series)
            Return _series.Where(Function(s) s.ChartArea = a.Name OrElse (s.ChartArea = "" AndAlso a Is _areas(0)))
        End Function

        ' Areas share the height; the plot is InnerPlotPosition (percent of the area) unless Auto.
        Private Function PlotRect(a As ChartArea) As RectangleF
            Dim h As Single = ClientSize.Height / _areas.Count
            Dim r As New RectangleF(8, h * _areas.IndexOf(a) + 4, ClientSize.Width - 16, h - 8)
            Dim p = a.InnerPlotPosition
            ' Auto uses fixed pixel margins (70 left, 8 top, and 90 and 60 taken off width and
            ' height). The real control instead sizes the inner plot from its measured labels and
            ' titles.
            If p.Auto Then Return New RectangleF(r.X + 70, r.Y + 8, r.Width - 90, r.Height - 60)
            Return New RectangleF(r.X + r.Width * p.X / 100, r.Y + r.Height * p.Y / 100, r.Width * p.Width / 100, r.Height * p.Height / 100)
        End Function

        ' Minimum/Maximum, or the data's extent where they are NaN.
        Private Function Limits(a As ChartArea, x As Boolean) As Double()
            Dim ax = If(x, a.AxisX, a.AxisY)
            Dim v = SeriesOf(a).SelectMany(Function(s) s.Points).Select(Function(p) If(x, p.XValue, p.YValues(0))).ToList()
            ' Unset limits take the data's exact minimum and maximum, without the outward rounding
            ' to interval steps that the real control applies. With no points the range falls back
            ' to 0 to 1.
            Dim lo = If(Double.IsNaN(ax.Minimum), If(v.Count > 0, v.Min, 0), ax.Minimum)
            Dim hi = If(Double.IsNaN(ax.Maximum), If(v.Count > 0, v.Max, lo + 1), ax.Maximum)
            Return {lo, If(hi > lo, hi, lo + 1)}
        End Function

        Private Shared Function Unit(t As DateTimeIntervalType) As Double
            Select Case t
                Case DateTimeIntervalType.Seconds : Return 1 / 86400
                Case DateTimeIntervalType.Minutes : Return 1 / 1440
                Case DateTimeIntervalType.Hours : Return 1 / 24
            End Select
            Return 1
        End Function

        ' Ticks from the minimum every interval (in the interval type's unit), or at round steps when unset.
        Private Shared Function Ticks(l As Double(), interval As Double, u As Double) As List(Of Double)
            Dim st = interval * u, t As New List(Of Double)
            Dim first = l(0)
            If Not interval > 0 Then
                Dim raw = (l(1) - l(0)) / u / 8, m = Math.Pow(10, Math.Floor(Math.Log10(raw)))
                st = {1, 2, 5, 10}.Select(Function(k) k * m).First(Function(s) s >= raw) * u
                first = Math.Ceiling(l(0) / st) * st
            End If
            For i = 0 To CInt(Math.Floor((l(1) - first) / st + 0.000001))
                t.Add(first + i * st)
            Next
            Return t
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g = e.Graphics
            For Each a In _areas
                Dim r = PlotRect(a), xl = Limits(a, True), yl = Limits(a, False), c = a.CursorX
                Dim px = Function(v As Double) CSng(r.Left + (v - xl(0)) / (xl(1) - xl(0)) * r.Width)
                Dim py = Function(v As Double) CSng(r.Bottom - (v - yl(0)) / (yl(1) - yl(0)) * r.Height)
                g.SetClip(r)
                If Not Double.IsNaN(c.SelectionStart) AndAlso c.SelectionStart <> c.SelectionEnd Then
                    Dim x1 = px(Math.Min(c.SelectionStart, c.SelectionEnd))
                    Using b As New SolidBrush(c.SelectionColor)
                        g.FillRectangle(b, x1, r.Top, px(Math.Max(c.SelectionStart, c.SelectionEnd)) - x1, r.Height)
                    End Using
                End If
                DrawGrid(g, a.AxisX, xl, r, px, True)
                DrawGrid(g, a.AxisY, yl, r, py, False)
                For Each s In SeriesOf(a)
                    Dim pts = s.Points.Select(Function(p) New PointF(px(p.XValue), py(p.YValues(0)))).ToArray()
                    Using pen As New Pen(s.Color, s.BorderWidth), b As New SolidBrush(s.Color)
                        If s.ChartType = SeriesChartType.Point Then
                            For Each p In pts
                                g.FillEllipse(b, p.X - 2.5F, p.Y - 2.5F, 5, 5)
                            Next
                        ElseIf pts.Length > 1 Then
                            g.DrawLines(pen, pts)
                        End If
                    End Using
                Next
                ' The cursor line is drawn at SelectionEnd, because this Cursor has no separate
                ' Position as the real one does.
                If c.IsUserEnabled AndAlso Not Double.IsNaN(c.SelectionEnd) Then
                    Using pen As New Pen(c.LineColor, c.LineWidth)
                        g.DrawLine(pen, px(c.SelectionEnd), r.Top, px(c.SelectionEnd), r.Bottom)
                    End Using
                End If
                g.ResetClip()
                g.DrawLine(Pens.Black, r.Left, r.Top, r.Left, r.Bottom)
                g.DrawLine(Pens.Black, r.Left, r.Bottom, r.Right, r.Bottom)
                DrawLabels(g, a.AxisX, xl, r, px, True, SeriesOf(a).Any(Function(s) s.XValueType = ChartValueType.DateTime))
                DrawLabels(g, a.AxisY, yl, r, py, False, False)
            Next
        End Sub

        Private Shared Sub DrawGrid(g As Graphics, ax As Axis, l As Double(), r As RectangleF, map As Func(Of Double, Single), x As Boolean)
            Using pen As New Pen(ax.MajorGrid.LineColor, ax.MajorGrid.LineWidth)
                For Each v In Ticks(l, If(ax.MajorGrid.Interval > 0, ax.MajorGrid.Interval, ax.Interval), Unit(ax.IntervalType))
                    If x Then g.DrawLine(pen, map(v), r.Top, map(v), r.Bottom) Else g.DrawLine(pen, r.Left, map(v), r.Right, map(v))
                Next
            End Using
        End Sub

        ' CustomLabels when there are any (centred on their From/To band), else the axis ticks in LabelStyle.Format.
        Private Shared Sub DrawLabels(g As Graphics, ax As Axis, l As Double(), r As RectangleF, map As Func(Of Double, Single), x As Boolean, isDate As Boolean)
            Dim labels As IEnumerable(Of CustomLabel) = ax.CustomLabels
            If ax.CustomLabels.Count = 0 Then labels = Ticks(l, ax.Interval, Unit(ax.IntervalType)).Select(Function(v) New CustomLabel With {
                .FromPosition = v, .ToPosition = v, .GridTicks = GridTickTypes.TickMark,
                .Text = If(isDate, DateTime.FromOADate(v).ToString(ax.LabelStyle.Format), v.ToString(ax.LabelStyle.Format))})
            Dim f = ax.LabelStyle.Font, wide As Single = 0, eps = (l(1) - l(0)) * 0.000001
            For Each c In labels
                Dim v = (c.FromPosition + c.ToPosition) / 2, p = map(v), sz = g.MeasureString(c.Text, f)
                If v < l(0) - eps OrElse v > l(1) + eps Then Continue For
                wide = Math.Max(wide, sz.Width)
                Using b As New SolidBrush(c.ForeColor)
                    If x Then g.DrawString(c.Text, f, b, p - sz.Width / 2, r.Bottom + 5) Else g.DrawString(c.Text, f, b, r.Left - sz.Width - 5, p - sz.Height / 2)
                End Using
                If c.GridTicks <> GridTickTypes.TickMark Then Continue For
                If x Then g.DrawLine(Pens.Black, p, r.Bottom, p, r.Bottom + 4) Else g.DrawLine(Pens.Black, r.Left - 4, p, r.Left, p)
            Next
            If ax.Title = "" Then Return
            Dim ts = g.MeasureString(ax.Title, ax.TitleFont)
            If x Then
                g.DrawString(ax.Title, ax.TitleFont, Brushes.Black, r.Left + (r.Width - ts.Width) / 2, r.Bottom + 7 + f.GetHeight(g))
            Else
                g.TranslateTransform(Math.Max(0, r.Left - wide - 7 - ts.Height), r.Top + (r.Height + ts.Width) / 2)
                g.RotateTransform(-90)
                g.DrawString(ax.Title, ax.TitleFont, Brushes.Black, 0, 0)
                g.ResetTransform()
            End If
        End Sub

        ' The X value under a pixel, kept in the plot and snapped to CursorX.Interval.
        Private Function XAt(a As ChartArea, pixel As Integer) As Double
            Dim r = PlotRect(a), l = Limits(a, True), u = a.CursorX.Interval * Unit(a.CursorX.IntervalType)
            Dim v = l(0) + (Math.Min(Math.Max(pixel, r.Left), r.Right) - r.Left) / r.Width * (l(1) - l(0))
            Return If(u > 0, Math.Round(v / u) * u, v)
        End Function

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If e.Button <> MouseButtons.Left Then Return
            _drag = _areas.FirstOrDefault(Function(a) a.CursorX.IsUserSelectionEnabled AndAlso PlotRect(a).Contains(e.Location))
            If _drag Is Nothing Then Return
            _drag.CursorX.SelectionStart = XAt(_drag, e.X)
            _drag.CursorX.SelectionEnd = _drag.CursorX.SelectionStart
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            If _drag Is Nothing Then Return
            _drag.CursorX.SelectionEnd = XAt(_drag, e.X)
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            If _drag Is Nothing Then Return
            _drag.CursorX.SelectionEnd = XAt(_drag, e.X)
            _drag = Nothing
            Invalidate()
            ' These event args carry no data, unlike the real CursorEventArgs with its chart area,
            ' axis, position and selection values, so a handler can read the selection only from
            ' CursorX. The event fires once, on release, not while dragging.
            RaiseEvent CursorPositionChanged(Me, New CursorEventArgs)
        End Sub

    End Class

End Namespace
