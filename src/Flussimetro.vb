''' <summary>
''' Cooling water flow of the calorimeter (l/s) as a column up to FullScale, with a mark at the flow the
''' current power needs. FluxAlarm is True while the flow is below that mark.
''' </summary>
Public Class Flussimetro

    Private _value As Double = 0
    Private _power As Double = 0
    Private Const FullScale As Double = 1
    ' The water may warm by at most MaxRise kelvin carrying the power away: flow = kW / (4.186 kJ/(kg K) * K).
    Private Const MaxRise As Double = 10

    Public WriteOnly Property Value As Double
        Set(ByVal value As Double)
            _value = value
            Invalidate()
        End Set
    End Property

    Public WriteOnly Property Power As Double
        Set(ByVal value As Double)
            _power = value
            Invalidate()
        End Set
    End Property

    Private ReadOnly Property NeededFlow As Double
        Get
            Return _power / (4.186 * MaxRise)
        End Get
    End Property

    Public ReadOnly Property FluxAlarm As Boolean
        Get
            Return _value < NeededFlow
        End Get
    End Property

    Private Sub Flussimetro_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles Me.Paint
        Dim bottom As Integer = ClientSize.Height - Font.Height - 6
        Dim tube As New Rectangle(ClientSize.Width \ 2 - 8, 4, 16, bottom - 4)
        Dim y = Function(v As Double) tube.Bottom - CInt(tube.Height * Math.Min(1, Math.Max(0, v / FullScale)))
        e.Graphics.FillRectangle(If(FluxAlarm, Brushes.Red, Brushes.DodgerBlue), tube.X, y(_value), tube.Width, tube.Bottom - y(_value))
        e.Graphics.DrawRectangle(Pens.Black, tube)
        e.Graphics.DrawLine(Pens.Black, tube.X - 6, y(NeededFlow), tube.Right + 6, y(NeededFlow))
        TextRenderer.DrawText(e.Graphics, _value.ToString("#0.00") & " l/s", Font, New Rectangle(0, bottom + 2, ClientSize.Width, Font.Height + 4), ForeColor, TextFormatFlags.HorizontalCenter)
    End Sub

    Private Sub Flussimetro_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        Invalidate()
    End Sub

End Class
