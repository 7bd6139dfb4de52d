''' <summary>
''' Head temperature as a column filled from 0 to 100 °C, with the value written below it.
''' </summary>
Public Class Thermometer2

    Private _value As Double = 0
    Private Const TMin As Double = 0
    Private Const TMax As Double = 100

    Public WriteOnly Property Value As Double
        Set(ByVal value As Double)
            _value = value
            Invalidate()
        End Set
    End Property

    Private Sub Thermometer2_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles Me.Paint
        ' This is the bottom of the tube, leaving room under it for one line of text plus a few
        ' pixels of margin.
        Dim bottom As Integer = ClientSize.Height - Font.Height - 6
        Dim tube As New Rectangle(ClientSize.Width \ 2 - 6, 4, 12, bottom - 4)
        ' Filled share of the tube, clamped to 0–1. For example, 37.5 °C in a 200-pixel tube gives
        ' 0.375 × 200 = 75 pixels. Below 0 °C the column is empty and above 100 °C it is full,
        ' while the text still shows the true value.
        Dim h As Integer = CInt(tube.Height * Math.Min(1, Math.Max(0, (_value - TMin) / (TMax - TMin))))
        e.Graphics.FillRectangle(Brushes.Red, tube.X, tube.Bottom - h, tube.Width, h)
        e.Graphics.DrawRectangle(Pens.Black, tube)
        TextRenderer.DrawText(e.Graphics, _value.ToString("#0.0") & " " & ChrW(176) & "C", Font, New Rectangle(0, bottom + 2, ClientSize.Width, Font.Height + 4), ForeColor, TextFormatFlags.HorizontalCenter)
    End Sub

    Private Sub Thermometer2_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        Invalidate()
    End Sub

End Class
