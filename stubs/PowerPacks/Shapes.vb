' Stand-in for Microsoft.VisualBasic.PowerPacks (Visual Basic Power Packs): a ShapeContainer
' control that draws its LineShape and RectangleShape children with plain GDI+.
Imports System.Drawing
Imports System.Windows.Forms

Namespace Microsoft.VisualBasic.PowerPacks

    Public MustInherit Class Shape
        Private _visible As Boolean = True
        Friend Container As ShapeContainer

        Public Property Name As String
        Public Property BorderColor As Color = SystemColors.WindowText
        Public Property BorderWidth As Integer = 1

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                If Container IsNot Nothing Then Container.Invalidate()
            End Set
        End Property

        Friend MustOverride Sub Draw(g As Graphics)
    End Class

    Public Class LineShape
        Inherits Shape

        Public Property X1 As Integer
        Public Property X2 As Integer
        Public Property Y1 As Integer
        Public Property Y2 As Integer

        Friend Overrides Sub Draw(g As Graphics)
            Using p As New Pen(BorderColor, BorderWidth)
                g.DrawLine(p, X1, Y1, X2, Y2)
            End Using
        End Sub
    End Class

    Public Class RectangleShape
        Inherits Shape

        Public Property Location As Point
        Public Property Size As Size

        Friend Overrides Sub Draw(g As Graphics)
            Using p As New Pen(BorderColor, BorderWidth)
                g.DrawRectangle(p, New Rectangle(Location, Size))
            End Using
        End Sub
    End Class

    Public Class ShapeCollection
        Inherits System.Collections.ObjectModel.Collection(Of Shape)
        Private ReadOnly _owner As ShapeContainer

        Friend Sub New(owner As ShapeContainer)
            _owner = owner
        End Sub

        ''' <summary>
        ''' Only AddRange gives a shape its container here, so a shape added with Add is drawn but
        ''' changing its Visible does not repaint; in Power Packs, adding a shape to the collection
        ''' also sets its parent.
        ''' </summary>
        Public Sub AddRange(shapes As Shape())
            For Each s As Shape In shapes
                s.Container = _owner
                Add(s)
            Next
            _owner.Invalidate()
        End Sub
    End Class

    Public Class ShapeContainer
        Inherits UserControl

        Public ReadOnly Property Shapes As ShapeCollection

        Public Sub New()
            Shapes = New ShapeCollection(Me)
            BackColor = Color.Transparent
            SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            For Each s As Shape In Shapes
                If s.Visible Then s.Draw(e.Graphics)
            Next
        End Sub
    End Class
End Namespace
