' Stands in for the chart elements of the .NET Framework's System.Windows.Forms.DataVisualization
' (ChartArea, Axis, Cursor, Series, points, labels, enums): the members LoadDataLogForm and the trend charts call.
Namespace System.Windows.Forms.DataVisualization.Charting

    Public Enum SeriesChartType
        Line
        FastLine
        Point
    End Enum

    Public Enum ChartValueType
        Auto
        DateTime
    End Enum

    Public Enum DateTimeIntervalType
        Auto
        Number
        Seconds
        Minutes
        Hours
    End Enum

    Public Enum ChartDashStyle
        Solid
    End Enum

    Public Enum GridTickTypes
        None
        TickMark
    End Enum

    Public Class CursorEventArgs
        Inherits EventArgs
    End Class

    Public Class ChartArea
        Public Property Name As String = ""
        Public ReadOnly Property AxisX As New Axis
        Public ReadOnly Property AxisY As New Axis
        Public ReadOnly Property CursorX As New Cursor
        Public ReadOnly Property CursorY As New Cursor
        Public ReadOnly Property InnerPlotPosition As New ElementPosition
    End Class

    Public Class ElementPosition
        Public Property Auto As Boolean = True
        Public Property X As Single
        Public Property Y As Single
        Public Property Width As Single
        Public Property Height As Single
    End Class

    Public Class Axis
        Public Property Title As String = ""
        Public Property TitleFont As Font = New Font("Microsoft Sans Serif", 8)
        Public Property IsLabelAutoFit As Boolean = True
        Public Property IsMarksNextToAxis As Boolean = True
        Public Property Crossing As Double = Double.NaN
        Public Property Minimum As Double = Double.NaN
        Public Property Maximum As Double = Double.NaN
        Public Property Interval As Double
        Public Property IntervalType As DateTimeIntervalType
        Public ReadOnly Property LabelStyle As New LabelStyle
        Public ReadOnly Property MajorGrid As New Grid
        Public ReadOnly Property ScaleView As New AxisScaleView
        Public ReadOnly Property CustomLabels As New Collection(Of CustomLabel)
    End Class

    Public Class LabelStyle
        Public Property Font As Font = New Font("Microsoft Sans Serif", 8)
        Public Property Format As String = ""
    End Class

    Public Class Grid
        Public Property Interval As Double
        Public Property LineWidth As Integer = 1
        Public Property LineColor As Color = Color.Black
    End Class

    Public Class AxisScaleView
        ''' <summary>
        ''' No code in this Chart reads Zoomable, so a selection never zooms. In the real control, a
        ''' user selection on a zoomable axis zooms its view.
        ''' </summary>
        Public Property Zoomable As Boolean = True
    End Class

    Public Class CustomLabel
        Public Property Text As String = ""
        Public Property ForeColor As Color = Color.Black
        Public Property GridTicks As GridTickTypes
        Public Property FromPosition As Double
        Public Property ToPosition As Double
    End Class

    Public Class Cursor
        Public Property IsUserEnabled As Boolean
        Public Property IsUserSelectionEnabled As Boolean
        Public Property Interval As Double = 1
        Public Property IntervalType As DateTimeIntervalType
        Public Property IntervalOffsetType As DateTimeIntervalType
        Public Property LineWidth As Integer = 1
        Public Property LineColor As Color = Color.Red
        Public Property LineDashStyle As ChartDashStyle
        Public Property SelectionColor As Color = Color.LightGray
        Public Property SelectionStart As Double = Double.NaN
        Public Property SelectionEnd As Double = Double.NaN
    End Class

    Public Class Series
        Public Property Name As String = ""
        Public Property ChartArea As String = ""
        ''' <summary>
        ''' Left unset, this is Line, the enum's first member, whereas the real Series defaults to
        ''' Column.
        ''' </summary>
        Public Property ChartType As SeriesChartType
        ''' <summary>
        ''' This is fixed blue when unset, whereas the real Series leaves Color empty and takes one
        ''' from the chart's palette.
        ''' </summary>
        Public Property Color As Color = Color.Blue
        Public Property BorderWidth As Integer = 1
        Public Property XValueType As ChartValueType
        Public ReadOnly Property Points As New DataPointCollection

        Public Sub New()
        End Sub

        Public Sub New(name As String)
            Me.Name = name
        End Sub
    End Class

    Public Class DataPoint
        Public Property XValue As Double
        Public Property YValues As Double()
    End Class

    Public Class DataPointCollection
        Inherits Collection(Of DataPoint)

        ''' <summary>
        ''' This is a Sub taking a single Y value, whereas the real AddXY returns the new point's
        ''' index and accepts several Y values.
        ''' </summary>
        Public Sub AddXY(xValue As Object, yValue As Object)
            Add(New DataPoint With {.XValue = If(TypeOf xValue Is Date, CDate(xValue).ToOADate(), CDbl(xValue)), .YValues = {CDbl(yValue)}})
        End Sub
    End Class

End Namespace
