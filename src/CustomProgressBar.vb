''' <summary>
''' Progress bar with Decimal limits: the part (Value - Minimum) / (Maximum - Minimum) of the width is
''' filled in ProgressBarColor.
''' </summary>
Public Class CustomProgressBar
    Inherits Control

    Private _minimum As Decimal = 0
    Private _maximum As Decimal = 100
    Private _value As Decimal = 0
    Private _progressbarcolor As Color = Color.LimeGreen

    Public Sub New()
        ' UserPaint with AllPaintingInWmPaint leaves all drawing to OnPaint, with no separate
        ' background erase. Double buffering keeps the redraw from flickering, and ResizeRedraw
        ' repaints on every resize so the fill width follows the new ClientSize.
        SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
    End Sub

    Public Property Minimum As Decimal
        Get
            Return _minimum
        End Get
        Set(ByVal value As Decimal)
            _minimum = value
            ' Setters store the value as given and only ask for a repaint. Nothing is clamped, so
            ' a Minimum above Maximum, or a Value outside the limits, is accepted and left to
            ' OnPaint.
            Invalidate()
        End Set
    End Property

    Public Property Maximum As Decimal
        Get
            Return _maximum
        End Get
        Set(ByVal value As Decimal)
            _maximum = value
            Invalidate()
        End Set
    End Property

    Public Property Value As Decimal
        Get
            Return _value
        End Get
        Set(ByVal value As Decimal)
            _value = value
            Invalidate()
        End Set
    End Property

    Public Property ProgressBarColor As Color
        Get
            Return _progressbarcolor
        End Get
        Set(ByVal value As Color)
            _progressbarcolor = value
            Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        ' A value outside the limits shows an empty or a full bar.
        Dim part As Double = 0
        ' Example: Minimum 0, Maximum 200 and Value 50 give part 0.25, so a 400 px wide bar fills
        ' 100 px. When Maximum is not above Minimum, the division is skipped and part stays 0.
        If _maximum > _minimum Then part = Math.Min(1, Math.Max(0, (_value - _minimum) / (_maximum - _minimum)))
        Using b As New SolidBrush(_progressbarcolor)
            e.Graphics.FillRectangle(b, 0, 0, CSng(ClientSize.Width * part), ClientSize.Height)
        End Using
        ' The border is drawn after the fill so it stays visible over a full bar.
        ControlPaint.DrawBorder(e.Graphics, ClientRectangle, Color.DimGray, ButtonBorderStyle.Solid)
    End Sub

End Class
