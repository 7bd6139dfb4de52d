' Stand-in for the third-party CustomPanelControl library: a Panel with a two-colour gradient,
' rounded corners (Curvature) and a border colour, drawn with plain GDI+.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Namespace CustomPanelControl

    Public Enum LinearGradientMode
        Horizontal = 0
        Vertical = 1
        ForwardDiagonal = 2
        BackwardDiagonal = 3
        Diagonal = 2
    End Enum

    Public Class CustomPanel
        Inherits Panel

        Private _backColor2 As Color = Color.White
        Private _borderColor As Color = Color.Black
        Private _curvature As Integer
        Private _gradientMode As LinearGradientMode = LinearGradientMode.Vertical

        Public Sub New()
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer, True)
        End Sub

        Public Property BackColor2 As Color
            Get
                Return _backColor2
            End Get
            Set(value As Color)
                _backColor2 = value
                Invalidate()
            End Set
        End Property

        Public Property BorderColor As Color
            Get
                Return _borderColor
            End Get
            Set(value As Color)
                _borderColor = value
                Invalidate()
            End Set
        End Property

        Public Property Curvature As Integer
            Get
                Return _curvature
            End Get
            Set(value As Integer)
                _curvature = value
                Invalidate()
            End Set
        End Property

        Public Property GradientMode As LinearGradientMode
            Get
                Return _gradientMode
            End Get
            Set(value As LinearGradientMode)
                _gradientMode = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaintBackground(e As PaintEventArgs)
            If Parent IsNot Nothing Then e.Graphics.Clear(Parent.BackColor)
            Dim r As New Rectangle(0, 0, Math.Max(Width - 1, 1), Math.Max(Height - 1, 1))
            Using path As GraphicsPath = RoundedRectangle(r, _curvature),
                  brush As New LinearGradientBrush(r, BackColor, _backColor2, CType(_gradientMode, Drawing2D.LinearGradientMode)),
                  pen As New Pen(_borderColor)
                e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
                e.Graphics.FillPath(brush, path)
                e.Graphics.DrawPath(pen, path)
            End Using
        End Sub

        Private Shared Function RoundedRectangle(r As Rectangle, radius As Integer) As GraphicsPath
            Dim path As New GraphicsPath()
            Dim d As Integer = Math.Min(radius * 2, Math.Min(r.Width, r.Height))
            If d <= 0 Then
                path.AddRectangle(r)
                Return path
            End If
            path.AddArc(r.X, r.Y, d, d, 180, 90)
            path.AddArc(r.Right - d, r.Y, d, d, 270, 90)
            path.AddArc(r.Right - d, r.Bottom - d, d, d, 0, 90)
            path.AddArc(r.X, r.Bottom - d, d, d, 90, 90)
            path.CloseFigure()
            Return path
        End Function
    End Class
End Namespace
